' Connects Crystal Reports documents to the current SQL Server database, checks report fields
' against the live schema, and works out which columns of a table a report actually uses.
' Connection settings come from hpr5Conn and PrAllg.sqlAuthMode: logonServerRep builds one
' TableLogOnInfo and passes it to logonSQLTable for every table of the main report and of each
' subreport. getReportFields seeds a comma-terminated column list, threads it through a chain of
' helpers, and caches the result per report file and table name. Each helper adds only the
' "table.field" names it finds that are not already listed. The rest of the file keeps a
' favourites list in My.Settings as comma-separated "(category;report)" entries, starts an
' external export tool and exports the viewed report to PDF.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms
Imports HPR6.LogOnSQL
Imports System.Text


Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An auth mode of "W" means integrated Windows security with empty user and password; any
    ''' other value logs on with the stored user ID and password.
    ''' </summary>
    Private Sub logonServerRep(ByVal reportDocument As ReportDocument)
        Dim table As CrystalDecisions.CrystalReports.Engine.Table
        Dim crTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim cAttributes As New CrystalDecisions.Shared.DbConnectionAttributes
        Dim crTableLogoninfo As New CrystalDecisions.Shared.TableLogOnInfo

        With crTableLogoninfo.ConnectionInfo
            .ServerName = hpr5Conn.source
            .DatabaseName = hpr5Conn.db
            .Type = CrystalDecisions.Shared.ConnectionInfoType.CRQE


            If PrAllg.sqlAuthMode = "W" Then
                .UserID = ""
                .Password = ""
                .IntegratedSecurity = True
            Else
                .UserID = hpr5Conn.userid
                .Password = hpr5Conn.pw
                .IntegratedSecurity = False
            End If
        End With


        ' Only the main report's tables are covered here; each subreport is its own ReportDocument
        ' with its own Database.Tables and gets the same logon info in the loop below.
        crTables = reportDocument.Database.Tables
        For Each table In crTables
            logonSQLTable(table, crTableLogoninfo)
        Next

        Dim subRepDoc As ReportDocument = Nothing

        'Abfragen ob eventuell Subreports vorhanden sind, dann auch diese updaten

        For Each subRepDoc In reportDocument.Subreports
            crTables = subRepDoc.Database.Tables
            For Each table In crTables
                logonSQLTable(table, crTableLogoninfo)
            Next
        Next


    End Sub
    ''' <summary>
    ''' Applies the logon info, then overwrites the table's own connection settings and query-engine
    ''' attributes so the table is read through ADO/OLE DB on hpr5Conn's server and database.
    ''' Exceptions are caught and shown in a message box rather than rethrown, so logonServerRep
    ''' carries on with the remaining tables, though each failing table can show its own box.
    ''' </summary>
    Private Sub logonSQLTable(ByVal crxTable As CrystalDecisions.CrystalReports.Engine.Table, ByVal logOnInfo As CrystalDecisions.Shared.TableLogOnInfo)
        Try
            crxTable.ApplyLogOnInfo(logOnInfo)
            ' The server, database, credentials and CRQE type are written again directly on the
            ' table's LogOnInfo after ApplyLogOnInfo, using the same auth-mode rule as
            ' logonServerRep.
            With crxTable.LogOnInfo.ConnectionInfo

                .DatabaseName = hpr5Conn.db
                .ServerName = hpr5Conn.source

                If PrAllg.sqlAuthMode = "W" Then
                    .UserID = ""
                    .Password = ""
                    .IntegratedSecurity = True
                Else
                    .IntegratedSecurity = False
                    .UserID = hpr5Conn.userid
                    .Password = hpr5Conn.pw
                End If
                .Type = CrystalDecisions.Shared.ConnectionInfoType.CRQE

            End With

            ' Walks the attribute collection by index and casts it to ArrayList; if the collection
            ' is not an ArrayList, the InvalidCastException lands in the Catch below.
            For i As Integer = 0 To CType(crxTable.LogOnInfo.ConnectionInfo.Attributes.Collection, System.Collections.ArrayList).Count - 1
                Dim item As NameValuePair2 = CType(crxTable.LogOnInfo.ConnectionInfo.Attributes.Collection(i), NameValuePair2)
                Select Case item.Name
                    Case "Database DLL"
                        item.Value = "crdb_ado.dll"
                    Case "QE_DatabaseName"
                        item.Value = hpr5Conn.db
                    Case "QE_DatabaseType"
                        item.Value = "OLE DB (ADO)"
                    Case "QE_LogonProperties"
                        ' The nested logon-property collection is emptied and rebuilt from fixed
                        ' values, so logon properties saved in the report file are discarded and
                        ' replaced by the provider, data source and locale entries below.
                        CType(item.Value, CrystalDecisions.Shared.DbConnectionAttributes).Collection.Clear()

                        With CType(item.Value, CrystalDecisions.Shared.DbConnectionAttributes).Collection

                            .Add(New CrystalDecisions.Shared.NameValuePair2("Data Source", hpr5Conn.source))
                            .Add(New CrystalDecisions.Shared.NameValuePair2("Database Type", "OLE DB (ADO)"))
                            .Add(New CrystalDecisions.Shared.NameValuePair2("Locale Identifier", "1031"))
                            .Add(New CrystalDecisions.Shared.NameValuePair2("OLE DB Services", "-5"))
                            .Add(New CrystalDecisions.Shared.NameValuePair2("Provider", "SQLNCLI11"))
                            .Add(New CrystalDecisions.Shared.NameValuePair2("Use DSN Default Properties", "False"))
                            ' The Integrated Security property follows the same "W" auth-mode rule
                            ' as the connection info above, so both layers agree.
                            If PrAllg.sqlAuthMode = "W" Then
                                .Add(New CrystalDecisions.Shared.NameValuePair2("Integrated Security", "True"))
                            Else
                                .Add(New CrystalDecisions.Shared.NameValuePair2("Integrated Security", "False"))
                            End If

                        End With

                    Case "QE_ServerDescription"
                        item.Value = hpr5Conn.source
                    Case "QE_SQLDB"
                        item.Value = True
                    Case "SSO Enabled"
                        item.Value = False
                    ' Any attribute name not listed here reaches Stop, which breaks into an
                    ' attached debugger; without one it is skipped.
                    Case Else
                        If System.Diagnostics.Debugger.IsAttached Then Stop
                End Select
            Next i

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Starts HPRExport.exe from the application folder and passes the connection string as its
    ''' command line; if the file is absent, nothing happens.
    ''' </summary>
    Private Sub cmdExportBaustein_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportBaustein.Click
        If IO.File.Exists(applicationPath & "\HPRExport.exe") Then
            Process.Start(applicationPath & "\HPRExport.exe", hpr5Conn.ConnStr)
        End If
    End Sub

    ''' <summary>
    ''' Returns text for the user: either one "table.field" line for every report field, including
    ''' subreport fields, that the matching database table lacks, a "no deviations" message, a
    ''' not-found message, or the message of any exception raised.
    ''' </summary>
    Private Function checkDB() As String
        Dim sb As New StringBuilder
        Dim result As String
        Dim crxReportDocument As ReportDocument = Nothing
        Dim dS As DataTable
        Dim MultiDS As clsMultiDS


        Dim reportFileName As String = Me.getReportFileName(cmbReports.Text)
        If reportFileName.Length = 0 Then
            Return "Bericht nicht gefunden."
        End If

        If Not IO.File.Exists(reportFileName) Then
            Return "Reportdatei '" & reportFileName & "' ist nicht vorhanden."
        End If
        Dim repFileName As String = reportFileName.Substring(reportFileName.IndexOf("\reports\", StringComparison.CurrentCultureIgnoreCase) + 9)

        ' The form stays disabled while the report loads and the schema queries run; Finally
        ' re-enables it on both success and error.
        Me.Enabled = False
        Try
            crxReportDocument = New ReportDocument
            crxReportDocument.FileName = reportFileName


            For Each table As CrystalDecisions.CrystalReports.Engine.Table In crxReportDocument.Database.Tables
                ' The condition 1=2 returns no rows, so the query fetches only the table's column
                ' schema, which is what the field comparison needs.
                MultiDS = New clsMultiDS("Select * from " & table.Name & " WHERE 1=2", table.Name, hpr5Conn, False, Nothing, False)
                dS = MultiDS.DataTable(table.Name)
                For Each f As CrystalDecisions.CrystalReports.Engine.FieldDefinition In table.Fields
                    If Not dS.Columns.Contains(f.Name) Then
                        sb.AppendLine(table.Name & "." & f.Name)
                    End If
                Next
            Next

            For Each subReport As ReportDocument In crxReportDocument.Subreports

                For Each table As CrystalDecisions.CrystalReports.Engine.Table In subReport.Database.Tables
                    MultiDS = New clsMultiDS("Select * from " & table.Name & " WHERE 1=2", table.Name, hpr5Conn, False, Nothing, False)
                    dS = MultiDS.DataTable(table.Name)
                    For Each f As CrystalDecisions.CrystalReports.Engine.FieldDefinition In table.Fields
                        If Not dS.Columns.Contains(f.Name) Then
                            sb.AppendLine(table.Name & "." & f.Name)
                        End If
                    Next
                Next
            Next
            ' An empty builder means every field was found, so the result is a confirmation rather
            ' than an empty string.
            If sb.Length = 0 Then
                sb.Append("Keine Abweichungen in der Datenbank vorhanden")
            End If
            result = sb.ToString

        Catch ex As Exception
            result = ex.Message
        Finally
            Me.Enabled = True
            crxReportDocument.Close()
            crxReportDocument = Nothing
        End Try

        Return result
    End Function


    ''' <summary>
    ''' Any viewer error makes the repair menu item on the global stock form visible, except when
    ''' the selected report is "PCP-Kanzlei".
    ''' </summary>
    Private Sub rptViewer_Error(ByVal source As System.Object, ByVal e As CrystalDecisions.Windows.Forms.ExceptionEventArgs) Handles rptViewer.Error
        If cmbReports.Text = "PCP-Kanzlei" Then Exit Sub
        frmBestandFunc.globFrmBestand.mnuRepair.Visible = True

    End Sub
    ''' <summary>
    ''' Builds a comma-separated list of the columns of tableName that the report and its subreports
    ''' refer to, without a trailing comma. The key is the report file name plus the table name. The
    ''' Static Collection lives as long as this form instance, so a later call with the same key
    ''' returns the first result even if the report has changed. Example: "mandant" with SQLBestand
    ''' = 0 and neither flag set starts as "id,SQLBestand,". One field object {mandant.Name} makes
    ''' it "id,SQLBestand,mandant.Name,", and the stored value is "id,SQLBestand,mandant.Name".
    ''' </summary>
    Friend Function getReportFields(ByVal reportDocument As ReportDocument, ByVal tableName As String) As String


        Dim result As String = ""
        Dim key As String
        key = reportDocument.FileName & tableName
        Static ct As New Collection

        If ct.Contains(key) Then Return CStr(ct(key))
        ' The table name is lower-cased, so the fixed seed lists match case-insensitively; tables
        ' not listed start with an empty list. Seeds are partly unqualified ("id") while the
        ' helpers add qualified names ("mandant.id"), so both forms of one column can appear.
        Select Case tableName.ToLower
            Case "person"
                result = Me.getPErsonFields()
            Case "perserg"
                result = "persid,atzPrognose,mntelBH, ergArNurAktiver,mitPrognose,ergBarwertAtz,ergTeilwertBeihilfe,atzAbfindunginrente,beihMitGD,jubiMitGD,jubiPrognose,"
            Case "persdyn"
                result = Me.getPErsDynFields
            Case "perserg2"
                result = "persid,ergFlukPension,ergFlukBeih,ergFlukJubi,RTmodqxaa ,RTmodIX,RTmodsx,RTmodhx,RTmodqxr,RTmodqxw,RTmodyx,RTmodqxi,altersverschiebung,RTanzJahrTrend,rente45dj,projektionsende,"
            Case "perstw"
                result = "PersTW.PersId,PersTW.Stichtag,PersTW.bwg2,PersTW.twg2,PersTW.Rechenzins,PersTW.isANW,PersTW.atzeinmalaufw,PersTW.atzaufstck,PersTW.twj,PersTW.atz,PersTW.AlterAmSt,"
            Case "mandant"
                result = "id,"
                If sqlServer.SQLBestand > -1 Then
                    result = result & "SQLBestand,"
                End If
                If BVKVersion Or isEntwUmgebung Then
                    result = result & "textnr,"
                End If
        End Select


        ' Order of collection: the main report's objects first, then each subreport's objects and
        ' links, then the main report's links, sort fields, parameters, formulas and record
        ' selection formulas.
        result = getreportField(result, reportDocument, tableName)

        'Bei Source Crystal-Report: Liste aller Spalten in Reportdocument.subreports
        For Each subReport As ReportDocument In reportDocument.Subreports
            result = getreportField(result, subReport, tableName)
            result = getLinkFields(result, subReport, tableName)
        Next

        result = getLinkFields(result, reportDocument, tableName)
        result = getSortFields(result, reportDocument, tableName)
        result = getLinkParameterFields(result, reportDocument, tableName)
        result = getFormulaFields(result, reportDocument, tableName)
        result = getReocordSelectionFields(result, reportDocument, tableName)

        ' Every append, including the seed strings, ends with a comma, so a non-empty result drops
        ' its last character before it is cached.
        If result = "" Then
            ct.Add("", key)
        Else
            ct.Add(result.Substring(0, result.Length - 1), key)
        End If

        Return CStr(ct(key))


    End Function

    ''' <summary>
    ''' Takes names from field objects by stripping the braces from the formula name ("{person.id}"
    ''' becomes "person.id"). Takes names from text objects by splitting on "{" and cutting each
    ''' part at "}": "Name: {person.name} ({person.vorname})" yields "person.name" and
    ''' "person.vorname". The prefix test includes the dot, so for table "person" a field
    ''' "persdyn.x" is not matched.
    ''' </summary>
    Private Function getreportField(ByVal sql As String, ByVal reportDocument As ReportDocument, ByVal tableName As String) As String
        Dim s As String
        Dim textParts() As String
        For Each reportObject As CrystalDecisions.CrystalReports.Engine.ReportObject In reportDocument.ReportDefinition.ReportObjects
            If reportObject.Kind = CrystalDecisions.Shared.ReportObjectKind.FieldObject Then
                s = CType(reportObject, CrystalDecisions.CrystalReports.Engine.FieldObject).DataSource.FormulaName
                s = s.Replace("{", "")
                s = s.Replace("}", "")

                If s.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then


                    ' The duplicate test is a case-insensitive substring search for "name,", so
                    ' names differing only in case are added once.
                    If sql.IndexOf(s & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                        sql = sql & s & ","
                    End If
                End If

            ElseIf reportObject.Kind = CrystalDecisions.Shared.ReportObjectKind.TextObject Then
                'Text-Objekten: Navigation der Kollektion Text-Objekte
                textParts = CType(reportObject, CrystalDecisions.CrystalReports.Engine.TextObject).Text.Split("{")
                If textParts.Length > 1 Then
                    For Each s In textParts
                        If s.IndexOf("}") > -1 Then
                            s = s.Substring(0, s.IndexOf("}"))
                            If s.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then

                                If sql.IndexOf(s & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                                    sql = sql & s & ","
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
        Return sql
    End Function
    ''' <summary>
    ''' Only the source side of each table link is examined; a field of tableName that appears only
    ''' as a link's destination is not collected here.
    ''' </summary>
    Private Function getLinkFields(ByVal sql As String, ByVal reportDocument As ReportDocument, ByVal tableName As String) As String
        Dim s As String
        Dim f As CrystalDecisions.CrystalReports.Engine.DatabaseFieldDefinition
        Dim link As TableLink

        For Each link In reportDocument.Database.Links

            For Each f In link.SourceFields
                s = f.FormulaName.Replace("{", "")
                s = s.Replace("}", "")
                If s.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then


                    If sql.IndexOf(s & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                        sql = sql & s & ","
                    End If
                End If
            Next

        Next

        Return sql
    End Function
    ''' <summary>
    ''' Sort fields are included so the column is present even when it is used only for ordering and
    ''' not printed.
    ''' </summary>
    Private Function getSortFields(ByVal sql As String, ByVal reportDocument As ReportDocument, ByVal tableName As String) As String
        Dim s As String

        For Each sort As CrystalDecisions.CrystalReports.Engine.SortField In reportDocument.DataDefinition.SortFields

            s = sort.Field.FormulaName.Replace("{", "")
            s = s.Replace("}", "")
            If s.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then


                If sql.IndexOf(s & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                    sql = sql & s & ","
                End If
            End If
        Next

        Return sql
    End Function
    ''' <summary>
    ''' Parameter names contribute a field after every "Pm-" is removed, e.g. a parameter
    ''' "Pm-person.id" adds "person.id".
    ''' </summary>
    Private Function getLinkParameterFields(ByVal sql As String, ByVal reportDocument As ReportDocument, ByVal tableName As String) As String
        Dim s As String
        For Each par As CrystalDecisions.Shared.ParameterField In reportDocument.ParameterFields
            s = par.Name.Replace("Pm-", "")
            If s.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then

                If sql.IndexOf(s & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                    sql = sql & s & ","
                End If
            End If
        Next
        Return sql
    End Function
    ''' <summary>
    ''' Formula text is split on "{", and each part starting with "table." is cut at its "}", so
    ''' "{person.gehalt} * 12" yields "person.gehalt"; formulas whose text is Nothing are skipped.
    ''' </summary>
    Private Function getFormulaFields(ByVal sql As String, ByVal reportDocument As ReportDocument, ByVal tableName As String) As String
        Dim s As String

        For Each f As CrystalDecisions.CrystalReports.Engine.FormulaFieldDefinition In reportDocument.DataDefinition.FormulaFields

            If Not f.Text Is Nothing Then
                For Each s In f.Text.Split("{")
                    If s.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                        s = s.Substring(0, s.IndexOf("}"))
                        If sql.IndexOf(s & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                            sql = sql & s & ","
                        End If
                    End If
                Next
            End If
        Next
        Return sql
    End Function
    Private Function getPErsonFields() As String
        Return "RgfGehaltErrechnen,AbgangAusBV,id,mid,"
    End Function
    Private Function getPErsDynFields() As String
        Return "ArJN,IRJn,ARHJN,IRHJN,STGJN,HRJN,ARANWDYNART,ARhANWDYNART,IRANWDYNART,IRhANWDYNART,HRANWDYNART,STGANWDYNART,ARRenDynProz,ARhRenDynProz,IRSTGJN,ARSTGJN,Persid,"
    End Function
    ''' <summary>
    ''' Scans the record selection formula of the data definition and then the one exposed on the
    ''' ReportDocument, both with the same split-on-"{" and cut-at-"}" rule as getFormulaFields.
    ''' </summary>
    Private Function getReocordSelectionFields(ByVal sql As String, ByVal reportDocument As ReportDocument, ByVal tableName As String) As String

        Dim s As String = reportDocument.DataDefinition.RecordSelectionFormula

        For Each sp As String In s.Split("{")
            If sp.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                s = sp.Substring(0, sp.IndexOf("}"))
                If sql.IndexOf(s & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                    sql = sql & s & ","
                End If
            End If
        Next


        ' s is reused here: it first held the parsed field name and now holds the second formula
        ' text.
        s = reportDocument.RecordSelectionFormula

        For Each sp As String In s.Split("{")
            If sp.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                s = sp.Substring(0, sp.IndexOf("}"))
                If sql.IndexOf(s & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                    sql = sql & s & ","
                End If
            End If
        Next

        Return sql
    End Function


    ''' <summary>
    ''' Adds or removes "(category;report)" in My.Settings.crxFavoriten. For "(A;R1),(B;R2)",
    ''' unchecking "(A;R1)" takes the StartsWith branch and leaves "(B;R2)"; unchecking "(B;R2)"
    ''' instead removes ",(B;R2)" and leaves "(A;R1)".
    ''' </summary>
    Private Sub chkFavorisiert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFavorisiert.CheckedChanged
        Dim rp As String

        ' getFavoriten sets dontChange just before it changes Checked itself, so the one event
        ' raised by that change is swallowed here and the flag is reset, leaving the settings
        ' string untouched.
        If dontChange Then
            dontChange = False
            Exit Sub
        End If
        If cmbKategorie.Text = "" Or cmbReports.Text = "" Then
            Exit Sub
        Else
            rp = "(" & cmbKategorie.Text & ";" & cmbReports.Text & ")"
        End If

        If chkFavorisiert.Checked Then

            ' The substring test keeps the same entry from being appended twice.
            If Not My.Settings.crxFavoriten.Contains(rp) Then
                If My.Settings.crxFavoriten = "" Then
                    My.Settings.crxFavoriten = rp
                Else
                    My.Settings.crxFavoriten &= "," & rp
                End If
            End If

        Else
            If My.Settings.crxFavoriten.Trim = rp Then
                My.Settings.crxFavoriten = ""
            ElseIf My.Settings.crxFavoriten.StartsWith(rp & ",") Then
                My.Settings.crxFavoriten = My.Settings.crxFavoriten.Substring(rp.Length + 1)
            Else
                My.Settings.crxFavoriten = My.Settings.crxFavoriten.Replace("," & rp, "")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the favourites combo with a blank first entry plus the reports saved for the
    ''' current category, and ticks the checkbox when the current report is among them. dontChange
    ''' is set only when the following Checked assignment will actually raise CheckedChanged:
    ''' clearing a ticked box, or ticking a cleared one.
    ''' </summary>
    Private Sub getFavoriten()
        Dim st(), str_kategorie, str_report As String

        cmbFavorisiert.Items.Clear()
        cmbFavorisiert.Items.Add("")
        cmbFavorisiert.Text = ""

        dontChange = Me.chkFavorisiert.Checked
        Me.chkFavorisiert.Checked = False
        st = My.Settings.crxFavoriten.Split(",")
        If Not st Is Nothing Then
            For Each s As String In st

                If s = "" Then
                    Continue For
                End If

                ' Each entry loses its parentheses and is split at ";", so "(A;R1)" gives category
                ' "A" and report "R1".
                s = s.Replace("(", "").Replace(")", "")

                str_kategorie = s.Split(";")(0)
                str_report = s.Split(";")(1)


                If cmbKategorie.Text.Trim = str_kategorie Then
                    cmbFavorisiert.Items.Add(str_report)
                    If cmbReports.Text.Trim = str_report Then
                        dontChange = True
                        Me.chkFavorisiert.Checked = True
                        cmbFavorisiert.Text = str_report
                    End If

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Choosing the blank entry is ignored; any other choice selects that report in cmbReports.
    ''' </summary>
    Private Sub cmbFavorisiert_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFavorisiert.SelectedIndexChanged
        If Me.cmbFavorisiert.Text = "" Then Exit Sub
        cmbReports.Text = Me.cmbFavorisiert.Text
    End Sub


    ''' <summary>
    ''' Exports the report currently shown in the viewer to the chosen PDF file; cancelling the
    ''' dialog leaves FileName empty, and then nothing is exported.
    ''' </summary>
    Private Sub cmdDirektInPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDirektInPDF.Click
        Dim dlg As New SaveFileDialog

        dlg.Filter = "PDF-Dokument|*.pdf"
        dlg.Title = "Speichern Sie das Dokument."

        dlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
        dlg.ShowDialog()
        If dlg.FileName <> "" Then
            Dim crd As ReportDocument = CType(rptViewer.ReportSource, ReportDocument)

            crd.ExportToDisk(ExportFormatType.PortableDocFormat, dlg.FileName)
        End If


    End Sub
End Class

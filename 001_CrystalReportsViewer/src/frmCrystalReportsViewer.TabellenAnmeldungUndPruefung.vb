' Connects Crystal Reports tables to the current SQL Server database and checks reports against
' it. Report objects are late-bound and created through crlb, so their property names are resolved
' only at run time. logonSQLTable rewrites a table's connection and query-engine attributes from
' hpr5conn and sqlAuthMode. checkDB opens the report selected in cmbReports and lists report
' fields that are missing from the database tables. getReportFields builds the comma-separated
' field list a report needs for a table and caches it per report file and table.
Imports System.IO
Imports System.Text

Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    Private Sub logonSQLTable(ByVal crxTable As Object, ByVal logOnInfo As Object)

        Try
            ' The passed logon info is applied first, and the assignments below then overwrite the
            ' table's connection info with the hpr5conn values.
            crxTable.ApplyLogOnInfo(logOnInfo)

            With crxTable.LogOnInfo.ConnectionInfo
                .DatabaseName = hpr5conn.db
                .ServerName = hpr5conn.source
                ' Mode "W" selects integrated security with blank credentials. Any other value,
                ' including an empty one, uses the SQL login from hpr5conn.
                If sqlAuthMode = "W" Then
                    .UserID = ""
                    .Password = ""
                    .IntegratedSecurity = True
                Else
                    .IntegratedSecurity = False
                    .UserID = hpr5conn.userid
                    .Password = hpr5conn.pw
                End If

                .Type = crlb.getEnumValue("CrystalDecisions.Shared.ConnectionInfoType", "CRQE")
            End With

            Dim oldParm As Object

            ' Existing attributes are patched in place by name. Nothing is added or removed at
            ' this level, so an attribute the report lacks stays absent.
            For counter As Integer = 0 To crxTable.LogOnInfo.ConnectionInfo.Attributes.Collection.Count - 1
                oldParm = crxTable.LogOnInfo.ConnectionInfo.Attributes.Collection(counter)
                Select Case oldParm.Name
                    Case "Database DLL"
                        oldParm.Value = "crdb_ado.dll"
                    Case "QE_DatabaseName"
                        oldParm.Value = hpr5conn.db
                    Case "QE_DatabaseType"
                        oldParm.Value = "OLE DB (ADO)"
                    Case "QE_LogonProperties"
                        'initialize the collection
                        oldParm.Value.Collection.Clear()
                        With oldParm.Value.Collection
                            .Add(crlb.newObject("CrystalDecisions.Shared.NameValuePair2", "Data Source", hpr5conn.source))
                            .Add(crlb.newObject("CrystalDecisions.Shared.NameValuePair2", "Database Type", "OLE DB (ADO)"))
                            .Add(crlb.newObject("CrystalDecisions.Shared.NameValuePair2", "Locale Identifier", "1031"))
                            .Add(crlb.newObject("CrystalDecisions.Shared.NameValuePair2", "OLE DB Services", "-5"))
                            .Add(crlb.newObject("CrystalDecisions.Shared.NameValuePair2", "Provider", "SQLNCLI11"))
                            .Add(crlb.newObject("CrystalDecisions.Shared.NameValuePair2", "Use DSN Default Properties", "False"))


                            If sqlAuthMode = "W" Then
                                .Add(crlb.newObject("CrystalDecisions.Shared.NameValuePair2", "Integrated Security", "True"))
                            Else
                                .Add(crlb.newObject("CrystalDecisions.Shared.NameValuePair2", "Integrated Security", "False"))
                            End If
                        End With
                    Case "QE_ServerDescription"
                        oldParm.Value = hpr5conn.source
                    Case "QE_SQLDB"
                        oldParm.Value = True
                    Case "SSO Enabled"
                        oldParm.Value = False
                    Case Else
                        ' Unrecognised attributes keep their value. When a debugger is attached,
                        ' execution halts here so the new name can be inspected.
                        If System.Diagnostics.Debugger.IsAttached Then Stop
                End Select

            Next counter
        Catch ex As Exception
            ' A failure stops the loop at that attribute, shows the message and returns normally,
            ' leaving the attributes after it unchanged.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdExportBaustein_Click(sender As Object, e As EventArgs) Handles cmdExportBaustein.Click
        ' The export tool gets the connection string as its only argument. If the file is missing,
        ' the click does nothing.
        Dim prgPath As String = Path.Combine(getProgramData(), "HPRExport.exe")

        If File.Exists(prgPath) Then
            Process.Start(prgPath, hpr5conn.ConnStr)
        End If
    End Sub

    'Prüft, ob erwartete Objekte aus den Berichten in der Datenbank vorhanden sind
    Private Function checkDB() As String
        Dim sb As New StringBuilder
        Dim dt As DataTable
        Dim ds As clsMultiDS
        Dim rptDocument As Object = Nothing
        Dim reportName As String

        reportName = getReportFileName(cmbReports.Text)

        If reportName.Length = 0 Then
            Return "Bericht nicht gefunden."
        End If

        If File.Exists(reportName) = False Then
            Return $"Reportdatei '{reportName}' ist nicht vorhanden."
        End If

        ' The form stays disabled during the scan. Finally re-enables it and closes the report on
        ' every exit path, including errors.
        Me.Enabled = False

        Try
            rptDocument = crlb.newObject("CrystalDecisions.CrystalReports.Engine.ReportDocument", Nothing)
            rptDocument.FileName = reportName

            For Each crxTable In rptDocument.Database.Tables
                ' The WHERE 1=2 filter returns no rows, so only the column schema is fetched.
                ' Doubling ] keeps a name like a]b valid as [a]]b].
                ds = New clsMultiDS("Select * from [" & CStr(crxTable.Name).Replace("]", "]]") & "] WHERE 1=2", crxTable.Name, hpr5conn, False, Nothing, False)
                dt = ds.DataTable(crxTable.Name)

                For Each crxField In crxTable.Fields
                    ' Each report field without a matching column is listed as Table.Field on its
                    ' own line.
                    If Not dt.Columns.Contains(crxField.Name) Then
                        sb.AppendLine(crxTable.Name & "." & crxField.Name)
                    End If
                Next
            Next

            ' Only direct subreports are scanned, using the same check as the main report.
            For Each subReport As Object In rptDocument.Subreports
                For Each crxTable In subReport.Database.Tables
                    ds = New clsMultiDS("Select * from [" & CStr(crxTable.Name).Replace("]", "]]") & "] WHERE 1=2", crxTable.Name, hpr5conn, False, Nothing, False)
                    dt = ds.DataTable(crxTable.Name)

                    For Each crxField In crxTable.Fields
                        If Not dt.Columns.Contains(crxField.Name) Then
                            sb.AppendLine(crxTable.Name & "." & crxField.Name)
                        End If
                    Next
                Next
            Next
            If sb.Length = 0 Then
                sb.Append("Keine Abweichungen in der Datenbank vorhanden")
            End If
            Return sb.ToString
        Catch ex As Exception
            ' On an error, its message is returned instead of the list collected so far.
            Return ex.Message
        Finally
            Me.Enabled = True
            If rptDocument IsNot Nothing Then
                rptDocument.Close()
            End If
        End Try
    End Function

    Friend Function getReportFields(ByVal reportDocument As Object, ByVal tableName As String) As String
        ' Static keeps the cache alive between calls on this form instance. The key joins the file
        ' name and the table name with no separator.
        Static fieldcache As New Collection
        Dim fields As String = ""
        Dim key As String = reportDocument.FileName & tableName
        Dim report As Object

        If fieldcache.Contains(key) = True Then
            Return fieldcache.Item(key)
        End If

        ' Known tables start from a fixed base list. Every entry ends with a comma so later names
        ' can be appended directly.
        Select Case tableName.ToLower
            Case "person"
                fields = getPErsonFields()
            Case "perserg"
                fields = "persid,atzPrognose,mntelBH, ergArNurAktiver,mitPrognose,ergBarwertAtz,ergTeilwertBeihilfe,atzAbfindunginrente,beihMitGD,jubiMitGD,jubiPrognose,"
            Case "persdyn"
                fields = getPErsDynFields()
            Case "perserg2"
                fields =
                    "persid,ergFlukPension,ergFlukBeih,ergFlukJubi,RTmodqxaa ,RTmodIX,RTmodsx,RTmodhx,RTmodqxr,RTmodqxw," &
                    "RTmodyx,RTmodqxi,altersverschiebung,RTanzJahrTrend,rente45dj,projektionsende,"
            Case "perstw"
                fields =
                    "PersTW.PersId,PersTW.Stichtag,PersTW.bwg2,PersTW.twg2,PersTW.Rechenzins,PersTW.isANW,PersTW.atzeinmalaufw,PersTW.atzaufstck,PersTW.twj,PersTW.atz,PersTW.AlterAmSt,"
            Case "mandant"
                fields = "id,"
                ' With SQLBestand 0 the list becomes "id,SQLBestand,textnr,", and with -1 it is
                ' "id,textnr,".
                If rechengrundlagen.SQLBestand > -1 Then
                    fields = fields & "SQLBestand,"
                End If
                fields = fields & "textnr,"
            Case Else
        End Select

        ' Each helper takes the accumulated list and returns it extended. Subreports add their
        ' fields and links first, followed by the main report's links, sorts, parameter links,
        ' formulas and record selection.
        fields = getreportField(fields, reportDocument, tableName)

        For Each report In reportDocument.Subreports
            fields = getreportField(fields, report, tableName)
            fields = getLinkFields(fields, report, tableName)
        Next

        fields = getLinkFields(fields, reportDocument, tableName)
        fields = getSortFields(fields, reportDocument, tableName)
        fields = getLinkParameterFields(fields, reportDocument, tableName)
        fields = getFormulaFields(fields, reportDocument, tableName)
        fields = getReocordSelectionFields(fields, reportDocument, tableName)

        ' The trailing comma is dropped before caching, so "id,textnr," is stored as "id,textnr".
        ' A list with nothing in it is cached as well, so it is not rebuilt.
        If fields = "" Then
            fieldcache.Add("", key)
        Else
            fieldcache.Add(fields.Substring(0, fields.Length - 1), key)
        End If

        ' The first call and every later cached call return the same stored string.
        Return fieldcache.Item(key)
    End Function

End Class

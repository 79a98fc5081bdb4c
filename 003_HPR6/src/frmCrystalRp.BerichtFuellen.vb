' Builds a Crystal Reports ReportDocument for a report title and category, and returns Nothing
' whenever no usable report can be prepared. The file comes from getReportFileName. The server
' name of the document's first data source connection decides how data is supplied: either as a
' DataSet filled by fillMDS or by a builder chosen by report file name, or by logon info applied
' to every table of the report and its subreports. The form fields zufPr, zufATZ,
' sqlServerWithDataset, isDSPrintServer and mdsReport are set along the way. Several special
' reports return right after their own putReportParams call. The rest go on to a shared tail that
' adjusts the person sort field, sets the parameters again with the rights flag and calls
' checkVersion.
Option Strict Off
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO

Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns Nothing in these cases: the path is empty, the file is missing, fillMDS returns
    ''' Nothing, the file is hpr5k02/hpr5k03, the outer Catch fires, or the final putReportParams
    ''' returns False. The branches for hpr605e, person years and numeric Mandant convert actMandant
    ''' with CInt or CLng, so actMandant must be numeric text when kategorie is "Mandant" there.
    ''' </summary>
    Friend Function fill_report(ByVal actMandant As String, ByVal reportTitle As String, ByVal kategorie As String,
                                ByVal mdsAktuellePerson As clsMultiDS) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim reportDoc As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim e_Rechte As String
        ' e_Rechte reaches only the final putReportParams call. The branches that return early
        ' pass an empty string in that position instead.
        If reportTitle = "Ergebnis" Then
            e_Rechte = "J"
        Else
            e_Rechte = "N"
        End If
        ' An empty path returns Nothing without a message, unlike a path whose file does not
        ' exist.
        Dim repPath As String = getReportFileName(reportTitle)
        If repPath.Length = 0 Then
            Return Nothing
        End If
        If Not File.Exists(repPath) Then
            show_msg("Reportdatei '" & repPath & "' ist nicht vorhanden.", Nothing, True, MsgBoxStyle.Exclamation)
            Return Nothing
        End If
        ' For example, "C:\App\reports\hpr605.rpt" gives "hpr605.rpt".
        Dim repName As String = Path.GetFileName(repPath)
        Try
            ' Setting FileName loads the report. From here to the end of the Select, any exception
            ' not caught by an inner Try lands in the outer Catch. That Catch shows the error,
            ' closes and disposes the document and returns Nothing.
            reportDoc.FileName = repPath
            If GlobalVars.isDebugMode Then lblStatus.Text = repName
            'Report öffnen und Datenquelle zuordnen
            If Not Me.zufPr Then
                If repPath.EndsWith("Velnoto.RPT", StringComparison.CurrentCultureIgnoreCase) Then
                    persTwZufPrintPR()
                    Me.zufPr = True
                End If
                If repPath.EndsWith("GutachtenPlanung.RPT", StringComparison.CurrentCultureIgnoreCase) Then
                    persTwZufPrintPR()
                    Me.zufPr = True
                End If
            End If
            If Not Me.zufATZ AndAlso repPath.EndsWith("HPR656.RPT", StringComparison.CurrentCultureIgnoreCase) Then
                persTwZufPrintATZ()
                Me.zufATZ = True
            End If

            ' Only connection 0 is examined. Lower-cased endings .mdb, .hpr and .accdb, and the
            ' exact name "dsPrintServer", set sqlServerWithDataset. Only "dsPrintServer" also sets
            ' isDSPrintServer. Any other name clears both flags. For example, a report stored
            ' against "X.MDB" on a non-Access connection shows "mdb > SQL Server".
            If (reportDoc.DataSourceConnections(0).ServerName.ToLower.EndsWith(".mdb")) Then
                'Microsoft Access
                Me.sqlServerWithDataset = True
                Me.isDSPrintServer = False

                If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                    lblStatus.Text = "mdb > Access"
                Else
                    lblStatus.Text = "mdb > SQL Server"
                End If
            ElseIf (reportDoc.DataSourceConnections(0).ServerName.ToLower.EndsWith(".hpr")) Then
                'Microsoft Access
                Me.sqlServerWithDataset = True
                Me.isDSPrintServer = False

                If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                    lblStatus.Text = "mdb > Access"
                Else
                    lblStatus.Text = "mdb > SQL Server"
                End If
            ElseIf (reportDoc.DataSourceConnections(0).ServerName.ToLower.EndsWith(".accdb")) Then
                'Microsoft Access
                Me.sqlServerWithDataset = True
                Me.isDSPrintServer = False

                If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                    lblStatus.Text = "accdb > Access"
                Else
                    lblStatus.Text = "accdb > SQL Server"
                End If
            ElseIf (reportDoc.DataSourceConnections(0).ServerName = "dsPrintServer") Then
                'Verbindung über eine Microsoft Access Datei im Server
                Me.isDSPrintServer = True
                Me.sqlServerWithDataset = True

                If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                    lblStatus.Text = "ds > Access"
                Else
                    lblStatus.Text = "ds > SQL Server"
                End If
            Else
                'Verbindung direkt zum Sql Server
                Me.sqlServerWithDataset = False
                Me.isDSPrintServer = False
                lblStatus.Text = "SQL Server Direct"
            End If

            ' The lower-cased name "dszuf" matches none of the cases above, so both flags are
            ' False at this point. getZufDS receives the Mandant, or -1 for every other category.
            ' The branch returns early, so the sort adjustment and the final putReportParams with
            ' e_Rechte are skipped.
            If reportDoc.DataSourceConnections(0).ServerName.ToLower = "dszuf" Then
                'Spezieller Report: Hier wird ein xml - Dataset gefüllt, und dieses als Datengrundlage verwendet
                If kategorie = "Mandant" Then
                    reportDoc.SetDataSource(getZufDS(actMandant))
                Else
                    reportDoc.SetDataSource(getZufDS(-1))
                End If

                putReportParams(reportDoc, repName, "", reportTitle)
                Dim logonInfo As New TableLogOnInfo
                logonInfo.ConnectionInfo.DatabaseName = DATA_MDB
                logonInfo.ConnectionInfo.UserID = ""
                logonInfo.ConnectionInfo.Password = hppw()

                ' The same logon info, built from DATA_MDB and hppw(), goes to every table of the
                ' main report.
                For Each scrTbl As Table In reportDoc.Database.Tables
                    scrTbl.ApplyLogOnInfo(logonInfo)
                Next


                ' Each subreport gets the "-1" filter before its tables receive the same logon
                ' info.
                For Each rdoc As CrystalDecisions.CrystalReports.Engine.ReportDocument In reportDoc.Subreports
                    Me.AddFilter("-1", rdoc)
                    For Each scrTbl As Table In rdoc.Database.Tables
                        scrTbl.ApplyLogOnInfo(logonInfo)
                    Next
                Next
                Return reportDoc

            ElseIf repName.ToLower = "torlalin1.rpt" Then
                'Spezieller Report: Hier wird ein xml - Dataset gefüllt, und dieses als Datengrundlage verwendet
                Dim ds As dsTORLALIN
                ' The data set from getHochrechnungMDS is bound only to the main report;
                ' setMDStoSubreport is not called here, unlike the person-year reports below.
                ' Categories other than Mandant pass -1.
                If kategorie = "Mandant" Then
                    ds = getHochrechnungMDS(actMandant, False)
                    reportDoc.SetDataSource(ds)
                Else
                    ds = getHochrechnungMDS(-1, False)
                    reportDoc.SetDataSource(ds)
                End If

                putReportParams(reportDoc, "torlalin1.rpt", "", reportTitle)
                Return reportDoc
            ElseIf repName.ToLower = "hpr605e.rpt" Then
                'Spezieller Report: Hier wird ein xml - Dataset gefüllt, und dieses als Datengrundlage verwendet
                If kategorie = "Mandant" Then
                    reportDoc.SetDataSource(fillDSVektoren(CInt(actMandant), -1))
                ElseIf kategorie = "Person" Then
                    ' The Person category takes the id from the first row of the Person table in
                    ' mdsAktuellePerson, so that table must hold at least one row.
                    reportDoc.SetDataSource(fillDSVektoren(-1, CInt(mdsAktuellePerson.DataTable("Person").Rows(0)("id"))))
                Else
                    reportDoc.SetDataSource(fillDSVektoren(-1, -1))
                End If
            ElseIf repName.ToLower = "hpr609.rpt" Then
                'Spezieller Report: Hier wird ein xml - Dataset gefüllt, und dieses als Datengrundlage verwendet
                Dim ds As dsTORLALIN
                ' The second argument is fixed at False. The Barwerte checkbox supplies the third
                ' argument for every category.
                If kategorie = "Mandant" Then
                    ds = getTeilwertEntwicklungMDS(actMandant, False, chkBarwerte.Checked)
                    reportDoc.SetDataSource(ds)
                Else
                    ds = getTeilwertEntwicklungMDS(-1, False, chkBarwerte.Checked)
                    reportDoc.SetDataSource(ds)
                End If

                setMDStoSubreport(reportDoc, ds)
                putReportParams(reportDoc, "hpr609.rpt", "", reportTitle)
                Return reportDoc
            ElseIf repName.ToLower = "hpr608.rpt" Then
                'Spezieller Report: Hier wird ein xml - Dataset gefüllt, und dieses als Datengrundlage verwendet
                Dim ds As dsTORLALIN
                ' Differs from hpr609 only in the second argument: True for Mandant, and the
                ' chkJeMandant checkbox for all other categories.
                If kategorie = "Mandant" Then
                    ds = getTeilwertEntwicklungMDS(actMandant, True, chkBarwerte.Checked)
                    reportDoc.SetDataSource(ds)
                Else

                    ds = getTeilwertEntwicklungMDS(-1, chkJeMandant.Checked, chkBarwerte.Checked)
                    reportDoc.SetDataSource(ds)
                End If

                setMDStoSubreport(reportDoc, ds)
                putReportParams(reportDoc, "hpr608.rpt", "", reportTitle)
                Return reportDoc
            ElseIf repName.ToLower = "hpr618.rpt" Then
                'Spezieller Report: Hier wird ein xml - Dataset gefüllt, und dieses als Datengrundlage verwendet
                Dim ds As dsTORLALIN
                ' hpr618 and hpr619 are prepared identically. The Mandant is converted with CLng,
                ' and other categories take chkJeMandant.
                If kategorie = "Mandant" Then
                    ds = getTeilwertEntwicklungBeihMDS(CLng(actMandant), True)
                    reportDoc.SetDataSource(ds)
                Else
                    ds = getTeilwertEntwicklungBeihMDS(-1, chkJeMandant.Checked)
                    reportDoc.SetDataSource(ds)
                End If

                setMDStoSubreport(reportDoc, ds)
                putReportParams(reportDoc, "hpr618.rpt", "", reportTitle)
                Return reportDoc
            ElseIf repName.ToLower = "hpr619.rpt" Then
                'Spezieller Report: Hier wird ein xml - Dataset gefüllt, und dieses als Datengrundlage verwendet
                Dim ds As dsTORLALIN
                If kategorie = "Mandant" Then
                    ds = getTeilwertEntwicklungBeihMDS(CLng(actMandant), True)
                    reportDoc.SetDataSource(ds)
                Else
                    ds = getTeilwertEntwicklungBeihMDS(-1, chkJeMandant.Checked)
                    reportDoc.SetDataSource(ds)
                End If

                setMDStoSubreport(reportDoc, ds)
                putReportParams(reportDoc, "hpr619.rpt", "", reportTitle)
                Return reportDoc
            ElseIf repName.ToLower = "hpr605.rpt" OrElse repName.ToLower = "torromex bayern.rpt" Then

                Try

                    ' Always passes False as the last argument, whatever isDSPrintServer holds.
                    ' The result stays in the mdsReport field afterwards, whereas the Bestand and
                    ' default paths reset it to Nothing.
                    mdsReport = fillMDS(actMandant, reportDoc, kategorie, mdsAktuellePerson, False)
                    If mdsReport Is Nothing Then
                        Return Nothing
                    End If

                    reportDoc.SetDataSource(mdsReport.DataSet)
                    setMDStoSubreport(reportDoc, mdsReport.DataSet)

                Catch ex As Exception
                    ' A failure is only shown in a message box. Control then continues to the
                    ' shared tail with whatever data source was set.
                    MsgBox(ex.Message)
                End Try

            ElseIf repName.ToLower = "hpr699.rpt" Then
                'Spezieller Report: Hier wird ein xml - Dataset gefüllt, und dieses als Datengrundlage verwendet
                Dim ds As New dsTechnRentnerZuVersEmpfänger
                ' The loop runs from 0 to jahre inclusive. With the default "5" it examines six
                ' dates: Stichtag and Stichtag plus one to five years.
                Dim jahre As Integer = CInt(sysparFNC.getSysPar("AnzTeilwertZeilen", "5"))

                ' Loads the complete Person, Mandant and PersTw tables. Rows(0) below requires
                ' RechengrundlagenAllgemein to hold at least one Stichtag.
                Dim mdsHpr As New clsMultiDS("SELECT * FROM Person", "Person", GlobalVars.hpr5Conn, False, Nothing, False)
                mdsHpr.Add("SELECT * FROM Mandant", "Mandant", False, Nothing, False)
                mdsHpr.Add("SELECT * FROM PersTw", "PersTw", False, Nothing, False)
                mdsHpr.Add("SELECT Stichtag FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", False, Nothing, False)
                Dim dvPers As DataView = mdsHpr.DataTable("Person").DefaultView
                Dim dvMan As DataView = mdsHpr.DataTable("Mandant").DefaultView
                Dim dvPersTw As DataView = mdsHpr.DataTable("PersTw").DefaultView
                Dim st As Date = CDate(mdsHpr.DataTable("RechengrundlagenAllgemein").Rows(0)(0))
                ' Table 1 of the data set receives a single row holding the Stichtag.
                Dim zRow As DataRow = ds.Tables(1).NewRow
                zRow(0) = st
                ds.Tables(1).Rows.Add(zRow)
                Dim mid As Integer = -1
                ' mid stays -1 for every category other than Mandant and is passed unchanged for
                ' each date.
                If kategorie = "Mandant" Then mid = CInt(actMandant)
                For i As Integer = 0 To jahre
                    Dim technrid As Date = st.AddYears(i)
                    Dim technrIDS As List(Of Integer) = technRentnerToVersEmpfaenger(technrid, mid)
                    For Each id As Integer In technrIDS
                        ' A linear scan keeps each person once, with the values from the first
                        ' date that returned them. For example, if person 17 is returned for
                        ' Stichtag and for Stichtag plus one year, only the row for Stichtag is
                        ' added.
                        Dim found As Boolean = False
                        For Each r As DataRow In ds.Tables(0).Rows
                            If r("ID") = id Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            Dim ntr As DataRow = ds.Tables(0).NewRow
                            ' Each view is narrowed to one person, that person's PersTw row at the
                            ' date, and its Mandant. Index 0 on each view assumes every filter
                            ' matches at least one row.
                            dvPers.RowFilter = "ID=" & id
                            dvPersTw.RowFilter = "PersId=" & id & " AND Stichtag='" & technrid & "'"
                            dvMan.RowFilter = "ID=" & dvPers(0)("MID")
                            ntr("ID") = id
                            ntr("PersNr") = dvPers(0)("PersNr")
                            ntr("Name") = dvPers(0)("Name")
                            ntr("MandantName") = dvMan(0)("MandantName")
                            ntr("Teilwert") = dvPersTw(0)("twg")
                            ntr("Barwert") = dvPersTw(0)("bwg")
                            ntr("Stichtag") = technrid
                            ds.Tables(0).Rows.Add(ntr)
                        End If
                    Next
                Next

                reportDoc.SetDataSource(ds)
                putReportParams(reportDoc, "hpr699.rpt", "", reportTitle)
                Return reportDoc
            ElseIf repName.ToLower = "hpr5k03.rpt" OrElse repName.ToLower = "hpr5k02.rpt" Then
                ' These two files never produce a report here. The document is closed and disposed
                ' before Nothing is returned.
                reportDoc.Close()
                reportDoc.Dispose()
                Return Nothing
            Else

                ' The case is chosen from the combo box text, not from the kategorie parameter.
                ' kategorie is still what fillMDS receives.
                Select Case cmbKategorie.Text
                    Case "Bestand"
                        ' Builds Crystal selection-formula parts. Single quotes in the user text
                        ' are doubled. A SQLBestand of -1 adds no restriction. For example, filter
                        ' 1 "A%", filter 2 empty and SQLBestand 3 give "{person.zusatzinfo1}
                        ' like'A%' AND {Mandant.SQLBestand}=3".
                        Dim zusatzFilter As String = ""
                        Dim zusatzFilterer As String = ""
                        If Not Me.txtFilter1.Text.Trim = "" Then
                            zusatzFilter = "{person.zusatzinfo1} like'" & Me.txtFilter1.Text.Replace("'", "''") & "'"
                        End If
                        If Not Me.txtFilter2.Text.Trim = "" Then
                            zusatzFilterer = "{person.zusatzinfo2} like'" & Me.txtFilter2.Text.Replace("'", "''") & "'"
                            If zusatzFilter = "" Then
                                zusatzFilter = zusatzFilterer
                            Else
                                zusatzFilter &= " AND " & zusatzFilterer
                            End If
                        End If
                        If sqlServer.SQLBestand > -1 Then
                            If zusatzFilter = "" Then
                                zusatzFilter = "{Mandant.SQLBestand}=" & sqlServer.SQLBestand
                            Else
                                zusatzFilter &= " AND {Mandant.SQLBestand}=" & sqlServer.SQLBestand
                            End If

                        End If
                        If zusatzFilter <> "" Then
                            ' The existing formula is kept and ANDed with the new filter. Both
                            ' sides are wrapped in parentheses so that an OR inside either one
                            ' keeps its meaning.
                            If reportDoc.DataDefinition.RecordSelectionFormula.Trim.Length = 0 Then
                                reportDoc.DataDefinition.RecordSelectionFormula = zusatzFilter
                            Else
                                reportDoc.DataDefinition.RecordSelectionFormula = "(" & zusatzFilter & ") AND " &
                                                                                  "(" & reportDoc.DataDefinition.RecordSelectionFormula & ")"
                            End If
                        End If


                        ' For non-Access connections, the flag set above chooses between binding a
                        ' DataSet and logonServerRep.
                        If Not (hpr5Conn.server = HPRDB.serverTyp.ACCESS) Then

                            'MDS wird verwendet, wenn sqlServerWithDataset gesetzt ist
                            If sqlServerWithDataset Then
                                Try
                                    ' The DataSet is bound to the document, to each of its tables
                                    ' and to the subreports, and then mdsReport is cleared. On
                                    ' failure the document is closed and disposed and Nothing is
                                    ' returned, unlike the Mandant case.
                                    mdsReport = fillMDS(actMandant, reportDoc, kategorie, mdsAktuellePerson, Me.isDSPrintServer)
                                    If mdsReport Is Nothing Then
                                        Return Nothing
                                    End If
                                    reportDoc.SetDataSource(mdsReport.DataSet)

                                    For Each scrTbl As Table In reportDoc.Database.Tables
                                        scrTbl.SetDataSource(mdsReport.DataSet)
                                    Next
                                    setMDStoSubreport(reportDoc, mdsReport.DataSet)
                                    mdsReport = Nothing

                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                    reportDoc.Close()
                                    reportDoc.Dispose()
                                    Return Nothing
                                End Try
                            Else
                                logonServerRep(reportDoc)
                            End If
                        Else
                            ' On an Access connection, getLogOnInfo is called once for each table
                            ' of the main report and of every subreport.
                            Dim j As Table
                            For Each j In reportDoc.Database.Tables
                                j.ApplyLogOnInfo(getLogOnInfo())
                            Next

                            For Each rdoc As CrystalDecisions.CrystalReports.Engine.ReportDocument In reportDoc.Subreports
                                For Each scrTbl As Table In rdoc.Database.Tables
                                    scrTbl.ApplyLogOnInfo(getLogOnInfo())
                                Next
                            Next
                        End If

                        ' After the data is bound, the main report and each subreport get the "-1"
                        ' filter. DoEvents lets the form handle pending messages, such as
                        ' repainting lblStatus.
                        Me.AddFilter("-1", reportDoc)

                        For Each rdoc As CrystalDecisions.CrystalReports.Engine.ReportDocument In reportDoc.Subreports
                            Me.AddFilter("-1", rdoc)
                        Next
                        Windows.Forms.Application.DoEvents()

                    Case "Mandant"

                        ' The connection handling matches Bestand, without the extra selection
                        ' formula. Here a fillMDS exception only shows a message, and processing
                        ' goes on.
                        If Not (hpr5Conn.server = HPRDB.serverTyp.ACCESS) Then
                            If sqlServerWithDataset Then
                                Try
                                    mdsReport = fillMDS(actMandant, reportDoc, kategorie, mdsAktuellePerson, Me.isDSPrintServer)
                                    If mdsReport Is Nothing Then
                                        Return Nothing
                                    End If
                                    reportDoc.SetDataSource(mdsReport.DataSet)
                                    setMDStoSubreport(reportDoc, mdsReport.DataSet)
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                End Try
                            Else
                                logonServerRep(reportDoc)
                            End If
                        Else
                            ' With Option Strict Off, ApplyLogOnInfo on an Object variable is
                            ' bound at run time.
                            For Each j As Object In reportDoc.Database.Tables
                                j.ApplyLogOnInfo(getLogOnInfo())
                            Next

                            For Each rdoc As CrystalDecisions.CrystalReports.Engine.ReportDocument In reportDoc.Subreports
                                For Each scrTbl As Table In rdoc.Database.Tables
                                    scrTbl.ApplyLogOnInfo(getLogOnInfo())
                                Next
                            Next
                        End If

                        ' The Mandant filter is applied to the subreports first and then to the
                        ' main report.
                        For Each rdoc As CrystalDecisions.CrystalReports.Engine.ReportDocument In reportDoc.Subreports
                            Me.AddFilter(actMandant, rdoc)
                        Next

                        Me.AddFilter(actMandant, reportDoc)

                    Case Else

                        Try

                            ' Every other category always goes through fillMDS, whatever the
                            ' server type or sqlServerWithDataset.
                            mdsReport = fillMDS(actMandant, reportDoc, kategorie, mdsAktuellePerson, Me.isDSPrintServer)
                            If mdsReport Is Nothing Then
                                Return Nothing
                            End If
                            reportDoc.SetDataSource(mdsReport.DataSet)
                            setMDStoSubreport(reportDoc, mdsReport.DataSet)
                            mdsReport = Nothing

                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                End Select
            End If
        Catch ex As Exception
            show_msg("Fehler beim Öffnen des Reports: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
            reportDoc.Close()
            reportDoc.Dispose()
            Return Nothing
        End Try

        ' For a table named Person, the first sort field on person.name or person.persnr is
        ' pointed at Name when PersSort is "A", which is the default, and at PersNr otherwise.
        ' Exit For stops after that first match. The empty Catch blocks leave the sort unchanged
        ' when a field cannot be set.
        Try
            Dim dbTbl As Table
            For Each dbTbl In reportDoc.Database.Tables
                If dbTbl.Name = "Person" Then
                    Dim persSort As String = sysparFNC.getSysPar("PersSort", "A")
                    Dim s As SortField
                    For Each s In reportDoc.DataDefinition.SortFields
                        If s.Field.FormulaName.ToLower = "{person.name}" Or s.Field.FormulaName.ToLower = "{person.persnr}" Then
                            If persSort = "A" Then
                                Try
                                    s.Field = reportDoc.Database.Tables("Person").Fields("Name")
                                Catch ex As Exception
                                End Try
                            Else
                                Try
                                    s.Field = reportDoc.Database.Tables("Person").Fields("PersNr")
                                Catch ex As Exception
                                End Try
                            End If
                            Exit For
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try


        ' This is the only place e_Rechte reaches the parameters. A False result discards the
        ' prepared document and returns Nothing.
        If Not putReportParams(reportDoc, repName, e_Rechte, reportTitle) Then Return Nothing

        ' checkVersion receives the file name, the document and a message that includes the
        ' release from getRelease.
        checkVersion(repName, reportDoc, "Dieser Ausdruck gehört nicht zur Version HPR " & getRelease())

        Return reportDoc
    End Function

End Class

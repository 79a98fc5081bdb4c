' Builds a Crystal Reports report document for a chosen report title, fills it with data and
' returns it for display, or returns Nothing when the report cannot be prepared. fill_report finds
' the report file and runs one-time preparation for certain file names, guarded by the zufPr and
' zufATZ flags. It then reads the first data source connection's server name to set the shared
' sqlServerWithDataset and isDSPrintServer flags, which the later branches depend on. A known
' report file name selects a specialised dataset builder; any other file takes a path chosen by
' the category combo box text, which binds a dataset, logs onto the server, or applies logon info
' per table and adds filters. Reports that fall through that selection get the person sort order
' from a system parameter and a final putReportParams call, whose result decides whether the
' document is returned.
Imports System.IO

Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

#Region "Code from frmXxx"

    ''' <summary>
    ''' Callers must treat Nothing as "nothing to show". It comes back for an empty file name, a
    ''' missing file, a Nothing dataset, the two excluded report names, any exception while opening,
    ''' or a False result from the last putReportParams. The document is held in reportDocument
    ''' rather than a local, and that is replaced on every call.
    ''' </summary>
    Friend Function fill_report(ByVal actMandant As String, _
                                ByVal reportTitle As String, _
                                ByVal kategorie As String, _
                                ByVal mdsAktuellePerson As clsMultiDS) As Object

        ' Created by name through crlb.newObject; the members used on it below are the
        ' ReportDocument ones and are resolved at run time.
        reportDocument = crlb.newObject("CrystalDecisions.CrystalReports.Engine.ReportDocument", Nothing)
        Dim currentTable As Object

        ' rptDatGeändert reaches only the final putReportParams call, so every branch that returns
        ' early passes "" in its place.
        Dim rptDatGeändert As String
        If reportTitle = "Ergebnis" Then
            rptDatGeändert = "J"
        Else
            rptDatGeändert = "N"
        End If


        ' An empty name ends the call silently, while a name whose file is missing shows a message
        ' first.
        Dim report As String = getReportFileName(reportTitle)
        If report.Length = 0 Then
            Return Nothing
        End If

        If Not File.Exists(report) Then
            MessageBox.Show("Reportdatei '" & report & "' ist nicht vorhanden.")
            Return Nothing
        End If

        ' repName keeps only the file name with extension, e.g. a full path ending in \hpr609.rpt
        ' gives "hpr609.rpt", which the Select below compares in lower case.
        Dim repName As String = Path.GetFileName(report)

        Dim logoninfo As Object


        Try
            reportDocument.FileName = report

            If isDebugMode Then
                lblStatus.Text = repName
            End If

            ' The flags limit each preparation call to once while they stay True: after an
            ' Aachen.RPT run sets zufPr, a later GutachtenPlanung.RPT does not call
            ' persTwZufPrintPR again. The test is a case-insensitive suffix, so any name ending in
            ' Aachen.rpt matches.
            If Not zufPr Then
                If report.EndsWith("Aachen.RPT", StringComparison.CurrentCultureIgnoreCase) Then
                    persTwZufPrintPR()
                    zufPr = True
                End If
                If report.EndsWith("GutachtenPlanung.RPT", StringComparison.CurrentCultureIgnoreCase) Then
                    persTwZufPrintPR()
                    zufPr = True
                End If
            End If

            If Not zufATZ Then
                If report.EndsWith("HPR656.RPT", StringComparison.CurrentCultureIgnoreCase) Then
                    persTwZufPrintATZ()
                    zufATZ = True
                End If
            End If


            ' Only the first connection is inspected. Extension tests use the lowercased name, but
            ' "dsPrintServer" is matched case-sensitively. The .hpr case shows the same "mdb"
            ' status text as .mdb. A report with no connection throws here and is caught by the
            ' outer Catch.
            If reportDocument.DataSourceConnections(0).ServerName.ToLower.EndsWith(".mdb") Then
                sqlServerWithDataset = True
                isDSPrintServer = False
                If hpr5conn.server <> serverTyp.ACCESS Then
                    lblStatus.Text = "mdb > SQL Server"
                Else
                    lblStatus.Text = "mdb > Access"
                End If

            ElseIf reportDocument.DataSourceConnections(0).ServerName.ToLower.EndsWith(".hpr") Then
                sqlServerWithDataset = True
                isDSPrintServer = False
                If hpr5conn.server <> serverTyp.ACCESS Then
                    lblStatus.Text = "mdb > SQL Server"
                Else
                    lblStatus.Text = "mdb > Access"
                End If

            ElseIf reportDocument.DataSourceConnections(0).ServerName.ToLower.EndsWith(".accdb") Then
                sqlServerWithDataset = True
                isDSPrintServer = False
                If hpr5conn.server <> serverTyp.ACCESS Then
                    lblStatus.Text = "accdb > SQL Server"
                Else
                    lblStatus.Text = "accdb > Access"
                End If

            ElseIf reportDocument.DataSourceConnections(0).ServerName = "dsPrintServer" Then
                isDSPrintServer = True
                sqlServerWithDataset = True
                If hpr5conn.server <> serverTyp.ACCESS Then
                    lblStatus.Text = "ds > SQL Server"
                Else
                    lblStatus.Text = "ds > Access"
                End If
            Else
                sqlServerWithDataset = False
                isDSPrintServer = False
                lblStatus.Text = "SQL Server Direct"

            End If

            ' A server named dszuf (any case) takes its own path and returns inside it, so it
            ' skips the category handling, the sort step and the final parameter call.
            If reportDocument.DataSourceConnections(0).ServerName.ToLower = "dszuf" Then
                If kategorie = "Mandant" Then
                    reportDocument.SetDataSource(getZufDS(actMandant))
                Else
                    reportDocument.SetDataSource(getZufDS(-1))
                End If
                ' Parameters are set here with an empty rptDatGeändert.
                putReportParams(reportDocument, repName, "", reportTitle)

                ' logoninfo einrichten
                logoninfo = crlb.newObject("CrystalDecisions.Shared.TableLogOnInfo", Nothing)

                ' Tabellenliste des Reports ein Logonobjekt geben
                logoninfo.ConnectionInfo.DatabaseName = hpr5conn.db
                logoninfo.ConnectionInfo.UserID = ""
                logoninfo.ConnectionInfo.Password = hpr5conn.pw

                ' The one logoninfo object is applied to every table of the main report and of
                ' each subreport; each subreport also gets AddFilter with "-1".
                For Each currentTable In reportDocument.Database.Tables
                    currentTable.ApplyLogOnInfo(logoninfo)
                Next

                ' und auch den einzelnen Subreports
                For Each currentReport As Object In reportDocument.Subreports
                    AddFilter("-1", currentReport)
                    For Each currentTable In currentReport.Database.Tables
                        currentTable.ApplyLogOnInfo(logoninfo)
                    Next
                Next
                Return reportDocument
            End If

            ' Every case that ends in Return skips the person sort step below; the cases that do
            ' not return continue to it.
            Select Case repName.ToLower
                Case "torlalin1.rpt"
                    If kategorie = "Mandant" Then
                        ' As throughout this method, -1 is passed for every category other than
                        ' Mandant. CLng of non-numeric actMandant throws, and the outer Catch
                        ' returns Nothing.
                        Dim rpt As dsTORLALIN = TORLALIN.getHochrechnungMDS(CLng(actMandant), False)
                        reportDocument.SetDataSource(rpt)
                    Else
                        Dim rpt As dsTORLALIN = TORLALIN.getHochrechnungMDS(-1, False)
                        reportDocument.SetDataSource(rpt)
                    End If

                    putReportParams(reportDocument, "torlalin1.rpt", "", reportTitle)
                    Return reportDocument


                ' This case does not return, so it continues to the sort step and the final
                ' putReportParams with rptDatGeändert. The Person branch reads the id of the first
                ' Person row, and an empty table throws into the outer Catch.
                Case "hpr605e.rpt"
                    If kategorie = "Mandant" Then
                        reportDocument.SetDataSource(fillDSVektoren(CInt(actMandant), -1))
                    Else
                        If kategorie = "Person" Then
                            reportDocument.SetDataSource(fillDSVektoren(-1, CInt(mdsAktuellePerson.DataTable("Person").Rows(0)("id"))))
                        Else
                            reportDocument.SetDataSource(fillDSVektoren(-1, -1))
                        End If
                    End If

                ' hpr609 passes False as the second argument in both branches, whereas hpr608
                ' passes True for Mandant and the chkJeMandant state otherwise; both pass the
                ' chkBarwerte state.
                Case "hpr609.rpt"
                    Dim rpt As dsTORLALIN
                    If kategorie = "Mandant" Then
                        rpt = getTeilwertEntwicklungMDS(actMandant, False, chkBarwerte.Checked)
                        reportDocument.SetDataSource(rpt)
                    Else
                        rpt = getTeilwertEntwicklungMDS(-1, False, chkBarwerte.Checked)
                        reportDocument.SetDataSource(rpt)
                    End If
                    ' The same dataset bound to the main report is handed to setMDStoSubreport.
                    setMDStoSubreport(reportDocument, rpt)
                    putReportParams(reportDocument, "hpr609.rpt", "", reportTitle)
                    Return reportDocument

                Case "hpr608.rpt"
                    Dim rpt As dsTORLALIN
                    If kategorie = "Mandant" Then
                        rpt = getTeilwertEntwicklungMDS(actMandant, True, chkBarwerte.Checked)
                        reportDocument.SetDataSource(rpt)
                    Else
                        rpt = getTeilwertEntwicklungMDS(-1, chkJeMandant.Checked, chkBarwerte.Checked)
                        reportDocument.SetDataSource(rpt)
                    End If
                    setMDStoSubreport(reportDocument, rpt)
                    putReportParams(reportDocument, "hpr608.rpt", "", reportTitle)
                    Return reportDocument

                ' hpr618 and hpr619 differ only in the report name given to putReportParams.
                Case "hpr618.rpt"
                    Dim rpt As dsTORLALIN
                    If kategorie = "Mandant" Then
                        rpt = getTeilwertEntwicklungBeihMDS(CLng(actMandant), True)
                        reportDocument.SetDataSource(rpt)
                    Else
                        rpt = getTeilwertEntwicklungBeihMDS(-1, chkJeMandant.Checked)
                        reportDocument.SetDataSource(rpt)
                    End If
                    setMDStoSubreport(reportDocument, rpt)
                    putReportParams(reportDocument, "hpr618.rpt", "", reportTitle)
                    Return reportDocument

                Case "hpr619.rpt"
                    Dim rpt As dsTORLALIN
                    If kategorie = "Mandant" Then
                        rpt = getTeilwertEntwicklungBeihMDS(CLng(actMandant), True)
                        reportDocument.SetDataSource(rpt)
                    Else
                        rpt = getTeilwertEntwicklungBeihMDS(-1, chkJeMandant.Checked)
                        reportDocument.SetDataSource(rpt)
                    End If
                    setMDStoSubreport(reportDocument, rpt)
                    putReportParams(reportDocument, "hpr619.rpt", "", reportTitle)
                    Return reportDocument

                ' A Nothing result returns Nothing. An exception only shows its message and then
                ' falls through to the sort step and final parameters with whatever data was
                ' bound, rather than returning Nothing. fillMDS gets False as its last argument
                ' here.
                Case "hpr605.rpt", "vdw bayern.rpt"

                    Try
                        mdsReport = fillMDS(actMandant, reportDocument, kategorie, _
                                            mdsAktuellePerson, False)
                        If mdsReport Is Nothing Then
                            Return Nothing
                        End If
                        reportDocument.SetDataSource(mdsReport.DataSet)
                        setMDStoSubreport(reportDocument, mdsReport.DataSet)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

                ' This dataset is built in memory: one row per person id found over a run of
                ' yearly dates, carrying the person's values, mandant name, twg and bwg.
                Case "hpr699.rpt"
                    Dim teilwert As New dsTechnRentnerZuVersEmpfänger
                    ' The loop below is inclusive, so the default of 5 covers six dates, base date
                    ' plus 0 to 5 years.
                    Dim anzTWproPerson As Integer = CInt(sysparFNC.getSysPar("AnzTeilwertZeilen", CStr(5)))
                    Dim mds As New clsMultiDS("SELECT * FROM Person", "Person", hpr5conn, False, Nothing, False)
                    mds.Add("SELECT * FROM Mandant", "Mandant", False, Nothing, False)
                    mds.Add("SELECT * FROM PersTw", "PersTw", False, Nothing, False)
                    mds.Add("SELECT Stichtag FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", False, Nothing, False)
                    Dim views As DataView = mds.DataTable("Person").DefaultView
                    Dim viewM As DataView = mds.DataTable("Mandant").DefaultView
                    Dim viewT As DataView = mds.DataTable("PersTw").DefaultView
                    ' The first row of RechengrundlagenAllgemein gives the base date; an empty
                    ' table throws into the outer Catch.
                    Dim datStichtag As Date = CDate(mds.DataTable("RechengrundlagenAllgemein").Rows(0)(0))
                    ' Tables(1) gets a single row holding the base date in its first column.
                    Dim row As DataRow = teilwert.Tables(1).NewRow
                    row(0) = datStichtag
                    teilwert.Tables(1).Rows.Add(row)
                    Dim aID As Integer = -1
                    If kategorie = "Mandant" Then aID = CInt(actMandant)
                    For jahr As Integer = 0 To anzTWproPerson
                        Dim stichtag As Date = datStichtag.AddYears(jahr)
                        Dim ids As List(Of Integer)
                        ids = TechnRentnerZuVersorgungsempfaenger.technRentnerToVersEmpfaenger(stichtag, TechnRentnerZuVersorgungsempfaenger.stringToBundesland(TechnRentnerZuVersorgungsempfaenger.getBundesland(hpr5conn)), aID)
                        ' Each id is added only once, for the first date at which it appears; the
                        ' linear scan of Tables(0) skips it in later years.
                        For Each id As Integer In ids
                            Dim gibtEs As Boolean = False
                            For Each r1 As DataRow In teilwert.Tables(0).Rows
                                If r1("ID") = id Then gibtEs = True : Exit For
                            Next
                            If gibtEs = False Then
                                Dim newrow As DataRow = teilwert.Tables(0).NewRow
                                ' The three views are re-filtered on every pass, and each
                                ' RowFilter assignment replaces the previous one.
                                views.RowFilter = "ID=" & CStr(id)
                                ' The date in this filter is written in the invariant format, so
                                ' the match does not depend on the current culture. If no PersTw
                                ' row matches that person and date, viewT(0) throws and the outer
                                ' Catch aborts the whole report.
                                viewT.RowFilter = "PersId=" & CStr(id) & " AND Stichtag=#" & stichtag.ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                ' views(0) throws if no Person row has this id; the mandant is
                                ' then looked up through the person's MID.
                                viewM.RowFilter = "ID=" & views(0)("MID")
                                newrow.Item("ID") = id
                                newrow.Item("PersNr") = views(0)("PersNr")
                                newrow.Item("Name") = views(0)("Name")
                                newrow.Item("MandantName") = viewM(0)("MandantName")
                                newrow.Item("Teilwert") = viewT(0)("twg")
                                newrow.Item("Barwert") = viewT(0)("bwg")
                                newrow.Item("Stichtag") = stichtag
                                teilwert.Tables(0).Rows.Add(newrow)
                            End If
                        Next
                    Next
                    reportDocument.SetDataSource(teilwert)
                    putReportParams(reportDocument, "hpr699.rpt", "", reportTitle)
                    Return reportDocument

                ' These two names return Nothing without a message.
                Case "hpr5k03.rpt", "hpr5k02.rpt"
                    Return Nothing

                Case Else
                    ' This branch goes by the combo box text, not the kategorie parameter.
                    Select Case cmbKategorie.Text
                        Case "Bestand"

                            ' Anonymizing runs before any selection formula is added.
                            doAnonymize(reportDocument)
                            Dim sqlWhereMan As String
                            Dim sqlWherePers As String

                            sqlWherePers = ""
                            sqlWhereMan = ""

                            If txtFilter1.Text.Trim <> "" Then
                                ' Single quotes in the filter text are doubled, so O'B* becomes
                                ' like'O''B*'.
                                sqlWherePers = "{person.zusatzinfo1} like'" & txtFilter1.Text.Replace("'", "''") & "'"
                            End If

                            If txtFilter2.Text.Trim <> "" Then
                                sqlWhereMan = "{person.zusatzinfo2} like'" & txtFilter2.Text.Replace("'", "''") & "'"
                                If sqlWherePers = "" Then
                                    sqlWherePers = sqlWhereMan
                                Else
                                    sqlWherePers = sqlWherePers & " AND " & sqlWhereMan
                                End If
                            End If

                            ' Values of -1 or less add no condition. With filter 1 set to A* and
                            ' SQLBestand 3 the result is {person.zusatzinfo1} like'A*' AND
                            ' {Mandant.SQLBestand}=3.
                            If rechengrundlagen.SQLBestand > -1 Then
                                If sqlWherePers = "" Then
                                    sqlWherePers = "{Mandant.SQLBestand}=" & CStr(rechengrundlagen.SQLBestand)
                                Else
                                    sqlWherePers = sqlWherePers & " AND {Mandant.SQLBestand}=" & CStr(rechengrundlagen.SQLBestand)
                                End If
                            End If

                            If sqlWherePers <> "" Then
                                ' Wrapping both parts in parentheses keeps an OR inside the
                                ' report's own formula from escaping the added conditions.
                                If reportDocument.DataDefinition.RecordSelectionFormula.Trim().Length() = 0 Then
                                    reportDocument.DataDefinition.RecordSelectionFormula = sqlWherePers
                                Else
                                    reportDocument.DataDefinition.RecordSelectionFormula = "(" & sqlWherePers & ") AND (" & reportDocument.DataDefinition.RecordSelectionFormula & ")"
                                End If
                            End If


                            ' bei DB-direct wurde der default-MDB-Name via AddFilter schon gesetzt
                            ' bei einigen Reports geht das (noch) nicht
                            ' für die scheint es ganz so richtig zu sein

                            If repName.ToUpper = "HPR602T.RPT" Then
                                ' This report is forced onto the server logon path whatever its
                                ' connection said; the flag is set again from the connection on
                                ' the next call.
                                sqlServerWithDataset = False
                            End If

                            ' Three paths: non-Access with a dataset binds fillMDS data,
                            ' non-Access otherwise calls logonServerRep, and Access applies
                            ' getLogOnInfo to every table.
                            If hpr5conn.server <> serverTyp.ACCESS Then
                                If sqlServerWithDataset Then
                                    Try
                                        mdsReport = fillMDS(actMandant, reportDocument, kategorie, _
                                                            mdsAktuellePerson, isDSPrintServer)
                                        If mdsReport Is Nothing Then
                                            Return Nothing
                                        End If
                                        reportDocument.SetDataSource(mdsReport.DataSet)

                                        ' Only this Bestand path also sets each table's data
                                        ' source separately and clears mdsReport afterwards; the
                                        ' Mandant path does neither.
                                        For Each currentTable In reportDocument.Database.Tables
                                            currentTable.SetDataSource(mdsReport.DataSet)
                                        Next
                                        setMDStoSubreport(reportDocument, mdsReport.DataSet)
                                        mdsReport = Nothing
                                    Catch ex As Exception
                                        MsgBox(ex.Message)
                                    End Try
                                Else
                                    logonServerRep(reportDocument)
                                End If
                            Else
                                For Each currentTable In reportDocument.Database.Tables
                                    ' getLogOnInfo is called again for each table rather than
                                    ' once.
                                    currentTable.ApplyLogOnInfo(getLogOnInfo())
                                Next
                                ' und auch den einzelnen Subreports
                                For Each currentReport As Object In reportDocument.Subreports
                                    For Each currentTable In currentReport.Database.Tables
                                        currentTable.ApplyLogOnInfo(getLogOnInfo())
                                    Next
                                Next
                            End If


                            ' Bestand filters the main report and its subreports with "-1",
                            ' whereas the Mandant path below passes actMandant and does the
                            ' subreports first.
                            AddFilter("-1", reportDocument)
                            For Each dieser As Object In reportDocument.Subreports
                                AddFilter("-1", dieser)
                            Next

                            ' Lets the form process pending window messages, such as repainting
                            ' the status label.
                            Application.DoEvents()

                        Case "Mandant"
                            doAnonymize(reportDocument)
                            If repName.ToUpper = "HPR602T.RPT" Then
                                sqlServerWithDataset = False
                            End If

                            If hpr5conn.server <> serverTyp.ACCESS Then
                                If sqlServerWithDataset Then
                                    Try
                                        mdsReport = fillMDS(actMandant, reportDocument, kategorie, _
                                                            mdsAktuellePerson, isDSPrintServer)

                                        If mdsReport Is Nothing Then Return Nothing
                                        reportDocument.SetDataSource(mdsReport.DataSet)
                                        setMDStoSubreport(reportDocument, mdsReport.DataSet)
                                    Catch ex As Exception
                                        MsgBox(ex.Message)
                                    End Try
                                Else
                                    logonServerRep(reportDocument)
                                End If
                            Else
                                For Each Table In reportDocument.Database.Tables
                                    Table.ApplyLogOnInfo(getLogOnInfo())
                                Next
                                ' und auch den einzelnen Subreports
                                For Each currentReport As Object In reportDocument.Subreports
                                    For Each currentTable In currentReport.Database.Tables
                                        currentTable.ApplyLogOnInfo(getLogOnInfo())
                                    Next
                                Next

                            End If

                            For Each dieser As Object In reportDocument.Subreports
                                AddFilter(actMandant, dieser)
                            Next

                            AddFilter(actMandant, reportDocument)

                        ' Any other category always takes the dataset path, whatever the server
                        ' type or connection flags.
                        Case Else

                            Try
                                mdsReport = fillMDS(actMandant, reportDocument, kategorie,
                                                    mdsAktuellePerson, isDSPrintServer)

                                If mdsReport Is Nothing Then Return Nothing


                                reportDocument.SetDataSource(mdsReport.DataSet)
                                setMDStoSubreport(reportDocument, mdsReport.DataSet)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                    End Select
            End Select

        Catch ex As Exception
            ' Every exception above that no inner Catch handled ends here, including failed
            ' CInt/CLng conversions and missing rows.
            MessageBox.Show("Fehler beim Öffnen des Reports: " & ex.Message)
            Return Nothing
        End Try

        ' Reached only by the cases that did not return early. PersSort "A" (the default) sorts by
        ' Name, any other value by PersNr. Only the first sort field on person.name or
        ' person.persnr is replaced, and any error is ignored.
        Try
            For Each reportTable As Object In reportDocument.Database.Tables
                If reportTable.Name = "Person" Then
                    ' Sort Setzen:
                    ' noch ohne Parameter, weil sonst sind die Prozeduren zu kompliziert.
                    Dim sort As String = sysparFNC.getSysPar("PersSort", "A")

                    For Each sortField As Object In reportDocument.DataDefinition.SortFields
                        If sortField.Field.FormulaName.ToLower = "{person.name}" Or
                           sortField.Field.FormulaName.ToLower = "{person.persnr}" Then

                            If sort = "A" Then
                                Try
                                    ' The field is looked up through Tables("Person") by name; a
                                    ' report without this field keeps its existing sort.
                                    sortField.Field = reportDocument.Database.Tables("Person").Fields.Item("Name")
                                Catch e1 As Exception
                                    ' Feld ist nicht vorhanden bei diesem Report
                                End Try
                            Else
                                Try
                                    sortField.Field = reportDocument.Database.Tables("Person").Fields.Item("PersNr")
                                Catch e1 As Exception
                                    ' Feld ist nicht vorhanden bei diesem Report
                                End Try
                            End If
                            Exit For
                        End If
                    Next
                End If
            Next

        Catch e As Exception
            ' irrelevant
        End Try

        ' The final call passes rptDatGeändert, and a False result discards the prepared document.
        If Not putReportParams(reportDocument, repName, rptDatGeändert, reportTitle) Then
            Return Nothing
        Else
            Return reportDocument
        End If
    End Function

#End Region

End Class

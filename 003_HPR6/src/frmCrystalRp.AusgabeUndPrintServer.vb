' This partial form turns database contents into Crystal Reports for on-screen preview, cover
' sheets and PDF or Excel export. The preview path fills the viewer through listenDruck and then
' decides whether archiving is allowed. Both export methods share one cached report document,
' repDocExpo, which is filled once from the kategorie and mdsPersonen fields. AddFilter narrows a
' report's record selection by mandant IDs and two free-text person filters. getZufDS sums yearly
' technical values per mandant into a five-year provision and allocation table.
' fillisDSPrintServer builds a clsMultiDS holding only the tables that the report and its
' subreports use, chosen by category, and closes hpr5Conn on the way out.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms
Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    ' dieses Formular ist eine ausdünnung des frmReport Forms zu Zwecke der Rechengrundlage


#Region "Vorschau"
    ''' <summary>
    ''' The preview button is disabled while the report is built so a second click cannot start a
    ''' second run, and it is re-enabled after both handlers. The outer Catch swallows anything
    ''' thrown while the inner message box is shown.
    ''' </summary>
    Private Sub showVorschau(ByVal mandanten As String)
        Try
            Me.cmdVorschau.Enabled = False
            Try
                ' The category is kept in the field because toPDF and toXLS pass it to fill_report
                ' later.
                Me.kategorie = Me.cmbKategorie.Text


                listenDruck(kategorie, Me.mdsPersonen, mandanten)

                ' Archiving needs the eakte option, a loaded report and exactly one stored
                ' mandant. For example "12" splits into one entry and enables the button, while
                ' "12;15" gives two entries and disables it.
                If option_eakte AndAlso rptViewer.ReportSource IsNot Nothing Then
                    Me.cmdArchive.Enabled = My.Settings.LetzteMandanten.Split(New Char() {";"c}).Length = 1
                Else
                    cmdArchive.Enabled = False
                End If
            Catch exp As Exception
                MsgBox(exp.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try
        Catch autsch As Exception

        End Try
        ' This is reached even after an error, so the button never stays disabled.
        Me.cmdVorschau.Enabled = True
    End Sub
#End Region

#Region "Export"
    ''' <summary>
    ''' The report is filled only while repDocExpo is Nothing. Later calls reuse that document
    ''' whatever reportName or mandant they pass, so exporting a different report needs repDocExpo
    ''' reset first. expoPath is given without an extension. DoEvents lets the UI repaint between
    ''' exports.
    ''' </summary>
    Friend Sub toPDF(ByVal reportName As String, ByVal expoPath As String, ByVal mandant As String)
        If repDocExpo Is Nothing Then
            Me.repDocExpo = fill_report(mandant, reportName, kategorie, mdsPersonen)
        End If
        repDocExpo.ExportToDisk(ExportFormatType.PortableDocFormat, expoPath & ".pdf")
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' This shares the cached document with toPDF, so exporting one report as both PDF and XLS
    ''' fills it only once.
    ''' </summary>
    Friend Sub toXLS(ByVal reportName As String, ByVal expoPath As String, ByVal mandant As String)
        If repDocExpo Is Nothing Then
            Me.repDocExpo = fill_report(mandant, reportName, kategorie, mdsPersonen)
        End If
        repDocExpo.ExportToDisk(ExportFormatType.Excel, expoPath & ".xls")
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Table names are matched case-insensitively. A mandant filter applies only when the report
    ''' has a "mandant" table and actMandant is not "-1"; a person filter applies only with a
    ''' "person" table and a non-blank text box.
    ''' </summary>
    Private Sub AddFilter(ByVal actMandant As String, ByVal report As ReportDocument)
        Dim personVorhanden As Boolean = False
        Dim mandantVorhanden As Boolean = False
        Dim F2Person As String = ""
        Dim F2PersonZ2 As String = ""
        Dim F2Mandant As String = ""
        Dim F2Alle As String = ""
        For i As Integer = 0 To report.Database.Tables.Count - 1
            If report.Database.Tables(i).Name.ToLower = "person" Then
                personVorhanden = True
            End If
            If report.Database.Tables(i).Name.ToLower = "mandant" Then
                If actMandant <> "-1" Then
                    mandantVorhanden = True
                End If
            End If
        Next

        'kein Filter nötig (!) ---> Rücksprung
        If Not mandantVorhanden And Not personVorhanden Then Exit Sub
        'table mandant gefunden
        If mandantVorhanden Then
            ' The IDs are semicolon-separated. For example "3;7" builds "{Mandant.Id} =3 OR
            ' {Mandant.Id} =7 OR ", and the Substring cuts the final "OR ", leaving one harmless
            ' trailing space.
            Dim aID As String() = actMandant.Split(";"c)

            For ic As Integer = 0 To aID.Length - 1
                F2Mandant = F2Mandant & "{Mandant.Id} =" & aID(ic) & " OR "
            Next
            F2Mandant = F2Mandant.Substring(0, F2Mandant.Length - 3)
        End If


        If personVorhanden Then
            If txtFilter1.Text.Trim <> "" Then
                ' Single quotes are doubled so the typed text stays inside the quoted like pattern
                ' of the Crystal formula.
                F2Person = " {person.zusatzinfo1} like'" & txtFilter1.Text.Replace("'", "''") & "'"
            End If
            If txtFilter2.Text.Trim <> "" Then
                F2PersonZ2 = " {person.zusatzinfo2} like'" & txtFilter2.Text.Replace("'", "''") & "'"
            End If

            ' With both filters set, they are ANDed. With only the second set, it replaces the
            ' empty first. With only the first set, it stays as it is.
            If F2Person <> "" And F2PersonZ2 <> "" Then
                F2Person = "(" & F2Person & ") AND (" & F2PersonZ2 & ")"
            ElseIf F2PersonZ2 <> "" Then
                F2Person = F2PersonZ2
            End If


            ' With both boxes blank, no person condition exists, so the flag is cleared and the
            ' combination below skips it.
            If F2Person = "" Then personVorhanden = False
        End If

        'beide table mandant und person gefunden
        If mandantVorhanden And personVorhanden Then
            F2Alle = "(" & F2Mandant & ") AND (" & F2Person & ")"
        Else
            'nur table mandant gefunden
            If mandantVorhanden Then
                F2Alle = F2Mandant
            End If

            'nur table person gefunden
            If personVorhanden Then
                F2Alle = F2Person
            End If
        End If

        ' No condition could be built, so the report's own selection is left untouched.
        If F2Alle = "" Then
            Exit Sub
        End If
        ' An empty existing formula is simply replaced by the built filter.
        If report.DataDefinition.RecordSelectionFormula.Trim.Length = 0 Then
            report.DataDefinition.RecordSelectionFormula = F2Alle
            Exit Sub
        End If

        ' A non-empty formula is ANDed with the filter unless it contains "?Pm". In that case the
        ' report keeps its own formula and the mandant and person filters are not applied.
        If report.DataDefinition.RecordSelectionFormula.IndexOf("?Pm") = -1 Then
            report.DataDefinition.RecordSelectionFormula = "(" & F2Alle & ") AND (" & report.DataDefinition.RecordSelectionFormula & ")"

        End If

    End Sub
#End Region
    ''' <summary>
    ''' Per mandant, one header row goes into zDS.mandant and five yearly rows into zDS.dt. The sums
    ''' come from perstw rows whose stichtag year lies between the base year and six years later.
    ''' They are kept in arrays indexed by year offset; ReDim 10 gives indices 0 to 10, enough for
    ''' offsets 0 to 6.
    ''' </summary>
    Private Function getZufDS(ByVal actMandant As String) As dsZuf
        Dim zDS As New dsZuf
        Dim personRS As DataTable
        Dim perstwRS As DataTable
        Dim dstRS As DataTable
        Dim zufRS As DataTable
        Dim ds As clsMultiDS
        Dim sql As String
        Dim personRow As DataRow
        Dim perstwRow As DataRow
        Dim dstRow As DataRow
        Dim mandantRow As DataRow
        Dim jahreBis As Integer
        Dim dsr As Integer
        Dim stichtag As Date
        ' es werden alle Personen herausgefiltert, die noch mindestens 5 Jahre
        ' zugänge haben - dshalb ;6
        Dim mandantIDS As New Collection
        Dim teilsw() As Single
        Dim teilswLa() As Single
        Dim h1998 As Boolean
        Dim h2005G As Boolean
        Dim h2018G As Boolean
        ReDim teilsw(10)
        ReDim teilswLa(10)
        ' The base year comes from the calculation basis Stichtag, with PrConst.defStichtag as
        ' fallback.
        stichtag = CDate(rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag))

        Dim jahreAb As Integer = stichtag.Year
        jahreBis = jahreAb + 6
        ' "-1" selects every mandant. Otherwise the semicolon list becomes an IN list, for example
        ' "3;7" gives "in(3,7)".
        If actMandant = "-1" Then
            ds = New clsMultiDS("Select * from mandant", "mandant", hpr5Conn, False, Nothing, False)
        Else
            ds = New clsMultiDS("Select * from mandant where id in(" & actMandant.Replace(";", ",") & ")", "mandant", hpr5Conn, False, Nothing, False)
        End If
        dstRS = ds.DataTable("mandant")
        zufRS = zDS.dt
        personRS = zDS.mandant
        ' The flags and both arrays are reset for each mandant so sums and table flags don't carry
        ' over from the previous one.
        For Each mandantRow In dstRS.Rows
            h1998 = False
            h2005G = False
            h2018G = False
            Array.Clear(teilswLa, 0, teilswLa.Length)
            Array.Clear(teilsw, 0, teilsw.Length)
            personRow = personRS.NewRow
            personRS.Rows.Add(personRow)
            personRow("mid") = mandantRow("id")
            personRow("OE") = mandantRow("orgeinheit")
            personRow("mitglied") = mandantRow("mitglied")
            personRow("name") = mandantRow("mandantname")
            personRow("isPlanungsMandant") = mandantRow("isPlanungsMandant")
            ' Person, perserg and perstw are joined per person, limited to the current mandant and
            ' to stichtag years from jahreAb to jahreBis.
            sql = "SELECT perstw.*,person.mid,person.Personengruppe,PersErg.berechnungsvariante,person.versorgungsart,ergrichttafel " & _
                  "FROM Person INNER JOIN (perserg INNER JOIN perstw ON perserg.persid = perstw.persid) ON (Person.ID = perstw.PersId) AND (Person.ID = perserg.PersId) " & _
                  "WHERE (((Year([perstw].[stichtag]))>=" & jahreAb & " And (Year([perstw].[stichtag]))<=" & jahreBis & ")) and mid=" & mandantRow("id")
            ds = New clsMultiDS(sql, "perstw", hpr5Conn, False, Nothing, False)
            perstwRS = ds.DataTable("perstw")
            For Each perstwRow In perstwRS.Rows
                ' The SQL year range keeps the offset between 0 and 6. For example, base year 2023
                ' and a row dated 2025 add to index 2.
                stichtag = CDate(perstwRow("stichtag"))
                dsr = stichtag.Year - jahreAb
                ' Active persons and Beamte auf Zeit add twg under Teilwertverfahren and bwg
                ' otherwise. Former actives add twg only for Teilwertverfahren with
                ' Beamtenversorgung, and bwg otherwise. Every other group goes to teilswLa with
                ' bwg.
                Select Case perstwRow("Personengruppe")
                    Case "Aktive(r)", "Beamte auf Zeit"
                        If perstwRow("berechnungsvariante") = "Teilwertverfahren" Then
                            teilsw(dsr) += perstwRow("twg")
                        Else
                            teilsw(dsr) += perstwRow("bwg")
                        End If


                    Case "ehem. Aktive(r)"

                        If perstwRow("berechnungsvariante") = "Teilwertverfahren" Then
                            If perstwRow("versorgungsart") = "Beamtenversorgung" Then
                                teilsw(dsr) += perstwRow("twg")
                            Else
                                teilsw(dsr) += perstwRow("bwg")
                            End If

                        Else
                            teilsw(dsr) += perstwRow("bwg")
                        End If

                    Case Else

                        teilswLa(dsr) += perstwRow("bwg")

                End Select


                ' Each flag becomes true if any row of the mandant used that mortality table.
                ' Appending "" makes the column compare as text.
                If perstwRow("ergRichttafel") & "" = "Heubeck2005G" Then
                    h2005G = True
                End If

                If perstwRow("ergRichttafel") & "" = "Heubeck1998" Then
                    h1998 = True
                End If
                If perstwRow("ergRichttafel") & "" = "Heubeck2018G" Then
                    h2018G = True
                End If

            Next
            ' Offsets 0 to 4 give five rows. Each allocation is the next year's sum minus this
            ' year's, which is why six years are loaded. For example, teilsw(0)=100 and
            ' teilsw(1)=130 give zufuehrung 30 in the first year. stichtag and jahr both receive
            ' the plain year number.
            dsr = 0
            Do
                dstRow = zufRS.NewRow
                zufRS.Rows.Add(dstRow)
                dstRow("mid") = mandantRow("id")
                dstRow("stichtag") = dsr + jahreAb
                dstRow("jahr") = dsr + jahreAb
                dstRow("rueckstellung") = teilsw(dsr)
                dstRow("rueckstellungLa") = teilswLa(dsr)
                dstRow("rueckstellungGes") = teilsw(dsr) + teilswLa(dsr)
                dstRow("zufuehrung") = teilsw(dsr + 1) - teilsw(dsr)
                dstRow("zufuehrungLa") = teilswLa(dsr + 1) - teilswLa(dsr)
                dstRow("zufuehrungGes") = dstRow("zufuehrung") + dstRow("zufuehrungLa")
                dstRow("h1998") = h1998
                dstRow("h2005G") = h2005G
                dstRow("h2018G") = h2018G
                dsr += 1
            Loop While dsr <= 4
        Next

        Return zDS
    End Function

    Private Sub txtAnzJahre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAnzJahre.KeyPress
        ' Chr(8) is backspace, and Chr(3), Chr(22) and Chr(24) are the Ctrl+C, Ctrl+V and Ctrl+X
        ' characters. Digits also pass; every other key is swallowed.
        If ("1234567890" & Chr(8) & Chr(22) & Chr(3) & Chr(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The wait cursor is set and the tab disabled, and DoEvents repaints before the slow report
    ''' load. An empty report file name restores both and exits early, because Exit Sub skips the
    ''' restore at the end.
    ''' </summary>
    Private Sub cmdDeckblatt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeckblatt.Click
        Dim reportFileName As String
        Me.Cursor = Cursors.WaitCursor
        tabCrx.Enabled = False
        Application.DoEvents()
        Try
            reportFileName = deckblatt.getReportFileNameDB(Me.cmbDeckblatt.Text)
            If reportFileName = "" Then
                Me.Cursor = Cursors.Default
                tabCrx.Enabled = True
                Exit Sub
            End If
            ' The calculation date is stored in vmb before the report parameters are filled. The
            ' Beamtenrecht cover additionally calls vma.getBundesland with that date.
            vmb.rgBerechnungsStichTag = CDate(rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag))
            If cmbDeckblatt.Text = "PR Rechengrundlagen Beamtenrecht" Then
                vma.getBundesland(Nothing, vmb.rgBerechnungsStichTag)
            End If
            Dim reportDocument1 As New ReportDocument
            reportDocument1.FileName = reportFileName
            rptViewer.ShowRefreshButton = False
            rptViewer.ShowCloseButton = False
            rptViewer.ShowGroupTreeButton = False
            ' Archiving is disabled whenever a cover sheet is shown.
            Me.cmdArchive.Enabled = False
            ' The selected page-number text and the print-date checkbox are passed as report
            ' parameters, and then the logon info is set before the viewer gets the document.
            reportDocument1 = deckblatt.putRepParamsDB(reportDocument1, cmbCRXSeitenzahl.Text, chkDruckDatum.Checked)
            reportDocument1 = deckblatt.setLogonInfo(reportDocument1)
            rptViewer.ReportSource = reportDocument1
        Catch wie As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        Me.Cursor = Cursors.Default
        tabCrx.Enabled = True
    End Sub

    Private Sub cmbDeckblatt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDeckblatt.SelectedIndexChanged
        ' The chosen cover sheet is remembered in the user settings.
        My.Settings.letztesDeckblatt = cmbDeckblatt.Text
    End Sub


    ''' <summary>
    ''' Table names from the main report and every subreport are gathered into a Collection keyed by
    ''' name; the subreport loop skips names already present. The category then decides which SQL
    ''' tables are loaded. Unknown categories and errors return Nothing, and the Finally closes
    ''' hpr5Conn on every exit, including the early Returns.
    ''' </summary>
    Private Function fillisDSPrintServer(ByVal actMandant As String, _
        ByRef reportDocument As ReportDocument, ByVal kategorie As String, _
        ByVal mdsPersonen As clsMultiDS) As clsMultiDS
        Dim ereignisWhereFilter As String = ""
        Dim Sql2 As String
        Dim mdsBestand As clsMultiDS
        Dim mandantIDs As String
        Dim personIDN As Long
        Dim subRD As ReportDocument

        Dim subTabNames As Collection
        Dim tbl As Table
        Dim sortColumn As String
        Dim mdspe As DataTable
        Dim dtRow As DataRow
        Dim whereFilter As String = ""
        mdsBestand = Nothing

        Try
            subTabNames = New Collection

            ' personIDN is the first Person row's id, or -1 without a person set. An empty Person
            ' table throws at Rows(0) and ends in the outer handler.
            If mdsPersonen Is Nothing Then
                personIDN = -1
            Else
                mdspe = mdsPersonen.DataTable("Person")
                If mdspe Is Nothing Then
                    personIDN = -1
                Else
                    personIDN = CLng(mdspe.Rows(0)("id"))
                End If
            End If


            For Each tbl In reportDocument.Database.Tables

                subTabNames.Add(tbl.Name, tbl.Name)
            Next

            For Each subRD In reportDocument.Subreports

                For Each tbl In subRD.Database.Tables
                    If Not subTabNames.Contains(tbl.Name) Then
                        subTabNames.Add(tbl.Name, tbl.Name)
                    End If
                Next
            Next
            ' Vektoren is built below from PersVek by a pivot query, so requesting Vektoren adds
            ' PersVek to trigger that query.
            If subTabNames.Contains("Vektoren") AndAlso Not subTabNames.Contains("PersVek") Then
                subTabNames.Add("PersVek", "PersVek")
            End If

            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            ' Sortierung festsetzen
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

            If sysparFNC.getSysPar("PersSort", "A") = "N" Then
                ' The system parameter PersSort, defaulting to "A", sorts persons by PersNr only
                ' when it is "N"; otherwise they are sorted by Name.
                sortColumn = "PersNr"
            Else
                sortColumn = "Name"
            End If

            Select Case kategorie
                Case "Bestand"
                    ' All mandants are loaded with person results summed and counted per group,
                    ' test flags, mortality table and calculation date. No event filter is set.
                    mdsBestand = New clsMultiDS("Select * from Mandant order by Mitglied,MandantName", "Mandant", hpr5Conn, False, Nothing, True)
                    Sql2 = "select ErgDegrMntel,ErgIsEStG, ErgBilMoGRatierlich,modifiziert,berechnungsvariante, ErgStichtag, mid,ErgRichttafel, ergunverfallbar,sum(ergteilwertvorsorge)as ergteilwertvorsorge,sum(ErgBarwertVorsorge)as ErgBarwertVorsorge,sum(ErgBarwertATZ)as ErgBarwertATZ,sum(ErgBarwertBeihilfe)as ErgBarwertBeihilfe,sum(ErgTeilwertBeihilfe)as ErgTeilwertBeihilfe,sum(ErgTeilwertJub)as ErgTeilwertJub,mid, count(*)as anzahl,personengruppe,case personengruppe WHEN 'Aktive(r)' then 'Aktive(r)' WHEN 'ehem. Aktive(r)' then 'ehem. Aktive(r)' else 'Versorgungsempfänger' END as isanw ,ergjubberart,ergATZBerArt FROM person inner join perserg on person.id=perserg.persid join perserg2 on person.id=perserg2.persid GROUP BY personengruppe,mid, ergunverfallbar,ErgRichttafel,ErgStichtag,berechnungsvariante,modifiziert,ErgBilMoGRatierlich,ErgDegrMntel,ErgIsEStG,ergjubberart,ergATZBerArt"

                    mdsBestand.Add(Sql2, "Person", False, Nothing, True)
                    ereignisWhereFilter = ""
                Case "Mandant"
                    ' This is the same aggregation as Bestand but limited to the mandant IDs in
                    ' actMandant.
                    mdsBestand = New clsMultiDS("Select * from Mandant order by Mitglied,MandantName", "Mandant", hpr5Conn, False, Nothing, True)

                    Sql2 = "select ErgDegrMntel,ErgIsEStG, ErgBilMoGRatierlich,modifiziert,berechnungsvariante, ErgStichtag, mid,ErgRichttafel, ergunverfallbar,sum(ergteilwertvorsorge)as ergteilwertvorsorge,sum(ErgBarwertVorsorge)as ErgBarwertVorsorge,sum(ErgBarwertATZ)as ErgBarwertATZ,sum(ErgBarwertBeihilfe)as ErgBarwertBeihilfe,sum(ErgTeilwertBeihilfe)as ErgTeilwertBeihilfe,sum(ErgTeilwertJub)as ErgTeilwertJub,mid, count(*)as anzahl,personengruppe,case personengruppe WHEN 'Aktive(r)' then 'Aktive(r)' WHEN 'ehem. Aktive(r)' then 'ehem. Aktive(r)' else 'Versorgungsempfänger' END as isanw ,ergjubberart,ergATZBerArt FROM person inner join perserg on person.id=perserg.persid  join perserg2 on person.id=perserg2.persid WHERE person.mid in( " & _
                          actMandant.Replace(";", ",") & ") GROUP BY personengruppe,mid, ergunverfallbar,ErgRichttafel,ErgStichtag,berechnungsvariante,modifiziert,ErgBilMoGRatierlich,ErgDegrMntel,ErgIsEStG,ergjubberart,ergATZBerArt"

                    mdsBestand.Add(Sql2, "Person", False, Nothing, True)

                Case "Person" 'Einzelpers mittels F-Taste holen:Der Mandant wird ermittelt
                    ' personenIDs "5;9" becomes "5,9". More than one person clears personIDN, and
                    ' an empty list becomes "-1".
                    mandantIDs = Join(Me.personenIDs.Split(New Char() {";"c}), ",")
                    If mandantIDs.IndexOf(",") > -1 Then
                        personIDN = -1
                    End If
                    If mandantIDs.Length = 0 Then
                        mandantIDs = "-1"
                    End If

                    ' Without the berechtigungSpeichern permission, only personIDN is queried, and
                    ' it is then reset to -1.
                    If Not HPRSettings.berechtigungSpeichern Then
                        mandantIDs = CStr(personIDN)
                        personIDN = -1
                    End If

                    Try

                        mdsBestand = New clsMultiDS("Select * from Person where id in (" & mandantIDs & ")" & whereFilter & " order by " & sortColumn, "Person", hpr5Conn, False, Nothing, True)

                        mdsBestand.Add("Select * from PersDyn where Persid in (" & mandantIDs & ") order by PersId", "PersDyn", False, Nothing, True)
                        If subTabNames.Contains("PersErg") Then
                            mdsBestand.Add("Select * from PersErg where Persid in (" & mandantIDs & ")", "PersErg", False, Nothing, True)
                        End If

                        If subTabNames.Contains("PersTW") Then
                            mdsBestand.Add("Select * from PersTW where Persid in (" & mandantIDs & ") order by Stichtag", "PersTW", False, Nothing, True)
                            ' 4.9.7 keine Techwerte vorhanden aber berechnet
                            If mdsBestand.DataTable("Perstw").Rows.Count = 0 AndAlso mdsBestand.DataTable("PersErg") IsNot Nothing AndAlso mdsBestand.DataTable("PersErg").Rows.Count > 0 Then
                                dtRow = mdsBestand.DataTable("Perstw").NewRow
                                If mandantIDs.IndexOf(",") > -1 Then dtRow("Persid") = personIDN Else dtRow("Persid") = personenIDs
                                dtRow("Stichtag") = mdsBestand.DataTable("PersErg").Rows(0)("ErgStichtag")
                                mdsBestand.DataTable("Perstw").Rows.Add(dtRow)
                            End If
                        End If
                        If subTabNames.Contains("PersErg2") Then
                            mdsBestand.Add("Select * from PersErg2 where Persid in (" & mandantIDs & ") ", "PersErg2", False, Nothing, True)

                        End If
                        If subTabNames.Contains("PersVek") Then
                            mdsBestand.Add("Select * from PersVek where Persid in (" & mandantIDs & ")order by VektorArt,Jahr ", "PersVek", False, Nothing, True)

                        End If
                        If subTabNames.Contains("PersTZ") Then
                            mdsBestand.Add("Select * from PersTZ where Persid in (" & mandantIDs & ")order by jahr", "PersTZ", False, Nothing, True)

                        End If

                        ' mandanten
                        If subTabNames.Contains("Mandant") Then
                            ' Mandants come from actMandant, not from the person list.
                            Dim mIDs As String = Join(actMandant.Split(New Char() {";"c}), ",")
                            mdsBestand.Add("Select * from Mandant where id in (" & mIDs & ") order by Mitglied,MandantName", "Mandant", False, Nothing, True)
                        End If
                        If subTabNames.Contains("persergzinsen") Then
                            mdsBestand.Add("Select * from PersErgZinsen where Persid in (" & mandantIDs & ") order by jahr", "Persergzinsen", False, Nothing, True)
                        End If

                        If subTabNames.Contains("PersJub") Then
                            mdsBestand.Add("Select * from PersJub where Persid in (" & mandantIDs & ")order by Jahr ", "PersJub", False, Nothing, True)

                        End If
                        If subTabNames.Contains("Prognose") Then
                            ' When SQLBestand is above -1, Prognose is limited to that dataset.
                            If sqlServer.SQLBestand > -1 Then
                                mdsBestand.Add("Select * from Prognose WHERE SQLBestand=" & sqlServer.SQLBestand, "Prognose", False, Nothing, True)
                            Else
                                mdsBestand.Add("Select * from Prognose", "Prognose", False, Nothing, True)
                            End If

                        End If
                        ' Errors while loading PersAnrGRV are swallowed so the report still prints
                        ' without it. Without EVTAVIKVersion, the "1=2" query returns an empty
                        ' table that keeps its columns.
                        Try

                            If subTabNames.Contains("PersAnrGRV") Then
                                If PrConst.EVTAVIKVersion Then
                                    mdsBestand.Add("Select * from PersAnrGRV where id in (" & mandantIDs & ")", "PersAnrGRV", False, Nothing, True)
                                Else
                                    mdsBestand.Add("Select * from PersAnrGRV where 1=2", "PersAnrGRV", False, Nothing, True)
                                End If

                            End If
                        Catch exp As Exception

                        End Try


                        ' This filter limits the shared PersVek pivot below to the selected
                        ' persons. Bestand and Mandant leave it empty, so their pivot covers every
                        ' person.
                        ereignisWhereFilter = " where persid in (" & mandantIDs & ")"

                    Catch autsch As Exception
                        If mdsBestand Is Nothing Then
                            MsgBox("Fehler in Zeile 236: " & autsch.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Else
                            MsgBox("Fehler in Zeile 236: " & autsch.Message & vbCrLf & "Tabelle: " & mdsBestand.tableName, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

                        End If
                        Return Nothing
                    End Try
                Case Else
                    'keine richtig gewählte Kategorie Rücksprung
                    Return Nothing
            End Select

            ' jetzt die gemeinsamen Tabellen 
            ' alle Tabellen, die Cursor sind und auf eine SQL representation gemappt werden
            Try


                If subTabNames.Contains("PersVek") Then
                    ' Distinct persid and Jahr pairs are left-joined once per vector type (Ar,
                    ' Arh, Ir, Irh, Hr, Sg). This turns rows into one column per type, and a
                    ' missing type stays null instead of dropping the year.
                    Sql2 = "select i5.*, sg.wert as Sg from (select i4.*, hr.wert as Hr from " & _
                    "(select i3.*, irh.wert as Irh from (select i2.*, ir.wert as Ir from " & _
                    "(select i1.*, arh.wert as Arh from (select l.*, ar.wert as Ar from " & _
                    "(select distinct persid,Jahr from persvek " & ereignisWhereFilter & ") as l left outer join persvek as ar " & _
                    "on (ar.persid = l.persid " & _
                    "and ar.jahr = l.jahr and ar.vektorart = 'Ar') ) i1 left outer join persvek as arh on " & _
                    "(arh.persid = i1.persid " & _
                    "and arh.jahr = i1.jahr and arh.vektorart = 'Arh') ) i2 left outer join persvek as ir on " & _
                    "(ir.persid = i2.persid " & _
                    "and ir.jahr = i2.jahr and ir.vektorart = 'Ir') ) i3 left outer join persvek as irh on " & _
                    "(irh.persid = i3.persid " & _
                    "and irh.jahr = i3.jahr and irh.vektorart = 'Irh') ) as i4 left outer join persvek as hr on " & _
                    "( hr.persid = i4.persid " & _
                    "and hr.jahr = i4.jahr and hr.vektorart = 'Hr') ) as i5 left outer join persvek as sg on " & _
                    "( sg.persid = i5.persid " & _
                    "and sg.jahr = i5.jahr and sg.vektorart = 'Sg') "

                    mdsBestand.Add(Sql2, "Vektoren", False, Nothing, False)

                End If
            Catch autsch As Exception
                MsgBox("Fehler in Zeile 325: " & autsch.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Return Nothing
            End Try

            Return mdsBestand
        Catch autsch As Exception
            MsgBox("Fehler in Zeile 490: " & autsch.Message & vbCrLf & autsch.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ' The connection is closed whether the method returns data, returns Nothing or fails.
            If Not hpr5Conn.isClosed Then
                hpr5Conn.CloseConn()
            End If
        End Try
        Return Nothing
    End Function

End Class

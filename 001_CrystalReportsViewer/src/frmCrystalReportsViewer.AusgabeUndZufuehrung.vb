' Prints, previews and exports Crystal reports, builds record filters for mandant and person
' tables, computes yearly provision and allocation figures per mandant, and shows cover sheets.
' The shared repDocExpo field links the output methods. toPrinter fills it anew each time, while
' toPDF and toXLS fill it only when it is empty and otherwise reuse it. The shared kategorie field
' is set from cmbKategorie by showVorschau and rewritten from "DirtyPerson" to "Person" by
' toPrinter, and fill_report receives it in all three output paths. Errors from printing,
' previewing and cover sheets are caught here and shown or dropped.
Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    Friend Sub toPrinter(ByVal reportName As String, ByVal mandant As String)
        Try
            ' The rewrite stays in the shared kategorie field, so later exports and fills also see
            ' "Person".
            If kategorie = "DirtyPerson" Then kategorie = "Person"
            ' This replaces any earlier document in repDocExpo, so toPDF and toXLS will reuse this
            ' one.
            repDocExpo = fill_report(mandant, reportName, kategorie, mdsPersonen)
            repDocExpo.PrintToPrinter(0, False, 0, 0)
        Catch ex As Exception
            ' Errors from filling or printing end here as a message box and are not rethrown.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "")
        End Try
    End Sub

    Friend Sub prepare(ByVal reportName As String, ByVal mandanten As String)
        ' The report name reaches the preview only through cmbReports.Text, because showVorschau
        ' receives just the mandant list.
        cmbReports.Text = reportName
        showVorschau(mandanten)
    End Sub

    Private Sub showVorschau(ByVal mandanten As String)
        Try
            ' The button is disabled while the preview builds and is re-enabled at the end even
            ' when the build throws, because both Try blocks swallow every exception.
            cmdVorschau.Enabled = False
            Try
                kategorie = cmbKategorie.Text
                listenDruck(kategorie, mdsPersonen, mandanten)
                If General.option_eakte AndAlso rptViewer.ReportSource Is Nothing = False Then
                    ' Archiving is offered only when the e-file option is on, a report is loaded,
                    ' and the saved mandant list holds one entry. For example, "12" splits into
                    ' one element but "12;15" into two.
                    cmdArchive.Enabled = My.Settings.LetzteMandanten.Split(";").Length = 1
                Else
                    cmdArchive.Enabled = False
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        cmdVorschau.Enabled = True
    End Sub


    Friend Sub toPDF(ByVal reportName As String, ByVal expoPath As String, ByVal mandant As String)
        ' An already filled document is reused as it is, even if it was filled for another report
        ' name. A new one is filled only when the field is empty.
        If repDocExpo Is Nothing Then repDocExpo = fill_report(mandant, reportName, kategorie, mdsPersonen)
        ' The export format is looked up by its enum name through crlb, and ".pdf" is appended, so
        ' expoPath is passed without an extension.
        repDocExpo.ExportToDisk(crlb.getEnumValue("CrystalDecisions.Shared.ExportFormatType", "PortableDocFormat"), expoPath & ".pdf")
        ' DoEvents lets the form process pending messages after the export finishes.
        Application.DoEvents()
    End Sub
    Friend Sub toXLS(ByVal reportName As String, ByVal expoPath As String, ByVal mandant As String)
        If repDocExpo Is Nothing Then repDocExpo = fill_report(mandant, reportName, kategorie, mdsPersonen)
        ' This works like toPDF but uses the Excel format and the ".xls" extension.
        repDocExpo.ExportToDisk(crlb.getEnumValue("CrystalDecisions.Shared.ExportFormatType", "Excel"), expoPath & ".xls")
        Application.DoEvents()
    End Sub
    Private Sub AddFilter(ByVal actMandant As String, ByVal report As Object)
        Dim tmpMandant As String()
        Dim tmpPerson1 As String = "", tmpPerson2 As String = "", mandantenFilter As String = "", personFilter As String = ""
        Dim modPerson As Boolean = False, modMandant As Boolean = False
        ' report is late bound. A table named person or mandant, in any letter case, enables the
        ' matching filter, and the mandant filter is never enabled when actMandant is "-1".
        For i As Integer = 0 To report.Database.Tables.Count - 1
            If report.Database.Tables(i).Name.ToLower = "person" Then modPerson = True
            If report.Database.Tables(i).Name.ToLower = "mandant" AndAlso actMandant <> "-1" Then modMandant = True
        Next

        If modMandant = False And modPerson = False Then Exit Sub

        '###################################
        '### Filter für Mandanten dazu gen
        '###################################
        If modMandant Then
            ' Lists such as "(3,7)" and "3;7" both yield the ids 3 and 7.
            tmpMandant = actMandant.Replace("(", "").Replace(")", "").Replace(",", ";").Split(";")
            For i As Integer = 0 To tmpMandant.Length - 1
                mandantenFilter = mandantenFilter & "{Mandant.Id} =" & tmpMandant(i) & " OR "
            Next
            ' This cuts the final "OR " of the trailing " OR ". For example, "{Mandant.Id} =3 OR
            ' {Mandant.Id} =7 OR " becomes "{Mandant.Id} =3 OR {Mandant.Id} =7 ".
            mandantenFilter = mandantenFilter.Substring(0, mandantenFilter.Length - 3)
        End If

        '#######################################################################
        '### Filter je nach Personengruppen-report erzeugen und aneinanderhängen
        '#######################################################################
        If modPerson Then
            If txtFilter1.Text.Trim <> "" Then
                ' Single quotes are doubled so the entered text stays inside the quoted like
                ' pattern.
                tmpPerson1 = " {person.zusatzinfo1} like'" & txtFilter1.Text.Replace("'", "''") & "'"
            End If
            If txtFilter2.Text.Trim <> "" Then
                tmpPerson2 = " {person.zusatzinfo2} like'" & txtFilter2.Text.Replace("'", "''") & "'"
            End If
            ' When both boxes are filled, the two conditions are joined with AND. When only the
            ' second is filled, it moves into tmpPerson1, which from here on holds the whole
            ' person condition.
            If tmpPerson1 <> "" And tmpPerson2 <> "" Then
                tmpPerson1 = "(" & tmpPerson1 & ") AND (" & tmpPerson2 & ")"
            ElseIf tmpPerson2 <> "" Then
                tmpPerson1 = tmpPerson2
            End If
            ' When both boxes are empty, the person part drops out, so a report that has only a
            ' person table gets no filter.
            If tmpPerson1 = "" Then modPerson = False
        End If

        If modMandant And modPerson Then
            personFilter = "(" & mandantenFilter & ") AND (" & tmpPerson1 & ")"
        Else
            If modMandant Then personFilter = mandantenFilter
            If modPerson Then personFilter = tmpPerson1
        End If

        If personFilter = "" Then Exit Sub
        If report.DataDefinition.RecordSelectionFormula.Trim.Length = 0 Then
            report.DataDefinition.RecordSelectionFormula = personFilter
        Else
            ' An existing formula that contains "?Pm" is left untouched and the new filter is not
            ' added. Any other non-empty formula is ANDed with the filter.
            If report.DataDefinition.RecordSelectionFormula.IndexOf("?Pm") = -1 Then
                report.DataDefinition.RecordSelectionFormula = "(" & personFilter & ") AND (" & report.DataDefinition.RecordSelectionFormula & ")"
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each mandant, this adds one mandant row and five yearly rows, built from perstw values
    ''' summed per year offset.
    ''' </summary>
    Private Function getZufDS(ByVal actMandant As String) As dsZuf
        Dim zufDS As New dsZuf

        Dim dtPerstw As DataTable
        Dim drPerstw As DataRow
        Dim drzuf As DataRow, drMandant As DataRow

        Dim exRS, laRS, rs2018G As Boolean
        Dim zufJahre As Integer

        Dim mds As clsMultiDS
        Dim persTw(10) As Single, persLa(10) As Single
        Dim tmpStichtag As Date

        Dim sqlstr As String
        Dim vonjahr As Integer, bisjahr As Integer
        Dim zufuehrungsMandanten As New Collection

        tmpStichtag = rechengrundlagen.getDrRGa("Stichtag", General.defStichtag)
        vonjahr = tmpStichtag.Year
        ' The query window spans the Stichtag year and the six years after it. For example, a
        ' Stichtag in 2020 gives 2020 to 2026.
        bisjahr = vonjahr + 6


        ' "-1" selects every mandant. Any other value is placed into the IN list as it stands, so
        ' it must be a comma-separated id list.
        If actMandant = "-1" Then
            mds = New clsMultiDS("Select * from mandant", "mandant", General.hpr5conn, False, Nothing, False)
        Else
            mds = New clsMultiDS("Select * from mandant where id in(" & actMandant & ")", "mandant", General.hpr5conn, False, Nothing, False)
        End If

        ' With evaluates the table once, so reassigning mds inside the loop to the perstw query
        ' does not change the rows being iterated.
        With mds.DataTable("mandant")
            For Each drMandant In .Rows

                exRS = False : laRS = False : rs2018G = False
                ' Totals and rule-table flags belong to one mandant, so they are cleared before
                ' each one.
                Array.Clear(persLa, 0, persLa.Length)
                Array.Clear(persTw, 0, persTw.Length)

                drzuf = zufDS.mandant.NewRow
                zufDS.mandant.Rows.Add(drzuf)
                drzuf("mid") = drMandant("id")
                drzuf("OE") = drMandant("orgeinheit")
                drzuf("mitglied") = drMandant("mitglied")
                drzuf("name") = drMandant("mandantname")
                drzuf("isPlanungsMandant") = drMandant("isPlanungsMandant")

                sqlstr = "SELECT perstw.*,person.mid,person.Personengruppe,PersErg.berechnungsvariante,person.versorgungsart,ergrichttafel FROM Person INNER JOIN (perserg " _
                       & "INNER JOIN perstw ON perserg.persid = perstw.persid) ON (Person.ID = perstw.PersId) AND (Person.ID = perserg.PersId) " _
                       & "WHERE (((Year([perstw].[stichtag]))>=" & vonjahr & " And (Year([perstw].[stichtag]))<=" & bisjahr & ")) and mid=" & drMandant("id")

                mds = New clsMultiDS(sqlstr, "perstw", General.hpr5conn, False, Nothing, False)

                dtPerstw = mds.DataTable("perstw")
                For Each drPerstw In dtPerstw.Rows
                    tmpStichtag = drPerstw("stichtag")
                    ' This is the offset from the start year, 0 to 6 for rows in the query window,
                    ' used as the index into the eleven-slot arrays.
                    zufJahre = tmpStichtag.Year - vonjahr
                    Select Case drPerstw("Personengruppe")
                        'Aktive
                        Case "Aktive(r)", "Beamte auf Zeit" : If drPerstw("berechnungsvariante") = lblBerechnungsVariante Then persTw(zufJahre) += drPerstw("twg") Else persTw(zufJahre) += drPerstw("bwg")
                        'Umlagebech-Daten auf Grund berechnungsvariante ('Mitglied' aus Personengruppe)
                        Case "ehem. Aktive(r)"
                            ' Former actives use twg only when the variant matches and the pension
                            ' type is "Beamtenversorgung". Every other former active adds bwg, and
                            ' any group not listed adds bwg to the La totals.
                            If drPerstw("berechnungsvariante") = lblBerechnungsVariante Then
                                If drPerstw("versorgungsart") = "Beamtenversorgung" Then persTw(zufJahre) += drPerstw("twg") Else persTw(zufJahre) += drPerstw("bwg")
                            Else
                                persTw(zufJahre) += drPerstw("bwg")
                            End If

                        'LA
                        Case Else : persLa(zufJahre) += drPerstw("bwg")

                    End Select
                    ' Appending "" turns a DBNull table name into an empty string before the
                    ' comparison. A flag becomes true if any row of the mandant uses that table.
                    If drPerstw("ergRichttafel") & "" = "Heubeck2005G" Then
                        exRS = True
                    ElseIf drPerstw("ergRichttafel") & "" = "Heubeck1998" Then
                        laRS = True
                    ElseIf drPerstw("ergRichttafel") & "" = "Heubeck2018G" Then
                        rs2018G = True
                    End If
                Next

                ' Only offsets 0 to 5 are read. Each allocation is the next year's provision minus
                ' this year's, so persTw(0)=100 and persTw(1)=130 give a zufuehrung of 30.
                For i As Integer = 0 To 4
                    drzuf = zufDS.dt.NewRow
                    zufDS.dt.Rows.Add(drzuf)
                    drzuf("mid") = drMandant("id")
                    drzuf("stichtag") = i + vonjahr
                    drzuf("jahr") = i + vonjahr
                    drzuf("rueckstellung") = persTw(i)
                    drzuf("rueckstellungLa") = persLa(i)
                    drzuf("rueckstellungGes") = persTw(i) + persLa(i)
                    drzuf("zufuehrung") = persTw(i + 1) - persTw(i)
                    drzuf("zufuehrungLa") = persLa(i + 1) - persLa(i)
                    drzuf("zufuehrungGes") = drzuf("zufuehrung") + drzuf("zufuehrungLa")
                    ' The same three flags are written to all five rows of the mandant.
                    drzuf("h1998") = laRS
                    drzuf("h2005G") = exRS
                    drzuf("h2018G") = rs2018G
                Next
            Next
        End With
        Return zufDS
    End Function

    Private Sub txtAnzJahre_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAnzJahre.KeyPress
        ' Lets through digits, backspace and the Ctrl+V, Ctrl+C and Ctrl+X control characters.
        ' Every other key is discarded.
        If ("1234567890" & vbBack & Chr(22) & Chr(3) & Chr(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmdDeckblatt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeckblatt.Click
        Dim DeckblattReport As String
        Dim rptdoc
        Dim stichtag As Date

        Me.Cursor = Cursors.WaitCursor
        tabCrx.Enabled = False
        ' DoEvents lets the wait cursor and the disabled tab paint before the work starts.
        Application.DoEvents()
        Try
            DeckblattReport = deckblatt.getReportFileNameDB(cmbDeckblatt.Text)
            ' An empty file name means there is nothing to show. The UI is restored here because
            ' this exit skips the restore at the end.
            If DeckblattReport = "" Then
                Me.Cursor = Cursors.Default
                tabCrx.Enabled = True
                Exit Sub
            End If
            stichtag = rechengrundlagen.getDrRGa("Stichtag", General.defStichtag)

            ' The ReportDocument is created late bound through crlb, using its type name.
            rptdoc = crlb.newObject("CrystalDecisions.CrystalReports.Engine.ReportDocument", Nothing)
            rptdoc.FileName = DeckblattReport
            rptViewer.ShowRefreshButton = False
            rptViewer.ShowCloseButton = False
            rptViewer.ShowGroupTreeButton = False
            ' Archiving stays off while a cover sheet is shown, and only showVorschau turns it
            ' back on, under its own conditions.
            cmdArchive.Enabled = False
            rptdoc = deckblatt.putRepParamsDB(rptdoc, cmbCRXSeitenzahl.Text, chkDruckDatum.Checked, hprVersion)
            rptdoc = deckblatt.setLogonInfo(rptdoc)
            rptViewer.ReportSource = rptdoc
        Catch ex As Exception
            ' The text comes from Err, which VB fills from the caught exception.
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "")
        End Try
        ' This is reached after success or after a caught error, so the cursor and the tab are
        ' restored in both cases.
        Me.Cursor = Cursors.Default
        tabCrx.Enabled = True
    End Sub

    Private Sub cmbDeckblatt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDeckblatt.SelectedIndexChanged
        ' The chosen cover sheet is remembered in the LetztesDeckblatt user setting.
        My.Settings.LetztesDeckblatt = cmbDeckblatt.Text
    End Sub
End Class

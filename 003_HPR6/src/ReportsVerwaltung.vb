''' <summary>
''' Shows the report descriptions from ReportDesc in a grid on the main form's reports panel and
''' writes user edits back. fillPnlReports adds one row per visible report, and saveReportsVerw
''' copies the edited cells into a new collection, passes it to ReportDesc.setColReports and refills
''' the grid. The grid and buttons are looked up only on the first fill, so the button handlers are
''' hooked up only after that call, and a save before it fails.
''' </summary>
Module ReportsVerwaltung

    Private grdReports As DataGridView = Nothing
    ''' <summary>
    ''' Assigning these WithEvents fields in fillPnlReports attaches btnSave_Click and
    ''' btnAbbrechen_Click to the panel's buttons.
    ''' </summary>
    Private WithEvents btnSave As Button
    Private WithEvents btnAbbrechen As Button

    Friend Sub fillPnlReports()


        Dim i As Integer
        Dim it As Integer
        Dim repDesc As ReportDesc.reportsDesc
        Dim col As Collection = ReportDesc.getColReports

        Try


            If grdReports Is Nothing Then
                grdReports = frmBestandFunc.globFrmBestand.pnlReports.Controls("grdReports")
                btnSave = frmBestandFunc.globFrmBestand.pnlReports.Controls("cmdReportsSpeichern")
                btnAbbrechen = frmBestandFunc.globFrmBestand.pnlReports.Controls("cmdReportsAbbrechen")
            End If

            Dim rName As String

            grdReports.Rows.Clear()

            it = 0

            For i = 0 To col.Count - 1

                Try

                    ' Collection items are 1-based, hence i + 1, and it counts only the rows
                    ' actually added because hidden reports are skipped.
                    repDesc = CType(col.Item(i + 1), ReportDesc.reportsDesc)
                    If repDesc.visible Then
                        ' Builds the short name for column 1: "HPR01 Bestand.rpt" becomes "01
                        ' Bestand" and then "01" after cutting at the first space.
                        rName = repDesc.fileName.Replace("HPR", "").Replace(".rpt", "").Replace(".RPT", "")
                        If rName.IndexOf(" ") > -1 Then
                            rName = rName.Substring(0, rName.IndexOf(" "))
                        End If
                        grdReports.Rows.Add()
                        grdReports.Rows.Item(it).Cells(0).Value = repDesc.aktiv
                        grdReports.Rows.Item(it).Cells(1).Value = rName & " | " & repDesc.Beschreibung
                        ' Column 2's file name is the key saveReportsVerw uses to match rows, and
                        ' column 1's "short | description" text is split at "|" when saving.
                        grdReports.Rows.Item(it).Cells(2).Value = repDesc.fileName
                        grdReports.Rows.Item(it).Cells(3).Value = repDesc.headLine
                        grdReports.Rows.Item(it).Cells(4).Value = repDesc.version
                        it += 1
                    End If


                Catch ex As Exception
                    MsgBox("Fehler beim Hinzufügen von Report " & (i + 1) & ": " & ex.Message)

                End Try


            Next

        Catch ex As Exception
            MsgBox("Fehler in Zeile 48: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

        End Try


    End Sub
    Friend Sub saveReportsVerw()

        'Daten aus dem Dialog in die col übertragen

        Dim col As Collection = ReportDesc.getColReports
        Dim rep As ReportDesc.reportsDesc
        Dim repVerw As Collection = New Collection
        Dim rv As DataGridViewRow
        Dim i As Integer


        frmBestandFunc.globFrmBestand.ScreenWait(True, "")

        Try

            ' Commits a cell that is still being edited so that its value is read below.
            grdReports.EndEdit()

            ' Every report, visible or not, goes into repVerw in its original order, and a report
            ' without a grid row is kept unchanged.
            For i = 1 To col.Count
                rep = CType(col.Item(i), ReportDesc.reportsDesc)
                'Daten finden
                For Each rv In grdReports.Rows
                    If rv.Cells(2).Value = rep.fileName Then
                        rep.aktiv = CType(rv.Cells(0).Value, Boolean)
                        rep.Beschreibung = CStr(rv.Cells(1).Value)
                        ' Keeps the text after the first "|"; text after a second "|" is lost.
                        ' Without "|" this throws, and the Catch ends the save with a message.
                        rep.Beschreibung = rep.Beschreibung.Replace(";", " ").Split("|"c)(1).Trim
                        rep.headLine = CStr(rv.Cells(3).Value)
                        Exit For
                    End If
                Next
                repVerw.Add(rep)
            Next

            ReportDesc.setColReports(repVerw)

            fillPnlReports()

        Catch ex As Exception
            MsgBox("Fehler beim Speichern: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

        End Try

        ' This runs after the Catch, so the wait state is cleared even when saving failed.
        frmBestandFunc.globFrmBestand.ScreenWait(False, "")


    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        saveReportsVerw()
    End Sub

    ''' <summary>
    ''' Leaves the panel without writing grid edits back to ReportDesc.
    ''' </summary>
    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        frmBestandFunc.globFrmBestand.goBack()
    End Sub

End Module

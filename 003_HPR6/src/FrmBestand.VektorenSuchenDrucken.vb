' Handles part of the main form's menu, grid and search actions. It normalises forecast grid
' entries and starts vector calculations for all clients or for the current client. It also
' searches the client list, sorts the e-file list and switches the ATZ-only view on and off. It
' builds and handles the print menu as well. Long-running actions are bracketed by
' ScreenWait(True)/ScreenWait(False). These calls disable and then re-enable menus, toolbars and
' lists, so every True call must be followed by a False call, or the form stays locked.
Imports System.IO
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Cryptography
Imports System.Text
Imports System.Drawing.Printing


Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cleans up a forecast cell after editing. Column 1 holds a date and column 3 holds a value
    ''' whose unit depends on the cProgArt cell of the same row.
    ''' </summary>
    Private Sub dgrPrognose_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgrPrognose.CellEndEdit
        If dgrPrognose.CurrentCell Is Nothing Then Exit Sub
        Select Case dgrPrognose.CurrentCell.ColumnIndex
            Case 1
                ' A bare year without a dot becomes the last day of that year, for example "2030"
                ' becomes "31.12.2030".
                If dgrPrognose.CurrentCell.EditedFormattedValue.ToString.IndexOf(".") = -1 Then
                    dgrPrognose.CurrentCell.Value = "31.12." & dgrPrognose.CurrentCell.EditedFormattedValue.ToString
                End If
                ' A trailing asterisk is removed before the date is normalised.
                If dgrPrognose.CurrentCell.EditedFormattedValue.ToString.Trim.EndsWith("*") Then
                    dgrPrognose.CurrentCell.Value = dgrPrognose.CurrentCell.EditedFormattedValue.ToString.Replace("*", "").Trim
                End If
                ' The final value always passes through PrAllg.normalize_date, whichever of the
                ' adjustments above applied.
                dgrPrognose.CurrentCell.Value = PrAllg.normalize_date(dgrPrognose.CurrentCell.EditedFormattedValue.ToString)

            Case 3
                ' With no type set, both percent and currency markers are stripped, so "5 %" and
                ' "120 EUR" both reduce to numbers. A non-numeric result only triggers a message,
                ' and the text stays in the cell.
                If dgrPrognose.Rows(e.RowIndex).Cells(cProgArt.Name).Value Is Nothing Then
                    dgrPrognose.CurrentCell.Value = (dgrPrognose.CurrentCell.Value & "").ToString.Replace("%", "").Replace("€", "").Replace("EUR", "")
                    If Not IsNumeric(dgrPrognose.CurrentCell.Value) Then MsgBox("Prozentzahl oder Betrag erwartet")
                ElseIf dgrPrognose.Rows(e.RowIndex).Cells(cProgArt.Name).Value = "%" Then
                    dgrPrognose.CurrentCell.Value = (dgrPrognose.CurrentCell.Value & "").ToString.Replace("%", "")
                    If Not IsNumeric(dgrPrognose.CurrentCell.Value) Then MsgBox("Prozentzahl erwartet")
                Else
                    dgrPrognose.CurrentCell.Value = (dgrPrognose.CurrentCell.Value & "").ToString.Replace("€", "").Replace("EUR", "")
                    If Not IsNumeric(dgrPrognose.CurrentCell.Value) Then MsgBox("Betrag erwartet")
                End If

        End Select


    End Sub

    ''' <summary>
    ''' Sets every top-level menu item except mnuHilfe to enableIt, so passing True enables the
    ''' items and False disables them.
    ''' </summary>
    Private Sub disableMenustrip(ByVal enableIt As Boolean)

        For Each menuitem As ToolStripItem In MenuStrip1.Items
            Select Case menuitem.Name
                Case "mnuHilfe"
                Case Else
                    menuitem.Enabled = enableIt
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Recalculates the vectors with -1 as the client argument, whereas the per-client variant
    ''' passes a client id. Exceptions are swallowed, and ScreenWait(False) sits after the Try
    ''' block, so the UI is re-enabled even on failure.
    ''' </summary>
    Private Sub mnuVektorenBerechnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuVektorenBerechnen.Click
        ScreenWait(True)

        Try

            ' rgRenteAb is refreshed from the calculation bases before each run, so the
            ' calculation uses the current setting.
            vmb.rgRenteAb = rechengrundlagen.getDrRGa("RenteAb", 65)

            Dim myVektoren As New frmVektor()
            myVektoren.berechneVektoren(ToolStripProgressBar1, -1, Nothing)
        Catch eX As Exception

        End Try
        ScreenWait(False)
    End Sub

    Private Sub mnuVekBerMandant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVekBerMandant.Click
        mandantVektorenBerechnen()
    End Sub

    Private Sub mandantVektorenBerechnen()
        ' Acts only while the client tab is selected. A non-numeric client id does nothing apart
        ' from the wait-cursor round trip.
        If Not tabControl1.SelectedTab.Name = tabMandant.Name Then Exit Sub
        ScreenWait(True)
        Try
            Dim myVektoren As New frmVektor()
            If IsNumeric(txt_mp_MandantId.Text) Then
                vmb.rgRenteAb = rechengrundlagen.getDrRGa("RenteAb", 65)
                myVektoren.berechneVektoren(ToolStripProgressBar1, CLng(txt_mp_MandantId.Text), Nothing)
            End If
        Catch eX As Exception

        End Try
        ScreenWait(False)
    End Sub


    ''' <summary>
    ''' The dialog is disposed explicitly once ShowDialog returns, because modal forms are not
    ''' disposed on close.
    ''' </summary>
    Private Sub mnuVerrentungsFaktoren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVerrentungsFaktoren.Click
        Try
            Dim frmVerrentung As New frmVerrentungsFaktoren()

            frmVerrentung.ShowDialog()
            frmVerrentung.Dispose()


        Catch eX As Exception
            MsgBox("Fehler in Zeile 17789: " & eX.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Removes only the first selected row. The grid's placeholder row for new entries cannot be
    ''' removed, so it is skipped.
    ''' </summary>
    Private Sub ctxJubiLöschen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxJubiLöschen.Click
        If grdJubi.SelectedRows.Count = 0 Then Exit Sub
        Dim theRow As DataGridViewRow = grdJubi.SelectedRows(0)
        If Not theRow.IsNewRow Then grdJubi.Rows.Remove(theRow)
    End Sub

    ''' <summary>
    ''' The delete entry's caption names the year from the first cell of the selected row, or falls
    ''' back to a plain "löschen" when that cell is empty.
    ''' </summary>
    Private Sub ctxmJubi_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxmJubi.Opening
        If grdJubi.SelectedRows.Count = 0 Then Exit Sub
        Dim theRow As DataGridViewRow = grdJubi.SelectedRows(0)
        If theRow.Cells(0).Value & "" <> "" Then
            ctxJubiLöschen.Text = "Jahr " & theRow.Cells(0).Value & " löschen"
        Else
            ctxJubiLöschen.Text = "löschen"
        End If
    End Sub

    ''' <summary>
    ''' Toggles the e-file list sort. The static lastClickedCol survives between calls. ImageIndex 0
    ''' marks ascending, 1 marks descending and 2 marks an unsorted column. Clicking the same column
    ''' twice gives ascending and then descending. Clicking a new column resets the old column's
    ''' icon to 2 and starts ascending.
    ''' </summary>
    Private Sub eaktenSortieren(ByVal columnIndex As Integer)
        ' Determine whether the column is the same as the last column clicked.
        Dim clickedCol As ColumnHeader = CType(Me.grdEakte.Columns(columnIndex), ColumnHeader)
        Static lastClickedCol As ColumnHeader

        ' Determine what the last sort order was and change it.
        Dim newSortOrder As SortOrder
        Try
            ' Records the sort column in lstPersonenSortCol before sorting starts.
            lstPersonenSortCol = columnIndex

            If lastClickedCol Is Nothing Then
                newSortOrder = SortOrder.Ascending
            Else
                If clickedCol.Equals(lastClickedCol) Then
                    ' Reverse the current sort direction for this column.
                    If (lastClickedCol.ImageIndex = 0) Then
                        newSortOrder = SortOrder.Descending
                    Else
                        newSortOrder = SortOrder.Ascending
                    End If
                Else
                    lastClickedCol.ImageIndex = 2
                    ' Sort in ascending order.
                    newSortOrder = SortOrder.Ascending
                End If
            End If

            lastClickedCol = clickedCol

            ' Set the appropriate sort indicator on the data column.
            If newSortOrder = SortOrder.Ascending Then
                lastClickedCol.ImageIndex = 0
            Else
                lastClickedCol.ImageIndex = 1
            End If

            ' Specify the comparer as the ListView's sorter.

            Me.grdEakte.ListViewItemSorter = New ListViewComparer(columnIndex, newSortOrder, Me.grdEakte, "eAkte")

            ' Sort.
            My.Settings.eAkteSortIndex = columnIndex
            ' The column index is stored in My.Settings before sorting, so the choice persists
            ' even if the sort raises an exception, which is swallowed here.
            Me.grdEakte.Sort()

            If Me.grdEakte.SelectedItems.Count > 0 Then
                Me.grdEakte.SelectedItems(0).EnsureVisible()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuMandantSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMandantSuchen.Click
        mandantenSuchmaskeOpen()
    End Sub

    ''' <summary>
    ''' alllowTabControlDeselect is true only for the duration of the SelectTab call and is reset
    ''' straight afterwards.
    ''' </summary>
    Private Sub mandantenSuchmaskeOpen()
        alllowTabControlDeselect = True
        pnlSuchenPerson.Visible = False
        pnlSuchenMandant.Visible = True

        tabControl1.SelectTab(TabPageSuchen)
        alllowTabControlDeselect = False
    End Sub

    ''' <summary>
    ''' Cyclic search through the client list. It starts after the selected item, or after item 0
    ''' when nothing is selected, wraps past the end, and selects the first match.
    ''' </summary>
    Private Sub sucheMandant()
        Try
            Me.Cursor = Cursors.WaitCursor

            If txtSuchenMandant.Text.Trim.Length = 0 Then
                txtSuchenMandant.Focus()
                PrAllg.show_msg("Bitte tragen Sie einen Begriff in das Suchfeld ein.", txtSuchenPerson, True, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim startIndex As Integer
            Dim theItem As ListViewItem

            If lstMandanten.SelectedItems.Count > 0 Then
                theItem = lstMandanten.SelectedItems.Item(0)
            Else
                theItem = lstMandanten.Items(0)
            End If
            startIndex = theItem.Index

            Dim howToSearch As String = cmbSuchenMandant.Text.ToLower.Trim
            Dim searchCharFlag As Boolean
            Dim columnIndex As Integer

            ' "name" searches MandantName case-insensitively with wildcard support. "nummer"
            ' requires an exact, case-sensitive match in the Mitglied column.
            Select Case howToSearch
                Case "name"
                    columnIndex = lstMandanten.Columns("MandantName").Index
                    searchCharFlag = False
                Case "nummer"
                    columnIndex = lstMandanten.Columns("Mitglied").Index
                    searchCharFlag = True
                Case Else
                    PrAllg.show_msg("Wählen Sie ein gültiges Feld aus in dem gesucht werden soll.", cmbSuchenPerson, True, MsgBoxStyle.Exclamation)
                    Exit Sub
            End Select

            ' The loop runs at most Count times. startIndex is incremented before each test, so
            ' the current item is checked last. Example with 5 items and index 3 selected: it
            ' checks 4, 0, 1, 2 and then 3.
            For i As Integer = 0 To lstMandanten.Items.Count - 1
                startIndex += 1
                If startIndex = lstMandanten.Items.Count Then startIndex = 0
                If searchCharFlag Then
                    If lstMandanten.Items(startIndex).SubItems(columnIndex).Text = txtSuchenMandant.Text Then
                        lstMandanten.SelectedItems.Clear()
                        lstMandanten.Items(startIndex).Selected = True
                        Exit Sub
                    End If
                Else
                    ' Without any asterisk, the term matches anywhere in the name, ignoring case.
                    If txtSuchenMandant.Text.IndexOf("*") = -1 Or (txtSuchenMandant.Text.StartsWith("*") And txtSuchenMandant.Text.EndsWith("*")) Then
                        If lstMandanten.Items(startIndex).SubItems(columnIndex).Text.ToLower.IndexOf(txtSuchenMandant.Text.ToLower) > -1 Then
                            lstMandanten.SelectedItems.Clear()
                            lstMandanten.Items(startIndex).Selected = True
                            Exit Sub
                        End If
                    Else
                        ' A leading asterisk means an ends-with match and a trailing one means a
                        ' starts-with match, with the asterisks removed. For example, "*gmbh"
                        ' matches "Muster GmbH".
                        If txtSuchenMandant.Text.StartsWith("*") Then
                            If lstMandanten.Items(startIndex).SubItems(columnIndex).Text.ToLower.EndsWith(txtSuchenMandant.Text.ToLower.Replace("*", "")) Then
                                lstMandanten.SelectedItems.Clear()
                                lstMandanten.Items(startIndex).Selected = True
                                Exit Sub
                            End If
                        ElseIf txtSuchenMandant.Text.EndsWith("*") Then
                            If lstMandanten.Items(startIndex).SubItems(columnIndex).Text.ToLower.StartsWith(txtSuchenMandant.Text.ToLower.Replace("*", "")) Then
                                lstMandanten.SelectedItems.Clear()
                                lstMandanten.Items(startIndex).Selected = True
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                ' Stops once the search has come back round to the starting item.
                If lstMandanten.Items(startIndex) Is theItem Then Exit Sub
            Next
        Catch ex As Exception
            MsgBox("Fehler in Zeile 17347: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ' The Finally block also runs after the early Exit Sub paths, so the selection is
            ' always scrolled into view and focus returns to the search box.
            If lstMandanten.SelectedItems.Count > 0 Then lstMandanten.SelectedItems(0).EnsureVisible()
            txtSuchenMandant.Focus()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdSuchenMandant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSuchenMandant.Click
        sucheMandant()
    End Sub

    Private Sub txtSuchenMandant_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuchenMandant.KeyUp
        ' Enter in the search box runs the same search as the button, so repeated presses step
        ' through the matches.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            sucheMandant()
        End If
    End Sub

    ''' <summary>
    ''' Opens the component history for the shown person. It requires a numeric person id.
    ''' </summary>
    Private Sub mnuBausteine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBausteine.Click
        Dim strMsg As New Text.StringBuilder()

        Dim TORLALINBausteinHistory As New frmTORLALINBausteinHistory
        If Not IsNumeric(txtPersonId.Text) Then Exit Sub

        If IsDate(txtGebDat.Text) Then buf_gebdat = txtGebDat.Text
        ' Prefixing "0" makes an empty salary read as "0". A value of 3500 becomes "03500", which
        ' is still numeric.
        TORLALINBausteinHistory.gehalt = "0" & mdsPersonen.Tables("person").Rows(0)("gehalt")
        TORLALINBausteinHistory.persId = txtPersonId.Text
        TORLALINBausteinHistory.ShowDialog()
    End Sub

    ''' <summary>
    ''' Copies the screen into the first rows of the Person and PersDyn tables and into PersTZ.
    ''' Jubilee data is copied only when the option is on and its tab is visible. ATZ data is copied
    ''' in ATZ-only mode or when the ATZ tab is visible.
    ''' </summary>
    Private Sub ScreenToMDS()
        personToDataRow(mdsPersonen.Tables("Person").Rows(0), mdsPersonen.Tables("PersDyn").Rows(0))
        persTZtoDataRow(mdsPersonen.Tables("PersTZ"))
        If glob_Jubilaeum AndAlso tabJubilaeum.Visible Then persJubToDataRow(mdsPersonen.Tables("PersJub"), txtPersonId.Text, grdJubi)
        If glob_NurAtz OrElse tabATZ.Visible Then saveATZ(mdsPersonen.Tables("Person").Rows(0))

    End Sub

    ''' <summary>
    ''' With True, it disables input controls and shows statusStr. With False, it re-enables them
    ''' and clears the status. Re-enabling sets every top-level menu item to enabled, whatever state
    ''' it had before.
    ''' </summary>
    Friend Sub ScreenWait(ByVal isWait As Boolean, Optional ByVal statusStr As String = "")
        If isWait Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Me.Cursor = Cursors.WaitCursor
            For Each menuitem As ToolStripItem In MenuStrip1.Items
                If Not menuitem.Name = "mnuHilfe" Then
                    menuitem.Enabled = False
                End If
            Next
            ' The update button is disabled while waiting. On restore it is re-enabled only when
            ' the user has save permission.
            tlUpdate.Enabled = False
            ToolStrip1.Enabled = False
            toolBarImpExp.Enabled = False

            lstMandanten.Enabled = False
            lstPersonen.Enabled = False

            If option_eakte Then
                toolBarEakte.Enabled = False
                grdEakte.Enabled = False

                txtEakteDatei.Enabled = False
                txtEakteInhalt.Enabled = False
            End If
            StatusStripInfo.Text = statusStr
            ' DoEvents lets the cursor and disabled state repaint before the long operation blocks
            ' the UI thread.
            Application.DoEvents()
        Else
            lstMandanten.Enabled = True
            lstPersonen.Enabled = True

            For Each menuitem As ToolStripItem In MenuStrip1.Items
                menuitem.Enabled = True
            Next
            tlUpdate.Enabled = HPRSettings.berechtigungSpeichern
            ToolStrip1.Enabled = True
            toolBarImpExp.Enabled = True
            If option_eakte Then
                toolBarEakte.Enabled = True
                grdEakte.Enabled = True

                txtEakteDatei.Enabled = True
                txtEakteInhalt.Enabled = True
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Me.Cursor = Cursors.Default
            StatusStripInfo.Text = ""
            Application.DoEvents()

        End If

    End Sub

    ''' <summary>
    ''' Shows the projection for the current person. A calculation runs first only when the cached
    ''' TORLALIN result belongs to a different person id.
    ''' </summary>
    Private Sub mnuTORLALINBausteineHochrechnung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTORLALINBausteineHochrechnung.Click
        If txtPersonId.Text = "" Then Exit Sub
        Try
            ' CDbl throws on a non-numeric id, and that exception lands in the Catch block below.
            If CDbl(txtPersonId.Text) <> TORLALIN.torlalinPersid Then

                Call berechnen("")
                System.Windows.Forms.Application.DoEvents()
            End If

            TORLALIN.showHochrechnung()

        Catch ex As Exception
            MsgBox("Fehler in Zeile 16850: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

    End Sub

    Private Sub grdVektoren_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdVektoren.MouseDoubleClick
        updateBeamtenVektorOnScreen()
    End Sub

    ''' <summary>
    ''' Saves the calculation bases to the database before launching the external program, so it
    ''' reads current values. The DATA_MDB path is passed to it as an argument.
    ''' </summary>
    Private Sub mnuPlanung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlanungsBaustein.Click
        Try
            If System.IO.File.Exists(System.IO.Path.Combine(GlobalVars.applicationPath, "Planungsbaustein.exe")) Then
                rechengrundlagen.saveRGToDB()
                Dim myProcess As Process = Process.Start(System.IO.Path.Combine(GlobalVars.applicationPath, "Planungsbaustein.exe"), "DATA_MDB=" & GlobalVars.DATA_MDB)
                ' Marks the external planning program as started once Process.Start has returned.
                planungsDingsStarted = True
            Else
                MsgBox(System.IO.Path.Combine(GlobalVars.applicationPath, "Planungsbaustein.exe") & " nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End If

        Catch eX As Exception
            MsgBox("Fehler in Zeile 16631: " & eX.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub mnuBerechnungZA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBerechnungZA.Click
        Dim frmZinsausweis As New frmZinsausweis
        frmZinsausweis.ShowDialog()
        frmZinsausweis.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the print menu each time it opens. The client and info tabs count as "Mandant" and
    ''' hide the person entries. The dirty-check callback is passed on so that print actions can ask
    ''' about unsaved changes.
    ''' </summary>
    Private Sub mnuDrucken_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDrucken.DropDownOpening
        Dim kategorie As String
        Try

            If tabControl1.SelectedTab.Name = tabMandant.Name OrElse tabControl1.SelectedTab.Name = tabPageInfo.Name Then
                kategorie = "Mandant"
            Else
                kategorie = "Person"
            End If

            Me.Cursor = Cursors.WaitCursor

            ReportViewer.buildMnuDrucken(mnuDrucken, AddressOf lookForDirtyPanelOrCancelBeforePrint, "")
            mnuDruckenPerson.Visible = kategorie <> "Mandant"
        Catch eX As Exception
            MsgBox("Fehler in Zeile 18761: " & eX.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a report run. It creates the viewer with the connection data, determines the person
    ''' id and refines the category. The Finally block always closes and disposes the viewer,
    ''' including on the early Exit Sub after Cancel.
    ''' </summary>
    Friend Sub doMnuDrucken(ByVal reportName As String, ByVal kategorie As String)

        Dim personid As String
        Dim productversion As New FastReportViewer.HPRVersion(My.Application.Info.Version.ToString, "1.0.4", "1.0.9")
        Dim FastReportsViewer As FastReportViewer.frmFastReportsViewer = New FastReportViewer.frmFastReportsViewer(productversion, hpr5Conn.ConnStr, hpr5Conn.Provider, hpr5Conn.db, hpr5Conn.pw, hpr5Conn.userid, hpr5Conn.source, "Reports")
        Me.Cursor = Cursors.WaitCursor

        Try
            If tabControl1.SelectedTab.Name = tabPerson.Name Then
                grdErgebnis.Focus()
                ' The round trip through CLng strips leading zeros, so "0042" becomes "42". A
                ' non-numeric id throws and is reported by the Catch.
                personid = CStr(CLng(txtPersonId.Text))
                If kategorie <> "Person" Then
                    If tabControl1.SelectedTab.Name = tabPerson.Name Then
                        ' Reports outside the person category ask whether to save pending person
                        ' changes first, and Cancel aborts the print.
                        Dim msgReply = askPersonSavingOrCancel()
                        If msgReply = MsgBoxResult.Cancel Then
                            Exit Sub
                        End If
                    End If

                End If

            Else
                ' Off the person tab, the last person from My.Settings is used, prefixed with "0"
                ' so that an empty setting yields "0".
                personid = "0" & My.Settings.LetztePersonen

            End If
            ' The person category is narrowed to NewPerson or DirtyPerson, so a report can tell
            ' unsaved data apart.
            If kategorie = "Person" Then
                If isPersonNew Then
                    kategorie = "NewPerson"
                ElseIf isPersonChanged() Then
                    kategorie = "DirtyPerson"

                End If
            End If

        Catch e As Exception
            PrAllg.show_msg("Fehler beim Drucken: " & e.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            FastReportsViewer.Close()
            FastReportsViewer.Dispose()
            FastReportsViewer = Nothing
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Restores the full person layout after the ATZ-only view. It resets control positions, makes
    ''' the groups visible, re-adds the hidden tabs and re-enables the client fields.
    ''' </summary>
    Private Sub backFromNurATZ()
        lblDatumErstZugang.Left = 8
        txtDatumErstZugang.Left = 126
        txtDatumErstZugang.Top = 6
        lblDatumZusage.Left = 196
        txtDatumZusage.Left = 308
        lblDatumZusage.Top = 6
        txtDatumZusage.Top = 6
        grdJubi.Top = 16
        grdJubi.Left = 17
        grdJubi.Height = 200

        For Each elem As Control In tabAbweichungen.Controls
            elem.Visible = True
        Next
        lblRenteAb.Visible = True
        txtRenteAb.Visible = True
        txtRenteAb.Enabled = True
        txtRenteAb.Left = 164
        lblRenteAb.Left = 7
        grpDienstverhältnis.Visible = True
        grpVersorgungsart.Visible = True
        grpBezuege.Visible = True
        addTab(tabTeilzeit)
        tabJubilaeum.Visible = True
        tabAbweichungen.Visible = True
        txtBemerkungen.Visible = True

        addTab(tabBeihilfePerson)

        grpBezuegeBeamte.Visible = True

        grpVersorgungsLeistungen.Visible = True

        chkAbwHBL.Enabled = True
        chkAbwStg.Enabled = True
        addTab(tabAbwZusagen)
        addTab(tabVW)

        grpDynVektoren.Visible = True

        tabPerson.Controls.Remove(tabPerson.Controls("pnlAtz"))

        txtMandantAnzRen.Enabled = True
        txtMandantHRWert.Enabled = True
        txtMandantWaisenEA.Enabled = True

        ' Some fields are enabled only when their global option is set, rather than always.
        txtMandantZinsBH.Enabled = glob_beih

        txtMandantZinsVers.Enabled = True

        cmb_mp_BundesLand.Enabled = True

        txtMandantAnrechGesRenteProz.Enabled = True
        pnlRechenGrundLageBeamten.Enabled = True
        txtMandantZinsATZ.Enabled = glob_atz
        berech_anzren.Enabled = True


        txtZinsJubi.Enabled = glob_Jubilaeum
        txtZinsATZ.Enabled = glob_atz

        ' Groupbox sizes are recalculated last, after all visibility changes, because the layout
        ' depends on them.
        Call resizeGroupboxes()

    End Sub

    ''' <summary>
    ''' Toggles the ATZ-only view through the menu item's checked state, which is read late-bound
    ''' via sender. It only acts when glob_atz is set, and any exception is swallowed.
    ''' </summary>
    Private Sub mnuATZMaske_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuATZMaske.Click
        If glob_atz Then
            Try
                If Not sender.checked Then
                    isInterimATZ = True
                    aktAnsicht = ""
                    prepareNurATZ()
                    buildStartScreen()
                    sender.checked = True
                Else
                    ' The rollback runs before the flags are cleared and the start screen is
                    ' rebuilt.
                    prepareNurATZRollBack()
                    isInterimATZ = False
                    aktAnsicht = ""
                    glob_NurAtz = False
                    buildStartScreen()
                    sender.checked = False
                End If

                ' The ATZ screen is resized after either switch.
                resizeATZBildschirm()
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub mnuRepair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRepair.Click
        Call checkDatabases(hpr5Conn, 115)

    End Sub
    ''' <summary>
    ''' Reloads the report settings into the grid. The panel stays disabled during the reload and is
    ''' re-enabled afterwards, even on error, before the UI is released.
    ''' </summary>
    Private Sub cmdReportsReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReportsReset.Click
        ScreenWait(True)
        Try
            pnlReports.Enabled = False
            Application.DoEvents()
            ReportViewer.loadSettingsToGridView(grdReports)

        Catch ex As Exception
            MsgBox("Fehler in Zeile 18819: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
        pnlReports.Enabled = True
        ScreenWait(False)
    End Sub

    Private Sub btnInfoAbbrechen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInfoAbbrechen.Click
        abbrechen()
    End Sub

    Private Sub mnuEliQaExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEliQaExport.Click
        bssBRIVOFEN.doEliQaExport()

    End Sub

    ''' <summary>
    ''' Goes back only while glob_break is set.
    ''' </summary>
    Private Sub tlUNICancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tlUNICancel.Click
        If glob_break Then globFrmBestand.goBack()
    End Sub

End Class

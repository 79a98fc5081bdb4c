' Menu, grid and search handlers of the main form. They normalise edits in the forecast grid,
' start vector calculations, search the client list, sort the e-file list, print reports and
' switch the ATZ-only layout on and off. Long-running actions are wrapped in ScreenWait(True) and
' ScreenWait(False), which lock the menus, toolbars and lists and then restore them. Each vector
' calculation first stores the retirement age from getDrRGa in vmb.rgRenteAb and then calls
' frmVektor.berechneVektoren with the status bar progress bar and a client id. Printing chooses
' client or person reports from the selected tab and passes the person's saved or changed state to
' frmCrystalRp.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Math
Imports DynamicDotNetTWAIN.DynamicDotNetTwain
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.IO
Imports JRO
Imports System.Text


Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Normalises the cell that was just edited, by column: column 1 holds a date and column 3 a
    ''' percentage, and other columns stay as typed. Nothing happens when there is no current cell.
    ''' </summary>
    Private Sub dgrPrognose_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgrPrognose.CellEndEdit
        If dgrPrognose.CurrentCell Is Nothing Then
            Exit Sub
        End If
        Select Case dgrPrognose.CurrentCell.ColumnIndex
        Case 1
            ' A value without a dot is taken as a bare year and gets "31.12." in front of it, so
            ' 2024 becomes 31.12.2024.
            If dgrPrognose.CurrentCell.EditedFormattedValue.ToString.IndexOf(".") = -1 Then
                dgrPrognose.CurrentCell.Value = "31.12." & dgrPrognose.CurrentCell.EditedFormattedValue.ToString
            End If
            ' normalize_date reformats the text that is read back from the cell.
            dgrPrognose.CurrentCell.Value = normalize_date(dgrPrognose.CurrentCell.EditedFormattedValue.ToString)
        Case 3
            ' The percent sign is removed, so "3,5%" becomes "3,5". Appending "" turns a null
            ' value into an empty string. A non-numeric result only shows a message, and the
            ' stripped text stays in the cell.
            dgrPrognose.CurrentCell.Value = (dgrPrognose.CurrentCell.Value & "").ToString.Replace("%", "")
            If Not IsNumeric(dgrPrognose.CurrentCell.Value) Then
                MsgBox("Prozentzahl erwartet")
            End If
    End Select
  End Sub

    ''' <summary>
    ''' Sets Enabled on every top-level menu item except mnuHilfe, which stays usable in both
    ''' states.
    ''' </summary>
    Private Sub disableMenustrip(ByVal enableIt As Boolean)
    For Each item As ToolStripItem In MenuStrip1.Items
      Select Case item.Name
        Case "mnuHilfe"
        Case Else
          item.Enabled = enableIt
      End Select
    Next
  End Sub


    ''' <summary>
    ''' Reads the retirement age (default 65) into vmb.rgRenteAb before the calculation, then passes
    ''' -1 as the id. ScreenWait(False) comes after the Try, so the screen is unlocked even when the
    ''' calculation throws.
    ''' </summary>
    Private Sub mnuVektorenBerechnen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuVektorenBerechnen.Click
        ScreenWait(True)
        Try
      vmb.rgRenteAb = getDrRGa("RenteAb", 65)
            Dim frmVektor As New frmVektor
            frmVektor.berechneVektoren(Me.ToolStripProgressBar1, -1, Nothing)
        Catch ex As Exception

        End Try
        ScreenWait(False)
    End Sub


    Private Sub mnuVekBerMandant_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuVekBerMandant.Click
        mandantVektorenBerechnen()
    End Sub

    Private Sub mandantVektorenBerechnen()
        ' Runs only on the client tab. If the client id is not numeric, the calculation is
        ' skipped, but the screen is still locked and unlocked.
        If tbcRG.SelectedTab.Name <> tabMandant.Name Then
            Exit Sub
        End If
    ScreenWait(True)
    Try
      Dim frmVektor As New frmVektor
      If IsNumeric(txt_mp_MandantId.Text) Then
        vmb.rgRenteAb = getDrRGa("RenteAb", 65)
        ' Same calculation as the general menu item, but with the client id from txt_mp_MandantId.
        frmVektor.berechneVektoren(ToolStripProgressBar1, CLng(txt_mp_MandantId.Text), Nothing)
      End If
    Catch ex As Exception
    End Try
    ScreenWait(False)
  End Sub


  Private Sub mnuVerrentungsFaktoren_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuVerrentungsFaktoren.Click
    Try
      ' Opens the factor dialog modally. An error while creating or showing it is reported in a
      ' message box.
      Dim frmVr As New frmVerrentungsFaktoren
      frmVr.ShowDialog()

    Catch ex As Exception
      MsgBox("Fehler in Zeile 17789: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
    End Try
  End Sub

  Private Sub ctxJubiLöschen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctxJubiLöschen.Click
    ' Only the first entry of SelectedRows is removed, even when several rows are selected.
    If grdJubi.SelectedRows.Count = 0 Then Exit Sub
    Dim row As DataGridViewRow
    row = grdJubi.SelectedRows.Item(0)
    grdJubi.Rows.Remove(row)
  End Sub

  Private Sub ctxmJubi_Opening(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles ctxmJubi.Opening
    ' The delete item's caption is set before the menu opens. With a year in the first cell it
    ' reads e.g. "Jahr 2025 löschen", otherwise just "löschen". With no selection, the caption
    ' from the previous opening stays.
    If grdJubi.SelectedRows.Count = 0 Then Exit Sub
    Dim row As DataGridViewRow
    row = grdJubi.SelectedRows.Item(0)
    If row.Cells(0).Value & "" <> "" Then
      ctxJubiLöschen.Text = "Jahr " & row.Cells(0).Value & " löschen"
    Else
      ctxJubiLöschen.Text = "löschen"
    End If
  End Sub
  ''' <summary>
  ''' Sorts the e-file list by a column and toggles the direction. The static bt keeps the header
  ''' sorted last across calls. The first call sorts ascending, a repeated click on the same header
  ''' flips the direction, and a new header resets the old header's image to 2 and sorts ascending.
  ''' ImageIndex 0 marks ascending and 1 descending, and the current direction is read back from it.
  ''' </summary>
  Private Sub eaktenSortieren(ByVal columnIndex As Integer)
    Dim lastHeader As ColumnHeader = grdEakte.Columns(columnIndex)
    Static bt As ColumnHeader = Nothing
    Dim order As SortOrder

    Try
      ' The column is also stored in lstPersonenSortCol and later in My.Settings.eAkteSortIndex.
      lstPersonenSortCol = columnIndex

      If bt Is Nothing Then
        order = SortOrder.Ascending
      ElseIf lastHeader.Equals(bt) Then
        If bt.ImageIndex = 0 Then
          order = SortOrder.Descending
        Else
          order = SortOrder.Ascending
        End If
      Else
        bt.ImageIndex = 2
        order = SortOrder.Ascending
      End If


      bt = lastHeader

      If order = SortOrder.Ascending Then
        bt.ImageIndex = 0
      Else
        bt.ImageIndex = 1
      End If

      ' A new comparer is built on each call with the chosen column and direction. Sort applies
      ' it, and the first selected item is then scrolled back into view.
      grdEakte.ListViewItemSorter = New FrmBestandNewLook.ListViewComparer(columnIndex, order, grdEakte, "eAkte")
      My.Settings.eAkteSortIndex = columnIndex
      grdEakte.Sort()
      If grdEakte.SelectedItems.Count > 0 Then
        grdEakte.SelectedItems(0).EnsureVisible()
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub mnuMandantSuchen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMandantSuchen.Click
        mandantenSuchmaskeOpen()
    End Sub

    ''' <summary>
    ''' alllowTabControlDeselect is True only while SelectTab switches to the search page. Before
    ''' the switch, the person search panel is hidden and the client panel shown.
    ''' </summary>
    Private Sub mandantenSuchmaskeOpen()
        alllowTabControlDeselect = True
        pnlSuchenPerson.Visible = False
        pnlSuchenMandant.Visible = True
        tbcRG.SelectTab(TabPageSuchen)
        alllowTabControlDeselect = False
    End Sub

    ''' <summary>
    ''' Searches lstMandanten in a circle, starting after the selected item, or after the first item
    ''' when nothing is selected. It selects the first match and stops. Each item is checked at most
    ''' once.
    ''' </summary>
    Private Sub sucheMandant()
        Try
            Dim iColumn As Integer
            Dim cnField As Boolean
            Dim startItem As ListViewItem
      Me.Cursor = Cursors.WaitCursor
      ' A blank search term is rejected before any item is checked.
      If txtSuchenMandant.Text.Trim.Length = 0 Then
        txtSuchenMandant.Focus()
        show_msg("Bitte tragen Sie einen Begriff in das Suchfeld ein.", txtSuchenPerson, True, MsgBoxStyle.Exclamation)
        Exit Sub
      End If
      If lstMandanten.SelectedItems.Count > 0 Then
        startItem = lstMandanten.SelectedItems(0)
      Else
        ' With an empty list, Items(0) throws and the Catch reports the error.
        startItem = lstMandanten.Items(0)
      End If
      Dim startIndex As Integer = startItem.Index
      ' The field combo decides the column. "Nummer" compares exactly and case-sensitively against
      ' Mitglied. "Name" searches MandantName without regard to case.
      Select Case cmbSuchenMandant.Text.ToLower.Trim
        Case "name"
          iColumn = lstMandanten.Columns("MandantName").Index
          cnField = False
        Case "nummer"
          iColumn = lstMandanten.Columns("Mitglied").Index
          cnField = True
        Case Else
          show_msg("Wählen Sie ein gültiges Feld aus in dem gesucht werden soll.", cmbSuchenPerson, True, MsgBoxStyle.Exclamation)
          Exit Sub
      End Select
      Dim i As Integer
      For i = 0 To lstMandanten.Items.Count - 1
        ' The index is increased before the test, so the search starts at the item after the start
        ' and wraps from the last item to index 0. Example: with 5 items and item 3 selected, the
        ' order is 4, 0, 1, 2, 3.
        startIndex += 1
        If startIndex = lstMandanten.Items.Count Then startIndex = 0
        If cnField Then
          If lstMandanten.Items(startIndex).SubItems(iColumn).Text = txtSuchenMandant.Text Then
            lstMandanten.SelectedItems.Clear()
            lstMandanten.Items(startIndex).Selected = True
            GoTo ende
          End If
        Else
          ' If the term has no asterisk, or has asterisks at both ends, the term as typed may
          ' occur anywhere in the name.
          If txtSuchenMandant.Text.IndexOf("*") = -1 _
            Or (txtSuchenMandant.Text.StartsWith("*") And txtSuchenMandant.Text.EndsWith("*")) Then
            If lstMandanten.Items(startIndex).SubItems(iColumn).Text.ToLower.IndexOf(txtSuchenMandant.Text.ToLower) > -1 Then
              lstMandanten.SelectedItems.Clear()
              lstMandanten.Items(startIndex).Selected = True
              GoTo ende
            End If
          Else
            ' A leading asterisk requires the name to end with the term, and a trailing one
            ' requires it to start with the term. All asterisks are removed before comparing, so
            ' "Müll*" matches "Müller GmbH".
            If txtSuchenMandant.Text.StartsWith("*") Then
              If lstMandanten.Items(startIndex).SubItems(iColumn).Text.ToLower.EndsWith(txtSuchenMandant.Text.ToLower.Replace("*", "")) Then
                lstMandanten.SelectedItems.Clear()
                lstMandanten.Items(startIndex).Selected = True
                GoTo ende
              End If
            End If
            If txtSuchenMandant.Text.EndsWith("*") Then
              If lstMandanten.Items(startIndex).SubItems(iColumn).Text.ToLower.StartsWith(txtSuchenMandant.Text.ToLower.Replace("*", "")) Then
                lstMandanten.SelectedItems.Clear()
                lstMandanten.Items(startIndex).Selected = True
                GoTo ende
              End If
            End If
          End If
        End If
        ' The loop stops once the start item itself has been checked, so a full circle without a
        ' match leaves the selection unchanged.
        If lstMandanten.Items(startIndex) Is startItem Then
          Exit For
        End If
      Next
' Jump target for a match. In every case, the Finally block then scrolls the selection into view
' and puts focus back in the search box.
ende:
    Catch ex As Exception
      MsgBox("Fehler in Zeile 17347: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
    Finally
            If lstMandanten.SelectedItems.Count > 0 Then
                lstMandanten.SelectedItems(0).EnsureVisible()
            End If
            txtSuchenMandant.Focus()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdSuchenMandant_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSuchenMandant.Click
        sucheMandant()
    End Sub
    ''' <summary>
    ''' Enter runs the same search as the button. Because the search starts after the selected item,
    ''' pressing Enter again moves to the next match.
    ''' </summary>
    Private Sub txtSuchenMandant_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtSuchenMandant.KeyUp
        If eventArgs.KeyCode = Keys.Enter Or eventArgs.KeyCode = Keys.Return Then
            sucheMandant()
        End If
    End Sub

    ''' <summary>
    ''' A numeric person id is required. The salary comes from the first person row, and the "0"
    ''' prefix turns an empty value into a number: "" gives 0 and "3500" gives 3500. The birth date
    ''' is taken into buf_gebdat only if it is a valid date.
    ''' </summary>
    Private Sub mnuBausteine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuBausteine.Click
        Dim bufText As New StringBuilder
        Dim fba As New frmTORLALINBausteinHistory
        If Not IsNumeric(txtPersonId.Text) Then Exit Sub
    If IsDate(txtGebDat.Text) Then buf_gebdat = CDate(txtGebDat.Text)
    fba.gehalt = CSng("0" & mdsPersonen.DataTable("person").Rows(0)("gehalt"))
    fba.persId = CLng(txtPersonId.Text)
    fba.ShowDialog()
  End Sub
  ''' <summary>
  ''' Copies the form fields into mdsPersonen: the base and dynamic rows, the part-time table, and
  ''' the anniversary grid only when that module is on and visible. ATZ data is saved only while
  ''' lofFrmATZ is set.
  ''' </summary>
  Private Sub ScreenToMDS()
    Me.personToDataRow(mdsPersonen.DataTable("Person").Rows(0), mdsPersonen.DataTable("PersDyn").Rows(0))
    Me.persTZtoDataRow(mdsPersonen.DataTable("PersTZ"))
    If glob_Jubilaeum AndAlso isModuleVisible(tbcModules, tabJubiDaten) Then
      persJubToDataRow(mdsPersonen.DataTable("PersJub"), CLng(txtPersonId.Text), grdJubi)
    End If
    If Not lofFrmATZ Is Nothing Then
      lofFrmATZ.saveATZ(mdsPersonen.DataTable("Person").Rows(0))
    End If
  End Sub

  ''' <summary>
  ''' Locks the form when isWait is True and unlocks it otherwise. Locking disables all menu items
  ''' except mnuHilfe, the toolbars, both lists and, when option_eakte is on, the e-file controls,
  ''' and shows statusStr. Unlocking enables everything again, except that tlUpdate follows
  ''' berechtigungSpeichern. Application.DoEvents repaints the changes before the caller continues.
  ''' </summary>
  Friend Sub ScreenWait(ByVal isWait As Boolean, Optional ByVal statusStr As String = "")
    Dim item As ToolStripItem
    If isWait Then
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      Me.Cursor = Cursors.WaitCursor
      For Each item In MenuStrip1.Items
        If item.Name <> "mnuHilfe" Then
          item.Enabled = False
        End If
      Next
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
      Application.DoEvents()
    Else
      lstMandanten.Enabled = True
      lstPersonen.Enabled = True
      For Each item In MenuStrip1.Items
        item.Enabled = True
      Next
      tlUpdate.Enabled = berechtigungSpeichern
      ToolStrip1.Enabled = True
      toolBarImpExp.Enabled = True
      If option_eakte Then
        toolBarEakte.Enabled = True
        grdEakte.Enabled = True
        txtEakteDatei.Enabled = True
        txtEakteInhalt.Enabled = True
      End If
      Windows.Forms.Cursor.Current = Cursors.Default
      Me.Cursor = Cursors.Default
      StatusStripInfo.Text = ""
      Application.DoEvents()
    End If
  End Sub

  Private Sub mnuTORLALINBausteineHochrechnung_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTORLALINBausteineHochrechnung.Click
    ' An empty id returns at once. A non-numeric id makes CDbl throw, and the message then
    ' includes the stack trace.
    If txtPersonId.Text = "" Then Exit Sub
    Try
      ' A recalculation runs only when the loaded person differs from torlalinPersid. Otherwise
      ' the existing results are shown.
      If CDbl(txtPersonId.Text) <> torlalinPersid Then
        Me.berechnen()
        Application.DoEvents()
      End If
      showHochrechnung()
    Catch ex As Exception
      MsgBox("Fehler in Zeile 16850: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
      Exit Sub
    End Try
  End Sub

    Private Sub grdBeamtenVektor_MouseDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles grdBeamtenVektor.MouseDoubleClick
        updateBeamtenVektorOnScreen()
    End Sub

    Private Sub mnuPlanung_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPlanungsBaustein.Click
        Try
            ' The planning program is started only if it exists in the application folder.
            ' saveRGToDB runs first, the database path is passed as the argument DATA_MDB=…, and
            ' planungsDingsStarted records the start.
            If System.IO.File.Exists(applicationPath & "\Planungsbaustein.exe") Then
                Call saveRGToDB()
                Dim process_id As Process = Process.Start(applicationPath & "\Planungsbaustein.exe", "DATA_MDB=" & DATA_MDB)
                planungsDingsStarted = True
            Else
                MsgBox(applicationPath & "\Planungsbaustein.exe nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 16631: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
  End Sub

    Private Sub mnuBerechnungZA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuBerechnungZA.Click
        Dim zins As New frmZinsausweis
        zins.ShowDialog()
    End Sub

    Private Sub mnuDrucken_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDrucken.DropDownOpening
        Try
            Dim kategorie As String
            ' The client tab and the info tab build the print menu from client reports; every
            ' other tab uses person reports.
            If tbcRG.SelectedTab.Name = tabMandant.Name OrElse tbcRG.SelectedTab.Name = tabPageInfo.Name Then
                kategorie = "Mandant"
            Else
                kategorie = "Person"
            End If

            Me.Cursor = Cursors.WaitCursor
            druckenMNU.buildMnuDrucken(Me.mnuDrucken, kategorie)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 18761: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Previews or prints one report. On the person tab the current person id is used, and for a
    ''' non-person report the user is first asked to save or cancel. On other tabs the last person
    ''' from the settings is used, with a "0" in front. Person reports become NewPerson or
    ''' DirtyPerson for a new or changed person.
    ''' </summary>
    Friend Sub doMnuDrucken(ByVal reportName As String, ByVal kategorie As String)
        Dim rfrmCrystalRp As New frmCrystalRp
        Dim person As String
        Me.Cursor = Cursors.WaitCursor
        Try
            If tbcRG.SelectedTab.Name = tabPersonenDaten.Name Then
                grdErgebnis.Focus()
                person = CStr(CLng(txtPersonId.Text))
                If kategorie <> "Person" Then
                    If tbcRG.SelectedTab.Name = tabPersonenDaten.Name Then
                        Dim r As MsgBoxResult = askPersonSavingOrCancel()
                        If r = MsgBoxResult.Cancel Then
                            Exit Sub
                        End If
                    End If
                End If
            Else
                person = "0" & My.Settings.LetztePersonen
            End If

            If kategorie = "Person" Then
                If isPersonNew() Then
                    kategorie = "NewPerson"
                ElseIf Me.isPersonChanged Then
                    kategorie = "DirtyPerson"
                End If
            End If

            rfrmCrystalRp.init(person, kategorie, CDate(getDrRGa("Stichtag", defStichtag)), mdsPersonen, lblPersonZusatz1.Text, lblPersonZusatz2.Text, 0)
            ' My.Settings.mnuPrint chooses the output: 0 opens a preview dialog, 1 prints
            ' directly, and any other value prints nothing. In every case, including the early
            ' exit after Cancel, the Finally block closes and disposes the report form.
            Select Case My.Settings.mnuPrint
                Case 0
                    rfrmCrystalRp.prepare(reportName, My.Settings.LetzteMandanten)
                    rfrmCrystalRp.ShowDialog()
                Case 1
                    rfrmCrystalRp.toPrinter(reportName, My.Settings.LetzteMandanten)
                Case Else
                    Exit Sub
            End Select

        Catch ex As Exception
            show_msg("Fehler beim Drucken: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            rfrmCrystalRp.closeMe()
            rfrmCrystalRp.Close()
            rfrmCrystalRp.Dispose()
            rfrmCrystalRp = Nothing
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Restores the full person layout after the ATZ-only view. The first-entry date, the
    ''' anniversary grid and the retirement-age fields return to fixed positions, and the deviation
    ''' controls, group boxes and module tabs are shown again. pnlAtz is removed and the report list
    ''' is cleared. Client fields become editable again, while the beihilfe, ATZ and anniversary
    ''' interest fields follow their global switches.
    ''' </summary>
    Private Sub backFromNurATZ()
        lblDatumErstZugang.Left = 8
        txtDatumErstZugang.Left = 126
        txtDatumErstZugang.Top = 6
        grdJubi.Top = 16
        grdJubi.Left = 17
        grdJubi.Height = 200
        Dim c As Control
        For Each c In pnlAbweichungen.Controls
            c.Visible = True
        Next
        lblRenteAb.Visible = True
        txtRenteAb.Visible = True
        txtRenteAb.Left = 164
        lblRenteAb.Left = 7
        gbDienstverhaeltnis.Visible = True
        gbBezuege.Visible = True
        hideModules(tbcModules, tabTeilzeit, True)
        hideModules(tbcModules, tabJubiDaten, True)
        gbAbweichungen.Visible = True
        hideModules(tbcModules, tabBeamtenVektor, True)
        hideModules(tbcModules, tabBeihilfeDaten, True)
        gbBezuegeBeamten.Visible = True
        tabPersonenDaten.Controls.Remove(tabPersonenDaten.Controls("pnlAtz"))
        ReportDesc.colReports = Nothing
    txtMandantAnzRen.Enabled = True
    txtMandantHRWert.Enabled = True
    txtMandantWaisenEA.Enabled = True
    txtMandantZinsBH.Enabled = glob_beih
    txtMandantZinsVers.Enabled = True
    cmb_mp_BundesLand.Enabled = True
    txtMandantAnrechGesRenteProz.Enabled = True
    txtMandantZinsATZ.Enabled = glob_atz
        berech_anzren.Enabled = True
        txtZinsJubi.Enabled = GlobalVars.glob_Jubilaeum
        txtZinsATZ.Enabled = GlobalVars.glob_atz
        gbVersorgungsart.Text = "Versorgungsart"
    End Sub

    ''' <summary>
    ''' Acts only when glob_atz is on. Whether pnlAtz exists on the person tab decides the direction
    ''' of the switch. The menu check mark follows the new state through late-bound sender.checked,
    ''' which Option Strict Off allows.
    ''' </summary>
    Private Sub mnuATZMaske_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuATZMaske.Click
        If glob_atz Then
            Try
                If tabPersonenDaten.Controls("pnlAtz") Is Nothing Then
                    isInterimATZ = True
                    aktAnsicht = ""
                    Call prepareNurATZ()
                    buildStartScreen()
                    sender.checked = True
                Else
                    prepareNurATZRollBack()
                    isInterimATZ = False
                    aktAnsicht = ""
          glob_NurAtz = False
                    buildStartScreen()
                    sender.checked = False
                End If
            Catch ex As Exception
            End Try
        End If
  End Sub

  Private Sub mnuRepair_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRepair.Click
    checkDatabases(hpr5Conn, 115)
  End Sub
  ''' <summary>
  ''' The reports panel is disabled while the reports reload. Re-enabling sits outside the Try, so
  ''' it also happens after an error.
  ''' </summary>
  Private Sub cmdReportsReset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReportsReset.Click
    ScreenWait(True)
    Try
      pnlReports.Enabled = False
      Application.DoEvents()
      reloadReports()
      fillPnlReports()
    Catch ex As Exception
      MsgBox("Fehler in Zeile 18819: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
    End Try
    pnlReports.Enabled = True
    ScreenWait(False)
  End Sub
  Private Sub btnInfoAbbrechen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnInfoAbbrechen.Click
    abbrechen()
  End Sub

    Private Sub mnuEliQaExport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEliQaExport.Click
        doEliQaExport()
    End Sub

    ''' <summary>
    ''' Goes back only when glob_break is set; otherwise the click does nothing.
    ''' </summary>
    Private Sub tlUNICancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tlUNICancel.Click
        If glob_break Then
            frmBestandFunc.globFrmBestand.goBack()
        End If
    End Sub

End Class

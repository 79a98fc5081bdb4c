' Part of a Windows Forms form that checks the client settings entered for a new database, keeps
' the database-open menu with its pinned and recent entries, and handles assorted grid, menu, tab
' and field events. The pinned and recent databases live in My.Settings as pipe-delimited strings:
' buildRecentlistMenu turns them into menu items, mnuDBOpen_MouseUp edits the pinned string on
' right-click, and mnuRecentList_Click opens an entry or prunes it from the recent string. The
' menu is rebuilt every time the mnuBestand drop-down opens, so it always reflects the current
' settings. Retirement-age lookup in ermittleRentenEintrittScreen runs first in
' txtRenteAb_Validating, and its success gates the Beihilfe and vector refresh.
Partial Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because this handler is attached, the grid does not show its default data-error dialog; the
    ''' error is dropped and the VB Err object reset.
    ''' </summary>
    Private Sub grdJubi_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdJubi.DataError
        Err.Clear()
    End Sub

    ''' <summary>
    ''' The cursor is reset after the Try block, so it returns to default even if closing the menu
    ''' throws.
    ''' </summary>
    Private Sub ctxErgebnisClose_Click(sender As Object, e As System.EventArgs) Handles ctxErgebnisClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ContextMenuGrdErgebnis.Close()

        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub grdErgebnis_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles grdErgebnis.MouseDown
        ' Any mouse press on the result grid dismisses its open context menu.
        If ContextMenuGrdErgebnis.Visible Then ContextMenuGrdErgebnis.Close()
    End Sub

#Region "neue Datenbank anlegen"

    ''' <summary>
    ''' Runs checks in order and returns False at the first failure, after show_msg has reported it
    ''' and (where a control is passed) pointed at the offending field. Text starting with "(" is
    ''' treated as a default taken from elsewhere and skips the check. As a side effect several
    ''' fields get their canonical spelling or case.
    ''' </summary>
    Private Function plausiMandant() As Boolean
        Dim bes, bl As String

        ' Empty or "("-prefixed text passes; anything else must equal a list entry exactly,
        ' because Items.Contains compares whole strings.
        If Not cmbMandantBewertungsverfahren.Text.StartsWith("(") AndAlso
                cmbMandantBewertungsverfahren.Text.Length > 0 Then
            If Not cmbMandantBewertungsverfahren.Items.Contains(cmbMandantBewertungsverfahren.Text) Then
                show_msg("Bitte geben Sie ein gültiges Bewertungsverfahren ein.", cmbMandantBewertungsverfahren, True, MsgBoxStyle.Exclamation)
                Return False
            End If
        End If
        If Not cmbMandantFinBeg.Text.StartsWith("(") AndAlso cmbMandantFinBeg.Text.Length > 0 Then
            If Not cmbMandantFinBeg.Items.Contains(cmbMandantFinBeg.Text) Then
                show_msg("Bitte geben Sie einen gültigen Finanzierungsbeginn ein.", cmbMandantFinBeg, True, MsgBoxStyle.Exclamation)
                Return False
            End If
        End If
        ' Unlike the other checks, an empty interest basis is accepted by the Case "" branch below
        ' rather than by a length test.
        If Not cmbMandantZins.Text.StartsWith("(") Then
            Select Case cmbMandantZins.Text.ToLower
                ' "individuell" needs numeric, non-negative rates: always in txtMandantZinsVers,
                ' and in the BH and ATZ fields only while glob_beih or glob_atz is set. For
                ' example "-1" is numeric but fails the < 0 test.
                Case "individuell".ToLower
                    cmbMandantZins.Text = "individuell"
                    If Not IsNumeric(txtMandantZinsVers.Text) Then
                        show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsVers, True, MsgBoxStyle.Exclamation)
                        Return False
                    Else
                        If CSng(txtMandantZinsVers.Text) < 0 Then
                            show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsVers, True, MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If
                    If glob_beih Then
                        If Not IsNumeric(txtMandantZinsBH.Text) Then
                            show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsBH, True, MsgBoxStyle.Exclamation)
                            Return False
                        Else
                            If CSng(txtMandantZinsBH.Text) < 0 Then
                                show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsBH, True, MsgBoxStyle.Exclamation)
                                Return False
                            End If
                        End If
                    End If
                    If glob_atz Then
                        If Not IsNumeric(txtMandantZinsATZ.Text) Then
                            show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsATZ, True, MsgBoxStyle.Exclamation)
                            Return False
                        Else
                            If CSng(txtMandantZinsATZ.Text) < 0 Then
                                show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsATZ, True, MsgBoxStyle.Exclamation)
                                Return False
                            End If
                        End If
                    End If
                ' Both accepted spellings are rewritten to the single form "EStG Zinssätze".
                Case "EStG".ToLower, "EStG Zinssätze".ToLower
                    cmbMandantZins.Text = "EStG Zinssätze"
                Case "(Rechengrundlagen)".ToLower
                    cmbMandantZins.Text = "(Rechengrundlagen)"
                Case ""
                Case Else
                    show_msg("Bitte geben Sie eine gültige Zinsgrundlage an.", cmbMandantZins, True, MsgBoxStyle.Exclamation)
                    Return False
            End Select
        End If

        If Not cmb_mp_BundesLand.Text.StartsWith("(") AndAlso _
                    cmb_mp_BundesLand.Text.Trim.Length > 0 Then
            Dim i As Integer
            ' Comparison is trimmed and case-insensitive; a match replaces the typed text with the
            ' spelling from bundesLand.
            For i = 0 To bundesLand.Length - 1
                If cmb_mp_BundesLand.Text.Trim.ToLower = bundesLand(i).ToLower Then
                    cmb_mp_BundesLand.Text = bundesLand(i)
                    Exit For
                End If
            Next
            ' A VB For loop that runs to completion leaves i one past the last index, so i =
            ' bundesLand.Length means no match; Exit For leaves i at the matching index instead.
            If i = bundesLand.Length Then
                show_msg("Bitte geben Sie ein gültiges Bundesland an.", cmb_mp_BundesLand, True, MsgBoxStyle.Exclamation)
                Return False
            End If
        End If

        If Not txtMandantRenteAb.Text.StartsWith("(") AndAlso _
                    txtMandantRenteAb.Text.Trim.Length > 0 Then
            If Not IsNumeric(txtMandantRenteAb.Text) Then
                show_msg("Bitte geben Sie ein gültiges Renteneintrittsalter an.", txtMandantRenteAb, True, MsgBoxStyle.Exclamation)
                Return False
            End If
        End If
        ' Upper-casing runs for every value, including empty and "("-prefixed ones.
        txtMandantRenteAb.Text = txtMandantRenteAb.Text.ToUpper

        ' Focus is set before the message because show_msg gets no control to point at here.
        If txt_mp_Name.Text.Trim = "" Then
            txt_mp_Name.Focus()
            show_msg("Bitte geben Sie einen Namen ein.", , True, MsgBoxStyle.Exclamation)
            Return False
        End If

        If txt_mp_Mitglied.Text.Trim = "" Then
            txt_mp_Mitglied.Focus()
            show_msg("Bitte geben Sie eine eindeutige Mandantennummer ein.", , True, MsgBoxStyle.Exclamation)
            Return False
        End If

        ' The reference date, salary table and state are taken from rechengrundlagen (with the
        ' given defaults) and checked together by plausiBundeslandBesoldung; the label "höchste
        ' bekannte Erhöhung" is mapped to the table label first.
        Dim bBerStichT = rechengrundlagen.getDrRGa("Stichtag", defStichtag)
        bes = rechengrundlagen.getDrRGa("besTab", "höchste bekannte Besoldungstabelle")
        If bes = "höchste bekannte Erhöhung" Then bes = "höchste bekannte Besoldungstabelle"

        ' A "("-prefixed state means the value from rechengrundlagen applies, falling back to
        ' "Bund".
        If cmb_mp_BundesLand.Text.StartsWith("(") Then
            bl = rechengrundlagen.getDrRGa("BundesLand", "Bund")
        Else
            bl = cmb_mp_BundesLand.Text
        End If
        bl = korrigiereSachsen(bl)

        If Not plausiBundeslandBesoldung(bBerStichT, bl, bes) Then Return False

        Return True
    End Function
#End Region

#Region "recent list"

    ''' <summary>
    ''' The menu item's Tag carries the entry. More than two colon-separated parts marks a SQL
    ''' Server entry whose parts 0, 1 and 2 are passed to openSQLSERVER; a path such as
    ''' "C:\data\x.mdb" splits into only two parts and is treated as an Access file.
    ''' </summary>
    Private Sub mnuRecentList_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sDB As String = sender.tag
        Dim strDB As String

        Dim sRecentlist() As String
        Dim i As Integer

        Try
            If sDB.Split(":").Length > 2 Then
                'SQLSERVER
                Dim sArrDB() As String
                sArrDB = sDB.Split(":")
                strDB = sArrDB(2)
                openSQLSERVER(sArrDB(1), strDB, sArrDB(0), userId, "")
                ' Returning here skips buildScreenACCESS, which runs for both Access branches.
                Return
            Else
                'ACCESS
                If Not System.IO.File.Exists(sDB) Then
                    MsgBox("Die Datenbank '" & sDB & "' ist nicht mehr vorhanden", MsgBoxStyle.Information)

                    ' The missing file's entry and every entry from index 3 onward are blanked,
                    ' then joined and "||" collapsed. For "a|b|c|d|e" with b missing, the parts
                    ' a,"",c,"","" join to "a||c||", which becomes "a|c|".
                    sRecentlist = My.Settings.RecentList.Split("|")

                    For i = 0 To sRecentlist.Length - 1
                        If sRecentlist(i).ToUpper = sDB.ToUpper Or i > 2 Then sRecentlist(i) = ""
                    Next i

                    My.Settings.RecentList = Join(sRecentlist, "|").Replace("||", "|")
                Else
                    ' An existing file is moved into the recent list before the database is
                    ' switched.
                    addRecentList(DATA_MDB, sDB)
                    changeDb(sDB)
                End If
            End If

            buildScreenACCESS()

        Catch ex As Exception
            ' Any failure in either branch ends in this one generic message.
            MsgBox("Datenbank kann nicht geöffnet werden", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try

    End Sub

    ''' <summary>
    ''' Event-signature overload so the method can be attached with AddHandler to the menu item
    ''' built in buildRecentlistMenu.
    ''' </summary>
    Private Sub searchDatabase(ByVal sender As Object, ByVal e As System.EventArgs)
        searchDatabase()
    End Sub
    Private Sub searchDatabase()
        Dim dlg As New OpenFileDialog
        Dim f As String

        ' The menu is closed first so it does not stay open behind the file dialog.
        mnuBestand.HideDropDown()

        dlg.Title = "Öffnen"
        dlg.CheckFileExists = True
        dlg.Multiselect = False
        dlg.Filter = " HPR Bestand|*.mdb; *.accdb"
        If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return
        f = dlg.FileName.ToLower
        ' The extension test also accepts ".hpr", which the dialog filter does not list.
        If Not (f.EndsWith(".mdb") Or f.EndsWith(".accdb") Or f.EndsWith(".hpr")) Then
            MsgBox("Die Datei ist kein HPR Bestand!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Return
        End If

        addRecentList(DATA_MDB, dlg.FileName)
        If System.IO.File.Exists(dlg.FileName) Then
            changeDb(dlg.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Fills mnuDBOpen with pinned entries, a separator, recent entries and a final "open other"
    ''' item. Each list contributes entries from at most its first ten positions; empty positions
    ''' count toward the ten but add no item.
    ''' </summary>
    Private Sub buildRecentlistMenu()
        Dim i As Integer
        Dim mi As ToolStripMenuItem
        Dim sRecentlist() As String, sPinnedlist() As String

        ' With an empty recent list the method returns before clearing, so the previous items
        ' stay, pinned ones included.
        If My.Settings.RecentList = "" Then Exit Sub

        With mnuDBOpen
            Try
                .DropDownItems.Clear()

                sPinnedlist = My.Settings.PinnedList.Split("|")
                For i = 0 To sPinnedlist.Length - 1
                    If sPinnedlist(i) <> "" Then
                        mi = New ToolStripMenuItem
                        ' Paths over 150 characters are shown as their first 75 and last 75
                        ' characters around "..."; a 200-character path shows characters 1–75 and
                        ' 126–200. The Tag keeps the full path for opening.
                        If sPinnedlist(i).Length > 150 Then
                            mi.Text = sPinnedlist(i).Substring(0, 75) & "..." & sPinnedlist(i).Substring(sPinnedlist(i).Length - 75)
                        Else
                            mi.Text = sPinnedlist(i)
                        End If
                        mi.Tag = sPinnedlist(i)
                        ' Left click opens the entry; the MouseUp handler toggles pinning on right
                        ' click.
                        AddHandler mi.Click, AddressOf mnuRecentList_Click
                        AddHandler mi.MouseUp, AddressOf mnuDBOpen_MouseUp

                        .DropDownItems.Add(mi)
                    End If

                    If i = 9 Then
                        Exit For
                    End If
                Next i
                ' SeperatorPinned is an existing item reused on every rebuild and added only when
                ' at least one pinned item was added.
                If .DropDownItems.Count <> 0 Then
                    SeperatorPinned.Visible = True
                    .DropDownItems.Add(SeperatorPinned)
                End If

                sRecentlist = My.Settings.RecentList.Split("|")
                For i = 0 To sRecentlist.Length - 1
                    If sRecentlist(i) <> "" Then
                        mi = New ToolStripMenuItem
                        If sRecentlist(i).Length > 150 Then
                            mi.Text = sRecentlist(i).Substring(0, 75) & "..." & sRecentlist(i).Substring(sRecentlist(i).Length - 75)
                        Else
                            mi.Text = sRecentlist(i)
                        End If
                        mi.Tag = sRecentlist(i)
                        mi.Checked = False
                        If My.Settings.PinnedList.Contains(mi.Tag) Then
                        End If
                        AddHandler mi.Click, AddressOf mnuRecentList_Click
                        AddHandler mi.MouseUp, AddressOf mnuDBOpen_MouseUp

                        .DropDownItems.Add(mi)
                    End If

                    If i = 9 Then
                        Exit For
                    End If
                Next i

                ' The last item opens the file dialog; its Tag is not a path and it gets no pin
                ' handler.
                mi = New ToolStripMenuItem
                mi.Text = "andere Datenbank öffnen"
                mi.Tag = "andere DB"
                AddHandler mi.Click, AddressOf searchDatabase
                .DropDownItems.Add(mi)


            Catch ex As Exception

            End Try

        End With
    End Sub

    ''' <summary>
    ''' Right click toggles the item's Tag in PinnedList; entries are stored with a trailing "|", so
    ''' removal replaces the Tag plus that delimiter.
    ''' </summary>
    Private Sub mnuDBOpen_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            Dim mnuitm As ToolStripMenuItem

            mnuitm = CType(sender, ToolStripMenuItem)

            If My.Settings.PinnedList.Contains(mnuitm.Tag) Then
                My.Settings.PinnedList = My.Settings.PinnedList.Replace(mnuitm.Tag & "|", "")
            Else
                My.Settings.PinnedList = My.Settings.PinnedList & mnuitm.Tag & "|"
            End If

            ' Rebuilding at once lets the open menu show the new pinned state.
            buildRecentlistMenu()

        End If

    End Sub

#End Region
    ''' <summary>
    ''' Key values 96 and 97 are the numeric keypad 0 and 1, choosing the first or second gender
    ''' entry.
    ''' </summary>
    Private Sub cmbGeschlecht_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyValue
            Case 96
                cmbGeschlecht.SelectedIndex = 0
            Case 97
                cmbGeschlecht.SelectedIndex = 1
        End Select
    End Sub

    Private Sub mnuBestand_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBestand.DropDownOpening

        Me.buildRecentlistMenu()
        Me.setMnuInfolist()
        ' The SQL drop-database item is hidden whenever SQLBestand is above -1 and otherwise
        ' follows glob_SQLSERVER.
        If SQLBestand > -1 Then
            mnuSQLKillDB.Visible = False
        Else
            mnuSQLKillDB.Visible = glob_SQLSERVER
        End If

    End Sub

    Private Sub mnuAuswertung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAuswertung.Click
        ' showAuswertung is only called while mnuAuswBestandsEntw is hidden.
        If Not mnuAuswBestandsEntw.Visible Then showAuswertung()
    End Sub

    Private Sub mnuBeihilfe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBeihilfe.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Unsaved changes on the personal data tab are only flagged when saving is permitted,
            ' so they can be dealt with later.
            If tbcRG.SelectedTab Is tabPersonenDaten Then
                If berechtigungSpeichern AndAlso isPersonChanged() Then
                    showRGinterim = True
                    personIsDirty = True
                End If
            End If
            fillpnlBeihilfe(getSysParAllItems)
            ' The flag is raised only around this programmatic tab switch and cleared right after.
            alllowTabControlDeselect = True
            tbcRG.SelectTab(tabBeihilfe)
            alllowTabControlDeselect = False

        Catch ex As Exception

        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rebuilds the salary-table list for the selected state: two fixed choices, then one entry per
    ''' table whose "ab" is below buf_maxBekanntAB and whose "zum" year is strictly greater than the
    ''' current year minus 15.
    ''' </summary>
    Private Sub fillCMBBesTab()
        Dim oDR As DataRow
        Dim dTemp As Date

        Dim oDT = systemTabellen.getVorhandeneBesoldung(cmbRGBundesLand.Text)
        ' With no table data the combo keeps its current items and text.
        If oDT Is Nothing Then Exit Sub

        With oDT
            Dim sTmp = cmbBesTabelle.Text
            cmbBesTabelle.Items.Clear()
            cmbBesTabelle.Items.Add("höchste bekannte Besoldungstabelle")
            cmbBesTabelle.Items.Add("zum Stichtag gültige")

            For Each oDR In .Rows
                If oDR("ab") < buf_maxBekanntAB Then
                    dTemp = CDate(oDR.Item("zum"))
                    If dTemp.Year > Now.Year - 15 Then
                        cmbBesTabelle.Items.Add((cmbRGBundesLand.Text & " ") & oDR.Item("zum"))
                    End If
                End If
            Next

            ' The previous choice is kept if it is still offered; otherwise the list falls back to
            ' the highest known table.
            If cmbBesTabelle.Items.Contains(sTmp) Then
                cmbBesTabelle.Text = sTmp
            Else
                cmbBesTabelle.Text = "höchste bekannte Besoldungstabelle"
            End If
        End With
    End Sub

    Private Sub cmbRGBundesLand_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRGBundesLand.SelectedIndexChanged
        fillCMBBesTab()

    End Sub

    ''' <summary>
    ''' Returns False for an invalid birth date, and also after an exception because no value is set
    ''' on that path. A positive number in txtRenteAb is used directly; otherwise the age is derived
    ''' from the person group and written back in parentheses to mark it as computed.
    ''' </summary>
    Private Function ermittleRentenEintrittScreen() As Boolean
        Try
            If Not IsDate(txtGebDat.Text) Then Return False
            isBeamtenVersorgung = cmbVersorgungsart.Text = "Beamtenversorgung"
            rgRenteAb = rechengrundlagen.getDrRGa("RenteAb", 65)
            rgBerechnungsStichTag = CDate(rechengrundlagen.getDrRGa("Stichtag", defStichtag))

            If IsNumeric(txtRenteAb.Text) AndAlso CDbl(txtRenteAb.Text) > 0 Then
                ' CInt rounds a fractional entry to a whole age.
                buf_Altersrente_ab = CInt(txtRenteAb.Text)
            Else

                Select Case cmbPersonenGruppe.Text
                    Case "Aktive(r)", "Beamte auf Zeit", "ehem. Aktive(r)", "Invalide", "Waise (lebensl. Zahlung)"
                        ' fn_buf_ktab must fill buf_ktab before getRenteAbmitAnhebung reads it.
                        fn_buf_ktab(cmbVersorgungsart.Text, mdsPersonen.DataTable("Person").Rows(0), mdsPersonen.DataTable("PersTZ").Select("persid>-0"), txtGebDat.Text)

                        buf_Altersrente_ab = getRenteAbmitAnhebung(txtRenteAb.Text, txtPersonMID.Text, txtGebDat.Text, cmbPersonenGruppe.Text, cmbZulage.Text, txtDatumErstZugang.Text,
                                                                   cmbLaufbahn.Text, buf_ktab, optKuerzErrechnen.Checked, New cache, isBeamtenVersorgung)
                        txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                        txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                    Case "Waise", "Witwe(r)"
                        ' The age is the reference-date year minus the year of buf_gebdat minus 2,
                        ' not of the text box; a 64-year difference gives 62. For any other group
                        ' buf_Altersrente_ab and the text fields stay unchanged.
                        buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2
                        txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                        txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                End Select
            End If
            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 16077: " + ex.Message(), MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

    End Function

    ''' <summary>
    ''' Validation is never cancelled; after trimming, the retirement age is recomputed and, only on
    ''' success, Beihilfe and the benefit vectors are refreshed.
    ''' </summary>
    Private Sub txtRenteAb_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtRenteAb.Validating
        Dim txt = CType(sender, TextBox)

        txt.Text = Trim(txt.Text)

        If ermittleRentenEintrittScreen() Then
            fetchBeihilfe()
            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                updateBeamtenVektorOnScreen()
            Else
                ' For non-Beamtenversorgung cases a True result from evtl_shift_vektoren triggers
                ' the warning that the individual vectors must be rebuilt.
                If evtl_shift_vektoren() Then
                    show_msg("Individuelle Vektoren müssen neu aufgebaut werden!", , True, MsgBoxStyle.Exclamation)
                End If
            End If
        End If

    End Sub

    Private Sub cmbSuchen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSuchenPerson.SelectedIndexChanged
        Dim cbb = cmbSuchenPerson.Text
        Select Case cbb
            ' "Status" swaps the search text box for a status combo, whose fixed choices are added
            ' only the first time it is empty.
            Case "Status"
                txtSuchenPerson.Visible = False
                cmbSuchenStatus.Visible = True
                If cmbSuchenStatus.Items.Count = 0 Then
                    cmbSuchenStatus.Items.Add("<> OK")
                    cmbSuchenStatus.Items.Add("Fehler")
                    cmbSuchenStatus.Items.Add("Geändert")
                    cmbSuchenStatus.Items.Add("Neu")
                    cmbSuchenStatus.Items.Add("OK")
                    cmbSuchenStatus.Items.Add("Importiert")
                End If
            Case Else
                cmbSuchenStatus.Visible = False
                txtSuchenPerson.Visible = True
        End Select
    End Sub

End Class

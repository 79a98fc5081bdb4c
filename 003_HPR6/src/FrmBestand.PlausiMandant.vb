' Validates the client ("Mandant") entry fields before saving, builds the database menu from the
' recent and pinned lists, opens Access files or SQL Server databases, and handles several menu,
' tab and field events of the stock form. Both database lists are kept in My.Settings as
' "|"-separated strings. The menu is rebuilt each time the stock menu opens and after an entry is
' pinned or unpinned. Clicking an entry opens its database, and a right-click toggles its pinned
' state. Field events recompute derived values such as the retirement age, which are written in
' parentheses to mark them as not typed in.
Imports HPR6
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.OleDb
Imports System.IO

Imports HPRDB

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

#Region "Validation"

    ''' <summary>
    ''' Returns False at the first failing check, after show_msg has reported it, and True only when
    ''' every check passes. A field whose text starts with "(" shows a value taken from elsewhere
    ''' and skips its check. The interest, state and retirement-age fields are rewritten to their
    ''' canonical spelling or case along the way.
    ''' </summary>
    Private Function plausiMandant() As Boolean

        ' An empty text or a "(" placeholder passes, and any other text must match one of the
        ' combo's own items exactly.
        If Not cmbMandantBewertungsverfahren.Text.StartsWith("(") AndAlso cmbMandantBewertungsverfahren.Text.Length > 0 AndAlso
            (Not cmbMandantBewertungsverfahren.Items.Contains(cmbMandantBewertungsverfahren.Text)) Then

            show_msg("Bitte geben Sie ein gültiges Bewertungsverfahren ein.", cmbMandantBewertungsverfahren)
            Return False
        End If
        If Not cmbMandantFinBeg.Text.StartsWith("(") AndAlso cmbMandantFinBeg.Text.Length > 0 AndAlso
            (Not cmbMandantFinBeg.Items.Contains(cmbMandantFinBeg.Text)) Then

            show_msg("Bitte geben Sie einen gültigen Finanzierungsbeginn ein.", cmbMandantFinBeg)
            Return False
        End If

        ' Matching is done in lower case, and each accepted spelling is written back in its
        ' canonical form. For example, "estg" becomes "EStG Zinssätze". An empty selection is
        ' accepted without change.
        If Not cmbMandantZins.Text.StartsWith("(") Then
            Select Case cmbMandantZins.Text.ToLower
                Case "individuell".ToLower
                    cmbMandantZins.Text = "individuell"
                    ' The IsNumeric test must come first, so that CSng below only runs on
                    ' parseable text. The same pair of checks is repeated for the allowance and
                    ' ATZ rates when those options are enabled.
                    If Not IsNumeric(txtMandantZinsVers.Text) Then
                        show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsVers)
                        Return False

                    End If
                    ' Zero is allowed as an individual rate, and only negative values are
                    ' rejected.
                    If CSng(txtMandantZinsVers.Text) < 0 Then
                        show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsVers)
                        Return False
                    End If

                    If glob_beih Then
                        If Not IsNumeric(txtMandantZinsBH.Text) Then
                            show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsBH)
                            Return False
                        End If
                        If CSng(txtMandantZinsBH.Text) < 0 Then
                            show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsBH)
                            Return False
                        End If
                    End If

                    If glob_atz Then
                        If Not IsNumeric(txtMandantZinsATZ.Text) Then
                            show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsATZ)
                            Return False
                        End If
                        If CSng(txtMandantZinsATZ.Text) < 0 Then
                            show_msg("Bitte geben Sie einen individuellen Zins ein.", txtMandantZinsATZ)
                            Return False
                        End If
                    End If

                Case "EStG".ToLower, "EStG Zinssätze".ToLower
                    cmbMandantZins.Text = "EStG Zinssätze"
                Case "(Rechengrundlagen)".ToLower
                    cmbMandantZins.Text = "(Rechengrundlagen)"
                Case ""
                Case Else
                    show_msg("Bitte geben Sie eine gültige Zinsgrundlage an.", cmbMandantZins)
                    Return False
            End Select
        End If
        ' The loop variable is declared outside the For statement so that it can be read after the
        ' loop ends.
        If Not cmb_mp_BundesLand.Text.StartsWith("(") Then
            If cmb_mp_BundesLand.Text.Trim.Length > 0 Then
                Dim i As Integer
                For i = 0 To bundesLand.Length - 1
                    If cmb_mp_BundesLand.Text.Trim.ToLower = bundesLand(i).ToLower Then
                        cmb_mp_BundesLand.Text = bundesLand(i)
                        Exit For
                    End If
                Next
                ' When no entry matched, the loop has run to completion and i equals
                ' bundesLand.Length. For example, with 17 states and no match, i is 17. On a
                ' match, Exit For leaves i at the matching index instead.
                If i = bundesLand.Length Then
                    show_msg("Bitte geben Sie ein gültiges Bundesland an.", cmb_mp_BundesLand)
                    Return False
                End If
            End If
        End If
        If Not txtMandantRenteAb.Text.StartsWith("(") Then
            If txtMandantRenteAb.Text.Trim().Length > 0 AndAlso Not IsNumeric(txtMandantRenteAb.Text) Then
                show_msg("Bitte geben Sie ein gültiges Renteneintrittsalter an.", txtMandantRenteAb)
                Return False
            End If
        End If
        ' The text is upper-cased even when it is a "(" placeholder or empty.
        txtMandantRenteAb.Text = txtMandantRenteAb.Text.ToUpper
        ' Focus is set by hand here because show_msg is called without a control to focus.
        If txt_mp_Name.Text.Trim = "" Then
            txt_mp_Name.Focus()
            show_msg("Bitte geben Sie einen Namen ein.")
            Return False
        End If
        If txt_mp_Mitglied.Text.Trim = "" Then
            txt_mp_Mitglied.Focus()
            show_msg("Bitte geben Sie eine eindeutige Mandantennummer ein.")
            Return False
        End If
        ' Stichtag and table choice come from the calculation basis, with defaults when they are
        ' missing. The older label "höchste bekannte Erhöhung" is treated the same as "höchste
        ' bekannte Besoldungstabelle".
        Dim rgStichTag As String = getDrRGa("Stichtag", CStr(PrConst.defStichtag))
        Dim besTab As String = getDrRGa("besTab", "höchste bekannte Besoldungstabelle")
        If besTab = "höchste bekannte Erhöhung" Then besTab = "höchste bekannte Besoldungstabelle"
        Dim aktuellesBundesLand As String
        ' A placeholder state means the calculation basis applies, so its state is used, with
        ' "Bund" when it has none. The chosen state then passes through korrigiereSachsen before
        ' the salary-table check.
        If cmb_mp_BundesLand.Text.StartsWith("(") Then
            aktuellesBundesLand = getDrRGa("BundesLand", "Bund")
        Else
            aktuellesBundesLand = cmb_mp_BundesLand.Text
        End If
        aktuellesBundesLand = korrigiereSachsen(aktuellesBundesLand)
        If Not plausiBundeslandBesoldung(rgStichTag, aktuellesBundesLand, besTab) Then
            Return False
        End If

        Return True

    End Function
#End Region
#Region "frmMain"
    ''' <summary>
    ''' The Tag of the clicked item holds the stored list entry. An entry that splits on ":" into
    ''' more than two parts is treated as a SQL Server database, passing parts 1, 2 and 0 to
    ''' openSQLSERVER. A local path such as "C:\x.mdb" splits into only two parts, so it takes the
    ''' file branch.
    ''' </summary>
    Private Sub mnuRecentList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim databaseFileName As String = CStr(sender.tag)

        Try
            If databaseFileName.Split(":"c).Length > 2 Then
                Dim dbNames As String() = databaseFileName.Split(":"c)
                Dim svrs As String = dbNames(2)
                openSQLSERVER(dbNames(1), svrs, dbNames(0), userId, "")

            Else
                ' For a missing file, the entry is removed without regard to case, and so is every
                ' entry after the third. Of "a|b|c|d|e" with "b" missing, only "a|c" remains.
                ' Blanks are dropped before the list is joined again.
                If Not File.Exists(databaseFileName) Then
                    MsgBox("Die Datenbank '" & databaseFileName & "' ist nicht mehr vorhanden", MsgBoxStyle.Information)
                    Dim strList As String() = My.Settings.RecentList.Split("|"c)

                    For l As Integer = 0 To strList.Length - 1
                        If strList(l).ToUpper = databaseFileName.ToUpper Or l > 2 Then
                            strList(l) = ""
                        End If
                    Next
                    My.Settings.RecentList = Join(Array.FindAll(strList, Function(x) x <> ""), "|")
                Else
                    recentlist.addRecentList(DATA_MDB, databaseFileName)
                    changeDb(databaseFileName)
                End If
                ' The Access screen is rebuilt for file entries whether or not the file was found.
                buildScreenACCESS()
            End If

        Catch ex As Exception
            MsgBox("Datenbank kann nicht geöffnet werden", MsgBoxStyle.Exclamation, "NORRERIO Pensionsrückstellung")

        End Try

    End Sub

    Private Sub searchDatabase(sender As Object, e As System.EventArgs)
        searchDatabase()
    End Sub
    ''' <summary>
    ''' The Bestand menu is closed first so that it does not stay open behind the file dialog.
    ''' </summary>
    Private Sub searchDatabase()
        Dim datei As String
        Dim ofdSpeicher As New OpenFileDialog
        mnuBestand.HideDropDown()

        ofdSpeicher.Title = "Öffnen"
        ofdSpeicher.CheckFileExists = True
        ofdSpeicher.Multiselect = False

        ofdSpeicher.Filter = " NORRERIO Bestand|*.mdb; *.accdb"
        If ofdSpeicher.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            datei = ofdSpeicher.FileName.ToLower
            ' The filter offers only .mdb and .accdb, but a typed .norrerio name also passes. The
            ' lowercase copy is used only for this check.
            If Not (datei.EndsWith(".mdb") Or datei.EndsWith(".accdb") Or datei.EndsWith(".norrerio")) Then
                MsgBox("Die Datei ist kein NORRERIO Bestand!", MsgBoxStyle.Exclamation, "NORRERIO Pensionsrückstellung")
            Else
                ' The file is added to the recent list before changeDb runs, and changeDb only
                ' runs when the file still exists.
                recentlist.addRecentList(DATA_MDB, ofdSpeicher.FileName)

                If File.Exists(ofdSpeicher.FileName) Then
                    changeDb(ofdSpeicher.FileName)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Nothing is rebuilt while the recent list is empty, so the pinned entries are not shown in
    ''' that case either. Pinned entries come first, then a separator, then recent entries, then an
    ''' item that opens the file dialog. Any exception is swallowed, and the menu keeps whatever was
    ''' added before it.
    ''' </summary>
    Private Sub buildRecentlistMenu()
        If My.Settings.RecentList = "" Then Exit Sub

        With mnuDBOpen
            Try
                .DropDownItems.Clear()
                Dim neuerMenuPunkt As ToolStripMenuItem

                Dim pinnedList As String() = My.Settings.PinnedList.Split("|"c)
                For l As Integer = 0 To pinnedList.Length - 1
                    If pinnedList(l) <> "" Then
                        neuerMenuPunkt = New ToolStripMenuItem
                        ' Paths longer than 150 characters are shortened for display to their
                        ' first and last 75 characters. A 200-character path shows characters
                        ' 0–74, "..." and 125–199. The Tag always keeps the full path for opening
                        ' and pinning.
                        If pinnedList(l).Length > 150 Then
                            neuerMenuPunkt.Text = pinnedList(l).Substring(0, 75) & "..." & pinnedList(l).Substring(pinnedList(l).Length - 75)
                        Else
                            neuerMenuPunkt.Text = pinnedList(l)
                        End If
                        neuerMenuPunkt.Tag = pinnedList(l)
                        AddHandler neuerMenuPunkt.Click, AddressOf mnuRecentList_Click
                        AddHandler neuerMenuPunkt.MouseUp, AddressOf mnuDBOpen_MouseUp
                        .DropDownItems.Add(neuerMenuPunkt)
                    End If
                    ' The loop stops after index 9, so at most ten entries are taken from this
                    ' list. Blank entries still count toward the ten.
                    If l = 9 Then Exit For
                Next
                ' A nonzero item count converts to True, so the separator is added only when at
                ' least one pinned entry was shown.
                If .DropDownItems.Count Then
                    SeperatorPinned.Visible = True
                    .DropDownItems.Add(SeperatorPinned)
                End If

                Dim strList As String() = My.Settings.RecentList.Split("|"c)
                For l As Integer = 0 To strList.Length - 1
                    If strList(l) <> "" Then
                        neuerMenuPunkt = New ToolStripMenuItem
                        If strList(l).Length > 150 Then
                            neuerMenuPunkt.Text = strList(l).Substring(0, 75) & "..." & strList(l).Substring(strList(l).Length - 75)
                        Else
                            neuerMenuPunkt.Text = strList(l)
                        End If
                        neuerMenuPunkt.Tag = strList(l)
                        neuerMenuPunkt.Checked = False
                        If My.Settings.PinnedList.Contains(CStr(neuerMenuPunkt.Tag)) Then
                        End If
                        AddHandler neuerMenuPunkt.Click, AddressOf mnuRecentList_Click
                        AddHandler neuerMenuPunkt.MouseUp, AddressOf mnuDBOpen_MouseUp
                        .DropDownItems.Add(neuerMenuPunkt)
                    End If
                    If l = 9 Then Exit For
                Next

                neuerMenuPunkt = New ToolStripMenuItem
                neuerMenuPunkt.Text = "andere Datenbank öffnen"
                neuerMenuPunkt.Tag = "andere DB"
                AddHandler neuerMenuPunkt.Click, AddressOf searchDatabase
                .DropDownItems.Add(neuerMenuPunkt)

            Catch ex As Exception

            End Try
        End With
    End Sub

    ''' <summary>
    ''' Only a right-click toggles pinning. Pinned entries are stored with a trailing "|", so
    ''' removal replaces the tag plus "|" and adding appends them. The menu is rebuilt at once to
    ''' show the change.
    ''' </summary>
    Private Sub mnuDBOpen_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then

            Dim mnuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            If My.Settings.PinnedList.Contains(CStr(mnuItem.Tag)) Then
                My.Settings.PinnedList = (My.Settings.PinnedList.Replace(CStr(mnuItem.Tag & "|"), ""))
            Else
                My.Settings.PinnedList = My.Settings.PinnedList & mnuItem.Tag & "|"
            End If
            buildRecentlistMenu()
        End If
    End Sub
    ''' <summary>
    ''' Only the two key codes computed here change the selection, and any other key leaves the
    ''' combo to its normal handling.
    ''' </summary>
    Private Sub cmbGeschlecht_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbGeschlecht.KeyDown
        Select Case e.KeyValue
            Case Keys.D0 + 0 + 48
                cmbGeschlecht.SelectedIndex = 0
            Case Keys.D0 + 1 + 48
                cmbGeschlecht.SelectedIndex = 1
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' The menu is refreshed on every opening, so recent files, pinned entries and state-dependent
    ''' items are current. The delete option for SQL Server is hidden while a SQL stock is active,
    ''' that is when SQLBestand is -1 or more. Otherwise it follows glob_SQLSERVER.
    ''' </summary>
    Private Sub mnuBestand_DropDownOpening(sender As Object, e As EventArgs) Handles mnuBestand.DropDownOpening
        buildRecentlistMenu()
        setMnuInfolist()
        If SQLBestand > -1 Then
            mnuSQLKillDB.Visible = False
        Else
            mnuSQLKillDB.Visible = glob_SQLSERVER
        End If

        ' Exactly one of the old and new import/export items is visible, chosen by the
        ' NeuerImportExport setting. The "Standard" level disables the new import/export and mass
        ' changes.
        mnuImportExport.Visible = Not My.Settings.NeuerImportExport
        mnuImportExportNeu.Visible = My.Settings.NeuerImportExport
        If stufe = "Standard" Then
            mnuImportExportNeu.Enabled = False
            menBestandMassenAenderungen.Enabled = False
        Else
            mnuImportExportNeu.Enabled = True
            menBestandMassenAenderungen.Enabled = True
        End If

        If Not hpr5Conn Is Nothing Then
            ' Access connections show "Speichern unter", while any other server type, or no
            ' connection at all, shows "Sichern".
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                mnuDBSichern.Text = "Speichern unter"
            Else
                mnuDBSichern.Text = "Sichern"
            End If
        Else
            mnuDBSichern.Text = "Sichern"
        End If
    End Sub
    Private Sub mnuAuswertung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAuswertung.Click
        If Not mnuAuswBestandsEntw.Visible Then showAuswertung()
    End Sub

    ''' <summary>
    ''' Unsaved person changes are flagged before the tab is left, so the interim calculation and
    ''' the dirty state survive the switch. alllowTabControlDeselect is set only around SelectTab so
    ''' that this programmatic switch is allowed. Any exception is ignored, and the cursor is reset
    ''' in either case.
    ''' </summary>
    Private Sub mnuBeihilfe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBeihilfe.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If tabControl1.SelectedTab Is tabPerson Then
                If berechtigungSpeichern AndAlso isPersonChanged() Then
                    showRGinterim = True
                    personIsDirty = True
                End If
            End If

            fillpnlBeihilfe(getSysParAllItems)
            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabBeihilfe)
            alllowTabControlDeselect = False

        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Rebuilds the table list for the selected state and keeps the previous choice when it is
    ''' still offered. Otherwise it falls back to "höchste bekannte Besoldungstabelle". When
    ''' getVorhandeneBesoldung returns Nothing, the list is left unchanged.
    ''' </summary>
    Private Sub fillCMBBesTab()
        Dim besTab As String
        Dim besDataRow As DataRow

        Dim tblBesoldung As DataTable = getVorhandeneBesoldung(cmbRGBundesLand.Text)

        If tblBesoldung IsNot Nothing Then
            besTab = cmbBesTabelle.Text
            cmbBesTabelle.Items.Clear()
            cmbBesTabelle.Items.Add("höchste bekannte Besoldungstabelle")
            cmbBesTabelle.Items.Add("zum Stichtag gültige")
            Dim gueltigeAb As Date = Date.MinValue

            For Each besDataRow In tblBesoldung.Rows
                If gueltigeAb <> Date.MinValue AndAlso besDataRow.Item("ab") >= gueltigeAb Then Continue For

                ' Tables starting on or after vmb.buf_maxBekanntAB are not offered.
                If besDataRow.Item("ab") >= vmb.buf_maxBekanntAB Then Continue For
                Dim gueltigBis As Date = CDate(besDataRow.Item("zum"))
                ' Old tables are dropped. If the current year is Y, a table valid until year Y-15
                ' or earlier is skipped.
                If gueltigBis.Year <= Now.Year - 15 Then Continue For
                cmbBesTabelle.Items.Add(cmbRGBundesLand.Text & " " & besDataRow.Item("zum"))
            Next

            If cmbBesTabelle.Items.Contains(besTab) Then
                cmbBesTabelle.Text = besTab
            Else
                cmbBesTabelle.Text = "höchste bekannte Besoldungstabelle"
            End If
        End If
    End Sub
    Private Sub cmbRGBundesLand_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRGBundesLand.SelectedIndexChanged
        fillCMBBesTab()

    End Sub
    ''' <summary>
    ''' Returns True only when it runs to the end. It returns False when the birth date is not a
    ''' date, or when an exception has been shown. A positive number typed into txtRenteAb is used
    ''' as is. Otherwise the age is derived from the person group and shown in parentheses in both
    ''' retirement-age boxes. Groups not listed leave buf_Altersrente_ab unchanged.
    ''' </summary>
    Private Function ermittleRentenEintrittScreen() As Boolean
        Try
            If Not IsDate(txtGebDat.Text) Then Exit Function
            isBeamtenVersorgung = cmbVersorgungsart.Text = "Beamtenversorgung"
            rgRenteAb = getDrRGa("RenteAb", CStr(65))
            rgBerechnungsStichTag = getDrRGa("Stichtag", CStr(defStichtag))
            If IsNumeric(txtRenteAb.Text) AndAlso CDbl(txtRenteAb.Text) > 0 Then
                buf_Altersrente_ab = CInt(txtRenteAb.Text)
            Else
                Select Case cmbPersonenGruppe.Text
                    Case "Aktive(r)", "Beamte auf Zeit", "ehem. Aktive(r)", "Invalide", "Waise (lebensl. Zahlung)"
                        ' fn_buf_ktab must run first because it fills buf_ktab, which
                        ' getRenteAbmitAnhebung reads on the next line.
                        fn_buf_ktab(cmbVersorgungsart.Text, mdsPersonen.DataTable("Person").Rows(0), mdsPersonen.DataTable("PersTZ").Select("persid>-0"), txtGebDat.Text)
                        buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung(txtRenteAb.Text, txtPersonMID.Text, txtGebDat.Text, cmbPersonenGruppe.Text, cmbZulage.Text, txtDatumErstZugang.Text, cmbLaufbahn.Text, buf_ktab, optKuerzErrechnen.Checked, New Cache(), isBeamtenVersorgung)
                        txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                        txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                    Case "Waise", "Witwe(r)"
                        ' For orphans and widowers, the age is the Stichtag year minus the birth
                        ' year from buf_gebdat, minus 2. A Stichtag year 40 years after the birth
                        ' year gives 38.
                        buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2
                        txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                        txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                End Select
            End If

            ermittleRentenEintrittScreen = True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 16077: " & ex.Message, MsgBoxStyle.Information, "NORRERIO Pensionsrückstellung")
        End Try

    End Function
    ''' <summary>
    ''' The box is trimmed before the recalculation. Follow-up work runs only when the recalculation
    ''' succeeded. Civil-servant pensions refresh their vector on screen, and other types only warn
    ''' when evtl_shift_vektoren reports a shift.
    ''' </summary>
    Private Sub txtRenteAb_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtRenteAb.Validating
        Dim txtbox As TextBox = CType(sender, Windows.Forms.TextBox)
        txtbox.Text = Trim(txtbox.Text)
        If ermittleRentenEintrittScreen() Then
            fetchBeihilfe()

            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                updateBeamtenVektorOnScreen()

            ElseIf evtl_shift_vektoren() Then
                show_msg("Individuelle Vektoren müssen neu aufgebaut werden!")
            End If
        End If
    End Sub
    Private Sub cmbSuchen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSuchenPerson.SelectedIndexChanged
        Dim suchD As String = cmbSuchenPerson.Text

        Select Case suchD
            Case "Status"
                txtSuchenPerson.Visible = False
                cmbSuchenStatus.Visible = True
                ' The status choices are filled only once, on the first switch to "Status", so
                ' repeated switches do not duplicate them.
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

    Private Sub cmdRgReportGuta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRgReportGuta.Click
        Try
            Dim gutachten As String
            gutachten = selectGutachten()
            ' The suffix from ReportViewer.getFilter is appended when the chosen name does not
            ' already end with it, ignoring case. An empty selection is stored as returned.
            If gutachten.Trim <> "" AndAlso Not gutachten.Trim.ToLower.EndsWith(ReportViewer.getFilter) Then
                gutachten = gutachten.Trim & ReportViewer.getFilter
            End If
            txtRgReportGuta.Text = gutachten

        Catch ex As Exception
            MsgBox("Fehler in Zeile 15928: " & ex.Message, MsgBoxStyle.Information, "NORRERIO Pensionsrückstellung")
        End Try

    End Sub

    Private Sub cmbBerechnungsVerfahren_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBewertungsVerfahren.SelectedIndexChanged
        ' The calculation panel is refilled only when the combo can be selected. The age-shift
        ' field is updated in every case.
        If cmbBewertungsVerfahren.CanSelect Then
            fillPnlRechenGrundlagen(cmbBewertungsVerfahren.Text)
        End If
        handleTXTAltersverschiebung()

    End Sub
    Private Sub fillPnlLicence()
        ' On Error Resume Next skips any failing line here, so the remaining fields and the dialog
        ' buttons are still set.
        On Error Resume Next
        If licenceString <> "" Then txtLicence.Text = licenceString

        txtBenutzerName.Text = HPRSettings.registrierterBenutzerName
        txtBenutzerFirma.Text = HPRSettings.firma

        ' Enter and Esc are bound to the licence dialog's OK and Cancel buttons.
        AcceptButton = btnLicenceOk
        CancelButton = btnLicenceCancel

    End Sub

    Private Sub cmbRGJubi_TextChanged(sender As Object, e As EventArgs) Handles cmbRGJubi.TextChanged
        handleChkJubiRatierlich()
    End Sub

    Private Sub cmbRGzins_TextChanged(sender As Object, e As EventArgs)
        handleChkJubiRatierlich()
    End Sub
    ''' <summary>
    ''' While either combo is empty, the checkbox is left as it is. The checkbox appears only for
    ''' the two listed anniversary methods under "HGB Teilwertverfahren", and then only when
    ''' glob_Jubilaeum is set. In every other case it is hidden and also unchecked.
    ''' </summary>
    Private Sub handleChkJubiRatierlich()
        If cmbRGJubi.Text = "" Or cmbBewertungsVerfahren.Text = "" Then Exit Sub

        If (cmbRGJubi.Text = "Teilwertverfahren" Or cmbRGJubi.Text = "Versicherungsmathematisch") _
                And cmbBewertungsVerfahren.Text = "HGB Teilwertverfahren" Then
            chkJubiRatierlich.Visible = glob_Jubilaeum
        Else
            chkJubiRatierlich.Visible = False
            chkJubiRatierlich.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Works like the allowance menu. Unsaved person changes are flagged, the forecast panel is
    ''' filled, and the tab is switched while alllowTabControlDeselect is temporarily True.
    ''' Exceptions are ignored, and the cursor is always reset.
    ''' </summary>
    Private Sub mnuPrognose_Click(sender As Object, e As EventArgs) Handles mnuPrognose.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            If tabControl1.SelectedTab Is tabPerson Then
                If berechtigungSpeichern AndAlso isPersonChanged() Then
                    showRGinterim = True
                    personIsDirty = True
                End If
            End If
            If mdsPersonen Is Nothing OrElse mdsPersonen.DataTable("mandant") Is Nothing Then
                fillpnlPrognose()
            Else
                fillpnlPrognose()

            End If
            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabPrognose)
            alllowTabControlDeselect = False

        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default

    End Sub
End Class

' Event handlers and helpers for the main stock form: menu, context-menu and toolbar clicks,
' cancelling per tab, snapshotting panel contents, switching the database file and searching for
' persons. Most handlers only forward to routines in other parts of the form, and many branch on
' the name of the tab selected in tbcRG. Programmatic tab switches are wrapped by setting
' alllowTabControlDeselect to True and resetting it right after. The form-level state used here
' includes showRGinterim, personIsDirty, datenCacheMP and datenCache2. The person search builds
' SQL fragments from the chosen field, the search text and the filter checklists, fills lstInfo,
' and then hands a criterion string to personenFillLstVw.
Imports System.Runtime.CompilerServices
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.Shared
Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region "Objektreferenz"

    ''' <summary>
    ''' Asks before creating a report for the whole stock; both system parameters are read on each
    ''' click and passed unchanged to gutachtenErstellen.
    ''' </summary>
    Private Sub mnuGutachtenErstellen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGutachtenErstellen.Click
        Dim msg As String
        ' getSysPar falls back to False when the parameter is absent, and CBool turns the stored
        ' value into a flag.
        Dim DruckenOption = CBool(getSysPar("GUTADrucken", False))
        Dim DuplexOption = CBool(getSysPar("GUTADuplex", False))
        ' The extra line about printing is added only when option_eakte is set, and its wording
        ' depends on GUTADrucken; otherwise the plain question is shown.
        If option_eakte = True Then
            If DruckenOption Then
                msg = "Wollen Sie ein Gutachten für den gesamten Bestand erstellen?" & ControlChars.NewLine & "Es wird nicht gedruckt!"
            Else
                msg = "Wollen Sie ein Gutachten für den gesamten Bestand erstellen?" & ControlChars.NewLine & "Es wird gedruckt!"
            End If
        Else
            msg = "Wollen Sie ein Gutachten für den gesamten Bestand erstellen?"
        End If
        ' Adding the two enum members yields an Integer, so CType converts the combined value back
        ' to MsgBoxStyle.
        If MsgBox(msg, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), "HPR Pensionsrückstellung") = MsgBoxResult.Yes Then
            gutachtenErstellen(DruckenOption, DuplexOption)
        End If

    End Sub

    Private Sub cmbBhtTabellen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBhtTabellen.SelectedIndexChanged

        fillBhtGrid()
    End Sub

    Private Sub mnuMandantGutachten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMandantGutachten.Click
        Call buildMandantGutachten(mdsPersonen)
    End Sub

    ''' <summary>
    ''' Removes the locks of the record shown on the active tab, either by person number or by
    ''' member, and then reloads that panel so the lock state on screen matches the table; on any
    ''' other tab nothing is deleted.
    ''' </summary>
    Private Sub mnuAlleSperrungenloeschen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSperrungloeschen.Click
        Dim sql As String
        Try
            ScreenWait(True)
            Select Case tbcRG.SelectedTab.Name
                Case tabPersonenDaten.Name
                    ' Val returns 0 for empty or non-numeric text, so the DELETE then targets
                    ' PersNr=0, while the reload below uses CLng on the raw text and throws for
                    ' such input, which the Catch reports.
                    sql = "Delete from Sperren where PersNr=" & CLng(Val(txtPersonId.Text))
                    hpr5Conn.CallSQL(sql, True)
                    fillPnlPerson(CLng(txtPersonId.Text))
                    fillPnlEigeneFelder(CLng(txtPersonId.Text))
                Case tabMandant.Name
                    sql = "Delete from Sperren where Mitglied=" & CLng(Val(txt_mp_MandantId.Text))
                    hpr5Conn.CallSQL(sql, True)
                    fillPnlMandant(txt_mp_MandantId.Text)
            End Select
        Catch ex As Exception
            MsgBox("Fehler beim Löschen der Sperrung: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            ' Finally resets the wait screen whether the delete succeeded or not.
            ScreenWait(False)
        End Try
    End Sub
    Private Sub ctxMandantGutachten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxMandantGutachten.Click
        Call buildMandantGutachten(mdsPersonen)
    End Sub
    Private Sub toolAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolAbbrechen.Click
        Call abbrechen()
    End Sub
    ''' <summary>
    ''' Cancel action, dispatched on the active tab. On the licence tab with an expired or invalid
    ''' licence, on the password-entry tab, and on the database tab without an open connection, the
    ''' form is closed and the process ends. Edit tabs reload their data from the database, which
    ''' discards unsaved input. Most other tabs just call goBack. All exceptions are swallowed.
    ''' </summary>
    Private Sub abbrechen()
        Try
            Me.Cursor = Cursors.WaitCursor
            Select Case tbcRG.SelectedTab.Name
                Case tabPageLizenz.Name
                    Select Case checkLicence(licenceString)
                        Case licenceState.abgelaufen, licenceState.ungültig
                            Me.Close()
                            End
                        Case Else
                            goBack()
                    End Select
                Case tabPageKennwortEingabe.Name
                    Me.Close()
                    End
                Case tabDatenbank.Name
                    ' The Nothing test must come first because calling isClosed on a missing
                    ' connection would throw; either case ends the program.
                    If hpr5Conn Is Nothing Then
                        Me.Close()
                        End
                    End If
                    If hpr5Conn.isClosed Then
                        Me.Close()
                        End
                    End If
                    goBack()
                Case tabMandant.Name
                    ' Reloads the client when an id is present; otherwise it falls back to a
                    ' single selected person, then to a single selected client, and finally to the
                    ' info tab.
                    If txt_mp_MandantId.TextLength > 0 Then
                        fillPnlMandant(txt_mp_MandantId.Text)
                    ElseIf lstPersonen.SelectedItems.Count = 1 Then
                        fillPnlPerson(CLng(lstPersonen.SelectedItems(0).Tag))
                        fillPnlEigeneFelder(CLng(lstPersonen.SelectedItems(0).Tag))
                        ' The flag is raised only around this programmatic SelectTab and lowered
                        ' again straight after, as with every tab switch in this form's code here.
                        alllowTabControlDeselect = True
                        tbcRG.SelectTab(tabPersonenDaten)
                        alllowTabControlDeselect = False
                    ElseIf lstMandanten.SelectedItems.Count = 1 Then
                        fillPnlMandant(CStr(lstMandanten.SelectedItems(0).Tag))
                        alllowTabControlDeselect = True
                        tbcRG.SelectTab(tabMandant)
                        alllowTabControlDeselect = False


                    Else
                        alllowTabControlDeselect = True
                        tbcRG.SelectTab(tabPageInfo)
                        alllowTabControlDeselect = False

                    End If
                Case tabPageKennwortVerwaltung.Name
                    Call goBack()
                Case tabOptionen.Name
                    Call goBack()
                Case tabRechenGrundLage.Name, tabBeihilfe.Name, tabPrognose.Name
                    Call goBack()
                Case tabPersonenDaten.Name
                    ' A new person has no stored record to reload, so cancelling returns to the
                    ' client panel.
                    If isPersonNew Then
                        fillPnlMandant(txt_mp_MandantId.Text)
                        Exit Sub
                    End If
                    ' When the first selected info-list row, whose sixth column holds the person
                    ' id, matches the person on screen, cancelling returns to the info list
                    ' instead of reloading the person.
                    If lstInfo.SelectedItems.Count > 0 Then
                        If lstInfo.SelectedItems(0).SubItems(5).Text = txtPersonId.Text Then
                            alllowTabControlDeselect = True
                            tbcRG.SelectTab(tabPageInfo)
                            alllowTabControlDeselect = False
                            Exit Sub
                        End If
                    End If
                    fillPnlPerson(CLng(txtPersonId.Text))
                    fillPnlEigeneFelder(CLng(txtPersonId.Text))

                Case TabBenutzerVerwaltung.Name
                    Call goBack()
                Case TabPageEAP.Name   'EakteParams
                    Call goBack()
                Case TabPageEAkte.Name
                    Call goBack()
                Case TabPageImpExp.Name         'Import/Export Abbruch = goback
                    Call goBack()
                Case TabPageBeamtenSchnittstelle.Name   'Beamten Schnittstelle
                    bssAbbrechen()
                Case tabPageInfo.Name
                    ' The first cancel on the info tab only sets glob_break and disables its own
                    ' button; a later call goes back only if the OK button is enabled.
                    If glob_break = False Then
                        glob_break = True
                        btnInfoAbbrechen.Enabled = False
                    Else
                        If btnInfoOk.Enabled Then Call goBack()
                    End If
                Case tabPageKonvert.Name
                    Call konvertAbbrechen()      'Konvert.vb
                Case TabPageReports.Name, tabRTMod.Name
                    Call goBack()
                Case tabJubi.Name
                    Call goBack()
                Case Else
                    ' Stop halts in the debugger only when running in the development environment.
                    If isEntwUmgebung Then Stop
            End Select
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Before editing starts, the controls of the active tab's panels are handed to cacheDaten. The
    ''' person and client tabs use datenCacheMP, and the other tabs use datenCache2. Each branch
    ''' first replaces the collection with an empty one, so no entries from an earlier tab remain.
    ''' </summary>
    Private Sub lookForCachingDaten()
        Try
            Dim pnlChild As Panel
            Select Case tbcRG.SelectedTab.Name
                Case tabMandant.Name
                    datenCacheMP = New Collection
                    cacheDaten(pnlMandantEdit)
                    showRGinterim = False
                Case tabPersonenDaten.Name
                    ' A pending showRGinterim is consumed here: the flag is reset and nothing is
                    ' cached on this pass.
                    If showRGinterim = True Then
                        showRGinterim = False
                        Exit Sub
                    Else
                        datenCacheMP = New Collection
                        cacheDaten(gbPersonendaten)
                        cacheDaten(gbVersorgungsart)
                        cacheDaten(gbDienstverhaeltnis)
                        cacheDaten(gbBezuegeBeamten)
                        cacheDaten(tabTeilzeit)
                        cacheDaten(pnlAbweichungen)
                        cacheDaten(tabBeihilfeDaten)
                        cacheDaten(gbBezuege)
                        cacheDaten(gbBezuegeDynamik)
                        cacheDaten(tabTeilwerte)
                        ' Anniversary data is included only when glob_Jubilaeum is on.
                        If glob_Jubilaeum Then
                            cacheDaten(tabJubiDaten)
                        End If
                        ' The partial-retirement panels are looked up by name; if pnlAtz is not
                        ' found, the chained Controls call throws, and this inner Catch drops only
                        ' the remaining ATZ panels while the panels cached above stay.
                        Try
                            If glob_NurAtz = True Then
                                pnlChild = CType(tabPersonenDaten.Controls("pnlAtz").Controls("pnlATZArt"), Panel)
                                cacheDaten(pnlChild)
                                pnlChild = CType(tabPersonenDaten.Controls("pnlAtz").Controls("pnlATZDatum"), Panel)
                                cacheDaten(pnlChild)
                                pnlChild = CType(tabPersonenDaten.Controls("pnlAtz").Controls("pnlATZBetrag"), Panel)
                                cacheDaten(pnlChild)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Case TabPageEAP.Name          'Elektr.Akte Anzeige, abbrechen = goback
                    datenCache2 = New Collection
                    cacheDaten(pnlEAkteParam)
                Case TabPageEAkte.Name
                    datenCache2 = New Collection
                    cacheDaten(pnlEakte)
                Case tabRechenGrundLage.Name
                    datenCache2 = New Collection
                    cacheDaten(pnlRG)
                Case tabBeihilfe.Name
                    datenCache2 = New Collection
                    cacheDaten(pnlRgBhT)
                Case tabOptionen.Name
                    datenCache2 = New Collection
                    cacheDaten(pnlOptionenAnsicht)
                    cacheDaten(pnlOptionenDrucken)
                    cacheDaten(pnlOptionenFarben)
                    cacheDaten(pnlOptionEakte)
                    cacheDaten(pnlAnsichtErgebnis)
                    cacheDaten(pnlOptionenGutachten)
                    cacheDaten(pnlOptionenBeschrZusatzinfo)
                    cacheDaten(pnlOptionenEMailAdresse)
            End Select
        Catch ex As Exception

        Finally

        End Try

    End Sub
    Private Sub btnBhtSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call saveBeihilfe()
    End Sub
    ''' <summary>
    ''' Deletes the tariff chosen in cmbBhtTabellen and, only if deleteTarifx reports success,
    ''' rebuilds the allowance panel from all system parameters.
    ''' </summary>
    Private Sub deleteBeihilfeTarif()
        Try
            ScreenWait(True)
            If deleteTarifx(cmbBhtTabellen) Then
                Call fillPnlBHT(sysparFNC.getSysParAllItems)
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 15180: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
        ' Placed after the Try rather than in Finally, but still reached after an error because
        ' the Catch handles every exception.
        ScreenWait(False)
    End Sub

    Private Sub SuchenInDerHilfeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Any error while opening help is ignored, so the click simply has no effect.
        On Error Resume Next
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace)

    End Sub
    Private Sub cmbfbeg_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbfbeg.SelectedIndexChanged
        setBerechtigungRG()
    End Sub

    Private Sub ctxEAkteAnzeigen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxEAkteAnzeigen.Click
        'DMS anzeigen
        eakteVorgangAnzeigen()
    End Sub
    Private Sub ctxEAkteHinzufuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxEAkteHinzufuegen.Click
        eakteVorgangHinzufuegen()
    End Sub
    ''' <summary>
    ''' The e-file view is set to scan mode first; on a successful scan the date field is cleared,
    ''' otherwise the view returns to its start state.
    ''' </summary>
    Private Sub ctxEAkteScannen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxEAkteScannen.Click
        clearEakte("scannen")
        If eakteDoScan() Then
            txtElAkteDatum.Text = ""
        Else
            clearEakte("start")
        End If
    End Sub
    ''' <summary>
    ''' Clicks are ignored on the import/export tab, and while the interim basis view is shown a
    ''' click only goes back. Pending edits must be saved or discarded first; a cancel in
    ''' lookForDirtyPanelOrCancel stops here.
    ''' </summary>
    Private Sub lstMandanten_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstMandanten.MouseClick
        If tbcRG.SelectedTab.Name = tabImportExport.Name Then
            Exit Sub
        End If
        If showRGinterim Then
            goBack()
            Exit Sub
        End If

        If lookForDirtyPanelOrCancel() Then Exit Sub
        ' Once the user has dealt with pending edits, the snapshot and dirty flag are cleared so
        ' the next record starts clean.
        datenCacheMP = Nothing
        personIsDirty = False
        ' A left click clears the person list before loading the client; other buttons load only
        ' when exactly one client is selected.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            lstPersonen.Items.Clear()
            showMandant()
        Else
            If lstMandanten.SelectedItems.Count <> 1 Then Exit Sub
            showMandant()
        End If
    End Sub
    ''' <summary>
    ''' KeyUp fires after the list has moved its selection, so the arrow keys show the newly
    ''' selected person, and Delete removes the selection.
    ''' </summary>
    Private Sub lstPersonen_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstPersonen.KeyUp
        Select Case e.KeyCode
            Case Keys.Delete
                personenDelete()
            Case Keys.Up, Keys.Down
                showPerson()
        End Select
    End Sub

    ''' <summary>
    ''' Same guards as the client list: import/export tab, interim view, and pending edits are
    ''' checked before the person is shown.
    ''' </summary>
    Private Sub lstPersonen_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstPersonen.MouseClick
        If tbcRG.SelectedTab.Name = tabImportExport.Name Then
            Exit Sub
        End If
        If showRGinterim Then
            goBack()
            Exit Sub
        End If

        If lookForDirtyPanelOrCancel() Then Exit Sub
        datenCacheMP = Nothing
        personIsDirty = False
        If e.Button = Windows.Forms.MouseButtons.Left Then
            showPerson()
        Else
            If lstPersonen.SelectedItems.Count <> 1 Then Exit Sub
            showPerson()
        End If
    End Sub
    ''' <summary>
    ''' isHPR6ValidDB returns a Collection whose "ret" entry classifies the file and whose "message"
    ''' entry explains a rejection. Only a file not classed as HPR-4 or invalid is opened, and only
    ''' after pending edits are resolved and the current database is closed.
    ''' </summary>
    Private Sub changeDb(ByVal filepath As String)
        Dim coll As Collection
        coll = isHPR6ValidDB(filepath)
        Select Case CShort(coll.Item("ret"))
            Case changeDBReturn.Hpr4db
                MsgBox("Die Datei '" & filepath & "' ist eine HPR-4 Datenbank! Sie kann nur mit HPR Version 4 geöffnet werden." & ControlChars.NewLine & "Benutzen Sie ggf. das Menü 'Bestand->Import/Export->Daten aus HPR4 importieren' um die Daten zu übernehmen.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Case changeDBReturn.invalid
                MsgBox("Die Datei '" & filepath & "' ist KEINE HPR Bestands Datenbank!" & ControlChars.NewLine & ControlChars.NewLine & coll.Item("message"), MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Case Else
                If lookForDirtyPanelOrCancel() Then
                    ScreenWait(False)
                    Exit Sub
                End If
                closeDB()
                ' If setDatabasesPath returns False, the start screen is not rebuilt, but the code
                ' still continues below and selects from whatever the client list holds.
                If setDatabasesPath(filepath) Then
                    If Not buildStartScreen() Then Exit Sub
                End If
                doNothing = False
                ' The first client is selected and shown; an empty database leaves no client, so
                ' the person list is cleared.
                If lstMandanten.Items.Count > 0 Then
                    lstMandanten.Items(0).Selected = True
                    showMandant(False)
                Else
                    lstPersonen.Items.Clear()
                End If
        End Select
    End Sub

    Private Sub mnuDBOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDBOpen.Click
        searchDatabase()
    End Sub

    ''' <summary>
    ''' Builds a person search from the field chosen in cmbSuchenPerson, the search text and the two
    ''' filter checklists. The two info fields are matched by their configured labels, so renaming a
    ''' label in the system parameters changes what the user must select. An unrecognised choice
    ''' leaves suchField empty and is rejected further down.
    ''' </summary>
    Private Sub suchenPerson()
        Dim sqlCrit As String = ""
        Dim sqlOrder As String = ""
        Dim sqlAddWhere As String = ""
        Dim suchText As String = txtSuchenPerson.Text.Trim
        Dim suchField As String = ""
        Dim suchFieldOrder As String = ""
        Dim row As DataRow
        Dim sqlBasic As String
        Dim sqlInfo As String
        Dim filterForOnePerson As String = ""
        Select Case cmbSuchenPerson.Text.ToLower.Trim
            Case "name"
                suchField = "Name"
                suchFieldOrder = "Name"
            Case "nummer"
                suchField = "PersNr"
                suchFieldOrder = "PersNr"
            Case getSysPar("BeschriftungZusatz1", "Zusatzinfo 1").ToLower.Trim
                suchField = "ZusatzInfo1"
                suchFieldOrder = "Name"
            Case getSysPar("BeschriftungZusatz2", "Zusatzinfo 2").ToLower.Trim
                suchField = "ZusatzInfo2"
                suchFieldOrder = "Name"
            Case "hinweis"
                suchField = "Bemerkungen"
                suchFieldOrder = "Name"
        End Select
        sqlOrder = "ORDER BY " & suchFieldOrder
        ' A pipe separates alternative terms, each becoming a LIKE joined by OR, with quotes
        ' doubled; for example, "Mai|Schu" on Name gives " (Name LIKE '%Mai%' OR Name LIKE
        ' '%Schu%')".
        If suchText.Contains("|") Then
            sqlCrit = " (" & suchField & " LIKE '%" & Join(suchText.Replace("'", "''").Split("|"), "%' OR " & suchField & " LIKE '%") & "%')"
        ElseIf suchText.Contains(ControlChars.NewLine) Then
            Dim strNeu As String
            strNeu = ""
            ' Splitting passes a String where a Char is expected, so the text is split at its
            ' first character (CR); the leftover LF at the start of each piece is removed by the
            ' Replace calls.
            For Each suchText In suchText.Split(vbCrLf)
                strNeu = strNeu & CleanString(TrimAllWhitespace(suchText)).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "") & "|"
            Next
            suchText = (strNeu & ")").Replace("|)", "").Trim
            sqlCrit = " (" & suchField & " LIKE '%" & Join(suchText.Replace("'", "''").Split("|"), "%' OR " & suchField & " LIKE '%") & "%')"
        Else
            sqlCrit = " " & suchField & " LIKE '%" & suchText.Replace("'", "''") & "%'"
        End If
        sqlBasic = ""
        sqlInfo = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            ' bFilterUsed stays True only when every item in both checklists is checked; each
            ' unchecked item adds an AND ... <> exclusion for that person group or supply type.
            Dim bFilterUsed As Boolean = True
            Dim I As Integer
            For I = 0 To chkLBFilterPersonengruppe.Items.Count - 1
                If chkLBFilterPersonengruppe.GetItemChecked(I) = False Then
                    bFilterUsed = False
                    sqlAddWhere = sqlAddWhere & " AND Personengruppe <> '" & chkLBFilterPersonengruppe.Items.Item(I).ToString & "'"
                End If
            Next
            Dim J As Integer
            For J = 0 To chkLBFilterVersorgungsart.Items.Count - 1
                If chkLBFilterVersorgungsart.GetItemChecked(J) = False Then
                    bFilterUsed = False
                    sqlAddWhere = sqlAddWhere & " AND Versorgungsart <> '" & chkLBFilterVersorgungsart.Items.Item(J).ToString & "'"
                End If
            Next

            ' An empty search text with all filters checked is refused; with some filter
            ' unchecked, only the exclusion clauses are passed on as the filter.
            If txtSuchenPerson.Visible = True AndAlso txtSuchenPerson.Text.Trim.Length = 0 AndAlso bFilterUsed = True Then
                show_msg("Bitte tragen Sie einen Begriff in das Suchfeld ein.", txtSuchenPerson, True, MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            If txtSuchenPerson.Visible = True AndAlso txtSuchenPerson.Text.Trim.Length = 0 Then
                filterForOnePerson = sqlAddWhere
            Else
                Select Case cmbSuchenPerson.Text.ToLower.Trim
                    ' filterForOnePerson begins with " AND" so it can be appended to an existing
                    ' WHERE clause when passed to personenFillLstVw; it also carries the ORDER BY.
                    Case getSysPar("BeschriftungZusatz2", "Zusatzinfo 2").ToLower.Trim, getSysPar("BeschriftungZusatz1", "Zusatzinfo 1").ToLower.Trim, "nummer", "name", "hinweis"
                        sqlBasic = "Select mid,id,Name,PersNr,Status from Person where" & sqlCrit & sqlAddWhere & sqlOrder
                        filterForOnePerson = " AND" & sqlCrit & sqlAddWhere & sqlOrder
                    ' A status search uses neither the search text nor the checklists, and it
                    ' leaves filterForOnePerson empty.
                    Case "status"
                        If cmbSuchenStatus.Text = "<> OK" Then
                            sqlBasic = "Select mid,id,Name,PersNr,Status from Person where Status <> 'OK' order by Name"
                        Else
                            sqlBasic = "Select mid,id,Name,PersNr,Status from Person where Status = '" & cmbSuchenStatus.Text.Replace("'", "''") & "' order by Name"
                        End If
                    Case Else
                        show_msg("Wählen Sie ein gültiges Feld aus in dem gesucht werden soll.", cmbSuchenPerson, True, MsgBoxStyle.Exclamation)
                        Exit Sub
                End Select
                createGrdInfo(lstInfo)
                lstInfo.Items.Clear()   'Listview muss gelöscht werden sonst addInfoListItem id und mid eintragen
                Dim mds As clsMultiDS = New clsMultiDS(sqlBasic, "Person", hpr5Conn)
                For Each row In mds.get_DataTable("Person").Rows
                    If row("mid") Is System.DBNull.Value Then
                    Else
                        If row("PersNr") Is System.DBNull.Value Then
                        Else
                            ' Rows lacking mid or PersNr are skipped; the info list is filled only
                            ' for a single-term search with no filter unchecked, so pipe and
                            ' multi-line searches leave it empty.
                            If Not suchText.Contains("|") And Not suchText.Contains(ControlChars.NewLine) And bFilterUsed = True Then
                                addInfoListItem(CLng(row("mid") & ""), CStr(row("PersNr") & ""), CStr(row("Name") & ""), CStr(row("Status") & ""), CStr(row("id") & ""), colPID2MID)
                            End If
                        End If
                    End If
                Next
            End If
            ' The checkbox decides whether the whole stock is searched rather than only the
            ' current client.
            personenFillLstVw(False, filterForOnePerson, True, chkSuchenGanzerBestand.Checked)
        Catch ex As Exception
            MsgBox("Fehler bei der Suche: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Trim removes only spaces, so tabs and spaces are stripped alternately until neither is at
    ''' either end; for example, Tab, space, space, "Mai", space, Tab becomes "Mai".
    ''' </summary>
    Private Function TrimAllWhitespace(ByVal str As String) As String
        str = Trim(str)
        While Strings.Left(str, 1) = vbTab
            str = Trim(Mid(str, 2, Len(str) - 1))
        End While
        While Strings.Right(str, 1) = vbTab
            str = Trim(Strings.Left(str, Len(str) - 1))
        End While
        Return str
    End Function
    ''' <summary>
    ''' Replaces tabs and CR LF pairs with spaces, collapses repeated spaces until none are left,
    ''' and trims; InStr's non-zero result acts as True. For example, "a", Tab, Tab, "b" becomes "a
    ''' b" and then "a b".
    ''' </summary>
    Public Function CleanString(ByVal strSource As String) As String
        strSource = Replace(strSource, vbTab, " ")
        strSource = Replace(strSource, vbCrLf, " ")
        While InStr(strSource, "  ")
            strSource = Replace(strSource, "  ", " ")
        End While
        Return Trim(strSource)
    End Function

    Private Sub btnSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSuchenPerson.Click
        suchenPerson()
    End Sub
    ''' <summary>
    ''' Shows the person search panel, hides the client search panel, and then opens the search tab
    ''' with the switch flag raised for the duration.
    ''' </summary>
    Private Sub mnuPersonSuchen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPersonSuchen.Click
        alllowTabControlDeselect = True
        pnlSuchenPerson.Visible = True
        pnlSuchenMandant.Visible = False
        tbcRG.SelectTab(TabPageSuchen)
        alllowTabControlDeselect = False
    End Sub
#End Region

End Class

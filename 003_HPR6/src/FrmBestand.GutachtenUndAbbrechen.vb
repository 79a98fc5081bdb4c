Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Data.SqlClient


Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lets the user pick an .mdb file and runs importV4toV5, then reports by the returned string:
    ''' "Fehler", "OK" and "Abbruch" each show a message, "KeineAktion" leaves silently, and any
    ''' other string shows nothing.
    ''' </summary>
    Private Sub mnuDatenAusHPR4Importieren_Click(sender As Object, e As EventArgs) Handles mnuDatenAusHPR4Importieren.Click
        Dim oFD As OpenFileDialog
        Dim Ergebnis As String

        oFD = New OpenFileDialog
        oFD.Title = "Import Bestand HPR4"
        oFD.Filter = " (*.mdb)|*.mdb"
        oFD.CheckFileExists = True
        oFD.Multiselect = False
        oFD.FileName = "data1.mdb"

        If oFD.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' The settings and mdsPersonen are cleared before the import starts, so a failed or
        ' cancelled import still leaves them empty.
        My.Settings.LetzteMandanten = ""
        My.Settings.LetztePersonen = ""
        Me.ScreenWait(True)
        mdsPersonen = Nothing

        ' The flag is True only around the SelectTab call; every code-driven tab change in this
        ' form uses the same three steps.
        alllowTabControlDeselect = True
        fillPnlInfo("lstviewPersonen")
        tabControl1.SelectTab(tabPageKonvert)
        alllowTabControlDeselect = False
        btnKonvertAbbrechen.Enabled = True
        Try
            ' glob_break stays False while the import runs; the Finally sets it to True again on
            ' every exit path.
            GlobalVars.glob_break = False

            Ergebnis = importV4toV5(oFD.FileName)

            Application.DoEvents()
            ' Leaving early skips buildStartScreen and does not set hpr5Conn to Nothing, but the
            ' Finally still closes the connection and restores the screen.
            If Ergebnis = "KeineAktion" Then
                GlobalVars.glob_break = True
                Exit Sub
            End If

            If Ergebnis = "Fehler" Then
                show_msg("Import fehlgeschlagen.", , , MsgBoxStyle.Exclamation)
            End If

            If Ergebnis = "OK" Then
                show_msg("Import erfolgreich durchgeführt.", MsgBoxStyle.Information)
            End If

            If Ergebnis = "Abbruch" Then
                show_msg("Import wurde vom Benutzer abgebrochen.", MsgBoxStyle.Information)
            End If

            ' On the normal paths the connection is closed and released before buildStartScreen
            ' rebuilds the view.
            If GlobalVars.hpr5Conn IsNot Nothing Then
                If GlobalVars.hpr5Conn.isClosed = False Then
                    GlobalVars.hpr5Conn.CloseConn()
                End If
                GlobalVars.hpr5Conn = Nothing
            End If

            buildStartScreen()

        Catch ex As Exception
            MsgBox("Fehler in Zeile 14960: " + ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ' This repeat close covers the "KeineAktion" exit and exceptions; after the normal
            ' paths hpr5Conn is already Nothing here.
            If GlobalVars.hpr5Conn IsNot Nothing AndAlso GlobalVars.hpr5Conn.isClosed = False Then
                GlobalVars.hpr5Conn.CloseConn()
            End If
            Me.ScreenWait(False)
            GlobalVars.glob_break = True
            btnKonvertAbbrechen.Enabled = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Imports individual Richttafeln, but only from a file named DATA2.MDB.
    ''' </summary>
    Private Sub mnuRichtTafelnImport_Click(sender As Object, e As EventArgs) Handles mnuRichtTafelnImport.Click
        Dim oFD As New OpenFileDialog

        oFD.Title = "Import Individuelle Richttafeln"
        oFD.Filter = " (*.mdb)|*.mdb"
        oFD.CheckFileExists = True
        oFD.Multiselect = False
        oFD.FileName = "data2.mdb"

        If oFD.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' Dir returns just the file name of the chosen path, and ToUpper makes the check
        ' case-insensitive: "C:\alt\Data2.mdb" gives "DATA2.MDB" and passes, "data1.mdb" is
        ' rejected before any cursor or tab change.
        If Dir(oFD.FileName).ToUpper <> "DATA2.MDB" Then
            show_msg("Bitte wählen Sie eine Data2.mdb der Version HPR 4 aus.",,, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        alllowTabControlDeselect = True
        fillPnlInfo("lstviewPersonen")
        tabControl1.SelectTab(tabPageKonvert)
        alllowTabControlDeselect = False
        Try

            Me.ScreenWait(True)
            btnInfoAbbrechen.Enabled = True
            GlobalVars.glob_break = False

            Call importV4Richttafeln(oFD.FileName)

        Catch ex As Exception
            MsgBox("Fehler: " + ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        ' The Catch handles every error and then falls through to this cleanup, so it always runs.
        Me.ScreenWait(False)
        GlobalVars.glob_break = True
        btnInfoAbbrechen.Enabled = True
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Switches to the person tab and passes -1 to fillPnlPerson; ctxPersonNeu_Click does the same
    ''' from the context menu.
    ''' </summary>
    Private Sub mnuPersonNeu_Click(sender As Object, e As EventArgs) Handles mnuPersonNeu.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabPerson)
        alllowTabControlDeselect = False
        fillPnlPerson(-1)
    End Sub

    Private Sub mnuPersonNeuKopie_Click(sender As Object, e As EventArgs) Handles mnuPersonNeuKopie.Click
        personKopieren()
    End Sub

    Private Sub ctxPersonNeu_Click(sender As Object, e As EventArgs) Handles ctxPersonNeu.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabPerson)
        alllowTabControlDeselect = False
        fillPnlPerson(-1)
    End Sub

    Private Sub ctxPersonNeuCopy_Click(sender As Object, e As EventArgs) Handles ctxPersonNeuCopy.Click
        personKopieren()
    End Sub

    Private Sub mnuPersonDrucken_Click(sender As Object, e As EventArgs) Handles mnuPersonDrucken.Click
        listenDruck("Person")
    End Sub

    ''' <summary>
    ''' On the person tab the user is first asked to save; only Cancel stops the print, and any
    ''' other answer prints the Mandant list with the buildCustom result.
    ''' </summary>
    Private Sub mnuMandantDrucken_Click(sender As Object, e As EventArgs) Handles mnuMandantDrucken.Click
        Dim Ergebnis As MsgBoxResult
        If tabControl1.SelectedTab.Name = tabPerson.Name Then
            Ergebnis = askPersonSavingOrCancel()

            If Ergebnis = MsgBoxResult.Cancel Then
                Exit Sub
            End If

        End If
        listenDruck("Mandant", buildCustom())
    End Sub

    Private Sub mnuBestandDruckenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuBestandDrucken.Click
        Dim Ergebnis As MsgBoxResult
        If tabControl1.SelectedTab.Name = tabPerson.Name Then
            Ergebnis = askPersonSavingOrCancel()

            If Ergebnis = MsgBoxResult.Cancel Then
                Exit Sub
            End If

        End If
        listenDruck("Bestand")
    End Sub

    ''' <summary>
    ''' Builds Gutachten for every Mandant row that has a textnr, archiving and optionally printing
    ''' each one through gutachten.archiviereEakteUndDrucke, with a progress bar showing the count
    ''' of rows done.
    ''' </summary>
    Private Sub gutachtenErstellen(nichtDrucken As Boolean, gutaDuplex As Boolean)
        Dim zaehler As Integer

        ' The rows come from the database, not from the list; an empty lstMandanten just stops the
        ' whole run.
        If lstMandanten.Items.Count = 0 Then
            Exit Sub
        End If

        Try
            ScreenWait(True)
            ' With the electronic file option on, an archive root is required; this Exit Sub
            ' inside the Try still runs the Finally, which ends ScreenWait.
            If GlobalVars.option_eakte Then
                Call Eakte.loadEakteParams()
                If Eakte.archiveWurzel.Length = 0 Then
                    show_msg("Bevor Sie die elektronische Akte nutzen können müssen Sie die Parameter eingeben. Diese finden Sie im Menü 'System' ➔ 'Installation und Einstellungen' ➔ 'Parameter el. Akte'",,, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If


            ' The printer comes from the GutaDrucker system parameter and, if that is empty, from
            ' the default printer reported by a new PrintDialog's PrinterSettings; only when both
            ' are empty does the run stop.
            Dim gutaDrucker As String = sysparFNC.getSysPar("GutaDrucker", "")

            If gutaDrucker.Length = 0 Then
                Dim pd As New PrintDialog

                gutaDrucker = pd.PrinterSettings.PrinterName
            End If

            If gutaDrucker.Length = 0 Then
                show_msg("Bitte wählen Sie im Menü unter 'Programm' -> 'Optionen' einen Drucker aus.",,, MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            Dim doIt As Boolean
            Dim beschreibung As String = ""
            ' The description from getBeschreibung is replaced by the one typed in
            ' frmInhaltsbeschreibung; if that dialog is not closed with OK, doIt is False and
            ' nothing is archived or printed.
            If GlobalVars.option_eakte Then
                beschreibung = Eakte.getBeschreibung("Gutachten", "Gutachten")

                Dim scanGutachten As Boolean = True

                If scanGutachten = True Then
                    Using inhaltsbeschreibung As New frmInhaltsbeschreibung
                        doIt = (inhaltsbeschreibung.ShowDialog = System.Windows.Forms.DialogResult.OK)
                        beschreibung = inhaltsbeschreibung.Inhaltsbeschreibung
                    End Using
                Else
                    doIt = True
                End If

            Else
                doIt = True
            End If

            If doIt Then

                Try
                    StatusStripInfo.Text = "Gutachtenerstellung ..."
                    ' gutachten archivieren
                    Dim strSQL As String

                    ' A SQLBestand of -1 or lower means no filter. Ordering by len(mitglied) first
                    ' gives a numeric-like order for text numbers: "9", "10", "100" instead of
                    ' "10", "100", "9".
                    If sqlServer.SQLBestand > -1 Then
                        strSQL = "select * from mandant where SQLBESTAND=" & sqlServer.SQLBestand & " AND not(textnr is null) order by len(mitglied),mitglied"
                    Else
                        strSQL = "select * from mandant WHERE not(textnr is null) order by len(mitglied),mitglied"
                    End If


                    Dim ds As New clsMultiDS(strSQL, "Mandant", GlobalVars.hpr5Conn)

                    With ds.DataTable("Mandant")
                        ' Maximum equals the row count and Value rises by one per row, so the bar
                        ' is full after the last Mandant.
                        ToolStripProgressBar1.Maximum = .Rows.Count
                        ToolStripProgressBar1.Minimum = 0
                        ToolStripProgressBar1.Value = 0
                        ToolStripProgressBar1.Visible = True

                        For Each DRmandant As DataRow In .Rows

                            ' pro Mandant aufzeichnen, Gutachten / Text eintragen
                            Dim mandantID As Long = CLng(DRmandant("id"))
                            Dim mitgliedsNummer As String = CStr(DRmandant("Mitglied"))

                            ' Now is evaluated on each call, so each Mandant gets its own
                            ' timestamp; nichtDrucken and gutaDuplex are passed through unchanged.
                            Call gutachten.archiviereEakteUndDrucke(mandantID, mitgliedsNummer, gutaDrucker, beschreibung, nichtDrucken, Now, gutaDuplex)

                            zaehler += 1
                            ToolStripProgressBar1.Value = zaehler
                            ' DoEvents keeps the window repainting and the progress bar visible
                            ' during the loop.
                            Application.DoEvents()
                        Next
                    End With

                    StatusStripInfo.Text = "Gutachtenerstellung abgeschlossen"


                Catch ex As Exception
                    ' An exception from any Mandant ends the loop there, so later Mandanten are
                    ' not processed; the outer Finally still hides the progress bar.
                    MsgBox("Fehler in Zeile 13924: " + ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                End Try
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 13927: " + ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

        Finally
            Me.ScreenWait(False)
            ToolStripProgressBar1.Visible = False
        End Try

    End Sub

    Private Sub mnuGutachtenErstellen_Click(sender As Object, e As EventArgs) Handles mnuGutachtenErstellen.Click
        ' The GUTADrucken parameter is passed on as nichtDrucken, so True means no printing; the
        ' question text only mentions printing when the electronic file option is on.
        Dim noPrint As Boolean = CBool(getSysPar("GUTADrucken", False))
        Dim gutaDuplex As Boolean = CBool(getSysPar("GUTADuplex", False))
        Dim fragetext As String
        If GlobalVars.option_eakte Then
            If noPrint = True Then
                fragetext = "Wollen Sie ein Gutachten für den gesamten Bestand erstellen?" & vbCrLf & "Es wird nicht gedruckt!"
            Else
                fragetext = "Wollen Sie ein Gutachten für den gesamten Bestand erstellen?" & vbCrLf & "Es wird gedruckt!"
            End If
        Else
            fragetext = "Wollen Sie ein Gutachten für den gesamten Bestand erstellen?"
        End If


        ' Only Yes starts the run; No does nothing.
        Dim answer As Microsoft.VisualBasic.MsgBoxResult = MsgBox(fragetext, vbYesNo Or vbQuestion, "HPR Pensionsrückstellung")
        If answer = vbYes Then
            Me.gutachtenErstellen(noPrint, gutaDuplex)
        End If
    End Sub

    Private Sub cmbBhtTabellen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBhtTabellen.SelectedIndexChanged
        Me.fillBhtGrid()
    End Sub

    ''' <summary>
    ''' The Tag of the first selected item holds the ID, converted with CInt; this menu path closes
    ''' and reopens hpr5Conn first, the context-menu path below does not.
    ''' </summary>
    Private Sub mnuMandantGutachten_Click(sender As Object, e As EventArgs) Handles mnuMandantGutachten.Click
        If lstMandanten.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        GlobalVars.hpr5Conn.CloseConn()
        GlobalVars.hpr5Conn.OpenConn()

        buildMandantGutachten(CInt(lstMandanten.SelectedItems(0).Tag))
    End Sub

    Private Sub mnuAlleSperrungenloeschen_Click(sender As Object, e As EventArgs) Handles mnuSperrungloeschen.Click
        Try
            Dim strSQL As String

            Me.ScreenWait(True)

            ' Which Sperren rows are deleted depends on the open tab; on any other tab nothing is
            ' deleted and only the screen wait is toggled.
            Select Case tabControl1.SelectedTab.Name
                Case tabPerson.Name
                    ' CLng throws on an empty or non-numeric ID; the Catch then shows the error
                    ' and ends the call with nothing deleted.
                    strSQL = "Delete from Sperren where PersNr=" & CLng(txtPersonId.Text)
                    GlobalVars.hpr5Conn.CallSQL(strSQL)
                    Call fillPnlPerson(CLng(txtPersonId.Text))

                Case tabMandant.Name
                    Dim mitgliedNr As Long
                    ' A non-numeric Mandant ID skips the delete, but the panel is still refilled
                    ' from the text.
                    If Long.TryParse(txt_mp_MandantId.Text, mitgliedNr) Then
                        strSQL = "Delete from Sperren where Mitglied=" & mitgliedNr
                        GlobalVars.hpr5Conn.CallSQL(strSQL)
                    End If
                    Call fillPnlMandant(txt_mp_MandantId.Text)

            End Select

        Catch ex As Exception
            MsgBox("Fehler: " + ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            Me.ScreenWait(False)

        End Try
    End Sub

    Private Sub ctxMandantGutachten_Click(sender As Object, e As EventArgs) Handles ctxMandantGutachten.Click
        If lstMandanten.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        buildMandantGutachten(CInt(lstMandanten.SelectedItems(0).Tag))
    End Sub

    Private Sub toolAbbrechen_Click(sender As Object, e As EventArgs) Handles toolAbbrechen.Click
        abbrechen()
    End Sub
    ''' <summary>
    ''' Cancel/back action of the form, chosen by the open tab; tabs with nothing special just call
    ''' goBack.
    ''' </summary>
    Private Sub abbrechen()
        Try
            Me.Cursor = Cursors.WaitCursor
            Select Case tabControl1.SelectedTab.Name
                Case tabPageLizenz.Name
                    ' An expired or invalid licence closes the form, and End stops the whole
                    ' process; any other licence state returns with goBack.
                    Select Case StartModul.checkLicence(General.licenceString)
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

                    ' Without a connection, or with a closed one, leaving the database tab ends
                    ' the program, because there is no data to go back to.
                    If GlobalVars.hpr5Conn Is Nothing Then
                        Me.Close()
                        End
                    End If

                    If GlobalVars.hpr5Conn.isClosed Then
                        Me.Close()
                        End
                    End If

                    goBack()

                Case tabMandant.Name
                    ' With an ID the Mandant is reloaded, which drops unsaved edits; with no ID
                    ' the view returns to the selected person, else to the selected Mandant, else
                    ' to the info tab.
                    If txt_mp_MandantId.TextLength > 0 Then
                        fillPnlMandant(txt_mp_MandantId.Text)
                    Else
                        If lstPersonen.SelectedItems.Count = 1 Then
                            fillPnlPerson(CLng(lstPersonen.SelectedItems(0).Tag))
                            alllowTabControlDeselect = True
                            tabControl1.SelectTab(tabPerson)
                            alllowTabControlDeselect = False

                        ElseIf lstMandanten.SelectedItems.Count = 1 Then

                            fillPnlMandant(lstMandanten.SelectedItems(0).Tag)
                            alllowTabControlDeselect = True
                            tabControl1.SelectTab(tabMandant)
                            alllowTabControlDeselect = False

                        Else
                            alllowTabControlDeselect = True
                            tabControl1.SelectTab(tabPageInfo)
                            alllowTabControlDeselect = False

                        End If

                    End If

                Case tabPageKennwortVerwaltung.Name
                    goBack()

                Case tabOptionen.Name
                    goBack()

                Case tabRechenGrundLage.Name, tabBeihilfe.Name, tabPrognose.Name
                    goBack()

                Case tabPerson.Name
                    ' A new person is dropped by reloading its Mandant. An existing person returns
                    ' to the info tab when sub-item 5 of the selected info row matches its ID, and
                    ' is reloaded otherwise.
                    If isPersonNew Then

                        fillPnlMandant(txt_mp_MandantId.Text)

                    Else
                        If lstInfo.SelectedItems.Count > 0 AndAlso lstInfo.SelectedItems(0).SubItems(5).Text = txtPersonId.Text Then
                            alllowTabControlDeselect = True
                            tabControl1.SelectTab(tabPageInfo)
                            alllowTabControlDeselect = False
                        Else
                            fillPnlPerson(txtPersonId.Text)
                        End If

                    End If
                Case TabBenutzerVerwaltung.Name
                    goBack()

                Case TabPageEAP.Name
                    goBack()

                Case TabPageEAkte.Name
                    goBack()
                Case TabPageImpExp.Name
                    goBack()

                Case tabPageBeamtenschnittstelle.Name
                    bssAbbrechen()

                Case tabPageInfo.Name
                    ' The first press only sets glob_break so the running loop can stop, and
                    ' disables the button; later presses go back only once btnInfoOk is enabled.
                    If GlobalVars.glob_break = False Then
                        GlobalVars.glob_break = True
                        btnInfoAbbrechen.Enabled = False
                    Else
                        If btnInfoOk.Enabled Then
                            ' jetzt kann man Wechseln // Warten ist false
                            goBack()
                        End If

                    End If

                Case tabPageKonvert.Name
                    konvertAbbrechen()
                Case TabPageReports.Name, tabRTMod.Name
                    goBack()
                Case tabJubi.Name
                    goBack()
                Case Else
                    ' Tabs not listed here do nothing, except that the debugger stops in the
                    ' development environment.
                    If GlobalVars.isEntwUmgebung Then
                        Stop
                    End If
            End Select

        Catch ex As Exception

        Finally
            ' The Catch swallows every error, so the cursor is reset whatever happened above.
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Saves the current input values of the open tab's panels through cacheDaten. The Mandant and
    ''' person tabs use a new datenCacheMP, all other tabs a new datenCache2, so the previous
    ''' snapshot is discarded.
    ''' </summary>
    Private Sub lookForCachingDaten()
        Try
            Select Case tabControl1.SelectedTab.Name

                Case tabMandant.Name
                    datenCacheMP = New Collection
                    ' die Daten beim Verlassen speichern
                    cacheDaten(pnlMandantEdit)
                    showRGinterim = False

                Case tabPerson.Name
                    ' When showRGinterim is set, the flag is only cleared and the existing person
                    ' snapshot is kept.
                    If showRGinterim Then
                        showRGinterim = False
                    Else
                        datenCacheMP = New Collection
                        ' die Daten beim Verlassen speichern
                        cacheDaten(grpPersonenDaten)
                        cacheDaten(grpVersorgungsart)
                        cacheDaten(grpDienstverhältnis)
                        cacheDaten(grpBezuegeBeamte)
                        cacheDaten(tabTeilzeit)
                        cacheDaten(tabAbweichungen)
                        cacheDaten(tabBeihilfePerson)
                        cacheDaten(grpBezuege)
                        cacheDaten(grpVersorgungsLeistungen)
                        cacheDaten(tabTeilwerte)
                        ' The Jubilaeum panel is cached only when that feature is on.
                        If GlobalVars.glob_Jubilaeum Then
                            cacheDaten(tabJubilaeum)
                        End If
                        Try
                            If GlobalVars.glob_NurAtz Then
                                ' The ATZ panels are looked up by name; if one is missing the cast
                                ' or lookup throws, and the empty Catch skips the remaining ATZ
                                ' panels.
                                cacheDaten(CType(tabPerson.Controls("pnlAtz").Controls("pnlATZArt"), Panel))
                                cacheDaten(CType(tabPerson.Controls("pnlAtz").Controls("pnlATZDatum"), Panel))
                                cacheDaten(CType(tabPerson.Controls("pnlAtz").Controls("pnlATZBetrag"), Panel))
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                Case TabPageEAP.Name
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
                    cacheDaten(pnlEinstellungenEakte)
                    cacheDaten(pnlAnsichtErgebnis)
                    cacheDaten(pnlOptionenGutachten)
                    cacheDaten(pnlOptionenBeschrZusatzinfo)

                    cacheDaten(pnlOptionenEMailAdresse)
            End Select

        Catch ex As Exception

        Finally

        End Try
    End Sub

    Private Sub btnBhtSave_Click(sender As Object, e As EventArgs) Handles btnBhtSave.Click
        ' The cache is refreshed only after saveBeihilfe reports success, so it then holds the
        ' saved values.
        If saveBeihilfe() Then lookForCachingDaten()
    End Sub
    Private Sub deleteBeihilfeTarif()
        Try
            Me.ScreenWait(True)
            ' The table panel is refilled from all system parameters only when deleteTarifx
            ' returns True.
            If beihilfen.deleteTarifx(cmbBhtTabellen) Then
                Call fillPnlBHT(sysparFNC.getSysParAllItems())
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 15180: " + ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
        ' This runs after the Catch too, so the screen wait always ends.
        Me.ScreenWait(False)

    End Sub

    Private Sub SuchenInDerHilfeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SuchenInDerHilfeToolStripMenuItem.Click
        ' Any failure to open the help is ignored.
        On Error Resume Next

        Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace)
    End Sub

    Private Sub cmbfbeg_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbfbeg.SelectedIndexChanged

        Call setBerechtigungRG()
    End Sub

    Private Sub ctxEAkteAnzeigen_Click(sender As Object, e As EventArgs) Handles ctxEAkteAnzeigen.Click
        Call eakteVorgangAnzeigen()
    End Sub

    Private Sub ctxEAkteHinzufuegen_Click(sender As Object, e As EventArgs) Handles ctxEAkteHinzufuegen.Click
        Call eakteVorgangHinzufuegen()
    End Sub

    Private Sub ctxEAkteScannen_Click(sender As Object, e As EventArgs) Handles ctxEAkteScannen.Click
        ' The panel is put into scan mode first; a successful scan clears the date field,
        ' otherwise the panel is reset to its start state.
        Call clearEakte("scannen")
        If Eakte.eakteDoScan Then
            txtElAkteDatum.Text = ""
        Else
            clearEakte("start")
        End If
    End Sub

    Private Sub lstMandanten_MouseClick(sender As Object, e As MouseEventArgs) Handles lstMandanten.MouseClick
        ' While the interim Rechengrundlage view is shown, a click only returns from it and is
        ' otherwise ignored.
        If showRGinterim Then
            goBack()
            Exit Sub
        End If
        ' If the user cancels over unsaved panel data, the click is ignored; otherwise the cache
        ' and the dirty flag are discarded.
        If lookForDirtyPanelOrCancel() Then
            Exit Sub
        End If
        datenCacheMP = Nothing
        personIsDirty = False

        ' A left click clears the person list before showing the Mandant; a right click shows it
        ' only when exactly one Mandant is selected.
        If e.Button = MouseButtons.Left Then
            lstPersonen.Items.Clear()
            Call showMandant(True)
        Else
            If lstMandanten.SelectedItems.Count = 1 Then
                Call showMandant(True)
            End If
        End If
    End Sub


    Private Sub lstPersonen_KeyUp(sender As Object, e As KeyEventArgs) Handles lstPersonen.KeyUp

        ' KeyUp fires after the arrow key has moved the selection, so showPerson shows the newly
        ' selected row; Ctrl+A selects every person.
        Select Case e.KeyCode
            Case Keys.Delete
                personenDelete()

            Case Keys.Down, Keys.Up
                showPerson()

            Case Keys.A
                If e.Control Then
                    For Each lst As ListViewItem In Me.lstPersonen.Items
                        lst.Selected = True
                    Next
                End If

        End Select

    End Sub

    Private Sub lstPersonen_MouseClick(sender As Object, e As MouseEventArgs) Handles lstPersonen.MouseClick
        ' Same guards as the Mandant list: leave the interim view, respect the unsaved-data
        ' answer, then drop the cache and dirty flag.
        If showRGinterim Then
            goBack()
            Exit Sub
        End If


        If lookForDirtyPanelOrCancel() Then
            Exit Sub
        End If
        datenCacheMP = Nothing
        personIsDirty = False


        ' A right click shows the person only when exactly one row is selected.
        If e.Button = MouseButtons.Left Then
            showPerson()
        Else
            If lstPersonen.SelectedItems.Count = 1 Then
                Call showPerson()
            End If
        End If

    End Sub


End Class

' Handles the events of the main holdings form: picking and importing another holdings database,
' accepting dropped database files, per-key input filtering, type-ahead in the two list views, and
' opening or closing holdings on the current connection. Most handlers only forward to routines
' held elsewhere in the form or in helper modules. Shared state runs through hpr5Conn,
' sqlServer.SQLBestand and SQLBestandName, the data caches and the My.Settings entries for the
' last client and person. Every programmatic tab switch is wrapped by setting
' alllowTabControlDeselect to True before SelectTab and back to False after it. closeDB and
' SQLBestandWechseln reset the same form state in nearly the same order, but only closeDB releases
' the connection.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO
#If USE_SQLSERVER Then
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
#Else
Imports System.Data.Common
#End If
Imports Dynamsoft.DotNet.TWAIN

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lets the user pick the .mdb file to import from and writes the choice into txtImpRGDatei; on
    ''' Cancel the textbox keeps its old text. CheckFileExists is False, so the dialog can return a
    ''' name that does not exist yet. For Access connections the dialog starts in the folder of the
    ''' open database.
    ''' </summary>
    Private Sub cmdImpRG_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim f As String
        Dim tmpImpRGFile As OpenFileDialog
        Dim DialogOpenZDF As DialogResult
        tmpImpRGFile = New OpenFileDialog
        With tmpImpRGFile
            .Title = "HPR Pensionsrückstellung HPR Bestand"
            .CheckFileExists = False
            .Filter = "HPR Bestand |*.mdb"
            If hpr5Conn.server = serverTyp.ACCESS Then
                .InitialDirectory = Path.GetDirectoryName(hpr5Conn.db)
            End If
            .Multiselect = False
            ' Text ending in a backslash is treated as a folder, not a file name, so "C:\Daten\"
            ' seeds an empty name rather than an invalid one.
            If Not txtImpRGDatei.Text.EndsWith("\") Then
                .FileName = txtImpRGDatei.Text
            Else
                .FileName = ""
            End If
            DialogOpenZDF = .ShowDialog
            If DialogOpenZDF = DialogResult.Cancel Then Exit Sub
            f = .FileName
        End With
        txtImpRGDatei.Text = f
    End Sub

    ''' <summary>
    ''' Accepts a drop only when its first file has the extension .mdb, .hpr or .accdb; ToLower
    ''' makes "Bestand.MDB" match too. When several files are dragged, only the first one is
    ''' checked.
    ''' </summary>
    Private Sub frmEinstellungenACCESS_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            Dim f As Object = e.Data.GetData(DataFormats.FileDrop)
            Select Case CStr(Path.GetExtension(CStr(f(0))).ToLower)
                Case ".mdb", ".hpr", ".accdb"
                    e.Effect = DragDropEffects.Move
                Case Else
                    e.Effect = DragDropEffects.None
            End Select
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' The outer Finally turns the wait screen off on every path, including when the inner Catch's
    ''' message box itself throws.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Try
                Dim imp_ohne_flag As Boolean
                ' "Import all" mode forces every Or-combined flag below to True whatever its
                ' checkbox shows.
                imp_ohne_flag = optAll.Checked
                ScreenWait(True, "")
                Dim dtStart As DateTime
                Dim dtStop As DateTime
                Dim sekunden As Integer
                Dim stunden As Integer
                Dim minuten As Integer
                Dim s As Integer
                dtStart = Now
                ' The Bestand flag alone is combined with And, so it is passed as True only when
                ' chkImpBestand is checked and "import all" is selected; in select mode it is
                ' always False.
                doImportRG(txtImpRGDatei.Text, Me.chkImpRGBeih.Checked Or imp_ohne_flag, Me.chkImpRGjubi.Checked Or imp_ohne_flag,
                           Me.chkImpRGPrognose.Checked Or imp_ohne_flag, Me.chkImpElAkte.Checked Or imp_ohne_flag,
                           Me.chkImpBestand.Checked And imp_ohne_flag, Me.chkImpRGRechengrundlagen.Checked Or imp_ohne_flag, Me.chkImpUni.Checked Or imp_ohne_flag)
                ' The client list is refilled whenever chkImpBestand is checked, even in select
                ' mode where that part was not imported.
                If Me.chkImpBestand.Checked Then mandantenFillLstVw()
                dtStop = Now
                ' Splits the elapsed seconds into h:mm:ss. For 3725 s: stunden = Floor(3725/3600)
                ' = 1, leaving 125; minuten = Floor(125/60) = 2; s = 5, shown as "1:02:05". Hours
                ' are not zero-padded.
                sekunden = DateDiff(DateInterval.Second, dtStart, dtStop)
                stunden = Math.Floor(sekunden / 3600)
                sekunden -= stunden * 3600
                minuten = Math.Floor(sekunden / 60)
                s = sekunden - minuten * 60
                MsgBox("Datenübernahme beendet" & vbCrLf & "Dauer: " & CStr(stunden) & ":" & Format(minuten, "00") & ":" & Format(s, "00"), MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Catch ex As Exception
                MsgBox("Fehler in Zeile 21119: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try
        Finally
            ScreenWait(False, "")
        End Try
    End Sub

    Private Sub mnuAuswAuswertung_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAuswBestandsEntw.Click
        frmBestandFunc.showAuswertung()
    End Sub

    Private Sub mnuAuswProduktaufteilung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAuswProduktaufteilung.Click
        frmBestandFunc.showKostenzuordnung()
    End Sub

    Private Sub mnuNeuerBestand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuACCNeuerBestand.Click
        AccessCreateNewDB()
    End Sub

    ''' <summary>
    ''' The user label is moved to the Top of the description label it replaces, so it takes that
    ''' label's place in the layout.
    ''' </summary>
    Private Sub mnuSQLServerChangePWD_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSQLServerChangePWD.Click
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPageKennwortVerwaltung)
        alllowTabControlDeselect = False
        Me.lblUserKennWtVerwaltung.Visible = True
        Me.lblUserKennWtVerwaltung.Top = Me.lblDBKennwortVerwaltungDescription.Top
        Me.lblDBKennwortVerwaltungDescription.Visible = False
    End Sub

    Private Sub cmdZinsKurve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdZinsKurve.Click
        Dim frm As frmZinskurve
        frm = New frmZinskurve
        Try
            ' CDate throws on text that is not a valid date; the Catch shows the message and
            ' returns, so the interest-curve dialog never opens with a wrong year.
            frm.init(CDate(Me.txtRgBerech_STG.Text).Year)
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End Try
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' One handler serves all three checkboxes and recomputes every dependent Enabled state each
    ''' time, so the result does not depend on which box changed. Panel13 follows the alternative
    ''' option, together with its grid.
    ''' </summary>
    Private Sub chkBeihGetrennt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBeihGetrennt.CheckedChanged, chkBeihAlternativ.CheckedChanged, chkBeihAllgemein.CheckedChanged
        Me.pnlBeihilfeGetrennt.Enabled = Me.chkBeihGetrennt.Checked
        Me.txtRgBeihilfeausgaben.Enabled = Me.chkBeihAllgemein.Checked
        Me.grdBeihAlternativ.Enabled = Me.chkBeihAlternativ.Checked
        Me.Panel13.Enabled = Me.chkBeihAlternativ.Checked
    End Sub

    ''' <summary>
    ''' Fills the scanner list from the TWAIN sources each time it drops down. The Contains check
    ''' keeps repeated openings from adding duplicates. Sources that have gone away are never
    ''' removed.
    ''' </summary>
    Private Sub cmbOptScanner_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOptScanner.DropDown
        Dim dynamicTWAIN As DynamicDotNetTwain
        Dim i As Integer
        Try
            dynamicTWAIN = getTwain()
            For i = 0 To dynamicTWAIN.SourceCount - 1
                If Not Me.cmbOptScanner.Items.Contains(dynamicTWAIN.SourceNameItems(Convert.ToInt16(i)).ToString()) Then
                    Me.cmbOptScanner.Items.Add(dynamicTWAIN.SourceNameItems(Convert.ToInt16(i)).ToString())
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler in Zeile 20757: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the label toggles its checkbox.
    ''' </summary>
    Private Sub Label118_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label118.Click
        Me.chkEhemAktiveBereitsRatierlich.Checked = Not Me.chkEhemAktiveBereitsRatierlich.Checked
    End Sub

    ''' <summary>
    ''' Each validator handler only forwards to the shared Validator routine of the same name,
    ''' passing the sender so the routine works on whichever textbox raised the key press.
    ''' </summary>
    Private Sub DateValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEndeAmtszeit.KeyPress, txtRgBerech_STG.KeyPress, txtDatumAnrBeg.KeyPress, txtDatumAbgang.KeyPress, txtDatumZusage.KeyPress, txtDatumErstZugang.KeyPress, txtJubiStart.KeyPress, txtGebDat.KeyPress, txtGebDatPartner.KeyPress
        Validator.DateValidator(sender, e)
    End Sub

    Private Sub DecimalValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMandantZinsBH.KeyPress, txtMandantZinsATZ.KeyPress, txtMandantZinsVers.KeyPress, txtMandantHRWert.KeyPress, berech_anzren.KeyPress,
        txtMandantAnzRen.KeyPress, txtMandantAnrechGesRenteProz.KeyPress, txtRGBilmogGehaltstrend.KeyPress, txtRGBilmogRententrend.KeyPress, txtRGZinsVers2.KeyPress, txtZinsBH.KeyPress, txtZinsATZ.KeyPress,
        txtBSSAGEStg.KeyPress, txtRGTarifWABeihM.KeyPress, txtRGTarifWABeihW.KeyPress, txtRGTarifIrBeihW.KeyPress, txtRGTarifIrBeihM.KeyPress, txtRgBeihilfeausgaben.KeyPress, txtBezHrWert.KeyPress, txtBezStgWert.KeyPress,
        txtBezIrWert.KeyPress, txtBezArWert.KeyPress, txtRgfGehaltEingabe.KeyPress, txtVwWert.KeyPress, txtArWert.KeyPress, txtHrWert.KeyPress, txtStgWert.KeyPress, txtIrWert.KeyPress, txtArStg.KeyPress,
        txtIrStg.KeyPress, txtIrhWert.KeyPress, txtArhWert.KeyPress, txtBeteiligungsfaktor.KeyPress, txtArRenDynProz.KeyPress, txtAnrSVProzent.KeyPress, txtAnzZahlungen.KeyPress, txtHrWertBeamte.KeyPress,
        txtKuerzfaktor.KeyPress, txtBeihilfePBetrag.KeyPress, txtBeihilfeVBetrag.KeyPress, berech_hblproz.KeyPress, Berech_MaxAnrRente_EUR.KeyPress, Berech_AnrSV.KeyPress, txtRgFlukWahrscheinlichkeit.KeyPress
        Validator.DecimalValidator(sender, e)
    End Sub

    Private Sub NumericValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOptionenAnzJahre.KeyPress, fbeginn.KeyPress, Berech_WaiEnd.KeyPress, txtBSSAGEHR.KeyPress, txtBSSAGEIR.KeyPress, cmbBSSHBLFaktor.KeyPress, cmbSonstArab.KeyPress, txtMindestalterEintritt.KeyPress,
        txtMindestalterAnr.KeyPress, txtMandantWaisenEA.KeyPress, txtfeu_svanr.KeyPress, txtfeu_zurech.KeyPress, txtRenteBis.KeyPress, txtAnrSVJahre.KeyPress, txtRenteAb.KeyPress, txtRgFLukEndAlter.KeyPress,
        txtRgAltersVerschiebung.KeyPress
        Validator.NumericValidator(sender, e)
    End Sub

    Private Sub NegativeDecimalValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZinsJubi.KeyPress, txtZinsVers.KeyPress, txtPersonZinsFuss.KeyPress
        Validator.NegativeDecimalValidator(sender, e)
    End Sub

    Private Sub txtBSSAGEAbschlaege_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBSSAGEAbschlaege.KeyPress
        ' Typing g or G replaces the whole field with "G" and swallows the key, so "G" never
        ' appears next to digits.
        If e.KeyChar.ToString.ToUpper = "G" Then
            sender.Text = "G"
            e.Handled = True
        Else
            ' Otherwise only digits pass, plus backspace (8), Ctrl+C (3) and Ctrl+V (22); every
            ' other key is swallowed.
            If "1234567890".IndexOf(e.KeyChar) = -1 AndAlso "G".IndexOf(e.KeyChar) = -1 AndAlso e.KeyChar <> Chr(8) AndAlso e.KeyChar <> Chr(3) AndAlso e.KeyChar <> Chr(22) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead for the client list. It starts at the item after the current top item and scrolls
    ''' the first row whose sort-column text begins with the typed character (case-insensitive) to
    ''' the top. With the top item at index 4 and key "m", the search begins at 5. The found row
    ''' becomes the new top, so pressing the same key again moves on to the next match. There is no
    ''' wrap-around, and nothing happens while no sort column is set (-1).
    ''' </summary>
    Private Sub lstMandanten_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstMandanten.KeyPress
        Dim i As Integer
        Dim lv As ListView
        Dim startindex As Integer
        lv = lstMandanten
        ' An empty cell makes Substring(0, 1) throw; the empty Catch ends the search silently at
        ' that row.
        Try
            If lstMandantenSortCol > -1 Then
                startindex = lv.TopItem.Index + 1
                For i = startindex To lv.Items.Count - 1
                    If lv.Items(i).SubItems(lstMandantenSortCol).Text.Substring(0, 1).ToUpper = e.KeyChar.ToString.ToUpper Then
                        lv.TopItem = lv.Items(i)
                        lv.TopItem = lv.Items(i)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same type-ahead as the client list, but it starts after the focused person and does nothing
    ''' when no item has focus. Only TopItem changes, not the focus, so the start point stays the
    ''' same between key presses.
    ''' </summary>
    Private Sub lstPersonen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstPersonen.KeyPress
        Dim i As Integer
        Dim lv As ListView
        Dim startindex As Integer
        lv = lstPersonen
        Try
            If lv.FocusedItem Is Nothing Then Exit Sub
            If lstPersonenSortCol > -1 Then
                startindex = lv.FocusedItem.Index + 1
                For i = startindex To lv.Items.Count - 1
                    If lv.Items(i).SubItems(lstPersonenSortCol).Text.Substring(0, 1).ToUpper = e.KeyChar.ToString.ToUpper Then
                        lv.TopItem = lv.Items(i)
                        lv.TopItem = lv.Items(i)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Without save permission, key presses on the form are suppressed on every tab except the
    ''' license tab.
    ''' </summary>
    Private Sub FrmBestand_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If Not berechtigungSpeichern Then
            If Not tbcRG.SelectedTab Is tabPageLizenz Then
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Suppresses the key press of Tab in the person search box.
    ''' </summary>
    Private Sub txtSuchenPerson_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuchenPerson.KeyDown
        If e.KeyCode = Keys.Tab Then
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub PAToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PAToolStripMenuItem.Click
        releasTest()
    End Sub

    ''' <summary>
    ''' Switches to a fixed test database, runs the calculation, the two print routines and the
    ''' release test, then switches back to the database saved in a. No Try surrounds the steps, so
    ''' the switch back runs only if every step before it returns normally.
    ''' </summary>
    Private Sub releasTest()
        Dim a As String = DATA_MDB
        changeDb("C:\Eigene Dateien\HPR\HPR5_ReleaseTest.mdb")
        remoteBerechnen()
        persTwZufPrintPR()
        persTwZufPrintATZ()
        releaseTest.doReleaseTest()
        changeDb(a)
        MsgBox("Fertig")
    End Sub

    Private Sub chkImpBestand_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImpBestand.CheckedChanged
        handleImpInfoDelete()
    End Sub

    ''' <summary>
    ''' Tears down the open database and resets the form; it returns at once when no connection
    ''' exists. Unsaved person edits are dropped by clearing personIsDirty, and both caches are
    ''' emptied. closeRG and closeSysPar run while the connection still exists, and the connection
    ''' is closed only afterwards. The remembered last client and person and the password state are
    ''' cleared, so reopening starts from scratch.
    ''' </summary>
    Private Sub closeDB()
        If hpr5Conn Is Nothing Then Exit Sub
        alllowTabControlDeselect = True
        Me.tbcRG.SelectTab(tabStart)
        alllowTabControlDeselect = False
        If hpr5Conn.server <> serverTyp.ACCESS Then
            ' For SQL Server connections, the current holdings id is stored through DBInfo before
            ' closeDBInfo runs; after that call it could not be stored.
            DBInfo.saveSQLBestand(sqlServer.SQLBestand)
        End If
        DBInfo.closeDBInfo()
        ' The -1, -1 arguments are what both closeDB and SQLBestandWechseln pass when leaving the
        ' current data.
        handle_sperre(-1, -1)
        personIsDirty = False
        If Not datenCacheMP Is Nothing Then
            datenCacheMP.Clear()
        End If
        If Not datenCache2 Is Nothing Then
            datenCache2.Clear()
        End If
        closeRG()
        closeSysPar()
        locMDSMandanten = Nothing
        If Not hpr5Conn Is Nothing Then
            If Not hpr5Conn.isClosed Then
                hpr5Conn.CloseConn()
            End If
            hpr5Conn = Nothing
        End If
        My.Settings.LetzteMandanten = ""
        My.Settings.LetztePersonen = ""
        lstInfo.Items.Clear()
        kennwortEingabeOk = False
        privDatenBankKennWort = Nothing
    End Sub

    ''' <summary>
    ''' Switches to another holdings set on the same connection, identified by its due-date text and
    ''' name. The id is looked up first; if that query throws, the method returns before any form
    ''' state is touched, so the old holdings stay open. After that it resets the same state closeDB
    ''' resets, but the connection stays open. It then loads the calculation basis and system
    ''' parameters for the new id, fills the client list, and reapplies the saved sort orders.
    ''' </summary>
    Private Sub SQLBestandWechseln(ByVal stichtag As String, ByVal bestand As String)
        Dim id As Object
        Try
            ' Replace doubles single quotes so the values stay inside the SQL string literals; a
            ' value a'b becomes a''b.
            id = hpr5Conn.CallSQL("SELECT id FROM SQLBestand WHERE bestand='" & Replace(bestand, "'", "''") & "' AND Stichtagtext='" & Replace(stichtag, "'", "''") & "'", True, False)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 21261: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End Try
        alllowTabControlDeselect = True
        Me.tbcRG.SelectTab(tabStart)
        alllowTabControlDeselect = False
        handle_sperre(-1, -1)
        personIsDirty = False
        If Not datenCacheMP Is Nothing Then
            datenCacheMP.Clear()
        End If
        If Not datenCache2 Is Nothing Then
            datenCache2.Clear()
        End If
        closeRG()
        closeSysPar()
        locMDSMandanten = Nothing
        My.Settings.LetzteMandanten = ""
        My.Settings.LetztePersonen = ""
        lstInfo.Items.Clear()
        ' Runs only when a non-negative id is still stored, meaning holdings were open. The recent
        ' list gets the outgoing entry as DATA_MDB & ":" & old name, together with the incoming
        ' one.
        If sqlServer.SQLBestand > -1 Then
            Dim a As String = DATA_MDB & ":" & sqlServer.SQLBestandName
            recentlist.addRecentList(a, DATA_MDB & ":" & stichtag & "/" & bestand)
        End If
        ' The id is stored before rgInit and initSysPar run, so both load the data of the new
        ' holdings.
        sqlServer.SQLBestand = CInt(id)
        ' Display name format is stichtag & "/" & bestand; for X and Y it becomes "X/Y". It is
        ' also the part used in the recent-list entries above.
        sqlServer.SQLBestandName = stichtag & "/" & bestand
        StatusStripDatenbank.Text = hpr5Conn.source & "/" & hpr5Conn.db & "/" & sqlServer.SQLBestandName
        Try
            rgInit(Nothing)
            initSysPar(sqlServer.SQLBestand, Nothing)
            Try
                ' State-specific setup for civil servants falls back to "Bund" and defStichtag
                ' when those values are missing. Its own empty Catch means a failure there does
                ' not stop the label setup below.
                If glob_beamt Then
                    _modBundesland.init(getDrRGa("BundesLand", "Bund"), CDate(getDrRGa("Stichtag", defStichtag)))
                    init45Dienstjahre()
                End If
            Catch ex As Exception
            End Try
            ' Each label keeps its current text when the parameter is absent.
            Me.lblPersonZusatz1.Text = getSysPar("BeschriftungZusatz1", lblPersonZusatz1.Text)
            Me.lblPersonZusatz2.Text = getSysPar("BeschriftungZusatz2", lblPersonZusatz2.Text)
            beschriftungMandant = getSysPar("BeschriftungMandant", "Mandant")
            ' An empty stored caption also falls back to "Mandant", not only a missing one.
            If beschriftungMandant = "" Then beschriftungMandant = "Mandant"
        Catch ex As Exception
            MsgBox("Fehler während des Öffnens der Rechengrundlagen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        Try
            ' A False result from the fill leaves an error text and moves the user to the database
            ' tab instead of the client tab.
            If Not mandantenFillLstVw() Then
                lblDatabaseErrorMessage.Text = "Die Mandanten können nicht angezeigt werden"
                alllowTabControlDeselect = True
                Me.tbcRG.SelectTab(tabDatenbank)
                alllowTabControlDeselect = False
            End If
        Catch ex As Exception
            MsgBox("Fehler während des Anzeigens der Mandantenliste: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        ' With no clients, the empty client panel opens for entering the first one and the person
        ' list is cleared. Otherwise the first client is selected and shown.
        If lstMandanten.Items.Count = 0 Then
            alllowTabControlDeselect = True
            Me.tbcRG.SelectTab(tabMandant)
            alllowTabControlDeselect = False
            fillPnlMandant("")
            setBerechtigungen()
            lstPersonen.Items.Clear()
        Else
            lstMandanten.Items(0).Selected = True
            showMandant(True)
        End If
        ' Each sort is wrapped in its own empty Catch, so a failure in one still lets the other
        ' run.
        Try
            Call personenSortieren(My.Settings.PersonSortIndex)
        Catch ex As Exception
        End Try
        Try
            Call mandantenSortieren(My.Settings.MandantSortIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the holdings dialog in "neu" mode and switches to whatever it returns unless it was
    ''' cancelled. Unlike the open handler, it does not check the returned name for being empty.
    ''' </summary>
    Private Sub mnuNeuerSQLServerBestand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As frmSQLBestand
        frm = New frmSQLBestand()
        frm.init("neu", dtSysPar, hpr5Conn)
        frm.ShowDialog()
        If frm.cancel Then Exit Sub
        SQLBestandWechseln(frm.SQLBestandStichtag, frm.SQLBestandsName)
        Exit Sub
    End Sub

    Private Sub mnuSQLBestandOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSQLBestandOpen.Click
        Dim frm As frmSQLBestand
        frm = New frmSQLBestand()
        frm.init("Select", dtSysPar, hpr5Conn)
        frm.ShowDialog()
        If frm.cancel Then Exit Sub
        ' An empty name from the dialog leaves the current holdings open.
        If frm.SQLBestandsName.Length > 0 Then
            SQLBestandWechseln(frm.SQLBestandStichtag, frm.SQLBestandsName)
        End If
    End Sub

    ''' <summary>
    ''' The selection panel is usable only in select mode and the Bestand checkbox only in "import
    ''' all" mode, matching the And combination used when importing.
    ''' </summary>
    Private Sub optAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAll.CheckedChanged
        handleImpInfoDelete()
        Me.pnlImpACCSelect.Enabled = Me.optSelect.Checked
        Me.chkImpBestand.Enabled = Me.optAll.Checked
    End Sub

    ''' <summary>
    ''' Shows the delete warning only for a full import that includes the holdings while the Person
    ''' table already has rows. Without a connection it leaves the label as it is.
    ''' </summary>
    Private Sub handleImpInfoDelete()
        If hpr5Conn Is Nothing Then Exit Sub
        If chkImpBestand.Checked And optAll.Checked Then
            ' The "0" prefix lets an empty result parse as 0, and a result of "12" becomes "012",
            ' which is still 12.
            If CInt("0" & hpr5Conn.CallSQL("Select count(*) From Person", True, False)) > 0 Then
                lblImpInfoDelete.Visible = True
            Else
                lblImpInfoDelete.Visible = False
            End If
        Else
            lblImpInfoDelete.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Login and database creation depend only on glob_SQLSERVER. Opening holdings and copying data
    ''' from Access also need an open non-Access connection.
    ''' </summary>
    Private Sub mnuSQLServer_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSQLServer.DropDownOpening
        Me.mnuSQLServerLogin.Enabled = glob_SQLSERVER
        Me.mnuSQLServerDBAnlegen.Enabled = glob_SQLSERVER
        If hpr5Conn Is Nothing Then
            Me.mnuSQLBestandOpen.Enabled = False
            Me.mnuSQLDatenAusACC.Enabled = False
            Exit Sub
        End If
        If hpr5Conn.server = serverTyp.ACCESS Then
            Me.mnuSQLBestandOpen.Enabled = False
            Me.mnuSQLDatenAusACC.Enabled = False
        Else
            Me.mnuSQLBestandOpen.Enabled = glob_SQLSERVER
            Me.mnuSQLDatenAusACC.Enabled = glob_SQLSERVER
        End If
    End Sub

    Private Sub mnuSQLServerDBAnlegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSQLServerDBAnlegen.Click
        SQLcreateNewDB()
    End Sub

    Private Sub cmdRGZinsVektor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRGZinsVektor.Click
        frmZinsVektor.ShowDialog()
    End Sub

    Private Sub pnlVersorgungsLeistungen_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles gbBezuegeDynamik.Paint

    End Sub

    ''' <summary>
    ''' Maps the combo text to the stored codes I, V or N. Any other text writes nothing, but the
    ''' person data view is still rebuilt.
    ''' </summary>
    Private Sub cmbJubiAllgemein_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbJubiAllgemein.SelectedValueChanged
        Dim s As String = cmbJubiAllgemein.Text
        If s = "immer verwenden" Then
            setSysPar("JubiAllg", "I")
        ElseIf s = "als Vorgabe" Then
            setSysPar("JubiAllg", "V")
        ElseIf s = "nicht verwenden" Then
            setSysPar("JubiAllg", "N")
        End If
        aktAnsicht = ""
        buildPersonenDatenAnsicht()
    End Sub

    ''' <summary>
    ''' Starts the external export program next to the application and passes the database as
    ''' "DATA_MDB=&lt;path&gt;". The calculation basis is saved first, so its current values are in
    ''' the database before the program starts. The program is not waited for; planungsDingsStarted
    ''' only records that it was launched.
    ''' </summary>
    Private Sub mnuExportbaustein_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportbaustein.Click
        Dim process1 As Process
        Try
            If File.Exists(applicationPath & "\HPRExport.exe") Then
                saveRGToDB()
                process1 = System.Diagnostics.Process.Start(applicationPath & "\HPRExport.exe", "DATA_MDB=" & DATA_MDB)
                planungsDingsStarted = True
            Else
                MsgBox(applicationPath & "\HPRExport.exe" & " nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 16631: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub chkIsBeamterAufZeit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIsBeamterAufZeit.CheckedChanged
        handleBAZBeginn()
    End Sub

    ''' <summary>
    ''' The input field and its label are visible only while the checkbox is checked.
    ''' </summary>
    Private Sub handleBAZBeginn()
        Me.lblBAZWahl.Visible = Me.chkIsBeamterAufZeit.Checked
        Me.txtBAZWahl.Visible = Me.chkIsBeamterAufZeit.Checked
    End Sub

    Private Sub ctxMandantsuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMandantsuchen.Click
        mandantenSuchmaskeOpen()
    End Sub

    Private Sub mnuMandantPersonenInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMandantPersonenInsert.Click
        personenEinfügen()
    End Sub

    Private Sub ctxMandantVektorenBerechnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMandantVektorenBerechnen.Click
        mandantVektorenBerechnen()
    End Sub

    Private Sub mnuImportExportNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportExportNeu.Click
        Try
            ScreenWait(True, "")
            API.fetchControls()
            fillPnlImpExp()
            alllowTabControlDeselect = True
            Me.tbcRG.SelectTab(tabImportExport)
            alllowTabControlDeselect = False
            fillIESchema()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' This line sits after the Try, and the Catch only shows a message, so the wait screen is
        ' turned off on both paths.
        ScreenWait(False, "")
    End Sub

    ''' <summary>
    ''' Lists the selected clients for the bulk-change tab as "first: second" when a row has at
    ''' least two columns, otherwise just the first column. For example, columns "17" and "Nord"
    ''' give "17: Nord".
    ''' </summary>
    Private Sub EinstellungenÄndernToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EinstellungenÄndernToolStripMenuItem.Click
        Dim itm As ListViewItem
        Dim txt As String
        lsbMassenMandanten.Items.Clear()
        For Each itm In lstMandanten.SelectedItems
            txt = ""
            If itm.SubItems.Count >= 2 Then
                txt = txt & itm.SubItems(0).Text
                txt += ": " & itm.SubItems(1).Text
            Else
                txt = txt & itm.SubItems(0).Text
            End If
            lsbMassenMandanten.Items.Add(txt)
        Next
        alllowTabControlDeselect = True
        Me.tbcRG.SelectTab(tabMassenänderungen)
        alllowTabControlDeselect = False
    End Sub

    ''' <summary>
    ''' Both bulk Beihilfe checkboxes become usable only while their enabling checkbox is checked.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMassenEnableBeihilfe.CheckedChanged
        chkMassenBeihilfe.Enabled = chkMassenEnableBeihilfe.Checked
        chkMassenBeihilfePartner.Enabled = chkMassenEnableBeihilfe.Checked
    End Sub

    ''' <summary>
    ''' The client is shown again after the dialog closes, so the display matches the data the
    ''' dialog may have changed.
    ''' </summary>
    Private Sub ToolStripMenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRentenDynamisieren.Click
        Dim frm As New frmRentenDynamisierung
        frm.ShowDialog()
        mandantAnzeigen(True)
    End Sub

    ''' <summary>
    ''' Toggles the clicked group and then rebuilds the filter from every checked group. Checked A
    ''' and B give "AND Personengruppe in ('A', 'B')", and Substring drops the trailing ", ". With
    ''' nothing checked, the list is refilled without a filter.
    ''' </summary>
    Private Sub ctxPersonFiltern_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ctxPersonFiltern.DropDownItemClicked
        Dim menuItem As ToolStripMenuItem
        Dim itm As ToolStripMenuItem
        Dim chkTxt As String
        Dim str As String
        menuItem = e.ClickedItem
        menuItem.Checked = Not menuItem.Checked
        chkTxt = "AND Personengruppe in ("
        str = ""
        For Each itm In ctxPersonFiltern.DropDownItems
            If itm.Checked Then
                str = str & "'" & Replace(itm.Text, "'", "''") & "', "
            End If
        Next
        If str.Length = 0 Then
            personenFillLstVw(True, "", False, False)
        Else
            personenFillLstVw(True, chkTxt & str.Substring(0, str.Length - 2) & ")", False, False)
        End If
    End Sub

    ''' <summary>
    ''' Empties BhtAlternativ completely before fillBhtAlternativ refills it, so rows are not
    ''' duplicated.
    ''' </summary>
    Private Sub NeuAufbauenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NeuAufbauenToolStripMenuItem.Click
        hpr5Conn.CallSQL("DELETE FROM BhtAlternativ", False, False)
        fillBhtAlternativ()
    End Sub

    ''' <summary>
    ''' The button runs the same search as the context-menu entry.
    ''' </summary>
    Private Sub cmdPersonenSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPersonenSuchen.Click
        ctxPersonenSuchen_Click(sender, e)
    End Sub

    Private Sub mnuEvtenor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEvtenor.Click
        Dim frm As New frmEvtenorAnalyse
        frm.ShowDialog()
    End Sub

    Private Sub chkHinweis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMassenHinweis.CheckedChanged
        txtMassenHinweis.Enabled = chkMassenHinweis.Checked
    End Sub

    Private Sub EigeneFelderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EigeneFelderToolStripMenuItem.Click
        Dim frm As frmFelder
        frm = New frmFelder(Nothing)
        frm.ShowDialog()
    End Sub
End Class

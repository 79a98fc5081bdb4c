' Holds the form's menu, button and validation handlers for starting calculations, setting
' calculation options, importing old data, printing lists and producing reports. The calculation
' entry points (menus for Bestand, Mandant and Person, plus the info OK button) all end in
' berechnen. Those that change tab set alllowTabControlDeselect only around the programmatic
' SelectTab call. setBerechtigungRG enables, locks and presets the parameter controls from the
' chosen valuation method and the glob_ flags. The import handlers pick an .mdb file, switch to
' the conversion tab and call Konvert while glob_break, hpr5Conn, the cursor and ScreenWait are
' set and then restored. gutachtenErstellen loops over the mandant rows from the database and
' passes each one to gutachten with a progress bar.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports System.XML
Imports System.Drawing.Printing
Imports System.ComponentModel


Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region " Berechnen "

    ''' <summary>
    ''' Walks the info list: each row whose "status" subitem does not start with "OK" is counted and
    ''' turned red, other rows turn black, and the row tagged "Berechnungsdetails" is remembered so
    ''' it can be replaced. A row without a "status" subitem raises an exception, which ends the
    ''' loop in the Catch and shows a message; nothing is rethrown.
    ''' </summary>
    Private Sub addInfoBerechnungsDetails(ByVal lstInfo As ListView)
        Dim lvi As ListViewItem
        Dim lviB As ListViewItem = Nothing
        Dim subi As ListViewItem.ListViewSubItem
        ' Lists longer than this limit exit at once, so no colouring is done for them.
        Const anzmax As Integer = 2000

        Dim anzFehler As Integer = 0
        Try
            If lstInfo.Items.Count > anzmax Then
                Exit Sub
            End If
            ' The details row is not coloured. For the others the test is a prefix match, e.g. "OK
            ' (Hinweis)" stays black and "Fehler" turns red.
            For Each lvi In lstInfo.Items
                If lvi.Tag = "Berechnungsdetails" Then
                    lviB = lvi
                ElseIf lvi.SubItems("status").Text.StartsWith("OK") = False Then
                    anzFehler += 1
                    lvi.ForeColor = Color.Red
                Else
                    lvi.ForeColor = Color.Black
                End If
            Next
            ' The removal comes after the loop because changing Items while For Each enumerates it
            ' would throw.
            If Not lviB Is Nothing Then
                lviB.Remove()
            End If
            ' The new row gets the same tag the scan above uses to recognise the details row.
            lviB = New ListViewItem("")
            lviB.Tag = "Berechnungsdetails"
            subi = New ListViewItem.ListViewSubItem
        Catch ex As Exception
            MsgBox("Fehler in Zeile 172: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Copies one result row's outcome into the matching row of lstPersonen. A non-"OK" status
    ''' becomes "Fehler" with the text from buf_sd_fehler. "OK" clears the error text and copies the
    ''' status. In both cases the Datum column gets the current time. Lists over 200 rows are
    ''' skipped entirely.
    ''' </summary>
    Private Sub aktualisierePersListe(ByVal id As Long, lviR As ListViewItem)
        If lstPersonen.Items.Count > 200 Then
            Exit Sub
        End If
        Dim lvi As ListViewItem
        ' Items.Find matches the item Name (key), not the shown text, with the Long id turned into
        ' a string. Person rows must therefore carry their id as Name to be found.
        Dim lviArr = lstPersonen.Items.Find(id, False)
        ' No hit (the person is not shown) and duplicate hits both leave the list unchanged.
        If lviArr.Length <> 1 Then
            Exit Sub
        Else
            lvi = lviArr(0)
        End If

        ' This is an exact match after Trim, unlike the prefix test in addInfoBerechnungsDetails,
        ' so "OK (Hinweis)" counts as an error here.
        If lviR.SubItems("status").Text.Trim() <> "OK" Then
            'Fehler aufgetreten. Zeigen wir in der SM in Spalte Fehler
            If Not lvi.SubItems("status") Is Nothing Then
                lvi.SubItems("status").Text = "Fehler"
            End If
            If Not lvi.SubItems("Fehlertext") Is Nothing Then
                lvi.SubItems("Fehlertext").Text = buf_sd_fehler
            End If
        Else
            If Not lvi.SubItems("Fehlertext") Is Nothing Then
                lvi.SubItems("Fehlertext").Text = ""
            End If
            If Not lvi.SubItems("status") Is Nothing Then
                lvi.SubItems("status").Text = lviR.SubItems("status").Text
            End If
        End If
        If Not lvi.SubItems("Datum") Is Nothing Then
            ' Now is turned into text by implicit conversion in the current culture's date-time
            ' format.
            lvi.SubItems("Datum").Text = Now
        End If
    End Sub


    ''' <summary>
    ''' Unlike the menu entries, this button resets letzteBerechnetePerson to 0 before berechnen.
    ''' Exceptions from the calculation are shown with their stack trace and not rethrown.
    ''' </summary>
    Private Sub btnInfoOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfoOk.Click
        letzteBerechnetePerson = 0 'Wir initialisieren alles neu
        Try
            berechnen()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13665: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub


    ''' <summary>
    ''' Skipped while doNothing is set. The text is first normalised by normalize_date. Text that is
    ''' still not a date is left as it is. A date before the fixed limit is reported and cleared.
    ''' </summary>
    Private Sub txtRgBerech_STG_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRgBerech_STG.Validating
        If doNothing Then Exit Sub
        Try
            normalize_date(CType(txtRgBerech_STG, TextBox))

            If IsDate(txtRgBerech_STG.Text) = False Then
                Exit Sub
            End If

            ' Both sides go through CDate, which reads the day.month.year literal by the current
            ' culture's date order.
            If CDate(txtRgBerech_STG.Text) < CDate("16.05.1995") Then
                MsgBox("Der Berechnungsstichtag darf nicht vor dem 16.05.1995 liegen", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                ' The field is cleared rather than e.Cancel being set, so focus may leave with an
                ' empty date.
                txtRgBerech_STG.Text = ""
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 14390: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' The sender is cast straight to TextBox and trimmed. updateBeamtenVektorOnScreen runs only
    ''' once txtRechnerisch holds text.
    ''' </summary>
    Private Sub txtKuerzfaktor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtKuerzfaktor.Validating
        Dim tx As TextBox = sender
        tx.Text = Trim(tx.Text)
        If txtRechnerisch.TextLength > 0 Then
            updateBeamtenVektorOnScreen()
        End If
    End Sub

    ''' <summary>
    ''' Leaving this option triggers the same refresh, again only when txtRechnerisch is not empty.
    ''' </summary>
    Private Sub optKuerzNichtErrechnen_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles optKuerzNichtErrechnen.Validating
        If txtRechnerisch.TextLength > 0 Then
            updateBeamtenVektorOnScreen()
        End If
    End Sub

    ''' <summary>
    ''' The order matters: first the interest fields, then the general flags, then the
    ''' method-specific Select, and last the dominance options. The last step reads the cmbfbeg text
    ''' that the method branch may just have set.
    ''' </summary>
    Private Sub setBerechtigungRG()
        ' For the EStG method the four interest fields get fixed values and are locked. Under any
        ' other method they keep their current text and are editable only where the matching glob_
        ' flag allows.
        If cmbBewertungsVerfahren.Text = "EStG Teilwertverfahren" Then
            txtZinsVers.Text = "6"
            txtZinsVers.Enabled = False
            txtZinsBH.Text = "5,5"
            txtZinsBH.Enabled = False
            txtZinsATZ.Text = "5,5"
            txtZinsATZ.Enabled = False
            txtZinsJubi.Text = "5,5"
            txtZinsJubi.Enabled = False
        Else
            ' Not binds tighter than And, so the field is enabled only when both glob_NurAtz and
            ' glob_NurJubi are False. If either is True, it is disabled.
            txtZinsVers.Enabled = Not glob_NurAtz And Not glob_NurJubi
            txtZinsBH.Enabled = glob_beih
            txtZinsATZ.Enabled = glob_atz
            txtZinsJubi.Enabled = glob_Jubilaeum
        End If

        Berech_WaiEnd.Enabled = Not glob_NurAtz And Not glob_NurJubi
        chkEhemAktiveBereitsRatierlich.Enabled = Not glob_NurAtz And Not glob_NurJubi
        handleChkJubiRatierlich()
        'Darf nichts unten vor dem Binding passieren, da sonst cmbfbeg und andere Felder überschrieben werden


        cmbRgFluktESTG.Visible = False

        hideModules(tbcRGModules, tabTrends, True)

        ' A method text outside these cases leaves the method-dependent controls as the previous
        ' selection set them.
        Select Case cmbBewertungsVerfahren.Text
            Case "HGB Anwartschaftsbarwertverfahren (PUC)"
                txtRGBilmogGehaltstrend.Enabled = True
                lblRGRentenTrend.Text = "Rententrend/Rentendynamik"
                chkGehaltstrendATZ.Enabled = True
                chkGehaltsTrendJubi.Enabled = True
                chkRgGhEhAktive.Enabled = True

                ' The PUC and Anwartschaftsbarwert branches fix cmbfbeg to "Eintritt" and lock it.
                ' The EStG branch fixes "EStG". The Teilwert branch lets the user choose, enabling
                ' fbeginn only for "individuell".
                cmbfbeg.Text = "Eintritt"
                cmbfbeg.Enabled = False
                fbeginn.Enabled = False
                fbeginn.Text = ""
                txtZinsATZ.Enabled = glob_atz
                txtZinsJubi.Enabled = glob_Jubilaeum
                Panel7.Enabled = True
                chkRgmntelBeih.Enabled = glob_beih

                cmbRgBilmon.Enabled = False
                cmbMntelVersorgung.Enabled = True 'glob_kscht_AR True nicht notwendig aufgrund der Neuerung zur Kürzung im Beamtenstatus
                txtRGZinsVers2.Enabled = glob_7jahreZins
                cmdZinsKurve.Enabled = glob_zinsvektor
                lblRGZins7Jahre.Enabled = glob_7jahreZins
            Case "EStG Teilwertverfahren"
                txtRGBilmogGehaltstrend.Enabled = True
                chkGehaltstrendATZ.Enabled = True
                chkGehaltsTrendJubi.Enabled = True
                chkRgGhEhAktive.Enabled = True
                lblRGRentenTrend.Text = "Rentendynamik"
                cmbfbeg.Text = "EStG"
                cmbfbeg.Enabled = False
                fbeginn.Text = ""
                fbeginn.Enabled = False
                cmbMntelVersorgung.Enabled = True
                cmbMntelVersorgung.Text = "Keine m/n-tel Kürzung"
                chkRgmntelBeih.Checked = False
                ' The EStG fluctuation combo is moved onto cmbFluktuation's position and brought
                ' to front so it covers it. It was hidden above, so it shows only for this method.
                cmbRgFluktESTG.Visible = True
                cmbRgFluktESTG.Location = cmbFluktuation.Location
                cmbRgFluktESTG.BringToFront()
                Panel7.Enabled = False
                cmbRgBilmon.Enabled = True
                'EStG-PTW nach BMF 1993
                txtRGZinsVers2.Enabled = False
                txtRGZinsVers2.Text = ""
                cmdZinsKurve.Enabled = False
                lblRGZins7Jahre.Enabled = False
            Case "HGB Anwartschaftsbarwertverfahren", "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                txtRGBilmogGehaltstrend.Enabled = True
                chkGehaltstrendATZ.Enabled = True
                chkGehaltsTrendJubi.Enabled = True
                chkRgGhEhAktive.Enabled = True
                lblRGRentenTrend.Text = "Rententrend/Rentendynamik"
                cmbfbeg.Text = "Eintritt"
                cmbfbeg.Enabled = False
                fbeginn.Enabled = False
                cmbMntelVersorgung.Enabled = True 'glob_kscht_AR True nicht notwendig aufgrund der Neuerung durch die Kürzungsliste in den Beamtenstatus
                txtZinsATZ.Enabled = glob_atz
                txtZinsJubi.Enabled = glob_Jubilaeum
                Panel7.Enabled = True
                chkRgmntelBeih.Enabled = glob_beih
                cmbRgBilmon.Enabled = False
                txtRGZinsVers2.Enabled = glob_7jahreZins
                cmdZinsKurve.Enabled = glob_zinsvektor
                lblRGZins7Jahre.Enabled = True
            Case "HGB Teilwertverfahren", "HGB modifiziertes Teilwertverfahren nach Engbroks"
                txtRGBilmogGehaltstrend.Enabled = True
                chkGehaltstrendATZ.Enabled = True
                chkGehaltsTrendJubi.Enabled = True
                chkRgGhEhAktive.Enabled = True
                lblRGRentenTrend.Text = "Rententrend/Rentendynamik"
                cmbfbeg.Enabled = True
                If cmbfbeg.Text = "individuell" Then
                    fbeginn.Enabled = True
                Else
                    fbeginn.Enabled = False
                End If

                Panel7.Enabled = False
                ' Teilwert methods force "Keine m/n-tel Kürzung" and uncheck chkRgmntelBeih while
                ' disabling Panel7, as the EStG branch does.
                cmbMntelVersorgung.Text = "Keine m/n-tel Kürzung"
                chkRgmntelBeih.Checked = False
                chkRgmntelBeih.Enabled = glob_beih
                cmbRgBilmon.Enabled = True
                txtRGZinsVers2.Enabled = glob_7jahreZins
                cmdZinsKurve.Enabled = glob_zinsvektor
                lblRGZins7Jahre.Enabled = True
        End Select
        ' Example: the EStG method sets "EStG", so both dominance options are enabled. A Teilwert
        ' method with "individuell" falls to Case Else and disables them.
        Select Case cmbfbeg.Text
            Case "EStG"
                optDominanzAnrechnung.Enabled = True
                optDominanzEintritt.Enabled = True
            Case "Eintritt"
                optDominanzAnrechnung.Enabled = True
                optDominanzEintritt.Enabled = True
            Case Else
                optDominanzAnrechnung.Enabled = False
                optDominanzEintritt.Enabled = False
        End Select


    End Sub


    ''' <summary>
    ''' fillPnlInfo("Bestand") prepares the info tab and listenstatus records the mode before the
    ''' tab switch and berechnen. alllowTabControlDeselect is raised only for the duration of
    ''' SelectTab, as in every tab-switching handler here.
    ''' </summary>
    Private Sub mnuBestandBerechnen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBestandBerechnen.Click
        Try
            fillPnlInfo("Bestand")

            alllowTabControlDeselect = True
            listenstatus = "bestandberechnen"
            tbcRG.SelectTab(tabPageInfo)
            alllowTabControlDeselect = False
            berechnen()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13794: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Application.DoEvents lets the tab switch paint and pending messages run before the
    ''' calculation blocks the UI. Unlike the Bestand path, no info panel is filled and listenstatus
    ''' stays as it was.
    ''' </summary>
    Private Sub mnuMandantBerechnen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMandantBerechnen.Click
        Try
            alllowTabControlDeselect = True
            tbcRG.SelectTab(tabMandant)
            Application.DoEvents()
            alllowTabControlDeselect = False
            berechnen()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13802: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub


    ''' <summary>
    ''' Calculates from the current state without switching tabs.
    ''' </summary>
    Private Sub mnuPersonBerechnen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPersonBerechnen.Click
        Try
            berechnen()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13805: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

#End Region

#Region " Daten-Berechnung "

    ''' <summary>
    ''' The same rule holds for all five WertArt combos: "%" disables the related detail button, and
    ''' any other text enables it.
    ''' </summary>
    Private Sub cmbArhWertArt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbArhWertArt.SelectedIndexChanged
        If cmbArhWertArt.Text = "%" Then
            btnAltersHinterBliebenenRente.Enabled = False
        Else
            btnAltersHinterBliebenenRente.Enabled = True
        End If

    End Sub

    Private Sub cmbHrWertArt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbHrWertArt.SelectedIndexChanged
        If cmbHrWertArt.Text = "%" Then
            btnHinterbliebenenRente.Enabled = False
        Else
            btnHinterbliebenenRente.Enabled = True
        End If
    End Sub

    Private Sub cmbIrhWertArt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbIrhWertArt.SelectedIndexChanged
        If cmbIrhWertArt.Text = "%" Then
            btnInvalidenHinterbliebenenRente.Enabled = False
        Else
            btnInvalidenHinterbliebenenRente.Enabled = True
        End If
    End Sub

    Private Sub cmbIrWertArt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbIrWertArt.SelectedIndexChanged
        If cmbIrWertArt.Text = "%" Then
            btnInvalidenRente.Enabled = False
        Else
            btnInvalidenRente.Enabled = True
        End If
    End Sub

    Private Sub cmbStgWertArt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStgWertArt.SelectedIndexChanged
        If cmbStgWertArt.Text = "%" Then
            btnSterbeGeld.Enabled = False
        Else
            btnSterbeGeld.Enabled = True
        End If
    End Sub

#End Region

    Private Sub mnuProgrammBeenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProgrammBeenden.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' mdsPersonen is passed to the contact form's init before it is shown modally.
    ''' </summary>
    Private Sub mnuHilfeSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHilfeSupport.Click
        Dim frmInfo As New frmKontakt
        frmInfo.init(mdsPersonen)
        frmInfo.ShowDialog()
    End Sub
    Private Sub mnuInfo_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmHI As New FrmHprInfo
        frmHI.Text = "Info über HPR Pensionsrückstellung"
        frmHI.ShowDialog()
    End Sub
    ''' <summary>
    ''' ScreenWait(False) sits after the Try, so it runs on both paths; the Catch only shows the
    ''' message.
    ''' </summary>
    Private Sub mnuOptionen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOptionen.Click
        Try
            ScreenWait(True, "")
            fillPnlOptionen()
            alllowTabControlDeselect = True
            tbcRG.SelectTab(tabOptionen)
            alllowTabControlDeselect = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ScreenWait(False, "")
    End Sub

    ''' <summary>
    ''' The import/export panel is filled and shown before ImpExp.fillIESchema runs.
    ''' </summary>
    Private Sub mnuUniversalschnittstelleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUniversalschnittstelleToolStripMenuItem.Click
        Try

            ScreenWait(True, "")
            fillPnlImpExp()
            alllowTabControlDeselect = True
            tbcRG.SelectTab(TabPageImpExp)
            alllowTabControlDeselect = False
            ImpExp.fillIESchema()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ScreenWait(False, "")
    End Sub

    ''' <summary>
    ''' BSS.fetchControls runs before BSS.fillPnlBSS, then the interface tab is selected.
    ''' </summary>
    Private Sub mnuBSS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBSS.Click
        Try

            ScreenWait(True, "")
            BSS.fetchControls()
            BSS.fillPnlBSS()
            alllowTabControlDeselect = True
            tbcRG.SelectTab(TabPageBeamtenSchnittstelle)
            alllowTabControlDeselect = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ScreenWait(False, "")
    End Sub

    ''' <summary>
    ''' Picks an .mdb file and clears the remembered last mandant and person settings and
    ''' mdsPersonen. It then shows the conversion tab, runs Konvert.importV4toV5, reports the
    ''' returned status, releases hpr5Conn and rebuilds the start screen. The Finally restores the
    ''' wait screen, glob_break and the cursor on every path.
    ''' </summary>
    Private Sub mnuDatenAusHPR4Importieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDatenAusHPR4Importieren.Click
        Dim ofd As New OpenFileDialog
        ofd.Title = "Import Bestand HPR4"
        ofd.Filter = " (*.mdb)|*.mdb"
        ofd.CheckFileExists = True
        ofd.Multiselect = False
        ofd.FileName = "data1.mdb"

        ' Cancelling here happens before any setting or data is reset, so nothing changes.
        If ofd.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        ' From here on, the settings and mdsPersonen stay cleared even if the import fails or
        ' returns "KeineAktion".
        My.Settings.LetzteMandanten = ""
        My.Settings.LetztePersonen = ""
        ScreenWait(True, "")
        mdsPersonen = Nothing


        alllowTabControlDeselect = True
        fillPnlInfo("lstviewPersonen")

        tbcRG.SelectTab(tabPageKonvert)
        alllowTabControlDeselect = False
        btnKonvertAbbrechen.Enabled = True
        Dim s As String
        Try
            ' glob_break is False for the import and set back to True by the Finally on every exit
            ' path.
            glob_break = False

            s = Konvert.importV4toV5(ofd.FileName)
            Application.DoEvents()
            ' "KeineAktion" leaves at once: the Finally still runs, but buildStartScreen is
            ' skipped. "Fehler", "OK" and "Abbruch" each show a message and continue. Any other
            ' string shows nothing and continues.
            If s = "KeineAktion" Then
                glob_break = True
                Exit Sub
            ElseIf s = "Fehler" Then
                show_msg("Import fehlgeschlagen.", Nothing, True, MsgBoxStyle.Exclamation)
            End If
            If s = "OK" Then show_msg("Import erfolgreich durchgeführt.", MsgBoxStyle.Information)
            If s = "Abbruch" Then show_msg("Import wurde vom Benutzer abgebrochen.", MsgBoxStyle.Information)

            ' The connection is closed and set to Nothing before buildStartScreen, so the start
            ' screen is built without the old connection object.
            If Not hpr5Conn Is Nothing Then
                If Not hpr5Conn.isClosed Then
                    hpr5Conn.CloseConn()
                End If
                hpr5Conn = Nothing
            End If

            buildStartScreen()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 14960: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Exit Sub
        Finally
            ' Closes the connection only if it is still open, which covers exceptions thrown
            ' before the close above.
            If Not hpr5Conn Is Nothing AndAlso Not hpr5Conn.isClosed Then
                hpr5Conn.CloseConn()
            End If
            ScreenWait(False, "")
            glob_break = True
            btnKonvertAbbrechen.Enabled = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' Accepts only a file named DATA2.MDB, in any case. Dir returns just the file name, so
    ''' "C:\alt\Data2.mdb" passes and "data2_kopie.mdb" is refused before any state changes.
    ''' </summary>
    Private Sub mnuRichtTafelnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRichtTafelnImport.Click
        Dim ofd As New OpenFileDialog
        ofd.Title = "Import Individuelle Richttafeln"
        ofd.Filter = " (*.mdb)|*.mdb"
        ofd.CheckFileExists = True
        ofd.Multiselect = False
        ofd.FileName = "data2.mdb"

        If ofd.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        If Dir(ofd.FileName).ToUpper <> "DATA2.MDB" Then
            show_msg("Bitte wählen Sie eine Data2.mdb der Version HPR 4 aus.", Nothing, True, MsgBoxStyle.Exclamation)

            Exit Sub
        End If


        Me.Cursor = Cursors.WaitCursor


        alllowTabControlDeselect = True
        fillPnlInfo("lstviewPersonen")

        tbcRG.SelectTab(tabPageKonvert)
        alllowTabControlDeselect = False
        ' The Catch only shows the message, so the cleanup below runs whether or not the import
        ' throws.
        Try
            ScreenWait(True, "")

            btnInfoAbbrechen.Enabled = True
            glob_break = False
            Konvert.importV4Richttafeln(ofd.FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try

        ScreenWait(False, "")
        glob_break = True
        btnInfoAbbrechen.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

#Region " Persondaten-Toolstrip und Ctx "

    ''' <summary>
    ''' Switches to the person tab first, then fills the person and custom-field panels with the id
    ''' -1. The context-menu entry below does the same.
    ''' </summary>
    Private Sub mnuPersonNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPersonNeu.Click
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPersonenDaten)
        alllowTabControlDeselect = False
        fillPnlPerson(-1)
        fillPnlEigeneFelder(-1)
    End Sub

    ''' <summary>
    ''' The menu entry and the context entry both call personKopieren.
    ''' </summary>
    Private Sub mnuPersonNeuKopie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPersonNeuKopie.Click
        personKopieren()
    End Sub

    Private Sub ctxPersonNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxPersonNeu.Click
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPersonenDaten)
        alllowTabControlDeselect = False
        fillPnlPerson(-1)
        fillPnlEigeneFelder(-1)
    End Sub

    Private Sub ctxPersonNeuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxPersonNeuCopy.Click
        personKopieren()
    End Sub

    Private Sub mnuPersonDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPersonDrucken.Click
        listenDruck("Person")
    End Sub

#End Region


    ''' <summary>
    ''' On the person data tab the user is first asked through askPersonSavingOrCancel. Only Cancel
    ''' stops printing; any other answer goes on to listenDruck.
    ''' </summary>
    Private Sub mnuMandantDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMandantDrucken.Click
        If tbcRG.SelectedTab.Name = tabPersonenDaten.Name Then
            Dim res = askPersonSavingOrCancel()
            If res = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        listenDruck("Mandant")
    End Sub

    Private Sub mnuBestandDruckenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBestandDrucken.Click
        If tbcRG.SelectedTab.Name = tabPersonenDaten.Name Then
            Dim res = askPersonSavingOrCancel()
            If res = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        listenDruck("Bestand")

    End Sub


    ''' <summary>
    ''' Produces the report for every mandant row with a textnr in the database. The preconditions
    ''' come first: the list is not empty, the electronic-file parameters exist when option_eakte is
    ''' set, and a printer is known. Next comes the optional content dialog. Then each row goes to
    ''' gutachten.archiviereEakteUndDrucke with the printer, content text, nichtDrucken, the current
    ''' time and the duplex flag.
    ''' </summary>
    Private Sub gutachtenErstellen(ByVal nichtDrucken As Boolean, ByVal gutaDuplex As Boolean)

        Dim drM As DataRow
        Dim drucker As String
        Dim dtM As DataTable
        Dim frm As frmInhalt
        Dim zz As Integer
        Dim i As Boolean
        Dim inhaltOk As Boolean
        Dim inhaltEakte As String = ""
        ' Only the on-screen list's emptiness is checked here; the rows actually processed come
        ' from the query below.
        If lstMandanten.Items.Count = 0 Then Exit Sub

        Try
            ScreenWait(True, "")
            ' ScreenWait(True) already ran, and the early Exit Sub calls below still pass through
            ' the Finally that resets it.
            If option_eakte Then
                Eakte.loadEakteParams()
                If Eakte.archiveWurzel.Length = 0 Then
                    show_msg("Bevor Sie die el.Akte nutzen können müßen Sie die Parameter eingeben. Diese finden Sie im Menü 'System' -> 'Parameter el. Akte'", Nothing, True, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If

            ' The printer comes from the system parameter "GutaDrucker". If it is empty, the
            ' default printer name is taken from a new PrintDialog's settings without showing the
            ' dialog.
            drucker = sysparFNC.getSysPar("GutaDrucker", "")
            If drucker.Length = 0 Then
                Dim ppd As New PrintDialog
                drucker = ppd.PrinterSettings.PrinterName
            End If
            If drucker.Length = 0 Then
                show_msg("Bitte wählen Sie im Menü unter 'Programm' -> 'Optionen' einen Drucker aus.", Nothing, True, MsgBoxStyle.Exclamation)

                Exit Sub
            End If

            ' With option_eakte, the default description from Eakte is fetched, then replaced by
            ' the frmInhalt text. The dialog's ok flag decides whether to go on.
            If option_eakte Then
                inhaltEakte = Eakte.getBeschreibung("Gutachten", "Gutachten")
                i = True
                If i Then
                    frm = New frmInhalt
                    frm.ShowDialog()
                    inhaltEakte = frm.txtInhaltEAkte.Text
                    inhaltOk = frm.ok
                Else
                    inhaltOk = True
                End If
            Else
                inhaltOk = True
            End If

            If inhaltOk = False Then Exit Sub

            Try
                StatusStripInfo.Text = "Gutachtenerstellung ..."
                zz = lstMandanten.Columns("mitglied").Index

                Dim sbda As String
                ' A SQLBestand above -1 limits the rows to that Bestand, appended as a number.
                ' Otherwise all Bestände with a textnr are used.
                If SQLBestand > -1 Then
                    ' Sorting by length first gives numeric order for digit strings: "9" comes
                    ' before "10", where plain text order would put "10" first.
                    sbda = "select * from mandant where SQLBESTAND=" & SQLBestand & " AND not(textnr is null) order by len(mitglied),mitglied"
                Else
                    sbda = "select * from mandant WHERE not(textnr is null) order by len(mitglied),mitglied"
                End If

                Dim mds As clsMultiDS = New clsMultiDS(sbda, "Mandant", hpr5Conn, False, Nothing, False)
                Dim mitgliedArch As String

                dtM = mds.get_DataTable("Mandant")
                ' The maximum equals the row count, and irow is raised once per row, so the bar
                ' ends exactly full.
                ToolStripProgressBar1.Maximum = dtM.Rows.Count
                ToolStripProgressBar1.Minimum = 0
                ToolStripProgressBar1.Value = 0
                ToolStripProgressBar1.Visible = True

                Dim idmandant As Long
                Dim irow As Integer
                For Each drM In dtM.Rows
                    idmandant = drM("id")
                    mitgliedArch = drM("Mitglied")

                    ' Now is evaluated per mandant, so each call gets its own timestamp.
                    gutachten.archiviereEakteUndDrucke(idmandant, mitgliedArch, drucker, inhaltEakte, nichtDrucken, Now, gutaDuplex)

                    irow += 1
                    ToolStripProgressBar1.Value = irow
                    ' DoEvents lets the progress bar and status text repaint during the loop.
                    Application.DoEvents()
                Next

                StatusStripInfo.Text = "Gutachtenerstellung abgeschlossen"
            Catch ex As Exception
                MsgBox("Fehler in Zeile 13924: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13927: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            ScreenWait(False, "")

            ToolStripProgressBar1.Visible = False
        End Try

    End Sub


End Class

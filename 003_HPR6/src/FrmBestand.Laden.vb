' Builds the main inventory form at startup and then hands further work to the bwInitialize
' background worker. The Load handler wires validators to the extension tabs, upgrades user
' settings, infers the process bitness and reads licence properties. It then uses the command line
' to choose between an interactive start and a remote start that begins with "BERECHNE". An
' interactive start restores the saved window geometry behind a temporary info window, while a
' remote start may close the form at once through remoteNew. The helpers below build the window
' title from the AUTOVersion system parameter and the API user, choose whether the transfer menu
' is shown, and show or hide the debug controls.
Imports System.IO.Compression

Imports System.Threading.Thread
Imports System.Threading


Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Private WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Private WithEvents lblMandantId As Label
    Private WithEvents txt_mp_MandantId As TextBox
    Private WithEvents lblPersonId As Label
    Private WithEvents txtPersonMID As TextBox
    Private WithEvents lblPersonMID As Label
    Private WithEvents pnlDebug As Panel
    Private WithEvents txtBemerkungen As TextBox
    Private WithEvents txtKuerzfaktor As TextBox
    Private WithEvents optKuerzNichtErrechnen As RadioButton
    Private WithEvents grdJubi As DataGridView
    Private WithEvents chkBeihilfePBetrag As CheckBox
    Private WithEvents chkBeihilfeVBetrag As CheckBox
    Private WithEvents chkATZ As CheckBox
    Private WithEvents txtBeteiligungsfaktor As TextBox
    Private WithEvents txtGebDatPartner As TextBox
    Private WithEvents txtRenteBis As TextBox
    Private WithEvents txtArRenDynProz As TextBox
    Private WithEvents txtAnrSVProzent As TextBox
    Private WithEvents txtAnrSVJahre As TextBox
    Private WithEvents txtPersonZinsFuss As TextBox
    Private WithEvents txtRenteAb As TextBox
    Private WithEvents txtAnzZahlungen As TextBox
    Private WithEvents txtHrWertBeamte As TextBox
    Private WithEvents cmbFinanzierungsBeginn As ComboBox
    Private WithEvents cmdZusageEntw As Button
    Private WithEvents chkAbwStg As CheckBox
    Private WithEvents chkAbwHBL As CheckBox

    ''' <summary>
    ''' Startup runs in a fixed order, and later steps depend on earlier ones. The remote simulation
    ''' flags are set before PrConst.init runs, and tab positions are recorded before
    ''' toggleDebugMode can remove the debug tab.
    ''' </summary>
    Private Sub FrmBestand_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' initCounter holds the last startup step reached, and the outermost handler prints it.
        ' Only exceptions outside the nested Try blocks reach that handler, so a failure while
        ' creating or showing the info window reports 5 or 6.
        Dim initCounter As Int32
        Dim f As FrmHprInfo
        f = Nothing
        ' The three list views share this one list, so image index 0 means down, 1 means up and 2
        ' means empty in each of them.
        Dim ImageBerechnungListe As New ImageList
        ImageBerechnungListe.Images.Add(My.Resources.lv_down)
        ImageBerechnungListe.Images.Add(My.Resources.lv_up)
        ImageBerechnungListe.Images.Add(My.Resources.lv_empty)

        Me.tbcErweiterungen.DrawMode = TabDrawMode.OwnerDrawFixed
        Me.lstMandanten.SmallImageList = ImageBerechnungListe
        Me.lstPersonen.SmallImageList = ImageBerechnungListe
        Me.grdEakte.SmallImageList = ImageBerechnungListe

        ' All validator registrations and the help path change share one Try. An exception in an
        ' early registration skips the ones after it, shows the full exception text, and lets
        ' startup continue.
        Try
            ValidatorModule.addTabHinweisAction(Me.txtBemerkungen, Me.tabHinweis)
            ValidatorModule.addTabTeilzeitAction(Me.txtKuerzfaktor, optKuerzNichtErrechnen, grdKuerzungsFaktor, tabTeilzeit)
            ValidatorModule.addTabJubilaeumAction(Me.grdJubi, Me.txtJubiStart, tabJubilaeum)
            ValidatorModule.addTabBeihilfeAction(Me.chkBeihilfeVBetrag, Me.chkBeihilfePBetrag, Me.tabBeihilfePerson)
            ValidatorModule.addTabAbweichungenAction(Me.txtPersonZinsFuss, Me.txtAnzZahlungen, Me.txtRenteAb, Me.txtArRenDynProz, Me.txtRenteBis, Me.cmbFinanzierungsBeginn, Me.txtGebDatPartner, Me.txtHrWertBeamte, Me.txtAnrSVJahre, Me.txtAnrSVProzent, Me.txtBeteiligungsfaktor, Me.tabAbweichungen)
            ValidatorModule.addTabATZAction(Me.chkATZ, Me.tabATZ)
            ValidatorModule.addTabAbwHbl(Me.chkAbwHBL, Me.chkAbwStg, Me.tabAbwZusagen)
            General.changeCHMPath(HelpProvider1)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

        Try
            ' Each tab page name is mapped to its design-time position. This runs before
            ' toggleDebugMode, so the positions still count tabDebug even when that tab is removed
            ' later.
            For initCounter = 0 To tbcErweiterungen.TabPages.Count - 1
                tbcErweiterungenIndex.Add(tbcErweiterungen.TabPages(initCounter).Name, initCounter)
            Next
        Catch ex As Exception
            MsgBox("Fehler beim Füllen des Tab-Index.")
        End Try

        initCounter = 0

        Try
            initCounter = 1
            ' Upgrade brings user settings over from an earlier version's user.config, and the
            ' flag limits this to runs where it is still False. Any failure here is ignored.
            If My.Settings.SettingsUpgraded = False Then
                My.Settings.Upgrade()
                My.Settings.SettingsUpgraded = True
            End If
            initCounter = 2
        Catch ex As Exception
        End Try


        Try

            toggleDebugMode()

            initCounter = 3

            ' The Jet 4.0 OLE DB provider exists only as a 32-bit component. A successful creation
            ' therefore means a 32-bit process, and any failure is taken to mean 64-bit. The
            ' created object is not used again.
            Try
                Dim obj = CreateObject("Microsoft.Jet.Oledb.4.0")
                is64Bit = False
            Catch ex As Exception
                is64Bit = True
            End Try

            Dim tmpLicence As String
            tmpLicence = General.licenceString


            initCounter = 4
            ' A failure while reading the licence properties ends the whole process with End
            ' straight after the message.
            Try
                StartModul.readLicenceProperties(tmpLicence)
            Catch ex As Exception
                MsgBox("Fehler in Zeile 437: " & ex.Message, vbOKOnly + MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End
            End Try


            If PrConst.LANNERENVersion Then
                Me.lblDebug.Visible = True
                Me.lblDebug.Text = "LANNEREN"
            End If

            ' The prefix check ignores case, but the later fields are compared case-sensitively.
            ' For "berechne|x|Simulation|Erw", both simulation flags become True. For
            ' "BERECHNE|x|simulation", the start is remote but neither flag is touched. The
            ' extended flag is reset to False only once the third field equals "Simulation".
            If Command.ToUpper().StartsWith("BERECHNE") Then
                isRemote = True
                Try
                    If Command.Split("|").Length > 2 Then
                        If Command.Split("|")(2) = "Simulation" Then
                            PrConst.isSimulationBWTabErweitern = False
                            If Command.Split("|").Length > 3 Then
                                If Command.Split("|")(3) = "Erw" Then
                                    PrConst.isSimulationBWTabErweitern = True
                                End If
                            End If
                            PrConst.isSimulationBWTab = True
                        End If
                    End If
                Catch ex As Exception

                End Try
            Else
                isRemote = False
            End If

            If isRemote = False Then
                initCounter = 5
                f = New FrmHprInfo
                initCounter = 6
                ' A demo licence shows the info with its close button and leaves it open (on this
                ' thread: Mono's X11 driver hangs with a second UI thread). Otherwise the info window f is
                ' shown without a cancel button and is closed again further down.
                If isDemoLizenz Then
                    frmBestandFunc.showHPRInfo()
                Else
                    f.btnAbbrechen.Visible = False
                    f.Show()
                End If
                initCounter = 7
                ' DoEvents lets the info window paint before the rest of the startup keeps the UI
                ' thread busy.
                System.Windows.Forms.Application.DoEvents()

                Try
                    ' A failure here only shows a message, and startup continues with
                    ' hpr6ApplicationPath left unchanged.
                    hpr6ApplicationPath = applicationPath
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 346: " & ex.Message + vbNewLine + ex.StackTrace, vbOKOnly + vbExclamation, "HPR Pensionsrückstellung")
                End Try

            End If

            initCounter = 8

            Try
                If isRemote = False Then
                    Try
                        ' Saved geometry is checked against the primary screen. Top must lie
                        ' between -10 and the screen bottom, and Left between -100 and the right
                        ' edge. A height above the bottom is clamped to it, for example 1200
                        ' becomes 1080 on a 1080-pixel screen. A height of 100 or less falls back
                        ' to 799. An exception here skips the height step, because it shares this
                        ' Try.
                        If My.Settings.frmBestandTop > -10 And My.Settings.frmBestandTop < My.Computer.Screen.Bounds.Bottom Then
                            Me.Top = My.Settings.frmBestandTop
                        End If
                        If My.Settings.frmBestandLeft > -100 And My.Settings.frmBestandLeft < My.Computer.Screen.Bounds.Right Then
                            Me.Left = My.Settings.frmBestandLeft
                        End If
                        If My.Settings.frmBestandHeight > 100 And My.Settings.frmBestandHeight < My.Computer.Screen.Bounds.Bottom Then
                            Me.Height = My.Settings.frmBestandHeight
                        ElseIf My.Settings.frmBestandHeight >= My.Computer.Screen.Bounds.Bottom Then
                            Me.Height = My.Computer.Screen.Bounds.Bottom
                        Else
                            Me.Height = 799
                        End If

                    Catch ex As Exception
                    End Try
                    Try
                        ' Width has its own Try and follows the same rule as height. A stored
                        ' width of 0 falls back to 1164, and a width wider than the screen is
                        ' clamped to the right edge.
                        If My.Settings.frmBestandWidth > 100 And My.Settings.frmBestandWidth < My.Computer.Screen.Bounds.Right Then
                            Me.Width = My.Settings.frmBestandWidth
                        ElseIf My.Settings.frmBestandWidth >= My.Computer.Screen.Bounds.Right Then
                            Me.Width = My.Computer.Screen.Bounds.Right
                        Else
                            Me.Width = 1164
                        End If
                    Catch ex As Exception
                    End Try
                End If

                initCounter = 9

                ' PrConst.init runs in both modes, after any simulation flags from the command
                ' line have been set.
                PrConst.init()

                initCounter = 10

                If isRemote = False Then
                    setDatabasesPath(Command())
                    ' txtEndeAmtszeit is moved onto the exact position of txtDatumAbgang, so the
                    ' two boxes overlap.
                    txtEndeAmtszeit.Left = txtDatumAbgang.Left
                    txtEndeAmtszeit.Top = txtDatumAbgang.Top

                    Try
                        setzeFarben(Me)
                    Catch ex As Exception

                    End Try

                Else
                    ' When remoteNew returns True, the form closes with glob_break set. Exit Sub
                    ' then skips the rest of Load, including bwInitialize and the licence check.
                    If remoteNew(Command()) Then
                        Try
                            glob_break = True
                            Me.Close()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                        Exit Sub
                    End If


                End If

                buildStartScreen()

                ' getUser adds its own " - " separator, and getVariante adds no spacing, so an
                ' empty variant leaves the title as release followed directly by the user.
                Me.Text = Me.Text & " " & PrAllg.getRelease() & " " & getVariante() & getUser()


                System.Windows.Forms.Application.DoEvents()

                ' 2 matches FormWindowState.Maximized. Any other stored value keeps the window
                ' state that was set before.
                Select Case My.Settings.windowState
                    Case 2
                        Me.WindowState = FormWindowState.Maximized
                    Case Else

                End Select

            Catch ex As Exception
                ' Any failure while restoring geometry, initialising or building the start screen
                ' ends the process after this message.
                MsgBox("Fehler in Zeile 286a: " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & If(ex.InnerException Is Nothing, "", ex.InnerException.Message), vbOKOnly + vbCritical, "HPR Pensionsrückstellung")
                End
            End Try

            initCounter = 11

            ' With a demo licence, the info window was opened by showHPRInfo and stays open. Only
            ' the window shown in the other branch is closed here.
            If isDemoLizenz = False Then
                Try
                    If Not f Is Nothing Then
                        f.Close()
                    End If
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            MsgBox("Fehler beim Programmstart: " & initCounter & " " & ex.Message & vbNewLine & ex.StackTrace, vbOKOnly + vbCritical, "HPR Pensionsrückstellung")
            End
        End Try

        Try
            ' An update-check failure shows the full exception but does not stop startup.
            checkForUpdate()
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

        Try
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

        Try
            ' The empty first entry lets the combo start with no version type chosen.
            ' Beamtenversorgung is offered only when glob_beamt is set, which keeps the combo and
            ' both filter lists consistent.
            With cmbMandantVersorgungsart.Items
                .Add("")
                If glob_beamt Then
                    .Add("Beamtenversorgung")
                End If
                .Add("Dynamik")
                .Add("Kapitalzusage")
            End With
            Me.cmbMandantVersorgungsart.SelectedItem = ""

            With chkLBFilterVersorgungsart.Items
                If glob_beamt Then
                    .Add("Beamtenversorgung", True)
                End If
                .Add("Dynamik", True)
                .Add("Kapitalzusage", True)
            End With

            With chklbIEVersorgungsart.Items
                If glob_beamt Then
                    .Add("Beamtenversorgung", True)
                End If
                .Add("Dynamik", True)
                .Add("Kapitalzusage", True)
            End With

            ' Both person-group lists receive the same eight entries in the same order, all
            ' checked, so by default nothing is filtered out.
            With chkLBFilterPersonengruppe.Items
                .Add("Aktive(r)", True)
                .Add("ehem. Aktive(r)", True)
                .Add("Rentner(in)", True)
                .Add("Versorgungsempfänger", True)
                .Add("Waise", True)
                .Add("Waise (lebensl. Zahlung)", True)
                .Add("Witwe(r)", True)
                .Add("Invalide", True)
            End With

            With chklbIEGruppen.Items
                .Add("Aktive(r)", True)
                .Add("ehem. Aktive(r)", True)
                .Add("Rentner(in)", True)
                .Add("Versorgungsempfänger", True)
                .Add("Waise", True)
                .Add("Waise (lebensl. Zahlung)", True)
                .Add("Witwe(r)", True)
                .Add("Invalide", True)
            End With

            FillComboBoxArt(Me.cmbRG45Dienstjahre)

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

        Try
            ' A resize failure at this point is ignored, and layout continues with the calls
            ' below.
            do_grpErgebnis_Resize()
        Catch ex As Exception
        End Try


        initHelp(Me.HelpProvider1)

        Call resizeVektorToFillRow()
        Call resizeATZBildschirm()
        Call rebuild_flowpanel()
        Call resizeGroupboxes()
        Me.Cursor = Cursors.Default
        ' The background initialisation starts only after the layout and filter lists have been
        ' prepared on the UI thread.
        Call bwInitialize.RunWorkerAsync()


        ' On a terminal server, the session is registered before the license count is validated.
        ' Too few licences closes the form even though the background worker has already started.
        If isTerminalServer() Then
            addSession()
            lblUsers.Text = "aktive Benutzer: " & getActiveUsers()
            If validateLicense() Then

            Else
                MsgBox("Sie haben nicht genügend Lizenzen!")
                Me.Close()
            End If
        End If
        Call hideVariante()

    End Sub

    ''' <summary>
    ''' Only the two known AUTOVersion values are returned. An empty, unknown or differently cased
    ''' value gives "". The parameter may be read up to three times.
    ''' </summary>
    Private Function getVariante() As String

        If sysparFNC.getSysPar("AUTOVersion", "") = "" Then
            Return ""
        ElseIf sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung" Then
            Return "Berechnungs-Automatisierung"
        ElseIf sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client" Then
            Return "Erfassungs-Client"
        End If
        Return ""
    End Function


    ''' <summary>
    ''' The user suffix is looked up only for the automation or capture-client variant, and only
    ''' when url_to_api is not blank after trimming. The untrimmed value is passed to UserApi. A
    ''' missing user or any exception yields "", so the title never fails because of this.
    ''' </summary>
    Private Function getUser() As String

        Try
            If isBerechnungsAutomatisierung() Or isErfassungsClient() Then
                Dim url_to_api As String = sysparFNC.getSysPar("url_to_api", "").Trim
                If url_to_api <> "" Then
                    Dim apiUser As New UserApi(sysparFNC.getSysPar("url_to_api", ""))
                    Dim hprUser As UserApi.User = apiUser.getUser(Nothing, Nothing, "")

                    If Not hprUser Is Nothing Then
                        Return " - " & hprUser.username
                    End If

                End If

            End If
        Catch ex As Exception
            Return ""
        End Try

        Return ""

    End Function

    Private Sub hideVariante()
        ' The transfer menu is shown when exactly one variant flag is set. When both are set, it
        ' is shown only if AUTOVersion names a variant. When neither is set, it stays hidden.
        If glob_ErfassungsClient And glob_BerechnungsAutomatisierung Then
            'Wenn beide auf True stehen, dann darf nur eines davon verfügbar sein (Zur Sicherheit)
            If sysparFNC.getSysPar("AUTOVersion", "") <> "" Then
                menUebertragung.Visible = True
            Else
                menUebertragung.Visible = False
            End If
        ElseIf glob_ErfassungsClient Or glob_BerechnungsAutomatisierung Then
            menUebertragung.Visible = True
        Else
            menUebertragung.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Debug mode is honoured only in the development environment. Otherwise isDebugMode is cleared
    ''' and the method calls itself once, which then takes the hiding branch, so the recursion
    ''' cannot loop.
    ''' </summary>
    Private Sub toggleDebugMode()

        ' On Error Resume Next means that a failure on one control does not stop the remaining
        ' controls from being shown or hidden.
        On Error Resume Next

        If Not isDebugMode Then
            lblPersonMID.Visible = False
            lblPersonId.Visible = False
            txtPersonId.Visible = False
            txtPersonMID.Visible = False
            txt_mp_MandantId.Visible = False
            lblMandantId.Visible = False
            cmdSupport.Visible = False
            cmdZusageEntw.Visible = False
            pnlDebug.Visible = False

            If tbcErweiterungen.TabPages.Contains(tabDebug) Then
                tbcErweiterungen.TabPages.Remove(tabDebug)
            End If
            cmdReportsVersioning.Visible = False
            PAToolStripMenuItem.Visible = False

            Me.Text = Me.Text.Replace("  --DEBUG--", "")
        Else
            If isEntwUmgebung Then
                PAToolStripMenuItem.Visible = True
                cmdZusageEntw.Visible = True
                cmdSupport.Visible = True
                lblPersonMID.Visible = True
                lblPersonId.Visible = True
                txtPersonId.Visible = True
                txtPersonMID.Visible = True
                txt_mp_MandantId.Visible = True
                lblMandantId.Visible = True
                pnlDebug.Visible = True

                If Not tbcErweiterungen.TabPages.Contains(tabDebug) Then
                    ' tabDebug is inserted at the end and only if it is missing, so repeated calls
                    ' never add it twice.
                    tbcErweiterungen.TabPages.Insert(tbcErweiterungen.TabPages.Count, tabDebug)
                End If
                cmdReportsVersioning.Visible = True

                Me.Text = Me.Text & "  --DEBUG--"
            Else
                isDebugMode = False
                toggleDebugMode()
            End If
        End If
    End Sub

End Class

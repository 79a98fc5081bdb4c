' Runs the main form's startup, its keyboard shortcuts and its shutdown. On load, the form reads
' its saved size, position and window state from My.Settings, and decides from the command line
' whether it runs remotely (a command beginning with BERECHNE). On closing, it writes that size,
' position and state back. FormClosing refuses to close while glob_break is False; in interactive
' mode it then asks through lookForDirtyPanelOrCancel whether changes on the selected tab should
' be saved, and closes modules and connections. In remote mode Load may set glob_break and close
' the form at once, so FormClosing skips the interactive steps. The shared flags isRemote and
' isDebugMode steer both paths, and toggleDebugMode is called from Load and from the Ctrl+D
' shortcut.
Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region "Felder"

#Region "tabPersonsliste"
#End Region

#End Region

#Region "Methoden"
    ''' <summary>
    ''' Abfrage, ob Eingabefelder geändert sind und speichern wollen
    ''' </summary>
    ''' <returns>True wenn abgebrochen werden soll</returns>
    ''' <remarks></remarks>
    Private Function lookForDirtyPanelOrCancel() As Boolean
        ' The default is Yes, so closing goes ahead when the user has no save permission, when
        ' nothing changed, when the EAkte tab is selected, or when no tab is selected.
        Dim result = MsgBoxResult.Yes
        ' The outer Try catches failures outside the tab checks, for example while clearing the
        ' caches; it shows a message and falls through to Return False, so the form still closes.
        Try
            ' Without save permission no tab is inspected and no question is asked.
            If berechtigungSpeichern = False Then
                result = MsgBoxResult.Yes
            Else

                ' If no tab is selected, SelectedTab.Name throws here; the Catch below then sees
                ' SelectedTab as Nothing and leaves result at Yes.
                Try
                    ' Only the selected tab is checked, so changes on other tabs are not asked
                    ' about.
                    Select Case Me.tbcRG.SelectedTab.Name

                        ' Optionen
                        Case Me.tabOptionen.Name
                            ' The non-short-circuit Or evaluates isDatenCacheChanged for every
                            ' options panel before the question is shown.
                            If (isDatenCacheChanged(pnlOptionenAnsicht) Or isDatenCacheChanged(pnlOptionenDrucken) Or isDatenCacheChanged(pnlOptionenFarben) _
                            Or isDatenCacheChanged(pnlOptionenBeschrZusatzinfo) Or isDatenCacheChanged(pnlOptionenEMailAdresse) _
                            Or isDatenCacheChanged(pnlOptionenGutachten) Or isDatenCacheChanged(pnlAnsichtErgebnis) _
                            Or isDatenCacheChanged(pnlOptionEakte)) Then
                                ' Yes saves, No discards the changes and closing goes ahead, and
                                ' Cancel keeps the form open.
                                result = MsgBox("Wollen Sie die Änderungen an den Optionen speichern?",
                                          MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton1, "HPR Pensionsrückstellung")
                                If result = MsgBoxResult.Yes Then
                                    ' A failed save turns the answer into Cancel, so the form
                                    ' stays open rather than losing the changes.
                                    If Not save() Then
                                        result = MsgBoxResult.Cancel
                                    End If
                                End If
                            End If

                            ' Mandant
                        Case Me.tabMandant.Name
                            ' The helper's return value replaces result; only a Cancel value stops
                            ' the closing.
                            result = askMandantSavingOrCancel()

                            ' PersonenDaten
                        Case Me.tabPersonenDaten.Name
                            result = askPersonSavingOrCancel()

                            ' Rechengrundlagen
                        Case Me.tabRechenGrundLage.Name
                            ' The same ask, save and cancel-on-failure pattern as the options tab,
                            ' applied to the single panel pnlRG.
                            If isDatenCacheChanged(pnlRG) Then
                                result = MsgBox("Wollen Sie die Änderungen an den Rechengrundlagen speichern?",
                                          MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton1, "HPR Pensionsrückstellung")
                                If result = MsgBoxResult.Yes Then
                                    If Not save() Then
                                        result = MsgBoxResult.Cancel
                                    End If
                                End If
                            End If


                            ' Beihilfetarif
                        Case Me.tabBeihilfe.Name
                            ' Same pattern, for the panel pnlRgBhT.
                            If isDatenCacheChanged(pnlRgBhT) Then
                                result = MsgBox("Wollen Sie die Änderungen an den Beihilfetarifen speichern?",
                                          MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton1, "HPR Pensionsrückstellung")
                                If result = MsgBoxResult.Yes Then
                                    If Not save() Then
                                        result = MsgBoxResult.Cancel
                                    End If
                                End If
                            End If

                            ' Parameter
                        Case Me.TabPageEAP.Name
                            ' Both caches are checked, and one question and one save() cover them
                            ' together.
                            If (isDatenCacheChanged(pnlEAkteParam) Or isDatenCacheChanged(tabRGBeamtenrecht)) Then
                                result = MsgBox("Wollen Sie die Änderungen an den Parametern speichern?",
                                          MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton1, "HPR Pensionsrückstellung")
                                If result = MsgBoxResult.Yes Then
                                    If Not save() Then
                                        result = MsgBoxResult.Cancel
                                    End If
                                End If
                            End If
                            ' EAkte
                        Case Me.TabPageEAkte.Name

                    End Select
                Catch ex As Exception
                    ' An exception thrown while a tab is selected, for example from save(), is
                    ' shown and cancels the closing.
                    If Not Me.tbcRG.SelectedTab Is Nothing Then
                        MsgBox("Fehler beim Speichern: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        result = MsgBoxResult.Cancel
                    End If
                End Try


            End If


            ' True tells the caller to set e.Cancel; the caches below are then kept, so the
            ' changes survive for another attempt.
            If result = MsgBoxResult.Cancel Then
                Return True
            End If


            ' The caches are cleared only once closing is confirmed.
            datenCacheMP = Nothing
            datenCache2 = Nothing

        Catch ex As Exception
            MsgBox("Fehler in Zeile 220: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Handles the form's FormClosing event. Only the two explicit Exit Sub paths set e.Cancel;
    ''' every other path lets the form close.
    ''' </summary>
    Private Sub FrmBestand_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' With On Error Resume Next, a failing close or save step is skipped and the next one
        ' runs, so shutdown does not stop halfway.
        On Error Resume Next
        Err.Clear()

        ' breakState muss zurückgesetzt sein (siehe openPerson())
        If Not glob_break Then
            ' The message goes to the status strip and the close is refused until glob_break is
            ' True again.
            Me.StatusStripInfo.Text = "Um das Programm zu beenden müßen Sie zuerst die laufende Aktion abbrechen"
            e.Cancel = True
            Exit Sub
        End If

        ' In remote mode no dialog appears and neither views nor window bounds are stored; only
        ' the databases and the connection are closed.
        If isRemote = False Then
            ' seltsamerweise wird die Spaltenanordnung überschrieben, läßt sich aber vermeiden indem die
            ' Spaltenanordnung gesichert und später wieder gesetzt wird
            Call columnReordered(Me.lstPersonen)
            Call columnReordered(Me.lstMandanten)

            ' wenn im Designer irgendeine Änderung vorgenommen worden ist, dann fragen
            ' ob gespeichert werden soll oder nicht
            If lookForDirtyPanelOrCancel() Then
                e.Cancel = True
                ScreenWait(False, "")
                Exit Sub
            End If

            ' Sperre aufheben
            Me.Enabled = False
            ' Lets the disabled state take effect on screen before the longer close steps below.
            Application.DoEvents()

            ' The form's visibility from here on follows the Boolean that doJumpList returns.
            Me.Visible = doJumpList()

            handle_sperre(-1, -1)

            Call closeBSS()
            Call StartModul.saveAnsicht("", Me.grdErgebnis)
            Call closeRG()
            Call closeSysPar()

            ' Wenn nicht Access, dann SQL-Server
            If Not hpr5Conn Is Nothing Then
                ' The SQL holdings list is stored only for a non-Access server; with no connection
                ' object this step is skipped.
                If hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
                    saveSQLBestand(SQLBestand)
                End If
            End If

        End If

        ' Runs in both modes, including right after a remote close requested in Load.
        Call closeDatabases()
        Call closeConn()

        If isRemote = False Then
            System.GC.Collect()

            ' The window state is stored before a maximized window is restored, so the setting
            ' keeps Maximized; Load checks for the value 2, which is FormWindowState.Maximized.
            My.Settings.windowState = Me.WindowState
            Select Case Me.WindowState
                Case FormWindowState.Minimized

                Case FormWindowState.Maximized
                    ' The maximized bounds would be the screen's, so the window is restored to
                    ' Normal and hidden first; Height, Width, Top and Left then give the
                    ' normal-size bounds.
                    Me.WindowState = FormWindowState.Normal
                    Me.Visible = False
                    Application.DoEvents()
                    My.Settings.frmBestandHeight = Me.Height
                    My.Settings.frmBestandWidth = Me.Width
                    My.Settings.frmBestandTop = Me.Top
                    My.Settings.frmBestandLeft = Me.Left
                Case FormWindowState.Normal
                    My.Settings.frmBestandHeight = Me.Height
                    My.Settings.frmBestandWidth = Me.Width
                    My.Settings.frmBestandTop = Me.Top
                    My.Settings.frmBestandLeft = Me.Left
            End Select

            ' Select Case
            Select Case Me.tbcRG.SelectedTab.Name
                Case Me.TabPageBeamtenSchnittstelle.Name
                    Call closeBSS()
                Case Me.TabPageImpExp.Name
                    Call closeIE()
                Case Me.TabPageEAkte.Name

            End Select

            ' This also persists SettingsUpgraded, which Load sets in memory.
            My.Settings.Save()

            mdsPersonen = Nothing
            datenCache2 = Nothing
            datenCacheMP = Nothing
            colPID2MID = Nothing

            Dim listViewColumnOrder As String
            ' The E-Akte list's column order is read and stored before closeEA runs.
            If option_eakte Then
                listViewColumnOrder = HPRSettings.getListViewCols(grdEakte)
                Call HPRSettings.saveListViewsSettings(grdEakte, listViewColumnOrder)
                Call closeEA()
            End If

        End If

        ' Clearing the global reference is the last step in both modes.
        globFrmBestand = Nothing

    End Sub


    <System.Runtime.InteropServices.ComVisible(False)> _
    Private Sub FrmBestand_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        On Error Resume Next

        ' In remote mode keyboard shortcuts are ignored.
        If isRemote Then Exit Sub
        If e.Control Then
            Select Case e.KeyCode

                Case Keys.D ' d für debug

                    ' Ctrl+D flips the flag, and toggleDebugMode applies it; outside the
                    ' development environment toggleDebugMode sets it back to False.
                    isDebugMode = Not isDebugMode
                    Call toggleDebugMode()
                Case Keys.F ' ctrl+f für Suchen
                    ' The flag is True only while SelectTab runs and is reset right after, so the
                    ' search tab can be selected from the shortcut.
                    alllowTabControlDeselect = True
                    pnlSuchenPerson.Visible = True
                    pnlSuchenMandant.Visible = False
                    tbcRG.SelectTab(TabPageSuchen)
                    alllowTabControlDeselect = False
                Case Else

            End Select
        End If

        If (e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Enter) Then
            ' Enter moves focus to the next control, as the Tab key would.
            SendKeys.SendWait(vbTab)
        End If

    End Sub

    ''' <summary>
    ''' Handles the form's Load event. The counter go records how far startup got and is shown in
    ''' the final error message; for example a failure right after go = 4 reports "4".
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> Private Sub FrmBestand_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim frmInfo As FrmHprInfo = Nothing
        Dim threadInfo As System.Threading.Thread
        Dim licenceString As String
        Dim go As Integer = 0

        Try
            go = 1
            ' The upgrade of the previous settings runs only once; the flag set here is written to
            ' disk by My.Settings.Save in FormClosing.
            If Not My.Settings.SettingsUpgraded Then
                My.Settings.Upgrade()
                My.Settings.SettingsUpgraded = True
            End If
            go = 2
        Catch ex As Exception

        End Try

        Try
            Call toggleDebugMode()
            go = 3
            Try
                Dim check As Object
                ' If this object cannot be created, the exception text is shown and loading
                ' continues.
                check = CreateObject("CrystalReports13.CellModeller.1")

            Catch ex As Exception
                MsgBox(ex.ToString)

            End Try

            Try
                Dim check As Object
                ' The Jet 4.0 provider can only be created in a 32-bit process, so success means
                ' 32-bit and a failure sets is64Bit.
                check = CreateObject("Microsoft.Jet.Oledb.4.0")
                PrConst.is64Bit = False
            Catch ex As Exception
                PrConst.is64Bit = True
            End Try

            licenceString = General.licenceString
            go = 4

            Try

                ' A licence that cannot be read ends the program at once with End.
                Call StartModul.readLicenceProperties(licenceString)
            Catch ex As Exception
                Call MsgBox("Fehler in Zeile 437: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End
            End Try


            If PrConst.LANNERENVersion Then
                Me.lblDebug.Visible = True
                Me.lblDebug.Text = "LANNEREN"
            End If

            ' The prefix test ignores case, but the later parts are compared exactly; for example
            ' "BERECHNE|x|Simulation|Erw" splits into four parts, part 2 equals Simulation and
            ' part 3 equals Erw, so both simulation flags become True.
            If Command.ToUpper.StartsWith("BERECHNE") Then
                isRemote = True
                Try
                    ' Parsing errors are swallowed by the empty Catch; isRemote stays True
                    ' regardless.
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
                Catch
                End Try
            Else
                isRemote = False
            End If

            If Not isRemote Then
                go = 5
                ' frmHprInfo.Show wird von HPR2000.exe nach 200sec nicht mehr aufgelöst
                frmInfo = New FrmHprInfo
                go = 6

                ' nur für Demo-Version
                If isDemoLizenz Then
                    ' Thread führt weiteren Code aus
                    threadInfo = New Threading.Thread(AddressOf showHPRInfo)
                    ' With a demo licence the info screen is shown by showHPRInfo on a separate
                    ' thread while loading continues here.
                    threadInfo.Start()
                Else
                    frmInfo.btnAbbrechen.Visible = False
                    frmInfo.Show()
                End If

                go = 7
                Application.DoEvents()

                Try
                    hpr6ApplicationPath = applicationPath
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 346: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

                End Try


            End If

            go = 8

            Try

                If Not isRemote Then
                    Try
                        ' A stored position is applied only if it lies roughly on the screen,
                        ' allowing a small negative offset; otherwise the designer position stays.
                        If My.Settings.frmBestandTop > -10 And My.Settings.frmBestandTop < My.Computer.Screen.Bounds.Bottom Then
                            Me.Top = My.Settings.frmBestandTop
                        End If

                        If My.Settings.frmBestandLeft > -100 And My.Settings.frmBestandLeft < My.Computer.Screen.Bounds.Right Then
                            Me.Left = My.Settings.frmBestandLeft
                        End If

                        ' An out-of-range height falls back: 0 on a first run gives 799, and a
                        ' stored height at or above the screen bottom is clamped to that bottom.
                        If My.Settings.frmBestandHeight > 100 And My.Settings.frmBestandHeight < My.Computer.Screen.Bounds.Bottom Then
                            Me.Height = My.Settings.frmBestandHeight
                        Else
                            If My.Settings.frmBestandHeight >= My.Computer.Screen.Bounds.Bottom Then
                                Me.Height = My.Computer.Screen.Bounds.Bottom
                            Else
                                Me.Height = 799
                            End If
                        End If

                    Catch g As Exception

                    End Try

                    Try
                        ' The same rule for the width: a stored 2000 on a screen whose right edge
                        ' is 1920 gives 1920, and 0 gives 1164.
                        If My.Settings.frmBestandWidth > 100 And My.Settings.frmBestandWidth < My.Computer.Screen.Bounds.Right Then
                            Me.Width = My.Settings.frmBestandWidth
                        Else
                            If My.Settings.frmBestandWidth >= My.Computer.Screen.Bounds.Right Then
                                Me.Width = My.Computer.Screen.Bounds.Right
                            Else
                                Me.Width = 1164
                            End If
                        End If
                    Catch g As Exception

                    End Try

                End If

                go = 9
                Call PrConst.init()

                go = 10
                If Not isRemote Then

                    ' The database paths are derived from the same command line that decided
                    ' isRemote.
                    Call setDatabasesPath(Command())
                    Me.txtEndeAmtszeit.Left = Me.txtDatumAbgang.Left
                    Me.txtEndeAmtszeit.Top = Me.txtDatumAbgang.Top
                    Try

                        Call setzeFarben(Me)
                    Catch ex As Exception

                    End Try
                Else
                    ' When remote() returns True, the form closes itself and startup stops here;
                    ' otherwise the start screen is still built.
                    If remote(Command()) Then
                        ' muß außerhalb des Eventhandlers erfolgen, weil sonst eine NullReferenceException ausgelöst wird
                        Try
                            ' FormClosing refuses to close while glob_break is False, so the flag
                            ' is set before Close.
                            glob_break = True

                            Me.Close()
                            Exit Sub

                        Catch xyz As Exception
                            Call MsgBox(xyz.Message, MsgBoxStyle.OkOnly)
                        End Try

                        Exit Sub

                    End If
                End If

                Call buildStartScreen()

                ' The release text is appended once per load.
                Me.Text = Me.Text & " " & getRelease()
                Application.DoEvents()

                Select Case My.Settings.windowState
                    ' Only a stored Maximized state is restored; Minimized and Normal open at the
                    ' restored bounds.
                    Case 2
                        Me.WindowState = FormWindowState.Maximized

                End Select

            Catch ex As Exception
                ' Any error in this block ends the program after showing the message, inner
                ' exception included.
                Call MsgBox("Fehler in Zeile 286b: " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & If(ex.InnerException Is Nothing, "", ex.InnerException.Message), MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End
            End Try

            go = 11

            If Not isDemoLizenz Then
                Try
                    If Not frmInfo Is Nothing Then
                        frmInfo.Close()
                    End If
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception
            MsgBox("Fehler beim Programmstart: " & CStr(go) & " " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End
        End Try

        ' The update check runs after startup; its errors are shown but do not stop the program.
        Try
            Call checkForUpdate()
        Catch ex As Exception
            Call MsgBox(ex.ToString)

        End Try


        Try
            ' Passing False hides the debug tab at startup.
            Call hideModules(Me.tbcModules, Me.tabDebug, False)
            Call loadVersorgungsart(Me.cmbMandantVersorgungsart)
            ' Starts the combo box with the empty entry selected.
            Me.cmbMandantVersorgungsart.SelectedItem = ""

            ' Liste der Versorgungsarten in den Separatelisten laden
            Call loadVersorgungsart(Me.chkLBFilterVersorgungsart)
            Call loadVersorgungsart(Me.chklbIEVersorgungsart)

            Call loadPersonengruppe(Me.chkLBFilterPersonengruppe)

            Call loadPersonengruppe(Me.chklbIEGruppen)
        Catch ex As Exception
            Call MsgBox(ex.ToString)

        End Try

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Applies isDebugMode to the debug controls, the PA menu item and the title suffix; On Error
    ''' Resume Next lets the remaining steps run if one control fails.
    ''' </summary>
    Private Sub toggleDebugMode()
        On Error Resume Next

        If Not isDebugMode Then
            Me.txt_mp_MandantId.Visible = False
            Me.lblMandantId.Visible = False
            Call hideModules(Me.tbcModules, Me.tabDebug, False)
            ' SQL-Server Datenbank sichern
            Me.PAToolStripMenuItem.Visible = False

            ' Removing the suffix keeps repeated toggles from piling it up in the title.
            Me.Text = Me.Text.Replace("  --DEBUG--", "")
        Else
            ' Debug controls are shown only in the development environment; otherwise the flag is
            ' reset and this method calls itself once, which runs the hiding branch.
            If isEntwUmgebung Then
                Me.PAToolStripMenuItem.Visible = True
                ' Mandant -> MandantID -> Verantwortlicher Sachbearbeiter
                Me.txt_mp_MandantId.Visible = True
                Me.lblMandantId.Visible = True

                Call hideModules(Me.tbcModules, Me.tabDebug, True)
                Me.Text = Me.Text & "  --DEBUG--"
            Else : isDebugMode = False : toggleDebugMode()
            End If

        End If
    End Sub

End Class

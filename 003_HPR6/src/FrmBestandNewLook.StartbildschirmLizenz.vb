' Runs the form's start sequence and handles the license entry page. buildStartScreen first hides
' most menus, then checks the stored license and opens the system and working databases. For
' ACCESS connections it may also ask for a password. After that it builds the views, loads
' calculation bases and system parameters, and restores the last client and person selections from
' My.Settings. Whenever a stage needs user input or fails, it selects the matching tab page
' (license, password, database or client) and returns False. btnLicenceOk_Click calls
' buildStartScreen again once an entered license is accepted, and a Static firstLoad flag limits
' the menu and customer setup to runs made before the first complete pass.
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports HPR6.zinsvektorFunc

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form


#Region "  Splash Screen  "

    ''' <summary>
    ''' Returns True only when every stage ran to the end; each early Return False leaves the user
    ''' on a license, database or password tab. An exception reaching the outer Catch also yields
    ''' False, because that path has no Return and the function's default value is False. The
    ''' Finally calls ScreenWait(False, "") on every exit.
    ''' </summary>
    Private Function buildStartScreen() As Boolean

        ' Static keeps its value between calls on the same form instance, and it is cleared only
        ' at the end of a complete run. An early return, such as for an invalid license, therefore
        ' repeats all first-load blocks on the next call.
        Static firstLoad As Boolean = True
        ' Tracks whether a working database connection is available; it decides whether views,
        ' lists and selections are built further down.
        Dim dbVerbunden As Boolean = False

        Me.cmdRGZinsVektor.Visible = False

        Try

            Me.Cursor = Cursors.WaitCursor
            ' +++ Einstellen der Mandantenbeschriftung
            Try

                ' Every run starts with the False variant of this call; the True variant is used
                ' only for one customer code further down.
                Call hideModules(tbcModules, tabVDW, False)

                mnuATZMaske.Visible = interimNurATZ
                sepATZ.Visible = interimNurATZ

                ' +++ Projektspezifische Anpassung
                If firstLoad Then

                    ' +++ Entwicklungsspezifische Anpassungen im Menu
                    mnuExtras.Visible = False
                    ' The main menus stay hidden here and are switched visible only when the
                    ' license check below does not return early.
                    mnuSystem.Visible = False
                    mnuPerson.Visible = False
                    mnuMandant.Visible = False
                    mnuBestand.Visible = False
                    mnuDrucken.Visible = False
                    ' These three items follow isEntwUmgebung, so they appear only in the
                    ' development environment.
                    mnuImportExportNeu.Visible = isEntwUmgebung
                    mnuRentenDynamisieren.Visible = isEntwUmgebung
                    EigeneFelderToolStripMenuItem.Visible = isEntwUmgebung
                    mnuVerrentungsFaktoren.Visible = False
                    mnuTORLALINBausteineHochrechnung.Visible = False
                    mnuBausteine.Visible = False
                    mnuTORLALINCheckIR.Visible = False
                    Berech_RentEnd.Visible = False
                    mnuEliQaExport.Visible = False
                    lstMandanten.Enabled = True
                    lstPersonen.Enabled = True

                    ' +++ Auswertungsprogramm festlegen
                    mnuAuswertung.Visible = False
                    mnuAuswertung.Enabled = False
                    mnuAuswBestandsEntw.Visible = False
                    mnuAuswProduktaufteilung.Visible = False
                    ' With glob_Kostenaufteilung True and HPRKostenzuordnung.exe present, the
                    ' evaluation menu is shown and enabled with both sub-items. In every other
                    ' case where either flag is set, the menu is shown but enabled only if
                    ' auswertung.exe exists in applicationPath. With both flags False, it stays
                    ' hidden and disabled.
                    If glob_Kostenaufteilung Or glob_bestandsHochrechnung Then
                        If File.Exists(applicationPath & "\HPRKostenzuordnung.exe") And glob_Kostenaufteilung Then
                            mnuAuswertung.Visible = True
                            mnuAuswertung.Enabled = True
                            mnuAuswProduktaufteilung.Visible = True
                            mnuAuswBestandsEntw.Visible = True

                        Else
                            mnuAuswertung.Visible = True
                            If Not File.Exists(applicationPath & "\auswertung.exe") Then
                                mnuAuswertung.Enabled = False
                            Else
                                mnuAuswertung.Enabled = True
                            End If

                        End If
                    End If

                    ' +++ Bestandsanalyse
                    If File.Exists(applicationPath & "\HPRBestandsanalyse.exe") Then
                        ' Visibility depends only on whether the external executable exists in
                        ' applicationPath at start-up.
                        mnuBestandsanalyse.Visible = True
                    Else
                        mnuBestandsanalyse.Visible = False
                    End If

                End If  ' firstLoad

            Catch ex As Exception
            End Try

            ' Context menus and the toolbar are disabled while the start sequence runs.
            Try
                ' +++ Kontextmenues
                Call disableMenustrip(False)

                ToolStrip1.Enabled = False

                ' +++ Einstellen der Tabs
                If Not TypeOf Me.tbcRG.Parent Is FrmBestandNewLook Then
                    ' If tbcRG sits inside another container, it is moved directly onto the form.
                    ' Together with hiding SplitContainer1, this leaves only the tab control
                    ' visible for the license, password and database pages.
                    Me.tbcRG.Parent.Controls.Remove(tbcRG)
                    Me.Controls.Add(tbcRG)
                End If

                Me.SplitContainer1.Visible = False

                resizeTabControl()

            Catch ex As Exception
                show_msg(ex.Message, Nothing, False, MsgBoxStyle.Exclamation)
            End Try

            ' +++ Menus nicht sichtbar
            ' ... wird von function checkLicence() sichtbar geschaltet
            Try
                ' StartModul.checkLicence judges the stored licenceString. Expired or invalid
                ' licenses select the license tab with the stored company and user prefilled, and
                ' the method returns False before any database is opened. The ok state, and any
                ' state not listed, falls through to the lines that make the main menus visible.
                Select Case StartModul.checkLicence(licenceString)
                    Case StartModul.licenceState.abgelaufen
                        ' +++ Lizenz ist nicht ok --- Menueus sind nicht sichtbar.
                        Me.lblLicenceDescription.ForeColor = Color.Red
                        Me.lblLicenceDescription.Text = "Ihre Demolizenz ist abgelaufen." & vbNewLine & _
                                                        "Bitte setzen Sie sich mit uns in Verbindung um eine Folgelizenz zu erhalten." & vbNewLine & vbNewLine & _
                                                        "Falls Sie bereits HPR gekauft haben tragen Sie hier Ihre erworbene Lizenz ein."
                        txtBenutzerFirma.Text = firma
                        Me.txtBenutzerName.Text = registrierterBenutzerName
                        ' The flag is raised only around the programmatic SelectTab call and reset
                        ' right after; every code-driven tab change in this file uses the same
                        ' pairing.
                        alllowTabControlDeselect = True
                        tbcRG.SelectTab(tabPageLizenz)
                        alllowTabControlDeselect = False
                        Me.Cursor = Cursors.Default
                        Return False

                        '+++ Lizenz ist ok
                    Case StartModul.licenceState.ok


                    Case StartModul.licenceState.ungültig
                        ' An empty licenceString leaves the label text unchanged, so a start
                        ' without any license shows the page's current description rather than the
                        ' invalid-license message.
                        If licenceString.Length > 0 Then
                            Me.lblLicenceDescription.Text = "Diese Lizenz ist nicht gültig."
                        End If
                        txtBenutzerFirma.Text = firma
                        Me.txtBenutzerName.Text = registrierterBenutzerName
                        alllowTabControlDeselect = True
                        tbcRG.SelectTab(tabPageLizenz)
                        alllowTabControlDeselect = False
                        Me.Cursor = Cursors.Default

                        Return False
                End Select

                ' +++ Menus sichtbar
                Me.mnuSystem.Visible = True
                Me.mnuPerson.Visible = True
                Me.mnuMandant.Visible = True
                Me.mnuBestand.Visible = True
                Me.mnuDrucken.Visible = True

            Catch ex As Exception
                ' Errors in the license stage are only reported; execution continues with the
                ' database stage.
                MsgBox("Fehler während der Lizenzprüfung: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            ' +++ Systemdatenbank Open
            If openSYSTEMDatabases() = False Then
                Return False
            End If

            ' +++ MyDatenbank ist schon offen
            If hpr5Conn Is Nothing Then
                ' An existing hpr5Conn object counts as connected, so openDatabases is skipped on
                ' repeated calls once the object exists.
                dbVerbunden = False
            Else
                dbVerbunden = True
            End If

            ' +++ Open Datenbanken
            If (dbVerbunden = False) Then

                ' A failure returns False without changing tabs here; a success marks the
                ' connection as available for the view-building block below.
                If openDatabases() = False Then
                    Return False
                Else
                    dbVerbunden = True
                End If
            End If


            If firstLoad Then

                Try
                    Call fillCmbsWithConstants()
                Catch ex As Exception
                    MsgBox("Fehler während des Füllens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

                Try
                    ' +++ Wenn kein Benutzer angemeldet worden ist
                    If registrierterBenutzerName.Trim = "" Then
                        ' A blank or whitespace-only registered user name sends the user to the
                        ' license tab with the stored license prefilled and stops the start. This
                        ' check runs only while firstLoad is still True.
                        txtLicence.Text = licenceString
                        txtBenutzerFirma.Text = firma
                        txtBenutzerFirma.Text = firma
                        txtBenutzerName.Text = registrierterBenutzerName
                        alllowTabControlDeselect = True
                        tbcRG.SelectTab(tabPageLizenz)
                        alllowTabControlDeselect = False
                        Return False
                    End If
                Catch ex As Exception
                    MsgBox("Fehler während der Prüfung von Benutzer: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try
            End If

            Try
                ' The password stage applies only to ACCESS connections. buildPnlKennwortAbfrage
                ' returns True without showing anything when no password is configured. Otherwise
                ' it opens the password tab, and the start sequence stops here.
                If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then

                    ' +++ kennwortEingabeOk
                    If kennwortEingabeOk = False Then

                        ' +++ Kennwort abfragen
                        If buildPnlKennwortAbfrage() = False Then
                            Return False
                        End If


                    End If
                End If
            Catch ex As Exception
                MsgBox("Fehler während der Kennwortprüfung: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            If firstLoad Then

                ' The project-specific items are hidden again here and then reopened per customer
                ' code, now after the license and database stages have passed.
                mnuVerrentungsFaktoren.Visible = False
                mnuTORLALINBausteineHochrechnung.Visible = False
                mnuBausteine.Visible = False
                mnuTORLALINCheckIR.Visible = False
                ' Berech_RentEnd now follows showRentnerEndalter, replacing the False set at the
                ' start of the first-load block.
                Berech_RentEnd.Visible = showRentnerEndalter
                chkMindestversorgung.Visible = True

                mnuEliQaExport.Visible = False
                If Not isEntwUmgebung Then
                    ' +++ Extras ausblenden
                    mnuExtras.Visible = False
                    mnuEliQaExport.Visible = False
                End If

                ' customer decides which project-specific menus appear; within a matching case,
                ' the version flags decide whether the extra items are shown. lblProjektSpez is
                ' changed only by one named case and by Case Else, so the other codes keep its
                ' current text.
                Select Case customer
                    Case "DRATALIA"
                        mnuExtras.Visible = False
                        mnuEliQaExport.Visible = False
                    Case "FENROLOR"
                        ' PV ausblenden
                        Call hideModules(tbcModules, tabVDW, True)
                    Case "LANNEREN"

                    Case "BRIVOFEN"

                        ' +++ EliQA Chemie
                        mnuEliQaExport.Visible = BRIVOFENVersion
                        ' mnuExtras is shown here when either version flag is set; the same
                        ' expression is used in the other case that sets it.
                        mnuExtras.Visible = (BRIVOFENVersion Or TORLALINVersion)

                    Case "TORLALIN"

                        lblProjektSpez.Text = "Lebenserwartung LE"
                        mnuVerrentungsFaktoren.Visible = TORLALINVersion
                        mnuTORLALINBausteineHochrechnung.Visible = TORLALINVersion
                        mnuBausteine.Visible = TORLALINVersion
                        mnuTORLALINCheckIR.Visible = TORLALINVersion

                        ' +++ QA Browser
                        mnuExtras.Visible = (BRIVOFENVersion Or TORLALINVersion)

                    Case "WELVOLIN"

                    Case Else
                        lblProjektSpez.Text = "Rentenumlagefaktor"

                End Select


                If customer <> "WELVOLIN" Then
                    If isEntwUmgebung Then
                    Else
                    End If
                End If


            End If ' firstLoad

            ' +++ Daten vorhanden?
            If dbVerbunden = True Then

                ' +++ Ansicht erstellen
                If Not addMyDbAccount() Then
                    End
                End If
                ' Reached only when addMyDbAccount succeeded; a False result ends the whole
                ' application with End before this block.
                Try
                    ' Application.DoEvents lets queued window messages be processed after the
                    ' views are built and before the longer loading steps.
                    Call erstelleAnsicht()

                    ' +++ Felddescription
                    Call buildPersonenDatenAnsicht()

                    Application.DoEvents()
                Catch ex As Exception
                    MsgBox("Fehler während des Erstellens der Ansicht: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

                ' +++ Context Menus
                If firstLoad Then
                    Try
                        ' Built only while firstLoad is still True, so a run that returns early
                        ' after this point builds them again on the next call.
                        Call buildContextMenues()
                    Catch ex As Exception
                        MsgBox("Fehler während des Erstellens des Contextmenus: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    End Try
                End If

                Try
                    ' +++ Rechengrundlagen laden 
                    Call rechengrundlagen.rgInit(Nothing)

                    ' +++ Systemparameter einstellen (Simulationsmodus on / off)
                    Call sysparFNC.initSysPar(SQLBestand, Nothing)


                    Try
                        ' With glob_beamt, the state comes from the calculation bases and
                        ' _45Dienstjahre is initialised. Otherwise the literal "Bund" is used.
                        ' Exceptions here are swallowed so the labels below are still set.
                        If glob_beamt Then
                            Call _modBundesland.init(rechengrundlagen.getDrRGa("BundesLand", "Bund"), CDate(rechengrundlagen.getDrRGa("Stichtag", defStichtag)))
                            Call _45Dienstjahre.init45Dienstjahre()
                        Else
                            Call _modBundesland.init("Bund", CDate(rechengrundlagen.getDrRGa("Stichtag", defStichtag)))
                        End If
                    Catch ex As Exception
                        ' deals with no-exist tafel in rw
                    Finally
                    End Try


                    ' The current label text is passed as the fallback, so a missing system
                    ' parameter leaves these labels unchanged.
                    Me.lblPersonZusatz1.Text = sysparFNC.getSysPar("BeschriftungZusatz1", Me.lblPersonZusatz1.Text)
                    Me.lblPersonZusatz2.Text = sysparFNC.getSysPar("BeschriftungZusatz2", Me.lblPersonZusatz2.Text)


                    ' +++ Mandantenbeschriftung
                    beschriftungMandant = sysparFNC.getSysPar("BeschriftungMandant", "Mandant")
                    ' An empty parameter value is treated like a missing one, so both cases give
                    ' "Mandant".
                    If beschriftungMandant = "" Then
                        beschriftungMandant = "Mandant"
                    End If
                Catch ex As Exception
                    MsgBox("Fehler während des Öffnens der Rechengrundlagen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

                ' With isRemote set, column setup, client list filling and selection restore are
                ' all skipped.
                If Not isRemote Then

                    Try
                        ' +++ GridListen aufbauen
                        Call buildLstViewColumns(lstMandanten)

                        Call buildLstViewColumns(lstPersonen)


                    Catch ex As Exception
                        MsgBox("Fehler während des Aufbauens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    End Try
                End If


                ' +++ Simulationsmodus auswerten
                If getSysPar("Simulation", "") = "1" Then
                    ' A Simulation parameter of exactly "1" turns the simulation tab on and
                    ' rentenDynFJ off. Any other value, including a missing parameter read as "",
                    ' does the opposite.
                    isSimulationBWTab = True
                    rentenDynFJ = False
                Else
                    isSimulationBWTab = False
                    rentenDynFJ = True
                End If

                ' +++ Strategie Bewertungsreserve aktuelle Vorlage
                strBewertung.Text = HPRSettings.getAktVorlage()


                If Not isRemote Then
                    Try
                        ' +++ Anzahl der Mandanten ermitteln
                        If mandantenFillLstVw() = False Then
                            ' If the client list cannot be filled, the database tab shows this
                            ' text and the start returns False. firstLoad stays True, so the
                            ' first-load setup repeats on the next attempt.
                            lblDatabaseErrorMessage.Text = "Die Mandanten können nicht angezeigt werden"
                            alllowTabControlDeselect = True
                            tbcRG.SelectTab(tabDatenbank)
                            alllowTabControlDeselect = False
                            dbVerbunden = False
                            Return False
                        End If
                    Catch ex As Exception
                        MsgBox("Fehler während des Anzeigens der Mandantenliste: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    End Try

                    Try
                        ' +++ Wenn keine Daten im Bestand vorhanden sind wird der Tab Mandant aufgerufen.
                        If lstMandanten.Items.Count = 0 Then

                            ' With no clients, the client tab opens with an empty client form,
                            ' permissions are applied, and the person list is cleared.
                            alllowTabControlDeselect = True
                            tbcRG.SelectTab(tabMandant)
                            alllowTabControlDeselect = False

                            datenCacheMP = Nothing

                            fillPnlMandant("")
                            ' +++ Berechtigungen einstellen
                            Call setBerechtigungen()

                            lstPersonen.Items.Clear()


                        Else

                            ' +++ Auswahllisten vorbereiten
                            Dim lastFoundLstMand As String = My.Settings.LetztePersonen

                            ' LetzteMandanten and LetztePersonen hold ';'-separated Tag values of
                            ' the last selected items. For example, "12;17;" splits into "12",
                            ' "17" and "", and the empty part is skipped. lastFoundLstMand holds
                            ' the person string read from LetztePersonen.
                            Dim auswahl() As String
                            Dim x As Integer
                            Dim i As Integer

                            ' +++ letzte Mandanten selektieren
                            If My.Settings.LetzteMandanten.Length > 0 Then

                                ' Each saved Tag is compared with the client items; the first item
                                ' with an equal Tag is selected and the inner loop stops, so a Tag
                                ' with no match selects nothing.
                                auswahl = My.Settings.LetzteMandanten.Split(";")
                                For x = 0 To auswahl.Length - 1
                                    If auswahl(x).Length > 0 Then

                                        Try

                                            For i = 0 To lstMandanten.Items.Count - 1
                                                If lstMandanten.Items(i).Tag = auswahl(x) Then
                                                    lstMandanten.Items(i).Selected = True
                                                    Exit For
                                                End If
                                            Next

                                        Catch ex As Exception

                                        End Try
                                    End If
                                Next

                                ' +++ Mandantenstammdaten aufrufen
                                datenCacheMP = Nothing

                                ' Runs once after all saved clients are selected, and before the
                                ' saved persons are looked up in lstPersonen.
                                Call showMandant(True)


                            End If

                            ' +++ letzte Personen selektieren

                            If lastFoundLstMand.Length > 0 Then
                                ' Works like the client restore, except that the Try wraps each
                                ' single comparison, so one failing item does not stop the loop.
                                ' showPerson runs only when a saved person string exists.
                                auswahl = lastFoundLstMand.Split(";")
                                For x = 0 To auswahl.Length - 1
                                    If auswahl(x).Length > 0 Then
                                        For i = 0 To lstPersonen.Items.Count - 1
                                            Try
                                                If lstPersonen.Items(i).Tag = auswahl(x) Then
                                                    lstPersonen.Items(i).Selected = True
                                                    Exit For
                                                End If

                                            Catch ex As Exception

                                            End Try
                                        Next
                                    End If
                                Next

                                Call showPerson()
                            End If

                            ' If no client got selected (nothing saved, or no Tag matched), the
                            ' first client is selected. The list is non-empty in this branch, so
                            ' Items(0) exists.
                            If Me.lstMandanten.SelectedItems.Count = 0 Then
                                lstMandanten.Items(0).Selected = True

                                Call showMandant(True)

                            End If

                            ' +++ Sorts setzen
                        End If
                        Try
                            ' The saved sort indexes are applied last, each in its own Try, so a
                            ' failing person sort does not prevent the client sort.
                            Call personenSortieren(My.Settings.PersonSortIndex)
                        Catch ex As Exception

                        End Try

                        Try
                            Call mandantenSortieren(My.Settings.MandantSortIndex)
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        MsgBox("Fehler während des Markierens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    Finally

                        ' +++ Datenbankverbindung freigeben
                        If Not hpr5Conn.isClosed Then
                            ' The Finally closes hpr5Conn after the lists are processed, whether
                            ' or not marking failed, unless it is already closed.
                            hpr5Conn.CloseConn()
                        End If

                    End Try

                End If  ' Not Remote

                ' The grid column widths are restored only when option_eakte is set, and only
                ' after a database connection was available.
                If option_eakte Then
                    Call sizeGrdEakte()
                End If      ' option_eakte

            End If

            ' The settings from here to the zins view run even without a database connection,
            ' since they depend only on the global feature flags.
            pnlRGAltersVerschiebung.Enabled = glob_AltersVerschiebung


            mnuSQLServer.Visible = glob_SQLSERVER
            mnuSQLServerLogin.Visible = glob_SQLSERVER
            mnuSQLKillDB.Visible = glob_SQLSERVER
            mnuSQLServerChangePWD.Visible = glob_SQLSERVER
            mnuSQLServerDBAnlegen.Visible = glob_SQLSERVER
            mnuSQLBestandOpen.Visible = glob_SQLSERVER

            ' +++ Zins-/Chart-Ansicht sichtbar schalten
            cmdZinsKurve.Visible = glob_zinsvektor
            RechenzinsToolStripMenuItem.Visible = glob_zinsvektor

            ' +++ Wenn programm das erste mal geladen worden ist, dann Berechtigungen anwenden
            Call buildStartBerechtigungen()

            ' Cleared only after a run that reached this point, so later calls skip every
            ' first-load block.
            firstLoad = False

            ' +++ Experimentelle Features ---------------------------------
            Call experimentelleFeatures()

            Return True

        Catch ex As Exception
            ' Any exception not handled by an inner Try lands here, and the function then returns
            ' its default False.
            MsgBox("Fehler in Zeile 0: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

        Finally
            Call ScreenWait(False, "")
        End Try

    End Function
    ''' <summary>
    ''' My.Settings.lstEakte holds ';'-separated pairs whose second comma part is a column width.
    ''' For example, "A,120;B,80;C,200" sets the first three columns to 120, 80 and 200. An empty
    ''' setting leaves the widths unchanged. A malformed part (fewer than three pairs, a missing
    ''' comma, a non-numeric width) is swallowed, and widths already set before the failing column
    ''' stay applied.
    ''' </summary>
    Private Sub sizeGrdEakte()
        ' +++ Spaltenbreite einstellen
        Dim foundEakte As String = My.Settings.lstEakte
        Dim spalten() As String
        If foundEakte = "" Then
            Exit Sub
        End If

        Try
            spalten = foundEakte.Split(";")
            grdEakte.Columns(0).Width = CInt(spalten(0).Split(",")(1))
            grdEakte.Columns(1).Width = CInt(spalten(1).Split(",")(1))
            grdEakte.Columns(2).Width = CInt(spalten(2).Split(",")(1))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True at once when kennwortEingabeOk is already set. It also returns True, after
    ''' calling HPRSettings.setBerechtigung, when neither a user password nor a database password is
    ''' configured. Otherwise it opens the password tab in the user or database variant and returns
    ''' False, so buildStartScreen stops there.
    ''' </summary>
    Private Function buildPnlKennwortAbfrage() As Boolean

        If kennwortEingabeOk Then
            Return True
        End If


        ' The password box is cleared before either password variant is shown, so an earlier entry
        ' does not carry over.
        txtKennWort.Text = ""
        If isBenutzerKennwortAktiv() Then

            alllowTabControlDeselect = True
            tbcRG.SelectTab(tabPageKennwortEingabe)
            alllowTabControlDeselect = False

            txtKennWortName.Text = angemeldeterBenutzer
            txtKennWortName.Enabled = True
            lblKennwortEingabeDBKennwortDesc.Visible = False
            lblKennwortEingabeUserKennwortDesc.Visible = True


            ' The user description label is moved onto the position of the hidden database label,
            ' so both variants show their text in the same place.
            lblKennwortEingabeUserKennwortDesc.Top = lblKennwortEingabeDBKennwortDesc.Top
            lblKennwortEingabeUserKennwortDesc.Left = lblKennwortEingabeDBKennwortDesc.Left
            Return False


        ElseIf HPRSettings.datenBankKennWort.ToString.Length > 0 Then
            alllowTabControlDeselect = True
            tbcRG.SelectTab(tabPageKennwortEingabe)
            alllowTabControlDeselect = False

            ' In the database variant, the name is fixed to the registered user and cannot be
            ' edited; the user variant prefills the logged-in user and allows changes.
            txtKennWortName.Text = registrierterBenutzerName
            txtKennWortName.Enabled = False
            txtKennWort.Focus()

            lblKennwortEingabeDBKennwortDesc.Visible = True
            lblKennwortEingabeUserKennwortDesc.Visible = False

            Return False

        Else
            Call HPRSettings.setBerechtigung()

            Return True
        End If

    End Function
    ''' <summary>
    ''' Opens the password administration tab in database-password mode, with the user-password
    ''' label hidden and the database description shown.
    ''' </summary>
    Private Sub menuSystemKennwort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDatenbankKennwort.Click
        ' +++ Kennwortänderungsdialog aufrufen
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPageKennwortVerwaltung)
        alllowTabControlDeselect = False

        lblUserKennWtVerwaltung.Visible = False
        lblDBKennwortVerwaltungDescription.Visible = True
    End Sub
#End Region
#Region "  Lizenzierung  "


    ''' <summary>
    ''' Both the license and the user name must be non-blank before StartModul.checkLicence judges
    ''' the trimmed license. Only an accepted license, meaning any state other than expired or
    ''' invalid, stores the registered user name and licenceString and applies
    ''' readLicenceProperties. On a rejection, a message is shown, focus moves to the offending box,
    ''' and nothing is stored.
    ''' </summary>
    Private Function checkLicence() As Boolean

        If Me.txtLicence.Text.Trim.Length = 0 Then
            MsgBox("Bitte geben Sie die Lizenz von Ihrer Urkunde in das Feld ein.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Me.txtLicence.Focus()
            Return False
        End If

        If Me.txtBenutzerName.Text.Trim.Length = 0 Then
            MsgBox("Bitte geben Sie den Benutzernamen an, auf den die Lizenz ausgestellt ist.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Me.txtBenutzerName.Focus()
            Return False

        End If

        Select Case StartModul.checkLicence(txtLicence.Text.Trim)
            Case StartModul.licenceState.abgelaufen
                MsgBox("Diese Lizenz ist abgelaufen.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtLicence.Focus()
                Return False

            Case StartModul.licenceState.ungültig
                MsgBox("Diese Lizenz ist ungültig.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtLicence.Focus()
                Return False

            Case Else
                ' +++ Lizenz ist Ok

                ' +++ Lizenzierungsinformationen speichern
                If txtBenutzerFirma.Text.Trim.Length > 0 Then
                    ' A blank company entry leaves HPRSettings.firma unchanged.
                    HPRSettings.firma = txtBenutzerFirma.Text.Trim
                End If

                registrierterBenutzerName = Me.txtBenutzerName.Text.Trim
                licenceString = Me.txtLicence.Text.Trim

                ' +++ Lizenz Eigenschaften einstellen
                readLicenceProperties(licenceString)

                Return True

        End Select


    End Function
    ''' <summary>
    ''' Removes the automatic database account, then validates the entered license. On success, the
    ''' result grid is reset and buildStartScreen re-runs with the new license while both license
    ''' buttons are disabled. A demo license then opens the info form; otherwise the RT flags are
    ''' checked, and a message appears when none of globRT2018G, globRT2005G or globRT98Tafel is
    ''' set. On rejection, the account is added back. glob_break and the wait screen are reset at
    ''' the end on every path.
    ''' </summary>
    Private Sub btnLicenceOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLicenceOk.Click
        ' +++ Überprüfe Lizenz und öffne Anwendung

        Try
            ' +++ Datenbank soll bei der Lizenzierung keinen automatischen Account erhalten
            removeMyDbAccount()

            If checkLicence() Then
                glob_break = False
                ' glob_break stays False for the duration of the rebuild and is set back to True
                ' at the end of the handler.
                ScreenWait(True, "")

                btnLicenceCancel.Enabled = False
                btnLicenceOk.Enabled = False

                Try
                    ' +++ Tabelle leeren
                    Call resetGrdErgebnis()


                    ' +++ Startscreen aktualisieren
                    Call buildStartScreen()

                    ' +++ Info anzeigen
                    If isDemoLizenz Then
                        locFrmInfo = New FrmHprInfo
                        locFrmInfo.Show()
                    Else

                        If globRT2018G Then
                        ElseIf globRT2005G Then
                            ' +++ RT2005 aktualisieren
                        ElseIf globRT98Tafel Then
                            ' +++ RT98 aktualisieren
                        ElseIf globRT2005G Then
                        Else
                            MsgBox("Fehler: keine Richttafel gefunden", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        End If

                    End If


                Catch ex As Exception

                End Try

                btnLicenceCancel.Enabled = True
                btnLicenceOk.Enabled = True
            Else
                addMyDbAccount()
            End If

        Catch ex As Exception

        End Try

        glob_break = True
        ScreenWait(False, "")
    End Sub
    ''' <summary>
    ''' Calls abbrechen directly, without checking the license fields.
    ''' </summary>
    Private Sub btnLicenceCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLicenceCancel.Click
        ' +++ Überprüfe Lizenz und schließe Anwendung

        abbrechen()

    End Sub

#End Region
End Class

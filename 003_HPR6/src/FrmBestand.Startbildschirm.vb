' Builds the main form's start screen in a fixed order: hide menus, check the licence, open the
' system and client databases, ask for a password where needed, set customer-specific menus, then
' fill the client and person lists from the saved selections. buildStartScreen stops and returns
' False wherever it switches to the licence, password or database tab. The static buildController
' flag limits the one-time setup to calls made before the first fully successful run.
' buildPnlKennwortAbfrage decides which password prompt to show. checkLicence validates and stores
' what the user types on the licence tab. Each programmatic tab switch is wrapped by setting
' alllowTabControlDeselect to True and then back to False, so that flag is True only during the
' switch.
Imports System.Data.OleDb
Imports FastReport
Imports FastReport.Data
Imports System.ComponentModel
Imports System.IO

Partial Friend Class FrmBestand
    Inherits Form

    ''' <summary>
    ''' Returns True only when the end of the main Try is reached; every early stop, and any
    ''' exception caught by the outer handler, yields False. The Finally block calls
    ''' ScreenWait(False, "") on every exit path, including the early Return statements.
    ''' </summary>
    Friend Function buildStartScreen() As Boolean
        ' A Static local keeps its value between calls. It is set to False only just before the
        ' successful Return True, so after any early return the next call repeats all first-call
        ' setup (menu defaults, combo filling, context menus).
        Static buildController As Boolean = True
        Dim mandantOk As Boolean = False
        Dim personOk As Boolean = False

        ' This button is hidden on every call, not only the first one.
        cmdRGZinsVektor.Visible = False
        Try
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The ATZ menu entry and its separator follow interimNurATZ on every call, because
                ' these lines sit outside the first-call block.
                mnuATZMaske.Visible = GlobalVars.interimNurATZ
                sepATZ.Visible = GlobalVars.interimNurATZ
                If buildController Then
                    ' All main menus start hidden. They are made visible again only after the
                    ' licence check passes, further down.
                    mnuExtras.Visible = False
                    mnuSystem.Visible = False
                    mnuPerson.Visible = False
                    mnuMandant.Visible = False
                    mnuBestand.Visible = False
                    mnuDrucken.Visible = False
                    ' Import/export and pension dynamisation are only offered in the development
                    ' environment.
                    mnuImportExportNeu.Visible = GlobalVars.isEntwUmgebung
                    mnuRentenDynamisieren.Visible = GlobalVars.isEntwUmgebung
                    mnuVerrentungsFaktoren.Visible = False
                    mnuTORLALINBausteineHochrechnung.Visible = False
                    mnuBausteine.Visible = False
                    mnuTORLALINCheckIR.Visible = False
                    Berech_RentEnd.Visible = False
                    mnuEliQaExport.Visible = False
                    lstMandanten.Enabled = True
                    lstPersonen.Enabled = True

                    mnuAuswertung.Visible = False
                    mnuAuswertung.Enabled = False
                    mnuAuswBestandsEntw.Visible = False
                    mnuAuswProduktaufteilung.Visible = False
                    ' Example: with glob_Kostenaufteilung True and the first executable present,
                    ' the menu is shown and enabled with both sub-entries. If only
                    ' glob_bestandsHochrechnung is True, or that executable is missing, the menu
                    ' is shown but stays without sub-entries. It is enabled only if auswertung.exe
                    ' exists. If neither flag is set, the menu stays hidden and disabled.
                    If GlobalVars.glob_Kostenaufteilung Or GlobalVars.glob_bestandsHochrechnung Then
                        If File.Exists(Path.Combine(GlobalVars.applicationPath, "HPRKostenzuordnung.exe")) And
                           GlobalVars.glob_Kostenaufteilung Then
                            mnuAuswertung.Visible = True
                            mnuAuswertung.Enabled = True
                            mnuAuswProduktaufteilung.Visible = True
                            mnuAuswBestandsEntw.Visible = True
                        Else
                            mnuAuswertung.Visible = True
                            If File.Exists(Path.Combine(GlobalVars.applicationPath, "auswertung.exe")) = False Then
                                mnuAuswertung.Enabled = False
                            Else
                                mnuAuswertung.Enabled = True
                            End If
                        End If
                    End If
                    ' Visibility depends only on whether the executable exists in the application
                    ' path.
                    If File.Exists(Path.Combine(GlobalVars.applicationPath, "HPRBestandsanalyse.exe")) Then
                        mnuBestandsanalyse.Visible = True
                    Else
                        mnuBestandsanalyse.Visible = False
                    End If

                End If
            Catch ex As Exception

            End Try

            ' Errors in the menu setup above are swallowed, so start-up always reaches this layout
            ' step.
            Try
                'hide menubar and toolbar
                ' If Permissions returns false the menustrip will not be shown. It would not be enabled reasonably anyways.
                disableMenustrip(False)
                ToolStrip1.Enabled = False

                ' Moves the tab control directly onto the form and hides the split container, so
                ' only the tab control is shown. This happens only while the tab control has
                ' another parent, so repeated calls do not move it again.
                If TypeOf tabControl1.Parent Is FrmBestand = False Then

                    ' At startup form BESTAND has not been loaded, the tabcontrol is placed in SplitContainer1.Panel2
                    tabControl1.Parent.Controls.Remove(tabControl1)
                    Me.Controls.Add(tabControl1)
                End If

                SplitContainer1.Visible = False
                resizeTabControl()
            Catch ex As Exception
                show_msg(ex.Message, Nothing, False, MsgBoxStyle.Exclamation)
            End Try

            Try
                ' Only the expired and invalid states stop start-up; ok and any other state fall
                ' through to reveal the main menus.
                Select Case StartModul.checkLicence(General.licenceString)
                    Case StartModul.licenceState.ok ' All is fine
                    ' Example: an expired licence gives red explanatory text, prefilled company
                    ' and user fields, the licence tab in front, and a False result.
                    Case StartModul.licenceState.abgelaufen 'Licence has expired
                        lblLicenceDescription.ForeColor = Color.Red
                        lblLicenceDescription.Text =
                            "Ihre Demolizenz ist abgelaufen." & vbNewLine &
                            "Bitte setzen Sie sich mit uns in Verbindung um eine Folgelizenz zu erhalten." & vbNewLine & vbNewLine &
                            "Falls Sie bereits HPR gekauft haben tragen Sie hier Ihre erworbene Lizenz ein."
                        txtBenutzerFirma.Text = HPRSettings.firma
                        txtBenutzerName.Text = HPRSettings.registrierterBenutzerName
                        alllowTabControlDeselect = True
                        tabControl1.SelectTab(tabPageLizenz)
                        tabControl1.BringToFront()
                        alllowTabControlDeselect = False
                        ' The cursor was set to the wait cursor at the start, so it is reset by
                        ' hand before this early return.
                        Me.Cursor = Cursors.Default
                        Return False
                    Case StartModul.licenceState.ungültig 'Show license tab
                        ' With an empty licence string the label keeps whatever text it already
                        ' had; only a non-empty but rejected licence gets the "not valid" text.
                        If General.licenceString.Length > 0 Then
                            lblLicenceDescription.Text = "Diese Lizenz ist nicht gültig."
                        End If
                        txtBenutzerFirma.Text = HPRSettings.firma
                        txtBenutzerName.Text = HPRSettings.registrierterBenutzerName
                        alllowTabControlDeselect = True
                        tabControl1.SelectTab(tabPageLizenz)
                        tabControl1.BringToFront()
                        alllowTabControlDeselect = False
                        Me.Cursor = Cursors.Default
                        Return False
                    Case Else
                End Select
                ' Reached only when the licence check did not return early, so these menus never
                ' appear without a passing licence.
                mnuSystem.Visible = True
                mnuPerson.Visible = True
                mnuMandant.Visible = True
                mnuBestand.Visible = True
                mnuDrucken.Visible = True
            Catch ex As Exception
                MsgBox("Fehler während der Lizenzprüfung: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                Return False
            End Try

            ' The system databases must open before the client database; if they fail, nothing
            ' further is built.
            If openSYSTEMDatabases() = False Then Return False

            ' On a repeated call an existing connection is reused and openDatabases is skipped.
            ' Past the next block mandantOk is always True, so the later mandantOk block always
            ' runs.
            If GlobalVars.hpr5Conn Is Nothing Then
                mandantOk = False
            Else
                mandantOk = True
            End If
            ' now there is only one database prov in the config file. No need to choose from the combobox
            If mandantOk = False Then
                If Not openDatabases() Then
                    Return False
                End If
                mandantOk = True
            End If


            If buildController Then
                Try
                    ' Errors here are only reported; start-up continues with whatever the combos
                    ' hold.
                    fillCmbsWithConstants()
                Catch ex As Exception
                    MsgBox("Fehler während des Füllens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

                Try
                    ' An empty registered user name means no registration has been entered yet.
                    ' The licence tab is prefilled and start-up stops until the user registers
                    ' through checkLicence.
                    If HPRSettings.registrierterBenutzerName.Trim = "" Then

                        'App. first start show licence tab and take registration input
                        txtLicence.Text = General.licenceString
                        txtBenutzerFirma.Text = HPRSettings.firma
                        txtBenutzerFirma.Text = HPRSettings.firma
                        txtBenutzerName.Text = HPRSettings.registrierterBenutzerName
                        alllowTabControlDeselect = True
                        tabControl1.SelectTab(tabPageLizenz)
                        alllowTabControlDeselect = False
                        Return False
                    End If
                Catch ex As Exception
                    MsgBox("Fehler während der Prüfung von Benutzer: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try
            End If

            Try
                ' Only ACCESS servers get a password prompt. Once kennwortEingabeOk is True, later
                ' calls skip the prompt entirely.
                If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then 'Password check only for access dbases

                    ' Kennwortprüfung
                    If kennwortEingabeOk = False Then

                        ' A False result means a password tab is now showing, so start-up stops
                        ' here. An exception in this block also stops start-up.
                        If buildPnlKennwortAbfrage() = False Then
                            Return False
                        End If

                    End If
                End If

            Catch ex As Exception
                MsgBox("Fehler während der Kennwortprüfung: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                Return False
            End Try
            ' First-call only: sets defaults for the calculation menus, then lets the customer
            ' constant and its version flags in PrConst override them.
            If buildController Then


                ' Steuerelemente VDW-Berechnung
                mnuVerrentungsFaktoren.Visible = False ' diese sind nicht im Demomodus

                mnuTORLALINBausteineHochrechnung.Visible = False

                mnuBausteine.Visible = False
                mnuTORLALINCheckIR.Visible = False
                ' Menüeinträge für das rentenendalter
                Berech_RentEnd.Visible = showRentnerEndalter
                chkMindestversorgung.Visible = True

                'Exchangetable
                mnuEliQaExport.Visible = False

                ' Outside the development environment, Extras and the exchange export are always
                ' hidden here. A customer case below may show them again.
                If isEntwUmgebung = True Then
                Else
                    mnuExtras.Visible = False
                    mnuEliQaExport.Visible = False
                End If
                '-----------------------------------------------


                hideTab(tabVDW)
                ' Several cases show menus only when the matching PrConst version flag is True;
                ' two cases do nothing. Any customer string not listed relabels lblProjektSpez as
                ' a pension levy factor label.
                Select Case PrConst.customer
                    Case "DRATALIA"
                        mnuExtras.Visible = False
                        mnuEliQaExport.Visible = False
                    Case "FENROLOR"
                        addTab(tabVDW)
                    Case "LANNEREN"
                    Case "BRIVOFEN"
                        mnuEliQaExport.Visible = PrConst.BRIVOFENVersion
                        mnuExtras.Visible = PrConst.BRIVOFENVersion Or PrConst.TORLALINVersion
                    Case "TORLALIN"
                        lblProjektSpez.Text = "Lebenserwartung LE"
                        mnuVerrentungsFaktoren.Visible = PrConst.TORLALINVersion
                        mnuTORLALINBausteineHochrechnung.Visible = PrConst.TORLALINVersion
                        mnuBausteine.Visible = PrConst.TORLALINVersion
                        mnuTORLALINCheckIR.Visible = PrConst.TORLALINVersion
                        mnuExtras.Visible = PrConst.BRIVOFENVersion Or PrConst.TORLALINVersion
                    Case "WELVOLIN"
                    Case Else
                        lblProjektSpez.Text = "Rentenumlagefaktor"
                End Select
                If PrConst.customer <> "WELVOLIN" Then
                    If isEntwUmgebung = False Then
                    End If
                End If
            End If
            ' Always True at this point; it can only become False inside the client list branch
            ' further down.
            If mandantOk Then
                'Database is open

                ' Add MyDB Account
                If Not StartModul.addMyDbAccount Then
                    End
                End If

                Try
                    ' The view is built before any list is filled. DoEvents lets the form repaint
                    ' before the slower initialisation that follows.
                    erstelleAnsicht()
                    buildPersonenDatenAnsicht()
                    Application.DoEvents()
                Catch ex As Exception
                    MsgBox("Fehler während des Erstellens der Ansicht: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try


                ' Create the folloing menues only the first time the form is loaded
                If buildController Then
                    Try
                        ' Context menus are created only once, so repeated calls do not add
                        ' duplicates.
                        buildContextMenues()
                    Catch ex As Exception
                        MsgBox("Fehler während des Erstellens des Contextmenus: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    End Try
                End If
                Try
                    ' The calculation basis and system parameters are initialised first, because
                    ' every getSysPar and getDrRGa call below reads from them.
                    rechengrundlagen.rgInit(Nothing)

                    sysparFNC.initSysPar(sqlServer.SQLBestand, Nothing)
                    Try

                        ' For civil-servant licences the federal state and key date come from the
                        ' calculation basis, with "Bund" and PrConst.defStichtag as defaults.
                        ' Otherwise the state is fixed to "Bund", and the 45-service-year table is
                        ' only initialised for civil servants.
                        If GlobalVars.glob_beamt Then
                            _modBundesland.init(rechengrundlagen.getDrRGa("BundesLand", "Bund"), rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag))
                            _45Dienstjahre.init45Dienstjahre()
                        Else
                            _modBundesland.init("Bund", rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag))
                        End If

                        ' Any exception in this inner block is ignored, so missing update data
                        ' never stops the label setup below.
                        If GlobalVars.glob_beamt And rgBesTab Is Nothing Then ' Keine Aktualisierungsabo für Beamte und Versorgungstabelle 

                            MsgBox("Es ist keine Aktualisierungsabonnement mit der Lizenz verknüpft.")
                        End If

                    Catch ex As Exception
                        'Keine Aktualisierungsabo
                    Finally

                    End Try

                    ' The current label text serves as the default when the parameter is not set.
                    lblPersonZusatz1.Text = sysparFNC.getSysPar("BeschriftungZusatz1", lblPersonZusatz1.Text)
                    lblPersonZusatz2.Text = sysparFNC.getSysPar("BeschriftungZusatz2", lblPersonZusatz2.Text)

                    ' Falls back to "Mandant" both when the parameter is missing and when it is
                    ' stored as an empty string.
                    beschriftungMandant = sysparFNC.getSysPar("BeschriftungMandant", "Mandant")
                    If beschriftungMandant = "" Then
                        beschriftungMandant = "Mandant"
                    End If

                Catch ex As Exception
                    MsgBox("Fehler während des Öffnens der Rechengrundlagen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

                ' In remote mode the list columns are not built, and the list filling and
                ' restoring block below is skipped too.
                If isRemote = False Then
                    Try
                        buildLstViewColumns(lstMandanten)
                        buildLstViewColumns(lstPersonen)
                    Catch ex As Exception
                        MsgBox("Fehler während des Aufbauens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")

                    End Try
                End If

                '0 = Simulation, die letzten drei Geschäftsjahre werden berücksichtigt
                '1 = Zeitraum festlegen
                Select Case sysparFNC.getSysPar("Simulation", "")
                    ' Only the exact value "1" selects a user-defined period. Example: a stored
                    ' "0", or no parameter (default ""), reaches Case Else, which sets
                    ' isSimulationBWTab False and rentenDynFJ True.
                    Case "1"
                        isSimulationBWTab = True
                        rentenDynFJ = False
                    Case Else
                        isSimulationBWTab = False
                        rentenDynFJ = True
                End Select

                ' Shows the name of the currently active valuation template.
                strBewertung.Text = "Verfahren: " & HPRSettings.getAktVorlage


                If isRemote = False Then
                    Try
                        ' If the client list cannot be filled, the database tab is shown with a
                        ' message and start-up ends with False.
                        If frmBestandFunc.mandantenFillLstVw() = False Then
                            ' Make hpr5 TabDatenbank Visible


                            lblDatabaseErrorMessage.Text = "Die Mandanten können nicht angezeigt werden"
                            alllowTabControlDeselect = True
                            tabControl1.SelectTab(tabDatenbank)
                            alllowTabControlDeselect = False
                            mandantOk = False
                            Return False
                        End If
                    Catch ex As Exception
                        MsgBox("Fehler während des Anzeigens der Mandantenliste: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    End Try

                    ' Die zuletzt gewählten Personen und Mandanten anzeigen
                    ' Der letzte Mandant wird markiert. Wir wählen hier private lstperson! 
                    Try
                        ' With no clients, the client tab opens with an empty client panel, and
                        ' the person list is cleared instead of restored.
                        If lstMandanten.Items.Count = 0 Then
                            alllowTabControlDeselect = True
                            tabControl1.SelectTab(tabMandant)
                            alllowTabControlDeselect = False
                            datenCacheMP = Nothing
                            fillPnlMandant("")
                            setBerechtigungen()
                            lstPersonen.Items.Clear()
                        Else
                            Dim tmpchar() As Char
                            Dim letztePersonen As String
                            Dim i, j As Integer
                            Dim afld() As String

                            ' The saved settings hold semicolon-separated Tag values. Example:
                            ' "12;;15" splits into "12", "", "15"; the empty entry is skipped.
                            ' Each other entry selects the first list item whose Tag equals it.
                            ' Entries without a match are ignored.
                            letztePersonen = My.Settings.LetztePersonen

                            If My.Settings.LetzteMandanten.Length > 0 Then
                                tmpchar = {";"c}
                                afld = My.Settings.LetzteMandanten.Split(tmpchar)
                                For i = 0 To afld.Length - 1
                                    If afld(i).Length > 0 Then
                                        Try
                                            For j = 0 To lstMandanten.Items.Count - 1
                                                If lstMandanten.Items(j).Tag = afld(i) Then
                                                    lstMandanten.Items(j).Selected = True
                                                    Exit For
                                                End If
                                            Next
                                        Catch ex As Exception

                                        End Try
                                    End If
                                Next
                                'markiere linken Mandantenast 
                                datenCacheMP = Nothing
                                ' datenCacheMP is cleared before showMandant, as it is before
                                ' fillPnlMandant above. The persons are restored after this call,
                                ' against whatever lstPersonen holds by then.
                                showMandant(True)
                            End If

                            'Alle markierten lstpersonen anzeigen
                            If letztePersonen.Length > 0 Then
                                tmpchar = {";"c}
                                afld = letztePersonen.Split(tmpchar)
                                For i = 0 To afld.Length - 1
                                    If afld(i).Length > 0 Then
                                        For j = 0 To lstPersonen.Items.Count - 1
                                            Try
                                                If lstPersonen.Items.Item(j).Tag = afld(i) Then
                                                    lstPersonen.Items.Item(j).Selected = True
                                                    Exit For
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        Next
                                    End If
                                Next
                                showPerson()
                            End If

                            ' This branch has at least one client, so falling back to the first
                            ' item is always possible. Example: none of the saved Tags match, so
                            ' item 0 is selected.
                            If lstMandanten.SelectedItems.Count = 0 Then
                                lstMandanten.Items(0).Selected = True
                                showMandant(True)
                            End If

                        End If
                        ' Saved sort indices are applied last; a failing sort is ignored and
                        ' leaves the current order.
                        Try
                            personenSortieren(My.Settings.PersonSortIndex)
                        Catch ex As Exception

                        End Try


                        Try
                            mandantenSortieren(My.Settings.MandantSortIndex)
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        MsgBox("Fehler während des Markierens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    Finally
                        ' Runs after the list work even if an error occurred, closing the client
                        ' connection only when it is still open.
                        If hpr5Conn.isClosed = False Then
                            hpr5Conn.CloseConn()
                        End If
                    End Try
                End If
                ' E-file support adjusts the report table and restores the saved grid column
                ' widths.
                If GlobalVars.option_eakte Then
                    ggf_update_db(hpr5Conn)
                    sizeGrdEakte()
                End If
            End If
            ' These feature flags are applied on every successful call, not just the first.
            pnlRGAltersVerschiebung.Enabled = GlobalVars.glob_AltersVerschiebung

            mnuSQLServer.Visible = GlobalVars.glob_SQLSERVER
            mnuSQLServerLogin.Visible = GlobalVars.glob_SQLSERVER
            mnuSQLKillDB.Visible = GlobalVars.glob_SQLSERVER
            mnuSQLServerChangePWD.Visible = GlobalVars.glob_SQLSERVER
            mnuSQLServerDBAnlegen.Visible = GlobalVars.glob_SQLSERVER
            mnuSQLBestandOpen.Visible = GlobalVars.glob_SQLSERVER

            cmdZinsKurve.Visible = GlobalVars.glob_zinsvektor
            RechenzinsToolStripMenuItem.Visible = GlobalVars.glob_zinsvektor

            ' Permissions are set up before buildController is cleared. From then on, later calls
            ' skip all first-call blocks.
            buildStartBerechtigungen()
            buildController = False
            Experimentell.experimentelleFeatures()
            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 0: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

        Finally
            ScreenWait(False, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' The setting holds semicolon-separated "name,width" entries, and only the first three are
    ''' used. Example: "A,120;B,80;C,60" gives widths 120, 80 and 60. Any malformed input is
    ''' swallowed, and widths set before the failure stay set.
    ''' </summary>
    Private Sub sizeGrdEakte()
        Dim f() As String
        Dim l As String = My.Settings.lstEakte
        If l = "" Then Exit Sub

        Try
            f = l.Split(";")
            ' The width string is converted implicitly to the column width.
            grdEakte.Columns(0).Width = f(0).Split(",")(1)
            grdEakte.Columns(1).Width = f(1).Split(",")(1)
            grdEakte.Columns(2).Width = f(2).Split(",")(1)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads only the table schema (the 0 = 1 condition returns no rows) and widens ReportTitle to
    ''' 100 characters when it is shorter. Example: a length of 50 triggers the ALTER. A length of
    ''' 100 or more leaves the table unchanged, so repeated calls are harmless.
    ''' </summary>
    Private Sub ggf_update_db(ByVal privconn As clsConn)
        Dim ds As clsMultiDS = New clsMultiDS("select * from EAkteReports where 0 = 1", "eakte", privconn, False, Nothing, False)

        ' The ALTER syntax differs by provider: nvarchar for the SQL client, text(100) for the
        ' other provider.
        If privconn.Provider = providerFactory.AdoNetProvider.SQLClient Then
            If GetFieldLengthFromSchema(ds.DataTable("EAkteReports"), ds, "ReportTitle", False) < 100 Then
                privconn.CallSQL("alter table EAkteReports alter column ReportTitle nvarchar(100)", False, False)
            End If
        Else
            If GetFieldLengthFromSchema(ds.DataTable("EAkteReports"), ds, "ReportTitle", False) < 100 Then
                privconn.CallSQL("alter table EAkteReports alter column ReportTitle text(100)", False, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when no prompt is needed; a False result makes buildStartScreen stop. The
    ''' user password takes priority over the database password. With neither set, permissions are
    ''' applied directly.
    ''' </summary>
    Private Function buildPnlKennwortAbfrage() As Boolean
        If kennwortEingabeOk Then Return True
        txtKennWort.Text = ""

        If HPRSettings.isBenutzerKennwortAktiv Then

            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabPageKennwortEingabe)
            alllowTabControlDeselect = False
            txtKennWortName.Text = HPRSettings.angemeldeterBenutzer
            txtKennWortName.Enabled = True
            lblKennwortEingabeDBKennwortDesc.Visible = False
            lblKennwortEingabeUserKennwortDesc.Visible = True
            ' The user description label is moved onto the database description label's position,
            ' so both texts appear in the same place.
            lblKennwortEingabeUserKennwortDesc.Top = lblKennwortEingabeDBKennwortDesc.Top
            lblKennwortEingabeUserKennwortDesc.Left = lblKennwortEingabeDBKennwortDesc.Left
            Return False
        ElseIf HPRSettings.datenBankKennWort.ToString.Length > 0 Then
            Try

                ' The view is rebuilt and both lists are emptied before the database password tab
                ' is shown.
                erstelleAnsicht()
                lstMandanten.Items.Clear()
                lstPersonen.Items.Clear()


            Catch ex As Exception
                MsgBox("Fehler während des Erstellens der Ansicht: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabPageKennwortEingabe)
            alllowTabControlDeselect = False
            ' DoEvents lets the tab switch finish before focus is set to the password box. The
            ' name field is fixed to the registered user for the database password.
            Application.DoEvents()
            txtKennWortName.Text = HPRSettings.registrierterBenutzerName
            txtKennWortName.Enabled = False
            txtKennWort.Focus()
            lblKennwortEingabeDBKennwortDesc.Visible = True
            lblKennwortEingabeUserKennwortDesc.Visible = False
            Return False
        Else
            HPRSettings.setBerechtigung()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Opens the password management tab in database password mode: the database description is
    ''' shown and the user password description is hidden.
    ''' </summary>
    Private Sub menuSystemKennwort_Click(sender As System.Object, e As System.EventArgs) Handles mnuDatenbankKennwort.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabPageKennwortVerwaltung)
        alllowTabControlDeselect = False

        lblUserKennWtVerwaltung.Visible = False
        lblDBKennwortVerwaltungDescription.Visible = True

    End Sub

    ''' <summary>
    ''' Returns True only when the licence text and user name are non-empty after trimming and the
    ''' module's licence check reports neither expired nor invalid. Only then are the entries stored
    ''' and the licence properties read.
    ''' </summary>
    Private Function checkLicence() As Boolean

        If txtLicence.Text.Trim.Length = 0 Then
            MsgBox("Bitte geben Sie die Lizenz von Ihrer Urkunde in das Feld ein.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            txtLicence.Focus()
            Return False
        End If

        If txtBenutzerName.Text.Trim.Length = 0 Then
            MsgBox("Bitte geben Sie den Benutzernamen an, auf den die Lizenz ausgestellt ist.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            txtBenutzerName.Focus()
            Return False
        End If
        ' Calls the module-level check, not this method. Any state other than expired or invalid
        ' counts as accepted.
        Select Case StartModul.checkLicence(txtLicence.Text.Trim)
            Case StartModul.licenceState.abgelaufen 'Licence has expired
                MsgBox("Diese Lizenz ist abgelaufen.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtLicence.Focus()
                Return False
            Case StartModul.licenceState.ungültig 'Show license tab
                MsgBox("Diese Lizenz ist ungültig.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtLicence.Focus()
                Return False
        End Select

        'Save User Info
        If txtBenutzerFirma.Text.Trim.Length > 0 Then
            HPRSettings.firma = txtBenutzerFirma.Text.Trim()
        End If
        HPRSettings.registrierterBenutzerName = txtBenutzerName.Text.Trim()
        General.licenceString = txtLicence.Text.Trim

        ' The licence properties are read from the stored, trimmed licence string, so they match
        ' exactly what was saved.
        StartModul.readLicenceProperties(General.licenceString)
        Return True
    End Function

End Class

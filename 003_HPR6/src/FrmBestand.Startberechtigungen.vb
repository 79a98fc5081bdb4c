' Sets which menus, toolbar buttons, panels, tabs and input fields of FrmBestand are visible or
' enabled. It decides this from the licensed feature flags in GlobalVars, the user's rights in
' HPRSettings, the customer code in PrConst and the type of the open database connection.
' buildStartBerechtigungen keeps its main block inside one Try, so an exception there shows a
' message box and skips the rest of that block. The IE options, SQL Server password menu,
' development toolbar, import checkboxes and report menus after End Try still run. Some controls
' are assigned more than once, and the last assignment wins, so the order of the statements
' matters.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Imports HPR6.My.Resources
Imports System.IO


Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so Handles clauses can bind to these controls' events;
    ''' buildStartBerechtigungen only sets their Enabled, Visible, Checked or Text properties.
    ''' </summary>
    Private WithEvents ctxElAkte As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tlUpdate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuDBOpen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBeihilfe As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuPrognose As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents tlRechengrundlagen As System.Windows.Forms.ToolStripButton
    Private WithEvents mnuSeparatorBestBer As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuBerechnenSepMa As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuPlanungsBaustein As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBerechnungZA As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuImportExport As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents txtMandantZinsATZ As System.Windows.Forms.TextBox
    Private WithEvents txtMandantZinsBH As System.Windows.Forms.TextBox
    Private WithEvents lblMandantAnrechGesRenteProzCapt As System.Windows.Forms.Label
    Private WithEvents txtMandantZinsVers As System.Windows.Forms.TextBox
    Private WithEvents txt_mp_Gutachten As System.Windows.Forms.TextBox
    Private WithEvents txtMandantHRWert As System.Windows.Forms.TextBox
    Private WithEvents txtMandantAnzRen As System.Windows.Forms.TextBox
    Private WithEvents txtMandantAnrechGesRenteProz As System.Windows.Forms.TextBox
    Private WithEvents lblMandantHRWertCapt As System.Windows.Forms.Label
    Private WithEvents cmb_mp_BundesLand As System.Windows.Forms.ComboBox
    Private WithEvents txtMandantWaisenEA As System.Windows.Forms.TextBox
    Private WithEvents lblBundesLand As System.Windows.Forms.Label
    Private WithEvents lblMandantAnrechGesRenteProz As System.Windows.Forms.Label
    Private WithEvents lblMandantGutachten As System.Windows.Forms.Label
    Private WithEvents lblMandantHRWert As System.Windows.Forms.Label
    Private WithEvents pnlRgFluktuation As System.Windows.Forms.Panel
    Private WithEvents cmbZulage As System.Windows.Forms.ComboBox
    Private WithEvents cmbFamilienZuschlag As System.Windows.Forms.ComboBox
    Private WithEvents cmbBesoldungsGruppe As System.Windows.Forms.ComboBox
    Private WithEvents cmbLaufbahn As System.Windows.Forms.ComboBox
    Private WithEvents optRgfGehaltErrechnen As System.Windows.Forms.RadioButton
    Private WithEvents chkImpRGBeih As System.Windows.Forms.CheckBox
    Private WithEvents chkImpRGPrognose As System.Windows.Forms.CheckBox
    Private WithEvents chkImpElAkte As System.Windows.Forms.CheckBox
    Private WithEvents chkImpRGjubi As System.Windows.Forms.CheckBox
    Private WithEvents pnlEinstellungenMSSQL As System.Windows.Forms.Panel

    ''' <summary>
    ''' Reads only global flags and rights and writes control state, so calling it again re-applies
    ''' the same result, except where it also resets user-visible values such as checkbox states and
    ''' the fluctuation text.
    ''' </summary>
    Private Sub buildStartBerechtigungen()
        Try

            'Rückstellungsgrundlagen
            If GlobalVars.glob_prognose Then
                ' Visibility of the same item is set from the same flag further down, so without
                ' the forecast licence the item ends both disabled and hidden.
                mnuPrognose.Enabled = True
            Else
                mnuPrognose.Enabled = False
            End If

            pnlRgBilmog.Visible = True
            pnlRGBerVariante.Visible = True

            ' Called before the individual items are set, so every Enabled or Visible value
            ' assigned below overrides whatever this call left on those items.
            disableMenustrip(True)
            ToolStrip1.Enabled = True

            pnlOptionenDrucken.Enabled = HPRSettings.berechtigungDrucken
            pnlOptionenBeschrZusatzinfo.Enabled = HPRSettings.berechtigungSpeichern
            mnuBestandDrucken.Enabled = HPRSettings.berechtigungDrucken

            btnInfoOk.Enabled = HPRSettings.berechtigungBestandBerechnen
            ' When only ATZ or only anniversary is licensed, all pension and civil-servant inputs
            ' are locked. For example, with glob_NurJubi true and glob_NurAtz false, the client
            ' ATZ rate field is disabled and the anniversary rate follows glob_Jubilaeum.
            If GlobalVars.glob_NurAtz = True Or GlobalVars.glob_NurJubi = True Then
                txtMandantAnzRen.Enabled = False
                txtMandantHRWert.Enabled = False
                txtMandantWaisenEA.Enabled = False
                txtMandantZinsBH.Enabled = False
                txtMandantZinsVers.Enabled = False
                cmb_mp_BundesLand.Enabled = False
                txtMandantAnrechGesRenteProz.Enabled = False
                pnlRechenGrundLageBeamten.Enabled = False
                txtMandantZinsATZ.Enabled = GlobalVars.glob_NurAtz
                txtZinsJubi.Enabled = GlobalVars.glob_Jubilaeum
                txtZinsATZ.Enabled = GlobalVars.glob_atz
                berech_anzren.Enabled = False
                ' Forces the fluctuation choice to "Keine" and then locks its panel, so these
                ' restricted modes always calculate without fluctuation.
                cmbFluktuation.Text = "Keine"
                pnlRgFluktuation.Enabled = False
            Else
                txtMandantAnzRen.Enabled = True
                txtMandantHRWert.Enabled = True
                txtMandantWaisenEA.Enabled = True
                ' In the full mode the allowance interest field is still tied to the allowance
                ' licence, unlike the other pension fields enabled here.
                txtMandantZinsBH.Enabled = GlobalVars.glob_beih
                txtMandantZinsVers.Enabled = True
                cmb_mp_BundesLand.Enabled = True
                txtMandantAnrechGesRenteProz.Enabled = True
                pnlRechenGrundLageBeamten.Enabled = True
                txtMandantZinsATZ.Enabled = GlobalVars.glob_atz
                berech_anzren.Enabled = True
                txtZinsJubi.Enabled = GlobalVars.glob_Jubilaeum
                txtZinsATZ.Enabled = GlobalVars.glob_atz
                pnlRgFluktuation.Enabled = True
            End If

            mnuDBOpen.Enabled = HPRSettings.berechtigungBestandOpen

            mnuSperrungloeschen.Enabled = HPRSettings.berechtigungSperrungDelete

            mnuBestandBerechnen.Visible = HPRSettings.berechtigungBestandBerechnen
            mnuSeparatorBestBer.Visible = HPRSettings.berechtigungBestandBerechnen

            mnuMandantBerechnen.Visible = HPRSettings.berechtigungBerechnung
            mnuPersonBerechnen.Visible = HPRSettings.berechtigungBerechnung
            mnuBerechnenSepMa.Visible = HPRSettings.berechtigungBerechnung

            ' And binds tighter than Or, and Not applies to the whole comparison, so this reads:
            ' user password active, or (server is not Access and sqlAuthMode is "S"). For example,
            ' an Access database without user passwords takes the Else branch, where only the
            ' database password item can be enabled.
            If HPRSettings.isBenutzerKennwortAktiv() Or Not GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS And PrAllg.sqlAuthMode = "S" Then
                'bei HPR mit sqlServer, selbst unter ACCESS entwickelt
                'oder bei EAkte und sqlServer
                mnuBenutzerKennwortAendern.Enabled = HPRSettings.berechtigungEigenesKWaendern
                ' Exactly one of the two password menus can end enabled: the user password change
                ' in this branch, the database password in the other.
                mnuDatenbankKennwort.Enabled = False
            Else
                'bei HPR mit ACCESS
                'oder EAkte und ACCESS
                mnuBenutzerKennwortAendern.Enabled = False
                mnuDatenbankKennwort.Enabled = HPRSettings.berechtigungDatenbankKW
            End If

            ' User management needs both the BV licence and an empty database password. Any
            ' non-empty database password disables it regardless of the user's right.
            If GlobalVars.glob_BV Then
                If HPRSettings.datenBankKennWort = "" Then
                    mnuBenutzerverwaltung.Enabled = HPRSettings.berechtigungBV
                Else
                    mnuBenutzerverwaltung.Enabled = False
                End If
            Else
                mnuBenutzerverwaltung.Enabled = False
            End If

            If GlobalVars.glob_beih Then
                pnlRgBhT.Enabled = HPRSettings.berechtigungBHTAendern
            End If

            mnuBeihilfe.Enabled = GlobalVars.glob_beih
            ' Assigned unconditionally after the If above, so pnlRgBhT is enabled only when the
            ' allowance licence and the BHT-change right are both present.
            pnlRgBhT.Enabled = GlobalVars.glob_beih AndAlso HPRSettings.berechtigungBHTAendern
            cmbRgBeihilfetarif.Enabled = GlobalVars.glob_beih
            ' Sets Checked rather than Enabled, so every call resets this checkbox to the licence
            ' state and drops any choice the user made before.
            chkRgmntelBeih.Checked = GlobalVars.glob_beih 'addiert Beihilfe zur Entgeltfortzahlung
            chkBeihilfePBetrag.Enabled = GlobalVars.glob_beih
            chkBeihilfeVBetrag.Enabled = GlobalVars.glob_beih
            txtBeihilfePBetrag.Enabled = GlobalVars.glob_beih
            txtBeihilfeVBetrag.Enabled = GlobalVars.glob_beih

            'Rechengrundlagen/Prognose
            mnuPrognose.Visible = GlobalVars.glob_prognose
            cmbRgATZBerech.Enabled = GlobalVars.glob_atz
            chkATZ.Enabled = GlobalVars.glob_atz
            chkRgATZAbfindung.Enabled = GlobalVars.glob_atz
            ' The allowance tab is hidden when neither ATZ nor allowance is licensed, or in
            ' ATZ-only mode. For example, atz true, beih false and NurAtz false leads to addTab.
            If GlobalVars.glob_atz = False And GlobalVars.glob_beih = False Then
                hideTab(tabBeihilfePerson)
            Else
                If GlobalVars.glob_NurAtz Then
                    hideTab(tabBeihilfePerson)
                Else
                    addTab(tabBeihilfePerson)
                End If
            End If

            chkRgmntelBeih.Enabled = GlobalVars.glob_beih
            chkGehaltstrendATZ.Enabled = GlobalVars.glob_atz
            chkGehaltsTrendJubi.Enabled = GlobalVars.glob_Jubilaeum

            If GlobalVars.option_eakte Then
                mnuParameterElAkte.Enabled = HPRSettings.berechtigungParamEakte
                mnuMandantEAkte.Enabled = HPRSettings.berechtigungEakteSehen
                ctxElAkte.Enabled = HPRSettings.berechtigungEakteSehen
                ' Viewing and saving electronic files are separate rights: the menus and context
                ' item follow the view right, the settings panel the save right.
                pnlEinstellungenEakte.Enabled = HPRSettings.berechtigungEakteSpeichern
            Else
                mnuParameterElAkte.Enabled = False
                mnuMandantEAkte.Enabled = False
                ctxElAkte.Enabled = False
                pnlEinstellungenEakte.Enabled = False
            End If

            pnlEinstellungenMSSQL.Enabled = GlobalVars.glob_SQLSERVER

            If Not GlobalVars.option_eakte And Not GlobalVars.option_gutachten Then
                ' This separator is only ever disabled here, never re-enabled, so it keeps its
                ' prior state when either option is licensed.
                mnuMandantEakteGutachtenSep.Enabled = False
            End If

            mnuImportExport.Enabled = HPRSettings.berechtigungImpExp
            mnuBSS.Visible = True
            mnuBSS.Enabled = HPRSettings.berechtigungImpExp
            If GlobalVars.glob_standard = True Then
                mnuBSS.Enabled = False
                ' The universal interface item is assigned again below with Not glob_standard, so
                ' in standard mode it stays disabled whatever the rights.
                mnuUniversalschnittstelleToolStripMenuItem.Enabled = False
            End If
            mnuDatenAusHPR4Importieren.Visible = HPRSettings.berechtigungImpExp
            ' The licence menu is shown either with the licence right or in revision mode.
            mnuLizenz.Visible = HPRSettings.berechtigungLizenz Or GlobalVars.glob_Revision

            'DB-Pflege Menü
            mnuUniversalschnittstelleToolStripMenuItem.Enabled = HPRSettings.berechtigungUniSS AndAlso Not GlobalVars.glob_standard
            ' All three maintenance actions share one right, so they are always enabled or
            ' disabled together.
            mnuDBKomprimieren.Enabled = HPRSettings.berechtigungDBPflege
            mnuDBSichern.Enabled = HPRSettings.berechtigungDBPflege
            mnuDBWiederherstellen.Enabled = HPRSettings.berechtigungDBPflege

            mnuRechenGrundLagen.Enabled = HPRSettings.berechtigungRG
            tlRechengrundlagen.Visible = HPRSettings.berechtigungRG

            mnuRichtTafeln.Enabled = HPRSettings.berechtigungRichttafeln
            mnuOptionen.Enabled = HPRSettings.berechtigungOptionen

            ' With the report option the label and text box are made visible. Without it the Else
            ' branch only disables them and does not hide them.
            If GlobalVars.option_gutachten Then
                mnuMandantGutachten.Enabled = HPRSettings.berechtigungGuta
                ctxMandantGutachten.Enabled = HPRSettings.berechtigungGuta
                mnuGutachtenErstellen.Enabled = HPRSettings.berechtigungGuta
                pnlOptionenGutachten.Enabled = HPRSettings.berechtigungGuta
                lblMandantGutachten.Visible = True
                txt_mp_Gutachten.Visible = True
                txtProjektSpez.Enabled = True  'normalerweise immer
            Else
                mnuMandantGutachten.Enabled = False
                ctxMandantGutachten.Enabled = False
                pnlOptionenGutachten.Enabled = False
                mnuGutachtenErstellen.Enabled = False
                mnuGutachtenSeparator.Enabled = False
                lblMandantGutachten.Enabled = False
                txt_mp_Gutachten.Enabled = False
                ' Without the report option, the project field depends on PrConst.TORLALINVersion
                ' instead of being always enabled.
                txtProjektSpez.Enabled = PrConst.TORLALINVersion
            End If


            'Beamte
            cmb_mp_BundesLand.Visible = GlobalVars.glob_beamt
            ' These client fields for civil servants, and their calculation-basis panel, are shown
            ' only with the civil-servant licence.
            lblBundesLand.Visible = GlobalVars.glob_beamt
            txtMandantAnrechGesRenteProz.Visible = GlobalVars.glob_beamt
            lblMandantAnrechGesRenteProz.Visible = GlobalVars.glob_beamt
            lblMandantAnrechGesRenteProzCapt.Visible = GlobalVars.glob_beamt
            txtMandantHRWert.Visible = GlobalVars.glob_beamt
            lblMandantHRWert.Visible = GlobalVars.glob_beamt
            lblMandantHRWertCapt.Visible = GlobalVars.glob_beamt

            pnlRechenGrundLageBeamten.Visible = GlobalVars.glob_beamt

            ' Revision mode only disables these panels and never enables them, so outside revision
            ' mode they keep their earlier state.
            If GlobalVars.glob_Revision Then
                grpVersorgungsart.Enabled = False
                pnlBVAccess.Enabled = False
                pnlImpExp.Enabled = False
                pnlBSS.Enabled = False
            End If

            cmbRGJubi.Enabled = GlobalVars.glob_Jubilaeum
            chkJubiRatierlich.Enabled = GlobalVars.glob_Jubilaeum
            ' Clears the ratable option when anniversaries are unlicensed, so a stale check cannot
            ' survive on a disabled box.
            If GlobalVars.glob_Jubilaeum = False Then chkJubiRatierlich.Checked = False

            ' And binds tighter than AndAlso, so the file is checked only when the licence and the
            ' save right are both true. Visible copies Enabled, so an unusable item is hidden.
            mnuPlanungsBaustein.Enabled = GlobalVars.glob_Planungsbaustein And HPRSettings.berechtigungSpeichern AndAlso File.Exists(Path.Combine(GlobalVars.applicationPath, "Planungsbaustein.exe"))
            mnuPlanungsBaustein.Visible = mnuPlanungsBaustein.Enabled

            Select Case PrConst.customer
                ' For the listed customer codes the export item is always hidden. For all other
                ' codes it needs the save right and HPRExport.exe in the application path.
                Case "rennetia", "galrilor", "evvolix", "belvetec"
                    mnuExportbaustein.Visible = False
                Case Else
                    mnuExportbaustein.Visible = HPRSettings.berechtigungSpeichern AndAlso File.Exists(Path.Combine(GlobalVars.applicationPath, "HPRExport.exe"))
            End Select
            'Rev 1406
            optRgfGehaltErrechnen.Enabled = True
            ' Enabled on every call regardless of licence flags, after all the conditional
            ' settings above.
            cmbLaufbahn.Enabled = True
            cmbZulage.Enabled = True
            cmbBesoldungsGruppe.Enabled = True
            cmbFamilienZuschlag.Enabled = True
            ' Ende Rev. 1406
        Catch ex As Exception
            ' Reached for any exception in the block above; the statements after it in the Try are
            ' skipped, but the code after End Try still runs.
            MsgBox("Fehler in Zeile 3011: " & ex.Message, MsgBoxStyle.Exclamation,
               "HPR Pensionsrückstellung")
        End Try

        ' Runs outside the Try, so these IE controls are hidden on every call and then shown only
        ' for the age-shift licence combined with one of the listed customer codes.
        cmbIEKVBWUmsetzung.Visible = False
        lblIEKVBWLogik.Visible = False
        lblIEKVBWGebJahr.Visible = False
        txtIEKVBWGebJahr.Visible = False

        If GlobalVars.glob_AltersVerschiebung = True AndAlso (PrConst.customer = "ZENLEZO" Or PrConst.customer = "RALDETO" Or PrConst.customer = "GALRILOR") Then
            cmbIEKVBWUmsetzung.Visible = True
            lblIEKVBWLogik.Visible = True
            lblIEKVBWGebJahr.Visible = True
            txtIEKVBWGebJahr.Visible = True

            ' Rebuilding the list on each call keeps repeated calls from adding duplicate entries.
            ' The empty first entry lets the stored selection be blank.
            cmbIEKVBWUmsetzung.Items.Clear()
            cmbIEKVBWUmsetzung.Items.Add("")

            cmbIEKVBWUmsetzung.Items.Add("ZENLEZO Amortisation")
            cmbIEKVBWUmsetzung.Text = My.Settings.IELogik
            ' Restores the last saved birth-year value, falling back to "1980" when the stored
            ' text is empty.
            If My.Settings.IEText <> "" Then
                txtIEKVBWGebJahr.Text = My.Settings.IEText
            Else
                txtIEKVBWGebJahr.Text = "1980"
            End If
        End If


        If GlobalVars.glob_RTModify = True Then
            mnuRTmod.Enabled = True
        Else
            mnuRTmod.Enabled = False
        End If

        ' Runs only in the development environment and passes the system-table connection to
        ' ImpExp.upgradeFldInfo.
        If GlobalVars.isEntwUmgebung Then
            ImpExp.upgradeFldInfo(systemTabellen.hpr5SystemConn)
        End If

        ' The password-change and kill-database items are disabled for Access. For SQL Server they
        ' depend on how the connection authenticates.
        If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            mnuSQLServerChangePWD.Enabled = False
            mnuSQLServerChangePWD.Text = "Kennwort ändern - Access"
            mnuSQLKillDB.Enabled = False
        Else

            ' An "SSPI" substring in the connection string means Windows integrated login, so
            ' there is no SQL password to change. The ampersand in the other caption sets the menu
            ' access key.
            If GlobalVars.hpr5Conn.ConnStr.IndexOf("SSPI") > -1 Then
                mnuSQLServerChangePWD.Enabled = False
                mnuSQLServerChangePWD.Text = "Kennwort ändern - Windows Anmeldung"
            Else
                mnuSQLServerChangePWD.Enabled = True
                mnuSQLServerChangePWD.Text = "&Kennwort ändern"
            End If
            mnuSQLKillDB.Enabled = True
        End If

        If PrConst.customer = "LANNEREN" Then
            ' These delete items are only made visible here and never hidden, so for other
            ' customers they keep their prior visibility.
            mnuBestandDeleteMandanten.Visible = True
            mnuBestandDeletePersonen.Visible = True
            mnuBestandDeleteSep.Visible = True
        End If

        ' Enabled when either the anniversary licence or the anniversary-only mode is set.
        mnuSystemJubiDaten.Enabled = (GlobalVars.glob_Jubilaeum Or GlobalVars.glob_NurJubi)
        ' Depends only on the bestand.hpr file under the Daten folder of the program data path.
        ' The open-holdings right is combined with this further down.
        If File.Exists(General.getProgramData() & "\Daten\bestand.hpr") Then
            mnuACCNeuerBestand.Enabled = True

        Else
            mnuACCNeuerBestand.Enabled = False
        End If

        ' The electronic-file viewer navigation buttons are shown only in the development
        ' environment.
        tlEakteFirst.Visible = GlobalVars.isEntwUmgebung
        tlEakteLast.Visible = GlobalVars.isEntwUmgebung
        tlEaktePrev.Visible = GlobalVars.isEntwUmgebung
        tlEakteNext.Visible = GlobalVars.isEntwUmgebung
        tlEakteFitToHeight.Visible = GlobalVars.isEntwUmgebung
        tlEakteFitToWidth.Visible = GlobalVars.isEntwUmgebung
        tlEakteRotateLeft.Visible = GlobalVars.isEntwUmgebung
        tlEakteRotateRight.Visible = GlobalVars.isEntwUmgebung
        tlEakteZoomIn.Visible = GlobalVars.isEntwUmgebung
        tlEakteZoomOut.Visible = GlobalVars.isEntwUmgebung

        ' The electronic-file import box is unchecked on every call, and its Enabled state follows
        ' the report option.
        chkImpElAkte.Checked = False
        chkImpElAkte.Enabled = GlobalVars.option_gutachten
        chkImpRGBeih.Enabled = GlobalVars.glob_beih

        chkImpRGjubi.Enabled = GlobalVars.glob_Jubilaeum
        chkImpRGPrognose.Enabled = GlobalVars.glob_prognose

        'vektoren berechnen
        mnuVektorenBerechnen.Enabled = HPRSettings.berechtigungSpeichern

        ' Must stay after the file-exists check above, because it combines that result with the
        ' open-holdings right. Moving it earlier would lose the file condition.
        mnuACCNeuerBestand.Enabled = mnuACCNeuerBestand.Enabled AndAlso HPRSettings.berechtigungBestandOpen

        mnuVekBerMandant.Enabled = HPRSettings.berechtigungSpeichern
        ctxMandantVektorenBerechnen.Enabled = HPRSettings.berechtigungSpeichern
        mnuBerechnungZA.Enabled = HPRSettings.berechtigungSpeichern

        ' In revision mode the report and support menus are disabled, and the update button
        ' follows the save right.
        mnuReports.Enabled = Not GlobalVars.glob_Revision
        mnuHilfeSupport.Enabled = Not GlobalVars.glob_Revision
        tlUpdate.Enabled = HPRSettings.berechtigungSpeichern


    End Sub

End Class

' Das Hauptfenster: Anlegen und Anordnen aller Steuerelemente, die der Code von FrmBestand deklariert und verwendet.
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Public Sub New()

        InitializeComponent()

        frmBestandFunc.frmNew()

        frmBestandFunc.globFrmBestand = Me

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBestand))
        Dim btnIEAbbrechen As System.Windows.Forms.Button
        Dim btnTextDatei As System.Windows.Forms.Button
        Dim btnBSSAbbrechen As System.Windows.Forms.Button
        Dim lblBSSINFO As System.Windows.Forms.Label
        Dim btnBSSImportDatei As System.Windows.Forms.Button
        Dim cmdBssVorlage As System.Windows.Forms.Button
        Dim pnlATZArt As System.Windows.Forms.Panel
        Dim lbl_txtKennWortName As System.Windows.Forms.Label
        Dim lbl_txtKennWort As System.Windows.Forms.Label
        Dim lblElektronischeAkte As System.Windows.Forms.Label
        Dim lbl_cmbEinstellungenScanner As System.Windows.Forms.Label
        Dim lblSqlServer As System.Windows.Forms.Label
        Dim lbl_txtEinstellungenDefSqlServer As System.Windows.Forms.Label
        Dim lbl_cmbMode As System.Windows.Forms.Label
        Dim lbl_txtLicence As System.Windows.Forms.Label
        Dim lbl_txtBenutzerName As System.Windows.Forms.Label
        Dim lbl_txtBenutzerFirma As System.Windows.Forms.Label
        Dim lbl_txt_mp_Mitglied As System.Windows.Forms.Label
        Dim lbl_txt_mp_OrgEinh As System.Windows.Forms.Label
        Dim lbl_txt_mp_Name As System.Windows.Forms.Label
        Dim lbl_cmbMandantBewertungsverfahren As System.Windows.Forms.Label
        Dim lbl_cmb_mp_BilMon As System.Windows.Forms.Label
        Dim lbl_cmbMandantFinBeg As System.Windows.Forms.Label
        Dim lbl_cmbMandantZins As System.Windows.Forms.Label
        Dim lbl_txtMandantZinsVers As System.Windows.Forms.Label
        Dim lbl_txtMandantZinsBH As System.Windows.Forms.Label
        Dim lbl_txtMandantZinsATZ As System.Windows.Forms.Label
        Dim lbl_txtMandantRenteAb As System.Windows.Forms.Label
        Dim lbl_txtMandantWaisenEA As System.Windows.Forms.Label
        Dim lbl_txtMandantAnzRen As System.Windows.Forms.Label
        Dim lblBildschirmaufteilung As System.Windows.Forms.Label
        Dim lblErgebnisansicht As System.Windows.Forms.Label
        Dim lblDrucken As System.Windows.Forms.Label
        Dim lbl_cmbMnuPrint As System.Windows.Forms.Label
        Dim lbl_txtOptionenAnzJahre As System.Windows.Forms.Label
        Dim lblFarben As System.Windows.Forms.Label
        Dim lblGruppe As System.Windows.Forms.Label
        Dim lblHervorhebung As System.Windows.Forms.Label
        Dim lblBeschriftungen As System.Windows.Forms.Label
        Dim lbl_txtOptBeschriftungMandant As System.Windows.Forms.Label
        Dim lbl_txtOptionenZusatz1 As System.Windows.Forms.Label
        Dim lbl_txtOptionenZusatz2 As System.Windows.Forms.Label
        Dim lblGutachten As System.Windows.Forms.Label
        Dim lbl_txtRgReportGuta As System.Windows.Forms.Label
        Dim lbl_cmbGutaPrinter As System.Windows.Forms.Label
        Dim lblSupport As System.Windows.Forms.Label
        Dim lbl_txtEmailAdresse As System.Windows.Forms.Label
        Dim lblBerichte As System.Windows.Forms.Label
        Dim lbl_cmbBewertungsVerfahren As System.Windows.Forms.Label
        Dim lbl_txtRgBerech_STG As System.Windows.Forms.Label
        Dim lbl_Combo_RT As System.Windows.Forms.Label
        Dim lbl_cmbRgBilmon As System.Windows.Forms.Label
        Dim lbl_Berech_AktEnd As System.Windows.Forms.Label
        Dim lbl_Berech_RentEnd As System.Windows.Forms.Label
        Dim lbl_Berech_WaiEnd As System.Windows.Forms.Label
        Dim lbl_berech_anzren As System.Windows.Forms.Label
        Dim lbl_cmbdynart As System.Windows.Forms.Label
        Dim lbl_cmbanspgew As System.Windows.Forms.Label
        Dim lbl_txtZinsVers As System.Windows.Forms.Label
        Dim lbl_txtZinsBH As System.Windows.Forms.Label
        Dim lbl_txtZinsATZ As System.Windows.Forms.Label
        Dim lbl_cmbRgATZBerech As System.Windows.Forms.Label
        Dim lbl_cmbRgBeihilfetarif As System.Windows.Forms.Label
        Dim lblFluktuation As System.Windows.Forms.Label
        Dim lbl_cmbFluktuation As System.Windows.Forms.Label
        Dim lbl_txtRgFlukWahrscheinlichkeit As System.Windows.Forms.Label
        Dim lbl_txtRgFLukEndAlter As System.Windows.Forms.Label
        Dim lblTrends As System.Windows.Forms.Label
        Dim lbl_txtRGBilmogGehaltstrend As System.Windows.Forms.Label
        Dim lbl_cmbMntelVersorgung As System.Windows.Forms.Label
        Dim lblBeamte As System.Windows.Forms.Label
        Dim lbl_cmbRGBundesLand As System.Windows.Forms.Label
        Dim lbl_cmbBesTabelle As System.Windows.Forms.Label
        Dim lbl_Berech_MaxAnrRente_EUR As System.Windows.Forms.Label
        Dim lbl_Berech_AnrSV As System.Windows.Forms.Label
        Dim lbl_berech_hblproz As System.Windows.Forms.Label
        Dim lbl_txtRgEndalterFWB As System.Windows.Forms.Label
        Dim lbl_cmbErmittlungGRV As System.Windows.Forms.Label
        Dim lbl_txtpfad As System.Windows.Forms.Label
        Dim lbl_txtstellen As System.Windows.Forms.Label
        Dim lbl_txtElAkteDatum As System.Windows.Forms.Label
        Dim lbl_txtEakteInhalt As System.Windows.Forms.Label
        Dim lbl_txtEakteDatei As System.Windows.Forms.Label
        Dim lbl_cmbSchemaName As System.Windows.Forms.Label
        Dim lbl_txtTextDatei As System.Windows.Forms.Label
        Dim lbl_txtLogDatei As System.Windows.Forms.Label
        Dim lbl_txtSql As System.Windows.Forms.Label
        Dim lbl_chklbIEVersorgungsart As System.Windows.Forms.Label
        Dim lbl_chklbIEGruppen As System.Windows.Forms.Label
        Dim lbl_txtBSSImportDatei As System.Windows.Forms.Label
        Dim lbl_cmbUmsetzungslogik As System.Windows.Forms.Label
        Dim lbl_cmbBSSDatenBankLoeschen As System.Windows.Forms.Label
        Dim lbl_cmbBSSFehlendeMandanten As System.Windows.Forms.Label
        Dim lblSonstiges As System.Windows.Forms.Label
        Dim lbl_cmbSonstArab As System.Windows.Forms.Label
        Dim lbl_txtMindestalterEintritt As System.Windows.Forms.Label
        Dim lbl_txtMindestalterAnr As System.Windows.Forms.Label
        Dim lblFeuerwehrbeamte As System.Windows.Forms.Label
        Dim lbl_txtfeu_arab As System.Windows.Forms.Label
        Dim lbl_txtfeu_svanr As System.Windows.Forms.Label
        Dim lbl_txtfeu_zurech As System.Windows.Forms.Label
        Dim lblAltersgeld As System.Windows.Forms.Label
        Dim lbl_txtBSSAGEAbschlaege As System.Windows.Forms.Label
        Dim lbl_txtBSSAGEIR As System.Windows.Forms.Label
        Dim lbl_txtBSSAGEHR As System.Windows.Forms.Label
        Dim lbl_txtBSSAGEStg As System.Windows.Forms.Label
        Dim lblErgebnis As System.Windows.Forms.Label
        Dim lbl_txtBSSErgDSGelesen As System.Windows.Forms.Label
        Dim lbl_txtBSSErgSaetzeOK As System.Windows.Forms.Label
        Dim lbl_txtBSSErgFehlerhaft As System.Windows.Forms.Label
        Dim lbl_txtBSSErgNeu As System.Windows.Forms.Label
        Dim lbl_txtBSSErgAktualisiert As System.Windows.Forms.Label
        Dim lbl_txtBSSErgNichtZuUebernehmen As System.Windows.Forms.Label
        Dim lbl_cmbSuchenPerson As System.Windows.Forms.Label
        Dim lbl_cmbSuchenStatus As System.Windows.Forms.Label
        Dim lbl_chkLBFilterVersorgungsart As System.Windows.Forms.Label
        Dim lbl_chkLBFilterPersonengruppe As System.Windows.Forms.Label
        Dim lbl_cmbSuchenMandant As System.Windows.Forms.Label
        Dim lbl_txtBeihlfeTarif As System.Windows.Forms.Label
        Dim lbl_cmbBhtTabellen As System.Windows.Forms.Label
        Dim lbl_txtRGTarifWABeihM As System.Windows.Forms.Label
        Dim lbl_txtRGTarifWABeihW As System.Windows.Forms.Label
        Dim lbl_txtRGTarifIrBeihM As System.Windows.Forms.Label
        Dim lbl_txtRGTarifIrBeihW As System.Windows.Forms.Label
        Dim lbl_grdBeihAlternativVers As System.Windows.Forms.Label
        Dim lbl_grdBeihAlternativAng As System.Windows.Forms.Label
        Dim lbl_txtHinweisPrognose As System.Windows.Forms.Label
        Dim lbl_txtRTmodqxaa As System.Windows.Forms.Label
        Dim lbl_txtRTmodix As System.Windows.Forms.Label
        Dim lbl_txtRTmodqxi As System.Windows.Forms.Label
        Dim lbl_txtRtModqxr As System.Windows.Forms.Label
        Dim lbl_txtRtModqxw As System.Windows.Forms.Label
        Dim lbl_txtRtModhx As System.Windows.Forms.Label
        Dim lbl_txtRTmodsx As System.Windows.Forms.Label
        Dim lbl_txtRtModyx As System.Windows.Forms.Label
        Dim lbl_txtRTAltersverschiebung As System.Windows.Forms.Label
        Dim lbl_txtModRtProjektionEnde As System.Windows.Forms.Label
        Dim lbl_txtRTmodTrendJahre As System.Windows.Forms.Label
        Dim lbl_txtPersonNummer As System.Windows.Forms.Label
        Dim lbl_txtPersonName As System.Windows.Forms.Label
        Dim lbl_lblAendDatum As System.Windows.Forms.Label
        Dim lbl_txtGebDat As System.Windows.Forms.Label
        Dim lbl_cmbVersorgungsart As System.Windows.Forms.Label
        Dim lbl_cmbPersonenGruppe As System.Windows.Forms.Label
        Dim lbl_cmbLaufbahn As System.Windows.Forms.Label
        Dim lbl_cmbATZArt As System.Windows.Forms.Label
        Dim lbl_txtVertragsDatum As System.Windows.Forms.Label
        Dim lbl_txtBeginnArbeitsPhase As System.Windows.Forms.Label
        Dim lbl_txtRentenEintritt As System.Windows.Forms.Label
        Dim lbl_txtZinsFuss As System.Windows.Forms.Label
        Dim lbl_txtSVBeitraege As System.Windows.Forms.Label
        Dim lbl_txtAufstockungsBetrag As System.Windows.Forms.Label
        Dim lbl_txtZusatzBeitragGRV As System.Windows.Forms.Label
        Dim lbl_txtEinmalAufwand As System.Windows.Forms.Label
        Dim lbl_txtATZAnzZahlungen As System.Windows.Forms.Label
        Dim lbl_txtUbergangsJahr As System.Windows.Forms.Label
        Dim lbl_txtTWUbergang As System.Windows.Forms.Label
        Dim lbl_txtTWFolgejahr As System.Windows.Forms.Label
        Dim lbl_txtVDWDatVO As System.Windows.Forms.Label
        Dim lbl_txtVDWDatBeginnRente As System.Windows.Forms.Label
        Dim lbl_txtVDWNach1 As System.Windows.Forms.Label
        Dim lbl_txtVDWUnverfallbar As System.Windows.Forms.Label
        Dim lbl_txtVDWNach2 As System.Windows.Forms.Label
        Dim lbl_txtVDWWRente As System.Windows.Forms.Label
        Dim lbl_txtVDWNach3 As System.Windows.Forms.Label
        Dim lbl_txtVDWWZinsaufwand As System.Windows.Forms.Label
        Dim lbl_txtImpRGDatei As System.Windows.Forms.Label
        Dim lbl_cmbJubiAllgemein As System.Windows.Forms.Label
        Me.ctxMandantBerechnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxMandantDrucken = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonenDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonSpalten = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolDrucken = New System.Windows.Forms.ToolStripButton()
        Me.mnuMandantKopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabDatenbank = New System.Windows.Forms.TabPage()
        Me.txtBezIrWert = New System.Windows.Forms.TextBox()
        Me.txtBezRenteAb = New System.Windows.Forms.TextBox()
        Me.txtRgfGehaltEingabe = New System.Windows.Forms.TextBox()
        Me.cmbStgWertArt = New System.Windows.Forms.ComboBox()
        Me.txtStgWert = New System.Windows.Forms.TextBox()
        Me.txtHrWert = New System.Windows.Forms.TextBox()
        Me.cmbHrWertArt = New System.Windows.Forms.ComboBox()
        Me.cmbIrWertArt = New System.Windows.Forms.ComboBox()
        Me.txtIrWert = New System.Windows.Forms.TextBox()
        Me.txtArWert = New System.Windows.Forms.TextBox()
        Me.cmbArWertArt = New System.Windows.Forms.ComboBox()
        Me.txtGebDat = New System.Windows.Forms.TextBox()
        Me.cmbGeschlecht = New System.Windows.Forms.ComboBox()
        Me.pnlATZDatum = New System.Windows.Forms.Panel()
        Me.pnlATZBetrag = New System.Windows.Forms.Panel()
        Me.txtIrhWert = New System.Windows.Forms.TextBox()
        Me.txtArhWert = New System.Windows.Forms.TextBox()
        Me.cmbIrhWertArt = New System.Windows.Forms.ComboBox()
        Me.cmbArhWertArt = New System.Windows.Forms.ComboBox()
        Me.txtATZHerkunft = New System.Windows.Forms.TextBox()
        Me.txtZinsFuss = New System.Windows.Forms.TextBox()
        Me.txtRentenEintritt = New System.Windows.Forms.TextBox()
        Me.txtBeginnFreistellungsPhase = New System.Windows.Forms.TextBox()
        Me.txtBeginnArbeitsPhase = New System.Windows.Forms.TextBox()
        Me.txtVertragsDatum = New System.Windows.Forms.TextBox()
        Me.txtATZAnzZahlungen = New System.Windows.Forms.TextBox()
        Me.txtAufstockungsBetrag = New System.Windows.Forms.TextBox()
        Me.txtEinmalAufwand = New System.Windows.Forms.TextBox()
        Me.txtZusatzBeitragGRV = New System.Windows.Forms.TextBox()
        Me.txtSVBeitraege = New System.Windows.Forms.TextBox()
        Me.txtBruttoTz = New System.Windows.Forms.TextBox()
        Me.cmbMandantBewertungsverfahren = New System.Windows.Forms.ComboBox()
        Me.cmbMandantFinBeg = New System.Windows.Forms.ComboBox()
        Me.cmbMandantZins = New System.Windows.Forms.ComboBox()
        Me.txtMandantRenteAb = New System.Windows.Forms.TextBox()
        Me.txt_mp_OrgEinh = New System.Windows.Forms.TextBox()
        Me.lblMandantBearbeitenHeader = New System.Windows.Forms.Label()
        Me.txtMandantHinweis = New System.Windows.Forms.TextBox()
        Me.txt_mp_Strasse = New System.Windows.Forms.TextBox()
        Me.txt_mp_Ort = New System.Windows.Forms.TextBox()
        Me.txt_mp_Plz = New System.Windows.Forms.TextBox()
        Me.lblMandantHinweis = New System.Windows.Forms.Label()
        Me.strBewertung = New System.Windows.Forms.ToolStripLabel()
        Me.txtLicence = New System.Windows.Forms.TextBox()
        Me.btnSterbeGeld = New System.Windows.Forms.Button()
        Me.chkStgJN = New System.Windows.Forms.CheckBox()
        Me.chkHrJN = New System.Windows.Forms.CheckBox()
        Me.chkIrAbgekuerzt = New System.Windows.Forms.CheckBox()
        Me.chkIrJN = New System.Windows.Forms.CheckBox()
        Me.chkArJN = New System.Windows.Forms.CheckBox()
        Me.lblRenteAb = New System.Windows.Forms.Label()
        Me.txtVwWert = New System.Windows.Forms.TextBox()
        Me.cmbVermoegensWert = New System.Windows.Forms.ComboBox()
        Me.chkVwJN = New System.Windows.Forms.CheckBox()
        Me.mnuProgAlleDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProgDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPersonSuchenZurListe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestandBerechnenZurListe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMandantBerechnZurListe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPersonBerechnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRTmod = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlSeparatorDBACCESS = New System.Windows.Forms.ToolStripSeparator()
        Me.tlSeparatorKennwort = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBestandDeletePersonen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestandDeleteMandanten = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestandDeleteSep = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSystemJubiDaten = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAktOhneInt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuACCNeuerBestand = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpRG = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAuswBestandsEntw = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAuswProduktaufteilung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSQLServerChangePWD = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSQLKillDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.RechenzinsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbxCurrentImageIndex = New System.Windows.Forms.ToolStripLabel()
        Me.tbxTotalImageNum = New System.Windows.Forms.ToolStripLabel()
        Me.toolBarEakte = New System.Windows.Forms.ToolStrip()
        Me.tlEakteFirst = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteNext = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteLast = New System.Windows.Forms.ToolStripButton()
        Me.tlEaktePrev = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.mnuRepair = New System.Windows.Forms.ToolStripMenuItem()
        Me.PAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeperatorPinned = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSQLServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSQLServerLogin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSQLBestandOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSQLDatenAusACC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSQLServerDBAnlegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVektorenBerechnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVekBerMandant = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReports = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHilfeSupport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportbaustein = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxMandantsuchen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator40 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMandantPersonenInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxMandantVektorenBerechnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPersonDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportExportNeu = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellungenÄndernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRentenDynamisieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonFiltern = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuBeihAlternativ = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.chkIEMandantenAnlegen = New System.Windows.Forms.CheckBox()
        Me.opt_genauesalter = New System.Windows.Forms.RadioButton()
        Me.opt_vtalter = New System.Windows.Forms.RadioButton()
        Me.tabStart = New System.Windows.Forms.TabPage()
        Me.tabPageKennwortEingabe = New System.Windows.Forms.TabPage()
        Me.tabPageKennwortVerwaltung = New System.Windows.Forms.TabPage()
        Me.txtOptBeschriftungMandant = New System.Windows.Forms.TextBox()
        Me.txtOptionenZusatz2 = New System.Windows.Forms.TextBox()
        Me.txtOptionenZusatz1 = New System.Windows.Forms.TextBox()
        Me.tabJubi = New System.Windows.Forms.TabPage()
        Me.tabEinstellungen = New System.Windows.Forms.TabPage()
        Me.chkGutaDruck = New System.Windows.Forms.CheckBox()
        Me.cmbGutaPrinter = New System.Windows.Forms.ComboBox()
        Me.txtRgReportGuta = New System.Windows.Forms.TextBox()
        Me.chkOptDuplex = New System.Windows.Forms.CheckBox()
        Me.cmbMnuPrint = New System.Windows.Forms.ComboBox()
        Me.txtOptionenAnzJahre = New System.Windows.Forms.TextBox()
        Me.optSortierungPersonNummer = New System.Windows.Forms.RadioButton()
        Me.optSortierungPersonName = New System.Windows.Forms.RadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.optAnsicht4 = New System.Windows.Forms.RadioButton()
        Me.optAnsicht1 = New System.Windows.Forms.RadioButton()
        Me.optAnsicht3 = New System.Windows.Forms.RadioButton()
        Me.optAnsicht2 = New System.Windows.Forms.RadioButton()
        Me.cmbRgFluktESTG = New System.Windows.Forms.ComboBox()
        Me.lblBesTab = New System.Windows.Forms.Label()
        Me.txtRechnerisch = New System.Windows.Forms.TextBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cmbJubiAllgemein = New System.Windows.Forms.ComboBox()
        Me.chkEinstellungenUpdatesOnStart = New System.Windows.Forms.CheckBox()
        Me.chkEinstellungenShowScannerDialog = New System.Windows.Forms.CheckBox()
        Me.txtEinstellungenDefSqlServer = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.optKuerzErrechnen = New System.Windows.Forms.RadioButton()
        Me.lblDatabaseErrorMessage = New System.Windows.Forms.Label()
        Me.txtRechengrundlagen = New System.Windows.Forms.Label()
        Me.lblRechenergebnis = New System.Windows.Forms.Label()
        Me.ContextMenuGrdErgebnis = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxEAkteScannen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxEAkteHinzufuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkPrognoseZumStichtag = New System.Windows.Forms.CheckBox()
        Me.cmbFluktuation = New System.Windows.Forms.ComboBox()
        Me.Label121 = New System.Windows.Forms.Label()
        Me.txtRgFlukWahrscheinlichkeit = New System.Windows.Forms.TextBox()
        Me.txtRgFLukEndAlter = New System.Windows.Forms.TextBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.chkRgmntelBeih = New System.Windows.Forms.CheckBox()
        Me.cmbMntelVersorgung = New System.Windows.Forms.ComboBox()
        Me.pnlRgBilmog = New System.Windows.Forms.Panel()
        Me.chkRgGhTechRentner = New System.Windows.Forms.CheckBox()
        Me.chkRgGHKapital = New System.Windows.Forms.CheckBox()
        Me.chkTrendBeih = New System.Windows.Forms.CheckBox()
        Me.txtRGBilmogRententrend = New System.Windows.Forms.TextBox()
        Me.chkRgGhEhAktive = New System.Windows.Forms.CheckBox()
        Me.chkGehaltstrendATZ = New System.Windows.Forms.CheckBox()
        Me.chkGehaltsTrendJubi = New System.Windows.Forms.CheckBox()
        Me.lblRGRentenTrend = New System.Windows.Forms.Label()
        Me.txtRGBilmogGehaltstrend = New System.Windows.Forms.TextBox()
        Me.pnlRechenGrundLageBeamten = New System.Windows.Forms.Panel()
        Me.chkRGAmtszeitBeachten = New System.Windows.Forms.CheckBox()
        Me.optDominanzAnrechnung = New System.Windows.Forms.RadioButton()
        Me.chkRG45Dienstjahre = New System.Windows.Forms.CheckBox()
        Me.chkRentenEinIR = New System.Windows.Forms.CheckBox()
        Me.optDominanzEintritt = New System.Windows.Forms.RadioButton()
        Me.cmbRGBundesLand = New System.Windows.Forms.ComboBox()
        Me.berech_hblproz = New System.Windows.Forms.TextBox()
        Me.txtRgEndalterFWB = New System.Windows.Forms.TextBox()
        Me.cmbBesTabelle = New System.Windows.Forms.ComboBox()
        Me.chkMindestversorgung = New System.Windows.Forms.CheckBox()
        Me.Berech_MaxAnrRente_EUR = New System.Windows.Forms.TextBox()
        Me.Berech_AnrSV = New System.Windows.Forms.TextBox()
        Me.cmbErmittlungGRV = New System.Windows.Forms.ComboBox()
        Me.pnlRGBerVariante = New System.Windows.Forms.Panel()
        Me.cmbBewertungsVerfahren = New System.Windows.Forms.ComboBox()
        Me.chkJubiRatierlich = New System.Windows.Forms.CheckBox()
        Me.cmbRgATZBerech = New System.Windows.Forms.ComboBox()
        Me.pnlRGAltersVerschiebung = New System.Windows.Forms.Panel()
        Me.txtRgAltersVerschiebung = New System.Windows.Forms.TextBox()
        Me.lblRgRisiko = New System.Windows.Forms.Label()
        Me.lblRgRisiko2 = New System.Windows.Forms.Label()
        Me.cmbRgBeihilfetarif = New System.Windows.Forms.ComboBox()
        Me.chkRgATZAbfindung = New System.Windows.Forms.CheckBox()
        Me.cmbRGJubi = New System.Windows.Forms.ComboBox()
        Me.lblJubiVariante = New System.Windows.Forms.Label()
        Me.txtProjektSpez = New System.Windows.Forms.TextBox()
        Me.lblProjektSpez = New System.Windows.Forms.Label()
        Me.lblProjektSpezDimension = New System.Windows.Forms.Label()
        Me.pnlRechenGrundLageAllg = New System.Windows.Forms.Panel()
        Me.chkRGVerteilung = New System.Windows.Forms.CheckBox()
        Me.cmdRGZinsVektor = New System.Windows.Forms.Button()
        Me.lblZins2 = New System.Windows.Forms.Label()
        Me.txtRGZinsVers2 = New System.Windows.Forms.TextBox()
        Me.cmdZinsKurve = New System.Windows.Forms.Button()
        Me.Berech_RentEnd = New System.Windows.Forms.TextBox()
        Me.cmbRgBilmon = New System.Windows.Forms.ComboBox()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.txtZinsJubi = New System.Windows.Forms.TextBox()
        Me.lblZinsJubi = New System.Windows.Forms.Label()
        Me.txtZinsVers = New System.Windows.Forms.TextBox()
        Me.txtZinsBH = New System.Windows.Forms.TextBox()
        Me.txtZinsATZ = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.berech_anzren = New System.Windows.Forms.TextBox()
        Me.fbeginn = New System.Windows.Forms.TextBox()
        Me.cmbdynart = New System.Windows.Forms.ComboBox()
        Me.cmbanspgew = New System.Windows.Forms.ComboBox()
        Me.cmbfbeg = New System.Windows.Forms.ComboBox()
        Me.lblFbeg = New System.Windows.Forms.Label()
        Me.Berech_AktEnd = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ctxPersonenAusschneiden = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonenKopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxMandantKopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabPageLizenz = New System.Windows.Forms.TabPage()
        Me.tabMandant = New System.Windows.Forms.TabPage()
        Me.pnlMandantEdit = New System.Windows.Forms.Panel()
        Me.txt_mp_Mitglied = New System.Windows.Forms.TextBox()
        Me.txt_mp_Name = New System.Windows.Forms.TextBox()
        Me.tabOptionen = New System.Windows.Forms.TabPage()
        Me.pnlAnsichtErgebnis = New System.Windows.Forms.Panel()
        Me.pnlOptionenGutachten = New System.Windows.Forms.Panel()
        Me.pnlOptionenEMailAdresse = New System.Windows.Forms.Panel()
        Me.pnlOptionenBeschrZusatzinfo = New System.Windows.Forms.Panel()
        Me.pnlOptionenDrucken = New System.Windows.Forms.Panel()
        Me.pnlOptionenFarben = New System.Windows.Forms.Panel()
        Me.pnlOptionenAnsicht = New System.Windows.Forms.Panel()
        Me.tabRechenGrundLage = New System.Windows.Forms.TabPage()
        Me.pnlRG = New System.Windows.Forms.Panel()
        Me.pnlEinstellungenEakte = New System.Windows.Forms.Panel()
        Me.txtPersonNummer = New System.Windows.Forms.TextBox()
        Me.txtPersonName = New System.Windows.Forms.TextBox()
        Me.grdErgebnis = New System.Windows.Forms.DataGridView()
        Me.grdKuerzungsFaktor = New System.Windows.Forms.DataGridView()
        Me.mnuBestandsanalyse = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtNeuesKennwortBest = New System.Windows.Forms.TextBox()
        Me.txtKennwortBisher = New System.Windows.Forms.TextBox()
        Me.txtNeuesKennwort = New System.Windows.Forms.TextBox()
        Me.txtRTmodsx = New System.Windows.Forms.TextBox()
        Me.txtRTmodqxi = New System.Windows.Forms.TextBox()
        Me.txtRTmodix = New System.Windows.Forms.TextBox()
        Me.txtRTmodqxaa = New System.Windows.Forms.TextBox()
        Me.grpDienstverhältnis = New HPRGroupBox()
        Me.txtJubiStart = New System.Windows.Forms.TextBox()
        Me.lblJubiAb = New System.Windows.Forms.Label()
        Me.txtDatumAbgang = New System.Windows.Forms.TextBox()
        Me.txtEndeAmtszeit = New System.Windows.Forms.TextBox()
        Me.lblEndeAmtszeit = New System.Windows.Forms.Label()
        Me.lblDatumAbgang = New System.Windows.Forms.Label()
        Me.txtDatumAnrBeg = New System.Windows.Forms.TextBox()
        Me.lblDatumAnrBeg = New System.Windows.Forms.Label()
        Me.lblDatumZusage = New System.Windows.Forms.Label()
        Me.txtDatumZusage = New System.Windows.Forms.TextBox()
        Me.txtDatumErstZugang = New System.Windows.Forms.TextBox()
        Me.lblDatumErstZugang = New System.Windows.Forms.Label()
        Me.grpVersorgungsart = New HPRGroupBox()
        Me.chkisAltersgeld = New System.Windows.Forms.CheckBox()
        Me.pnlBAZ = New System.Windows.Forms.Panel()
        Me.txtBAZWahl = New System.Windows.Forms.TextBox()
        Me.lblBAZWahl = New System.Windows.Forms.Label()
        Me.chkIsBeamterAufZeit = New System.Windows.Forms.CheckBox()
        Me.chkAbgangAusBv = New System.Windows.Forms.CheckBox()
        Me.cmbPersonenGruppe = New System.Windows.Forms.ComboBox()
        Me.cmbVersorgungsart = New System.Windows.Forms.ComboBox()
        Me.cmdReportsVersioning = New System.Windows.Forms.Button()
        Me.cmdSupport = New System.Windows.Forms.Button()
        Me.TabBenutzerVerwaltung = New System.Windows.Forms.TabPage()
        Me.pnlBVSqlServer = New System.Windows.Forms.Panel()
        Me.cmdBVSqlServerAddUser = New System.Windows.Forms.Button()
        Me.grdBVSqlServer = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dbCreator = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.sysAdmin = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.db_reader = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.db_writer = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.db_owner = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cmdBVSqlServerCancel = New System.Windows.Forms.Button()
        Me.cmdBVSqlServerOK = New System.Windows.Forms.Button()
        Me.pnlBVAccess = New System.Windows.Forms.Panel()
        Me.btnBVAccessCancel = New System.Windows.Forms.Button()
        Me.btnBVAccessOK = New System.Windows.Forms.Button()
        Me.grdBVAccess = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Benutzername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Kennwort = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Verwalten = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Rechnen = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Admin = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TabPageEAP = New System.Windows.Forms.TabPage()
        Me.pnlEAkteParam = New System.Windows.Forms.Panel()
        Me.grdEAkteParam = New System.Windows.Forms.DataGridView()
        Me.grdEakteColListe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdEakteColBeschreibung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdEAkteColIndividuell = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ReportName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtstellen = New System.Windows.Forms.TextBox()
        Me.chkgruppierung = New System.Windows.Forms.CheckBox()
        Me.chkunterordner = New System.Windows.Forms.CheckBox()
        Me.txtpfad = New System.Windows.Forms.TextBox()
        Me.TabPageEAkte = New System.Windows.Forms.TabPage()
        Me.pnlEakte = New System.Windows.Forms.Panel()
        Me.txtElAkteDatum = New System.Windows.Forms.TextBox()
        Me.Datum = New System.Windows.Forms.ColumnHeader()
        Me.Inhalt = New System.Windows.Forms.ColumnHeader()
        Me.Ersteller = New System.Windows.Forms.ColumnHeader()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.lblSeiten = New System.Windows.Forms.Label()
        Me.txtEakteInhalt = New System.Windows.Forms.TextBox()
        Me.lblImageControl = New System.Windows.Forms.Label()
        Me.txtEakteDatei = New System.Windows.Forms.TextBox()
        Me.TabPageImpExp = New System.Windows.Forms.TabPage()
        Me.pnlImpExp = New System.Windows.Forms.Panel()
        Me.btnIEExport = New System.Windows.Forms.Button()
        Me.Label186 = New System.Windows.Forms.Label()
        Me.btnIEImport = New System.Windows.Forms.Button()
        Me.chkIEAlle = New System.Windows.Forms.CheckBox()
        Me.grdIEFelder = New System.Windows.Forms.DataGridView()
        Me.IEExportieren = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.lblMandantId = New System.Windows.Forms.Label()
        Me.txt_mp_MandantId = New System.Windows.Forms.TextBox()
        Me.lblPersonId = New System.Windows.Forms.Label()
        Me.txtPersonMID = New System.Windows.Forms.TextBox()
        Me.lblPersonMID = New System.Windows.Forms.Label()
        Me.pnlDebug = New System.Windows.Forms.Panel()
        Me.txtBemerkungen = New System.Windows.Forms.TextBox()
        Me.txtKuerzfaktor = New System.Windows.Forms.TextBox()
        Me.optKuerzNichtErrechnen = New System.Windows.Forms.RadioButton()
        Me.grdJubi = New System.Windows.Forms.DataGridView()
        Me.chkBeihilfePBetrag = New System.Windows.Forms.CheckBox()
        Me.chkBeihilfeVBetrag = New System.Windows.Forms.CheckBox()
        Me.chkATZ = New System.Windows.Forms.CheckBox()
        Me.txtBeteiligungsfaktor = New System.Windows.Forms.TextBox()
        Me.txtGebDatPartner = New System.Windows.Forms.TextBox()
        Me.txtRenteBis = New System.Windows.Forms.TextBox()
        Me.txtArRenDynProz = New System.Windows.Forms.TextBox()
        Me.txtAnrSVProzent = New System.Windows.Forms.TextBox()
        Me.txtAnrSVJahre = New System.Windows.Forms.TextBox()
        Me.txtPersonZinsFuss = New System.Windows.Forms.TextBox()
        Me.txtRenteAb = New System.Windows.Forms.TextBox()
        Me.txtAnzZahlungen = New System.Windows.Forms.TextBox()
        Me.txtHrWertBeamte = New System.Windows.Forms.TextBox()
        Me.cmbFinanzierungsBeginn = New System.Windows.Forms.ComboBox()
        Me.cmdZusageEntw = New System.Windows.Forms.Button()
        Me.chkAbwStg = New System.Windows.Forms.CheckBox()
        Me.chkAbwHBL = New System.Windows.Forms.CheckBox()
        Me.IEFeldname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DBFeldName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FeldTyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Nr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlImpExpKopf = New System.Windows.Forms.Panel()
        Me.btnLogDatei = New System.Windows.Forms.Button()
        Me.txtLogDatei = New System.Windows.Forms.TextBox()
        Me.chklbIEVersorgungsart = New System.Windows.Forms.CheckedListBox()
        Me.chklbIEGruppen = New System.Windows.Forms.CheckedListBox()
        Me.Label183 = New System.Windows.Forms.Label()
        Me.txtIEKVBWGebJahr = New System.Windows.Forms.TextBox()
        Me.lblIEKVBWGebJahr = New System.Windows.Forms.Label()
        Me.lblIEKVBWLogik = New System.Windows.Forms.Label()
        Me.cmbIEKVBWUmsetzung = New System.Windows.Forms.ComboBox()
        Me.chkIEPersonenAnlegen = New System.Windows.Forms.CheckBox()
        Me.txtSql = New System.Windows.Forms.TextBox()
        Me.optTAB = New System.Windows.Forms.RadioButton()
        Me.cmbSchemaName = New System.Windows.Forms.ComboBox()
        Me.txtTextDatei = New System.Windows.Forms.TextBox()
        Me.txtTrennzeichen = New System.Windows.Forms.TextBox()
        Me.optTrennzeichen = New System.Windows.Forms.RadioButton()
        Me.TabPageBeamtenSchnittstelle = New System.Windows.Forms.TabPage()
        Me.pnlBSS = New System.Windows.Forms.Panel()
        Me.pnlBSSAltersgeld = New System.Windows.Forms.Panel()
        Me.txtBSSAGEStg = New System.Windows.Forms.TextBox()
        Me.txtBSSAGEAbschlaege = New System.Windows.Forms.TextBox()
        Me.txtBSSAGEHR = New System.Windows.Forms.TextBox()
        Me.txtBSSAGEIR = New System.Windows.Forms.TextBox()
        Me.pnlBssKopf = New System.Windows.Forms.Panel()
        Me.txtBSSDatenAusJahr = New System.Windows.Forms.NumericUpDown()
        Me.cmbBSSFehlendeMandanten = New System.Windows.Forms.ComboBox()
        Me.cmbUmsetzungslogik = New System.Windows.Forms.ComboBox()
        Me.txtBSSImportDatei = New System.Windows.Forms.TextBox()
        Me.cmbBSSDatenBankLoeschen = New System.Windows.Forms.ComboBox()
        Me.lblBSSDatenAusJahr = New System.Windows.Forms.Label()
        Me.btnBssSpeichernUnter = New System.Windows.Forms.Button()
        Me.lblBSSDescription = New System.Windows.Forms.Label()
        Me.lblBssFehlertext = New System.Windows.Forms.TextBox()
        Me.btnBSSOK = New System.Windows.Forms.Button()
        Me.pnlBSSErgebnis = New System.Windows.Forms.Panel()
        Me.txtBSSErgFehlerhaft = New System.Windows.Forms.TextBox()
        Me.txtBSSErgDSGelesen = New System.Windows.Forms.TextBox()
        Me.txtBSSErgAktualisiert = New System.Windows.Forms.TextBox()
        Me.txtBSSErgNeu = New System.Windows.Forms.TextBox()
        Me.txtBSSErgNichtZuUebernehmen = New System.Windows.Forms.TextBox()
        Me.txtBSSErgSaetzeOK = New System.Windows.Forms.TextBox()
        Me.pnlBSSSontiges = New System.Windows.Forms.Panel()
        Me.cmbBSSHBLFaktor = New System.Windows.Forms.ComboBox()
        Me.cmbBSSAnzZahlungenPA = New System.Windows.Forms.ComboBox()
        Me.cmbSonstArab = New System.Windows.Forms.ComboBox()
        Me.txtMindestalterEintritt = New System.Windows.Forms.TextBox()
        Me.txtMindestalterAnr = New System.Windows.Forms.TextBox()
        Me.txtBssDummy = New System.Windows.Forms.TextBox()
        Me.lblBssDummy = New System.Windows.Forms.Label()
        Me.lblBssHBLFaktor = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.lblBssAnzZahlungen = New System.Windows.Forms.Label()
        Me.pnlBSSFeuerwehr = New System.Windows.Forms.Panel()
        Me.txtfeu_svanr = New System.Windows.Forms.TextBox()
        Me.txtfeu_zurech = New System.Windows.Forms.TextBox()
        Me.txtfeu_arab = New System.Windows.Forms.TextBox()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.btnInfoNaechsterFehler = New System.Windows.Forms.Button()
        Me.lblDauer = New System.Windows.Forms.Label()
        Me.btnInfoFortsetzen = New System.Windows.Forms.Button()
        Me.lstInfo = New System.Windows.Forms.ListView()
        Me.btnInfoOk = New System.Windows.Forms.Button()
        Me.btnInfoAbbrechen = New System.Windows.Forms.Button()
        Me.tabPageKonvert = New System.Windows.Forms.TabPage()
        Me.pnlKonvert = New System.Windows.Forms.Panel()
        Me.lstKonvert = New System.Windows.Forms.ListBox()
        Me.btnKonvertAbbrechen = New System.Windows.Forms.Button()
        Me.TabPageSuchen = New System.Windows.Forms.TabPage()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.pnlSuchenPerson = New System.Windows.Forms.Panel()
        Me.chkLBFilterVersorgungsart = New System.Windows.Forms.CheckedListBox()
        Me.chkSuchenGanzerBestand = New System.Windows.Forms.CheckBox()
        Me.chkLBFilterPersonengruppe = New System.Windows.Forms.CheckedListBox()
        Me.cmbSuchenStatus = New System.Windows.Forms.ComboBox()
        Me.txtSuchenPerson = New System.Windows.Forms.TextBox()
        Me.cmdSuchenPerson = New System.Windows.Forms.Button()
        Me.cmbSuchenPerson = New System.Windows.Forms.ComboBox()
        Me.pnlSuchenMandant = New System.Windows.Forms.Panel()
        Me.txtSuchenMandant = New System.Windows.Forms.TextBox()
        Me.cmdSuchenMandant = New System.Windows.Forms.Button()
        Me.cmbSuchenMandant = New System.Windows.Forms.ComboBox()
        Me.TabPageReports = New System.Windows.Forms.TabPage()
        Me.pnlReports = New System.Windows.Forms.Panel()
        Me.cmdReportsReset = New System.Windows.Forms.Button()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.grdReports = New System.Windows.Forms.DataGridView()
        Me.Aktiv = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Beschreibung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Datei = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Headline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Version = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdReportsSpeichern = New System.Windows.Forms.Button()
        Me.tabBeihilfe = New System.Windows.Forms.TabPage()
        Me.pnlRgBhT = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Label189 = New System.Windows.Forms.Label()
        Me.Label188 = New System.Windows.Forms.Label()
        Me.grdBeihAlternativAng = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdBeihAlternativVers = New System.Windows.Forms.DataGridView()
        Me.colID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Jahr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Anzahl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Zahlungen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkBeihAlternativ = New System.Windows.Forms.RadioButton()
        Me.pnlBeihilfeGetrennt = New System.Windows.Forms.Panel()
        Me.txtRGTarifWABeihM = New System.Windows.Forms.TextBox()
        Me.grdBht = New System.Windows.Forms.DataGridView()
        Me.Alter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TarifMann = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TarifFrau = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmbBhtTabellen = New System.Windows.Forms.ComboBox()
        Me.txtBeihlfeTarif = New System.Windows.Forms.TextBox()
        Me.txtRGTarifWABeihW = New System.Windows.Forms.TextBox()
        Me.txtRGTarifIrBeihW = New System.Windows.Forms.TextBox()
        Me.txtRGTarifIrBeihM = New System.Windows.Forms.TextBox()
        Me.chkBeihGetrennt = New System.Windows.Forms.RadioButton()
        Me.chkBeihAllgemein = New System.Windows.Forms.RadioButton()
        Me.txtRgBeihilfeausgaben = New System.Windows.Forms.TextBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.tabPrognose = New System.Windows.Forms.TabPage()
        Me.pnlPrognose = New System.Windows.Forms.Panel()
        Me.lblProgBesTab = New System.Windows.Forms.Label()
        Me.txtHinweisPrognose = New System.Windows.Forms.TextBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.dgrPrognose = New System.Windows.Forms.DataGridView()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.tabRTMod = New System.Windows.Forms.TabPage()
        Me.pnlRT = New System.Windows.Forms.Panel()
        Me.Label159 = New System.Windows.Forms.Label()
        Me.txtModRtProjektionEnde = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.cmdSaveModRT = New System.Windows.Forms.Button()
        Me.txtRTmodTrendJahre = New System.Windows.Forms.TextBox()
        Me.Label123 = New System.Windows.Forms.Label()
        Me.cmdRTmodAbbruch = New System.Windows.Forms.Button()
        Me.txtRTAltersverschiebung = New System.Windows.Forms.TextBox()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.cmdRTModStandardWerte = New System.Windows.Forms.Button()
        Me.txtRtModyx = New System.Windows.Forms.TextBox()
        Me.Label109 = New System.Windows.Forms.Label()
        Me.Label148 = New System.Windows.Forms.Label()
        Me.txtRtModhx = New System.Windows.Forms.TextBox()
        Me.Label135 = New System.Windows.Forms.Label()
        Me.txtRtModqxw = New System.Windows.Forms.TextBox()
        Me.Label128 = New System.Windows.Forms.Label()
        Me.txtRtModqxr = New System.Windows.Forms.TextBox()
        Me.Label124 = New System.Windows.Forms.Label()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.ctxMandantPersonenEinfügen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxMandantNeu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxMandantenDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlMandantInfo = New System.Windows.Forms.Panel()
        Me.lblMandantInfo = New System.Windows.Forms.Label()
        Me.ctxElAkte = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDBOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBeihilfe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrognose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tlRechengrundlagen = New System.Windows.Forms.ToolStripButton()
        Me.mnuSeparatorBestBer = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBerechnenSepMa = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPlanungsBaustein = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBerechnungZA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtMandantZinsATZ = New System.Windows.Forms.TextBox()
        Me.txtMandantZinsBH = New System.Windows.Forms.TextBox()
        Me.lblMandantAnrechGesRenteProzCapt = New System.Windows.Forms.Label()
        Me.txtMandantZinsVers = New System.Windows.Forms.TextBox()
        Me.txt_mp_Gutachten = New System.Windows.Forms.TextBox()
        Me.txtMandantHRWert = New System.Windows.Forms.TextBox()
        Me.txtMandantAnzRen = New System.Windows.Forms.TextBox()
        Me.txtMandantAnrechGesRenteProz = New System.Windows.Forms.TextBox()
        Me.lblMandantHRWertCapt = New System.Windows.Forms.Label()
        Me.cmb_mp_BundesLand = New System.Windows.Forms.ComboBox()
        Me.txtMandantWaisenEA = New System.Windows.Forms.TextBox()
        Me.lblBundesLand = New System.Windows.Forms.Label()
        Me.lblMandantAnrechGesRenteProz = New System.Windows.Forms.Label()
        Me.lblMandantGutachten = New System.Windows.Forms.Label()
        Me.lblMandantHRWert = New System.Windows.Forms.Label()
        Me.pnlRgFluktuation = New System.Windows.Forms.Panel()
        Me.cmbZulage = New System.Windows.Forms.ComboBox()
        Me.cmbFamilienZuschlag = New System.Windows.Forms.ComboBox()
        Me.cmbBesoldungsGruppe = New System.Windows.Forms.ComboBox()
        Me.cmbLaufbahn = New System.Windows.Forms.ComboBox()
        Me.optRgfGehaltErrechnen = New System.Windows.Forms.RadioButton()
        Me.chkImpRGBeih = New System.Windows.Forms.CheckBox()
        Me.chkImpRGPrognose = New System.Windows.Forms.CheckBox()
        Me.chkImpElAkte = New System.Windows.Forms.CheckBox()
        Me.chkImpRGjubi = New System.Windows.Forms.CheckBox()
        Me.pnlEinstellungenMSSQL = New System.Windows.Forms.Panel()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonPersonenEinfügen = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.ctxMandantSpalten = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonBerechnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonDrucken = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.toolImpExpDelete = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteAbbrechen = New System.Windows.Forms.ToolStripButton()
        Me.StatusStripInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStripMeldung = New System.Windows.Forms.ToolStripStatusLabel()
        Me.mnuGutachtenErstellen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProgrammBeenden = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestand = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMandant = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPerson = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMandantEAkte = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMandantHinzufügen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMandantDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPersonNeu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPersonNeuKopie = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMandantBerechnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestandDrucken = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMandantDrucken = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPersonDrucken = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMandantGutachten = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPersonSuchen = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.mnuBestandBerechnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDBKomprimieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDBSichern = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDBWiederherstellen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGutachtenSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMandantEakteGutachtenSep = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProgrammSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImportRG = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuGrdErgebnisKopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlEakteSaveRemove = New System.Windows.Forms.ToolStripButton()
        Me.mnuAuswertung = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ATZErfüllungsrückstandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ATZAufstockungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ATZEinmalaufwandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripMandanten = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuStripPersonen = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxErgebnisClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProgram = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHilfe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.StatusStripDatenbank = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FaktorPrognosetabelleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxmJubi = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxJubiLöschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMandantSuchen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDrucken = New System.Windows.Forms.ToolStripMenuItem()
        Me.lstMandanten = New System.Windows.Forms.ListView()
        Me.lstPersonen = New System.Windows.Forms.ListView()
        Me.mnuATZMaske = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionen = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepATZ = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDruckenBestand = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExtras = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEliQaExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVerrentungsFaktoren = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBausteine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTORLALINBausteineHochrechnung = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlUNICancel = New System.Windows.Forms.ToolStripButton()
        Me.toolImpExpSave = New System.Windows.Forms.ToolStripButton()
        Me.toolImpExport = New System.Windows.Forms.ToolStripButton()
        Me.toolImpProtokoll = New System.Windows.Forms.ToolStripButton()
        Me.toolImpImport = New System.Windows.Forms.ToolStripButton()
        Me.mnuTORLALINCheckIR = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblDebug = New System.Windows.Forms.Label()
        Me.ctxPrognose = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NeuAufbauenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator41 = New System.Windows.Forms.ToolStripSeparator()
        Me.txtListenDaten = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cmdPersonenSuchen = New System.Windows.Forms.ToolStripButton()
        Me.sepEvtenor = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEvtenor = New System.Windows.Forms.ToolStripMenuItem()
        Me.bwImpExp = New System.ComponentModel.BackgroundWorker()
        Me.Rechenzins7JToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonHistorie = New System.Windows.Forms.ToolStripMenuItem()
        Me.menMandantMassenAendeurngen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menBestandMassenAenderungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDruckenMandant = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDruckenPerson = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuErweiterungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInstUndEinst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEinstellungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel()
        Me.mnuOptZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZoom100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZoom150 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZoom200 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.tabControl1 = New System.Windows.Forms.TabControl()
        Me.pnlLicence = New System.Windows.Forms.Panel()
        Me.txtBenutzerFirma = New System.Windows.Forms.TextBox()
        Me.txtBenutzerName = New System.Windows.Forms.TextBox()
        Me.btnLicenceCancel = New System.Windows.Forms.Button()
        Me.btnLicenceOk = New System.Windows.Forms.Button()
        Me.lblLicenceDescription = New System.Windows.Forms.Label()
        Me.pnlKennwortEingabe = New System.Windows.Forms.Panel()
        Me.txtKennWortName = New System.Windows.Forms.TextBox()
        Me.lblKennwortEingabeUserKennwortDesc = New System.Windows.Forms.Label()
        Me.txtKennWort = New System.Windows.Forms.TextBox()
        Me.btnKennwortEingabeAbbruch = New System.Windows.Forms.Button()
        Me.btnKennwortEingabeOk = New System.Windows.Forms.Button()
        Me.lblKennwortEingabeDBKennwortDesc = New System.Windows.Forms.Label()
        Me.pnlDatenBankFehler = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.cmdMandantInfoAlleAnz = New System.Windows.Forms.Button()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.cmb_mp_BilMon = New System.Windows.Forms.ComboBox()
        Me.Label147 = New System.Windows.Forms.Label()
        Me.cmbMandantPersonengruppe = New System.Windows.Forms.ComboBox()
        Me.cmbMandantVersorgungsart = New System.Windows.Forms.ComboBox()
        Me.Label187 = New System.Windows.Forms.Label()
        Me.chkMandantArchiviert = New System.Windows.Forms.CheckBox()
        Me.lblMandantBearbeitenDescription = New System.Windows.Forms.Label()
        Me.pnlKennwortVerwaltung = New System.Windows.Forms.Panel()
        Me.lblUserKennWtVerwaltung = New System.Windows.Forms.Label()
        Me.btnKennwortVerwaltungCancel = New System.Windows.Forms.Button()
        Me.btnKennwortVerwaltungOk = New System.Windows.Forms.Button()
        Me.lblNeuesKennwort = New System.Windows.Forms.Label()
        Me.lblDBKennwortVerwaltungDescription = New System.Windows.Forms.Label()
        Me.lblKwBisher = New System.Windows.Forms.Label()
        Me.lblNeuesKennwortBest = New System.Windows.Forms.Label()
        Me.pnlOptionen = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.fbAlterImportExport = New System.Windows.Forms.RadioButton()
        Me.rbNeuerImportExport = New System.Windows.Forms.RadioButton()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.optDefDB = New System.Windows.Forms.RadioButton()
        Me.optDefMandant = New System.Windows.Forms.RadioButton()
        Me.cmdRgReportGuta = New System.Windows.Forms.Button()
        Me.txtEmailAdresse = New System.Windows.Forms.TextBox()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.rbCrystalReports = New System.Windows.Forms.RadioButton()
        Me.rbFastReports = New System.Windows.Forms.RadioButton()
        Me.chkNurRelevanteBerichte = New System.Windows.Forms.CheckBox()
        Me.chkRGFlukJubi = New System.Windows.Forms.CheckBox()
        Me.chkRGFlukBeih = New System.Windows.Forms.CheckBox()
        Me.Berech_WaiEnd = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Combo_RT = New System.Windows.Forms.ComboBox()
        Me.txtRgBerech_STG = New System.Windows.Forms.TextBox()
        Me.lblRGZins7Jahre = New System.Windows.Forms.Label()
        Me.chkEhemAktiveBereitsRatierlich = New System.Windows.Forms.CheckBox()
        Me.tabPerson = New System.Windows.Forms.TabPage()
        Me.flwPnl = New System.Windows.Forms.FlowLayoutPanel()
        Me.grpBezuege = New HPRGroupBox()
        Me.cmbBezStgWertArt = New System.Windows.Forms.ComboBox()
        Me.chkBezStgJN = New System.Windows.Forms.CheckBox()
        Me.txtBezStgWert = New System.Windows.Forms.TextBox()
        Me.txtBezHrWert = New System.Windows.Forms.TextBox()
        Me.cmbBezHrWertArt = New System.Windows.Forms.ComboBox()
        Me.chkBezHrJN = New System.Windows.Forms.CheckBox()
        Me.lblBezWertEUR = New System.Windows.Forms.Label()
        Me.chkBezIrJN = New System.Windows.Forms.CheckBox()
        Me.lblBezArWertEUR = New System.Windows.Forms.Label()
        Me.txtBezArWert = New System.Windows.Forms.TextBox()
        Me.chkBezRenteAb = New System.Windows.Forms.CheckBox()
        Me.grpBezuegeBeamte = New HPRGroupBox()
        Me.lblRechnerisch = New System.Windows.Forms.Label()
        Me.lblZulage = New System.Windows.Forms.Label()
        Me.lblFamilienZuschlag = New System.Windows.Forms.Label()
        Me.lblBesoldungsGruppe = New System.Windows.Forms.Label()
        Me.optRgfGehaltNichtErrechnen = New System.Windows.Forms.RadioButton()
        Me.grpVersorgungsLeistungen = New HPRGroupBox()
        Me.btnHinterbliebenenRente = New System.Windows.Forms.Button()
        Me.btnInvalidenRente = New System.Windows.Forms.Button()
        Me.chkNurAktiver = New System.Windows.Forms.CheckBox()
        Me.grpErgebnis = New HPRGroupBox()
        Me.lblErgebnisDatum = New System.Windows.Forms.Label()
        Me.lblFehlertext = New System.Windows.Forms.Label()
        Me.Label125 = New System.Windows.Forms.Label()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.Label113 = New System.Windows.Forms.Label()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.Label164 = New System.Windows.Forms.Label()
        Me.Label163 = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cJubiUrlaubstage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabImpACC = New System.Windows.Forms.TabPage()
        Me.pnlImpACCSelect = New System.Windows.Forms.Panel()
        Me.chkImpUni = New System.Windows.Forms.CheckBox()
        Me.chkImpRGRechengrundlagen = New System.Windows.Forms.CheckBox()
        Me.optSelect = New System.Windows.Forms.RadioButton()
        Me.optAll = New System.Windows.Forms.RadioButton()
        Me.lblImpInfoDelete = New System.Windows.Forms.Label()
        Me.chkImpBestand = New System.Windows.Forms.CheckBox()
        Me.Label166 = New System.Windows.Forms.Label()
        Me.txtImpRGDatei = New System.Windows.Forms.TextBox()
        Me.tabRG2 = New System.Windows.Forms.TabPage()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.cmbEinstellungenScanner = New System.Windows.Forms.ComboBox()
        Me.splData = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.grpPersonenDaten = New HPRGroupBox()
        Me.txtPersonId = New System.Windows.Forms.TextBox()
        Me.lblGeschlecht = New System.Windows.Forms.Label()
        Me.lblPersonZusatz2 = New System.Windows.Forms.Label()
        Me.txtPersonZusatzInfo2 = New System.Windows.Forms.TextBox()
        Me.lblPersonZusatz1 = New System.Windows.Forms.Label()
        Me.txtPersonZusatzInfo1 = New System.Windows.Forms.TextBox()
        Me.lblPersonEditMeldung = New System.Windows.Forms.Label()
        Me.lblAendDatum = New System.Windows.Forms.Label()
        Me.grpDynVektoren = New HPRGroupBox()
        Me.grdVektoren = New System.Windows.Forms.DataGridView()
        Me.statusBundesland = New System.Windows.Forms.ToolStripLabel()
        Me.statusBesTab = New System.Windows.Forms.ToolStripLabel()
        Me.Label203 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.tbcErweiterungen = New System.Windows.Forms.TabControl()
        Me.tabTeilwerte = New System.Windows.Forms.TabPage()
        Me.tabHinweis = New System.Windows.Forms.TabPage()
        Me.tabTeilzeit = New System.Windows.Forms.TabPage()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabJubilaeum = New System.Windows.Forms.TabPage()
        Me.cJubiJahr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cUrlaubstage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cJubiBetrag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cJubiZins = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabBeihilfePerson = New System.Windows.Forms.TabPage()
        Me.txtBeihilfePBetrag = New System.Windows.Forms.TextBox()
        Me.txtBeihilfeVBetrag = New System.Windows.Forms.TextBox()
        Me.tabATZ = New System.Windows.Forms.TabPage()
        Me.pnlAtz = New System.Windows.Forms.Panel()
        Me.cmbATZArt = New System.Windows.Forms.ComboBox()
        Me.Label149 = New System.Windows.Forms.Label()
        Me.Label182 = New System.Windows.Forms.Label()
        Me.lblBeginnFrei = New System.Windows.Forms.Label()
        Me.Label185 = New System.Windows.Forms.Label()
        Me.Label192 = New System.Windows.Forms.Label()
        Me.Label193 = New System.Windows.Forms.Label()
        Me.Label194 = New System.Windows.Forms.Label()
        Me.Label195 = New System.Windows.Forms.Label()
        Me.Label200 = New System.Windows.Forms.Label()
        Me.Label202 = New System.Windows.Forms.Label()
        Me.tabVerteilung = New System.Windows.Forms.TabPage()
        Me.Label179 = New System.Windows.Forms.Label()
        Me.Label178 = New System.Windows.Forms.Label()
        Me.txtTWFolgejahr = New System.Windows.Forms.TextBox()
        Me.txtTWUbergang = New System.Windows.Forms.TextBox()
        Me.txtUbergangsJahr = New System.Windows.Forms.TextBox()
        Me.Label177 = New System.Windows.Forms.Label()
        Me.Label165 = New System.Windows.Forms.Label()
        Me.Label142 = New System.Windows.Forms.Label()
        Me.tabVDW = New System.Windows.Forms.TabPage()
        Me.txtVDWUnverfallbar = New System.Windows.Forms.TextBox()
        Me.txtVDWWRente = New System.Windows.Forms.TextBox()
        Me.txtVDWWZinsaufwand = New System.Windows.Forms.TextBox()
        Me.txtVDWNach2 = New System.Windows.Forms.TextBox()
        Me.txtVDWDatVO = New System.Windows.Forms.TextBox()
        Me.txtVDWDatBeginnRente = New System.Windows.Forms.TextBox()
        Me.txtVDWNach3 = New System.Windows.Forms.TextBox()
        Me.txtVDWNach1 = New System.Windows.Forms.TextBox()
        Me.Label173 = New System.Windows.Forms.Label()
        Me.Label176 = New System.Windows.Forms.Label()
        Me.Label175 = New System.Windows.Forms.Label()
        Me.Label174 = New System.Windows.Forms.Label()
        Me.Label172 = New System.Windows.Forms.Label()
        Me.Label171 = New System.Windows.Forms.Label()
        Me.Label170 = New System.Windows.Forms.Label()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.tabAbweichungen = New System.Windows.Forms.TabPage()
        Me.txtZinsHerkunft = New System.Windows.Forms.TextBox()
        Me.lblBeteiligungsfaktor = New System.Windows.Forms.Label()
        Me.lblFinanzierungsBeginn = New System.Windows.Forms.Label()
        Me.lblPersonZins = New System.Windows.Forms.Label()
        Me.lblGebDatPartner = New System.Windows.Forms.Label()
        Me.lblRenteBis = New System.Windows.Forms.Label()
        Me.lblAnzahlZahlungen = New System.Windows.Forms.Label()
        Me.lblArRenDynProz = New System.Windows.Forms.Label()
        Me.lblAnrSVProzent = New System.Windows.Forms.Label()
        Me.lblHrWertBeamte = New System.Windows.Forms.Label()
        Me.lblAnrSVJahre = New System.Windows.Forms.Label()
        Me.tabVW = New System.Windows.Forms.TabPage()
        Me.tabAbwZusagen = New System.Windows.Forms.TabPage()
        Me.lblIrSg = New System.Windows.Forms.Label()
        Me.lblArSg = New System.Windows.Forms.Label()
        Me.lblIRH = New System.Windows.Forms.Label()
        Me.btnInvalidenHinterbliebenenRente = New System.Windows.Forms.Button()
        Me.lblARH = New System.Windows.Forms.Label()
        Me.btnAltersHinterBliebenenRente = New System.Windows.Forms.Button()
        Me.tabDebug = New System.Windows.Forms.TabPage()
        Me.Label205 = New System.Windows.Forms.Label()
        Me.txtw = New System.Windows.Forms.TextBox()
        Me.Label207 = New System.Windows.Forms.Label()
        Me.txth = New System.Windows.Forms.TextBox()
        Me.Label206 = New System.Windows.Forms.Label()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Label208 = New System.Windows.Forms.Label()
        Me.lblBezArWert = New System.Windows.Forms.Label()
        Me.Label136 = New System.Windows.Forms.Label()
        Me.bwInitialize = New System.ComponentModel.BackgroundWorker()
        Me.grdEakte = New System.Windows.Forms.ListView()
        Me.cmbRG45Dienstjahre = New System.Windows.Forms.ComboBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.lblUsers = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator38 = New System.Windows.Forms.ToolStripSeparator()
        Me.tabLiquiditaet = New System.Windows.Forms.TabPage()
        Me.grdLiquiditaet = New System.Windows.Forms.DataGridView()
        Me.InstallationÜberprüfenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabPageInfo = New System.Windows.Forms.TabPage()
        Me.menUebertragung = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonStatistiken = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxMandantStatistiken = New System.Windows.Forms.ToolStripMenuItem()
        Me.cPrognoseId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cProgGueltig = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cProgAbBerStichtag = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cProgProzent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cProgArt = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.cProgAktive = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cProgLe = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cProgBeihilfe = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cProgVersorgungsart = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.pnlAuto = New System.Windows.Forms.Panel()
        Me.Label209 = New System.Windows.Forms.Label()
        Me.cmbMode = New System.Windows.Forms.ComboBox()
        Me.menParameter = New System.Windows.Forms.ToolStripMenuItem()
        Me.menBenutzerverwaltung = New System.Windows.Forms.ToolStripMenuItem()
        Me.menStatistics = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator44 = New System.Windows.Forms.ToolStripSeparator()
        Me.menStartAutomation = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSend = New System.Windows.Forms.ToolStripMenuItem()
        Me.menReceive = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator45 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblApi = New System.Windows.Forms.ToolStripStatusLabel()
        Me.apiStates = New System.Windows.Forms.ImageList(Me.components)
        Me.lblPlzOrt = New System.Windows.Forms.Label()
        Me.lblStrasse = New System.Windows.Forms.Label()
        Me.colStichtag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAlterAmSt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLiqGesamt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLiqAR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLiqIR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLiqHR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLiqJub = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLiqATZ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuDrucken = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.sepMandantAuto = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxPersonenSenden = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepPersonAuto = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxPersonSenden = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkAnoZusatz = New System.Windows.Forms.CheckBox()
        Me.chkAnoName = New System.Windows.Forms.CheckBox()
        Me.chkAnoPersNr = New System.Windows.Forms.CheckBox()
        Me.mnuUpdateRuntime = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.mnuDatenbankKennwort = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRechenGrundLagen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRichtTafeln = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRichtTafelnBearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRichtTafelnSichern = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRichtTafelnWiederherstellen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLizenz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuParameterElAkte = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBenutzerverwaltung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBenutzerKennwortAendern = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewCheckBoxColumn2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewCheckBoxColumn3 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.tlEakteScannen = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteRotateRight = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteRotateLeft = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteFitToWidth = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteFitToHeight = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteSeiteLoeschen = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteOpenFile = New System.Windows.Forms.ToolStripButton()
        Me.tlEakteSave = New System.Windows.Forms.ToolStripButton()
        Me.toolMandantNeu = New System.Windows.Forms.ToolStripButton()
        Me.toolPersonNeu = New System.Windows.Forms.ToolStripButton()
        Me.toolNeuePersonKopieren = New System.Windows.Forms.ToolStripButton()
        Me.toolDelete = New System.Windows.Forms.ToolStripButton()
        Me.toolSave = New System.Windows.Forms.ToolStripButton()
        Me.StatusStripLockedIcon = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStripUnlockedIcon = New System.Windows.Forms.ToolStripStatusLabel()
        Me.toolBerechnen = New System.Windows.Forms.ToolStripButton()
        Me.toolBarImpExp = New System.Windows.Forms.ToolStrip()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.mnuUniversalschnittstelleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBSS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDatenAusHPR4Importieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRichtTafelnImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonNeu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxPersonNeuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSperrungloeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxMandantGutachten = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolAbbrechen = New System.Windows.Forms.ToolStripButton()
        Me.ContextMenuEakte = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxEAkteAnzeigen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtArStg = New System.Windows.Forms.TextBox()
        Me.txtIrStg = New System.Windows.Forms.TextBox()
        Me.grdSystemJubi = New System.Windows.Forms.DataGridView()
        Me.cmdVekIrSg = New System.Windows.Forms.Button()
        Me.cmdVekArSg = New System.Windows.Forms.Button()
        Me.cmbIrStgWertArt = New System.Windows.Forms.ComboBox()
        Me.cmbArStgWertArt = New System.Windows.Forms.ComboBox()
        Me.labatzswitch = New System.Windows.Forms.Label()
        Me.btnMandantBearbeitenOk = New System.Windows.Forms.Button()
        Me.btnDatabasesSearch = New System.Windows.Forms.Button()
        Me.btnDatabasesResume = New System.Windows.Forms.Button()
        Me.btnDatabasesCancel = New System.Windows.Forms.Button()
        Me.btnBhtSave = New System.Windows.Forms.Button()
        Me.cmdImpRG = New System.Windows.Forms.Button()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.cmdEinstellungenDefSQLServer = New System.Windows.Forms.Button()
        Me.btnEakteParamPfad = New System.Windows.Forms.Button()
        Me.btnAltersRente = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.mnuNeuerSQLServerBestand = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuchenInDerHilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuGrdErgebnisReset = New System.Windows.Forms.ToolStripMenuItem()
        btnIEAbbrechen = New System.Windows.Forms.Button()
        btnTextDatei = New System.Windows.Forms.Button()
        btnBSSAbbrechen = New System.Windows.Forms.Button()
        lblBSSINFO = New System.Windows.Forms.Label()
        btnBSSImportDatei = New System.Windows.Forms.Button()
        cmdBssVorlage = New System.Windows.Forms.Button()
        pnlATZArt = New System.Windows.Forms.Panel()
        lbl_txtKennWortName = New System.Windows.Forms.Label()
        lbl_txtKennWort = New System.Windows.Forms.Label()
        lblElektronischeAkte = New System.Windows.Forms.Label()
        lbl_cmbEinstellungenScanner = New System.Windows.Forms.Label()
        lblSqlServer = New System.Windows.Forms.Label()
        lbl_txtEinstellungenDefSqlServer = New System.Windows.Forms.Label()
        lbl_cmbMode = New System.Windows.Forms.Label()
        lbl_txtLicence = New System.Windows.Forms.Label()
        lbl_txtBenutzerName = New System.Windows.Forms.Label()
        lbl_txtBenutzerFirma = New System.Windows.Forms.Label()
        lbl_txt_mp_Mitglied = New System.Windows.Forms.Label()
        lbl_txt_mp_OrgEinh = New System.Windows.Forms.Label()
        lbl_txt_mp_Name = New System.Windows.Forms.Label()
        lbl_cmbMandantBewertungsverfahren = New System.Windows.Forms.Label()
        lbl_cmb_mp_BilMon = New System.Windows.Forms.Label()
        lbl_cmbMandantFinBeg = New System.Windows.Forms.Label()
        lbl_cmbMandantZins = New System.Windows.Forms.Label()
        lbl_txtMandantZinsVers = New System.Windows.Forms.Label()
        lbl_txtMandantZinsBH = New System.Windows.Forms.Label()
        lbl_txtMandantZinsATZ = New System.Windows.Forms.Label()
        lbl_txtMandantRenteAb = New System.Windows.Forms.Label()
        lbl_txtMandantWaisenEA = New System.Windows.Forms.Label()
        lbl_txtMandantAnzRen = New System.Windows.Forms.Label()
        lblBildschirmaufteilung = New System.Windows.Forms.Label()
        lblErgebnisansicht = New System.Windows.Forms.Label()
        lblDrucken = New System.Windows.Forms.Label()
        lbl_cmbMnuPrint = New System.Windows.Forms.Label()
        lbl_txtOptionenAnzJahre = New System.Windows.Forms.Label()
        lblFarben = New System.Windows.Forms.Label()
        lblGruppe = New System.Windows.Forms.Label()
        lblHervorhebung = New System.Windows.Forms.Label()
        lblBeschriftungen = New System.Windows.Forms.Label()
        lbl_txtOptBeschriftungMandant = New System.Windows.Forms.Label()
        lbl_txtOptionenZusatz1 = New System.Windows.Forms.Label()
        lbl_txtOptionenZusatz2 = New System.Windows.Forms.Label()
        lblGutachten = New System.Windows.Forms.Label()
        lbl_txtRgReportGuta = New System.Windows.Forms.Label()
        lbl_cmbGutaPrinter = New System.Windows.Forms.Label()
        lblSupport = New System.Windows.Forms.Label()
        lbl_txtEmailAdresse = New System.Windows.Forms.Label()
        lblBerichte = New System.Windows.Forms.Label()
        lbl_cmbBewertungsVerfahren = New System.Windows.Forms.Label()
        lbl_txtRgBerech_STG = New System.Windows.Forms.Label()
        lbl_Combo_RT = New System.Windows.Forms.Label()
        lbl_cmbRgBilmon = New System.Windows.Forms.Label()
        lbl_Berech_AktEnd = New System.Windows.Forms.Label()
        lbl_Berech_RentEnd = New System.Windows.Forms.Label()
        lbl_Berech_WaiEnd = New System.Windows.Forms.Label()
        lbl_berech_anzren = New System.Windows.Forms.Label()
        lbl_cmbdynart = New System.Windows.Forms.Label()
        lbl_cmbanspgew = New System.Windows.Forms.Label()
        lbl_txtZinsVers = New System.Windows.Forms.Label()
        lbl_txtZinsBH = New System.Windows.Forms.Label()
        lbl_txtZinsATZ = New System.Windows.Forms.Label()
        lbl_cmbRgATZBerech = New System.Windows.Forms.Label()
        lbl_cmbRgBeihilfetarif = New System.Windows.Forms.Label()
        lblFluktuation = New System.Windows.Forms.Label()
        lbl_cmbFluktuation = New System.Windows.Forms.Label()
        lbl_txtRgFlukWahrscheinlichkeit = New System.Windows.Forms.Label()
        lbl_txtRgFLukEndAlter = New System.Windows.Forms.Label()
        lblTrends = New System.Windows.Forms.Label()
        lbl_txtRGBilmogGehaltstrend = New System.Windows.Forms.Label()
        lbl_cmbMntelVersorgung = New System.Windows.Forms.Label()
        lblBeamte = New System.Windows.Forms.Label()
        lbl_cmbRGBundesLand = New System.Windows.Forms.Label()
        lbl_cmbBesTabelle = New System.Windows.Forms.Label()
        lbl_Berech_MaxAnrRente_EUR = New System.Windows.Forms.Label()
        lbl_Berech_AnrSV = New System.Windows.Forms.Label()
        lbl_berech_hblproz = New System.Windows.Forms.Label()
        lbl_txtRgEndalterFWB = New System.Windows.Forms.Label()
        lbl_cmbErmittlungGRV = New System.Windows.Forms.Label()
        lbl_txtpfad = New System.Windows.Forms.Label()
        lbl_txtstellen = New System.Windows.Forms.Label()
        lbl_txtElAkteDatum = New System.Windows.Forms.Label()
        lbl_txtEakteInhalt = New System.Windows.Forms.Label()
        lbl_txtEakteDatei = New System.Windows.Forms.Label()
        lbl_cmbSchemaName = New System.Windows.Forms.Label()
        lbl_txtTextDatei = New System.Windows.Forms.Label()
        lbl_txtLogDatei = New System.Windows.Forms.Label()
        lbl_txtSql = New System.Windows.Forms.Label()
        lbl_chklbIEVersorgungsart = New System.Windows.Forms.Label()
        lbl_chklbIEGruppen = New System.Windows.Forms.Label()
        lbl_txtBSSImportDatei = New System.Windows.Forms.Label()
        lbl_cmbUmsetzungslogik = New System.Windows.Forms.Label()
        lbl_cmbBSSDatenBankLoeschen = New System.Windows.Forms.Label()
        lbl_cmbBSSFehlendeMandanten = New System.Windows.Forms.Label()
        lblSonstiges = New System.Windows.Forms.Label()
        lbl_cmbSonstArab = New System.Windows.Forms.Label()
        lbl_txtMindestalterEintritt = New System.Windows.Forms.Label()
        lbl_txtMindestalterAnr = New System.Windows.Forms.Label()
        lblFeuerwehrbeamte = New System.Windows.Forms.Label()
        lbl_txtfeu_arab = New System.Windows.Forms.Label()
        lbl_txtfeu_svanr = New System.Windows.Forms.Label()
        lbl_txtfeu_zurech = New System.Windows.Forms.Label()
        lblAltersgeld = New System.Windows.Forms.Label()
        lbl_txtBSSAGEAbschlaege = New System.Windows.Forms.Label()
        lbl_txtBSSAGEIR = New System.Windows.Forms.Label()
        lbl_txtBSSAGEHR = New System.Windows.Forms.Label()
        lbl_txtBSSAGEStg = New System.Windows.Forms.Label()
        lblErgebnis = New System.Windows.Forms.Label()
        lbl_txtBSSErgDSGelesen = New System.Windows.Forms.Label()
        lbl_txtBSSErgSaetzeOK = New System.Windows.Forms.Label()
        lbl_txtBSSErgFehlerhaft = New System.Windows.Forms.Label()
        lbl_txtBSSErgNeu = New System.Windows.Forms.Label()
        lbl_txtBSSErgAktualisiert = New System.Windows.Forms.Label()
        lbl_txtBSSErgNichtZuUebernehmen = New System.Windows.Forms.Label()
        lbl_cmbSuchenPerson = New System.Windows.Forms.Label()
        lbl_cmbSuchenStatus = New System.Windows.Forms.Label()
        lbl_chkLBFilterVersorgungsart = New System.Windows.Forms.Label()
        lbl_chkLBFilterPersonengruppe = New System.Windows.Forms.Label()
        lbl_cmbSuchenMandant = New System.Windows.Forms.Label()
        lbl_txtBeihlfeTarif = New System.Windows.Forms.Label()
        lbl_cmbBhtTabellen = New System.Windows.Forms.Label()
        lbl_txtRGTarifWABeihM = New System.Windows.Forms.Label()
        lbl_txtRGTarifWABeihW = New System.Windows.Forms.Label()
        lbl_txtRGTarifIrBeihM = New System.Windows.Forms.Label()
        lbl_txtRGTarifIrBeihW = New System.Windows.Forms.Label()
        lbl_grdBeihAlternativVers = New System.Windows.Forms.Label()
        lbl_grdBeihAlternativAng = New System.Windows.Forms.Label()
        lbl_txtHinweisPrognose = New System.Windows.Forms.Label()
        lbl_txtRTmodqxaa = New System.Windows.Forms.Label()
        lbl_txtRTmodix = New System.Windows.Forms.Label()
        lbl_txtRTmodqxi = New System.Windows.Forms.Label()
        lbl_txtRtModqxr = New System.Windows.Forms.Label()
        lbl_txtRtModqxw = New System.Windows.Forms.Label()
        lbl_txtRtModhx = New System.Windows.Forms.Label()
        lbl_txtRTmodsx = New System.Windows.Forms.Label()
        lbl_txtRtModyx = New System.Windows.Forms.Label()
        lbl_txtRTAltersverschiebung = New System.Windows.Forms.Label()
        lbl_txtModRtProjektionEnde = New System.Windows.Forms.Label()
        lbl_txtRTmodTrendJahre = New System.Windows.Forms.Label()
        lbl_txtPersonNummer = New System.Windows.Forms.Label()
        lbl_txtPersonName = New System.Windows.Forms.Label()
        lbl_lblAendDatum = New System.Windows.Forms.Label()
        lbl_txtGebDat = New System.Windows.Forms.Label()
        lbl_cmbVersorgungsart = New System.Windows.Forms.Label()
        lbl_cmbPersonenGruppe = New System.Windows.Forms.Label()
        lbl_cmbLaufbahn = New System.Windows.Forms.Label()
        lbl_cmbATZArt = New System.Windows.Forms.Label()
        lbl_txtVertragsDatum = New System.Windows.Forms.Label()
        lbl_txtBeginnArbeitsPhase = New System.Windows.Forms.Label()
        lbl_txtRentenEintritt = New System.Windows.Forms.Label()
        lbl_txtZinsFuss = New System.Windows.Forms.Label()
        lbl_txtSVBeitraege = New System.Windows.Forms.Label()
        lbl_txtAufstockungsBetrag = New System.Windows.Forms.Label()
        lbl_txtZusatzBeitragGRV = New System.Windows.Forms.Label()
        lbl_txtEinmalAufwand = New System.Windows.Forms.Label()
        lbl_txtATZAnzZahlungen = New System.Windows.Forms.Label()
        lbl_txtUbergangsJahr = New System.Windows.Forms.Label()
        lbl_txtTWUbergang = New System.Windows.Forms.Label()
        lbl_txtTWFolgejahr = New System.Windows.Forms.Label()
        lbl_txtVDWDatVO = New System.Windows.Forms.Label()
        lbl_txtVDWDatBeginnRente = New System.Windows.Forms.Label()
        lbl_txtVDWNach1 = New System.Windows.Forms.Label()
        lbl_txtVDWUnverfallbar = New System.Windows.Forms.Label()
        lbl_txtVDWNach2 = New System.Windows.Forms.Label()
        lbl_txtVDWWRente = New System.Windows.Forms.Label()
        lbl_txtVDWNach3 = New System.Windows.Forms.Label()
        lbl_txtVDWWZinsaufwand = New System.Windows.Forms.Label()
        lbl_txtImpRGDatei = New System.Windows.Forms.Label()
        lbl_cmbJubiAllgemein = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.tabControl1.SuspendLayout()
        Me.tabDatenbank.SuspendLayout()
        Me.pnlDatenBankFehler.SuspendLayout()
        Me.tabPageKennwortEingabe.SuspendLayout()
        Me.pnlKennwortEingabe.SuspendLayout()
        Me.tabPageKennwortVerwaltung.SuspendLayout()
        Me.pnlKennwortVerwaltung.SuspendLayout()
        Me.tabEinstellungen.SuspendLayout()
        Me.pnlEinstellungenEakte.SuspendLayout()
        Me.pnlEinstellungenMSSQL.SuspendLayout()
        Me.pnlAuto.SuspendLayout()
        Me.tabPageLizenz.SuspendLayout()
        Me.pnlLicence.SuspendLayout()
        Me.tabMandant.SuspendLayout()
        Me.pnlMandantInfo.SuspendLayout()
        Me.pnlMandantEdit.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.tabOptionen.SuspendLayout()
        Me.pnlOptionen.SuspendLayout()
        Me.pnlOptionenAnsicht.SuspendLayout()
        Me.pnlAnsichtErgebnis.SuspendLayout()
        Me.pnlOptionenDrucken.SuspendLayout()
        Me.pnlOptionenFarben.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlOptionenBeschrZusatzinfo.SuspendLayout()
        Me.pnlOptionenGutachten.SuspendLayout()
        Me.pnlOptionenEMailAdresse.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.tabRechenGrundLage.SuspendLayout()
        Me.pnlRG.SuspendLayout()
        Me.pnlRGBerVariante.SuspendLayout()
        Me.pnlRechenGrundLageAllg.SuspendLayout()
        Me.pnlRgFluktuation.SuspendLayout()
        Me.pnlRgBilmog.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.pnlRechenGrundLageBeamten.SuspendLayout()
        Me.pnlRGAltersVerschiebung.SuspendLayout()
        Me.TabBenutzerVerwaltung.SuspendLayout()
        Me.pnlBVAccess.SuspendLayout()
        CType(Me.grdBVAccess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBVSqlServer.SuspendLayout()
        CType(Me.grdBVSqlServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageEAP.SuspendLayout()
        Me.pnlEAkteParam.SuspendLayout()
        CType(Me.grdEAkteParam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageEAkte.SuspendLayout()
        Me.pnlEakte.SuspendLayout()
        Me.TabPageImpExp.SuspendLayout()
        Me.pnlImpExp.SuspendLayout()
        Me.pnlImpExpKopf.SuspendLayout()
        CType(Me.grdIEFelder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageBeamtenSchnittstelle.SuspendLayout()
        Me.pnlBSS.SuspendLayout()
        Me.pnlBssKopf.SuspendLayout()
        CType(Me.txtBSSDatenAusJahr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBSSSontiges.SuspendLayout()
        Me.pnlBSSFeuerwehr.SuspendLayout()
        Me.pnlBSSAltersgeld.SuspendLayout()
        Me.pnlBSSErgebnis.SuspendLayout()
        Me.tabPageKonvert.SuspendLayout()
        Me.pnlKonvert.SuspendLayout()
        Me.TabPageSuchen.SuspendLayout()
        Me.pnlSuchenPerson.SuspendLayout()
        Me.pnlSuchenMandant.SuspendLayout()
        Me.TabPageReports.SuspendLayout()
        Me.pnlReports.SuspendLayout()
        CType(Me.grdReports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabBeihilfe.SuspendLayout()
        Me.pnlRgBhT.SuspendLayout()
        Me.pnlBeihilfeGetrennt.SuspendLayout()
        CType(Me.grdBht, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel13.SuspendLayout()
        CType(Me.grdBeihAlternativVers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdBeihAlternativAng, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPrognose.SuspendLayout()
        Me.pnlPrognose.SuspendLayout()
        CType(Me.dgrPrognose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabRTMod.SuspendLayout()
        Me.pnlRT.SuspendLayout()
        Me.tabPerson.SuspendLayout()
        Me.grpPersonenDaten.SuspendLayout()
        Me.grpVersorgungsart.SuspendLayout()
        Me.pnlBAZ.SuspendLayout()
        Me.grpDienstverhältnis.SuspendLayout()
        Me.flwPnl.SuspendLayout()
        Me.grpBezuege.SuspendLayout()
        Me.grpBezuegeBeamte.SuspendLayout()
        Me.grpVersorgungsLeistungen.SuspendLayout()
        Me.grpDynVektoren.SuspendLayout()
        CType(Me.grdVektoren, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splData.Panel1.SuspendLayout()
        Me.splData.Panel2.SuspendLayout()
        Me.splData.SuspendLayout()
        Me.tbcErweiterungen.SuspendLayout()
        Me.tabTeilwerte.SuspendLayout()
        CType(Me.grdErgebnis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabHinweis.SuspendLayout()
        Me.tabTeilzeit.SuspendLayout()
        CType(Me.grdKuerzungsFaktor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabJubilaeum.SuspendLayout()
        Me.Panel22.SuspendLayout()
        CType(Me.grdJubi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabBeihilfePerson.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.tabATZ.SuspendLayout()
        Me.pnlAtz.SuspendLayout()
        pnlATZArt.SuspendLayout()
        Me.pnlATZDatum.SuspendLayout()
        Me.pnlATZBetrag.SuspendLayout()
        Me.tabVerteilung.SuspendLayout()
        Me.tabVDW.SuspendLayout()
        Me.tabAbweichungen.SuspendLayout()
        Me.tabVW.SuspendLayout()
        Me.tabAbwZusagen.SuspendLayout()
        Me.tabLiquiditaet.SuspendLayout()
        CType(Me.grdLiquiditaet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabDebug.SuspendLayout()
        Me.pnlDebug.SuspendLayout()
        Me.grpErgebnis.SuspendLayout()
        Me.tabImpACC.SuspendLayout()
        Me.pnlImpACCSelect.SuspendLayout()
        Me.tabJubi.SuspendLayout()
        CType(Me.grdSystemJubi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageInfo.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolBarEakte.SuspendLayout()
        Me.ContextMenuBeihAlternativ.SuspendLayout()
        Me.ContextMenuGrdErgebnis.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ContextMenuStripMandanten.SuspendLayout()
        Me.ContextMenuStripPersonen.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ctxmJubi.SuspendLayout()
        Me.ctxPrognose.SuspendLayout()
        Me.ContextMenuDrucken.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.toolBarImpExp.SuspendLayout()
        Me.ContextMenuEakte.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tabControl1)
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tabControl1)
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.lstMandanten)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lstPersonen)
        Me.SplitContainer2.Panel2.Controls.Add(Me.grdEakte)
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Panel1.Controls.Add(Me.lstMandanten)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lstPersonen)
        Me.SplitContainer2.Size = New System.Drawing.Size(400, 300)
        Me.SplitContainer2.TabIndex = 0
        '
        'lstMandanten
        '
        Me.lstMandanten.AllowDrop = True
        Me.lstMandanten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstMandanten.FullRowSelect = True
        Me.lstMandanten.HideSelection = False
        Me.lstMandanten.Name = "lstMandanten"
        Me.lstMandanten.Size = New System.Drawing.Size(500, 200)
        Me.lstMandanten.TabIndex = 0
        Me.lstMandanten.UseCompatibleStateImageBehavior = False
        Me.lstMandanten.View = System.Windows.Forms.View.Details
        '
        'lstPersonen
        '
        Me.lstPersonen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPersonen.FullRowSelect = True
        Me.lstPersonen.HideSelection = False
        Me.lstPersonen.Name = "lstPersonen"
        Me.lstPersonen.Size = New System.Drawing.Size(500, 200)
        Me.lstPersonen.TabIndex = 1
        Me.lstPersonen.UseCompatibleStateImageBehavior = False
        Me.lstPersonen.View = System.Windows.Forms.View.Details
        '
        'grdEakte
        '
        Me.grdEakte.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Datum, Me.Inhalt, Me.Ersteller})
        Me.grdEakte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdEakte.FullRowSelect = True
        Me.grdEakte.HideSelection = False
        Me.grdEakte.Name = "grdEakte"
        Me.grdEakte.Size = New System.Drawing.Size(500, 200)
        Me.grdEakte.TabIndex = 2
        Me.grdEakte.UseCompatibleStateImageBehavior = False
        Me.grdEakte.View = System.Windows.Forms.View.Details
        Me.grdEakte.Visible = False
        Me.Datum.Text = "Datum"
        Me.Datum.Width = 150
        Me.Inhalt.Text = "Inhalt"
        Me.Inhalt.Width = 250
        Me.Ersteller.Text = "Ersteller"
        Me.Ersteller.Width = 120
        '
        'tabControl1
        '
        Me.tabControl1.Controls.Add(Me.tabDatenbank)
        Me.tabControl1.Controls.Add(Me.tabStart)
        Me.tabControl1.Controls.Add(Me.tabPageKennwortEingabe)
        Me.tabControl1.Controls.Add(Me.tabPageKennwortVerwaltung)
        Me.tabControl1.Controls.Add(Me.tabEinstellungen)
        Me.tabControl1.Controls.Add(Me.tabPageLizenz)
        Me.tabControl1.Controls.Add(Me.tabMandant)
        Me.tabControl1.Controls.Add(Me.tabOptionen)
        Me.tabControl1.Controls.Add(Me.tabRechenGrundLage)
        Me.tabControl1.Controls.Add(Me.TabBenutzerVerwaltung)
        Me.tabControl1.Controls.Add(Me.TabPageEAP)
        Me.tabControl1.Controls.Add(Me.TabPageEAkte)
        Me.tabControl1.Controls.Add(Me.TabPageImpExp)
        Me.tabControl1.Controls.Add(Me.TabPageBeamtenSchnittstelle)
        Me.tabControl1.Controls.Add(Me.tabPageKonvert)
        Me.tabControl1.Controls.Add(Me.TabPageSuchen)
        Me.tabControl1.Controls.Add(Me.TabPageReports)
        Me.tabControl1.Controls.Add(Me.tabBeihilfe)
        Me.tabControl1.Controls.Add(Me.tabPrognose)
        Me.tabControl1.Controls.Add(Me.tabRTMod)
        Me.tabControl1.Controls.Add(Me.tabPerson)
        Me.tabControl1.Controls.Add(Me.tabImpACC)
        Me.tabControl1.Controls.Add(Me.tabJubi)
        Me.tabControl1.Controls.Add(Me.tabPageInfo)
        Me.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.Size = New System.Drawing.Size(1158, 506)
        Me.tabControl1.TabIndex = 1
        '
        'tabDatenbank
        '
        Me.tabDatenbank.Controls.Add(Me.pnlDatenBankFehler)
        Me.tabDatenbank.Location = New System.Drawing.Point(4, 22)
        Me.tabDatenbank.Name = "tabDatenbank"
        Me.tabDatenbank.Size = New System.Drawing.Size(1150, 480)
        Me.tabDatenbank.Text = "Datenbank"
        '
        'pnlDatenBankFehler
        '
        Me.pnlDatenBankFehler.Controls.Add(Me.lblDatabaseErrorMessage)
        Me.pnlDatenBankFehler.Controls.Add(Me.btnDatabasesSearch)
        Me.pnlDatenBankFehler.Controls.Add(Me.btnDatabasesResume)
        Me.pnlDatenBankFehler.Controls.Add(Me.btnDatabasesCancel)
        Me.pnlDatenBankFehler.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDatenBankFehler.Location = New System.Drawing.Point(6, 6)
        Me.pnlDatenBankFehler.Name = "pnlDatenBankFehler"
        Me.pnlDatenBankFehler.Size = New System.Drawing.Size(520, 105)
        Me.pnlDatenBankFehler.TabIndex = 0
        Me.pnlDatenBankFehler.Tag = "Panel"
        '
        'lblDatabaseErrorMessage
        '
        Me.lblDatabaseErrorMessage.AutoSize = False
        Me.lblDatabaseErrorMessage.Location = New System.Drawing.Point(10, 10)
        Me.lblDatabaseErrorMessage.Name = "lblDatabaseErrorMessage"
        Me.lblDatabaseErrorMessage.Size = New System.Drawing.Size(500, 60)
        Me.lblDatabaseErrorMessage.TabIndex = 0
        Me.lblDatabaseErrorMessage.Text = "Die Datenbank kann nicht geöffnet werden."
        '
        'btnDatabasesSearch
        '
        Me.btnDatabasesSearch.Location = New System.Drawing.Point(10, 76)
        Me.btnDatabasesSearch.Name = "btnDatabasesSearch"
        Me.btnDatabasesSearch.Size = New System.Drawing.Size(131, 23)
        Me.btnDatabasesSearch.TabIndex = 1
        Me.btnDatabasesSearch.Text = "Bestand suchen..."
        '
        'btnDatabasesResume
        '
        Me.btnDatabasesResume.Location = New System.Drawing.Point(147, 76)
        Me.btnDatabasesResume.Name = "btnDatabasesResume"
        Me.btnDatabasesResume.Size = New System.Drawing.Size(85, 23)
        Me.btnDatabasesResume.TabIndex = 2
        Me.btnDatabasesResume.Text = "Fortsetzen"
        '
        'btnDatabasesCancel
        '
        Me.btnDatabasesCancel.Location = New System.Drawing.Point(238, 76)
        Me.btnDatabasesCancel.Name = "btnDatabasesCancel"
        Me.btnDatabasesCancel.Size = New System.Drawing.Size(79, 23)
        Me.btnDatabasesCancel.TabIndex = 3
        Me.btnDatabasesCancel.Text = "Abbrechen"
        '
        'tabStart
        '
        Me.tabStart.Location = New System.Drawing.Point(4, 22)
        Me.tabStart.Name = "tabStart"
        Me.tabStart.Size = New System.Drawing.Size(1150, 480)
        Me.tabStart.Text = "Start"
        '
        'tabPageKennwortEingabe
        '
        Me.tabPageKennwortEingabe.Controls.Add(Me.pnlKennwortEingabe)
        Me.tabPageKennwortEingabe.Location = New System.Drawing.Point(4, 22)
        Me.tabPageKennwortEingabe.Name = "tabPageKennwortEingabe"
        Me.tabPageKennwortEingabe.Size = New System.Drawing.Size(1150, 480)
        Me.tabPageKennwortEingabe.Text = "Kennwort"
        '
        'pnlKennwortEingabe
        '
        Me.pnlKennwortEingabe.Controls.Add(Me.lblKennwortEingabeDBKennwortDesc)
        Me.pnlKennwortEingabe.Controls.Add(Me.lblKennwortEingabeUserKennwortDesc)
        Me.pnlKennwortEingabe.Controls.Add(lbl_txtKennWortName)
        Me.pnlKennwortEingabe.Controls.Add(Me.txtKennWortName)
        Me.pnlKennwortEingabe.Controls.Add(lbl_txtKennWort)
        Me.pnlKennwortEingabe.Controls.Add(Me.txtKennWort)
        Me.pnlKennwortEingabe.Controls.Add(Me.btnKennwortEingabeOk)
        Me.pnlKennwortEingabe.Controls.Add(Me.btnKennwortEingabeAbbruch)
        Me.pnlKennwortEingabe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlKennwortEingabe.Location = New System.Drawing.Point(6, 6)
        Me.pnlKennwortEingabe.Name = "pnlKennwortEingabe"
        Me.pnlKennwortEingabe.Size = New System.Drawing.Size(440, 163)
        Me.pnlKennwortEingabe.TabIndex = 0
        Me.pnlKennwortEingabe.Tag = "Panel"
        '
        'lblKennwortEingabeDBKennwortDesc
        '
        Me.lblKennwortEingabeDBKennwortDesc.AutoSize = False
        Me.lblKennwortEingabeDBKennwortDesc.Location = New System.Drawing.Point(10, 10)
        Me.lblKennwortEingabeDBKennwortDesc.Name = "lblKennwortEingabeDBKennwortDesc"
        Me.lblKennwortEingabeDBKennwortDesc.Size = New System.Drawing.Size(420, 30)
        Me.lblKennwortEingabeDBKennwortDesc.TabIndex = 0
        Me.lblKennwortEingabeDBKennwortDesc.Text = "Die Datenbank ist durch ein Kennwort geschützt. Bitte geben Sie das Kennwort ein."
        '
        'lblKennwortEingabeUserKennwortDesc
        '
        Me.lblKennwortEingabeUserKennwortDesc.AutoSize = False
        Me.lblKennwortEingabeUserKennwortDesc.Location = New System.Drawing.Point(10, 46)
        Me.lblKennwortEingabeUserKennwortDesc.Name = "lblKennwortEingabeUserKennwortDesc"
        Me.lblKennwortEingabeUserKennwortDesc.Size = New System.Drawing.Size(420, 30)
        Me.lblKennwortEingabeUserKennwortDesc.TabIndex = 1
        Me.lblKennwortEingabeUserKennwortDesc.Text = "Bitte melden Sie sich mit Benutzername und Kennwort an."
        '
        'lbl_txtKennWortName
        '
        lbl_txtKennWortName.AutoSize = True
        lbl_txtKennWortName.Location = New System.Drawing.Point(10, 85)
        lbl_txtKennWortName.Name = "lbl_txtKennWortName"
        lbl_txtKennWortName.Size = New System.Drawing.Size(78, 13)
        lbl_txtKennWortName.TabIndex = 2
        lbl_txtKennWortName.Text = "Benutzername"
        '
        'txtKennWortName
        '
        Me.txtKennWortName.Location = New System.Drawing.Point(94, 82)
        Me.txtKennWortName.Name = "txtKennWortName"
        Me.txtKennWortName.Size = New System.Drawing.Size(200, 20)
        Me.txtKennWortName.TabIndex = 3
        '
        'lbl_txtKennWort
        '
        lbl_txtKennWort.AutoSize = True
        lbl_txtKennWort.Location = New System.Drawing.Point(10, 111)
        lbl_txtKennWort.Name = "lbl_txtKennWort"
        lbl_txtKennWort.Size = New System.Drawing.Size(52, 13)
        lbl_txtKennWort.TabIndex = 4
        lbl_txtKennWort.Text = "Kennwort"
        '
        'txtKennWort
        '
        Me.txtKennWort.Location = New System.Drawing.Point(94, 108)
        Me.txtKennWort.Name = "txtKennWort"
        Me.txtKennWort.Size = New System.Drawing.Size(200, 20)
        Me.txtKennWort.TabIndex = 5
        Me.txtKennWort.UseSystemPasswordChar = True
        '
        'btnKennwortEingabeOk
        '
        Me.btnKennwortEingabeOk.Location = New System.Drawing.Point(10, 134)
        Me.btnKennwortEingabeOk.Name = "btnKennwortEingabeOk"
        Me.btnKennwortEingabeOk.Size = New System.Drawing.Size(75, 23)
        Me.btnKennwortEingabeOk.TabIndex = 6
        Me.btnKennwortEingabeOk.Text = "&OK"
        '
        'btnKennwortEingabeAbbruch
        '
        Me.btnKennwortEingabeAbbruch.Location = New System.Drawing.Point(91, 134)
        Me.btnKennwortEingabeAbbruch.Name = "btnKennwortEingabeAbbruch"
        Me.btnKennwortEingabeAbbruch.Size = New System.Drawing.Size(85, 23)
        Me.btnKennwortEingabeAbbruch.TabIndex = 7
        Me.btnKennwortEingabeAbbruch.Text = "&Abbrechen"
        '
        'tabPageKennwortVerwaltung
        '
        Me.tabPageKennwortVerwaltung.Controls.Add(Me.pnlKennwortVerwaltung)
        Me.tabPageKennwortVerwaltung.Location = New System.Drawing.Point(4, 22)
        Me.tabPageKennwortVerwaltung.Name = "tabPageKennwortVerwaltung"
        Me.tabPageKennwortVerwaltung.Size = New System.Drawing.Size(1150, 480)
        Me.tabPageKennwortVerwaltung.Text = "Kennwortverwaltung"
        '
        'pnlKennwortVerwaltung
        '
        Me.pnlKennwortVerwaltung.Controls.Add(Me.lblDBKennwortVerwaltungDescription)
        Me.pnlKennwortVerwaltung.Controls.Add(Me.lblUserKennWtVerwaltung)
        Me.pnlKennwortVerwaltung.Controls.Add(Me.lblKwBisher)
        Me.pnlKennwortVerwaltung.Controls.Add(Me.txtKennwortBisher)
        Me.pnlKennwortVerwaltung.Controls.Add(Me.lblNeuesKennwort)
        Me.pnlKennwortVerwaltung.Controls.Add(Me.txtNeuesKennwort)
        Me.pnlKennwortVerwaltung.Controls.Add(Me.lblNeuesKennwortBest)
        Me.pnlKennwortVerwaltung.Controls.Add(Me.txtNeuesKennwortBest)
        Me.pnlKennwortVerwaltung.Controls.Add(Me.btnKennwortVerwaltungOk)
        Me.pnlKennwortVerwaltung.Controls.Add(Me.btnKennwortVerwaltungCancel)
        Me.pnlKennwortVerwaltung.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlKennwortVerwaltung.Location = New System.Drawing.Point(6, 6)
        Me.pnlKennwortVerwaltung.Name = "pnlKennwortVerwaltung"
        Me.pnlKennwortVerwaltung.Size = New System.Drawing.Size(440, 189)
        Me.pnlKennwortVerwaltung.TabIndex = 0
        Me.pnlKennwortVerwaltung.Tag = "Panel"
        '
        'lblDBKennwortVerwaltungDescription
        '
        Me.lblDBKennwortVerwaltungDescription.AutoSize = False
        Me.lblDBKennwortVerwaltungDescription.Location = New System.Drawing.Point(10, 10)
        Me.lblDBKennwortVerwaltungDescription.Name = "lblDBKennwortVerwaltungDescription"
        Me.lblDBKennwortVerwaltungDescription.Size = New System.Drawing.Size(420, 30)
        Me.lblDBKennwortVerwaltungDescription.TabIndex = 0
        Me.lblDBKennwortVerwaltungDescription.Text = "Ändern Sie hier das Kennwort der Datenbank."
        '
        'lblUserKennWtVerwaltung
        '
        Me.lblUserKennWtVerwaltung.AutoSize = False
        Me.lblUserKennWtVerwaltung.Location = New System.Drawing.Point(10, 46)
        Me.lblUserKennWtVerwaltung.Name = "lblUserKennWtVerwaltung"
        Me.lblUserKennWtVerwaltung.Size = New System.Drawing.Size(420, 30)
        Me.lblUserKennWtVerwaltung.TabIndex = 1
        Me.lblUserKennWtVerwaltung.Text = "Ändern Sie hier Ihr Kennwort."
        '
        'lblKwBisher
        '
        Me.lblKwBisher.AutoSize = True
        Me.lblKwBisher.Location = New System.Drawing.Point(10, 85)
        Me.lblKwBisher.Name = "lblKwBisher"
        Me.lblKwBisher.Size = New System.Drawing.Size(124, 13)
        Me.lblKwBisher.TabIndex = 2
        Me.lblKwBisher.Text = "Bisheriges Kennwort"
        '
        'txtKennwortBisher
        '
        Me.txtKennwortBisher.Location = New System.Drawing.Point(179, 82)
        Me.txtKennwortBisher.Name = "txtKennwortBisher"
        Me.txtKennwortBisher.Size = New System.Drawing.Size(200, 20)
        Me.txtKennwortBisher.TabIndex = 3
        Me.txtKennwortBisher.UseSystemPasswordChar = True
        '
        'lblNeuesKennwort
        '
        Me.lblNeuesKennwort.AutoSize = True
        Me.lblNeuesKennwort.Location = New System.Drawing.Point(10, 111)
        Me.lblNeuesKennwort.Name = "lblNeuesKennwort"
        Me.lblNeuesKennwort.Size = New System.Drawing.Size(91, 13)
        Me.lblNeuesKennwort.TabIndex = 4
        Me.lblNeuesKennwort.Text = "Neues Kennwort"
        '
        'txtNeuesKennwort
        '
        Me.txtNeuesKennwort.Location = New System.Drawing.Point(179, 108)
        Me.txtNeuesKennwort.Name = "txtNeuesKennwort"
        Me.txtNeuesKennwort.Size = New System.Drawing.Size(200, 20)
        Me.txtNeuesKennwort.TabIndex = 5
        Me.txtNeuesKennwort.UseSystemPasswordChar = True
        '
        'lblNeuesKennwortBest
        '
        Me.lblNeuesKennwortBest.AutoSize = True
        Me.lblNeuesKennwortBest.Location = New System.Drawing.Point(10, 137)
        Me.lblNeuesKennwortBest.Name = "lblNeuesKennwortBest"
        Me.lblNeuesKennwortBest.Size = New System.Drawing.Size(163, 13)
        Me.lblNeuesKennwortBest.TabIndex = 6
        Me.lblNeuesKennwortBest.Text = "Neues Kennwort bestätigen"
        '
        'txtNeuesKennwortBest
        '
        Me.txtNeuesKennwortBest.Location = New System.Drawing.Point(179, 134)
        Me.txtNeuesKennwortBest.Name = "txtNeuesKennwortBest"
        Me.txtNeuesKennwortBest.Size = New System.Drawing.Size(200, 20)
        Me.txtNeuesKennwortBest.TabIndex = 7
        Me.txtNeuesKennwortBest.UseSystemPasswordChar = True
        '
        'btnKennwortVerwaltungOk
        '
        Me.btnKennwortVerwaltungOk.Location = New System.Drawing.Point(10, 160)
        Me.btnKennwortVerwaltungOk.Name = "btnKennwortVerwaltungOk"
        Me.btnKennwortVerwaltungOk.Size = New System.Drawing.Size(75, 23)
        Me.btnKennwortVerwaltungOk.TabIndex = 8
        Me.btnKennwortVerwaltungOk.Text = "&OK"
        '
        'btnKennwortVerwaltungCancel
        '
        Me.btnKennwortVerwaltungCancel.Location = New System.Drawing.Point(91, 160)
        Me.btnKennwortVerwaltungCancel.Name = "btnKennwortVerwaltungCancel"
        Me.btnKennwortVerwaltungCancel.Size = New System.Drawing.Size(85, 23)
        Me.btnKennwortVerwaltungCancel.TabIndex = 9
        Me.btnKennwortVerwaltungCancel.Text = "&Abbrechen"
        '
        'tabEinstellungen
        '
        Me.tabEinstellungen.Controls.Add(Me.pnlEinstellungenEakte)
        Me.tabEinstellungen.Controls.Add(Me.pnlEinstellungenMSSQL)
        Me.tabEinstellungen.Controls.Add(Me.chkEinstellungenUpdatesOnStart)
        Me.tabEinstellungen.Controls.Add(Me.pnlAuto)
        Me.tabEinstellungen.Location = New System.Drawing.Point(4, 22)
        Me.tabEinstellungen.Name = "tabEinstellungen"
        Me.tabEinstellungen.Size = New System.Drawing.Size(1150, 480)
        Me.tabEinstellungen.Text = "Einstellungen"
        '
        'pnlEinstellungenEakte
        '
        Me.pnlEinstellungenEakte.Controls.Add(lblElektronischeAkte)
        Me.pnlEinstellungenEakte.Controls.Add(lbl_cmbEinstellungenScanner)
        Me.pnlEinstellungenEakte.Controls.Add(Me.cmbEinstellungenScanner)
        Me.pnlEinstellungenEakte.Controls.Add(Me.chkEinstellungenShowScannerDialog)
        Me.pnlEinstellungenEakte.Location = New System.Drawing.Point(10, 10)
        Me.pnlEinstellungenEakte.Name = "pnlEinstellungenEakte"
        Me.pnlEinstellungenEakte.Size = New System.Drawing.Size(324, 87)
        Me.pnlEinstellungenEakte.TabIndex = 0
        '
        'lblElektronischeAkte
        '
        lblElektronischeAkte.AutoSize = True
        lblElektronischeAkte.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblElektronischeAkte.Location = New System.Drawing.Point(8, 20)
        lblElektronischeAkte.Name = "lblElektronischeAkte"
        lblElektronischeAkte.Size = New System.Drawing.Size(120, 13)
        lblElektronischeAkte.TabIndex = 0
        lblElektronischeAkte.Text = "Elektronische Akte"
        '
        'lbl_cmbEinstellungenScanner
        '
        lbl_cmbEinstellungenScanner.AutoSize = True
        lbl_cmbEinstellungenScanner.Location = New System.Drawing.Point(8, 40)
        lbl_cmbEinstellungenScanner.Name = "lbl_cmbEinstellungenScanner"
        lbl_cmbEinstellungenScanner.Size = New System.Drawing.Size(46, 13)
        lbl_cmbEinstellungenScanner.TabIndex = 1
        lbl_cmbEinstellungenScanner.Text = "Scanner"
        '
        'cmbEinstellungenScanner
        '
        Me.cmbEinstellungenScanner.Location = New System.Drawing.Point(60, 37)
        Me.cmbEinstellungenScanner.Name = "cmbEinstellungenScanner"
        Me.cmbEinstellungenScanner.Size = New System.Drawing.Size(250, 21)
        Me.cmbEinstellungenScanner.TabIndex = 2
        '
        'chkEinstellungenShowScannerDialog
        '
        Me.chkEinstellungenShowScannerDialog.AutoSize = True
        Me.chkEinstellungenShowScannerDialog.Location = New System.Drawing.Point(8, 64)
        Me.chkEinstellungenShowScannerDialog.Name = "chkEinstellungenShowScannerDialog"
        Me.chkEinstellungenShowScannerDialog.Size = New System.Drawing.Size(165, 17)
        Me.chkEinstellungenShowScannerDialog.TabIndex = 3
        Me.chkEinstellungenShowScannerDialog.Text = "Scannerdialog anzeigen"
        '
        'pnlEinstellungenMSSQL
        '
        Me.pnlEinstellungenMSSQL.Controls.Add(lblSqlServer)
        Me.pnlEinstellungenMSSQL.Controls.Add(lbl_txtEinstellungenDefSqlServer)
        Me.pnlEinstellungenMSSQL.Controls.Add(Me.txtEinstellungenDefSqlServer)
        Me.pnlEinstellungenMSSQL.Controls.Add(Me.cmdEinstellungenDefSQLServer)
        Me.pnlEinstellungenMSSQL.Location = New System.Drawing.Point(10, 103)
        Me.pnlEinstellungenMSSQL.Name = "pnlEinstellungenMSSQL"
        Me.pnlEinstellungenMSSQL.Size = New System.Drawing.Size(430, 66)
        Me.pnlEinstellungenMSSQL.TabIndex = 1
        '
        'lblSqlServer
        '
        lblSqlServer.AutoSize = True
        lblSqlServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblSqlServer.Location = New System.Drawing.Point(8, 20)
        lblSqlServer.Name = "lblSqlServer"
        lblSqlServer.Size = New System.Drawing.Size(68, 13)
        lblSqlServer.TabIndex = 0
        lblSqlServer.Text = "SQL Server"
        '
        'lbl_txtEinstellungenDefSqlServer
        '
        lbl_txtEinstellungenDefSqlServer.AutoSize = True
        lbl_txtEinstellungenDefSqlServer.Location = New System.Drawing.Point(8, 40)
        lbl_txtEinstellungenDefSqlServer.Name = "lbl_txtEinstellungenDefSqlServer"
        lbl_txtEinstellungenDefSqlServer.Size = New System.Drawing.Size(124, 13)
        lbl_txtEinstellungenDefSqlServer.TabIndex = 1
        lbl_txtEinstellungenDefSqlServer.Text = "Standard SQL Server"
        '
        'txtEinstellungenDefSqlServer
        '
        Me.txtEinstellungenDefSqlServer.Location = New System.Drawing.Point(138, 37)
        Me.txtEinstellungenDefSqlServer.Name = "txtEinstellungenDefSqlServer"
        Me.txtEinstellungenDefSqlServer.Size = New System.Drawing.Size(250, 20)
        Me.txtEinstellungenDefSqlServer.TabIndex = 2
        '
        'cmdEinstellungenDefSQLServer
        '
        Me.cmdEinstellungenDefSQLServer.Location = New System.Drawing.Point(394, 37)
        Me.cmdEinstellungenDefSQLServer.Name = "cmdEinstellungenDefSQLServer"
        Me.cmdEinstellungenDefSQLServer.Size = New System.Drawing.Size(28, 23)
        Me.cmdEinstellungenDefSQLServer.TabIndex = 3
        Me.cmdEinstellungenDefSQLServer.Text = "..."
        '
        'chkEinstellungenUpdatesOnStart
        '
        Me.chkEinstellungenUpdatesOnStart.AutoSize = True
        Me.chkEinstellungenUpdatesOnStart.Location = New System.Drawing.Point(10, 175)
        Me.chkEinstellungenUpdatesOnStart.Name = "chkEinstellungenUpdatesOnStart"
        Me.chkEinstellungenUpdatesOnStart.Size = New System.Drawing.Size(217, 17)
        Me.chkEinstellungenUpdatesOnStart.TabIndex = 2
        Me.chkEinstellungenUpdatesOnStart.Text = "Beim Start nach Updates suchen"
        '
        'pnlAuto
        '
        Me.pnlAuto.Controls.Add(lbl_cmbMode)
        Me.pnlAuto.Controls.Add(Me.cmbMode)
        Me.pnlAuto.Location = New System.Drawing.Point(10, 198)
        Me.pnlAuto.Name = "pnlAuto"
        Me.pnlAuto.Size = New System.Drawing.Size(420, 29)
        Me.pnlAuto.TabIndex = 3
        '
        'lbl_cmbMode
        '
        lbl_cmbMode.AutoSize = True
        lbl_cmbMode.Location = New System.Drawing.Point(0, 5)
        lbl_cmbMode.Name = "lbl_cmbMode"
        lbl_cmbMode.Size = New System.Drawing.Size(208, 13)
        lbl_cmbMode.TabIndex = 0
        lbl_cmbMode.Text = "Modus Berechnungsautomatisierung"
        '
        'cmbMode
        '
        Me.cmbMode.Items.AddRange(New Object() {"", "Erfassungs-Client", "Berechnungs-Automatisierung"})
        Me.cmbMode.Location = New System.Drawing.Point(214, 2)
        Me.cmbMode.Name = "cmbMode"
        Me.cmbMode.Size = New System.Drawing.Size(200, 21)
        Me.cmbMode.TabIndex = 1
        '
        'tabPageLizenz
        '
        Me.tabPageLizenz.Controls.Add(Me.pnlLicence)
        Me.tabPageLizenz.Location = New System.Drawing.Point(4, 22)
        Me.tabPageLizenz.Name = "tabPageLizenz"
        Me.tabPageLizenz.Size = New System.Drawing.Size(1150, 480)
        Me.tabPageLizenz.Text = "Lizenz"
        '
        'pnlLicence
        '
        Me.pnlLicence.Controls.Add(Me.lblLicenceDescription)
        Me.pnlLicence.Controls.Add(lbl_txtLicence)
        Me.pnlLicence.Controls.Add(Me.txtLicence)
        Me.pnlLicence.Controls.Add(lbl_txtBenutzerName)
        Me.pnlLicence.Controls.Add(Me.txtBenutzerName)
        Me.pnlLicence.Controls.Add(lbl_txtBenutzerFirma)
        Me.pnlLicence.Controls.Add(Me.txtBenutzerFirma)
        Me.pnlLicence.Controls.Add(Me.btnLicenceOk)
        Me.pnlLicence.Controls.Add(Me.btnLicenceCancel)
        Me.pnlLicence.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLicence.Location = New System.Drawing.Point(6, 6)
        Me.pnlLicence.Name = "pnlLicence"
        Me.pnlLicence.Size = New System.Drawing.Size(480, 168)
        Me.pnlLicence.TabIndex = 0
        Me.pnlLicence.Tag = "Panel"
        '
        'lblLicenceDescription
        '
        Me.lblLicenceDescription.AutoSize = False
        Me.lblLicenceDescription.Location = New System.Drawing.Point(10, 10)
        Me.lblLicenceDescription.Name = "lblLicenceDescription"
        Me.lblLicenceDescription.Size = New System.Drawing.Size(460, 45)
        Me.lblLicenceDescription.TabIndex = 0
        Me.lblLicenceDescription.Text = "Bitte tragen Sie Ihren Lizenzschlüssel ein."
        '
        'lbl_txtLicence
        '
        lbl_txtLicence.AutoSize = True
        lbl_txtLicence.Location = New System.Drawing.Point(10, 64)
        lbl_txtLicence.Name = "lbl_txtLicence"
        lbl_txtLicence.Size = New System.Drawing.Size(98, 13)
        lbl_txtLicence.TabIndex = 1
        lbl_txtLicence.Text = "Lizenzschlüssel"
        '
        'txtLicence
        '
        Me.txtLicence.Location = New System.Drawing.Point(114, 61)
        Me.txtLicence.Name = "txtLicence"
        Me.txtLicence.Size = New System.Drawing.Size(320, 20)
        Me.txtLicence.TabIndex = 2
        '
        'lbl_txtBenutzerName
        '
        lbl_txtBenutzerName.AutoSize = True
        lbl_txtBenutzerName.Location = New System.Drawing.Point(10, 90)
        lbl_txtBenutzerName.Name = "lbl_txtBenutzerName"
        lbl_txtBenutzerName.Size = New System.Drawing.Size(52, 13)
        lbl_txtBenutzerName.TabIndex = 3
        lbl_txtBenutzerName.Text = "Benutzer"
        '
        'txtBenutzerName
        '
        Me.txtBenutzerName.Location = New System.Drawing.Point(114, 87)
        Me.txtBenutzerName.Name = "txtBenutzerName"
        Me.txtBenutzerName.Size = New System.Drawing.Size(320, 20)
        Me.txtBenutzerName.TabIndex = 4
        '
        'lbl_txtBenutzerFirma
        '
        lbl_txtBenutzerFirma.AutoSize = True
        lbl_txtBenutzerFirma.Location = New System.Drawing.Point(10, 116)
        lbl_txtBenutzerFirma.Name = "lbl_txtBenutzerFirma"
        lbl_txtBenutzerFirma.Size = New System.Drawing.Size(33, 13)
        lbl_txtBenutzerFirma.TabIndex = 5
        lbl_txtBenutzerFirma.Text = "Firma"
        '
        'txtBenutzerFirma
        '
        Me.txtBenutzerFirma.Location = New System.Drawing.Point(114, 113)
        Me.txtBenutzerFirma.Name = "txtBenutzerFirma"
        Me.txtBenutzerFirma.Size = New System.Drawing.Size(320, 20)
        Me.txtBenutzerFirma.TabIndex = 6
        '
        'btnLicenceOk
        '
        Me.btnLicenceOk.Location = New System.Drawing.Point(10, 139)
        Me.btnLicenceOk.Name = "btnLicenceOk"
        Me.btnLicenceOk.Size = New System.Drawing.Size(75, 23)
        Me.btnLicenceOk.TabIndex = 7
        Me.btnLicenceOk.Text = "&OK"
        '
        'btnLicenceCancel
        '
        Me.btnLicenceCancel.Location = New System.Drawing.Point(91, 139)
        Me.btnLicenceCancel.Name = "btnLicenceCancel"
        Me.btnLicenceCancel.Size = New System.Drawing.Size(85, 23)
        Me.btnLicenceCancel.TabIndex = 8
        Me.btnLicenceCancel.Text = "&Abbrechen"
        '
        'tabMandant
        '
        Me.tabMandant.Controls.Add(Me.pnlMandantInfo)
        Me.tabMandant.Controls.Add(Me.pnlMandantEdit)
        Me.tabMandant.AutoScroll = True
        Me.tabMandant.Location = New System.Drawing.Point(4, 22)
        Me.tabMandant.Name = "tabMandant"
        Me.tabMandant.Size = New System.Drawing.Size(1150, 480)
        Me.tabMandant.Text = "Mandant"
        '
        'pnlMandantInfo
        '
        Me.pnlMandantInfo.Controls.Add(Me.lblMandantInfo)
        Me.pnlMandantInfo.Controls.Add(Me.cmdMandantInfoAlleAnz)
        Me.pnlMandantInfo.Location = New System.Drawing.Point(6, 6)
        Me.pnlMandantInfo.Name = "pnlMandantInfo"
        Me.pnlMandantInfo.Size = New System.Drawing.Size(431, 31)
        Me.pnlMandantInfo.TabIndex = 0
        '
        'lblMandantInfo
        '
        Me.lblMandantInfo.AutoSize = False
        Me.lblMandantInfo.Location = New System.Drawing.Point(0, 2)
        Me.lblMandantInfo.Name = "lblMandantInfo"
        Me.lblMandantInfo.Size = New System.Drawing.Size(320, 17)
        Me.lblMandantInfo.TabIndex = 0
        Me.lblMandantInfo.Text = ""
        '
        'cmdMandantInfoAlleAnz
        '
        Me.cmdMandantInfoAlleAnz.Location = New System.Drawing.Point(326, 2)
        Me.cmdMandantInfoAlleAnz.Name = "cmdMandantInfoAlleAnz"
        Me.cmdMandantInfoAlleAnz.Size = New System.Drawing.Size(105, 23)
        Me.cmdMandantInfoAlleAnz.TabIndex = 1
        Me.cmdMandantInfoAlleAnz.Text = "Alle anzeigen"
        '
        'pnlMandantEdit
        '
        Me.pnlMandantEdit.Controls.Add(Me.lblMandantBearbeitenHeader)
        Me.pnlMandantEdit.Controls.Add(lbl_txt_mp_Mitglied)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Mitglied)
        Me.pnlMandantEdit.Controls.Add(lbl_txt_mp_OrgEinh)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_OrgEinh)
        Me.pnlMandantEdit.Controls.Add(lbl_txt_mp_Name)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Name)
        Me.pnlMandantEdit.Controls.Add(Me.lblStrasse)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Strasse)
        Me.pnlMandantEdit.Controls.Add(Me.lblPlzOrt)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Plz)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Ort)
        Me.pnlMandantEdit.Controls.Add(Me.lblMandantHinweis)
        Me.pnlMandantEdit.Controls.Add(Me.txtMandantHinweis)
        Me.pnlMandantEdit.Controls.Add(Me.Label187)
        Me.pnlMandantEdit.Controls.Add(Me.cmbMandantVersorgungsart)
        Me.pnlMandantEdit.Controls.Add(Me.cmbMandantPersonengruppe)
        Me.pnlMandantEdit.Controls.Add(Me.chkMandantArchiviert)
        Me.pnlMandantEdit.Controls.Add(Me.Panel5)
        Me.pnlMandantEdit.Controls.Add(Me.btnMandantBearbeitenOk)
        Me.pnlMandantEdit.Location = New System.Drawing.Point(6, 43)
        Me.pnlMandantEdit.Name = "pnlMandantEdit"
        Me.pnlMandantEdit.Size = New System.Drawing.Size(843, 487)
        Me.pnlMandantEdit.TabIndex = 1
        '
        'lblMandantBearbeitenHeader
        '
        Me.lblMandantBearbeitenHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMandantBearbeitenHeader.Location = New System.Drawing.Point(6, 6)
        Me.lblMandantBearbeitenHeader.Name = "lblMandantBearbeitenHeader"
        Me.lblMandantBearbeitenHeader.Size = New System.Drawing.Size(500, 18)
        Me.lblMandantBearbeitenHeader.TabIndex = 0
        Me.lblMandantBearbeitenHeader.Text = "Mandant bearbeiten"
        '
        'lbl_txt_mp_Mitglied
        '
        lbl_txt_mp_Mitglied.AutoSize = True
        lbl_txt_mp_Mitglied.Location = New System.Drawing.Point(6, 33)
        lbl_txt_mp_Mitglied.Name = "lbl_txt_mp_Mitglied"
        lbl_txt_mp_Mitglied.Size = New System.Drawing.Size(52, 13)
        lbl_txt_mp_Mitglied.TabIndex = 1
        lbl_txt_mp_Mitglied.Text = "Mitglied"
        '
        'txt_mp_Mitglied
        '
        Me.txt_mp_Mitglied.Location = New System.Drawing.Point(64, 30)
        Me.txt_mp_Mitglied.Name = "txt_mp_Mitglied"
        Me.txt_mp_Mitglied.Size = New System.Drawing.Size(120, 20)
        Me.txt_mp_Mitglied.TabIndex = 2
        '
        'lbl_txt_mp_OrgEinh
        '
        lbl_txt_mp_OrgEinh.AutoSize = True
        lbl_txt_mp_OrgEinh.Location = New System.Drawing.Point(376, 33)
        lbl_txt_mp_OrgEinh.Name = "lbl_txt_mp_OrgEinh"
        lbl_txt_mp_OrgEinh.Size = New System.Drawing.Size(130, 13)
        lbl_txt_mp_OrgEinh.TabIndex = 3
        lbl_txt_mp_OrgEinh.Text = "Organisationseinheit"
        '
        'txt_mp_OrgEinh
        '
        Me.txt_mp_OrgEinh.Location = New System.Drawing.Point(512, 30)
        Me.txt_mp_OrgEinh.Name = "txt_mp_OrgEinh"
        Me.txt_mp_OrgEinh.Size = New System.Drawing.Size(200, 20)
        Me.txt_mp_OrgEinh.TabIndex = 4
        '
        'lbl_txt_mp_Name
        '
        lbl_txt_mp_Name.AutoSize = True
        lbl_txt_mp_Name.Location = New System.Drawing.Point(6, 59)
        lbl_txt_mp_Name.Name = "lbl_txt_mp_Name"
        lbl_txt_mp_Name.Size = New System.Drawing.Size(26, 13)
        lbl_txt_mp_Name.TabIndex = 5
        lbl_txt_mp_Name.Text = "Name"
        '
        'txt_mp_Name
        '
        Me.txt_mp_Name.Location = New System.Drawing.Point(64, 56)
        Me.txt_mp_Name.Name = "txt_mp_Name"
        Me.txt_mp_Name.Size = New System.Drawing.Size(300, 20)
        Me.txt_mp_Name.TabIndex = 6
        '
        'lblStrasse
        '
        Me.lblStrasse.AutoSize = True
        Me.lblStrasse.Location = New System.Drawing.Point(6, 85)
        Me.lblStrasse.Name = "lblStrasse"
        Me.lblStrasse.Size = New System.Drawing.Size(46, 13)
        Me.lblStrasse.TabIndex = 7
        Me.lblStrasse.Text = "Strasse"
        '
        'txt_mp_Strasse
        '
        Me.txt_mp_Strasse.Location = New System.Drawing.Point(64, 82)
        Me.txt_mp_Strasse.Name = "txt_mp_Strasse"
        Me.txt_mp_Strasse.Size = New System.Drawing.Size(300, 20)
        Me.txt_mp_Strasse.TabIndex = 8
        '
        'lblPlzOrt
        '
        Me.lblPlzOrt.AutoSize = True
        Me.lblPlzOrt.Location = New System.Drawing.Point(6, 111)
        Me.lblPlzOrt.Name = "lblPlzOrt"
        Me.lblPlzOrt.Size = New System.Drawing.Size(59, 13)
        Me.lblPlzOrt.TabIndex = 9
        Me.lblPlzOrt.Text = "PLZ / Ort"
        '
        'txt_mp_Plz
        '
        Me.txt_mp_Plz.Location = New System.Drawing.Point(71, 108)
        Me.txt_mp_Plz.Name = "txt_mp_Plz"
        Me.txt_mp_Plz.Size = New System.Drawing.Size(60, 20)
        Me.txt_mp_Plz.TabIndex = 10
        '
        'txt_mp_Ort
        '
        Me.txt_mp_Ort.Location = New System.Drawing.Point(137, 108)
        Me.txt_mp_Ort.Name = "txt_mp_Ort"
        Me.txt_mp_Ort.Size = New System.Drawing.Size(234, 20)
        Me.txt_mp_Ort.TabIndex = 11
        '
        'lblMandantHinweis
        '
        Me.lblMandantHinweis.AutoSize = True
        Me.lblMandantHinweis.Location = New System.Drawing.Point(6, 137)
        Me.lblMandantHinweis.Name = "lblMandantHinweis"
        Me.lblMandantHinweis.Size = New System.Drawing.Size(46, 13)
        Me.lblMandantHinweis.TabIndex = 12
        Me.lblMandantHinweis.Text = "Hinweis"
        '
        'txtMandantHinweis
        '
        Me.txtMandantHinweis.Location = New System.Drawing.Point(64, 134)
        Me.txtMandantHinweis.Name = "txtMandantHinweis"
        Me.txtMandantHinweis.Size = New System.Drawing.Size(300, 20)
        Me.txtMandantHinweis.TabIndex = 13
        '
        'Label187
        '
        Me.Label187.AutoSize = True
        Me.Label187.Location = New System.Drawing.Point(6, 163)
        Me.Label187.Name = "Label187"
        Me.Label187.Size = New System.Drawing.Size(169, 13)
        Me.Label187.TabIndex = 14
        Me.Label187.Text = "Vorgaben für neue Personen"
        '
        'cmbMandantVersorgungsart
        '
        Me.cmbMandantVersorgungsart.Location = New System.Drawing.Point(181, 160)
        Me.cmbMandantVersorgungsart.Name = "cmbMandantVersorgungsart"
        Me.cmbMandantVersorgungsart.Size = New System.Drawing.Size(150, 21)
        Me.cmbMandantVersorgungsart.TabIndex = 15
        '
        'cmbMandantPersonengruppe
        '
        Me.cmbMandantPersonengruppe.Location = New System.Drawing.Point(337, 160)
        Me.cmbMandantPersonengruppe.Name = "cmbMandantPersonengruppe"
        Me.cmbMandantPersonengruppe.Size = New System.Drawing.Size(150, 21)
        Me.cmbMandantPersonengruppe.TabIndex = 16
        '
        'chkMandantArchiviert
        '
        Me.chkMandantArchiviert.AutoSize = True
        Me.chkMandantArchiviert.Location = New System.Drawing.Point(6, 187)
        Me.chkMandantArchiviert.Name = "chkMandantArchiviert"
        Me.chkMandantArchiviert.Size = New System.Drawing.Size(87, 17)
        Me.chkMandantArchiviert.TabIndex = 17
        Me.chkMandantArchiviert.Text = "archiviert"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(lbl_cmbMandantBewertungsverfahren)
        Me.Panel5.Controls.Add(Me.cmbMandantBewertungsverfahren)
        Me.Panel5.Controls.Add(lbl_cmb_mp_BilMon)
        Me.Panel5.Controls.Add(Me.cmb_mp_BilMon)
        Me.Panel5.Controls.Add(lbl_cmbMandantFinBeg)
        Me.Panel5.Controls.Add(Me.cmbMandantFinBeg)
        Me.Panel5.Controls.Add(lbl_cmbMandantZins)
        Me.Panel5.Controls.Add(Me.cmbMandantZins)
        Me.Panel5.Controls.Add(lbl_txtMandantZinsVers)
        Me.Panel5.Controls.Add(Me.txtMandantZinsVers)
        Me.Panel5.Controls.Add(lbl_txtMandantZinsBH)
        Me.Panel5.Controls.Add(Me.txtMandantZinsBH)
        Me.Panel5.Controls.Add(lbl_txtMandantZinsATZ)
        Me.Panel5.Controls.Add(Me.txtMandantZinsATZ)
        Me.Panel5.Controls.Add(lbl_txtMandantRenteAb)
        Me.Panel5.Controls.Add(Me.txtMandantRenteAb)
        Me.Panel5.Controls.Add(lbl_txtMandantWaisenEA)
        Me.Panel5.Controls.Add(Me.txtMandantWaisenEA)
        Me.Panel5.Controls.Add(lbl_txtMandantAnzRen)
        Me.Panel5.Controls.Add(Me.txtMandantAnzRen)
        Me.Panel5.Controls.Add(Me.lblBundesLand)
        Me.Panel5.Controls.Add(Me.cmb_mp_BundesLand)
        Me.Panel5.Controls.Add(Me.lblMandantHRWertCapt)
        Me.Panel5.Controls.Add(Me.txtMandantHRWert)
        Me.Panel5.Controls.Add(Me.lblMandantHRWert)
        Me.Panel5.Controls.Add(Me.lblMandantAnrechGesRenteProzCapt)
        Me.Panel5.Controls.Add(Me.txtMandantAnrechGesRenteProz)
        Me.Panel5.Controls.Add(Me.lblMandantAnrechGesRenteProz)
        Me.Panel5.Controls.Add(Me.lblMandantGutachten)
        Me.Panel5.Controls.Add(Me.txt_mp_Gutachten)
        Me.Panel5.Location = New System.Drawing.Point(6, 210)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(831, 242)
        Me.Panel5.TabIndex = 18
        '
        'lbl_cmbMandantBewertungsverfahren
        '
        lbl_cmbMandantBewertungsverfahren.AutoSize = True
        lbl_cmbMandantBewertungsverfahren.Location = New System.Drawing.Point(0, 7)
        lbl_cmbMandantBewertungsverfahren.Name = "lbl_cmbMandantBewertungsverfahren"
        lbl_cmbMandantBewertungsverfahren.Size = New System.Drawing.Size(124, 13)
        lbl_cmbMandantBewertungsverfahren.TabIndex = 0
        lbl_cmbMandantBewertungsverfahren.Text = "Bewertungsverfahren"
        '
        'cmbMandantBewertungsverfahren
        '
        Me.cmbMandantBewertungsverfahren.Location = New System.Drawing.Point(175, 4)
        Me.cmbMandantBewertungsverfahren.Name = "cmbMandantBewertungsverfahren"
        Me.cmbMandantBewertungsverfahren.Size = New System.Drawing.Size(300, 21)
        Me.cmbMandantBewertungsverfahren.TabIndex = 1
        '
        'lbl_cmb_mp_BilMon
        '
        lbl_cmb_mp_BilMon.AutoSize = True
        lbl_cmb_mp_BilMon.Location = New System.Drawing.Point(0, 34)
        lbl_cmb_mp_BilMon.Name = "lbl_cmb_mp_BilMon"
        lbl_cmb_mp_BilMon.Size = New System.Drawing.Size(72, 13)
        lbl_cmb_mp_BilMon.TabIndex = 2
        lbl_cmb_mp_BilMon.Text = "Bilanzmonat"
        '
        'cmb_mp_BilMon
        '
        Me.cmb_mp_BilMon.Location = New System.Drawing.Point(175, 31)
        Me.cmb_mp_BilMon.Name = "cmb_mp_BilMon"
        Me.cmb_mp_BilMon.Size = New System.Drawing.Size(120, 21)
        Me.cmb_mp_BilMon.TabIndex = 3
        '
        'lbl_cmbMandantFinBeg
        '
        lbl_cmbMandantFinBeg.AutoSize = True
        lbl_cmbMandantFinBeg.Location = New System.Drawing.Point(487, 34)
        lbl_cmbMandantFinBeg.Name = "lbl_cmbMandantFinBeg"
        lbl_cmbMandantFinBeg.Size = New System.Drawing.Size(124, 13)
        lbl_cmbMandantFinBeg.TabIndex = 4
        lbl_cmbMandantFinBeg.Text = "Finanzierungsbeginn"
        '
        'cmbMandantFinBeg
        '
        Me.cmbMandantFinBeg.Location = New System.Drawing.Point(675, 31)
        Me.cmbMandantFinBeg.Name = "cmbMandantFinBeg"
        Me.cmbMandantFinBeg.Size = New System.Drawing.Size(120, 21)
        Me.cmbMandantFinBeg.TabIndex = 5
        '
        'lbl_cmbMandantZins
        '
        lbl_cmbMandantZins.AutoSize = True
        lbl_cmbMandantZins.Location = New System.Drawing.Point(0, 61)
        lbl_cmbMandantZins.Name = "lbl_cmbMandantZins"
        lbl_cmbMandantZins.Size = New System.Drawing.Size(85, 13)
        lbl_cmbMandantZins.TabIndex = 6
        lbl_cmbMandantZins.Text = "Zinsgrundlage"
        '
        'cmbMandantZins
        '
        Me.cmbMandantZins.Location = New System.Drawing.Point(175, 58)
        Me.cmbMandantZins.Name = "cmbMandantZins"
        Me.cmbMandantZins.Size = New System.Drawing.Size(150, 21)
        Me.cmbMandantZins.TabIndex = 7
        '
        'lbl_txtMandantZinsVers
        '
        lbl_txtMandantZinsVers.AutoSize = True
        lbl_txtMandantZinsVers.Location = New System.Drawing.Point(487, 61)
        lbl_txtMandantZinsVers.Name = "lbl_txtMandantZinsVers"
        lbl_txtMandantZinsVers.Size = New System.Drawing.Size(182, 13)
        lbl_txtMandantZinsVers.TabIndex = 8
        lbl_txtMandantZinsVers.Text = "Rechnungszins für Versorgung"
        '
        'txtMandantZinsVers
        '
        Me.txtMandantZinsVers.Location = New System.Drawing.Point(675, 58)
        Me.txtMandantZinsVers.Name = "txtMandantZinsVers"
        Me.txtMandantZinsVers.Size = New System.Drawing.Size(60, 20)
        Me.txtMandantZinsVers.TabIndex = 9
        '
        'lbl_txtMandantZinsBH
        '
        lbl_txtMandantZinsBH.AutoSize = True
        lbl_txtMandantZinsBH.Location = New System.Drawing.Point(0, 88)
        lbl_txtMandantZinsBH.Name = "lbl_txtMandantZinsBH"
        lbl_txtMandantZinsBH.Size = New System.Drawing.Size(169, 13)
        lbl_txtMandantZinsBH.TabIndex = 10
        lbl_txtMandantZinsBH.Text = "Rechnungszins für Beihilfe"
        '
        'txtMandantZinsBH
        '
        Me.txtMandantZinsBH.Location = New System.Drawing.Point(175, 85)
        Me.txtMandantZinsBH.Name = "txtMandantZinsBH"
        Me.txtMandantZinsBH.Size = New System.Drawing.Size(60, 20)
        Me.txtMandantZinsBH.TabIndex = 11
        '
        'lbl_txtMandantZinsATZ
        '
        lbl_txtMandantZinsATZ.AutoSize = True
        lbl_txtMandantZinsATZ.Location = New System.Drawing.Point(487, 88)
        lbl_txtMandantZinsATZ.Name = "lbl_txtMandantZinsATZ"
        lbl_txtMandantZinsATZ.Size = New System.Drawing.Size(137, 13)
        lbl_txtMandantZinsATZ.TabIndex = 12
        lbl_txtMandantZinsATZ.Text = "Rechnungszins für ATZ"
        '
        'txtMandantZinsATZ
        '
        Me.txtMandantZinsATZ.Location = New System.Drawing.Point(675, 85)
        Me.txtMandantZinsATZ.Name = "txtMandantZinsATZ"
        Me.txtMandantZinsATZ.Size = New System.Drawing.Size(60, 20)
        Me.txtMandantZinsATZ.TabIndex = 13
        '
        'lbl_txtMandantRenteAb
        '
        lbl_txtMandantRenteAb.AutoSize = True
        lbl_txtMandantRenteAb.Location = New System.Drawing.Point(0, 114)
        lbl_txtMandantRenteAb.Name = "lbl_txtMandantRenteAb"
        lbl_txtMandantRenteAb.Size = New System.Drawing.Size(52, 13)
        lbl_txtMandantRenteAb.TabIndex = 14
        lbl_txtMandantRenteAb.Text = "Rente ab"
        '
        'txtMandantRenteAb
        '
        Me.txtMandantRenteAb.Location = New System.Drawing.Point(175, 111)
        Me.txtMandantRenteAb.Name = "txtMandantRenteAb"
        Me.txtMandantRenteAb.Size = New System.Drawing.Size(60, 20)
        Me.txtMandantRenteAb.TabIndex = 15
        '
        'lbl_txtMandantWaisenEA
        '
        lbl_txtMandantWaisenEA.AutoSize = True
        lbl_txtMandantWaisenEA.Location = New System.Drawing.Point(487, 114)
        lbl_txtMandantWaisenEA.Name = "lbl_txtMandantWaisenEA"
        lbl_txtMandantWaisenEA.Size = New System.Drawing.Size(163, 13)
        lbl_txtMandantWaisenEA.TabIndex = 16
        lbl_txtMandantWaisenEA.Text = "Endalter für Waisenbezüge"
        '
        'txtMandantWaisenEA
        '
        Me.txtMandantWaisenEA.Location = New System.Drawing.Point(675, 111)
        Me.txtMandantWaisenEA.Name = "txtMandantWaisenEA"
        Me.txtMandantWaisenEA.Size = New System.Drawing.Size(60, 20)
        Me.txtMandantWaisenEA.TabIndex = 17
        '
        'lbl_txtMandantAnzRen
        '
        lbl_txtMandantAnzRen.AutoSize = True
        lbl_txtMandantAnzRen.Location = New System.Drawing.Point(0, 140)
        lbl_txtMandantAnzRen.Name = "lbl_txtMandantAnzRen"
        lbl_txtMandantAnzRen.Size = New System.Drawing.Size(137, 13)
        lbl_txtMandantAnzRen.TabIndex = 18
        lbl_txtMandantAnzRen.Text = "Anzahl Zahlungen p.a."
        '
        'txtMandantAnzRen
        '
        Me.txtMandantAnzRen.Location = New System.Drawing.Point(175, 137)
        Me.txtMandantAnzRen.Name = "txtMandantAnzRen"
        Me.txtMandantAnzRen.Size = New System.Drawing.Size(60, 20)
        Me.txtMandantAnzRen.TabIndex = 19
        '
        'lblBundesLand
        '
        Me.lblBundesLand.AutoSize = True
        Me.lblBundesLand.Location = New System.Drawing.Point(487, 140)
        Me.lblBundesLand.Name = "lblBundesLand"
        Me.lblBundesLand.Size = New System.Drawing.Size(65, 13)
        Me.lblBundesLand.TabIndex = 20
        Me.lblBundesLand.Text = "Bundesland"
        '
        'cmb_mp_BundesLand
        '
        Me.cmb_mp_BundesLand.Location = New System.Drawing.Point(675, 137)
        Me.cmb_mp_BundesLand.Name = "cmb_mp_BundesLand"
        Me.cmb_mp_BundesLand.Size = New System.Drawing.Size(150, 21)
        Me.cmb_mp_BundesLand.TabIndex = 21
        '
        'lblMandantHRWertCapt
        '
        Me.lblMandantHRWertCapt.AutoSize = True
        Me.lblMandantHRWertCapt.Location = New System.Drawing.Point(0, 167)
        Me.lblMandantHRWertCapt.Name = "lblMandantHRWertCapt"
        Me.lblMandantHRWertCapt.Size = New System.Drawing.Size(202, 13)
        Me.lblMandantHRWertCapt.TabIndex = 22
        Me.lblMandantHRWertCapt.Text = "Hinterbliebenen Versorgungssatz"
        '
        'txtMandantHRWert
        '
        Me.txtMandantHRWert.Location = New System.Drawing.Point(208, 164)
        Me.txtMandantHRWert.Name = "txtMandantHRWert"
        Me.txtMandantHRWert.Size = New System.Drawing.Size(60, 20)
        Me.txtMandantHRWert.TabIndex = 23
        '
        'lblMandantHRWert
        '
        Me.lblMandantHRWert.AutoSize = True
        Me.lblMandantHRWert.Location = New System.Drawing.Point(274, 164)
        Me.lblMandantHRWert.Name = "lblMandantHRWert"
        Me.lblMandantHRWert.Size = New System.Drawing.Size(10, 13)
        Me.lblMandantHRWert.TabIndex = 24
        Me.lblMandantHRWert.Text = "%"
        '
        'lblMandantAnrechGesRenteProzCapt
        '
        Me.lblMandantAnrechGesRenteProzCapt.AutoSize = True
        Me.lblMandantAnrechGesRenteProzCapt.Location = New System.Drawing.Point(0, 193)
        Me.lblMandantAnrechGesRenteProzCapt.Name = "lblMandantAnrechGesRenteProzCapt"
        Me.lblMandantAnrechGesRenteProzCapt.Size = New System.Drawing.Size(124, 13)
        Me.lblMandantAnrechGesRenteProzCapt.TabIndex = 25
        Me.lblMandantAnrechGesRenteProzCapt.Text = "Rechnungsfaktor GRV"
        '
        'txtMandantAnrechGesRenteProz
        '
        Me.txtMandantAnrechGesRenteProz.Location = New System.Drawing.Point(130, 190)
        Me.txtMandantAnrechGesRenteProz.Name = "txtMandantAnrechGesRenteProz"
        Me.txtMandantAnrechGesRenteProz.Size = New System.Drawing.Size(60, 20)
        Me.txtMandantAnrechGesRenteProz.TabIndex = 26
        '
        'lblMandantAnrechGesRenteProz
        '
        Me.lblMandantAnrechGesRenteProz.AutoSize = True
        Me.lblMandantAnrechGesRenteProz.Location = New System.Drawing.Point(196, 190)
        Me.lblMandantAnrechGesRenteProz.Name = "lblMandantAnrechGesRenteProz"
        Me.lblMandantAnrechGesRenteProz.Size = New System.Drawing.Size(10, 13)
        Me.lblMandantAnrechGesRenteProz.TabIndex = 27
        Me.lblMandantAnrechGesRenteProz.Text = "%"
        '
        'lblMandantGutachten
        '
        Me.lblMandantGutachten.AutoSize = True
        Me.lblMandantGutachten.Location = New System.Drawing.Point(0, 219)
        Me.lblMandantGutachten.Name = "lblMandantGutachten"
        Me.lblMandantGutachten.Size = New System.Drawing.Size(130, 13)
        Me.lblMandantGutachten.TabIndex = 28
        Me.lblMandantGutachten.Text = "Gutachten-Textnummer"
        '
        'txt_mp_Gutachten
        '
        Me.txt_mp_Gutachten.Location = New System.Drawing.Point(175, 216)
        Me.txt_mp_Gutachten.Name = "txt_mp_Gutachten"
        Me.txt_mp_Gutachten.Size = New System.Drawing.Size(40, 20)
        Me.txt_mp_Gutachten.TabIndex = 29
        '
        'btnMandantBearbeitenOk
        '
        Me.btnMandantBearbeitenOk.Location = New System.Drawing.Point(6, 458)
        Me.btnMandantBearbeitenOk.Name = "btnMandantBearbeitenOk"
        Me.btnMandantBearbeitenOk.Size = New System.Drawing.Size(75, 23)
        Me.btnMandantBearbeitenOk.TabIndex = 19
        Me.btnMandantBearbeitenOk.Text = "OK"
        '
        'tabOptionen
        '
        Me.tabOptionen.Controls.Add(Me.pnlOptionen)
        Me.tabOptionen.AutoScroll = True
        Me.tabOptionen.Location = New System.Drawing.Point(4, 22)
        Me.tabOptionen.Name = "tabOptionen"
        Me.tabOptionen.Size = New System.Drawing.Size(1150, 480)
        Me.tabOptionen.Text = "Optionen"
        '
        'pnlOptionen
        '
        Me.pnlOptionen.Controls.Add(Me.pnlOptionenAnsicht)
        Me.pnlOptionen.Controls.Add(Me.pnlAnsichtErgebnis)
        Me.pnlOptionen.Controls.Add(Me.pnlOptionenDrucken)
        Me.pnlOptionen.Controls.Add(Me.pnlOptionenFarben)
        Me.pnlOptionen.Controls.Add(Me.pnlOptionenBeschrZusatzinfo)
        Me.pnlOptionen.Controls.Add(Me.pnlOptionenGutachten)
        Me.pnlOptionen.Controls.Add(Me.pnlOptionenEMailAdresse)
        Me.pnlOptionen.Controls.Add(Me.Panel14)
        Me.pnlOptionen.Controls.Add(Me.Panel16)
        Me.pnlOptionen.Location = New System.Drawing.Point(6, 6)
        Me.pnlOptionen.Name = "pnlOptionen"
        Me.pnlOptionen.Size = New System.Drawing.Size(1001, 402)
        Me.pnlOptionen.TabIndex = 0
        '
        'pnlOptionenAnsicht
        '
        Me.pnlOptionenAnsicht.Controls.Add(lblBildschirmaufteilung)
        Me.pnlOptionenAnsicht.Controls.Add(Me.optAnsicht1)
        Me.pnlOptionenAnsicht.Controls.Add(Me.optAnsicht2)
        Me.pnlOptionenAnsicht.Controls.Add(Me.optAnsicht3)
        Me.pnlOptionenAnsicht.Controls.Add(Me.optAnsicht4)
        Me.pnlOptionenAnsicht.Location = New System.Drawing.Point(6, 6)
        Me.pnlOptionenAnsicht.Name = "pnlOptionenAnsicht"
        Me.pnlOptionenAnsicht.Size = New System.Drawing.Size(358, 60)
        Me.pnlOptionenAnsicht.TabIndex = 0
        '
        'lblBildschirmaufteilung
        '
        lblBildschirmaufteilung.AutoSize = True
        lblBildschirmaufteilung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblBildschirmaufteilung.Location = New System.Drawing.Point(8, 20)
        lblBildschirmaufteilung.Name = "lblBildschirmaufteilung"
        lblBildschirmaufteilung.Size = New System.Drawing.Size(133, 13)
        lblBildschirmaufteilung.TabIndex = 0
        lblBildschirmaufteilung.Text = "Bildschirmaufteilung"
        '
        'optAnsicht1
        '
        Me.optAnsicht1.AutoSize = True
        Me.optAnsicht1.Location = New System.Drawing.Point(8, 37)
        Me.optAnsicht1.Name = "optAnsicht1"
        Me.optAnsicht1.Size = New System.Drawing.Size(81, 17)
        Me.optAnsicht1.TabIndex = 1
        Me.optAnsicht1.Text = "Ansicht 1"
        '
        'optAnsicht2
        '
        Me.optAnsicht2.AutoSize = True
        Me.optAnsicht2.Location = New System.Drawing.Point(95, 37)
        Me.optAnsicht2.Name = "optAnsicht2"
        Me.optAnsicht2.Size = New System.Drawing.Size(81, 17)
        Me.optAnsicht2.TabIndex = 2
        Me.optAnsicht2.Text = "Ansicht 2"
        '
        'optAnsicht3
        '
        Me.optAnsicht3.AutoSize = True
        Me.optAnsicht3.Location = New System.Drawing.Point(182, 37)
        Me.optAnsicht3.Name = "optAnsicht3"
        Me.optAnsicht3.Size = New System.Drawing.Size(81, 17)
        Me.optAnsicht3.TabIndex = 3
        Me.optAnsicht3.Text = "Ansicht 3"
        '
        'optAnsicht4
        '
        Me.optAnsicht4.AutoSize = True
        Me.optAnsicht4.Location = New System.Drawing.Point(269, 37)
        Me.optAnsicht4.Name = "optAnsicht4"
        Me.optAnsicht4.Size = New System.Drawing.Size(81, 17)
        Me.optAnsicht4.TabIndex = 4
        Me.optAnsicht4.Text = "Ansicht 4"
        '
        'pnlAnsichtErgebnis
        '
        Me.pnlAnsichtErgebnis.Controls.Add(lblErgebnisansicht)
        Me.pnlAnsichtErgebnis.Controls.Add(Me.optDefDB)
        Me.pnlAnsichtErgebnis.Controls.Add(Me.optDefMandant)
        Me.pnlAnsichtErgebnis.Location = New System.Drawing.Point(370, 6)
        Me.pnlAnsichtErgebnis.Name = "pnlAnsichtErgebnis"
        Me.pnlAnsichtErgebnis.Size = New System.Drawing.Size(209, 60)
        Me.pnlAnsichtErgebnis.TabIndex = 1
        '
        'lblErgebnisansicht
        '
        lblErgebnisansicht.AutoSize = True
        lblErgebnisansicht.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblErgebnisansicht.Location = New System.Drawing.Point(8, 20)
        lblErgebnisansicht.Name = "lblErgebnisansicht"
        lblErgebnisansicht.Size = New System.Drawing.Size(101, 13)
        lblErgebnisansicht.TabIndex = 0
        lblErgebnisansicht.Text = "Ergebnisansicht"
        '
        'optDefDB
        '
        Me.optDefDB.AutoSize = True
        Me.optDefDB.Location = New System.Drawing.Point(8, 37)
        Me.optDefDB.Name = "optDefDB"
        Me.optDefDB.Size = New System.Drawing.Size(100, 17)
        Me.optDefDB.TabIndex = 1
        Me.optDefDB.Text = "je Datenbank"
        '
        'optDefMandant
        '
        Me.optDefMandant.AutoSize = True
        Me.optDefMandant.Location = New System.Drawing.Point(114, 37)
        Me.optDefMandant.Name = "optDefMandant"
        Me.optDefMandant.Size = New System.Drawing.Size(87, 17)
        Me.optDefMandant.TabIndex = 2
        Me.optDefMandant.Text = "je Mandant"
        '
        'pnlOptionenDrucken
        '
        Me.pnlOptionenDrucken.Controls.Add(lblDrucken)
        Me.pnlOptionenDrucken.Controls.Add(lbl_cmbMnuPrint)
        Me.pnlOptionenDrucken.Controls.Add(Me.cmbMnuPrint)
        Me.pnlOptionenDrucken.Controls.Add(lbl_txtOptionenAnzJahre)
        Me.pnlOptionenDrucken.Controls.Add(Me.txtOptionenAnzJahre)
        Me.pnlOptionenDrucken.Controls.Add(Me.optSortierungPersonName)
        Me.pnlOptionenDrucken.Controls.Add(Me.optSortierungPersonNummer)
        Me.pnlOptionenDrucken.Controls.Add(Me.chkNurRelevanteBerichte)
        Me.pnlOptionenDrucken.Location = New System.Drawing.Point(6, 72)
        Me.pnlOptionenDrucken.Name = "pnlOptionenDrucken"
        Me.pnlOptionenDrucken.Size = New System.Drawing.Size(443, 110)
        Me.pnlOptionenDrucken.TabIndex = 2
        '
        'lblDrucken
        '
        lblDrucken.AutoSize = True
        lblDrucken.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblDrucken.Location = New System.Drawing.Point(8, 20)
        lblDrucken.Name = "lblDrucken"
        lblDrucken.Size = New System.Drawing.Size(49, 13)
        lblDrucken.TabIndex = 0
        lblDrucken.Text = "Drucken"
        '
        'lbl_cmbMnuPrint
        '
        lbl_cmbMnuPrint.AutoSize = True
        lbl_cmbMnuPrint.Location = New System.Drawing.Point(8, 40)
        lbl_cmbMnuPrint.Name = "lbl_cmbMnuPrint"
        lbl_cmbMnuPrint.Size = New System.Drawing.Size(59, 13)
        lbl_cmbMnuPrint.TabIndex = 1
        lbl_cmbMnuPrint.Text = "Druckmenü"
        '
        'cmbMnuPrint
        '
        Me.cmbMnuPrint.Items.AddRange(New Object() {"Druckvorschau", "Drucken"})
        Me.cmbMnuPrint.Location = New System.Drawing.Point(73, 37)
        Me.cmbMnuPrint.Name = "cmbMnuPrint"
        Me.cmbMnuPrint.Size = New System.Drawing.Size(150, 21)
        Me.cmbMnuPrint.TabIndex = 2
        '
        'lbl_txtOptionenAnzJahre
        '
        lbl_txtOptionenAnzJahre.AutoSize = True
        lbl_txtOptionenAnzJahre.Location = New System.Drawing.Point(235, 40)
        lbl_txtOptionenAnzJahre.Name = "lbl_txtOptionenAnzJahre"
        lbl_txtOptionenAnzJahre.Size = New System.Drawing.Size(137, 13)
        lbl_txtOptionenAnzJahre.TabIndex = 3
        lbl_txtOptionenAnzJahre.Text = "Anzahl Teilwertzeilen"
        '
        'txtOptionenAnzJahre
        '
        Me.txtOptionenAnzJahre.Location = New System.Drawing.Point(378, 37)
        Me.txtOptionenAnzJahre.Name = "txtOptionenAnzJahre"
        Me.txtOptionenAnzJahre.Size = New System.Drawing.Size(40, 20)
        Me.txtOptionenAnzJahre.TabIndex = 4
        '
        'optSortierungPersonName
        '
        Me.optSortierungPersonName.AutoSize = True
        Me.optSortierungPersonName.Location = New System.Drawing.Point(8, 64)
        Me.optSortierungPersonName.Name = "optSortierungPersonName"
        Me.optSortierungPersonName.Size = New System.Drawing.Size(204, 17)
        Me.optSortierungPersonName.TabIndex = 5
        Me.optSortierungPersonName.Text = "Personen nach Name sortieren"
        '
        'optSortierungPersonNummer
        '
        Me.optSortierungPersonNummer.AutoSize = True
        Me.optSortierungPersonNummer.Location = New System.Drawing.Point(218, 64)
        Me.optSortierungPersonNummer.Name = "optSortierungPersonNummer"
        Me.optSortierungPersonNummer.Size = New System.Drawing.Size(217, 17)
        Me.optSortierungPersonNummer.TabIndex = 6
        Me.optSortierungPersonNummer.Text = "Personen nach Nummer sortieren"
        '
        'chkNurRelevanteBerichte
        '
        Me.chkNurRelevanteBerichte.AutoSize = True
        Me.chkNurRelevanteBerichte.Location = New System.Drawing.Point(8, 87)
        Me.chkNurRelevanteBerichte.Name = "chkNurRelevanteBerichte"
        Me.chkNurRelevanteBerichte.Size = New System.Drawing.Size(224, 17)
        Me.chkNurRelevanteBerichte.TabIndex = 7
        Me.chkNurRelevanteBerichte.Text = "nur relevante Berichte anzeigen"
        '
        'pnlOptionenFarben
        '
        Me.pnlOptionenFarben.Controls.Add(lblFarben)
        Me.pnlOptionenFarben.Controls.Add(Me.Panel3)
        Me.pnlOptionenFarben.Controls.Add(lblGruppe)
        Me.pnlOptionenFarben.Controls.Add(Me.Panel2)
        Me.pnlOptionenFarben.Controls.Add(lblHervorhebung)
        Me.pnlOptionenFarben.Controls.Add(Me.Panel20)
        Me.pnlOptionenFarben.Controls.Add(Me.Button12)
        Me.pnlOptionenFarben.Location = New System.Drawing.Point(455, 72)
        Me.pnlOptionenFarben.Name = "pnlOptionenFarben"
        Me.pnlOptionenFarben.Size = New System.Drawing.Size(540, 59)
        Me.pnlOptionenFarben.TabIndex = 3
        '
        'lblFarben
        '
        lblFarben.AutoSize = True
        lblFarben.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblFarben.Location = New System.Drawing.Point(8, 6)
        lblFarben.Name = "lblFarben"
        lblFarben.Size = New System.Drawing.Size(42, 13)
        lblFarben.TabIndex = 0
        lblFarben.Text = "Farben"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label12)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Location = New System.Drawing.Point(8, 23)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(120, 30)
        Me.Panel3.TabIndex = 1
        '
        'Label12
        '
        Me.Label12.AutoSize = False
        Me.Label12.Location = New System.Drawing.Point(6, 6)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(90, 17)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Bezeichner"
        '
        'lblGruppe
        '
        lblGruppe.AutoSize = True
        lblGruppe.Location = New System.Drawing.Point(134, 23)
        lblGruppe.Name = "lblGruppe"
        lblGruppe.Size = New System.Drawing.Size(49, 13)
        lblGruppe.TabIndex = 2
        lblGruppe.Text = "Gruppe:"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Location = New System.Drawing.Point(189, 23)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(40, 20)
        Me.Panel2.TabIndex = 3
        '
        'lblHervorhebung
        '
        lblHervorhebung.AutoSize = True
        lblHervorhebung.Location = New System.Drawing.Point(235, 23)
        lblHervorhebung.Name = "lblHervorhebung"
        lblHervorhebung.Size = New System.Drawing.Size(88, 13)
        lblHervorhebung.TabIndex = 4
        lblHervorhebung.Text = "Hervorhebung:"
        '
        'Panel20
        '
        Me.Panel20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel20.Location = New System.Drawing.Point(329, 23)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(40, 20)
        Me.Panel20.TabIndex = 5
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(375, 23)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(157, 23)
        Me.Button12.TabIndex = 6
        Me.Button12.Text = "Farbe Hervorhebung..."
        '
        'pnlOptionenBeschrZusatzinfo
        '
        Me.pnlOptionenBeschrZusatzinfo.Controls.Add(lblBeschriftungen)
        Me.pnlOptionenBeschrZusatzinfo.Controls.Add(lbl_txtOptBeschriftungMandant)
        Me.pnlOptionenBeschrZusatzinfo.Controls.Add(Me.txtOptBeschriftungMandant)
        Me.pnlOptionenBeschrZusatzinfo.Controls.Add(lbl_txtOptionenZusatz1)
        Me.pnlOptionenBeschrZusatzinfo.Controls.Add(Me.txtOptionenZusatz1)
        Me.pnlOptionenBeschrZusatzinfo.Controls.Add(lbl_txtOptionenZusatz2)
        Me.pnlOptionenBeschrZusatzinfo.Controls.Add(Me.txtOptionenZusatz2)
        Me.pnlOptionenBeschrZusatzinfo.Location = New System.Drawing.Point(6, 188)
        Me.pnlOptionenBeschrZusatzinfo.Name = "pnlOptionenBeschrZusatzinfo"
        Me.pnlOptionenBeschrZusatzinfo.Size = New System.Drawing.Size(380, 115)
        Me.pnlOptionenBeschrZusatzinfo.TabIndex = 4
        '
        'lblBeschriftungen
        '
        lblBeschriftungen.AutoSize = True
        lblBeschriftungen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblBeschriftungen.Location = New System.Drawing.Point(8, 20)
        lblBeschriftungen.Name = "lblBeschriftungen"
        lblBeschriftungen.Size = New System.Drawing.Size(94, 13)
        lblBeschriftungen.TabIndex = 0
        lblBeschriftungen.Text = "Beschriftungen"
        '
        'lbl_txtOptBeschriftungMandant
        '
        lbl_txtOptBeschriftungMandant.AutoSize = True
        lbl_txtOptBeschriftungMandant.Location = New System.Drawing.Point(8, 40)
        lbl_txtOptBeschriftungMandant.Name = "lbl_txtOptBeschriftungMandant"
        lbl_txtOptBeschriftungMandant.Size = New System.Drawing.Size(130, 13)
        lbl_txtOptBeschriftungMandant.TabIndex = 1
        lbl_txtOptBeschriftungMandant.Text = "Beschriftung Mandant"
        '
        'txtOptBeschriftungMandant
        '
        Me.txtOptBeschriftungMandant.Location = New System.Drawing.Point(216, 37)
        Me.txtOptBeschriftungMandant.Name = "txtOptBeschriftungMandant"
        Me.txtOptBeschriftungMandant.Size = New System.Drawing.Size(150, 20)
        Me.txtOptBeschriftungMandant.TabIndex = 2
        '
        'lbl_txtOptionenZusatz1
        '
        lbl_txtOptionenZusatz1.AutoSize = True
        lbl_txtOptionenZusatz1.Location = New System.Drawing.Point(8, 66)
        lbl_txtOptionenZusatz1.Name = "lbl_txtOptionenZusatz1"
        lbl_txtOptionenZusatz1.Size = New System.Drawing.Size(202, 13)
        lbl_txtOptionenZusatz1.TabIndex = 3
        lbl_txtOptionenZusatz1.Text = "Beschriftung Zusatzinformation1"
        '
        'txtOptionenZusatz1
        '
        Me.txtOptionenZusatz1.Location = New System.Drawing.Point(216, 63)
        Me.txtOptionenZusatz1.Name = "txtOptionenZusatz1"
        Me.txtOptionenZusatz1.Size = New System.Drawing.Size(150, 20)
        Me.txtOptionenZusatz1.TabIndex = 4
        '
        'lbl_txtOptionenZusatz2
        '
        lbl_txtOptionenZusatz2.AutoSize = True
        lbl_txtOptionenZusatz2.Location = New System.Drawing.Point(8, 92)
        lbl_txtOptionenZusatz2.Name = "lbl_txtOptionenZusatz2"
        lbl_txtOptionenZusatz2.Size = New System.Drawing.Size(202, 13)
        lbl_txtOptionenZusatz2.TabIndex = 5
        lbl_txtOptionenZusatz2.Text = "Beschriftung Zusatzinformation2"
        '
        'txtOptionenZusatz2
        '
        Me.txtOptionenZusatz2.Location = New System.Drawing.Point(216, 89)
        Me.txtOptionenZusatz2.Name = "txtOptionenZusatz2"
        Me.txtOptionenZusatz2.Size = New System.Drawing.Size(150, 20)
        Me.txtOptionenZusatz2.TabIndex = 6
        '
        'pnlOptionenGutachten
        '
        Me.pnlOptionenGutachten.Controls.Add(lblGutachten)
        Me.pnlOptionenGutachten.Controls.Add(lbl_txtRgReportGuta)
        Me.pnlOptionenGutachten.Controls.Add(Me.txtRgReportGuta)
        Me.pnlOptionenGutachten.Controls.Add(Me.cmdRgReportGuta)
        Me.pnlOptionenGutachten.Controls.Add(lbl_cmbGutaPrinter)
        Me.pnlOptionenGutachten.Controls.Add(Me.cmbGutaPrinter)
        Me.pnlOptionenGutachten.Controls.Add(Me.chkGutaDruck)
        Me.pnlOptionenGutachten.Controls.Add(Me.chkOptDuplex)
        Me.pnlOptionenGutachten.Controls.Add(Me.chkAnoPersNr)
        Me.pnlOptionenGutachten.Controls.Add(Me.chkAnoName)
        Me.pnlOptionenGutachten.Controls.Add(Me.chkAnoZusatz)
        Me.pnlOptionenGutachten.Location = New System.Drawing.Point(392, 188)
        Me.pnlOptionenGutachten.Name = "pnlOptionenGutachten"
        Me.pnlOptionenGutachten.Size = New System.Drawing.Size(595, 139)
        Me.pnlOptionenGutachten.TabIndex = 5
        '
        'lblGutachten
        '
        lblGutachten.AutoSize = True
        lblGutachten.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblGutachten.Location = New System.Drawing.Point(8, 20)
        lblGutachten.Name = "lblGutachten"
        lblGutachten.Size = New System.Drawing.Size(62, 13)
        lblGutachten.TabIndex = 0
        lblGutachten.Text = "Gutachten"
        '
        'lbl_txtRgReportGuta
        '
        lbl_txtRgReportGuta.AutoSize = True
        lbl_txtRgReportGuta.Location = New System.Drawing.Point(8, 40)
        lbl_txtRgReportGuta.Name = "lbl_txtRgReportGuta"
        lbl_txtRgReportGuta.Size = New System.Drawing.Size(104, 13)
        lbl_txtRgReportGuta.TabIndex = 1
        lbl_txtRgReportGuta.Text = "Gutachtenvorlage"
        '
        'txtRgReportGuta
        '
        Me.txtRgReportGuta.Location = New System.Drawing.Point(118, 37)
        Me.txtRgReportGuta.Name = "txtRgReportGuta"
        Me.txtRgReportGuta.Size = New System.Drawing.Size(200, 20)
        Me.txtRgReportGuta.TabIndex = 2
        '
        'cmdRgReportGuta
        '
        Me.cmdRgReportGuta.Location = New System.Drawing.Point(324, 37)
        Me.cmdRgReportGuta.Name = "cmdRgReportGuta"
        Me.cmdRgReportGuta.Size = New System.Drawing.Size(28, 23)
        Me.cmdRgReportGuta.TabIndex = 3
        Me.cmdRgReportGuta.Text = "..."
        '
        'lbl_cmbGutaPrinter
        '
        lbl_cmbGutaPrinter.AutoSize = True
        lbl_cmbGutaPrinter.Location = New System.Drawing.Point(8, 69)
        lbl_cmbGutaPrinter.Name = "lbl_cmbGutaPrinter"
        lbl_cmbGutaPrinter.Size = New System.Drawing.Size(46, 13)
        lbl_cmbGutaPrinter.TabIndex = 4
        lbl_cmbGutaPrinter.Text = "Drucker"
        '
        'cmbGutaPrinter
        '
        Me.cmbGutaPrinter.Location = New System.Drawing.Point(60, 66)
        Me.cmbGutaPrinter.Name = "cmbGutaPrinter"
        Me.cmbGutaPrinter.Size = New System.Drawing.Size(200, 21)
        Me.cmbGutaPrinter.TabIndex = 5
        '
        'chkGutaDruck
        '
        Me.chkGutaDruck.AutoSize = True
        Me.chkGutaDruck.Location = New System.Drawing.Point(8, 93)
        Me.chkGutaDruck.Name = "chkGutaDruck"
        Me.chkGutaDruck.Size = New System.Drawing.Size(133, 17)
        Me.chkGutaDruck.TabIndex = 6
        Me.chkGutaDruck.Text = "Gutachten drucken"
        '
        'chkOptDuplex
        '
        Me.chkOptDuplex.AutoSize = True
        Me.chkOptDuplex.Location = New System.Drawing.Point(147, 93)
        Me.chkOptDuplex.Name = "chkOptDuplex"
        Me.chkOptDuplex.Size = New System.Drawing.Size(61, 17)
        Me.chkOptDuplex.TabIndex = 7
        Me.chkOptDuplex.Text = "Duplex"
        '
        'chkAnoPersNr
        '
        Me.chkAnoPersNr.AutoSize = True
        Me.chkAnoPersNr.Location = New System.Drawing.Point(8, 116)
        Me.chkAnoPersNr.Name = "chkAnoPersNr"
        Me.chkAnoPersNr.Size = New System.Drawing.Size(204, 17)
        Me.chkAnoPersNr.TabIndex = 8
        Me.chkAnoPersNr.Text = "Personalnummer anonymisieren"
        '
        'chkAnoName
        '
        Me.chkAnoName.AutoSize = True
        Me.chkAnoName.Location = New System.Drawing.Point(218, 116)
        Me.chkAnoName.Name = "chkAnoName"
        Me.chkAnoName.Size = New System.Drawing.Size(139, 17)
        Me.chkAnoName.TabIndex = 9
        Me.chkAnoName.Text = "Name anonymisieren"
        '
        'chkAnoZusatz
        '
        Me.chkAnoZusatz.AutoSize = True
        Me.chkAnoZusatz.Location = New System.Drawing.Point(363, 116)
        Me.chkAnoZusatz.Name = "chkAnoZusatz"
        Me.chkAnoZusatz.Size = New System.Drawing.Size(224, 17)
        Me.chkAnoZusatz.TabIndex = 10
        Me.chkAnoZusatz.Text = "Zusatzinformation anonymisieren"
        '
        'pnlOptionenEMailAdresse
        '
        Me.pnlOptionenEMailAdresse.Controls.Add(lblSupport)
        Me.pnlOptionenEMailAdresse.Controls.Add(lbl_txtEmailAdresse)
        Me.pnlOptionenEMailAdresse.Controls.Add(Me.txtEmailAdresse)
        Me.pnlOptionenEMailAdresse.Location = New System.Drawing.Point(6, 333)
        Me.pnlOptionenEMailAdresse.Name = "pnlOptionenEMailAdresse"
        Me.pnlOptionenEMailAdresse.Size = New System.Drawing.Size(369, 63)
        Me.pnlOptionenEMailAdresse.TabIndex = 6
        '
        'lblSupport
        '
        lblSupport.AutoSize = True
        lblSupport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblSupport.Location = New System.Drawing.Point(8, 20)
        lblSupport.Name = "lblSupport"
        lblSupport.Size = New System.Drawing.Size(49, 13)
        lblSupport.TabIndex = 0
        lblSupport.Text = "Support"
        '
        'lbl_txtEmailAdresse
        '
        lbl_txtEmailAdresse.AutoSize = True
        lbl_txtEmailAdresse.Location = New System.Drawing.Point(8, 40)
        lbl_txtEmailAdresse.Name = "lbl_txtEmailAdresse"
        lbl_txtEmailAdresse.Size = New System.Drawing.Size(91, 13)
        lbl_txtEmailAdresse.TabIndex = 1
        lbl_txtEmailAdresse.Text = "E-Mail-Adresse"
        '
        'txtEmailAdresse
        '
        Me.txtEmailAdresse.Location = New System.Drawing.Point(105, 37)
        Me.txtEmailAdresse.Name = "txtEmailAdresse"
        Me.txtEmailAdresse.Size = New System.Drawing.Size(250, 20)
        Me.txtEmailAdresse.TabIndex = 2
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(lblBerichte)
        Me.Panel14.Controls.Add(Me.rbFastReports)
        Me.Panel14.Controls.Add(Me.rbCrystalReports)
        Me.Panel14.Location = New System.Drawing.Point(381, 333)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(229, 46)
        Me.Panel14.TabIndex = 7
        '
        'lblBerichte
        '
        lblBerichte.AutoSize = True
        lblBerichte.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblBerichte.Location = New System.Drawing.Point(8, 6)
        lblBerichte.Name = "lblBerichte"
        lblBerichte.Size = New System.Drawing.Size(55, 13)
        lblBerichte.TabIndex = 0
        lblBerichte.Text = "Berichte"
        '
        'rbFastReports
        '
        Me.rbFastReports.AutoSize = True
        Me.rbFastReports.Location = New System.Drawing.Point(8, 23)
        Me.rbFastReports.Name = "rbFastReports"
        Me.rbFastReports.Size = New System.Drawing.Size(87, 17)
        Me.rbFastReports.TabIndex = 1
        Me.rbFastReports.Text = "FastReport"
        '
        'rbCrystalReports
        '
        Me.rbCrystalReports.AutoSize = True
        Me.rbCrystalReports.Location = New System.Drawing.Point(101, 23)
        Me.rbCrystalReports.Name = "rbCrystalReports"
        Me.rbCrystalReports.Size = New System.Drawing.Size(120, 17)
        Me.rbCrystalReports.TabIndex = 2
        Me.rbCrystalReports.Text = "Crystal Reports"
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.rbNeuerImportExport)
        Me.Panel16.Controls.Add(Me.fbAlterImportExport)
        Me.Panel16.Location = New System.Drawing.Point(616, 333)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(314, 29)
        Me.Panel16.TabIndex = 8
        '
        'rbNeuerImportExport
        '
        Me.rbNeuerImportExport.AutoSize = True
        Me.rbNeuerImportExport.Location = New System.Drawing.Point(8, 6)
        Me.rbNeuerImportExport.Name = "rbNeuerImportExport"
        Me.rbNeuerImportExport.Size = New System.Drawing.Size(146, 17)
        Me.rbNeuerImportExport.TabIndex = 0
        Me.rbNeuerImportExport.Text = "neuer Import/Export"
        '
        'fbAlterImportExport
        '
        Me.fbAlterImportExport.AutoSize = True
        Me.fbAlterImportExport.Location = New System.Drawing.Point(160, 6)
        Me.fbAlterImportExport.Name = "fbAlterImportExport"
        Me.fbAlterImportExport.Size = New System.Drawing.Size(146, 17)
        Me.fbAlterImportExport.TabIndex = 1
        Me.fbAlterImportExport.Text = "alter Import/Export"
        '
        'tabRechenGrundLage
        '
        Me.tabRechenGrundLage.Controls.Add(Me.pnlRG)
        Me.tabRechenGrundLage.AutoScroll = True
        Me.tabRechenGrundLage.Location = New System.Drawing.Point(4, 22)
        Me.tabRechenGrundLage.Name = "tabRechenGrundLage"
        Me.tabRechenGrundLage.Size = New System.Drawing.Size(1150, 480)
        Me.tabRechenGrundLage.Text = "Rechengrundlagen"
        '
        'pnlRG
        '
        Me.pnlRG.Controls.Add(Me.pnlRGBerVariante)
        Me.pnlRG.Controls.Add(Me.pnlRechenGrundLageAllg)
        Me.pnlRG.Controls.Add(Me.pnlRgFluktuation)
        Me.pnlRG.Controls.Add(Me.pnlRgBilmog)
        Me.pnlRG.Controls.Add(Me.pnlRechenGrundLageBeamten)
        Me.pnlRG.Controls.Add(Me.pnlRGAltersVerschiebung)
        Me.pnlRG.Location = New System.Drawing.Point(6, 6)
        Me.pnlRG.Name = "pnlRG"
        Me.pnlRG.Size = New System.Drawing.Size(883, 842)
        Me.pnlRG.TabIndex = 0
        '
        'pnlRGBerVariante
        '
        Me.pnlRGBerVariante.Controls.Add(lbl_cmbBewertungsVerfahren)
        Me.pnlRGBerVariante.Controls.Add(Me.cmbBewertungsVerfahren)
        Me.pnlRGBerVariante.Controls.Add(lbl_txtRgBerech_STG)
        Me.pnlRGBerVariante.Controls.Add(Me.txtRgBerech_STG)
        Me.pnlRGBerVariante.Location = New System.Drawing.Point(6, 6)
        Me.pnlRGBerVariante.Name = "pnlRGBerVariante"
        Me.pnlRGBerVariante.Size = New System.Drawing.Size(688, 29)
        Me.pnlRGBerVariante.TabIndex = 0
        '
        'lbl_cmbBewertungsVerfahren
        '
        lbl_cmbBewertungsVerfahren.AutoSize = True
        lbl_cmbBewertungsVerfahren.Location = New System.Drawing.Point(0, 5)
        lbl_cmbBewertungsVerfahren.Name = "lbl_cmbBewertungsVerfahren"
        lbl_cmbBewertungsVerfahren.Size = New System.Drawing.Size(124, 13)
        lbl_cmbBewertungsVerfahren.TabIndex = 0
        lbl_cmbBewertungsVerfahren.Text = "Bewertungsverfahren"
        '
        'cmbBewertungsVerfahren
        '
        Me.cmbBewertungsVerfahren.Location = New System.Drawing.Point(130, 2)
        Me.cmbBewertungsVerfahren.Name = "cmbBewertungsVerfahren"
        Me.cmbBewertungsVerfahren.Size = New System.Drawing.Size(330, 21)
        Me.cmbBewertungsVerfahren.TabIndex = 1
        '
        'lbl_txtRgBerech_STG
        '
        lbl_txtRgBerech_STG.AutoSize = True
        lbl_txtRgBerech_STG.Location = New System.Drawing.Point(472, 5)
        lbl_txtRgBerech_STG.Name = "lbl_txtRgBerech_STG"
        lbl_txtRgBerech_STG.Size = New System.Drawing.Size(124, 13)
        lbl_txtRgBerech_STG.TabIndex = 2
        lbl_txtRgBerech_STG.Text = "Berechnungsstichtag"
        '
        'txtRgBerech_STG
        '
        Me.txtRgBerech_STG.Location = New System.Drawing.Point(602, 2)
        Me.txtRgBerech_STG.Name = "txtRgBerech_STG"
        Me.txtRgBerech_STG.Size = New System.Drawing.Size(80, 20)
        Me.txtRgBerech_STG.TabIndex = 3
        '
        'pnlRechenGrundLageAllg
        '
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_Combo_RT)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.Combo_RT)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_cmbRgBilmon)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.cmbRgBilmon)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_Berech_AktEnd)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.Berech_AktEnd)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_Berech_RentEnd)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.Berech_RentEnd)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_Berech_WaiEnd)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.Berech_WaiEnd)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_berech_anzren)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.berech_anzren)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_cmbdynart)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.cmbdynart)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_cmbanspgew)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.cmbanspgew)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.lblFbeg)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.cmbfbeg)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.fbeginn)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.optDominanzEintritt)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.optDominanzAnrechnung)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.opt_genauesalter)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.opt_vtalter)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_txtZinsVers)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.txtZinsVers)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_txtZinsBH)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.txtZinsBH)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_txtZinsATZ)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.txtZinsATZ)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.lblZinsJubi)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.txtZinsJubi)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.lblRGZins7Jahre)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.txtRGZinsVers2)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.lblZins2)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.cmdZinsKurve)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_cmbRgATZBerech)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.cmbRgATZBerech)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.chkRgATZAbfindung)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.lblJubiVariante)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.cmbRGJubi)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.chkJubiRatierlich)
        Me.pnlRechenGrundLageAllg.Controls.Add(lbl_cmbRgBeihilfetarif)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.cmbRgBeihilfetarif)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.chkEhemAktiveBereitsRatierlich)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.Label118)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.lblProjektSpez)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.txtProjektSpez)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.lblProjektSpezDimension)
        Me.pnlRechenGrundLageAllg.Controls.Add(Me.chkRGVerteilung)
        Me.pnlRechenGrundLageAllg.Location = New System.Drawing.Point(6, 41)
        Me.pnlRechenGrundLageAllg.Name = "pnlRechenGrundLageAllg"
        Me.pnlRechenGrundLageAllg.Size = New System.Drawing.Size(830, 346)
        Me.pnlRechenGrundLageAllg.TabIndex = 1
        '
        'lbl_Combo_RT
        '
        lbl_Combo_RT.AutoSize = True
        lbl_Combo_RT.Location = New System.Drawing.Point(0, 5)
        lbl_Combo_RT.Name = "lbl_Combo_RT"
        lbl_Combo_RT.Size = New System.Drawing.Size(65, 13)
        lbl_Combo_RT.TabIndex = 0
        lbl_Combo_RT.Text = "Richttafel"
        '
        'Combo_RT
        '
        Me.Combo_RT.Location = New System.Drawing.Point(195, 2)
        Me.Combo_RT.Name = "Combo_RT"
        Me.Combo_RT.Size = New System.Drawing.Size(200, 21)
        Me.Combo_RT.TabIndex = 1
        '
        'lbl_cmbRgBilmon
        '
        lbl_cmbRgBilmon.AutoSize = True
        lbl_cmbRgBilmon.Location = New System.Drawing.Point(457, 5)
        lbl_cmbRgBilmon.Name = "lbl_cmbRgBilmon"
        lbl_cmbRgBilmon.Size = New System.Drawing.Size(72, 13)
        lbl_cmbRgBilmon.TabIndex = 2
        lbl_cmbRgBilmon.Text = "Bilanzmonat"
        '
        'cmbRgBilmon
        '
        Me.cmbRgBilmon.Location = New System.Drawing.Point(678, 2)
        Me.cmbRgBilmon.Name = "cmbRgBilmon"
        Me.cmbRgBilmon.Size = New System.Drawing.Size(100, 21)
        Me.cmbRgBilmon.TabIndex = 3
        '
        'lbl_Berech_AktEnd
        '
        lbl_Berech_AktEnd.AutoSize = True
        lbl_Berech_AktEnd.Location = New System.Drawing.Point(0, 32)
        lbl_Berech_AktEnd.Name = "lbl_Berech_AktEnd"
        lbl_Berech_AktEnd.Size = New System.Drawing.Size(98, 13)
        lbl_Berech_AktEnd.TabIndex = 4
        lbl_Berech_AktEnd.Text = "Aktivenendalter"
        '
        'Berech_AktEnd
        '
        Me.Berech_AktEnd.Location = New System.Drawing.Point(195, 29)
        Me.Berech_AktEnd.Name = "Berech_AktEnd"
        Me.Berech_AktEnd.Size = New System.Drawing.Size(60, 20)
        Me.Berech_AktEnd.TabIndex = 5
        '
        'lbl_Berech_RentEnd
        '
        lbl_Berech_RentEnd.AutoSize = True
        lbl_Berech_RentEnd.Location = New System.Drawing.Point(457, 32)
        lbl_Berech_RentEnd.Name = "lbl_Berech_RentEnd"
        lbl_Berech_RentEnd.Size = New System.Drawing.Size(98, 13)
        lbl_Berech_RentEnd.TabIndex = 6
        lbl_Berech_RentEnd.Text = "Rentnerendalter"
        '
        'Berech_RentEnd
        '
        Me.Berech_RentEnd.Location = New System.Drawing.Point(678, 29)
        Me.Berech_RentEnd.Name = "Berech_RentEnd"
        Me.Berech_RentEnd.Size = New System.Drawing.Size(60, 20)
        Me.Berech_RentEnd.TabIndex = 7
        '
        'lbl_Berech_WaiEnd
        '
        lbl_Berech_WaiEnd.AutoSize = True
        lbl_Berech_WaiEnd.Location = New System.Drawing.Point(0, 58)
        lbl_Berech_WaiEnd.Name = "lbl_Berech_WaiEnd"
        lbl_Berech_WaiEnd.Size = New System.Drawing.Size(91, 13)
        lbl_Berech_WaiEnd.TabIndex = 8
        lbl_Berech_WaiEnd.Text = "Waisenendalter"
        '
        'Berech_WaiEnd
        '
        Me.Berech_WaiEnd.Location = New System.Drawing.Point(195, 55)
        Me.Berech_WaiEnd.Name = "Berech_WaiEnd"
        Me.Berech_WaiEnd.Size = New System.Drawing.Size(60, 20)
        Me.Berech_WaiEnd.TabIndex = 9
        '
        'lbl_berech_anzren
        '
        lbl_berech_anzren.AutoSize = True
        lbl_berech_anzren.Location = New System.Drawing.Point(457, 58)
        lbl_berech_anzren.Name = "lbl_berech_anzren"
        lbl_berech_anzren.Size = New System.Drawing.Size(85, 13)
        lbl_berech_anzren.TabIndex = 10
        lbl_berech_anzren.Text = "Anzahl Renten"
        '
        'berech_anzren
        '
        Me.berech_anzren.Location = New System.Drawing.Point(678, 55)
        Me.berech_anzren.Name = "berech_anzren"
        Me.berech_anzren.Size = New System.Drawing.Size(60, 20)
        Me.berech_anzren.TabIndex = 11
        '
        'lbl_cmbdynart
        '
        lbl_cmbdynart.AutoSize = True
        lbl_cmbdynart.Location = New System.Drawing.Point(0, 84)
        lbl_cmbdynart.Name = "lbl_cmbdynart"
        lbl_cmbdynart.Size = New System.Drawing.Size(85, 13)
        lbl_cmbdynart.TabIndex = 12
        lbl_cmbdynart.Text = "Rentendynamik"
        '
        'cmbdynart
        '
        Me.cmbdynart.Location = New System.Drawing.Point(195, 81)
        Me.cmbdynart.Name = "cmbdynart"
        Me.cmbdynart.Size = New System.Drawing.Size(120, 21)
        Me.cmbdynart.TabIndex = 13
        '
        'lbl_cmbanspgew
        '
        lbl_cmbanspgew.AutoSize = True
        lbl_cmbanspgew.Location = New System.Drawing.Point(457, 84)
        lbl_cmbanspgew.Name = "lbl_cmbanspgew"
        lbl_cmbanspgew.Size = New System.Drawing.Size(215, 13)
        lbl_cmbanspgew.TabIndex = 14
        lbl_cmbanspgew.Text = "Anspruchsgewährung im ersten Jahr"
        '
        'cmbanspgew
        '
        Me.cmbanspgew.Location = New System.Drawing.Point(678, 81)
        Me.cmbanspgew.Name = "cmbanspgew"
        Me.cmbanspgew.Size = New System.Drawing.Size(120, 21)
        Me.cmbanspgew.TabIndex = 15
        '
        'lblFbeg
        '
        Me.lblFbeg.AutoSize = True
        Me.lblFbeg.Location = New System.Drawing.Point(0, 111)
        Me.lblFbeg.Name = "lblFbeg"
        Me.lblFbeg.Size = New System.Drawing.Size(124, 13)
        Me.lblFbeg.TabIndex = 16
        Me.lblFbeg.Text = "Finanzierungsbeginn"
        '
        'cmbfbeg
        '
        Me.cmbfbeg.Location = New System.Drawing.Point(130, 108)
        Me.cmbfbeg.Name = "cmbfbeg"
        Me.cmbfbeg.Size = New System.Drawing.Size(120, 21)
        Me.cmbfbeg.TabIndex = 17
        '
        'fbeginn
        '
        Me.fbeginn.Location = New System.Drawing.Point(256, 108)
        Me.fbeginn.Name = "fbeginn"
        Me.fbeginn.Size = New System.Drawing.Size(40, 20)
        Me.fbeginn.TabIndex = 18
        '
        'optDominanzEintritt
        '
        Me.optDominanzEintritt.AutoSize = True
        Me.optDominanzEintritt.Location = New System.Drawing.Point(302, 108)
        Me.optDominanzEintritt.Name = "optDominanzEintritt"
        Me.optDominanzEintritt.Size = New System.Drawing.Size(139, 17)
        Me.optDominanzEintritt.TabIndex = 19
        Me.optDominanzEintritt.Text = "Eintritt dominiert"
        '
        'optDominanzAnrechnung
        '
        Me.optDominanzAnrechnung.AutoSize = True
        Me.optDominanzAnrechnung.Location = New System.Drawing.Point(447, 108)
        Me.optDominanzAnrechnung.Name = "optDominanzAnrechnung"
        Me.optDominanzAnrechnung.Size = New System.Drawing.Size(152, 17)
        Me.optDominanzAnrechnung.TabIndex = 20
        Me.optDominanzAnrechnung.Text = "Anrechnung dominiert"
        '
        'opt_genauesalter
        '
        Me.opt_genauesalter.AutoSize = True
        Me.opt_genauesalter.Location = New System.Drawing.Point(0, 135)
        Me.opt_genauesalter.Name = "opt_genauesalter"
        Me.opt_genauesalter.Size = New System.Drawing.Size(107, 17)
        Me.opt_genauesalter.TabIndex = 21
        Me.opt_genauesalter.Text = "genaues Alter"
        '
        'opt_vtalter
        '
        Me.opt_vtalter.AutoSize = True
        Me.opt_vtalter.Location = New System.Drawing.Point(113, 135)
        Me.opt_vtalter.Name = "opt_vtalter"
        Me.opt_vtalter.Size = New System.Drawing.Size(217, 17)
        Me.opt_vtalter.TabIndex = 22
        Me.opt_vtalter.Text = "versicherungstechnisches Alter"
        '
        'lbl_txtZinsVers
        '
        lbl_txtZinsVers.AutoSize = True
        lbl_txtZinsVers.Location = New System.Drawing.Point(0, 161)
        lbl_txtZinsVers.Name = "lbl_txtZinsVers"
        lbl_txtZinsVers.Size = New System.Drawing.Size(189, 13)
        lbl_txtZinsVers.TabIndex = 23
        lbl_txtZinsVers.Text = "Rechnungszins Versorgung in %"
        '
        'txtZinsVers
        '
        Me.txtZinsVers.Location = New System.Drawing.Point(195, 158)
        Me.txtZinsVers.Name = "txtZinsVers"
        Me.txtZinsVers.Size = New System.Drawing.Size(60, 20)
        Me.txtZinsVers.TabIndex = 24
        '
        'lbl_txtZinsBH
        '
        lbl_txtZinsBH.AutoSize = True
        lbl_txtZinsBH.Location = New System.Drawing.Point(457, 161)
        lbl_txtZinsBH.Name = "lbl_txtZinsBH"
        lbl_txtZinsBH.Size = New System.Drawing.Size(176, 13)
        lbl_txtZinsBH.TabIndex = 25
        lbl_txtZinsBH.Text = "Rechnungszins Beihilfe in %"
        '
        'txtZinsBH
        '
        Me.txtZinsBH.Location = New System.Drawing.Point(678, 158)
        Me.txtZinsBH.Name = "txtZinsBH"
        Me.txtZinsBH.Size = New System.Drawing.Size(60, 20)
        Me.txtZinsBH.TabIndex = 26
        '
        'lbl_txtZinsATZ
        '
        lbl_txtZinsATZ.AutoSize = True
        lbl_txtZinsATZ.Location = New System.Drawing.Point(0, 187)
        lbl_txtZinsATZ.Name = "lbl_txtZinsATZ"
        lbl_txtZinsATZ.Size = New System.Drawing.Size(143, 13)
        lbl_txtZinsATZ.TabIndex = 27
        lbl_txtZinsATZ.Text = "Rechnungszins ATZ in %"
        '
        'txtZinsATZ
        '
        Me.txtZinsATZ.Location = New System.Drawing.Point(195, 184)
        Me.txtZinsATZ.Name = "txtZinsATZ"
        Me.txtZinsATZ.Size = New System.Drawing.Size(60, 20)
        Me.txtZinsATZ.TabIndex = 28
        '
        'lblZinsJubi
        '
        Me.lblZinsJubi.AutoSize = True
        Me.lblZinsJubi.Location = New System.Drawing.Point(457, 187)
        Me.lblZinsJubi.Name = "lblZinsJubi"
        Me.lblZinsJubi.Size = New System.Drawing.Size(176, 13)
        Me.lblZinsJubi.TabIndex = 29
        Me.lblZinsJubi.Text = "Rechnungszins Jubiläum in %"
        '
        'txtZinsJubi
        '
        Me.txtZinsJubi.Location = New System.Drawing.Point(678, 184)
        Me.txtZinsJubi.Name = "txtZinsJubi"
        Me.txtZinsJubi.Size = New System.Drawing.Size(60, 20)
        Me.txtZinsJubi.TabIndex = 30
        '
        'lblRGZins7Jahre
        '
        Me.lblRGZins7Jahre.AutoSize = True
        Me.lblRGZins7Jahre.Location = New System.Drawing.Point(0, 213)
        Me.lblRGZins7Jahre.Name = "lblRGZins7Jahre"
        Me.lblRGZins7Jahre.Size = New System.Drawing.Size(137, 13)
        Me.lblRGZins7Jahre.TabIndex = 31
        Me.lblRGZins7Jahre.Text = "Rechnungszins 7 Jahre"
        '
        'txtRGZinsVers2
        '
        Me.txtRGZinsVers2.Location = New System.Drawing.Point(143, 210)
        Me.txtRGZinsVers2.Name = "txtRGZinsVers2"
        Me.txtRGZinsVers2.Size = New System.Drawing.Size(60, 20)
        Me.txtRGZinsVers2.TabIndex = 32
        '
        'lblZins2
        '
        Me.lblZins2.AutoSize = True
        Me.lblZins2.Location = New System.Drawing.Point(209, 210)
        Me.lblZins2.Name = "lblZins2"
        Me.lblZins2.Size = New System.Drawing.Size(10, 13)
        Me.lblZins2.TabIndex = 33
        Me.lblZins2.Text = "%"
        '
        'cmdZinsKurve
        '
        Me.cmdZinsKurve.Location = New System.Drawing.Point(225, 210)
        Me.cmdZinsKurve.Name = "cmdZinsKurve"
        Me.cmdZinsKurve.Size = New System.Drawing.Size(98, 23)
        Me.cmdZinsKurve.TabIndex = 34
        Me.cmdZinsKurve.Text = "Zinskurve..."
        '
        'lbl_cmbRgATZBerech
        '
        lbl_cmbRgATZBerech.AutoSize = True
        lbl_cmbRgATZBerech.Location = New System.Drawing.Point(0, 242)
        lbl_cmbRgATZBerech.Name = "lbl_cmbRgATZBerech"
        lbl_cmbRgATZBerech.Size = New System.Drawing.Size(150, 13)
        lbl_cmbRgATZBerech.TabIndex = 35
        lbl_cmbRgATZBerech.Text = "ATZ Berechnungsvariante"
        '
        'cmbRgATZBerech
        '
        Me.cmbRgATZBerech.Location = New System.Drawing.Point(195, 239)
        Me.cmbRgATZBerech.Name = "cmbRgATZBerech"
        Me.cmbRgATZBerech.Size = New System.Drawing.Size(250, 21)
        Me.cmbRgATZBerech.TabIndex = 36
        '
        'chkRgATZAbfindung
        '
        Me.chkRgATZAbfindung.AutoSize = True
        Me.chkRgATZAbfindung.Location = New System.Drawing.Point(457, 239)
        Me.chkRgATZAbfindung.Name = "chkRgATZAbfindung"
        Me.chkRgATZAbfindung.Size = New System.Drawing.Size(133, 17)
        Me.chkRgATZAbfindung.TabIndex = 37
        Me.chkRgATZAbfindung.Text = "ATZ mit Abfindung"
        '
        'lblJubiVariante
        '
        Me.lblJubiVariante.AutoSize = True
        Me.lblJubiVariante.Location = New System.Drawing.Point(0, 269)
        Me.lblJubiVariante.Name = "lblJubiVariante"
        Me.lblJubiVariante.Size = New System.Drawing.Size(182, 13)
        Me.lblJubiVariante.TabIndex = 38
        Me.lblJubiVariante.Text = "Berechnungsvariante Jubiläum"
        '
        'cmbRGJubi
        '
        Me.cmbRGJubi.Location = New System.Drawing.Point(195, 266)
        Me.cmbRGJubi.Name = "cmbRGJubi"
        Me.cmbRGJubi.Size = New System.Drawing.Size(180, 21)
        Me.cmbRGJubi.TabIndex = 39
        '
        'chkJubiRatierlich
        '
        Me.chkJubiRatierlich.AutoSize = True
        Me.chkJubiRatierlich.Location = New System.Drawing.Point(457, 266)
        Me.chkJubiRatierlich.Name = "chkJubiRatierlich"
        Me.chkJubiRatierlich.Size = New System.Drawing.Size(146, 17)
        Me.chkJubiRatierlich.TabIndex = 40
        Me.chkJubiRatierlich.Text = "Jubiläum ratierlich"
        '
        'lbl_cmbRgBeihilfetarif
        '
        lbl_cmbRgBeihilfetarif.AutoSize = True
        lbl_cmbRgBeihilfetarif.Location = New System.Drawing.Point(0, 296)
        lbl_cmbRgBeihilfetarif.Name = "lbl_cmbRgBeihilfetarif"
        lbl_cmbRgBeihilfetarif.Size = New System.Drawing.Size(85, 13)
        lbl_cmbRgBeihilfetarif.TabIndex = 41
        lbl_cmbRgBeihilfetarif.Text = "Beihilfetarif"
        '
        'cmbRgBeihilfetarif
        '
        Me.cmbRgBeihilfetarif.Location = New System.Drawing.Point(91, 293)
        Me.cmbRgBeihilfetarif.Name = "cmbRgBeihilfetarif"
        Me.cmbRgBeihilfetarif.Size = New System.Drawing.Size(180, 21)
        Me.cmbRgBeihilfetarif.TabIndex = 42
        '
        'chkEhemAktiveBereitsRatierlich
        '
        Me.chkEhemAktiveBereitsRatierlich.Location = New System.Drawing.Point(277, 293)
        Me.chkEhemAktiveBereitsRatierlich.Name = "chkEhemAktiveBereitsRatierlich"
        Me.chkEhemAktiveBereitsRatierlich.Size = New System.Drawing.Size(16, 17)
        Me.chkEhemAktiveBereitsRatierlich.TabIndex = 43
        Me.chkEhemAktiveBereitsRatierlich.Text = ""
        '
        'Label118
        '
        Me.Label118.AutoSize = True
        Me.Label118.Location = New System.Drawing.Point(299, 293)
        Me.Label118.Name = "Label118"
        Me.Label118.Size = New System.Drawing.Size(231, 13)
        Me.Label118.TabIndex = 44
        Me.Label118.Text = "ehemalige Aktive bereits ratierlich"
        '
        'lblProjektSpez
        '
        Me.lblProjektSpez.AutoSize = True
        Me.lblProjektSpez.Location = New System.Drawing.Point(0, 323)
        Me.lblProjektSpez.Name = "lblProjektSpez"
        Me.lblProjektSpez.Size = New System.Drawing.Size(182, 13)
        Me.lblProjektSpez.TabIndex = 45
        Me.lblProjektSpez.Text = "Projektspezifischer Zuschlag"
        '
        'txtProjektSpez
        '
        Me.txtProjektSpez.Location = New System.Drawing.Point(188, 320)
        Me.txtProjektSpez.Name = "txtProjektSpez"
        Me.txtProjektSpez.Size = New System.Drawing.Size(60, 20)
        Me.txtProjektSpez.TabIndex = 46
        '
        'lblProjektSpezDimension
        '
        Me.lblProjektSpezDimension.AutoSize = True
        Me.lblProjektSpezDimension.Location = New System.Drawing.Point(254, 320)
        Me.lblProjektSpezDimension.Name = "lblProjektSpezDimension"
        Me.lblProjektSpezDimension.Size = New System.Drawing.Size(10, 13)
        Me.lblProjektSpezDimension.TabIndex = 47
        Me.lblProjektSpezDimension.Text = "%"
        '
        'chkRGVerteilung
        '
        Me.chkRGVerteilung.AutoSize = True
        Me.chkRGVerteilung.Location = New System.Drawing.Point(270, 320)
        Me.chkRGVerteilung.Name = "chkRGVerteilung"
        Me.chkRGVerteilung.Size = New System.Drawing.Size(87, 17)
        Me.chkRGVerteilung.TabIndex = 48
        Me.chkRGVerteilung.Text = "Verteilung"
        '
        'pnlRgFluktuation
        '
        Me.pnlRgFluktuation.Controls.Add(lblFluktuation)
        Me.pnlRgFluktuation.Controls.Add(lbl_cmbFluktuation)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbFluktuation)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbRgFluktESTG)
        Me.pnlRgFluktuation.Controls.Add(lbl_txtRgFlukWahrscheinlichkeit)
        Me.pnlRgFluktuation.Controls.Add(Me.txtRgFlukWahrscheinlichkeit)
        Me.pnlRgFluktuation.Controls.Add(lbl_txtRgFLukEndAlter)
        Me.pnlRgFluktuation.Controls.Add(Me.txtRgFLukEndAlter)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRGFlukJubi)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRGFlukBeih)
        Me.pnlRgFluktuation.Location = New System.Drawing.Point(6, 393)
        Me.pnlRgFluktuation.Name = "pnlRgFluktuation"
        Me.pnlRgFluktuation.Size = New System.Drawing.Size(436, 95)
        Me.pnlRgFluktuation.TabIndex = 2
        '
        'lblFluktuation
        '
        lblFluktuation.AutoSize = True
        lblFluktuation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblFluktuation.Location = New System.Drawing.Point(0, 2)
        lblFluktuation.Name = "lblFluktuation"
        lblFluktuation.Size = New System.Drawing.Size(75, 13)
        lblFluktuation.TabIndex = 0
        lblFluktuation.Text = "Fluktuation"
        '
        'lbl_cmbFluktuation
        '
        lbl_cmbFluktuation.AutoSize = True
        lbl_cmbFluktuation.Location = New System.Drawing.Point(0, 22)
        lbl_cmbFluktuation.Name = "lbl_cmbFluktuation"
        lbl_cmbFluktuation.Size = New System.Drawing.Size(72, 13)
        lbl_cmbFluktuation.TabIndex = 1
        lbl_cmbFluktuation.Text = "Fluktuation"
        '
        'cmbFluktuation
        '
        Me.cmbFluktuation.Location = New System.Drawing.Point(78, 19)
        Me.cmbFluktuation.Name = "cmbFluktuation"
        Me.cmbFluktuation.Size = New System.Drawing.Size(120, 21)
        Me.cmbFluktuation.TabIndex = 2
        '
        'cmbRgFluktESTG
        '
        Me.cmbRgFluktESTG.Location = New System.Drawing.Point(204, 19)
        Me.cmbRgFluktESTG.Name = "cmbRgFluktESTG"
        Me.cmbRgFluktESTG.Size = New System.Drawing.Size(120, 21)
        Me.cmbRgFluktESTG.TabIndex = 3
        '
        'lbl_txtRgFlukWahrscheinlichkeit
        '
        lbl_txtRgFlukWahrscheinlichkeit.AutoSize = True
        lbl_txtRgFlukWahrscheinlichkeit.Location = New System.Drawing.Point(0, 49)
        lbl_txtRgFlukWahrscheinlichkeit.Name = "lbl_txtRgFlukWahrscheinlichkeit"
        lbl_txtRgFlukWahrscheinlichkeit.Size = New System.Drawing.Size(104, 13)
        lbl_txtRgFlukWahrscheinlichkeit.TabIndex = 4
        lbl_txtRgFlukWahrscheinlichkeit.Text = "Fluktuationswert"
        '
        'txtRgFlukWahrscheinlichkeit
        '
        Me.txtRgFlukWahrscheinlichkeit.Location = New System.Drawing.Point(110, 46)
        Me.txtRgFlukWahrscheinlichkeit.Name = "txtRgFlukWahrscheinlichkeit"
        Me.txtRgFlukWahrscheinlichkeit.Size = New System.Drawing.Size(60, 20)
        Me.txtRgFlukWahrscheinlichkeit.TabIndex = 5
        '
        'lbl_txtRgFLukEndAlter
        '
        lbl_txtRgFLukEndAlter.AutoSize = True
        lbl_txtRgFLukEndAlter.Location = New System.Drawing.Point(182, 49)
        lbl_txtRgFLukEndAlter.Name = "lbl_txtRgFLukEndAlter"
        lbl_txtRgFLukEndAlter.Size = New System.Drawing.Size(182, 13)
        lbl_txtRgFLukEndAlter.TabIndex = 6
        lbl_txtRgFLukEndAlter.Text = "Endalter für die Fluktuation"
        '
        'txtRgFLukEndAlter
        '
        Me.txtRgFLukEndAlter.Location = New System.Drawing.Point(370, 46)
        Me.txtRgFLukEndAlter.Name = "txtRgFLukEndAlter"
        Me.txtRgFLukEndAlter.Size = New System.Drawing.Size(60, 20)
        Me.txtRgFLukEndAlter.TabIndex = 7
        '
        'chkRGFlukJubi
        '
        Me.chkRGFlukJubi.AutoSize = True
        Me.chkRGFlukJubi.Location = New System.Drawing.Point(0, 72)
        Me.chkRGFlukJubi.Name = "chkRGFlukJubi"
        Me.chkRGFlukJubi.Size = New System.Drawing.Size(152, 17)
        Me.chkRGFlukJubi.TabIndex = 8
        Me.chkRGFlukJubi.Text = "Fluktuation Jubiläum"
        '
        'chkRGFlukBeih
        '
        Me.chkRGFlukBeih.AutoSize = True
        Me.chkRGFlukBeih.Location = New System.Drawing.Point(158, 72)
        Me.chkRGFlukBeih.Name = "chkRGFlukBeih"
        Me.chkRGFlukBeih.Size = New System.Drawing.Size(152, 17)
        Me.chkRGFlukBeih.TabIndex = 9
        Me.chkRGFlukBeih.Text = "Fluktuation Beihilfe"
        '
        'pnlRgBilmog
        '
        Me.pnlRgBilmog.Controls.Add(lblTrends)
        Me.pnlRgBilmog.Controls.Add(lbl_txtRGBilmogGehaltstrend)
        Me.pnlRgBilmog.Controls.Add(Me.txtRGBilmogGehaltstrend)
        Me.pnlRgBilmog.Controls.Add(Me.lblRGRentenTrend)
        Me.pnlRgBilmog.Controls.Add(Me.txtRGBilmogRententrend)
        Me.pnlRgBilmog.Controls.Add(Me.chkGehaltstrendATZ)
        Me.pnlRgBilmog.Controls.Add(Me.chkGehaltsTrendJubi)
        Me.pnlRgBilmog.Controls.Add(Me.chkRgGhEhAktive)
        Me.pnlRgBilmog.Controls.Add(Me.chkRgGhTechRentner)
        Me.pnlRgBilmog.Controls.Add(Me.chkRgGHKapital)
        Me.pnlRgBilmog.Controls.Add(Me.chkTrendBeih)
        Me.pnlRgBilmog.Controls.Add(Me.Panel7)
        Me.pnlRgBilmog.Location = New System.Drawing.Point(6, 494)
        Me.pnlRgBilmog.Name = "pnlRgBilmog"
        Me.pnlRgBilmog.Size = New System.Drawing.Size(633, 124)
        Me.pnlRgBilmog.TabIndex = 3
        '
        'lblTrends
        '
        lblTrends.AutoSize = True
        lblTrends.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblTrends.Location = New System.Drawing.Point(0, 2)
        lblTrends.Name = "lblTrends"
        lblTrends.Size = New System.Drawing.Size(42, 13)
        lblTrends.TabIndex = 0
        lblTrends.Text = "Trends"
        '
        'lbl_txtRGBilmogGehaltstrend
        '
        lbl_txtRGBilmogGehaltstrend.AutoSize = True
        lbl_txtRGBilmogGehaltstrend.Location = New System.Drawing.Point(0, 22)
        lbl_txtRGBilmogGehaltstrend.Name = "lbl_txtRGBilmogGehaltstrend"
        lbl_txtRGBilmogGehaltstrend.Size = New System.Drawing.Size(111, 13)
        lbl_txtRGBilmogGehaltstrend.TabIndex = 1
        lbl_txtRGBilmogGehaltstrend.Text = "Gehaltstrend in %"
        '
        'txtRGBilmogGehaltstrend
        '
        Me.txtRGBilmogGehaltstrend.Location = New System.Drawing.Point(117, 19)
        Me.txtRGBilmogGehaltstrend.Name = "txtRGBilmogGehaltstrend"
        Me.txtRGBilmogGehaltstrend.Size = New System.Drawing.Size(60, 20)
        Me.txtRGBilmogGehaltstrend.TabIndex = 2
        '
        'lblRGRentenTrend
        '
        Me.lblRGRentenTrend.AutoSize = True
        Me.lblRGRentenTrend.Location = New System.Drawing.Point(189, 22)
        Me.lblRGRentenTrend.Name = "lblRGRentenTrend"
        Me.lblRGRentenTrend.Size = New System.Drawing.Size(163, 13)
        Me.lblRGRentenTrend.TabIndex = 3
        Me.lblRGRentenTrend.Text = "Rententrend/Rentendynamik"
        '
        'txtRGBilmogRententrend
        '
        Me.txtRGBilmogRententrend.Location = New System.Drawing.Point(358, 19)
        Me.txtRGBilmogRententrend.Name = "txtRGBilmogRententrend"
        Me.txtRGBilmogRententrend.Size = New System.Drawing.Size(60, 20)
        Me.txtRGBilmogRententrend.TabIndex = 4
        '
        'chkGehaltstrendATZ
        '
        Me.chkGehaltstrendATZ.AutoSize = True
        Me.chkGehaltstrendATZ.Location = New System.Drawing.Point(0, 45)
        Me.chkGehaltstrendATZ.Name = "chkGehaltstrendATZ"
        Me.chkGehaltstrendATZ.Size = New System.Drawing.Size(126, 17)
        Me.chkGehaltstrendATZ.TabIndex = 5
        Me.chkGehaltstrendATZ.Text = "Gehaltstrend ATZ"
        '
        'chkGehaltsTrendJubi
        '
        Me.chkGehaltsTrendJubi.AutoSize = True
        Me.chkGehaltsTrendJubi.Location = New System.Drawing.Point(132, 45)
        Me.chkGehaltsTrendJubi.Name = "chkGehaltsTrendJubi"
        Me.chkGehaltsTrendJubi.Size = New System.Drawing.Size(159, 17)
        Me.chkGehaltsTrendJubi.TabIndex = 6
        Me.chkGehaltsTrendJubi.Text = "Gehaltstrend Jubiläum"
        '
        'chkRgGhEhAktive
        '
        Me.chkRgGhEhAktive.AutoSize = True
        Me.chkRgGhEhAktive.Location = New System.Drawing.Point(297, 45)
        Me.chkRgGhEhAktive.Name = "chkRgGhEhAktive"
        Me.chkRgGhEhAktive.Size = New System.Drawing.Size(185, 17)
        Me.chkRgGhEhAktive.TabIndex = 7
        Me.chkRgGhEhAktive.Text = "Gehaltstrend ehem. Aktive"
        '
        'chkRgGhTechRentner
        '
        Me.chkRgGhTechRentner.AutoSize = True
        Me.chkRgGhTechRentner.Location = New System.Drawing.Point(0, 68)
        Me.chkRgGhTechRentner.Name = "chkRgGhTechRentner"
        Me.chkRgGhTechRentner.Size = New System.Drawing.Size(198, 17)
        Me.chkRgGhTechRentner.TabIndex = 8
        Me.chkRgGhTechRentner.Text = "Gehaltstrend techn. Rentner"
        '
        'chkRgGHKapital
        '
        Me.chkRgGHKapital.AutoSize = True
        Me.chkRgGHKapital.Location = New System.Drawing.Point(204, 68)
        Me.chkRgGHKapital.Name = "chkRgGHKapital"
        Me.chkRgGHKapital.Size = New System.Drawing.Size(152, 17)
        Me.chkRgGHKapital.TabIndex = 9
        Me.chkRgGHKapital.Text = "Gehaltstrend Kapital"
        '
        'chkTrendBeih
        '
        Me.chkTrendBeih.AutoSize = True
        Me.chkTrendBeih.Location = New System.Drawing.Point(362, 68)
        Me.chkTrendBeih.Name = "chkTrendBeih"
        Me.chkTrendBeih.Size = New System.Drawing.Size(113, 17)
        Me.chkTrendBeih.TabIndex = 10
        Me.chkTrendBeih.Text = "Trend Beihilfe"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(lbl_cmbMntelVersorgung)
        Me.Panel7.Controls.Add(Me.cmbMntelVersorgung)
        Me.Panel7.Controls.Add(Me.chkRgmntelBeih)
        Me.Panel7.Location = New System.Drawing.Point(0, 91)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(633, 27)
        Me.Panel7.TabIndex = 11
        '
        'lbl_cmbMntelVersorgung
        '
        lbl_cmbMntelVersorgung.AutoSize = True
        lbl_cmbMntelVersorgung.Location = New System.Drawing.Point(0, 3)
        lbl_cmbMntelVersorgung.Name = "lbl_cmbMntelVersorgung"
        lbl_cmbMntelVersorgung.Size = New System.Drawing.Size(189, 13)
        lbl_cmbMntelVersorgung.TabIndex = 0
        lbl_cmbMntelVersorgung.Text = "Kürzung der Versorgungszusage"
        '
        'cmbMntelVersorgung
        '
        Me.cmbMntelVersorgung.Location = New System.Drawing.Point(195, 0)
        Me.cmbMntelVersorgung.Name = "cmbMntelVersorgung"
        Me.cmbMntelVersorgung.Size = New System.Drawing.Size(300, 21)
        Me.cmbMntelVersorgung.TabIndex = 1
        '
        'chkRgmntelBeih
        '
        Me.chkRgmntelBeih.AutoSize = True
        Me.chkRgmntelBeih.Location = New System.Drawing.Point(507, 0)
        Me.chkRgmntelBeih.Name = "chkRgmntelBeih"
        Me.chkRgmntelBeih.Size = New System.Drawing.Size(126, 17)
        Me.chkRgmntelBeih.TabIndex = 2
        Me.chkRgmntelBeih.Text = "m/n-tel Beihilfe"
        '
        'pnlRechenGrundLageBeamten
        '
        Me.pnlRechenGrundLageBeamten.Controls.Add(lblBeamte)
        Me.pnlRechenGrundLageBeamten.Controls.Add(lbl_cmbRGBundesLand)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.cmbRGBundesLand)
        Me.pnlRechenGrundLageBeamten.Controls.Add(lbl_cmbBesTabelle)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.cmbBesTabelle)
        Me.pnlRechenGrundLageBeamten.Controls.Add(lbl_Berech_MaxAnrRente_EUR)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.Berech_MaxAnrRente_EUR)
        Me.pnlRechenGrundLageBeamten.Controls.Add(lbl_Berech_AnrSV)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.Berech_AnrSV)
        Me.pnlRechenGrundLageBeamten.Controls.Add(lbl_berech_hblproz)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.berech_hblproz)
        Me.pnlRechenGrundLageBeamten.Controls.Add(lbl_txtRgEndalterFWB)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.txtRgEndalterFWB)
        Me.pnlRechenGrundLageBeamten.Controls.Add(lbl_cmbErmittlungGRV)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.cmbErmittlungGRV)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.chkMindestversorgung)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.chkRGAmtszeitBeachten)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.chkRentenEinIR)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.chkRG45Dienstjahre)
        Me.pnlRechenGrundLageBeamten.Controls.Add(Me.cmbRG45Dienstjahre)
        Me.pnlRechenGrundLageBeamten.Location = New System.Drawing.Point(6, 624)
        Me.pnlRechenGrundLageBeamten.Name = "pnlRechenGrundLageBeamten"
        Me.pnlRechenGrundLageBeamten.Size = New System.Drawing.Size(871, 175)
        Me.pnlRechenGrundLageBeamten.TabIndex = 4
        '
        'lblBeamte
        '
        lblBeamte.AutoSize = True
        lblBeamte.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblBeamte.Location = New System.Drawing.Point(0, 2)
        lblBeamte.Name = "lblBeamte"
        lblBeamte.Size = New System.Drawing.Size(42, 13)
        lblBeamte.TabIndex = 0
        lblBeamte.Text = "Beamte"
        '
        'lbl_cmbRGBundesLand
        '
        lbl_cmbRGBundesLand.AutoSize = True
        lbl_cmbRGBundesLand.Location = New System.Drawing.Point(0, 22)
        lbl_cmbRGBundesLand.Name = "lbl_cmbRGBundesLand"
        lbl_cmbRGBundesLand.Size = New System.Drawing.Size(65, 13)
        lbl_cmbRGBundesLand.TabIndex = 1
        lbl_cmbRGBundesLand.Text = "Bundesland"
        '
        'cmbRGBundesLand
        '
        Me.cmbRGBundesLand.Location = New System.Drawing.Point(175, 19)
        Me.cmbRGBundesLand.Name = "cmbRGBundesLand"
        Me.cmbRGBundesLand.Size = New System.Drawing.Size(150, 21)
        Me.cmbRGBundesLand.TabIndex = 2
        '
        'lbl_cmbBesTabelle
        '
        lbl_cmbBesTabelle.AutoSize = True
        lbl_cmbBesTabelle.Location = New System.Drawing.Point(437, 22)
        lbl_cmbBesTabelle.Name = "lbl_cmbBesTabelle"
        lbl_cmbBesTabelle.Size = New System.Drawing.Size(111, 13)
        lbl_cmbBesTabelle.TabIndex = 3
        lbl_cmbBesTabelle.Text = "Besoldungstabelle"
        '
        'cmbBesTabelle
        '
        Me.cmbBesTabelle.Location = New System.Drawing.Point(645, 19)
        Me.cmbBesTabelle.Name = "cmbBesTabelle"
        Me.cmbBesTabelle.Size = New System.Drawing.Size(220, 21)
        Me.cmbBesTabelle.TabIndex = 4
        '
        'lbl_Berech_MaxAnrRente_EUR
        '
        lbl_Berech_MaxAnrRente_EUR.AutoSize = True
        lbl_Berech_MaxAnrRente_EUR.Location = New System.Drawing.Point(0, 49)
        lbl_Berech_MaxAnrRente_EUR.Name = "lbl_Berech_MaxAnrRente_EUR"
        lbl_Berech_MaxAnrRente_EUR.Size = New System.Drawing.Size(137, 13)
        lbl_Berech_MaxAnrRente_EUR.TabIndex = 5
        lbl_Berech_MaxAnrRente_EUR.Text = "Maximalanrechnung EUR"
        '
        'Berech_MaxAnrRente_EUR
        '
        Me.Berech_MaxAnrRente_EUR.Location = New System.Drawing.Point(175, 46)
        Me.Berech_MaxAnrRente_EUR.Name = "Berech_MaxAnrRente_EUR"
        Me.Berech_MaxAnrRente_EUR.Size = New System.Drawing.Size(80, 20)
        Me.Berech_MaxAnrRente_EUR.TabIndex = 6
        '
        'lbl_Berech_AnrSV
        '
        lbl_Berech_AnrSV.AutoSize = True
        lbl_Berech_AnrSV.Location = New System.Drawing.Point(437, 49)
        lbl_Berech_AnrSV.Name = "lbl_Berech_AnrSV"
        lbl_Berech_AnrSV.Size = New System.Drawing.Size(169, 13)
        lbl_Berech_AnrSV.TabIndex = 7
        lbl_Berech_AnrSV.Text = "Anrechnung ges. Rente in %"
        '
        'Berech_AnrSV
        '
        Me.Berech_AnrSV.Location = New System.Drawing.Point(645, 46)
        Me.Berech_AnrSV.Name = "Berech_AnrSV"
        Me.Berech_AnrSV.Size = New System.Drawing.Size(60, 20)
        Me.Berech_AnrSV.TabIndex = 8
        '
        'lbl_berech_hblproz
        '
        lbl_berech_hblproz.AutoSize = True
        lbl_berech_hblproz.Location = New System.Drawing.Point(0, 75)
        lbl_berech_hblproz.Name = "lbl_berech_hblproz"
        lbl_berech_hblproz.Size = New System.Drawing.Size(169, 13)
        lbl_berech_hblproz.TabIndex = 9
        lbl_berech_hblproz.Text = "Höhe der HBL-Leistung in %"
        '
        'berech_hblproz
        '
        Me.berech_hblproz.Location = New System.Drawing.Point(175, 72)
        Me.berech_hblproz.Name = "berech_hblproz"
        Me.berech_hblproz.Size = New System.Drawing.Size(60, 20)
        Me.berech_hblproz.TabIndex = 10
        '
        'lbl_txtRgEndalterFWB
        '
        lbl_txtRgEndalterFWB.AutoSize = True
        lbl_txtRgEndalterFWB.Location = New System.Drawing.Point(437, 75)
        lbl_txtRgEndalterFWB.Name = "lbl_txtRgEndalterFWB"
        lbl_txtRgEndalterFWB.Size = New System.Drawing.Size(202, 13)
        lbl_txtRgEndalterFWB.TabIndex = 11
        lbl_txtRgEndalterFWB.Text = "Aktivenendalter Feuerwehrbeamte"
        '
        'txtRgEndalterFWB
        '
        Me.txtRgEndalterFWB.Location = New System.Drawing.Point(645, 72)
        Me.txtRgEndalterFWB.Name = "txtRgEndalterFWB"
        Me.txtRgEndalterFWB.Size = New System.Drawing.Size(60, 20)
        Me.txtRgEndalterFWB.TabIndex = 12
        '
        'lbl_cmbErmittlungGRV
        '
        lbl_cmbErmittlungGRV.AutoSize = True
        lbl_cmbErmittlungGRV.Location = New System.Drawing.Point(0, 101)
        lbl_cmbErmittlungGRV.Name = "lbl_cmbErmittlungGRV"
        lbl_cmbErmittlungGRV.Size = New System.Drawing.Size(156, 13)
        lbl_cmbErmittlungGRV.TabIndex = 13
        lbl_cmbErmittlungGRV.Text = "Ermittlungsverfahren GRV"
        '
        'cmbErmittlungGRV
        '
        Me.cmbErmittlungGRV.Location = New System.Drawing.Point(175, 98)
        Me.cmbErmittlungGRV.Name = "cmbErmittlungGRV"
        Me.cmbErmittlungGRV.Size = New System.Drawing.Size(250, 21)
        Me.cmbErmittlungGRV.TabIndex = 14
        '
        'chkMindestversorgung
        '
        Me.chkMindestversorgung.AutoSize = True
        Me.chkMindestversorgung.Location = New System.Drawing.Point(437, 98)
        Me.chkMindestversorgung.Name = "chkMindestversorgung"
        Me.chkMindestversorgung.Size = New System.Drawing.Size(191, 17)
        Me.chkMindestversorgung.TabIndex = 15
        Me.chkMindestversorgung.Text = "Mindestversorgung beachten"
        '
        'chkRGAmtszeitBeachten
        '
        Me.chkRGAmtszeitBeachten.AutoSize = True
        Me.chkRGAmtszeitBeachten.Location = New System.Drawing.Point(0, 125)
        Me.chkRGAmtszeitBeachten.Name = "chkRGAmtszeitBeachten"
        Me.chkRGAmtszeitBeachten.Size = New System.Drawing.Size(133, 17)
        Me.chkRGAmtszeitBeachten.TabIndex = 16
        Me.chkRGAmtszeitBeachten.Text = "Amtszeit beachten"
        '
        'chkRentenEinIR
        '
        Me.chkRentenEinIR.AutoSize = True
        Me.chkRentenEinIR.Location = New System.Drawing.Point(139, 125)
        Me.chkRentenEinIR.Name = "chkRentenEinIR"
        Me.chkRentenEinIR.Size = New System.Drawing.Size(152, 17)
        Me.chkRentenEinIR.TabIndex = 17
        Me.chkRentenEinIR.Text = "Renteneintritt in IR"
        '
        'chkRG45Dienstjahre
        '
        Me.chkRG45Dienstjahre.AutoSize = True
        Me.chkRG45Dienstjahre.Location = New System.Drawing.Point(0, 148)
        Me.chkRG45Dienstjahre.Name = "chkRG45Dienstjahre"
        Me.chkRG45Dienstjahre.Size = New System.Drawing.Size(113, 17)
        Me.chkRG45Dienstjahre.TabIndex = 18
        Me.chkRG45Dienstjahre.Text = "45 Dienstjahre"
        '
        'cmbRG45Dienstjahre
        '
        Me.cmbRG45Dienstjahre.Location = New System.Drawing.Point(119, 148)
        Me.cmbRG45Dienstjahre.Name = "cmbRG45Dienstjahre"
        Me.cmbRG45Dienstjahre.Size = New System.Drawing.Size(200, 21)
        Me.cmbRG45Dienstjahre.TabIndex = 19
        '
        'pnlRGAltersVerschiebung
        '
        Me.pnlRGAltersVerschiebung.Controls.Add(Me.lblRgRisiko)
        Me.pnlRGAltersVerschiebung.Controls.Add(Me.txtRgAltersVerschiebung)
        Me.pnlRGAltersVerschiebung.Controls.Add(Me.lblRgRisiko2)
        Me.pnlRGAltersVerschiebung.Controls.Add(Me.cmdRGZinsVektor)
        Me.pnlRGAltersVerschiebung.Location = New System.Drawing.Point(6, 805)
        Me.pnlRGAltersVerschiebung.Name = "pnlRGAltersVerschiebung"
        Me.pnlRGAltersVerschiebung.Size = New System.Drawing.Size(326, 31)
        Me.pnlRGAltersVerschiebung.TabIndex = 5
        '
        'lblRgRisiko
        '
        Me.lblRgRisiko.AutoSize = True
        Me.lblRgRisiko.Location = New System.Drawing.Point(0, 5)
        Me.lblRgRisiko.Name = "lblRgRisiko"
        Me.lblRgRisiko.Size = New System.Drawing.Size(117, 13)
        Me.lblRgRisiko.TabIndex = 0
        Me.lblRgRisiko.Text = "Altersverschiebung"
        '
        'txtRgAltersVerschiebung
        '
        Me.txtRgAltersVerschiebung.Location = New System.Drawing.Point(123, 2)
        Me.txtRgAltersVerschiebung.Name = "txtRgAltersVerschiebung"
        Me.txtRgAltersVerschiebung.Size = New System.Drawing.Size(50, 20)
        Me.txtRgAltersVerschiebung.TabIndex = 1
        '
        'lblRgRisiko2
        '
        Me.lblRgRisiko2.AutoSize = True
        Me.lblRgRisiko2.Location = New System.Drawing.Point(179, 2)
        Me.lblRgRisiko2.Name = "lblRgRisiko2"
        Me.lblRgRisiko2.Size = New System.Drawing.Size(36, 13)
        Me.lblRgRisiko2.TabIndex = 2
        Me.lblRgRisiko2.Text = "Jahre"
        '
        'cmdRGZinsVektor
        '
        Me.cmdRGZinsVektor.Location = New System.Drawing.Point(221, 2)
        Me.cmdRGZinsVektor.Name = "cmdRGZinsVektor"
        Me.cmdRGZinsVektor.Size = New System.Drawing.Size(105, 23)
        Me.cmdRGZinsVektor.TabIndex = 3
        Me.cmdRGZinsVektor.Text = "Zinsvektor..."
        '
        'TabBenutzerVerwaltung
        '
        Me.TabBenutzerVerwaltung.Controls.Add(Me.pnlBVAccess)
        Me.TabBenutzerVerwaltung.Controls.Add(Me.pnlBVSqlServer)
        Me.TabBenutzerVerwaltung.Location = New System.Drawing.Point(4, 22)
        Me.TabBenutzerVerwaltung.Name = "TabBenutzerVerwaltung"
        Me.TabBenutzerVerwaltung.Size = New System.Drawing.Size(1150, 480)
        Me.TabBenutzerVerwaltung.Text = "Benutzerverwaltung"
        '
        'pnlBVAccess
        '
        Me.pnlBVAccess.Controls.Add(Me.grdBVAccess)
        Me.pnlBVAccess.Controls.Add(Me.btnBVAccessOK)
        Me.pnlBVAccess.Controls.Add(Me.btnBVAccessCancel)
        Me.pnlBVAccess.Location = New System.Drawing.Point(6, 6)
        Me.pnlBVAccess.Name = "pnlBVAccess"
        Me.pnlBVAccess.Size = New System.Drawing.Size(600, 285)
        Me.pnlBVAccess.TabIndex = 0
        '
        'grdBVAccess
        '
        Me.grdBVAccess.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.Benutzername, Me.Kennwort, Me.Verwalten, Me.Rechnen, Me.Admin})
        Me.grdBVAccess.Location = New System.Drawing.Point(0, 0)
        Me.grdBVAccess.Name = "grdBVAccess"
        Me.grdBVAccess.Size = New System.Drawing.Size(600, 250)
        Me.grdBVAccess.TabIndex = 0
        '
        'btnBVAccessOK
        '
        Me.btnBVAccessOK.Location = New System.Drawing.Point(0, 256)
        Me.btnBVAccessOK.Name = "btnBVAccessOK"
        Me.btnBVAccessOK.Size = New System.Drawing.Size(75, 23)
        Me.btnBVAccessOK.TabIndex = 1
        Me.btnBVAccessOK.Text = "OK"
        '
        'btnBVAccessCancel
        '
        Me.btnBVAccessCancel.Location = New System.Drawing.Point(81, 256)
        Me.btnBVAccessCancel.Name = "btnBVAccessCancel"
        Me.btnBVAccessCancel.Size = New System.Drawing.Size(79, 23)
        Me.btnBVAccessCancel.TabIndex = 2
        Me.btnBVAccessCancel.Text = "Abbrechen"
        '
        'pnlBVSqlServer
        '
        Me.pnlBVSqlServer.Controls.Add(Me.grdBVSqlServer)
        Me.pnlBVSqlServer.Controls.Add(Me.cmdBVSqlServerAddUser)
        Me.pnlBVSqlServer.Controls.Add(Me.cmdBVSqlServerOK)
        Me.pnlBVSqlServer.Controls.Add(Me.cmdBVSqlServerCancel)
        Me.pnlBVSqlServer.Location = New System.Drawing.Point(6, 6)
        Me.pnlBVSqlServer.Name = "pnlBVSqlServer"
        Me.pnlBVSqlServer.Size = New System.Drawing.Size(600, 285)
        Me.pnlBVSqlServer.TabIndex = 1
        '
        'grdBVSqlServer
        '
        Me.grdBVSqlServer.AllowUserToAddRows = False
        Me.grdBVSqlServer.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.dbCreator, Me.sysAdmin, Me.db_reader, Me.db_writer, Me.db_owner})
        Me.grdBVSqlServer.Location = New System.Drawing.Point(0, 0)
        Me.grdBVSqlServer.Name = "grdBVSqlServer"
        Me.grdBVSqlServer.Size = New System.Drawing.Size(600, 250)
        Me.grdBVSqlServer.TabIndex = 0
        '
        'cmdBVSqlServerAddUser
        '
        Me.cmdBVSqlServerAddUser.Location = New System.Drawing.Point(0, 256)
        Me.cmdBVSqlServerAddUser.Name = "cmdBVSqlServerAddUser"
        Me.cmdBVSqlServerAddUser.Size = New System.Drawing.Size(144, 23)
        Me.cmdBVSqlServerAddUser.TabIndex = 1
        Me.cmdBVSqlServerAddUser.Text = "Benutzer hinzufügen"
        '
        'cmdBVSqlServerOK
        '
        Me.cmdBVSqlServerOK.Location = New System.Drawing.Point(150, 256)
        Me.cmdBVSqlServerOK.Name = "cmdBVSqlServerOK"
        Me.cmdBVSqlServerOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdBVSqlServerOK.TabIndex = 2
        Me.cmdBVSqlServerOK.Text = "OK"
        '
        'cmdBVSqlServerCancel
        '
        Me.cmdBVSqlServerCancel.Location = New System.Drawing.Point(231, 256)
        Me.cmdBVSqlServerCancel.Name = "cmdBVSqlServerCancel"
        Me.cmdBVSqlServerCancel.Size = New System.Drawing.Size(79, 23)
        Me.cmdBVSqlServerCancel.TabIndex = 3
        Me.cmdBVSqlServerCancel.Text = "Abbrechen"
        '
        'TabPageEAP
        '
        Me.TabPageEAP.Controls.Add(Me.pnlEAkteParam)
        Me.TabPageEAP.Location = New System.Drawing.Point(4, 22)
        Me.TabPageEAP.Name = "TabPageEAP"
        Me.TabPageEAP.Size = New System.Drawing.Size(1150, 480)
        Me.TabPageEAP.Text = "Parameter el. Akte"
        '
        'pnlEAkteParam
        '
        Me.pnlEAkteParam.Controls.Add(lbl_txtpfad)
        Me.pnlEAkteParam.Controls.Add(Me.txtpfad)
        Me.pnlEAkteParam.Controls.Add(Me.btnEakteParamPfad)
        Me.pnlEAkteParam.Controls.Add(Me.chkunterordner)
        Me.pnlEAkteParam.Controls.Add(Me.chkgruppierung)
        Me.pnlEAkteParam.Controls.Add(lbl_txtstellen)
        Me.pnlEAkteParam.Controls.Add(Me.txtstellen)
        Me.pnlEAkteParam.Controls.Add(Me.grdEAkteParam)
        Me.pnlEAkteParam.Location = New System.Drawing.Point(6, 6)
        Me.pnlEAkteParam.Name = "pnlEAkteParam"
        Me.pnlEAkteParam.Size = New System.Drawing.Size(612, 267)
        Me.pnlEAkteParam.TabIndex = 0
        Me.pnlEAkteParam.Tag = "Panel"
        '
        'lbl_txtpfad
        '
        lbl_txtpfad.AutoSize = True
        lbl_txtpfad.Location = New System.Drawing.Point(6, 9)
        lbl_txtpfad.Name = "lbl_txtpfad"
        lbl_txtpfad.Size = New System.Drawing.Size(65, 13)
        lbl_txtpfad.TabIndex = 0
        lbl_txtpfad.Text = "Archivpfad"
        '
        'txtpfad
        '
        Me.txtpfad.Location = New System.Drawing.Point(77, 6)
        Me.txtpfad.Name = "txtpfad"
        Me.txtpfad.Size = New System.Drawing.Size(350, 20)
        Me.txtpfad.TabIndex = 1
        '
        'btnEakteParamPfad
        '
        Me.btnEakteParamPfad.Location = New System.Drawing.Point(433, 6)
        Me.btnEakteParamPfad.Name = "btnEakteParamPfad"
        Me.btnEakteParamPfad.Size = New System.Drawing.Size(28, 23)
        Me.btnEakteParamPfad.TabIndex = 2
        Me.btnEakteParamPfad.Text = "..."
        '
        'chkunterordner
        '
        Me.chkunterordner.AutoSize = True
        Me.chkunterordner.Location = New System.Drawing.Point(6, 35)
        Me.chkunterordner.Name = "chkunterordner"
        Me.chkunterordner.Size = New System.Drawing.Size(165, 17)
        Me.chkunterordner.TabIndex = 3
        Me.chkunterordner.Text = "Unterordner je Mandant"
        '
        'chkgruppierung
        '
        Me.chkgruppierung.AutoSize = True
        Me.chkgruppierung.Location = New System.Drawing.Point(177, 35)
        Me.chkgruppierung.Name = "chkgruppierung"
        Me.chkgruppierung.Size = New System.Drawing.Size(94, 17)
        Me.chkgruppierung.TabIndex = 4
        Me.chkgruppierung.Text = "Gruppierung"
        '
        'lbl_txtstellen
        '
        lbl_txtstellen.AutoSize = True
        lbl_txtstellen.Location = New System.Drawing.Point(277, 38)
        lbl_txtstellen.Name = "lbl_txtstellen"
        lbl_txtstellen.Size = New System.Drawing.Size(46, 13)
        lbl_txtstellen.TabIndex = 5
        lbl_txtstellen.Text = "Stellen"
        '
        'txtstellen
        '
        Me.txtstellen.Location = New System.Drawing.Point(329, 35)
        Me.txtstellen.Name = "txtstellen"
        Me.txtstellen.Size = New System.Drawing.Size(40, 20)
        Me.txtstellen.TabIndex = 6
        '
        'grdEAkteParam
        '
        Me.grdEAkteParam.AllowUserToAddRows = False
        Me.grdEAkteParam.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.grdEakteColListe, Me.grdEakteColBeschreibung, Me.grdEAkteColIndividuell, Me.ReportName})
        Me.grdEAkteParam.Location = New System.Drawing.Point(6, 61)
        Me.grdEAkteParam.Name = "grdEAkteParam"
        Me.grdEAkteParam.Size = New System.Drawing.Size(600, 200)
        Me.grdEAkteParam.TabIndex = 7
        '
        'TabPageEAkte
        '
        Me.TabPageEAkte.Controls.Add(Me.WebBrowser1)
        Me.TabPageEAkte.Controls.Add(Me.pnlEakte)
        Me.TabPageEAkte.Controls.Add(Me.toolBarEakte)
        Me.TabPageEAkte.Location = New System.Drawing.Point(4, 22)
        Me.TabPageEAkte.Name = "TabPageEAkte"
        Me.TabPageEAkte.Size = New System.Drawing.Size(1150, 480)
        Me.TabPageEAkte.Text = "el. Akte"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(500, 300)
        Me.WebBrowser1.TabIndex = 0
        '
        'pnlEakte
        '
        Me.pnlEakte.Controls.Add(lbl_txtElAkteDatum)
        Me.pnlEakte.Controls.Add(Me.txtElAkteDatum)
        Me.pnlEakte.Controls.Add(lbl_txtEakteInhalt)
        Me.pnlEakte.Controls.Add(Me.txtEakteInhalt)
        Me.pnlEakte.Controls.Add(lbl_txtEakteDatei)
        Me.pnlEakte.Controls.Add(Me.txtEakteDatei)
        Me.pnlEakte.Controls.Add(Me.lblSeiten)
        Me.pnlEakte.Controls.Add(Me.lblImageControl)
        Me.pnlEakte.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlEakte.Name = "pnlEakte"
        Me.pnlEakte.Padding = New System.Windows.Forms.Padding(3, 44, 3, 3)
        Me.pnlEakte.Size = New System.Drawing.Size(1015, 32)
        Me.pnlEakte.TabIndex = 1
        '
        'lbl_txtElAkteDatum
        '
        lbl_txtElAkteDatum.AutoSize = True
        lbl_txtElAkteDatum.Location = New System.Drawing.Point(4, 8)
        lbl_txtElAkteDatum.Name = "lbl_txtElAkteDatum"
        lbl_txtElAkteDatum.Size = New System.Drawing.Size(33, 13)
        lbl_txtElAkteDatum.TabIndex = 0
        lbl_txtElAkteDatum.Text = "Datum"
        '
        'txtElAkteDatum
        '
        Me.txtElAkteDatum.Location = New System.Drawing.Point(43, 5)
        Me.txtElAkteDatum.Name = "txtElAkteDatum"
        Me.txtElAkteDatum.Size = New System.Drawing.Size(80, 20)
        Me.txtElAkteDatum.TabIndex = 1
        '
        'lbl_txtEakteInhalt
        '
        lbl_txtEakteInhalt.AutoSize = True
        lbl_txtEakteInhalt.Location = New System.Drawing.Point(129, 8)
        lbl_txtEakteInhalt.Name = "lbl_txtEakteInhalt"
        lbl_txtEakteInhalt.Size = New System.Drawing.Size(39, 13)
        lbl_txtEakteInhalt.TabIndex = 2
        lbl_txtEakteInhalt.Text = "Inhalt"
        '
        'txtEakteInhalt
        '
        Me.txtEakteInhalt.Location = New System.Drawing.Point(174, 5)
        Me.txtEakteInhalt.Name = "txtEakteInhalt"
        Me.txtEakteInhalt.Size = New System.Drawing.Size(300, 20)
        Me.txtEakteInhalt.TabIndex = 3
        '
        'lbl_txtEakteDatei
        '
        lbl_txtEakteDatei.AutoSize = True
        lbl_txtEakteDatei.Location = New System.Drawing.Point(480, 8)
        lbl_txtEakteDatei.Name = "lbl_txtEakteDatei"
        lbl_txtEakteDatei.Size = New System.Drawing.Size(33, 13)
        lbl_txtEakteDatei.TabIndex = 4
        lbl_txtEakteDatei.Text = "Datei"
        '
        'txtEakteDatei
        '
        Me.txtEakteDatei.Location = New System.Drawing.Point(519, 5)
        Me.txtEakteDatei.Name = "txtEakteDatei"
        Me.txtEakteDatei.ReadOnly = True
        Me.txtEakteDatei.Size = New System.Drawing.Size(250, 20)
        Me.txtEakteDatei.TabIndex = 5
        '
        'lblSeiten
        '
        Me.lblSeiten.Location = New System.Drawing.Point(775, 5)
        Me.lblSeiten.Name = "lblSeiten"
        Me.lblSeiten.Size = New System.Drawing.Size(80, 17)
        Me.lblSeiten.TabIndex = 6
        Me.lblSeiten.Text = ""
        '
        'lblImageControl
        '
        Me.lblImageControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblImageControl.Location = New System.Drawing.Point(861, 5)
        Me.lblImageControl.Name = "lblImageControl"
        Me.lblImageControl.Size = New System.Drawing.Size(150, 17)
        Me.lblImageControl.TabIndex = 7
        Me.lblImageControl.Text = ""
        '
        'TabPageImpExp
        '
        Me.TabPageImpExp.Controls.Add(Me.pnlImpExp)
        Me.TabPageImpExp.Controls.Add(Me.toolBarImpExp)
        Me.TabPageImpExp.AutoScroll = True
        Me.TabPageImpExp.Location = New System.Drawing.Point(4, 22)
        Me.TabPageImpExp.Name = "TabPageImpExp"
        Me.TabPageImpExp.Size = New System.Drawing.Size(1150, 480)
        Me.TabPageImpExp.Text = "Universalschnittstelle"
        '
        'pnlImpExp
        '
        Me.pnlImpExp.Controls.Add(Me.pnlImpExpKopf)
        Me.pnlImpExp.Controls.Add(Me.chkIEAlle)
        Me.pnlImpExp.Controls.Add(Me.grdIEFelder)
        Me.pnlImpExp.Controls.Add(Me.btnIEExport)
        Me.pnlImpExp.Controls.Add(Me.btnIEImport)
        Me.pnlImpExp.Controls.Add(btnIEAbbrechen)
        Me.pnlImpExp.Location = New System.Drawing.Point(6, 6)
        Me.pnlImpExp.Name = "pnlImpExp"
        Me.pnlImpExp.Size = New System.Drawing.Size(763, 544)
        Me.pnlImpExp.TabIndex = 0
        '
        'pnlImpExpKopf
        '
        Me.pnlImpExpKopf.Controls.Add(lbl_cmbSchemaName)
        Me.pnlImpExpKopf.Controls.Add(Me.cmbSchemaName)
        Me.pnlImpExpKopf.Controls.Add(Me.chkIEPersonenAnlegen)
        Me.pnlImpExpKopf.Controls.Add(Me.chkIEMandantenAnlegen)
        Me.pnlImpExpKopf.Controls.Add(lbl_txtTextDatei)
        Me.pnlImpExpKopf.Controls.Add(Me.txtTextDatei)
        Me.pnlImpExpKopf.Controls.Add(btnTextDatei)
        Me.pnlImpExpKopf.Controls.Add(Me.optTAB)
        Me.pnlImpExpKopf.Controls.Add(Me.optTrennzeichen)
        Me.pnlImpExpKopf.Controls.Add(Me.txtTrennzeichen)
        Me.pnlImpExpKopf.Controls.Add(lbl_txtLogDatei)
        Me.pnlImpExpKopf.Controls.Add(Me.txtLogDatei)
        Me.pnlImpExpKopf.Controls.Add(Me.btnLogDatei)
        Me.pnlImpExpKopf.Controls.Add(lbl_txtSql)
        Me.pnlImpExpKopf.Controls.Add(Me.txtSql)
        Me.pnlImpExpKopf.Controls.Add(lbl_chklbIEVersorgungsart)
        Me.pnlImpExpKopf.Controls.Add(Me.chklbIEVersorgungsart)
        Me.pnlImpExpKopf.Controls.Add(lbl_chklbIEGruppen)
        Me.pnlImpExpKopf.Controls.Add(Me.chklbIEGruppen)
        Me.pnlImpExpKopf.Controls.Add(Me.lblIEKVBWLogik)
        Me.pnlImpExpKopf.Controls.Add(Me.cmbIEKVBWUmsetzung)
        Me.pnlImpExpKopf.Controls.Add(Me.lblIEKVBWGebJahr)
        Me.pnlImpExpKopf.Controls.Add(Me.txtIEKVBWGebJahr)
        Me.pnlImpExpKopf.Location = New System.Drawing.Point(4, 4)
        Me.pnlImpExpKopf.Name = "pnlImpExpKopf"
        Me.pnlImpExpKopf.Size = New System.Drawing.Size(755, 256)
        Me.pnlImpExpKopf.TabIndex = 0
        '
        'lbl_cmbSchemaName
        '
        lbl_cmbSchemaName.AutoSize = True
        lbl_cmbSchemaName.Location = New System.Drawing.Point(0, 5)
        lbl_cmbSchemaName.Name = "lbl_cmbSchemaName"
        lbl_cmbSchemaName.Size = New System.Drawing.Size(39, 13)
        lbl_cmbSchemaName.TabIndex = 0
        lbl_cmbSchemaName.Text = "Schema"
        '
        'cmbSchemaName
        '
        Me.cmbSchemaName.Location = New System.Drawing.Point(78, 2)
        Me.cmbSchemaName.Name = "cmbSchemaName"
        Me.cmbSchemaName.Size = New System.Drawing.Size(250, 21)
        Me.cmbSchemaName.TabIndex = 1
        '
        'chkIEPersonenAnlegen
        '
        Me.chkIEPersonenAnlegen.AutoSize = True
        Me.chkIEPersonenAnlegen.Location = New System.Drawing.Point(490, 2)
        Me.chkIEPersonenAnlegen.Name = "chkIEPersonenAnlegen"
        Me.chkIEPersonenAnlegen.Size = New System.Drawing.Size(126, 17)
        Me.chkIEPersonenAnlegen.TabIndex = 2
        Me.chkIEPersonenAnlegen.Text = "Personen anlegen"
        '
        'chkIEMandantenAnlegen
        '
        Me.chkIEMandantenAnlegen.AutoSize = True
        Me.chkIEMandantenAnlegen.Location = New System.Drawing.Point(622, 2)
        Me.chkIEMandantenAnlegen.Name = "chkIEMandantenAnlegen"
        Me.chkIEMandantenAnlegen.Size = New System.Drawing.Size(133, 17)
        Me.chkIEMandantenAnlegen.TabIndex = 3
        Me.chkIEMandantenAnlegen.Text = "Mandanten anlegen"
        '
        'lbl_txtTextDatei
        '
        lbl_txtTextDatei.AutoSize = True
        lbl_txtTextDatei.Location = New System.Drawing.Point(0, 32)
        lbl_txtTextDatei.Name = "lbl_txtTextDatei"
        lbl_txtTextDatei.Size = New System.Drawing.Size(33, 13)
        lbl_txtTextDatei.TabIndex = 4
        lbl_txtTextDatei.Text = "Datei"
        '
        'txtTextDatei
        '
        Me.txtTextDatei.Location = New System.Drawing.Point(39, 29)
        Me.txtTextDatei.Name = "txtTextDatei"
        Me.txtTextDatei.Size = New System.Drawing.Size(400, 20)
        Me.txtTextDatei.TabIndex = 5
        '
        'btnTextDatei
        '
        btnTextDatei.Location = New System.Drawing.Point(445, 29)
        btnTextDatei.Name = "btnTextDatei"
        btnTextDatei.Size = New System.Drawing.Size(28, 23)
        btnTextDatei.TabIndex = 6
        btnTextDatei.Text = "..."
        '
        'optTAB
        '
        Me.optTAB.AutoSize = True
        Me.optTAB.Location = New System.Drawing.Point(0, 58)
        Me.optTAB.Name = "optTAB"
        Me.optTAB.Size = New System.Drawing.Size(81, 17)
        Me.optTAB.TabIndex = 7
        Me.optTAB.Text = "Tabulator"
        '
        'optTrennzeichen
        '
        Me.optTrennzeichen.AutoSize = True
        Me.optTrennzeichen.Location = New System.Drawing.Point(87, 58)
        Me.optTrennzeichen.Name = "optTrennzeichen"
        Me.optTrennzeichen.Size = New System.Drawing.Size(107, 17)
        Me.optTrennzeichen.TabIndex = 8
        Me.optTrennzeichen.Text = "Trennzeichen:"
        '
        'txtTrennzeichen
        '
        Me.txtTrennzeichen.Location = New System.Drawing.Point(200, 58)
        Me.txtTrennzeichen.Name = "txtTrennzeichen"
        Me.txtTrennzeichen.Size = New System.Drawing.Size(30, 20)
        Me.txtTrennzeichen.TabIndex = 9
        '
        'lbl_txtLogDatei
        '
        lbl_txtLogDatei.AutoSize = True
        lbl_txtLogDatei.Location = New System.Drawing.Point(0, 87)
        lbl_txtLogDatei.Name = "lbl_txtLogDatei"
        lbl_txtLogDatei.Size = New System.Drawing.Size(130, 13)
        lbl_txtLogDatei.TabIndex = 10
        lbl_txtLogDatei.Text = "Protokollverzeichnis"
        '
        'txtLogDatei
        '
        Me.txtLogDatei.Location = New System.Drawing.Point(136, 84)
        Me.txtLogDatei.Name = "txtLogDatei"
        Me.txtLogDatei.Size = New System.Drawing.Size(400, 20)
        Me.txtLogDatei.TabIndex = 11
        '
        'btnLogDatei
        '
        Me.btnLogDatei.Location = New System.Drawing.Point(542, 84)
        Me.btnLogDatei.Name = "btnLogDatei"
        Me.btnLogDatei.Size = New System.Drawing.Size(28, 23)
        Me.btnLogDatei.TabIndex = 12
        Me.btnLogDatei.Text = "..."
        '
        'lbl_txtSql
        '
        lbl_txtSql.AutoSize = True
        lbl_txtSql.Location = New System.Drawing.Point(0, 116)
        lbl_txtSql.Name = "lbl_txtSql"
        lbl_txtSql.Size = New System.Drawing.Size(72, 13)
        lbl_txtSql.TabIndex = 13
        lbl_txtSql.Text = "SQL-Abfrage"
        '
        'txtSql
        '
        Me.txtSql.Location = New System.Drawing.Point(78, 113)
        Me.txtSql.Multiline = True
        Me.txtSql.Name = "txtSql"
        Me.txtSql.Size = New System.Drawing.Size(400, 40)
        Me.txtSql.TabIndex = 14
        '
        'lbl_chklbIEVersorgungsart
        '
        lbl_chklbIEVersorgungsart.AutoSize = True
        lbl_chklbIEVersorgungsart.Location = New System.Drawing.Point(0, 162)
        lbl_chklbIEVersorgungsart.Name = "lbl_chklbIEVersorgungsart"
        lbl_chklbIEVersorgungsart.Size = New System.Drawing.Size(104, 13)
        lbl_chklbIEVersorgungsart.TabIndex = 15
        lbl_chklbIEVersorgungsart.Text = "Versorgungsarten"
        '
        'chklbIEVersorgungsart
        '
        Me.chklbIEVersorgungsart.Location = New System.Drawing.Point(110, 159)
        Me.chklbIEVersorgungsart.Name = "chklbIEVersorgungsart"
        Me.chklbIEVersorgungsart.Size = New System.Drawing.Size(180, 64)
        Me.chklbIEVersorgungsart.TabIndex = 16
        '
        'lbl_chklbIEGruppen
        '
        lbl_chklbIEGruppen.AutoSize = True
        lbl_chklbIEGruppen.Location = New System.Drawing.Point(296, 162)
        lbl_chklbIEGruppen.Name = "lbl_chklbIEGruppen"
        lbl_chklbIEGruppen.Size = New System.Drawing.Size(98, 13)
        lbl_chklbIEGruppen.TabIndex = 17
        lbl_chklbIEGruppen.Text = "Personengruppen"
        '
        'chklbIEGruppen
        '
        Me.chklbIEGruppen.Location = New System.Drawing.Point(400, 159)
        Me.chklbIEGruppen.Name = "chklbIEGruppen"
        Me.chklbIEGruppen.Size = New System.Drawing.Size(180, 64)
        Me.chklbIEGruppen.TabIndex = 18
        '
        'lblIEKVBWLogik
        '
        Me.lblIEKVBWLogik.AutoSize = True
        Me.lblIEKVBWLogik.Location = New System.Drawing.Point(0, 232)
        Me.lblIEKVBWLogik.Name = "lblIEKVBWLogik"
        Me.lblIEKVBWLogik.Size = New System.Drawing.Size(98, 13)
        Me.lblIEKVBWLogik.TabIndex = 19
        Me.lblIEKVBWLogik.Text = "Umsetzungslogik"
        '
        'cmbIEKVBWUmsetzung
        '
        Me.cmbIEKVBWUmsetzung.Location = New System.Drawing.Point(104, 229)
        Me.cmbIEKVBWUmsetzung.Name = "cmbIEKVBWUmsetzung"
        Me.cmbIEKVBWUmsetzung.Size = New System.Drawing.Size(200, 21)
        Me.cmbIEKVBWUmsetzung.TabIndex = 20
        '
        'lblIEKVBWGebJahr
        '
        Me.lblIEKVBWGebJahr.AutoSize = True
        Me.lblIEKVBWGebJahr.Location = New System.Drawing.Point(310, 232)
        Me.lblIEKVBWGebJahr.Name = "lblIEKVBWGebJahr"
        Me.lblIEKVBWGebJahr.Size = New System.Drawing.Size(72, 13)
        Me.lblIEKVBWGebJahr.TabIndex = 21
        Me.lblIEKVBWGebJahr.Text = "Geburtsjahr"
        '
        'txtIEKVBWGebJahr
        '
        Me.txtIEKVBWGebJahr.Location = New System.Drawing.Point(388, 229)
        Me.txtIEKVBWGebJahr.Name = "txtIEKVBWGebJahr"
        Me.txtIEKVBWGebJahr.Size = New System.Drawing.Size(60, 20)
        Me.txtIEKVBWGebJahr.TabIndex = 22
        '
        'chkIEAlle
        '
        Me.chkIEAlle.AutoSize = True
        Me.chkIEAlle.Location = New System.Drawing.Point(4, 266)
        Me.chkIEAlle.Name = "chkIEAlle"
        Me.chkIEAlle.Size = New System.Drawing.Size(94, 17)
        Me.chkIEAlle.TabIndex = 1
        Me.chkIEAlle.Text = "alle Felder"
        '
        'grdIEFelder
        '
        Me.grdIEFelder.AllowUserToAddRows = False
        Me.grdIEFelder.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IEExportieren, Me.IEFeldname, Me.DBFeldName, Me.TableName, Me.FeldTyp, Me.Nr})
        Me.grdIEFelder.Location = New System.Drawing.Point(4, 289)
        Me.grdIEFelder.Name = "grdIEFelder"
        Me.grdIEFelder.Size = New System.Drawing.Size(640, 220)
        Me.grdIEFelder.TabIndex = 2
        '
        'btnIEExport
        '
        Me.btnIEExport.Location = New System.Drawing.Point(4, 515)
        Me.btnIEExport.Name = "btnIEExport"
        Me.btnIEExport.Size = New System.Drawing.Size(92, 23)
        Me.btnIEExport.TabIndex = 3
        Me.btnIEExport.Text = "Exportieren"
        '
        'btnIEImport
        '
        Me.btnIEImport.Location = New System.Drawing.Point(102, 515)
        Me.btnIEImport.Name = "btnIEImport"
        Me.btnIEImport.Size = New System.Drawing.Size(92, 23)
        Me.btnIEImport.TabIndex = 4
        Me.btnIEImport.Text = "Importieren"
        '
        'btnIEAbbrechen
        '
        btnIEAbbrechen.Location = New System.Drawing.Point(200, 515)
        btnIEAbbrechen.Name = "btnIEAbbrechen"
        btnIEAbbrechen.Size = New System.Drawing.Size(79, 23)
        btnIEAbbrechen.TabIndex = 5
        btnIEAbbrechen.Text = "Abbrechen"
        '
        'TabPageBeamtenSchnittstelle
        '
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.pnlBSS)
        Me.TabPageBeamtenSchnittstelle.Location = New System.Drawing.Point(4, 22)
        Me.TabPageBeamtenSchnittstelle.Name = "TabPageBeamtenSchnittstelle"
        Me.TabPageBeamtenSchnittstelle.Size = New System.Drawing.Size(1150, 480)
        Me.TabPageBeamtenSchnittstelle.Text = "Beamtenschnittstelle"
        '
        'pnlBSS
        '
        Me.pnlBSS.Controls.Add(lblBSSINFO)
        Me.pnlBSS.Controls.Add(Me.pnlBssKopf)
        Me.pnlBSS.Controls.Add(Me.lblBSSDescription)
        Me.pnlBSS.Controls.Add(Me.pnlBSSSontiges)
        Me.pnlBSS.Controls.Add(Me.pnlBSSFeuerwehr)
        Me.pnlBSS.Controls.Add(Me.pnlBSSAltersgeld)
        Me.pnlBSS.Controls.Add(Me.pnlBSSErgebnis)
        Me.pnlBSS.Controls.Add(Me.lblBssFehlertext)
        Me.pnlBSS.Controls.Add(Me.btnBSSOK)
        Me.pnlBSS.Controls.Add(Me.btnBssSpeichernUnter)
        Me.pnlBSS.Controls.Add(btnBSSAbbrechen)
        Me.pnlBSS.Location = New System.Drawing.Point(6, 6)
        Me.pnlBSS.Name = "pnlBSS"
        Me.pnlBSS.Size = New System.Drawing.Size(870, 572)
        Me.pnlBSS.TabIndex = 0
        '
        'lblBSSINFO
        '
        lblBSSINFO.Location = New System.Drawing.Point(4, 4)
        lblBSSINFO.Name = "lblBSSINFO"
        lblBSSINFO.Size = New System.Drawing.Size(700, 45)
        lblBSSINFO.TabIndex = 0
        lblBSSINFO.Text = ""
        '
        'pnlBssKopf
        '
        Me.pnlBssKopf.Controls.Add(lbl_txtBSSImportDatei)
        Me.pnlBssKopf.Controls.Add(Me.txtBSSImportDatei)
        Me.pnlBssKopf.Controls.Add(btnBSSImportDatei)
        Me.pnlBssKopf.Controls.Add(cmdBssVorlage)
        Me.pnlBssKopf.Controls.Add(lbl_cmbUmsetzungslogik)
        Me.pnlBssKopf.Controls.Add(Me.cmbUmsetzungslogik)
        Me.pnlBssKopf.Controls.Add(lbl_cmbBSSDatenBankLoeschen)
        Me.pnlBssKopf.Controls.Add(Me.cmbBSSDatenBankLoeschen)
        Me.pnlBssKopf.Controls.Add(lbl_cmbBSSFehlendeMandanten)
        Me.pnlBssKopf.Controls.Add(Me.cmbBSSFehlendeMandanten)
        Me.pnlBssKopf.Controls.Add(Me.lblBSSDatenAusJahr)
        Me.pnlBssKopf.Controls.Add(Me.txtBSSDatenAusJahr)
        Me.pnlBssKopf.Location = New System.Drawing.Point(4, 55)
        Me.pnlBssKopf.Name = "pnlBssKopf"
        Me.pnlBssKopf.Size = New System.Drawing.Size(553, 138)
        Me.pnlBssKopf.TabIndex = 1
        '
        'lbl_txtBSSImportDatei
        '
        lbl_txtBSSImportDatei.AutoSize = True
        lbl_txtBSSImportDatei.Location = New System.Drawing.Point(0, 5)
        lbl_txtBSSImportDatei.Name = "lbl_txtBSSImportDatei"
        lbl_txtBSSImportDatei.Size = New System.Drawing.Size(72, 13)
        lbl_txtBSSImportDatei.TabIndex = 0
        lbl_txtBSSImportDatei.Text = "Importdatei"
        '
        'txtBSSImportDatei
        '
        Me.txtBSSImportDatei.Location = New System.Drawing.Point(78, 2)
        Me.txtBSSImportDatei.Name = "txtBSSImportDatei"
        Me.txtBSSImportDatei.Size = New System.Drawing.Size(350, 20)
        Me.txtBSSImportDatei.TabIndex = 1
        '
        'btnBSSImportDatei
        '
        btnBSSImportDatei.Location = New System.Drawing.Point(434, 2)
        btnBSSImportDatei.Name = "btnBSSImportDatei"
        btnBSSImportDatei.Size = New System.Drawing.Size(28, 23)
        btnBSSImportDatei.TabIndex = 2
        btnBSSImportDatei.Text = "..."
        '
        'cmdBssVorlage
        '
        cmdBssVorlage.Location = New System.Drawing.Point(468, 2)
        cmdBssVorlage.Name = "cmdBssVorlage"
        cmdBssVorlage.Size = New System.Drawing.Size(85, 23)
        cmdBssVorlage.TabIndex = 3
        cmdBssVorlage.Text = "Vorlage..."
        '
        'lbl_cmbUmsetzungslogik
        '
        lbl_cmbUmsetzungslogik.AutoSize = True
        lbl_cmbUmsetzungslogik.Location = New System.Drawing.Point(0, 34)
        lbl_cmbUmsetzungslogik.Name = "lbl_cmbUmsetzungslogik"
        lbl_cmbUmsetzungslogik.Size = New System.Drawing.Size(98, 13)
        lbl_cmbUmsetzungslogik.TabIndex = 4
        lbl_cmbUmsetzungslogik.Text = "Umsetzungslogik"
        '
        'cmbUmsetzungslogik
        '
        Me.cmbUmsetzungslogik.Location = New System.Drawing.Point(123, 31)
        Me.cmbUmsetzungslogik.Name = "cmbUmsetzungslogik"
        Me.cmbUmsetzungslogik.Size = New System.Drawing.Size(250, 21)
        Me.cmbUmsetzungslogik.TabIndex = 5
        '
        'lbl_cmbBSSDatenBankLoeschen
        '
        lbl_cmbBSSDatenBankLoeschen.AutoSize = True
        lbl_cmbBSSDatenBankLoeschen.Location = New System.Drawing.Point(0, 61)
        lbl_cmbBSSDatenBankLoeschen.Name = "lbl_cmbBSSDatenBankLoeschen"
        lbl_cmbBSSDatenBankLoeschen.Size = New System.Drawing.Size(117, 13)
        lbl_cmbBSSDatenBankLoeschen.TabIndex = 6
        lbl_cmbBSSDatenBankLoeschen.Text = "Löschen im Bestand"
        '
        'cmbBSSDatenBankLoeschen
        '
        Me.cmbBSSDatenBankLoeschen.Location = New System.Drawing.Point(123, 58)
        Me.cmbBSSDatenBankLoeschen.Name = "cmbBSSDatenBankLoeschen"
        Me.cmbBSSDatenBankLoeschen.Size = New System.Drawing.Size(250, 21)
        Me.cmbBSSDatenBankLoeschen.TabIndex = 7
        '
        'lbl_cmbBSSFehlendeMandanten
        '
        lbl_cmbBSSFehlendeMandanten.AutoSize = True
        lbl_cmbBSSFehlendeMandanten.Location = New System.Drawing.Point(0, 88)
        lbl_cmbBSSFehlendeMandanten.Name = "lbl_cmbBSSFehlendeMandanten"
        lbl_cmbBSSFehlendeMandanten.Size = New System.Drawing.Size(117, 13)
        lbl_cmbBSSFehlendeMandanten.TabIndex = 8
        lbl_cmbBSSFehlendeMandanten.Text = "Fehlende Mandanten"
        '
        'cmbBSSFehlendeMandanten
        '
        Me.cmbBSSFehlendeMandanten.Location = New System.Drawing.Point(123, 85)
        Me.cmbBSSFehlendeMandanten.Name = "cmbBSSFehlendeMandanten"
        Me.cmbBSSFehlendeMandanten.Size = New System.Drawing.Size(250, 21)
        Me.cmbBSSFehlendeMandanten.TabIndex = 9
        '
        'lblBSSDatenAusJahr
        '
        Me.lblBSSDatenAusJahr.AutoSize = True
        Me.lblBSSDatenAusJahr.Location = New System.Drawing.Point(0, 115)
        Me.lblBSSDatenAusJahr.Name = "lblBSSDatenAusJahr"
        Me.lblBSSDatenAusJahr.Size = New System.Drawing.Size(91, 13)
        Me.lblBSSDatenAusJahr.TabIndex = 10
        Me.lblBSSDatenAusJahr.Text = "Daten aus Jahr"
        '
        'txtBSSDatenAusJahr
        '
        Me.txtBSSDatenAusJahr.Location = New System.Drawing.Point(123, 112)
        Me.txtBSSDatenAusJahr.Name = "txtBSSDatenAusJahr"
        Me.txtBSSDatenAusJahr.Size = New System.Drawing.Size(70, 20)
        Me.txtBSSDatenAusJahr.TabIndex = 11
        '
        'lblBSSDescription
        '
        Me.lblBSSDescription.AutoSize = False
        Me.lblBSSDescription.Location = New System.Drawing.Point(4, 199)
        Me.lblBSSDescription.Name = "lblBSSDescription"
        Me.lblBSSDescription.Size = New System.Drawing.Size(600, 30)
        Me.lblBSSDescription.TabIndex = 2
        Me.lblBSSDescription.Text = ""
        '
        'pnlBSSSontiges
        '
        Me.pnlBSSSontiges.Controls.Add(lblSonstiges)
        Me.pnlBSSSontiges.Controls.Add(lbl_cmbSonstArab)
        Me.pnlBSSSontiges.Controls.Add(Me.cmbSonstArab)
        Me.pnlBSSSontiges.Controls.Add(Me.lblBssAnzZahlungen)
        Me.pnlBSSSontiges.Controls.Add(Me.cmbBSSAnzZahlungenPA)
        Me.pnlBSSSontiges.Controls.Add(Me.lblBssHBLFaktor)
        Me.pnlBSSSontiges.Controls.Add(Me.cmbBSSHBLFaktor)
        Me.pnlBSSSontiges.Controls.Add(Me.lblBssDummy)
        Me.pnlBSSSontiges.Controls.Add(Me.txtBssDummy)
        Me.pnlBSSSontiges.Controls.Add(lbl_txtMindestalterEintritt)
        Me.pnlBSSSontiges.Controls.Add(Me.txtMindestalterEintritt)
        Me.pnlBSSSontiges.Controls.Add(lbl_txtMindestalterAnr)
        Me.pnlBSSSontiges.Controls.Add(Me.txtMindestalterAnr)
        Me.pnlBSSSontiges.Location = New System.Drawing.Point(4, 235)
        Me.pnlBSSSontiges.Name = "pnlBSSSontiges"
        Me.pnlBSSSontiges.Size = New System.Drawing.Size(453, 117)
        Me.pnlBSSSontiges.TabIndex = 3
        '
        'lblSonstiges
        '
        lblSonstiges.AutoSize = True
        lblSonstiges.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblSonstiges.Location = New System.Drawing.Point(8, 20)
        lblSonstiges.Name = "lblSonstiges"
        lblSonstiges.Size = New System.Drawing.Size(62, 13)
        lblSonstiges.TabIndex = 0
        lblSonstiges.Text = "Sonstiges"
        '
        'lbl_cmbSonstArab
        '
        lbl_cmbSonstArab.AutoSize = True
        lbl_cmbSonstArab.Location = New System.Drawing.Point(8, 40)
        lbl_cmbSonstArab.Name = "lbl_cmbSonstArab"
        lbl_cmbSonstArab.Size = New System.Drawing.Size(52, 13)
        lbl_cmbSonstArab.TabIndex = 1
        lbl_cmbSonstArab.Text = "Rente ab"
        '
        'cmbSonstArab
        '
        Me.cmbSonstArab.Location = New System.Drawing.Point(151, 37)
        Me.cmbSonstArab.Name = "cmbSonstArab"
        Me.cmbSonstArab.Size = New System.Drawing.Size(60, 21)
        Me.cmbSonstArab.TabIndex = 2
        '
        'lblBssAnzZahlungen
        '
        Me.lblBssAnzZahlungen.AutoSize = True
        Me.lblBssAnzZahlungen.Location = New System.Drawing.Point(223, 40)
        Me.lblBssAnzZahlungen.Name = "lblBssAnzZahlungen"
        Me.lblBssAnzZahlungen.Size = New System.Drawing.Size(104, 13)
        Me.lblBssAnzZahlungen.TabIndex = 3
        Me.lblBssAnzZahlungen.Text = "Anzahl Zahlungen"
        '
        'cmbBSSAnzZahlungenPA
        '
        Me.cmbBSSAnzZahlungenPA.Location = New System.Drawing.Point(379, 37)
        Me.cmbBSSAnzZahlungenPA.Name = "cmbBSSAnzZahlungenPA"
        Me.cmbBSSAnzZahlungenPA.Size = New System.Drawing.Size(60, 21)
        Me.cmbBSSAnzZahlungenPA.TabIndex = 4
        '
        'lblBssHBLFaktor
        '
        Me.lblBssHBLFaktor.AutoSize = True
        Me.lblBssHBLFaktor.Location = New System.Drawing.Point(8, 67)
        Me.lblBssHBLFaktor.Name = "lblBssHBLFaktor"
        Me.lblBssHBLFaktor.Size = New System.Drawing.Size(65, 13)
        Me.lblBssHBLFaktor.TabIndex = 5
        Me.lblBssHBLFaktor.Text = "HBL-Faktor"
        '
        'cmbBSSHBLFaktor
        '
        Me.cmbBSSHBLFaktor.Location = New System.Drawing.Point(151, 64)
        Me.cmbBSSHBLFaktor.Name = "cmbBSSHBLFaktor"
        Me.cmbBSSHBLFaktor.Size = New System.Drawing.Size(60, 21)
        Me.cmbBSSHBLFaktor.TabIndex = 6
        '
        'lblBssDummy
        '
        Me.lblBssDummy.AutoSize = True
        Me.lblBssDummy.Location = New System.Drawing.Point(223, 67)
        Me.lblBssDummy.Name = "lblBssDummy"
        Me.lblBssDummy.Size = New System.Drawing.Size(111, 13)
        Me.lblBssDummy.TabIndex = 7
        Me.lblBssDummy.Text = "Benutzerdefiniert"
        '
        'txtBssDummy
        '
        Me.txtBssDummy.Location = New System.Drawing.Point(379, 64)
        Me.txtBssDummy.Name = "txtBssDummy"
        Me.txtBssDummy.Size = New System.Drawing.Size(60, 20)
        Me.txtBssDummy.TabIndex = 8
        '
        'lbl_txtMindestalterEintritt
        '
        lbl_txtMindestalterEintritt.AutoSize = True
        lbl_txtMindestalterEintritt.Location = New System.Drawing.Point(8, 94)
        lbl_txtMindestalterEintritt.Name = "lbl_txtMindestalterEintritt"
        lbl_txtMindestalterEintritt.Size = New System.Drawing.Size(137, 13)
        lbl_txtMindestalterEintritt.TabIndex = 9
        lbl_txtMindestalterEintritt.Text = "Mindestalter Eintritt"
        '
        'txtMindestalterEintritt
        '
        Me.txtMindestalterEintritt.Location = New System.Drawing.Point(151, 91)
        Me.txtMindestalterEintritt.Name = "txtMindestalterEintritt"
        Me.txtMindestalterEintritt.Size = New System.Drawing.Size(60, 20)
        Me.txtMindestalterEintritt.TabIndex = 10
        '
        'lbl_txtMindestalterAnr
        '
        lbl_txtMindestalterAnr.AutoSize = True
        lbl_txtMindestalterAnr.Location = New System.Drawing.Point(223, 94)
        lbl_txtMindestalterAnr.Name = "lbl_txtMindestalterAnr"
        lbl_txtMindestalterAnr.Size = New System.Drawing.Size(150, 13)
        lbl_txtMindestalterAnr.TabIndex = 11
        lbl_txtMindestalterAnr.Text = "Mindestalter Anrechnung"
        '
        'txtMindestalterAnr
        '
        Me.txtMindestalterAnr.Location = New System.Drawing.Point(379, 91)
        Me.txtMindestalterAnr.Name = "txtMindestalterAnr"
        Me.txtMindestalterAnr.Size = New System.Drawing.Size(60, 20)
        Me.txtMindestalterAnr.TabIndex = 12
        '
        'pnlBSSFeuerwehr
        '
        Me.pnlBSSFeuerwehr.Controls.Add(lblFeuerwehrbeamte)
        Me.pnlBSSFeuerwehr.Controls.Add(lbl_txtfeu_arab)
        Me.pnlBSSFeuerwehr.Controls.Add(Me.txtfeu_arab)
        Me.pnlBSSFeuerwehr.Controls.Add(lbl_txtfeu_svanr)
        Me.pnlBSSFeuerwehr.Controls.Add(Me.txtfeu_svanr)
        Me.pnlBSSFeuerwehr.Controls.Add(lbl_txtfeu_zurech)
        Me.pnlBSSFeuerwehr.Controls.Add(Me.txtfeu_zurech)
        Me.pnlBSSFeuerwehr.Location = New System.Drawing.Point(463, 235)
        Me.pnlBSSFeuerwehr.Name = "pnlBSSFeuerwehr"
        Me.pnlBSSFeuerwehr.Size = New System.Drawing.Size(179, 115)
        Me.pnlBSSFeuerwehr.TabIndex = 4
        '
        'lblFeuerwehrbeamte
        '
        lblFeuerwehrbeamte.AutoSize = True
        lblFeuerwehrbeamte.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblFeuerwehrbeamte.Location = New System.Drawing.Point(8, 20)
        lblFeuerwehrbeamte.Name = "lblFeuerwehrbeamte"
        lblFeuerwehrbeamte.Size = New System.Drawing.Size(101, 13)
        lblFeuerwehrbeamte.TabIndex = 0
        lblFeuerwehrbeamte.Text = "Feuerwehrbeamte"
        '
        'lbl_txtfeu_arab
        '
        lbl_txtfeu_arab.AutoSize = True
        lbl_txtfeu_arab.Location = New System.Drawing.Point(8, 40)
        lbl_txtfeu_arab.Name = "lbl_txtfeu_arab"
        lbl_txtfeu_arab.Size = New System.Drawing.Size(52, 13)
        lbl_txtfeu_arab.TabIndex = 1
        lbl_txtfeu_arab.Text = "Rente ab"
        '
        'txtfeu_arab
        '
        Me.txtfeu_arab.Location = New System.Drawing.Point(105, 37)
        Me.txtfeu_arab.Name = "txtfeu_arab"
        Me.txtfeu_arab.Size = New System.Drawing.Size(60, 20)
        Me.txtfeu_arab.TabIndex = 2
        '
        'lbl_txtfeu_svanr
        '
        lbl_txtfeu_svanr.AutoSize = True
        lbl_txtfeu_svanr.Location = New System.Drawing.Point(8, 66)
        lbl_txtfeu_svanr.Name = "lbl_txtfeu_svanr"
        lbl_txtfeu_svanr.Size = New System.Drawing.Size(91, 13)
        lbl_txtfeu_svanr.TabIndex = 3
        lbl_txtfeu_svanr.Text = "Anrechnung GRV"
        '
        'txtfeu_svanr
        '
        Me.txtfeu_svanr.Location = New System.Drawing.Point(105, 63)
        Me.txtfeu_svanr.Name = "txtfeu_svanr"
        Me.txtfeu_svanr.Size = New System.Drawing.Size(60, 20)
        Me.txtfeu_svanr.TabIndex = 4
        '
        'lbl_txtfeu_zurech
        '
        lbl_txtfeu_zurech.AutoSize = True
        lbl_txtfeu_zurech.Location = New System.Drawing.Point(8, 92)
        lbl_txtfeu_zurech.Name = "lbl_txtfeu_zurech"
        lbl_txtfeu_zurech.Size = New System.Drawing.Size(65, 13)
        lbl_txtfeu_zurech.TabIndex = 5
        lbl_txtfeu_zurech.Text = "Zurechnung"
        '
        'txtfeu_zurech
        '
        Me.txtfeu_zurech.Location = New System.Drawing.Point(105, 89)
        Me.txtfeu_zurech.Name = "txtfeu_zurech"
        Me.txtfeu_zurech.Size = New System.Drawing.Size(60, 20)
        Me.txtfeu_zurech.TabIndex = 6
        '
        'pnlBSSAltersgeld
        '
        Me.pnlBSSAltersgeld.Controls.Add(lblAltersgeld)
        Me.pnlBSSAltersgeld.Controls.Add(lbl_txtBSSAGEAbschlaege)
        Me.pnlBSSAltersgeld.Controls.Add(Me.txtBSSAGEAbschlaege)
        Me.pnlBSSAltersgeld.Controls.Add(lbl_txtBSSAGEIR)
        Me.pnlBSSAltersgeld.Controls.Add(Me.txtBSSAGEIR)
        Me.pnlBSSAltersgeld.Controls.Add(lbl_txtBSSAGEHR)
        Me.pnlBSSAltersgeld.Controls.Add(Me.txtBSSAGEHR)
        Me.pnlBSSAltersgeld.Controls.Add(lbl_txtBSSAGEStg)
        Me.pnlBSSAltersgeld.Controls.Add(Me.txtBSSAGEStg)
        Me.pnlBSSAltersgeld.Location = New System.Drawing.Point(648, 235)
        Me.pnlBSSAltersgeld.Name = "pnlBSSAltersgeld"
        Me.pnlBSSAltersgeld.Size = New System.Drawing.Size(218, 141)
        Me.pnlBSSAltersgeld.TabIndex = 5
        '
        'lblAltersgeld
        '
        lblAltersgeld.AutoSize = True
        lblAltersgeld.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblAltersgeld.Location = New System.Drawing.Point(8, 20)
        lblAltersgeld.Name = "lblAltersgeld"
        lblAltersgeld.Size = New System.Drawing.Size(68, 13)
        lblAltersgeld.TabIndex = 0
        lblAltersgeld.Text = "Altersgeld"
        '
        'lbl_txtBSSAGEAbschlaege
        '
        lbl_txtBSSAGEAbschlaege.AutoSize = True
        lbl_txtBSSAGEAbschlaege.Location = New System.Drawing.Point(8, 40)
        lbl_txtBSSAGEAbschlaege.Name = "lbl_txtBSSAGEAbschlaege"
        lbl_txtBSSAGEAbschlaege.Size = New System.Drawing.Size(59, 13)
        lbl_txtBSSAGEAbschlaege.TabIndex = 1
        lbl_txtBSSAGEAbschlaege.Text = "Abschläge"
        '
        'txtBSSAGEAbschlaege
        '
        Me.txtBSSAGEAbschlaege.Location = New System.Drawing.Point(144, 37)
        Me.txtBSSAGEAbschlaege.Name = "txtBSSAGEAbschlaege"
        Me.txtBSSAGEAbschlaege.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSAGEAbschlaege.TabIndex = 2
        '
        'lbl_txtBSSAGEIR
        '
        lbl_txtBSSAGEIR.AutoSize = True
        lbl_txtBSSAGEIR.Location = New System.Drawing.Point(8, 66)
        lbl_txtBSSAGEIR.Name = "lbl_txtBSSAGEIR"
        lbl_txtBSSAGEIR.Size = New System.Drawing.Size(91, 13)
        lbl_txtBSSAGEIR.TabIndex = 3
        lbl_txtBSSAGEIR.Text = "Invalidenrente"
        '
        'txtBSSAGEIR
        '
        Me.txtBSSAGEIR.Location = New System.Drawing.Point(144, 63)
        Me.txtBSSAGEIR.Name = "txtBSSAGEIR"
        Me.txtBSSAGEIR.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSAGEIR.TabIndex = 4
        '
        'lbl_txtBSSAGEHR
        '
        lbl_txtBSSAGEHR.AutoSize = True
        lbl_txtBSSAGEHR.Location = New System.Drawing.Point(8, 92)
        lbl_txtBSSAGEHR.Name = "lbl_txtBSSAGEHR"
        lbl_txtBSSAGEHR.Size = New System.Drawing.Size(130, 13)
        lbl_txtBSSAGEHR.TabIndex = 5
        lbl_txtBSSAGEHR.Text = "Hinterbliebenenrente"
        '
        'txtBSSAGEHR
        '
        Me.txtBSSAGEHR.Location = New System.Drawing.Point(144, 89)
        Me.txtBSSAGEHR.Name = "txtBSSAGEHR"
        Me.txtBSSAGEHR.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSAGEHR.TabIndex = 6
        '
        'lbl_txtBSSAGEStg
        '
        lbl_txtBSSAGEStg.AutoSize = True
        lbl_txtBSSAGEStg.Location = New System.Drawing.Point(8, 118)
        lbl_txtBSSAGEStg.Name = "lbl_txtBSSAGEStg"
        lbl_txtBSSAGEStg.Size = New System.Drawing.Size(65, 13)
        lbl_txtBSSAGEStg.TabIndex = 7
        lbl_txtBSSAGEStg.Text = "Sterbegeld"
        '
        'txtBSSAGEStg
        '
        Me.txtBSSAGEStg.Location = New System.Drawing.Point(144, 115)
        Me.txtBSSAGEStg.Name = "txtBSSAGEStg"
        Me.txtBSSAGEStg.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSAGEStg.TabIndex = 8
        '
        'pnlBSSErgebnis
        '
        Me.pnlBSSErgebnis.Controls.Add(lblErgebnis)
        Me.pnlBSSErgebnis.Controls.Add(lbl_txtBSSErgDSGelesen)
        Me.pnlBSSErgebnis.Controls.Add(Me.txtBSSErgDSGelesen)
        Me.pnlBSSErgebnis.Controls.Add(lbl_txtBSSErgSaetzeOK)
        Me.pnlBSSErgebnis.Controls.Add(Me.txtBSSErgSaetzeOK)
        Me.pnlBSSErgebnis.Controls.Add(lbl_txtBSSErgFehlerhaft)
        Me.pnlBSSErgebnis.Controls.Add(Me.txtBSSErgFehlerhaft)
        Me.pnlBSSErgebnis.Controls.Add(lbl_txtBSSErgNeu)
        Me.pnlBSSErgebnis.Controls.Add(Me.txtBSSErgNeu)
        Me.pnlBSSErgebnis.Controls.Add(lbl_txtBSSErgAktualisiert)
        Me.pnlBSSErgebnis.Controls.Add(Me.txtBSSErgAktualisiert)
        Me.pnlBSSErgebnis.Controls.Add(lbl_txtBSSErgNichtZuUebernehmen)
        Me.pnlBSSErgebnis.Controls.Add(Me.txtBSSErgNichtZuUebernehmen)
        Me.pnlBSSErgebnis.Location = New System.Drawing.Point(4, 382)
        Me.pnlBSSErgebnis.Name = "pnlBSSErgebnis"
        Me.pnlBSSErgebnis.Size = New System.Drawing.Size(563, 89)
        Me.pnlBSSErgebnis.TabIndex = 6
        '
        'lblErgebnis
        '
        lblErgebnis.AutoSize = True
        lblErgebnis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        lblErgebnis.Location = New System.Drawing.Point(8, 20)
        lblErgebnis.Name = "lblErgebnis"
        lblErgebnis.Size = New System.Drawing.Size(55, 13)
        lblErgebnis.TabIndex = 0
        lblErgebnis.Text = "Ergebnis"
        '
        'lbl_txtBSSErgDSGelesen
        '
        lbl_txtBSSErgDSGelesen.AutoSize = True
        lbl_txtBSSErgDSGelesen.Location = New System.Drawing.Point(8, 40)
        lbl_txtBSSErgDSGelesen.Name = "lbl_txtBSSErgDSGelesen"
        lbl_txtBSSErgDSGelesen.Size = New System.Drawing.Size(117, 13)
        lbl_txtBSSErgDSGelesen.TabIndex = 1
        lbl_txtBSSErgDSGelesen.Text = "Datensätze gelesen"
        '
        'txtBSSErgDSGelesen
        '
        Me.txtBSSErgDSGelesen.Location = New System.Drawing.Point(131, 37)
        Me.txtBSSErgDSGelesen.Name = "txtBSSErgDSGelesen"
        Me.txtBSSErgDSGelesen.ReadOnly = True
        Me.txtBSSErgDSGelesen.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSErgDSGelesen.TabIndex = 2
        '
        'lbl_txtBSSErgSaetzeOK
        '
        lbl_txtBSSErgSaetzeOK.AutoSize = True
        lbl_txtBSSErgSaetzeOK.Location = New System.Drawing.Point(203, 40)
        lbl_txtBSSErgSaetzeOK.Name = "lbl_txtBSSErgSaetzeOK"
        lbl_txtBSSErgSaetzeOK.Size = New System.Drawing.Size(52, 13)
        lbl_txtBSSErgSaetzeOK.TabIndex = 3
        lbl_txtBSSErgSaetzeOK.Text = "Sätze OK"
        '
        'txtBSSErgSaetzeOK
        '
        Me.txtBSSErgSaetzeOK.Location = New System.Drawing.Point(287, 37)
        Me.txtBSSErgSaetzeOK.Name = "txtBSSErgSaetzeOK"
        Me.txtBSSErgSaetzeOK.ReadOnly = True
        Me.txtBSSErgSaetzeOK.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSErgSaetzeOK.TabIndex = 4
        '
        'lbl_txtBSSErgFehlerhaft
        '
        lbl_txtBSSErgFehlerhaft.AutoSize = True
        lbl_txtBSSErgFehlerhaft.Location = New System.Drawing.Point(359, 40)
        lbl_txtBSSErgFehlerhaft.Name = "lbl_txtBSSErgFehlerhaft"
        lbl_txtBSSErgFehlerhaft.Size = New System.Drawing.Size(65, 13)
        lbl_txtBSSErgFehlerhaft.TabIndex = 5
        lbl_txtBSSErgFehlerhaft.Text = "fehlerhaft"
        '
        'txtBSSErgFehlerhaft
        '
        Me.txtBSSErgFehlerhaft.Location = New System.Drawing.Point(489, 37)
        Me.txtBSSErgFehlerhaft.Name = "txtBSSErgFehlerhaft"
        Me.txtBSSErgFehlerhaft.ReadOnly = True
        Me.txtBSSErgFehlerhaft.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSErgFehlerhaft.TabIndex = 6
        '
        'lbl_txtBSSErgNeu
        '
        lbl_txtBSSErgNeu.AutoSize = True
        lbl_txtBSSErgNeu.Location = New System.Drawing.Point(8, 66)
        lbl_txtBSSErgNeu.Name = "lbl_txtBSSErgNeu"
        lbl_txtBSSErgNeu.Size = New System.Drawing.Size(20, 13)
        lbl_txtBSSErgNeu.TabIndex = 7
        lbl_txtBSSErgNeu.Text = "neu"
        '
        'txtBSSErgNeu
        '
        Me.txtBSSErgNeu.Location = New System.Drawing.Point(131, 63)
        Me.txtBSSErgNeu.Name = "txtBSSErgNeu"
        Me.txtBSSErgNeu.ReadOnly = True
        Me.txtBSSErgNeu.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSErgNeu.TabIndex = 8
        '
        'lbl_txtBSSErgAktualisiert
        '
        lbl_txtBSSErgAktualisiert.AutoSize = True
        lbl_txtBSSErgAktualisiert.Location = New System.Drawing.Point(203, 66)
        lbl_txtBSSErgAktualisiert.Name = "lbl_txtBSSErgAktualisiert"
        lbl_txtBSSErgAktualisiert.Size = New System.Drawing.Size(78, 13)
        lbl_txtBSSErgAktualisiert.TabIndex = 9
        lbl_txtBSSErgAktualisiert.Text = "aktualisiert"
        '
        'txtBSSErgAktualisiert
        '
        Me.txtBSSErgAktualisiert.Location = New System.Drawing.Point(287, 63)
        Me.txtBSSErgAktualisiert.Name = "txtBSSErgAktualisiert"
        Me.txtBSSErgAktualisiert.ReadOnly = True
        Me.txtBSSErgAktualisiert.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSErgAktualisiert.TabIndex = 10
        '
        'lbl_txtBSSErgNichtZuUebernehmen
        '
        lbl_txtBSSErgNichtZuUebernehmen.AutoSize = True
        lbl_txtBSSErgNichtZuUebernehmen.Location = New System.Drawing.Point(359, 66)
        lbl_txtBSSErgNichtZuUebernehmen.Name = "lbl_txtBSSErgNichtZuUebernehmen"
        lbl_txtBSSErgNichtZuUebernehmen.Size = New System.Drawing.Size(124, 13)
        lbl_txtBSSErgNichtZuUebernehmen.TabIndex = 11
        lbl_txtBSSErgNichtZuUebernehmen.Text = "nicht zu übernehmen"
        '
        'txtBSSErgNichtZuUebernehmen
        '
        Me.txtBSSErgNichtZuUebernehmen.Location = New System.Drawing.Point(489, 63)
        Me.txtBSSErgNichtZuUebernehmen.Name = "txtBSSErgNichtZuUebernehmen"
        Me.txtBSSErgNichtZuUebernehmen.ReadOnly = True
        Me.txtBSSErgNichtZuUebernehmen.Size = New System.Drawing.Size(60, 20)
        Me.txtBSSErgNichtZuUebernehmen.TabIndex = 12
        '
        'lblBssFehlertext
        '
        Me.lblBssFehlertext.Location = New System.Drawing.Point(4, 477)
        Me.lblBssFehlertext.Multiline = True
        Me.lblBssFehlertext.Name = "lblBssFehlertext"
        Me.lblBssFehlertext.ReadOnly = True
        Me.lblBssFehlertext.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblBssFehlertext.Size = New System.Drawing.Size(600, 60)
        Me.lblBssFehlertext.TabIndex = 7
        '
        'btnBSSOK
        '
        Me.btnBSSOK.Location = New System.Drawing.Point(4, 543)
        Me.btnBSSOK.Name = "btnBSSOK"
        Me.btnBSSOK.Size = New System.Drawing.Size(111, 23)
        Me.btnBSSOK.TabIndex = 8
        Me.btnBSSOK.Text = "Import starten"
        '
        'btnBssSpeichernUnter
        '
        Me.btnBssSpeichernUnter.Location = New System.Drawing.Point(121, 543)
        Me.btnBssSpeichernUnter.Name = "btnBssSpeichernUnter"
        Me.btnBssSpeichernUnter.Size = New System.Drawing.Size(137, 23)
        Me.btnBssSpeichernUnter.TabIndex = 9
        Me.btnBssSpeichernUnter.Text = "Speichern unter..."
        '
        'btnBSSAbbrechen
        '
        btnBSSAbbrechen.Location = New System.Drawing.Point(264, 543)
        btnBSSAbbrechen.Name = "btnBSSAbbrechen"
        btnBSSAbbrechen.Size = New System.Drawing.Size(79, 23)
        btnBSSAbbrechen.TabIndex = 10
        btnBSSAbbrechen.Text = "Abbrechen"
        '
        'tabPageKonvert
        '
        Me.tabPageKonvert.Controls.Add(Me.pnlKonvert)
        Me.tabPageKonvert.Location = New System.Drawing.Point(4, 22)
        Me.tabPageKonvert.Name = "tabPageKonvert"
        Me.tabPageKonvert.Size = New System.Drawing.Size(1150, 480)
        Me.tabPageKonvert.Text = "Konvertierung"
        '
        'pnlKonvert
        '
        Me.pnlKonvert.Controls.Add(Me.lstKonvert)
        Me.pnlKonvert.Controls.Add(Me.btnKonvertAbbrechen)
        Me.pnlKonvert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlKonvert.Location = New System.Drawing.Point(6, 6)
        Me.pnlKonvert.Name = "pnlKonvert"
        Me.pnlKonvert.Size = New System.Drawing.Size(520, 295)
        Me.pnlKonvert.TabIndex = 0
        Me.pnlKonvert.Tag = "Panel"
        '
        'lstKonvert
        '
        Me.lstKonvert.Location = New System.Drawing.Point(10, 10)
        Me.lstKonvert.Name = "lstKonvert"
        Me.lstKonvert.Size = New System.Drawing.Size(500, 250)
        Me.lstKonvert.TabIndex = 0
        '
        'btnKonvertAbbrechen
        '
        Me.btnKonvertAbbrechen.Location = New System.Drawing.Point(10, 266)
        Me.btnKonvertAbbrechen.Name = "btnKonvertAbbrechen"
        Me.btnKonvertAbbrechen.Size = New System.Drawing.Size(79, 23)
        Me.btnKonvertAbbrechen.TabIndex = 1
        Me.btnKonvertAbbrechen.Text = "Abbrechen"
        '
        'TabPageSuchen
        '
        Me.TabPageSuchen.Controls.Add(Me.pnlSuchenPerson)
        Me.TabPageSuchen.Controls.Add(Me.pnlSuchenMandant)
        Me.TabPageSuchen.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSuchen.Name = "TabPageSuchen"
        Me.TabPageSuchen.Size = New System.Drawing.Size(1150, 480)
        Me.TabPageSuchen.Text = "Suchen"
        '
        'pnlSuchenPerson
        '
        Me.pnlSuchenPerson.Controls.Add(lbl_cmbSuchenPerson)
        Me.pnlSuchenPerson.Controls.Add(Me.cmbSuchenPerson)
        Me.pnlSuchenPerson.Controls.Add(Me.txtSuchenPerson)
        Me.pnlSuchenPerson.Controls.Add(Me.cmdSuchenPerson)
        Me.pnlSuchenPerson.Controls.Add(lbl_cmbSuchenStatus)
        Me.pnlSuchenPerson.Controls.Add(Me.cmbSuchenStatus)
        Me.pnlSuchenPerson.Controls.Add(Me.chkSuchenGanzerBestand)
        Me.pnlSuchenPerson.Controls.Add(lbl_chkLBFilterVersorgungsart)
        Me.pnlSuchenPerson.Controls.Add(Me.chkLBFilterVersorgungsart)
        Me.pnlSuchenPerson.Controls.Add(lbl_chkLBFilterPersonengruppe)
        Me.pnlSuchenPerson.Controls.Add(Me.chkLBFilterPersonengruppe)
        Me.pnlSuchenPerson.Location = New System.Drawing.Point(6, 6)
        Me.pnlSuchenPerson.Name = "pnlSuchenPerson"
        Me.pnlSuchenPerson.Size = New System.Drawing.Size(580, 136)
        Me.pnlSuchenPerson.TabIndex = 0
        Me.pnlSuchenPerson.Tag = "Panel"
        '
        'lbl_cmbSuchenPerson
        '
        lbl_cmbSuchenPerson.AutoSize = True
        lbl_cmbSuchenPerson.Location = New System.Drawing.Point(10, 13)
        lbl_cmbSuchenPerson.Name = "lbl_cmbSuchenPerson"
        lbl_cmbSuchenPerson.Size = New System.Drawing.Size(72, 13)
        lbl_cmbSuchenPerson.TabIndex = 0
        lbl_cmbSuchenPerson.Text = "Suchen nach"
        '
        'cmbSuchenPerson
        '
        Me.cmbSuchenPerson.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSuchenPerson.Location = New System.Drawing.Point(88, 10)
        Me.cmbSuchenPerson.Name = "cmbSuchenPerson"
        Me.cmbSuchenPerson.Size = New System.Drawing.Size(150, 21)
        Me.cmbSuchenPerson.TabIndex = 1
        '
        'txtSuchenPerson
        '
        Me.txtSuchenPerson.Location = New System.Drawing.Point(244, 10)
        Me.txtSuchenPerson.Name = "txtSuchenPerson"
        Me.txtSuchenPerson.Size = New System.Drawing.Size(200, 20)
        Me.txtSuchenPerson.TabIndex = 2
        '
        'cmdSuchenPerson
        '
        Me.cmdSuchenPerson.Location = New System.Drawing.Point(450, 10)
        Me.cmdSuchenPerson.Name = "cmdSuchenPerson"
        Me.cmdSuchenPerson.Size = New System.Drawing.Size(75, 23)
        Me.cmdSuchenPerson.TabIndex = 3
        Me.cmdSuchenPerson.Text = "Suchen"
        '
        'lbl_cmbSuchenStatus
        '
        lbl_cmbSuchenStatus.AutoSize = True
        lbl_cmbSuchenStatus.Location = New System.Drawing.Point(10, 42)
        lbl_cmbSuchenStatus.Name = "lbl_cmbSuchenStatus"
        lbl_cmbSuchenStatus.Size = New System.Drawing.Size(39, 13)
        lbl_cmbSuchenStatus.TabIndex = 4
        lbl_cmbSuchenStatus.Text = "Status"
        '
        'cmbSuchenStatus
        '
        Me.cmbSuchenStatus.Location = New System.Drawing.Point(55, 39)
        Me.cmbSuchenStatus.Name = "cmbSuchenStatus"
        Me.cmbSuchenStatus.Size = New System.Drawing.Size(150, 21)
        Me.cmbSuchenStatus.TabIndex = 5
        '
        'chkSuchenGanzerBestand
        '
        Me.chkSuchenGanzerBestand.AutoSize = True
        Me.chkSuchenGanzerBestand.Location = New System.Drawing.Point(217, 39)
        Me.chkSuchenGanzerBestand.Name = "chkSuchenGanzerBestand"
        Me.chkSuchenGanzerBestand.Size = New System.Drawing.Size(178, 17)
        Me.chkSuchenGanzerBestand.TabIndex = 6
        Me.chkSuchenGanzerBestand.Text = "im ganzen Bestand suchen"
        '
        'lbl_chkLBFilterVersorgungsart
        '
        lbl_chkLBFilterVersorgungsart.AutoSize = True
        lbl_chkLBFilterVersorgungsart.Location = New System.Drawing.Point(10, 69)
        lbl_chkLBFilterVersorgungsart.Name = "lbl_chkLBFilterVersorgungsart"
        lbl_chkLBFilterVersorgungsart.Size = New System.Drawing.Size(91, 13)
        lbl_chkLBFilterVersorgungsart.TabIndex = 7
        lbl_chkLBFilterVersorgungsart.Text = "Versorgungsart"
        '
        'chkLBFilterVersorgungsart
        '
        Me.chkLBFilterVersorgungsart.Location = New System.Drawing.Point(107, 66)
        Me.chkLBFilterVersorgungsart.Name = "chkLBFilterVersorgungsart"
        Me.chkLBFilterVersorgungsart.Size = New System.Drawing.Size(180, 64)
        Me.chkLBFilterVersorgungsart.TabIndex = 8
        '
        'lbl_chkLBFilterPersonengruppe
        '
        lbl_chkLBFilterPersonengruppe.AutoSize = True
        lbl_chkLBFilterPersonengruppe.Location = New System.Drawing.Point(293, 69)
        lbl_chkLBFilterPersonengruppe.Name = "lbl_chkLBFilterPersonengruppe"
        lbl_chkLBFilterPersonengruppe.Size = New System.Drawing.Size(91, 13)
        lbl_chkLBFilterPersonengruppe.TabIndex = 9
        lbl_chkLBFilterPersonengruppe.Text = "Personengruppe"
        '
        'chkLBFilterPersonengruppe
        '
        Me.chkLBFilterPersonengruppe.Location = New System.Drawing.Point(390, 66)
        Me.chkLBFilterPersonengruppe.Name = "chkLBFilterPersonengruppe"
        Me.chkLBFilterPersonengruppe.Size = New System.Drawing.Size(180, 64)
        Me.chkLBFilterPersonengruppe.TabIndex = 10
        '
        'pnlSuchenMandant
        '
        Me.pnlSuchenMandant.Controls.Add(lbl_cmbSuchenMandant)
        Me.pnlSuchenMandant.Controls.Add(Me.cmbSuchenMandant)
        Me.pnlSuchenMandant.Controls.Add(Me.txtSuchenMandant)
        Me.pnlSuchenMandant.Controls.Add(Me.cmdSuchenMandant)
        Me.pnlSuchenMandant.Location = New System.Drawing.Point(592, 6)
        Me.pnlSuchenMandant.Name = "pnlSuchenMandant"
        Me.pnlSuchenMandant.Size = New System.Drawing.Size(535, 39)
        Me.pnlSuchenMandant.TabIndex = 1
        '
        'lbl_cmbSuchenMandant
        '
        lbl_cmbSuchenMandant.AutoSize = True
        lbl_cmbSuchenMandant.Location = New System.Drawing.Point(10, 13)
        lbl_cmbSuchenMandant.Name = "lbl_cmbSuchenMandant"
        lbl_cmbSuchenMandant.Size = New System.Drawing.Size(72, 13)
        lbl_cmbSuchenMandant.TabIndex = 0
        lbl_cmbSuchenMandant.Text = "Suchen nach"
        '
        'cmbSuchenMandant
        '
        Me.cmbSuchenMandant.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSuchenMandant.Location = New System.Drawing.Point(88, 10)
        Me.cmbSuchenMandant.Name = "cmbSuchenMandant"
        Me.cmbSuchenMandant.Size = New System.Drawing.Size(150, 21)
        Me.cmbSuchenMandant.TabIndex = 1
        '
        'txtSuchenMandant
        '
        Me.txtSuchenMandant.Location = New System.Drawing.Point(244, 10)
        Me.txtSuchenMandant.Name = "txtSuchenMandant"
        Me.txtSuchenMandant.Size = New System.Drawing.Size(200, 20)
        Me.txtSuchenMandant.TabIndex = 2
        '
        'cmdSuchenMandant
        '
        Me.cmdSuchenMandant.Location = New System.Drawing.Point(450, 10)
        Me.cmdSuchenMandant.Name = "cmdSuchenMandant"
        Me.cmdSuchenMandant.Size = New System.Drawing.Size(75, 23)
        Me.cmdSuchenMandant.TabIndex = 3
        Me.cmdSuchenMandant.Text = "Suchen"
        '
        'TabPageReports
        '
        Me.TabPageReports.Controls.Add(Me.pnlReports)
        Me.TabPageReports.Location = New System.Drawing.Point(4, 22)
        Me.TabPageReports.Name = "TabPageReports"
        Me.TabPageReports.Size = New System.Drawing.Size(1150, 480)
        Me.TabPageReports.Text = "Berichte"
        '
        'pnlReports
        '
        Me.pnlReports.Controls.Add(Me.grdReports)
        Me.pnlReports.Controls.Add(Me.cmdReportsSpeichern)
        Me.pnlReports.Controls.Add(Me.cmdReportsReset)
        Me.pnlReports.Location = New System.Drawing.Point(6, 6)
        Me.pnlReports.Name = "pnlReports"
        Me.pnlReports.Size = New System.Drawing.Size(812, 341)
        Me.pnlReports.TabIndex = 0
        '
        'grdReports
        '
        Me.grdReports.AllowUserToAddRows = False
        Me.grdReports.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Aktiv, Me.Beschreibung, Me.Datei, Me.Headline, Me.Version})
        Me.grdReports.Location = New System.Drawing.Point(6, 6)
        Me.grdReports.Name = "grdReports"
        Me.grdReports.Size = New System.Drawing.Size(800, 300)
        Me.grdReports.TabIndex = 0
        '
        'cmdReportsSpeichern
        '
        Me.cmdReportsSpeichern.Location = New System.Drawing.Point(6, 312)
        Me.cmdReportsSpeichern.Name = "cmdReportsSpeichern"
        Me.cmdReportsSpeichern.Size = New System.Drawing.Size(79, 23)
        Me.cmdReportsSpeichern.TabIndex = 1
        Me.cmdReportsSpeichern.Text = "Speichern"
        '
        'cmdReportsReset
        '
        Me.cmdReportsReset.Location = New System.Drawing.Point(91, 312)
        Me.cmdReportsReset.Name = "cmdReportsReset"
        Me.cmdReportsReset.Size = New System.Drawing.Size(98, 23)
        Me.cmdReportsReset.TabIndex = 2
        Me.cmdReportsReset.Text = "Zurücksetzen"
        '
        'tabBeihilfe
        '
        Me.tabBeihilfe.Controls.Add(Me.pnlRgBhT)
        Me.tabBeihilfe.Location = New System.Drawing.Point(4, 22)
        Me.tabBeihilfe.Name = "tabBeihilfe"
        Me.tabBeihilfe.Size = New System.Drawing.Size(1150, 480)
        Me.tabBeihilfe.Text = "Beihilfe"
        '
        'pnlRgBhT
        '
        Me.pnlRgBhT.Controls.Add(Me.chkBeihGetrennt)
        Me.pnlRgBhT.Controls.Add(Me.chkBeihAllgemein)
        Me.pnlRgBhT.Controls.Add(Me.txtRgBeihilfeausgaben)
        Me.pnlRgBhT.Controls.Add(Me.chkBeihAlternativ)
        Me.pnlRgBhT.Controls.Add(Me.pnlBeihilfeGetrennt)
        Me.pnlRgBhT.Controls.Add(Me.Panel13)
        Me.pnlRgBhT.Controls.Add(Me.Button11)
        Me.pnlRgBhT.Controls.Add(Me.Button10)
        Me.pnlRgBhT.Location = New System.Drawing.Point(6, 6)
        Me.pnlRgBhT.Name = "pnlRgBhT"
        Me.pnlRgBhT.Size = New System.Drawing.Size(830, 432)
        Me.pnlRgBhT.TabIndex = 0
        '
        'chkBeihGetrennt
        '
        Me.chkBeihGetrennt.AutoSize = True
        Me.chkBeihGetrennt.Location = New System.Drawing.Point(6, 6)
        Me.chkBeihGetrennt.Name = "chkBeihGetrennt"
        Me.chkBeihGetrennt.Size = New System.Drawing.Size(334, 17)
        Me.chkBeihGetrennt.TabIndex = 0
        Me.chkBeihGetrennt.Text = "Beihilfetarif getrennt nach Alter und Geschlecht"
        '
        'chkBeihAllgemein
        '
        Me.chkBeihAllgemein.AutoSize = True
        Me.chkBeihAllgemein.Location = New System.Drawing.Point(346, 6)
        Me.chkBeihAllgemein.Name = "chkBeihAllgemein"
        Me.chkBeihAllgemein.Size = New System.Drawing.Size(198, 17)
        Me.chkBeihAllgemein.TabIndex = 1
        Me.chkBeihAllgemein.Text = "Beihilfeausgaben allgemein:"
        '
        'txtRgBeihilfeausgaben
        '
        Me.txtRgBeihilfeausgaben.Location = New System.Drawing.Point(550, 6)
        Me.txtRgBeihilfeausgaben.Name = "txtRgBeihilfeausgaben"
        Me.txtRgBeihilfeausgaben.Size = New System.Drawing.Size(80, 20)
        Me.txtRgBeihilfeausgaben.TabIndex = 2
        '
        'chkBeihAlternativ
        '
        Me.chkBeihAlternativ.AutoSize = True
        Me.chkBeihAlternativ.Location = New System.Drawing.Point(636, 6)
        Me.chkBeihAlternativ.Name = "chkBeihAlternativ"
        Me.chkBeihAlternativ.Size = New System.Drawing.Size(152, 17)
        Me.chkBeihAlternativ.TabIndex = 3
        Me.chkBeihAlternativ.Text = "alternative Beihilfe"
        '
        'pnlBeihilfeGetrennt
        '
        Me.pnlBeihilfeGetrennt.Controls.Add(lbl_txtBeihlfeTarif)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.txtBeihlfeTarif)
        Me.pnlBeihilfeGetrennt.Controls.Add(lbl_cmbBhtTabellen)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.cmbBhtTabellen)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.btnBhtSave)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.grdBht)
        Me.pnlBeihilfeGetrennt.Controls.Add(lbl_txtRGTarifWABeihM)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.txtRGTarifWABeihM)
        Me.pnlBeihilfeGetrennt.Controls.Add(lbl_txtRGTarifWABeihW)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.txtRGTarifWABeihW)
        Me.pnlBeihilfeGetrennt.Controls.Add(lbl_txtRGTarifIrBeihM)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.txtRGTarifIrBeihM)
        Me.pnlBeihilfeGetrennt.Controls.Add(lbl_txtRGTarifIrBeihW)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.txtRGTarifIrBeihW)
        Me.pnlBeihilfeGetrennt.Location = New System.Drawing.Point(6, 32)
        Me.pnlBeihilfeGetrennt.Name = "pnlBeihilfeGetrennt"
        Me.pnlBeihilfeGetrennt.Size = New System.Drawing.Size(512, 365)
        Me.pnlBeihilfeGetrennt.TabIndex = 4
        '
        'lbl_txtBeihlfeTarif
        '
        lbl_txtBeihlfeTarif.AutoSize = True
        lbl_txtBeihlfeTarif.Location = New System.Drawing.Point(0, 5)
        lbl_txtBeihlfeTarif.Name = "lbl_txtBeihlfeTarif"
        lbl_txtBeihlfeTarif.Size = New System.Drawing.Size(111, 13)
        lbl_txtBeihlfeTarif.TabIndex = 0
        lbl_txtBeihlfeTarif.Text = "Verwendeter Tarif"
        '
        'txtBeihlfeTarif
        '
        Me.txtBeihlfeTarif.Location = New System.Drawing.Point(117, 2)
        Me.txtBeihlfeTarif.Name = "txtBeihlfeTarif"
        Me.txtBeihlfeTarif.Size = New System.Drawing.Size(200, 20)
        Me.txtBeihlfeTarif.TabIndex = 1
        '
        'lbl_cmbBhtTabellen
        '
        lbl_cmbBhtTabellen.AutoSize = True
        lbl_cmbBhtTabellen.Location = New System.Drawing.Point(0, 31)
        lbl_cmbBhtTabellen.Name = "lbl_cmbBhtTabellen"
        lbl_cmbBhtTabellen.Size = New System.Drawing.Size(104, 13)
        lbl_cmbBhtTabellen.TabIndex = 2
        lbl_cmbBhtTabellen.Text = "Tarif bearbeiten"
        '
        'cmbBhtTabellen
        '
        Me.cmbBhtTabellen.Location = New System.Drawing.Point(110, 28)
        Me.cmbBhtTabellen.Name = "cmbBhtTabellen"
        Me.cmbBhtTabellen.Size = New System.Drawing.Size(200, 21)
        Me.cmbBhtTabellen.TabIndex = 3
        '
        'btnBhtSave
        '
        Me.btnBhtSave.Location = New System.Drawing.Point(316, 28)
        Me.btnBhtSave.Name = "btnBhtSave"
        Me.btnBhtSave.Size = New System.Drawing.Size(79, 23)
        Me.btnBhtSave.TabIndex = 4
        Me.btnBhtSave.Text = "Speichern"
        '
        'grdBht
        '
        Me.grdBht.AllowUserToAddRows = False
        Me.grdBht.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Alter, Me.TarifMann, Me.TarifFrau})
        Me.grdBht.Location = New System.Drawing.Point(0, 57)
        Me.grdBht.Name = "grdBht"
        Me.grdBht.Size = New System.Drawing.Size(300, 250)
        Me.grdBht.TabIndex = 5
        '
        'lbl_txtRGTarifWABeihM
        '
        lbl_txtRGTarifWABeihM.AutoSize = True
        lbl_txtRGTarifWABeihM.Location = New System.Drawing.Point(0, 316)
        lbl_txtRGTarifWABeihM.Name = "lbl_txtRGTarifWABeihM"
        lbl_txtRGTarifWABeihM.Size = New System.Drawing.Size(98, 13)
        lbl_txtRGTarifWABeihM.TabIndex = 6
        lbl_txtRGTarifWABeihM.Text = "Waisen männlich"
        '
        'txtRGTarifWABeihM
        '
        Me.txtRGTarifWABeihM.Location = New System.Drawing.Point(117, 313)
        Me.txtRGTarifWABeihM.Name = "txtRGTarifWABeihM"
        Me.txtRGTarifWABeihM.Size = New System.Drawing.Size(60, 20)
        Me.txtRGTarifWABeihM.TabIndex = 7
        '
        'lbl_txtRGTarifWABeihW
        '
        lbl_txtRGTarifWABeihW.AutoSize = True
        lbl_txtRGTarifWABeihW.Location = New System.Drawing.Point(329, 316)
        lbl_txtRGTarifWABeihW.Name = "lbl_txtRGTarifWABeihW"
        lbl_txtRGTarifWABeihW.Size = New System.Drawing.Size(98, 13)
        lbl_txtRGTarifWABeihW.TabIndex = 8
        lbl_txtRGTarifWABeihW.Text = "Waisen weiblich"
        '
        'txtRGTarifWABeihW
        '
        Me.txtRGTarifWABeihW.Location = New System.Drawing.Point(446, 313)
        Me.txtRGTarifWABeihW.Name = "txtRGTarifWABeihW"
        Me.txtRGTarifWABeihW.Size = New System.Drawing.Size(60, 20)
        Me.txtRGTarifWABeihW.TabIndex = 9
        '
        'lbl_txtRGTarifIrBeihM
        '
        lbl_txtRGTarifIrBeihM.AutoSize = True
        lbl_txtRGTarifIrBeihM.Location = New System.Drawing.Point(0, 342)
        lbl_txtRGTarifIrBeihM.Name = "lbl_txtRGTarifIrBeihM"
        lbl_txtRGTarifIrBeihM.Size = New System.Drawing.Size(111, 13)
        lbl_txtRGTarifIrBeihM.TabIndex = 10
        lbl_txtRGTarifIrBeihM.Text = "Invalide männlich"
        '
        'txtRGTarifIrBeihM
        '
        Me.txtRGTarifIrBeihM.Location = New System.Drawing.Point(117, 339)
        Me.txtRGTarifIrBeihM.Name = "txtRGTarifIrBeihM"
        Me.txtRGTarifIrBeihM.Size = New System.Drawing.Size(60, 20)
        Me.txtRGTarifIrBeihM.TabIndex = 11
        '
        'lbl_txtRGTarifIrBeihW
        '
        lbl_txtRGTarifIrBeihW.AutoSize = True
        lbl_txtRGTarifIrBeihW.Location = New System.Drawing.Point(329, 342)
        lbl_txtRGTarifIrBeihW.Name = "lbl_txtRGTarifIrBeihW"
        lbl_txtRGTarifIrBeihW.Size = New System.Drawing.Size(111, 13)
        lbl_txtRGTarifIrBeihW.TabIndex = 12
        lbl_txtRGTarifIrBeihW.Text = "Invalide weiblich"
        '
        'txtRGTarifIrBeihW
        '
        Me.txtRGTarifIrBeihW.Location = New System.Drawing.Point(446, 339)
        Me.txtRGTarifIrBeihW.Name = "txtRGTarifIrBeihW"
        Me.txtRGTarifIrBeihW.Size = New System.Drawing.Size(60, 20)
        Me.txtRGTarifIrBeihW.TabIndex = 13
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(lbl_grdBeihAlternativVers)
        Me.Panel13.Controls.Add(Me.grdBeihAlternativVers)
        Me.Panel13.Controls.Add(lbl_grdBeihAlternativAng)
        Me.Panel13.Controls.Add(Me.grdBeihAlternativAng)
        Me.Panel13.Location = New System.Drawing.Point(524, 32)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(300, 286)
        Me.Panel13.TabIndex = 5
        '
        'lbl_grdBeihAlternativVers
        '
        lbl_grdBeihAlternativVers.AutoSize = True
        lbl_grdBeihAlternativVers.Location = New System.Drawing.Point(0, 2)
        lbl_grdBeihAlternativVers.Name = "lbl_grdBeihAlternativVers"
        lbl_grdBeihAlternativVers.Size = New System.Drawing.Size(78, 13)
        lbl_grdBeihAlternativVers.TabIndex = 0
        lbl_grdBeihAlternativVers.Text = "Versicherter"
        '
        'grdBeihAlternativVers
        '
        Me.grdBeihAlternativVers.AllowUserToAddRows = False
        Me.grdBeihAlternativVers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colID, Me.Jahr, Me.Anzahl, Me.Zahlungen})
        Me.grdBeihAlternativVers.Location = New System.Drawing.Point(0, 18)
        Me.grdBeihAlternativVers.Name = "grdBeihAlternativVers"
        Me.grdBeihAlternativVers.Size = New System.Drawing.Size(300, 120)
        Me.grdBeihAlternativVers.TabIndex = 1
        '
        'lbl_grdBeihAlternativAng
        '
        lbl_grdBeihAlternativAng.AutoSize = True
        lbl_grdBeihAlternativAng.Location = New System.Drawing.Point(0, 144)
        lbl_grdBeihAlternativAng.Name = "lbl_grdBeihAlternativAng"
        lbl_grdBeihAlternativAng.Size = New System.Drawing.Size(65, 13)
        lbl_grdBeihAlternativAng.TabIndex = 2
        lbl_grdBeihAlternativAng.Text = "Ehepartner"
        '
        'grdBeihAlternativAng
        '
        Me.grdBeihAlternativAng.AllowUserToAddRows = False
        Me.grdBeihAlternativAng.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14})
        Me.grdBeihAlternativAng.Location = New System.Drawing.Point(0, 160)
        Me.grdBeihAlternativAng.Name = "grdBeihAlternativAng"
        Me.grdBeihAlternativAng.Size = New System.Drawing.Size(300, 120)
        Me.grdBeihAlternativAng.TabIndex = 3
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(6, 403)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(79, 23)
        Me.Button11.TabIndex = 6
        Me.Button11.Text = "Speichern"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(91, 403)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(79, 23)
        Me.Button10.TabIndex = 7
        Me.Button10.Text = "Abbrechen"
        '
        'tabPrognose
        '
        Me.tabPrognose.Controls.Add(Me.pnlPrognose)
        Me.tabPrognose.Location = New System.Drawing.Point(4, 22)
        Me.tabPrognose.Name = "tabPrognose"
        Me.tabPrognose.Size = New System.Drawing.Size(1150, 480)
        Me.tabPrognose.Text = "Prognose"
        '
        'pnlPrognose
        '
        Me.pnlPrognose.Controls.Add(Me.lblProgBesTab)
        Me.pnlPrognose.Controls.Add(Me.dgrPrognose)
        Me.pnlPrognose.Controls.Add(lbl_txtHinweisPrognose)
        Me.pnlPrognose.Controls.Add(Me.txtHinweisPrognose)
        Me.pnlPrognose.Controls.Add(Me.Button9)
        Me.pnlPrognose.Controls.Add(Me.Button8)
        Me.pnlPrognose.Location = New System.Drawing.Point(6, 6)
        Me.pnlPrognose.Name = "pnlPrognose"
        Me.pnlPrognose.Size = New System.Drawing.Size(832, 350)
        Me.pnlPrognose.TabIndex = 0
        '
        'lblProgBesTab
        '
        Me.lblProgBesTab.Location = New System.Drawing.Point(6, 6)
        Me.lblProgBesTab.Name = "lblProgBesTab"
        Me.lblProgBesTab.Size = New System.Drawing.Size(400, 17)
        Me.lblProgBesTab.TabIndex = 0
        Me.lblProgBesTab.Text = ""
        '
        'dgrPrognose
        '
        Me.dgrPrognose.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cPrognoseId, Me.cProgGueltig, Me.cProgAbBerStichtag, Me.cProgProzent, Me.cProgArt, Me.cProgAktive, Me.cProgLe, Me.cProgBeihilfe, Me.cProgVersorgungsart})
        Me.dgrPrognose.Location = New System.Drawing.Point(6, 29)
        Me.dgrPrognose.Name = "dgrPrognose"
        Me.dgrPrognose.Size = New System.Drawing.Size(820, 260)
        Me.dgrPrognose.TabIndex = 1
        '
        'lbl_txtHinweisPrognose
        '
        lbl_txtHinweisPrognose.AutoSize = True
        lbl_txtHinweisPrognose.Location = New System.Drawing.Point(6, 298)
        lbl_txtHinweisPrognose.Name = "lbl_txtHinweisPrognose"
        lbl_txtHinweisPrognose.Size = New System.Drawing.Size(46, 13)
        lbl_txtHinweisPrognose.TabIndex = 2
        lbl_txtHinweisPrognose.Text = "Hinweis"
        '
        'txtHinweisPrognose
        '
        Me.txtHinweisPrognose.Location = New System.Drawing.Point(58, 295)
        Me.txtHinweisPrognose.Name = "txtHinweisPrognose"
        Me.txtHinweisPrognose.Size = New System.Drawing.Size(600, 20)
        Me.txtHinweisPrognose.TabIndex = 3
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(6, 321)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(79, 23)
        Me.Button9.TabIndex = 4
        Me.Button9.Text = "Speichern"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(91, 321)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(79, 23)
        Me.Button8.TabIndex = 5
        Me.Button8.Text = "Abbrechen"
        '
        'tabRTMod
        '
        Me.tabRTMod.Controls.Add(Me.pnlRT)
        Me.tabRTMod.Location = New System.Drawing.Point(4, 22)
        Me.tabRTMod.Name = "tabRTMod"
        Me.tabRTMod.Size = New System.Drawing.Size(1150, 480)
        Me.tabRTMod.Text = "Richttafel modifizieren"
        '
        'pnlRT
        '
        Me.pnlRT.Controls.Add(lbl_txtRTmodqxaa)
        Me.pnlRT.Controls.Add(Me.txtRTmodqxaa)
        Me.pnlRT.Controls.Add(lbl_txtRTmodix)
        Me.pnlRT.Controls.Add(Me.txtRTmodix)
        Me.pnlRT.Controls.Add(lbl_txtRTmodqxi)
        Me.pnlRT.Controls.Add(Me.txtRTmodqxi)
        Me.pnlRT.Controls.Add(lbl_txtRtModqxr)
        Me.pnlRT.Controls.Add(Me.txtRtModqxr)
        Me.pnlRT.Controls.Add(lbl_txtRtModqxw)
        Me.pnlRT.Controls.Add(Me.txtRtModqxw)
        Me.pnlRT.Controls.Add(lbl_txtRtModhx)
        Me.pnlRT.Controls.Add(Me.txtRtModhx)
        Me.pnlRT.Controls.Add(lbl_txtRTmodsx)
        Me.pnlRT.Controls.Add(Me.txtRTmodsx)
        Me.pnlRT.Controls.Add(lbl_txtRtModyx)
        Me.pnlRT.Controls.Add(Me.txtRtModyx)
        Me.pnlRT.Controls.Add(lbl_txtRTAltersverschiebung)
        Me.pnlRT.Controls.Add(Me.txtRTAltersverschiebung)
        Me.pnlRT.Controls.Add(lbl_txtModRtProjektionEnde)
        Me.pnlRT.Controls.Add(Me.txtModRtProjektionEnde)
        Me.pnlRT.Controls.Add(lbl_txtRTmodTrendJahre)
        Me.pnlRT.Controls.Add(Me.txtRTmodTrendJahre)
        Me.pnlRT.Controls.Add(Me.cmdSaveModRT)
        Me.pnlRT.Controls.Add(Me.cmdRTmodAbbruch)
        Me.pnlRT.Controls.Add(Me.cmdRTModStandardWerte)
        Me.pnlRT.Location = New System.Drawing.Point(6, 6)
        Me.pnlRT.Name = "pnlRT"
        Me.pnlRT.Size = New System.Drawing.Size(508, 195)
        Me.pnlRT.TabIndex = 0
        Me.pnlRT.Tag = "Panel"
        '
        'lbl_txtRTmodqxaa
        '
        lbl_txtRTmodqxaa.AutoSize = True
        lbl_txtRTmodqxaa.Location = New System.Drawing.Point(10, 13)
        lbl_txtRTmodqxaa.Name = "lbl_txtRTmodqxaa"
        lbl_txtRTmodqxaa.Size = New System.Drawing.Size(150, 13)
        lbl_txtRTmodqxaa.TabIndex = 0
        lbl_txtRTmodqxaa.Text = "Faktor qx Aktive (qxaa)"
        '
        'txtRTmodqxaa
        '
        Me.txtRTmodqxaa.Location = New System.Drawing.Point(172, 10)
        Me.txtRTmodqxaa.Name = "txtRTmodqxaa"
        Me.txtRTmodqxaa.Size = New System.Drawing.Size(60, 20)
        Me.txtRTmodqxaa.TabIndex = 1
        '
        'lbl_txtRTmodix
        '
        lbl_txtRTmodix.AutoSize = True
        lbl_txtRTmodix.Location = New System.Drawing.Point(244, 13)
        lbl_txtRTmodix.Name = "lbl_txtRTmodix"
        lbl_txtRTmodix.Size = New System.Drawing.Size(176, 13)
        lbl_txtRTmodix.TabIndex = 2
        lbl_txtRTmodix.Text = "Faktor Invalidisierung (ix)"
        '
        'txtRTmodix
        '
        Me.txtRTmodix.Location = New System.Drawing.Point(432, 10)
        Me.txtRTmodix.Name = "txtRTmodix"
        Me.txtRTmodix.Size = New System.Drawing.Size(60, 20)
        Me.txtRTmodix.TabIndex = 3
        '
        'lbl_txtRTmodqxi
        '
        lbl_txtRTmodqxi.AutoSize = True
        lbl_txtRTmodqxi.Location = New System.Drawing.Point(10, 39)
        lbl_txtRTmodqxi.Name = "lbl_txtRTmodqxi"
        lbl_txtRTmodqxi.Size = New System.Drawing.Size(156, 13)
        lbl_txtRTmodqxi.TabIndex = 4
        lbl_txtRTmodqxi.Text = "Faktor qx Invalide (qxi)"
        '
        'txtRTmodqxi
        '
        Me.txtRTmodqxi.Location = New System.Drawing.Point(172, 36)
        Me.txtRTmodqxi.Name = "txtRTmodqxi"
        Me.txtRTmodqxi.Size = New System.Drawing.Size(60, 20)
        Me.txtRTmodqxi.TabIndex = 5
        '
        'lbl_txtRtModqxr
        '
        lbl_txtRtModqxr.AutoSize = True
        lbl_txtRtModqxr.Location = New System.Drawing.Point(244, 39)
        lbl_txtRtModqxr.Name = "lbl_txtRtModqxr"
        lbl_txtRtModqxr.Size = New System.Drawing.Size(150, 13)
        lbl_txtRtModqxr.TabIndex = 6
        lbl_txtRtModqxr.Text = "Faktor qx Rentner (qxr)"
        '
        'txtRtModqxr
        '
        Me.txtRtModqxr.Location = New System.Drawing.Point(432, 36)
        Me.txtRtModqxr.Name = "txtRtModqxr"
        Me.txtRtModqxr.Size = New System.Drawing.Size(60, 20)
        Me.txtRtModqxr.TabIndex = 7
        '
        'lbl_txtRtModqxw
        '
        lbl_txtRtModqxw.AutoSize = True
        lbl_txtRtModqxw.Location = New System.Drawing.Point(10, 65)
        lbl_txtRtModqxw.Name = "lbl_txtRtModqxw"
        lbl_txtRtModqxw.Size = New System.Drawing.Size(143, 13)
        lbl_txtRtModqxw.TabIndex = 8
        lbl_txtRtModqxw.Text = "Faktor qx Witwen (qxw)"
        '
        'txtRtModqxw
        '
        Me.txtRtModqxw.Location = New System.Drawing.Point(172, 62)
        Me.txtRtModqxw.Name = "txtRtModqxw"
        Me.txtRtModqxw.Size = New System.Drawing.Size(60, 20)
        Me.txtRtModqxw.TabIndex = 9
        '
        'lbl_txtRtModhx
        '
        lbl_txtRtModhx.AutoSize = True
        lbl_txtRtModhx.Location = New System.Drawing.Point(244, 65)
        lbl_txtRtModhx.Name = "lbl_txtRtModhx"
        lbl_txtRtModhx.Size = New System.Drawing.Size(156, 13)
        lbl_txtRtModhx.TabIndex = 10
        lbl_txtRtModhx.Text = "Faktor Verheiratung (hx)"
        '
        'txtRtModhx
        '
        Me.txtRtModhx.Location = New System.Drawing.Point(432, 62)
        Me.txtRtModhx.Name = "txtRtModhx"
        Me.txtRtModhx.Size = New System.Drawing.Size(60, 20)
        Me.txtRtModhx.TabIndex = 11
        '
        'lbl_txtRTmodsx
        '
        lbl_txtRTmodsx.AutoSize = True
        lbl_txtRTmodsx.Location = New System.Drawing.Point(10, 91)
        lbl_txtRTmodsx.Name = "lbl_txtRTmodsx"
        lbl_txtRTmodsx.Size = New System.Drawing.Size(59, 13)
        lbl_txtRTmodsx.TabIndex = 12
        lbl_txtRTmodsx.Text = "Faktor sx"
        '
        'txtRTmodsx
        '
        Me.txtRTmodsx.Location = New System.Drawing.Point(172, 88)
        Me.txtRTmodsx.Name = "txtRTmodsx"
        Me.txtRTmodsx.Size = New System.Drawing.Size(60, 20)
        Me.txtRTmodsx.TabIndex = 13
        '
        'lbl_txtRtModyx
        '
        lbl_txtRtModyx.AutoSize = True
        lbl_txtRtModyx.Location = New System.Drawing.Point(244, 91)
        lbl_txtRtModyx.Name = "lbl_txtRtModyx"
        lbl_txtRtModyx.Size = New System.Drawing.Size(182, 13)
        lbl_txtRtModyx.TabIndex = 14
        lbl_txtRtModyx.Text = "Summand Altersdifferenz (yx)"
        '
        'txtRtModyx
        '
        Me.txtRtModyx.Location = New System.Drawing.Point(432, 88)
        Me.txtRtModyx.Name = "txtRtModyx"
        Me.txtRtModyx.Size = New System.Drawing.Size(60, 20)
        Me.txtRtModyx.TabIndex = 15
        '
        'lbl_txtRTAltersverschiebung
        '
        lbl_txtRTAltersverschiebung.AutoSize = True
        lbl_txtRTAltersverschiebung.Location = New System.Drawing.Point(10, 117)
        lbl_txtRTAltersverschiebung.Name = "lbl_txtRTAltersverschiebung"
        lbl_txtRTAltersverschiebung.Size = New System.Drawing.Size(117, 13)
        lbl_txtRTAltersverschiebung.TabIndex = 16
        lbl_txtRTAltersverschiebung.Text = "Altersverschiebung"
        '
        'txtRTAltersverschiebung
        '
        Me.txtRTAltersverschiebung.Location = New System.Drawing.Point(172, 114)
        Me.txtRTAltersverschiebung.Name = "txtRTAltersverschiebung"
        Me.txtRTAltersverschiebung.Size = New System.Drawing.Size(60, 20)
        Me.txtRTAltersverschiebung.TabIndex = 17
        '
        'lbl_txtModRtProjektionEnde
        '
        lbl_txtModRtProjektionEnde.AutoSize = True
        lbl_txtModRtProjektionEnde.Location = New System.Drawing.Point(244, 117)
        lbl_txtModRtProjektionEnde.Name = "lbl_txtModRtProjektionEnde"
        lbl_txtModRtProjektionEnde.Size = New System.Drawing.Size(98, 13)
        lbl_txtModRtProjektionEnde.TabIndex = 18
        lbl_txtModRtProjektionEnde.Text = "Projektionsende"
        '
        'txtModRtProjektionEnde
        '
        Me.txtModRtProjektionEnde.Location = New System.Drawing.Point(432, 114)
        Me.txtModRtProjektionEnde.Name = "txtModRtProjektionEnde"
        Me.txtModRtProjektionEnde.Size = New System.Drawing.Size(60, 20)
        Me.txtModRtProjektionEnde.TabIndex = 19
        '
        'lbl_txtRTmodTrendJahre
        '
        lbl_txtRTmodTrendJahre.AutoSize = True
        lbl_txtRTmodTrendJahre.Location = New System.Drawing.Point(10, 143)
        lbl_txtRTmodTrendJahre.Name = "lbl_txtRTmodTrendJahre"
        lbl_txtRTmodTrendJahre.Size = New System.Drawing.Size(65, 13)
        lbl_txtRTmodTrendJahre.TabIndex = 20
        lbl_txtRTmodTrendJahre.Text = "Trendjahre"
        '
        'txtRTmodTrendJahre
        '
        Me.txtRTmodTrendJahre.Location = New System.Drawing.Point(172, 140)
        Me.txtRTmodTrendJahre.Name = "txtRTmodTrendJahre"
        Me.txtRTmodTrendJahre.Size = New System.Drawing.Size(60, 20)
        Me.txtRTmodTrendJahre.TabIndex = 21
        '
        'cmdSaveModRT
        '
        Me.cmdSaveModRT.Location = New System.Drawing.Point(10, 166)
        Me.cmdSaveModRT.Name = "cmdSaveModRT"
        Me.cmdSaveModRT.Size = New System.Drawing.Size(79, 23)
        Me.cmdSaveModRT.TabIndex = 22
        Me.cmdSaveModRT.Text = "Speichern"
        '
        'cmdRTmodAbbruch
        '
        Me.cmdRTmodAbbruch.Location = New System.Drawing.Point(95, 166)
        Me.cmdRTmodAbbruch.Name = "cmdRTmodAbbruch"
        Me.cmdRTmodAbbruch.Size = New System.Drawing.Size(79, 23)
        Me.cmdRTmodAbbruch.TabIndex = 23
        Me.cmdRTmodAbbruch.Text = "Abbrechen"
        '
        'cmdRTModStandardWerte
        '
        Me.cmdRTModStandardWerte.Location = New System.Drawing.Point(180, 166)
        Me.cmdRTModStandardWerte.Name = "cmdRTModStandardWerte"
        Me.cmdRTModStandardWerte.Size = New System.Drawing.Size(105, 23)
        Me.cmdRTModStandardWerte.TabIndex = 24
        Me.cmdRTModStandardWerte.Text = "Standardwerte"
        '
        'tabPerson
        '
        Me.tabPerson.Controls.Add(Me.grpPersonenDaten)
        Me.tabPerson.Controls.Add(Me.grpVersorgungsart)
        Me.tabPerson.Controls.Add(Me.grpDienstverhältnis)
        Me.tabPerson.Controls.Add(Me.flwPnl)
        Me.tabPerson.Controls.Add(Me.splData)
        Me.tabPerson.Location = New System.Drawing.Point(4, 22)
        Me.tabPerson.Name = "tabPerson"
        Me.tabPerson.Size = New System.Drawing.Size(1150, 480)
        Me.tabPerson.Text = "Person"
        '
        'grpPersonenDaten
        '
        Me.grpPersonenDaten.Controls.Add(lbl_txtPersonNummer)
        Me.grpPersonenDaten.Controls.Add(Me.txtPersonNummer)
        Me.grpPersonenDaten.Controls.Add(lbl_txtPersonName)
        Me.grpPersonenDaten.Controls.Add(Me.txtPersonName)
        Me.grpPersonenDaten.Controls.Add(lbl_lblAendDatum)
        Me.grpPersonenDaten.Controls.Add(Me.lblAendDatum)
        Me.grpPersonenDaten.Controls.Add(lbl_txtGebDat)
        Me.grpPersonenDaten.Controls.Add(Me.txtGebDat)
        Me.grpPersonenDaten.Controls.Add(Me.lblGeschlecht)
        Me.grpPersonenDaten.Controls.Add(Me.cmbGeschlecht)
        Me.grpPersonenDaten.Controls.Add(Me.lblDebug)
        Me.grpPersonenDaten.Controls.Add(Me.lblPersonZusatz1)
        Me.grpPersonenDaten.Controls.Add(Me.txtPersonZusatzInfo1)
        Me.grpPersonenDaten.Controls.Add(Me.lblPersonZusatz2)
        Me.grpPersonenDaten.Controls.Add(Me.txtPersonZusatzInfo2)
        Me.grpPersonenDaten.Controls.Add(Me.lblPersonEditMeldung)
        Me.grpPersonenDaten.Location = New System.Drawing.Point(6, 6)
        Me.grpPersonenDaten.Name = "grpPersonenDaten"
        Me.grpPersonenDaten.Size = New System.Drawing.Size(810, 99)
        Me.grpPersonenDaten.TabIndex = 0
        Me.grpPersonenDaten.Text = "Personendaten"
        '
        'lbl_txtPersonNummer
        '
        lbl_txtPersonNummer.AutoSize = True
        lbl_txtPersonNummer.Location = New System.Drawing.Point(8, 23)
        lbl_txtPersonNummer.Name = "lbl_txtPersonNummer"
        lbl_txtPersonNummer.Size = New System.Drawing.Size(91, 13)
        lbl_txtPersonNummer.TabIndex = 0
        lbl_txtPersonNummer.Text = "Personalnummer"
        '
        'txtPersonNummer
        '
        Me.txtPersonNummer.Location = New System.Drawing.Point(131, 20)
        Me.txtPersonNummer.Name = "txtPersonNummer"
        Me.txtPersonNummer.Size = New System.Drawing.Size(90, 20)
        Me.txtPersonNummer.TabIndex = 1
        '
        'lbl_txtPersonName
        '
        lbl_txtPersonName.AutoSize = True
        lbl_txtPersonName.Location = New System.Drawing.Point(233, 23)
        lbl_txtPersonName.Name = "lbl_txtPersonName"
        lbl_txtPersonName.Size = New System.Drawing.Size(26, 13)
        lbl_txtPersonName.TabIndex = 2
        lbl_txtPersonName.Text = "Name"
        '
        'txtPersonName
        '
        Me.txtPersonName.Location = New System.Drawing.Point(356, 20)
        Me.txtPersonName.Name = "txtPersonName"
        Me.txtPersonName.Size = New System.Drawing.Size(230, 20)
        Me.txtPersonName.TabIndex = 3
        '
        'lbl_lblAendDatum
        '
        lbl_lblAendDatum.AutoSize = True
        lbl_lblAendDatum.Location = New System.Drawing.Point(598, 23)
        lbl_lblAendDatum.Name = "lbl_lblAendDatum"
        lbl_lblAendDatum.Size = New System.Drawing.Size(72, 13)
        lbl_lblAendDatum.TabIndex = 4
        lbl_lblAendDatum.Text = "Geändert am"
        '
        'lblAendDatum
        '
        Me.lblAendDatum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAendDatum.Location = New System.Drawing.Point(676, 20)
        Me.lblAendDatum.Name = "lblAendDatum"
        Me.lblAendDatum.Size = New System.Drawing.Size(120, 20)
        Me.lblAendDatum.TabIndex = 5
        Me.lblAendDatum.Text = ""
        '
        'lbl_txtGebDat
        '
        lbl_txtGebDat.AutoSize = True
        lbl_txtGebDat.Location = New System.Drawing.Point(8, 49)
        lbl_txtGebDat.Name = "lbl_txtGebDat"
        lbl_txtGebDat.Size = New System.Drawing.Size(78, 13)
        lbl_txtGebDat.TabIndex = 6
        lbl_txtGebDat.Text = "Geburtsdatum"
        '
        'txtGebDat
        '
        Me.txtGebDat.Location = New System.Drawing.Point(131, 46)
        Me.txtGebDat.Name = "txtGebDat"
        Me.txtGebDat.Size = New System.Drawing.Size(80, 20)
        Me.txtGebDat.TabIndex = 7
        '
        'lblGeschlecht
        '
        Me.lblGeschlecht.AutoSize = True
        Me.lblGeschlecht.Location = New System.Drawing.Point(233, 49)
        Me.lblGeschlecht.Name = "lblGeschlecht"
        Me.lblGeschlecht.Size = New System.Drawing.Size(65, 13)
        Me.lblGeschlecht.TabIndex = 8
        Me.lblGeschlecht.Text = "Geschlecht"
        '
        'cmbGeschlecht
        '
        Me.cmbGeschlecht.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGeschlecht.Location = New System.Drawing.Point(356, 46)
        Me.cmbGeschlecht.Name = "cmbGeschlecht"
        Me.cmbGeschlecht.Size = New System.Drawing.Size(90, 21)
        Me.cmbGeschlecht.TabIndex = 9
        '
        'lblDebug
        '
        Me.lblDebug.ForeColor = System.Drawing.Color.Red
        Me.lblDebug.Location = New System.Drawing.Point(598, 46)
        Me.lblDebug.Name = "lblDebug"
        Me.lblDebug.Size = New System.Drawing.Size(160, 17)
        Me.lblDebug.TabIndex = 10
        Me.lblDebug.Text = ""
        Me.lblDebug.Visible = False
        '
        'lblPersonZusatz1
        '
        Me.lblPersonZusatz1.AutoSize = True
        Me.lblPersonZusatz1.Location = New System.Drawing.Point(8, 76)
        Me.lblPersonZusatz1.Name = "lblPersonZusatz1"
        Me.lblPersonZusatz1.Size = New System.Drawing.Size(117, 13)
        Me.lblPersonZusatz1.TabIndex = 11
        Me.lblPersonZusatz1.Text = "Zusatzinformation1"
        '
        'txtPersonZusatzInfo1
        '
        Me.txtPersonZusatzInfo1.Location = New System.Drawing.Point(131, 73)
        Me.txtPersonZusatzInfo1.Name = "txtPersonZusatzInfo1"
        Me.txtPersonZusatzInfo1.Size = New System.Drawing.Size(90, 20)
        Me.txtPersonZusatzInfo1.TabIndex = 12
        '
        'lblPersonZusatz2
        '
        Me.lblPersonZusatz2.AutoSize = True
        Me.lblPersonZusatz2.Location = New System.Drawing.Point(233, 76)
        Me.lblPersonZusatz2.Name = "lblPersonZusatz2"
        Me.lblPersonZusatz2.Size = New System.Drawing.Size(117, 13)
        Me.lblPersonZusatz2.TabIndex = 13
        Me.lblPersonZusatz2.Text = "Zusatzinformation2"
        '
        'txtPersonZusatzInfo2
        '
        Me.txtPersonZusatzInfo2.Location = New System.Drawing.Point(356, 73)
        Me.txtPersonZusatzInfo2.Name = "txtPersonZusatzInfo2"
        Me.txtPersonZusatzInfo2.Size = New System.Drawing.Size(230, 20)
        Me.txtPersonZusatzInfo2.TabIndex = 14
        '
        'lblPersonEditMeldung
        '
        Me.lblPersonEditMeldung.ForeColor = System.Drawing.Color.Red
        Me.lblPersonEditMeldung.Location = New System.Drawing.Point(598, 73)
        Me.lblPersonEditMeldung.Name = "lblPersonEditMeldung"
        Me.lblPersonEditMeldung.Size = New System.Drawing.Size(200, 17)
        Me.lblPersonEditMeldung.TabIndex = 15
        Me.lblPersonEditMeldung.Text = ""
        '
        'grpVersorgungsart
        '
        Me.grpVersorgungsart.Controls.Add(lbl_cmbVersorgungsart)
        Me.grpVersorgungsart.Controls.Add(Me.cmbVersorgungsart)
        Me.grpVersorgungsart.Controls.Add(lbl_cmbPersonenGruppe)
        Me.grpVersorgungsart.Controls.Add(Me.cmbPersonenGruppe)
        Me.grpVersorgungsart.Controls.Add(Me.chkAbgangAusBv)
        Me.grpVersorgungsart.Controls.Add(Me.chkisAltersgeld)
        Me.grpVersorgungsart.Controls.Add(Me.pnlBAZ)
        Me.grpVersorgungsart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpVersorgungsart.Location = New System.Drawing.Point(822, 6)
        Me.grpVersorgungsart.Name = "grpVersorgungsart"
        Me.grpVersorgungsart.Size = New System.Drawing.Size(324, 105)
        Me.grpVersorgungsart.TabIndex = 1
        Me.grpVersorgungsart.Text = "Versorgungsart"
        '
        'lbl_cmbVersorgungsart
        '
        lbl_cmbVersorgungsart.AutoSize = True
        lbl_cmbVersorgungsart.Location = New System.Drawing.Point(8, 23)
        lbl_cmbVersorgungsart.Name = "lbl_cmbVersorgungsart"
        lbl_cmbVersorgungsart.Size = New System.Drawing.Size(91, 13)
        lbl_cmbVersorgungsart.TabIndex = 0
        lbl_cmbVersorgungsart.Text = "Versorgungsart"
        '
        'cmbVersorgungsart
        '
        Me.cmbVersorgungsart.Location = New System.Drawing.Point(105, 20)
        Me.cmbVersorgungsart.Name = "cmbVersorgungsart"
        Me.cmbVersorgungsart.Size = New System.Drawing.Size(160, 21)
        Me.cmbVersorgungsart.TabIndex = 1
        '
        'lbl_cmbPersonenGruppe
        '
        lbl_cmbPersonenGruppe.AutoSize = True
        lbl_cmbPersonenGruppe.Location = New System.Drawing.Point(8, 50)
        lbl_cmbPersonenGruppe.Name = "lbl_cmbPersonenGruppe"
        lbl_cmbPersonenGruppe.Size = New System.Drawing.Size(91, 13)
        lbl_cmbPersonenGruppe.TabIndex = 2
        lbl_cmbPersonenGruppe.Text = "Personengruppe"
        '
        'cmbPersonenGruppe
        '
        Me.cmbPersonenGruppe.Location = New System.Drawing.Point(105, 47)
        Me.cmbPersonenGruppe.Name = "cmbPersonenGruppe"
        Me.cmbPersonenGruppe.Size = New System.Drawing.Size(160, 21)
        Me.cmbPersonenGruppe.TabIndex = 3
        '
        'chkAbgangAusBv
        '
        Me.chkAbgangAusBv.AutoSize = True
        Me.chkAbgangAusBv.Location = New System.Drawing.Point(8, 74)
        Me.chkAbgangAusBv.Name = "chkAbgangAusBv"
        Me.chkAbgangAusBv.Size = New System.Drawing.Size(204, 17)
        Me.chkAbgangAusBv.TabIndex = 4
        Me.chkAbgangAusBv.Text = "Abgang aus Beamtenverhältnis"
        '
        'chkisAltersgeld
        '
        Me.chkisAltersgeld.AutoSize = True
        Me.chkisAltersgeld.Location = New System.Drawing.Point(218, 74)
        Me.chkisAltersgeld.Name = "chkisAltersgeld"
        Me.chkisAltersgeld.Size = New System.Drawing.Size(87, 17)
        Me.chkisAltersgeld.TabIndex = 5
        Me.chkisAltersgeld.Text = "Altersgeld"
        '
        'pnlBAZ
        '
        Me.pnlBAZ.Controls.Add(Me.chkIsBeamterAufZeit)
        Me.pnlBAZ.Controls.Add(Me.lblBAZWahl)
        Me.pnlBAZ.Controls.Add(Me.txtBAZWahl)
        Me.pnlBAZ.Location = New System.Drawing.Point(8, 74)
        Me.pnlBAZ.Name = "pnlBAZ"
        Me.pnlBAZ.Size = New System.Drawing.Size(277, 26)
        Me.pnlBAZ.TabIndex = 6
        Me.pnlBAZ.Visible = False
        '
        'chkIsBeamterAufZeit
        '
        Me.chkIsBeamterAufZeit.AutoSize = True
        Me.chkIsBeamterAufZeit.Location = New System.Drawing.Point(0, 0)
        Me.chkIsBeamterAufZeit.Name = "chkIsBeamterAufZeit"
        Me.chkIsBeamterAufZeit.Size = New System.Drawing.Size(126, 17)
        Me.chkIsBeamterAufZeit.TabIndex = 0
        Me.chkIsBeamterAufZeit.Text = "Beamter auf Zeit"
        '
        'lblBAZWahl
        '
        Me.lblBAZWahl.AutoSize = True
        Me.lblBAZWahl.Location = New System.Drawing.Point(132, 3)
        Me.lblBAZWahl.Name = "lblBAZWahl"
        Me.lblBAZWahl.Size = New System.Drawing.Size(59, 13)
        Me.lblBAZWahl.TabIndex = 1
        Me.lblBAZWahl.Text = "Wahldatum"
        '
        'txtBAZWahl
        '
        Me.txtBAZWahl.Location = New System.Drawing.Point(197, 0)
        Me.txtBAZWahl.Name = "txtBAZWahl"
        Me.txtBAZWahl.Size = New System.Drawing.Size(80, 20)
        Me.txtBAZWahl.TabIndex = 2
        '
        'grpDienstverhältnis
        '
        Me.grpDienstverhältnis.Controls.Add(Me.lblDatumErstZugang)
        Me.grpDienstverhältnis.Controls.Add(Me.txtDatumErstZugang)
        Me.grpDienstverhältnis.Controls.Add(Me.lblDatumZusage)
        Me.grpDienstverhältnis.Controls.Add(Me.txtDatumZusage)
        Me.grpDienstverhältnis.Controls.Add(Me.lblDatumAnrBeg)
        Me.grpDienstverhältnis.Controls.Add(Me.txtDatumAnrBeg)
        Me.grpDienstverhältnis.Controls.Add(Me.lblDatumAbgang)
        Me.grpDienstverhältnis.Controls.Add(Me.txtDatumAbgang)
        Me.grpDienstverhältnis.Controls.Add(Me.lblJubiAb)
        Me.grpDienstverhältnis.Controls.Add(Me.txtJubiStart)
        Me.grpDienstverhältnis.Controls.Add(Me.txtEndeAmtszeit)
        Me.grpDienstverhältnis.Controls.Add(Me.lblEndeAmtszeit)
        Me.grpDienstverhältnis.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDienstverhältnis.Location = New System.Drawing.Point(6, 117)
        Me.grpDienstverhältnis.Name = "grpDienstverhältnis"
        Me.grpDienstverhältnis.Size = New System.Drawing.Size(1140, 46)
        Me.grpDienstverhältnis.TabIndex = 2
        Me.grpDienstverhältnis.Text = "Dienstverhältnis"
        '
        'lblDatumErstZugang
        '
        Me.lblDatumErstZugang.AutoSize = True
        Me.lblDatumErstZugang.Location = New System.Drawing.Point(8, 23)
        Me.lblDatumErstZugang.Name = "lblDatumErstZugang"
        Me.lblDatumErstZugang.Size = New System.Drawing.Size(91, 13)
        Me.lblDatumErstZugang.TabIndex = 0
        Me.lblDatumErstZugang.Text = "Eintrittsdatum"
        '
        'txtDatumErstZugang
        '
        Me.txtDatumErstZugang.Location = New System.Drawing.Point(105, 20)
        Me.txtDatumErstZugang.Name = "txtDatumErstZugang"
        Me.txtDatumErstZugang.Size = New System.Drawing.Size(75, 20)
        Me.txtDatumErstZugang.TabIndex = 1
        '
        'lblDatumZusage
        '
        Me.lblDatumZusage.AutoSize = True
        Me.lblDatumZusage.Location = New System.Drawing.Point(192, 23)
        Me.lblDatumZusage.Name = "lblDatumZusage"
        Me.lblDatumZusage.Size = New System.Drawing.Size(72, 13)
        Me.lblDatumZusage.TabIndex = 2
        Me.lblDatumZusage.Text = "Zusagedatum"
        '
        'txtDatumZusage
        '
        Me.txtDatumZusage.Location = New System.Drawing.Point(270, 20)
        Me.txtDatumZusage.Name = "txtDatumZusage"
        Me.txtDatumZusage.Size = New System.Drawing.Size(75, 20)
        Me.txtDatumZusage.TabIndex = 3
        '
        'lblDatumAnrBeg
        '
        Me.lblDatumAnrBeg.AutoSize = True
        Me.lblDatumAnrBeg.Location = New System.Drawing.Point(357, 23)
        Me.lblDatumAnrBeg.Name = "lblDatumAnrBeg"
        Me.lblDatumAnrBeg.Size = New System.Drawing.Size(111, 13)
        Me.lblDatumAnrBeg.TabIndex = 4
        Me.lblDatumAnrBeg.Text = "Anrechnungsbeginn"
        '
        'txtDatumAnrBeg
        '
        Me.txtDatumAnrBeg.Location = New System.Drawing.Point(474, 20)
        Me.txtDatumAnrBeg.Name = "txtDatumAnrBeg"
        Me.txtDatumAnrBeg.Size = New System.Drawing.Size(75, 20)
        Me.txtDatumAnrBeg.TabIndex = 5
        '
        'lblDatumAbgang
        '
        Me.lblDatumAbgang.AutoSize = True
        Me.lblDatumAbgang.Location = New System.Drawing.Point(561, 23)
        Me.lblDatumAbgang.Name = "lblDatumAbgang"
        Me.lblDatumAbgang.Size = New System.Drawing.Size(91, 13)
        Me.lblDatumAbgang.TabIndex = 6
        Me.lblDatumAbgang.Text = "Austrittsdatum"
        '
        'txtDatumAbgang
        '
        Me.txtDatumAbgang.Location = New System.Drawing.Point(658, 20)
        Me.txtDatumAbgang.Name = "txtDatumAbgang"
        Me.txtDatumAbgang.Size = New System.Drawing.Size(75, 20)
        Me.txtDatumAbgang.TabIndex = 7
        '
        'lblJubiAb
        '
        Me.lblJubiAb.AutoSize = True
        Me.lblJubiAb.Location = New System.Drawing.Point(745, 23)
        Me.lblJubiAb.Name = "lblJubiAb"
        Me.lblJubiAb.Size = New System.Drawing.Size(72, 13)
        Me.lblJubiAb.TabIndex = 8
        Me.lblJubiAb.Text = "Jubiläum ab"
        '
        'txtJubiStart
        '
        Me.txtJubiStart.Location = New System.Drawing.Point(823, 20)
        Me.txtJubiStart.Name = "txtJubiStart"
        Me.txtJubiStart.Size = New System.Drawing.Size(75, 20)
        Me.txtJubiStart.TabIndex = 9
        '
        'txtEndeAmtszeit
        '
        Me.txtEndeAmtszeit.Location = New System.Drawing.Point(658, 20)
        Me.txtEndeAmtszeit.Name = "txtEndeAmtszeit"
        Me.txtEndeAmtszeit.Size = New System.Drawing.Size(75, 20)
        Me.txtEndeAmtszeit.TabIndex = 10
        '
        'lblEndeAmtszeit
        '
        Me.lblEndeAmtszeit.AutoSize = True
        Me.lblEndeAmtszeit.Location = New System.Drawing.Point(561, 23)
        Me.lblEndeAmtszeit.Name = "lblEndeAmtszeit"
        Me.lblEndeAmtszeit.Size = New System.Drawing.Size(91, 13)
        Me.lblEndeAmtszeit.TabIndex = 11
        Me.lblEndeAmtszeit.Text = "Ende Amtszeit"
        '
        'flwPnl
        '
        Me.flwPnl.Controls.Add(Me.grpBezuege)
        Me.flwPnl.Controls.Add(Me.grpBezuegeBeamte)
        Me.flwPnl.Controls.Add(Me.grpVersorgungsLeistungen)
        Me.flwPnl.Controls.Add(Me.grpDynVektoren)
        Me.flwPnl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flwPnl.Location = New System.Drawing.Point(6, 169)
        Me.flwPnl.Name = "flwPnl"
        Me.flwPnl.Size = New System.Drawing.Size(1140, 126)
        Me.flwPnl.TabIndex = 3
        Me.flwPnl.WrapContents = False
        '
        'grpBezuege
        '
        Me.grpBezuege.Controls.Add(Me.chkBezRenteAb)
        Me.grpBezuege.Controls.Add(Me.txtBezRenteAb)
        Me.grpBezuege.Controls.Add(Me.lblBezArWert)
        Me.grpBezuege.Controls.Add(Me.txtBezArWert)
        Me.grpBezuege.Controls.Add(Me.lblBezArWertEUR)
        Me.grpBezuege.Controls.Add(Me.chkBezIrJN)
        Me.grpBezuege.Controls.Add(Me.txtBezIrWert)
        Me.grpBezuege.Controls.Add(Me.lblBezWertEUR)
        Me.grpBezuege.Controls.Add(Me.chkBezHrJN)
        Me.grpBezuege.Controls.Add(Me.txtBezHrWert)
        Me.grpBezuege.Controls.Add(Me.cmbBezHrWertArt)
        Me.grpBezuege.Controls.Add(Me.chkBezStgJN)
        Me.grpBezuege.Controls.Add(Me.txtBezStgWert)
        Me.grpBezuege.Controls.Add(Me.cmbBezStgWertArt)
        Me.grpBezuege.Location = New System.Drawing.Point(0, 0)
        Me.grpBezuege.Name = "grpBezuege"
        Me.grpBezuege.Size = New System.Drawing.Size(328, 152)
        Me.grpBezuege.TabIndex = 0
        Me.grpBezuege.Text = "Bezüge"
        '
        'chkBezRenteAb
        '
        Me.chkBezRenteAb.Location = New System.Drawing.Point(8, 20)
        Me.chkBezRenteAb.Name = "chkBezRenteAb"
        Me.chkBezRenteAb.Size = New System.Drawing.Size(180, 17)
        Me.chkBezRenteAb.TabIndex = 0
        Me.chkBezRenteAb.Text = "Rente ab"
        '
        'txtBezRenteAb
        '
        Me.txtBezRenteAb.Location = New System.Drawing.Point(194, 20)
        Me.txtBezRenteAb.Name = "txtBezRenteAb"
        Me.txtBezRenteAb.Size = New System.Drawing.Size(80, 20)
        Me.txtBezRenteAb.TabIndex = 1
        '
        'lblBezArWert
        '
        Me.lblBezArWert.Location = New System.Drawing.Point(8, 46)
        Me.lblBezArWert.Name = "lblBezArWert"
        Me.lblBezArWert.Size = New System.Drawing.Size(180, 17)
        Me.lblBezArWert.TabIndex = 2
        Me.lblBezArWert.Text = "Versorgungsleistung (AR)"
        '
        'txtBezArWert
        '
        Me.txtBezArWert.Location = New System.Drawing.Point(194, 46)
        Me.txtBezArWert.Name = "txtBezArWert"
        Me.txtBezArWert.Size = New System.Drawing.Size(80, 20)
        Me.txtBezArWert.TabIndex = 3
        '
        'lblBezArWertEUR
        '
        Me.lblBezArWertEUR.AutoSize = True
        Me.lblBezArWertEUR.Location = New System.Drawing.Point(280, 46)
        Me.lblBezArWertEUR.Name = "lblBezArWertEUR"
        Me.lblBezArWertEUR.Size = New System.Drawing.Size(23, 13)
        Me.lblBezArWertEUR.TabIndex = 4
        Me.lblBezArWertEUR.Text = "EUR"
        '
        'chkBezIrJN
        '
        Me.chkBezIrJN.Location = New System.Drawing.Point(8, 72)
        Me.chkBezIrJN.Name = "chkBezIrJN"
        Me.chkBezIrJN.Size = New System.Drawing.Size(180, 17)
        Me.chkBezIrJN.TabIndex = 5
        Me.chkBezIrJN.Text = "Invalidenrente (IR)"
        '
        'txtBezIrWert
        '
        Me.txtBezIrWert.Location = New System.Drawing.Point(194, 72)
        Me.txtBezIrWert.Name = "txtBezIrWert"
        Me.txtBezIrWert.Size = New System.Drawing.Size(80, 20)
        Me.txtBezIrWert.TabIndex = 6
        '
        'lblBezWertEUR
        '
        Me.lblBezWertEUR.AutoSize = True
        Me.lblBezWertEUR.Location = New System.Drawing.Point(280, 72)
        Me.lblBezWertEUR.Name = "lblBezWertEUR"
        Me.lblBezWertEUR.Size = New System.Drawing.Size(23, 13)
        Me.lblBezWertEUR.TabIndex = 7
        Me.lblBezWertEUR.Text = "EUR"
        '
        'chkBezHrJN
        '
        Me.chkBezHrJN.Location = New System.Drawing.Point(8, 98)
        Me.chkBezHrJN.Name = "chkBezHrJN"
        Me.chkBezHrJN.Size = New System.Drawing.Size(180, 17)
        Me.chkBezHrJN.TabIndex = 8
        Me.chkBezHrJN.Text = "Hinterbliebenenrente (HR)"
        '
        'txtBezHrWert
        '
        Me.txtBezHrWert.Location = New System.Drawing.Point(194, 98)
        Me.txtBezHrWert.Name = "txtBezHrWert"
        Me.txtBezHrWert.Size = New System.Drawing.Size(80, 20)
        Me.txtBezHrWert.TabIndex = 9
        '
        'cmbBezHrWertArt
        '
        Me.cmbBezHrWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbBezHrWertArt.Location = New System.Drawing.Point(280, 98)
        Me.cmbBezHrWertArt.Name = "cmbBezHrWertArt"
        Me.cmbBezHrWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbBezHrWertArt.TabIndex = 10
        '
        'chkBezStgJN
        '
        Me.chkBezStgJN.Location = New System.Drawing.Point(8, 125)
        Me.chkBezStgJN.Name = "chkBezStgJN"
        Me.chkBezStgJN.Size = New System.Drawing.Size(180, 17)
        Me.chkBezStgJN.TabIndex = 11
        Me.chkBezStgJN.Text = "Sterbegeld (Stg)"
        '
        'txtBezStgWert
        '
        Me.txtBezStgWert.Location = New System.Drawing.Point(194, 125)
        Me.txtBezStgWert.Name = "txtBezStgWert"
        Me.txtBezStgWert.Size = New System.Drawing.Size(80, 20)
        Me.txtBezStgWert.TabIndex = 12
        '
        'cmbBezStgWertArt
        '
        Me.cmbBezStgWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbBezStgWertArt.Location = New System.Drawing.Point(280, 125)
        Me.cmbBezStgWertArt.Name = "cmbBezStgWertArt"
        Me.cmbBezStgWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbBezStgWertArt.TabIndex = 13
        '
        'grpBezuegeBeamte
        '
        Me.grpBezuegeBeamte.Controls.Add(lbl_cmbLaufbahn)
        Me.grpBezuegeBeamte.Controls.Add(Me.cmbLaufbahn)
        Me.grpBezuegeBeamte.Controls.Add(Me.lblBesoldungsGruppe)
        Me.grpBezuegeBeamte.Controls.Add(Me.cmbBesoldungsGruppe)
        Me.grpBezuegeBeamte.Controls.Add(Me.lblFamilienZuschlag)
        Me.grpBezuegeBeamte.Controls.Add(Me.cmbFamilienZuschlag)
        Me.grpBezuegeBeamte.Controls.Add(Me.lblZulage)
        Me.grpBezuegeBeamte.Controls.Add(Me.cmbZulage)
        Me.grpBezuegeBeamte.Controls.Add(Me.lblRechnerisch)
        Me.grpBezuegeBeamte.Controls.Add(Me.txtRechnerisch)
        Me.grpBezuegeBeamte.Controls.Add(Me.optRgfGehaltErrechnen)
        Me.grpBezuegeBeamte.Controls.Add(Me.optRgfGehaltNichtErrechnen)
        Me.grpBezuegeBeamte.Controls.Add(Me.txtRgfGehaltEingabe)
        Me.grpBezuegeBeamte.Controls.Add(Me.lblBesTab)
        Me.grpBezuegeBeamte.Location = New System.Drawing.Point(334, 0)
        Me.grpBezuegeBeamte.Name = "grpBezuegeBeamte"
        Me.grpBezuegeBeamte.Size = New System.Drawing.Size(324, 203)
        Me.grpBezuegeBeamte.TabIndex = 1
        Me.grpBezuegeBeamte.Text = "Bezüge"
        '
        'lbl_cmbLaufbahn
        '
        lbl_cmbLaufbahn.AutoSize = True
        lbl_cmbLaufbahn.Location = New System.Drawing.Point(8, 23)
        lbl_cmbLaufbahn.Name = "lbl_cmbLaufbahn"
        lbl_cmbLaufbahn.Size = New System.Drawing.Size(52, 13)
        lbl_cmbLaufbahn.TabIndex = 0
        lbl_cmbLaufbahn.Text = "Laufbahn"
        '
        'cmbLaufbahn
        '
        Me.cmbLaufbahn.Location = New System.Drawing.Point(170, 20)
        Me.cmbLaufbahn.Name = "cmbLaufbahn"
        Me.cmbLaufbahn.Size = New System.Drawing.Size(150, 21)
        Me.cmbLaufbahn.TabIndex = 1
        '
        'lblBesoldungsGruppe
        '
        Me.lblBesoldungsGruppe.AutoSize = True
        Me.lblBesoldungsGruppe.Location = New System.Drawing.Point(8, 50)
        Me.lblBesoldungsGruppe.Name = "lblBesoldungsGruppe"
        Me.lblBesoldungsGruppe.Size = New System.Drawing.Size(104, 13)
        Me.lblBesoldungsGruppe.TabIndex = 2
        Me.lblBesoldungsGruppe.Text = "Besoldungsgruppe"
        '
        'cmbBesoldungsGruppe
        '
        Me.cmbBesoldungsGruppe.Location = New System.Drawing.Point(170, 47)
        Me.cmbBesoldungsGruppe.Name = "cmbBesoldungsGruppe"
        Me.cmbBesoldungsGruppe.Size = New System.Drawing.Size(150, 21)
        Me.cmbBesoldungsGruppe.TabIndex = 3
        '
        'lblFamilienZuschlag
        '
        Me.lblFamilienZuschlag.AutoSize = True
        Me.lblFamilienZuschlag.Location = New System.Drawing.Point(8, 77)
        Me.lblFamilienZuschlag.Name = "lblFamilienZuschlag"
        Me.lblFamilienZuschlag.Size = New System.Drawing.Size(104, 13)
        Me.lblFamilienZuschlag.TabIndex = 4
        Me.lblFamilienZuschlag.Text = "Familienzuschlag"
        '
        'cmbFamilienZuschlag
        '
        Me.cmbFamilienZuschlag.Location = New System.Drawing.Point(170, 74)
        Me.cmbFamilienZuschlag.Name = "cmbFamilienZuschlag"
        Me.cmbFamilienZuschlag.Size = New System.Drawing.Size(150, 21)
        Me.cmbFamilienZuschlag.TabIndex = 5
        '
        'lblZulage
        '
        Me.lblZulage.AutoSize = True
        Me.lblZulage.Location = New System.Drawing.Point(8, 104)
        Me.lblZulage.Name = "lblZulage"
        Me.lblZulage.Size = New System.Drawing.Size(39, 13)
        Me.lblZulage.TabIndex = 6
        Me.lblZulage.Text = "Zulage"
        '
        'cmbZulage
        '
        Me.cmbZulage.Location = New System.Drawing.Point(170, 101)
        Me.cmbZulage.Name = "cmbZulage"
        Me.cmbZulage.Size = New System.Drawing.Size(150, 21)
        Me.cmbZulage.TabIndex = 7
        '
        'lblRechnerisch
        '
        Me.lblRechnerisch.AutoSize = True
        Me.lblRechnerisch.Location = New System.Drawing.Point(8, 131)
        Me.lblRechnerisch.Name = "lblRechnerisch"
        Me.lblRechnerisch.Size = New System.Drawing.Size(156, 13)
        Me.lblRechnerisch.TabIndex = 8
        Me.lblRechnerisch.Text = "Ruhegehaltfähiges Gehalt"
        '
        'txtRechnerisch
        '
        Me.txtRechnerisch.Location = New System.Drawing.Point(170, 128)
        Me.txtRechnerisch.Name = "txtRechnerisch"
        Me.txtRechnerisch.ReadOnly = True
        Me.txtRechnerisch.Size = New System.Drawing.Size(80, 20)
        Me.txtRechnerisch.TabIndex = 9
        '
        'optRgfGehaltErrechnen
        '
        Me.optRgfGehaltErrechnen.AutoSize = True
        Me.optRgfGehaltErrechnen.Location = New System.Drawing.Point(8, 154)
        Me.optRgfGehaltErrechnen.Name = "optRgfGehaltErrechnen"
        Me.optRgfGehaltErrechnen.Size = New System.Drawing.Size(81, 17)
        Me.optRgfGehaltErrechnen.TabIndex = 10
        Me.optRgfGehaltErrechnen.Text = "errechnen"
        '
        'optRgfGehaltNichtErrechnen
        '
        Me.optRgfGehaltNichtErrechnen.AutoSize = True
        Me.optRgfGehaltNichtErrechnen.Location = New System.Drawing.Point(95, 154)
        Me.optRgfGehaltNichtErrechnen.Name = "optRgfGehaltNichtErrechnen"
        Me.optRgfGehaltNichtErrechnen.Size = New System.Drawing.Size(81, 17)
        Me.optRgfGehaltNichtErrechnen.TabIndex = 11
        Me.optRgfGehaltNichtErrechnen.Text = "eingeben:"
        '
        'txtRgfGehaltEingabe
        '
        Me.txtRgfGehaltEingabe.Location = New System.Drawing.Point(182, 154)
        Me.txtRgfGehaltEingabe.Name = "txtRgfGehaltEingabe"
        Me.txtRgfGehaltEingabe.Size = New System.Drawing.Size(80, 20)
        Me.txtRgfGehaltEingabe.TabIndex = 12
        '
        'lblBesTab
        '
        Me.lblBesTab.Location = New System.Drawing.Point(8, 180)
        Me.lblBesTab.Name = "lblBesTab"
        Me.lblBesTab.Size = New System.Drawing.Size(300, 17)
        Me.lblBesTab.TabIndex = 13
        Me.lblBesTab.Text = ""
        '
        'grpVersorgungsLeistungen
        '
        Me.grpVersorgungsLeistungen.Controls.Add(Me.chkArJN)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtArWert)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.cmbArWertArt)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.btnAltersRente)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.chkNurAktiver)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.chkIrJN)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtIrWert)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.cmbIrWertArt)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.btnInvalidenRente)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.chkIrAbgekuerzt)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.chkHrJN)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtHrWert)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.cmbHrWertArt)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.btnHinterbliebenenRente)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.chkStgJN)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtStgWert)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.cmbStgWertArt)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.btnSterbeGeld)
        Me.grpVersorgungsLeistungen.Location = New System.Drawing.Point(664, 0)
        Me.grpVersorgungsLeistungen.Name = "grpVersorgungsLeistungen"
        Me.grpVersorgungsLeistungen.Size = New System.Drawing.Size(414, 117)
        Me.grpVersorgungsLeistungen.TabIndex = 2
        Me.grpVersorgungsLeistungen.Text = "Versorgungsleistungen"
        '
        'chkArJN
        '
        Me.chkArJN.AutoSize = False
        Me.chkArJN.Location = New System.Drawing.Point(6, 16)
        Me.chkArJN.Name = "chkArJN"
        Me.chkArJN.Size = New System.Drawing.Size(176, 17)
        Me.chkArJN.TabIndex = 0
        Me.chkArJN.Text = "Altersrente (AR)"
        '
        'txtArWert
        '
        Me.txtArWert.Location = New System.Drawing.Point(188, 16)
        Me.txtArWert.Name = "txtArWert"
        Me.txtArWert.Size = New System.Drawing.Size(48, 20)
        Me.txtArWert.TabIndex = 1
        '
        'cmbArWertArt
        '
        Me.cmbArWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbArWertArt.Location = New System.Drawing.Point(242, 16)
        Me.cmbArWertArt.Name = "cmbArWertArt"
        Me.cmbArWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbArWertArt.TabIndex = 2
        '
        'btnAltersRente
        '
        Me.btnAltersRente.Location = New System.Drawing.Point(298, 16)
        Me.btnAltersRente.Name = "btnAltersRente"
        Me.btnAltersRente.Size = New System.Drawing.Size(30, 23)
        Me.btnAltersRente.TabIndex = 3
        Me.btnAltersRente.Text = "..."
        '
        'chkNurAktiver
        '
        Me.chkNurAktiver.AutoSize = False
        Me.chkNurAktiver.Location = New System.Drawing.Point(334, 16)
        Me.chkNurAktiver.Name = "chkNurAktiver"
        Me.chkNurAktiver.Size = New System.Drawing.Size(74, 17)
        Me.chkNurAktiver.TabIndex = 4
        Me.chkNurAktiver.Text = "nur aktiv"
        '
        'chkIrJN
        '
        Me.chkIrJN.AutoSize = False
        Me.chkIrJN.Location = New System.Drawing.Point(6, 41)
        Me.chkIrJN.Name = "chkIrJN"
        Me.chkIrJN.Size = New System.Drawing.Size(176, 17)
        Me.chkIrJN.TabIndex = 5
        Me.chkIrJN.Text = "Invalidenrente (IR)"
        '
        'txtIrWert
        '
        Me.txtIrWert.Location = New System.Drawing.Point(188, 41)
        Me.txtIrWert.Name = "txtIrWert"
        Me.txtIrWert.Size = New System.Drawing.Size(48, 20)
        Me.txtIrWert.TabIndex = 6
        '
        'cmbIrWertArt
        '
        Me.cmbIrWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbIrWertArt.Location = New System.Drawing.Point(242, 41)
        Me.cmbIrWertArt.Name = "cmbIrWertArt"
        Me.cmbIrWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbIrWertArt.TabIndex = 7
        '
        'btnInvalidenRente
        '
        Me.btnInvalidenRente.Location = New System.Drawing.Point(298, 41)
        Me.btnInvalidenRente.Name = "btnInvalidenRente"
        Me.btnInvalidenRente.Size = New System.Drawing.Size(30, 23)
        Me.btnInvalidenRente.TabIndex = 8
        Me.btnInvalidenRente.Text = "..."
        '
        'chkIrAbgekuerzt
        '
        Me.chkIrAbgekuerzt.AutoSize = False
        Me.chkIrAbgekuerzt.Location = New System.Drawing.Point(334, 41)
        Me.chkIrAbgekuerzt.Name = "chkIrAbgekuerzt"
        Me.chkIrAbgekuerzt.Size = New System.Drawing.Size(74, 17)
        Me.chkIrAbgekuerzt.TabIndex = 9
        Me.chkIrAbgekuerzt.Text = "abgekürzt"
        '
        'chkHrJN
        '
        Me.chkHrJN.AutoSize = False
        Me.chkHrJN.Location = New System.Drawing.Point(6, 66)
        Me.chkHrJN.Name = "chkHrJN"
        Me.chkHrJN.Size = New System.Drawing.Size(176, 17)
        Me.chkHrJN.TabIndex = 10
        Me.chkHrJN.Text = "Hinterbliebenenrente (HR)"
        '
        'txtHrWert
        '
        Me.txtHrWert.Location = New System.Drawing.Point(188, 66)
        Me.txtHrWert.Name = "txtHrWert"
        Me.txtHrWert.Size = New System.Drawing.Size(48, 20)
        Me.txtHrWert.TabIndex = 11
        '
        'cmbHrWertArt
        '
        Me.cmbHrWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbHrWertArt.Location = New System.Drawing.Point(242, 66)
        Me.cmbHrWertArt.Name = "cmbHrWertArt"
        Me.cmbHrWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbHrWertArt.TabIndex = 12
        '
        'btnHinterbliebenenRente
        '
        Me.btnHinterbliebenenRente.Location = New System.Drawing.Point(298, 66)
        Me.btnHinterbliebenenRente.Name = "btnHinterbliebenenRente"
        Me.btnHinterbliebenenRente.Size = New System.Drawing.Size(30, 23)
        Me.btnHinterbliebenenRente.TabIndex = 13
        Me.btnHinterbliebenenRente.Text = "..."
        '
        'chkStgJN
        '
        Me.chkStgJN.AutoSize = False
        Me.chkStgJN.Location = New System.Drawing.Point(6, 91)
        Me.chkStgJN.Name = "chkStgJN"
        Me.chkStgJN.Size = New System.Drawing.Size(176, 17)
        Me.chkStgJN.TabIndex = 14
        Me.chkStgJN.Text = "Sterbegeld (Stg)"
        '
        'txtStgWert
        '
        Me.txtStgWert.Location = New System.Drawing.Point(188, 91)
        Me.txtStgWert.Name = "txtStgWert"
        Me.txtStgWert.Size = New System.Drawing.Size(48, 20)
        Me.txtStgWert.TabIndex = 15
        '
        'cmbStgWertArt
        '
        Me.cmbStgWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbStgWertArt.Location = New System.Drawing.Point(242, 91)
        Me.cmbStgWertArt.Name = "cmbStgWertArt"
        Me.cmbStgWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbStgWertArt.TabIndex = 16
        '
        'btnSterbeGeld
        '
        Me.btnSterbeGeld.Location = New System.Drawing.Point(298, 91)
        Me.btnSterbeGeld.Name = "btnSterbeGeld"
        Me.btnSterbeGeld.Size = New System.Drawing.Size(30, 23)
        Me.btnSterbeGeld.TabIndex = 17
        Me.btnSterbeGeld.Text = "..."
        '
        'grpDynVektoren
        '
        Me.grpDynVektoren.Controls.Add(Me.grdVektoren)
        Me.grpDynVektoren.Location = New System.Drawing.Point(1084, 0)
        Me.grpDynVektoren.Name = "grpDynVektoren"
        Me.grpDynVektoren.Size = New System.Drawing.Size(300, 117)
        Me.grpDynVektoren.TabIndex = 3
        Me.grpDynVektoren.Text = "Vektoren"
        '
        'grdVektoren
        '
        Me.grdVektoren.AllowUserToAddRows = False
        Me.grdVektoren.AllowUserToDeleteRows = False
        Me.grdVektoren.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdVektoren.Name = "grdVektoren"
        Me.grdVektoren.ReadOnly = True
        Me.grdVektoren.RowHeadersVisible = False
        Me.grdVektoren.Size = New System.Drawing.Size(500, 150)
        Me.grdVektoren.TabIndex = 0
        '
        'splData
        '
        Me.splData.Panel1.Controls.Add(Me.tbcErweiterungen)
        Me.splData.Panel2.Controls.Add(Me.grpErgebnis)
        Me.splData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splData.Location = New System.Drawing.Point(6, 301)
        Me.splData.Name = "splData"
        Me.splData.Size = New System.Drawing.Size(1140, 220)
        Me.splData.SplitterDistance = 760
        Me.splData.TabIndex = 4
        '
        'tbcErweiterungen
        '
        Me.tbcErweiterungen.Controls.Add(Me.tabTeilwerte)
        Me.tbcErweiterungen.Controls.Add(Me.tabHinweis)
        Me.tbcErweiterungen.Controls.Add(Me.tabTeilzeit)
        Me.tbcErweiterungen.Controls.Add(Me.tabJubilaeum)
        Me.tbcErweiterungen.Controls.Add(Me.tabBeihilfePerson)
        Me.tbcErweiterungen.Controls.Add(Me.tabATZ)
        Me.tbcErweiterungen.Controls.Add(Me.tabVerteilung)
        Me.tbcErweiterungen.Controls.Add(Me.tabVDW)
        Me.tbcErweiterungen.Controls.Add(Me.tabAbweichungen)
        Me.tbcErweiterungen.Controls.Add(Me.tabVW)
        Me.tbcErweiterungen.Controls.Add(Me.tabAbwZusagen)
        Me.tbcErweiterungen.Controls.Add(Me.tabLiquiditaet)
        Me.tbcErweiterungen.Controls.Add(Me.tabDebug)
        Me.tbcErweiterungen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcErweiterungen.Name = "tbcErweiterungen"
        Me.tbcErweiterungen.Size = New System.Drawing.Size(760, 220)
        Me.tbcErweiterungen.TabIndex = 0
        '
        'tabTeilwerte
        '
        Me.tabTeilwerte.Controls.Add(Me.grdErgebnis)
        Me.tabTeilwerte.Location = New System.Drawing.Point(4, 22)
        Me.tabTeilwerte.Name = "tabTeilwerte"
        Me.tabTeilwerte.Size = New System.Drawing.Size(752, 194)
        Me.tabTeilwerte.Text = "Teilwerte"
        '
        'grdErgebnis
        '
        Me.grdErgebnis.AllowUserToAddRows = False
        Me.grdErgebnis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdErgebnis.Name = "grdErgebnis"
        Me.grdErgebnis.ReadOnly = True
        Me.grdErgebnis.Size = New System.Drawing.Size(500, 150)
        Me.grdErgebnis.TabIndex = 0
        '
        'tabHinweis
        '
        Me.tabHinweis.Controls.Add(Me.txtBemerkungen)
        Me.tabHinweis.Location = New System.Drawing.Point(4, 22)
        Me.tabHinweis.Name = "tabHinweis"
        Me.tabHinweis.Size = New System.Drawing.Size(752, 194)
        Me.tabHinweis.Text = "Hinweis"
        '
        'txtBemerkungen
        '
        Me.txtBemerkungen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBemerkungen.Multiline = True
        Me.txtBemerkungen.Name = "txtBemerkungen"
        Me.txtBemerkungen.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBemerkungen.Size = New System.Drawing.Size(100, 20)
        Me.txtBemerkungen.TabIndex = 0
        '
        'tabTeilzeit
        '
        Me.tabTeilzeit.Controls.Add(Me.optKuerzErrechnen)
        Me.tabTeilzeit.Controls.Add(Me.optKuerzNichtErrechnen)
        Me.tabTeilzeit.Controls.Add(Me.txtKuerzfaktor)
        Me.tabTeilzeit.Controls.Add(Me.grdKuerzungsFaktor)
        Me.tabTeilzeit.Location = New System.Drawing.Point(4, 22)
        Me.tabTeilzeit.Name = "tabTeilzeit"
        Me.tabTeilzeit.Size = New System.Drawing.Size(752, 194)
        Me.tabTeilzeit.Text = "Teilzeit"
        '
        'optKuerzErrechnen
        '
        Me.optKuerzErrechnen.AutoSize = True
        Me.optKuerzErrechnen.Location = New System.Drawing.Point(6, 6)
        Me.optKuerzErrechnen.Name = "optKuerzErrechnen"
        Me.optKuerzErrechnen.Size = New System.Drawing.Size(178, 17)
        Me.optKuerzErrechnen.TabIndex = 0
        Me.optKuerzErrechnen.Text = "Kürzungsfaktor errechnen"
        '
        'optKuerzNichtErrechnen
        '
        Me.optKuerzNichtErrechnen.AutoSize = True
        Me.optKuerzNichtErrechnen.Location = New System.Drawing.Point(190, 6)
        Me.optKuerzNichtErrechnen.Name = "optKuerzNichtErrechnen"
        Me.optKuerzNichtErrechnen.Size = New System.Drawing.Size(178, 17)
        Me.optKuerzNichtErrechnen.TabIndex = 1
        Me.optKuerzNichtErrechnen.Text = "Kürzungsfaktor eingeben:"
        '
        'txtKuerzfaktor
        '
        Me.txtKuerzfaktor.Location = New System.Drawing.Point(374, 6)
        Me.txtKuerzfaktor.Name = "txtKuerzfaktor"
        Me.txtKuerzfaktor.Size = New System.Drawing.Size(60, 20)
        Me.txtKuerzfaktor.TabIndex = 2
        '
        'grdKuerzungsFaktor
        '
        Me.grdKuerzungsFaktor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4})
        Me.grdKuerzungsFaktor.Location = New System.Drawing.Point(6, 32)
        Me.grdKuerzungsFaktor.Name = "grdKuerzungsFaktor"
        Me.grdKuerzungsFaktor.Size = New System.Drawing.Size(260, 150)
        Me.grdKuerzungsFaktor.TabIndex = 3
        '
        'tabJubilaeum
        '
        Me.tabJubilaeum.Controls.Add(Me.Panel22)
        Me.tabJubilaeum.Location = New System.Drawing.Point(4, 22)
        Me.tabJubilaeum.Name = "tabJubilaeum"
        Me.tabJubilaeum.Size = New System.Drawing.Size(752, 194)
        Me.tabJubilaeum.Text = "Jubiläum"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.grdJubi)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(454, 222)
        Me.Panel22.TabIndex = 0
        '
        'grdJubi
        '
        Me.grdJubi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cJubiJahr, Me.cUrlaubstage, Me.cJubiBetrag, Me.cJubiZins})
        Me.grdJubi.Location = New System.Drawing.Point(17, 16)
        Me.grdJubi.Name = "grdJubi"
        Me.grdJubi.Size = New System.Drawing.Size(420, 200)
        Me.grdJubi.TabIndex = 0
        '
        'tabBeihilfePerson
        '
        Me.tabBeihilfePerson.Controls.Add(Me.Panel23)
        Me.tabBeihilfePerson.Location = New System.Drawing.Point(4, 22)
        Me.tabBeihilfePerson.Name = "tabBeihilfePerson"
        Me.tabBeihilfePerson.Size = New System.Drawing.Size(752, 194)
        Me.tabBeihilfePerson.Text = "Beihilfe"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.chkBeihilfeVBetrag)
        Me.Panel23.Controls.Add(Me.txtBeihilfeVBetrag)
        Me.Panel23.Controls.Add(Me.chkBeihilfePBetrag)
        Me.Panel23.Controls.Add(Me.txtBeihilfePBetrag)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(318, 58)
        Me.Panel23.TabIndex = 0
        '
        'chkBeihilfeVBetrag
        '
        Me.chkBeihilfeVBetrag.Location = New System.Drawing.Point(6, 6)
        Me.chkBeihilfeVBetrag.Name = "chkBeihilfeVBetrag"
        Me.chkBeihilfeVBetrag.Size = New System.Drawing.Size(220, 17)
        Me.chkBeihilfeVBetrag.TabIndex = 0
        Me.chkBeihilfeVBetrag.Text = "Beihilfe für den Versicherten"
        '
        'txtBeihilfeVBetrag
        '
        Me.txtBeihilfeVBetrag.Location = New System.Drawing.Point(232, 6)
        Me.txtBeihilfeVBetrag.Name = "txtBeihilfeVBetrag"
        Me.txtBeihilfeVBetrag.Size = New System.Drawing.Size(80, 20)
        Me.txtBeihilfeVBetrag.TabIndex = 1
        '
        'chkBeihilfePBetrag
        '
        Me.chkBeihilfePBetrag.Location = New System.Drawing.Point(6, 32)
        Me.chkBeihilfePBetrag.Name = "chkBeihilfePBetrag"
        Me.chkBeihilfePBetrag.Size = New System.Drawing.Size(220, 17)
        Me.chkBeihilfePBetrag.TabIndex = 2
        Me.chkBeihilfePBetrag.Text = "Beihilfe für den Ehepartner"
        '
        'txtBeihilfePBetrag
        '
        Me.txtBeihilfePBetrag.Location = New System.Drawing.Point(232, 32)
        Me.txtBeihilfePBetrag.Name = "txtBeihilfePBetrag"
        Me.txtBeihilfePBetrag.Size = New System.Drawing.Size(80, 20)
        Me.txtBeihilfePBetrag.TabIndex = 3
        '
        'tabATZ
        '
        Me.tabATZ.Controls.Add(Me.pnlAtz)
        Me.tabATZ.Location = New System.Drawing.Point(4, 22)
        Me.tabATZ.Name = "tabATZ"
        Me.tabATZ.Size = New System.Drawing.Size(752, 194)
        Me.tabATZ.Text = "ATZ"
        '
        'pnlAtz
        '
        Me.pnlAtz.Controls.Add(Me.chkATZ)
        Me.pnlAtz.Controls.Add(pnlATZArt)
        Me.pnlAtz.Controls.Add(Me.pnlATZDatum)
        Me.pnlAtz.Controls.Add(Me.pnlATZBetrag)
        Me.pnlAtz.Location = New System.Drawing.Point(6, 6)
        Me.pnlAtz.Name = "pnlAtz"
        Me.pnlAtz.Size = New System.Drawing.Size(556, 226)
        Me.pnlAtz.TabIndex = 0
        '
        'chkATZ
        '
        Me.chkATZ.AutoSize = True
        Me.chkATZ.Location = New System.Drawing.Point(4, 4)
        Me.chkATZ.Name = "chkATZ"
        Me.chkATZ.Size = New System.Drawing.Size(113, 17)
        Me.chkATZ.TabIndex = 0
        Me.chkATZ.Text = "Altersteilzeit"
        '
        'pnlATZArt
        '
        pnlATZArt.Controls.Add(lbl_cmbATZArt)
        pnlATZArt.Controls.Add(Me.cmbATZArt)
        pnlATZArt.Location = New System.Drawing.Point(4, 27)
        pnlATZArt.Name = "pnlATZArt"
        pnlATZArt.Size = New System.Drawing.Size(416, 29)
        pnlATZArt.TabIndex = 1
        '
        'lbl_cmbATZArt
        '
        lbl_cmbATZArt.AutoSize = True
        lbl_cmbATZArt.Location = New System.Drawing.Point(0, 5)
        lbl_cmbATZArt.Name = "lbl_cmbATZArt"
        lbl_cmbATZArt.Size = New System.Drawing.Size(124, 13)
        lbl_cmbATZArt.TabIndex = 0
        lbl_cmbATZArt.Text = "Berechnungsvariante"
        '
        'cmbATZArt
        '
        Me.cmbATZArt.Location = New System.Drawing.Point(130, 2)
        Me.cmbATZArt.Name = "cmbATZArt"
        Me.cmbATZArt.Size = New System.Drawing.Size(280, 21)
        Me.cmbATZArt.TabIndex = 1
        '
        'pnlATZDatum
        '
        Me.pnlATZDatum.Controls.Add(lbl_txtVertragsDatum)
        Me.pnlATZDatum.Controls.Add(Me.txtVertragsDatum)
        Me.pnlATZDatum.Controls.Add(lbl_txtBeginnArbeitsPhase)
        Me.pnlATZDatum.Controls.Add(Me.txtBeginnArbeitsPhase)
        Me.pnlATZDatum.Controls.Add(Me.lblBeginnFrei)
        Me.pnlATZDatum.Controls.Add(Me.txtBeginnFreistellungsPhase)
        Me.pnlATZDatum.Controls.Add(lbl_txtRentenEintritt)
        Me.pnlATZDatum.Controls.Add(Me.txtRentenEintritt)
        Me.pnlATZDatum.Controls.Add(lbl_txtZinsFuss)
        Me.pnlATZDatum.Controls.Add(Me.txtZinsFuss)
        Me.pnlATZDatum.Controls.Add(Me.txtATZHerkunft)
        Me.pnlATZDatum.Location = New System.Drawing.Point(4, 62)
        Me.pnlATZDatum.Name = "pnlATZDatum"
        Me.pnlATZDatum.Size = New System.Drawing.Size(255, 132)
        Me.pnlATZDatum.TabIndex = 2
        '
        'lbl_txtVertragsDatum
        '
        lbl_txtVertragsDatum.AutoSize = True
        lbl_txtVertragsDatum.Location = New System.Drawing.Point(0, 5)
        lbl_txtVertragsDatum.Name = "lbl_txtVertragsDatum"
        lbl_txtVertragsDatum.Size = New System.Drawing.Size(85, 13)
        lbl_txtVertragsDatum.TabIndex = 0
        lbl_txtVertragsDatum.Text = "Vertragsdatum"
        '
        'txtVertragsDatum
        '
        Me.txtVertragsDatum.Location = New System.Drawing.Point(169, 2)
        Me.txtVertragsDatum.Name = "txtVertragsDatum"
        Me.txtVertragsDatum.Size = New System.Drawing.Size(80, 20)
        Me.txtVertragsDatum.TabIndex = 1
        '
        'lbl_txtBeginnArbeitsPhase
        '
        lbl_txtBeginnArbeitsPhase.AutoSize = True
        lbl_txtBeginnArbeitsPhase.Location = New System.Drawing.Point(0, 31)
        lbl_txtBeginnArbeitsPhase.Name = "lbl_txtBeginnArbeitsPhase"
        lbl_txtBeginnArbeitsPhase.Size = New System.Drawing.Size(124, 13)
        lbl_txtBeginnArbeitsPhase.TabIndex = 2
        lbl_txtBeginnArbeitsPhase.Text = "Beginn Arbeitsphase"
        '
        'txtBeginnArbeitsPhase
        '
        Me.txtBeginnArbeitsPhase.Location = New System.Drawing.Point(169, 28)
        Me.txtBeginnArbeitsPhase.Name = "txtBeginnArbeitsPhase"
        Me.txtBeginnArbeitsPhase.Size = New System.Drawing.Size(80, 20)
        Me.txtBeginnArbeitsPhase.TabIndex = 3
        '
        'lblBeginnFrei
        '
        Me.lblBeginnFrei.AutoSize = True
        Me.lblBeginnFrei.Location = New System.Drawing.Point(0, 57)
        Me.lblBeginnFrei.Name = "lblBeginnFrei"
        Me.lblBeginnFrei.Size = New System.Drawing.Size(163, 13)
        Me.lblBeginnFrei.TabIndex = 4
        Me.lblBeginnFrei.Text = "Beginn Freistellungsphase"
        '
        'txtBeginnFreistellungsPhase
        '
        Me.txtBeginnFreistellungsPhase.Location = New System.Drawing.Point(169, 54)
        Me.txtBeginnFreistellungsPhase.Name = "txtBeginnFreistellungsPhase"
        Me.txtBeginnFreistellungsPhase.Size = New System.Drawing.Size(80, 20)
        Me.txtBeginnFreistellungsPhase.TabIndex = 5
        '
        'lbl_txtRentenEintritt
        '
        lbl_txtRentenEintritt.AutoSize = True
        lbl_txtRentenEintritt.Location = New System.Drawing.Point(0, 83)
        lbl_txtRentenEintritt.Name = "lbl_txtRentenEintritt"
        lbl_txtRentenEintritt.Size = New System.Drawing.Size(130, 13)
        lbl_txtRentenEintritt.TabIndex = 6
        lbl_txtRentenEintritt.Text = "Datum Renteneintritt"
        '
        'txtRentenEintritt
        '
        Me.txtRentenEintritt.Location = New System.Drawing.Point(169, 80)
        Me.txtRentenEintritt.Name = "txtRentenEintritt"
        Me.txtRentenEintritt.Size = New System.Drawing.Size(80, 20)
        Me.txtRentenEintritt.TabIndex = 7
        '
        'lbl_txtZinsFuss
        '
        lbl_txtZinsFuss.AutoSize = True
        lbl_txtZinsFuss.Location = New System.Drawing.Point(0, 109)
        lbl_txtZinsFuss.Name = "lbl_txtZinsFuss"
        lbl_txtZinsFuss.Size = New System.Drawing.Size(59, 13)
        lbl_txtZinsFuss.TabIndex = 8
        lbl_txtZinsFuss.Text = "Zins in %"
        '
        'txtZinsFuss
        '
        Me.txtZinsFuss.Location = New System.Drawing.Point(65, 106)
        Me.txtZinsFuss.Name = "txtZinsFuss"
        Me.txtZinsFuss.Size = New System.Drawing.Size(45, 20)
        Me.txtZinsFuss.TabIndex = 9
        '
        'txtATZHerkunft
        '
        Me.txtATZHerkunft.Location = New System.Drawing.Point(116, 106)
        Me.txtATZHerkunft.Name = "txtATZHerkunft"
        Me.txtATZHerkunft.ReadOnly = True
        Me.txtATZHerkunft.Size = New System.Drawing.Size(35, 20)
        Me.txtATZHerkunft.TabIndex = 10
        '
        'pnlATZBetrag
        '
        Me.pnlATZBetrag.Controls.Add(Me.labatzswitch)
        Me.pnlATZBetrag.Controls.Add(Me.txtBruttoTz)
        Me.pnlATZBetrag.Controls.Add(lbl_txtSVBeitraege)
        Me.pnlATZBetrag.Controls.Add(Me.txtSVBeitraege)
        Me.pnlATZBetrag.Controls.Add(lbl_txtAufstockungsBetrag)
        Me.pnlATZBetrag.Controls.Add(Me.txtAufstockungsBetrag)
        Me.pnlATZBetrag.Controls.Add(lbl_txtZusatzBeitragGRV)
        Me.pnlATZBetrag.Controls.Add(Me.txtZusatzBeitragGRV)
        Me.pnlATZBetrag.Controls.Add(lbl_txtEinmalAufwand)
        Me.pnlATZBetrag.Controls.Add(Me.txtEinmalAufwand)
        Me.pnlATZBetrag.Controls.Add(lbl_txtATZAnzZahlungen)
        Me.pnlATZBetrag.Controls.Add(Me.txtATZAnzZahlungen)
        Me.pnlATZBetrag.Location = New System.Drawing.Point(265, 62)
        Me.pnlATZBetrag.Name = "pnlATZBetrag"
        Me.pnlATZBetrag.Size = New System.Drawing.Size(287, 158)
        Me.pnlATZBetrag.TabIndex = 3
        '
        'labatzswitch
        '
        Me.labatzswitch.AutoSize = True
        Me.labatzswitch.Location = New System.Drawing.Point(0, 5)
        Me.labatzswitch.Name = "labatzswitch"
        Me.labatzswitch.Size = New System.Drawing.Size(137, 13)
        Me.labatzswitch.TabIndex = 0
        Me.labatzswitch.Text = "Brutto-Teilzeitgehalt"
        '
        'txtBruttoTz
        '
        Me.txtBruttoTz.Location = New System.Drawing.Point(201, 2)
        Me.txtBruttoTz.Name = "txtBruttoTz"
        Me.txtBruttoTz.Size = New System.Drawing.Size(80, 20)
        Me.txtBruttoTz.TabIndex = 1
        '
        'lbl_txtSVBeitraege
        '
        lbl_txtSVBeitraege.AutoSize = True
        lbl_txtSVBeitraege.Location = New System.Drawing.Point(0, 31)
        lbl_txtSVBeitraege.Name = "lbl_txtSVBeitraege"
        lbl_txtSVBeitraege.Size = New System.Drawing.Size(195, 13)
        lbl_txtSVBeitraege.TabIndex = 2
        lbl_txtSVBeitraege.Text = "SV-Beiträge für Teilzeitgehalt"
        '
        'txtSVBeitraege
        '
        Me.txtSVBeitraege.Location = New System.Drawing.Point(201, 28)
        Me.txtSVBeitraege.Name = "txtSVBeitraege"
        Me.txtSVBeitraege.Size = New System.Drawing.Size(80, 20)
        Me.txtSVBeitraege.TabIndex = 3
        '
        'lbl_txtAufstockungsBetrag
        '
        lbl_txtAufstockungsBetrag.AutoSize = True
        lbl_txtAufstockungsBetrag.Location = New System.Drawing.Point(0, 57)
        lbl_txtAufstockungsBetrag.Name = "lbl_txtAufstockungsBetrag"
        lbl_txtAufstockungsBetrag.Size = New System.Drawing.Size(117, 13)
        lbl_txtAufstockungsBetrag.TabIndex = 4
        lbl_txtAufstockungsBetrag.Text = "Aufstockungsbetrag"
        '
        'txtAufstockungsBetrag
        '
        Me.txtAufstockungsBetrag.Location = New System.Drawing.Point(201, 54)
        Me.txtAufstockungsBetrag.Name = "txtAufstockungsBetrag"
        Me.txtAufstockungsBetrag.Size = New System.Drawing.Size(80, 20)
        Me.txtAufstockungsBetrag.TabIndex = 5
        '
        'lbl_txtZusatzBeitragGRV
        '
        lbl_txtZusatzBeitragGRV.AutoSize = True
        lbl_txtZusatzBeitragGRV.Location = New System.Drawing.Point(0, 83)
        lbl_txtZusatzBeitragGRV.Name = "lbl_txtZusatzBeitragGRV"
        lbl_txtZusatzBeitragGRV.Size = New System.Drawing.Size(143, 13)
        lbl_txtZusatzBeitragGRV.TabIndex = 6
        lbl_txtZusatzBeitragGRV.Text = "Zusatzbeitrag GRV / ZV"
        '
        'txtZusatzBeitragGRV
        '
        Me.txtZusatzBeitragGRV.Location = New System.Drawing.Point(201, 80)
        Me.txtZusatzBeitragGRV.Name = "txtZusatzBeitragGRV"
        Me.txtZusatzBeitragGRV.Size = New System.Drawing.Size(80, 20)
        Me.txtZusatzBeitragGRV.TabIndex = 7
        '
        'lbl_txtEinmalAufwand
        '
        lbl_txtEinmalAufwand.AutoSize = True
        lbl_txtEinmalAufwand.Location = New System.Drawing.Point(0, 109)
        lbl_txtEinmalAufwand.Name = "lbl_txtEinmalAufwand"
        lbl_txtEinmalAufwand.Size = New System.Drawing.Size(85, 13)
        lbl_txtEinmalAufwand.TabIndex = 8
        lbl_txtEinmalAufwand.Text = "Einmalaufwand"
        '
        'txtEinmalAufwand
        '
        Me.txtEinmalAufwand.Location = New System.Drawing.Point(201, 106)
        Me.txtEinmalAufwand.Name = "txtEinmalAufwand"
        Me.txtEinmalAufwand.Size = New System.Drawing.Size(80, 20)
        Me.txtEinmalAufwand.TabIndex = 9
        '
        'lbl_txtATZAnzZahlungen
        '
        lbl_txtATZAnzZahlungen.AutoSize = True
        lbl_txtATZAnzZahlungen.Location = New System.Drawing.Point(0, 135)
        lbl_txtATZAnzZahlungen.Name = "lbl_txtATZAnzZahlungen"
        lbl_txtATZAnzZahlungen.Size = New System.Drawing.Size(137, 13)
        lbl_txtATZAnzZahlungen.TabIndex = 10
        lbl_txtATZAnzZahlungen.Text = "Anzahl Zahlungen p.a."
        '
        'txtATZAnzZahlungen
        '
        Me.txtATZAnzZahlungen.Location = New System.Drawing.Point(201, 132)
        Me.txtATZAnzZahlungen.Name = "txtATZAnzZahlungen"
        Me.txtATZAnzZahlungen.Size = New System.Drawing.Size(80, 20)
        Me.txtATZAnzZahlungen.TabIndex = 11
        '
        'tabVerteilung
        '
        Me.tabVerteilung.Controls.Add(lbl_txtUbergangsJahr)
        Me.tabVerteilung.Controls.Add(Me.txtUbergangsJahr)
        Me.tabVerteilung.Controls.Add(lbl_txtTWUbergang)
        Me.tabVerteilung.Controls.Add(Me.txtTWUbergang)
        Me.tabVerteilung.Controls.Add(lbl_txtTWFolgejahr)
        Me.tabVerteilung.Controls.Add(Me.txtTWFolgejahr)
        Me.tabVerteilung.Location = New System.Drawing.Point(4, 22)
        Me.tabVerteilung.Name = "tabVerteilung"
        Me.tabVerteilung.Size = New System.Drawing.Size(752, 194)
        Me.tabVerteilung.Text = "Verteilung"
        '
        'lbl_txtUbergangsJahr
        '
        lbl_txtUbergangsJahr.AutoSize = True
        lbl_txtUbergangsJahr.Location = New System.Drawing.Point(6, 9)
        lbl_txtUbergangsJahr.Name = "lbl_txtUbergangsJahr"
        lbl_txtUbergangsJahr.Size = New System.Drawing.Size(111, 13)
        lbl_txtUbergangsJahr.TabIndex = 0
        lbl_txtUbergangsJahr.Text = "Übergangsstichtag"
        '
        'txtUbergangsJahr
        '
        Me.txtUbergangsJahr.Location = New System.Drawing.Point(149, 6)
        Me.txtUbergangsJahr.Name = "txtUbergangsJahr"
        Me.txtUbergangsJahr.ReadOnly = True
        Me.txtUbergangsJahr.Size = New System.Drawing.Size(80, 20)
        Me.txtUbergangsJahr.TabIndex = 1
        '
        'lbl_txtTWUbergang
        '
        lbl_txtTWUbergang.AutoSize = True
        lbl_txtTWUbergang.Location = New System.Drawing.Point(6, 35)
        lbl_txtTWUbergang.Name = "lbl_txtTWUbergang"
        lbl_txtTWUbergang.Size = New System.Drawing.Size(137, 13)
        lbl_txtTWUbergang.TabIndex = 2
        lbl_txtTWUbergang.Text = "Teilwert zum Übergang"
        '
        'txtTWUbergang
        '
        Me.txtTWUbergang.Location = New System.Drawing.Point(149, 32)
        Me.txtTWUbergang.Name = "txtTWUbergang"
        Me.txtTWUbergang.ReadOnly = True
        Me.txtTWUbergang.Size = New System.Drawing.Size(100, 20)
        Me.txtTWUbergang.TabIndex = 3
        '
        'lbl_txtTWFolgejahr
        '
        lbl_txtTWFolgejahr.AutoSize = True
        lbl_txtTWFolgejahr.Location = New System.Drawing.Point(6, 61)
        lbl_txtTWFolgejahr.Name = "lbl_txtTWFolgejahr"
        lbl_txtTWFolgejahr.Size = New System.Drawing.Size(117, 13)
        lbl_txtTWFolgejahr.TabIndex = 4
        lbl_txtTWFolgejahr.Text = "Teilwert Folgejahr"
        '
        'txtTWFolgejahr
        '
        Me.txtTWFolgejahr.Location = New System.Drawing.Point(149, 58)
        Me.txtTWFolgejahr.Name = "txtTWFolgejahr"
        Me.txtTWFolgejahr.ReadOnly = True
        Me.txtTWFolgejahr.Size = New System.Drawing.Size(100, 20)
        Me.txtTWFolgejahr.TabIndex = 5
        '
        'tabVDW
        '
        Me.tabVDW.Controls.Add(lbl_txtVDWDatVO)
        Me.tabVDW.Controls.Add(Me.txtVDWDatVO)
        Me.tabVDW.Controls.Add(lbl_txtVDWDatBeginnRente)
        Me.tabVDW.Controls.Add(Me.txtVDWDatBeginnRente)
        Me.tabVDW.Controls.Add(lbl_txtVDWNach1)
        Me.tabVDW.Controls.Add(Me.txtVDWNach1)
        Me.tabVDW.Controls.Add(lbl_txtVDWUnverfallbar)
        Me.tabVDW.Controls.Add(Me.txtVDWUnverfallbar)
        Me.tabVDW.Controls.Add(lbl_txtVDWNach2)
        Me.tabVDW.Controls.Add(Me.txtVDWNach2)
        Me.tabVDW.Controls.Add(lbl_txtVDWWRente)
        Me.tabVDW.Controls.Add(Me.txtVDWWRente)
        Me.tabVDW.Controls.Add(lbl_txtVDWNach3)
        Me.tabVDW.Controls.Add(Me.txtVDWNach3)
        Me.tabVDW.Controls.Add(lbl_txtVDWWZinsaufwand)
        Me.tabVDW.Controls.Add(Me.txtVDWWZinsaufwand)
        Me.tabVDW.Location = New System.Drawing.Point(4, 22)
        Me.tabVDW.Name = "tabVDW"
        Me.tabVDW.Size = New System.Drawing.Size(752, 194)
        Me.tabVDW.Text = "VDW"
        '
        'lbl_txtVDWDatVO
        '
        lbl_txtVDWDatVO.AutoSize = True
        lbl_txtVDWDatVO.Location = New System.Drawing.Point(6, 9)
        lbl_txtVDWDatVO.Name = "lbl_txtVDWDatVO"
        lbl_txtVDWDatVO.Size = New System.Drawing.Size(156, 13)
        lbl_txtVDWDatVO.TabIndex = 0
        lbl_txtVDWDatVO.Text = "Datum Versorgungsordnung"
        '
        'txtVDWDatVO
        '
        Me.txtVDWDatVO.Location = New System.Drawing.Point(168, 6)
        Me.txtVDWDatVO.Name = "txtVDWDatVO"
        Me.txtVDWDatVO.Size = New System.Drawing.Size(80, 20)
        Me.txtVDWDatVO.TabIndex = 1
        '
        'lbl_txtVDWDatBeginnRente
        '
        lbl_txtVDWDatBeginnRente.AutoSize = True
        lbl_txtVDWDatBeginnRente.Location = New System.Drawing.Point(260, 9)
        lbl_txtVDWDatBeginnRente.Name = "lbl_txtVDWDatBeginnRente"
        lbl_txtVDWDatBeginnRente.Size = New System.Drawing.Size(78, 13)
        lbl_txtVDWDatBeginnRente.TabIndex = 2
        lbl_txtVDWDatBeginnRente.Text = "Beginn Rente"
        '
        'txtVDWDatBeginnRente
        '
        Me.txtVDWDatBeginnRente.Location = New System.Drawing.Point(377, 6)
        Me.txtVDWDatBeginnRente.Name = "txtVDWDatBeginnRente"
        Me.txtVDWDatBeginnRente.Size = New System.Drawing.Size(80, 20)
        Me.txtVDWDatBeginnRente.TabIndex = 3
        '
        'lbl_txtVDWNach1
        '
        lbl_txtVDWNach1.AutoSize = True
        lbl_txtVDWNach1.Location = New System.Drawing.Point(6, 35)
        lbl_txtVDWNach1.Name = "lbl_txtVDWNach1"
        lbl_txtVDWNach1.Size = New System.Drawing.Size(65, 13)
        lbl_txtVDWNach1.TabIndex = 4
        lbl_txtVDWNach1.Text = "Nachtrag 1"
        '
        'txtVDWNach1
        '
        Me.txtVDWNach1.Location = New System.Drawing.Point(168, 32)
        Me.txtVDWNach1.Name = "txtVDWNach1"
        Me.txtVDWNach1.Size = New System.Drawing.Size(80, 20)
        Me.txtVDWNach1.TabIndex = 5
        '
        'lbl_txtVDWUnverfallbar
        '
        lbl_txtVDWUnverfallbar.AutoSize = True
        lbl_txtVDWUnverfallbar.Location = New System.Drawing.Point(260, 35)
        lbl_txtVDWUnverfallbar.Name = "lbl_txtVDWUnverfallbar"
        lbl_txtVDWUnverfallbar.Size = New System.Drawing.Size(111, 13)
        lbl_txtVDWUnverfallbar.TabIndex = 6
        lbl_txtVDWUnverfallbar.Text = "unverfallbar seit"
        '
        'txtVDWUnverfallbar
        '
        Me.txtVDWUnverfallbar.Location = New System.Drawing.Point(377, 32)
        Me.txtVDWUnverfallbar.Name = "txtVDWUnverfallbar"
        Me.txtVDWUnverfallbar.Size = New System.Drawing.Size(80, 20)
        Me.txtVDWUnverfallbar.TabIndex = 7
        '
        'lbl_txtVDWNach2
        '
        lbl_txtVDWNach2.AutoSize = True
        lbl_txtVDWNach2.Location = New System.Drawing.Point(6, 61)
        lbl_txtVDWNach2.Name = "lbl_txtVDWNach2"
        lbl_txtVDWNach2.Size = New System.Drawing.Size(65, 13)
        lbl_txtVDWNach2.TabIndex = 8
        lbl_txtVDWNach2.Text = "Nachtrag 2"
        '
        'txtVDWNach2
        '
        Me.txtVDWNach2.Location = New System.Drawing.Point(168, 58)
        Me.txtVDWNach2.Name = "txtVDWNach2"
        Me.txtVDWNach2.Size = New System.Drawing.Size(80, 20)
        Me.txtVDWNach2.TabIndex = 9
        '
        'lbl_txtVDWWRente
        '
        lbl_txtVDWWRente.AutoSize = True
        lbl_txtVDWWRente.Location = New System.Drawing.Point(260, 61)
        lbl_txtVDWWRente.Name = "lbl_txtVDWWRente"
        lbl_txtVDWWRente.Size = New System.Drawing.Size(65, 13)
        lbl_txtVDWWRente.TabIndex = 10
        lbl_txtVDWWRente.Text = "Wert Rente"
        '
        'txtVDWWRente
        '
        Me.txtVDWWRente.Location = New System.Drawing.Point(377, 58)
        Me.txtVDWWRente.Name = "txtVDWWRente"
        Me.txtVDWWRente.Size = New System.Drawing.Size(80, 20)
        Me.txtVDWWRente.TabIndex = 11
        '
        'lbl_txtVDWNach3
        '
        lbl_txtVDWNach3.AutoSize = True
        lbl_txtVDWNach3.Location = New System.Drawing.Point(6, 87)
        lbl_txtVDWNach3.Name = "lbl_txtVDWNach3"
        lbl_txtVDWNach3.Size = New System.Drawing.Size(65, 13)
        lbl_txtVDWNach3.TabIndex = 12
        lbl_txtVDWNach3.Text = "Nachtrag 3"
        '
        'txtVDWNach3
        '
        Me.txtVDWNach3.Location = New System.Drawing.Point(168, 84)
        Me.txtVDWNach3.Name = "txtVDWNach3"
        Me.txtVDWNach3.Size = New System.Drawing.Size(80, 20)
        Me.txtVDWNach3.TabIndex = 13
        '
        'lbl_txtVDWWZinsaufwand
        '
        lbl_txtVDWWZinsaufwand.AutoSize = True
        lbl_txtVDWWZinsaufwand.Location = New System.Drawing.Point(260, 87)
        lbl_txtVDWWZinsaufwand.Name = "lbl_txtVDWWZinsaufwand"
        lbl_txtVDWWZinsaufwand.Size = New System.Drawing.Size(104, 13)
        lbl_txtVDWWZinsaufwand.TabIndex = 14
        lbl_txtVDWWZinsaufwand.Text = "Wert Zinsaufwand"
        '
        'txtVDWWZinsaufwand
        '
        Me.txtVDWWZinsaufwand.Location = New System.Drawing.Point(377, 84)
        Me.txtVDWWZinsaufwand.Name = "txtVDWWZinsaufwand"
        Me.txtVDWWZinsaufwand.Size = New System.Drawing.Size(80, 20)
        Me.txtVDWWZinsaufwand.TabIndex = 15
        '
        'tabAbweichungen
        '
        Me.tabAbweichungen.Controls.Add(Me.lblPersonZins)
        Me.tabAbweichungen.Controls.Add(Me.txtPersonZinsFuss)
        Me.tabAbweichungen.Controls.Add(Me.txtZinsHerkunft)
        Me.tabAbweichungen.Controls.Add(Me.lblFinanzierungsBeginn)
        Me.tabAbweichungen.Controls.Add(Me.cmbFinanzierungsBeginn)
        Me.tabAbweichungen.Controls.Add(Me.lblAnzahlZahlungen)
        Me.tabAbweichungen.Controls.Add(Me.txtAnzZahlungen)
        Me.tabAbweichungen.Controls.Add(Me.lblGebDatPartner)
        Me.tabAbweichungen.Controls.Add(Me.txtGebDatPartner)
        Me.tabAbweichungen.Controls.Add(Me.lblRenteAb)
        Me.tabAbweichungen.Controls.Add(Me.txtRenteAb)
        Me.tabAbweichungen.Controls.Add(Me.lblHrWertBeamte)
        Me.tabAbweichungen.Controls.Add(Me.txtHrWertBeamte)
        Me.tabAbweichungen.Controls.Add(Me.lblArRenDynProz)
        Me.tabAbweichungen.Controls.Add(Me.txtArRenDynProz)
        Me.tabAbweichungen.Controls.Add(Me.lblAnrSVJahre)
        Me.tabAbweichungen.Controls.Add(Me.txtAnrSVJahre)
        Me.tabAbweichungen.Controls.Add(Me.lblRenteBis)
        Me.tabAbweichungen.Controls.Add(Me.txtRenteBis)
        Me.tabAbweichungen.Controls.Add(Me.lblAnrSVProzent)
        Me.tabAbweichungen.Controls.Add(Me.txtAnrSVProzent)
        Me.tabAbweichungen.Controls.Add(Me.lblBeteiligungsfaktor)
        Me.tabAbweichungen.Controls.Add(Me.txtBeteiligungsfaktor)
        Me.tabAbweichungen.Location = New System.Drawing.Point(4, 22)
        Me.tabAbweichungen.Name = "tabAbweichungen"
        Me.tabAbweichungen.Size = New System.Drawing.Size(752, 194)
        Me.tabAbweichungen.Text = "Abweichungen"
        '
        'lblPersonZins
        '
        Me.lblPersonZins.AutoSize = True
        Me.lblPersonZins.Location = New System.Drawing.Point(6, 10)
        Me.lblPersonZins.Name = "lblPersonZins"
        Me.lblPersonZins.Size = New System.Drawing.Size(85, 13)
        Me.lblPersonZins.TabIndex = 0
        Me.lblPersonZins.Text = "Rechnungszins"
        '
        'txtPersonZinsFuss
        '
        Me.txtPersonZinsFuss.Location = New System.Drawing.Point(149, 7)
        Me.txtPersonZinsFuss.Name = "txtPersonZinsFuss"
        Me.txtPersonZinsFuss.Size = New System.Drawing.Size(60, 20)
        Me.txtPersonZinsFuss.TabIndex = 1
        '
        'txtZinsHerkunft
        '
        Me.txtZinsHerkunft.Location = New System.Drawing.Point(221, 7)
        Me.txtZinsHerkunft.Name = "txtZinsHerkunft"
        Me.txtZinsHerkunft.ReadOnly = True
        Me.txtZinsHerkunft.Size = New System.Drawing.Size(90, 20)
        Me.txtZinsHerkunft.TabIndex = 2
        '
        'lblFinanzierungsBeginn
        '
        Me.lblFinanzierungsBeginn.AutoSize = True
        Me.lblFinanzierungsBeginn.Location = New System.Drawing.Point(317, 10)
        Me.lblFinanzierungsBeginn.Name = "lblFinanzierungsBeginn"
        Me.lblFinanzierungsBeginn.Size = New System.Drawing.Size(124, 13)
        Me.lblFinanzierungsBeginn.TabIndex = 3
        Me.lblFinanzierungsBeginn.Text = "Finanzierungsbeginn"
        '
        'cmbFinanzierungsBeginn
        '
        Me.cmbFinanzierungsBeginn.Location = New System.Drawing.Point(525, 7)
        Me.cmbFinanzierungsBeginn.Name = "cmbFinanzierungsBeginn"
        Me.cmbFinanzierungsBeginn.Size = New System.Drawing.Size(100, 21)
        Me.cmbFinanzierungsBeginn.TabIndex = 4
        '
        'lblAnzahlZahlungen
        '
        Me.lblAnzahlZahlungen.AutoSize = True
        Me.lblAnzahlZahlungen.Location = New System.Drawing.Point(6, 37)
        Me.lblAnzahlZahlungen.Name = "lblAnzahlZahlungen"
        Me.lblAnzahlZahlungen.Size = New System.Drawing.Size(137, 13)
        Me.lblAnzahlZahlungen.TabIndex = 5
        Me.lblAnzahlZahlungen.Text = "Anzahl Zahlungen p.a."
        '
        'txtAnzZahlungen
        '
        Me.txtAnzZahlungen.Location = New System.Drawing.Point(149, 34)
        Me.txtAnzZahlungen.Name = "txtAnzZahlungen"
        Me.txtAnzZahlungen.Size = New System.Drawing.Size(60, 20)
        Me.txtAnzZahlungen.TabIndex = 6
        '
        'lblGebDatPartner
        '
        Me.lblGebDatPartner.AutoSize = True
        Me.lblGebDatPartner.Location = New System.Drawing.Point(323, 37)
        Me.lblGebDatPartner.Name = "lblGebDatPartner"
        Me.lblGebDatPartner.Size = New System.Drawing.Size(130, 13)
        Me.lblGebDatPartner.TabIndex = 7
        Me.lblGebDatPartner.Text = "Geburtsdatum Partner"
        '
        'txtGebDatPartner
        '
        Me.txtGebDatPartner.Location = New System.Drawing.Point(531, 34)
        Me.txtGebDatPartner.Name = "txtGebDatPartner"
        Me.txtGebDatPartner.Size = New System.Drawing.Size(80, 20)
        Me.txtGebDatPartner.TabIndex = 8
        '
        'lblRenteAb
        '
        Me.lblRenteAb.AutoSize = True
        Me.lblRenteAb.Location = New System.Drawing.Point(6, 64)
        Me.lblRenteAb.Name = "lblRenteAb"
        Me.lblRenteAb.Size = New System.Drawing.Size(52, 13)
        Me.lblRenteAb.TabIndex = 9
        Me.lblRenteAb.Text = "Rente ab"
        '
        'txtRenteAb
        '
        Me.txtRenteAb.Location = New System.Drawing.Point(149, 61)
        Me.txtRenteAb.Name = "txtRenteAb"
        Me.txtRenteAb.Size = New System.Drawing.Size(60, 20)
        Me.txtRenteAb.TabIndex = 10
        '
        'lblHrWertBeamte
        '
        Me.lblHrWertBeamte.AutoSize = True
        Me.lblHrWertBeamte.Location = New System.Drawing.Point(323, 64)
        Me.lblHrWertBeamte.Name = "lblHrWertBeamte"
        Me.lblHrWertBeamte.Size = New System.Drawing.Size(202, 13)
        Me.lblHrWertBeamte.TabIndex = 11
        Me.lblHrWertBeamte.Text = "Hinterbliebenen Versorgungssatz"
        '
        'txtHrWertBeamte
        '
        Me.txtHrWertBeamte.Location = New System.Drawing.Point(531, 61)
        Me.txtHrWertBeamte.Name = "txtHrWertBeamte"
        Me.txtHrWertBeamte.Size = New System.Drawing.Size(60, 20)
        Me.txtHrWertBeamte.TabIndex = 12
        '
        'lblArRenDynProz
        '
        Me.lblArRenDynProz.AutoSize = True
        Me.lblArRenDynProz.Location = New System.Drawing.Point(6, 91)
        Me.lblArRenDynProz.Name = "lblArRenDynProz"
        Me.lblArRenDynProz.Size = New System.Drawing.Size(117, 13)
        Me.lblArRenDynProz.TabIndex = 13
        Me.lblArRenDynProz.Text = "Rentendynamik in %"
        '
        'txtArRenDynProz
        '
        Me.txtArRenDynProz.Location = New System.Drawing.Point(149, 88)
        Me.txtArRenDynProz.Name = "txtArRenDynProz"
        Me.txtArRenDynProz.Size = New System.Drawing.Size(60, 20)
        Me.txtArRenDynProz.TabIndex = 14
        '
        'lblAnrSVJahre
        '
        Me.lblAnrSVJahre.AutoSize = True
        Me.lblAnrSVJahre.Location = New System.Drawing.Point(323, 91)
        Me.lblAnrSVJahre.Name = "lblAnrSVJahre"
        Me.lblAnrSVJahre.Size = New System.Drawing.Size(130, 13)
        Me.lblAnrSVJahre.TabIndex = 15
        Me.lblAnrSVJahre.Text = "Anrechnung GRV Jahre"
        '
        'txtAnrSVJahre
        '
        Me.txtAnrSVJahre.Location = New System.Drawing.Point(531, 88)
        Me.txtAnrSVJahre.Name = "txtAnrSVJahre"
        Me.txtAnrSVJahre.Size = New System.Drawing.Size(60, 20)
        Me.txtAnrSVJahre.TabIndex = 16
        '
        'lblRenteBis
        '
        Me.lblRenteBis.AutoSize = True
        Me.lblRenteBis.Location = New System.Drawing.Point(6, 118)
        Me.lblRenteBis.Name = "lblRenteBis"
        Me.lblRenteBis.Size = New System.Drawing.Size(98, 13)
        Me.lblRenteBis.TabIndex = 17
        Me.lblRenteBis.Text = "Rente bis Alter"
        '
        'txtRenteBis
        '
        Me.txtRenteBis.Location = New System.Drawing.Point(149, 115)
        Me.txtRenteBis.Name = "txtRenteBis"
        Me.txtRenteBis.Size = New System.Drawing.Size(60, 20)
        Me.txtRenteBis.TabIndex = 18
        '
        'lblAnrSVProzent
        '
        Me.lblAnrSVProzent.AutoSize = True
        Me.lblAnrSVProzent.Location = New System.Drawing.Point(323, 118)
        Me.lblAnrSVProzent.Name = "lblAnrSVProzent"
        Me.lblAnrSVProzent.Size = New System.Drawing.Size(124, 13)
        Me.lblAnrSVProzent.TabIndex = 19
        Me.lblAnrSVProzent.Text = "Anrechnung GRV in %"
        '
        'txtAnrSVProzent
        '
        Me.txtAnrSVProzent.Location = New System.Drawing.Point(531, 115)
        Me.txtAnrSVProzent.Name = "txtAnrSVProzent"
        Me.txtAnrSVProzent.Size = New System.Drawing.Size(60, 20)
        Me.txtAnrSVProzent.TabIndex = 20
        '
        'lblBeteiligungsfaktor
        '
        Me.lblBeteiligungsfaktor.AutoSize = True
        Me.lblBeteiligungsfaktor.Location = New System.Drawing.Point(6, 145)
        Me.lblBeteiligungsfaktor.Name = "lblBeteiligungsfaktor"
        Me.lblBeteiligungsfaktor.Size = New System.Drawing.Size(117, 13)
        Me.lblBeteiligungsfaktor.TabIndex = 21
        Me.lblBeteiligungsfaktor.Text = "Beteiligungsfaktor"
        '
        'txtBeteiligungsfaktor
        '
        Me.txtBeteiligungsfaktor.Location = New System.Drawing.Point(149, 142)
        Me.txtBeteiligungsfaktor.Name = "txtBeteiligungsfaktor"
        Me.txtBeteiligungsfaktor.Size = New System.Drawing.Size(60, 20)
        Me.txtBeteiligungsfaktor.TabIndex = 22
        '
        'tabVW
        '
        Me.tabVW.Controls.Add(Me.chkVwJN)
        Me.tabVW.Controls.Add(Me.txtVwWert)
        Me.tabVW.Controls.Add(Me.cmbVermoegensWert)
        Me.tabVW.Location = New System.Drawing.Point(4, 22)
        Me.tabVW.Name = "tabVW"
        Me.tabVW.Size = New System.Drawing.Size(752, 194)
        Me.tabVW.Text = "Vermögenswert"
        '
        'chkVwJN
        '
        Me.chkVwJN.Location = New System.Drawing.Point(6, 6)
        Me.chkVwJN.Name = "chkVwJN"
        Me.chkVwJN.Size = New System.Drawing.Size(172, 17)
        Me.chkVwJN.TabIndex = 0
        Me.chkVwJN.Text = "Vermögenswert"
        '
        'txtVwWert
        '
        Me.txtVwWert.Location = New System.Drawing.Point(184, 6)
        Me.txtVwWert.Name = "txtVwWert"
        Me.txtVwWert.Size = New System.Drawing.Size(80, 20)
        Me.txtVwWert.TabIndex = 1
        '
        'cmbVermoegensWert
        '
        Me.cmbVermoegensWert.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbVermoegensWert.Location = New System.Drawing.Point(270, 6)
        Me.cmbVermoegensWert.Name = "cmbVermoegensWert"
        Me.cmbVermoegensWert.Size = New System.Drawing.Size(50, 21)
        Me.cmbVermoegensWert.TabIndex = 2
        '
        'tabAbwZusagen
        '
        Me.tabAbwZusagen.Controls.Add(Me.chkAbwHBL)
        Me.tabAbwZusagen.Controls.Add(Me.lblARH)
        Me.tabAbwZusagen.Controls.Add(Me.txtArhWert)
        Me.tabAbwZusagen.Controls.Add(Me.cmbArhWertArt)
        Me.tabAbwZusagen.Controls.Add(Me.btnAltersHinterBliebenenRente)
        Me.tabAbwZusagen.Controls.Add(Me.lblIRH)
        Me.tabAbwZusagen.Controls.Add(Me.txtIrhWert)
        Me.tabAbwZusagen.Controls.Add(Me.cmbIrhWertArt)
        Me.tabAbwZusagen.Controls.Add(Me.btnInvalidenHinterbliebenenRente)
        Me.tabAbwZusagen.Controls.Add(Me.chkAbwStg)
        Me.tabAbwZusagen.Controls.Add(Me.lblArSg)
        Me.tabAbwZusagen.Controls.Add(Me.txtArStg)
        Me.tabAbwZusagen.Controls.Add(Me.cmbArStgWertArt)
        Me.tabAbwZusagen.Controls.Add(Me.cmdVekArSg)
        Me.tabAbwZusagen.Controls.Add(Me.lblIrSg)
        Me.tabAbwZusagen.Controls.Add(Me.txtIrStg)
        Me.tabAbwZusagen.Controls.Add(Me.cmbIrStgWertArt)
        Me.tabAbwZusagen.Controls.Add(Me.cmdVekIrSg)
        Me.tabAbwZusagen.Location = New System.Drawing.Point(4, 22)
        Me.tabAbwZusagen.Name = "tabAbwZusagen"
        Me.tabAbwZusagen.Size = New System.Drawing.Size(752, 194)
        Me.tabAbwZusagen.Text = "Abw. Zusagen"
        '
        'chkAbwHBL
        '
        Me.chkAbwHBL.AutoSize = True
        Me.chkAbwHBL.Location = New System.Drawing.Point(6, 6)
        Me.chkAbwHBL.Name = "chkAbwHBL"
        Me.chkAbwHBL.Size = New System.Drawing.Size(230, 17)
        Me.chkAbwHBL.TabIndex = 0
        Me.chkAbwHBL.Text = "abweichende Hinterbliebenenrente"
        '
        'lblARH
        '
        Me.lblARH.AutoSize = True
        Me.lblARH.Location = New System.Drawing.Point(6, 32)
        Me.lblARH.Name = "lblARH"
        Me.lblARH.Size = New System.Drawing.Size(273, 13)
        Me.lblARH.TabIndex = 1
        Me.lblARH.Text = "Hbl. Rente bei Tod als Altersrentner (ARH)"
        '
        'txtArhWert
        '
        Me.txtArhWert.Location = New System.Drawing.Point(285, 29)
        Me.txtArhWert.Name = "txtArhWert"
        Me.txtArhWert.Size = New System.Drawing.Size(80, 20)
        Me.txtArhWert.TabIndex = 2
        '
        'cmbArhWertArt
        '
        Me.cmbArhWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbArhWertArt.Location = New System.Drawing.Point(377, 29)
        Me.cmbArhWertArt.Name = "cmbArhWertArt"
        Me.cmbArhWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbArhWertArt.TabIndex = 3
        '
        'btnAltersHinterBliebenenRente
        '
        Me.btnAltersHinterBliebenenRente.Location = New System.Drawing.Point(433, 29)
        Me.btnAltersHinterBliebenenRente.Name = "btnAltersHinterBliebenenRente"
        Me.btnAltersHinterBliebenenRente.Size = New System.Drawing.Size(30, 23)
        Me.btnAltersHinterBliebenenRente.TabIndex = 4
        Me.btnAltersHinterBliebenenRente.Text = "..."
        '
        'lblIRH
        '
        Me.lblIRH.AutoSize = True
        Me.lblIRH.Location = New System.Drawing.Point(6, 61)
        Me.lblIRH.Name = "lblIRH"
        Me.lblIRH.Size = New System.Drawing.Size(241, 13)
        Me.lblIRH.TabIndex = 5
        Me.lblIRH.Text = "Hbl. Rente bei Tod als Invalide (IRH)"
        '
        'txtIrhWert
        '
        Me.txtIrhWert.Location = New System.Drawing.Point(285, 58)
        Me.txtIrhWert.Name = "txtIrhWert"
        Me.txtIrhWert.Size = New System.Drawing.Size(80, 20)
        Me.txtIrhWert.TabIndex = 6
        '
        'cmbIrhWertArt
        '
        Me.cmbIrhWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbIrhWertArt.Location = New System.Drawing.Point(377, 58)
        Me.cmbIrhWertArt.Name = "cmbIrhWertArt"
        Me.cmbIrhWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbIrhWertArt.TabIndex = 7
        '
        'btnInvalidenHinterbliebenenRente
        '
        Me.btnInvalidenHinterbliebenenRente.Location = New System.Drawing.Point(433, 58)
        Me.btnInvalidenHinterbliebenenRente.Name = "btnInvalidenHinterbliebenenRente"
        Me.btnInvalidenHinterbliebenenRente.Size = New System.Drawing.Size(30, 23)
        Me.btnInvalidenHinterbliebenenRente.TabIndex = 8
        Me.btnInvalidenHinterbliebenenRente.Text = "..."
        '
        'chkAbwStg
        '
        Me.chkAbwStg.AutoSize = True
        Me.chkAbwStg.Location = New System.Drawing.Point(6, 87)
        Me.chkAbwStg.Name = "chkAbwStg"
        Me.chkAbwStg.Size = New System.Drawing.Size(172, 17)
        Me.chkAbwStg.TabIndex = 9
        Me.chkAbwStg.Text = "abweichendes Sterbegeld"
        '
        'lblArSg
        '
        Me.lblArSg.AutoSize = True
        Me.lblArSg.Location = New System.Drawing.Point(6, 113)
        Me.lblArSg.Name = "lblArSg"
        Me.lblArSg.Size = New System.Drawing.Size(234, 13)
        Me.lblArSg.TabIndex = 10
        Me.lblArSg.Text = "Sterbegeld bei Tod als Altersrentner"
        '
        'txtArStg
        '
        Me.txtArStg.Location = New System.Drawing.Point(285, 110)
        Me.txtArStg.Name = "txtArStg"
        Me.txtArStg.Size = New System.Drawing.Size(80, 20)
        Me.txtArStg.TabIndex = 11
        '
        'cmbArStgWertArt
        '
        Me.cmbArStgWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbArStgWertArt.Location = New System.Drawing.Point(377, 110)
        Me.cmbArStgWertArt.Name = "cmbArStgWertArt"
        Me.cmbArStgWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbArStgWertArt.TabIndex = 12
        '
        'cmdVekArSg
        '
        Me.cmdVekArSg.Location = New System.Drawing.Point(433, 110)
        Me.cmdVekArSg.Name = "cmdVekArSg"
        Me.cmdVekArSg.Size = New System.Drawing.Size(30, 23)
        Me.cmdVekArSg.TabIndex = 13
        Me.cmdVekArSg.Text = "..."
        '
        'lblIrSg
        '
        Me.lblIrSg.AutoSize = True
        Me.lblIrSg.Location = New System.Drawing.Point(6, 142)
        Me.lblIrSg.Name = "lblIrSg"
        Me.lblIrSg.Size = New System.Drawing.Size(202, 13)
        Me.lblIrSg.TabIndex = 14
        Me.lblIrSg.Text = "Sterbegeld bei Tod als Invalide"
        '
        'txtIrStg
        '
        Me.txtIrStg.Location = New System.Drawing.Point(285, 139)
        Me.txtIrStg.Name = "txtIrStg"
        Me.txtIrStg.Size = New System.Drawing.Size(80, 20)
        Me.txtIrStg.TabIndex = 15
        '
        'cmbIrStgWertArt
        '
        Me.cmbIrStgWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbIrStgWertArt.Location = New System.Drawing.Point(377, 139)
        Me.cmbIrStgWertArt.Name = "cmbIrStgWertArt"
        Me.cmbIrStgWertArt.Size = New System.Drawing.Size(50, 21)
        Me.cmbIrStgWertArt.TabIndex = 16
        '
        'cmdVekIrSg
        '
        Me.cmdVekIrSg.Location = New System.Drawing.Point(433, 139)
        Me.cmdVekIrSg.Name = "cmdVekIrSg"
        Me.cmdVekIrSg.Size = New System.Drawing.Size(30, 23)
        Me.cmdVekIrSg.TabIndex = 17
        Me.cmdVekIrSg.Text = "..."
        '
        'tabLiquiditaet
        '
        Me.tabLiquiditaet.Controls.Add(Me.grdLiquiditaet)
        Me.tabLiquiditaet.Location = New System.Drawing.Point(4, 22)
        Me.tabLiquiditaet.Name = "tabLiquiditaet"
        Me.tabLiquiditaet.Size = New System.Drawing.Size(752, 194)
        Me.tabLiquiditaet.Text = "Liquidität"
        '
        'grdLiquiditaet
        '
        Me.grdLiquiditaet.AllowUserToAddRows = False
        Me.grdLiquiditaet.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colStichtag, Me.colAlterAmSt, Me.colLiqGesamt, Me.colLiqAR, Me.colLiqIR, Me.colLiqHR, Me.colLiqJub, Me.colLiqATZ})
        Me.grdLiquiditaet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdLiquiditaet.Name = "grdLiquiditaet"
        Me.grdLiquiditaet.ReadOnly = True
        Me.grdLiquiditaet.Size = New System.Drawing.Size(500, 150)
        Me.grdLiquiditaet.TabIndex = 0
        '
        'tabDebug
        '
        Me.tabDebug.Controls.Add(Me.pnlDebug)
        Me.tabDebug.Location = New System.Drawing.Point(4, 22)
        Me.tabDebug.Name = "tabDebug"
        Me.tabDebug.Size = New System.Drawing.Size(752, 194)
        Me.tabDebug.Text = "Debug"
        '
        'pnlDebug
        '
        Me.pnlDebug.Controls.Add(Me.lblPersonId)
        Me.pnlDebug.Controls.Add(Me.txtPersonId)
        Me.pnlDebug.Controls.Add(Me.lblPersonMID)
        Me.pnlDebug.Controls.Add(Me.txtPersonMID)
        Me.pnlDebug.Controls.Add(Me.lblMandantId)
        Me.pnlDebug.Controls.Add(Me.txt_mp_MandantId)
        Me.pnlDebug.Controls.Add(Me.cmdReportsVersioning)
        Me.pnlDebug.Controls.Add(Me.cmdSupport)
        Me.pnlDebug.Controls.Add(Me.cmdZusageEntw)
        Me.pnlDebug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDebug.Name = "pnlDebug"
        Me.pnlDebug.Size = New System.Drawing.Size(587, 61)
        Me.pnlDebug.TabIndex = 0
        '
        'lblPersonId
        '
        Me.lblPersonId.AutoSize = True
        Me.lblPersonId.Location = New System.Drawing.Point(6, 9)
        Me.lblPersonId.Name = "lblPersonId"
        Me.lblPersonId.Size = New System.Drawing.Size(59, 13)
        Me.lblPersonId.TabIndex = 0
        Me.lblPersonId.Text = "Person-ID"
        '
        'txtPersonId
        '
        Me.txtPersonId.Location = New System.Drawing.Point(71, 6)
        Me.txtPersonId.Name = "txtPersonId"
        Me.txtPersonId.ReadOnly = True
        Me.txtPersonId.Size = New System.Drawing.Size(80, 20)
        Me.txtPersonId.TabIndex = 1
        '
        'lblPersonMID
        '
        Me.lblPersonMID.AutoSize = True
        Me.lblPersonMID.Location = New System.Drawing.Point(163, 9)
        Me.lblPersonMID.Name = "lblPersonMID"
        Me.lblPersonMID.Size = New System.Drawing.Size(65, 13)
        Me.lblPersonMID.TabIndex = 2
        Me.lblPersonMID.Text = "Mandant-ID"
        '
        'txtPersonMID
        '
        Me.txtPersonMID.Location = New System.Drawing.Point(234, 6)
        Me.txtPersonMID.Name = "txtPersonMID"
        Me.txtPersonMID.ReadOnly = True
        Me.txtPersonMID.Size = New System.Drawing.Size(80, 20)
        Me.txtPersonMID.TabIndex = 3
        '
        'lblMandantId
        '
        Me.lblMandantId.AutoSize = True
        Me.lblMandantId.Location = New System.Drawing.Point(326, 9)
        Me.lblMandantId.Name = "lblMandantId"
        Me.lblMandantId.Size = New System.Drawing.Size(163, 13)
        Me.lblMandantId.TabIndex = 4
        Me.lblMandantId.Text = "Mandant-ID (Mandantseite)"
        '
        'txt_mp_MandantId
        '
        Me.txt_mp_MandantId.Location = New System.Drawing.Point(495, 6)
        Me.txt_mp_MandantId.Name = "txt_mp_MandantId"
        Me.txt_mp_MandantId.ReadOnly = True
        Me.txt_mp_MandantId.Size = New System.Drawing.Size(80, 20)
        Me.txt_mp_MandantId.TabIndex = 5
        '
        'cmdReportsVersioning
        '
        Me.cmdReportsVersioning.Location = New System.Drawing.Point(6, 32)
        Me.cmdReportsVersioning.Name = "cmdReportsVersioning"
        Me.cmdReportsVersioning.Size = New System.Drawing.Size(131, 23)
        Me.cmdReportsVersioning.TabIndex = 6
        Me.cmdReportsVersioning.Text = "Berichtsversionen"
        '
        'cmdSupport
        '
        Me.cmdSupport.Location = New System.Drawing.Point(143, 32)
        Me.cmdSupport.Name = "cmdSupport"
        Me.cmdSupport.Size = New System.Drawing.Size(75, 23)
        Me.cmdSupport.TabIndex = 7
        Me.cmdSupport.Text = "Support"
        '
        'cmdZusageEntw
        '
        Me.cmdZusageEntw.Location = New System.Drawing.Point(224, 32)
        Me.cmdZusageEntw.Name = "cmdZusageEntw"
        Me.cmdZusageEntw.Size = New System.Drawing.Size(131, 23)
        Me.cmdZusageEntw.TabIndex = 8
        Me.cmdZusageEntw.Text = "Zusageentwicklung"
        '
        'grpErgebnis
        '
        Me.grpErgebnis.Controls.Add(Me.lblStatus)
        Me.grpErgebnis.Controls.Add(Me.Label203)
        Me.grpErgebnis.Controls.Add(Me.lblRechenergebnis)
        Me.grpErgebnis.Controls.Add(Me.lblErgebnisDatum)
        Me.grpErgebnis.Controls.Add(Me.chkPrognoseZumStichtag)
        Me.grpErgebnis.Controls.Add(Me.txtRechengrundlagen)
        Me.grpErgebnis.Controls.Add(Me.lblFehlertext)
        Me.grpErgebnis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpErgebnis.Name = "grpErgebnis"
        Me.grpErgebnis.Size = New System.Drawing.Size(376, 220)
        Me.grpErgebnis.TabIndex = 1
        Me.grpErgebnis.Text = "Ergebnis"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = False
        Me.lblStatus.Location = New System.Drawing.Point(6, 16)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(120, 18)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = ""
        '
        'Label203
        '
        Me.Label203.AutoSize = False
        Me.Label203.Location = New System.Drawing.Point(6, 56)
        Me.Label203.Name = "Label203"
        Me.Label203.Size = New System.Drawing.Size(95, 18)
        Me.Label203.TabIndex = 1
        Me.Label203.Text = "Rechenergebnis:"
        '
        'lblRechenergebnis
        '
        Me.lblRechenergebnis.AutoSize = False
        Me.lblRechenergebnis.Location = New System.Drawing.Point(101, 56)
        Me.lblRechenergebnis.Name = "lblRechenergebnis"
        Me.lblRechenergebnis.Size = New System.Drawing.Size(265, 32)
        Me.lblRechenergebnis.TabIndex = 2
        Me.lblRechenergebnis.Text = ""
        '
        'lblErgebnisDatum
        '
        Me.lblErgebnisDatum.AutoSize = False
        Me.lblErgebnisDatum.Location = New System.Drawing.Point(6, 36)
        Me.lblErgebnisDatum.Name = "lblErgebnisDatum"
        Me.lblErgebnisDatum.Size = New System.Drawing.Size(120, 18)
        Me.lblErgebnisDatum.TabIndex = 3
        Me.lblErgebnisDatum.Text = ""
        '
        'chkPrognoseZumStichtag
        '
        Me.chkPrognoseZumStichtag.AutoSize = True
        Me.chkPrognoseZumStichtag.Location = New System.Drawing.Point(132, 36)
        Me.chkPrognoseZumStichtag.Name = "chkPrognoseZumStichtag"
        Me.chkPrognoseZumStichtag.Size = New System.Drawing.Size(159, 17)
        Me.chkPrognoseZumStichtag.TabIndex = 4
        Me.chkPrognoseZumStichtag.Text = "Prognose zum Stichtag"
        '
        'txtRechengrundlagen
        '
        Me.txtRechengrundlagen.AutoSize = False
        Me.txtRechengrundlagen.Location = New System.Drawing.Point(6, 92)
        Me.txtRechengrundlagen.Name = "txtRechengrundlagen"
        Me.txtRechengrundlagen.Size = New System.Drawing.Size(360, 98)
        Me.txtRechengrundlagen.TabIndex = 5
        Me.txtRechengrundlagen.Text = ""
        '
        'lblFehlertext
        '
        Me.lblFehlertext.AutoSize = False
        Me.lblFehlertext.ForeColor = System.Drawing.Color.Red
        Me.lblFehlertext.Location = New System.Drawing.Point(132, 16)
        Me.lblFehlertext.Name = "lblFehlertext"
        Me.lblFehlertext.Size = New System.Drawing.Size(234, 18)
        Me.lblFehlertext.TabIndex = 6
        Me.lblFehlertext.Text = ""
        '
        'tabImpACC
        '
        Me.tabImpACC.Controls.Add(lbl_txtImpRGDatei)
        Me.tabImpACC.Controls.Add(Me.txtImpRGDatei)
        Me.tabImpACC.Controls.Add(Me.cmdImpRG)
        Me.tabImpACC.Controls.Add(Me.optAll)
        Me.tabImpACC.Controls.Add(Me.chkImpBestand)
        Me.tabImpACC.Controls.Add(Me.lblImpInfoDelete)
        Me.tabImpACC.Controls.Add(Me.optSelect)
        Me.tabImpACC.Controls.Add(Me.pnlImpACCSelect)
        Me.tabImpACC.Controls.Add(Me.cmdImport)
        Me.tabImpACC.Location = New System.Drawing.Point(4, 22)
        Me.tabImpACC.Name = "tabImpACC"
        Me.tabImpACC.Size = New System.Drawing.Size(1150, 480)
        Me.tabImpACC.Text = "Daten übernehmen"
        '
        'lbl_txtImpRGDatei
        '
        lbl_txtImpRGDatei.AutoSize = True
        lbl_txtImpRGDatei.Location = New System.Drawing.Point(10, 13)
        lbl_txtImpRGDatei.Name = "lbl_txtImpRGDatei"
        lbl_txtImpRGDatei.Size = New System.Drawing.Size(72, 13)
        lbl_txtImpRGDatei.TabIndex = 0
        lbl_txtImpRGDatei.Text = "HPR Bestand"
        '
        'txtImpRGDatei
        '
        Me.txtImpRGDatei.Location = New System.Drawing.Point(88, 10)
        Me.txtImpRGDatei.Name = "txtImpRGDatei"
        Me.txtImpRGDatei.Size = New System.Drawing.Size(400, 20)
        Me.txtImpRGDatei.TabIndex = 1
        '
        'cmdImpRG
        '
        Me.cmdImpRG.Location = New System.Drawing.Point(494, 10)
        Me.cmdImpRG.Name = "cmdImpRG"
        Me.cmdImpRG.Size = New System.Drawing.Size(28, 23)
        Me.cmdImpRG.TabIndex = 2
        Me.cmdImpRG.Text = "..."
        '
        'optAll
        '
        Me.optAll.AutoSize = True
        Me.optAll.Location = New System.Drawing.Point(10, 39)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(126, 17)
        Me.optAll.TabIndex = 3
        Me.optAll.Text = "Alles übernehmen"
        '
        'chkImpBestand
        '
        Me.chkImpBestand.AutoSize = True
        Me.chkImpBestand.Location = New System.Drawing.Point(142, 39)
        Me.chkImpBestand.Name = "chkImpBestand"
        Me.chkImpBestand.Size = New System.Drawing.Size(256, 17)
        Me.chkImpBestand.TabIndex = 4
        Me.chkImpBestand.Text = "mit Bestand (Mandanten und Personen)"
        '
        'lblImpInfoDelete
        '
        Me.lblImpInfoDelete.AutoSize = False
        Me.lblImpInfoDelete.ForeColor = System.Drawing.Color.Red
        Me.lblImpInfoDelete.Location = New System.Drawing.Point(10, 62)
        Me.lblImpInfoDelete.Name = "lblImpInfoDelete"
        Me.lblImpInfoDelete.Size = New System.Drawing.Size(400, 17)
        Me.lblImpInfoDelete.TabIndex = 5
        Me.lblImpInfoDelete.Text = "Achtung: die vorhandenen Daten werden ersetzt."
        '
        'optSelect
        '
        Me.optSelect.AutoSize = True
        Me.optSelect.Location = New System.Drawing.Point(10, 85)
        Me.optSelect.Name = "optSelect"
        Me.optSelect.Size = New System.Drawing.Size(146, 17)
        Me.optSelect.TabIndex = 6
        Me.optSelect.Text = "Auswahl übernehmen:"
        '
        'pnlImpACCSelect
        '
        Me.pnlImpACCSelect.Controls.Add(Me.chkImpRGRechengrundlagen)
        Me.pnlImpACCSelect.Controls.Add(Me.chkImpRGBeih)
        Me.pnlImpACCSelect.Controls.Add(Me.chkImpRGjubi)
        Me.pnlImpACCSelect.Controls.Add(Me.chkImpRGPrognose)
        Me.pnlImpACCSelect.Controls.Add(Me.chkImpElAkte)
        Me.pnlImpACCSelect.Controls.Add(Me.chkImpUni)
        Me.pnlImpACCSelect.Location = New System.Drawing.Point(30, 108)
        Me.pnlImpACCSelect.Name = "pnlImpACCSelect"
        Me.pnlImpACCSelect.Size = New System.Drawing.Size(325, 46)
        Me.pnlImpACCSelect.TabIndex = 7
        '
        'chkImpRGRechengrundlagen
        '
        Me.chkImpRGRechengrundlagen.AutoSize = True
        Me.chkImpRGRechengrundlagen.Location = New System.Drawing.Point(0, 0)
        Me.chkImpRGRechengrundlagen.Name = "chkImpRGRechengrundlagen"
        Me.chkImpRGRechengrundlagen.Size = New System.Drawing.Size(126, 17)
        Me.chkImpRGRechengrundlagen.TabIndex = 0
        Me.chkImpRGRechengrundlagen.Text = "Rechengrundlagen"
        '
        'chkImpRGBeih
        '
        Me.chkImpRGBeih.AutoSize = True
        Me.chkImpRGBeih.Location = New System.Drawing.Point(132, 0)
        Me.chkImpRGBeih.Name = "chkImpRGBeih"
        Me.chkImpRGBeih.Size = New System.Drawing.Size(74, 17)
        Me.chkImpRGBeih.TabIndex = 1
        Me.chkImpRGBeih.Text = "Beihilfe"
        '
        'chkImpRGjubi
        '
        Me.chkImpRGjubi.AutoSize = True
        Me.chkImpRGjubi.Location = New System.Drawing.Point(212, 0)
        Me.chkImpRGjubi.Name = "chkImpRGjubi"
        Me.chkImpRGjubi.Size = New System.Drawing.Size(74, 17)
        Me.chkImpRGjubi.TabIndex = 2
        Me.chkImpRGjubi.Text = "Jubiläum"
        '
        'chkImpRGPrognose
        '
        Me.chkImpRGPrognose.AutoSize = True
        Me.chkImpRGPrognose.Location = New System.Drawing.Point(0, 23)
        Me.chkImpRGPrognose.Name = "chkImpRGPrognose"
        Me.chkImpRGPrognose.Size = New System.Drawing.Size(74, 17)
        Me.chkImpRGPrognose.TabIndex = 3
        Me.chkImpRGPrognose.Text = "Prognose"
        '
        'chkImpElAkte
        '
        Me.chkImpElAkte.AutoSize = True
        Me.chkImpElAkte.Location = New System.Drawing.Point(80, 23)
        Me.chkImpElAkte.Name = "chkImpElAkte"
        Me.chkImpElAkte.Size = New System.Drawing.Size(74, 17)
        Me.chkImpElAkte.TabIndex = 4
        Me.chkImpElAkte.Text = "el. Akte"
        '
        'chkImpUni
        '
        Me.chkImpUni.AutoSize = True
        Me.chkImpUni.Location = New System.Drawing.Point(160, 23)
        Me.chkImpUni.Name = "chkImpUni"
        Me.chkImpUni.Size = New System.Drawing.Size(165, 17)
        Me.chkImpUni.TabIndex = 5
        Me.chkImpUni.Text = "Universalschnittstelle"
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(10, 160)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(85, 23)
        Me.cmdImport.TabIndex = 8
        Me.cmdImport.Text = "Übernehmen"
        '
        'tabJubi
        '
        Me.tabJubi.Controls.Add(lbl_cmbJubiAllgemein)
        Me.tabJubi.Controls.Add(Me.cmbJubiAllgemein)
        Me.tabJubi.Controls.Add(Me.grdSystemJubi)
        Me.tabJubi.Location = New System.Drawing.Point(4, 22)
        Me.tabJubi.Name = "tabJubi"
        Me.tabJubi.Size = New System.Drawing.Size(1150, 480)
        Me.tabJubi.Text = "Jubiläum"
        '
        'lbl_cmbJubiAllgemein
        '
        lbl_cmbJubiAllgemein.AutoSize = True
        lbl_cmbJubiAllgemein.Location = New System.Drawing.Point(10, 13)
        lbl_cmbJubiAllgemein.Name = "lbl_cmbJubiAllgemein"
        lbl_cmbJubiAllgemein.Size = New System.Drawing.Size(163, 13)
        lbl_cmbJubiAllgemein.TabIndex = 0
        lbl_cmbJubiAllgemein.Text = "Allgemeine Jubiläumsdaten"
        '
        'cmbJubiAllgemein
        '
        Me.cmbJubiAllgemein.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJubiAllgemein.Location = New System.Drawing.Point(179, 10)
        Me.cmbJubiAllgemein.Name = "cmbJubiAllgemein"
        Me.cmbJubiAllgemein.Size = New System.Drawing.Size(150, 21)
        Me.cmbJubiAllgemein.TabIndex = 1
        '
        'grdSystemJubi
        '
        Me.grdSystemJubi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.cJubiUrlaubstage, Me.DataGridViewTextBoxColumn9})
        Me.grdSystemJubi.Location = New System.Drawing.Point(10, 37)
        Me.grdSystemJubi.Name = "grdSystemJubi"
        Me.grdSystemJubi.Size = New System.Drawing.Size(330, 250)
        Me.grdSystemJubi.TabIndex = 2
        '
        'tabPageInfo
        '
        Me.tabPageInfo.Controls.Add(Me.pnlInfo)
        Me.tabPageInfo.Location = New System.Drawing.Point(4, 22)
        Me.tabPageInfo.Name = "tabPageInfo"
        Me.tabPageInfo.Size = New System.Drawing.Size(1150, 480)
        Me.tabPageInfo.Text = "Info"
        '
        'pnlInfo
        '
        Me.pnlInfo.Controls.Add(Me.lstInfo)
        Me.pnlInfo.Controls.Add(Me.btnInfoOk)
        Me.pnlInfo.Controls.Add(Me.btnInfoAbbrechen)
        Me.pnlInfo.Controls.Add(Me.btnInfoFortsetzen)
        Me.pnlInfo.Controls.Add(Me.btnInfoNaechsterFehler)
        Me.pnlInfo.Controls.Add(Me.lblDauer)
        Me.pnlInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(1128, 439)
        Me.pnlInfo.TabIndex = 0
        '
        'lstInfo
        '
        Me.lstInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstInfo.FullRowSelect = True
        Me.lstInfo.FullRowSelect = True
        Me.lstInfo.HideSelection = False
        Me.lstInfo.HideSelection = False
        Me.lstInfo.Location = New System.Drawing.Point(4, 4)
        Me.lstInfo.Name = "lstInfo"
        Me.lstInfo.Size = New System.Drawing.Size(1120, 400)
        Me.lstInfo.TabIndex = 0
        Me.lstInfo.UseCompatibleStateImageBehavior = False
        Me.lstInfo.View = System.Windows.Forms.View.Details
        Me.lstInfo.View = System.Windows.Forms.View.Details
        '
        'btnInfoOk
        '
        Me.btnInfoOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnInfoOk.Location = New System.Drawing.Point(4, 410)
        Me.btnInfoOk.Name = "btnInfoOk"
        Me.btnInfoOk.Size = New System.Drawing.Size(79, 23)
        Me.btnInfoOk.TabIndex = 1
        Me.btnInfoOk.Text = "Berechnen"
        '
        'btnInfoAbbrechen
        '
        Me.btnInfoAbbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnInfoAbbrechen.Location = New System.Drawing.Point(89, 410)
        Me.btnInfoAbbrechen.Name = "btnInfoAbbrechen"
        Me.btnInfoAbbrechen.Size = New System.Drawing.Size(79, 23)
        Me.btnInfoAbbrechen.TabIndex = 2
        Me.btnInfoAbbrechen.Text = "Abbrechen"
        '
        'btnInfoFortsetzen
        '
        Me.btnInfoFortsetzen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnInfoFortsetzen.Location = New System.Drawing.Point(174, 410)
        Me.btnInfoFortsetzen.Name = "btnInfoFortsetzen"
        Me.btnInfoFortsetzen.Size = New System.Drawing.Size(85, 23)
        Me.btnInfoFortsetzen.TabIndex = 3
        Me.btnInfoFortsetzen.Text = "Fortsetzen"
        '
        'btnInfoNaechsterFehler
        '
        Me.btnInfoNaechsterFehler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnInfoNaechsterFehler.Location = New System.Drawing.Point(265, 410)
        Me.btnInfoNaechsterFehler.Name = "btnInfoNaechsterFehler"
        Me.btnInfoNaechsterFehler.Size = New System.Drawing.Size(118, 23)
        Me.btnInfoNaechsterFehler.TabIndex = 4
        Me.btnInfoNaechsterFehler.Text = "Nächster Fehler"
        '
        'lblDauer
        '
        Me.lblDauer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDauer.AutoSize = False
        Me.lblDauer.Location = New System.Drawing.Point(389, 410)
        Me.lblDauer.Name = "lblDauer"
        Me.lblDauer.Size = New System.Drawing.Size(200, 17)
        Me.lblDauer.TabIndex = 5
        Me.lblDauer.Text = ""
        '
        'Button3
        '
        Me.Button3.Name = "Button3"
        '
        'Button4
        '
        Me.Button4.Name = "Button4"
        '
        'Button6
        '
        Me.Button6.Name = "Button6"
        '
        'Button7
        '
        Me.Button7.Name = "Button7"
        '
        'TextBox2
        '
        Me.TextBox2.Name = "TextBox2"
        '
        'TextBox3
        '
        Me.TextBox3.Name = "TextBox3"
        '
        'TextBox4
        '
        Me.TextBox4.Name = "TextBox4"
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        '
        'Label35
        '
        Me.Label35.Name = "Label35"
        '
        'Label36
        '
        Me.Label36.Name = "Label36"
        '
        'DataGridView1
        '
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn5, Me.DataGridViewCheckBoxColumn1, Me.DataGridViewCheckBoxColumn2, Me.DataGridViewCheckBoxColumn3})
        Me.DataGridView1.Name = "DataGridView1"
        '
        'tabRG2
        '
        Me.tabRG2.Name = "tabRG2"
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        '
        'Panel6
        '
        Me.Panel6.Name = "Panel6"
        '
        'Panel10
        '
        Me.Panel10.Name = "Panel10"
        '
        'Panel11
        '
        Me.Panel11.Name = "Panel11"
        '
        'Panel15
        '
        Me.Panel15.Name = "Panel15"
        '
        'Panel17
        '
        Me.Panel17.Name = "Panel17"
        '
        'Panel18
        '
        Me.Panel18.Name = "Panel18"
        '
        'Panel19
        '
        Me.Panel19.Name = "Panel19"
        '
        'Panel21
        '
        Me.Panel21.Name = "Panel21"
        '
        'pnlContent
        '
        Me.pnlContent.Name = "pnlContent"
        '
        'txth
        '
        Me.txth.Name = "txth"
        '
        'txtw
        '
        Me.txtw.Name = "txtw"
        '
        'lblMandantBearbeitenDescription
        '
        Me.lblMandantBearbeitenDescription.Name = "lblMandantBearbeitenDescription"
        '
        'Label16
        '
        Me.Label16.Name = "Label16"
        '
        'Label17
        '
        Me.Label17.Name = "Label17"
        '
        'Label33
        '
        Me.Label33.Name = "Label33"
        '
        'Label34
        '
        Me.Label34.Name = "Label34"
        '
        'Label57
        '
        Me.Label57.Name = "Label57"
        '
        'Label59
        '
        Me.Label59.Name = "Label59"
        '
        'Label73
        '
        Me.Label73.Name = "Label73"
        '
        'Label76
        '
        Me.Label76.Name = "Label76"
        '
        'Label77
        '
        Me.Label77.Name = "Label77"
        '
        'Label81
        '
        Me.Label81.Name = "Label81"
        '
        'Label84
        '
        Me.Label84.Name = "Label84"
        '
        'Label96
        '
        Me.Label96.Name = "Label96"
        '
        'Label104
        '
        Me.Label104.Name = "Label104"
        '
        'Label105
        '
        Me.Label105.Name = "Label105"
        '
        'Label106
        '
        Me.Label106.Name = "Label106"
        '
        'Label107
        '
        Me.Label107.Name = "Label107"
        '
        'Label109
        '
        Me.Label109.Name = "Label109"
        '
        'Label111
        '
        Me.Label111.Name = "Label111"
        '
        'Label112
        '
        Me.Label112.Name = "Label112"
        '
        'Label113
        '
        Me.Label113.Name = "Label113"
        '
        'Label114
        '
        Me.Label114.Name = "Label114"
        '
        'Label115
        '
        Me.Label115.Name = "Label115"
        '
        'Label116
        '
        Me.Label116.Name = "Label116"
        '
        'Label121
        '
        Me.Label121.Name = "Label121"
        '
        'Label123
        '
        Me.Label123.Name = "Label123"
        '
        'Label124
        '
        Me.Label124.Name = "Label124"
        '
        'Label125
        '
        Me.Label125.Name = "Label125"
        '
        'Label128
        '
        Me.Label128.Name = "Label128"
        '
        'Label135
        '
        Me.Label135.Name = "Label135"
        '
        'Label136
        '
        Me.Label136.Name = "Label136"
        '
        'Label142
        '
        Me.Label142.Name = "Label142"
        '
        'Label147
        '
        Me.Label147.Name = "Label147"
        '
        'Label148
        '
        Me.Label148.Name = "Label148"
        '
        'Label149
        '
        Me.Label149.Name = "Label149"
        '
        'Label159
        '
        Me.Label159.Name = "Label159"
        '
        'Label163
        '
        Me.Label163.Name = "Label163"
        '
        'Label164
        '
        Me.Label164.Name = "Label164"
        '
        'Label165
        '
        Me.Label165.Name = "Label165"
        '
        'Label166
        '
        Me.Label166.Name = "Label166"
        '
        'Label170
        '
        Me.Label170.Name = "Label170"
        '
        'Label171
        '
        Me.Label171.Name = "Label171"
        '
        'Label172
        '
        Me.Label172.Name = "Label172"
        '
        'Label173
        '
        Me.Label173.Name = "Label173"
        '
        'Label174
        '
        Me.Label174.Name = "Label174"
        '
        'Label175
        '
        Me.Label175.Name = "Label175"
        '
        'Label176
        '
        Me.Label176.Name = "Label176"
        '
        'Label177
        '
        Me.Label177.Name = "Label177"
        '
        'Label178
        '
        Me.Label178.Name = "Label178"
        '
        'Label179
        '
        Me.Label179.Name = "Label179"
        '
        'Label182
        '
        Me.Label182.Name = "Label182"
        '
        'Label183
        '
        Me.Label183.Name = "Label183"
        '
        'Label185
        '
        Me.Label185.Name = "Label185"
        '
        'Label186
        '
        Me.Label186.Name = "Label186"
        '
        'Label188
        '
        Me.Label188.Name = "Label188"
        '
        'Label189
        '
        Me.Label189.Name = "Label189"
        '
        'Label192
        '
        Me.Label192.Name = "Label192"
        '
        'Label193
        '
        Me.Label193.Name = "Label193"
        '
        'Label194
        '
        Me.Label194.Name = "Label194"
        '
        'Label195
        '
        Me.Label195.Name = "Label195"
        '
        'Label200
        '
        Me.Label200.Name = "Label200"
        '
        'Label202
        '
        Me.Label202.Name = "Label202"
        '
        'Label205
        '
        Me.Label205.Name = "Label205"
        '
        'Label206
        '
        Me.Label206.Name = "Label206"
        '
        'Label207
        '
        Me.Label207.Name = "Label207"
        '
        'Label208
        '
        Me.Label208.Name = "Label208"
        '
        'Label209
        '
        Me.Label209.Name = "Label209"
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = ""
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Benutzer"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 200
        '
        'dbCreator
        '
        Me.dbCreator.HeaderText = "dbcreator"
        Me.dbCreator.Name = "dbCreator"
        '
        'sysAdmin
        '
        Me.sysAdmin.HeaderText = "sysadmin"
        Me.sysAdmin.Name = "sysAdmin"
        '
        'db_reader
        '
        Me.db_reader.HeaderText = "db_datareader"
        Me.db_reader.Name = "db_reader"
        '
        'db_writer
        '
        Me.db_writer.HeaderText = "db_datawriter"
        Me.db_writer.Name = "db_writer"
        '
        'db_owner
        '
        Me.db_owner.HeaderText = "db_owner"
        Me.db_owner.Name = "db_owner"
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.Visible = False
        '
        'Benutzername
        '
        Me.Benutzername.HeaderText = "Benutzername"
        Me.Benutzername.Name = "Benutzername"
        Me.Benutzername.Width = 150
        '
        'Kennwort
        '
        Me.Kennwort.HeaderText = "Kennwort"
        Me.Kennwort.Name = "Kennwort"
        Me.Kennwort.Width = 120
        '
        'Verwalten
        '
        Me.Verwalten.HeaderText = "Verwalten"
        Me.Verwalten.Name = "Verwalten"
        '
        'Rechnen
        '
        Me.Rechnen.HeaderText = "Rechnen"
        Me.Rechnen.Name = "Rechnen"
        '
        'Admin
        '
        Me.Admin.HeaderText = "Admin"
        Me.Admin.Name = "Admin"
        '
        'grdEakteColListe
        '
        Me.grdEakteColListe.HeaderText = "Bericht"
        Me.grdEakteColListe.Name = "grdEakteColListe"
        Me.grdEakteColListe.ReadOnly = True
        Me.grdEakteColListe.Width = 200
        '
        'grdEakteColBeschreibung
        '
        Me.grdEakteColBeschreibung.HeaderText = "Beschreibung"
        Me.grdEakteColBeschreibung.Name = "grdEakteColBeschreibung"
        Me.grdEakteColBeschreibung.Width = 250
        '
        'grdEAkteColIndividuell
        '
        Me.grdEAkteColIndividuell.HeaderText = "Individuell"
        Me.grdEAkteColIndividuell.Name = "grdEAkteColIndividuell"
        '
        'ReportName
        '
        Me.ReportName.HeaderText = "Berichtsname"
        Me.ReportName.Name = "ReportName"
        Me.ReportName.Visible = False
        '
        'IEExportieren
        '
        Me.IEExportieren.HeaderText = "Auswahl"
        Me.IEExportieren.Name = "IEExportieren"
        Me.IEExportieren.Width = 60
        '
        'IEFeldname
        '
        Me.IEFeldname.HeaderText = "Feld"
        Me.IEFeldname.Name = "IEFeldname"
        Me.IEFeldname.ReadOnly = True
        Me.IEFeldname.Width = 250
        '
        'DBFeldName
        '
        Me.DBFeldName.HeaderText = "Datenbankfeld"
        Me.DBFeldName.Name = "DBFeldName"
        Me.DBFeldName.ReadOnly = True
        Me.DBFeldName.Width = 150
        '
        'TableName
        '
        Me.TableName.HeaderText = "Tabelle"
        Me.TableName.Name = "TableName"
        Me.TableName.ReadOnly = True
        '
        'FeldTyp
        '
        Me.FeldTyp.HeaderText = "Datentyp"
        Me.FeldTyp.Name = "FeldTyp"
        Me.FeldTyp.ReadOnly = True
        '
        'Nr
        '
        Me.Nr.HeaderText = "Nr"
        Me.Nr.Name = "Nr"
        Me.Nr.Width = 50
        '
        'Aktiv
        '
        Me.Aktiv.HeaderText = "Aktiv"
        Me.Aktiv.Name = "Aktiv"
        Me.Aktiv.Width = 50
        '
        'Beschreibung
        '
        Me.Beschreibung.HeaderText = "Beschreibung"
        Me.Beschreibung.Name = "Beschreibung"
        Me.Beschreibung.ReadOnly = True
        Me.Beschreibung.Width = 350
        '
        'Datei
        '
        Me.Datei.HeaderText = "Datei"
        Me.Datei.Name = "Datei"
        Me.Datei.ReadOnly = True
        Me.Datei.Width = 150
        '
        'Headline
        '
        Me.Headline.HeaderText = "Überschrift"
        Me.Headline.Name = "Headline"
        Me.Headline.Width = 150
        '
        'Version
        '
        Me.Version.HeaderText = "Version"
        Me.Version.Name = "Version"
        Me.Version.ReadOnly = True
        Me.Version.Width = 60
        '
        'colID
        '
        Me.colID.HeaderText = "ID"
        Me.colID.Name = "colID"
        Me.colID.Visible = False
        '
        'Jahr
        '
        Me.Jahr.HeaderText = "Jahr"
        Me.Jahr.Name = "Jahr"
        Me.Jahr.Width = 70
        '
        'Anzahl
        '
        Me.Anzahl.HeaderText = "Anzahl"
        Me.Anzahl.Name = "Anzahl"
        Me.Anzahl.Width = 70
        '
        'Zahlungen
        '
        Me.Zahlungen.HeaderText = "Zahlungen"
        Me.Zahlungen.Name = "Zahlungen"
        Me.Zahlungen.Width = 90
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.Visible = False
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Jahr"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.Width = 70
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Anzahl"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.Width = 70
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Zahlungen"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.Width = 90
        '
        'Alter
        '
        Me.Alter.HeaderText = "Alter"
        Me.Alter.Name = "Alter"
        Me.Alter.Width = 60
        '
        'TarifMann
        '
        Me.TarifMann.HeaderText = "Tarif Mann"
        Me.TarifMann.Name = "TarifMann"
        Me.TarifMann.Width = 90
        '
        'TarifFrau
        '
        Me.TarifFrau.HeaderText = "Tarif Frau"
        Me.TarifFrau.Name = "TarifFrau"
        Me.TarifFrau.Width = 90
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Jahre"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Width = 70
        '
        'cJubiUrlaubstage
        '
        Me.cJubiUrlaubstage.HeaderText = "Urlaubstage"
        Me.cJubiUrlaubstage.Name = "cJubiUrlaubstage"
        Me.cJubiUrlaubstage.Width = 90
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Betrag"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.Width = 100
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Jahr"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 80
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Faktor"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 80
        '
        'cJubiJahr
        '
        Me.cJubiJahr.HeaderText = "Jahre"
        Me.cJubiJahr.Name = "cJubiJahr"
        Me.cJubiJahr.Width = 70
        '
        'cUrlaubstage
        '
        Me.cUrlaubstage.HeaderText = "Urlaubstage"
        Me.cUrlaubstage.Name = "cUrlaubstage"
        Me.cUrlaubstage.Width = 90
        '
        'cJubiBetrag
        '
        Me.cJubiBetrag.HeaderText = "Betrag"
        Me.cJubiBetrag.Name = "cJubiBetrag"
        Me.cJubiBetrag.Width = 100
        '
        'cJubiZins
        '
        Me.cJubiZins.HeaderText = "Zins"
        Me.cJubiZins.Name = "cJubiZins"
        Me.cJubiZins.Width = 80
        '
        'cPrognoseId
        '
        Me.cPrognoseId.HeaderText = "ID"
        Me.cPrognoseId.Name = "cPrognoseId"
        Me.cPrognoseId.Visible = False
        '
        'cProgGueltig
        '
        Me.cProgGueltig.HeaderText = "gültig ab"
        Me.cProgGueltig.Name = "cProgGueltig"
        Me.cProgGueltig.Width = 90
        '
        'cProgAbBerStichtag
        '
        Me.cProgAbBerStichtag.HeaderText = "ab Berechnungsstichtag"
        Me.cProgAbBerStichtag.Name = "cProgAbBerStichtag"
        Me.cProgAbBerStichtag.Width = 90
        '
        'cProgProzent
        '
        Me.cProgProzent.HeaderText = "Wert"
        Me.cProgProzent.Name = "cProgProzent"
        Me.cProgProzent.Width = 70
        '
        'cProgArt
        '
        Me.cProgArt.HeaderText = "Art"
        Me.cProgArt.Items.AddRange(New Object() {"%", "EUR"})
        Me.cProgArt.Name = "cProgArt"
        Me.cProgArt.Width = 60
        '
        'cProgAktive
        '
        Me.cProgAktive.HeaderText = "Aktive"
        Me.cProgAktive.Name = "cProgAktive"
        Me.cProgAktive.Width = 60
        '
        'cProgLe
        '
        Me.cProgLe.HeaderText = "Leistungsempfänger"
        Me.cProgLe.Name = "cProgLe"
        Me.cProgLe.Width = 110
        '
        'cProgBeihilfe
        '
        Me.cProgBeihilfe.HeaderText = "Beihilfe"
        Me.cProgBeihilfe.Name = "cProgBeihilfe"
        Me.cProgBeihilfe.Width = 60
        '
        'cProgVersorgungsart
        '
        Me.cProgVersorgungsart.HeaderText = "Versorgungsart"
        Me.cProgVersorgungsart.Items.AddRange(New Object() {"Beamtenversorgung", "Dynamik", "Kapitalzusage"})
        Me.cProgVersorgungsart.Name = "cProgVersorgungsart"
        Me.cProgVersorgungsart.Width = 130
        '
        'colStichtag
        '
        Me.colStichtag.HeaderText = "Stichtag"
        Me.colStichtag.Name = "colStichtag"
        '
        'colAlterAmSt
        '
        Me.colAlterAmSt.HeaderText = "Alter"
        Me.colAlterAmSt.Name = "colAlterAmSt"
        '
        'colLiqGesamt
        '
        Me.colLiqGesamt.HeaderText = "Gesamt"
        Me.colLiqGesamt.Name = "colLiqGesamt"
        '
        'colLiqAR
        '
        Me.colLiqAR.HeaderText = "AR"
        Me.colLiqAR.Name = "colLiqAR"
        '
        'colLiqIR
        '
        Me.colLiqIR.HeaderText = "IR"
        Me.colLiqIR.Name = "colLiqIR"
        '
        'colLiqHR
        '
        Me.colLiqHR.HeaderText = "HR"
        Me.colLiqHR.Name = "colLiqHR"
        '
        'colLiqJub
        '
        Me.colLiqJub.HeaderText = "Jubiläum"
        Me.colLiqJub.Name = "colLiqJub"
        '
        'colLiqATZ
        '
        Me.colLiqATZ.HeaderText = "ATZ"
        Me.colLiqATZ.Name = "colLiqATZ"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = ""
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = ""
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = ""
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.HeaderText = ""
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        '
        'DataGridViewCheckBoxColumn2
        '
        Me.DataGridViewCheckBoxColumn2.HeaderText = ""
        Me.DataGridViewCheckBoxColumn2.Name = "DataGridViewCheckBoxColumn2"
        '
        'DataGridViewCheckBoxColumn3
        '
        Me.DataGridViewCheckBoxColumn3.HeaderText = ""
        Me.DataGridViewCheckBoxColumn3.Name = "DataGridViewCheckBoxColumn3"
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Zins"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        '
        'HelpProvider1
        '
        '
        'ToolTip1
        '
        '
        'bwImpExp
        '
        '
        'bwInitialize
        '
        '
        'apiStates
        '
        '
        'StatusStripInfo
        '
        Me.StatusStripInfo.Name = "StatusStripInfo"
        Me.StatusStripInfo.Text = ""
        '
        'StatusStripMeldung
        '
        Me.StatusStripMeldung.Name = "StatusStripMeldung"
        Me.StatusStripMeldung.Text = ""
        '
        'StatusStripDatenbank
        '
        Me.StatusStripDatenbank.Name = "StatusStripDatenbank"
        Me.StatusStripDatenbank.Text = ""
        '
        'txtListenDaten
        '
        Me.txtListenDaten.Name = "txtListenDaten"
        Me.txtListenDaten.Text = ""
        '
        'BottomToolStripPanel
        '
        Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        '
        'ContentPanel
        '
        Me.ContentPanel.Name = "ContentPanel"
        '
        'lblApi
        '
        Me.lblApi.Name = "lblApi"
        Me.lblApi.Text = ""
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusStripInfo, Me.StatusStripMeldung, Me.StatusStripDatenbank, Me.txtListenDaten, Me.lblApi, Me.StatusStripLockedIcon, Me.StatusStripUnlockedIcon, Me.ToolStripProgressBar1})
        '
        'StatusStripLockedIcon
        '
        Me.StatusStripLockedIcon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StatusStripLockedIcon.Image = CType(resources.GetObject("StatusStripLockedIcon.Image"), System.Drawing.Image)
        Me.StatusStripLockedIcon.Name = "StatusStripLockedIcon"
        '
        'StatusStripUnlockedIcon
        '
        Me.StatusStripUnlockedIcon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StatusStripUnlockedIcon.Image = CType(resources.GetObject("StatusStripUnlockedIcon.Image"), System.Drawing.Image)
        Me.StatusStripUnlockedIcon.Name = "StatusStripUnlockedIcon"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProgram, Me.mnuBestand, Me.mnuMandant, Me.mnuPerson, Me.mnuDrucken, Me.mnuAuswertung, Me.mnuExtras, Me.mnuSystem, Me.mnuSQLServer, Me.menUebertragung, Me.mnuHilfe})
        '
        'mnuProgram
        '
        Me.mnuProgram.Name = "mnuProgram"
        Me.mnuProgram.Text = "Programm"
        Me.mnuProgram.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptionen, Me.mnuOptZoom, Me.mnuInstUndEinst, Me.sepATZ, Me.mnuATZMaske, Me.PAToolStripMenuItem, Me.mnuProgrammSeparator, Me.mnuProgrammBeenden})
        '
        'mnuOptionen
        '
        Me.mnuOptionen.Name = "mnuOptionen"
        Me.mnuOptionen.Text = "Optionen"
        '
        'mnuOptZoom
        '
        Me.mnuOptZoom.Name = "mnuOptZoom"
        Me.mnuOptZoom.Text = "Zoom"
        Me.mnuOptZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuZoom100, Me.mnuZoom150, Me.mnuZoom200})
        '
        'mnuZoom100
        '
        Me.mnuZoom100.Name = "mnuZoom100"
        Me.mnuZoom100.Text = "100 %"
        '
        'mnuZoom150
        '
        Me.mnuZoom150.Name = "mnuZoom150"
        Me.mnuZoom150.Text = "150 %"
        '
        'mnuZoom200
        '
        Me.mnuZoom200.Name = "mnuZoom200"
        Me.mnuZoom200.Text = "200 %"
        '
        'mnuInstUndEinst
        '
        Me.mnuInstUndEinst.Name = "mnuInstUndEinst"
        Me.mnuInstUndEinst.Text = "Installation und Einstellungen"
        Me.mnuInstUndEinst.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEinstellungen, Me.InstallationÜberprüfenToolStripMenuItem})
        '
        'mnuEinstellungen
        '
        Me.mnuEinstellungen.Name = "mnuEinstellungen"
        Me.mnuEinstellungen.Text = "Einstellungen"
        '
        'InstallationÜberprüfenToolStripMenuItem
        '
        Me.InstallationÜberprüfenToolStripMenuItem.Name = "InstallationÜberprüfenToolStripMenuItem"
        Me.InstallationÜberprüfenToolStripMenuItem.Text = "Installation überprüfen"
        '
        'sepATZ
        '
        Me.sepATZ.Name = "sepATZ"
        '
        'mnuATZMaske
        '
        Me.mnuATZMaske.Name = "mnuATZMaske"
        Me.mnuATZMaske.Text = "ATZ-Maske"
        '
        'PAToolStripMenuItem
        '
        Me.PAToolStripMenuItem.Name = "PAToolStripMenuItem"
        Me.PAToolStripMenuItem.Text = "PA"
        '
        'mnuProgrammSeparator
        '
        Me.mnuProgrammSeparator.Name = "mnuProgrammSeparator"
        '
        'mnuProgrammBeenden
        '
        Me.mnuProgrammBeenden.Name = "mnuProgrammBeenden"
        Me.mnuProgrammBeenden.Text = "Beenden"
        '
        'mnuBestand
        '
        Me.mnuBestand.Name = "mnuBestand"
        Me.mnuBestand.Text = "Bestand"
        Me.mnuBestand.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDBOpen, Me.mnuACCNeuerBestand, Me.mnuDBSichern, Me.mnuDBWiederherstellen, Me.mnuDBKomprimieren, Me.mnuRepair, Me.mnuSeparatorBestBer, Me.mnuBestandBerechnen, Me.mnuBestandBerechnenZurListe, Me.mnuVektorenBerechnen, Me.mnuBerechnungZA, Me.mnuBestandDrucken, Me.mnuGutachtenSeparator, Me.mnuGutachtenErstellen, Me.ToolStripSeparator22, Me.mnuImportExport, Me.mnuImportExportNeu, Me.menBestandMassenAenderungen, Me.mnuRentenDynamisieren, Me.mnuBestandsanalyse, Me.mnuPlanungsBaustein, Me.mnuExportbaustein, Me.sepEvtenor, Me.mnuEvtenor, Me.mnuBestandDeleteSep, Me.mnuBestandDeletePersonen, Me.mnuBestandDeleteMandanten})
        '
        'mnuDBOpen
        '
        Me.mnuDBOpen.Name = "mnuDBOpen"
        Me.mnuDBOpen.Text = "Bestand öffnen"
        '
        'mnuACCNeuerBestand
        '
        Me.mnuACCNeuerBestand.Name = "mnuACCNeuerBestand"
        Me.mnuACCNeuerBestand.Text = "Neuen Bestand anlegen"
        '
        'mnuDBSichern
        '
        Me.mnuDBSichern.Name = "mnuDBSichern"
        Me.mnuDBSichern.Text = "Sichern"
        '
        'mnuDBWiederherstellen
        '
        Me.mnuDBWiederherstellen.Name = "mnuDBWiederherstellen"
        Me.mnuDBWiederherstellen.Text = "Wiederherstellen"
        '
        'mnuDBKomprimieren
        '
        Me.mnuDBKomprimieren.Name = "mnuDBKomprimieren"
        Me.mnuDBKomprimieren.Text = "Komprimieren"
        '
        'mnuRepair
        '
        Me.mnuRepair.Name = "mnuRepair"
        Me.mnuRepair.Text = "Reparieren"
        Me.mnuRepair.Visible = False
        '
        'mnuSeparatorBestBer
        '
        Me.mnuSeparatorBestBer.Name = "mnuSeparatorBestBer"
        '
        'mnuBestandBerechnen
        '
        Me.mnuBestandBerechnen.Name = "mnuBestandBerechnen"
        Me.mnuBestandBerechnen.Text = "Bestand berechnen"
        '
        'mnuBestandBerechnenZurListe
        '
        Me.mnuBestandBerechnenZurListe.Name = "mnuBestandBerechnenZurListe"
        Me.mnuBestandBerechnenZurListe.Text = "Berechnung: zur Liste"
        '
        'mnuVektorenBerechnen
        '
        Me.mnuVektorenBerechnen.Name = "mnuVektorenBerechnen"
        Me.mnuVektorenBerechnen.Text = "Vektoren berechnen"
        '
        'mnuBerechnungZA
        '
        Me.mnuBerechnungZA.Name = "mnuBerechnungZA"
        Me.mnuBerechnungZA.Text = "Ermittlung Zinsanteil Variante Vorjahr"
        '
        'mnuBestandDrucken
        '
        Me.mnuBestandDrucken.Name = "mnuBestandDrucken"
        Me.mnuBestandDrucken.Text = "Bestand drucken"
        '
        'mnuGutachtenSeparator
        '
        Me.mnuGutachtenSeparator.Name = "mnuGutachtenSeparator"
        '
        'mnuGutachtenErstellen
        '
        Me.mnuGutachtenErstellen.Name = "mnuGutachtenErstellen"
        Me.mnuGutachtenErstellen.Text = "Gutachten erstellen"
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        '
        'mnuImportExport
        '
        Me.mnuImportExport.Name = "mnuImportExport"
        Me.mnuImportExport.Text = "Import/Export"
        Me.mnuImportExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUniversalschnittstelleToolStripMenuItem, Me.mnuBSS, Me.mnuDatenAusHPR4Importieren})
        '
        'mnuUniversalschnittstelleToolStripMenuItem
        '
        Me.mnuUniversalschnittstelleToolStripMenuItem.Name = "mnuUniversalschnittstelleToolStripMenuItem"
        Me.mnuUniversalschnittstelleToolStripMenuItem.Text = "Universalschnittstelle"
        '
        'mnuBSS
        '
        Me.mnuBSS.Name = "mnuBSS"
        Me.mnuBSS.Text = "Beamtenschnittstelle"
        '
        'mnuDatenAusHPR4Importieren
        '
        Me.mnuDatenAusHPR4Importieren.Name = "mnuDatenAusHPR4Importieren"
        Me.mnuDatenAusHPR4Importieren.Text = "Daten aus HPR4 importieren"
        '
        'mnuImportExportNeu
        '
        Me.mnuImportExportNeu.Name = "mnuImportExportNeu"
        Me.mnuImportExportNeu.Text = "Import/Export"
        '
        'menBestandMassenAenderungen
        '
        Me.menBestandMassenAenderungen.Name = "menBestandMassenAenderungen"
        Me.menBestandMassenAenderungen.Text = "Massen-Änderungen"
        '
        'mnuRentenDynamisieren
        '
        Me.mnuRentenDynamisieren.Name = "mnuRentenDynamisieren"
        Me.mnuRentenDynamisieren.Text = "Renten dynamisieren"
        '
        'mnuBestandsanalyse
        '
        Me.mnuBestandsanalyse.Name = "mnuBestandsanalyse"
        Me.mnuBestandsanalyse.Text = "Bestandsanalyse"
        '
        'mnuPlanungsBaustein
        '
        Me.mnuPlanungsBaustein.Name = "mnuPlanungsBaustein"
        Me.mnuPlanungsBaustein.Text = "Planungsbaustein"
        '
        'mnuExportbaustein
        '
        Me.mnuExportbaustein.Name = "mnuExportbaustein"
        Me.mnuExportbaustein.Text = "Exportbaustein"
        '
        'sepEvtenor
        '
        Me.sepEvtenor.Name = "sepEvtenor"
        '
        'mnuEvtenor
        '
        Me.mnuEvtenor.Name = "mnuEvtenor"
        Me.mnuEvtenor.Text = "Evtenor-Analyse"
        '
        'mnuBestandDeleteSep
        '
        Me.mnuBestandDeleteSep.Name = "mnuBestandDeleteSep"
        Me.mnuBestandDeleteSep.Visible = False
        '
        'mnuBestandDeletePersonen
        '
        Me.mnuBestandDeletePersonen.Name = "mnuBestandDeletePersonen"
        Me.mnuBestandDeletePersonen.Text = "Alle Personen löschen"
        Me.mnuBestandDeletePersonen.Visible = False
        '
        'mnuBestandDeleteMandanten
        '
        Me.mnuBestandDeleteMandanten.Name = "mnuBestandDeleteMandanten"
        Me.mnuBestandDeleteMandanten.Text = "Alle Mandanten löschen"
        Me.mnuBestandDeleteMandanten.Visible = False
        '
        'mnuMandant
        '
        Me.mnuMandant.Name = "mnuMandant"
        Me.mnuMandant.Text = "Mandant"
        Me.mnuMandant.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMandantHinzufügen, Me.mnuMandantKopieren, Me.mnuMandantDelete, Me.mnuMandantSuchen, Me.mnuMandantPersonenInsert, Me.mnuBerechnenSepMa, Me.mnuMandantBerechnen, Me.mnuMandantBerechnZurListe, Me.mnuVekBerMandant, Me.mnuMandantDrucken, Me.mnuMandantEakteGutachtenSep, Me.mnuMandantEAkte, Me.mnuMandantGutachten})
        '
        'mnuMandantHinzufügen
        '
        Me.mnuMandantHinzufügen.Name = "mnuMandantHinzufügen"
        Me.mnuMandantHinzufügen.Text = "Neuer Mandant"
        '
        'mnuMandantKopieren
        '
        Me.mnuMandantKopieren.Name = "mnuMandantKopieren"
        Me.mnuMandantKopieren.Text = "Mandant kopieren"
        '
        'mnuMandantDelete
        '
        Me.mnuMandantDelete.Name = "mnuMandantDelete"
        Me.mnuMandantDelete.Text = "Mandant löschen"
        '
        'mnuMandantSuchen
        '
        Me.mnuMandantSuchen.Name = "mnuMandantSuchen"
        Me.mnuMandantSuchen.Text = "Mandant suchen"
        '
        'mnuMandantPersonenInsert
        '
        Me.mnuMandantPersonenInsert.Name = "mnuMandantPersonenInsert"
        Me.mnuMandantPersonenInsert.Text = "Personen einfügen"
        '
        'mnuBerechnenSepMa
        '
        Me.mnuBerechnenSepMa.Name = "mnuBerechnenSepMa"
        '
        'mnuMandantBerechnen
        '
        Me.mnuMandantBerechnen.Name = "mnuMandantBerechnen"
        Me.mnuMandantBerechnen.Text = "Mandant berechnen"
        '
        'mnuMandantBerechnZurListe
        '
        Me.mnuMandantBerechnZurListe.Name = "mnuMandantBerechnZurListe"
        Me.mnuMandantBerechnZurListe.Text = "Berechnung: zur Liste"
        '
        'mnuVekBerMandant
        '
        Me.mnuVekBerMandant.Name = "mnuVekBerMandant"
        Me.mnuVekBerMandant.Text = "Vektoren berechnen"
        '
        'mnuMandantDrucken
        '
        Me.mnuMandantDrucken.Name = "mnuMandantDrucken"
        Me.mnuMandantDrucken.Text = "Mandant drucken"
        '
        'mnuMandantEakteGutachtenSep
        '
        Me.mnuMandantEakteGutachtenSep.Name = "mnuMandantEakteGutachtenSep"
        '
        'mnuMandantEAkte
        '
        Me.mnuMandantEAkte.Name = "mnuMandantEAkte"
        Me.mnuMandantEAkte.Text = "E-Akte"
        '
        'mnuMandantGutachten
        '
        Me.mnuMandantGutachten.Name = "mnuMandantGutachten"
        Me.mnuMandantGutachten.Text = "Gutachten"
        '
        'mnuPerson
        '
        Me.mnuPerson.Name = "mnuPerson"
        Me.mnuPerson.Text = "Person"
        Me.mnuPerson.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPersonNeu, Me.mnuPersonNeuKopie, Me.mnuPersonDelete, Me.mnuPersonSuchen, Me.mnuPersonSuchenZurListe, Me.mnuPersonBerechnen, Me.mnuPersonDrucken})
        '
        'mnuPersonNeu
        '
        Me.mnuPersonNeu.Name = "mnuPersonNeu"
        Me.mnuPersonNeu.Text = "Neue Person"
        '
        'mnuPersonNeuKopie
        '
        Me.mnuPersonNeuKopie.Name = "mnuPersonNeuKopie"
        Me.mnuPersonNeuKopie.Text = "Neue Person als Kopie"
        '
        'mnuPersonDelete
        '
        Me.mnuPersonDelete.Name = "mnuPersonDelete"
        Me.mnuPersonDelete.Text = "Person löschen"
        '
        'mnuPersonSuchen
        '
        Me.mnuPersonSuchen.Name = "mnuPersonSuchen"
        Me.mnuPersonSuchen.Text = "Person suchen"
        '
        'mnuPersonSuchenZurListe
        '
        Me.mnuPersonSuchenZurListe.Name = "mnuPersonSuchenZurListe"
        Me.mnuPersonSuchenZurListe.Text = "Suche: zur Liste"
        '
        'mnuPersonBerechnen
        '
        Me.mnuPersonBerechnen.Name = "mnuPersonBerechnen"
        Me.mnuPersonBerechnen.Text = "Person berechnen"
        '
        'mnuPersonDrucken
        '
        Me.mnuPersonDrucken.Name = "mnuPersonDrucken"
        Me.mnuPersonDrucken.Text = "Person drucken"
        '
        'mnuDrucken
        '
        Me.mnuDrucken.Name = "mnuDrucken"
        Me.mnuDrucken.Text = "Drucken"
        Me.mnuDrucken.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDruckenBestand, Me.mnuDruckenMandant, Me.mnuDruckenPerson})
        '
        'mnuDruckenBestand
        '
        Me.mnuDruckenBestand.Name = "mnuDruckenBestand"
        Me.mnuDruckenBestand.Text = "Bestand"
        '
        'mnuDruckenMandant
        '
        Me.mnuDruckenMandant.Name = "mnuDruckenMandant"
        Me.mnuDruckenMandant.Text = "Mandant"
        '
        'mnuDruckenPerson
        '
        Me.mnuDruckenPerson.Name = "mnuDruckenPerson"
        Me.mnuDruckenPerson.Text = "Person"
        '
        'mnuAuswertung
        '
        Me.mnuAuswertung.Name = "mnuAuswertung"
        Me.mnuAuswertung.Text = "Auswertung"
        Me.mnuAuswertung.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAuswBestandsEntw, Me.mnuAuswProduktaufteilung})
        '
        'mnuAuswBestandsEntw
        '
        Me.mnuAuswBestandsEntw.Name = "mnuAuswBestandsEntw"
        Me.mnuAuswBestandsEntw.Text = "Bestandsentwicklung"
        '
        'mnuAuswProduktaufteilung
        '
        Me.mnuAuswProduktaufteilung.Name = "mnuAuswProduktaufteilung"
        Me.mnuAuswProduktaufteilung.Text = "Produktaufteilung"
        '
        'mnuExtras
        '
        Me.mnuExtras.Name = "mnuExtras"
        Me.mnuExtras.Text = "Extras"
        Me.mnuExtras.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVerrentungsFaktoren, Me.mnuBausteine, Me.mnuTORLALINBausteineHochrechnung, Me.mnuTORLALINCheckIR, Me.mnuEliQaExport})
        '
        'mnuVerrentungsFaktoren
        '
        Me.mnuVerrentungsFaktoren.Name = "mnuVerrentungsFaktoren"
        Me.mnuVerrentungsFaktoren.Text = "Verrentungsfaktoren"
        '
        'mnuBausteine
        '
        Me.mnuBausteine.Name = "mnuBausteine"
        Me.mnuBausteine.Text = "Bausteine"
        '
        'mnuTORLALINBausteineHochrechnung
        '
        Me.mnuTORLALINBausteineHochrechnung.Name = "mnuTORLALINBausteineHochrechnung"
        Me.mnuTORLALINBausteineHochrechnung.Text = "Bausteine Hochrechnung"
        '
        'mnuTORLALINCheckIR
        '
        Me.mnuTORLALINCheckIR.Name = "mnuTORLALINCheckIR"
        Me.mnuTORLALINCheckIR.Text = "Prüfung IR"
        '
        'mnuEliQaExport
        '
        Me.mnuEliQaExport.Name = "mnuEliQaExport"
        Me.mnuEliQaExport.Text = "EliQa-Export"
        '
        'mnuSystem
        '
        Me.mnuSystem.Name = "mnuSystem"
        Me.mnuSystem.Text = "System"
        Me.mnuSystem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRechenGrundLagen, Me.mnuBeihilfe, Me.mnuPrognose, Me.mnuRTmod, Me.mnuRichtTafeln, Me.mnuSystemJubiDaten, Me.mnuImportRG, Me.mnuImpRG, Me.ToolStripSeparator41, Me.mnuDatenbankKennwort, Me.mnuBenutzerverwaltung, Me.mnuBenutzerKennwortAendern, Me.mnuSperrungloeschen, Me.mnuParameterElAkte, Me.mnuReports, Me.mnuLizenz})
        '
        'mnuRechenGrundLagen
        '
        Me.mnuRechenGrundLagen.Name = "mnuRechenGrundLagen"
        Me.mnuRechenGrundLagen.Text = "Rechengrundlagen"
        '
        'mnuBeihilfe
        '
        Me.mnuBeihilfe.Name = "mnuBeihilfe"
        Me.mnuBeihilfe.Text = "Beihilfe"
        '
        'mnuPrognose
        '
        Me.mnuPrognose.Name = "mnuPrognose"
        Me.mnuPrognose.Text = "Prognose"
        '
        'mnuRTmod
        '
        Me.mnuRTmod.Name = "mnuRTmod"
        Me.mnuRTmod.Text = "Richttafel-Modifikation"
        '
        'mnuRichtTafeln
        '
        Me.mnuRichtTafeln.Name = "mnuRichtTafeln"
        Me.mnuRichtTafeln.Text = "Richttafeln"
        Me.mnuRichtTafeln.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRichtTafelnBearbeiten, Me.mnuRichtTafelnSichern, Me.mnuRichtTafelnWiederherstellen, Me.mnuRichtTafelnImport})
        '
        'mnuRichtTafelnBearbeiten
        '
        Me.mnuRichtTafelnBearbeiten.Name = "mnuRichtTafelnBearbeiten"
        Me.mnuRichtTafelnBearbeiten.Text = "Bearbeiten"
        '
        'mnuRichtTafelnSichern
        '
        Me.mnuRichtTafelnSichern.Name = "mnuRichtTafelnSichern"
        Me.mnuRichtTafelnSichern.Text = "Sichern"
        '
        'mnuRichtTafelnWiederherstellen
        '
        Me.mnuRichtTafelnWiederherstellen.Name = "mnuRichtTafelnWiederherstellen"
        Me.mnuRichtTafelnWiederherstellen.Text = "Wiederherstellen"
        '
        'mnuRichtTafelnImport
        '
        Me.mnuRichtTafelnImport.Name = "mnuRichtTafelnImport"
        Me.mnuRichtTafelnImport.Text = "Individuelle Richttafeln importieren"
        '
        'mnuSystemJubiDaten
        '
        Me.mnuSystemJubiDaten.Name = "mnuSystemJubiDaten"
        Me.mnuSystemJubiDaten.Text = "Jubiläumsdaten"
        '
        'mnuImportRG
        '
        Me.mnuImportRG.Name = "mnuImportRG"
        '
        'mnuImpRG
        '
        Me.mnuImpRG.Name = "mnuImpRG"
        Me.mnuImpRG.Text = "Rechengrundlagen importieren"
        '
        'ToolStripSeparator41
        '
        Me.ToolStripSeparator41.Name = "ToolStripSeparator41"
        '
        'mnuDatenbankKennwort
        '
        Me.mnuDatenbankKennwort.Name = "mnuDatenbankKennwort"
        Me.mnuDatenbankKennwort.Text = "Datenbank-Kennwort"
        '
        'mnuBenutzerverwaltung
        '
        Me.mnuBenutzerverwaltung.Name = "mnuBenutzerverwaltung"
        Me.mnuBenutzerverwaltung.Text = "Benutzerverwaltung"
        '
        'mnuBenutzerKennwortAendern
        '
        Me.mnuBenutzerKennwortAendern.Name = "mnuBenutzerKennwortAendern"
        Me.mnuBenutzerKennwortAendern.Text = "Benutzer-Kennwort ändern"
        '
        'mnuSperrungloeschen
        '
        Me.mnuSperrungloeschen.Name = "mnuSperrungloeschen"
        Me.mnuSperrungloeschen.Text = "Sperrung löschen"
        '
        'mnuParameterElAkte
        '
        Me.mnuParameterElAkte.Name = "mnuParameterElAkte"
        Me.mnuParameterElAkte.Text = "Parameter E-Akte"
        '
        'mnuReports
        '
        Me.mnuReports.Name = "mnuReports"
        Me.mnuReports.Text = "Berichte"
        '
        'mnuLizenz
        '
        Me.mnuLizenz.Name = "mnuLizenz"
        Me.mnuLizenz.Text = "Lizenz"
        '
        'mnuSQLServer
        '
        Me.mnuSQLServer.Name = "mnuSQLServer"
        Me.mnuSQLServer.Text = "SQL-Server"
        Me.mnuSQLServer.Visible = False
        Me.mnuSQLServer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSQLServerLogin, Me.mnuSQLBestandOpen, Me.mnuNeuerSQLServerBestand, Me.mnuSQLServerDBAnlegen, Me.mnuSQLDatenAusACC, Me.mnuSQLServerChangePWD, Me.mnuSQLKillDB})
        '
        'mnuSQLServerLogin
        '
        Me.mnuSQLServerLogin.Name = "mnuSQLServerLogin"
        Me.mnuSQLServerLogin.Text = "Anmelden"
        '
        'mnuSQLBestandOpen
        '
        Me.mnuSQLBestandOpen.Name = "mnuSQLBestandOpen"
        Me.mnuSQLBestandOpen.Text = "SQL-Bestand öffnen"
        '
        'mnuSQLServerDBAnlegen
        '
        Me.mnuSQLServerDBAnlegen.Name = "mnuSQLServerDBAnlegen"
        Me.mnuSQLServerDBAnlegen.Text = "Datenbank anlegen"
        '
        'mnuSQLDatenAusACC
        '
        Me.mnuSQLDatenAusACC.Name = "mnuSQLDatenAusACC"
        Me.mnuSQLDatenAusACC.Text = "Daten aus Access übernehmen"
        '
        'mnuSQLServerChangePWD
        '
        Me.mnuSQLServerChangePWD.Name = "mnuSQLServerChangePWD"
        Me.mnuSQLServerChangePWD.Text = "Kennwort ändern"
        '
        'mnuSQLKillDB
        '
        Me.mnuSQLKillDB.Name = "mnuSQLKillDB"
        Me.mnuSQLKillDB.Text = "Bestand löschen"
        '
        'menUebertragung
        '
        Me.menUebertragung.Name = "menUebertragung"
        Me.menUebertragung.Text = "Übertragung"
        Me.menUebertragung.Visible = False
        Me.menUebertragung.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menSend, Me.menReceive, Me.ToolStripSeparator44, Me.menStartAutomation, Me.menParameter, Me.menBenutzerverwaltung, Me.menStatistics})
        '
        'menSend
        '
        Me.menSend.Name = "menSend"
        Me.menSend.Text = "Senden"
        '
        'menReceive
        '
        Me.menReceive.Name = "menReceive"
        Me.menReceive.Text = "Empfangen"
        '
        'ToolStripSeparator44
        '
        Me.ToolStripSeparator44.Name = "ToolStripSeparator44"
        '
        'menStartAutomation
        '
        Me.menStartAutomation.Name = "menStartAutomation"
        Me.menStartAutomation.Text = "Automatisierung starten"
        '
        'menParameter
        '
        Me.menParameter.Name = "menParameter"
        Me.menParameter.Text = "Parameter"
        '
        'menBenutzerverwaltung
        '
        Me.menBenutzerverwaltung.Name = "menBenutzerverwaltung"
        Me.menBenutzerverwaltung.Text = "Benutzerverwaltung"
        '
        'menStatistics
        '
        Me.menStatistics.Name = "menStatistics"
        Me.menStatistics.Text = "Statistiken"
        '
        'mnuHilfe
        '
        Me.mnuHilfe.Name = "mnuHilfe"
        Me.mnuHilfe.Text = "Hilfe"
        Me.mnuHilfe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SuchenInDerHilfeToolStripMenuItem, Me.mnuInfo, Me.mnuHilfeSupport, Me.ToolStripSeparator45, Me.tlUpdate, Me.mnuAktOhneInt, Me.mnuUpdateRuntime})
        '
        'mnuInfo
        '
        Me.mnuInfo.Name = "mnuInfo"
        Me.mnuInfo.Text = "Info über HPR Pensionsrückstellung"
        '
        'mnuHilfeSupport
        '
        Me.mnuHilfeSupport.Name = "mnuHilfeSupport"
        Me.mnuHilfeSupport.Text = "Supportanfrage"
        '
        'ToolStripSeparator45
        '
        Me.ToolStripSeparator45.Name = "ToolStripSeparator45"
        '
        'tlUpdate
        '
        Me.tlUpdate.Name = "tlUpdate"
        Me.tlUpdate.Text = "Update"
        '
        'mnuAktOhneInt
        '
        Me.mnuAktOhneInt.Name = "mnuAktOhneInt"
        Me.mnuAktOhneInt.Text = "Aktualisieren ohne Internet"
        '
        'mnuUpdateRuntime
        '
        Me.mnuUpdateRuntime.Name = "mnuUpdateRuntime"
        Me.mnuUpdateRuntime.Text = "Runtime-Update"
        Me.mnuUpdateRuntime.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolMandantNeu, Me.toolPersonNeu, Me.toolNeuePersonKopieren, Me.toolSave, Me.toolDelete, Me.toolAbbrechen, Me.tlSeparatorDBACCESS, Me.toolDrucken, Me.toolBerechnen, Me.tlSeparatorKennwort, Me.tlRechengrundlagen, Me.cmdPersonenSuchen, Me.ToolStripSeparator38, Me.strBewertung, Me.lblUsers, Me.statusBundesland, Me.statusBesTab})
        '
        'toolMandantNeu
        '
        Me.toolMandantNeu.Name = "toolMandantNeu"
        Me.toolMandantNeu.Text = "Neuer Mandant"
        Me.toolMandantNeu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolPersonNeu
        '
        Me.toolPersonNeu.Name = "toolPersonNeu"
        Me.toolPersonNeu.Text = "Neue Person"
        Me.toolPersonNeu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolNeuePersonKopieren
        '
        Me.toolNeuePersonKopieren.Name = "toolNeuePersonKopieren"
        Me.toolNeuePersonKopieren.Text = "Neue Person als Kopie"
        Me.toolNeuePersonKopieren.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolSave
        '
        Me.toolSave.Name = "toolSave"
        Me.toolSave.Text = "Speichern"
        Me.toolSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolDelete
        '
        Me.toolDelete.Name = "toolDelete"
        Me.toolDelete.Text = "Löschen"
        Me.toolDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolAbbrechen
        '
        Me.toolAbbrechen.Name = "toolAbbrechen"
        Me.toolAbbrechen.Text = "Abbrechen"
        Me.toolAbbrechen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlSeparatorDBACCESS
        '
        Me.tlSeparatorDBACCESS.Name = "tlSeparatorDBACCESS"
        '
        'toolDrucken
        '
        Me.toolDrucken.Name = "toolDrucken"
        Me.toolDrucken.Text = "Drucken"
        Me.toolDrucken.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolBerechnen
        '
        Me.toolBerechnen.Name = "toolBerechnen"
        Me.toolBerechnen.Text = "Berechnen"
        Me.toolBerechnen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlSeparatorKennwort
        '
        Me.tlSeparatorKennwort.Name = "tlSeparatorKennwort"
        '
        'tlRechengrundlagen
        '
        Me.tlRechengrundlagen.Name = "tlRechengrundlagen"
        Me.tlRechengrundlagen.Text = "Rechengrundlagen"
        Me.tlRechengrundlagen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'cmdPersonenSuchen
        '
        Me.cmdPersonenSuchen.Name = "cmdPersonenSuchen"
        Me.cmdPersonenSuchen.Text = "Personen suchen"
        Me.cmdPersonenSuchen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'ToolStripSeparator38
        '
        Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
        '
        'strBewertung
        '
        Me.strBewertung.Name = "strBewertung"
        Me.strBewertung.Text = "Verfahren:"
        '
        'lblUsers
        '
        Me.lblUsers.Name = "lblUsers"
        Me.lblUsers.Text = "aktive Benutzer:"
        '
        'statusBundesland
        '
        Me.statusBundesland.Name = "statusBundesland"
        Me.statusBundesland.Text = ""
        '
        'statusBesTab
        '
        Me.statusBesTab.Name = "statusBesTab"
        Me.statusBesTab.Text = ""
        '
        'toolBarEakte
        '
        Me.toolBarEakte.Name = "toolBarEakte"
        Me.toolBarEakte.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlEakteSave, Me.tlEakteSaveRemove, Me.tlEakteAbbrechen, Me.tlEakteOpenFile, Me.tlEakteScannen, Me.tlEakteSeiteLoeschen, Me.tlEakteFirst, Me.tlEaktePrev, Me.tbxCurrentImageIndex, Me.ToolStripLabel1, Me.tbxTotalImageNum, Me.tlEakteNext, Me.tlEakteLast, Me.tlEakteZoomIn, Me.tlEakteZoomOut, Me.tlEakteFitToWidth, Me.tlEakteFitToHeight, Me.tlEakteRotateLeft, Me.tlEakteRotateRight})
        '
        'tlEakteSave
        '
        Me.tlEakteSave.Name = "tlEakteSave"
        Me.tlEakteSave.Text = "Speichern"
        Me.tlEakteSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteSaveRemove
        '
        Me.tlEakteSaveRemove.Name = "tlEakteSaveRemove"
        Me.tlEakteSaveRemove.Text = "Speichern und Datei löschen"
        Me.tlEakteSaveRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteAbbrechen
        '
        Me.tlEakteAbbrechen.Name = "tlEakteAbbrechen"
        Me.tlEakteAbbrechen.Text = "Abbrechen"
        Me.tlEakteAbbrechen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteOpenFile
        '
        Me.tlEakteOpenFile.Name = "tlEakteOpenFile"
        Me.tlEakteOpenFile.Text = "Datei öffnen"
        Me.tlEakteOpenFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteScannen
        '
        Me.tlEakteScannen.Name = "tlEakteScannen"
        Me.tlEakteScannen.Text = "Scannen"
        Me.tlEakteScannen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteSeiteLoeschen
        '
        Me.tlEakteSeiteLoeschen.Name = "tlEakteSeiteLoeschen"
        Me.tlEakteSeiteLoeschen.Text = "Seite löschen"
        Me.tlEakteSeiteLoeschen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteFirst
        '
        Me.tlEakteFirst.Name = "tlEakteFirst"
        Me.tlEakteFirst.Text = "Erste Seite"
        Me.tlEakteFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEaktePrev
        '
        Me.tlEaktePrev.Name = "tlEaktePrev"
        Me.tlEaktePrev.Text = "Vorige Seite"
        Me.tlEaktePrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tbxCurrentImageIndex
        '
        Me.tbxCurrentImageIndex.Name = "tbxCurrentImageIndex"
        Me.tbxCurrentImageIndex.Text = ""
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Text = "von"
        '
        'tbxTotalImageNum
        '
        Me.tbxTotalImageNum.Name = "tbxTotalImageNum"
        Me.tbxTotalImageNum.Text = ""
        '
        'tlEakteNext
        '
        Me.tlEakteNext.Name = "tlEakteNext"
        Me.tlEakteNext.Text = "Nächste Seite"
        Me.tlEakteNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteLast
        '
        Me.tlEakteLast.Name = "tlEakteLast"
        Me.tlEakteLast.Text = "Letzte Seite"
        Me.tlEakteLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteZoomIn
        '
        Me.tlEakteZoomIn.Name = "tlEakteZoomIn"
        Me.tlEakteZoomIn.Text = "Vergrößern"
        Me.tlEakteZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteZoomOut
        '
        Me.tlEakteZoomOut.Name = "tlEakteZoomOut"
        Me.tlEakteZoomOut.Text = "Verkleinern"
        Me.tlEakteZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteFitToWidth
        '
        Me.tlEakteFitToWidth.Name = "tlEakteFitToWidth"
        Me.tlEakteFitToWidth.Text = "An Breite anpassen"
        Me.tlEakteFitToWidth.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteFitToHeight
        '
        Me.tlEakteFitToHeight.Name = "tlEakteFitToHeight"
        Me.tlEakteFitToHeight.Text = "An Höhe anpassen"
        Me.tlEakteFitToHeight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteRotateLeft
        '
        Me.tlEakteRotateLeft.Name = "tlEakteRotateLeft"
        Me.tlEakteRotateLeft.Text = "Nach links drehen"
        Me.tlEakteRotateLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlEakteRotateRight
        '
        Me.tlEakteRotateRight.Name = "tlEakteRotateRight"
        Me.tlEakteRotateRight.Text = "Nach rechts drehen"
        Me.tlEakteRotateRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolBarImpExp
        '
        Me.toolBarImpExp.Name = "toolBarImpExp"
        Me.toolBarImpExp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolImpImport, Me.toolImpExport, Me.toolImpExpSave, Me.toolImpExpDelete, Me.toolImpProtokoll, Me.tlUNICancel})
        '
        'toolImpImport
        '
        Me.toolImpImport.Name = "toolImpImport"
        Me.toolImpImport.Text = "Importieren"
        Me.toolImpImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolImpExport
        '
        Me.toolImpExport.Name = "toolImpExport"
        Me.toolImpExport.Text = "Exportieren"
        Me.toolImpExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolImpExpSave
        '
        Me.toolImpExpSave.Name = "toolImpExpSave"
        Me.toolImpExpSave.Text = "Schema speichern"
        Me.toolImpExpSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolImpExpDelete
        '
        Me.toolImpExpDelete.Name = "toolImpExpDelete"
        Me.toolImpExpDelete.Text = "Schema löschen"
        Me.toolImpExpDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'toolImpProtokoll
        '
        Me.toolImpProtokoll.Name = "toolImpProtokoll"
        Me.toolImpProtokoll.Text = "Protokoll"
        Me.toolImpProtokoll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'tlUNICancel
        '
        Me.tlUNICancel.Name = "tlUNICancel"
        Me.tlUNICancel.Text = "Abbrechen"
        Me.tlUNICancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'ContextMenuBeihAlternativ
        '
        Me.ContextMenuBeihAlternativ.Name = "ContextMenuBeihAlternativ"
        Me.ContextMenuBeihAlternativ.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuAufbauenToolStripMenuItem})
        Me.grdBeihAlternativVers.ContextMenuStrip = Me.ContextMenuBeihAlternativ
        Me.grdBeihAlternativAng.ContextMenuStrip = Me.ContextMenuBeihAlternativ
        '
        'NeuAufbauenToolStripMenuItem
        '
        Me.NeuAufbauenToolStripMenuItem.Name = "NeuAufbauenToolStripMenuItem"
        Me.NeuAufbauenToolStripMenuItem.Text = "Neu aufbauen"
        '
        'ContextMenuDrucken
        '
        Me.ContextMenuDrucken.Name = "ContextMenuDrucken"
        Me.tabMandant.ContextMenuStrip = Me.ContextMenuDrucken
        Me.Panel5.ContextMenuStrip = Me.ContextMenuDrucken
        Me.Panel22.ContextMenuStrip = Me.ContextMenuDrucken
        Me.Panel23.ContextMenuStrip = Me.ContextMenuDrucken
        Me.pnlAtz.ContextMenuStrip = Me.ContextMenuDrucken
        Me.flwPnl.ContextMenuStrip = Me.ContextMenuDrucken
        '
        'ContextMenuEakte
        '
        Me.ContextMenuEakte.Name = "ContextMenuEakte"
        Me.ContextMenuEakte.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxEAkteScannen, Me.ctxEAkteHinzufuegen, Me.ctxEAkteAnzeigen})
        Me.grdEakte.ContextMenuStrip = Me.ContextMenuEakte
        '
        'ctxEAkteScannen
        '
        Me.ctxEAkteScannen.Name = "ctxEAkteScannen"
        Me.ctxEAkteScannen.Text = "Scannen"
        '
        'ctxEAkteHinzufuegen
        '
        Me.ctxEAkteHinzufuegen.Name = "ctxEAkteHinzufuegen"
        Me.ctxEAkteHinzufuegen.Text = "Datei hinzufügen"
        '
        'ctxEAkteAnzeigen
        '
        Me.ctxEAkteAnzeigen.Name = "ctxEAkteAnzeigen"
        Me.ctxEAkteAnzeigen.Text = "Anzeigen"
        '
        'ContextMenuGrdErgebnis
        '
        Me.ContextMenuGrdErgebnis.Name = "ContextMenuGrdErgebnis"
        Me.ContextMenuGrdErgebnis.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuGrdErgebnisKopieren, Me.ctxErgebnisClose, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem1, Me.ToolStripMenuItem15, Me.ATZErfüllungsrückstandToolStripMenuItem, Me.ATZAufstockungToolStripMenuItem, Me.ATZEinmalaufwandToolStripMenuItem, Me.ToolStripMenuItem2, Me.FaktorPrognosetabelleToolStripMenuItem, Me.RechenzinsToolStripMenuItem, Me.Rechenzins7JToolStripMenuItem, Me.ToolStripMenuItem16, Me.ToolStripMenuItem17, Me.ToolStripMenuGrdErgebnisReset})
        Me.grdErgebnis.ContextMenuStrip = Me.ContextMenuGrdErgebnis
        '
        'ToolStripMenuGrdErgebnisKopieren
        '
        Me.ToolStripMenuGrdErgebnisKopieren.Name = "ToolStripMenuGrdErgebnisKopieren"
        Me.ToolStripMenuGrdErgebnisKopieren.Text = "Kopieren"
        '
        'ctxErgebnisClose
        '
        Me.ctxErgebnisClose.Name = "ctxErgebnisClose"
        Me.ctxErgebnisClose.Text = "Schließen"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Text = "Stichtag"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Text = "Alter"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Text = "Teilwert"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Text = "Barwert"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Text = "BW AR"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Text = "BW ARh"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Text = "BW IR"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Text = "BW IRh"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Text = "BW HR"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Text = "BW Stg"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Text = "Teilw Beih"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Text = "BW BeihVers"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "BW BeihEp"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Text = "BW ATZ"
        '
        'ATZErfüllungsrückstandToolStripMenuItem
        '
        Me.ATZErfüllungsrückstandToolStripMenuItem.Name = "ATZErfüllungsrückstandToolStripMenuItem"
        Me.ATZErfüllungsrückstandToolStripMenuItem.Text = "ATZ ER"
        '
        'ATZAufstockungToolStripMenuItem
        '
        Me.ATZAufstockungToolStripMenuItem.Name = "ATZAufstockungToolStripMenuItem"
        Me.ATZAufstockungToolStripMenuItem.Text = "ATZ Auf"
        '
        'ATZEinmalaufwandToolStripMenuItem
        '
        Me.ATZEinmalaufwandToolStripMenuItem.Name = "ATZEinmalaufwandToolStripMenuItem"
        Me.ATZEinmalaufwandToolStripMenuItem.Text = "ATZ EA"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Text = "TW Jub"
        '
        'FaktorPrognosetabelleToolStripMenuItem
        '
        Me.FaktorPrognosetabelleToolStripMenuItem.Name = "FaktorPrognosetabelleToolStripMenuItem"
        Me.FaktorPrognosetabelleToolStripMenuItem.Text = "Prognoseerhöhung ges."
        '
        'RechenzinsToolStripMenuItem
        '
        Me.RechenzinsToolStripMenuItem.Name = "RechenzinsToolStripMenuItem"
        Me.RechenzinsToolStripMenuItem.Text = "Rechenzins"
        '
        'Rechenzins7JToolStripMenuItem
        '
        Me.Rechenzins7JToolStripMenuItem.Name = "Rechenzins7JToolStripMenuItem"
        Me.Rechenzins7JToolStripMenuItem.Text = "Rechenzins 7J"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Text = "Teilwert 7J"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Text = "Barwert 7J"
        '
        'ContextMenuStripMandanten
        '
        Me.ContextMenuStripMandanten.Name = "ContextMenuStripMandanten"
        Me.ContextMenuStripMandanten.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxMandantNeu, Me.ctxMandantKopieren, Me.ctxMandantenDelete, Me.ctxMandantPersonenEinfügen, Me.ctxMandantsuchen, Me.ToolStripSeparator40, Me.ctxMandantBerechnen, Me.ctxMandantVektorenBerechnen, Me.ctxMandantDrucken, Me.ctxMandantGutachten, Me.ctxElAkte, Me.EinstellungenÄndernToolStripMenuItem, Me.ctxMandantSpalten, Me.sepMandantAuto, Me.ctxMandantStatistiken, Me.ctxPersonenSenden})
        Me.lstMandanten.ContextMenuStrip = Me.ContextMenuStripMandanten
        '
        'ctxMandantNeu
        '
        Me.ctxMandantNeu.Name = "ctxMandantNeu"
        Me.ctxMandantNeu.Text = "Neuer Mandant"
        '
        'ctxMandantKopieren
        '
        Me.ctxMandantKopieren.Name = "ctxMandantKopieren"
        Me.ctxMandantKopieren.Text = "Mandant kopieren"
        '
        'ctxMandantenDelete
        '
        Me.ctxMandantenDelete.Name = "ctxMandantenDelete"
        Me.ctxMandantenDelete.Text = "Mandant löschen"
        '
        'ctxMandantPersonenEinfügen
        '
        Me.ctxMandantPersonenEinfügen.Name = "ctxMandantPersonenEinfügen"
        Me.ctxMandantPersonenEinfügen.Text = "Personen einfügen"
        '
        'ctxMandantsuchen
        '
        Me.ctxMandantsuchen.Name = "ctxMandantsuchen"
        Me.ctxMandantsuchen.Text = "Mandant suchen"
        '
        'ToolStripSeparator40
        '
        Me.ToolStripSeparator40.Name = "ToolStripSeparator40"
        '
        'ctxMandantBerechnen
        '
        Me.ctxMandantBerechnen.Name = "ctxMandantBerechnen"
        Me.ctxMandantBerechnen.Text = "Mandant berechnen"
        '
        'ctxMandantVektorenBerechnen
        '
        Me.ctxMandantVektorenBerechnen.Name = "ctxMandantVektorenBerechnen"
        Me.ctxMandantVektorenBerechnen.Text = "Vektoren berechnen"
        '
        'ctxMandantDrucken
        '
        Me.ctxMandantDrucken.Name = "ctxMandantDrucken"
        Me.ctxMandantDrucken.Text = "Mandant drucken"
        '
        'ctxMandantGutachten
        '
        Me.ctxMandantGutachten.Name = "ctxMandantGutachten"
        Me.ctxMandantGutachten.Text = "Gutachten"
        '
        'ctxElAkte
        '
        Me.ctxElAkte.Name = "ctxElAkte"
        Me.ctxElAkte.Text = "E-Akte"
        '
        'EinstellungenÄndernToolStripMenuItem
        '
        Me.EinstellungenÄndernToolStripMenuItem.Name = "EinstellungenÄndernToolStripMenuItem"
        Me.EinstellungenÄndernToolStripMenuItem.Text = "Einstellungen ändern"
        '
        'ctxMandantSpalten
        '
        Me.ctxMandantSpalten.Name = "ctxMandantSpalten"
        Me.ctxMandantSpalten.Text = "Spalten"
        '
        'sepMandantAuto
        '
        Me.sepMandantAuto.Name = "sepMandantAuto"
        '
        'ctxMandantStatistiken
        '
        Me.ctxMandantStatistiken.Name = "ctxMandantStatistiken"
        Me.ctxMandantStatistiken.Text = "Statistiken"
        '
        'ctxPersonenSenden
        '
        Me.ctxPersonenSenden.Name = "ctxPersonenSenden"
        Me.ctxPersonenSenden.Text = "Personen senden"
        '
        'ContextMenuStripPersonen
        '
        Me.ContextMenuStripPersonen.Name = "ContextMenuStripPersonen"
        Me.ContextMenuStripPersonen.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxPersonNeu, Me.ctxPersonNeuCopy, Me.ctxPersonenAusschneiden, Me.ctxPersonenKopieren, Me.ctxPersonPersonenEinfügen, Me.ctxPersonenDelete, Me.ctxPersonBerechnen, Me.ctxPersonDrucken, Me.ctxPersonHistorie, Me.ctxPersonFiltern, Me.ctxPersonSpalten, Me.sepPersonAuto, Me.ctxPersonStatistiken, Me.ctxPersonSenden})
        Me.lstPersonen.ContextMenuStrip = Me.ContextMenuStripPersonen
        '
        'ctxPersonNeu
        '
        Me.ctxPersonNeu.Name = "ctxPersonNeu"
        Me.ctxPersonNeu.Text = "Neue Person"
        '
        'ctxPersonNeuCopy
        '
        Me.ctxPersonNeuCopy.Name = "ctxPersonNeuCopy"
        Me.ctxPersonNeuCopy.Text = "Neue Person als Kopie"
        '
        'ctxPersonenAusschneiden
        '
        Me.ctxPersonenAusschneiden.Name = "ctxPersonenAusschneiden"
        Me.ctxPersonenAusschneiden.Text = "Ausschneiden"
        '
        'ctxPersonenKopieren
        '
        Me.ctxPersonenKopieren.Name = "ctxPersonenKopieren"
        Me.ctxPersonenKopieren.Text = "Kopieren"
        '
        'ctxPersonPersonenEinfügen
        '
        Me.ctxPersonPersonenEinfügen.Name = "ctxPersonPersonenEinfügen"
        Me.ctxPersonPersonenEinfügen.Text = "Personen einfügen"
        '
        'ctxPersonenDelete
        '
        Me.ctxPersonenDelete.Name = "ctxPersonenDelete"
        Me.ctxPersonenDelete.Text = "Person löschen"
        '
        'ctxPersonBerechnen
        '
        Me.ctxPersonBerechnen.Name = "ctxPersonBerechnen"
        Me.ctxPersonBerechnen.Text = "Person berechnen"
        '
        'ctxPersonDrucken
        '
        Me.ctxPersonDrucken.Name = "ctxPersonDrucken"
        Me.ctxPersonDrucken.Text = "Person drucken"
        '
        'ctxPersonHistorie
        '
        Me.ctxPersonHistorie.Name = "ctxPersonHistorie"
        Me.ctxPersonHistorie.Text = "Historie"
        '
        'ctxPersonFiltern
        '
        Me.ctxPersonFiltern.Name = "ctxPersonFiltern"
        Me.ctxPersonFiltern.Text = "Filtern"
        '
        'ctxPersonSpalten
        '
        Me.ctxPersonSpalten.Name = "ctxPersonSpalten"
        Me.ctxPersonSpalten.Text = "Spalten"
        '
        'sepPersonAuto
        '
        Me.sepPersonAuto.Name = "sepPersonAuto"
        '
        'ctxPersonStatistiken
        '
        Me.ctxPersonStatistiken.Name = "ctxPersonStatistiken"
        Me.ctxPersonStatistiken.Text = "Statistiken"
        '
        'ctxPersonSenden
        '
        Me.ctxPersonSenden.Name = "ctxPersonSenden"
        Me.ctxPersonSenden.Text = "Person senden"
        '
        'ctxPrognose
        '
        Me.ctxPrognose.Name = "ctxPrognose"
        Me.ctxPrognose.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProgDelete, Me.mnuProgAlleDelete})
        Me.dgrPrognose.ContextMenuStrip = Me.ctxPrognose
        '
        'mnuProgDelete
        '
        Me.mnuProgDelete.Name = "mnuProgDelete"
        Me.mnuProgDelete.Text = "Zeile löschen"
        '
        'mnuProgAlleDelete
        '
        Me.mnuProgAlleDelete.Name = "mnuProgAlleDelete"
        Me.mnuProgAlleDelete.Text = "Alle Zeilen löschen"
        '
        'ctxmJubi
        '
        Me.ctxmJubi.Name = "ctxmJubi"
        Me.ctxmJubi.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxJubiLöschen})
        Me.grdJubi.ContextMenuStrip = Me.ctxmJubi
        '
        'ctxJubiLöschen
        '
        Me.ctxJubiLöschen.Name = "ctxJubiLöschen"
        Me.ctxJubiLöschen.Text = "löschen"
        '
        'mnuNeuerSQLServerBestand
        '
        Me.mnuNeuerSQLServerBestand.Name = "mnuNeuerSQLServerBestand"
        Me.mnuNeuerSQLServerBestand.Text = "Neuer SQL Server Bestand..."
        '
        'SuchenInDerHilfeToolStripMenuItem
        '
        Me.SuchenInDerHilfeToolStripMenuItem.Name = "SuchenInDerHilfeToolStripMenuItem"
        Me.SuchenInDerHilfeToolStripMenuItem.Text = "Suchen in der Hilfe"
        '
        'ToolStripMenuGrdErgebnisReset
        '
        Me.ToolStripMenuGrdErgebnisReset.Name = "ToolStripMenuGrdErgebnisReset"
        Me.ToolStripMenuGrdErgebnisReset.Tag = "text"
        Me.ToolStripMenuGrdErgebnisReset.Text = "Ansicht zurücksetzen"
        '
        'FrmBestand
        '
        Me.ClientSize = New System.Drawing.Size(1200, 800)
        Me.KeyPreview = True
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmBestand"
        Me.Text = "HPR Pensionsrückstellung"
        Me.ContextMenuEakte.ResumeLayout(False)
        Me.toolBarImpExp.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.ContextMenuDrucken.ResumeLayout(False)
        Me.ctxPrognose.ResumeLayout(False)
        Me.ctxmJubi.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.ContextMenuStripPersonen.ResumeLayout(False)
        Me.ContextMenuStripMandanten.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ContextMenuGrdErgebnis.ResumeLayout(False)
        Me.ContextMenuBeihAlternativ.ResumeLayout(False)
        Me.toolBarEakte.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInfo.ResumeLayout(False)
        Me.tabPageInfo.ResumeLayout(False)
        CType(Me.grdSystemJubi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabJubi.ResumeLayout(False)
        Me.tabJubi.PerformLayout()
        Me.pnlImpACCSelect.ResumeLayout(False)
        Me.pnlImpACCSelect.PerformLayout()
        Me.tabImpACC.ResumeLayout(False)
        Me.tabImpACC.PerformLayout()
        Me.grpErgebnis.ResumeLayout(False)
        Me.grpErgebnis.PerformLayout()
        Me.pnlDebug.ResumeLayout(False)
        Me.pnlDebug.PerformLayout()
        Me.tabDebug.ResumeLayout(False)
        CType(Me.grdLiquiditaet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabLiquiditaet.ResumeLayout(False)
        Me.tabAbwZusagen.ResumeLayout(False)
        Me.tabAbwZusagen.PerformLayout()
        Me.tabVW.ResumeLayout(False)
        Me.tabAbweichungen.ResumeLayout(False)
        Me.tabAbweichungen.PerformLayout()
        Me.tabVDW.ResumeLayout(False)
        Me.tabVDW.PerformLayout()
        Me.tabVerteilung.ResumeLayout(False)
        Me.tabVerteilung.PerformLayout()
        Me.pnlATZBetrag.ResumeLayout(False)
        Me.pnlATZBetrag.PerformLayout()
        Me.pnlATZDatum.ResumeLayout(False)
        Me.pnlATZDatum.PerformLayout()
        pnlATZArt.ResumeLayout(False)
        pnlATZArt.PerformLayout()
        Me.pnlAtz.ResumeLayout(False)
        Me.pnlAtz.PerformLayout()
        Me.tabATZ.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.tabBeihilfePerson.ResumeLayout(False)
        CType(Me.grdJubi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel22.ResumeLayout(False)
        Me.tabJubilaeum.ResumeLayout(False)
        CType(Me.grdKuerzungsFaktor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTeilzeit.ResumeLayout(False)
        Me.tabTeilzeit.PerformLayout()
        Me.tabHinweis.ResumeLayout(False)
        CType(Me.grdErgebnis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTeilwerte.ResumeLayout(False)
        Me.tbcErweiterungen.ResumeLayout(False)
        Me.splData.Panel1.ResumeLayout(False)
        Me.splData.Panel2.ResumeLayout(False)
        CType(Me.splData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splData.ResumeLayout(False)
        CType(Me.grdVektoren, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDynVektoren.ResumeLayout(False)
        Me.grpVersorgungsLeistungen.ResumeLayout(False)
        Me.grpBezuegeBeamte.ResumeLayout(False)
        Me.grpBezuegeBeamte.PerformLayout()
        Me.grpBezuege.ResumeLayout(False)
        Me.grpBezuege.PerformLayout()
        Me.flwPnl.ResumeLayout(False)
        Me.grpDienstverhältnis.ResumeLayout(False)
        Me.grpDienstverhältnis.PerformLayout()
        Me.pnlBAZ.ResumeLayout(False)
        Me.pnlBAZ.PerformLayout()
        Me.grpVersorgungsart.ResumeLayout(False)
        Me.grpVersorgungsart.PerformLayout()
        Me.grpPersonenDaten.ResumeLayout(False)
        Me.grpPersonenDaten.PerformLayout()
        Me.tabPerson.ResumeLayout(False)
        Me.pnlRT.ResumeLayout(False)
        Me.pnlRT.PerformLayout()
        Me.tabRTMod.ResumeLayout(False)
        CType(Me.dgrPrognose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPrognose.ResumeLayout(False)
        Me.pnlPrognose.PerformLayout()
        Me.tabPrognose.ResumeLayout(False)
        CType(Me.grdBeihAlternativAng, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdBeihAlternativVers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        CType(Me.grdBht, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBeihilfeGetrennt.ResumeLayout(False)
        Me.pnlBeihilfeGetrennt.PerformLayout()
        Me.pnlRgBhT.ResumeLayout(False)
        Me.pnlRgBhT.PerformLayout()
        Me.tabBeihilfe.ResumeLayout(False)
        CType(Me.grdReports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReports.ResumeLayout(False)
        Me.TabPageReports.ResumeLayout(False)
        Me.pnlSuchenMandant.ResumeLayout(False)
        Me.pnlSuchenMandant.PerformLayout()
        Me.pnlSuchenPerson.ResumeLayout(False)
        Me.pnlSuchenPerson.PerformLayout()
        Me.TabPageSuchen.ResumeLayout(False)
        Me.pnlKonvert.ResumeLayout(False)
        Me.tabPageKonvert.ResumeLayout(False)
        Me.pnlBSSErgebnis.ResumeLayout(False)
        Me.pnlBSSErgebnis.PerformLayout()
        Me.pnlBSSAltersgeld.ResumeLayout(False)
        Me.pnlBSSAltersgeld.PerformLayout()
        Me.pnlBSSFeuerwehr.ResumeLayout(False)
        Me.pnlBSSFeuerwehr.PerformLayout()
        Me.pnlBSSSontiges.ResumeLayout(False)
        Me.pnlBSSSontiges.PerformLayout()
        CType(Me.txtBSSDatenAusJahr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBssKopf.ResumeLayout(False)
        Me.pnlBssKopf.PerformLayout()
        Me.pnlBSS.ResumeLayout(False)
        Me.TabPageBeamtenSchnittstelle.ResumeLayout(False)
        CType(Me.grdIEFelder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImpExpKopf.ResumeLayout(False)
        Me.pnlImpExpKopf.PerformLayout()
        Me.pnlImpExp.ResumeLayout(False)
        Me.pnlImpExp.PerformLayout()
        Me.TabPageImpExp.ResumeLayout(False)
        Me.pnlEakte.ResumeLayout(False)
        Me.pnlEakte.PerformLayout()
        Me.TabPageEAkte.ResumeLayout(False)
        CType(Me.grdEAkteParam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEAkteParam.ResumeLayout(False)
        Me.pnlEAkteParam.PerformLayout()
        Me.TabPageEAP.ResumeLayout(False)
        CType(Me.grdBVSqlServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBVSqlServer.ResumeLayout(False)
        CType(Me.grdBVAccess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBVAccess.ResumeLayout(False)
        Me.TabBenutzerVerwaltung.ResumeLayout(False)
        Me.pnlRGAltersVerschiebung.ResumeLayout(False)
        Me.pnlRGAltersVerschiebung.PerformLayout()
        Me.pnlRechenGrundLageBeamten.ResumeLayout(False)
        Me.pnlRechenGrundLageBeamten.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.pnlRgBilmog.ResumeLayout(False)
        Me.pnlRgBilmog.PerformLayout()
        Me.pnlRgFluktuation.ResumeLayout(False)
        Me.pnlRgFluktuation.PerformLayout()
        Me.pnlRechenGrundLageAllg.ResumeLayout(False)
        Me.pnlRechenGrundLageAllg.PerformLayout()
        Me.pnlRGBerVariante.ResumeLayout(False)
        Me.pnlRGBerVariante.PerformLayout()
        Me.pnlRG.ResumeLayout(False)
        Me.tabRechenGrundLage.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.pnlOptionenEMailAdresse.ResumeLayout(False)
        Me.pnlOptionenEMailAdresse.PerformLayout()
        Me.pnlOptionenGutachten.ResumeLayout(False)
        Me.pnlOptionenGutachten.PerformLayout()
        Me.pnlOptionenBeschrZusatzinfo.ResumeLayout(False)
        Me.pnlOptionenBeschrZusatzinfo.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.pnlOptionenFarben.ResumeLayout(False)
        Me.pnlOptionenFarben.PerformLayout()
        Me.pnlOptionenDrucken.ResumeLayout(False)
        Me.pnlOptionenDrucken.PerformLayout()
        Me.pnlAnsichtErgebnis.ResumeLayout(False)
        Me.pnlAnsichtErgebnis.PerformLayout()
        Me.pnlOptionenAnsicht.ResumeLayout(False)
        Me.pnlOptionenAnsicht.PerformLayout()
        Me.pnlOptionen.ResumeLayout(False)
        Me.tabOptionen.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.pnlMandantEdit.ResumeLayout(False)
        Me.pnlMandantEdit.PerformLayout()
        Me.pnlMandantInfo.ResumeLayout(False)
        Me.tabMandant.ResumeLayout(False)
        Me.pnlLicence.ResumeLayout(False)
        Me.pnlLicence.PerformLayout()
        Me.tabPageLizenz.ResumeLayout(False)
        Me.pnlAuto.ResumeLayout(False)
        Me.pnlAuto.PerformLayout()
        Me.pnlEinstellungenMSSQL.ResumeLayout(False)
        Me.pnlEinstellungenMSSQL.PerformLayout()
        Me.pnlEinstellungenEakte.ResumeLayout(False)
        Me.pnlEinstellungenEakte.PerformLayout()
        Me.tabEinstellungen.ResumeLayout(False)
        Me.tabEinstellungen.PerformLayout()
        Me.pnlKennwortVerwaltung.ResumeLayout(False)
        Me.pnlKennwortVerwaltung.PerformLayout()
        Me.tabPageKennwortVerwaltung.ResumeLayout(False)
        Me.pnlKennwortEingabe.ResumeLayout(False)
        Me.pnlKennwortEingabe.PerformLayout()
        Me.tabPageKennwortEingabe.ResumeLayout(False)
        Me.pnlDatenBankFehler.ResumeLayout(False)
        Me.tabDatenbank.ResumeLayout(False)
        Me.tabControl1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents mnuHilfe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnMandantBearbeitenOk As System.Windows.Forms.Button
    Friend WithEvents btnDatabasesSearch As System.Windows.Forms.Button
    Friend WithEvents btnDatabasesResume As System.Windows.Forms.Button
    Friend WithEvents btnDatabasesCancel As System.Windows.Forms.Button
    Friend WithEvents btnBhtSave As System.Windows.Forms.Button
    Friend WithEvents cmdImpRG As System.Windows.Forms.Button
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents cmdEinstellungenDefSQLServer As System.Windows.Forms.Button
    Friend WithEvents btnEakteParamPfad As System.Windows.Forms.Button
    Friend WithEvents btnAltersRente As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents mnuNeuerSQLServerBestand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuchenInDerHilfeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuGrdErgebnisReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStripMeldung As System.Windows.Forms.ToolStripStatusLabel

End Class

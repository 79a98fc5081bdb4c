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
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.splData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splData.Panel1.SuspendLayout()
        Me.splData.Panel2.SuspendLayout()
        Me.splData.SuspendLayout()
        Me.tabDatenbank.SuspendLayout()
        Me.pnlATZDatum.SuspendLayout()
        Me.pnlATZBetrag.SuspendLayout()
        Me.toolBarEakte.SuspendLayout()
        Me.ContextMenuBeihAlternativ.SuspendLayout()
        Me.tabStart.SuspendLayout()
        Me.tabPageKennwortEingabe.SuspendLayout()
        Me.tabPageKennwortVerwaltung.SuspendLayout()
        Me.tabJubi.SuspendLayout()
        Me.tabEinstellungen.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.ContextMenuGrdErgebnis.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.pnlRgBilmog.SuspendLayout()
        Me.pnlRechenGrundLageBeamten.SuspendLayout()
        Me.pnlRGBerVariante.SuspendLayout()
        Me.pnlRGAltersVerschiebung.SuspendLayout()
        Me.pnlRechenGrundLageAllg.SuspendLayout()
        Me.tabPageLizenz.SuspendLayout()
        Me.tabMandant.SuspendLayout()
        Me.pnlMandantEdit.SuspendLayout()
        Me.tabOptionen.SuspendLayout()
        Me.pnlAnsichtErgebnis.SuspendLayout()
        Me.pnlOptionenGutachten.SuspendLayout()
        Me.pnlOptionenEMailAdresse.SuspendLayout()
        Me.pnlOptionenBeschrZusatzinfo.SuspendLayout()
        Me.pnlOptionenDrucken.SuspendLayout()
        Me.pnlOptionenFarben.SuspendLayout()
        Me.pnlOptionenAnsicht.SuspendLayout()
        Me.tabRechenGrundLage.SuspendLayout()
        Me.pnlRG.SuspendLayout()
        Me.pnlEinstellungenEakte.SuspendLayout()
        CType(Me.grdErgebnis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdKuerzungsFaktor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDienstverhältnis.SuspendLayout()
        Me.grpVersorgungsart.SuspendLayout()
        Me.pnlBAZ.SuspendLayout()
        Me.TabBenutzerVerwaltung.SuspendLayout()
        Me.pnlBVSqlServer.SuspendLayout()
        CType(Me.grdBVSqlServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBVAccess.SuspendLayout()
        CType(Me.grdBVAccess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageEAP.SuspendLayout()
        Me.pnlEAkteParam.SuspendLayout()
        CType(Me.grdEAkteParam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageEAkte.SuspendLayout()
        Me.pnlEakte.SuspendLayout()
        Me.TabPageImpExp.SuspendLayout()
        Me.pnlImpExp.SuspendLayout()
        CType(Me.grdIEFelder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDebug.SuspendLayout()
        CType(Me.grdJubi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImpExpKopf.SuspendLayout()
        Me.TabPageBeamtenSchnittstelle.SuspendLayout()
        Me.pnlBSS.SuspendLayout()
        Me.pnlBSSAltersgeld.SuspendLayout()
        Me.pnlBssKopf.SuspendLayout()
        Me.pnlBSSErgebnis.SuspendLayout()
        Me.pnlBSSSontiges.SuspendLayout()
        Me.pnlBSSFeuerwehr.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.tabPageKonvert.SuspendLayout()
        Me.pnlKonvert.SuspendLayout()
        Me.TabPageSuchen.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.pnlSuchenPerson.SuspendLayout()
        Me.pnlSuchenMandant.SuspendLayout()
        Me.TabPageReports.SuspendLayout()
        Me.pnlReports.SuspendLayout()
        CType(Me.grdReports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabBeihilfe.SuspendLayout()
        Me.pnlRgBhT.SuspendLayout()
        Me.Panel13.SuspendLayout()
        CType(Me.grdBeihAlternativAng, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdBeihAlternativVers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBeihilfeGetrennt.SuspendLayout()
        CType(Me.grdBht, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPrognose.SuspendLayout()
        Me.pnlPrognose.SuspendLayout()
        CType(Me.dgrPrognose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabRTMod.SuspendLayout()
        Me.pnlRT.SuspendLayout()
        Me.pnlMandantInfo.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.pnlRgFluktuation.SuspendLayout()
        Me.pnlEinstellungenMSSQL.SuspendLayout()
        Me.ContextMenuStripMandanten.SuspendLayout()
        Me.ContextMenuStripPersonen.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ctxmJubi.SuspendLayout()
        Me.ctxPrognose.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.tabControl1.SuspendLayout()
        Me.pnlLicence.SuspendLayout()
        Me.pnlKennwortEingabe.SuspendLayout()
        Me.pnlDatenBankFehler.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.pnlKennwortVerwaltung.SuspendLayout()
        Me.pnlOptionen.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.tabPerson.SuspendLayout()
        Me.flwPnl.SuspendLayout()
        Me.grpBezuege.SuspendLayout()
        Me.grpBezuegeBeamte.SuspendLayout()
        Me.grpVersorgungsLeistungen.SuspendLayout()
        Me.grpErgebnis.SuspendLayout()
        Me.tabImpACC.SuspendLayout()
        Me.pnlImpACCSelect.SuspendLayout()
        Me.tabRG2.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpPersonenDaten.SuspendLayout()
        Me.grpDynVektoren.SuspendLayout()
        CType(Me.grdVektoren, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcErweiterungen.SuspendLayout()
        Me.tabTeilwerte.SuspendLayout()
        Me.tabHinweis.SuspendLayout()
        Me.tabTeilzeit.SuspendLayout()
        Me.tabJubilaeum.SuspendLayout()
        Me.tabBeihilfePerson.SuspendLayout()
        Me.tabATZ.SuspendLayout()
        Me.pnlAtz.SuspendLayout()
        Me.tabVerteilung.SuspendLayout()
        Me.tabVDW.SuspendLayout()
        Me.tabAbweichungen.SuspendLayout()
        Me.tabVW.SuspendLayout()
        Me.tabAbwZusagen.SuspendLayout()
        Me.tabDebug.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.tabLiquiditaet.SuspendLayout()
        CType(Me.grdLiquiditaet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageInfo.SuspendLayout()
        Me.pnlAuto.SuspendLayout()
        Me.ContextMenuDrucken.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolBarImpExp.SuspendLayout()
        Me.ContextMenuEakte.SuspendLayout()
        CType(Me.grdSystemJubi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabDatenbank
        '
        Me.tabDatenbank.Name = "tabDatenbank"
        Me.tabDatenbank.Text = "Datenbank"
        Me.tabDatenbank.AutoScroll = True
        Me.tabDatenbank.Controls.Add(Me.pnlDatenBankFehler)
        '
        'txtBezIrWert
        '
        Me.txtBezIrWert.Name = "txtBezIrWert"
        Me.txtBezIrWert.Location = New System.Drawing.Point(8, 8)
        Me.txtBezIrWert.Size = New System.Drawing.Size(120, 20)
        '
        'txtBezRenteAb
        '
        Me.txtBezRenteAb.Name = "txtBezRenteAb"
        Me.txtBezRenteAb.Location = New System.Drawing.Point(8, 8)
        Me.txtBezRenteAb.Size = New System.Drawing.Size(120, 20)
        '
        'txtRgfGehaltEingabe
        '
        Me.txtRgfGehaltEingabe.Name = "txtRgfGehaltEingabe"
        Me.txtRgfGehaltEingabe.Location = New System.Drawing.Point(134, 8)
        Me.txtRgfGehaltEingabe.Size = New System.Drawing.Size(120, 20)
        '
        'cmbStgWertArt
        '
        Me.cmbStgWertArt.Name = "cmbStgWertArt"
        Me.cmbStgWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbStgWertArt.Location = New System.Drawing.Point(8, 8)
        Me.cmbStgWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'txtStgWert
        '
        Me.txtStgWert.Name = "txtStgWert"
        Me.txtStgWert.Location = New System.Drawing.Point(164, 8)
        Me.txtStgWert.Size = New System.Drawing.Size(120, 20)
        '
        'txtHrWert
        '
        Me.txtHrWert.Name = "txtHrWert"
        Me.txtHrWert.Location = New System.Drawing.Point(260, 8)
        Me.txtHrWert.Size = New System.Drawing.Size(120, 20)
        '
        'cmbHrWertArt
        '
        Me.cmbHrWertArt.Name = "cmbHrWertArt"
        Me.cmbHrWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbHrWertArt.Location = New System.Drawing.Point(386, 8)
        Me.cmbHrWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'cmbIrWertArt
        '
        Me.cmbIrWertArt.Name = "cmbIrWertArt"
        Me.cmbIrWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbIrWertArt.Location = New System.Drawing.Point(542, 8)
        Me.cmbIrWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'txtIrWert
        '
        Me.txtIrWert.Name = "txtIrWert"
        Me.txtIrWert.Location = New System.Drawing.Point(698, 8)
        Me.txtIrWert.Size = New System.Drawing.Size(120, 20)
        '
        'txtArWert
        '
        Me.txtArWert.Name = "txtArWert"
        Me.txtArWert.Location = New System.Drawing.Point(8, 35)
        Me.txtArWert.Size = New System.Drawing.Size(120, 20)
        '
        'cmbArWertArt
        '
        Me.cmbArWertArt.Name = "cmbArWertArt"
        Me.cmbArWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbArWertArt.Location = New System.Drawing.Point(134, 35)
        Me.cmbArWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'txtGebDat
        '
        Me.txtGebDat.Name = "txtGebDat"
        Me.txtGebDat.Location = New System.Drawing.Point(134, 8)
        Me.txtGebDat.Size = New System.Drawing.Size(120, 20)
        '
        'cmbGeschlecht
        '
        Me.cmbGeschlecht.Name = "cmbGeschlecht"
        Me.cmbGeschlecht.Location = New System.Drawing.Point(260, 8)
        Me.cmbGeschlecht.Size = New System.Drawing.Size(150, 21)
        '
        'pnlATZDatum
        '
        Me.pnlATZDatum.Name = "pnlATZDatum"
        Me.pnlATZDatum.Location = New System.Drawing.Point(8, 8)
        Me.pnlATZDatum.Size = New System.Drawing.Size(108, 30)
        Me.pnlATZDatum.AutoScroll = True
        '
        'pnlATZBetrag
        '
        Me.pnlATZBetrag.Name = "pnlATZBetrag"
        Me.pnlATZBetrag.Location = New System.Drawing.Point(8, 44)
        Me.pnlATZBetrag.Size = New System.Drawing.Size(892, 144)
        Me.pnlATZBetrag.AutoScroll = True
        Me.pnlATZBetrag.Controls.Add(Me.txtATZHerkunft)
        Me.pnlATZBetrag.Controls.Add(Me.txtZinsFuss)
        Me.pnlATZBetrag.Controls.Add(Me.txtRentenEintritt)
        Me.pnlATZBetrag.Controls.Add(Me.txtBeginnFreistellungsPhase)
        Me.pnlATZBetrag.Controls.Add(Me.txtBeginnArbeitsPhase)
        Me.pnlATZBetrag.Controls.Add(Me.txtVertragsDatum)
        Me.pnlATZBetrag.Controls.Add(Me.txtATZAnzZahlungen)
        Me.pnlATZBetrag.Controls.Add(Me.txtAufstockungsBetrag)
        Me.pnlATZBetrag.Controls.Add(Me.txtEinmalAufwand)
        Me.pnlATZBetrag.Controls.Add(Me.txtZusatzBeitragGRV)
        Me.pnlATZBetrag.Controls.Add(Me.txtSVBeitraege)
        Me.pnlATZBetrag.Controls.Add(Me.txtBruttoTz)
        Me.pnlATZBetrag.Controls.Add(Me.cmbATZArt)
        Me.pnlATZBetrag.Controls.Add(Me.Label149)
        Me.pnlATZBetrag.Controls.Add(Me.Label182)
        Me.pnlATZBetrag.Controls.Add(Me.lblBeginnFrei)
        Me.pnlATZBetrag.Controls.Add(Me.Label185)
        Me.pnlATZBetrag.Controls.Add(Me.Label192)
        Me.pnlATZBetrag.Controls.Add(Me.Label193)
        Me.pnlATZBetrag.Controls.Add(Me.Label194)
        Me.pnlATZBetrag.Controls.Add(Me.Label195)
        Me.pnlATZBetrag.Controls.Add(Me.Label200)
        Me.pnlATZBetrag.Controls.Add(Me.Label202)
        Me.pnlATZBetrag.Controls.Add(Me.Label179)
        Me.pnlATZBetrag.Controls.Add(Me.Label178)
        '
        'txtIrhWert
        '
        Me.txtIrhWert.Name = "txtIrhWert"
        Me.txtIrhWert.Location = New System.Drawing.Point(290, 35)
        Me.txtIrhWert.Size = New System.Drawing.Size(120, 20)
        '
        'txtArhWert
        '
        Me.txtArhWert.Name = "txtArhWert"
        Me.txtArhWert.Location = New System.Drawing.Point(416, 35)
        Me.txtArhWert.Size = New System.Drawing.Size(120, 20)
        '
        'cmbIrhWertArt
        '
        Me.cmbIrhWertArt.Name = "cmbIrhWertArt"
        Me.cmbIrhWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbIrhWertArt.Location = New System.Drawing.Point(542, 35)
        Me.cmbIrhWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'cmbArhWertArt
        '
        Me.cmbArhWertArt.Name = "cmbArhWertArt"
        Me.cmbArhWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbArhWertArt.Location = New System.Drawing.Point(698, 35)
        Me.cmbArhWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'txtATZHerkunft
        '
        Me.txtATZHerkunft.Name = "txtATZHerkunft"
        Me.txtATZHerkunft.Location = New System.Drawing.Point(8, 8)
        Me.txtATZHerkunft.Size = New System.Drawing.Size(120, 20)
        '
        'txtZinsFuss
        '
        Me.txtZinsFuss.Name = "txtZinsFuss"
        Me.txtZinsFuss.Location = New System.Drawing.Point(134, 8)
        Me.txtZinsFuss.Size = New System.Drawing.Size(120, 20)
        '
        'txtRentenEintritt
        '
        Me.txtRentenEintritt.Name = "txtRentenEintritt"
        Me.txtRentenEintritt.Location = New System.Drawing.Point(260, 8)
        Me.txtRentenEintritt.Size = New System.Drawing.Size(120, 20)
        '
        'txtBeginnFreistellungsPhase
        '
        Me.txtBeginnFreistellungsPhase.Name = "txtBeginnFreistellungsPhase"
        Me.txtBeginnFreistellungsPhase.Location = New System.Drawing.Point(386, 8)
        Me.txtBeginnFreistellungsPhase.Size = New System.Drawing.Size(120, 20)
        '
        'txtBeginnArbeitsPhase
        '
        Me.txtBeginnArbeitsPhase.Name = "txtBeginnArbeitsPhase"
        Me.txtBeginnArbeitsPhase.Location = New System.Drawing.Point(512, 8)
        Me.txtBeginnArbeitsPhase.Size = New System.Drawing.Size(120, 20)
        '
        'txtVertragsDatum
        '
        Me.txtVertragsDatum.Name = "txtVertragsDatum"
        Me.txtVertragsDatum.Location = New System.Drawing.Point(638, 8)
        Me.txtVertragsDatum.Size = New System.Drawing.Size(120, 20)
        '
        'txtATZAnzZahlungen
        '
        Me.txtATZAnzZahlungen.Name = "txtATZAnzZahlungen"
        Me.txtATZAnzZahlungen.Location = New System.Drawing.Point(764, 8)
        Me.txtATZAnzZahlungen.Size = New System.Drawing.Size(120, 20)
        '
        'txtAufstockungsBetrag
        '
        Me.txtAufstockungsBetrag.Name = "txtAufstockungsBetrag"
        Me.txtAufstockungsBetrag.Location = New System.Drawing.Point(8, 34)
        Me.txtAufstockungsBetrag.Size = New System.Drawing.Size(120, 20)
        '
        'txtEinmalAufwand
        '
        Me.txtEinmalAufwand.Name = "txtEinmalAufwand"
        Me.txtEinmalAufwand.Location = New System.Drawing.Point(134, 34)
        Me.txtEinmalAufwand.Size = New System.Drawing.Size(120, 20)
        '
        'txtZusatzBeitragGRV
        '
        Me.txtZusatzBeitragGRV.Name = "txtZusatzBeitragGRV"
        Me.txtZusatzBeitragGRV.Location = New System.Drawing.Point(260, 34)
        Me.txtZusatzBeitragGRV.Size = New System.Drawing.Size(120, 20)
        '
        'txtSVBeitraege
        '
        Me.txtSVBeitraege.Name = "txtSVBeitraege"
        Me.txtSVBeitraege.Location = New System.Drawing.Point(386, 34)
        Me.txtSVBeitraege.Size = New System.Drawing.Size(120, 20)
        '
        'txtBruttoTz
        '
        Me.txtBruttoTz.Name = "txtBruttoTz"
        Me.txtBruttoTz.Location = New System.Drawing.Point(512, 34)
        Me.txtBruttoTz.Size = New System.Drawing.Size(120, 20)
        '
        'cmbMandantBewertungsverfahren
        '
        Me.cmbMandantBewertungsverfahren.Name = "cmbMandantBewertungsverfahren"
        Me.cmbMandantBewertungsverfahren.Location = New System.Drawing.Point(8, 8)
        Me.cmbMandantBewertungsverfahren.Size = New System.Drawing.Size(150, 21)
        '
        'cmbMandantFinBeg
        '
        Me.cmbMandantFinBeg.Name = "cmbMandantFinBeg"
        Me.cmbMandantFinBeg.Location = New System.Drawing.Point(164, 8)
        Me.cmbMandantFinBeg.Size = New System.Drawing.Size(150, 21)
        '
        'cmbMandantZins
        '
        Me.cmbMandantZins.Name = "cmbMandantZins"
        Me.cmbMandantZins.Location = New System.Drawing.Point(320, 8)
        Me.cmbMandantZins.Size = New System.Drawing.Size(150, 21)
        '
        'txtMandantRenteAb
        '
        Me.txtMandantRenteAb.Name = "txtMandantRenteAb"
        Me.txtMandantRenteAb.Location = New System.Drawing.Point(476, 8)
        Me.txtMandantRenteAb.Size = New System.Drawing.Size(120, 20)
        '
        'txt_mp_OrgEinh
        '
        Me.txt_mp_OrgEinh.Name = "txt_mp_OrgEinh"
        Me.txt_mp_OrgEinh.Location = New System.Drawing.Point(602, 8)
        Me.txt_mp_OrgEinh.Size = New System.Drawing.Size(120, 20)
        '
        'lblMandantBearbeitenHeader
        '
        Me.lblMandantBearbeitenHeader.Name = "lblMandantBearbeitenHeader"
        Me.lblMandantBearbeitenHeader.Text = "Mandant Bearbeiten Header"
        Me.lblMandantBearbeitenHeader.Location = New System.Drawing.Point(728, 8)
        Me.lblMandantBearbeitenHeader.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantBearbeitenHeader.AutoSize = False
        '
        'txtMandantHinweis
        '
        Me.txtMandantHinweis.Name = "txtMandantHinweis"
        Me.txtMandantHinweis.Location = New System.Drawing.Point(8, 35)
        Me.txtMandantHinweis.Size = New System.Drawing.Size(120, 20)
        '
        'txt_mp_Strasse
        '
        Me.txt_mp_Strasse.Name = "txt_mp_Strasse"
        Me.txt_mp_Strasse.Location = New System.Drawing.Point(134, 35)
        Me.txt_mp_Strasse.Size = New System.Drawing.Size(120, 20)
        '
        'txt_mp_Ort
        '
        Me.txt_mp_Ort.Name = "txt_mp_Ort"
        Me.txt_mp_Ort.Location = New System.Drawing.Point(260, 35)
        Me.txt_mp_Ort.Size = New System.Drawing.Size(120, 20)
        '
        'txt_mp_Plz
        '
        Me.txt_mp_Plz.Name = "txt_mp_Plz"
        Me.txt_mp_Plz.Location = New System.Drawing.Point(386, 35)
        Me.txt_mp_Plz.Size = New System.Drawing.Size(120, 20)
        '
        'lblMandantHinweis
        '
        Me.lblMandantHinweis.Name = "lblMandantHinweis"
        Me.lblMandantHinweis.Text = "Mandant Hinweis"
        Me.lblMandantHinweis.Location = New System.Drawing.Point(512, 35)
        Me.lblMandantHinweis.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantHinweis.AutoSize = False
        '
        'txtLicence
        '
        Me.txtLicence.Name = "txtLicence"
        Me.txtLicence.Location = New System.Drawing.Point(122, 8)
        Me.txtLicence.Size = New System.Drawing.Size(120, 20)
        '
        'btnSterbeGeld
        '
        Me.btnSterbeGeld.Name = "btnSterbeGeld"
        Me.btnSterbeGeld.Text = "Sterbe Geld"
        Me.btnSterbeGeld.Location = New System.Drawing.Point(290, 8)
        Me.btnSterbeGeld.Size = New System.Drawing.Size(120, 25)
        '
        'chkStgJN
        '
        Me.chkStgJN.Name = "chkStgJN"
        Me.chkStgJN.Text = "Stg JN"
        Me.chkStgJN.Location = New System.Drawing.Point(416, 8)
        Me.chkStgJN.Size = New System.Drawing.Size(200, 20)
        '
        'chkHrJN
        '
        Me.chkHrJN.Name = "chkHrJN"
        Me.chkHrJN.Text = "Hr JN"
        Me.chkHrJN.Location = New System.Drawing.Point(622, 8)
        Me.chkHrJN.Size = New System.Drawing.Size(200, 20)
        '
        'chkIrAbgekuerzt
        '
        Me.chkIrAbgekuerzt.Name = "chkIrAbgekuerzt"
        Me.chkIrAbgekuerzt.Text = "Ir Abgekuerzt"
        Me.chkIrAbgekuerzt.Location = New System.Drawing.Point(8, 39)
        Me.chkIrAbgekuerzt.Size = New System.Drawing.Size(200, 20)
        '
        'chkIrJN
        '
        Me.chkIrJN.Name = "chkIrJN"
        Me.chkIrJN.Text = "Ir JN"
        Me.chkIrJN.Location = New System.Drawing.Point(214, 39)
        Me.chkIrJN.Size = New System.Drawing.Size(200, 20)
        '
        'chkArJN
        '
        Me.chkArJN.Name = "chkArJN"
        Me.chkArJN.Text = "Ar JN"
        Me.chkArJN.Location = New System.Drawing.Point(420, 39)
        Me.chkArJN.Size = New System.Drawing.Size(200, 20)
        '
        'lblRenteAb
        '
        Me.lblRenteAb.Name = "lblRenteAb"
        Me.lblRenteAb.Text = "Rente Ab"
        Me.lblRenteAb.Location = New System.Drawing.Point(8, 8)
        Me.lblRenteAb.Size = New System.Drawing.Size(150, 17)
        Me.lblRenteAb.AutoSize = False
        '
        'txtVwWert
        '
        Me.txtVwWert.Name = "txtVwWert"
        Me.txtVwWert.Location = New System.Drawing.Point(626, 39)
        Me.txtVwWert.Size = New System.Drawing.Size(120, 20)
        '
        'cmbVermoegensWert
        '
        Me.cmbVermoegensWert.Name = "cmbVermoegensWert"
        Me.cmbVermoegensWert.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbVermoegensWert.Location = New System.Drawing.Point(8, 65)
        Me.cmbVermoegensWert.Size = New System.Drawing.Size(150, 21)
        '
        'chkVwJN
        '
        Me.chkVwJN.Name = "chkVwJN"
        Me.chkVwJN.Text = "Vw JN"
        Me.chkVwJN.Location = New System.Drawing.Point(164, 65)
        Me.chkVwJN.Size = New System.Drawing.Size(200, 20)
        '
        'chkIEMandantenAnlegen
        '
        Me.chkIEMandantenAnlegen.Name = "chkIEMandantenAnlegen"
        Me.chkIEMandantenAnlegen.Text = "IEMandanten Anlegen"
        Me.chkIEMandantenAnlegen.Location = New System.Drawing.Point(8, 8)
        Me.chkIEMandantenAnlegen.Size = New System.Drawing.Size(200, 20)
        '
        'opt_genauesalter
        '
        Me.opt_genauesalter.Name = "opt_genauesalter"
        Me.opt_genauesalter.Text = "genauesalter"
        Me.opt_genauesalter.Location = New System.Drawing.Point(8, 8)
        Me.opt_genauesalter.Size = New System.Drawing.Size(200, 20)
        '
        'opt_vtalter
        '
        Me.opt_vtalter.Name = "opt_vtalter"
        Me.opt_vtalter.Text = "vtalter"
        Me.opt_vtalter.Location = New System.Drawing.Point(214, 8)
        Me.opt_vtalter.Size = New System.Drawing.Size(200, 20)
        '
        'tabStart
        '
        Me.tabStart.Name = "tabStart"
        Me.tabStart.Text = "Start"
        Me.tabStart.AutoScroll = True
        Me.tabStart.Controls.Add(Me.lstInfo)
        '
        'tabPageKennwortEingabe
        '
        Me.tabPageKennwortEingabe.Name = "tabPageKennwortEingabe"
        Me.tabPageKennwortEingabe.Text = "Page Kennwort Eingabe"
        Me.tabPageKennwortEingabe.AutoScroll = True
        Me.tabPageKennwortEingabe.Controls.Add(Me.pnlKennwortEingabe)
        Me.tabPageKennwortEingabe.Controls.Add(Me.txtKennWortName)
        Me.tabPageKennwortEingabe.Controls.Add(Me.lblKennwortEingabeUserKennwortDesc)
        Me.tabPageKennwortEingabe.Controls.Add(Me.txtKennWort)
        Me.tabPageKennwortEingabe.Controls.Add(Me.btnKennwortEingabeAbbruch)
        Me.tabPageKennwortEingabe.Controls.Add(Me.btnKennwortEingabeOk)
        Me.tabPageKennwortEingabe.Controls.Add(Me.lblKennwortEingabeDBKennwortDesc)
        '
        'tabPageKennwortVerwaltung
        '
        Me.tabPageKennwortVerwaltung.Name = "tabPageKennwortVerwaltung"
        Me.tabPageKennwortVerwaltung.Text = "Page Kennwort Verwaltung"
        Me.tabPageKennwortVerwaltung.AutoScroll = True
        Me.tabPageKennwortVerwaltung.Controls.Add(Me.pnlKennwortVerwaltung)
        Me.tabPageKennwortVerwaltung.Controls.Add(Me.lblUserKennWtVerwaltung)
        Me.tabPageKennwortVerwaltung.Controls.Add(Me.lblDBKennwortVerwaltungDescription)
        Me.tabPageKennwortVerwaltung.Controls.Add(Me.lblKwBisher)
        Me.tabPageKennwortVerwaltung.Controls.Add(Me.lblNeuesKennwortBest)
        '
        'txtOptBeschriftungMandant
        '
        Me.txtOptBeschriftungMandant.Name = "txtOptBeschriftungMandant"
        Me.txtOptBeschriftungMandant.Location = New System.Drawing.Point(8, 8)
        Me.txtOptBeschriftungMandant.Size = New System.Drawing.Size(120, 20)
        '
        'txtOptionenZusatz2
        '
        Me.txtOptionenZusatz2.Name = "txtOptionenZusatz2"
        Me.txtOptionenZusatz2.Location = New System.Drawing.Point(134, 8)
        Me.txtOptionenZusatz2.Size = New System.Drawing.Size(120, 20)
        '
        'txtOptionenZusatz1
        '
        Me.txtOptionenZusatz1.Name = "txtOptionenZusatz1"
        Me.txtOptionenZusatz1.Location = New System.Drawing.Point(260, 8)
        Me.txtOptionenZusatz1.Size = New System.Drawing.Size(120, 20)
        '
        'tabJubi
        '
        Me.tabJubi.Name = "tabJubi"
        Me.tabJubi.Text = "Jubi"
        Me.tabJubi.AutoScroll = True
        '
        'tabEinstellungen
        '
        Me.tabEinstellungen.Name = "tabEinstellungen"
        Me.tabEinstellungen.Text = "Einstellungen"
        Me.tabEinstellungen.AutoScroll = True
        Me.tabEinstellungen.Controls.Add(Me.pnlEinstellungenEakte)
        Me.tabEinstellungen.Controls.Add(Me.pnlEinstellungenMSSQL)
        '
        'chkGutaDruck
        '
        Me.chkGutaDruck.Name = "chkGutaDruck"
        Me.chkGutaDruck.Text = "Guta Druck"
        Me.chkGutaDruck.Location = New System.Drawing.Point(386, 8)
        Me.chkGutaDruck.Size = New System.Drawing.Size(200, 20)
        '
        'cmbGutaPrinter
        '
        Me.cmbGutaPrinter.Name = "cmbGutaPrinter"
        Me.cmbGutaPrinter.Location = New System.Drawing.Point(592, 8)
        Me.cmbGutaPrinter.Size = New System.Drawing.Size(150, 21)
        '
        'txtRgReportGuta
        '
        Me.txtRgReportGuta.Name = "txtRgReportGuta"
        Me.txtRgReportGuta.Location = New System.Drawing.Point(748, 8)
        Me.txtRgReportGuta.Size = New System.Drawing.Size(120, 20)
        '
        'chkOptDuplex
        '
        Me.chkOptDuplex.Name = "chkOptDuplex"
        Me.chkOptDuplex.Text = "Opt Duplex"
        Me.chkOptDuplex.Location = New System.Drawing.Point(8, 35)
        Me.chkOptDuplex.Size = New System.Drawing.Size(200, 20)
        '
        'cmbMnuPrint
        '
        Me.cmbMnuPrint.Name = "cmbMnuPrint"
        Me.cmbMnuPrint.Location = New System.Drawing.Point(214, 35)
        Me.cmbMnuPrint.Size = New System.Drawing.Size(150, 21)
        '
        'txtOptionenAnzJahre
        '
        Me.txtOptionenAnzJahre.Name = "txtOptionenAnzJahre"
        Me.txtOptionenAnzJahre.Location = New System.Drawing.Point(370, 35)
        Me.txtOptionenAnzJahre.Size = New System.Drawing.Size(120, 20)
        '
        'optSortierungPersonNummer
        '
        Me.optSortierungPersonNummer.Name = "optSortierungPersonNummer"
        Me.optSortierungPersonNummer.Text = "Sortierung Person Nummer"
        Me.optSortierungPersonNummer.Location = New System.Drawing.Point(496, 35)
        Me.optSortierungPersonNummer.Size = New System.Drawing.Size(200, 20)
        '
        'optSortierungPersonName
        '
        Me.optSortierungPersonName.Name = "optSortierungPersonName"
        Me.optSortierungPersonName.Text = "Sortierung Person Name"
        Me.optSortierungPersonName.Location = New System.Drawing.Point(8, 62)
        Me.optSortierungPersonName.Size = New System.Drawing.Size(200, 20)
        '
        'Panel3
        '
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Location = New System.Drawing.Point(214, 8)
        Me.Panel3.Size = New System.Drawing.Size(166, 45)
        Me.Panel3.AutoScroll = True
        Me.Panel3.Controls.Add(Me.Label12)
        '
        'Label12
        '
        Me.Label12.Name = "Label12"
        Me.Label12.Text = ""
        Me.Label12.Location = New System.Drawing.Point(8, 8)
        Me.Label12.Size = New System.Drawing.Size(150, 17)
        Me.Label12.AutoSize = False
        '
        'optAnsicht4
        '
        Me.optAnsicht4.Name = "optAnsicht4"
        Me.optAnsicht4.Text = "Ansicht4"
        Me.optAnsicht4.Location = New System.Drawing.Point(214, 62)
        Me.optAnsicht4.Size = New System.Drawing.Size(200, 20)
        '
        'optAnsicht1
        '
        Me.optAnsicht1.Name = "optAnsicht1"
        Me.optAnsicht1.Text = "Ansicht1"
        Me.optAnsicht1.Location = New System.Drawing.Point(420, 62)
        Me.optAnsicht1.Size = New System.Drawing.Size(200, 20)
        '
        'optAnsicht3
        '
        Me.optAnsicht3.Name = "optAnsicht3"
        Me.optAnsicht3.Text = "Ansicht3"
        Me.optAnsicht3.Location = New System.Drawing.Point(626, 62)
        Me.optAnsicht3.Size = New System.Drawing.Size(200, 20)
        '
        'optAnsicht2
        '
        Me.optAnsicht2.Name = "optAnsicht2"
        Me.optAnsicht2.Text = "Ansicht2"
        Me.optAnsicht2.Location = New System.Drawing.Point(8, 88)
        Me.optAnsicht2.Size = New System.Drawing.Size(200, 20)
        '
        'cmbRgFluktESTG
        '
        Me.cmbRgFluktESTG.Name = "cmbRgFluktESTG"
        Me.cmbRgFluktESTG.Location = New System.Drawing.Point(8, 8)
        Me.cmbRgFluktESTG.Size = New System.Drawing.Size(150, 21)
        '
        'lblBesTab
        '
        Me.lblBesTab.Name = "lblBesTab"
        Me.lblBesTab.Text = "Bes Tab"
        Me.lblBesTab.Location = New System.Drawing.Point(8, 993)
        Me.lblBesTab.Size = New System.Drawing.Size(150, 17)
        Me.lblBesTab.AutoSize = False
        '
        'txtRechnerisch
        '
        Me.txtRechnerisch.Name = "txtRechnerisch"
        Me.txtRechnerisch.Location = New System.Drawing.Point(8, 62)
        Me.txtRechnerisch.Size = New System.Drawing.Size(120, 20)
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Text = "Status"
        Me.lblStatus.Location = New System.Drawing.Point(8, 8)
        Me.lblStatus.Size = New System.Drawing.Size(150, 17)
        Me.lblStatus.AutoSize = False
        '
        'cmbJubiAllgemein
        '
        Me.cmbJubiAllgemein.Name = "cmbJubiAllgemein"
        Me.cmbJubiAllgemein.Location = New System.Drawing.Point(164, 8)
        Me.cmbJubiAllgemein.Size = New System.Drawing.Size(150, 21)
        '
        'chkEinstellungenUpdatesOnStart
        '
        Me.chkEinstellungenUpdatesOnStart.Name = "chkEinstellungenUpdatesOnStart"
        Me.chkEinstellungenUpdatesOnStart.Text = "Einstellungen Updates On Start"
        Me.chkEinstellungenUpdatesOnStart.Location = New System.Drawing.Point(8, 8)
        Me.chkEinstellungenUpdatesOnStart.Size = New System.Drawing.Size(200, 20)
        '
        'chkEinstellungenShowScannerDialog
        '
        Me.chkEinstellungenShowScannerDialog.Name = "chkEinstellungenShowScannerDialog"
        Me.chkEinstellungenShowScannerDialog.Text = "Einstellungen Show Scanner Dialog"
        Me.chkEinstellungenShowScannerDialog.Location = New System.Drawing.Point(214, 8)
        Me.chkEinstellungenShowScannerDialog.Size = New System.Drawing.Size(200, 20)
        '
        'txtEinstellungenDefSqlServer
        '
        Me.txtEinstellungenDefSqlServer.Name = "txtEinstellungenDefSqlServer"
        Me.txtEinstellungenDefSqlServer.Location = New System.Drawing.Point(420, 8)
        Me.txtEinstellungenDefSqlServer.Size = New System.Drawing.Size(120, 20)
        '
        'Panel2
        '
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Location = New System.Drawing.Point(8, 8)
        Me.Panel2.Size = New System.Drawing.Size(900, 515)
        Me.Panel2.AutoScroll = True
        Me.Panel2.Controls.Add(Me.chkIEMandantenAnlegen)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.Panel20)
        Me.Panel2.Controls.Add(Me.lblDatabaseErrorMessage)
        '
        'Panel20
        '
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Location = New System.Drawing.Point(8, 59)
        Me.Panel20.Size = New System.Drawing.Size(888, 413)
        Me.Panel20.AutoScroll = True
        Me.Panel20.Controls.Add(Me.txtOptBeschriftungMandant)
        Me.Panel20.Controls.Add(Me.txtOptionenZusatz2)
        Me.Panel20.Controls.Add(Me.txtOptionenZusatz1)
        Me.Panel20.Controls.Add(Me.chkGutaDruck)
        Me.Panel20.Controls.Add(Me.cmbGutaPrinter)
        Me.Panel20.Controls.Add(Me.txtRgReportGuta)
        Me.Panel20.Controls.Add(Me.chkOptDuplex)
        Me.Panel20.Controls.Add(Me.cmbMnuPrint)
        Me.Panel20.Controls.Add(Me.txtOptionenAnzJahre)
        Me.Panel20.Controls.Add(Me.optSortierungPersonNummer)
        Me.Panel20.Controls.Add(Me.optSortierungPersonName)
        Me.Panel20.Controls.Add(Me.optAnsicht4)
        Me.Panel20.Controls.Add(Me.optAnsicht1)
        Me.Panel20.Controls.Add(Me.optAnsicht3)
        Me.Panel20.Controls.Add(Me.optAnsicht2)
        Me.Panel20.Controls.Add(Me.rbNeuerImportExport)
        Me.Panel20.Controls.Add(Me.optDefDB)
        Me.Panel20.Controls.Add(Me.optDefMandant)
        Me.Panel20.Controls.Add(Me.cmdRgReportGuta)
        Me.Panel20.Controls.Add(Me.txtEmailAdresse)
        Me.Panel20.Controls.Add(Me.chkNurRelevanteBerichte)
        Me.Panel20.Controls.Add(Me.lblPersonZusatz2)
        Me.Panel20.Controls.Add(Me.lblPersonZusatz1)
        Me.Panel20.Controls.Add(Me.chkAnoZusatz)
        Me.Panel20.Controls.Add(Me.chkAnoName)
        Me.Panel20.Controls.Add(Me.chkAnoPersNr)
        Me.Panel20.Controls.Add(Me.Button3)
        Me.Panel20.Controls.Add(Me.Button4)
        Me.Panel20.Controls.Add(Me.TextBox2)
        Me.Panel20.Controls.Add(Me.Label1)
        Me.Panel20.Controls.Add(Me.TextBox3)
        Me.Panel20.Controls.Add(Me.TextBox4)
        Me.Panel20.Controls.Add(Me.Label2)
        Me.Panel20.Controls.Add(Me.Label3)
        Me.Panel20.Controls.Add(Me.Label4)
        Me.Panel20.Controls.Add(Me.Label5)
        Me.Panel20.Controls.Add(Me.DataGridView1)
        Me.Panel20.Controls.Add(Me.Label35)
        Me.Panel20.Controls.Add(Me.Label36)
        Me.Panel20.Controls.Add(Me.Button6)
        Me.Panel20.Controls.Add(Me.Button7)
        '
        'optKuerzErrechnen
        '
        Me.optKuerzErrechnen.Name = "optKuerzErrechnen"
        Me.optKuerzErrechnen.Text = "Kuerz Errechnen"
        Me.optKuerzErrechnen.Location = New System.Drawing.Point(164, 993)
        Me.optKuerzErrechnen.Size = New System.Drawing.Size(200, 20)
        '
        'lblDatabaseErrorMessage
        '
        Me.lblDatabaseErrorMessage.Name = "lblDatabaseErrorMessage"
        Me.lblDatabaseErrorMessage.Text = "Database Error Message"
        Me.lblDatabaseErrorMessage.Location = New System.Drawing.Point(8, 478)
        Me.lblDatabaseErrorMessage.Size = New System.Drawing.Size(150, 17)
        Me.lblDatabaseErrorMessage.AutoSize = False
        '
        'txtRechengrundlagen
        '
        Me.txtRechengrundlagen.Name = "txtRechengrundlagen"
        Me.txtRechengrundlagen.Text = "Rechengrundlagen"
        Me.txtRechengrundlagen.Location = New System.Drawing.Point(320, 8)
        Me.txtRechengrundlagen.Size = New System.Drawing.Size(150, 17)
        Me.txtRechengrundlagen.AutoSize = False
        '
        'lblRechenergebnis
        '
        Me.lblRechenergebnis.Name = "lblRechenergebnis"
        Me.lblRechenergebnis.Text = "Rechenergebnis"
        Me.lblRechenergebnis.Location = New System.Drawing.Point(476, 8)
        Me.lblRechenergebnis.Size = New System.Drawing.Size(150, 17)
        Me.lblRechenergebnis.AutoSize = False
        '
        'chkPrognoseZumStichtag
        '
        Me.chkPrognoseZumStichtag.Name = "chkPrognoseZumStichtag"
        Me.chkPrognoseZumStichtag.Text = "Prognose Zum Stichtag"
        Me.chkPrognoseZumStichtag.Location = New System.Drawing.Point(632, 8)
        Me.chkPrognoseZumStichtag.Size = New System.Drawing.Size(200, 20)
        '
        'cmbFluktuation
        '
        Me.cmbFluktuation.Name = "cmbFluktuation"
        Me.cmbFluktuation.Location = New System.Drawing.Point(8, 8)
        Me.cmbFluktuation.Size = New System.Drawing.Size(150, 21)
        '
        'Label121
        '
        Me.Label121.Name = "Label121"
        Me.Label121.Text = ""
        Me.Label121.Location = New System.Drawing.Point(164, 8)
        Me.Label121.Size = New System.Drawing.Size(150, 17)
        Me.Label121.AutoSize = False
        '
        'txtRgFlukWahrscheinlichkeit
        '
        Me.txtRgFlukWahrscheinlichkeit.Name = "txtRgFlukWahrscheinlichkeit"
        Me.txtRgFlukWahrscheinlichkeit.Location = New System.Drawing.Point(420, 8)
        Me.txtRgFlukWahrscheinlichkeit.Size = New System.Drawing.Size(120, 20)
        '
        'txtRgFLukEndAlter
        '
        Me.txtRgFLukEndAlter.Name = "txtRgFLukEndAlter"
        Me.txtRgFLukEndAlter.Location = New System.Drawing.Point(546, 8)
        Me.txtRgFLukEndAlter.Size = New System.Drawing.Size(120, 20)
        '
        'Panel7
        '
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Location = New System.Drawing.Point(320, 8)
        Me.Panel7.Size = New System.Drawing.Size(166, 49)
        Me.Panel7.AutoScroll = True
        Me.Panel7.Controls.Add(Me.cmbRgFluktESTG)
        '
        'chkRgmntelBeih
        '
        Me.chkRgmntelBeih.Name = "chkRgmntelBeih"
        Me.chkRgmntelBeih.Text = "Rgmntel Beih"
        Me.chkRgmntelBeih.Location = New System.Drawing.Point(492, 8)
        Me.chkRgmntelBeih.Size = New System.Drawing.Size(200, 20)
        '
        'cmbMntelVersorgung
        '
        Me.cmbMntelVersorgung.Name = "cmbMntelVersorgung"
        Me.cmbMntelVersorgung.Location = New System.Drawing.Point(698, 8)
        Me.cmbMntelVersorgung.Size = New System.Drawing.Size(150, 21)
        '
        'pnlRgBilmog
        '
        Me.pnlRgBilmog.Name = "pnlRgBilmog"
        Me.pnlRgBilmog.Location = New System.Drawing.Point(8, 8)
        Me.pnlRgBilmog.Size = New System.Drawing.Size(886, 240)
        Me.pnlRgBilmog.AutoScroll = True
        Me.pnlRgBilmog.Controls.Add(Me.cmbFluktuation)
        Me.pnlRgBilmog.Controls.Add(Me.Label121)
        Me.pnlRgBilmog.Controls.Add(Me.Panel7)
        Me.pnlRgBilmog.Controls.Add(Me.chkRgmntelBeih)
        Me.pnlRgBilmog.Controls.Add(Me.cmbMntelVersorgung)
        Me.pnlRgBilmog.Controls.Add(Me.chkRgGhEhAktive)
        Me.pnlRgBilmog.Controls.Add(Me.chkGehaltstrendATZ)
        Me.pnlRgBilmog.Controls.Add(Me.chkGehaltsTrendJubi)
        Me.pnlRgBilmog.Controls.Add(Me.lblRGRentenTrend)
        Me.pnlRgBilmog.Controls.Add(Me.txtRGBilmogGehaltstrend)
        Me.pnlRgBilmog.Controls.Add(Me.optDominanzAnrechnung)
        Me.pnlRgBilmog.Controls.Add(Me.optDominanzEintritt)
        Me.pnlRgBilmog.Controls.Add(Me.cmbBewertungsVerfahren)
        Me.pnlRgBilmog.Controls.Add(Me.txtRGZinsVers2)
        Me.pnlRgBilmog.Controls.Add(Me.cmdZinsKurve)
        Me.pnlRgBilmog.Controls.Add(Me.cmbRgBilmon)
        Me.pnlRgBilmog.Controls.Add(Me.Label107)
        Me.pnlRgBilmog.Controls.Add(Me.Label106)
        Me.pnlRgBilmog.Controls.Add(Me.Label105)
        Me.pnlRgBilmog.Controls.Add(Me.Label104)
        Me.pnlRgBilmog.Controls.Add(Me.Label96)
        Me.pnlRgBilmog.Controls.Add(Me.txtZinsJubi)
        Me.pnlRgBilmog.Controls.Add(Me.lblZinsJubi)
        Me.pnlRgBilmog.Controls.Add(Me.txtZinsVers)
        Me.pnlRgBilmog.Controls.Add(Me.txtZinsBH)
        Me.pnlRgBilmog.Controls.Add(Me.txtZinsATZ)
        Me.pnlRgBilmog.Controls.Add(Me.Label34)
        Me.pnlRgBilmog.Controls.Add(Me.Label33)
        Me.pnlRgBilmog.Controls.Add(Me.fbeginn)
        Me.pnlRgBilmog.Controls.Add(Me.cmbfbeg)
        Me.pnlRgBilmog.Controls.Add(Me.lblFbeg)
        Me.pnlRgBilmog.Controls.Add(Me.Berech_WaiEnd)
        Me.pnlRgBilmog.Controls.Add(Me.Label16)
        Me.pnlRgBilmog.Controls.Add(Me.lblRGZins7Jahre)
        Me.pnlRgBilmog.Controls.Add(Me.chkEhemAktiveBereitsRatierlich)
        '
        'chkRgGhTechRentner
        '
        Me.chkRgGhTechRentner.Name = "chkRgGhTechRentner"
        Me.chkRgGhTechRentner.Text = "Rg Gh Tech Rentner"
        Me.chkRgGhTechRentner.Location = New System.Drawing.Point(672, 8)
        Me.chkRgGhTechRentner.Size = New System.Drawing.Size(200, 20)
        '
        'chkRgGHKapital
        '
        Me.chkRgGHKapital.Name = "chkRgGHKapital"
        Me.chkRgGHKapital.Text = "Rg GHKapital"
        Me.chkRgGHKapital.Location = New System.Drawing.Point(8, 34)
        Me.chkRgGHKapital.Size = New System.Drawing.Size(200, 20)
        '
        'chkTrendBeih
        '
        Me.chkTrendBeih.Name = "chkTrendBeih"
        Me.chkTrendBeih.Text = "Trend Beih"
        Me.chkTrendBeih.Location = New System.Drawing.Point(214, 34)
        Me.chkTrendBeih.Size = New System.Drawing.Size(200, 20)
        '
        'txtRGBilmogRententrend
        '
        Me.txtRGBilmogRententrend.Name = "txtRGBilmogRententrend"
        Me.txtRGBilmogRententrend.Location = New System.Drawing.Point(420, 34)
        Me.txtRGBilmogRententrend.Size = New System.Drawing.Size(120, 20)
        '
        'chkRgGhEhAktive
        '
        Me.chkRgGhEhAktive.Name = "chkRgGhEhAktive"
        Me.chkRgGhEhAktive.Text = "Rg Gh Eh Aktive"
        Me.chkRgGhEhAktive.Location = New System.Drawing.Point(8, 63)
        Me.chkRgGhEhAktive.Size = New System.Drawing.Size(200, 20)
        '
        'chkGehaltstrendATZ
        '
        Me.chkGehaltstrendATZ.Name = "chkGehaltstrendATZ"
        Me.chkGehaltstrendATZ.Text = "Gehaltstrend ATZ"
        Me.chkGehaltstrendATZ.Location = New System.Drawing.Point(214, 63)
        Me.chkGehaltstrendATZ.Size = New System.Drawing.Size(200, 20)
        '
        'chkGehaltsTrendJubi
        '
        Me.chkGehaltsTrendJubi.Name = "chkGehaltsTrendJubi"
        Me.chkGehaltsTrendJubi.Text = "Gehalts Trend Jubi"
        Me.chkGehaltsTrendJubi.Location = New System.Drawing.Point(420, 63)
        Me.chkGehaltsTrendJubi.Size = New System.Drawing.Size(200, 20)
        '
        'lblRGRentenTrend
        '
        Me.lblRGRentenTrend.Name = "lblRGRentenTrend"
        Me.lblRGRentenTrend.Text = "RGRenten Trend"
        Me.lblRGRentenTrend.Location = New System.Drawing.Point(626, 63)
        Me.lblRGRentenTrend.Size = New System.Drawing.Size(150, 17)
        Me.lblRGRentenTrend.AutoSize = False
        '
        'txtRGBilmogGehaltstrend
        '
        Me.txtRGBilmogGehaltstrend.Name = "txtRGBilmogGehaltstrend"
        Me.txtRGBilmogGehaltstrend.Location = New System.Drawing.Point(8, 89)
        Me.txtRGBilmogGehaltstrend.Size = New System.Drawing.Size(120, 20)
        '
        'pnlRechenGrundLageBeamten
        '
        Me.pnlRechenGrundLageBeamten.Name = "pnlRechenGrundLageBeamten"
        Me.pnlRechenGrundLageBeamten.Location = New System.Drawing.Point(8, 8)
        Me.pnlRechenGrundLageBeamten.Size = New System.Drawing.Size(108, 30)
        Me.pnlRechenGrundLageBeamten.AutoScroll = True
        '
        'chkRGAmtszeitBeachten
        '
        Me.chkRGAmtszeitBeachten.Name = "chkRGAmtszeitBeachten"
        Me.chkRGAmtszeitBeachten.Text = "RGAmtszeit Beachten"
        Me.chkRGAmtszeitBeachten.Location = New System.Drawing.Point(546, 34)
        Me.chkRGAmtszeitBeachten.Size = New System.Drawing.Size(200, 20)
        '
        'optDominanzAnrechnung
        '
        Me.optDominanzAnrechnung.Name = "optDominanzAnrechnung"
        Me.optDominanzAnrechnung.Text = "Dominanz Anrechnung"
        Me.optDominanzAnrechnung.Location = New System.Drawing.Point(134, 89)
        Me.optDominanzAnrechnung.Size = New System.Drawing.Size(200, 20)
        '
        'chkRG45Dienstjahre
        '
        Me.chkRG45Dienstjahre.Name = "chkRG45Dienstjahre"
        Me.chkRG45Dienstjahre.Text = "RG45 Dienstjahre"
        Me.chkRG45Dienstjahre.Location = New System.Drawing.Point(8, 60)
        Me.chkRG45Dienstjahre.Size = New System.Drawing.Size(200, 20)
        '
        'chkRentenEinIR
        '
        Me.chkRentenEinIR.Name = "chkRentenEinIR"
        Me.chkRentenEinIR.Text = "Renten Ein IR"
        Me.chkRentenEinIR.Location = New System.Drawing.Point(214, 60)
        Me.chkRentenEinIR.Size = New System.Drawing.Size(200, 20)
        '
        'optDominanzEintritt
        '
        Me.optDominanzEintritt.Name = "optDominanzEintritt"
        Me.optDominanzEintritt.Text = "Dominanz Eintritt"
        Me.optDominanzEintritt.Location = New System.Drawing.Point(340, 89)
        Me.optDominanzEintritt.Size = New System.Drawing.Size(200, 20)
        '
        'cmbRGBundesLand
        '
        Me.cmbRGBundesLand.Name = "cmbRGBundesLand"
        Me.cmbRGBundesLand.Location = New System.Drawing.Point(420, 60)
        Me.cmbRGBundesLand.Size = New System.Drawing.Size(150, 21)
        '
        'berech_hblproz
        '
        Me.berech_hblproz.Name = "berech_hblproz"
        Me.berech_hblproz.Location = New System.Drawing.Point(576, 60)
        Me.berech_hblproz.Size = New System.Drawing.Size(120, 20)
        '
        'txtRgEndalterFWB
        '
        Me.txtRgEndalterFWB.Name = "txtRgEndalterFWB"
        Me.txtRgEndalterFWB.Location = New System.Drawing.Point(702, 60)
        Me.txtRgEndalterFWB.Size = New System.Drawing.Size(120, 20)
        '
        'cmbBesTabelle
        '
        Me.cmbBesTabelle.Name = "cmbBesTabelle"
        Me.cmbBesTabelle.Location = New System.Drawing.Point(8, 87)
        Me.cmbBesTabelle.Size = New System.Drawing.Size(150, 21)
        '
        'chkMindestversorgung
        '
        Me.chkMindestversorgung.Name = "chkMindestversorgung"
        Me.chkMindestversorgung.Text = "Mindestversorgung"
        Me.chkMindestversorgung.Location = New System.Drawing.Point(164, 87)
        Me.chkMindestversorgung.Size = New System.Drawing.Size(200, 20)
        '
        'Berech_MaxAnrRente_EUR
        '
        Me.Berech_MaxAnrRente_EUR.Name = "Berech_MaxAnrRente_EUR"
        Me.Berech_MaxAnrRente_EUR.Location = New System.Drawing.Point(370, 87)
        Me.Berech_MaxAnrRente_EUR.Size = New System.Drawing.Size(120, 20)
        '
        'Berech_AnrSV
        '
        Me.Berech_AnrSV.Name = "Berech_AnrSV"
        Me.Berech_AnrSV.Location = New System.Drawing.Point(496, 87)
        Me.Berech_AnrSV.Size = New System.Drawing.Size(120, 20)
        '
        'cmbErmittlungGRV
        '
        Me.cmbErmittlungGRV.Name = "cmbErmittlungGRV"
        Me.cmbErmittlungGRV.Location = New System.Drawing.Point(622, 87)
        Me.cmbErmittlungGRV.Size = New System.Drawing.Size(150, 21)
        '
        'pnlRGBerVariante
        '
        Me.pnlRGBerVariante.Name = "pnlRGBerVariante"
        Me.pnlRGBerVariante.Location = New System.Drawing.Point(8, 254)
        Me.pnlRGBerVariante.Size = New System.Drawing.Size(108, 30)
        Me.pnlRGBerVariante.AutoScroll = True
        '
        'cmbBewertungsVerfahren
        '
        Me.cmbBewertungsVerfahren.Name = "cmbBewertungsVerfahren"
        Me.cmbBewertungsVerfahren.Location = New System.Drawing.Point(546, 89)
        Me.cmbBewertungsVerfahren.Size = New System.Drawing.Size(150, 21)
        '
        'chkJubiRatierlich
        '
        Me.chkJubiRatierlich.Name = "chkJubiRatierlich"
        Me.chkJubiRatierlich.Text = "Jubi Ratierlich"
        Me.chkJubiRatierlich.Location = New System.Drawing.Point(8, 114)
        Me.chkJubiRatierlich.Size = New System.Drawing.Size(200, 20)
        '
        'cmbRgATZBerech
        '
        Me.cmbRgATZBerech.Name = "cmbRgATZBerech"
        Me.cmbRgATZBerech.Location = New System.Drawing.Point(214, 114)
        Me.cmbRgATZBerech.Size = New System.Drawing.Size(150, 21)
        '
        'pnlRGAltersVerschiebung
        '
        Me.pnlRGAltersVerschiebung.Name = "pnlRGAltersVerschiebung"
        Me.pnlRGAltersVerschiebung.Location = New System.Drawing.Point(248, 8)
        Me.pnlRGAltersVerschiebung.Size = New System.Drawing.Size(604, 53)
        Me.pnlRGAltersVerschiebung.AutoScroll = True
        Me.pnlRGAltersVerschiebung.Controls.Add(Me.lblProjektSpez)
        Me.pnlRGAltersVerschiebung.Controls.Add(Me.lblProjektSpezDimension)
        Me.pnlRGAltersVerschiebung.Controls.Add(Me.cmdRGZinsVektor)
        Me.pnlRGAltersVerschiebung.Controls.Add(Me.lblZins2)
        '
        'txtRgAltersVerschiebung
        '
        Me.txtRgAltersVerschiebung.Name = "txtRgAltersVerschiebung"
        Me.txtRgAltersVerschiebung.Location = New System.Drawing.Point(370, 114)
        Me.txtRgAltersVerschiebung.Size = New System.Drawing.Size(120, 20)
        '
        'lblRgRisiko
        '
        Me.lblRgRisiko.Name = "lblRgRisiko"
        Me.lblRgRisiko.Text = "Rg Risiko"
        Me.lblRgRisiko.Location = New System.Drawing.Point(496, 114)
        Me.lblRgRisiko.Size = New System.Drawing.Size(150, 17)
        Me.lblRgRisiko.AutoSize = False
        '
        'lblRgRisiko2
        '
        Me.lblRgRisiko2.Name = "lblRgRisiko2"
        Me.lblRgRisiko2.Text = "Rg Risiko2"
        Me.lblRgRisiko2.Location = New System.Drawing.Point(652, 114)
        Me.lblRgRisiko2.Size = New System.Drawing.Size(150, 17)
        Me.lblRgRisiko2.AutoSize = False
        '
        'cmbRgBeihilfetarif
        '
        Me.cmbRgBeihilfetarif.Name = "cmbRgBeihilfetarif"
        Me.cmbRgBeihilfetarif.Location = New System.Drawing.Point(8, 141)
        Me.cmbRgBeihilfetarif.Size = New System.Drawing.Size(150, 21)
        '
        'chkRgATZAbfindung
        '
        Me.chkRgATZAbfindung.Name = "chkRgATZAbfindung"
        Me.chkRgATZAbfindung.Text = "Rg ATZAbfindung"
        Me.chkRgATZAbfindung.Location = New System.Drawing.Point(164, 141)
        Me.chkRgATZAbfindung.Size = New System.Drawing.Size(200, 20)
        '
        'cmbRGJubi
        '
        Me.cmbRGJubi.Name = "cmbRGJubi"
        Me.cmbRGJubi.Location = New System.Drawing.Point(370, 141)
        Me.cmbRGJubi.Size = New System.Drawing.Size(150, 21)
        '
        'lblJubiVariante
        '
        Me.lblJubiVariante.Name = "lblJubiVariante"
        Me.lblJubiVariante.Text = "Jubi Variante"
        Me.lblJubiVariante.Location = New System.Drawing.Point(526, 141)
        Me.lblJubiVariante.Size = New System.Drawing.Size(150, 17)
        Me.lblJubiVariante.AutoSize = False
        '
        'txtProjektSpez
        '
        Me.txtProjektSpez.Name = "txtProjektSpez"
        Me.txtProjektSpez.Location = New System.Drawing.Point(682, 141)
        Me.txtProjektSpez.Size = New System.Drawing.Size(120, 20)
        '
        'lblProjektSpez
        '
        Me.lblProjektSpez.Name = "lblProjektSpez"
        Me.lblProjektSpez.Text = "Projekt Spez"
        Me.lblProjektSpez.Location = New System.Drawing.Point(8, 8)
        Me.lblProjektSpez.Size = New System.Drawing.Size(150, 17)
        Me.lblProjektSpez.AutoSize = False
        '
        'lblProjektSpezDimension
        '
        Me.lblProjektSpezDimension.Name = "lblProjektSpezDimension"
        Me.lblProjektSpezDimension.Text = "Projekt Spez Dimension"
        Me.lblProjektSpezDimension.Location = New System.Drawing.Point(164, 8)
        Me.lblProjektSpezDimension.Size = New System.Drawing.Size(150, 17)
        Me.lblProjektSpezDimension.AutoSize = False
        '
        'pnlRechenGrundLageAllg
        '
        Me.pnlRechenGrundLageAllg.Name = "pnlRechenGrundLageAllg"
        Me.pnlRechenGrundLageAllg.Location = New System.Drawing.Point(122, 8)
        Me.pnlRechenGrundLageAllg.Size = New System.Drawing.Size(108, 30)
        Me.pnlRechenGrundLageAllg.AutoScroll = True
        '
        'chkRGVerteilung
        '
        Me.chkRGVerteilung.Name = "chkRGVerteilung"
        Me.chkRGVerteilung.Text = "RGVerteilung"
        Me.chkRGVerteilung.Location = New System.Drawing.Point(8, 168)
        Me.chkRGVerteilung.Size = New System.Drawing.Size(200, 20)
        '
        'cmdRGZinsVektor
        '
        Me.cmdRGZinsVektor.Name = "cmdRGZinsVektor"
        Me.cmdRGZinsVektor.Text = "RGZins Vektor"
        Me.cmdRGZinsVektor.Location = New System.Drawing.Point(320, 8)
        Me.cmdRGZinsVektor.Size = New System.Drawing.Size(120, 25)
        '
        'lblZins2
        '
        Me.lblZins2.Name = "lblZins2"
        Me.lblZins2.Text = "Zins2"
        Me.lblZins2.Location = New System.Drawing.Point(446, 8)
        Me.lblZins2.Size = New System.Drawing.Size(150, 17)
        Me.lblZins2.AutoSize = False
        '
        'txtRGZinsVers2
        '
        Me.txtRGZinsVers2.Name = "txtRGZinsVers2"
        Me.txtRGZinsVers2.Location = New System.Drawing.Point(702, 89)
        Me.txtRGZinsVers2.Size = New System.Drawing.Size(120, 20)
        '
        'cmdZinsKurve
        '
        Me.cmdZinsKurve.Name = "cmdZinsKurve"
        Me.cmdZinsKurve.Text = "Zins Kurve"
        Me.cmdZinsKurve.Location = New System.Drawing.Point(8, 116)
        Me.cmdZinsKurve.Size = New System.Drawing.Size(120, 25)
        '
        'Berech_RentEnd
        '
        Me.Berech_RentEnd.Name = "Berech_RentEnd"
        Me.Berech_RentEnd.Location = New System.Drawing.Point(214, 168)
        Me.Berech_RentEnd.Size = New System.Drawing.Size(120, 20)
        '
        'cmbRgBilmon
        '
        Me.cmbRgBilmon.Name = "cmbRgBilmon"
        Me.cmbRgBilmon.Location = New System.Drawing.Point(134, 116)
        Me.cmbRgBilmon.Size = New System.Drawing.Size(150, 21)
        '
        'Label107
        '
        Me.Label107.Name = "Label107"
        Me.Label107.Text = ""
        Me.Label107.Location = New System.Drawing.Point(290, 116)
        Me.Label107.Size = New System.Drawing.Size(150, 17)
        Me.Label107.AutoSize = False
        '
        'Label106
        '
        Me.Label106.Name = "Label106"
        Me.Label106.Text = ""
        Me.Label106.Location = New System.Drawing.Point(446, 116)
        Me.Label106.Size = New System.Drawing.Size(150, 17)
        Me.Label106.AutoSize = False
        '
        'Label105
        '
        Me.Label105.Name = "Label105"
        Me.Label105.Text = ""
        Me.Label105.Location = New System.Drawing.Point(602, 116)
        Me.Label105.Size = New System.Drawing.Size(150, 17)
        Me.Label105.AutoSize = False
        '
        'Label104
        '
        Me.Label104.Name = "Label104"
        Me.Label104.Text = ""
        Me.Label104.Location = New System.Drawing.Point(8, 147)
        Me.Label104.Size = New System.Drawing.Size(150, 17)
        Me.Label104.AutoSize = False
        '
        'Label96
        '
        Me.Label96.Name = "Label96"
        Me.Label96.Text = ""
        Me.Label96.Location = New System.Drawing.Point(164, 147)
        Me.Label96.Size = New System.Drawing.Size(150, 17)
        Me.Label96.AutoSize = False
        '
        'txtZinsJubi
        '
        Me.txtZinsJubi.Name = "txtZinsJubi"
        Me.txtZinsJubi.Location = New System.Drawing.Point(320, 147)
        Me.txtZinsJubi.Size = New System.Drawing.Size(120, 20)
        '
        'lblZinsJubi
        '
        Me.lblZinsJubi.Name = "lblZinsJubi"
        Me.lblZinsJubi.Text = "Zins Jubi"
        Me.lblZinsJubi.Location = New System.Drawing.Point(446, 147)
        Me.lblZinsJubi.Size = New System.Drawing.Size(150, 17)
        Me.lblZinsJubi.AutoSize = False
        '
        'txtZinsVers
        '
        Me.txtZinsVers.Name = "txtZinsVers"
        Me.txtZinsVers.Location = New System.Drawing.Point(602, 147)
        Me.txtZinsVers.Size = New System.Drawing.Size(120, 20)
        '
        'txtZinsBH
        '
        Me.txtZinsBH.Name = "txtZinsBH"
        Me.txtZinsBH.Location = New System.Drawing.Point(728, 147)
        Me.txtZinsBH.Size = New System.Drawing.Size(120, 20)
        '
        'txtZinsATZ
        '
        Me.txtZinsATZ.Name = "txtZinsATZ"
        Me.txtZinsATZ.Location = New System.Drawing.Point(8, 173)
        Me.txtZinsATZ.Size = New System.Drawing.Size(120, 20)
        '
        'Label34
        '
        Me.Label34.Name = "Label34"
        Me.Label34.Text = ""
        Me.Label34.Location = New System.Drawing.Point(134, 173)
        Me.Label34.Size = New System.Drawing.Size(150, 17)
        Me.Label34.AutoSize = False
        '
        'Label33
        '
        Me.Label33.Name = "Label33"
        Me.Label33.Text = ""
        Me.Label33.Location = New System.Drawing.Point(290, 173)
        Me.Label33.Size = New System.Drawing.Size(150, 17)
        Me.Label33.AutoSize = False
        '
        'berech_anzren
        '
        Me.berech_anzren.Name = "berech_anzren"
        Me.berech_anzren.Location = New System.Drawing.Point(340, 168)
        Me.berech_anzren.Size = New System.Drawing.Size(120, 20)
        '
        'fbeginn
        '
        Me.fbeginn.Name = "fbeginn"
        Me.fbeginn.Location = New System.Drawing.Point(446, 173)
        Me.fbeginn.Size = New System.Drawing.Size(120, 20)
        '
        'cmbdynart
        '
        Me.cmbdynart.Name = "cmbdynart"
        Me.cmbdynart.Location = New System.Drawing.Point(466, 168)
        Me.cmbdynart.Size = New System.Drawing.Size(150, 21)
        '
        'cmbanspgew
        '
        Me.cmbanspgew.Name = "cmbanspgew"
        Me.cmbanspgew.Location = New System.Drawing.Point(622, 168)
        Me.cmbanspgew.Size = New System.Drawing.Size(150, 21)
        '
        'cmbfbeg
        '
        Me.cmbfbeg.Name = "cmbfbeg"
        Me.cmbfbeg.Location = New System.Drawing.Point(572, 173)
        Me.cmbfbeg.Size = New System.Drawing.Size(150, 21)
        '
        'lblFbeg
        '
        Me.lblFbeg.Name = "lblFbeg"
        Me.lblFbeg.Text = "Fbeg"
        Me.lblFbeg.Location = New System.Drawing.Point(728, 173)
        Me.lblFbeg.Size = New System.Drawing.Size(150, 17)
        Me.lblFbeg.AutoSize = False
        '
        'Berech_AktEnd
        '
        Me.Berech_AktEnd.Name = "Berech_AktEnd"
        Me.Berech_AktEnd.Location = New System.Drawing.Point(778, 168)
        Me.Berech_AktEnd.Size = New System.Drawing.Size(120, 20)
        '
        'Label17
        '
        Me.Label17.Name = "Label17"
        Me.Label17.Text = ""
        Me.Label17.Location = New System.Drawing.Point(8, 195)
        Me.Label17.Size = New System.Drawing.Size(150, 17)
        Me.Label17.AutoSize = False
        '
        'tabPageLizenz
        '
        Me.tabPageLizenz.Name = "tabPageLizenz"
        Me.tabPageLizenz.Text = "Page Lizenz"
        Me.tabPageLizenz.AutoScroll = True
        Me.tabPageLizenz.Controls.Add(Me.txtLicence)
        Me.tabPageLizenz.Controls.Add(Me.pnlRGAltersVerschiebung)
        Me.tabPageLizenz.Controls.Add(Me.pnlLicence)
        Me.tabPageLizenz.Controls.Add(Me.txtBenutzerFirma)
        Me.tabPageLizenz.Controls.Add(Me.txtBenutzerName)
        Me.tabPageLizenz.Controls.Add(Me.btnLicenceCancel)
        Me.tabPageLizenz.Controls.Add(Me.btnLicenceOk)
        Me.tabPageLizenz.Controls.Add(Me.lblLicenceDescription)
        '
        'tabMandant
        '
        Me.tabMandant.Name = "tabMandant"
        Me.tabMandant.Text = "Mandant"
        Me.tabMandant.AutoScroll = True
        Me.tabMandant.Controls.Add(Me.pnlMandantEdit)
        Me.tabMandant.Controls.Add(Me.txtNeuesKennwortBest)
        Me.tabMandant.Controls.Add(Me.txtKennwortBisher)
        Me.tabMandant.Controls.Add(Me.txtNeuesKennwort)
        Me.tabMandant.Controls.Add(Me.txtRTmodsx)
        Me.tabMandant.Controls.Add(Me.txtRTmodqxi)
        Me.tabMandant.Controls.Add(Me.txtRTmodix)
        Me.tabMandant.Controls.Add(Me.txtRTmodqxaa)
        Me.tabMandant.Controls.Add(Me.lblDauer)
        Me.tabMandant.Controls.Add(Me.btnInfoFortsetzen)
        Me.tabMandant.Controls.Add(Me.pnlMandantInfo)
        Me.tabMandant.Controls.Add(Me.Panel5)
        Me.tabMandant.Controls.Add(Me.cmdMandantInfoAlleAnz)
        Me.tabMandant.Controls.Add(Me.Label76)
        '
        'pnlMandantEdit
        '
        Me.pnlMandantEdit.Name = "pnlMandantEdit"
        Me.pnlMandantEdit.Location = New System.Drawing.Point(8, 8)
        Me.pnlMandantEdit.Size = New System.Drawing.Size(886, 241)
        Me.pnlMandantEdit.AutoScroll = True
        Me.pnlMandantEdit.Controls.Add(Me.cmbMandantBewertungsverfahren)
        Me.pnlMandantEdit.Controls.Add(Me.cmbMandantFinBeg)
        Me.pnlMandantEdit.Controls.Add(Me.cmbMandantZins)
        Me.pnlMandantEdit.Controls.Add(Me.txtMandantRenteAb)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_OrgEinh)
        Me.pnlMandantEdit.Controls.Add(Me.lblMandantBearbeitenHeader)
        Me.pnlMandantEdit.Controls.Add(Me.txtMandantHinweis)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Strasse)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Ort)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Plz)
        Me.pnlMandantEdit.Controls.Add(Me.lblMandantHinweis)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Mitglied)
        Me.pnlMandantEdit.Controls.Add(Me.txt_mp_Name)
        Me.pnlMandantEdit.Controls.Add(Me.grdErgebnis)
        '
        'txt_mp_Mitglied
        '
        Me.txt_mp_Mitglied.Name = "txt_mp_Mitglied"
        Me.txt_mp_Mitglied.Location = New System.Drawing.Point(668, 35)
        Me.txt_mp_Mitglied.Size = New System.Drawing.Size(120, 20)
        '
        'txt_mp_Name
        '
        Me.txt_mp_Name.Name = "txt_mp_Name"
        Me.txt_mp_Name.Location = New System.Drawing.Point(8, 61)
        Me.txt_mp_Name.Size = New System.Drawing.Size(120, 20)
        '
        'tabOptionen
        '
        Me.tabOptionen.Name = "tabOptionen"
        Me.tabOptionen.Text = "Optionen"
        Me.tabOptionen.AutoScroll = True
        Me.tabOptionen.Controls.Add(Me.pnlAnsichtErgebnis)
        Me.tabOptionen.Controls.Add(Me.pnlOptionenGutachten)
        Me.tabOptionen.Controls.Add(Me.pnlOptionenEMailAdresse)
        Me.tabOptionen.Controls.Add(Me.pnlOptionenBeschrZusatzinfo)
        Me.tabOptionen.Controls.Add(Me.pnlOptionenDrucken)
        Me.tabOptionen.Controls.Add(Me.pnlOptionenFarben)
        Me.tabOptionen.Controls.Add(Me.pnlOptionenAnsicht)
        Me.tabOptionen.Controls.Add(Me.pnlOptionen)
        '
        'pnlAnsichtErgebnis
        '
        Me.pnlAnsichtErgebnis.Name = "pnlAnsichtErgebnis"
        Me.pnlAnsichtErgebnis.Location = New System.Drawing.Point(8, 44)
        Me.pnlAnsichtErgebnis.Size = New System.Drawing.Size(108, 30)
        Me.pnlAnsichtErgebnis.AutoScroll = True
        '
        'pnlOptionenGutachten
        '
        Me.pnlOptionenGutachten.Name = "pnlOptionenGutachten"
        Me.pnlOptionenGutachten.Location = New System.Drawing.Point(8, 8)
        Me.pnlOptionenGutachten.Size = New System.Drawing.Size(108, 30)
        Me.pnlOptionenGutachten.AutoScroll = True
        '
        'pnlOptionenEMailAdresse
        '
        Me.pnlOptionenEMailAdresse.Name = "pnlOptionenEMailAdresse"
        Me.pnlOptionenEMailAdresse.Location = New System.Drawing.Point(122, 8)
        Me.pnlOptionenEMailAdresse.Size = New System.Drawing.Size(108, 30)
        Me.pnlOptionenEMailAdresse.AutoScroll = True
        '
        'pnlOptionenBeschrZusatzinfo
        '
        Me.pnlOptionenBeschrZusatzinfo.Name = "pnlOptionenBeschrZusatzinfo"
        Me.pnlOptionenBeschrZusatzinfo.Location = New System.Drawing.Point(236, 8)
        Me.pnlOptionenBeschrZusatzinfo.Size = New System.Drawing.Size(108, 30)
        Me.pnlOptionenBeschrZusatzinfo.AutoScroll = True
        '
        'pnlOptionenDrucken
        '
        Me.pnlOptionenDrucken.Name = "pnlOptionenDrucken"
        Me.pnlOptionenDrucken.Location = New System.Drawing.Point(350, 8)
        Me.pnlOptionenDrucken.Size = New System.Drawing.Size(108, 30)
        Me.pnlOptionenDrucken.AutoScroll = True
        '
        'pnlOptionenFarben
        '
        Me.pnlOptionenFarben.Name = "pnlOptionenFarben"
        Me.pnlOptionenFarben.Location = New System.Drawing.Point(464, 8)
        Me.pnlOptionenFarben.Size = New System.Drawing.Size(108, 30)
        Me.pnlOptionenFarben.AutoScroll = True
        '
        'pnlOptionenAnsicht
        '
        Me.pnlOptionenAnsicht.Name = "pnlOptionenAnsicht"
        Me.pnlOptionenAnsicht.Location = New System.Drawing.Point(578, 8)
        Me.pnlOptionenAnsicht.Size = New System.Drawing.Size(108, 30)
        Me.pnlOptionenAnsicht.AutoScroll = True
        '
        'tabRechenGrundLage
        '
        Me.tabRechenGrundLage.Name = "tabRechenGrundLage"
        Me.tabRechenGrundLage.Text = "Rechen Grund Lage"
        Me.tabRechenGrundLage.AutoScroll = True
        Me.tabRechenGrundLage.Controls.Add(Me.pnlRechenGrundLageBeamten)
        Me.tabRechenGrundLage.Controls.Add(Me.pnlRechenGrundLageAllg)
        Me.tabRechenGrundLage.Controls.Add(Me.pnlRG)
        '
        'pnlRG
        '
        Me.pnlRG.Name = "pnlRG"
        Me.pnlRG.Location = New System.Drawing.Point(236, 8)
        Me.pnlRG.Size = New System.Drawing.Size(108, 30)
        Me.pnlRG.AutoScroll = True
        '
        'pnlEinstellungenEakte
        '
        Me.pnlEinstellungenEakte.Name = "pnlEinstellungenEakte"
        Me.pnlEinstellungenEakte.Location = New System.Drawing.Point(8, 8)
        Me.pnlEinstellungenEakte.Size = New System.Drawing.Size(278, 81)
        Me.pnlEinstellungenEakte.AutoScroll = True
        Me.pnlEinstellungenEakte.Controls.Add(Me.cmdReportsSpeichern)
        Me.pnlEinstellungenEakte.Controls.Add(Me.pnlRgBhT)
        '
        'txtPersonNummer
        '
        Me.txtPersonNummer.Name = "txtPersonNummer"
        Me.txtPersonNummer.Location = New System.Drawing.Point(416, 8)
        Me.txtPersonNummer.Size = New System.Drawing.Size(120, 20)
        '
        'txtPersonName
        '
        Me.txtPersonName.Name = "txtPersonName"
        Me.txtPersonName.Location = New System.Drawing.Point(542, 8)
        Me.txtPersonName.Size = New System.Drawing.Size(120, 20)
        '
        'grdErgebnis
        '
        Me.grdErgebnis.Name = "grdErgebnis"
        Me.grdErgebnis.AllowUserToAddRows = False
        Me.grdErgebnis.Location = New System.Drawing.Point(134, 61)
        Me.grdErgebnis.Size = New System.Drawing.Size(560, 160)
        Me.grdErgebnis.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Version, Me.Alter})
        '
        'grdKuerzungsFaktor
        '
        Me.grdKuerzungsFaktor.Name = "grdKuerzungsFaktor"
        Me.grdKuerzungsFaktor.Location = New System.Drawing.Point(8, 8)
        Me.grdKuerzungsFaktor.Size = New System.Drawing.Size(560, 160)
        Me.grdKuerzungsFaktor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Jahr})
        '
        'txtNeuesKennwortBest
        '
        Me.txtNeuesKennwortBest.Name = "txtNeuesKennwortBest"
        Me.txtNeuesKennwortBest.Location = New System.Drawing.Point(180, 255)
        Me.txtNeuesKennwortBest.Size = New System.Drawing.Size(120, 20)
        '
        'txtKennwortBisher
        '
        Me.txtKennwortBisher.Name = "txtKennwortBisher"
        Me.txtKennwortBisher.Location = New System.Drawing.Point(306, 255)
        Me.txtKennwortBisher.Size = New System.Drawing.Size(120, 20)
        '
        'txtNeuesKennwort
        '
        Me.txtNeuesKennwort.Name = "txtNeuesKennwort"
        Me.txtNeuesKennwort.Location = New System.Drawing.Point(432, 255)
        Me.txtNeuesKennwort.Size = New System.Drawing.Size(120, 20)
        '
        'txtRTmodsx
        '
        Me.txtRTmodsx.Name = "txtRTmodsx"
        Me.txtRTmodsx.Location = New System.Drawing.Point(558, 255)
        Me.txtRTmodsx.Size = New System.Drawing.Size(120, 20)
        '
        'txtRTmodqxi
        '
        Me.txtRTmodqxi.Name = "txtRTmodqxi"
        Me.txtRTmodqxi.Location = New System.Drawing.Point(684, 255)
        Me.txtRTmodqxi.Size = New System.Drawing.Size(120, 20)
        '
        'txtRTmodix
        '
        Me.txtRTmodix.Name = "txtRTmodix"
        Me.txtRTmodix.Location = New System.Drawing.Point(8, 306)
        Me.txtRTmodix.Size = New System.Drawing.Size(120, 20)
        '
        'txtRTmodqxaa
        '
        Me.txtRTmodqxaa.Name = "txtRTmodqxaa"
        Me.txtRTmodqxaa.Location = New System.Drawing.Point(134, 306)
        Me.txtRTmodqxaa.Size = New System.Drawing.Size(120, 20)
        '
        'grpDienstverhältnis
        '
        Me.grpDienstverhältnis.Name = "grpDienstverhältnis"
        Me.grpDienstverhältnis.Text = "Dienstverhältnis"
        Me.grpDienstverhältnis.Location = New System.Drawing.Point(370, 993)
        Me.grpDienstverhältnis.Size = New System.Drawing.Size(166, 45)
        Me.grpDienstverhältnis.Controls.Add(Me.lblRenteAb)
        '
        'txtJubiStart
        '
        Me.txtJubiStart.Name = "txtJubiStart"
        Me.txtJubiStart.Location = New System.Drawing.Point(370, 65)
        Me.txtJubiStart.Size = New System.Drawing.Size(120, 20)
        '
        'lblJubiAb
        '
        Me.lblJubiAb.Name = "lblJubiAb"
        Me.lblJubiAb.Text = "Jubi Ab"
        Me.lblJubiAb.Location = New System.Drawing.Point(496, 65)
        Me.lblJubiAb.Size = New System.Drawing.Size(150, 17)
        Me.lblJubiAb.AutoSize = False
        '
        'txtDatumAbgang
        '
        Me.txtDatumAbgang.Name = "txtDatumAbgang"
        Me.txtDatumAbgang.Location = New System.Drawing.Point(134, 62)
        Me.txtDatumAbgang.Size = New System.Drawing.Size(120, 20)
        '
        'txtEndeAmtszeit
        '
        Me.txtEndeAmtszeit.Name = "txtEndeAmtszeit"
        Me.txtEndeAmtszeit.Location = New System.Drawing.Point(260, 62)
        Me.txtEndeAmtszeit.Size = New System.Drawing.Size(120, 20)
        '
        'lblEndeAmtszeit
        '
        Me.lblEndeAmtszeit.Name = "lblEndeAmtszeit"
        Me.lblEndeAmtszeit.Text = "Ende Amtszeit"
        Me.lblEndeAmtszeit.Location = New System.Drawing.Point(386, 62)
        Me.lblEndeAmtszeit.Size = New System.Drawing.Size(150, 17)
        Me.lblEndeAmtszeit.AutoSize = False
        '
        'lblDatumAbgang
        '
        Me.lblDatumAbgang.Name = "lblDatumAbgang"
        Me.lblDatumAbgang.Text = "Datum Abgang"
        Me.lblDatumAbgang.Location = New System.Drawing.Point(542, 62)
        Me.lblDatumAbgang.Size = New System.Drawing.Size(150, 17)
        Me.lblDatumAbgang.AutoSize = False
        '
        'txtDatumAnrBeg
        '
        Me.txtDatumAnrBeg.Name = "txtDatumAnrBeg"
        Me.txtDatumAnrBeg.Location = New System.Drawing.Point(698, 62)
        Me.txtDatumAnrBeg.Size = New System.Drawing.Size(120, 20)
        '
        'lblDatumAnrBeg
        '
        Me.lblDatumAnrBeg.Name = "lblDatumAnrBeg"
        Me.lblDatumAnrBeg.Text = "Datum Anr Beg"
        Me.lblDatumAnrBeg.Location = New System.Drawing.Point(8, 88)
        Me.lblDatumAnrBeg.Size = New System.Drawing.Size(150, 17)
        Me.lblDatumAnrBeg.AutoSize = False
        '
        'lblDatumZusage
        '
        Me.lblDatumZusage.Name = "lblDatumZusage"
        Me.lblDatumZusage.Text = "Datum Zusage"
        Me.lblDatumZusage.Location = New System.Drawing.Point(8, 8)
        Me.lblDatumZusage.Size = New System.Drawing.Size(150, 17)
        Me.lblDatumZusage.AutoSize = False
        '
        'txtDatumZusage
        '
        Me.txtDatumZusage.Name = "txtDatumZusage"
        Me.txtDatumZusage.Location = New System.Drawing.Point(164, 88)
        Me.txtDatumZusage.Size = New System.Drawing.Size(120, 20)
        '
        'txtDatumErstZugang
        '
        Me.txtDatumErstZugang.Name = "txtDatumErstZugang"
        Me.txtDatumErstZugang.Location = New System.Drawing.Point(8, 8)
        Me.txtDatumErstZugang.Size = New System.Drawing.Size(120, 20)
        '
        'lblDatumErstZugang
        '
        Me.lblDatumErstZugang.Name = "lblDatumErstZugang"
        Me.lblDatumErstZugang.Text = "Datum Erst Zugang"
        Me.lblDatumErstZugang.Location = New System.Drawing.Point(164, 8)
        Me.lblDatumErstZugang.Size = New System.Drawing.Size(150, 17)
        Me.lblDatumErstZugang.AutoSize = False
        '
        'grpVersorgungsart
        '
        Me.grpVersorgungsart.Name = "grpVersorgungsart"
        Me.grpVersorgungsart.Text = "Versorgungsart"
        Me.grpVersorgungsart.Location = New System.Drawing.Point(8, 290)
        Me.grpVersorgungsart.Size = New System.Drawing.Size(826, 75)
        Me.grpVersorgungsart.Controls.Add(Me.lblDatumZusage)
        Me.grpVersorgungsart.Controls.Add(Me.lblDatumErstZugang)
        Me.grpVersorgungsart.Controls.Add(Me.txtBemerkungen)
        Me.grpVersorgungsart.Controls.Add(Me.txtMandantZinsATZ)
        Me.grpVersorgungsart.Controls.Add(Me.txtMandantZinsBH)
        Me.grpVersorgungsart.Controls.Add(Me.txtMandantZinsVers)
        Me.grpVersorgungsart.Controls.Add(Me.txtMandantHRWert)
        Me.grpVersorgungsart.Controls.Add(Me.txtMandantAnzRen)
        Me.grpVersorgungsart.Controls.Add(Me.txtMandantAnrechGesRenteProz)
        Me.grpVersorgungsart.Controls.Add(Me.cmb_mp_BundesLand)
        Me.grpVersorgungsart.Controls.Add(Me.txtMandantWaisenEA)
        '
        'chkisAltersgeld
        '
        Me.chkisAltersgeld.Name = "chkisAltersgeld"
        Me.chkisAltersgeld.Text = "is Altersgeld"
        Me.chkisAltersgeld.Location = New System.Drawing.Point(542, 993)
        Me.chkisAltersgeld.Size = New System.Drawing.Size(200, 20)
        '
        'pnlBAZ
        '
        Me.pnlBAZ.Name = "pnlBAZ"
        Me.pnlBAZ.Location = New System.Drawing.Point(8, 8)
        Me.pnlBAZ.Size = New System.Drawing.Size(322, 49)
        Me.pnlBAZ.AutoScroll = True
        Me.pnlBAZ.Controls.Add(Me.cmbPersonenGruppe)
        Me.pnlBAZ.Controls.Add(Me.cmbVersorgungsart)
        '
        'txtBAZWahl
        '
        Me.txtBAZWahl.Name = "txtBAZWahl"
        Me.txtBAZWahl.Location = New System.Drawing.Point(748, 993)
        Me.txtBAZWahl.Size = New System.Drawing.Size(120, 20)
        '
        'lblBAZWahl
        '
        Me.lblBAZWahl.Name = "lblBAZWahl"
        Me.lblBAZWahl.Text = "BAZWahl"
        Me.lblBAZWahl.Location = New System.Drawing.Point(8, 1044)
        Me.lblBAZWahl.Size = New System.Drawing.Size(150, 17)
        Me.lblBAZWahl.AutoSize = False
        '
        'chkIsBeamterAufZeit
        '
        Me.chkIsBeamterAufZeit.Name = "chkIsBeamterAufZeit"
        Me.chkIsBeamterAufZeit.Text = "Is Beamter Auf Zeit"
        Me.chkIsBeamterAufZeit.Location = New System.Drawing.Point(164, 1044)
        Me.chkIsBeamterAufZeit.Size = New System.Drawing.Size(200, 20)
        '
        'chkAbgangAusBv
        '
        Me.chkAbgangAusBv.Name = "chkAbgangAusBv"
        Me.chkAbgangAusBv.Text = "Abgang Aus Bv"
        Me.chkAbgangAusBv.Location = New System.Drawing.Point(370, 1044)
        Me.chkAbgangAusBv.Size = New System.Drawing.Size(200, 20)
        '
        'cmbPersonenGruppe
        '
        Me.cmbPersonenGruppe.Name = "cmbPersonenGruppe"
        Me.cmbPersonenGruppe.Location = New System.Drawing.Point(8, 8)
        Me.cmbPersonenGruppe.Size = New System.Drawing.Size(150, 21)
        '
        'cmbVersorgungsart
        '
        Me.cmbVersorgungsart.Name = "cmbVersorgungsart"
        Me.cmbVersorgungsart.Location = New System.Drawing.Point(164, 8)
        Me.cmbVersorgungsart.Size = New System.Drawing.Size(150, 21)
        '
        'cmdReportsVersioning
        '
        Me.cmdReportsVersioning.Name = "cmdReportsVersioning"
        Me.cmdReportsVersioning.Text = "Reports Versioning"
        Me.cmdReportsVersioning.Location = New System.Drawing.Point(8, 8)
        Me.cmdReportsVersioning.Size = New System.Drawing.Size(120, 25)
        '
        'cmdSupport
        '
        Me.cmdSupport.Name = "cmdSupport"
        Me.cmdSupport.Text = "Support"
        Me.cmdSupport.Location = New System.Drawing.Point(134, 8)
        Me.cmdSupport.Size = New System.Drawing.Size(120, 25)
        '
        'TabBenutzerVerwaltung
        '
        Me.TabBenutzerVerwaltung.Name = "TabBenutzerVerwaltung"
        Me.TabBenutzerVerwaltung.Text = "Tab Benutzer Verwaltung"
        Me.TabBenutzerVerwaltung.AutoScroll = True
        Me.TabBenutzerVerwaltung.Controls.Add(Me.pnlBAZ)
        Me.TabBenutzerVerwaltung.Controls.Add(Me.pnlBVSqlServer)
        Me.TabBenutzerVerwaltung.Controls.Add(Me.cmdBVSqlServerAddUser)
        Me.TabBenutzerVerwaltung.Controls.Add(Me.grdBVSqlServer)
        '
        'pnlBVSqlServer
        '
        Me.pnlBVSqlServer.Name = "pnlBVSqlServer"
        Me.pnlBVSqlServer.Location = New System.Drawing.Point(336, 8)
        Me.pnlBVSqlServer.Size = New System.Drawing.Size(108, 30)
        Me.pnlBVSqlServer.AutoScroll = True
        '
        'cmdBVSqlServerAddUser
        '
        Me.cmdBVSqlServerAddUser.Name = "cmdBVSqlServerAddUser"
        Me.cmdBVSqlServerAddUser.Text = "BVSql Server Add User"
        Me.cmdBVSqlServerAddUser.Location = New System.Drawing.Point(450, 8)
        Me.cmdBVSqlServerAddUser.Size = New System.Drawing.Size(120, 25)
        '
        'grdBVSqlServer
        '
        Me.grdBVSqlServer.Name = "grdBVSqlServer"
        Me.grdBVSqlServer.Location = New System.Drawing.Point(8, 63)
        Me.grdBVSqlServer.Size = New System.Drawing.Size(560, 160)
        Me.grdBVSqlServer.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.dbCreator, Me.sysAdmin, Me.db_reader, Me.db_writer, Me.db_owner})
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.HeaderText = "Data Grid View Text Box Column6"
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.HeaderText = "Data Grid View Text Box Column7"
        '
        'dbCreator
        '
        Me.dbCreator.Name = "dbCreator"
        Me.dbCreator.HeaderText = "db Creator"
        '
        'sysAdmin
        '
        Me.sysAdmin.Name = "sysAdmin"
        Me.sysAdmin.HeaderText = "sys Admin"
        '
        'db_reader
        '
        Me.db_reader.Name = "db_reader"
        Me.db_reader.HeaderText = "db reader"
        '
        'db_writer
        '
        Me.db_writer.Name = "db_writer"
        Me.db_writer.HeaderText = "db writer"
        '
        'db_owner
        '
        Me.db_owner.Name = "db_owner"
        Me.db_owner.HeaderText = "db owner"
        '
        'cmdBVSqlServerCancel
        '
        Me.cmdBVSqlServerCancel.Name = "cmdBVSqlServerCancel"
        Me.cmdBVSqlServerCancel.Text = "BVSql Server Cancel"
        Me.cmdBVSqlServerCancel.Location = New System.Drawing.Point(8, 371)
        Me.cmdBVSqlServerCancel.Size = New System.Drawing.Size(120, 25)
        '
        'cmdBVSqlServerOK
        '
        Me.cmdBVSqlServerOK.Name = "cmdBVSqlServerOK"
        Me.cmdBVSqlServerOK.Text = "BVSql Server OK"
        Me.cmdBVSqlServerOK.Location = New System.Drawing.Point(134, 371)
        Me.cmdBVSqlServerOK.Size = New System.Drawing.Size(120, 25)
        '
        'pnlBVAccess
        '
        Me.pnlBVAccess.Name = "pnlBVAccess"
        Me.pnlBVAccess.Location = New System.Drawing.Point(260, 371)
        Me.pnlBVAccess.Size = New System.Drawing.Size(108, 30)
        Me.pnlBVAccess.AutoScroll = True
        '
        'btnBVAccessCancel
        '
        Me.btnBVAccessCancel.Name = "btnBVAccessCancel"
        Me.btnBVAccessCancel.Text = "BVAccess Cancel"
        Me.btnBVAccessCancel.Location = New System.Drawing.Point(8, 8)
        Me.btnBVAccessCancel.Size = New System.Drawing.Size(120, 25)
        '
        'btnBVAccessOK
        '
        Me.btnBVAccessOK.Name = "btnBVAccessOK"
        Me.btnBVAccessOK.Text = "BVAccess OK"
        Me.btnBVAccessOK.Location = New System.Drawing.Point(134, 8)
        Me.btnBVAccessOK.Size = New System.Drawing.Size(120, 25)
        '
        'grdBVAccess
        '
        Me.grdBVAccess.Name = "grdBVAccess"
        Me.grdBVAccess.Location = New System.Drawing.Point(260, 8)
        Me.grdBVAccess.Size = New System.Drawing.Size(560, 160)
        Me.grdBVAccess.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Benutzername, Me.Kennwort, Me.Verwalten})
        '
        'ID
        '
        Me.ID.Name = "ID"
        Me.ID.HeaderText = "ID"
        '
        'Benutzername
        '
        Me.Benutzername.Name = "Benutzername"
        Me.Benutzername.HeaderText = "Benutzername"
        '
        'Kennwort
        '
        Me.Kennwort.Name = "Kennwort"
        Me.Kennwort.HeaderText = "Kennwort"
        '
        'Verwalten
        '
        Me.Verwalten.Name = "Verwalten"
        Me.Verwalten.HeaderText = "Verwalten"
        '
        'Rechnen
        '
        Me.Rechnen.Name = "Rechnen"
        Me.Rechnen.HeaderText = "Rechnen"
        '
        'Admin
        '
        Me.Admin.Name = "Admin"
        Me.Admin.HeaderText = "Admin"
        '
        'TabPageEAP
        '
        Me.TabPageEAP.Name = "TabPageEAP"
        Me.TabPageEAP.Text = "Tab Page EAP"
        Me.TabPageEAP.AutoScroll = True
        Me.TabPageEAP.Controls.Add(Me.btnBVAccessCancel)
        Me.TabPageEAP.Controls.Add(Me.btnBVAccessOK)
        Me.TabPageEAP.Controls.Add(Me.grdBVAccess)
        '
        'pnlEAkteParam
        '
        Me.pnlEAkteParam.Name = "pnlEAkteParam"
        Me.pnlEAkteParam.Location = New System.Drawing.Point(8, 8)
        Me.pnlEAkteParam.Size = New System.Drawing.Size(108, 30)
        Me.pnlEAkteParam.AutoScroll = True
        '
        'grdEAkteParam
        '
        Me.grdEAkteParam.Name = "grdEAkteParam"
        Me.grdEAkteParam.Location = New System.Drawing.Point(8, 98)
        Me.grdEAkteParam.Size = New System.Drawing.Size(560, 160)
        Me.grdEAkteParam.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Rechnen, Me.Admin, Me.grdEakteColListe, Me.grdEakteColBeschreibung, Me.grdEAkteColIndividuell, Me.ReportName})
        '
        'grdEakteColListe
        '
        Me.grdEakteColListe.Name = "grdEakteColListe"
        Me.grdEakteColListe.HeaderText = "Eakte Col Liste"
        '
        'grdEakteColBeschreibung
        '
        Me.grdEakteColBeschreibung.Name = "grdEakteColBeschreibung"
        Me.grdEakteColBeschreibung.HeaderText = "Eakte Col Beschreibung"
        '
        'grdEAkteColIndividuell
        '
        Me.grdEAkteColIndividuell.Name = "grdEAkteColIndividuell"
        Me.grdEAkteColIndividuell.HeaderText = "EAkte Col Individuell"
        '
        'ReportName
        '
        Me.ReportName.Name = "ReportName"
        Me.ReportName.HeaderText = "Report Name"
        '
        'txtstellen
        '
        Me.txtstellen.Name = "txtstellen"
        Me.txtstellen.Location = New System.Drawing.Point(574, 98)
        Me.txtstellen.Size = New System.Drawing.Size(120, 20)
        '
        'chkgruppierung
        '
        Me.chkgruppierung.Name = "chkgruppierung"
        Me.chkgruppierung.Text = "gruppierung"
        Me.chkgruppierung.Location = New System.Drawing.Point(700, 98)
        Me.chkgruppierung.Size = New System.Drawing.Size(200, 20)
        '
        'chkunterordner
        '
        Me.chkunterordner.Name = "chkunterordner"
        Me.chkunterordner.Text = "unterordner"
        Me.chkunterordner.Location = New System.Drawing.Point(8, 264)
        Me.chkunterordner.Size = New System.Drawing.Size(200, 20)
        '
        'txtpfad
        '
        Me.txtpfad.Name = "txtpfad"
        Me.txtpfad.Location = New System.Drawing.Point(214, 264)
        Me.txtpfad.Size = New System.Drawing.Size(120, 20)
        '
        'TabPageEAkte
        '
        Me.TabPageEAkte.Name = "TabPageEAkte"
        Me.TabPageEAkte.Text = "Tab Page EAkte"
        Me.TabPageEAkte.AutoScroll = True
        Me.TabPageEAkte.Controls.Add(Me.toolBarEakte)
        Me.TabPageEAkte.Controls.Add(Me.pnlEAkteParam)
        Me.TabPageEAkte.Controls.Add(Me.grdEAkteParam)
        Me.TabPageEAkte.Controls.Add(Me.txtstellen)
        Me.TabPageEAkte.Controls.Add(Me.chkgruppierung)
        Me.TabPageEAkte.Controls.Add(Me.chkunterordner)
        Me.TabPageEAkte.Controls.Add(Me.txtpfad)
        Me.TabPageEAkte.Controls.Add(Me.pnlEakte)
        Me.TabPageEAkte.Controls.Add(Me.WebBrowser1)
        '
        'pnlEakte
        '
        Me.pnlEakte.Name = "pnlEakte"
        Me.pnlEakte.Location = New System.Drawing.Point(8, 44)
        Me.pnlEakte.Size = New System.Drawing.Size(826, 48)
        Me.pnlEakte.AutoScroll = True
        Me.pnlEakte.Controls.Add(Me.txtElAkteDatum)
        Me.pnlEakte.Controls.Add(Me.lblSeiten)
        Me.pnlEakte.Controls.Add(Me.txtEakteInhalt)
        Me.pnlEakte.Controls.Add(Me.lblImageControl)
        Me.pnlEakte.Controls.Add(Me.txtEakteDatei)
        Me.pnlEakte.Controls.Add(Me.txt_mp_MandantId)
        '
        'txtElAkteDatum
        '
        Me.txtElAkteDatum.Name = "txtElAkteDatum"
        Me.txtElAkteDatum.Location = New System.Drawing.Point(8, 8)
        Me.txtElAkteDatum.Size = New System.Drawing.Size(120, 20)
        '
        'Datum
        '
        Me.Datum.Text = "Datum"
        Me.Datum.Width = 150
        '
        'Inhalt
        '
        Me.Inhalt.Text = "Inhalt"
        Me.Inhalt.Width = 150
        '
        'Ersteller
        '
        Me.Ersteller.Text = "Ersteller"
        Me.Ersteller.Width = 150
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Location = New System.Drawing.Point(340, 264)
        Me.WebBrowser1.Size = New System.Drawing.Size(560, 300)
        '
        'lblSeiten
        '
        Me.lblSeiten.Name = "lblSeiten"
        Me.lblSeiten.Text = "Seiten"
        Me.lblSeiten.Location = New System.Drawing.Point(134, 8)
        Me.lblSeiten.Size = New System.Drawing.Size(150, 17)
        Me.lblSeiten.AutoSize = False
        '
        'txtEakteInhalt
        '
        Me.txtEakteInhalt.Name = "txtEakteInhalt"
        Me.txtEakteInhalt.Location = New System.Drawing.Point(290, 8)
        Me.txtEakteInhalt.Size = New System.Drawing.Size(120, 20)
        '
        'lblImageControl
        '
        Me.lblImageControl.Name = "lblImageControl"
        Me.lblImageControl.Text = "Image Control"
        Me.lblImageControl.Location = New System.Drawing.Point(416, 8)
        Me.lblImageControl.Size = New System.Drawing.Size(150, 17)
        Me.lblImageControl.AutoSize = False
        '
        'txtEakteDatei
        '
        Me.txtEakteDatei.Name = "txtEakteDatei"
        Me.txtEakteDatei.Location = New System.Drawing.Point(572, 8)
        Me.txtEakteDatei.Size = New System.Drawing.Size(120, 20)
        '
        'TabPageImpExp
        '
        Me.TabPageImpExp.Name = "TabPageImpExp"
        Me.TabPageImpExp.Text = "Tab Page Imp Exp"
        Me.TabPageImpExp.AutoScroll = True
        Me.TabPageImpExp.Controls.Add(Me.pnlImpExp)
        Me.TabPageImpExp.Controls.Add(Me.btnIEExport)
        Me.TabPageImpExp.Controls.Add(Me.Label186)
        Me.TabPageImpExp.Controls.Add(Me.btnIEImport)
        Me.TabPageImpExp.Controls.Add(Me.chkIEAlle)
        Me.TabPageImpExp.Controls.Add(Me.grdIEFelder)
        Me.TabPageImpExp.Controls.Add(Me.pnlImpExpKopf)
        Me.TabPageImpExp.Controls.Add(Me.btnLogDatei)
        Me.TabPageImpExp.Controls.Add(Me.txtLogDatei)
        Me.TabPageImpExp.Controls.Add(Me.toolBarImpExp)
        '
        'pnlImpExp
        '
        Me.pnlImpExp.Name = "pnlImpExp"
        Me.pnlImpExp.Location = New System.Drawing.Point(8, 8)
        Me.pnlImpExp.Size = New System.Drawing.Size(216, 48)
        Me.pnlImpExp.AutoScroll = True
        Me.pnlImpExp.Controls.Add(Me.chkATZ)
        '
        'btnIEExport
        '
        Me.btnIEExport.Name = "btnIEExport"
        Me.btnIEExport.Text = "IEExport"
        Me.btnIEExport.Location = New System.Drawing.Point(344, 8)
        Me.btnIEExport.Size = New System.Drawing.Size(120, 25)
        '
        'Label186
        '
        Me.Label186.Name = "Label186"
        Me.Label186.Text = ""
        Me.Label186.Location = New System.Drawing.Point(470, 8)
        Me.Label186.Size = New System.Drawing.Size(150, 17)
        Me.Label186.AutoSize = False
        '
        'btnIEImport
        '
        Me.btnIEImport.Name = "btnIEImport"
        Me.btnIEImport.Text = "IEImport"
        Me.btnIEImport.Location = New System.Drawing.Point(626, 8)
        Me.btnIEImport.Size = New System.Drawing.Size(120, 25)
        '
        'chkIEAlle
        '
        Me.chkIEAlle.Name = "chkIEAlle"
        Me.chkIEAlle.Text = "IEAlle"
        Me.chkIEAlle.Location = New System.Drawing.Point(8, 62)
        Me.chkIEAlle.Size = New System.Drawing.Size(200, 20)
        '
        'grdIEFelder
        '
        Me.grdIEFelder.Name = "grdIEFelder"
        Me.grdIEFelder.Location = New System.Drawing.Point(214, 62)
        Me.grdIEFelder.Size = New System.Drawing.Size(560, 160)
        Me.grdIEFelder.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IEExportieren})
        '
        'IEExportieren
        '
        Me.IEExportieren.Name = "IEExportieren"
        Me.IEExportieren.HeaderText = "IEExportieren"
        '
        'HelpProvider1
        '
        '
        'lblMandantId
        '
        Me.lblMandantId.Name = "lblMandantId"
        Me.lblMandantId.Text = "Mandant Id"
        Me.lblMandantId.Location = New System.Drawing.Point(260, 8)
        Me.lblMandantId.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantId.AutoSize = False
        '
        'txt_mp_MandantId
        '
        Me.txt_mp_MandantId.Name = "txt_mp_MandantId"
        Me.txt_mp_MandantId.Location = New System.Drawing.Point(698, 8)
        Me.txt_mp_MandantId.Size = New System.Drawing.Size(120, 20)
        '
        'lblPersonId
        '
        Me.lblPersonId.Name = "lblPersonId"
        Me.lblPersonId.Text = "Person Id"
        Me.lblPersonId.Location = New System.Drawing.Point(416, 8)
        Me.lblPersonId.Size = New System.Drawing.Size(150, 17)
        Me.lblPersonId.AutoSize = False
        '
        'txtPersonMID
        '
        Me.txtPersonMID.Name = "txtPersonMID"
        Me.txtPersonMID.Location = New System.Drawing.Point(572, 8)
        Me.txtPersonMID.Size = New System.Drawing.Size(120, 20)
        '
        'lblPersonMID
        '
        Me.lblPersonMID.Name = "lblPersonMID"
        Me.lblPersonMID.Text = "Person MID"
        Me.lblPersonMID.Location = New System.Drawing.Point(698, 8)
        Me.lblPersonMID.Size = New System.Drawing.Size(150, 17)
        Me.lblPersonMID.AutoSize = False
        '
        'pnlDebug
        '
        Me.pnlDebug.Name = "pnlDebug"
        Me.pnlDebug.Location = New System.Drawing.Point(8, 8)
        Me.pnlDebug.Size = New System.Drawing.Size(856, 84)
        Me.pnlDebug.AutoScroll = True
        Me.pnlDebug.Controls.Add(Me.cmdReportsVersioning)
        Me.pnlDebug.Controls.Add(Me.cmdSupport)
        Me.pnlDebug.Controls.Add(Me.lblMandantId)
        Me.pnlDebug.Controls.Add(Me.lblPersonId)
        Me.pnlDebug.Controls.Add(Me.txtPersonMID)
        Me.pnlDebug.Controls.Add(Me.lblPersonMID)
        Me.pnlDebug.Controls.Add(Me.cmdZusageEntw)
        Me.pnlDebug.Controls.Add(Me.txtPersonId)
        '
        'txtBemerkungen
        '
        Me.txtBemerkungen.Name = "txtBemerkungen"
        Me.txtBemerkungen.Location = New System.Drawing.Point(320, 8)
        Me.txtBemerkungen.Size = New System.Drawing.Size(120, 20)
        '
        'txtKuerzfaktor
        '
        Me.txtKuerzfaktor.Name = "txtKuerzfaktor"
        Me.txtKuerzfaktor.Location = New System.Drawing.Point(574, 8)
        Me.txtKuerzfaktor.Size = New System.Drawing.Size(120, 20)
        '
        'optKuerzNichtErrechnen
        '
        Me.optKuerzNichtErrechnen.Name = "optKuerzNichtErrechnen"
        Me.optKuerzNichtErrechnen.Text = "Kuerz Nicht Errechnen"
        Me.optKuerzNichtErrechnen.Location = New System.Drawing.Point(700, 8)
        Me.optKuerzNichtErrechnen.Size = New System.Drawing.Size(200, 20)
        '
        'grdJubi
        '
        Me.grdJubi.Name = "grdJubi"
        Me.grdJubi.Location = New System.Drawing.Point(290, 88)
        Me.grdJubi.Size = New System.Drawing.Size(560, 160)
        Me.grdJubi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IEFeldname, Me.DBFeldName, Me.TableName, Me.FeldTyp, Me.Nr})
        '
        'chkBeihilfePBetrag
        '
        Me.chkBeihilfePBetrag.Name = "chkBeihilfePBetrag"
        Me.chkBeihilfePBetrag.Text = "Beihilfe PBetrag"
        Me.chkBeihilfePBetrag.Location = New System.Drawing.Point(8, 254)
        Me.chkBeihilfePBetrag.Size = New System.Drawing.Size(200, 20)
        '
        'chkBeihilfeVBetrag
        '
        Me.chkBeihilfeVBetrag.Name = "chkBeihilfeVBetrag"
        Me.chkBeihilfeVBetrag.Text = "Beihilfe VBetrag"
        Me.chkBeihilfeVBetrag.Location = New System.Drawing.Point(214, 254)
        Me.chkBeihilfeVBetrag.Size = New System.Drawing.Size(200, 20)
        '
        'chkATZ
        '
        Me.chkATZ.Name = "chkATZ"
        Me.chkATZ.Text = "ATZ"
        Me.chkATZ.Location = New System.Drawing.Point(8, 8)
        Me.chkATZ.Size = New System.Drawing.Size(200, 20)
        '
        'txtBeteiligungsfaktor
        '
        Me.txtBeteiligungsfaktor.Name = "txtBeteiligungsfaktor"
        Me.txtBeteiligungsfaktor.Location = New System.Drawing.Point(420, 254)
        Me.txtBeteiligungsfaktor.Size = New System.Drawing.Size(120, 20)
        '
        'txtGebDatPartner
        '
        Me.txtGebDatPartner.Name = "txtGebDatPartner"
        Me.txtGebDatPartner.Location = New System.Drawing.Point(546, 254)
        Me.txtGebDatPartner.Size = New System.Drawing.Size(120, 20)
        '
        'txtRenteBis
        '
        Me.txtRenteBis.Name = "txtRenteBis"
        Me.txtRenteBis.Location = New System.Drawing.Point(668, 8)
        Me.txtRenteBis.Size = New System.Drawing.Size(120, 20)
        '
        'txtArRenDynProz
        '
        Me.txtArRenDynProz.Name = "txtArRenDynProz"
        Me.txtArRenDynProz.Location = New System.Drawing.Point(8, 35)
        Me.txtArRenDynProz.Size = New System.Drawing.Size(120, 20)
        '
        'txtAnrSVProzent
        '
        Me.txtAnrSVProzent.Name = "txtAnrSVProzent"
        Me.txtAnrSVProzent.Location = New System.Drawing.Point(134, 35)
        Me.txtAnrSVProzent.Size = New System.Drawing.Size(120, 20)
        '
        'txtAnrSVJahre
        '
        Me.txtAnrSVJahre.Name = "txtAnrSVJahre"
        Me.txtAnrSVJahre.Location = New System.Drawing.Point(672, 254)
        Me.txtAnrSVJahre.Size = New System.Drawing.Size(120, 20)
        '
        'txtPersonZinsFuss
        '
        Me.txtPersonZinsFuss.Name = "txtPersonZinsFuss"
        Me.txtPersonZinsFuss.Location = New System.Drawing.Point(8, 280)
        Me.txtPersonZinsFuss.Size = New System.Drawing.Size(120, 20)
        '
        'txtRenteAb
        '
        Me.txtRenteAb.Name = "txtRenteAb"
        Me.txtRenteAb.Location = New System.Drawing.Point(260, 35)
        Me.txtRenteAb.Size = New System.Drawing.Size(120, 20)
        '
        'txtAnzZahlungen
        '
        Me.txtAnzZahlungen.Name = "txtAnzZahlungen"
        Me.txtAnzZahlungen.Location = New System.Drawing.Point(386, 35)
        Me.txtAnzZahlungen.Size = New System.Drawing.Size(120, 20)
        '
        'txtHrWertBeamte
        '
        Me.txtHrWertBeamte.Name = "txtHrWertBeamte"
        Me.txtHrWertBeamte.Location = New System.Drawing.Point(512, 35)
        Me.txtHrWertBeamte.Size = New System.Drawing.Size(120, 20)
        '
        'cmbFinanzierungsBeginn
        '
        Me.cmbFinanzierungsBeginn.Name = "cmbFinanzierungsBeginn"
        Me.cmbFinanzierungsBeginn.Location = New System.Drawing.Point(638, 35)
        Me.cmbFinanzierungsBeginn.Size = New System.Drawing.Size(150, 21)
        '
        'cmdZusageEntw
        '
        Me.cmdZusageEntw.Name = "cmdZusageEntw"
        Me.cmdZusageEntw.Text = "Zusage Entw"
        Me.cmdZusageEntw.Location = New System.Drawing.Point(8, 39)
        Me.cmdZusageEntw.Size = New System.Drawing.Size(120, 25)
        '
        'chkAbwStg
        '
        Me.chkAbwStg.Name = "chkAbwStg"
        Me.chkAbwStg.Text = "Abw Stg"
        Me.chkAbwStg.Location = New System.Drawing.Point(652, 65)
        Me.chkAbwStg.Size = New System.Drawing.Size(200, 20)
        '
        'chkAbwHBL
        '
        Me.chkAbwHBL.Name = "chkAbwHBL"
        Me.chkAbwHBL.Text = "Abw HBL"
        Me.chkAbwHBL.Location = New System.Drawing.Point(8, 92)
        Me.chkAbwHBL.Size = New System.Drawing.Size(200, 20)
        '
        'IEFeldname
        '
        Me.IEFeldname.Name = "IEFeldname"
        Me.IEFeldname.HeaderText = "IEFeldname"
        '
        'DBFeldName
        '
        Me.DBFeldName.Name = "DBFeldName"
        Me.DBFeldName.HeaderText = "DBFeld Name"
        '
        'TableName
        '
        Me.TableName.Name = "TableName"
        Me.TableName.HeaderText = "Table Name"
        '
        'FeldTyp
        '
        Me.FeldTyp.Name = "FeldTyp"
        Me.FeldTyp.HeaderText = "Feld Typ"
        '
        'Nr
        '
        Me.Nr.Name = "Nr"
        Me.Nr.HeaderText = "Nr"
        '
        'pnlImpExpKopf
        '
        Me.pnlImpExpKopf.Name = "pnlImpExpKopf"
        Me.pnlImpExpKopf.Location = New System.Drawing.Point(230, 8)
        Me.pnlImpExpKopf.Size = New System.Drawing.Size(108, 30)
        Me.pnlImpExpKopf.AutoScroll = True
        '
        'btnLogDatei
        '
        Me.btnLogDatei.Name = "btnLogDatei"
        Me.btnLogDatei.Text = "Log Datei"
        Me.btnLogDatei.Location = New System.Drawing.Point(780, 62)
        Me.btnLogDatei.Size = New System.Drawing.Size(120, 25)
        '
        'txtLogDatei
        '
        Me.txtLogDatei.Name = "txtLogDatei"
        Me.txtLogDatei.Location = New System.Drawing.Point(8, 228)
        Me.txtLogDatei.Size = New System.Drawing.Size(120, 20)
        '
        'chklbIEVersorgungsart
        '
        Me.chklbIEVersorgungsart.Name = "chklbIEVersorgungsart"
        Me.chklbIEVersorgungsart.Location = New System.Drawing.Point(8, 8)
        Me.chklbIEVersorgungsart.Size = New System.Drawing.Size(200, 94)
        '
        'chklbIEGruppen
        '
        Me.chklbIEGruppen.Name = "chklbIEGruppen"
        Me.chklbIEGruppen.Location = New System.Drawing.Point(214, 8)
        Me.chklbIEGruppen.Size = New System.Drawing.Size(200, 94)
        '
        'Label183
        '
        Me.Label183.Name = "Label183"
        Me.Label183.Text = ""
        Me.Label183.Location = New System.Drawing.Point(420, 8)
        Me.Label183.Size = New System.Drawing.Size(150, 17)
        Me.Label183.AutoSize = False
        '
        'txtIEKVBWGebJahr
        '
        Me.txtIEKVBWGebJahr.Name = "txtIEKVBWGebJahr"
        Me.txtIEKVBWGebJahr.Location = New System.Drawing.Point(8, 8)
        Me.txtIEKVBWGebJahr.Size = New System.Drawing.Size(120, 20)
        '
        'lblIEKVBWGebJahr
        '
        Me.lblIEKVBWGebJahr.Name = "lblIEKVBWGebJahr"
        Me.lblIEKVBWGebJahr.Text = "IEKVBWGeb Jahr"
        Me.lblIEKVBWGebJahr.Location = New System.Drawing.Point(134, 8)
        Me.lblIEKVBWGebJahr.Size = New System.Drawing.Size(150, 17)
        Me.lblIEKVBWGebJahr.AutoSize = False
        '
        'lblIEKVBWLogik
        '
        Me.lblIEKVBWLogik.Name = "lblIEKVBWLogik"
        Me.lblIEKVBWLogik.Text = "IEKVBWLogik"
        Me.lblIEKVBWLogik.Location = New System.Drawing.Point(290, 8)
        Me.lblIEKVBWLogik.Size = New System.Drawing.Size(150, 17)
        Me.lblIEKVBWLogik.AutoSize = False
        '
        'cmbIEKVBWUmsetzung
        '
        Me.cmbIEKVBWUmsetzung.Name = "cmbIEKVBWUmsetzung"
        Me.cmbIEKVBWUmsetzung.Location = New System.Drawing.Point(446, 8)
        Me.cmbIEKVBWUmsetzung.Size = New System.Drawing.Size(150, 21)
        '
        'chkIEPersonenAnlegen
        '
        Me.chkIEPersonenAnlegen.Name = "chkIEPersonenAnlegen"
        Me.chkIEPersonenAnlegen.Text = "IEPersonen Anlegen"
        Me.chkIEPersonenAnlegen.Location = New System.Drawing.Point(602, 8)
        Me.chkIEPersonenAnlegen.Size = New System.Drawing.Size(200, 20)
        '
        'txtSql
        '
        Me.txtSql.Name = "txtSql"
        Me.txtSql.Location = New System.Drawing.Point(8, 35)
        Me.txtSql.Size = New System.Drawing.Size(120, 20)
        '
        'optTAB
        '
        Me.optTAB.Name = "optTAB"
        Me.optTAB.Text = "TAB"
        Me.optTAB.Location = New System.Drawing.Point(134, 35)
        Me.optTAB.Size = New System.Drawing.Size(200, 20)
        '
        'cmbSchemaName
        '
        Me.cmbSchemaName.Name = "cmbSchemaName"
        Me.cmbSchemaName.Location = New System.Drawing.Point(340, 35)
        Me.cmbSchemaName.Size = New System.Drawing.Size(150, 21)
        '
        'txtTextDatei
        '
        Me.txtTextDatei.Name = "txtTextDatei"
        Me.txtTextDatei.Location = New System.Drawing.Point(496, 35)
        Me.txtTextDatei.Size = New System.Drawing.Size(120, 20)
        '
        'txtTrennzeichen
        '
        Me.txtTrennzeichen.Name = "txtTrennzeichen"
        Me.txtTrennzeichen.Location = New System.Drawing.Point(622, 35)
        Me.txtTrennzeichen.Size = New System.Drawing.Size(120, 20)
        '
        'optTrennzeichen
        '
        Me.optTrennzeichen.Name = "optTrennzeichen"
        Me.optTrennzeichen.Text = "Trennzeichen"
        Me.optTrennzeichen.Location = New System.Drawing.Point(8, 62)
        Me.optTrennzeichen.Size = New System.Drawing.Size(200, 20)
        '
        'TabPageBeamtenSchnittstelle
        '
        Me.TabPageBeamtenSchnittstelle.Name = "TabPageBeamtenSchnittstelle"
        Me.TabPageBeamtenSchnittstelle.Text = "Tab Page Beamten Schnittstelle"
        Me.TabPageBeamtenSchnittstelle.AutoScroll = True
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.pnlBSSAltersgeld)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSAGEStg)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSAGEAbschlaege)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSAGEHR)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSAGEIR)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.pnlBssKopf)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSDatenAusJahr)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.cmbBSSFehlendeMandanten)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.cmbUmsetzungslogik)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSImportDatei)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.cmbBSSDatenBankLoeschen)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.lblBSSDatenAusJahr)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.btnBssSpeichernUnter)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.lblBSSDescription)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.lblBssFehlertext)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.btnBSSOK)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.pnlBSSErgebnis)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSErgFehlerhaft)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSErgDSGelesen)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSErgAktualisiert)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSErgNeu)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSErgNichtZuUebernehmen)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBSSErgSaetzeOK)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.pnlBSSSontiges)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.cmbBSSHBLFaktor)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.cmbBSSAnzZahlungenPA)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.cmbSonstArab)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtMindestalterEintritt)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtMindestalterAnr)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtBssDummy)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.lblBssDummy)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.lblBssHBLFaktor)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.Label59)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.lblBssAnzZahlungen)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.pnlBSSFeuerwehr)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtfeu_svanr)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtfeu_zurech)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.txtfeu_arab)
        Me.TabPageBeamtenSchnittstelle.Controls.Add(Me.Panel6)
        '
        'pnlBSS
        '
        Me.pnlBSS.Name = "pnlBSS"
        Me.pnlBSS.Location = New System.Drawing.Point(8, 407)
        Me.pnlBSS.Size = New System.Drawing.Size(810, 102)
        Me.pnlBSS.AutoScroll = True
        Me.pnlBSS.Controls.Add(Me.txtIEKVBWGebJahr)
        Me.pnlBSS.Controls.Add(Me.lblIEKVBWGebJahr)
        Me.pnlBSS.Controls.Add(Me.lblIEKVBWLogik)
        Me.pnlBSS.Controls.Add(Me.cmbIEKVBWUmsetzung)
        Me.pnlBSS.Controls.Add(Me.chkIEPersonenAnlegen)
        Me.pnlBSS.Controls.Add(Me.txtSql)
        Me.pnlBSS.Controls.Add(Me.optTAB)
        Me.pnlBSS.Controls.Add(Me.cmbSchemaName)
        Me.pnlBSS.Controls.Add(Me.txtTextDatei)
        Me.pnlBSS.Controls.Add(Me.txtTrennzeichen)
        Me.pnlBSS.Controls.Add(Me.optTrennzeichen)
        '
        'pnlBSSAltersgeld
        '
        Me.pnlBSSAltersgeld.Name = "pnlBSSAltersgeld"
        Me.pnlBSSAltersgeld.Location = New System.Drawing.Point(8, 8)
        Me.pnlBSSAltersgeld.Size = New System.Drawing.Size(108, 30)
        Me.pnlBSSAltersgeld.AutoScroll = True
        '
        'txtBSSAGEStg
        '
        Me.txtBSSAGEStg.Name = "txtBSSAGEStg"
        Me.txtBSSAGEStg.Location = New System.Drawing.Point(122, 8)
        Me.txtBSSAGEStg.Size = New System.Drawing.Size(120, 20)
        '
        'txtBSSAGEAbschlaege
        '
        Me.txtBSSAGEAbschlaege.Name = "txtBSSAGEAbschlaege"
        Me.txtBSSAGEAbschlaege.Location = New System.Drawing.Point(248, 8)
        Me.txtBSSAGEAbschlaege.Size = New System.Drawing.Size(120, 20)
        '
        'txtBSSAGEHR
        '
        Me.txtBSSAGEHR.Name = "txtBSSAGEHR"
        Me.txtBSSAGEHR.Location = New System.Drawing.Point(374, 8)
        Me.txtBSSAGEHR.Size = New System.Drawing.Size(120, 20)
        '
        'txtBSSAGEIR
        '
        Me.txtBSSAGEIR.Name = "txtBSSAGEIR"
        Me.txtBSSAGEIR.Location = New System.Drawing.Point(500, 8)
        Me.txtBSSAGEIR.Size = New System.Drawing.Size(120, 20)
        '
        'pnlBssKopf
        '
        Me.pnlBssKopf.Name = "pnlBssKopf"
        Me.pnlBssKopf.Location = New System.Drawing.Point(626, 8)
        Me.pnlBssKopf.Size = New System.Drawing.Size(108, 30)
        Me.pnlBssKopf.AutoScroll = True
        '
        'txtBSSDatenAusJahr
        '
        Me.txtBSSDatenAusJahr.Name = "txtBSSDatenAusJahr"
        Me.txtBSSDatenAusJahr.Location = New System.Drawing.Point(740, 8)
        Me.txtBSSDatenAusJahr.Size = New System.Drawing.Size(80, 20)
        '
        'cmbBSSFehlendeMandanten
        '
        Me.cmbBSSFehlendeMandanten.Name = "cmbBSSFehlendeMandanten"
        Me.cmbBSSFehlendeMandanten.Location = New System.Drawing.Point(8, 44)
        Me.cmbBSSFehlendeMandanten.Size = New System.Drawing.Size(150, 21)
        '
        'cmbUmsetzungslogik
        '
        Me.cmbUmsetzungslogik.Name = "cmbUmsetzungslogik"
        Me.cmbUmsetzungslogik.Location = New System.Drawing.Point(164, 44)
        Me.cmbUmsetzungslogik.Size = New System.Drawing.Size(150, 21)
        '
        'txtBSSImportDatei
        '
        Me.txtBSSImportDatei.Name = "txtBSSImportDatei"
        Me.txtBSSImportDatei.Location = New System.Drawing.Point(320, 44)
        Me.txtBSSImportDatei.Size = New System.Drawing.Size(120, 20)
        '
        'cmbBSSDatenBankLoeschen
        '
        Me.cmbBSSDatenBankLoeschen.Name = "cmbBSSDatenBankLoeschen"
        Me.cmbBSSDatenBankLoeschen.Location = New System.Drawing.Point(446, 44)
        Me.cmbBSSDatenBankLoeschen.Size = New System.Drawing.Size(150, 21)
        '
        'lblBSSDatenAusJahr
        '
        Me.lblBSSDatenAusJahr.Name = "lblBSSDatenAusJahr"
        Me.lblBSSDatenAusJahr.Text = "BSSDaten Aus Jahr"
        Me.lblBSSDatenAusJahr.Location = New System.Drawing.Point(602, 44)
        Me.lblBSSDatenAusJahr.Size = New System.Drawing.Size(150, 17)
        Me.lblBSSDatenAusJahr.AutoSize = False
        '
        'btnBssSpeichernUnter
        '
        Me.btnBssSpeichernUnter.Name = "btnBssSpeichernUnter"
        Me.btnBssSpeichernUnter.Text = "Bss Speichern Unter"
        Me.btnBssSpeichernUnter.Location = New System.Drawing.Point(758, 44)
        Me.btnBssSpeichernUnter.Size = New System.Drawing.Size(120, 25)
        '
        'lblBSSDescription
        '
        Me.lblBSSDescription.Name = "lblBSSDescription"
        Me.lblBSSDescription.Text = "BSSDescription"
        Me.lblBSSDescription.Location = New System.Drawing.Point(8, 75)
        Me.lblBSSDescription.Size = New System.Drawing.Size(150, 17)
        Me.lblBSSDescription.AutoSize = False
        '
        'lblBssFehlertext
        '
        Me.lblBssFehlertext.Name = "lblBssFehlertext"
        Me.lblBssFehlertext.Location = New System.Drawing.Point(164, 75)
        Me.lblBssFehlertext.Size = New System.Drawing.Size(120, 20)
        '
        'btnBSSOK
        '
        Me.btnBSSOK.Name = "btnBSSOK"
        Me.btnBSSOK.Text = "BSSOK"
        Me.btnBSSOK.Location = New System.Drawing.Point(290, 75)
        Me.btnBSSOK.Size = New System.Drawing.Size(120, 25)
        '
        'pnlBSSErgebnis
        '
        Me.pnlBSSErgebnis.Name = "pnlBSSErgebnis"
        Me.pnlBSSErgebnis.Location = New System.Drawing.Point(416, 75)
        Me.pnlBSSErgebnis.Size = New System.Drawing.Size(108, 30)
        Me.pnlBSSErgebnis.AutoScroll = True
        '
        'txtBSSErgFehlerhaft
        '
        Me.txtBSSErgFehlerhaft.Name = "txtBSSErgFehlerhaft"
        Me.txtBSSErgFehlerhaft.Location = New System.Drawing.Point(530, 75)
        Me.txtBSSErgFehlerhaft.Size = New System.Drawing.Size(120, 20)
        '
        'txtBSSErgDSGelesen
        '
        Me.txtBSSErgDSGelesen.Name = "txtBSSErgDSGelesen"
        Me.txtBSSErgDSGelesen.Location = New System.Drawing.Point(656, 75)
        Me.txtBSSErgDSGelesen.Size = New System.Drawing.Size(120, 20)
        '
        'txtBSSErgAktualisiert
        '
        Me.txtBSSErgAktualisiert.Name = "txtBSSErgAktualisiert"
        Me.txtBSSErgAktualisiert.Location = New System.Drawing.Point(8, 111)
        Me.txtBSSErgAktualisiert.Size = New System.Drawing.Size(120, 20)
        '
        'txtBSSErgNeu
        '
        Me.txtBSSErgNeu.Name = "txtBSSErgNeu"
        Me.txtBSSErgNeu.Location = New System.Drawing.Point(134, 111)
        Me.txtBSSErgNeu.Size = New System.Drawing.Size(120, 20)
        '
        'txtBSSErgNichtZuUebernehmen
        '
        Me.txtBSSErgNichtZuUebernehmen.Name = "txtBSSErgNichtZuUebernehmen"
        Me.txtBSSErgNichtZuUebernehmen.Location = New System.Drawing.Point(260, 111)
        Me.txtBSSErgNichtZuUebernehmen.Size = New System.Drawing.Size(120, 20)
        '
        'txtBSSErgSaetzeOK
        '
        Me.txtBSSErgSaetzeOK.Name = "txtBSSErgSaetzeOK"
        Me.txtBSSErgSaetzeOK.Location = New System.Drawing.Point(386, 111)
        Me.txtBSSErgSaetzeOK.Size = New System.Drawing.Size(120, 20)
        '
        'pnlBSSSontiges
        '
        Me.pnlBSSSontiges.Name = "pnlBSSSontiges"
        Me.pnlBSSSontiges.Location = New System.Drawing.Point(512, 111)
        Me.pnlBSSSontiges.Size = New System.Drawing.Size(108, 30)
        Me.pnlBSSSontiges.AutoScroll = True
        '
        'cmbBSSHBLFaktor
        '
        Me.cmbBSSHBLFaktor.Name = "cmbBSSHBLFaktor"
        Me.cmbBSSHBLFaktor.Location = New System.Drawing.Point(626, 111)
        Me.cmbBSSHBLFaktor.Size = New System.Drawing.Size(150, 21)
        '
        'cmbBSSAnzZahlungenPA
        '
        Me.cmbBSSAnzZahlungenPA.Name = "cmbBSSAnzZahlungenPA"
        Me.cmbBSSAnzZahlungenPA.Location = New System.Drawing.Point(8, 147)
        Me.cmbBSSAnzZahlungenPA.Size = New System.Drawing.Size(150, 21)
        '
        'cmbSonstArab
        '
        Me.cmbSonstArab.Name = "cmbSonstArab"
        Me.cmbSonstArab.Location = New System.Drawing.Point(164, 147)
        Me.cmbSonstArab.Size = New System.Drawing.Size(150, 21)
        '
        'txtMindestalterEintritt
        '
        Me.txtMindestalterEintritt.Name = "txtMindestalterEintritt"
        Me.txtMindestalterEintritt.Location = New System.Drawing.Point(320, 147)
        Me.txtMindestalterEintritt.Size = New System.Drawing.Size(120, 20)
        '
        'txtMindestalterAnr
        '
        Me.txtMindestalterAnr.Name = "txtMindestalterAnr"
        Me.txtMindestalterAnr.Location = New System.Drawing.Point(446, 147)
        Me.txtMindestalterAnr.Size = New System.Drawing.Size(120, 20)
        '
        'txtBssDummy
        '
        Me.txtBssDummy.Name = "txtBssDummy"
        Me.txtBssDummy.Location = New System.Drawing.Point(572, 147)
        Me.txtBssDummy.Size = New System.Drawing.Size(120, 20)
        '
        'lblBssDummy
        '
        Me.lblBssDummy.Name = "lblBssDummy"
        Me.lblBssDummy.Text = "Bss Dummy"
        Me.lblBssDummy.Location = New System.Drawing.Point(698, 147)
        Me.lblBssDummy.Size = New System.Drawing.Size(150, 17)
        Me.lblBssDummy.AutoSize = False
        '
        'lblBssHBLFaktor
        '
        Me.lblBssHBLFaktor.Name = "lblBssHBLFaktor"
        Me.lblBssHBLFaktor.Text = "Bss HBLFaktor"
        Me.lblBssHBLFaktor.Location = New System.Drawing.Point(8, 174)
        Me.lblBssHBLFaktor.Size = New System.Drawing.Size(150, 17)
        Me.lblBssHBLFaktor.AutoSize = False
        '
        'Label59
        '
        Me.Label59.Name = "Label59"
        Me.Label59.Text = ""
        Me.Label59.Location = New System.Drawing.Point(164, 174)
        Me.Label59.Size = New System.Drawing.Size(150, 17)
        Me.Label59.AutoSize = False
        '
        'lblBssAnzZahlungen
        '
        Me.lblBssAnzZahlungen.Name = "lblBssAnzZahlungen"
        Me.lblBssAnzZahlungen.Text = "Bss Anz Zahlungen"
        Me.lblBssAnzZahlungen.Location = New System.Drawing.Point(320, 174)
        Me.lblBssAnzZahlungen.Size = New System.Drawing.Size(150, 17)
        Me.lblBssAnzZahlungen.AutoSize = False
        '
        'pnlBSSFeuerwehr
        '
        Me.pnlBSSFeuerwehr.Name = "pnlBSSFeuerwehr"
        Me.pnlBSSFeuerwehr.Location = New System.Drawing.Point(476, 174)
        Me.pnlBSSFeuerwehr.Size = New System.Drawing.Size(108, 30)
        Me.pnlBSSFeuerwehr.AutoScroll = True
        '
        'txtfeu_svanr
        '
        Me.txtfeu_svanr.Name = "txtfeu_svanr"
        Me.txtfeu_svanr.Location = New System.Drawing.Point(590, 174)
        Me.txtfeu_svanr.Size = New System.Drawing.Size(120, 20)
        '
        'txtfeu_zurech
        '
        Me.txtfeu_zurech.Name = "txtfeu_zurech"
        Me.txtfeu_zurech.Location = New System.Drawing.Point(716, 174)
        Me.txtfeu_zurech.Size = New System.Drawing.Size(120, 20)
        '
        'txtfeu_arab
        '
        Me.txtfeu_arab.Name = "txtfeu_arab"
        Me.txtfeu_arab.Location = New System.Drawing.Point(8, 210)
        Me.txtfeu_arab.Size = New System.Drawing.Size(120, 20)
        '
        'pnlInfo
        '
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Location = New System.Drawing.Point(8, 8)
        Me.pnlInfo.Size = New System.Drawing.Size(108, 30)
        Me.pnlInfo.AutoScroll = True
        '
        'btnInfoNaechsterFehler
        '
        Me.btnInfoNaechsterFehler.Name = "btnInfoNaechsterFehler"
        Me.btnInfoNaechsterFehler.Text = "Info Naechster Fehler"
        Me.btnInfoNaechsterFehler.Location = New System.Drawing.Point(122, 8)
        Me.btnInfoNaechsterFehler.Size = New System.Drawing.Size(120, 25)
        '
        'lblDauer
        '
        Me.lblDauer.Name = "lblDauer"
        Me.lblDauer.Text = "Dauer"
        Me.lblDauer.Location = New System.Drawing.Point(260, 306)
        Me.lblDauer.Size = New System.Drawing.Size(150, 17)
        Me.lblDauer.AutoSize = False
        '
        'btnInfoFortsetzen
        '
        Me.btnInfoFortsetzen.Name = "btnInfoFortsetzen"
        Me.btnInfoFortsetzen.Text = "Info Fortsetzen"
        Me.btnInfoFortsetzen.Location = New System.Drawing.Point(416, 306)
        Me.btnInfoFortsetzen.Size = New System.Drawing.Size(120, 25)
        '
        'lstInfo
        '
        Me.lstInfo.Name = "lstInfo"
        Me.lstInfo.Location = New System.Drawing.Point(8, 8)
        Me.lstInfo.Size = New System.Drawing.Size(560, 200)
        Me.lstInfo.View = System.Windows.Forms.View.Details
        Me.lstInfo.FullRowSelect = True
        Me.lstInfo.HideSelection = False
        Me.lstInfo.UseCompatibleStateImageBehavior = False
        Me.lstInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Inhalt, Me.Ersteller})
        '
        'btnInfoOk
        '
        Me.btnInfoOk.Name = "btnInfoOk"
        Me.btnInfoOk.Text = "Info Ok"
        Me.btnInfoOk.Location = New System.Drawing.Point(8, 8)
        Me.btnInfoOk.Size = New System.Drawing.Size(120, 25)
        '
        'btnInfoAbbrechen
        '
        Me.btnInfoAbbrechen.Name = "btnInfoAbbrechen"
        Me.btnInfoAbbrechen.Text = "Info Abbrechen"
        Me.btnInfoAbbrechen.Location = New System.Drawing.Point(122, 8)
        Me.btnInfoAbbrechen.Size = New System.Drawing.Size(120, 25)
        '
        'tabPageKonvert
        '
        Me.tabPageKonvert.Name = "tabPageKonvert"
        Me.tabPageKonvert.Text = "Page Konvert"
        Me.tabPageKonvert.AutoScroll = True
        Me.tabPageKonvert.Controls.Add(Me.btnInfoAbbrechen)
        Me.tabPageKonvert.Controls.Add(Me.pnlKonvert)
        Me.tabPageKonvert.Controls.Add(Me.lstKonvert)
        Me.tabPageKonvert.Controls.Add(Me.btnKonvertAbbrechen)
        '
        'pnlKonvert
        '
        Me.pnlKonvert.Name = "pnlKonvert"
        Me.pnlKonvert.Location = New System.Drawing.Point(8, 8)
        Me.pnlKonvert.Size = New System.Drawing.Size(108, 30)
        Me.pnlKonvert.AutoScroll = True
        '
        'lstKonvert
        '
        Me.lstKonvert.Name = "lstKonvert"
        Me.lstKonvert.Location = New System.Drawing.Point(248, 8)
        Me.lstKonvert.Size = New System.Drawing.Size(300, 120)
        '
        'btnKonvertAbbrechen
        '
        Me.btnKonvertAbbrechen.Name = "btnKonvertAbbrechen"
        Me.btnKonvertAbbrechen.Text = "Konvert Abbrechen"
        Me.btnKonvertAbbrechen.Location = New System.Drawing.Point(554, 8)
        Me.btnKonvertAbbrechen.Size = New System.Drawing.Size(120, 25)
        '
        'TabPageSuchen
        '
        Me.TabPageSuchen.Name = "TabPageSuchen"
        Me.TabPageSuchen.Text = "Tab Page Suchen"
        Me.TabPageSuchen.AutoScroll = True
        Me.TabPageSuchen.Controls.Add(Me.pnlSuchenPerson)
        Me.TabPageSuchen.Controls.Add(Me.cmdSuchenPerson)
        Me.TabPageSuchen.Controls.Add(Me.cmbSuchenPerson)
        Me.TabPageSuchen.Controls.Add(Me.pnlSuchenMandant)
        Me.TabPageSuchen.Controls.Add(Me.txtSuchenMandant)
        Me.TabPageSuchen.Controls.Add(Me.cmdSuchenMandant)
        Me.TabPageSuchen.Controls.Add(Me.cmbSuchenMandant)
        '
        'Panel6
        '
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Location = New System.Drawing.Point(134, 210)
        Me.Panel6.Size = New System.Drawing.Size(108, 30)
        Me.Panel6.AutoScroll = True
        '
        'pnlSuchenPerson
        '
        Me.pnlSuchenPerson.Name = "pnlSuchenPerson"
        Me.pnlSuchenPerson.Location = New System.Drawing.Point(8, 8)
        Me.pnlSuchenPerson.Size = New System.Drawing.Size(108, 30)
        Me.pnlSuchenPerson.AutoScroll = True
        '
        'chkLBFilterVersorgungsart
        '
        Me.chkLBFilterVersorgungsart.Name = "chkLBFilterVersorgungsart"
        Me.chkLBFilterVersorgungsart.Location = New System.Drawing.Point(576, 8)
        Me.chkLBFilterVersorgungsart.Size = New System.Drawing.Size(200, 94)
        '
        'chkSuchenGanzerBestand
        '
        Me.chkSuchenGanzerBestand.Name = "chkSuchenGanzerBestand"
        Me.chkSuchenGanzerBestand.Text = "Suchen Ganzer Bestand"
        Me.chkSuchenGanzerBestand.Location = New System.Drawing.Point(8, 108)
        Me.chkSuchenGanzerBestand.Size = New System.Drawing.Size(200, 20)
        '
        'chkLBFilterPersonengruppe
        '
        Me.chkLBFilterPersonengruppe.Name = "chkLBFilterPersonengruppe"
        Me.chkLBFilterPersonengruppe.Location = New System.Drawing.Point(214, 108)
        Me.chkLBFilterPersonengruppe.Size = New System.Drawing.Size(200, 94)
        '
        'cmbSuchenStatus
        '
        Me.cmbSuchenStatus.Name = "cmbSuchenStatus"
        Me.cmbSuchenStatus.Location = New System.Drawing.Point(420, 108)
        Me.cmbSuchenStatus.Size = New System.Drawing.Size(150, 21)
        '
        'txtSuchenPerson
        '
        Me.txtSuchenPerson.Name = "txtSuchenPerson"
        Me.txtSuchenPerson.Location = New System.Drawing.Point(576, 108)
        Me.txtSuchenPerson.Size = New System.Drawing.Size(120, 20)
        '
        'cmdSuchenPerson
        '
        Me.cmdSuchenPerson.Name = "cmdSuchenPerson"
        Me.cmdSuchenPerson.Text = "Suchen Person"
        Me.cmdSuchenPerson.Location = New System.Drawing.Point(236, 8)
        Me.cmdSuchenPerson.Size = New System.Drawing.Size(120, 25)
        '
        'cmbSuchenPerson
        '
        Me.cmbSuchenPerson.Name = "cmbSuchenPerson"
        Me.cmbSuchenPerson.Location = New System.Drawing.Point(362, 8)
        Me.cmbSuchenPerson.Size = New System.Drawing.Size(150, 21)
        '
        'pnlSuchenMandant
        '
        Me.pnlSuchenMandant.Name = "pnlSuchenMandant"
        Me.pnlSuchenMandant.Location = New System.Drawing.Point(122, 8)
        Me.pnlSuchenMandant.Size = New System.Drawing.Size(108, 30)
        Me.pnlSuchenMandant.AutoScroll = True
        '
        'txtSuchenMandant
        '
        Me.txtSuchenMandant.Name = "txtSuchenMandant"
        Me.txtSuchenMandant.Location = New System.Drawing.Point(518, 8)
        Me.txtSuchenMandant.Size = New System.Drawing.Size(120, 20)
        '
        'cmdSuchenMandant
        '
        Me.cmdSuchenMandant.Name = "cmdSuchenMandant"
        Me.cmdSuchenMandant.Text = "Suchen Mandant"
        Me.cmdSuchenMandant.Location = New System.Drawing.Point(644, 8)
        Me.cmdSuchenMandant.Size = New System.Drawing.Size(120, 25)
        '
        'cmbSuchenMandant
        '
        Me.cmbSuchenMandant.Name = "cmbSuchenMandant"
        Me.cmbSuchenMandant.Location = New System.Drawing.Point(8, 44)
        Me.cmbSuchenMandant.Size = New System.Drawing.Size(150, 21)
        '
        'TabPageReports
        '
        Me.TabPageReports.Name = "TabPageReports"
        Me.TabPageReports.Text = "Tab Page Reports"
        Me.TabPageReports.AutoScroll = True
        Me.TabPageReports.Controls.Add(Me.pnlReports)
        Me.TabPageReports.Controls.Add(Me.pnlRT)
        Me.TabPageReports.Controls.Add(Me.Label159)
        Me.TabPageReports.Controls.Add(Me.txtModRtProjektionEnde)
        Me.TabPageReports.Controls.Add(Me.Label77)
        Me.TabPageReports.Controls.Add(Me.cmdSaveModRT)
        Me.TabPageReports.Controls.Add(Me.txtRTmodTrendJahre)
        Me.TabPageReports.Controls.Add(Me.Label123)
        Me.TabPageReports.Controls.Add(Me.cmdRTmodAbbruch)
        Me.TabPageReports.Controls.Add(Me.txtRTAltersverschiebung)
        Me.TabPageReports.Controls.Add(Me.Label111)
        Me.TabPageReports.Controls.Add(Me.Label115)
        Me.TabPageReports.Controls.Add(Me.cmdRTModStandardWerte)
        Me.TabPageReports.Controls.Add(Me.txtRtModyx)
        Me.TabPageReports.Controls.Add(Me.Label109)
        Me.TabPageReports.Controls.Add(Me.Label148)
        Me.TabPageReports.Controls.Add(Me.txtRtModhx)
        Me.TabPageReports.Controls.Add(Me.Label135)
        Me.TabPageReports.Controls.Add(Me.txtRtModqxw)
        Me.TabPageReports.Controls.Add(Me.Label128)
        Me.TabPageReports.Controls.Add(Me.txtRtModqxr)
        Me.TabPageReports.Controls.Add(Me.Label124)
        Me.TabPageReports.Controls.Add(Me.Label116)
        '
        'pnlReports
        '
        Me.pnlReports.Name = "pnlReports"
        Me.pnlReports.Location = New System.Drawing.Point(8, 8)
        Me.pnlReports.Size = New System.Drawing.Size(858, 188)
        Me.pnlReports.AutoScroll = True
        Me.pnlReports.Controls.Add(Me.cmdReportsReset)
        Me.pnlReports.Controls.Add(Me.Label84)
        Me.pnlReports.Controls.Add(Me.grdReports)
        '
        'cmdReportsReset
        '
        Me.cmdReportsReset.Name = "cmdReportsReset"
        Me.cmdReportsReset.Text = "Reports Reset"
        Me.cmdReportsReset.Location = New System.Drawing.Point(8, 8)
        Me.cmdReportsReset.Size = New System.Drawing.Size(120, 25)
        '
        'Label84
        '
        Me.Label84.Name = "Label84"
        Me.Label84.Text = ""
        Me.Label84.Location = New System.Drawing.Point(134, 8)
        Me.Label84.Size = New System.Drawing.Size(150, 17)
        Me.Label84.AutoSize = False
        '
        'grdReports
        '
        Me.grdReports.Name = "grdReports"
        Me.grdReports.Location = New System.Drawing.Point(290, 8)
        Me.grdReports.Size = New System.Drawing.Size(560, 160)
        Me.grdReports.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Aktiv, Me.Beschreibung, Me.Datei, Me.Headline})
        '
        'Aktiv
        '
        Me.Aktiv.Name = "Aktiv"
        Me.Aktiv.HeaderText = "Aktiv"
        '
        'Beschreibung
        '
        Me.Beschreibung.Name = "Beschreibung"
        Me.Beschreibung.HeaderText = "Beschreibung"
        '
        'Datei
        '
        Me.Datei.Name = "Datei"
        Me.Datei.HeaderText = "Datei"
        '
        'Headline
        '
        Me.Headline.Name = "Headline"
        Me.Headline.HeaderText = "Headline"
        '
        'Version
        '
        Me.Version.Name = "Version"
        Me.Version.HeaderText = "Version"
        '
        'cmdReportsSpeichern
        '
        Me.cmdReportsSpeichern.Name = "cmdReportsSpeichern"
        Me.cmdReportsSpeichern.Text = "Reports Speichern"
        Me.cmdReportsSpeichern.Location = New System.Drawing.Point(8, 8)
        Me.cmdReportsSpeichern.Size = New System.Drawing.Size(120, 25)
        '
        'tabBeihilfe
        '
        Me.tabBeihilfe.Name = "tabBeihilfe"
        Me.tabBeihilfe.Text = "Beihilfe"
        Me.tabBeihilfe.AutoScroll = True
        Me.tabBeihilfe.Controls.Add(Me.pnlBeihilfeGetrennt)
        Me.tabBeihilfe.Controls.Add(Me.txtRGTarifWABeihM)
        Me.tabBeihilfe.Controls.Add(Me.grdBht)
        Me.tabBeihilfe.Controls.Add(Me.cmbBhtTabellen)
        Me.tabBeihilfe.Controls.Add(Me.txtBeihlfeTarif)
        Me.tabBeihilfe.Controls.Add(Me.txtRGTarifWABeihW)
        Me.tabBeihilfe.Controls.Add(Me.txtRGTarifIrBeihW)
        Me.tabBeihilfe.Controls.Add(Me.txtRGTarifIrBeihM)
        '
        'pnlRgBhT
        '
        Me.pnlRgBhT.Name = "pnlRgBhT"
        Me.pnlRgBhT.Location = New System.Drawing.Point(134, 8)
        Me.pnlRgBhT.Size = New System.Drawing.Size(136, 53)
        Me.pnlRgBhT.AutoScroll = True
        Me.pnlRgBhT.Controls.Add(Me.btnInfoOk)
        '
        'Panel13
        '
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Location = New System.Drawing.Point(8, 8)
        Me.Panel13.Size = New System.Drawing.Size(108, 30)
        Me.Panel13.AutoScroll = True
        '
        'Label189
        '
        Me.Label189.Name = "Label189"
        Me.Label189.Text = ""
        Me.Label189.Location = New System.Drawing.Point(122, 8)
        Me.Label189.Size = New System.Drawing.Size(150, 17)
        Me.Label189.AutoSize = False
        '
        'Label188
        '
        Me.Label188.Name = "Label188"
        Me.Label188.Text = ""
        Me.Label188.Location = New System.Drawing.Point(278, 8)
        Me.Label188.Size = New System.Drawing.Size(150, 17)
        Me.Label188.AutoSize = False
        '
        'grdBeihAlternativAng
        '
        Me.grdBeihAlternativAng.Name = "grdBeihAlternativAng"
        Me.grdBeihAlternativAng.Location = New System.Drawing.Point(8, 44)
        Me.grdBeihAlternativAng.Size = New System.Drawing.Size(560, 160)
        Me.grdBeihAlternativAng.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12})
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.HeaderText = "Data Grid View Text Box Column11"
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.HeaderText = "Data Grid View Text Box Column12"
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.HeaderText = "Data Grid View Text Box Column13"
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.HeaderText = "Data Grid View Text Box Column14"
        '
        'grdBeihAlternativVers
        '
        Me.grdBeihAlternativVers.Name = "grdBeihAlternativVers"
        Me.grdBeihAlternativVers.Location = New System.Drawing.Point(8, 210)
        Me.grdBeihAlternativVers.Size = New System.Drawing.Size(560, 160)
        Me.grdBeihAlternativVers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.colID, Me.Anzahl, Me.Zahlungen})
        '
        'colID
        '
        Me.colID.Name = "colID"
        Me.colID.HeaderText = "col ID"
        '
        'Jahr
        '
        Me.Jahr.Name = "Jahr"
        Me.Jahr.HeaderText = "Jahr"
        '
        'Anzahl
        '
        Me.Anzahl.Name = "Anzahl"
        Me.Anzahl.HeaderText = "Anzahl"
        '
        'Zahlungen
        '
        Me.Zahlungen.Name = "Zahlungen"
        Me.Zahlungen.HeaderText = "Zahlungen"
        '
        'chkBeihAlternativ
        '
        Me.chkBeihAlternativ.Name = "chkBeihAlternativ"
        Me.chkBeihAlternativ.Text = "Beih Alternativ"
        Me.chkBeihAlternativ.Location = New System.Drawing.Point(574, 210)
        Me.chkBeihAlternativ.Size = New System.Drawing.Size(200, 20)
        '
        'pnlBeihilfeGetrennt
        '
        Me.pnlBeihilfeGetrennt.Name = "pnlBeihilfeGetrennt"
        Me.pnlBeihilfeGetrennt.Location = New System.Drawing.Point(8, 8)
        Me.pnlBeihilfeGetrennt.Size = New System.Drawing.Size(800, 421)
        Me.pnlBeihilfeGetrennt.AutoScroll = True
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.Panel13)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.Label189)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.Label188)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.grdBeihAlternativAng)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.grdBeihAlternativVers)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.chkBeihAlternativ)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.chkBeihGetrennt)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.chkBeihAllgemein)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.txtRgBeihilfeausgaben)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.Button10)
        Me.pnlBeihilfeGetrennt.Controls.Add(Me.Button11)
        '
        'txtRGTarifWABeihM
        '
        Me.txtRGTarifWABeihM.Name = "txtRGTarifWABeihM"
        Me.txtRGTarifWABeihM.Location = New System.Drawing.Point(8, 435)
        Me.txtRGTarifWABeihM.Size = New System.Drawing.Size(120, 20)
        '
        'grdBht
        '
        Me.grdBht.Name = "grdBht"
        Me.grdBht.Location = New System.Drawing.Point(134, 435)
        Me.grdBht.Size = New System.Drawing.Size(560, 160)
        Me.grdBht.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TarifMann, Me.TarifFrau})
        '
        'Alter
        '
        Me.Alter.Name = "Alter"
        Me.Alter.HeaderText = "Alter"
        '
        'TarifMann
        '
        Me.TarifMann.Name = "TarifMann"
        Me.TarifMann.HeaderText = "Tarif Mann"
        '
        'TarifFrau
        '
        Me.TarifFrau.Name = "TarifFrau"
        Me.TarifFrau.HeaderText = "Tarif Frau"
        '
        'cmbBhtTabellen
        '
        Me.cmbBhtTabellen.Name = "cmbBhtTabellen"
        Me.cmbBhtTabellen.Location = New System.Drawing.Point(700, 435)
        Me.cmbBhtTabellen.Size = New System.Drawing.Size(150, 21)
        '
        'txtBeihlfeTarif
        '
        Me.txtBeihlfeTarif.Name = "txtBeihlfeTarif"
        Me.txtBeihlfeTarif.Location = New System.Drawing.Point(8, 601)
        Me.txtBeihlfeTarif.Size = New System.Drawing.Size(120, 20)
        '
        'txtRGTarifWABeihW
        '
        Me.txtRGTarifWABeihW.Name = "txtRGTarifWABeihW"
        Me.txtRGTarifWABeihW.Location = New System.Drawing.Point(134, 601)
        Me.txtRGTarifWABeihW.Size = New System.Drawing.Size(120, 20)
        '
        'txtRGTarifIrBeihW
        '
        Me.txtRGTarifIrBeihW.Name = "txtRGTarifIrBeihW"
        Me.txtRGTarifIrBeihW.Location = New System.Drawing.Point(260, 601)
        Me.txtRGTarifIrBeihW.Size = New System.Drawing.Size(120, 20)
        '
        'txtRGTarifIrBeihM
        '
        Me.txtRGTarifIrBeihM.Name = "txtRGTarifIrBeihM"
        Me.txtRGTarifIrBeihM.Location = New System.Drawing.Point(386, 601)
        Me.txtRGTarifIrBeihM.Size = New System.Drawing.Size(120, 20)
        '
        'chkBeihGetrennt
        '
        Me.chkBeihGetrennt.Name = "chkBeihGetrennt"
        Me.chkBeihGetrennt.Text = "Beih Getrennt"
        Me.chkBeihGetrennt.Location = New System.Drawing.Point(8, 376)
        Me.chkBeihGetrennt.Size = New System.Drawing.Size(200, 20)
        '
        'chkBeihAllgemein
        '
        Me.chkBeihAllgemein.Name = "chkBeihAllgemein"
        Me.chkBeihAllgemein.Text = "Beih Allgemein"
        Me.chkBeihAllgemein.Location = New System.Drawing.Point(214, 376)
        Me.chkBeihAllgemein.Size = New System.Drawing.Size(200, 20)
        '
        'txtRgBeihilfeausgaben
        '
        Me.txtRgBeihilfeausgaben.Name = "txtRgBeihilfeausgaben"
        Me.txtRgBeihilfeausgaben.Location = New System.Drawing.Point(420, 376)
        Me.txtRgBeihilfeausgaben.Size = New System.Drawing.Size(120, 20)
        '
        'Button10
        '
        Me.Button10.Name = "Button10"
        Me.Button10.Text = ""
        Me.Button10.Location = New System.Drawing.Point(546, 376)
        Me.Button10.Size = New System.Drawing.Size(120, 25)
        '
        'Button11
        '
        Me.Button11.Name = "Button11"
        Me.Button11.Text = ""
        Me.Button11.Location = New System.Drawing.Point(672, 376)
        Me.Button11.Size = New System.Drawing.Size(120, 25)
        '
        'tabPrognose
        '
        Me.tabPrognose.Name = "tabPrognose"
        Me.tabPrognose.Text = "Prognose"
        Me.tabPrognose.AutoScroll = True
        Me.tabPrognose.Controls.Add(Me.pnlPrognose)
        Me.tabPrognose.Controls.Add(Me.lblProgBesTab)
        Me.tabPrognose.Controls.Add(Me.txtHinweisPrognose)
        Me.tabPrognose.Controls.Add(Me.Button8)
        Me.tabPrognose.Controls.Add(Me.Button9)
        Me.tabPrognose.Controls.Add(Me.dgrPrognose)
        Me.tabPrognose.Controls.Add(Me.Label81)
        '
        'pnlPrognose
        '
        Me.pnlPrognose.Name = "pnlPrognose"
        Me.pnlPrognose.Location = New System.Drawing.Point(8, 8)
        Me.pnlPrognose.Size = New System.Drawing.Size(108, 30)
        Me.pnlPrognose.AutoScroll = True
        '
        'lblProgBesTab
        '
        Me.lblProgBesTab.Name = "lblProgBesTab"
        Me.lblProgBesTab.Text = "Prog Bes Tab"
        Me.lblProgBesTab.Location = New System.Drawing.Point(122, 8)
        Me.lblProgBesTab.Size = New System.Drawing.Size(150, 17)
        Me.lblProgBesTab.AutoSize = False
        '
        'txtHinweisPrognose
        '
        Me.txtHinweisPrognose.Name = "txtHinweisPrognose"
        Me.txtHinweisPrognose.Location = New System.Drawing.Point(278, 8)
        Me.txtHinweisPrognose.Size = New System.Drawing.Size(120, 20)
        '
        'Button8
        '
        Me.Button8.Name = "Button8"
        Me.Button8.Text = ""
        Me.Button8.Location = New System.Drawing.Point(404, 8)
        Me.Button8.Size = New System.Drawing.Size(120, 25)
        '
        'Button9
        '
        Me.Button9.Name = "Button9"
        Me.Button9.Text = ""
        Me.Button9.Location = New System.Drawing.Point(530, 8)
        Me.Button9.Size = New System.Drawing.Size(120, 25)
        '
        'dgrPrognose
        '
        Me.dgrPrognose.Name = "dgrPrognose"
        Me.dgrPrognose.Location = New System.Drawing.Point(8, 44)
        Me.dgrPrognose.Size = New System.Drawing.Size(560, 160)
        Me.dgrPrognose.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cPrognoseId, Me.cProgGueltig, Me.cProgAbBerStichtag, Me.cProgProzent, Me.cProgArt, Me.cProgAktive, Me.cProgLe, Me.cProgBeihilfe, Me.cProgVersorgungsart})
        '
        'Label81
        '
        Me.Label81.Name = "Label81"
        Me.Label81.Text = ""
        Me.Label81.Location = New System.Drawing.Point(574, 44)
        Me.Label81.Size = New System.Drawing.Size(150, 17)
        Me.Label81.AutoSize = False
        '
        'tabRTMod
        '
        Me.tabRTMod.Name = "tabRTMod"
        Me.tabRTMod.Text = "RTMod"
        Me.tabRTMod.AutoScroll = True
        '
        'pnlRT
        '
        Me.pnlRT.Name = "pnlRT"
        Me.pnlRT.Location = New System.Drawing.Point(8, 202)
        Me.pnlRT.Size = New System.Drawing.Size(108, 30)
        Me.pnlRT.AutoScroll = True
        '
        'Label159
        '
        Me.Label159.Name = "Label159"
        Me.Label159.Text = ""
        Me.Label159.Location = New System.Drawing.Point(122, 202)
        Me.Label159.Size = New System.Drawing.Size(150, 17)
        Me.Label159.AutoSize = False
        '
        'txtModRtProjektionEnde
        '
        Me.txtModRtProjektionEnde.Name = "txtModRtProjektionEnde"
        Me.txtModRtProjektionEnde.Location = New System.Drawing.Point(278, 202)
        Me.txtModRtProjektionEnde.Size = New System.Drawing.Size(120, 20)
        '
        'Label77
        '
        Me.Label77.Name = "Label77"
        Me.Label77.Text = ""
        Me.Label77.Location = New System.Drawing.Point(404, 202)
        Me.Label77.Size = New System.Drawing.Size(150, 17)
        Me.Label77.AutoSize = False
        '
        'cmdSaveModRT
        '
        Me.cmdSaveModRT.Name = "cmdSaveModRT"
        Me.cmdSaveModRT.Text = "Save Mod RT"
        Me.cmdSaveModRT.Location = New System.Drawing.Point(560, 202)
        Me.cmdSaveModRT.Size = New System.Drawing.Size(120, 25)
        '
        'txtRTmodTrendJahre
        '
        Me.txtRTmodTrendJahre.Name = "txtRTmodTrendJahre"
        Me.txtRTmodTrendJahre.Location = New System.Drawing.Point(686, 202)
        Me.txtRTmodTrendJahre.Size = New System.Drawing.Size(120, 20)
        '
        'Label123
        '
        Me.Label123.Name = "Label123"
        Me.Label123.Text = ""
        Me.Label123.Location = New System.Drawing.Point(8, 238)
        Me.Label123.Size = New System.Drawing.Size(150, 17)
        Me.Label123.AutoSize = False
        '
        'cmdRTmodAbbruch
        '
        Me.cmdRTmodAbbruch.Name = "cmdRTmodAbbruch"
        Me.cmdRTmodAbbruch.Text = "RTmod Abbruch"
        Me.cmdRTmodAbbruch.Location = New System.Drawing.Point(164, 238)
        Me.cmdRTmodAbbruch.Size = New System.Drawing.Size(120, 25)
        '
        'txtRTAltersverschiebung
        '
        Me.txtRTAltersverschiebung.Name = "txtRTAltersverschiebung"
        Me.txtRTAltersverschiebung.Location = New System.Drawing.Point(290, 238)
        Me.txtRTAltersverschiebung.Size = New System.Drawing.Size(120, 20)
        '
        'Label111
        '
        Me.Label111.Name = "Label111"
        Me.Label111.Text = ""
        Me.Label111.Location = New System.Drawing.Point(416, 238)
        Me.Label111.Size = New System.Drawing.Size(150, 17)
        Me.Label111.AutoSize = False
        '
        'Label115
        '
        Me.Label115.Name = "Label115"
        Me.Label115.Text = ""
        Me.Label115.Location = New System.Drawing.Point(572, 238)
        Me.Label115.Size = New System.Drawing.Size(150, 17)
        Me.Label115.AutoSize = False
        '
        'cmdRTModStandardWerte
        '
        Me.cmdRTModStandardWerte.Name = "cmdRTModStandardWerte"
        Me.cmdRTModStandardWerte.Text = "RTMod Standard Werte"
        Me.cmdRTModStandardWerte.Location = New System.Drawing.Point(728, 238)
        Me.cmdRTModStandardWerte.Size = New System.Drawing.Size(120, 25)
        '
        'txtRtModyx
        '
        Me.txtRtModyx.Name = "txtRtModyx"
        Me.txtRtModyx.Location = New System.Drawing.Point(8, 269)
        Me.txtRtModyx.Size = New System.Drawing.Size(120, 20)
        '
        'Label109
        '
        Me.Label109.Name = "Label109"
        Me.Label109.Text = ""
        Me.Label109.Location = New System.Drawing.Point(134, 269)
        Me.Label109.Size = New System.Drawing.Size(150, 17)
        Me.Label109.AutoSize = False
        '
        'Label148
        '
        Me.Label148.Name = "Label148"
        Me.Label148.Text = ""
        Me.Label148.Location = New System.Drawing.Point(290, 269)
        Me.Label148.Size = New System.Drawing.Size(150, 17)
        Me.Label148.AutoSize = False
        '
        'txtRtModhx
        '
        Me.txtRtModhx.Name = "txtRtModhx"
        Me.txtRtModhx.Location = New System.Drawing.Point(446, 269)
        Me.txtRtModhx.Size = New System.Drawing.Size(120, 20)
        '
        'Label135
        '
        Me.Label135.Name = "Label135"
        Me.Label135.Text = ""
        Me.Label135.Location = New System.Drawing.Point(572, 269)
        Me.Label135.Size = New System.Drawing.Size(150, 17)
        Me.Label135.AutoSize = False
        '
        'txtRtModqxw
        '
        Me.txtRtModqxw.Name = "txtRtModqxw"
        Me.txtRtModqxw.Location = New System.Drawing.Point(728, 269)
        Me.txtRtModqxw.Size = New System.Drawing.Size(120, 20)
        '
        'Label128
        '
        Me.Label128.Name = "Label128"
        Me.Label128.Text = ""
        Me.Label128.Location = New System.Drawing.Point(8, 295)
        Me.Label128.Size = New System.Drawing.Size(150, 17)
        Me.Label128.AutoSize = False
        '
        'txtRtModqxr
        '
        Me.txtRtModqxr.Name = "txtRtModqxr"
        Me.txtRtModqxr.Location = New System.Drawing.Point(164, 295)
        Me.txtRtModqxr.Size = New System.Drawing.Size(120, 20)
        '
        'Label124
        '
        Me.Label124.Name = "Label124"
        Me.Label124.Text = ""
        Me.Label124.Location = New System.Drawing.Point(290, 295)
        Me.Label124.Size = New System.Drawing.Size(150, 17)
        Me.Label124.AutoSize = False
        '
        'Label116
        '
        Me.Label116.Name = "Label116"
        Me.Label116.Text = ""
        Me.Label116.Location = New System.Drawing.Point(446, 295)
        Me.Label116.Size = New System.Drawing.Size(150, 17)
        Me.Label116.AutoSize = False
        '
        'pnlMandantInfo
        '
        Me.pnlMandantInfo.Name = "pnlMandantInfo"
        Me.pnlMandantInfo.Location = New System.Drawing.Point(8, 255)
        Me.pnlMandantInfo.Size = New System.Drawing.Size(166, 45)
        Me.pnlMandantInfo.AutoScroll = True
        Me.pnlMandantInfo.Controls.Add(Me.lblMandantInfo)
        '
        'lblMandantInfo
        '
        Me.lblMandantInfo.Name = "lblMandantInfo"
        Me.lblMandantInfo.Text = "Mandant Info"
        Me.lblMandantInfo.Location = New System.Drawing.Point(8, 8)
        Me.lblMandantInfo.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantInfo.AutoSize = False
        '
        'txtMandantZinsATZ
        '
        Me.txtMandantZinsATZ.Name = "txtMandantZinsATZ"
        Me.txtMandantZinsATZ.Location = New System.Drawing.Point(446, 8)
        Me.txtMandantZinsATZ.Size = New System.Drawing.Size(120, 20)
        '
        'txtMandantZinsBH
        '
        Me.txtMandantZinsBH.Name = "txtMandantZinsBH"
        Me.txtMandantZinsBH.Location = New System.Drawing.Point(572, 8)
        Me.txtMandantZinsBH.Size = New System.Drawing.Size(120, 20)
        '
        'lblMandantAnrechGesRenteProzCapt
        '
        Me.lblMandantAnrechGesRenteProzCapt.Name = "lblMandantAnrechGesRenteProzCapt"
        Me.lblMandantAnrechGesRenteProzCapt.Text = "Mandant Anrech Ges Rente Proz Capt"
        Me.lblMandantAnrechGesRenteProzCapt.Location = New System.Drawing.Point(164, 195)
        Me.lblMandantAnrechGesRenteProzCapt.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantAnrechGesRenteProzCapt.AutoSize = False
        '
        'txtMandantZinsVers
        '
        Me.txtMandantZinsVers.Name = "txtMandantZinsVers"
        Me.txtMandantZinsVers.Location = New System.Drawing.Point(698, 8)
        Me.txtMandantZinsVers.Size = New System.Drawing.Size(120, 20)
        '
        'txt_mp_Gutachten
        '
        Me.txt_mp_Gutachten.Name = "txt_mp_Gutachten"
        Me.txt_mp_Gutachten.Location = New System.Drawing.Point(8, 8)
        Me.txt_mp_Gutachten.Size = New System.Drawing.Size(120, 20)
        '
        'txtMandantHRWert
        '
        Me.txtMandantHRWert.Name = "txtMandantHRWert"
        Me.txtMandantHRWert.Location = New System.Drawing.Point(8, 34)
        Me.txtMandantHRWert.Size = New System.Drawing.Size(120, 20)
        '
        'txtMandantAnzRen
        '
        Me.txtMandantAnzRen.Name = "txtMandantAnzRen"
        Me.txtMandantAnzRen.Location = New System.Drawing.Point(134, 34)
        Me.txtMandantAnzRen.Size = New System.Drawing.Size(120, 20)
        '
        'txtMandantAnrechGesRenteProz
        '
        Me.txtMandantAnrechGesRenteProz.Name = "txtMandantAnrechGesRenteProz"
        Me.txtMandantAnrechGesRenteProz.Location = New System.Drawing.Point(260, 34)
        Me.txtMandantAnrechGesRenteProz.Size = New System.Drawing.Size(120, 20)
        '
        'lblMandantHRWertCapt
        '
        Me.lblMandantHRWertCapt.Name = "lblMandantHRWertCapt"
        Me.lblMandantHRWertCapt.Text = "Mandant HRWert Capt"
        Me.lblMandantHRWertCapt.Location = New System.Drawing.Point(320, 195)
        Me.lblMandantHRWertCapt.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantHRWertCapt.AutoSize = False
        '
        'cmb_mp_BundesLand
        '
        Me.cmb_mp_BundesLand.Name = "cmb_mp_BundesLand"
        Me.cmb_mp_BundesLand.Location = New System.Drawing.Point(386, 34)
        Me.cmb_mp_BundesLand.Size = New System.Drawing.Size(150, 21)
        '
        'txtMandantWaisenEA
        '
        Me.txtMandantWaisenEA.Name = "txtMandantWaisenEA"
        Me.txtMandantWaisenEA.Location = New System.Drawing.Point(542, 34)
        Me.txtMandantWaisenEA.Size = New System.Drawing.Size(120, 20)
        '
        'lblBundesLand
        '
        Me.lblBundesLand.Name = "lblBundesLand"
        Me.lblBundesLand.Text = "Bundes Land"
        Me.lblBundesLand.Location = New System.Drawing.Point(476, 195)
        Me.lblBundesLand.Size = New System.Drawing.Size(150, 17)
        Me.lblBundesLand.AutoSize = False
        '
        'lblMandantAnrechGesRenteProz
        '
        Me.lblMandantAnrechGesRenteProz.Name = "lblMandantAnrechGesRenteProz"
        Me.lblMandantAnrechGesRenteProz.Text = "Mandant Anrech Ges Rente Proz"
        Me.lblMandantAnrechGesRenteProz.Location = New System.Drawing.Point(632, 195)
        Me.lblMandantAnrechGesRenteProz.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantAnrechGesRenteProz.AutoSize = False
        '
        'lblMandantGutachten
        '
        Me.lblMandantGutachten.Name = "lblMandantGutachten"
        Me.lblMandantGutachten.Text = "Mandant Gutachten"
        Me.lblMandantGutachten.Location = New System.Drawing.Point(8, 218)
        Me.lblMandantGutachten.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantGutachten.AutoSize = False
        '
        'lblMandantHRWert
        '
        Me.lblMandantHRWert.Name = "lblMandantHRWert"
        Me.lblMandantHRWert.Text = "Mandant HRWert"
        Me.lblMandantHRWert.Location = New System.Drawing.Point(164, 218)
        Me.lblMandantHRWert.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantHRWert.AutoSize = False
        '
        'pnlRgFluktuation
        '
        Me.pnlRgFluktuation.Name = "pnlRgFluktuation"
        Me.pnlRgFluktuation.Location = New System.Drawing.Point(8, 515)
        Me.pnlRgFluktuation.Size = New System.Drawing.Size(900, 313)
        Me.pnlRgFluktuation.AutoScroll = True
        Me.pnlRgFluktuation.Controls.Add(Me.opt_genauesalter)
        Me.pnlRgFluktuation.Controls.Add(Me.opt_vtalter)
        Me.pnlRgFluktuation.Controls.Add(Me.txtRgFlukWahrscheinlichkeit)
        Me.pnlRgFluktuation.Controls.Add(Me.txtRgFLukEndAlter)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRgGhTechRentner)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRgGHKapital)
        Me.pnlRgFluktuation.Controls.Add(Me.chkTrendBeih)
        Me.pnlRgFluktuation.Controls.Add(Me.txtRGBilmogRententrend)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRGAmtszeitBeachten)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRG45Dienstjahre)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRentenEinIR)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbRGBundesLand)
        Me.pnlRgFluktuation.Controls.Add(Me.berech_hblproz)
        Me.pnlRgFluktuation.Controls.Add(Me.txtRgEndalterFWB)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbBesTabelle)
        Me.pnlRgFluktuation.Controls.Add(Me.chkMindestversorgung)
        Me.pnlRgFluktuation.Controls.Add(Me.Berech_MaxAnrRente_EUR)
        Me.pnlRgFluktuation.Controls.Add(Me.Berech_AnrSV)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbErmittlungGRV)
        Me.pnlRgFluktuation.Controls.Add(Me.chkJubiRatierlich)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbRgATZBerech)
        Me.pnlRgFluktuation.Controls.Add(Me.txtRgAltersVerschiebung)
        Me.pnlRgFluktuation.Controls.Add(Me.lblRgRisiko)
        Me.pnlRgFluktuation.Controls.Add(Me.lblRgRisiko2)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbRgBeihilfetarif)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRgATZAbfindung)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbRGJubi)
        Me.pnlRgFluktuation.Controls.Add(Me.lblJubiVariante)
        Me.pnlRgFluktuation.Controls.Add(Me.txtProjektSpez)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRGVerteilung)
        Me.pnlRgFluktuation.Controls.Add(Me.Berech_RentEnd)
        Me.pnlRgFluktuation.Controls.Add(Me.berech_anzren)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbdynart)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbanspgew)
        Me.pnlRgFluktuation.Controls.Add(Me.Berech_AktEnd)
        Me.pnlRgFluktuation.Controls.Add(Me.Label17)
        Me.pnlRgFluktuation.Controls.Add(Me.lblMandantAnrechGesRenteProzCapt)
        Me.pnlRgFluktuation.Controls.Add(Me.lblMandantHRWertCapt)
        Me.pnlRgFluktuation.Controls.Add(Me.lblBundesLand)
        Me.pnlRgFluktuation.Controls.Add(Me.lblMandantAnrechGesRenteProz)
        Me.pnlRgFluktuation.Controls.Add(Me.lblMandantGutachten)
        Me.pnlRgFluktuation.Controls.Add(Me.lblMandantHRWert)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbZulage)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbFamilienZuschlag)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbBesoldungsGruppe)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbLaufbahn)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRGFlukJubi)
        Me.pnlRgFluktuation.Controls.Add(Me.chkRGFlukBeih)
        Me.pnlRgFluktuation.Controls.Add(Me.Combo_RT)
        Me.pnlRgFluktuation.Controls.Add(Me.txtRgBerech_STG)
        Me.pnlRgFluktuation.Controls.Add(Me.cmbRG45Dienstjahre)
        Me.pnlRgFluktuation.Controls.Add(Me.Label57)
        '
        'cmbZulage
        '
        Me.cmbZulage.Name = "cmbZulage"
        Me.cmbZulage.Location = New System.Drawing.Point(320, 218)
        Me.cmbZulage.Size = New System.Drawing.Size(150, 21)
        '
        'cmbFamilienZuschlag
        '
        Me.cmbFamilienZuschlag.Name = "cmbFamilienZuschlag"
        Me.cmbFamilienZuschlag.Location = New System.Drawing.Point(476, 218)
        Me.cmbFamilienZuschlag.Size = New System.Drawing.Size(150, 21)
        '
        'cmbBesoldungsGruppe
        '
        Me.cmbBesoldungsGruppe.Name = "cmbBesoldungsGruppe"
        Me.cmbBesoldungsGruppe.Location = New System.Drawing.Point(632, 218)
        Me.cmbBesoldungsGruppe.Size = New System.Drawing.Size(150, 21)
        '
        'cmbLaufbahn
        '
        Me.cmbLaufbahn.Name = "cmbLaufbahn"
        Me.cmbLaufbahn.Location = New System.Drawing.Point(8, 245)
        Me.cmbLaufbahn.Size = New System.Drawing.Size(150, 21)
        '
        'optRgfGehaltErrechnen
        '
        Me.optRgfGehaltErrechnen.Name = "optRgfGehaltErrechnen"
        Me.optRgfGehaltErrechnen.Text = "Rgf Gehalt Errechnen"
        Me.optRgfGehaltErrechnen.Location = New System.Drawing.Point(134, 280)
        Me.optRgfGehaltErrechnen.Size = New System.Drawing.Size(200, 20)
        '
        'chkImpRGBeih
        '
        Me.chkImpRGBeih.Name = "chkImpRGBeih"
        Me.chkImpRGBeih.Text = "Imp RGBeih"
        Me.chkImpRGBeih.Location = New System.Drawing.Point(8, 8)
        Me.chkImpRGBeih.Size = New System.Drawing.Size(200, 20)
        '
        'chkImpRGPrognose
        '
        Me.chkImpRGPrognose.Name = "chkImpRGPrognose"
        Me.chkImpRGPrognose.Text = "Imp RGPrognose"
        Me.chkImpRGPrognose.Location = New System.Drawing.Point(214, 8)
        Me.chkImpRGPrognose.Size = New System.Drawing.Size(200, 20)
        '
        'chkImpElAkte
        '
        Me.chkImpElAkte.Name = "chkImpElAkte"
        Me.chkImpElAkte.Text = "Imp El Akte"
        Me.chkImpElAkte.Location = New System.Drawing.Point(420, 8)
        Me.chkImpElAkte.Size = New System.Drawing.Size(200, 20)
        '
        'chkImpRGjubi
        '
        Me.chkImpRGjubi.Name = "chkImpRGjubi"
        Me.chkImpRGjubi.Text = "Imp RGjubi"
        Me.chkImpRGjubi.Location = New System.Drawing.Point(626, 8)
        Me.chkImpRGjubi.Size = New System.Drawing.Size(200, 20)
        '
        'pnlEinstellungenMSSQL
        '
        Me.pnlEinstellungenMSSQL.Name = "pnlEinstellungenMSSQL"
        Me.pnlEinstellungenMSSQL.Location = New System.Drawing.Point(8, 95)
        Me.pnlEinstellungenMSSQL.Size = New System.Drawing.Size(834, 48)
        Me.pnlEinstellungenMSSQL.AutoScroll = True
        Me.pnlEinstellungenMSSQL.Controls.Add(Me.chkImpRGBeih)
        Me.pnlEinstellungenMSSQL.Controls.Add(Me.chkImpRGPrognose)
        Me.pnlEinstellungenMSSQL.Controls.Add(Me.chkImpElAkte)
        Me.pnlEinstellungenMSSQL.Controls.Add(Me.chkImpRGjubi)
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Panel1.Controls.Add(Me.lstMandanten)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lstPersonen)
        '
        'ToolTip1
        '
        '
        'StatusStripInfo
        '
        Me.StatusStripInfo.Name = "StatusStripInfo"
        Me.StatusStripInfo.Text = "Status Strip Info"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tabControl1)
        '
        'StatusStripDatenbank
        '
        Me.StatusStripDatenbank.Name = "StatusStripDatenbank"
        Me.StatusStripDatenbank.Text = "Status Strip Datenbank"
        '
        'lstMandanten
        '
        Me.lstMandanten.Name = "lstMandanten"
        Me.lstMandanten.Location = New System.Drawing.Point(8, 8)
        Me.lstMandanten.Size = New System.Drawing.Size(560, 200)
        Me.lstMandanten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstMandanten.View = System.Windows.Forms.View.Details
        Me.lstMandanten.FullRowSelect = True
        Me.lstMandanten.HideSelection = False
        Me.lstMandanten.UseCompatibleStateImageBehavior = False
        '
        'lstPersonen
        '
        Me.lstPersonen.Name = "lstPersonen"
        Me.lstPersonen.Location = New System.Drawing.Point(8, 8)
        Me.lstPersonen.Size = New System.Drawing.Size(560, 200)
        Me.lstPersonen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPersonen.View = System.Windows.Forms.View.Details
        Me.lstPersonen.FullRowSelect = True
        Me.lstPersonen.HideSelection = False
        Me.lstPersonen.UseCompatibleStateImageBehavior = False
        Me.lstPersonen.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Datum})
        '
        'lblDebug
        '
        Me.lblDebug.Name = "lblDebug"
        Me.lblDebug.Text = "Debug"
        Me.lblDebug.Location = New System.Drawing.Point(702, 108)
        Me.lblDebug.Size = New System.Drawing.Size(150, 17)
        Me.lblDebug.AutoSize = False
        '
        'txtListenDaten
        '
        Me.txtListenDaten.Name = "txtListenDaten"
        Me.txtListenDaten.Text = "Listen Daten"
        '
        'bwImpExp
        '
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
        'pnlContent
        '
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Location = New System.Drawing.Point(576, 1044)
        Me.pnlContent.Size = New System.Drawing.Size(108, 30)
        Me.pnlContent.AutoScroll = True
        '
        'tabControl1
        '
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill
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
        Me.tabControl1.Controls.Add(Me.tabRG2)
        Me.tabControl1.Controls.Add(Me.tabTeilwerte)
        Me.tabControl1.Controls.Add(Me.tabPageInfo)
        '
        'pnlLicence
        '
        Me.pnlLicence.Name = "pnlLicence"
        Me.pnlLicence.Location = New System.Drawing.Point(8, 8)
        Me.pnlLicence.Size = New System.Drawing.Size(108, 30)
        Me.pnlLicence.AutoScroll = True
        '
        'txtBenutzerFirma
        '
        Me.txtBenutzerFirma.Name = "txtBenutzerFirma"
        Me.txtBenutzerFirma.Location = New System.Drawing.Point(8, 67)
        Me.txtBenutzerFirma.Size = New System.Drawing.Size(120, 20)
        '
        'txtBenutzerName
        '
        Me.txtBenutzerName.Name = "txtBenutzerName"
        Me.txtBenutzerName.Location = New System.Drawing.Point(134, 67)
        Me.txtBenutzerName.Size = New System.Drawing.Size(120, 20)
        '
        'btnLicenceCancel
        '
        Me.btnLicenceCancel.Name = "btnLicenceCancel"
        Me.btnLicenceCancel.Text = "Licence Cancel"
        Me.btnLicenceCancel.Location = New System.Drawing.Point(260, 67)
        Me.btnLicenceCancel.Size = New System.Drawing.Size(120, 25)
        '
        'btnLicenceOk
        '
        Me.btnLicenceOk.Name = "btnLicenceOk"
        Me.btnLicenceOk.Text = "Licence Ok"
        Me.btnLicenceOk.Location = New System.Drawing.Point(386, 67)
        Me.btnLicenceOk.Size = New System.Drawing.Size(120, 25)
        '
        'lblLicenceDescription
        '
        Me.lblLicenceDescription.Name = "lblLicenceDescription"
        Me.lblLicenceDescription.Text = "Licence Description"
        Me.lblLicenceDescription.Location = New System.Drawing.Point(512, 67)
        Me.lblLicenceDescription.Size = New System.Drawing.Size(150, 17)
        Me.lblLicenceDescription.AutoSize = False
        '
        'pnlKennwortEingabe
        '
        Me.pnlKennwortEingabe.Name = "pnlKennwortEingabe"
        Me.pnlKennwortEingabe.Location = New System.Drawing.Point(8, 8)
        Me.pnlKennwortEingabe.Size = New System.Drawing.Size(108, 30)
        Me.pnlKennwortEingabe.AutoScroll = True
        '
        'txtKennWortName
        '
        Me.txtKennWortName.Name = "txtKennWortName"
        Me.txtKennWortName.Location = New System.Drawing.Point(122, 8)
        Me.txtKennWortName.Size = New System.Drawing.Size(120, 20)
        '
        'lblKennwortEingabeUserKennwortDesc
        '
        Me.lblKennwortEingabeUserKennwortDesc.Name = "lblKennwortEingabeUserKennwortDesc"
        Me.lblKennwortEingabeUserKennwortDesc.Text = "Kennwort Eingabe User Kennwort Desc"
        Me.lblKennwortEingabeUserKennwortDesc.Location = New System.Drawing.Point(248, 8)
        Me.lblKennwortEingabeUserKennwortDesc.Size = New System.Drawing.Size(150, 17)
        Me.lblKennwortEingabeUserKennwortDesc.AutoSize = False
        '
        'txtKennWort
        '
        Me.txtKennWort.Name = "txtKennWort"
        Me.txtKennWort.Location = New System.Drawing.Point(404, 8)
        Me.txtKennWort.Size = New System.Drawing.Size(120, 20)
        '
        'btnKennwortEingabeAbbruch
        '
        Me.btnKennwortEingabeAbbruch.Name = "btnKennwortEingabeAbbruch"
        Me.btnKennwortEingabeAbbruch.Text = "Kennwort Eingabe Abbruch"
        Me.btnKennwortEingabeAbbruch.Location = New System.Drawing.Point(530, 8)
        Me.btnKennwortEingabeAbbruch.Size = New System.Drawing.Size(120, 25)
        '
        'btnKennwortEingabeOk
        '
        Me.btnKennwortEingabeOk.Name = "btnKennwortEingabeOk"
        Me.btnKennwortEingabeOk.Text = "Kennwort Eingabe Ok"
        Me.btnKennwortEingabeOk.Location = New System.Drawing.Point(656, 8)
        Me.btnKennwortEingabeOk.Size = New System.Drawing.Size(120, 25)
        '
        'lblKennwortEingabeDBKennwortDesc
        '
        Me.lblKennwortEingabeDBKennwortDesc.Name = "lblKennwortEingabeDBKennwortDesc"
        Me.lblKennwortEingabeDBKennwortDesc.Text = "Kennwort Eingabe DBKennwort Desc"
        Me.lblKennwortEingabeDBKennwortDesc.Location = New System.Drawing.Point(8, 44)
        Me.lblKennwortEingabeDBKennwortDesc.Size = New System.Drawing.Size(150, 17)
        Me.lblKennwortEingabeDBKennwortDesc.AutoSize = False
        '
        'pnlDatenBankFehler
        '
        Me.pnlDatenBankFehler.Name = "pnlDatenBankFehler"
        Me.pnlDatenBankFehler.Location = New System.Drawing.Point(8, 8)
        Me.pnlDatenBankFehler.Size = New System.Drawing.Size(108, 30)
        Me.pnlDatenBankFehler.AutoScroll = True
        '
        'Panel5
        '
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Location = New System.Drawing.Point(8, 337)
        Me.Panel5.Size = New System.Drawing.Size(888, 281)
        Me.Panel5.AutoScroll = True
        Me.Panel5.Controls.Add(Me.txt_mp_Gutachten)
        Me.Panel5.Controls.Add(Me.cmb_mp_BilMon)
        Me.Panel5.Controls.Add(Me.Label147)
        Me.Panel5.Controls.Add(Me.cmbMandantPersonengruppe)
        Me.Panel5.Controls.Add(Me.cmbMandantVersorgungsart)
        Me.Panel5.Controls.Add(Me.Label187)
        Me.Panel5.Controls.Add(Me.chkMandantArchiviert)
        Me.Panel5.Controls.Add(Me.lblMandantBearbeitenDescription)
        Me.Panel5.Controls.Add(Me.grdEakte)
        Me.Panel5.Controls.Add(Me.lblPlzOrt)
        Me.Panel5.Controls.Add(Me.lblStrasse)
        '
        'cmdMandantInfoAlleAnz
        '
        Me.cmdMandantInfoAlleAnz.Name = "cmdMandantInfoAlleAnz"
        Me.cmdMandantInfoAlleAnz.Text = "Mandant Info Alle Anz"
        Me.cmdMandantInfoAlleAnz.Location = New System.Drawing.Point(8, 624)
        Me.cmdMandantInfoAlleAnz.Size = New System.Drawing.Size(120, 25)
        '
        'Label76
        '
        Me.Label76.Name = "Label76"
        Me.Label76.Text = ""
        Me.Label76.Location = New System.Drawing.Point(134, 624)
        Me.Label76.Size = New System.Drawing.Size(150, 17)
        Me.Label76.AutoSize = False
        '
        'cmb_mp_BilMon
        '
        Me.cmb_mp_BilMon.Name = "cmb_mp_BilMon"
        Me.cmb_mp_BilMon.Location = New System.Drawing.Point(134, 8)
        Me.cmb_mp_BilMon.Size = New System.Drawing.Size(150, 21)
        '
        'Label147
        '
        Me.Label147.Name = "Label147"
        Me.Label147.Text = ""
        Me.Label147.Location = New System.Drawing.Point(290, 8)
        Me.Label147.Size = New System.Drawing.Size(150, 17)
        Me.Label147.AutoSize = False
        '
        'cmbMandantPersonengruppe
        '
        Me.cmbMandantPersonengruppe.Name = "cmbMandantPersonengruppe"
        Me.cmbMandantPersonengruppe.Location = New System.Drawing.Point(446, 8)
        Me.cmbMandantPersonengruppe.Size = New System.Drawing.Size(150, 21)
        '
        'cmbMandantVersorgungsart
        '
        Me.cmbMandantVersorgungsart.Name = "cmbMandantVersorgungsart"
        Me.cmbMandantVersorgungsart.Location = New System.Drawing.Point(602, 8)
        Me.cmbMandantVersorgungsart.Size = New System.Drawing.Size(150, 21)
        '
        'Label187
        '
        Me.Label187.Name = "Label187"
        Me.Label187.Text = ""
        Me.Label187.Location = New System.Drawing.Point(8, 35)
        Me.Label187.Size = New System.Drawing.Size(150, 17)
        Me.Label187.AutoSize = False
        '
        'chkMandantArchiviert
        '
        Me.chkMandantArchiviert.Name = "chkMandantArchiviert"
        Me.chkMandantArchiviert.Text = "Mandant Archiviert"
        Me.chkMandantArchiviert.Location = New System.Drawing.Point(164, 35)
        Me.chkMandantArchiviert.Size = New System.Drawing.Size(200, 20)
        '
        'lblMandantBearbeitenDescription
        '
        Me.lblMandantBearbeitenDescription.Name = "lblMandantBearbeitenDescription"
        Me.lblMandantBearbeitenDescription.Text = "Mandant Bearbeiten Description"
        Me.lblMandantBearbeitenDescription.Location = New System.Drawing.Point(370, 35)
        Me.lblMandantBearbeitenDescription.Size = New System.Drawing.Size(150, 17)
        Me.lblMandantBearbeitenDescription.AutoSize = False
        '
        'pnlKennwortVerwaltung
        '
        Me.pnlKennwortVerwaltung.Name = "pnlKennwortVerwaltung"
        Me.pnlKennwortVerwaltung.Location = New System.Drawing.Point(8, 8)
        Me.pnlKennwortVerwaltung.Size = New System.Drawing.Size(108, 30)
        Me.pnlKennwortVerwaltung.AutoScroll = True
        '
        'lblUserKennWtVerwaltung
        '
        Me.lblUserKennWtVerwaltung.Name = "lblUserKennWtVerwaltung"
        Me.lblUserKennWtVerwaltung.Text = "User Kenn Wt Verwaltung"
        Me.lblUserKennWtVerwaltung.Location = New System.Drawing.Point(122, 8)
        Me.lblUserKennWtVerwaltung.Size = New System.Drawing.Size(150, 17)
        Me.lblUserKennWtVerwaltung.AutoSize = False
        '
        'btnKennwortVerwaltungCancel
        '
        Me.btnKennwortVerwaltungCancel.Name = "btnKennwortVerwaltungCancel"
        Me.btnKennwortVerwaltungCancel.Text = "Kennwort Verwaltung Cancel"
        Me.btnKennwortVerwaltungCancel.Location = New System.Drawing.Point(690, 1044)
        Me.btnKennwortVerwaltungCancel.Size = New System.Drawing.Size(120, 25)
        '
        'btnKennwortVerwaltungOk
        '
        Me.btnKennwortVerwaltungOk.Name = "btnKennwortVerwaltungOk"
        Me.btnKennwortVerwaltungOk.Text = "Kennwort Verwaltung Ok"
        Me.btnKennwortVerwaltungOk.Location = New System.Drawing.Point(8, 1080)
        Me.btnKennwortVerwaltungOk.Size = New System.Drawing.Size(120, 25)
        '
        'lblNeuesKennwort
        '
        Me.lblNeuesKennwort.Name = "lblNeuesKennwort"
        Me.lblNeuesKennwort.Text = "Neues Kennwort"
        Me.lblNeuesKennwort.Location = New System.Drawing.Point(134, 1080)
        Me.lblNeuesKennwort.Size = New System.Drawing.Size(150, 17)
        Me.lblNeuesKennwort.AutoSize = False
        '
        'lblDBKennwortVerwaltungDescription
        '
        Me.lblDBKennwortVerwaltungDescription.Name = "lblDBKennwortVerwaltungDescription"
        Me.lblDBKennwortVerwaltungDescription.Text = "DBKennwort Verwaltung Description"
        Me.lblDBKennwortVerwaltungDescription.Location = New System.Drawing.Point(278, 8)
        Me.lblDBKennwortVerwaltungDescription.Size = New System.Drawing.Size(150, 17)
        Me.lblDBKennwortVerwaltungDescription.AutoSize = False
        '
        'lblKwBisher
        '
        Me.lblKwBisher.Name = "lblKwBisher"
        Me.lblKwBisher.Text = "Kw Bisher"
        Me.lblKwBisher.Location = New System.Drawing.Point(434, 8)
        Me.lblKwBisher.Size = New System.Drawing.Size(150, 17)
        Me.lblKwBisher.AutoSize = False
        '
        'lblNeuesKennwortBest
        '
        Me.lblNeuesKennwortBest.Name = "lblNeuesKennwortBest"
        Me.lblNeuesKennwortBest.Text = "Neues Kennwort Best"
        Me.lblNeuesKennwortBest.Location = New System.Drawing.Point(590, 8)
        Me.lblNeuesKennwortBest.Size = New System.Drawing.Size(150, 17)
        Me.lblNeuesKennwortBest.AutoSize = False
        '
        'pnlOptionen
        '
        Me.pnlOptionen.Name = "pnlOptionen"
        Me.pnlOptionen.Location = New System.Drawing.Point(692, 8)
        Me.pnlOptionen.Size = New System.Drawing.Size(108, 30)
        Me.pnlOptionen.AutoScroll = True
        '
        'Panel16
        '
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Location = New System.Drawing.Point(290, 1080)
        Me.Panel16.Size = New System.Drawing.Size(108, 30)
        Me.Panel16.AutoScroll = True
        '
        'fbAlterImportExport
        '
        Me.fbAlterImportExport.Name = "fbAlterImportExport"
        Me.fbAlterImportExport.Text = "fb Alter Import Export"
        Me.fbAlterImportExport.Location = New System.Drawing.Point(404, 1080)
        Me.fbAlterImportExport.Size = New System.Drawing.Size(200, 20)
        '
        'rbNeuerImportExport
        '
        Me.rbNeuerImportExport.Name = "rbNeuerImportExport"
        Me.rbNeuerImportExport.Text = "Neuer Import Export"
        Me.rbNeuerImportExport.Location = New System.Drawing.Point(214, 88)
        Me.rbNeuerImportExport.Size = New System.Drawing.Size(200, 20)
        '
        'Panel15
        '
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Location = New System.Drawing.Point(610, 1080)
        Me.Panel15.Size = New System.Drawing.Size(108, 30)
        Me.Panel15.AutoScroll = True
        '
        'optDefDB
        '
        Me.optDefDB.Name = "optDefDB"
        Me.optDefDB.Text = "Def DB"
        Me.optDefDB.Location = New System.Drawing.Point(420, 88)
        Me.optDefDB.Size = New System.Drawing.Size(200, 20)
        '
        'optDefMandant
        '
        Me.optDefMandant.Name = "optDefMandant"
        Me.optDefMandant.Text = "Def Mandant"
        Me.optDefMandant.Location = New System.Drawing.Point(626, 88)
        Me.optDefMandant.Size = New System.Drawing.Size(200, 20)
        '
        'cmdRgReportGuta
        '
        Me.cmdRgReportGuta.Name = "cmdRgReportGuta"
        Me.cmdRgReportGuta.Text = "Rg Report Guta"
        Me.cmdRgReportGuta.Location = New System.Drawing.Point(8, 114)
        Me.cmdRgReportGuta.Size = New System.Drawing.Size(120, 25)
        '
        'txtEmailAdresse
        '
        Me.txtEmailAdresse.Name = "txtEmailAdresse"
        Me.txtEmailAdresse.Location = New System.Drawing.Point(134, 114)
        Me.txtEmailAdresse.Size = New System.Drawing.Size(120, 20)
        '
        'Panel14
        '
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Location = New System.Drawing.Point(8, 1116)
        Me.Panel14.Size = New System.Drawing.Size(422, 48)
        Me.Panel14.AutoScroll = True
        Me.Panel14.Controls.Add(Me.rbCrystalReports)
        Me.Panel14.Controls.Add(Me.rbFastReports)
        '
        'rbCrystalReports
        '
        Me.rbCrystalReports.Name = "rbCrystalReports"
        Me.rbCrystalReports.Text = "Crystal Reports"
        Me.rbCrystalReports.Location = New System.Drawing.Point(8, 8)
        Me.rbCrystalReports.Size = New System.Drawing.Size(200, 20)
        '
        'rbFastReports
        '
        Me.rbFastReports.Name = "rbFastReports"
        Me.rbFastReports.Text = "Fast Reports"
        Me.rbFastReports.Location = New System.Drawing.Point(214, 8)
        Me.rbFastReports.Size = New System.Drawing.Size(200, 20)
        '
        'chkNurRelevanteBerichte
        '
        Me.chkNurRelevanteBerichte.Name = "chkNurRelevanteBerichte"
        Me.chkNurRelevanteBerichte.Text = "Nur Relevante Berichte"
        Me.chkNurRelevanteBerichte.Location = New System.Drawing.Point(260, 114)
        Me.chkNurRelevanteBerichte.Size = New System.Drawing.Size(200, 20)
        '
        'chkRGFlukJubi
        '
        Me.chkRGFlukJubi.Name = "chkRGFlukJubi"
        Me.chkRGFlukJubi.Text = "RGFluk Jubi"
        Me.chkRGFlukJubi.Location = New System.Drawing.Point(164, 245)
        Me.chkRGFlukJubi.Size = New System.Drawing.Size(200, 20)
        '
        'chkRGFlukBeih
        '
        Me.chkRGFlukBeih.Name = "chkRGFlukBeih"
        Me.chkRGFlukBeih.Text = "RGFluk Beih"
        Me.chkRGFlukBeih.Location = New System.Drawing.Point(370, 245)
        Me.chkRGFlukBeih.Size = New System.Drawing.Size(200, 20)
        '
        'Berech_WaiEnd
        '
        Me.Berech_WaiEnd.Name = "Berech_WaiEnd"
        Me.Berech_WaiEnd.Location = New System.Drawing.Point(8, 200)
        Me.Berech_WaiEnd.Size = New System.Drawing.Size(120, 20)
        '
        'Label16
        '
        Me.Label16.Name = "Label16"
        Me.Label16.Text = ""
        Me.Label16.Location = New System.Drawing.Point(134, 200)
        Me.Label16.Size = New System.Drawing.Size(150, 17)
        Me.Label16.AutoSize = False
        '
        'Combo_RT
        '
        Me.Combo_RT.Name = "Combo_RT"
        Me.Combo_RT.Location = New System.Drawing.Point(576, 245)
        Me.Combo_RT.Size = New System.Drawing.Size(150, 21)
        '
        'txtRgBerech_STG
        '
        Me.txtRgBerech_STG.Name = "txtRgBerech_STG"
        Me.txtRgBerech_STG.Location = New System.Drawing.Point(732, 245)
        Me.txtRgBerech_STG.Size = New System.Drawing.Size(120, 20)
        '
        'lblRGZins7Jahre
        '
        Me.lblRGZins7Jahre.Name = "lblRGZins7Jahre"
        Me.lblRGZins7Jahre.Text = "RGZins7 Jahre"
        Me.lblRGZins7Jahre.Location = New System.Drawing.Point(290, 200)
        Me.lblRGZins7Jahre.Size = New System.Drawing.Size(150, 17)
        Me.lblRGZins7Jahre.AutoSize = False
        '
        'chkEhemAktiveBereitsRatierlich
        '
        Me.chkEhemAktiveBereitsRatierlich.Name = "chkEhemAktiveBereitsRatierlich"
        Me.chkEhemAktiveBereitsRatierlich.Text = "Ehem Aktive Bereits Ratierlich"
        Me.chkEhemAktiveBereitsRatierlich.Location = New System.Drawing.Point(446, 200)
        Me.chkEhemAktiveBereitsRatierlich.Size = New System.Drawing.Size(200, 20)
        '
        'tabPerson
        '
        Me.tabPerson.Name = "tabPerson"
        Me.tabPerson.Text = "Person"
        Me.tabPerson.AutoScroll = True
        Me.tabPerson.Controls.Add(Me.lblBesTab)
        Me.tabPerson.Controls.Add(Me.optKuerzErrechnen)
        Me.tabPerson.Controls.Add(Me.grpDienstverhältnis)
        Me.tabPerson.Controls.Add(Me.chkisAltersgeld)
        Me.tabPerson.Controls.Add(Me.txtBAZWahl)
        Me.tabPerson.Controls.Add(Me.lblBAZWahl)
        Me.tabPerson.Controls.Add(Me.chkIsBeamterAufZeit)
        Me.tabPerson.Controls.Add(Me.chkAbgangAusBv)
        Me.tabPerson.Controls.Add(Me.pnlContent)
        Me.tabPerson.Controls.Add(Me.btnKennwortVerwaltungCancel)
        Me.tabPerson.Controls.Add(Me.btnKennwortVerwaltungOk)
        Me.tabPerson.Controls.Add(Me.lblNeuesKennwort)
        Me.tabPerson.Controls.Add(Me.Panel16)
        Me.tabPerson.Controls.Add(Me.fbAlterImportExport)
        Me.tabPerson.Controls.Add(Me.Panel15)
        Me.tabPerson.Controls.Add(Me.Panel14)
        Me.tabPerson.Controls.Add(Me.optRgfGehaltNichtErrechnen)
        Me.tabPerson.Controls.Add(Me.chkNurAktiver)
        Me.tabPerson.Controls.Add(Me.grpErgebnis)
        Me.tabPerson.Controls.Add(Me.lblErgebnisDatum)
        Me.tabPerson.Controls.Add(Me.Panel10)
        Me.tabPerson.Controls.Add(Me.Panel11)
        Me.tabPerson.Controls.Add(Me.Panel17)
        Me.tabPerson.Controls.Add(Me.Panel19)
        Me.tabPerson.Controls.Add(Me.splData)
        Me.tabPerson.Controls.Add(Me.Panel1)
        Me.tabPerson.Controls.Add(Me.grpPersonenDaten)
        Me.tabPerson.Controls.Add(Me.Label203)
        Me.tabPerson.Controls.Add(Me.Label73)
        Me.tabPerson.Controls.Add(Me.tbcErweiterungen)
        Me.tabPerson.Controls.Add(Me.Panel18)
        Me.tabPerson.Controls.Add(Me.Panel21)
        Me.tabPerson.Controls.Add(Me.Panel22)
        Me.tabPerson.Controls.Add(Me.Panel23)
        Me.tabPerson.Controls.Add(Me.Label208)
        Me.tabPerson.Controls.Add(Me.pnlAuto)
        Me.tabPerson.Controls.Add(Me.Label209)
        '
        'flwPnl
        '
        Me.flwPnl.Name = "flwPnl"
        Me.flwPnl.Location = New System.Drawing.Point(340, 280)
        Me.flwPnl.Size = New System.Drawing.Size(108, 30)
        Me.flwPnl.AutoScroll = True
        '
        'grpBezuege
        '
        Me.grpBezuege.Name = "grpBezuege"
        Me.grpBezuege.Text = "Bezuege"
        Me.grpBezuege.Location = New System.Drawing.Point(8, 118)
        Me.grpBezuege.Size = New System.Drawing.Size(858, 357)
        Me.grpBezuege.Controls.Add(Me.txtBezIrWert)
        Me.grpBezuege.Controls.Add(Me.txtRgfGehaltEingabe)
        Me.grpBezuege.Controls.Add(Me.txtHrWert)
        Me.grpBezuege.Controls.Add(Me.cmbHrWertArt)
        Me.grpBezuege.Controls.Add(Me.cmbIrWertArt)
        Me.grpBezuege.Controls.Add(Me.txtIrWert)
        Me.grpBezuege.Controls.Add(Me.txtArWert)
        Me.grpBezuege.Controls.Add(Me.cmbArWertArt)
        Me.grpBezuege.Controls.Add(Me.txtIrhWert)
        Me.grpBezuege.Controls.Add(Me.txtArhWert)
        Me.grpBezuege.Controls.Add(Me.cmbIrhWertArt)
        Me.grpBezuege.Controls.Add(Me.cmbArhWertArt)
        Me.grpBezuege.Controls.Add(Me.txtRechnerisch)
        Me.grpBezuege.Controls.Add(Me.txtDatumAbgang)
        Me.grpBezuege.Controls.Add(Me.txtEndeAmtszeit)
        Me.grpBezuege.Controls.Add(Me.lblEndeAmtszeit)
        Me.grpBezuege.Controls.Add(Me.lblDatumAbgang)
        Me.grpBezuege.Controls.Add(Me.txtDatumAnrBeg)
        Me.grpBezuege.Controls.Add(Me.lblDatumAnrBeg)
        Me.grpBezuege.Controls.Add(Me.txtDatumZusage)
        Me.grpBezuege.Controls.Add(Me.grdJubi)
        Me.grpBezuege.Controls.Add(Me.chkBeihilfePBetrag)
        Me.grpBezuege.Controls.Add(Me.chkBeihilfeVBetrag)
        Me.grpBezuege.Controls.Add(Me.txtBeteiligungsfaktor)
        Me.grpBezuege.Controls.Add(Me.txtGebDatPartner)
        Me.grpBezuege.Controls.Add(Me.txtAnrSVJahre)
        Me.grpBezuege.Controls.Add(Me.txtPersonZinsFuss)
        Me.grpBezuege.Controls.Add(Me.optRgfGehaltErrechnen)
        Me.grpBezuege.Controls.Add(Me.flwPnl)
        Me.grpBezuege.Controls.Add(Me.cmbBezStgWertArt)
        Me.grpBezuege.Controls.Add(Me.chkBezStgJN)
        Me.grpBezuege.Controls.Add(Me.txtBezStgWert)
        Me.grpBezuege.Controls.Add(Me.txtBezHrWert)
        Me.grpBezuege.Controls.Add(Me.cmbBezHrWertArt)
        Me.grpBezuege.Controls.Add(Me.chkBezHrJN)
        '
        'cmbBezStgWertArt
        '
        Me.cmbBezStgWertArt.Name = "cmbBezStgWertArt"
        Me.cmbBezStgWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbBezStgWertArt.Location = New System.Drawing.Point(454, 280)
        Me.cmbBezStgWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'chkBezStgJN
        '
        Me.chkBezStgJN.Name = "chkBezStgJN"
        Me.chkBezStgJN.Text = "Bez Stg JN"
        Me.chkBezStgJN.Location = New System.Drawing.Point(610, 280)
        Me.chkBezStgJN.Size = New System.Drawing.Size(200, 20)
        '
        'txtBezStgWert
        '
        Me.txtBezStgWert.Name = "txtBezStgWert"
        Me.txtBezStgWert.Location = New System.Drawing.Point(8, 316)
        Me.txtBezStgWert.Size = New System.Drawing.Size(120, 20)
        '
        'txtBezHrWert
        '
        Me.txtBezHrWert.Name = "txtBezHrWert"
        Me.txtBezHrWert.Location = New System.Drawing.Point(134, 316)
        Me.txtBezHrWert.Size = New System.Drawing.Size(120, 20)
        '
        'cmbBezHrWertArt
        '
        Me.cmbBezHrWertArt.Name = "cmbBezHrWertArt"
        Me.cmbBezHrWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbBezHrWertArt.Location = New System.Drawing.Point(260, 316)
        Me.cmbBezHrWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'chkBezHrJN
        '
        Me.chkBezHrJN.Name = "chkBezHrJN"
        Me.chkBezHrJN.Text = "Bez Hr JN"
        Me.chkBezHrJN.Location = New System.Drawing.Point(416, 316)
        Me.chkBezHrJN.Size = New System.Drawing.Size(200, 20)
        '
        'lblBezWertEUR
        '
        Me.lblBezWertEUR.Name = "lblBezWertEUR"
        Me.lblBezWertEUR.Text = "Bez Wert EUR"
        Me.lblBezWertEUR.Location = New System.Drawing.Point(8, 481)
        Me.lblBezWertEUR.Size = New System.Drawing.Size(150, 17)
        Me.lblBezWertEUR.AutoSize = False
        '
        'chkBezIrJN
        '
        Me.chkBezIrJN.Name = "chkBezIrJN"
        Me.chkBezIrJN.Text = "Bez Ir JN"
        Me.chkBezIrJN.Location = New System.Drawing.Point(164, 481)
        Me.chkBezIrJN.Size = New System.Drawing.Size(200, 20)
        '
        'lblBezArWertEUR
        '
        Me.lblBezArWertEUR.Name = "lblBezArWertEUR"
        Me.lblBezArWertEUR.Text = "Bez Ar Wert EUR"
        Me.lblBezArWertEUR.Location = New System.Drawing.Point(370, 481)
        Me.lblBezArWertEUR.Size = New System.Drawing.Size(150, 17)
        Me.lblBezArWertEUR.AutoSize = False
        '
        'txtBezArWert
        '
        Me.txtBezArWert.Name = "txtBezArWert"
        Me.txtBezArWert.Location = New System.Drawing.Point(526, 481)
        Me.txtBezArWert.Size = New System.Drawing.Size(120, 20)
        '
        'chkBezRenteAb
        '
        Me.chkBezRenteAb.Name = "chkBezRenteAb"
        Me.chkBezRenteAb.Text = "Bez Rente Ab"
        Me.chkBezRenteAb.Location = New System.Drawing.Point(652, 481)
        Me.chkBezRenteAb.Size = New System.Drawing.Size(200, 20)
        '
        'grpBezuegeBeamte
        '
        Me.grpBezuegeBeamte.Name = "grpBezuegeBeamte"
        Me.grpBezuegeBeamte.Text = "Bezuege Beamte"
        Me.grpBezuegeBeamte.Location = New System.Drawing.Point(8, 8)
        Me.grpBezuegeBeamte.Size = New System.Drawing.Size(874, 521)
        Me.grpBezuegeBeamte.Controls.Add(Me.cmbStgWertArt)
        Me.grpBezuegeBeamte.Controls.Add(Me.txtStgWert)
        Me.grpBezuegeBeamte.Controls.Add(Me.btnSterbeGeld)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkStgJN)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkHrJN)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkIrAbgekuerzt)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkIrJN)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkArJN)
        Me.grpBezuegeBeamte.Controls.Add(Me.txtVwWert)
        Me.grpBezuegeBeamte.Controls.Add(Me.cmbVermoegensWert)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkVwJN)
        Me.grpBezuegeBeamte.Controls.Add(Me.txtJubiStart)
        Me.grpBezuegeBeamte.Controls.Add(Me.lblJubiAb)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkAbwStg)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkAbwHBL)
        Me.grpBezuegeBeamte.Controls.Add(Me.grpBezuege)
        Me.grpBezuegeBeamte.Controls.Add(Me.lblBezWertEUR)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkBezIrJN)
        Me.grpBezuegeBeamte.Controls.Add(Me.lblBezArWertEUR)
        Me.grpBezuegeBeamte.Controls.Add(Me.txtBezArWert)
        Me.grpBezuegeBeamte.Controls.Add(Me.chkBezRenteAb)
        '
        'lblRechnerisch
        '
        Me.lblRechnerisch.Name = "lblRechnerisch"
        Me.lblRechnerisch.Text = "Rechnerisch"
        Me.lblRechnerisch.Location = New System.Drawing.Point(8, 535)
        Me.lblRechnerisch.Size = New System.Drawing.Size(150, 17)
        Me.lblRechnerisch.AutoSize = False
        '
        'lblZulage
        '
        Me.lblZulage.Name = "lblZulage"
        Me.lblZulage.Text = "Zulage"
        Me.lblZulage.Location = New System.Drawing.Point(164, 535)
        Me.lblZulage.Size = New System.Drawing.Size(150, 17)
        Me.lblZulage.AutoSize = False
        '
        'lblFamilienZuschlag
        '
        Me.lblFamilienZuschlag.Name = "lblFamilienZuschlag"
        Me.lblFamilienZuschlag.Text = "Familien Zuschlag"
        Me.lblFamilienZuschlag.Location = New System.Drawing.Point(320, 535)
        Me.lblFamilienZuschlag.Size = New System.Drawing.Size(150, 17)
        Me.lblFamilienZuschlag.AutoSize = False
        '
        'lblBesoldungsGruppe
        '
        Me.lblBesoldungsGruppe.Name = "lblBesoldungsGruppe"
        Me.lblBesoldungsGruppe.Text = "Besoldungs Gruppe"
        Me.lblBesoldungsGruppe.Location = New System.Drawing.Point(476, 535)
        Me.lblBesoldungsGruppe.Size = New System.Drawing.Size(150, 17)
        Me.lblBesoldungsGruppe.AutoSize = False
        '
        'optRgfGehaltNichtErrechnen
        '
        Me.optRgfGehaltNichtErrechnen.Name = "optRgfGehaltNichtErrechnen"
        Me.optRgfGehaltNichtErrechnen.Text = "Rgf Gehalt Nicht Errechnen"
        Me.optRgfGehaltNichtErrechnen.Location = New System.Drawing.Point(436, 1116)
        Me.optRgfGehaltNichtErrechnen.Size = New System.Drawing.Size(200, 20)
        '
        'grpVersorgungsLeistungen
        '
        Me.grpVersorgungsLeistungen.Name = "grpVersorgungsLeistungen"
        Me.grpVersorgungsLeistungen.Text = "Versorgungs Leistungen"
        Me.grpVersorgungsLeistungen.Location = New System.Drawing.Point(8, 34)
        Me.grpVersorgungsLeistungen.Size = New System.Drawing.Size(890, 628)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.grpBezuegeBeamte)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.lblRechnerisch)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.lblZulage)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.lblFamilienZuschlag)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.lblBesoldungsGruppe)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtBeihilfePBetrag)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtBeihilfeVBetrag)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtVDWUnverfallbar)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtVDWWRente)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtVDWWZinsaufwand)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtVDWDatVO)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.txtVDWDatBeginnRente)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.lblHrWertBeamte)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.lblBezArWert)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.Label136)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.cmbIrStgWertArt)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.cmbArStgWertArt)
        Me.grpVersorgungsLeistungen.Controls.Add(Me.labatzswitch)
        '
        'btnHinterbliebenenRente
        '
        Me.btnHinterbliebenenRente.Name = "btnHinterbliebenenRente"
        Me.btnHinterbliebenenRente.Text = "Hinterbliebenen Rente"
        Me.btnHinterbliebenenRente.Location = New System.Drawing.Point(8, 668)
        Me.btnHinterbliebenenRente.Size = New System.Drawing.Size(120, 25)
        '
        'btnInvalidenRente
        '
        Me.btnInvalidenRente.Name = "btnInvalidenRente"
        Me.btnInvalidenRente.Text = "Invaliden Rente"
        Me.btnInvalidenRente.Location = New System.Drawing.Point(134, 668)
        Me.btnInvalidenRente.Size = New System.Drawing.Size(120, 25)
        '
        'chkNurAktiver
        '
        Me.chkNurAktiver.Name = "chkNurAktiver"
        Me.chkNurAktiver.Text = "Nur Aktiver"
        Me.chkNurAktiver.Location = New System.Drawing.Point(642, 1116)
        Me.chkNurAktiver.Size = New System.Drawing.Size(200, 20)
        '
        'grpErgebnis
        '
        Me.grpErgebnis.Name = "grpErgebnis"
        Me.grpErgebnis.Text = "Ergebnis"
        Me.grpErgebnis.Location = New System.Drawing.Point(8, 1170)
        Me.grpErgebnis.Size = New System.Drawing.Size(840, 95)
        Me.grpErgebnis.Controls.Add(Me.lblStatus)
        Me.grpErgebnis.Controls.Add(Me.cmbJubiAllgemein)
        Me.grpErgebnis.Controls.Add(Me.txtRechengrundlagen)
        Me.grpErgebnis.Controls.Add(Me.lblRechenergebnis)
        Me.grpErgebnis.Controls.Add(Me.chkPrognoseZumStichtag)
        Me.grpErgebnis.Controls.Add(Me.lblFehlertext)
        Me.grpErgebnis.Controls.Add(Me.Label125)
        Me.grpErgebnis.Controls.Add(Me.Label114)
        Me.grpErgebnis.Controls.Add(Me.Label113)
        Me.grpErgebnis.Controls.Add(Me.Label112)
        Me.grpErgebnis.Controls.Add(Me.Label164)
        Me.grpErgebnis.Controls.Add(Me.Label163)
        '
        'lblErgebnisDatum
        '
        Me.lblErgebnisDatum.Name = "lblErgebnisDatum"
        Me.lblErgebnisDatum.Text = "Ergebnis Datum"
        Me.lblErgebnisDatum.Location = New System.Drawing.Point(8, 1271)
        Me.lblErgebnisDatum.Size = New System.Drawing.Size(150, 17)
        Me.lblErgebnisDatum.AutoSize = False
        '
        'lblFehlertext
        '
        Me.lblFehlertext.Name = "lblFehlertext"
        Me.lblFehlertext.Text = "Fehlertext"
        Me.lblFehlertext.Location = New System.Drawing.Point(8, 35)
        Me.lblFehlertext.Size = New System.Drawing.Size(150, 17)
        Me.lblFehlertext.AutoSize = False
        '
        'Label125
        '
        Me.Label125.Name = "Label125"
        Me.Label125.Text = ""
        Me.Label125.Location = New System.Drawing.Point(164, 35)
        Me.Label125.Size = New System.Drawing.Size(150, 17)
        Me.Label125.AutoSize = False
        '
        'Label114
        '
        Me.Label114.Name = "Label114"
        Me.Label114.Text = ""
        Me.Label114.Location = New System.Drawing.Point(320, 35)
        Me.Label114.Size = New System.Drawing.Size(150, 17)
        Me.Label114.AutoSize = False
        '
        'Label113
        '
        Me.Label113.Name = "Label113"
        Me.Label113.Text = ""
        Me.Label113.Location = New System.Drawing.Point(476, 35)
        Me.Label113.Size = New System.Drawing.Size(150, 17)
        Me.Label113.AutoSize = False
        '
        'Label112
        '
        Me.Label112.Name = "Label112"
        Me.Label112.Text = ""
        Me.Label112.Location = New System.Drawing.Point(632, 35)
        Me.Label112.Size = New System.Drawing.Size(150, 17)
        Me.Label112.AutoSize = False
        '
        'Label164
        '
        Me.Label164.Name = "Label164"
        Me.Label164.Text = ""
        Me.Label164.Location = New System.Drawing.Point(8, 58)
        Me.Label164.Size = New System.Drawing.Size(150, 17)
        Me.Label164.AutoSize = False
        '
        'Label163
        '
        Me.Label163.Name = "Label163"
        Me.Label163.Text = ""
        Me.Label163.Location = New System.Drawing.Point(164, 58)
        Me.Label163.Size = New System.Drawing.Size(150, 17)
        Me.Label163.AutoSize = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.HeaderText = "Data Grid View Text Box Column8"
        '
        'cJubiUrlaubstage
        '
        Me.cJubiUrlaubstage.Name = "cJubiUrlaubstage"
        Me.cJubiUrlaubstage.HeaderText = "c Jubi Urlaubstage"
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.HeaderText = "Data Grid View Text Box Column9"
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.HeaderText = "Data Grid View Text Box Column10"
        '
        'tabImpACC
        '
        Me.tabImpACC.Name = "tabImpACC"
        Me.tabImpACC.Text = "Imp ACC"
        Me.tabImpACC.AutoScroll = True
        Me.tabImpACC.Controls.Add(Me.pnlImpACCSelect)
        Me.tabImpACC.Controls.Add(Me.chkImpUni)
        Me.tabImpACC.Controls.Add(Me.chkImpRGRechengrundlagen)
        '
        'pnlImpACCSelect
        '
        Me.pnlImpACCSelect.Name = "pnlImpACCSelect"
        Me.pnlImpACCSelect.Location = New System.Drawing.Point(8, 8)
        Me.pnlImpACCSelect.Size = New System.Drawing.Size(784, 74)
        Me.pnlImpACCSelect.AutoScroll = True
        Me.pnlImpACCSelect.Controls.Add(Me.optSelect)
        Me.pnlImpACCSelect.Controls.Add(Me.optAll)
        Me.pnlImpACCSelect.Controls.Add(Me.lblImpInfoDelete)
        Me.pnlImpACCSelect.Controls.Add(Me.chkImpBestand)
        Me.pnlImpACCSelect.Controls.Add(Me.Label166)
        Me.pnlImpACCSelect.Controls.Add(Me.txtImpRGDatei)
        '
        'chkImpUni
        '
        Me.chkImpUni.Name = "chkImpUni"
        Me.chkImpUni.Text = "Imp Uni"
        Me.chkImpUni.Location = New System.Drawing.Point(8, 88)
        Me.chkImpUni.Size = New System.Drawing.Size(200, 20)
        '
        'chkImpRGRechengrundlagen
        '
        Me.chkImpRGRechengrundlagen.Name = "chkImpRGRechengrundlagen"
        Me.chkImpRGRechengrundlagen.Text = "Imp RGRechengrundlagen"
        Me.chkImpRGRechengrundlagen.Location = New System.Drawing.Point(214, 88)
        Me.chkImpRGRechengrundlagen.Size = New System.Drawing.Size(200, 20)
        '
        'optSelect
        '
        Me.optSelect.Name = "optSelect"
        Me.optSelect.Text = "Select"
        Me.optSelect.Location = New System.Drawing.Point(8, 8)
        Me.optSelect.Size = New System.Drawing.Size(200, 20)
        '
        'optAll
        '
        Me.optAll.Name = "optAll"
        Me.optAll.Text = "All"
        Me.optAll.Location = New System.Drawing.Point(214, 8)
        Me.optAll.Size = New System.Drawing.Size(200, 20)
        '
        'lblImpInfoDelete
        '
        Me.lblImpInfoDelete.Name = "lblImpInfoDelete"
        Me.lblImpInfoDelete.Text = "Imp Info Delete"
        Me.lblImpInfoDelete.Location = New System.Drawing.Point(420, 8)
        Me.lblImpInfoDelete.Size = New System.Drawing.Size(150, 17)
        Me.lblImpInfoDelete.AutoSize = False
        '
        'chkImpBestand
        '
        Me.chkImpBestand.Name = "chkImpBestand"
        Me.chkImpBestand.Text = "Imp Bestand"
        Me.chkImpBestand.Location = New System.Drawing.Point(576, 8)
        Me.chkImpBestand.Size = New System.Drawing.Size(200, 20)
        '
        'Label166
        '
        Me.Label166.Name = "Label166"
        Me.Label166.Text = ""
        Me.Label166.Location = New System.Drawing.Point(8, 34)
        Me.Label166.Size = New System.Drawing.Size(150, 17)
        Me.Label166.AutoSize = False
        '
        'txtImpRGDatei
        '
        Me.txtImpRGDatei.Name = "txtImpRGDatei"
        Me.txtImpRGDatei.Location = New System.Drawing.Point(164, 34)
        Me.txtImpRGDatei.Size = New System.Drawing.Size(120, 20)
        '
        'tabRG2
        '
        Me.tabRG2.Name = "tabRG2"
        Me.tabRG2.Text = "RG2"
        Me.tabRG2.AutoScroll = True
        '
        'Panel10
        '
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Location = New System.Drawing.Point(164, 1271)
        Me.Panel10.Size = New System.Drawing.Size(108, 30)
        Me.Panel10.AutoScroll = True
        '
        'Panel11
        '
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Location = New System.Drawing.Point(278, 1271)
        Me.Panel11.Size = New System.Drawing.Size(108, 30)
        Me.Panel11.AutoScroll = True
        '
        'Panel17
        '
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Location = New System.Drawing.Point(392, 1271)
        Me.Panel17.Size = New System.Drawing.Size(108, 30)
        Me.Panel17.AutoScroll = True
        '
        'Panel19
        '
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Location = New System.Drawing.Point(506, 1271)
        Me.Panel19.Size = New System.Drawing.Size(108, 30)
        Me.Panel19.AutoScroll = True
        '
        'cmbEinstellungenScanner
        '
        Me.cmbEinstellungenScanner.Name = "cmbEinstellungenScanner"
        Me.cmbEinstellungenScanner.Location = New System.Drawing.Point(546, 8)
        Me.cmbEinstellungenScanner.Size = New System.Drawing.Size(150, 21)
        '
        'splData
        '
        Me.splData.Name = "splData"
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Location = New System.Drawing.Point(8, 1307)
        Me.Panel1.Size = New System.Drawing.Size(900, 543)
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.Panel2)
        '
        'grpPersonenDaten
        '
        Me.grpPersonenDaten.Name = "grpPersonenDaten"
        Me.grpPersonenDaten.Text = "Personen Daten"
        Me.grpPersonenDaten.Location = New System.Drawing.Point(8, 8)
        Me.grpPersonenDaten.Size = New System.Drawing.Size(900, 979)
        Me.grpPersonenDaten.Controls.Add(Me.txtBezRenteAb)
        Me.grpPersonenDaten.Controls.Add(Me.txtGebDat)
        Me.grpPersonenDaten.Controls.Add(Me.cmbGeschlecht)
        Me.grpPersonenDaten.Controls.Add(Me.txtPersonNummer)
        Me.grpPersonenDaten.Controls.Add(Me.txtPersonName)
        Me.grpPersonenDaten.Controls.Add(Me.txtRenteBis)
        Me.grpPersonenDaten.Controls.Add(Me.txtArRenDynProz)
        Me.grpPersonenDaten.Controls.Add(Me.txtAnrSVProzent)
        Me.grpPersonenDaten.Controls.Add(Me.txtRenteAb)
        Me.grpPersonenDaten.Controls.Add(Me.txtAnzZahlungen)
        Me.grpPersonenDaten.Controls.Add(Me.txtHrWertBeamte)
        Me.grpPersonenDaten.Controls.Add(Me.cmbFinanzierungsBeginn)
        Me.grpPersonenDaten.Controls.Add(Me.lblGeschlecht)
        Me.grpPersonenDaten.Controls.Add(Me.grpDynVektoren)
        Me.grpPersonenDaten.Controls.Add(Me.txtTWFolgejahr)
        Me.grpPersonenDaten.Controls.Add(Me.txtTWUbergang)
        Me.grpPersonenDaten.Controls.Add(Me.txtUbergangsJahr)
        Me.grpPersonenDaten.Controls.Add(Me.Label177)
        Me.grpPersonenDaten.Controls.Add(Me.Label165)
        Me.grpPersonenDaten.Controls.Add(Me.Label142)
        '
        'txtPersonId
        '
        Me.txtPersonId.Name = "txtPersonId"
        Me.txtPersonId.Location = New System.Drawing.Point(134, 39)
        Me.txtPersonId.Size = New System.Drawing.Size(120, 20)
        '
        'lblGeschlecht
        '
        Me.lblGeschlecht.Name = "lblGeschlecht"
        Me.lblGeschlecht.Text = "Geschlecht"
        Me.lblGeschlecht.Location = New System.Drawing.Point(8, 62)
        Me.lblGeschlecht.Size = New System.Drawing.Size(150, 17)
        Me.lblGeschlecht.AutoSize = False
        '
        'lblPersonZusatz2
        '
        Me.lblPersonZusatz2.Name = "lblPersonZusatz2"
        Me.lblPersonZusatz2.Text = "Person Zusatz2"
        Me.lblPersonZusatz2.Location = New System.Drawing.Point(466, 114)
        Me.lblPersonZusatz2.Size = New System.Drawing.Size(150, 17)
        Me.lblPersonZusatz2.AutoSize = False
        '
        'txtPersonZusatzInfo2
        '
        Me.txtPersonZusatzInfo2.Name = "txtPersonZusatzInfo2"
        Me.txtPersonZusatzInfo2.Location = New System.Drawing.Point(8, 8)
        Me.txtPersonZusatzInfo2.Size = New System.Drawing.Size(120, 20)
        '
        'lblPersonZusatz1
        '
        Me.lblPersonZusatz1.Name = "lblPersonZusatz1"
        Me.lblPersonZusatz1.Text = "Person Zusatz1"
        Me.lblPersonZusatz1.Location = New System.Drawing.Point(622, 114)
        Me.lblPersonZusatz1.Size = New System.Drawing.Size(150, 17)
        Me.lblPersonZusatz1.AutoSize = False
        '
        'txtPersonZusatzInfo1
        '
        Me.txtPersonZusatzInfo1.Name = "txtPersonZusatzInfo1"
        Me.txtPersonZusatzInfo1.Location = New System.Drawing.Point(134, 8)
        Me.txtPersonZusatzInfo1.Size = New System.Drawing.Size(120, 20)
        '
        'lblPersonEditMeldung
        '
        Me.lblPersonEditMeldung.Name = "lblPersonEditMeldung"
        Me.lblPersonEditMeldung.Text = "Person Edit Meldung"
        Me.lblPersonEditMeldung.Location = New System.Drawing.Point(260, 8)
        Me.lblPersonEditMeldung.Size = New System.Drawing.Size(150, 17)
        Me.lblPersonEditMeldung.AutoSize = False
        '
        'lblAendDatum
        '
        Me.lblAendDatum.Name = "lblAendDatum"
        Me.lblAendDatum.Text = "Aend Datum"
        Me.lblAendDatum.Location = New System.Drawing.Point(416, 8)
        Me.lblAendDatum.Size = New System.Drawing.Size(150, 17)
        Me.lblAendDatum.AutoSize = False
        '
        'grpDynVektoren
        '
        Me.grpDynVektoren.Name = "grpDynVektoren"
        Me.grpDynVektoren.Text = "Dyn Vektoren"
        Me.grpDynVektoren.Location = New System.Drawing.Point(8, 85)
        Me.grpDynVektoren.Size = New System.Drawing.Size(900, 848)
        Me.grpDynVektoren.Controls.Add(Me.txtDatumErstZugang)
        Me.grpDynVektoren.Controls.Add(Me.grpVersorgungsLeistungen)
        Me.grpDynVektoren.Controls.Add(Me.btnHinterbliebenenRente)
        Me.grpDynVektoren.Controls.Add(Me.btnInvalidenRente)
        Me.grpDynVektoren.Controls.Add(Me.grdVektoren)
        '
        'grdVektoren
        '
        Me.grdVektoren.Name = "grdVektoren"
        Me.grdVektoren.Location = New System.Drawing.Point(260, 668)
        Me.grdVektoren.Size = New System.Drawing.Size(560, 160)
        Me.grdVektoren.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.cJubiUrlaubstage, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.cJubiJahr, Me.cUrlaubstage, Me.cJubiBetrag, Me.cJubiZins})
        '
        'Label203
        '
        Me.Label203.Name = "Label203"
        Me.Label203.Text = ""
        Me.Label203.Location = New System.Drawing.Point(8, 1856)
        Me.Label203.Size = New System.Drawing.Size(150, 17)
        Me.Label203.AutoSize = False
        '
        'Label73
        '
        Me.Label73.Name = "Label73"
        Me.Label73.Text = ""
        Me.Label73.Location = New System.Drawing.Point(164, 1856)
        Me.Label73.Size = New System.Drawing.Size(150, 17)
        Me.Label73.AutoSize = False
        '
        'tbcErweiterungen
        '
        Me.tbcErweiterungen.Name = "tbcErweiterungen"
        Me.tbcErweiterungen.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbcErweiterungen.Height = 320
        Me.tbcErweiterungen.Controls.Add(Me.tabJubi)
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
        Me.tbcErweiterungen.Controls.Add(Me.tabDebug)
        Me.tbcErweiterungen.Controls.Add(Me.tabLiquiditaet)
        '
        'tabTeilwerte
        '
        Me.tabTeilwerte.Name = "tabTeilwerte"
        Me.tabTeilwerte.Text = "Teilwerte"
        Me.tabTeilwerte.AutoScroll = True
        '
        'tabHinweis
        '
        Me.tabHinweis.Name = "tabHinweis"
        Me.tabHinweis.Text = "Hinweis"
        Me.tabHinweis.AutoScroll = True
        Me.tabHinweis.Controls.Add(Me.chklbIEVersorgungsart)
        Me.tabHinweis.Controls.Add(Me.chklbIEGruppen)
        Me.tabHinweis.Controls.Add(Me.Label183)
        Me.tabHinweis.Controls.Add(Me.chkLBFilterVersorgungsart)
        Me.tabHinweis.Controls.Add(Me.chkSuchenGanzerBestand)
        Me.tabHinweis.Controls.Add(Me.chkLBFilterPersonengruppe)
        Me.tabHinweis.Controls.Add(Me.cmbSuchenStatus)
        Me.tabHinweis.Controls.Add(Me.txtSuchenPerson)
        Me.tabHinweis.Controls.Add(Me.lblDebug)
        '
        'tabTeilzeit
        '
        Me.tabTeilzeit.Name = "tabTeilzeit"
        Me.tabTeilzeit.Text = "Teilzeit"
        Me.tabTeilzeit.AutoScroll = True
        Me.tabTeilzeit.Controls.Add(Me.grdKuerzungsFaktor)
        Me.tabTeilzeit.Controls.Add(Me.txtKuerzfaktor)
        Me.tabTeilzeit.Controls.Add(Me.optKuerzNichtErrechnen)
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Data Grid View Text Box Column3"
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Data Grid View Text Box Column4"
        '
        'tabJubilaeum
        '
        Me.tabJubilaeum.Name = "tabJubilaeum"
        Me.tabJubilaeum.Text = "Jubilaeum"
        Me.tabJubilaeum.AutoScroll = True
        '
        'cJubiJahr
        '
        Me.cJubiJahr.Name = "cJubiJahr"
        Me.cJubiJahr.HeaderText = "c Jubi Jahr"
        '
        'cUrlaubstage
        '
        Me.cUrlaubstage.Name = "cUrlaubstage"
        Me.cUrlaubstage.HeaderText = "c Urlaubstage"
        '
        'cJubiBetrag
        '
        Me.cJubiBetrag.Name = "cJubiBetrag"
        Me.cJubiBetrag.HeaderText = "c Jubi Betrag"
        '
        'cJubiZins
        '
        Me.cJubiZins.Name = "cJubiZins"
        Me.cJubiZins.HeaderText = "c Jubi Zins"
        '
        'tabBeihilfePerson
        '
        Me.tabBeihilfePerson.Name = "tabBeihilfePerson"
        Me.tabBeihilfePerson.Text = "Beihilfe Person"
        Me.tabBeihilfePerson.AutoScroll = True
        Me.tabBeihilfePerson.Controls.Add(Me.pnlRgBilmog)
        Me.tabBeihilfePerson.Controls.Add(Me.pnlRGBerVariante)
        Me.tabBeihilfePerson.Controls.Add(Me.grpVersorgungsart)
        Me.tabBeihilfePerson.Controls.Add(Me.cmdBVSqlServerCancel)
        Me.tabBeihilfePerson.Controls.Add(Me.cmdBVSqlServerOK)
        Me.tabBeihilfePerson.Controls.Add(Me.pnlBVAccess)
        Me.tabBeihilfePerson.Controls.Add(Me.pnlBSS)
        Me.tabBeihilfePerson.Controls.Add(Me.pnlRgFluktuation)
        '
        'txtBeihilfePBetrag
        '
        Me.txtBeihilfePBetrag.Name = "txtBeihilfePBetrag"
        Me.txtBeihilfePBetrag.Location = New System.Drawing.Point(632, 535)
        Me.txtBeihilfePBetrag.Size = New System.Drawing.Size(120, 20)
        '
        'txtBeihilfeVBetrag
        '
        Me.txtBeihilfeVBetrag.Name = "txtBeihilfeVBetrag"
        Me.txtBeihilfeVBetrag.Location = New System.Drawing.Point(758, 535)
        Me.txtBeihilfeVBetrag.Size = New System.Drawing.Size(120, 20)
        '
        'tabATZ
        '
        Me.tabATZ.Name = "tabATZ"
        Me.tabATZ.Text = "ATZ"
        Me.tabATZ.AutoScroll = True
        Me.tabATZ.Controls.Add(Me.pnlATZDatum)
        Me.tabATZ.Controls.Add(Me.pnlATZBetrag)
        Me.tabATZ.Controls.Add(Me.pnlAtz)
        '
        'pnlAtz
        '
        Me.pnlAtz.Name = "pnlAtz"
        Me.pnlAtz.Location = New System.Drawing.Point(8, 194)
        Me.pnlAtz.Size = New System.Drawing.Size(108, 30)
        Me.pnlAtz.AutoScroll = True
        '
        'cmbATZArt
        '
        Me.cmbATZArt.Name = "cmbATZArt"
        Me.cmbATZArt.Location = New System.Drawing.Point(638, 34)
        Me.cmbATZArt.Size = New System.Drawing.Size(150, 21)
        '
        'Label149
        '
        Me.Label149.Name = "Label149"
        Me.Label149.Text = ""
        Me.Label149.Location = New System.Drawing.Point(8, 61)
        Me.Label149.Size = New System.Drawing.Size(150, 17)
        Me.Label149.AutoSize = False
        '
        'Label182
        '
        Me.Label182.Name = "Label182"
        Me.Label182.Text = ""
        Me.Label182.Location = New System.Drawing.Point(164, 61)
        Me.Label182.Size = New System.Drawing.Size(150, 17)
        Me.Label182.AutoSize = False
        '
        'lblBeginnFrei
        '
        Me.lblBeginnFrei.Name = "lblBeginnFrei"
        Me.lblBeginnFrei.Text = "Beginn Frei"
        Me.lblBeginnFrei.Location = New System.Drawing.Point(320, 61)
        Me.lblBeginnFrei.Size = New System.Drawing.Size(150, 17)
        Me.lblBeginnFrei.AutoSize = False
        '
        'Label185
        '
        Me.Label185.Name = "Label185"
        Me.Label185.Text = ""
        Me.Label185.Location = New System.Drawing.Point(476, 61)
        Me.Label185.Size = New System.Drawing.Size(150, 17)
        Me.Label185.AutoSize = False
        '
        'Label192
        '
        Me.Label192.Name = "Label192"
        Me.Label192.Text = ""
        Me.Label192.Location = New System.Drawing.Point(632, 61)
        Me.Label192.Size = New System.Drawing.Size(150, 17)
        Me.Label192.AutoSize = False
        '
        'Label193
        '
        Me.Label193.Name = "Label193"
        Me.Label193.Text = ""
        Me.Label193.Location = New System.Drawing.Point(8, 84)
        Me.Label193.Size = New System.Drawing.Size(150, 17)
        Me.Label193.AutoSize = False
        '
        'Label194
        '
        Me.Label194.Name = "Label194"
        Me.Label194.Text = ""
        Me.Label194.Location = New System.Drawing.Point(164, 84)
        Me.Label194.Size = New System.Drawing.Size(150, 17)
        Me.Label194.AutoSize = False
        '
        'Label195
        '
        Me.Label195.Name = "Label195"
        Me.Label195.Text = ""
        Me.Label195.Location = New System.Drawing.Point(320, 84)
        Me.Label195.Size = New System.Drawing.Size(150, 17)
        Me.Label195.AutoSize = False
        '
        'Label200
        '
        Me.Label200.Name = "Label200"
        Me.Label200.Text = ""
        Me.Label200.Location = New System.Drawing.Point(476, 84)
        Me.Label200.Size = New System.Drawing.Size(150, 17)
        Me.Label200.AutoSize = False
        '
        'Label202
        '
        Me.Label202.Name = "Label202"
        Me.Label202.Text = ""
        Me.Label202.Location = New System.Drawing.Point(632, 84)
        Me.Label202.Size = New System.Drawing.Size(150, 17)
        Me.Label202.AutoSize = False
        '
        'tabVerteilung
        '
        Me.tabVerteilung.Name = "tabVerteilung"
        Me.tabVerteilung.Text = "Verteilung"
        Me.tabVerteilung.AutoScroll = True
        Me.tabVerteilung.Controls.Add(Me.txtPersonZusatzInfo2)
        Me.tabVerteilung.Controls.Add(Me.txtPersonZusatzInfo1)
        Me.tabVerteilung.Controls.Add(Me.lblPersonEditMeldung)
        Me.tabVerteilung.Controls.Add(Me.lblAendDatum)
        Me.tabVerteilung.Controls.Add(Me.txtVDWNach2)
        Me.tabVerteilung.Controls.Add(Me.txtVDWNach3)
        Me.tabVerteilung.Controls.Add(Me.txtVDWNach1)
        Me.tabVerteilung.Controls.Add(Me.Label173)
        Me.tabVerteilung.Controls.Add(Me.Label176)
        Me.tabVerteilung.Controls.Add(Me.Label175)
        Me.tabVerteilung.Controls.Add(Me.Label174)
        Me.tabVerteilung.Controls.Add(Me.Label172)
        Me.tabVerteilung.Controls.Add(Me.Label171)
        Me.tabVerteilung.Controls.Add(Me.Label170)
        Me.tabVerteilung.Controls.Add(Me.Label118)
        Me.tabVerteilung.Controls.Add(Me.txtZinsHerkunft)
        Me.tabVerteilung.Controls.Add(Me.lblBeteiligungsfaktor)
        Me.tabVerteilung.Controls.Add(Me.txtArStg)
        Me.tabVerteilung.Controls.Add(Me.txtIrStg)
        Me.tabVerteilung.Controls.Add(Me.grdSystemJubi)
        Me.tabVerteilung.Controls.Add(Me.cmdVekIrSg)
        Me.tabVerteilung.Controls.Add(Me.cmdVekArSg)
        '
        'Label179
        '
        Me.Label179.Name = "Label179"
        Me.Label179.Text = ""
        Me.Label179.Location = New System.Drawing.Point(8, 107)
        Me.Label179.Size = New System.Drawing.Size(150, 17)
        Me.Label179.AutoSize = False
        '
        'Label178
        '
        Me.Label178.Name = "Label178"
        Me.Label178.Text = ""
        Me.Label178.Location = New System.Drawing.Point(164, 107)
        Me.Label178.Size = New System.Drawing.Size(150, 17)
        Me.Label178.AutoSize = False
        '
        'txtTWFolgejahr
        '
        Me.txtTWFolgejahr.Name = "txtTWFolgejahr"
        Me.txtTWFolgejahr.Location = New System.Drawing.Point(8, 939)
        Me.txtTWFolgejahr.Size = New System.Drawing.Size(120, 20)
        '
        'txtTWUbergang
        '
        Me.txtTWUbergang.Name = "txtTWUbergang"
        Me.txtTWUbergang.Location = New System.Drawing.Point(134, 939)
        Me.txtTWUbergang.Size = New System.Drawing.Size(120, 20)
        '
        'txtUbergangsJahr
        '
        Me.txtUbergangsJahr.Name = "txtUbergangsJahr"
        Me.txtUbergangsJahr.Location = New System.Drawing.Point(260, 939)
        Me.txtUbergangsJahr.Size = New System.Drawing.Size(120, 20)
        '
        'Label177
        '
        Me.Label177.Name = "Label177"
        Me.Label177.Text = ""
        Me.Label177.Location = New System.Drawing.Point(386, 939)
        Me.Label177.Size = New System.Drawing.Size(150, 17)
        Me.Label177.AutoSize = False
        '
        'Label165
        '
        Me.Label165.Name = "Label165"
        Me.Label165.Text = ""
        Me.Label165.Location = New System.Drawing.Point(542, 939)
        Me.Label165.Size = New System.Drawing.Size(150, 17)
        Me.Label165.AutoSize = False
        '
        'Label142
        '
        Me.Label142.Name = "Label142"
        Me.Label142.Text = ""
        Me.Label142.Location = New System.Drawing.Point(698, 939)
        Me.Label142.Size = New System.Drawing.Size(150, 17)
        Me.Label142.AutoSize = False
        '
        'tabVDW
        '
        Me.tabVDW.Name = "tabVDW"
        Me.tabVDW.Text = "VDW"
        Me.tabVDW.AutoScroll = True
        '
        'txtVDWUnverfallbar
        '
        Me.txtVDWUnverfallbar.Name = "txtVDWUnverfallbar"
        Me.txtVDWUnverfallbar.Location = New System.Drawing.Point(8, 561)
        Me.txtVDWUnverfallbar.Size = New System.Drawing.Size(120, 20)
        '
        'txtVDWWRente
        '
        Me.txtVDWWRente.Name = "txtVDWWRente"
        Me.txtVDWWRente.Location = New System.Drawing.Point(134, 561)
        Me.txtVDWWRente.Size = New System.Drawing.Size(120, 20)
        '
        'txtVDWWZinsaufwand
        '
        Me.txtVDWWZinsaufwand.Name = "txtVDWWZinsaufwand"
        Me.txtVDWWZinsaufwand.Location = New System.Drawing.Point(260, 561)
        Me.txtVDWWZinsaufwand.Size = New System.Drawing.Size(120, 20)
        '
        'txtVDWNach2
        '
        Me.txtVDWNach2.Name = "txtVDWNach2"
        Me.txtVDWNach2.Location = New System.Drawing.Point(572, 8)
        Me.txtVDWNach2.Size = New System.Drawing.Size(120, 20)
        '
        'txtVDWDatVO
        '
        Me.txtVDWDatVO.Name = "txtVDWDatVO"
        Me.txtVDWDatVO.Location = New System.Drawing.Point(386, 561)
        Me.txtVDWDatVO.Size = New System.Drawing.Size(120, 20)
        '
        'txtVDWDatBeginnRente
        '
        Me.txtVDWDatBeginnRente.Name = "txtVDWDatBeginnRente"
        Me.txtVDWDatBeginnRente.Location = New System.Drawing.Point(512, 561)
        Me.txtVDWDatBeginnRente.Size = New System.Drawing.Size(120, 20)
        '
        'txtVDWNach3
        '
        Me.txtVDWNach3.Name = "txtVDWNach3"
        Me.txtVDWNach3.Location = New System.Drawing.Point(698, 8)
        Me.txtVDWNach3.Size = New System.Drawing.Size(120, 20)
        '
        'txtVDWNach1
        '
        Me.txtVDWNach1.Name = "txtVDWNach1"
        Me.txtVDWNach1.Location = New System.Drawing.Point(8, 34)
        Me.txtVDWNach1.Size = New System.Drawing.Size(120, 20)
        '
        'Label173
        '
        Me.Label173.Name = "Label173"
        Me.Label173.Text = ""
        Me.Label173.Location = New System.Drawing.Point(134, 34)
        Me.Label173.Size = New System.Drawing.Size(150, 17)
        Me.Label173.AutoSize = False
        '
        'Label176
        '
        Me.Label176.Name = "Label176"
        Me.Label176.Text = ""
        Me.Label176.Location = New System.Drawing.Point(290, 34)
        Me.Label176.Size = New System.Drawing.Size(150, 17)
        Me.Label176.AutoSize = False
        '
        'Label175
        '
        Me.Label175.Name = "Label175"
        Me.Label175.Text = ""
        Me.Label175.Location = New System.Drawing.Point(446, 34)
        Me.Label175.Size = New System.Drawing.Size(150, 17)
        Me.Label175.AutoSize = False
        '
        'Label174
        '
        Me.Label174.Name = "Label174"
        Me.Label174.Text = ""
        Me.Label174.Location = New System.Drawing.Point(602, 34)
        Me.Label174.Size = New System.Drawing.Size(150, 17)
        Me.Label174.AutoSize = False
        '
        'Label172
        '
        Me.Label172.Name = "Label172"
        Me.Label172.Text = ""
        Me.Label172.Location = New System.Drawing.Point(8, 60)
        Me.Label172.Size = New System.Drawing.Size(150, 17)
        Me.Label172.AutoSize = False
        '
        'Label171
        '
        Me.Label171.Name = "Label171"
        Me.Label171.Text = ""
        Me.Label171.Location = New System.Drawing.Point(164, 60)
        Me.Label171.Size = New System.Drawing.Size(150, 17)
        Me.Label171.AutoSize = False
        '
        'Label170
        '
        Me.Label170.Name = "Label170"
        Me.Label170.Text = ""
        Me.Label170.Location = New System.Drawing.Point(320, 60)
        Me.Label170.Size = New System.Drawing.Size(150, 17)
        Me.Label170.AutoSize = False
        '
        'Label118
        '
        Me.Label118.Name = "Label118"
        Me.Label118.Text = ""
        Me.Label118.Location = New System.Drawing.Point(476, 60)
        Me.Label118.Size = New System.Drawing.Size(150, 17)
        Me.Label118.AutoSize = False
        '
        'tabAbweichungen
        '
        Me.tabAbweichungen.Name = "tabAbweichungen"
        Me.tabAbweichungen.Text = "Abweichungen"
        Me.tabAbweichungen.AutoScroll = True
        Me.tabAbweichungen.Controls.Add(Me.lblFinanzierungsBeginn)
        Me.tabAbweichungen.Controls.Add(Me.lblPersonZins)
        Me.tabAbweichungen.Controls.Add(Me.lblGebDatPartner)
        Me.tabAbweichungen.Controls.Add(Me.lblRenteBis)
        '
        'txtZinsHerkunft
        '
        Me.txtZinsHerkunft.Name = "txtZinsHerkunft"
        Me.txtZinsHerkunft.Location = New System.Drawing.Point(632, 60)
        Me.txtZinsHerkunft.Size = New System.Drawing.Size(120, 20)
        '
        'lblBeteiligungsfaktor
        '
        Me.lblBeteiligungsfaktor.Name = "lblBeteiligungsfaktor"
        Me.lblBeteiligungsfaktor.Text = "Beteiligungsfaktor"
        Me.lblBeteiligungsfaktor.Location = New System.Drawing.Point(8, 86)
        Me.lblBeteiligungsfaktor.Size = New System.Drawing.Size(150, 17)
        Me.lblBeteiligungsfaktor.AutoSize = False
        '
        'lblFinanzierungsBeginn
        '
        Me.lblFinanzierungsBeginn.Name = "lblFinanzierungsBeginn"
        Me.lblFinanzierungsBeginn.Text = "Finanzierungs Beginn"
        Me.lblFinanzierungsBeginn.Location = New System.Drawing.Point(8, 8)
        Me.lblFinanzierungsBeginn.Size = New System.Drawing.Size(150, 17)
        Me.lblFinanzierungsBeginn.AutoSize = False
        '
        'lblPersonZins
        '
        Me.lblPersonZins.Name = "lblPersonZins"
        Me.lblPersonZins.Text = "Person Zins"
        Me.lblPersonZins.Location = New System.Drawing.Point(164, 8)
        Me.lblPersonZins.Size = New System.Drawing.Size(150, 17)
        Me.lblPersonZins.AutoSize = False
        '
        'lblGebDatPartner
        '
        Me.lblGebDatPartner.Name = "lblGebDatPartner"
        Me.lblGebDatPartner.Text = "Geb Dat Partner"
        Me.lblGebDatPartner.Location = New System.Drawing.Point(320, 8)
        Me.lblGebDatPartner.Size = New System.Drawing.Size(150, 17)
        Me.lblGebDatPartner.AutoSize = False
        '
        'lblRenteBis
        '
        Me.lblRenteBis.Name = "lblRenteBis"
        Me.lblRenteBis.Text = "Rente Bis"
        Me.lblRenteBis.Location = New System.Drawing.Point(476, 8)
        Me.lblRenteBis.Size = New System.Drawing.Size(150, 17)
        Me.lblRenteBis.AutoSize = False
        '
        'lblAnzahlZahlungen
        '
        Me.lblAnzahlZahlungen.Name = "lblAnzahlZahlungen"
        Me.lblAnzahlZahlungen.Text = "Anzahl Zahlungen"
        Me.lblAnzahlZahlungen.Location = New System.Drawing.Point(8, 8)
        Me.lblAnzahlZahlungen.Size = New System.Drawing.Size(150, 17)
        Me.lblAnzahlZahlungen.AutoSize = False
        '
        'lblArRenDynProz
        '
        Me.lblArRenDynProz.Name = "lblArRenDynProz"
        Me.lblArRenDynProz.Text = "Ar Ren Dyn Proz"
        Me.lblArRenDynProz.Location = New System.Drawing.Point(164, 8)
        Me.lblArRenDynProz.Size = New System.Drawing.Size(150, 17)
        Me.lblArRenDynProz.AutoSize = False
        '
        'lblAnrSVProzent
        '
        Me.lblAnrSVProzent.Name = "lblAnrSVProzent"
        Me.lblAnrSVProzent.Text = "Anr SVProzent"
        Me.lblAnrSVProzent.Location = New System.Drawing.Point(320, 8)
        Me.lblAnrSVProzent.Size = New System.Drawing.Size(150, 17)
        Me.lblAnrSVProzent.AutoSize = False
        '
        'lblHrWertBeamte
        '
        Me.lblHrWertBeamte.Name = "lblHrWertBeamte"
        Me.lblHrWertBeamte.Text = "Hr Wert Beamte"
        Me.lblHrWertBeamte.Location = New System.Drawing.Point(638, 561)
        Me.lblHrWertBeamte.Size = New System.Drawing.Size(150, 17)
        Me.lblHrWertBeamte.AutoSize = False
        '
        'lblAnrSVJahre
        '
        Me.lblAnrSVJahre.Name = "lblAnrSVJahre"
        Me.lblAnrSVJahre.Text = "Anr SVJahre"
        Me.lblAnrSVJahre.Location = New System.Drawing.Point(476, 8)
        Me.lblAnrSVJahre.Size = New System.Drawing.Size(150, 17)
        Me.lblAnrSVJahre.AutoSize = False
        '
        'tabVW
        '
        Me.tabVW.Name = "tabVW"
        Me.tabVW.Text = "VW"
        Me.tabVW.AutoScroll = True
        '
        'tabAbwZusagen
        '
        Me.tabAbwZusagen.Name = "tabAbwZusagen"
        Me.tabAbwZusagen.Text = "Abw Zusagen"
        Me.tabAbwZusagen.AutoScroll = True
        Me.tabAbwZusagen.Controls.Add(Me.lblAnzahlZahlungen)
        Me.tabAbwZusagen.Controls.Add(Me.lblArRenDynProz)
        Me.tabAbwZusagen.Controls.Add(Me.lblAnrSVProzent)
        Me.tabAbwZusagen.Controls.Add(Me.lblAnrSVJahre)
        Me.tabAbwZusagen.Controls.Add(Me.lblIrSg)
        Me.tabAbwZusagen.Controls.Add(Me.lblArSg)
        Me.tabAbwZusagen.Controls.Add(Me.lblIRH)
        Me.tabAbwZusagen.Controls.Add(Me.btnInvalidenHinterbliebenenRente)
        Me.tabAbwZusagen.Controls.Add(Me.lblARH)
        Me.tabAbwZusagen.Controls.Add(Me.btnAltersHinterBliebenenRente)
        Me.tabAbwZusagen.Controls.Add(Me.Label205)
        Me.tabAbwZusagen.Controls.Add(Me.txtw)
        Me.tabAbwZusagen.Controls.Add(Me.Label207)
        Me.tabAbwZusagen.Controls.Add(Me.txth)
        Me.tabAbwZusagen.Controls.Add(Me.Label206)
        '
        'lblIrSg
        '
        Me.lblIrSg.Name = "lblIrSg"
        Me.lblIrSg.Text = "Ir Sg"
        Me.lblIrSg.Location = New System.Drawing.Point(632, 8)
        Me.lblIrSg.Size = New System.Drawing.Size(150, 17)
        Me.lblIrSg.AutoSize = False
        '
        'lblArSg
        '
        Me.lblArSg.Name = "lblArSg"
        Me.lblArSg.Text = "Ar Sg"
        Me.lblArSg.Location = New System.Drawing.Point(8, 31)
        Me.lblArSg.Size = New System.Drawing.Size(150, 17)
        Me.lblArSg.AutoSize = False
        '
        'lblIRH
        '
        Me.lblIRH.Name = "lblIRH"
        Me.lblIRH.Text = "IRH"
        Me.lblIRH.Location = New System.Drawing.Point(164, 31)
        Me.lblIRH.Size = New System.Drawing.Size(150, 17)
        Me.lblIRH.AutoSize = False
        '
        'btnInvalidenHinterbliebenenRente
        '
        Me.btnInvalidenHinterbliebenenRente.Name = "btnInvalidenHinterbliebenenRente"
        Me.btnInvalidenHinterbliebenenRente.Text = "Invaliden Hinterbliebenen Rente"
        Me.btnInvalidenHinterbliebenenRente.Location = New System.Drawing.Point(320, 31)
        Me.btnInvalidenHinterbliebenenRente.Size = New System.Drawing.Size(120, 25)
        '
        'lblARH
        '
        Me.lblARH.Name = "lblARH"
        Me.lblARH.Text = "ARH"
        Me.lblARH.Location = New System.Drawing.Point(446, 31)
        Me.lblARH.Size = New System.Drawing.Size(150, 17)
        Me.lblARH.AutoSize = False
        '
        'btnAltersHinterBliebenenRente
        '
        Me.btnAltersHinterBliebenenRente.Name = "btnAltersHinterBliebenenRente"
        Me.btnAltersHinterBliebenenRente.Text = "Alters Hinter Bliebenen Rente"
        Me.btnAltersHinterBliebenenRente.Location = New System.Drawing.Point(602, 31)
        Me.btnAltersHinterBliebenenRente.Size = New System.Drawing.Size(120, 25)
        '
        'tabDebug
        '
        Me.tabDebug.Name = "tabDebug"
        Me.tabDebug.Text = "Debug"
        Me.tabDebug.AutoScroll = True
        Me.tabDebug.Controls.Add(Me.pnlDebug)
        '
        'Label205
        '
        Me.Label205.Name = "Label205"
        Me.Label205.Text = ""
        Me.Label205.Location = New System.Drawing.Point(728, 31)
        Me.Label205.Size = New System.Drawing.Size(150, 17)
        Me.Label205.AutoSize = False
        '
        'txtw
        '
        Me.txtw.Name = "txtw"
        Me.txtw.Location = New System.Drawing.Point(8, 62)
        Me.txtw.Size = New System.Drawing.Size(120, 20)
        '
        'Label207
        '
        Me.Label207.Name = "Label207"
        Me.Label207.Text = ""
        Me.Label207.Location = New System.Drawing.Point(134, 62)
        Me.Label207.Size = New System.Drawing.Size(150, 17)
        Me.Label207.AutoSize = False
        '
        'txth
        '
        Me.txth.Name = "txth"
        Me.txth.Location = New System.Drawing.Point(290, 62)
        Me.txth.Size = New System.Drawing.Size(120, 20)
        '
        'Label206
        '
        Me.Label206.Name = "Label206"
        Me.Label206.Text = ""
        Me.Label206.Location = New System.Drawing.Point(416, 62)
        Me.Label206.Size = New System.Drawing.Size(150, 17)
        Me.Label206.AutoSize = False
        '
        'Panel18
        '
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Location = New System.Drawing.Point(320, 1856)
        Me.Panel18.Size = New System.Drawing.Size(108, 30)
        Me.Panel18.AutoScroll = True
        '
        'Panel21
        '
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Location = New System.Drawing.Point(434, 1856)
        Me.Panel21.Size = New System.Drawing.Size(108, 30)
        Me.Panel21.AutoScroll = True
        '
        'Panel22
        '
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Location = New System.Drawing.Point(548, 1856)
        Me.Panel22.Size = New System.Drawing.Size(108, 30)
        Me.Panel22.AutoScroll = True
        '
        'Panel23
        '
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Location = New System.Drawing.Point(662, 1856)
        Me.Panel23.Size = New System.Drawing.Size(108, 30)
        Me.Panel23.AutoScroll = True
        '
        'Label208
        '
        Me.Label208.Name = "Label208"
        Me.Label208.Text = ""
        Me.Label208.Location = New System.Drawing.Point(8, 1892)
        Me.Label208.Size = New System.Drawing.Size(150, 17)
        Me.Label208.AutoSize = False
        '
        'lblBezArWert
        '
        Me.lblBezArWert.Name = "lblBezArWert"
        Me.lblBezArWert.Text = "Bez Ar Wert"
        Me.lblBezArWert.Location = New System.Drawing.Point(8, 587)
        Me.lblBezArWert.Size = New System.Drawing.Size(150, 17)
        Me.lblBezArWert.AutoSize = False
        '
        'Label136
        '
        Me.Label136.Name = "Label136"
        Me.Label136.Text = ""
        Me.Label136.Location = New System.Drawing.Point(164, 587)
        Me.Label136.Size = New System.Drawing.Size(150, 17)
        Me.Label136.AutoSize = False
        '
        'bwInitialize
        '
        '
        'grdEakte
        '
        Me.grdEakte.Name = "grdEakte"
        Me.grdEakte.Location = New System.Drawing.Point(8, 61)
        Me.grdEakte.Size = New System.Drawing.Size(560, 200)
        Me.grdEakte.View = System.Windows.Forms.View.Details
        Me.grdEakte.FullRowSelect = True
        Me.grdEakte.HideSelection = False
        Me.grdEakte.UseCompatibleStateImageBehavior = False
        '
        'cmbRG45Dienstjahre
        '
        Me.cmbRG45Dienstjahre.Name = "cmbRG45Dienstjahre"
        Me.cmbRG45Dienstjahre.Location = New System.Drawing.Point(8, 272)
        Me.cmbRG45Dienstjahre.Size = New System.Drawing.Size(150, 21)
        '
        'Label57
        '
        Me.Label57.Name = "Label57"
        Me.Label57.Text = ""
        Me.Label57.Location = New System.Drawing.Point(164, 272)
        Me.Label57.Size = New System.Drawing.Size(150, 17)
        Me.Label57.AutoSize = False
        '
        'tabLiquiditaet
        '
        Me.tabLiquiditaet.Name = "tabLiquiditaet"
        Me.tabLiquiditaet.Text = "Liquiditaet"
        Me.tabLiquiditaet.AutoScroll = True
        '
        'grdLiquiditaet
        '
        Me.grdLiquiditaet.Name = "grdLiquiditaet"
        Me.grdLiquiditaet.AllowUserToAddRows = False
        Me.grdLiquiditaet.Location = New System.Drawing.Point(248, 8)
        Me.grdLiquiditaet.Size = New System.Drawing.Size(560, 160)
        Me.grdLiquiditaet.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colStichtag, Me.colAlterAmSt, Me.colLiqGesamt, Me.colLiqAR, Me.colLiqIR})
        '
        'tabPageInfo
        '
        Me.tabPageInfo.Name = "tabPageInfo"
        Me.tabPageInfo.Text = "Page Info"
        Me.tabPageInfo.AutoScroll = True
        Me.tabPageInfo.Controls.Add(Me.pnlInfo)
        Me.tabPageInfo.Controls.Add(Me.btnInfoNaechsterFehler)
        Me.tabPageInfo.Controls.Add(Me.grdLiquiditaet)
        '
        'cPrognoseId
        '
        Me.cPrognoseId.Name = "cPrognoseId"
        Me.cPrognoseId.HeaderText = "c Prognose Id"
        '
        'cProgGueltig
        '
        Me.cProgGueltig.Name = "cProgGueltig"
        Me.cProgGueltig.HeaderText = "c Prog Gueltig"
        '
        'cProgAbBerStichtag
        '
        Me.cProgAbBerStichtag.Name = "cProgAbBerStichtag"
        Me.cProgAbBerStichtag.HeaderText = "c Prog Ab Ber Stichtag"
        '
        'cProgProzent
        '
        Me.cProgProzent.Name = "cProgProzent"
        Me.cProgProzent.HeaderText = "c Prog Prozent"
        '
        'cProgArt
        '
        Me.cProgArt.Name = "cProgArt"
        Me.cProgArt.HeaderText = "c Prog Art"
        '
        'cProgAktive
        '
        Me.cProgAktive.Name = "cProgAktive"
        Me.cProgAktive.HeaderText = "c Prog Aktive"
        '
        'cProgLe
        '
        Me.cProgLe.Name = "cProgLe"
        Me.cProgLe.HeaderText = "c Prog Le"
        '
        'cProgBeihilfe
        '
        Me.cProgBeihilfe.Name = "cProgBeihilfe"
        Me.cProgBeihilfe.HeaderText = "c Prog Beihilfe"
        '
        'cProgVersorgungsart
        '
        Me.cProgVersorgungsart.Name = "cProgVersorgungsart"
        Me.cProgVersorgungsart.HeaderText = "c Prog Versorgungsart"
        '
        'pnlAuto
        '
        Me.pnlAuto.Name = "pnlAuto"
        Me.pnlAuto.Location = New System.Drawing.Point(8, 1915)
        Me.pnlAuto.Size = New System.Drawing.Size(860, 49)
        Me.pnlAuto.AutoScroll = True
        Me.pnlAuto.Controls.Add(Me.chkEinstellungenUpdatesOnStart)
        Me.pnlAuto.Controls.Add(Me.chkEinstellungenShowScannerDialog)
        Me.pnlAuto.Controls.Add(Me.txtEinstellungenDefSqlServer)
        Me.pnlAuto.Controls.Add(Me.cmbEinstellungenScanner)
        Me.pnlAuto.Controls.Add(Me.cmbMode)
        '
        'Label209
        '
        Me.Label209.Name = "Label209"
        Me.Label209.Text = ""
        Me.Label209.Location = New System.Drawing.Point(8, 1970)
        Me.Label209.Size = New System.Drawing.Size(150, 17)
        Me.Label209.AutoSize = False
        '
        'cmbMode
        '
        Me.cmbMode.Name = "cmbMode"
        Me.cmbMode.Location = New System.Drawing.Point(702, 8)
        Me.cmbMode.Size = New System.Drawing.Size(150, 21)
        '
        'lblApi
        '
        Me.lblApi.Name = "lblApi"
        Me.lblApi.Text = "Api"
        '
        'apiStates
        '
        '
        'lblPlzOrt
        '
        Me.lblPlzOrt.Name = "lblPlzOrt"
        Me.lblPlzOrt.Text = "Plz Ort"
        Me.lblPlzOrt.Location = New System.Drawing.Point(574, 61)
        Me.lblPlzOrt.Size = New System.Drawing.Size(150, 17)
        Me.lblPlzOrt.AutoSize = False
        '
        'lblStrasse
        '
        Me.lblStrasse.Name = "lblStrasse"
        Me.lblStrasse.Text = "Strasse"
        Me.lblStrasse.Location = New System.Drawing.Point(730, 61)
        Me.lblStrasse.Size = New System.Drawing.Size(150, 17)
        Me.lblStrasse.AutoSize = False
        '
        'colStichtag
        '
        Me.colStichtag.Name = "colStichtag"
        Me.colStichtag.HeaderText = "col Stichtag"
        '
        'colAlterAmSt
        '
        Me.colAlterAmSt.Name = "colAlterAmSt"
        Me.colAlterAmSt.HeaderText = "col Alter Am St"
        '
        'colLiqGesamt
        '
        Me.colLiqGesamt.Name = "colLiqGesamt"
        Me.colLiqGesamt.HeaderText = "col Liq Gesamt"
        '
        'colLiqAR
        '
        Me.colLiqAR.Name = "colLiqAR"
        Me.colLiqAR.HeaderText = "col Liq AR"
        '
        'colLiqIR
        '
        Me.colLiqIR.Name = "colLiqIR"
        Me.colLiqIR.HeaderText = "col Liq IR"
        '
        'colLiqHR
        '
        Me.colLiqHR.Name = "colLiqHR"
        Me.colLiqHR.HeaderText = "col Liq HR"
        '
        'colLiqJub
        '
        Me.colLiqJub.Name = "colLiqJub"
        Me.colLiqJub.HeaderText = "col Liq Jub"
        '
        'colLiqATZ
        '
        Me.colLiqATZ.Name = "colLiqATZ"
        Me.colLiqATZ.HeaderText = "col Liq ATZ"
        '
        'chkAnoZusatz
        '
        Me.chkAnoZusatz.Name = "chkAnoZusatz"
        Me.chkAnoZusatz.Text = "Ano Zusatz"
        Me.chkAnoZusatz.Location = New System.Drawing.Point(8, 145)
        Me.chkAnoZusatz.Size = New System.Drawing.Size(200, 20)
        '
        'chkAnoName
        '
        Me.chkAnoName.Name = "chkAnoName"
        Me.chkAnoName.Text = "Ano Name"
        Me.chkAnoName.Location = New System.Drawing.Point(214, 145)
        Me.chkAnoName.Size = New System.Drawing.Size(200, 20)
        '
        'chkAnoPersNr
        '
        Me.chkAnoPersNr.Name = "chkAnoPersNr"
        Me.chkAnoPersNr.Text = "Ano Pers Nr"
        Me.chkAnoPersNr.Location = New System.Drawing.Point(420, 145)
        Me.chkAnoPersNr.Size = New System.Drawing.Size(200, 20)
        '
        'Button3
        '
        Me.Button3.Name = "Button3"
        Me.Button3.Text = ""
        Me.Button3.Location = New System.Drawing.Point(626, 145)
        Me.Button3.Size = New System.Drawing.Size(120, 25)
        '
        'Button4
        '
        Me.Button4.Name = "Button4"
        Me.Button4.Text = ""
        Me.Button4.Location = New System.Drawing.Point(752, 145)
        Me.Button4.Size = New System.Drawing.Size(120, 25)
        '
        'TextBox2
        '
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Location = New System.Drawing.Point(8, 176)
        Me.TextBox2.Size = New System.Drawing.Size(120, 20)
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Text = ""
        Me.Label1.Location = New System.Drawing.Point(134, 176)
        Me.Label1.Size = New System.Drawing.Size(150, 17)
        Me.Label1.AutoSize = False
        '
        'TextBox3
        '
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Location = New System.Drawing.Point(290, 176)
        Me.TextBox3.Size = New System.Drawing.Size(120, 20)
        '
        'TextBox4
        '
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Location = New System.Drawing.Point(416, 176)
        Me.TextBox4.Size = New System.Drawing.Size(120, 20)
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Text = ""
        Me.Label2.Location = New System.Drawing.Point(542, 176)
        Me.Label2.Size = New System.Drawing.Size(150, 17)
        Me.Label2.AutoSize = False
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Text = ""
        Me.Label3.Location = New System.Drawing.Point(698, 176)
        Me.Label3.Size = New System.Drawing.Size(150, 17)
        Me.Label3.AutoSize = False
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Text = ""
        Me.Label4.Location = New System.Drawing.Point(8, 202)
        Me.Label4.Size = New System.Drawing.Size(150, 17)
        Me.Label4.AutoSize = False
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.Text = ""
        Me.Label5.Location = New System.Drawing.Point(164, 202)
        Me.Label5.Size = New System.Drawing.Size(150, 17)
        Me.Label5.AutoSize = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusStripInfo, Me.StatusStripDatenbank, Me.txtListenDaten, Me.lblApi, Me.StatusStripLockedIcon, Me.StatusStripUnlockedIcon, Me.ToolStripProgressBar1})
        '
        'DataGridView1
        '
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Location = New System.Drawing.Point(320, 202)
        Me.DataGridView1.Size = New System.Drawing.Size(560, 160)
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colLiqHR, Me.colLiqJub, Me.colLiqATZ, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn5, Me.DataGridViewCheckBoxColumn1, Me.DataGridViewCheckBoxColumn2, Me.DataGridViewCheckBoxColumn3})
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Data Grid View Text Box Column1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Data Grid View Text Box Column2"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.HeaderText = "Data Grid View Text Box Column5"
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Data Grid View Check Box Column1"
        '
        'DataGridViewCheckBoxColumn2
        '
        Me.DataGridViewCheckBoxColumn2.Name = "DataGridViewCheckBoxColumn2"
        Me.DataGridViewCheckBoxColumn2.HeaderText = "Data Grid View Check Box Column2"
        '
        'DataGridViewCheckBoxColumn3
        '
        Me.DataGridViewCheckBoxColumn3.Name = "DataGridViewCheckBoxColumn3"
        Me.DataGridViewCheckBoxColumn3.HeaderText = "Data Grid View Check Box Column3"
        '
        'Label35
        '
        Me.Label35.Name = "Label35"
        Me.Label35.Text = ""
        Me.Label35.Location = New System.Drawing.Point(8, 368)
        Me.Label35.Size = New System.Drawing.Size(150, 17)
        Me.Label35.AutoSize = False
        '
        'Label36
        '
        Me.Label36.Name = "Label36"
        Me.Label36.Text = ""
        Me.Label36.Location = New System.Drawing.Point(164, 368)
        Me.Label36.Size = New System.Drawing.Size(150, 17)
        Me.Label36.AutoSize = False
        '
        'Button6
        '
        Me.Button6.Name = "Button6"
        Me.Button6.Text = ""
        Me.Button6.Location = New System.Drawing.Point(320, 368)
        Me.Button6.Size = New System.Drawing.Size(120, 25)
        '
        'Button7
        '
        Me.Button7.Name = "Button7"
        Me.Button7.Text = ""
        Me.Button7.Location = New System.Drawing.Point(446, 368)
        Me.Button7.Size = New System.Drawing.Size(120, 25)
        '
        'StatusStripLockedIcon
        '
        Me.StatusStripLockedIcon.Name = "StatusStripLockedIcon"
        Me.StatusStripLockedIcon.Text = "Status Strip Locked Icon"
        '
        'StatusStripUnlockedIcon
        '
        Me.StatusStripUnlockedIcon.Name = "StatusStripUnlockedIcon"
        Me.StatusStripUnlockedIcon.Text = "Status Strip Unlocked Icon"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        '
        'txtArStg
        '
        Me.txtArStg.Name = "txtArStg"
        Me.txtArStg.Location = New System.Drawing.Point(164, 86)
        Me.txtArStg.Size = New System.Drawing.Size(120, 20)
        '
        'txtIrStg
        '
        Me.txtIrStg.Name = "txtIrStg"
        Me.txtIrStg.Location = New System.Drawing.Point(290, 86)
        Me.txtIrStg.Size = New System.Drawing.Size(120, 20)
        '
        'grdSystemJubi
        '
        Me.grdSystemJubi.Name = "grdSystemJubi"
        Me.grdSystemJubi.Location = New System.Drawing.Point(8, 112)
        Me.grdSystemJubi.Size = New System.Drawing.Size(560, 160)
        '
        'cmdVekIrSg
        '
        Me.cmdVekIrSg.Name = "cmdVekIrSg"
        Me.cmdVekIrSg.Text = "Vek Ir Sg"
        Me.cmdVekIrSg.Location = New System.Drawing.Point(574, 112)
        Me.cmdVekIrSg.Size = New System.Drawing.Size(120, 25)
        '
        'cmdVekArSg
        '
        Me.cmdVekArSg.Name = "cmdVekArSg"
        Me.cmdVekArSg.Text = "Vek Ar Sg"
        Me.cmdVekArSg.Location = New System.Drawing.Point(700, 112)
        Me.cmdVekArSg.Size = New System.Drawing.Size(120, 25)
        '
        'cmbIrStgWertArt
        '
        Me.cmbIrStgWertArt.Name = "cmbIrStgWertArt"
        Me.cmbIrStgWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbIrStgWertArt.Location = New System.Drawing.Point(320, 587)
        Me.cmbIrStgWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'cmbArStgWertArt
        '
        Me.cmbArStgWertArt.Name = "cmbArStgWertArt"
        Me.cmbArStgWertArt.Items.AddRange(New Object() {"EUR", "%"})
        Me.cmbArStgWertArt.Location = New System.Drawing.Point(476, 587)
        Me.cmbArStgWertArt.Size = New System.Drawing.Size(150, 21)
        '
        'labatzswitch
        '
        Me.labatzswitch.Name = "labatzswitch"
        Me.labatzswitch.Text = "labatzswitch"
        Me.labatzswitch.Location = New System.Drawing.Point(632, 587)
        Me.labatzswitch.Size = New System.Drawing.Size(150, 17)
        Me.labatzswitch.AutoSize = False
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
        Me.mnuSQLServer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSQLServerLogin, Me.mnuSQLBestandOpen, Me.mnuSQLServerDBAnlegen, Me.mnuSQLDatenAusACC, Me.mnuSQLServerChangePWD, Me.mnuSQLKillDB})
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
        Me.mnuHilfe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInfo, Me.mnuHilfeSupport, Me.ToolStripSeparator45, Me.tlUpdate, Me.mnuAktOhneInt, Me.mnuUpdateRuntime})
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
        Me.ContextMenuGrdErgebnis.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuGrdErgebnisKopieren, Me.ctxErgebnisClose, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem1, Me.ToolStripMenuItem15, Me.ATZErfüllungsrückstandToolStripMenuItem, Me.ATZAufstockungToolStripMenuItem, Me.ATZEinmalaufwandToolStripMenuItem, Me.ToolStripMenuItem2, Me.FaktorPrognosetabelleToolStripMenuItem, Me.RechenzinsToolStripMenuItem, Me.Rechenzins7JToolStripMenuItem, Me.ToolStripMenuItem16, Me.ToolStripMenuItem17})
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
        'FrmBestand
        '
        Me.ClientSize = New System.Drawing.Size(1200, 800)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmBestand"
        Me.Text = "HPR Pensionsrückstellung"
        CType(Me.grdSystemJubi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuEakte.ResumeLayout(False)
        Me.toolBarImpExp.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.ContextMenuDrucken.ResumeLayout(False)
        Me.pnlAuto.ResumeLayout(False)
        Me.tabPageInfo.ResumeLayout(False)
        CType(Me.grdLiquiditaet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabLiquiditaet.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.Panel22.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.Panel18.ResumeLayout(False)
        Me.tabDebug.ResumeLayout(False)
        Me.tabAbwZusagen.ResumeLayout(False)
        Me.tabVW.ResumeLayout(False)
        Me.tabAbweichungen.ResumeLayout(False)
        Me.tabVDW.ResumeLayout(False)
        Me.tabVerteilung.ResumeLayout(False)
        Me.pnlAtz.ResumeLayout(False)
        Me.tabATZ.ResumeLayout(False)
        Me.tabBeihilfePerson.ResumeLayout(False)
        Me.tabJubilaeum.ResumeLayout(False)
        Me.tabTeilzeit.ResumeLayout(False)
        Me.tabHinweis.ResumeLayout(False)
        Me.tabTeilwerte.ResumeLayout(False)
        Me.tbcErweiterungen.ResumeLayout(False)
        CType(Me.grdVektoren, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDynVektoren.ResumeLayout(False)
        Me.grpPersonenDaten.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel19.ResumeLayout(False)
        Me.Panel17.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.tabRG2.ResumeLayout(False)
        Me.pnlImpACCSelect.ResumeLayout(False)
        Me.tabImpACC.ResumeLayout(False)
        Me.grpErgebnis.ResumeLayout(False)
        Me.grpVersorgungsLeistungen.ResumeLayout(False)
        Me.grpBezuegeBeamte.ResumeLayout(False)
        Me.grpBezuege.ResumeLayout(False)
        Me.flwPnl.ResumeLayout(False)
        Me.tabPerson.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.pnlOptionen.ResumeLayout(False)
        Me.pnlKennwortVerwaltung.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.pnlDatenBankFehler.ResumeLayout(False)
        Me.pnlKennwortEingabe.ResumeLayout(False)
        Me.pnlLicence.ResumeLayout(False)
        Me.tabControl1.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        Me.ctxPrognose.ResumeLayout(False)
        Me.ctxmJubi.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.ContextMenuStripPersonen.ResumeLayout(False)
        Me.ContextMenuStripMandanten.ResumeLayout(False)
        Me.pnlEinstellungenMSSQL.ResumeLayout(False)
        Me.pnlRgFluktuation.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.pnlMandantInfo.ResumeLayout(False)
        Me.pnlRT.ResumeLayout(False)
        Me.tabRTMod.ResumeLayout(False)
        CType(Me.dgrPrognose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPrognose.ResumeLayout(False)
        Me.tabPrognose.ResumeLayout(False)
        CType(Me.grdBht, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBeihilfeGetrennt.ResumeLayout(False)
        CType(Me.grdBeihAlternativVers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdBeihAlternativAng, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel13.ResumeLayout(False)
        Me.pnlRgBhT.ResumeLayout(False)
        Me.tabBeihilfe.ResumeLayout(False)
        CType(Me.grdReports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReports.ResumeLayout(False)
        Me.TabPageReports.ResumeLayout(False)
        Me.pnlSuchenMandant.ResumeLayout(False)
        Me.pnlSuchenPerson.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.TabPageSuchen.ResumeLayout(False)
        Me.pnlKonvert.ResumeLayout(False)
        Me.tabPageKonvert.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlBSSFeuerwehr.ResumeLayout(False)
        Me.pnlBSSSontiges.ResumeLayout(False)
        Me.pnlBSSErgebnis.ResumeLayout(False)
        Me.pnlBssKopf.ResumeLayout(False)
        Me.pnlBSSAltersgeld.ResumeLayout(False)
        Me.pnlBSS.ResumeLayout(False)
        Me.TabPageBeamtenSchnittstelle.ResumeLayout(False)
        Me.pnlImpExpKopf.ResumeLayout(False)
        CType(Me.grdJubi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDebug.ResumeLayout(False)
        CType(Me.grdIEFelder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImpExp.ResumeLayout(False)
        Me.TabPageImpExp.ResumeLayout(False)
        Me.pnlEakte.ResumeLayout(False)
        Me.TabPageEAkte.ResumeLayout(False)
        CType(Me.grdEAkteParam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEAkteParam.ResumeLayout(False)
        Me.TabPageEAP.ResumeLayout(False)
        CType(Me.grdBVAccess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBVAccess.ResumeLayout(False)
        CType(Me.grdBVSqlServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBVSqlServer.ResumeLayout(False)
        Me.TabBenutzerVerwaltung.ResumeLayout(False)
        Me.pnlBAZ.ResumeLayout(False)
        Me.grpVersorgungsart.ResumeLayout(False)
        Me.grpDienstverhältnis.ResumeLayout(False)
        CType(Me.grdKuerzungsFaktor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdErgebnis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEinstellungenEakte.ResumeLayout(False)
        Me.pnlRG.ResumeLayout(False)
        Me.tabRechenGrundLage.ResumeLayout(False)
        Me.pnlOptionenAnsicht.ResumeLayout(False)
        Me.pnlOptionenFarben.ResumeLayout(False)
        Me.pnlOptionenDrucken.ResumeLayout(False)
        Me.pnlOptionenBeschrZusatzinfo.ResumeLayout(False)
        Me.pnlOptionenEMailAdresse.ResumeLayout(False)
        Me.pnlOptionenGutachten.ResumeLayout(False)
        Me.pnlAnsichtErgebnis.ResumeLayout(False)
        Me.tabOptionen.ResumeLayout(False)
        Me.pnlMandantEdit.ResumeLayout(False)
        Me.tabMandant.ResumeLayout(False)
        Me.tabPageLizenz.ResumeLayout(False)
        Me.pnlRechenGrundLageAllg.ResumeLayout(False)
        Me.pnlRGAltersVerschiebung.ResumeLayout(False)
        Me.pnlRGBerVariante.ResumeLayout(False)
        Me.pnlRechenGrundLageBeamten.ResumeLayout(False)
        Me.pnlRgBilmog.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.ContextMenuGrdErgebnis.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.tabEinstellungen.ResumeLayout(False)
        Me.tabJubi.ResumeLayout(False)
        Me.tabPageKennwortVerwaltung.ResumeLayout(False)
        Me.tabPageKennwortEingabe.ResumeLayout(False)
        Me.tabStart.ResumeLayout(False)
        Me.ContextMenuBeihAlternativ.ResumeLayout(False)
        Me.toolBarEakte.ResumeLayout(False)
        Me.pnlATZBetrag.ResumeLayout(False)
        Me.pnlATZDatum.ResumeLayout(False)
        Me.tabDatenbank.ResumeLayout(False)
        Me.splData.Panel1.ResumeLayout(False)
        Me.splData.Panel2.ResumeLayout(False)
        CType(Me.splData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splData.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents mnuHilfe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInfo As System.Windows.Forms.ToolStripMenuItem

End Class

' Declares a Windows Forms form: the controls the designer places on it and the private state its
' logic works with. The controls include menus and context menus, tool strip buttons and status
' labels, list views, split containers, tab pages with grids, and panels for licence, password and
' option entry. Every control field is WithEvents, so a handler bound to one with a Handles clause
' follows whichever instance the field currently holds. The state fields cover connection strings,
' list sort columns, selection and dirty flags, Collection caches, two background workers and a
' 512-byte reference-free padding value. Field initializers create the tab index dictionary and
' set the zoom and selection defaults during construction, before any other instance code runs.
<System.Runtime.InteropServices.ComVisible(False)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In the usual designer pattern, non-visual components such as tool tips and image lists are
    ''' added to this container so that disposing it releases them with the form. It stays Nothing
    ''' if no code creates it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These menu items keep generic numbered names. Because they are WithEvents, a handler in this
    ''' class binds to one by field name through a Handles clause, so renaming a field means
    ''' renaming every Handles clause that mentions it.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxPersonPersonenEinfügen As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A SplitContainer holds two panels and a splitter. Setting SplitterDistance outside the range
    ''' allowed by the panel minimum sizes and the current width can throw, so restore saved
    ''' splitter positions only after the container has its final size.
    ''' </summary>
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ctxMandantSpalten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxPersonBerechnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxPersonDrucken As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ToolTip component shows hover text only for controls it has been given text for through
    ''' SetToolTip. One instance serves every control on the form.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents toolImpExpDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlEakteAbbrechen As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Status labels live inside a status strip and show only their Text and Image. Changing them
    ''' from a background worker's DoWork would cross threads, so update them from the UI thread.
    ''' </summary>
    Friend WithEvents StatusStripInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuGutachtenErstellen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProgrammBeenden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMandant As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPerson As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMandantEAkte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMandantHinzufügen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMandantDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPersonNeu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPersonNeuKopie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMandantBerechnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestandDrucken As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMandantDrucken As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPersonDrucken As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMandantGutachten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPersonSuchen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents mnuBestandBerechnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDBKomprimieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDBSichern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDBWiederherstellen As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Separators only draw a divider between neighbouring items. Toggling their Visible together
    ''' with the items they frame keeps the menu from showing stray or doubled lines.
    ''' </summary>
    Friend WithEvents mnuGutachtenSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMandantEakteGutachtenSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProgrammSeparator As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Declared as a ToolStripSeparator rather than a menu item, so it draws only a divider and
    ''' offers no clickable command, whatever its name suggests.
    ''' </summary>
    Friend WithEvents mnuImportRG As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuGrdErgebnisKopieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlEakteSaveRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuAuswertung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ATZErfüllungsrückstandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ATZAufstockungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ATZEinmalaufwandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ContextMenuStrip opens on right-click only when it is assigned to a control's
    ''' ContextMenuStrip property or shown explicitly with Show. Its items can be enabled per
    ''' selection in the Opening event, which can also cancel the menu.
    ''' </summary>
    Friend WithEvents ContextMenuStripMandanten As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStripPersonen As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctxErgebnisClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProgram As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStripDatenbank As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FaktorPrognosetabelleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxmJubi As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctxJubiLöschen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMandantSuchen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDrucken As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Sorting this list view by a clicked column relies on lstMandantenSortCol below. A ListView
    ''' sorts only through its ListViewItemSorter or the Sorting property, which compares the first
    ''' column's text.
    ''' </summary>
    Friend WithEvents lstMandanten As System.Windows.Forms.ListView
    Friend WithEvents lstPersonen As System.Windows.Forms.ListView
    Friend WithEvents mnuATZMaske As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptionen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepATZ As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDruckenBestand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExtras As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEliQaExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVerrentungsFaktoren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBausteine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTORLALINBausteineHochrechnung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlUNICancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolImpExpSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolImpExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolImpProtokoll As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolImpImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuTORLALINCheckIR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDebug As System.Windows.Forms.Label
    Friend WithEvents ctxPrognose As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NeuAufbauenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator41 As ToolStripSeparator
    Friend WithEvents txtListenDaten As ToolStripStatusLabel
    Friend WithEvents cmdPersonenSuchen As ToolStripButton
    Friend WithEvents sepEvtenor As ToolStripSeparator
    Friend WithEvents mnuEvtenor As ToolStripMenuItem
    ''' <summary>
    ''' For a BackgroundWorker, DoWork runs on a thread-pool thread. ProgressChanged and
    ''' RunWorkerCompleted come back on the thread that called RunWorkerAsync when that thread has a
    ''' synchronization context, as the UI thread does. Calling RunWorkerAsync again while IsBusy is
    ''' True throws InvalidOperationException.
    ''' </summary>
    Friend WithEvents bwImpExp As System.ComponentModel.BackgroundWorker
    Friend WithEvents Rechenzins7JToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxPersonHistorie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menMandantMassenAendeurngen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menBestandMassenAenderungen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDruckenMandant As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDruckenPerson As ToolStripMenuItem
    Friend WithEvents mnuErweiterungen As ToolStripMenuItem
    Friend WithEvents mnuInstUndEinst As ToolStripMenuItem
    Friend WithEvents mnuEinstellungen As ToolStripMenuItem
    ''' <summary>
    ''' These are the edge panels and the content area that a ToolStripContainer provides. Tool
    ''' strips placed in the edge panels can be docked and dragged from one edge to another.
    ''' </summary>
    Friend WithEvents BottomToolStripPanel As ToolStripPanel
    Friend WithEvents TopToolStripPanel As ToolStripPanel
    Friend WithEvents RightToolStripPanel As ToolStripPanel
    Friend WithEvents LeftToolStripPanel As ToolStripPanel
    Friend WithEvents ContentPanel As ToolStripContentPanel
    ''' <summary>
    ''' The zoom submenu offers exactly three fixed steps, 100, 150 and 200. oldZoom below starts at
    ''' 100, matching the first of them.
    ''' </summary>
    Friend WithEvents mnuOptZoom As ToolStripMenuItem
    Friend WithEvents mnuZoom100 As ToolStripMenuItem
    Friend WithEvents mnuZoom150 As ToolStripMenuItem
    Friend WithEvents mnuZoom200 As ToolStripMenuItem
    ''' <summary>
    ''' Content, licence, password, database-error and option areas are all plain Panels on this one
    ''' form rather than separate dialogs. Switching between them is therefore a matter of Visible,
    ''' BringToFront or docking, not of opening windows.
    ''' </summary>
    Friend WithEvents pnlContent As Panel
    ''' <summary>
    ''' TabControl raises Deselecting and Selecting with a Cancel property before the visible page
    ''' changes. That is the point where leaving a page can be refused, for example while edits on
    ''' it are unsaved.
    ''' </summary>
    Friend WithEvents tabControl1 As TabControl
    Friend WithEvents pnlLicence As Panel
    Friend WithEvents txtBenutzerFirma As TextBox
    Friend WithEvents txtBenutzerName As TextBox
    Friend WithEvents btnLicenceCancel As Button
    Friend WithEvents btnLicenceOk As Button
    Friend WithEvents lblLicenceDescription As Label
    Friend WithEvents pnlKennwortEingabe As Panel
    Friend WithEvents txtKennWortName As TextBox
    Friend WithEvents lblKennwortEingabeUserKennwortDesc As Label
    Friend WithEvents txtKennWort As TextBox
    Friend WithEvents btnKennwortEingabeAbbruch As Button
    Friend WithEvents btnKennwortEingabeOk As Button
    Friend WithEvents lblKennwortEingabeDBKennwortDesc As Label
    Friend WithEvents pnlDatenBankFehler As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents cmdMandantInfoAlleAnz As Button
    Friend WithEvents Label76 As Label
    Friend WithEvents cmb_mp_BilMon As ComboBox
    Friend WithEvents Label147 As Label
    Friend WithEvents cmbMandantPersonengruppe As ComboBox
    Friend WithEvents cmbMandantVersorgungsart As ComboBox
    Friend WithEvents Label187 As Label
    Friend WithEvents chkMandantArchiviert As CheckBox
    Friend WithEvents lblMandantBearbeitenDescription As Label
    Friend WithEvents pnlKennwortVerwaltung As Panel
    Friend WithEvents lblUserKennWtVerwaltung As Label
    Friend WithEvents btnKennwortVerwaltungCancel As Button
    Friend WithEvents btnKennwortVerwaltungOk As Button
    Friend WithEvents lblNeuesKennwort As Label
    Friend WithEvents lblDBKennwortVerwaltungDescription As Label
    Friend WithEvents lblKwBisher As Label
    Friend WithEvents lblNeuesKennwortBest As Label
    Friend WithEvents pnlOptionen As Panel
    Friend WithEvents Panel16 As Panel
    ''' <summary>
    ''' Radio buttons with AutoCheck that share a parent container exclude one another
    ''' automatically. This pair stays exclusive only while both stay inside Panel16, and moving one
    ''' to another panel would allow both to be checked.
    ''' </summary>
    Friend WithEvents fbAlterImportExport As RadioButton
    Friend WithEvents rbNeuerImportExport As RadioButton
    Friend WithEvents Panel15 As Panel
    ''' <summary>
    ''' These two options form a separate exclusive group because they sit in Panel15. Checking one
    ''' of them leaves the import/export pair in Panel16 untouched.
    ''' </summary>
    Friend WithEvents optDefDB As RadioButton
    Friend WithEvents optDefMandant As RadioButton
    Friend WithEvents cmdRgReportGuta As Button
    Friend WithEvents txtEmailAdresse As TextBox
    Friend WithEvents Panel14 As Panel
    ''' <summary>
    ''' These two report engine options are exclusive within Panel14 and independent of every other
    ''' radio group on the form.
    ''' </summary>
    Friend WithEvents rbCrystalReports As RadioButton
    Friend WithEvents rbFastReports As RadioButton
    Friend WithEvents chkNurRelevanteBerichte As CheckBox
    Friend WithEvents chkRGFlukJubi As CheckBox
    Friend WithEvents chkRGFlukBeih As CheckBox
    Friend WithEvents Berech_WaiEnd As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Combo_RT As ComboBox
    Friend WithEvents txtRgBerech_STG As TextBox
    Friend WithEvents lblRGZins7Jahre As Label
    Friend WithEvents chkEhemAktiveBereitsRatierlich As CheckBox
    Friend WithEvents tabPerson As TabPage
    Friend WithEvents flwPnl As FlowLayoutPanel
    Friend WithEvents grpBezuege As HPRGroupBox
    Friend WithEvents cmbBezStgWertArt As ComboBox
    Friend WithEvents chkBezStgJN As CheckBox
    Friend WithEvents txtBezStgWert As TextBox
    Friend WithEvents txtBezHrWert As TextBox
    Friend WithEvents cmbBezHrWertArt As ComboBox
    Friend WithEvents chkBezHrJN As CheckBox
    Friend WithEvents lblBezWertEUR As Label
    Friend WithEvents chkBezIrJN As CheckBox
    Friend WithEvents lblBezArWertEUR As Label
    Friend WithEvents txtBezArWert As TextBox
    Friend WithEvents chkBezRenteAb As CheckBox
    Friend WithEvents grpBezuegeBeamte As HPRGroupBox
    Friend WithEvents lblRechnerisch As Label
    Friend WithEvents lblZulage As Label
    Friend WithEvents lblFamilienZuschlag As Label
    Friend WithEvents lblBesoldungsGruppe As Label
    Friend WithEvents optRgfGehaltNichtErrechnen As RadioButton
    Friend WithEvents grpVersorgungsLeistungen As HPRGroupBox
    Friend WithEvents btnHinterbliebenenRente As Button
    Friend WithEvents btnInvalidenRente As Button
    Friend WithEvents chkNurAktiver As CheckBox
    Friend WithEvents grpErgebnis As HPRGroupBox
    Friend WithEvents lblErgebnisDatum As Label
    Friend WithEvents lblFehlertext As Label
    Friend WithEvents Label125 As Label
    Friend WithEvents Label114 As Label
    Friend WithEvents Label113 As Label
    Friend WithEvents Label112 As Label
    Friend WithEvents Label164 As Label
    Friend WithEvents Label163 As Label
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents cJubiUrlaubstage As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents tabImpACC As TabPage
    Friend WithEvents pnlImpACCSelect As Panel
    Friend WithEvents chkImpUni As CheckBox
    Friend WithEvents chkImpRGRechengrundlagen As CheckBox
    ''' <summary>
    ''' Same rule inside pnlImpACCSelect: checking one of these two options clears the other, so
    ''' exactly one can end up selected once either is set.
    ''' </summary>
    Friend WithEvents optSelect As RadioButton
    Friend WithEvents optAll As RadioButton
    Friend WithEvents lblImpInfoDelete As Label
    Friend WithEvents chkImpBestand As CheckBox
    Friend WithEvents Label166 As Label
    Friend WithEvents txtImpRGDatei As TextBox
    Friend WithEvents tabRG2 As TabPage
    Friend WithEvents Panel10 As Panel
    Friend WithEvents Panel11 As Panel
    Friend WithEvents Panel17 As Panel
    Friend WithEvents Panel19 As Panel
    Friend WithEvents cmbEinstellungenScanner As ComboBox
    Friend WithEvents splData As SplitContainer
    Friend WithEvents Panel1 As Panel
    Friend WithEvents grpPersonenDaten As HPRGroupBox
    Friend WithEvents txtPersonId As TextBox
    Friend WithEvents lblGeschlecht As Label
    Friend WithEvents lblPersonZusatz2 As Label
    Friend WithEvents txtPersonZusatzInfo2 As TextBox
    Friend WithEvents lblPersonZusatz1 As Label
    Friend WithEvents txtPersonZusatzInfo1 As TextBox
    Friend WithEvents lblPersonEditMeldung As Label
    Friend WithEvents lblAendDatum As Label
    Friend WithEvents grpDynVektoren As HPRGroupBox
    Friend WithEvents grdVektoren As DataGridView
    Friend WithEvents statusBundesland As ToolStripLabel
    Friend WithEvents statusBesTab As ToolStripLabel
    Friend WithEvents Label203 As Label
    Friend WithEvents Label73 As Label
    Friend WithEvents tbcErweiterungen As TabControl
    Friend WithEvents tabTeilwerte As TabPage
    Friend WithEvents tabHinweis As TabPage
    Friend WithEvents tabTeilzeit As TabPage
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents tabJubilaeum As TabPage
    Friend WithEvents cJubiJahr As DataGridViewTextBoxColumn
    Friend WithEvents cUrlaubstage As DataGridViewTextBoxColumn
    Friend WithEvents cJubiBetrag As DataGridViewTextBoxColumn
    Friend WithEvents cJubiZins As DataGridViewTextBoxColumn
    Friend WithEvents tabBeihilfePerson As TabPage
    Friend WithEvents txtBeihilfePBetrag As TextBox
    Friend WithEvents txtBeihilfeVBetrag As TextBox
    Friend WithEvents tabATZ As TabPage
    Friend WithEvents pnlAtz As Panel
    Friend WithEvents cmbATZArt As ComboBox
    Friend WithEvents Label149 As Label
    Friend WithEvents Label182 As Label
    Friend WithEvents lblBeginnFrei As Label
    Friend WithEvents Label185 As Label
    Friend WithEvents Label192 As Label
    Friend WithEvents Label193 As Label
    Friend WithEvents Label194 As Label
    Friend WithEvents Label195 As Label
    Friend WithEvents Label200 As Label
    Friend WithEvents Label202 As Label
    Friend WithEvents tabVerteilung As TabPage
    Friend WithEvents Label179 As Label
    Friend WithEvents Label178 As Label
    Friend WithEvents txtTWFolgejahr As TextBox
    Friend WithEvents txtTWUbergang As TextBox
    Friend WithEvents txtUbergangsJahr As TextBox
    Friend WithEvents Label177 As Label
    Friend WithEvents Label165 As Label
    Friend WithEvents Label142 As Label
    Friend WithEvents tabVDW As TabPage
    Friend WithEvents txtVDWUnverfallbar As TextBox
    Friend WithEvents txtVDWWRente As TextBox
    Friend WithEvents txtVDWWZinsaufwand As TextBox
    Friend WithEvents txtVDWNach2 As TextBox
    Friend WithEvents txtVDWDatVO As TextBox
    Friend WithEvents txtVDWDatBeginnRente As TextBox
    Friend WithEvents txtVDWNach3 As TextBox
    Friend WithEvents txtVDWNach1 As TextBox
    Friend WithEvents Label173 As Label
    Friend WithEvents Label176 As Label
    Friend WithEvents Label175 As Label
    Friend WithEvents Label174 As Label
    Friend WithEvents Label172 As Label
    Friend WithEvents Label171 As Label
    Friend WithEvents Label170 As Label
    Friend WithEvents Label118 As Label
    Friend WithEvents tabAbweichungen As TabPage
    Friend WithEvents txtZinsHerkunft As TextBox
    Friend WithEvents lblBeteiligungsfaktor As Label
    Friend WithEvents lblFinanzierungsBeginn As Label
    Friend WithEvents lblPersonZins As Label
    Friend WithEvents lblGebDatPartner As Label
    Friend WithEvents lblRenteBis As Label
    Friend WithEvents lblAnzahlZahlungen As Label
    Friend WithEvents lblArRenDynProz As Label
    Friend WithEvents lblAnrSVProzent As Label
    Friend WithEvents lblHrWertBeamte As Label
    Friend WithEvents lblAnrSVJahre As Label
    Friend WithEvents tabVW As TabPage
    Friend WithEvents tabAbwZusagen As TabPage
    Friend WithEvents lblIrSg As Label
    Friend WithEvents lblArSg As Label
    Friend WithEvents lblIRH As Label
    Friend WithEvents btnInvalidenHinterbliebenenRente As Button
    Friend WithEvents lblARH As Label
    Friend WithEvents btnAltersHinterBliebenenRente As Button
    Friend WithEvents tabDebug As TabPage
    Friend WithEvents Label205 As Label
    Friend WithEvents txtw As TextBox
    Friend WithEvents Label207 As Label
    Friend WithEvents txth As TextBox
    Friend WithEvents Label206 As Label
    Friend WithEvents Panel18 As Panel
    Friend WithEvents Panel21 As Panel
    Friend WithEvents Panel22 As Panel
    Friend WithEvents Panel23 As Panel
    Friend WithEvents Label208 As Label
    Friend WithEvents lblBezArWert As Label
    Friend WithEvents Label136 As Label
    Friend WithEvents bwInitialize As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Declared as a ListView despite the grd prefix, so its contents are Items with SubItems, not
    ''' DataGridView rows and cells.
    ''' </summary>
    Friend WithEvents grdEakte As ListView
    Friend WithEvents cmbRG45Dienstjahre As ComboBox
    Friend WithEvents Label57 As Label
    Friend WithEvents lblUsers As ToolStripLabel
    Friend WithEvents ToolStripSeparator38 As ToolStripSeparator
    Friend WithEvents tabLiquiditaet As TabPage
    ''' <summary>
    ''' A DataGridView whose columns are the colStichtag to colLiqATZ fields below. Values placed in
    ''' its text columns are shown through each column's format, and no type check happens unless a
    ''' ValueType is set.
    ''' </summary>
    Friend WithEvents grdLiquiditaet As DataGridView
    Friend WithEvents InstallationÜberprüfenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tabPageInfo As TabPage
    Friend WithEvents menUebertragung As ToolStripMenuItem
    Friend WithEvents ctxPersonStatistiken As ToolStripMenuItem
    Friend WithEvents ctxMandantStatistiken As ToolStripMenuItem
    Friend WithEvents cPrognoseId As DataGridViewTextBoxColumn
    Friend WithEvents cProgGueltig As DataGridViewTextBoxColumn
    ''' <summary>
    ''' A check box cell's new value is committed only when the cell leaves edit mode.
    ''' CellValueChanged therefore fires late unless the CurrentCellDirtyStateChanged event calls
    ''' CommitEdit.
    ''' </summary>
    Friend WithEvents cProgAbBerStichtag As DataGridViewCheckBoxColumn
    Friend WithEvents cProgProzent As DataGridViewTextBoxColumn
    ''' <summary>
    ''' A combo box column cell whose value is not among the column's items raises the grid's
    ''' DataError event. Values loaded into cProgArt and cProgVersorgungsart must therefore match
    ''' their item lists exactly.
    ''' </summary>
    Friend WithEvents cProgArt As DataGridViewComboBoxColumn
    Friend WithEvents cProgAktive As DataGridViewCheckBoxColumn
    Friend WithEvents cProgLe As DataGridViewCheckBoxColumn
    Friend WithEvents cProgBeihilfe As DataGridViewCheckBoxColumn
    Friend WithEvents cProgVersorgungsart As DataGridViewComboBoxColumn
    Friend WithEvents pnlAuto As Panel
    Friend WithEvents Label209 As Label
    Friend WithEvents cmbMode As ComboBox
    Friend WithEvents menParameter As ToolStripMenuItem
    Friend WithEvents menBenutzerverwaltung As ToolStripMenuItem
    Friend WithEvents menStatistics As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator44 As ToolStripSeparator
    Friend WithEvents menStartAutomation As ToolStripMenuItem
    Friend WithEvents menSend As ToolStripMenuItem
    Friend WithEvents menReceive As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator45 As ToolStripSeparator
    Friend WithEvents lblApi As ToolStripStatusLabel
    ''' <summary>
    ''' An ImageList hands out its images by index or by key. Indexes shift if images are inserted
    ''' or removed, and keys do not, so code that sets label images by index depends on the list
    ''' order.
    ''' </summary>
    Friend WithEvents apiStates As ImageList
    Friend WithEvents lblPlzOrt As Label
    Friend WithEvents lblStrasse As Label
    Friend WithEvents colStichtag As DataGridViewTextBoxColumn
    Friend WithEvents colAlterAmSt As DataGridViewTextBoxColumn
    Friend WithEvents colLiqGesamt As DataGridViewTextBoxColumn
    Friend WithEvents colLiqAR As DataGridViewTextBoxColumn
    Friend WithEvents colLiqIR As DataGridViewTextBoxColumn
    Friend WithEvents colLiqHR As DataGridViewTextBoxColumn
    Friend WithEvents colLiqJub As DataGridViewTextBoxColumn
    Friend WithEvents colLiqATZ As DataGridViewTextBoxColumn
    Friend WithEvents ContextMenuDrucken As ContextMenuStrip
    Friend WithEvents sepMandantAuto As ToolStripSeparator
    Friend WithEvents ctxPersonenSenden As ToolStripMenuItem
    Friend WithEvents sepPersonAuto As ToolStripSeparator
    Friend WithEvents ctxPersonSenden As ToolStripMenuItem
    Friend WithEvents chkAnoZusatz As CheckBox
    Friend WithEvents chkAnoName As CheckBox
    Friend WithEvents chkAnoPersNr As CheckBox
    Friend WithEvents mnuUpdateRuntime As ToolStripMenuItem

    ''' <summary>
    ''' String fields start as Nothing. In VB, comparing Nothing with = treats it like an empty
    ''' string, but calling a member such as Length or Trim on it throws NullReferenceException.
    ''' </summary>
    Private mVersArt As String
    Private mPersGruppe As String
    Private bhtDoNothing As Boolean
    ''' <summary>
    ''' These connection settings start as Nothing, like every other uninitialized string here. Code
    ''' that builds a connection from them has to see them assigned first.
    ''' </summary>
    Private dataBaseName As String
    Private serverName As String
    Private authMode As String
    Private userId As String
    ''' <summary>
    ''' Friend, unlike most state here, so other code in the same assembly can read and write it
    ''' directly, not only this class.
    ''' </summary>
    Friend listenstatus As String
    Private aktAnsicht As String
    Private fehlerMeldungCRX As String
    Private searchFilter As Boolean 'auf TRUE, wenn die markierten Personen als Suchkriterium die Markierung entfernen sollen (default = FALSE)
    Private errorItem As Integer
    ''' <summary>
    ''' Defaults to 100 at construction. Until another value is stored, any comparison against it
    ''' treats the form as being at the 100 step of the zoom menu.
    ''' </summary>
    Private oldZoom As Integer = 100
    ''' <summary>
    ''' The field initializer runs inside the constructor, so the dictionary exists before any other
    ''' instance code. Adding an existing key with Add throws ArgumentException, while assigning
    ''' through the indexer overwrites the value, and reading a missing key through the indexer
    ''' throws KeyNotFoundException.
    ''' </summary>
    Private tbcErweiterungenIndex As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' 512 Byte ohne Verweise am Ende des Fensterobjekts. Mit über 8000 Byte liegt es unter Mono (6.8, SGen) bei den
    ''' großen Objekten; beginnt es nicht an einer 512-Byte-Karte, prüft eine kleine Sammlung die letzte Karte des Objekts
    ''' nicht, und ein dort nur in ihr gesetzter Verweis (z. B. tbcErweiterungenIndex aus dem Konstruktor) zeigt danach
    ''' ins Leere: der Prozess stürzt zufällig ab. Mono legt die Verweisfelder vor die übrigen, dieser Platz hält sie aus
    ''' der letzten Karte.
    ''' </summary>
    Private kartenPolster As Polster512
    ''' <summary>
    ''' Eight Long fields of 8 bytes each make 64 bytes. All of them are value fields, so the
    ''' structure contains no references.
    ''' </summary>
    Private Structure Polster64
        Dim a, b, c, d, e, f, g, h As Long
    End Structure
    ''' <summary>
    ''' Eight Polster64 values are laid out inline as value types, giving 8 × 64 = 512 bytes, still
    ''' with no references. Adding a reference-type field to either structure, or narrowing Long to
    ''' a smaller type, would change the size or bring references into the padded area that
    ''' kartenPolster must keep free of them.
    ''' </summary>
    Private Structure Polster512
        Dim a, b, c, d, e, f, g, h As Polster64
    End Structure
    ''' <summary>
    ''' Starts False until set. Each control handler that checks it stays quiet while it is False,
    ''' which lets code fill controls without triggering those handlers.
    ''' </summary>
    Private reactOnChanges As Boolean 'steuerung, ob reaktion von controls ausgelöst werden soll
    Private viewer As ReportViewer
    Friend mdsPersonen As clsMultiDS
    Private tabLetztesAktivesName As String 'Name des zulezt angezeigen Tabs
    Friend alllowTabControlDeselect As Boolean
    ''' <summary>
    ''' An Integer starts at 0, so until a column is chosen the sort refers to the first column of
    ''' lstMandanten. The same holds for lstPersonenSortCol.
    ''' </summary>
    Private lstMandantenSortCol As Integer 'Spalte innerhalb der Listview für die ordering Reihenfolge
    Private lstPersonenSortCol As Integer 'Spalte innerhalb der Listview für die ordering Reihenfolge
    ''' <summary>
    ''' Initialized to an empty string instead of Nothing, so appending to it or calling string
    ''' members on it works before the first assignment.
    ''' </summary>
    Private selectedPersonen As String = ""
    Private selectedPersonen4move As Boolean
    Private personIsDirty As Boolean
    ''' <summary>
    ''' A Boolean starts False, so as long as nothing sets it, this gate counts as closed.
    ''' </summary>
    Private kennwortEingabeOk As Boolean 'wenn true, darf auf die Datenbank zugegriffen werden.
    Private dbKennwort As String
    ''' <summary>
    ''' A VB Collection is 1-based, and its string keys are compared case-insensitively. Adding an
    ''' item with a key already present throws ArgumentException. Declared without New, it stays
    ''' Nothing until an instance is assigned.
    ''' </summary>
    Private datenCacheMP As Collection
    Private datenCache2 As Collection
    Friend isPersonNew As Boolean
    Private ansichtNicht As Boolean
    Friend doNothing As Boolean
    Private infoEbene As String 'Hilfsvariable für Ausgabe der Info Fenster
    ''' <summary>
    ''' The same Collection rules apply here and to colPID2MID: 1-based indexes, case-insensitive
    ''' keys, and an exception on a duplicate key. Both are Nothing until created.
    ''' </summary>
    Private colBVDeletePersonen As Collection
    Private colPID2MID As Collection
    ''' <summary>
    ''' Starts at 0 until a calculation stores a person id here. Code reading it should treat 0 as
    ''' the unset case, unless 0 can occur as a real id.
    ''' </summary>
    Private letzteBerechnetePerson As Integer 'Personen id nach dem berechnen
    Private showRGinterim As Boolean

    ''' <summary>
    ''' Holds one form instance. Once that form has been closed and disposed, showing it again
    ''' through this field throws ObjectDisposedException, so a fresh instance is needed after
    ''' closing.
    ''' </summary>
    Private locFrmInfo As FrmHprInfo
    Private planungsDingsStarted As Boolean
    Private frmDeactiveated As Boolean
End Class

' Binds the stock-import panel's controls by name from the shared form, then fills them with saved
' settings, a year range and the list of conversion rules that can be chosen for an import.
' fetchControls has to run before fillPnlBSS, because fillPnlBSS reads and writes the control
' fields that fetchControls sets. The binding happens once, while txtimppfad is still Nothing.
' fillPnlBSS builds the rule list only while the combo box is empty, so calling it again reloads
' the settings and the year but keeps the list. A Module's fields are shared, so every field below
' keeps its value between calls for the life of the program.
Option Explicit On

Imports System.IO
Imports HPR6.Basefunctions
Imports System.Text

Partial Module BSS

#Region "globale Variablen"

	Friend umsetzungslogik As String
	Friend bssItem As bssBestand
	Friend bssVarr() As String
	''' <summary>
	''' Set in fetchControls and kept as a field, unlike the header and other-settings panels, which
	''' are only local variables there.
	''' </summary>
	Private pnlBSSf As Panel

#Region "globale Textboxen"

	''' <summary>
	''' All control fields start as Nothing and are bound by name in fetchControls; txtimppfad
	''' doubles as the marker that this binding has already happened.
	''' </summary>
	Private txtimppfad As TextBox
	Private txtBSSDatenAusJahr As NumericUpDown
	''' <summary>
	''' Declared WithEvents so that the controls' events can be handled with Handles clauses;
	''' assigning another control to the field moves those handlers to it.
	''' </summary>
	Private WithEvents cmbUmsetzungsLogik As ComboBox
	Private WithEvents cmbBSSDatenBankLoeschen As ComboBox
	Private WithEvents cmbFehlendeMandanten As ComboBox
	Private txtfeu_arab As TextBox
	Private txtfeu_svanr As TextBox
	Private txtfeu_zurech As TextBox
	Friend WithEvents cmbBSSAnzZahlungenPA As ComboBox
	Friend WithEvents cmbSonst_arab As ComboBox
	Friend WithEvents cmbBSSHBLfaktor As ComboBox
	Private WithEvents btnBSSImportDatei As Button
	Private txtMindestAlterAnrechnung As TextBox
	Private txtMindestAlterEintritt As TextBox
	Private txtBSSErgAktualisiert As TextBox
	Private txtBSSErgDSGelesen As TextBox
	Private txtBSSErgFehlerhaft As TextBox
	Private txtBSSErgNeu As TextBox
	Private txtBSSErgNichtZuUebernehmen As TextBox
	Private txtBSSErgSaetzeOK As TextBox
	Private WithEvents btnBSSOK As Button
	Private WithEvents btnBSSAbbrechen As Button
	Private WithEvents btnBssSpeichernUnter As Button
	Private txtBSSDummy As TextBox
	Private lblBssDummy As Label
	Private txtBSSDummy2 As ComboBox
	Private lblBssDummy2 As Label
	Private lblAnzZahlungen As Label
	Private lblBSSDescription As Label
	Private lblBssFehlertext As TextBox
	Private lblBSSDatenAusJahr As Label
	Private lblINFO As Label
	Private WithEvents cmdBssVorlage As Button

	''' <summary>
	''' Fixed captions for deletion choices; as constants they can only be matched by exact text,
	''' umlauts included.
	''' </summary>
	Private Const dbBSSLoeNichts As String = "Nichts löschen"
	Private Const dbBSSLoeAllePersonen As String = "Alle Personen des gesamten Bestandes"
	Private Const dbBSSLoeAllePersonenMandanten As String = "Alle Personen und alle Mandanten"
	Private Const dbBSSloeNichtImportiertePersonenVonMandanten As String = "Nicht importierte Personen von importierten Mandanten"
	Private Const dbBSSLoeAllePersonenImportierterMandanten As String = "Alle Personen von importierten Mandanten"
	Private Const dbBSSLoeNichtImportiertePersonenAlle As String = "Alle nicht importierte Personen im ganzen Bestand löschen"


#End Region

	''' <summary>
	''' Captions for how a record is treated: create it, report an error, or ignore it.
	''' </summary>
	Private Const fmanlegen As String = "anlegen"
	Private Const fmfehler As String = "Fehlermeldung"
	Private Const fmignore As String = "ignorieren"

	''' <summary>
	''' Created once with the module, so any text appended to it stays until it is cleared.
	''' </summary>
	Private fehlertab As New StringBuilder

	Private mnr As String = ""
	Private zulageBSS As String = ""
	Private isExcel As Boolean
	Private isText As Boolean
	Private dtExcel() As DataTable

	Friend atzVorhanden As Boolean = False
	Friend vgStichTag As Date
	Friend vgVjStichTag As Date
	Friend vgFeu_svanr As Integer
	Friend vgFeu_arab As Integer
	Friend vgMindestalterAnrechnung As Integer
	Friend vgMindestalterEintritt As Integer
	Friend vgFeu_zurech As Integer
	Friend vgSonst_arab As Integer
	Friend vgArab As String
	Friend vgRentenzahl As String
	Friend vgHblfaktor As Single
	Private dummy As String
	Private dummy2 As String
	Friend vgHBL As String
	'------------------
	Private varr() As String

	' hier meine Lokalen Variablen 

	Private mds As clsMultiDS
	Private tabelle As String = ""
	Private bilmon As Integer
	Private pnr As String
	Private pname As String
	Private pZinfo1 As String
	Private pZinfo2 As String
	Private pZinfo2e As String
	Private gebdatum As String
	Private gebjahr As Integer
	Private geschlecht As String
	Private anspruchsart As Integer
	Private eindatum As String
	Private ausdatum As String
	Private zusdatum As String
	Private laufbahn As Integer
	Private atzvdatum As String
	Private atzadatum As String
	Private atzfdatum As String
	Private atzgehalt As Single
	Private atzsv As Single
	Private atzaufstockung As Single
	Private atzgrvzusatzbeitrag As Single
	Private atzeinmal As Single
	Private besoldungsgruppe As String
	Private familienzuschlag As String
	Private feubea As Boolean
	Private fzulage As Boolean
	Private tzulage As Boolean
	Private gehalt As Single
	Private svjahre As Integer
	Private anrfak As Single
	Private anrbeg As String
	Private tzvals As String
	Private kuerzfak As Single
	Private zahlanz As String
	Private hblanteil As Single
	Private pens As Single
	Private arab As String
	Private beih As Integer
	Private beihV As String
	Private beihP As String
	Private hasBeihilfeWerte As Boolean
	Private renteBis As Integer
	Private atzRentenEintritt As String
	Private beteiligungsfaktor As Single
	Private IRJn As Boolean

	' für die Eingabedatei:
	Private objStreamReader As StreamReader

	''' <summary>
	''' Collection fields start as Nothing; none of them is created in the code shown.
	''' </summary>
	Private mids As Collection
	Friend notMandantExists As Collection
	Private importierteMandanten As Collection

	''' <summary>
	''' A Date field that is never assigned holds the default value of Date.
	''' </summary>
	Private importStartDateTime As Date

	Private tzvals_vorhanden As Boolean

	Private tzfarr() As Single
	Private tzjarr() As Integer
	Private tzfjarr() As String
	Private x As String

	Friend atz_atzvdatum As String
	Friend atz_atzadatum As Date
	Friend atz_atzfdatum As Date
	Friend atz_atzgehalt As Single
	Friend atzAnzZahlungen As Single
	Friend atz_atzsv As Single
	Friend atz_atzaufstockung As Single
	Friend atz_atzgrvzusatzbeitrag As Single
	Friend atz_atzeinmal As Single
	Friend atzJn As Boolean
	Friend berechnungsVariante As String

	Private jubiDatenVorhanden As Boolean
	Private jubiDatenArr() As String

	Private hblFaktorVorhanden As Boolean
	Private zahlAnzVorhanden As Boolean
	Private anrFaktorVorhanden As Boolean
	Private waisenEndAlterVorhanden As Boolean
	Private renteAbVorhanden As Boolean
	Private bilMonVorhanden As Boolean

	'------------------
	Private orgEinheit As String

	Private mName As String
	Private mStrasse As String
	Private mPLZ As String
	Private mTextNr As String
	Private mOrt As String
	Private mVZins As String
	Private mBZins As String
	Private mATZZins As String
	Private mZinsGrundlage As String
	Private mBundesland As String

	Private Const bssAtzAngestellte As String = "ATZ Angestellte"
	Private Const bssJubilaeumsRueckstellung As String = "Jubiläumsrückstellung"
	Private Const bssVKD As String = "VKD"

	Private inpzei As String

	Private mdsEvtenor As clsMultiDS

	Private Const bssMimevex As String = "Mimevex"
	Private Const bssTORLALINBestand As String = "TORLALIN Bestand"
	Private Const bssTORLALIN As String = "TORLALIN"
	Private Const bssMandantIL As String = "Mandant"
	Private Const bssTALVONIA As String = "TalvoNia"
	Private Const bssVelnoto As String = "Velnoto"
	Private Const bssSolletra As String = "solletra"
	'--------------------------
	Private Const bssTallaNia As String = "TallaNia"

	'--------------------------------
	Private Const bssBRIVOFENBerlin As String = "EliQa"
	'--------------------------------
	Private Const bssDyn As String = "Dynamik"
	Private Const bssBEA As String = "Beamtenrecht"
	Private Const bssEvtaVik As String = "EVTAVIK"
	Private Const bssKapital As String = "Kapitalzusage"
	Private Const bssVektor As String = "Vektor"

	Private agAnteilSV As Single


	Friend colReihenfolge As Collection
	Friend captions As String
	Friend reihenfolge As String

	Friend bssDBisEmpty As Boolean

	Private pnlBSSAltersgeld As Panel
	Private txtBSSAGEAbschlaege As TextBox
	Private txtBSSAGEIR As TextBox
	Private txtBSSAGEHR As TextBox
	Private txtBSSAGEStg As TextBox

	Friend vgAGEAbschlaege As String
	Friend vgAGEIR As String
	Friend vgAGEHR As String
	Friend vgAGEStg As String


#End Region


#Region "BSS-Steuerung"


	''' <summary>
	''' Looks up each control with the string indexer of Controls, which searches only the direct
	''' children of that container. That is why the header, fire-brigade, other-settings and
	''' Altersgeld panels are fetched first and their own children are then looked up through them.
	''' A name that is not found returns Nothing, which the field then holds.
	''' </summary>
	Friend Sub fetchControls()
		' Guards against binding twice: once txtimppfad is set, later calls do nothing, even if
		' the form's controls were replaced in the meantime.
		If txtimppfad Is Nothing Then
			With frmBestandFunc.globFrmBestand
				btnBSSAbbrechen = .pnlBSS.Controls("btnBSSAbbrechen")
				btnBssSpeichernUnter = .pnlBSS.Controls("btnBssSpeichernUnter")
				btnBSSOK = .pnlBSS.Controls("btnBSSOK")
				txtBSSErgAktualisiert = .pnlBSSErgebnis.Controls("txtBSSErgAktualisiert")
				txtBSSErgDSGelesen = .pnlBSSErgebnis.Controls("txtBSSErgDSGelesen")
				txtBSSErgFehlerhaft = .pnlBSSErgebnis.Controls("txtBSSErgFehlerhaft")
				txtBSSErgNeu = .pnlBSSErgebnis.Controls("txtBSSErgNeu")
				txtBSSErgNichtZuUebernehmen = .pnlBSSErgebnis.Controls("txtBSSErgNichtZuUebernehmen")
				txtBSSErgSaetzeOK = .pnlBSSErgebnis.Controls("txtBSSErgSaetzeOK")
				lblBssFehlertext = .pnlBSS.Controls("lblBssFehlertext")
				lblBSSDescription = .pnlBSS.Controls("lblBSSDescription")
				' Kept only as a local variable, because it is needed just to reach the header
				' controls below.
				Dim pnlBSSKopf As Panel = .pnlBSS.Controls("pnlBssKopf")
				pnlBSSf = .pnlBSS.Controls("pnlBSSFeuerwehr")
				Dim pnlBSSSonstiges As Panel = .pnlBSS.Controls("pnlBSSSontiges")
				txtimppfad = pnlBSSKopf.Controls("txtBSSImportDatei")
				txtBSSDatenAusJahr = pnlBSSKopf.Controls("txtBSSDatenAusJahr")
				lblBSSDatenAusJahr = pnlBSSKopf.Controls("lblBSSDatenAusJahr")
				lblINFO = .pnlBSS.Controls("lblBSSINFO")
				cmbUmsetzungsLogik = pnlBSSKopf.Controls("cmbUmsetzungsLogik")
				cmbBSSDatenBankLoeschen = pnlBSSKopf.Controls("cmbBSSDatenBankLoeschen")
				cmbFehlendeMandanten = pnlBSSKopf.Controls("cmbBSSFehlendeMandanten")

				txtfeu_arab = pnlBSSf.Controls("txtfeu_arab")
				txtfeu_svanr = pnlBSSf.Controls("txtfeu_svanr")
				txtfeu_zurech = pnlBSSf.Controls("txtfeu_zurech")

				txtMindestAlterAnrechnung = pnlBSSSonstiges.Controls("txtMindestalterAnr")
				txtMindestAlterEintritt = pnlBSSSonstiges.Controls("txtMindestalterEintritt")
				cmbBSSAnzZahlungenPA = pnlBSSSonstiges.Controls("cmbBSSAnzZahlungenPA")
				cmbSonst_arab = pnlBSSSonstiges.Controls("cmbSonstarab")
				cmbBSSHBLfaktor = pnlBSSSonstiges.Controls("cmbBSSHBLFaktor")

				txtBSSDummy = pnlBSSSonstiges.Controls("txtBssDummy")
				lblBssDummy = pnlBSSSonstiges.Controls("lblBssDummy")
				' Looked up with the same name as cmbBSSHBLfaktor, so both fields refer to the
				' same control object.
				txtBSSDummy2 = pnlBSSSonstiges.Controls("cmbBSSHBLFaktor")
				lblBssDummy2 = pnlBSSSonstiges.Controls("lblBssHBLFaktor")
				lblAnzZahlungen = pnlBSSSonstiges.Controls("lblBssAnzZahlungen")
				btnBSSImportDatei = pnlBSSKopf.Controls("btnBSSImportDatei")

				cmdBssVorlage = pnlBSSKopf.Controls("cmdBssVorlage")

				pnlBSSAltersgeld = .pnlBSS.Controls("pnlBSSAltersgeld")
				txtBSSAGEAbschlaege = pnlBSSAltersgeld.Controls("txtBSSAGEAbschlaege")
				txtBSSAGEIR = pnlBSSAltersgeld.Controls("txtBSSAGEIR")
				txtBSSAGEHR = pnlBSSAltersgeld.Controls("txtBSSAGEHR")
				txtBSSAGEStg = pnlBSSAltersgeld.Controls("txtBSSAGEStg")
			End With
		End If
	End Sub

	''' <summary>
	''' Safe to call several times. The settings and the year range are rewritten on every call, but
	''' the rule list is built only on the first call that finds it empty. The screen is rebuilt and
	''' the buttons are enabled every time.
	''' </summary>
	Friend Sub fillPnlBSS()

		' Copies the settings only when fetchControls has already bound the controls.
		If Not txtimppfad Is Nothing Then
			With My.Settings
				txtfeu_svanr.Text = .BSSAnrGRV
				txtfeu_arab.Text = .BSSFeuRenteAb
				txtfeu_zurech.Text = .BSSFeuZurechnung
				cmbSonst_arab.Text = .BSSRenteAb
				cmbBSSAnzZahlungenPA.Text = .BSSAnzahl
				cmbBSSHBLfaktor.Text = .BSSHBLFaktor
				txtMindestAlterAnrechnung.Text = .BSSmindestAnr
				txtMindestAlterEintritt.Text = .BSSmindestEintritt


				' The range is set before the value, so the value always falls inside it. For a
				' current year Y the range is Y-10 to Y+10 and the default is Y-1.
				txtBSSDatenAusJahr.Minimum = Year(Now()) - 10
				txtBSSDatenAusJahr.Maximum = Year(Now()) + 10
				txtBSSDatenAusJahr.Value = Year(Now()) - 1

				txtBSSAGEAbschlaege.Text = .BSSAGEAbschlaege
				txtBSSAGEHR.Text = .BSSAGEHR
				txtBSSAGEIR.Text = .BSSAGEIR
				txtBSSAGEStg.Text = .BSSAGEStg
			End With
		End If
		' Only a combo box with no items gets the list. This is also why the entries below that
		' have no Contains check cannot be added twice.
		If cmbUmsetzungsLogik.Items.Count = 0 Then
			cmbUmsetzungsLogik.Items.Clear()
			' The blank first entry lets the user select no rule.
			cmbUmsetzungsLogik.Items.Add("")
			If cmbUmsetzungsLogik.Text = "" Then
				' TalvoNia is offered only when the program's whole command line equals that text.
				If Command() = bssTALVONIA Then
					cmbUmsetzungsLogik.Text = bssTALVONIA
					cmbUmsetzungsLogik.Items.Add(bssTALVONIA)
				End If
			End If
			Try

				' The ATZ entry depends on the global ATZ flag, and the Jubiläum entry below
				' depends on the Jubiläum flag.
				If GlobalVars.glob_atz Then
					If Not cmbUmsetzungsLogik.Items.Contains(bssAtzAngestellte) Then
						cmbUmsetzungsLogik.Items.Add(bssAtzAngestellte)
					End If
				End If
				' The Mandant entry is offered in every configuration.
				If Not cmbUmsetzungsLogik.Items.Contains(bssMandantIL) Then
					cmbUmsetzungsLogik.Items.Add(bssMandantIL)
				End If

				If GlobalVars.glob_Jubilaeum Then

					If Not cmbUmsetzungsLogik.Items.Contains(bssJubilaeumsRueckstellung) Then
						cmbUmsetzungsLogik.Items.Add(bssJubilaeumsRueckstellung)
					End If

				End If
				' The build flags in PrConst decide which customer-specific rules are added. The
				' Beamtenrecht, Dynamik and Kapitalzusage entries that follow are added in every
				' configuration.
				If PrConst.TORLALINVersion Then
					cmbUmsetzungsLogik.Items.Add(bssTORLALINBestand)
					cmbUmsetzungsLogik.Items.Add(bssTORLALIN)
				End If
				If PrConst.BRIVOFENVersion Or GlobalVars.isEntwUmgebung Then
					cmbUmsetzungsLogik.Items.Add(bssBRIVOFENBerlin)
				End If
				If PrConst.hsosfVersion Then
					cmbUmsetzungsLogik.Items.Add(bssMuenster)
					cmbUmsetzungsLogik.Items.Add(bssMuenster2)
				End If

				cmbUmsetzungsLogik.Items.Add(bssBEA)
				cmbUmsetzungsLogik.Items.Add(bssDyn)
				cmbUmsetzungsLogik.Items.Add(bssKapital)
				If PrConst.EVTAVIKVersion Then
					cmbUmsetzungsLogik.Items.Add(bssEvtaVik)
				End If
				' Reads the last saved rule from the Visual Basic settings store under the given
				' application, section and key name. The default is an empty string when nothing
				' has been saved.
				Dim ilUml = GetSetting("QualelioPensionsRueckstellung", "IMPEXP", "Transcript", "")
				' A value made only of spaces counts as empty, so it is not added as an entry.
				If ilUml.Trim.Length > 0 Then
					If Not cmbUmsetzungsLogik.Items.Contains(ilUml) Then
						cmbUmsetzungsLogik.Items.Add(ilUml)
					End If
				End If

				' Set after the saved rule has been added, so a non-blank saved value matches an
				' entry. This replaces any TalvoNia preselection above, even when the saved value is
				' empty.
				cmbUmsetzungsLogik.Text = ilUml

				' Added after the saved value has been applied, so it is always the last entry in
				' the list.
				cmbUmsetzungsLogik.Items.Add(bssVektor)
			Catch ex As Exception
				' If anything fails while the list is built, the message is shown and the entries
				' not yet added stay missing. buildScreen still runs afterwards.
				MsgBox(ex.Message, vbInformation, "HPR Pensionsrückstellung")
			End Try
		End If
		' Runs on every call, whether or not the list was built in this call.
		buildScreen()
		btnBSSAbbrechen.Enabled = True
		btnBSSOK.Enabled = True
	End Sub


#End Region


End Module

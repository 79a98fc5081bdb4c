' Applies the licensed modules (the GlobalVars flags), the user's rights (the HPRSettings flags),
' the database connection type and the customer code to the form's menus, tabs, panels and input
' fields. It does this by setting Enabled, Visible, Checked and Text, and hides tabs through
' hideModules. The first block runs inside Try; if it throws, a message box appears and the
' settings after End Try are still applied. Some controls are assigned more than once, and the
' last assignment wins, so moving a step can change the final state. It also reads My.Settings and
' checks files under GlobalVars.applicationPath.
Partial Friend Class FrmBestandNewLook
	Inherits System.Windows.Forms.Form

#Region "Form Events"
	Private Sub buildStartBerechtigungen()
		Try
			' Enabled follows the forecast module here, but Visible is set later from glob_beamt,
			' so the menu shows only for civil-servant setups.
			mnuPrognose.Enabled = GlobalVars.glob_prognose
			hideModules(tbcRGModules, tabTrends, True)
			pnlRGBerVariante.Visible = True
			disableMenustrip(True)
            ToolStrip1.Enabled = True
			pnlOptionenDrucken.Enabled = HPRSettings.berechtigungDrucken
			pnlOptionenBeschrZusatzinfo.Enabled = HPRSettings.berechtigungSpeichern
            mnuBestandDrucken.Enabled = HPRSettings.berechtigungDrucken
			btnInfoOk.Enabled = HPRSettings.berechtigungBestandBerechnen
            ' Single-payment mode (only ATZ or only anniversary) turns off the pension-report
            ' inputs. Example: glob_NurJubi=True and glob_NurAtz=False takes this branch, and
            ' txtMandantZinsATZ below is disabled because it depends on glob_NurAtz alone.
            If GlobalVars.glob_NurAtz Or GlobalVars.glob_NurJubi Then
                '#######################################################################################################################
                'Eintelzahlungsvektor berechnen
                '#######################################################################################################################
                txtMandantAnzRen.Enabled = False
                txtMandantHRWert.Enabled = False
                txtMandantWaisenEA.Enabled = False
                txtMandantZinsBH.Enabled = False
                txtMandantZinsVers.Enabled = False
                cmb_mp_BundesLand.Enabled = False
                txtMandantAnrechGesRenteProz.Enabled = False
                txtMandantZinsATZ.Enabled = GlobalVars.glob_NurAtz
                txtZinsJubi.Enabled = GlobalVars.glob_Jubilaeum
                txtZinsATZ.Enabled = GlobalVars.glob_atz
                berech_anzren.Enabled = False
                ' Fluctuation is forced to "Keine" before its tab is hidden, so no fluctuation
                ' choice stays active that the user can no longer see.
                cmbFluktuation.Text = "Keine"
                hideModules(tbcRGModules, tabFluktuation, False)
            Else
                '#######################################################################################################################
                'Gutachten berechnen
                '#######################################################################################################################
                txtMandantAnzRen.Enabled = True
                txtMandantHRWert.Enabled = True
                txtMandantWaisenEA.Enabled = True
                txtMandantZinsBH.Enabled = GlobalVars.glob_beih
                txtMandantZinsVers.Enabled = True
                cmb_mp_BundesLand.Enabled = True
                txtMandantAnrechGesRenteProz.Enabled = True
                txtMandantZinsATZ.Enabled = GlobalVars.glob_atz
                berech_anzren.Enabled = True
                txtZinsJubi.Enabled = GlobalVars.glob_Jubilaeum
                txtZinsATZ.Enabled = GlobalVars.glob_atz
                hideModules(tbcRGModules, tabFluktuation, True)
            End If
			mnuDBOpen.Enabled = HPRSettings.berechtigungBestandOpen
			mnuSperrungloeschen.Enabled = HPRSettings.berechtigungSperrungDelete
            ' The separator shares the same right as the menu item, so no separator is left
            ' orphaned when the item is hidden.
            mnuBestandBerechnen.Visible = HPRSettings.berechtigungBestandBerechnen
            mnuSeparatorBestBer.Visible = HPRSettings.berechtigungBestandBerechnen
            mnuMandantBerechnen.Visible = HPRSettings.berechtigungBerechnung
            mnuPersonBerechnen.Visible = HPRSettings.berechtigungBerechnung
            mnuBerechnenSepMa.Visible = HPRSettings.berechtigungBerechnung

            ' VB's And binds tighter than Or, so this reads: user password active Or (server is
            ' not Access And sqlAuthMode is "S"). Example: password inactive, SQL Server,
            ' sqlAuthMode "W" gives False, so only the database-password menu can be enabled.
            If HPRSettings.isBenutzerKennwortAktiv Or GlobalVars.hpr5Conn.server <> HPRDB.serverTyp.ACCESS And PrAllg.sqlAuthMode = "S" Then
                mnuBenutzerKennwortAendern.Enabled = HPRSettings.berechtigungEigenesKWaendern
                mnuDatenbankKennwort.Enabled = False
            Else
                mnuBenutzerKennwortAendern.Enabled = False
                mnuDatenbankKennwort.Enabled = HPRSettings.berechtigungDatenbankKW
            End If


			If GlobalVars.glob_BV = True Then
                ' User management needs the BV module, the BV right and an empty database
                ' password; a set database password always disables it.
                If HPRSettings.datenBankKennWort = "" Then
                    mnuBenutzerverwaltung.Enabled = HPRSettings.berechtigungBV
                Else
                    mnuBenutzerverwaltung.Enabled = False
                End If
			Else
				mnuBenutzerverwaltung.Enabled = False
			End If
			If GlobalVars.glob_beih = True Then pnlRgBhT.Enabled = HPRSettings.berechtigungBHTAendern
			mnuBeihilfe.Enabled = GlobalVars.glob_beih
			' This assignment settles the panel's final state: enabled only when Beihilfe is
			' licensed and the BHT right is granted.
			pnlRgBhT.Enabled = GlobalVars.glob_beih AndAlso HPRSettings.berechtigungBHTAendern
			cmbRgBeihilfetarif.Enabled = GlobalVars.glob_beih
			chkRgmntelBeih.Checked = GlobalVars.glob_beih
			chkBeihilfePBetrag.Enabled = GlobalVars.glob_beih
			chkBeihilfeVBetrag.Enabled = GlobalVars.glob_beih
			txtBeihilfePBetrag.Enabled = GlobalVars.glob_beih
			txtBeihilfeVBetrag.Enabled = GlobalVars.glob_beih
			mnuPrognose.Visible = GlobalVars.glob_beamt
			cmbRgATZBerech.Enabled = GlobalVars.glob_atz
			hideModules(tbcModules, tabAltersteilzeit, GlobalVars.glob_atz)
			chkRgATZAbfindung.Enabled = GlobalVars.glob_atz
			' The Beihilfe data tab is passed False only when both ATZ and Beihilfe are off;
			' either module alone keeps the flag True.
			If GlobalVars.glob_atz = False And GlobalVars.glob_beih = False Then
				hideModules(tbcModules, tabBeihilfeDaten, False)
			Else
				hideModules(tbcModules, tabBeihilfeDaten, True)
			End If

			chkRgmntelBeih.Enabled = GlobalVars.glob_beih
			chkGehaltstrendATZ.Enabled = GlobalVars.glob_atz
			chkGehaltsTrendJubi.Enabled = GlobalVars.glob_Jubilaeum

			If GlobalVars.option_eakte Then
                mnuParameterElAkte.Enabled = HPRSettings.berechtigungParamEakte
                mnuMandantEAkte.Enabled = HPRSettings.berechtigungEakteSehen
                ctxElAkte.Enabled = HPRSettings.berechtigungEakteSehen
                pnlOptionEakte.Enabled = HPRSettings.berechtigungEakteSpeichern
            Else
                mnuParameterElAkte.Enabled = False
                mnuMandantEAkte.Enabled = False
                ctxElAkte.Enabled = False
                pnlOptionEakte.Enabled = False
            End If

			pnlOptMSSQL.Enabled = GlobalVars.glob_SQLSERVER

			' There is no Else here, so when either option is on, the separator keeps whatever
			' Enabled state it already had.
			If Not GlobalVars.option_eakte And Not GlobalVars.option_gutachten Then
				mnuMandantEakteGutachtenSep.Enabled = False
			End If

			mnuImportExport.Enabled = HPRSettings.berechtigungImpExp
            mnuBSS.Visible = True
            mnuBSS.Enabled = HPRSettings.berechtigungImpExp
            If GlobalVars.glob_standard = True Then
                ' A standard licence disables the BSS menu even after the rights-based value set
                ' just above.
                mnuBSS.Enabled = False
                mnuUniversalschnittstelleToolStripMenuItem.Enabled = False
            End If
			mnuDatenAusHPR4Importieren.Visible = HPRSettings.berechtigungImpExp
			mnuLizenz.Visible = HPRSettings.berechtigungLizenz Or GlobalVars.glob_Revision
			' The standard-licence check is repeated here because this line overwrites the earlier
			' value of this item.
			mnuUniversalschnittstelleToolStripMenuItem.Enabled = HPRSettings.berechtigungUniSS AndAlso Not GlobalVars.glob_standard

			mnuDBKomprimieren.Enabled = HPRSettings.berechtigungDBPflege
			mnuDBSichern.Enabled = HPRSettings.berechtigungDBPflege
			mnuDBWiederherstellen.Enabled = HPRSettings.berechtigungDBPflege
			mnuRechenGrundLagen.Enabled = HPRSettings.berechtigungRG
			tlRechengrundlagen.Visible = HPRSettings.berechtigungRG
			mnuRichtTafeln.Enabled = HPRSettings.berechtigungRichttafeln
			mnuOptionen.Enabled = HPRSettings.berechtigungOptionen

			' With the Gutachten option, its menus and panel follow the Guta right. Without it,
			' those menus and the Gutachten label and text box are disabled, while the label and
			' text box keep their visibility.
			If GlobalVars.option_gutachten Then
                mnuMandantGutachten.Enabled = HPRSettings.berechtigungGuta
                ctxMandantGutachten.Enabled = HPRSettings.berechtigungGuta
                mnuGutachtenErstellen.Enabled = HPRSettings.berechtigungGuta
                pnlOptionenGutachten.Enabled = HPRSettings.berechtigungGuta
                lblMandantGutachten.Visible = True
                txt_mp_Gutachten.Visible = True
                txtProjektSpez.Enabled = True
            Else
                mnuMandantGutachten.Enabled = False
                ctxMandantGutachten.Enabled = False
                pnlOptionenGutachten.Enabled = False
                mnuGutachtenErstellen.Enabled = False
                mnuGutachtenSeparator.Enabled = False
                lblMandantGutachten.Enabled = False
                txt_mp_Gutachten.Enabled = False
                ' Without the Gutachten option, the project field follows PrConst.TORLALINVersion
                ' only.
                txtProjektSpez.Enabled = PrConst.TORLALINVersion
            End If

			'******************************************************************************************************************
			'Beamtenspezifische Anzeigen abhängig von Parameterdatei
			'******************************************************************************************************************
			cmb_mp_BundesLand.Visible = GlobalVars.glob_beamt
			lblBundesLand.Visible = GlobalVars.glob_beamt

			txtMandantAnrechGesRenteProz.Visible = GlobalVars.glob_beamt
			lblMandantAnrechGesRenteProz.Visible = GlobalVars.glob_beamt
			lblMandantAnrechGesRenteProzCapt.Visible = GlobalVars.glob_beamt
			txtMandantHRWert.Visible = GlobalVars.glob_beamt
			lblMandantHRWert.Visible = GlobalVars.glob_beamt
			lblMandantHRWertCapt.Visible = GlobalVars.glob_beamt


			hideModules(tbcRGModules, tabRGBeamtenrecht, GlobalVars.glob_beamt)

			' Revision mode locks the care-type group and the BV, import/export and BSS panels.
			' Further down it also disables reports and support.
			If GlobalVars.glob_Revision = True Then
				gbVersorgungsart.Enabled = False
				pnlBVAccess.Enabled = False
				pnlImpExp.Enabled = False
				pnlBSS.Enabled = False
			End If

			cmbRGJubi.Enabled = GlobalVars.glob_Jubilaeum
			chkJubiRatierlich.Enabled = GlobalVars.glob_Jubilaeum
			' Turning off the anniversary module also clears the pro-rata box, so no hidden choice
			' stays checked.
			If GlobalVars.glob_Jubilaeum = False Then chkJubiRatierlich.Checked = False
			' Three conditions must hold: the module flag, the save right and Planungsbaustein.exe
			' in the application folder. Because the last test uses AndAlso, the file is checked
			' only when both flags are True. Visible then copies Enabled, so the item is hidden
			' rather than greyed.
			mnuPlanungsBaustein.Enabled = GlobalVars.glob_Planungsbaustein And HPRSettings.berechtigungSpeichern AndAlso System.IO.File.Exists(GlobalVars.applicationPath & "\Planungsbaustein.exe")
			mnuPlanungsBaustein.Visible = mnuPlanungsBaustein.Enabled

			' For the listed customer codes the export menu is always hidden. For all others it
			' needs the save right and HPRExport.exe in the application folder.
			Select Case PrConst.customer
                Case "rennetia", "galrilor", "evvolix", "belvetec"
				mnuExportbaustein.Visible = False
			Case Else
                mnuExportbaustein.Visible = HPRSettings.berechtigungSpeichern AndAlso System.IO.File.Exists(GlobalVars.applicationPath & "\HPRExport.exe")
			End Select

			' Without salary scales, the "do not compute salary" option is forced on and every
			' control that would compute pay from career, allowance, pay group or family
			' supplement is disabled.
			If GlobalVars.glob_KEINE_Besoldung Then
				optRgfGehaltNichtErrechnen.Checked = True
				optRgfGehaltErrechnen.Enabled = False
				cmbLaufbahn.Enabled = False
				cmbZulage.Enabled = False
				cmbBesoldungsGruppe.Enabled = False
				cmbFamilienZuschlag.Enabled = False
			Else
				optRgfGehaltErrechnen.Enabled = True
				cmbLaufbahn.Enabled = True
				cmbZulage.Enabled = True
				cmbBesoldungsGruppe.Enabled = True
				cmbFamilienZuschlag.Enabled = True
			End If
		Catch excp As Exception
			' The message shows only the exception text, and execution continues with the code
			' after End Try.
			MsgBox("Fehler in Zeile 3011: " & excp.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try

		' These controls are hidden by default and shown only when age shifting is active and the
		' customer code is one of the three listed.
		cmbIEKVBWUmsetzung.Visible = False
		lblIEKVBWLogik.Visible = False
		lblIEKVBWGebJahr.Visible = False
		txtIEKVBWGebJahr.Visible = False
		If GlobalVars.glob_AltersVerschiebung AndAlso (PrConst.customer = "ZENLEZO" Or PrConst.customer = "RALDETO" Or PrConst.customer = "GALRILOR") Then
			cmbIEKVBWUmsetzung.Visible = True
			lblIEKVBWLogik.Visible = True
			lblIEKVBWGebJahr.Visible = True
			txtIEKVBWGebJahr.Visible = True
			cmbIEKVBWUmsetzung.Items.Clear()
			cmbIEKVBWUmsetzung.Items.Add("")
			cmbIEKVBWUmsetzung.Items.Add("ZENLEZO Amortisation")
			' The combo box text comes from the saved IELogik setting. The birth-year box falls
			' back to "1980" when IEText is empty.
			cmbIEKVBWUmsetzung.Text = My.Settings.IELogik

			If My.Settings.IEText <> "" Then
				txtIEKVBWGebJahr.Text = My.Settings.IEText
			Else
				txtIEKVBWGebJahr.Text = "1980"
			End If
		End If
		mnuRTmod.Enabled = GlobalVars.glob_RTModify

		If GlobalVars.isEntwUmgebung Then
			' In the development environment this runs on the system connection every time these
			' settings are applied.
			ImpExp.upgradeFldInfo(systemTabellen.hpr5SystemConn)
		End If

		' Access has no server login to change, so the password menu is disabled and relabelled.
		' On SQL Server, "SSPI" in the connection string means Windows integrated authentication,
		' which also leaves nothing to change here.
		If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
			mnuSQLServerChangePWD.Enabled = False
			mnuSQLServerChangePWD.Text = "Kennwort ändern - Access"
			mnuSQLKillDB.Enabled = False
		Else
			If GlobalVars.hpr5Conn.ConnStr.IndexOf("SSPI") > -1 Then
				mnuSQLServerChangePWD.Enabled = False
				mnuSQLServerChangePWD.Text = "Kennwort ändern - Windows Anmeldung"
			Else
				mnuSQLServerChangePWD.Enabled = True
				mnuSQLServerChangePWD.Text = "&Kennwort ändern"
			End If
			mnuSQLKillDB.Enabled = True
		End If
		' The delete menus are only ever made visible, for one customer code; for any other code
		' they keep their existing visibility.
		If PrConst.customer = "LANNEREN" Then
            mnuBestandDeleteMandanten.Visible = True
            mnuBestandDeletePersonen.Visible = True
            mnuBestandDeleteSep.Visible = True

        End If
		' The anniversary data menu is enabled by either anniversary flag, so anniversary-only
		' mode still reaches it.
		mnuSystemJubiDaten.Enabled = GlobalVars.glob_Jubilaeum Or GlobalVars.glob_NurJubi
		' The new-stock menu starts from whether Daten\bestand.hpr exists; later it is further
		' limited by the BestandOpen right, so this step must come first.
		If IO.File.Exists(GlobalVars.applicationPath & "\Daten\bestand.hpr") Then
			mnuACCNeuerBestand.Enabled = True
		Else
			mnuACCNeuerBestand.Enabled = False
		End If

		If GlobalVars.glob_7jahreZins Then


		End If
		' The e-file viewer's navigation, fit, rotate and zoom buttons appear only in the
		' development environment.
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
		' The e-file import box is always unchecked at start. Each import option below is enabled
		' only when its module is licensed.
		chkImpElAkte.Checked = False
		chkImpElAkte.Enabled = GlobalVars.option_gutachten
		chkImpRGBeih.Enabled = GlobalVars.glob_beih
		chkImpRGjubi.Enabled = GlobalVars.glob_Jubilaeum
		chkImpRGPrognose.Enabled = GlobalVars.glob_prognose
		mnuVektorenBerechnen.Enabled = HPRSettings.berechtigungSpeichern
		' This combines the file check made above with the open right. Example: the file exists
		' but berechtigungBestandOpen is False, so the menu ends disabled.
		mnuACCNeuerBestand.Enabled = mnuACCNeuerBestand.Enabled AndAlso HPRSettings.berechtigungBestandOpen
		mnuVekBerMandant.Enabled = HPRSettings.berechtigungSpeichern
		ctxMandantVektorenBerechnen.Enabled = HPRSettings.berechtigungSpeichern
		mnuBerechnungZA.Enabled = HPRSettings.berechtigungSpeichern
		mnuReports.Enabled = Not GlobalVars.glob_Revision
		mnuHilfeSupport.Enabled = Not GlobalVars.glob_Revision
		tlUpdate.Enabled = HPRSettings.berechtigungSpeichern

	End Sub
#End Region

End Class

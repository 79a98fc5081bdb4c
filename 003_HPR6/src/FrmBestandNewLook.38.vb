Option Explicit On
Imports System.IO
Imports System.Math
Imports System.Drawing.Printing
Imports System.Threading.Thread
Imports System.Runtime.InteropServices

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form


#Region " Member Variables"



#End Region

    Private Sub mnuTORLALINCheckIR_Click(sender As System.Object, e As System.EventArgs) Handles mnuTORLALINCheckIR.Click
        Dim alterImAktJahr As Single
        Dim ruhestandsRestlaufzeit As Single
        Dim werte As Collection
        Dim endBaustein As Single
        Dim anpassungsfaktor As Single
        Dim zusageJahr As Integer

        Try
            ' The retirement age is read from the calculation settings and falls back to 65 when
            ' none is stored.
            vmb.rgRenteAb = getDrRGa("RenteAb", 65) 'alterGrenze = 65
            bssTORLALIN.openBausteineMDS(hpr5Conn)
            ' The summed units are keyed by the person id text; keys read below are "aktjahr",
            ' "jahresBausteinAG" and "erworben".
            werte = bssTORLALIN.getSummBausteine(txtPersonId.Text)

            ' Only active persons are processed; for any other group the handler does nothing.
            If cmbPersonenGruppe.Text = "Aktive(r)" Then
                ' Age is the difference of calendar years only, so birth month and day are
                ' ignored.
                alterImAktJahr = werte("aktjahr") - CDate(txtGebDat.Text).Year
                anpassungsfaktor = TORLALIN.getRentenFaktor(alterImAktJahr)
                ' A zero factor would divide by zero, so the unit is then only scaled by 100.
                ' Example: jahresBausteinAG 500 and factor 125 give 500 * 100 / 125 = 400.
                If anpassungsfaktor <> 0 Then
                    endBaustein = werte("jahresBausteinAG") * 100 / anpassungsfaktor
                Else
                    endBaustein = werte("jahresBausteinAG") * 100
                End If


                ' In the year of first entry the unit covers only part of the year and is scaled
                ' up to twelve months. The remaining term is 13 minus the entry month, less half a
                ' month for entry after the 10th. Example: entry on 15 April gives 13 - 4 - 0.5 =
                ' 8.5 months, and 400 / 8.5 * 12 ≈ 564.7. The divisor is at least 0.5, because the
                ' month is at most 12.
                If werte("aktjahr") = CDate(txtDatumErstZugang.Text).Year Then
                    ruhestandsRestlaufzeit = 13 - CDate(txtDatumErstZugang.Text).Month
                    If CDate(txtDatumErstZugang.Text).Day > 10 Then
                        ruhestandsRestlaufzeit = ruhestandsRestlaufzeit - 0.5
                    End If
                    endBaustein = (endBaustein / ruhestandsRestlaufzeit) * 12
                End If

                ' Commitments dated after 31.12.2003 count from their own year; earlier ones count
                ' from the year of first entry.
                If CDate(txtDatumZusage.Text) > DateSerial(2003, 12, 31) Then
                    zusageJahr = CDate(txtDatumZusage.Text).Year
                Else
                    zusageJahr = CDate(txtDatumErstZugang.Text).Year
                End If


                ' When the units report -1 as the current year, the commitment year is passed in
                ' its place.
                If werte("aktjahr") = -1 Then
                    bssTORLALIN.getIrWert(CDate(txtGebDat.Text),
                                      rentenEintritt.getRenteAbmitAnhebung("G", "", txtGebDat.Text, cmbPersonenGruppe.Text, "", "", "", Nothing, False, New cache(), False),
                                      zusageJahr, werte("erworben"), endBaustein, zusageJahr, alterImAktJahr, True)
                Else
                    bssTORLALIN.getIrWert(CDate(txtGebDat.Text),
                                  rentenEintritt.getRenteAbmitAnhebung("G", "", txtGebDat.Text, cmbPersonenGruppe.Text, "", "", "", Nothing, False, New cache(), False),
                                  zusageJahr, werte("erworben"), endBaustein, werte("aktjahr"), alterImAktJahr, True)
                End If

            End If

        Catch ex As Exception
            ' Any date text that cannot be converted also ends here, so nothing is calculated.
            MsgBox("Fehler in Zeile 17944: " & ex.Message, vbInformation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub remoteBerechnen()
        Try
            '1 mandant selektieren
            alllowTabControlDeselect = True
            ' The info tab is selected with the deselect flag set, and the flag is reset right
            ' after.
            fillPnlInfo("Bestand")
            tbcRG.SelectTab(tabPageInfo)
            alllowTabControlDeselect = False
            pnlInfo.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom
            pnlInfo.Left = 0
            ' The panel fills the form height minus 65 pixels.
            pnlInfo.Height = Height - 65
            ' Calculation runs before printing; an exception in either one is shown and ends the
            ' run.
            berechnen()
            persTwZufPrintPR()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13794: " & ex.Message & vbNewLine & ex.StackTrace, vbInformation, "HPR Pensionsrückstellung")
        End Try


    End Sub

    ''' <summary>
    ''' The command must contain a '|'; the part after the first '|' is the database path. Without a
    ''' '|' the index 1 does not exist and the call throws.
    ''' </summary>
    Private Function remote(command As String) As Boolean
        ' The remote flag is set before anything else, even if no database is opened afterwards.
        isRemote = True
        Dim db As String

        db = command.Split("|"c)(1)

        ' An empty path or a missing file skips the run but still returns True. Only a failed
        ' start screen returns False.
        If db.Length > 0 Then
            If File.Exists(db) Then
                setDatabasesPath(db)
                openSYSTEMDatabases()
                If Not buildStartScreenRemote() Then Return False
                Show()
                ' These are cleared after the start screen is built, so the unattended calculation
                ' runs without the allowance, partial-retirement and anniversary parts, whatever
                ' the start screen set.
                glob_beih = False
                glob_atz = False
                glob_Jubilaeum = False
                remoteBerechnen()

            End If
        End If
        Return True
    End Function

    Private Function buildStartScreenRemote() As Boolean
        Dim lizStateShowMsg As Boolean = False
        ' Static, so the value survives between calls; it is reset below whenever the connection
        ' is Nothing, and the databases are then opened again.
        Static initDone As Boolean = False
        Try
            Cursor = Cursors.WaitCursor

            ' Hiding the menus and lists is best effort; failures are ignored.
            Try
                MenuStrip1.Visible = False
                ToolStrip1.Visible = False
                lstMandanten.Visible = False
                lstPersonen.Visible = False
            Catch ex As Exception

            End Try

            '------------------------------- checkingLicence -----------------------------------
            If isSimulationBWTab Then
                glob_atz = False
                glob_beih = False
                glob_Jubilaeum = False
            Else
                Try
                    Select Case checkLicence(licenceString)
                        ' A valid or demo licence continues; an invalid or expired licence opens
                        ' the licence tab and stops with False.
                        Case licenceState.ok
                        Case licenceState.demo
                        Case licenceState.ungültig
                            If txtLicence.Text.Length > 0 Then lblLicenceDescription.Text = "Diese Lizenz ist nicht gültig."
                            txtBenutzerFirma.Text = firma
                            txtBenutzerName.Text = registrierterBenutzerName
                            alllowTabControlDeselect = True
                            tbcRG.SelectTab(tabPageLizenz)
                            alllowTabControlDeselect = False
                            Cursor = Cursors.Default
                            Return False
                        Case licenceState.abgelaufen
                            lblLicenceDescription.ForeColor = Color.Red
                            lblLicenceDescription.Text = "Ihre Demolizenz ist abgelaufen." & vbNewLine _
                                     & "Bitte setzen Sie sich mit uns in Verbindung um eine Folgelizenz zu erhalten." & vbNewLine _
                                     & "Falls Sie bereits HPR gekauft haben tragen Sie hier Ihre erworbene Lizenz ein."
                            txtBenutzerFirma.Text = firma
                            txtBenutzerName.Text = registrierterBenutzerName
                            alllowTabControlDeselect = True
                            tbcRG.SelectTab(tabPageLizenz)
                            alllowTabControlDeselect = False
                            Cursor = Cursors.Default
                            Return False
                    End Select
                Catch ex As Exception
                    MsgBox("Fehler während der Lizenzprüfung: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try


            End If


            '------------------------------- openDatabases -----------------------------------

            If hpr5Conn Is Nothing Then initDone = False
            If Not initDone Then
                ' initDone stays False if opening fails, so the next call tries again.
                If Not openDatabases() Then Return False
                initDone = True
            End If


            '------------------------------- checkinPassword ----------------------------------
            Try
                fillCmbsWithConstants()
            Catch ex As Exception
                MsgBox("Fehler während des Füllens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            Try
                ' The password prompt is shown only until a correct entry has been made; a failed
                ' prompt stops start-up.
                If Not kennwortEingabeOk Then
                    If buildPnlKennwortAbfrage() = False Then Return False
                End If
            Catch ex As Exception
                MsgBox("Fehler während der Kennwortprüfung: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            '------------------------------- set globalVars -----------------------------------
            '------------------------------- getRechenstichtag,atz_time,renteAb75 wg. Heubeckline atz -----------------------------------
            ' --> checkDatabases
            '--> insert Datasets in Tables
            '--> copy distinct Namen from BestandTWBW to TestTable

            If initDone Then
                ' If the database account cannot be added, the whole application ends here.
                If addMyDbAccount() Then
                Else
                    End
                End If
                checkDatabases(hpr5Conn, -1)

                Try
                    rgInit(Nothing)
                    initSysPar(-1, Nothing)
                    Try
                        ' Runs after rgInit and initSysPar; failures here or in init45Dienstjahre
                        ' are ignored.
                        _modBundesland.init(getDrRGa("BundesLand", "Bund"), CDate(getDrRGa("Stichtag", defStichtag)))
                        init45Dienstjahre()
                    Catch ex As Exception

                    End Try
                    If isSimulationBWTab Then
                        rentenDynFJ = False
                        Text = "HPR - Berechnung Barwerttabelle"
                    End If
                Catch ex As Exception
                    MsgBox("Fehler während des Öffnens der Rechengrundlagen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

                '------------------------------- produce  List of Mandanten -----------------------------------
                '------------------------------- set all lstviews.columns -----------------------------------
                '------------------------------- lstMandanten.items.add(Mandant.name,Mandant.id -----------------------------------

                Try
                    buildLstViewColumns(lstMandanten)
                    mandantenFillLstVw()
                Catch ex As Exception
                    MsgBox("Fehler während des Aufbauens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

                strBewertung.Text = getAktVorlage()


            End If
            ' Remote layout: the info panel is moved onto the form, docked at the top, and the
            ' split view is hidden. The form is fixed at 700 x 1000.
            pnlInfo.Anchor = AnchorStyles.None
            pnlInfo.Parent = Me
            pnlInfo.Dock = DockStyle.Top
            SplitContainer1.Visible = False
            pnlInfo.Height = 950
            pnlInfo.BringToFront()
            Height = 1000
            Width = 700
            buildStartBerechtigungen()

            Show()
            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 0: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ' Runs on every exit, including the early returns above.
            ScreenWait(False, "")
        End Try
        ' Reached only after the outer catch.
        Return False
    End Function

    ''' <summary>
    ''' Under the EStG Teilwert method both fluctuation fields are always disabled and the
    ''' checkboxes keep their state. Otherwise only "Linear" enables end age and probability. The
    ''' checkboxes follow the licence flags for "nach Heubeck" and "Linear" and are disabled for
    ''' anything else.
    ''' </summary>
    Private Sub cmbFluktuation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFluktuation.SelectedIndexChanged
        '1. Teilwertverfahren keine Fluktuation
        '2. Heubeck
        '3. Linear
        Select Case cmbBewertungsVerfahren.Text
            Case "EStG Teilwertverfahren"
                txtRgFLukEndAlter.Enabled = False
                txtRgFlukWahrscheinlichkeit.Enabled = False
            Case Else
                Select Case cmbFluktuation.Text

                    Case "nach Heubeck"
                        txtRgFLukEndAlter.Enabled = False
                        txtRgFlukWahrscheinlichkeit.Enabled = False
                        chkRGFlukBeih.Enabled = glob_beih
                        chkRGFlukJubi.Enabled = glob_Jubilaeum
                    Case "Linear"
                        txtRgFLukEndAlter.Enabled = True
                        txtRgFlukWahrscheinlichkeit.Enabled = True
                        chkRGFlukBeih.Enabled = glob_beih
                        chkRGFlukJubi.Enabled = glob_Jubilaeum
                    Case Else
                        txtRgFLukEndAlter.Enabled = False
                        txtRgFlukWahrscheinlichkeit.Enabled = False
                        chkRGFlukBeih.Enabled = False
                        chkRGFlukJubi.Enabled = False
                End Select
        End Select
    End Sub

    Private Sub cmbRgBilmon_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbRgBilmon.SelectedValueChanged
        handleVTAlter()
    End Sub

    Private Sub txtRgBerech_STG_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtRgBerech_STG.TextChanged
        handleVTAlter()
    End Sub

    Sub handleVTAlter()
    End Sub
    
    Private Sub mnuProgAlleDelete_Click(sender As System.Object, e As System.EventArgs) Handles mnuProgAlleDelete.Click
        dgrPrognose.Rows.Clear()
    End Sub

    Private Sub mnuProgDelete_Click(sender As System.Object, e As System.EventArgs) Handles mnuProgDelete.Click
        If dgrPrognose.SelectedRows.Count = 1 Then
            dgrPrognose.Rows.Remove(dgrPrognose.SelectedRows(0))
        End If
    End Sub

    Private Sub mnuPersonSuchenZurListe_Click(sender As System.Object, e As System.EventArgs) Handles mnuPersonSuchenZurListe.Click
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPageInfo)
        alllowTabControlDeselect = False
    End Sub

    Private Sub mnuMandantBerechnZurListe_Click(sender As System.Object, e As System.EventArgs) Handles mnuMandantBerechnZurListe.Click
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPageInfo)
        alllowTabControlDeselect = False

    End Sub

    Private Sub mnuBestandBerechnenZurListe_Click(sender As System.Object, e As System.EventArgs) Handles mnuBestandBerechnenZurListe.Click
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPageInfo)
        alllowTabControlDeselect = False
    End Sub
    Private Sub setMnuInfolist()
        ' Every entry is disabled first; only the current list state enables one again. The two
        ' "anzeigen" states leave all three disabled.
        mnuBestandBerechnenZurListe.Enabled = False
        mnuMandantBerechnZurListe.Enabled = False
        mnuPersonSuchenZurListe.Enabled = False
        Select Case listenstatus

            Case "mandantenanzeigen"

            Case "personenanzeigen"

            Case "mandantberechnen", "bestandberechnen"
                mnuMandantBerechnZurListe.Enabled = True
                mnuBestandBerechnenZurListe.Enabled = True
            Case "personsuchen"
                mnuPersonSuchenZurListe.Enabled = True
        End Select

    End Sub

    Private Sub mnuMandant_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles mnuMandant.DropDownOpening
        setMnuInfolist()
    End Sub

    Private Sub Combo_RT_TextChanged(sender As System.Object, e As System.EventArgs) Handles Combo_RT.TextChanged
        handleTXTAltersverschiebung()
    End Sub

    Private Sub handleTXTAltersverschiebung()

        ' Enabled only for the tables Heubeck2018G and Heubeck2005G, and never under the Teilwert
        ' method. The method is compared without case, the table name with exact case.
        txtRgAltersVerschiebung.Enabled = False
        If Combo_RT.Text = "Heubeck2018G" Or Combo_RT.Text = "Heubeck2005G" Then
            If cmbBewertungsVerfahren.Text.ToLower <> "EStG Teilwertverfahren".ToLower Then
                txtRgAltersVerschiebung.Enabled = glob_AltersVerschiebung
            End If
        End If

    End Sub

    Private Sub fillCmbMntelVersorgung()
        ' The options depend on the valuation method; any other method leaves the list empty. The
        ' TORLALIN option is added last, and only in the TORLALIN version.
        cmbMntelVersorgung.Items.Clear()
        Select Case cmbBewertungsVerfahren.Text
            Case "HGB Anwartschaftsbarwertverfahren"
                cmbMntelVersorgung.Items.Add("Keine m/n-tel Kürzung")
                cmbMntelVersorgung.Items.Add("Kürzung nach m/n-tel ab Eintritt")
                cmbMntelVersorgung.Items.Add("Kürzung nach m/n-tel ab Zusage")
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel")
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel ab Zusage")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Eintritt")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Zusage")
                cmbMntelVersorgung.Items.Add("progressives m/n-tel ab Eintritt")
                cmbMntelVersorgung.Items.Add("Keine m/n-tel Kürzung (progressiv)")
                If TORLALINVersion Then cmbMntelVersorgung.Items.Add("degressives m/n-tel TORLALIN")
            Case "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel")
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel ab Zusage")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Eintritt")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Zusage")
                If TORLALINVersion Then cmbMntelVersorgung.Items.Add("degressives m/n-tel TORLALIN")
            Case "HGB Anwartschaftsbarwertverfahren (PUC)"
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel")
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel ab Zusage")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Eintritt")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Zusage")
                If TORLALINVersion Then cmbMntelVersorgung.Items.Add("degressives m/n-tel TORLALIN")

        End Select

    End Sub

    Private Sub cmdReportsVersioning_Click(sender As System.Object, e As System.EventArgs) Handles cmdReportsVersioning.Click
        saveReportVersioning(crx_lib & "\reports")
    End Sub

    Private Sub cmbLaufbahn_DropDown(sender As System.Object, e As System.EventArgs)
        checkBesoldung()
    End Sub

    Private Sub checkBesoldung()
        Select Case clsbundesland.name

            Case bundesLand(9)
                ' The first item is checked as a marker for all three, so they are never added
                ' twice or removed singly.
                If Not cmbZulage.Items.Contains("HVB bis 10.000 Einw.") Then
                    cmbZulage.Items.Add("HVB bis 10.000 Einw.")
                    cmbZulage.Items.Add("HVB ab 400.000 Einw.")
                    cmbZulage.Items.Add("Regionspräsident(in)")
                End If
            Case Else
                ' All other states drop the three items if they are present.
                If cmbZulage.Items.Contains("HVB bis 10.000 Einw.") Then
                    cmbZulage.Items.Remove("HVB bis 10.000 Einw.")
                    cmbZulage.Items.Remove("HVB ab 400.000 Einw.")
                    cmbZulage.Items.Remove("Regionspräsident(in)")
                End If
        End Select

    End Sub

    Private Sub txtArWert_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStgWert.Validating, txtIrWert.Validating, txtIrhWert.Validating, txtHrWert.Validating, txtArWert.Validating, txtArhWert.Validating
        Dim box As TextBox
        box = DirectCast(sender, TextBox)
        ' Only trims the text; validation is never cancelled.
        box.Text = Trim(box.Text)
    End Sub

    Private Sub txtVwWert_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRenteBis.Validating, txtRgfGehaltEingabe.Validating, txtBezStgWert.Validating, txtBezIrWert.Validating,
                            txtBezHrWert.Validating, txtBezArWert.Validating, txtVwWert.Validating, txtArRenDynProz.Validating, txtAnzZahlungen.Validating,
                          txtBeihilfePBetrag.Validating, txtBeihilfeVBetrag.Validating, txtPersonZinsFuss.Validating
        Dim box As TextBox
        box = DirectCast(sender, TextBox)
        ' Same as above: trim only, never cancel.
        box.Text = Trim(box.Text)
    End Sub

    ''' <summary>
    ''' Text starting with "(" gets the normal colour, taken from txtAnrSVJahre; any other text,
    ''' including empty text, turns red.
    ''' </summary>
    Private Sub mandantTextColor(c As Control)
        If c.Text.StartsWith("(") Then
            c.ForeColor = txtAnrSVJahre.ForeColor
        Else
            c.ForeColor = Color.Red
        End If

    End Sub

    Private Sub cmbMandantBewertungsverfahren_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbMandantBewertungsverfahren.TextChanged
        mandantTextColor(cmbMandantBewertungsverfahren)
    End Sub

    Private Sub cmb_mp_BilMon_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_mp_BilMon.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantZinsVers_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantZinsVers.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantZinsBH_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantZinsBH.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantZinsATZ_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantZinsATZ.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantRenteAb_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantRenteAb.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantWaisenEA_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantWaisenEA.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantAnzRen_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantAnzRen.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub cmb_mp_BundesLand_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmb_mp_BundesLand.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantAnrechGesRenteProz_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantAnrechGesRenteProz.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantHRWert_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantHRWert.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txt_mp_Gutachten_TextChanged(sender As System.Object, e As System.EventArgs) Handles txt_mp_Gutachten.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub cmbMandantFinBeg_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbMandantFinBeg.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub mnuRTmod_Click(sender As System.Object, e As System.EventArgs) Handles mnuRTmod.Click
        ' Unsaved person changes are flagged before the tab switch, and only when the person tab
        ' is open and saving is allowed.
        If tbcRG.SelectedTab Is tabPersonenDaten Then
            If berechtigungSpeichern Then
                If isPersonChanged() Then
                    showRGinterim = True
                    personIsDirty = True
                End If
            End If
        End If
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabRTMod)
        alllowTabControlDeselect = False

    End Sub

    Private Sub fillPnlRTmod()

        ' The factors default to "1"; yx and the age shift default to "0"; the projection end
        ' defaults to empty.
        txtRTmodqxaa.Text = getSysPar("RTmodqxaa", "1")
        txtRTmodix.Text = getSysPar("RTmodIX", "1")
        txtRTmodsx.Text = getSysPar("RTmodsx", "1")
        txtRTmodqxi.Text = getSysPar("RTmodqxi", "1")
        txtRtModhx.Text = getSysPar("RTmodhx", "1")
        txtRtModqxr.Text = getSysPar("RTmodqxr", "1")
        txtRtModqxw.Text = getSysPar("RTmodqxw", "1")
        txtRtModyx.Text = getSysPar("RTmodyx", "0")
        txtRTAltersverschiebung.Text = getSysPar("altersverschiebung", "0")
        txtModRtProjektionEnde.Text = getSysPar("RTEndeProjektion", "")

    End Sub

End Class

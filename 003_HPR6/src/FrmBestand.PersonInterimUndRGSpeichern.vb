' Fills the person panel of FrmBestand and saves the calculation settings (Rechengrundlagen) from
' the settings controls. fillPnlPersonInterim loads the person row and the client row (Mandant).
' It writes defaults into the form fields, wrapped in parentheses, only where a field is empty or
' already shows a parenthesized value; text without parentheses counts as an explicit entry and is
' left alone. saveRG validates with plausiRG, writes each control's value into rechengrundlagen
' under a fixed key, and then persists the settings. The two KeyPress handlers limit text boxes to
' numeric input.
Imports HPR6.APIs

Partial Class FrmBestand
    Inherits Form


    ''' <summary>
    ''' Missing rows are handled in two ways. An unknown id leaves drPers as Nothing, and the method
    ''' returns early. Errors in the first Try are reported and do not stop the second Try, which
    ''' shows or hides the Verteilung tab.
    ''' </summary>
    Private Sub fillPnlPersonInterim(ByVal  id As Long)

        ' rg is shared: setBewertungsverfahren and fillPnlPersonBeih both receive this same cache
        ' instance.
        Dim rg As New cache
        Dim mids As New Collection
        Dim drPers As DataRow
        Dim drMan As DataRow = Nothing
        Dim dtPers As DataTable
        Dim mDS As clsMultiDS

        Dim mid As Long = -1

        Try
            Dim sql As String = "select * from Person where id = " & id
            mDS = New clsMultiDS(sql, "Person", GlobalVars.hpr5Conn)
            dtPers = mDS.dataTable("Person")
            If dtPers.Rows.Count > 0 Then
                drPers = dtPers.Rows(0)
            Else
                drPers = Nothing
            End If

            ' The client id comes from the person's MID column when the person exists. It falls
            ' back to the Tag of the first selected client in lstMandanten, and it stays -1 if
            ' neither is available.
            If id > -1 AndAlso dtPers.Rows.Count > 0 Then
                mid = dtPers.Rows(0)("MID")
            End If

            If mid = -1 AndAlso lstMandanten.SelectedItems.Count > 0 Then
                mid = lstMandanten.SelectedItems(0).Tag
            End If

            ' drMan is assigned only here. The default blocks further down read client columns
            ' from it, so with mid = -1 they run into the Catch.
            If mid > -1 Then
                mDS.add("Select * from Mandant where Id=" & mid, "Mandant")
                drMan = mDS.dataTable("mandant").Rows(0)
            End If


            ' This runs before the early exit, so it is still called, with mid, when the person
            ' row is missing.
            rechengrundlagen.setBewertungsverfahren(mid, rg)

            If drPers Is Nothing Then
                Exit Sub
            End If


            ' When both retirement-age boxes hold explicit values (non-empty, no leading
            ' parenthesis), the whole derivation block is skipped and the entries stay as typed.
            If Not txtRenteAb.Text.StartsWith("(") Then
                If Not txtBezRenteAb.Text.StartsWith("(") Then
                    If txtRenteAb.Text.Trim <> "" Then
                        If txtBezRenteAb.Text.Trim <> "" Then GoTo überspringen_rente
                    End If
                End If
            End If


            ' The & operator binds tighter than =, so "0" & value is converted to a number. DBNull
            ' gives "0", which equals 0 and triggers derivation; a stored 65 gives "065", which is
            ' 65 and goes to the Else branch.
            If "0" & drPers("renteab") = 0 Then

                vmb.rgRenteAb = rechengrundlagen.getDrRGa("RenteAb", 65)

                vma.fn_buf_ktab(cmbVersorgungsart.Text, mdsPersonen.dataTable("person").Rows(0), mdsPersonen.dataTable("PersTZ").Select("persid>-1"), txtGebDat.Text)

                ' Each column is concatenated with "" so that DBNull arrives as an empty string.
                ' KuerzErrechnen is passed without this conversion.
                vmb.buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung(drPers("RenteAb") & "", drPers("MID") & "", drPers("gebdat") & "", drPers("Personengruppe") & "", drPers("zulage") & "", drPers("DatumErstZugang") & "", drPers("laufbahn") & "", vmb.buf_ktab, drPers("KuerzErrechnen"), New cache, vmb.isBeamtenVersorgung)
                ' Only fields still showing a derived default, or empty, are overwritten.
                If txtRenteAb.Text.StartsWith("(") Or txtRenteAb.Text.Trim = "" Then
                    txtRenteAb.Text = "(" & vmb.buf_Altersrente_ab & ")"
                End If
                If txtBezRenteAb.Text.StartsWith("(") Or txtBezRenteAb.Text.Trim = "" Then
                    txtBezRenteAb.Text = "(" & vmb.buf_Altersrente_ab & ")"
                End If
            Else
                ' A stored retirement age is shown without parentheses in both boxes. Because of
                ' that, the check above treats it as an explicit value on later calls.
                vmb.buf_Altersrente_ab = drPers("renteab")
                txtRenteAb.Text = drPers("RenteAb") & ""
                txtBezRenteAb.Text = drPers("RenteAb") & ""
            End If

überspringen_rente:

            ' The "0" prefix turns a DBNull amount into "0" before it is handed to
            ' fillPnlPersonBeih.
            Call fillPnlPersonBeih(drPers("Geschlecht") & "", "0" & drPers("BeihilfeVBetrag"), "0" & drPers("BeihilfePBetrag"), rg)

            If cmbFinanzierungsBeginn.Text.StartsWith("(") Or cmbFinanzierungsBeginn.Text.Trim = "" Then

                cmbFinanzierungsBeginn.Text = "(" & rechengrundlagen.getSettetRG("FBegGrundlage", "EStG") & ")"
            End If


            If txtRenteBis.Text.StartsWith("(") Or txtRenteBis.Text.Trim = "" Then

                ' For the orphan end age (WaisenEndAlter), the client value takes priority. Only a
                ' DBNull client column falls back to the setting, which is called with 0 as the
                ' second argument.
                If IsDBNull(drMan("WaisenEndAlter")) Then
                    txtRenteBis.Text = "(" & rechengrundlagen.getSettetRG("WaisenEndAlter", 0) & ")"
                Else
                    txtRenteBis.Text = "(" & drMan("WaisenEndAlter") & ")"
                End If
            End If

            If txtArRenDynProz.Text.StartsWith("(") Or txtArRenDynProz.Text.Trim = "" Then
                txtArRenDynProz.Text = "(" & rechengrundlagen.getSettetRG("Rententrend", "0") & ")"
            End If


            If txtAnrSVProzent.Text.StartsWith("(") Or txtAnrSVProzent.Text.Trim = "" Then
                ' The same client-before-setting order applies here, with 100 passed as the second
                ' argument.
                If IsDBNull(drMan("AnrSVProzent")) Then
                    txtAnrSVProzent.Text = "(" & rechengrundlagen.getSettetRG("AnrSVProzent", 100) & ")"
                Else
                    txtAnrSVProzent.Text = "(" & drMan("AnrSVProzent") & ")"
                End If
            End If

            If txtHrWertBeamte.Text.StartsWith("(") Or txtHrWertBeamte.Text.Trim = "" Then

                ' Without a client value, the HrWert field is filled from the setting only when
                ' glob_beamt is set. Otherwise it is cleared, and an empty field qualifies for
                ' refilling on the next call.
                If IsDBNull(drMan("HrWert")) Then
                    If glob_beamt Then
                        txtHrWertBeamte.Text = "(" & rechengrundlagen.getSettetRG("HrWert", 60) & ")"
                    Else
                        txtHrWertBeamte.Text = ""
                    End If
                Else
                    txtHrWertBeamte.Text = "(" & drMan("HrWert") & ")"
                End If
            End If

            If txtAnzZahlungen.Text.StartsWith("(") Or txtAnzZahlungen.Text.Trim = "" Then
                ' A Kapitalzusage always shows one payment, whatever is stored.
                If cmbVersorgungsart.Text = "Kapitalzusage" Then
                    txtAnzZahlungen.Text = "(1)"
                Else
                    ' For other supply types, the order is person value, then client value, then
                    ' setting with 13 as the second argument. A person value of 12 is shown as
                    ' plain "12" and counts as explicit; a client value of 12 is shown as "(12)".
                    If IsDBNull(drPers("AnzZahlungen")) Or "0" & drPers("AnzZahlungen") = 0 Then
                        If IsDBNull(drMan("AnzZahlungen")) Or drMan("AnzZahlungen") & "" = "0" Then
                            txtAnzZahlungen.Text = "(" & rechengrundlagen.getSettetRG("AnzZahlungen", 13) & ")"
                        Else
                            txtAnzZahlungen.Text = "(" & drMan("AnzZahlungen") & ")"
                        End If

                    Else

                        txtAnzZahlungen.Text = drPers("AnzZahlungen")
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

        '29.8.06
        Try
            ' The Verteilung tab is hidden first and added back only when persErg2 has a row with
            ' at least one of the three result columns filled.
            hideTab(tabVerteilung)
            grpPersonenDaten.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

            If mdsPersonen.dataTable("persErg2").Rows.Count > 0 Then
                Dim drPe As DataRow = mdsPersonen.dataTable("persErg2").Rows(0)
                If drPe("ergStichtag18") IsNot DBNull.Value Or drPe("erg2018") IsNot DBNull.Value Or drPe("erg2005") IsNot DBNull.Value Then
                    addTab(tabVerteilung)
                    grpPersonenDaten.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                    ' A missing transition date is written into the in-memory persErg2 row. It
                    ' uses year 2018 with the month and day of the calculation date, so a
                    ' calculation date of 31.12.2023 gives 31.12.2018.
                    If drPe("ergStichtag18") Is DBNull.Value Then drPe("ergStichtag18") = DateSerial(2018, vmb.rgBerechnungsStichTag.Month, vmb.rgBerechnungsStichTag.Day)
                    txtUbergangsJahr.Text = drPe("ergStichtag18")

                    ' Filled values are formatted through numToText with "JN" and 1; empty columns
                    ' clear the text box.
                    If "" & drPe("erg2005") <> "" Then txtTWUbergang.Text = numToText("" & drPe("erg2005"), "JN", 1) Else txtTWUbergang.Text = ""

                    If "" & drPe("erg2018") <> "" Then txtTWFolgejahr.Text = numToText("" & drPe("erg2018"), "JN", 1) Else txtTWFolgejahr.Text = ""
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try


    End Sub


    ''' <summary>
    ''' The Bewertungsverfahren text is captured before validation. If plausiRG fails, nothing is
    ''' written.
    ''' </summary>
    Private Function saveRG() As Boolean
        Dim tempBewDummy As String = cmbBewertungsVerfahren.Text

        If Not plausiRG() Then
            Return "False"
        End If

        rechengrundlagen.setBewertungsverfahren(tempBewDummy)

        ' The month list is zero-based while the stored value starts at 1: the first entry is
        ' stored as 1, and no selection (-1) is stored as 0.
        rechengrundlagen.setSettedRG("BilMon", cmbRgBilmon.SelectedIndex + 1)

        rechengrundlagen.setSettedRG("ATZVariante", cmbRgATZBerech.Text)

        If glob_Jubilaeum Then

            rechengrundlagen.setSettedRG("VarianteJubi", cmbRGJubi.Text)
            rechengrundlagen.setSettedRG("JubiRatierlich", chkJubiRatierlich.Checked)
        Else
            rechengrundlagen.setSettedRG("JubiRatierlich", "False")
        End If


        ' Only the exact text "EStG Teilwertverfahren" selects the EStG interest basis; any other
        ' method is stored as "individuell".
        If cmbBewertungsVerfahren.Text = "EStG Teilwertverfahren" Then
            rechengrundlagen.setSettedRG("Zinsgrundlage", "EStG")
        Else
            rechengrundlagen.setSettedRG("Zinsgrundlage", "individuell")
        End If

        ' The civil-servant settings (Renend, Bundesland, SV offset, HrWert, GRV, FWB age,
        ' Amtszeit) are written only under glob_beamt. Otherwise the values already held in
        ' rechengrundlagen are kept.
        If glob_beamt Then

            rechengrundlagen.setSettedRG("MindestVersbeachten", chkMindestversorgung.Checked)
            'Rentner: Endalter
            If PrConst.showRentnerEndalter Then
                rechengrundlagen.setSettedRG("Renend", Berech_RentEnd.Text)
            End If


            rechengrundlagen.setSettedRG("BundesLand", cmbRGBundesLand.Text)


            rechengrundlagen.setSettedRG("SVAnrechEUR", Berech_MaxAnrRente_EUR.Text.Trim)
            rechengrundlagen.setSettedRG("AnrSVProzent", Berech_AnrSV.Text.Trim)
            rechengrundlagen.setSettedRG("HrWert", berech_hblproz.Text)

            rechengrundlagen.setSettedRG("ErmittlungGRV", cmbErmittlungGRV.Text.Trim)
            rechengrundlagen.setSettedRG("RenteAbFWB", txtRgEndalterFWB.Text.Trim)


            rechengrundlagen.setSettedRG("Amtszeitregelung", chkRGAmtszeitBeachten.Checked)
        End If


        rechengrundlagen.setSettedRG("DomiAnr", optDominanzAnrechnung.Checked)
        rechengrundlagen.setSettedRG("DomiZus", optDominanzEintritt.Checked)
        rechengrundlagen.setSettedRG("ratierlich", chkEhemAktiveBereitsRatierlich.Checked)
        rechengrundlagen.setSettedRG("Stichtag", txtRgBerech_STG.Text.Trim)
        rechengrundlagen.setSettedRG("RenteAb", Berech_AktEnd.Text.Trim)
        rechengrundlagen.setSettedRG("WaisenEndAlter", Berech_WaiEnd.Text.Trim)
        rechengrundlagen.setSettedRG("RechnungsZinsVers", txtZinsVers.Text.Trim)
        rechengrundlagen.setSettedRG("RechnungsZins2", txtRGZinsVers2.Text.Trim)
        rechengrundlagen.setSettedRG("RechnungsZinsBH", txtZinsBH.Text.Trim)
        rechengrundlagen.setSettedRG("RechnungsZinsATZ", txtZinsATZ.Text.Trim)
        rechengrundlagen.setSettedRG("RechnungsZinsJubi", txtZinsJubi.Text.Trim)
        ' A hidden fluctuation panel stores "Keine" regardless of the combo box text.
        If pnlRgFluktuation.Visible = True Then
            rechengrundlagen.setSettedRG("FluktuationVariante", Me.cmbFluktuation.Text)
        Else
            rechengrundlagen.setSettedRG("FluktuationVariante", "Keine")
        End If
        rechengrundlagen.setSettedRG("FBegGrundlage", cmbfbeg.Text)
        rechengrundlagen.setSettedRG("RDynZeitpunkt", cmbdynart.Text.Trim)
        rechengrundlagen.setSettedRG("AnspGewErstJ", cmbanspgew.Text.Trim)
        rechengrundlagen.setSettedRG("FBeginn", fbeginn.Text.Trim)

        ' The Boolean Checked is compared with the string "True", which Visual Basic converts for
        ' the comparison. Checked stores "genau", otherwise "vt".
        If opt_genauesalter.Checked = "True" Then
            rechengrundlagen.setSettedRG("Altersgenauigkeit", "genau")
        Else
            rechengrundlagen.setSettedRG("Altersgenauigkeit", "vt")
        End If

        rechengrundlagen.setSettedRG("Richttafel", Combo_RT.Text.Trim)

        ' The same RUFaktor value is written when either flag is set.
        If GlobalVars.option_gutachten Then
            rechengrundlagen.setSettedRG("RUFaktor", txtProjektSpez.Text.Trim)
        ElseIf PrConst.TORLALINVersion Then
            rechengrundlagen.setSettedRG("RUFaktor", txtProjektSpez.Text.Trim)
        End If

        rechengrundlagen.setSettedRG("AnzZahlungen", berech_anzren.Text.Trim)

        ' The Beihilfe tariff is written only when the combo is enabled and not blank; otherwise
        ' the earlier tariff stays.
        If GlobalVars.glob_beih AndAlso cmbRgBeihilfetarif.Enabled AndAlso cmbRgBeihilfetarif.Text.Trim <> "" Then
            rechengrundlagen.setSettedRG("BeihTarif", cmbRgBeihilfetarif.Text.Trim)
        End If

        ' An empty trend box is set to "0" on screen before being stored, so the screen and the
        ' stored value match.
        If txtRGBilmogRententrend.Text.Trim = "" Then txtRGBilmogRententrend.Text = "0"
        rechengrundlagen.setSettedRG("Rententrend", txtRGBilmogRententrend.Text.Trim)

        If txtRGBilmogGehaltstrend.Text.Trim = "" Then txtRGBilmogGehaltstrend.Text = "0"
        rechengrundlagen.setSettedRG("Gehaltstrend", txtRGBilmogGehaltstrend.Text.Trim)


        rechengrundlagen.setSettedRG("ghTrendJubi", chkGehaltsTrendJubi.Checked)
        rechengrundlagen.setSettedRG("ghTrendATZ", chkGehaltstrendATZ.Checked)
        rechengrundlagen.setSettedRG("ghTrendEhAktive", chkRgGhEhAktive.Checked)
        rechengrundlagen.setSettedRG("ghTrendTechnRentner", chkRgGhTechRentner.Checked)
        rechengrundlagen.setSettedRG("ghTrendBeih", chkTrendBeih.Checked)


        ' Each m/n-tel choice maps to three settings: bilmogRatierlich, degressivesmntel and
        ' mntelVerfahren. For example, "Kürzung nach m/n-tel ab Zusage" gives False, False and its
        ' own name. A text that matches no Case writes none of the three, so the earlier values
        ' stay.
        If cmbMntelVersorgung.Enabled Then
            Select Case cmbMntelVersorgung.Text
                Case "Keine m/n-tel Kürzung"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "True")
                    rechengrundlagen.setSettedRG("degressivesmntel", "False")
                    rechengrundlagen.setSettedRG("mntelVerfahren", "")
                Case "Kürzung nach m/n-tel ab Eintritt"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "False")
                    rechengrundlagen.setSettedRG("degressivesmntel", "False")
                    rechengrundlagen.setSettedRG("mntelVerfahren", "")
                Case "Kürzung nach degressivem m/n-tel"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "False")
                    rechengrundlagen.setSettedRG("degressivesmntel", "True")
                    rechengrundlagen.setSettedRG("mntelVerfahren", "")
                Case "degressives m/n-tel TORLALIN"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "False")
                    rechengrundlagen.setSettedRG("degressivesmntel", "True")
                    rechengrundlagen.setSettedRG("mntelVerfahren", "degressives m/n-tel TORLALIN")
                Case "progressives m/n-tel", "progressives m/n-tel ab Eintritt"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "False")
                    rechengrundlagen.setSettedRG("degressivesmntel", "True")

                    rechengrundlagen.setSettedRG("mntelVerfahren", "progressives m/n-tel ab Eintritt")
                Case "Keine m/n-tel Kürzung (progressiv)"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "False")
                    rechengrundlagen.setSettedRG("degressivesmntel", "True")
                    rechengrundlagen.setSettedRG("mntelVerfahren", "Keine m/n-tel Kürzung (progressiv)")
                Case "Kürzung nach degressivem m/n-tel ab Zusage"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "False")
                    rechengrundlagen.setSettedRG("degressivesmntel", "True")
                    rechengrundlagen.setSettedRG("mntelVerfahren", "Kürzung nach degressivem m/n-tel ab Zusage")
                Case "Kürzung nach m/n-tel ab Zusage"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "False")

                    rechengrundlagen.setSettedRG("degressivesmntel", "False")
                    rechengrundlagen.setSettedRG("mntelVerfahren", "Kürzung nach m/n-tel ab Zusage")

                Case "Dienstzeitaufwand (CSC) ab Eintritt"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "False")
                    rechengrundlagen.setSettedRG("degressivesmntel", "False")
                    rechengrundlagen.setSettedRG("mntelVerfahren", "Dienstzeitaufwand (CSC) ab Eintritt")
                Case "Dienstzeitaufwand (CSC) ab Zusage"
                    rechengrundlagen.setSettedRG("bilmogRatierlich", "False")
                    rechengrundlagen.setSettedRG("degressivesmntel", "False")
                    rechengrundlagen.setSettedRG("mntelVerfahren", "Dienstzeitaufwand (CSC) ab Zusage")

            End Select
        Else
            ' With the combo disabled, a fixed combination is stored: not ratable, degressive, and
            ' no named method.
            rechengrundlagen.setSettedRG("bilmogRatierlich", "False")
            rechengrundlagen.setSettedRG("degressivesmntel", "True")
            rechengrundlagen.setSettedRG("mntelVerfahren", "")
        End If
        rechengrundlagen.setSettedRG("mntelBeih", chkRgmntelBeih.Checked)


        rechengrundlagen.setSettedRG("ATZAbfindung", chkRgATZAbfindung.Checked)


        rechengrundlagen.setSettedRG("ghTrendKap", chkRgGHKapital.Checked)
        rechengrundlagen.setSettedRG("flEndAlter", txtRgFLukEndAlter.Text)
        rechengrundlagen.setSettedRG("flWert", txtRgFlukWahrscheinlichkeit.Text)

        If glob_beamt Then rechengrundlagen.setSettedRG("besTab", cmbBesTabelle.Text)

        rechengrundlagen.setSettedRG("flukBeih", chkRGFlukBeih.Checked)
        rechengrundlagen.setSettedRG("flukJubi", chkRGFlukJubi.Checked)

        rechengrundlagen.setSettedRG("rente45DJ", chkRG45Dienstjahre.Checked)
        rechengrundlagen.setSettedRG("rente45DJneu", cmbRG45Dienstjahre.SelectedValue & "")

        ' The age shift goes into the system parameters (sysparFNC), not rechengrundlagen.
        ' Non-numeric input is stored as "0".
        If glob_AltersVerschiebung Then
            If IsNumeric(txtRgAltersVerschiebung.Text) Then
                sysparFNC.setSysPar("altersVerschiebung", txtRgAltersVerschiebung.Text)
            Else
                sysparFNC.setSysPar("altersVerschiebung", "0")
            End If
        End If

        rechengrundlagen.setSettedRG("RentenEinIR", chkRentenEinIR.Checked)

        HPRSettings.setAktVorlage(cmbBewertungsVerfahren.Text)

        Try

            ' Errors from the date conversion or the state init are reported. The Finally block
            ' still stores Verteilung.
            If glob_beamt Then
                ' CDate parses the calculation-date text, and this state init runs only for
                ' glob_beamt.
                _modBundesland.init(cmbRGBundesLand.Text, CDate(txtRgBerech_STG.Text))
                _45Dienstjahre.init45Dienstjahre()
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            rechengrundlagen.setSettedRG("Verteilung", chkRGVerteilung.Checked)
        End Try

        ' Comparison operators group left to right, so this reads ((server = ACCESS) = False) Or
        ' glob_ErfassungsClient. The settings are saved to the database when the server is not
        ' Access, or on an entry client (ErfassungsClient).
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS = False Or glob_ErfassungsClient Then rechengrundlagen.saveRGToDB()
        ' System parameters, including altersVerschiebung, are written out only on an entry
        ' client.
        If glob_ErfassungsClient Then sysparFNC.saveSysPar()
        rechengrundlagen.resetBewertungsverfahren()

        show_msg("Rechengrundlagen gespeichert.", Nothing, "False", MsgBoxStyle.Exclamation)

        Return "True"
    End Function

    ''' <summary>
    ''' The toolbar button delegates to save().
    ''' </summary>
    Private Sub toolSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolSave.Click
        save()
    End Sub

    Private Sub txtHrRenDynProz_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Allows digits, comma, period, backspace, Ctrl+V (22) and Ctrl+C (3). Any other key is suppressed.
        If ("1234567890,." & ChrW(Keys.Back) & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then e.Handled = True

    End Sub


    ''' <summary>
    ''' Uses the same filter as txtHrRenDynProz_KeyPress. ChrW(24), Ctrl+X, is accepted in both
    ''' handlers.
    ''' </summary>
    Private Sub txtATZBetrag_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If ("1234567890,." & ChrW(Keys.Back) & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then e.Handled = True
    End Sub


End Class

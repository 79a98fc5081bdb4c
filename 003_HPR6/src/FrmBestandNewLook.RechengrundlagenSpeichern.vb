' Fills the interim person panel with default calculation bases, saves the form's calculation
' bases, and handles two toolbar buttons. fillPnlPersonInterim loads the person row and its client
' (Mandant) row into one clsMultiDS and sets the valuation method for that client. It then fills
' each empty or parenthesised field with a default, taken first from the person, then the client,
' then the stored setting. Text in parentheses marks a computed default that may be replaced;
' plain text is a user or database value and is kept. saveRG checks input with plausiRG, calls
' setBewertungsverfahren, writes every control through setSettedRG, saves to the database unless
' the server is Access, and finally calls resetBewertungsverfahren.
Imports DynamicDotNetTWAIN.DynamicDotNetTWAINTypes
Imports System.Math
Imports System.data
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine


Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The client id comes from the person's MID column if the person exists, otherwise from the
    ''' first selected client in lstMandanten. It stays -1 if neither is available. The whole method
    ''' runs in two separate Try blocks, so an error while filling defaults still lets the
    ''' transition-module part run.
    ''' </summary>
    Private Sub fillPnlPersonInterim(ByVal id As Long)
        Dim dr As DataRow = Nothing
        Dim cacheObj As New HPR6.cache
        Dim mandantid As Long = -1
        Dim persGruppen As New Collection
        Dim drMandant As DataRow = Nothing
        Try
            Dim mdsPersonInterim As clsMultiDS
            ' The id is a Long, so the concatenated query holds only a number; -1 finds no row and
            ' means a new person.
            Dim sql As String = "select * from Person where id = " & id

            mdsPersonInterim = New clsMultiDS(sql, "Person", hpr5Conn, False, Nothing, True)

            Dim dtPers As DataTable = mdsPersonInterim.DataTable("Person")
            ' An empty result leaves dr as Nothing, which later ends the method after the
            ' valuation method has been set.
            If dtPers.Rows.Count > 0 Then
                dr = dtPers.Rows(0)
            Else ' Personendaten neu anfügen:
                dr = Nothing
            End If

            ' Only an existing person with a row can supply the client id; for id -1 the list
            ' selection is the only source.
            If id > -1 Then
                If dtPers.Rows.Count > 0 Then
                    mandantid = dtPers.Rows(0)("MID")
                End If
            End If
            ' With no person row and no selected client, mandantid stays -1, drMandant stays
            ' Nothing and no client row is loaded.
            If mandantid = -1 Then
                If lstMandanten.SelectedItems.Count > 0 Then
                    mandantid = lstMandanten.SelectedItems(0).Tag
                End If
            End If
            'Rechengrundlagen des Mandanten auslesen:

            If mandantid > -1 Then
                Dim sqlMandant As String = "Select * from Mandant where Id=" & mandantid
                ' The client table is added to the same clsMultiDS, so both tables share one data
                ' set for this method.
                mdsPersonInterim.add(sqlMandant, "Mandant", False, Nothing, True)

                ' Rows(0) needs the client to exist; an empty result raises an exception that the
                ' first Catch reports.
                drMandant = mdsPersonInterim.dataTable("mandant").Rows(0)
            End If
            ' Runs before the early exit, so the valuation method is set for a new person as well,
            ' even with mandantid -1.
            rechengrundlagen.setBewertungsverfahren(mandantid, cacheObj)

            ' Exit Sub leaves the whole method, so for a new person neither the defaults nor the
            ' transition-module block below run.
            If dr Is Nothing Then
                Exit Sub
            End If
            'Fehlende Prognosedaten (RenteAb etc. ) einfügen

            If Not txtRenteAb.Text.StartsWith("(") Then
                If Not txtBezRenteAb.Text.StartsWith("(") Then
                    If txtRenteAb.Text.Trim = "" Then
                        GoTo Weiter1
                    End If
                    If txtBezRenteAb.Text.Trim = "" Then
                        GoTo Weiter1
                    End If
                    GoTo Weiter1Comp
                End If
            End If
Weiter1:

            ' Prefixing "0" turns DBNull into "0" and 63 into "063"; comparing with 0 converts
            ' back to a number. So a null or 0 age triggers the computation, and 63 (read as 63)
            ' does not.
            If "0" & dr("renteab") = 0 Then
                rgRenteAb = getDrRGa("RenteAb", 65)
                ' Works on the form's own mdsPersonen data, not the interim set, and is called
                ' before buf_ktab is passed on the next line.
                fn_buf_ktab(cmbVersorgungsart.Text, mdsPersonen.DataTable("person").Rows(0), mdsPersonen.DataTable("PersTZ").Select("persid>-1"), txtGebDat.Text)
                ' Each "" & prefix turns a DBNull column into an empty string; KuerzErrechnen is
                ' passed as the raw column value.
                buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung("" & dr("RenteAb"), "" & dr("MID"), "" & dr("gebdat"), "" & dr("Personengruppe"), "" & dr("zulage"), "" & dr("DatumErstZugang"), "" & dr("laufbahn"), buf_ktab, dr("KuerzErrechnen"), New HPR6.cache, isBeamtenVersorgung)
                ' Only fields still showing a parenthesised default, or empty, are overwritten. A
                ' value the user typed is kept.
                If txtRenteAb.Text.StartsWith("(") Or txtRenteAb.Text.Trim = "" Then
                    ' The computed age is wrapped in parentheses so a later call recognises it as
                    ' a default and may replace it.
                    txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                End If
                If txtBezRenteAb.Text.StartsWith("(") Or txtBezRenteAb.Text.Trim = "" Then
                    txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                End If
            Else
                'für Beamte Rente ab jeweils aus DB bestimmen lassen, 9.6.2011

                buf_Altersrente_ab = dr("renteab")
                ' The stored age is written without parentheses, so the skip test above treats it
                ' as a fixed value on the next fill.
                txtRenteAb.Text = "" & dr("RenteAb")
                txtBezRenteAb.Text = "" & dr("RenteAb")
            End If
Weiter1Comp:

            '***************  Beih.:

Beihilfe:
            ' The "0" prefix turns null allowance amounts into "0" before they are passed on.
            fillPnlPersonBeih("" & dr("Geschlecht"), "0" & dr("BeihilfeVBetrag"), "0" & dr("BeihilfePBetrag"), cacheObj)
            ' The stored setting is used with "EStG" as second argument; the result is
            ' parenthesised as a default.
            If cmbFinanzierungsBeginn.Text.StartsWith("(") Or cmbFinanzierungsBeginn.Text.Trim = "" Then
                cmbFinanzierungsBeginn.Text = "(" & getSettetRG("FBegGrundlage", "EStG") & ")"
            End If
            'Maximale Waisenzahlungsdauer eintragen:
            If txtRenteBis.Text.StartsWith("(") Or txtRenteBis.Text.Trim = "" Then
                ' This needs drMandant, which is only set when a client id was resolved. A client
                ' value takes priority over the stored setting.
                If IsDBNull(drMandant("WaisenEndAlter")) Then
                    txtRenteBis.Text = "(" & getSettetRG("WaisenEndAlter", "0") & ")"
                Else
                    txtRenteBis.Text = "(" & drMandant("WaisenEndAlter") & ")"
                End If
            End If
            'Rententrend.....
            If txtArRenDynProz.Text.StartsWith("(") Or txtArRenDynProz.Text.Trim = "" Then
                ' The pension trend comes only from the stored setting, with "0" as second
                ' argument; there is no client or person override.
                txtArRenDynProz.Text = "(" & getSettetRG("Rententrend", "0") & ")"
            End If

            'Anrechnung % der SV-Rente:
            If txtAnrSVProzent.Text.StartsWith("(") Or txtAnrSVProzent.Text.Trim = "" Then
                ' Same priority as the orphan age: a client value first, otherwise the setting
                ' with "100" as second argument.
                If IsDBNull(drMandant("AnrSVProzent")) Then
                    txtAnrSVProzent.Text = "(" & getSettetRG("AnrSVProzent", "100") & ")"
                Else
                    txtAnrSVProzent.Text = "(" & drMandant("AnrSVProzent") & ")"
                End If
            End If
            'Höherversicherungswert eintragen Beamte
            If txtHrWertBeamte.Text.StartsWith("(") Or txtHrWertBeamte.Text.Trim = "" Then
                If IsDBNull(drMandant("HrWert")) Then
                    ' ''wenn für Beamte noch kein Hrwert eingetragen wurde ehemals 27,9Vt - so umstellen 60vt dyn:
                    If glob_beamt Then
                        ' Only in civil-servant mode is a setting-based default shown. Otherwise
                        ' the field is left empty, which counts as unset and is filled again on
                        ' the next call.
                        txtHrWertBeamte.Text = "(" & getSettetRG("HrWert", "60") & ")"
                    Else
                        txtHrWertBeamte.Text = ""
                    End If
                Else
                    txtHrWertBeamte.Text = "(" & drMandant("HrWert") & ")"
                End If
            End If

            ' Default Anzahl Zahlungen eintragen
            If txtAnzZahlungen.Text.StartsWith("(") Or txtAnzZahlungen.Text.Trim = "" Then
                ' A capital commitment always gets one payment. Otherwise the order is person
                ' value, then client value, then setting.
                If (cmbVersorgungsart.Text = "Kapitalzusage") Then
                    txtAnzZahlungen.Text = "(1)"
                ElseIf IsDBNull(dr("AnzZahlungen")) Or "0" & dr("AnzZahlungen") = 0 Then
                    ' The client value is compared as a string here, so only a literal "0" or null
                    ' falls through to the setting.
                    If IsDBNull(drMandant("AnzZahlungen")) Or "" & drMandant("AnzZahlungen") = "0" Then
                        txtAnzZahlungen.Text = "(" & getSettetRG("AnzZahlungen", "13") & ")"
                    Else
                        txtAnzZahlungen.Text = "(" & drMandant("AnzZahlungen") & ")"
                    End If
                Else
                    ' A person's own value is shown without parentheses, so it is not overwritten
                    ' later.
                    txtAnzZahlungen.Text = dr("AnzZahlungen")
                End If
            End If
        Catch ex As Exception
            ' The message is shown and execution continues with the transition-module block.
            MsgBox("Fehler in Zeile: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
        Try
            'de_aktiviert gewesene Module wieder aktiviern (Üg Bil-G9):
            hideModules(tbcModules, tabVerteilung, False)

            If mdsPersonen.DataTable("persErg2").Rows.Count > 0 Then
                Dim dRowErg2 As DataRow
                dRowErg2 = mdsPersonen.DataTable("persErg2").Rows(0)
                ' Only when all three result columns are null does the tab stay visible.
                If dRowErg2("ergStichtag18") Is System.DBNull.Value And dRowErg2("erg2018") Is System.DBNull.Value And dRowErg2("erg2005") Is System.DBNull.Value Then
                    'mache nichts
                Else
                    'ist nicht ganz sauber - wenn AV-Daten bestehen länger denken
                    hideModules(tbcModules, tabVerteilung, True)

                    If dRowErg2("ergStichtag18") Is System.DBNull.Value Then
                        ' The default transition date is in 2018 with the month and day of the
                        ' calculation date. For example, a 31.12.2023 calculation date gives
                        ' 31.12.2018. The value is written into the persErg2 row, not just the
                        ' text box.
                        dRowErg2("ergStichtag18") = DateSerial(2018, rgBerechnungsStichTag.Month, rgBerechnungsStichTag.Day)
                    End If
                    txtUbergangsJahr.Text = dRowErg2("ergStichtag18")

                    '2005 Verteilung
                    If Not "" & dRowErg2("erg2005") = "" Then
                        txtTWUbergang.Text = PrAllg.numToText("" & dRowErg2("erg2005"), "JN", 1)
                    Else
                        txtTWUbergang.Text = ""
                    End If

                    '2018 Verteilung
                    If Not "" & dRowErg2("erg2018") = "" Then
                        txtTWFolgejahr.Text = PrAllg.numToText("" & dRowErg2("erg2018"), "JN", 1)
                    Else
                        txtTWFolgejahr.Text = ""
                    End If


                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' The return type is Boolean, but the strings "True" and "False" are assigned and converted by
    ''' Visual Basic. False is returned only when plausiRG rejects the input.
    ''' </summary>
    Private Function saveRG() As Boolean
        Dim bewVor As String = cmbBewertungsVerfahren.Text
        If Not plausiRG() Then
            saveRG = "False"
            Exit Function
        End If

        ' The method text is read before validation and applied before any setting is written;
        ' resetBewertungsverfahren at the end undoes this scope.
        setBewertungsverfahren(bewVor)


        ' The list index is stored one-based, so the first entry is saved as 1; with no selection,
        ' -1 is saved as 0.
        setSettedRG("BilMon", cmbRgBilmon.SelectedIndex + 1)

        setSettedRG("ATZVariante", cmbRgATZBerech.Text)
        ' Without the jubilee module, JubiRatierlich is forced to False while VarianteJubi keeps
        ' its previous stored value.
        If glob_Jubilaeum Then
            setSettedRG("VarianteJubi", cmbRGJubi.Text)
            setSettedRG("JubiRatierlich", chkJubiRatierlich.Checked)
        Else
            setSettedRG("JubiRatierlich", "False")
        End If

        ' Only the exact text "EStG Teilwertverfahren" selects the EStG interest basis; any other
        ' method is stored as individual.
        If cmbBewertungsVerfahren.Text = "EStG Teilwertverfahren" Then
            setSettedRG("Zinsgrundlage", "EStG")
        Else
            setSettedRG("Zinsgrundlage", "individuell")

        End If

        ' These civil-servant settings are written only in that mode; otherwise their previous
        ' stored values stay unchanged.
        If glob_beamt Then

            setSettedRG("MindestVersbeachten", chkMindestversorgung.Checked)

            If showRentnerEndalter Then
                setSettedRG("Renend", Berech_RentEnd.Text)
            End If
            setSettedRG("BundesLand", cmbRGBundesLand.Text)
            setSettedRG("SVAnrechEUR", Berech_MaxAnrRente_EUR.Text.Trim)
            setSettedRG("AnrSVProzent", Berech_AnrSV.Text.Trim)
            setSettedRG("HrWert", berech_hblproz.Text)
            setSettedRG("ErmittlungGRV", cmbErmittlungGRV.Text.Trim)
            setSettedRG("RenteAbFWB", txtRgEndalterFWB.Text.Trim)

            setSettedRG("Amtszeitregelung", chkRGAmtszeitBeachten.Checked)
        End If
        setSettedRG("DomiAnr", optDominanzAnrechnung.Checked)
        setSettedRG("DomiZus", optDominanzEintritt.Checked)

        setSettedRG("ratierlich", chkEhemAktiveBereitsRatierlich.Checked)
        setSettedRG("Stichtag", txtRgBerech_STG.Text.Trim)
        setSettedRG("RenteAb", Berech_AktEnd.Text.Trim)
        setSettedRG("WaisenEndAlter", Berech_WaiEnd.Text.Trim)

        setSettedRG("RechnungsZinsVers", txtZinsVers.Text.Trim)
        setSettedRG("RechnungsZins2", txtRGZinsVers2.Text.Trim)
        setSettedRG("RechnungsZinsBH", txtZinsBH.Text.Trim)
        setSettedRG("RechnungsZinsATZ", txtZinsATZ.Text.Trim)
        setSettedRG("RechnungsZinsJubi", txtZinsJubi.Text.Trim)
        ' A hidden fluctuation tab stores "Keine" rather than whatever the combo still shows.
        If isModuleVisible(tbcRGModules, tabFluktuation) Then
            setSettedRG("FluktuationVariante", cmbFluktuation.Text)
        Else
            setSettedRG("FluktuationVariante", "Keine")
        End If
        setSettedRG("FBegGrundlage", cmbfbeg.Text)
        setSettedRG("RDynZeitpunkt", cmbdynart.Text.Trim)
        setSettedRG("AnspGewErstJ", cmbanspgew.Text.Trim)
        setSettedRG("FBeginn", fbeginn.Text.Trim)
        If opt_genauesalter.Checked = "True" Then
            setSettedRG("Altersgenauigkeit", "genau")
        Else
            setSettedRG("Altersgenauigkeit", "vt")
        End If
        setSettedRG("Richttafel", Combo_RT.Text.Trim)
        ' RUFaktor is written only for expert reports or TORLALIN. Otherwise the previously saved
        ' value stays.
        If option_gutachten Then

            setSettedRG("RUFaktor", txtProjektSpez.Text.Trim)

        ElseIf TORLALINVersion Then 'anz 2971 20240805: ReserveUeberschuss darf nur für TORLALIN eingestellt werden.

            setSettedRG("RUFaktor", txtProjektSpez.Text.Trim)

        End If
        'end anz 2971 20240805
        setSettedRG("AnzZahlungen", berech_anzren.Text.Trim)

        If glob_beih Then
            If cmbRgBeihilfetarif.Enabled Then
                If cmbRgBeihilfetarif.Text.Trim <> "" Then
                    setSettedRG("BeihTarif", cmbRgBeihilfetarif.Text.Trim)
                End If
            End If
        End If

        ' An empty trend is replaced in the text box itself, so the form shows the "0" that is
        ' stored.
        If txtRGBilmogRententrend.Text.Trim = "" Then
            txtRGBilmogRententrend.Text = "0"
        End If
        setSettedRG("Rententrend", txtRGBilmogRententrend.Text.Trim)
        If txtRGBilmogGehaltstrend.Text.Trim = "" Then
            txtRGBilmogGehaltstrend.Text = "0"
        End If
        setSettedRG("Gehaltstrend", txtRGBilmogGehaltstrend.Text.Trim)
        setSettedRG("ghTrendJubi", chkGehaltsTrendJubi.Checked)
        setSettedRG("ghTrendATZ", chkGehaltstrendATZ.Checked)
        setSettedRG("ghTrendEhAktive", chkRgGhEhAktive.Checked)
        setSettedRG("ghTrendBeih", chkTrendBeih.Checked)
        ' Each menu text maps to three stored flags: bilmogRatierlich, degressivesmntel and
        ' mntelVerfahren. A text matching no Case writes nothing, so earlier values stay. A
        ' disabled combo always stores the degressive combination with no procedure name.
        If cmbMntelVersorgung.Enabled Then
            Select Case cmbMntelVersorgung.Text
                Case "Keine m/n-tel Kürzung"
                    setSettedRG("bilmogRatierlich", "True")
                    setSettedRG("degressivesmntel", "False")
                    setSettedRG("mntelVerfahren", "")
                Case "Kürzung nach m/n-tel ab Eintritt"
                    setSettedRG("bilmogRatierlich", "False")
                    setSettedRG("degressivesmntel", "False")
                    setSettedRG("mntelVerfahren", "")
                Case "Kürzung nach degressivem m/n-tel"
                    setSettedRG("bilmogRatierlich", "False")
                    setSettedRG("degressivesmntel", "True")
                    setSettedRG("mntelVerfahren", "")
                Case "degressives m/n-tel TORLALIN"
                    setSettedRG("bilmogRatierlich", "False")
                    setSettedRG("degressivesmntel", "True")
                    setSettedRG("mntelVerfahren", "degressives m/n-tel TORLALIN")
                ' Both labels store the same procedure name, "progressives m/n-tel ab Eintritt".
                Case "progressives m/n-tel", "progressives m/n-tel ab Eintritt"
                    setSettedRG("bilmogRatierlich", "False")
                    setSettedRG("degressivesmntel", "True")
                    setSettedRG("mntelVerfahren", "progressives m/n-tel ab Eintritt")
                Case "Keine m/n-tel Kürzung (progressiv)"
                    setSettedRG("bilmogRatierlich", "False")
                    setSettedRG("degressivesmntel", "True")
                    setSettedRG("mntelVerfahren", "Keine m/n-tel Kürzung (progressiv)")
                Case "Kürzung nach degressivem m/n-tel ab Zusage" 'ab AlleinTW Nov. 2009
                    setSettedRG("bilmogRatierlich", "False")
                    setSettedRG("degressivesmntel", "True")
                    setSettedRG("mntelVerfahren", "Kürzung nach degressivem m/n-tel ab Zusage")
                Case "Kürzung nach m/n-tel ab Zusage" 'ab AlleinTW Nov. 2009
                    setSettedRG("bilmogRatierlich", "False")
                    setSettedRG("degressivesmntel", "False")
                    setSettedRG("mntelVerfahren", "Kürzung nach m/n-tel ab Zusage")
                Case "Dienstzeitaufwand (CSC) ab Eintritt" 'anz bm-2148 20230203: neues Verfahren m/n-tel
                    setSettedRG("bilmogRatierlich", "False")
                    setSettedRG("degressivesmntel", "False")
                    setSettedRG("mntelVerfahren", "Dienstzeitaufwand (CSC) ab Eintritt")
                Case "Dienstzeitaufwand (CSC) ab Zusage" 'anz bm-2148 20230203: neues Verfahren m/n-tel
                    setSettedRG("bilmogRatierlich", "False")
                    setSettedRG("degressivesmntel", "False")
                    setSettedRG("mntelVerfahren", "Dienstzeitaufwand (CSC) ab Zusage")
            End Select
        Else
            setSettedRG("bilmogRatierlich", "False")
            setSettedRG("degressivesmntel", "True")
            setSettedRG("mntelVerfahren", "")

        End If


        setSettedRG("mntelBeih", chkRgmntelBeih.Checked)

        setSettedRG("ATZAbfindung", chkRgATZAbfindung.Checked)
        setSettedRG("ghTrendKap", chkRgGHKapital.Checked)
        setSettedRG("flEndAlter", txtRgFLukEndAlter.Text)
        setSettedRG("flWert", txtRgFlukWahrscheinlichkeit.Text)
        If glob_beamt Then
            setSettedRG("besTab", cmbBesTabelle.Text)
        End If
        setSettedRG("flukBeih", chkRGFlukBeih.Checked)
        setSettedRG("flukJubi", chkRGFlukJubi.Checked)

        setSettedRG("rente45DJ", chkRG45Dienstjahre.Checked)
        ' The age shift goes to system parameters via setSysPar instead of setSettedRG;
        ' non-numeric input is stored as "0".
        If glob_AltersVerschiebung Then
            If IsNumeric(txtRgAltersVerschiebung.Text) Then

                setSysPar("altersVerschiebung", txtRgAltersVerschiebung.Text)

            Else
                setSysPar("altersVerschiebung", "0")
            End If
        End If

        setSettedRG("RentenEinIR", chkRentenEinIR.Checked)

        ' Called after all settings are written and before the federal-state initialisation below.
        setAktVorlage(cmbBewertungsVerfahren.Text)
        ' Errors from the federal-state and 45-service-year initialisation are reported. Finally
        ' still saves Verteilung, and the database save still runs.
        Try
            If glob_beamt Then
                _modBundesland.init(cmbRGBundesLand.Text, txtRgBerech_STG.Text)
                init45Dienstjahre()
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            setSettedRG("Verteilung", chkRGVerteilung.Checked)
        End Try
        ' An Access connection keeps the settings only through setSettedRG; saveRGToDB runs for
        ' every other server type.
        If hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
            rechengrundlagen.saveRGToDB()
        End If
        ' Pairs with setBewertungsverfahren at the start, so the method scope ends after the
        ' database save.
        rechengrundlagen.resetBewertungsverfahren()
        show_msg("Rechengrundlagen gespeichert.", Nothing, "False", MsgBoxStyle.Exclamation)
        saveRG = "True"
    End Function

    ''' <summary>
    ''' Calls save rather than saveRG; the calculation bases are written only where save calls
    ''' saveRG.
    ''' </summary>
    Private Sub toolSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolSave.Click
        save()
    End Sub

    Private Sub toolPersonNeu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolPersonNeu.Click
        ' A new person needs a client, matching the fallback to the selected client in
        ' fillPnlPersonInterim.
        If lstMandanten.SelectedItems.Count = 0 Then
            MsgBox("Bitte markieren Sie zuerst den Mandant unter dem die Person erstellt werden soll.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return
        End If
        ' The flag is set only around SelectTab, so a programmatic switch to the person tab is
        ' allowed while user deselection stays blocked.
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPersonenDaten)
        alllowTabControlDeselect = False
        ' The id -1 loads no row, so the person panel and the custom fields start in new-person
        ' mode.
        fillPnlPerson(-1)
        fillPnlEigeneFelder(-1)
    End Sub

End Class

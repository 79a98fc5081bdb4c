' Builds the commutation values and per-age benefit vectors behind pension, jubilee and Beihilfe
' valuations, and turns them into present-value factors. get_Komm_BW runs getKommBW either once or
' twice. The second run fills parallel Dach and Orig arrays when a fluctuation adjustment has to
' be valued next to the unadjusted base. fn_interpol builds a 117-entry vector indexed by age from
' the benefit base and then shifts it to the valuation date. The fnn_ and ax functions sum Rx
' entries against commutation values up to the age returned by getEndAktiv and divide by a
' denominator taken from d.dxa or d.dxg. Everything reads module-level state such as berechnung,
' glob_z, the buf_ fields and the rg settings, so those must be set before any call.
Imports HPR6.Selektion
Imports HPR6._modGlobaleKonstanten.tariflohn
Imports System.Globalization.CultureInfo
Imports System.Math
Imports HPR6._modBundesland
Partial Module vmb
    '### Fluktuation########################################################################################

    '----------------------------------------------------------------------------------------------------
    '                               Globalen Variable deklarieren
    '----------------------------------------------------------------------------------------------------

    '******************************************************************************
    '#HPR2018# Zweitbewertung
    '******************************************************************************
    Private Sub get_Komm_BW(rechnungsZins As Single, ersatzZins As Double, abgek As Boolean)
        ' NIX and ATZ always take the general path below. For rente, jubi and beihilfe, a False
        ' per-type flag (rgFlukPension, rgFlukJubi, rgFlukBeih) means one getKommBW pass and an
        ' early exit. A True flag falls through to the general path.
        Select Case berechnung
            Case baustein.NIX, baustein.ATZ
                ' do nothing
            Case baustein.rente
                If rgFlukPension = False Then
                    If useFluktuation = True And useLinearFluktuation = False Then
                        ' switchToOrig is called only when fluctuation is on and not linear, which
                        ' is the same condition that selects the two-pass path below. The single
                        ' pass therefore runs after that switch.
                        switchToOrig()
                    End If
                    getKommBW(rechnungsZins, ersatzZins, abgek)
                    Exit Sub
                End If
            Case baustein.jubi
                If rgFlukJubi = False Then
                    If useFluktuation = True And useLinearFluktuation = False Then
                        switchToOrig()
                    End If
                    getKommBW(rechnungsZins, ersatzZins, abgek)
                    Exit Sub
                End If
            Case baustein.beihilfe
                If rgFlukBeih = False Then
                    If useFluktuation = True And useLinearFluktuation = False Then
                        switchToOrig()
                    End If
                    getKommBW(rechnungsZins, ersatzZins, abgek)
                    Exit Sub
                End If
        End Select
        ' Two-pass path. The first getKommBW runs with useORIG False and its Dxr, ayw, dxg, dxa
        ' and Dxi are copied into the Dach arrays. These copies must be taken before the second
        ' run, because that run overwrites the same arrays.
        If useFluktuation = True And useLinearFluktuation = False Then
            Dim i As Integer

            useORIG = False
            getKommBW(rechnungsZins, ersatzZins, abgek)
            For i = BeginAktiv To rgEndRentner
                d.dxrDach(i) = d.Dxr(i)
                a.aywDach(i) = a.ayw(i)
                d.dxgDach(i) = d.dxg(i)
                d.dxaDach(i) = d.dxa(i)
                d.dxiDach(i) = d.Dxi(i)
            Next
            ' Before the second run, qxaa and IX for ages x0_fluk through 70 are restored from
            ' their Orig copies. Ages above 70 are not touched.
            For i = x0_fluk To 70
                qx.qxaa(i) = qx.qxaaOrig(i)
                qx.IX(i) = qx.IxOrig(i)
            Next i
            useORIG = True
            ' The second run uses useORIG True and its results go into the Orig arrays. The
            ' following switchToDach leaves the module in the state that matches the first run.
            getKommBW(rechnungsZins, ersatzZins, abgek)
            For i = BeginAktiv To rgEndRentner
                d.dxrOrig(i) = d.Dxr(i)
                a.aywOrig(i) = a.ayw(i)
                d.dxgOrig(i) = d.dxg(i)
                d.dxaOrig(i) = d.dxa(i)
                d.dxiOrig(i) = d.Dxi(i)
            Next
            switchToDach()
        Else
            ' Without non-linear fluctuation, a single getKommBW pass with useORIG True is enough
            ' and no Dach or Orig arrays are written.
            useORIG = True
            getKommBW(rechnungsZins, ersatzZins, abgek)
        End If
    End Sub

    ''' <summary>
    ''' F_Interpol_Vektor
    ''' </summary>
    ''' <param name="vektorart"></param>
    ''' <param name="basiswert"></param>
    ''' <param name="DD"></param>
    ''' <returns></returns>
    Friend Function fn_interpol(vektorart As Integer, basiswert As Single, DD As Double) As Double()
        ' Both arrays hold indices 0 to 116. yy is filled by age, and interpol starts indexed by
        ' position in the date row and ends indexed by age after the shift below.
        Dim yy(116) As Double, interpol(116) As Double
        Dim perc As Double, gehaltsFaktor() As Decimal = Nothing, xalt As Double, diff As Integer, invert As Boolean = False
        ' x is the age at the first date of this vector row. perc is the part of x above diff: if
        ' diff ends up 45 for x = 45.3, perc is 0.3. perc is later compared with DD to choose the
        ' interpolation direction.
        Dim x As Double = f_Alter(buf_gebdat, buf_vdat(vektorart, 1), "G")
        xalt = GZ(x)
        diff = xalt
        perc = x - CDbl(diff)

        Dim anzRente As Double
        ' Vector kinds above 4 always use a multiplier of 1. Kinds 0 to 4 are scaled by the number
        ' of pensions in buf_anz_renten.
        If vektorart > 4 Then
            anzRente = 1
        Else
            anzRente = buf_anz_renten
        End If
        ' For Barwert civil-servant pensions of vector kind 0, the percentages come from a
        ' civil-servant vector, chosen by whether the status is Beamte auf Zeit, instead of from
        ' row vektorart of buf_vek.
        If isBarwertVerfahren AndAlso isBeamtenVersorgung AndAlso vektorart = 0 And berechnung = baustein.rente Then
            Dim beamtenR() As Decimal
            If buf_sd_dv = "Beamte auf Zeit" Then
                beamtenR = beamtenVektorBAZ(buf_vek)
            Else
                beamtenR = Bilmog.beamtenVektor(buf_vek)
            End If
            For j = 0 To 116
                ' Each entry is anzRente times basiswert times the percentage over 100. For
                ' example, 1 × 3000 × 50 / 100 gives 1500, and that result passes through
                ' handleSonderzahlungPA.
                interpol(j) = handleSonderzahlungPA(anzRente * basiswert * CDbl(beamtenR(j)) / 100)
            Next

        Else
            ' General case: the percentages are read from row vektorart of buf_vek, for indices 0
            ' to 116.
            For j = 0 To 116
                interpol(j) = handleSonderzahlungPA(anzRente * basiswert * buf_vek(vektorart, j) / 100)
            Next
        End If

        Dim m() As Decimal
        ' Pro-rata scaling. The m_n_tel and progressiv cases multiply by an mntelVektor counted
        ' from buf_eintritt. m_n_telAbZusage counts from buf_sd_zusdat. The degressive, TORLALIN
        ' and CSC cases leave the vector unchanged. The rente and non-rente branches give the same
        ' result for every case listed in both.
        If isBarwertVerfahren Then
            If berechnung = baustein.rente Then
                Select Case rgPUCBewertung
                    Case PUC.degressiv, PUC.TORLALIN, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                        ' do nothing
                    Case PUC.keine, PUC.keinAberProgressiv
                    Case PUC.m_n_tel, PUC.progressiv
                        ' 05.07.2021 neu berechnen: als bu_mntel ist Aufnahme noch gespeichert
                        m = mntelVektor(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv)
                        For j = 0 To 116
                            interpol(j) = interpol(j) * CDbl(m(j))
                        Next
                    Case PUC.m_n_telAbZusage
                        m = mntelVektor(buf_sd_zusdat, buf_gebdat, buf_Altersrente_ab, buf_sd_dv)
                        For j = 0 To 116
                            interpol(j) = interpol(j) * CDbl(m(j))
                        Next
                    Case Else
                End Select
            Else
                Select Case rgPUCBewertung
                    Case PUC.degressiv, PUC.TORLALIN, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage ' degressiv=TORLALIN
                        ' do nothing
                    Case PUC.m_n_tel, PUC.progressiv ' Pro-rata-Verfahren
                        ' 05.07.2021 neu berechnen: als bu_mntel ist Aufnahme noch gespeichert
                        m = mntelVektor(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv)
                        For j = 0 To 116
                            interpol(j) = interpol(j) * CDbl(m(j))
                        Next
                    Case PUC.m_n_telAbZusage
                        m = mntelVektor(buf_sd_zusdat, buf_gebdat, buf_Altersrente_ab, buf_sd_dv)
                        For j = 0 To 116
                            interpol(j) = interpol(j) * CDbl(m(j))
                        Next
                End Select
            End If
            ' The salary trend is applied only with a positive rgGehaltsTrend, for civil servants,
            ' Dynamik, or capital benefits with rgGhKap set. It is skipped when rgDegressiv is
            ' set. For jubi it also needs rgGhJubi and a non-civil-servant.
            If rgGehaltsTrend > 0 AndAlso ((isBeamtenVersorgung) Or isDynamik Or (rgGhKap And isKapital)) Then  'Sonderzahlung in Vektor übernehmen
                If berechnung = baustein.rente OrElse berechnung = baustein.ATZ Then
                    If Not rgDegressiv Then
                        gehaltsFaktor = gehaltsTrendVektor(xm, buf_Altersrente_ab)
                        If invert = False Then
                            For j = 0 To 116
                                interpol(j) = interpol(j) * CDbl(gehaltsFaktor(j))
                            Next
                        End If
                    End If
                ElseIf berechnung = baustein.jubi Then
                    If rgGhJubi And Not isBeamtenVersorgung Then
                        If Not rgDegressiv Then
                            gehaltsFaktor = gehaltsTrendVektor(xm, buf_Altersrente_ab)
                            If invert = False Then
                                For j = 0 To 116
                                    interpol(j) = interpol(j) * CDbl(gehaltsFaktor(j))
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' This block is independent of the Barwert block above and ignores rgDegressiv. For the
        ' three named Teilwert methods it multiplies by gehaltsTrendVektor. When both blocks'
        ' conditions hold, the vector receives the trend factor once in each block.
        If ((rechengrundlagen.getBewertungsverfahren = "HGB Teilwertverfahren") Or (rechengrundlagen.getBewertungsverfahren = "HGB modifiziertes Teilwertverfahren nach Engbroks") Or (rechengrundlagen.getBewertungsverfahren = "EStG Teilwertverfahren")) AndAlso rgGehaltsTrend > 0 AndAlso ((isBeamtenVersorgung) Or isDynamik Or (rgGhKap And isKapital)) Then  'Sonderzahlung ab Zusage
            If berechnung = baustein.rente OrElse berechnung = baustein.ATZ Then
                gehaltsFaktor = gehaltsTrendVektor(xm, buf_Altersrente_ab)
                If invert = False Then
                    For j = 0 To 116
                        interpol(j) = interpol(j) * CDbl(gehaltsFaktor(j))
                    Next
                End If
            ElseIf berechnung = baustein.jubi Then
                If rgGhJubi And Not isBeamtenVersorgung Then
                    gehaltsFaktor = gehaltsTrendVektor(xm, buf_Altersrente_ab)
                    If invert = False Then
                        For j = 0 To 116
                            interpol(j) = interpol(j) * CDbl(gehaltsFaktor(j))
                        Next
                    End If
                End If
            End If
        End If
        ' Under Barwert with rgDegressiv the vector keeps its date-row order. Every other case
        ' re-indexes it by age and then shifts it.
        If isBarwertVerfahren AndAlso rgDegressiv Then
            ' do nothing
        Else
            ' Each date in row vektorart gets its age. The value is placed in yy at that age only
            ' for ages 1 to 116, so entries whose age is 0 or at least 117 are dropped, and yy
            ' stays 0 at ages no date reaches.
            For j = 0 To 115
                x = f_Alter(buf_gebdat, buf_vdat(vektorart, j), "G")
                xalt = GZ(x)
                diff = xalt
                If diff > 0 AndAlso diff < 117 Then
                    yy(diff) = interpol(j)
                End If
            Next
            Dim start As Integer
            ' The direction is chosen by DD against perc. With perc 0.3 and DD 0.5, start is 1 and
            ' the weight is 0.2, giving interpol(i) = yy(i) + 0.2·(yy(i+1) − yy(i)). With DD 0.1,
            ' start is 0 and the weight is 0.8, mixing yy(i−1) and yy(i).
            If DD < perc Then
                start = 0
            Else
                start = 1
            End If
            '############################################ 
            For i = 1 - start To 115 - start
                ' The loop covers 1 to 115 when start is 0 and 0 to 114 when start is 1. The two
                ' edge entries outside that range keep their unshifted, position-indexed values.
                interpol(i) = (yy(i + start) - yy(i - 1 + start)) * (DD - perc + 1 - start) + yy(i - 1 + start)
            Next
            ' aus DX_E.pas
            If invert And Not gehaltsFaktor Is Nothing Then
                For j = 0 To 116
                    interpol(j) = interpol(j) * CDbl(gehaltsFaktor(j))
                Next
            End If
            ' With "voll", the first strictly positive entry is replaced by the entry after it.
            ' For example, 0, 0, 500, 1000 becomes 0, 0, 1000, 1000. If no positive entry appears
            ' before index 116, nothing changes.
            If rgAnspGewErstJ = "voll" Then
                Dim j As Integer = 0
                Do While interpol(j) <= 0 And j <> 116
                    j = j + 1
                Loop
                If j < 116 Then
                    interpol(j) = interpol(j + 1)
                End If
            End If
        End If
        '#### Beihilfe######################################## 
        If vektorart = 4 AndAlso buf_sd_versregel = "Beamtenversorgung" _
                AndAlso (buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)") Then

            ' The floor applies only to Beihilfe vectors of active or former active civil
            ' servants, in the state held at bundesLand(11) with a pay table id of at least 63.
            Dim e As String = clsbundesland.name()
            If e = bundesLand(11) AndAlso rgBesTab.id >= 63 Then  '########################neuR###############
                Dim famZuschlag As Single
                ' A married status takes the full family supplement and both-in-public-service
                ' takes half. Any other status gets the supplement only for a Bayern table from
                ' 2023 on, called with the status itself; otherwise it is 0.
                Select Case buf_familienzuschlag
                    Case "verheiratet"
                        famZuschlag = getFamilienZuschlagA(Tab_BSG(5), rgBesTab, True)
                    Case "verh. beide im öff. Dienst"
                        famZuschlag = getFamilienZuschlagA(Tab_BSG(5), rgBesTab, True) / 2
                    Case Else
                        If rgBesTab.bundesLand = "Bayern" And rgBesTab.zum.Year >= 2023 Then
                            famZuschlag = getFamilienZuschlagA(Tab_BSG(5), rgBesTab, True, buf_familienzuschlag)
                        Else
                            famZuschlag = 0.0
                        End If
                End Select
                Dim ha3d As Single   ' Höchstsatz nach dem BBesG-ab 01.07.2024 GHF-Erhöhung 5.6 %
                ' A mindestBetrag of 0 means the base comes from getA4S7RP. Any other value is
                ' used directly as the base, and the family supplement is added in both cases.
                If clsbundesland.mb.mindestBetrag = 0.0 Then
                    ha3d = runden(getA4S7RP(rgBesTab, True) + famZuschlag, 2)
                Else
                    ha3d = runden(clsbundesland.mb.mindestBetrag + famZuschlag, 2)
                End If
                ' Each step is rounded to 2 decimals. For example, a base of 3150 with faktor 1
                ' gives 3150; 70 percent of that is 2205; adding betrag 0 and multiplying by
                ' anzRente 1 leaves 2205.
                ha3d = runden(ha3d * clsbundesland.mb.faktor, 2)
                ha3d = runden(ha3d * buf_hrstartwert / 100, 2)
                ha3d = runden(runden(ha3d + clsbundesland.mb.betrag, 2) * anzRente, 2)
                ' The floor is applied after the age shift, so every age entry below ha3d,
                ' including zeros, is raised to ha3d.
                For j = 0 To 116
                    If interpol(j) < ha3d Then
                        interpol(j) = ha3d
                    End If
                Next j
            End If
        End If
        fn_interpol = interpol
    End Function

    ''' <summary>
    ''' Returns the last age of the active phase. fnn_ functions use it as the upper bound of their
    ''' sums and ax functions as the age where the deferred annuity starts.
    ''' </summary>
    Friend Function getEndAktiv() As Integer
        ' falls z vorgegeben, z. B. beim Durchlauf first_calc oder first_calc_v
        If glob_z > 0 Then
            getEndAktiv = glob_z
            Exit Function
        End If
        Dim t_end As Single = buf_Altersrente_ab
        Select Case buf_sd_dv
            Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"

                ' The ifs run in order and a later match wins. With retirement at 65, invalidity
                ' until 60 and no death benefit, t_end is 60. With a death benefit as well, the
                ' last if resets it to 65.
                If buf_sd_versregel = "Dynamik" Or buf_sd_versregel = "Gehaltsabhängig" Then

                    If buf_AltersrenteJn AndAlso Not buf_InvrenteJn AndAlso buf_Altersrente_ab > 0 Then t_end = buf_Altersrente_ab
                    If buf_AltersrenteJn AndAlso buf_InvrenteJn AndAlso buf_Invrente_bis = 0 AndAlso buf_Altersrente_ab > 0 Then t_end = buf_Altersrente_ab
                    If Not buf_AltersrenteJn AndAlso buf_InvrenteJn AndAlso buf_Invrente_bis = 0 AndAlso buf_Altersrente_ab > 0 Then t_end = buf_Altersrente_ab
                    If Not buf_AltersrenteJn AndAlso buf_InvrenteJn AndAlso buf_Invrente_bis > 0 Then t_end = buf_Invrente_bis
                    If buf_AltersrenteJn AndAlso buf_InvrenteJn AndAlso buf_Invrente_bis > 0 Then t_end = buf_Invrente_bis
                    If buf_SterbegeldJn AndAlso buf_Altersrente_ab > 0 Then t_end = buf_Altersrente_ab
                End If

                ' For civil servants, a positive retirement age always replaces any invalidity end
                ' set above.
                If isBeamtenVersorgung Then
                    If buf_Altersrente_ab > 0 Then t_end = buf_Altersrente_ab
                End If
            Case Else
                t_end = buf_Altersrente_ab
        End Select
        ' For Dynamik, t_end is raised to the calendar-year difference between the valuation day
        ' and the birth date. For example, a difference of 69 with t_end 65 gives 69, so people
        ' already past retirement end at their current age.
        If isDynamik = True Then
            Dim endAlter As Integer = rgBerechnungsStichTag.Year - buf_gebdat.Year
            If runden(t_end, 0) < runden(endAlter, 0) Then t_end = endAlter
        End If
        ' The result is t_end rounded with runden to 0 decimals. Callers subtract X from it, so a
        ' result at or below X leaves their sums empty.
        getEndAktiv = runden(t_end, 0)
    End Function

    Friend Function fnn_axai(ByVal X As Integer, ByVal DD As Double, ByVal Rx() As Double, ByVal rechnungszins As Single, ByVal ersatzzins As Double,
            ByVal f_i_sigma_t As Double, ByVal invalwert As String, bufNr As Integer) As Double
        '-----------------------------------------------------------------------------
        'X  : alter (Ganze Zahl)
        'DD : Restzeit bis zum interpolations-stichtag in jahren
        'Rx : rententabelle
        'RD : Tabelle der Versorgungsmodell-Funktionen
        '
        '-----------------------------------------------------------------------------
        'Immediate Area
        Dim help1, help2 As Double, I As Integer
        ' Each case sums Rx times Dxai_n at ages X+DD up to getEndAktiv()−1+DD. For example, an
        ' end of 65 and X = 63 gives two terms, at 63+DD and 64+DD.
        Select Case invalwert
            Case ""
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X + I) * Dxai_n(X + I + DD, rechnungszins, ersatzzins, f_i_sigma_t)
                Next I
            ' "Stichtag" keeps the benefit fixed at Rx(X) for every year instead of following Rx
            ' along the ages.
            Case "Stichtag"
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X) * Dxai_n(X + I + DD, rechnungszins, ersatzzins, f_i_sigma_t)
                Next I
            Case "DEG"
                ' For bufNr 3, 10 and 11, DEG uses the end-level benefit Rx(glob_z) in every term.
                ' bufNr −1 and all other numbers use the age-dependent Rx(X+I), exactly as the
                ' empty case does.
                If bufNr = 3 Or bufNr = 10 Or bufNr = 11 Then
                    '#### 4.2. VM3 neu
                    '#### 5.4. VM10 neu
                    '#### 5.5. VM11 neu
                    '### alle drei:
                    '### nicht degrimem, sondern dem Endlevel verwenden ! mit Gehaltstrend!
                    '### axa = SUM(0;94;KEY;EXPF(f_l_(Alter+KEY)*1));
                    '#### Dxa = Alter+KEY)
                    'LTR;
                    'axi = SUM(0;94;KEY;EXPF(f_l_i_(Alter+KEY)*1));
                    'Dxi = Dxa

                    For I = 0 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(glob_z) * Dxai_n(X + I + DD, rechnungszins, ersatzzins, f_i_sigma_t)
                    Next I
                ElseIf bufNr = -1 Then
                    For I = 0 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(X + I) * Dxai_n(X + I + DD, rechnungszins, ersatzzins, f_i_sigma_t)
                    Next I
                Else
                    For I = 0 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(X + I) * Dxai_n(X + I + DD, rechnungszins, ersatzzins, f_i_sigma_t)
                    Next I
                End If

            ' CSC starts at I = 1, so the year at age X+DD is left out. For bufNr 3, 10 and 11 it
            ' again uses Rx(glob_z).
            Case "CSC"
                If bufNr = 3 Or bufNr = 10 Or bufNr = 11 Then
                    For I = 1 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(glob_z) * Dxai_n(X + I + DD, rechnungszins, ersatzzins, f_i_sigma_t)
                    Next I
                Else
                    For I = 1 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(X + I) * Dxai_n(X + I + DD, rechnungszins, ersatzzins, f_i_sigma_t)
                    Next I
                End If

            Case Else
                ' An unknown invalwert only shows the message. help1 stays 0, so the function
                ' returns 0 unless the denominator is 0.
                MsgBox("Unbekannter invalwert", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Select

        ' The denominator comes from F_BWx at age X+DD with dxa at X and X+1. A zero denominator
        ' returns 0 instead of dividing.
        help2 = F_BWx((X + DD), d.dxa(X), d.dxa(X + 1))
        If help2 = 0 Then fnn_axai = 0 : Exit Function
        fnn_axai = help1 / help2
    End Function
    Private Function fnn_axaiz(ByVal X As Integer, ByVal DD As Double, ByVal Rx() As Double, ByVal Zins As Single, ByVal ersatzzins As Double, ByVal f_i_sigma_t As Double,
            ByVal sigma As Double, ByVal anzzahlungen As Integer, ByVal invalwert As String, bufNr As Integer) As Double
        '-----------------------------------------------------------------------------
        'X  : alter (Ganze Zahl)
        'DD : Restzeit bis zum interpolations-stichtag in jahren
        'Rx : rententabelle
        'RD : Tabelle der Versorgungsmodell-Funktionen
        '
        '-----------------------------------------------------------------------------
        Dim help1 As Double, help2 As Double, I As Integer
        ' The cases mirror fnn_axai, but with Dxaiz_n, which also takes sigma and the number of
        ' payments per year.
        Select Case invalwert
            Case ""
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X + I) * Dxaiz_n(X + I + DD, Zins, ersatzzins, f_i_sigma_t, sigma, anzzahlungen)
                Next I
            Case "Stichtag"
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X) * Dxaiz_n(X + I + DD, Zins, ersatzzins, f_i_sigma_t, sigma, anzzahlungen)
                Next I
            Case "DEG"
                If bufNr = 3 Or bufNr = 10 Or bufNr = 11 Then
                    '#### 4.2. VM3 neu
                    '#### 5.4. VM10 neu
                    '#### 5.5. VM11 neu
                    '### alle drei:
                    '### nicht degrimem, sondern dem Endlevel verwenden ! mit Gehaltstrend!
                    '### axa = SUM(0;94;KEY;EXPF(f_l_(Alter+KEY)*1));
                    '#### Dxa = Alter+KEY)
                    'LTR;
                    'axi = SUM(0;94;KEY;EXPF(f_l_i_(Alter+KEY)*1));
                    'Dxi = Dxa
                    For I = 0 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(glob_z) * Dxaiz_n(X + I + DD, Zins, ersatzzins, f_i_sigma_t, sigma, anzzahlungen)
                    Next I
                ElseIf bufNr = -1 Then
                    For I = 0 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(X + I) * Dxaiz_n(X + I + DD, Zins, ersatzzins, f_i_sigma_t, sigma, anzzahlungen)
                    Next I
                Else
                    For I = 0 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(X + I) * Dxaiz_n(X + I + DD, Zins, ersatzzins, f_i_sigma_t, sigma, anzzahlungen)
                    Next I
                End If
            Case "CSC"
                If bufNr = 3 Or bufNr = 10 Or bufNr = 11 Then
                    For I = 1 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(glob_z) * Dxaiz_n(X + I + DD, Zins, ersatzzins, f_i_sigma_t, sigma, anzzahlungen)
                    Next I
                Else
                    For I = 1 To getEndAktiv() - X - 1
                        help1 = help1 + Rx(X + I) * Dxaiz_n(X + I + DD, Zins, ersatzzins, f_i_sigma_t, sigma, anzzahlungen)
                    Next I
                End If
            Case Else
                MsgBox("Unbekannter invalwert", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Select

        ' Unlike fnn_axai, the divisor here is d.dxa(X) itself, so DD does not enter the
        ' denominator. A zero dxa(X) returns 0.
        If d.dxa(X) = 0 Then fnn_axaiz = 0 : Exit Function
        help2 = help1 / d.dxa(X)
        fnn_axaiz = help2
    End Function
    Friend Function fnn_zaxgA(ByVal X1 As Integer, ByVal X As Integer, ByVal DD As Double, ByVal Rx() As Double, ByVal rechnungszins As Single,
            ByVal ersatzzins As Double, ByVal anzzahlungen As Integer, sigma As Double, f_i_sigma_t As Double) As Double
        '-----------------------------------------------------------------------------
        Dim help As Double
        ' The result is Rx(X1) times the annuity factor axr12n at the end age, times dxg at the
        ' end age, divided by the F_BWx value of dxg at X and X+1 for age X+DD.
        help = Rx(X1) * axr12n(getEndAktiv(), rechnungszins, ersatzzins, anzzahlungen, sigma, f_i_sigma_t) * d.dxg(getEndAktiv()) / F_BWx(X + DD, d.dxg(X), d.dxg(X + 1))
        fnn_zaxgA = help
    End Function
    Friend Function fnn_zaxaA(ByVal X1 As Integer, ByVal X As Integer, ByVal DD As Double, ByVal Rx() As Double, ByVal rechnungszins As Single,
                              ByVal ersatzzins As Double, ByVal anzzahlungen As Integer, sigma As Double, f_i_sigma_t As Double) As Double
        '-----------------------------------------------------------------------------
        Dim help As Double
        Dim diff As Single, Z3 As Integer, start2 As Integer

        ' Z3 is the whole end age, and diff is how far the retirement age lies beyond it. When
        ' diff exceeds DD, start2 moves the dxa pair one age down.
        Z3 = getEndAktiv()
        start2 = 0
        diff = buf_Altersrente_ab - Z3
        If diff > DD Then
            start2 = 1
        Else
            start2 = 0
        End If
        '#############################################################
        help = F_BWx((X + DD - diff), d.dxa(X - start2), d.dxa(X + 1 - start2))
        '#############################################################
        If help = 0 Then fnn_zaxaA = 0 : Exit Function
        ' The result is the Rx(X1) benefit times axr12n at Z3, times dxa(Z3), over the shifted
        ' value. A zero value returns 0 just above.
        help = Rx(X1) * axr12n(Z3, rechnungszins, ersatzzins, anzzahlungen, sigma, f_i_sigma_t) * d.dxa(Z3) / help
        fnn_zaxaA = help
    End Function
    Private Function fnn_axrw(ByVal X1 As Integer, ByVal X As Integer, ByVal DD As Double,
            ByVal Rx() As Double, ByVal ersatzzins As Double, ByVal f_i_sigma_t As Double) As Double
        '-----------------------------------------------------------------------------

        Dim help As Double
        ' This variant takes no rechnungszins. The annuity factor axrw_n at the end age is
        ' weighted by dxa at the end age and divided by the F_BWx value of dxa for age X+DD.
        help = Rx(X1) * axrw_n(getEndAktiv(), ersatzzins, f_i_sigma_t) * d.dxa(getEndAktiv()) / F_BWx(X + DD, d.dxa(X), d.dxa(X + 1))
        fnn_axrw = help
    End Function
    Private Function fnn_axaiw(ByVal X As Integer, ByVal DD As Double, ByVal Rx() As Double, ByVal Zins As Single, ByVal ersatzzins As Double,
            ByVal f_i_sigma_t As Double, ByVal invalwert As String) As Double  '#### 2018 doppelt
        '-----------------------------------------------------------------------------
        'X  : alter (Ganze Zahl)
        'DD : Restzeit bis zum bewertungstag+monate in jahren
        'Rx : rententabelle
        'RD : Tabelle der Versorgungsmodell-Funktionen
        '
        '-----------------------------------------------------------------------------
        Dim help1 As Double, help2 As Double, I As Integer
        ' Here DEG takes no bufNr and always uses Rx(X+I), the same as the empty case. CSC again
        ' skips the first year. fnn_Dxaiw always receives 1 as its last argument.
        Select Case invalwert
            Case ""
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X + I) * fnn_Dxaiw(X + I + DD, Zins, ersatzzins, 1#)
                Next I
            Case "Stichtag"
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X) * fnn_Dxaiw(X + I + DD, Zins, ersatzzins, 1#)
                Next I
            Case "DEG"
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X + I) * fnn_Dxaiw(X + I + DD, Zins, ersatzzins, 1#)
                Next I
            Case "CSC"
                help1 = 0
                For I = 1 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X + I) * fnn_Dxaiw(X + I + DD, Zins, ersatzzins, 1#)
                Next I
            Case Else
                MsgBox("Unbekannter invalwert", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Select

        ' With glob_Indxy set, the sum is divided by dxa(X) and by lystrich at age
        ' X−glob_Diff_x_y. It then returns immediately without the F_BWx denominator or its zero
        ' check.
        If glob_Indxy = True Then
            help2 = help1 / d.dxa(X) / lystrich(X - glob_Diff_x_y) * f_i_sigma_t
            fnn_axaiw = help2
            Exit Function
        End If

        help2 = F_BWx((X + DD), d.dxa(X), d.dxa(X + 1))
        If help2 = 0 Then fnn_axaiw = 0 : Exit Function
        ' f_i_sigma_t is applied once here, to the quotient, instead of inside each term of the
        ' sum.
        help2 = help1 / help2 * f_i_sigma_t
        fnn_axaiw = help2
    End Function
    Private Function fnn_axaaw(ByVal X As Integer, ByVal DD As Double, ByVal Rx() As Double, ByVal rechnungszins As Single, ByVal ersatzzins As Double,
            ByVal f_i_sigma_t As Double, ByVal invalwert As String) As Double
        '-----------------------------------------------------------------------------
        'X  : alter (Ganze Zahl)
        'DD : Restzeit bis zum Bewertungstag+monatsnaueherung in jahren
        'Rx : rententabelle
        'RD : Tabelle der Versorgungsmodell-Funktionen
        '
        '-----------------------------------------------------------------------------
        Dim help1 As Double, help2 As Double, I As Integer
        Select Case invalwert
            Case ""
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    ' fn_Dxaaw takes a whole age, so X+I+DD is rounded with halves going away from
                    ' zero. For example, 63+0.5 becomes 64 and 63.4 becomes 63.
                    help1 = help1 + Rx(X + I) * fn_Dxaaw(CInt(Round(X + I + DD, MidpointRounding.AwayFromZero)), rechnungszins, ersatzzins, f_i_sigma_t)
                Next I
            Case "Stichtag"
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X) * fn_Dxaaw(CInt(Round(X + I + DD, MidpointRounding.AwayFromZero)), rechnungszins, ersatzzins, f_i_sigma_t)
                Next I
            Case "DEG"
                help1 = 0
                For I = 0 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X + I) * fn_Dxaaw(CInt(Round(X + I + DD, MidpointRounding.AwayFromZero)), rechnungszins, ersatzzins, f_i_sigma_t)
                Next I
            Case "CSC"
                help1 = 0
                For I = 1 To getEndAktiv() - X - 1
                    help1 = help1 + Rx(X + I) * fn_Dxaaw(CInt(Round(X + I + DD, MidpointRounding.AwayFromZero)), rechnungszins, ersatzzins, f_i_sigma_t)
                Next I
            Case Else
                MsgBox("Unbekannter invalwert", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Select


        ' As in fnn_axaiw, the two-life case divides by dxa(X) and lystrich directly. Here
        ' f_i_sigma_t is used only inside the terms, not as a final factor.
        If glob_Indxy = True Then
            help2 = help1 / d.dxa(X) / lystrich(X - glob_Diff_x_y)
            fnn_axaaw = help2
            Exit Function
        End If

        help2 = F_BWx((X + DD), d.dxa(X), d.dxa(X + 1))
        If help2 = 0 Then fnn_axaaw = 0 : Exit Function
        help2 = help1 / help2
        fnn_axaaw = help2
    End Function
    '-----------------------------------------------------------------------------
    ' Private Functions           Verfahrenleitschnur der Versorgungsmodelle
    '-----------------------------------------------------------------------------
    Private Function F_Dxr(ByVal X As Integer, ByVal Zins As Single) As Double
        '-----------------------------------------------------------------------------
        'Ermittlung der Werte im Vektor Dxr`
        'X     : Alter (Gannze Jahre)
        'Externe Funktion : alter_x, F_Dxr
        '-----------------------------------------------------------------------------
        Dim Dxr() As Double, help As Double

        'Vektor aufrufen
        Dxr = V_Dxr(Zins)
        ' The whole vector for the rate is fetched on every call and only element X is returned. X
        ' must lie within that vector's bounds.
        help = Dxr(X)
        F_Dxr = help
    End Function
    Private Function F_axaS(ByVal X As Integer, ByVal Zinsa As Double, ByVal Zinsr As Double,
                            ByVal Sterb_Anw_aa() As Double, ByVal Sterb_Anw_aai() As Double, ByVal Sterb_Anw_r() As Double) As Double
        '-----------------------------------------------------------------------------
        'Ermittlung:    Barwertfaktor axs    für das Versorgungsmodell Hinterbliebenenversorgung
        'X      : Alter
        'Zinsa  : Zinssatz der Altersrechnung
        'Zinsr  : Zinssatz der Rentenzahlung
        'VM     : Versorgungsmodell (hier Nummer 12 bis 15)
        'externe Funktionen : F_axaaS,F_axaS
        '-----------------------------------------------------------------------------
        Dim help As Double

        ' The value adds a part computed at Zinsa with the active-life table to a part computed at
        ' Zinsr with the invalidity and pensioner tables.
        help = F_axaaS(X, Zinsa, Sterb_Anw_aa) + F_axaiS(X, Zinsr, Sterb_Anw_aai, Sterb_Anw_r)
        F_axaS = help

    End Function
    Private Function axas(ByVal X As Double, ByVal Zinsa As Double, ByVal Zinsr As Double, ByVal Sterb_Anw_aa() As Double,
        ByVal Sterb_Anw_ai() As Double, ByVal Sterb_Anw_r() As Double) As Double
        '-----------------------------------------------------------------------------
        'Ermittlung:    Barwertfaktor  axa  für das Versorgungsmodell:
        '### Fluktuation########################################################################################
        'axas      Altersversorgung mit Hinterbleibenrente für den aktiven Versorgungsnempfänger
        '
        'X      : Alter
        'Zinsa  : Zinssatz der Altersrechnung
        'Zinsr  : Zinssatz der Rentenzahlung
        'VM     : Versorgungsmodell
        'externe Funktionen : F_axaS,F_BWx
        '-----------------------------------------------------------------------------
        Dim help As Double

        ' When X is within 0.001 of GZ(X), the value at GZ(X) is used directly. Otherwise F_BWx
        ' receives X and the values at GZ(X) and GZ(X)+1, as long as X+1 does not pass
        ' getEndAktiv(). Beyond that, the value at getEndAktiv() is used.
        If (X - GZ(X)) < 0.001 Then
            help = F_axaS(GZ(X), Zinsa, Zinsr, Sterb_Anw_aa, Sterb_Anw_ai, Sterb_Anw_r)
        Else
            If X + 1 <= getEndAktiv() Then
                help = F_BWx(X, F_axaS(GZ(X), Zinsa, Zinsr, Sterb_Anw_aa, Sterb_Anw_ai, Sterb_Anw_r), F_axaS(CInt(GZ(X) + 1), Zinsa, Zinsr, Sterb_Anw_aa, Sterb_Anw_ai, Sterb_Anw_r))
            Else
                help = F_axaS(getEndAktiv(), Zinsa, Zinsr, Sterb_Anw_aa, Sterb_Anw_ai, Sterb_Anw_r)
            End If
        End If
        axas = help
    End Function

    'Berechnet Rentenbarwert x - z - Jahre (Stellvertreter für Vorgabe in Tabelle )
    'ablauf_atz ist Dxa - Tabelle Verrentungszeitpunkt
    Friend Function F_atzaxza12(X As Integer, zi As Double, ablauf_atz As Integer, zw As Integer) As Double
        'axz = gh_axz(ablauf - gehalt not_rundung ) - kt * (1 - dx(ablauf)/D_X(Alter));
        Dim help = ablauf_atz
        ' F_axza is evaluated with the end set to ablauf_atz. The result then subtracts kt times
        ' the share of Dxa that lapses between X and ablauf_atz. For example, a Dxa ratio of 0.8
        ' and kt 0.4 subtract 0.08.
        F_atzaxza12 = F_axza(X, CSng(zi), help, ablauf_atz) - (kt(zi, zw) * (1 - F_Dxa(help, CSng(zi), ablauf_atz) / F_Dxa(X, CSng(zi), ablauf_atz)))
    End Function

    Private Function axza(ByVal X As Double, ByVal Zins As Single, Optional endrentner As Integer = 0) As Double
        Dim ende As Integer
        'Ende der Rente bei renten_x(iDatum) muss übereinstimmen bei Rückstellung und BW.
        ende = getEndAktiv()
        ' A missing or zero endrentner falls back to rgEndRentner. Passing 0 explicitly therefore
        ' means the same as leaving it out.
        If endrentner = 0 Then
            endrentner = rgEndRentner
        End If
        ' F_BWx receives the fractional age X and the values at GZ(X) and GZ(X)+1. Both values use
        ' the same active end from getEndAktiv, so glob_z must be the same here as in the reserve
        ' calculation.
        axza = F_BWx(X, F_axza(GZ(X), Zins, ende, endrentner), F_axza(CInt(GZ(X) + 1), Zins, ende, endrentner))
        ' axza ist nicht rundbar
    End Function


End Module

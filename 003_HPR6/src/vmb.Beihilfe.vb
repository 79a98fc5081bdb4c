' Computes per-age values for the Beihilfe benefit into rows 9, 10 and 11 of buf_tw, choosing the
' method by the status string buf_sd_dv. Row 10 comes from the buf_bhlf_tarif_Vers tariff. Row 11
' comes from the buf_bhlf_tarif_EP tariff, or from the survivor value in the Witwe(r) branch. Row
' 9 is the value derived from rows 10 and 11 and is set to zero under isBarwertVerfahren. After
' the branch, rounded results at the integer part of xm go into the lab_Bh_* variables and glob_z
' is reset. f_Alter (fractional age), fn_f_i_sigma_t (averaged dynamic factor) and GZ (floor) are
' helpers for this and other calculations.
Imports HPR6.General
Imports HPR6.rechengrundlagen

Partial Module vmb

    Friend Function get_beihilfe(rechnungszins As Single, buf_tw As Double(,)) As Double(,)

        Dim fluktMin As Integer
        Dim endRen As Integer

        Dim aa As Integer
        Dim rgmntel As Decimal()

        Dim glob_z_ret As Single
        Dim buf_Altersrente_ab_ret As Single

        Dim H As Integer

        Dim beibeh_vers As Double

        ' Last age column every branch fills; the Witwe(r) interpolation treats the value beyond
        ' it as 0.
        Dim _toAge As Integer = 115

        Dim ds_beih_ezins As Single
        Dim buf_beih_ezins As Single

        Dim w_sigma As Double

        Dim bar_beih_tab As Double
        Dim _DD As Double
        Dim buf_BW(,) As Double
        Dim k_z As Decimal
        Dim bqx As Decimal
        Dim buf_verteilt_anp_Beihi As Double

        ReDim buf_BW(9, 116)

        _DD = glob_DD

        ' For these two statuses, glob_z and buf_Altersrente_ab are overridden with the
        ' calendar-year age at rgBerechnungsStichTag minus 2. The old values are kept in the _ret
        ' locals and restored at the end of the function, after glob_z has been zeroed.
        If fehlerBeihIR Then
            Select Case buf_sd_dv
                Case "Invalide", "Waise (lebensl. Zahlung)"
                    glob_z_ret = glob_z
                    buf_Altersrente_ab_ret = buf_Altersrente_ab

                    buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2
                    glob_z = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2
            End Select
        End If

        If useFluktuation Then
            If useLinearFluktuation Then
                fluktMin = -1
            Else
                fluktMin = If(getEndAktiv() - 1 < 60, getEndAktiv() - 1, 60)
            End If
        End If

        get_beihilfe = buf_tw

        ' endRen is the smaller of buf_anz_renten and BeginAktiv. It is passed as the term to
        ' fn_f_i_sigma_t and to the annuity functions.
        If buf_anz_renten < BeginAktiv Then
            endRen = buf_anz_renten
        Else
            endRen = BeginAktiv
        End If

        If beihilfe.buf_bhlf_versjn Then
            Dim _i As Double
            Select Case buf_sd_dv
                Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"
                    _i = get_Xo()

                    aa = GZ(_i) - 1
                    ' A missing or invalid date in buf_vdat(0, 0) falls back to the birth date,
                    ' and entries (2, 0) and (4, 0) are then aligned to it.
                    If Not IsDate(buf_vdat(0, 0)) Then buf_vdat(0, 0) = buf_gebdat

                    buf_vdat(2, 0) = buf_vdat(0, 0)
                    buf_vdat(4, 0) = buf_vdat(0, 0)

                    glob_z = buf_Altersrente_ab

                    bar_beih_tab = beihilfe.buf_bhlf_tarif_Vers

                    ' Two rates are used. buf_beih_ezins allows for the benefit dynamic
                    ' glob_dynamik_Beihilfe. ds_beih_ezins allows for glob_GH_Beihilfe only when
                    ' beihMitGHDErsatzZins is set, and is otherwise the plain rechnungszins.
                    buf_beih_ezins = fn_ersatzzins(rechnungszins, beihilfe.glob_dynamik_Beihilfe)

                    If beihMitGHDErsatzZins Then
                        ds_beih_ezins = fn_ersatzzins(rechnungszins, glob_GH_Beihilfe)
                    Else
                        ds_beih_ezins = rechnungszins
                    End If

                    w_sigma = fn_f_i_sigma_t(ds_beih_ezins, glob_dynamik_Beihilfe, endRen)

                    Call get_Komm_BW(ds_beih_ezins, buf_beih_ezins, False)

                    ' rgmntel1 holds the yearly amount (monthly tariff times 12) for each age
                    ' index 0 to 116. It is scaled by mntelVektor only under isBarwertVerfahren
                    ' with rgMntelBeih set and rgDegressiv off. In every other case it is flat.
                    Dim rgmntel1(116) As Double
                    If isBarwertVerfahren Then
                        If rgMntelBeih And Not rgDegressiv Then
                            rgmntel = mntelVektor(CDate(buf_eintritt), buf_gebdat, buf_Altersrente_ab, buf_sd_dv)
                            For i11 = 0 To 116
                                rgmntel1(i11) = bar_beih_tab * 12 * rgmntel(i11)
                            Next
                        Else
                            For i11 = 0 To 116
                                rgmntel1(i11) = bar_beih_tab * 12
                            Next
                        End If
                    Else
                        For i11 = 0 To 116
                            rgmntel1(i11) = bar_beih_tab * 12
                        Next
                    End If

                    ' The salary trend enters exactly once: through ds_beih_ezins when
                    ' beihMitGHDErsatzZins is set, or through this vector otherwise.
                    If beihMitGHDErsatzZins = False Then
                        Dim gehTrend As Decimal()
                        gehTrend = gehaltsTrendVektor(xm, buf_Altersrente_ab)
                        For i11 = 0 To 116
                            rgmntel1(i11) = rgmntel1(i11) * gehTrend(i11)
                        Next
                    End If

                    If rgMntelBeih = True And rgDegressiv = True Then
                        Call prepareDegrMntel(rgmntel1)
                    End If

                    Dim buf_vai_wert_tws25 As Double
                    Dim j As Integer

                    Dim buf_verteilt_w_tws25_bhb As Double
                    Dim buf_vai_wert_tws25_bhb As Double
                    Dim buf_verteilt_w_tws25_bhb_dez As Decimal

                    ' j stays at glob_z unless isBarwertVerfahren is set with rgDegressiv off. In
                    ' that case it follows h, so fnn_zaxaA gets the current age as its first
                    ' argument.
                    j = glob_z
                    For h = aa To glob_z
                        If isBarwertVerfahren Then
                            If rgDegressiv = False Then
                                j = h
                            End If
                        End If

                        If rgMntelBeih = True And rgDegressiv = True Then
                            rgmntel1 = handleDegrMNtel(-1, buf_tws(h), h)
                        End If

                        buf_tw(10, h) = fnn_axai(h, _DD, rgmntel1, ds_beih_ezins, buf_beih_ezins, w_sigma, invalwert, 10) - fnn_axaiz(h, _DD, rgmntel1, ds_beih_ezins, buf_beih_ezins, w_sigma, 0, endRen, invalwert, 10) +
                        fnn_zaxaA(j, h, _DD, rgmntel1, ds_beih_ezins, buf_beih_ezins, endRen, 0, w_sigma)

                    Next

                    ' From the retirement age onward, the CSC PUC variants zero the value.
                    ' Otherwise ages from xmg take the amount at glob_z times fn_axr12. Ages
                    ' between glob_z and xmg keep whatever the previous loop wrote.
                    For h = glob_z To _toAge
                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                            buf_tw(10, h) = 0
                        ElseIf h >= xmg Then
                            buf_tw(10, h) = rgmntel1(glob_z) * fn_axr12(h, ds_beih_ezins, buf_beih_ezins, endRen, 0, w_sigma)
                        End If

                    Next

                    ' Row 11 is built the same way from the EP tariff, without the salary trend
                    ' vector. It adds the fnn_axaaw, fnn_axaiw and fnn_axrw terms before
                    ' retirement and fn_axrw after.
                    If beihilfe.buf_bhlf_epjn Then
                        beibeh_vers = beihilfe.buf_bhlf_tarif_EP
                        If isBarwertVerfahren Then
                            If rgMntelBeih = True And rgDegressiv = False Then
                                rgmntel = mntelVektor(CDate(buf_eintritt), buf_gebdat, buf_Altersrente_ab, buf_sd_dv)
                                For i11 = 0 To 116
                                    rgmntel1(i11) = beibeh_vers * 12 * rgmntel(i11)
                                Next
                            Else
                                For i11 = 0 To 116
                                    rgmntel1(i11) = beibeh_vers * 12
                                Next
                            End If
                        Else
                            For i11 = 0 To 116
                                rgmntel1(i11) = beibeh_vers * 12
                            Next
                        End If

                        If rgMntelBeih = True And rgDegressiv = True Then
                            Call prepareDegrMntel(rgmntel1)
                        End If

                        j = glob_z
                        For h = aa To glob_z
                            If isBarwertVerfahren Then
                                If rgDegressiv = False Then
                                    j = h
                                End If
                            End If

                            If rgMntelBeih = True And rgDegressiv = True Then
                                rgmntel1 = handleDegrMNtel(-1, buf_tws(h), h)
                            End If

                            buf_tw(11, h) = fnn_axai(h, _DD, rgmntel1, ds_beih_ezins, buf_beih_ezins, w_sigma, invalwert, 11) - fnn_axaiz(h, _DD, rgmntel1, ds_beih_ezins, buf_beih_ezins, w_sigma, 0, endRen, invalwert, 11) +
                            fnn_zaxaA(j, h, _DD, rgmntel1, ds_beih_ezins, buf_beih_ezins, endRen, 0, w_sigma)

                            buf_tw(11, h) = buf_tw(11, h) + fnn_axaaw(h, _DD, rgmntel1, ds_beih_ezins, buf_beih_ezins, w_sigma, invalwert) + fnn_axaiw(h, _DD, rgmntel1, ds_beih_ezins, buf_beih_ezins, w_sigma, invalwert) +
                            fnn_axrw(j, h, _DD, rgmntel1, buf_beih_ezins, w_sigma)

                        Next

                        For h = glob_z To _toAge
                            If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                buf_tw(11, h) = 0
                            ElseIf h >= xmg Then
                                buf_tw(11, h) = rgmntel1(glob_z) * fn_axr12(h, ds_beih_ezins, buf_beih_ezins, endRen, 0, w_sigma)
                                buf_tw(11, h) = buf_tw(11, h) + rgmntel1(glob_z) * fn_axrw(h, buf_beih_ezins, w_sigma)
                            End If
                        Next
                    End If

                    ' For the Teilwertverfahren methods, rows 10 plus 11 are interpolated at the
                    ' exact age _i and spread over axza(_i). Example with _DD = 1, _i = 40.25 and
                    ' GZ = 40: S40 - (S40 - S39) * 1 + (S40 - S39) * 0.25 = 0.25 * S40 + 0.75 *
                    ' S39. A zero annuity gives a yearly amount of 0.
                    Select Case getBewertungsverfahren
                        Case "EStG Teilwertverfahren", "HGB Teilwertverfahren"
                            buf_verteilt_w_tws25_bhb = buf_tw(10, GZ(_i)) + buf_tw(11, GZ(_i))
                            buf_verteilt_w_tws25_bhb = buf_verteilt_w_tws25_bhb - (buf_tw(10, GZ(_i)) - buf_tw(10, GZ(_i) - 1)) * _DD - (buf_tw(11, GZ(_i)) - buf_tw(11, GZ(_i) - 1)) * _DD
                            buf_verteilt_w_tws25_bhb = buf_verteilt_w_tws25_bhb + (buf_tw(10, GZ(_i)) - buf_tw(10, GZ(_i) - 1)) * _DD * (_i - GZ(_i)) + (buf_tw(11, GZ(_i)) - buf_tw(11, GZ(_i) - 1)) * _DD * (_i - GZ(_i))
                            buf_vai_wert_tws25 = axza(_i, ds_beih_ezins, 0)

                            If buf_vai_wert_tws25 = 0 Then
                                buf_verteilt_anp_Beihi = 0
                            Else
                                buf_verteilt_anp_Beihi = buf_verteilt_w_tws25_bhb / buf_vai_wert_tws25
                            End If

                            ' Former actives with Dynamik or Gehaltsabhängig rules get no yearly
                            ' amount, so their row 9 equals rows 10 plus 11 where that amount is
                            ' used.
                            If buf_sd_dv = "ehem. Aktive(r)" Then
                                If buf_sd_versregel = "Dynamik" Or buf_sd_versregel = "Gehaltsabhängig" Then
                                    buf_verteilt_anp_Beihi = 0
                                End If
                            End If

                        Case Else
                            buf_verteilt_anp_Beihi = 0
                    End Select


                    ' Row 9 is zero for the Anwartschaftsbarwert methods. The Teilwert methods
                    ' subtract the yearly amount times axza at h + _DD. Any other method string
                    ' leaves row 9 unchanged.
                    For h = aa To glob_z
                        Select Case getBewertungsverfahren
                            Case "HGB Anwartschaftsbarwertverfahren", "HGB Anwartschaftsbarwertverfahren (PUC)", "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                                buf_tw(9, h) = 0
                            Case "HGB Teilwertverfahren", "EStG Teilwertverfahren"
                                buf_tw(9, h) = buf_tw(10, h) + buf_tw(11, h) - buf_verteilt_anp_Beihi * axza(h + _DD, ds_beih_ezins, 0)
                            Case "HGB modifiziertes Teilwertverfahren nach Engbroks"

                                If buf_sd_dv = "ehem. Aktive(r)" And (buf_sd_versregel = "Dynamik" Or buf_sd_versregel = "Gehaltsabhängig") Then
                                    buf_verteilt_anp_Beihi = 0
                                Else
                                    buf_verteilt_w_tws25_bhb_dez = buf_tw(10, GZ(h)) + buf_tw(11, GZ(h))
                                    buf_verteilt_w_tws25_bhb_dez = buf_verteilt_w_tws25_bhb_dez - (buf_tw(10, GZ(h)) - buf_tw(10, GZ(h) - 1)) * _DD - (buf_tw(11, GZ(h)) - buf_tw(11, GZ(h) - 1)) * _DD
                                    buf_verteilt_w_tws25_bhb_dez = buf_verteilt_w_tws25_bhb_dez + (buf_tw(10, GZ(h)) - buf_tw(10, GZ(h) - 1)) * _DD * (_i - GZ(_i)) + (buf_tw(11, GZ(h)) - buf_tw(11, GZ(h) - 1)) * _DD * (_i - GZ(_i))

                                    ' Engbroks recomputes the yearly amount for each h. It
                                    ' interpolates at GZ(h) using the fraction of _i, and
                                    ' discounts by bqx = (1 / (1 + rate)) ^ (h - _i).
                                    bqx = (1 / (1 + ds_beih_ezins)) ^ (h - _i)
                                    buf_vai_wert_tws25_bhb = axza(h, ds_beih_ezins, 0)

                                    ' GK: Kapitalendwerte Zinseszinsformel
                                    '---------------------------------------
                                    k_z = 0
                                    ' k_z sums the discount factors for each year from _i to h.
                                    ' Example: h - _i = 2 and rate 0.05 gives 1 + 1 / 1.05 ≈
                                    ' 1.952. When h does not exceed _i, the loop is empty and k_z
                                    ' is 0.
                                    For nr As Integer = 0 To (h - _i) - 1
                                        k_z = k_z + 1 / ((1 + ds_beih_ezins) ^ nr)
                                    Next
                                    '---------------------------------------

                                    If buf_vai_wert_tws25_bhb + k_z = 0 Then
                                        buf_verteilt_anp_Beihi = 0
                                    Else
                                        buf_verteilt_anp_Beihi = (bqx * buf_verteilt_w_tws25_bhb_dez) / (k_z + bqx * buf_vai_wert_tws25_bhb)

                                    End If

                                End If
                                buf_tw(9, h) = buf_tw(10, h) + buf_tw(11, h) - buf_verteilt_anp_Beihi * axza(h + _DD, ds_beih_ezins, 0)
                        End Select
                    Next


                    ' Ages whose date lies before the commitment date buf_sd_zusdat have every row
                    ' from 1 to UBound(buf_tw) zeroed; row 0 is left as is. On or after that date,
                    ' only a negative row 9 is cut to 0.
                    For h = aa To getEndAktiv()
                        If CDate(buf_tws(h)) >= CDate(buf_sd_zusdat) Then
                            If buf_tw(9, h) < 0 Then buf_tw(9, h) = 0 ' verteilkorrektur bei negativem TW
                        Else
                            For nr As Integer = 1 To UBound(buf_tw)
                                buf_tw(nr, h) = 0
                            Next
                        End If
                    Next

                    ' After retirement, row 9 is the full value of rows 10 plus 11 from xmg on, or
                    ' zero under isBarwertVerfahren. This replaces anything the earlier loops
                    ' wrote there.
                    For h = glob_z To _toAge
                        If isBarwertVerfahren Then
                            buf_tw(9, h) = 0
                        Else
                            If h >= xmg Then
                                buf_tw(9, h) = buf_tw(10, h) + buf_tw(11, h)
                            Else
                                buf_tw(9, h) = 0
                            End If
                        End If
                    Next


                Case "Rentner(in)", "Invalide"

                    bar_beih_tab = beihilfe.buf_bhlf_tarif_Vers
                    beibeh_vers = beihilfe.buf_bhlf_tarif_EP

                    buf_beih_ezins = fn_ersatzzins(rechnungszins, beihilfe.glob_dynamik_Beihilfe)
                    ds_beih_ezins = rechnungszins
                    Call get_Komm_BW(ds_beih_ezins, buf_beih_ezins, False)
                    w_sigma = fn_f_i_sigma_t(ds_beih_ezins, beihilfe.glob_dynamik_Beihilfe, endRen)

                    ' Before glob_z, fn_axi12 values payments running from h with glob_z as the
                    ' switch age. From glob_z on, fn_axr12 applies.
                    For h = xmg To _toAge
                        If h >= glob_z Then
                            buf_tw(10, h) = bar_beih_tab * 12 * fn_axr12(h, ds_beih_ezins, buf_beih_ezins, endRen, 0, w_sigma)
                        Else
                            buf_tw(10, h) = bar_beih_tab * 12 * fn_axi12(h, glob_z, ds_beih_ezins, buf_beih_ezins, endRen, 0, w_sigma)
                        End If

                        If isBarwertVerfahren Then
                            buf_tw(9, h) = 0
                        Else
                            buf_tw(9, h) = buf_tw(10, h)
                        End If

                    Next

                    ' Row 9 already holds row 10 from the previous loop, so row 11 is added on top
                    ' here.
                    If beihilfe.buf_bhlf_epjn Then
                        For h = xmg To _toAge
                            If h >= glob_z Then
                                buf_tw(11, h) = beibeh_vers * 12 * fn_axr12(h, ds_beih_ezins, buf_beih_ezins, endRen, 0, w_sigma)
                                buf_tw(11, h) = buf_tw(11, h) + beibeh_vers * 12 * fn_axrw(h, buf_beih_ezins, w_sigma)
                            Else
                                buf_tw(11, h) = beibeh_vers * 12 * fn_axi12(h, glob_z, ds_beih_ezins, buf_beih_ezins, endRen, 0, w_sigma)
                                buf_tw(11, h) = buf_tw(11, h) + beibeh_vers * 12 * fn_axiw(h, buf_beih_ezins, w_sigma, True)
                            End If

                            If isBarwertVerfahren Then
                                buf_tw(9, h) = 0
                            Else
                                buf_tw(9, h) = buf_tw(9, h) + buf_tw(11, h)
                            End If
                        Next
                    End If

                ' Widow(er)s are valued in row 11 through fn_axw12, then interpolated between the
                ' whole ages h and h + 1 at h + _DD by F_BWx.
                Case "Witwe(r)"
                    bar_beih_tab = beihilfe.buf_bhlf_tarif_Vers

                    buf_beih_ezins = fn_ersatzzins(rechnungszins, beihilfe.glob_dynamik_Beihilfe)
                    ds_beih_ezins = rechnungszins
                    Call get_Komm_BW(ds_beih_ezins, buf_beih_ezins, False)
                    w_sigma = fn_f_i_sigma_t(ds_beih_ezins, beihilfe.glob_dynamik_Beihilfe, endRen)

                    For h = xmg To _toAge
                        buf_tw(11, h) = 12 * bar_beih_tab * fn_axw12(h, ds_beih_ezins, buf_beih_ezins, endRen, beihilfe.glob_dynamik_Beihilfe, w_sigma)
                    Next
                    ' buf_BW refers to the same array as buf_tw, not a copy. The ascending loop
                    ' works because each step reads columns h and h + 1 before either is
                    ' overwritten.
                    buf_BW = buf_tw
                    For h = xmg To _toAge
                        If h + 1 <= _toAge Then
                            buf_tw(11, h) = F_BWx(h + _DD, (buf_BW(11, (h))), (buf_BW(11, (h + 1))))
                        Else
                            buf_tw(11, h) = F_BWx(h + _DD, (buf_BW(11, (h))), 0)
                        End If

                        If isBarwertVerfahren Then
                            buf_tw(9, h) = 0
                        Else
                            buf_tw(9, h) = buf_tw(11, h)
                        End If

                    Next
                ' Orphans are valued only while h + _DD is below endWaisen, using fn_az with the
                ' dynamic rate. Later ages keep their existing row 10, and get_Komm_BW is not
                ' called in this branch.
                Case "Waise"
                    bar_beih_tab = beihilfe.buf_bhlf_tarif_Vers

                    buf_beih_ezins = fn_ersatzzins(rechnungszins, beihilfe.glob_dynamik_Beihilfe)
                    ds_beih_ezins = rechnungszins
                    w_sigma = fn_f_i_sigma_t(ds_beih_ezins, beihilfe.glob_dynamik_Beihilfe, endRen)

                    For h = xmg To endWaisen
                        If h + _DD < endWaisen Then
                            buf_tw(10, h) = 12 * bar_beih_tab * fn_az(buf_beih_ezins, h, _DD)
                        End If
                    Next

                    For h = xmg To _toAge
                        If isBarwertVerfahren Then
                            buf_tw(9, h) = 0
                        Else
                            buf_tw(9, h) = buf_tw(10, h)
                        End If

                    Next

                Case "Waise (lebensl. Zahlung)"
                    bar_beih_tab = beihilfe.buf_bhlf_tarif_Vers
                    buf_beih_ezins = fn_ersatzzins(rechnungszins, beihilfe.glob_dynamik_Beihilfe)
                    ds_beih_ezins = rechnungszins
                    w_sigma = fn_f_i_sigma_t(ds_beih_ezins, beihilfe.glob_dynamik_Beihilfe, endRen)
                    Call get_Komm_BW(ds_beih_ezins, buf_beih_ezins, False)
                    Dim f_a As Double
                    ' (1 - f_a ^ (20 - h)) / (1 - f_a) is the sum of f_a ^ k for k = 0 to 19 -
                    ' h. Example for h = 18: 1 + f_a. With f_a = 1 the sum is 20 - h.
                    f_a = 1 / (1 + buf_beih_ezins)

                    ' Before age 20 the value is the deferred value from age 20 plus the certain
                    ' payments up to 20. From 20 on it is deferred to glob_z or paid at once, as
                    ' for invalids.
                    For h = xmg To _toAge
                        If h + _DD < 20 Then
                            buf_tw(10, h) = 12 * bar_beih_tab * (fn_axi12(20, glob_z, ds_beih_ezins, buf_beih_ezins, endRen, beihilfe.glob_dynamik_Beihilfe / 100, w_sigma) +
                                                                 If(f_a = 1, CDbl(20 - h), (1 - f_a ^ (20 - h)) / (1 - f_a)))
                        Else
                            If h + _DD < glob_z Then
                                buf_tw(10, h) = 12 * bar_beih_tab * fn_axi12(h, glob_z, ds_beih_ezins, buf_beih_ezins, endRen, beihilfe.glob_dynamik_Beihilfe / 100, w_sigma)
                            Else
                                buf_tw(10, h) = 12 * bar_beih_tab * fn_axr12(h, ds_beih_ezins, buf_beih_ezins, endRen, beihilfe.glob_dynamik_Beihilfe / 100, w_sigma)
                            End If

                        End If

                    Next

                    For h = xmg To _toAge
                        If isBarwertVerfahren Then
                            buf_tw(9, h) = 0
                        Else
                            buf_tw(9, h) = buf_tw(10, h)
                        End If
                    Next

            End Select

        End If

        ' The reported values are taken at the integer part of xm. The yearly amount is 0 in every
        ' branch except the active one, since the local starts at 0.
        If beihilfe.buf_bhlf_versjn Then
            lab_Bh_BW_gesamt = General.runden(buf_tw(10, GZ(xm)) + buf_tw(11, GZ(xm)), 0)
            lab_Bh_TW = General.runden(buf_tw(9, GZ(xm)), 0)
            lab_Bh_Ko = General.runden(buf_verteilt_anp_Beihi, 0)
            lab_tw_bhfolgejahr = General.runden(buf_tw(9, GZ(xm) + 1), 0)
        End If

        ' glob_z is left at 0 after every call unless the fehlerBeihIR override restores it just
        ' below.
        glob_z = 0

        If fehlerBeihIR Then
            Select Case buf_sd_dv
                Case "Invalide", "Waise (lebensl. Zahlung)"
                    glob_z = glob_z_ret
                    buf_Altersrente_ab = buf_Altersrente_ab_ret
            End Select
        End If

    End Function

    ''' <summary>
    ''' With genauigkeit "O" and opt_vtalter set, the age comes from F_AlterVT. In every other case
    ''' it is whole years plus the fraction of the current year, counted in days. abis is converted
    ''' implicitly from String to Date.
    ''' </summary>
    Friend Function f_Alter(avon As Date, abis As String, genauigkeit As String) As Double
        Dim d1 As Double
        Dim d2 As Double
        Dim d3 As Double
        Dim h1 As Date
        Dim h2 As Date

        If genauigkeit = "O" Then
            If opt_vtalter Then
                f_Alter = F_AlterVT(avon, abis)
            Else
                ' DateDiff "m" counts month boundaries and ignores the day. Example: 1980-03-15 to
                ' 2020-09-15 gives 486 months, so 40 years, then 184 of 365 days, about 40.504. If
                ' abis falls earlier in its month than avon, d2 is negative. Example: 1980-03-20
                ' to 2020-03-10 gives 40 - 10/365 ≈ 39.97.
                d1 = Int(DateDiff("m", avon, abis) / 12)
                h1 = DateAdd("yyyy", d1, avon)
                h2 = DateAdd("yyyy", d1 + 1, avon)
                d2 = DateDiff("d", h1, abis)
                d3 = DateDiff("d", h1, h2)

                f_Alter = d1 + d2 / d3

            End If

        Else
            d1 = Int(DateDiff("m", avon, abis) / 12)
            h1 = DateAdd("yyyy", d1, avon)
            h2 = DateAdd("yyyy", d1 + 1, avon)
            d2 = DateDiff("d", h1, abis)
            d3 = DateDiff("d", h1, h2)

            f_Alter = d1 + d2 / d3
        End If
    End Function


    ''' <summary>
    ''' Returns 1 unless rgRenDynZeitPunkt is "Jahresende" and sigma is nonzero. Otherwise it
    ''' averages (T + k * i_sigma) / (T + k * i) over k = 0 to T - 1, with i_sigma being
    ''' fn_ersatzzins of i and sigma.
    ''' </summary>
    Friend Function fn_f_i_sigma_t(i As Double, sigma As Double, T As Integer) As Double
        Dim i_sigma As Double
        Dim sum_i As Double
        Dim k As Integer

        If rgRenDynZeitPunkt = "Jahresende" Then
            If sigma = 0 Then

                fn_f_i_sigma_t = 1
            Else
                i_sigma = fn_ersatzzins(i, sigma)

                sum_i = 0
                ' The k = 0 term is always 1, so T = 1 returns exactly 1.
                For k = 0 To T - 1
                    sum_i = sum_i + (T + k * i_sigma) / (T + k * i)
                Next
                fn_f_i_sigma_t = 1 / T * sum_i
            End If
        Else
            fn_f_i_sigma_t = 1
        End If
    End Function


    ''' <summary>
    ''' Floor of a for values within the Long range.
    ''' </summary>
    Friend Function GZ(a As Double) As Double

        Dim i As Long
        ' CLng rounds to the nearest value, with halves going to the even number, so the result is
        ' stepped down by one whenever rounding went up. Examples: 2.7 gives 3, then 2. -2.3 gives
        ' -2, then -3. 2.5 gives 2 and stays 2.
        i = CLng(a)
        If i <= a Then
            GZ = i
        Else
            GZ = i - 1
        End If

    End Function

End Module

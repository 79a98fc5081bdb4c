Partial Module vmb

    ''' <summary>
    ''' Fills buf_tw for one person by status buf_sd_dv. Columns are ages in whole years from 0 to
    ''' endeGesamt (115). Row 1 is the reserve of the chosen method, and 0 under present-value
    ''' methods. Row 2 is the total. Rows 3 to 8 are the parts switched on by buf_AltersrenteJn,
    ''' buf_arhrentejn, buf_InvrenteJn, buf_irhrentejn, buf_hblrentejn and the death-benefit flags.
    ''' </summary>
    Function get_BW(ByVal rtpath As String, ByVal rechnungsZins As Single, buf_tw(,) As Double, cache As cache) As Double(,)
        ' Age at which every later-years loop stops. The per-age vectors rxi hold entries 0 to
        ' 115, so this bound matches their last index.
        Dim endeGesamt As Integer = 115
        Dim x As Integer
        Dim err_msg As String = ""
        Dim i As Integer, g As Double
        Dim s As Integer
        Dim ts As System.Data.DataRow = Nothing
        Dim swRenten As Boolean
        Dim swKapital As Boolean
        ' winkr is Single, so the replacement rate returned by fn_ersatzzins is kept at single
        ' precision before it is passed to the commutation and annuity functions.
        Dim winkr As Single
        Dim sigma As Double
        ' Set only to 0 or 1 below. It works both as a switch that picks the formula for rows 3
        ' and 5 and as a multiplier inside those formulas.
        Dim rentenfaktor As Double
        Dim kuerzTab As Double() = Nothing
        Dim dBW As Double(,) = New Double(9, 116) {}
        ' Holds the Engbroks premium of the valuation year. Under every other method it stays 0,
        ' and only the label fallback near the end reads it.
        Dim kopraemieE As Double
        Dim RechArray As Double()
        Dim klasse As Integer
        Dim SVRentenFaktor As Single
        Dim SvFaktor As Single
        Dim rxi As Double()
        ' xo is assigned only in the active-type branch. For pensioners, invalids, widows and
        ' orphans it keeps its default 0, and lab_BE_x0 reports that 0.
        Dim xo As Double
        ' Gives the first age row of the active-type loops. Outside that branch it keeps its
        ' default 0, and that value still reaches handleBeteiligung and the former-employee
        ' scaling at the end.
        Dim ersterAktivenDatensatz As Integer
        ' One premium variable is shared by the Teilwert step, the per-year Engbroks step and the
        ' premium label. Branches that never compute a premium leave it at 0, so the label then
        ' shows 0.
        Dim kopraemie As Double
        Dim tw_xm As Double
        Dim rente As Double
        ' Double despite its name. In the pensioner, invalid, widow and orphan branches it holds
        ' the running pension amount, which is reduced once by DD and then grown year by year.
        Dim sngRenteDegr As Double

        ' Gives rxi entries for ages 0 to 115 before any branch replaces it with an interpolated
        ' or per-year vector.
        rxi = New Double(115) {}
        kopraemieE = 0

        unverfallbarkeit.get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)
        ' x is the last age with fluctuation: getEndAktiv() - 1, capped at 60 (an end of 67 gives
        ' 60, an end of 58 gives 57). -1 switches off the year loops that test i <= x.
        If useFluktuation Then
            ' When useFluktuation is False, x keeps its default 0. Every use of x below sits
            ' inside a useFluktuation test, so that 0 is never read.
            If vmf.useLinearFluktuation Then
                x = -1
            Else
                If getEndAktiv() - 1 < 60 Then
                    x = getEndAktiv() - 1
                Else
                    x = 60
                End If
            End If
        End If

        Dim buf_tw_ As Double(,)
        ' buf_tw_ keeps the array passed in, and both exits return this reference. Reassigning
        ' buf_tw later does not change what is returned.
        buf_tw_ = buf_tw

        ' klasse is buf_anz_renten when below 12, else BeginAktiv. It feeds every sigma and the
        ' fn_axr12-style annuity calls.
        If buf_anz_renten < 12 Then
            klasse = buf_anz_renten
        Else
            klasse = BeginAktiv
        End If
        ' Starting value only, computed before the error handler is set. The blocks below replace
        ' it when they set rentnerIndex and winkr for a part.
        sigma = vmb.fn_f_i_sigma_t(rechnungsZins, buf_arrendynproz / 100, klasse)

        ' Reset before any work, so an earlier error does not stick; only the error exit sets
        ' buf_berechnungsfehler again.
        glob_ptab_initial = True
        buf_berechnungsfehler = False

        ' The handler is set only from here on. Errors in the vesting, fluctuation-bound and sigma
        ' steps above are not caught and reach the caller.
        On Error GoTo err_exit

        ' buf_vek is rebuilt only under civil-servant pensions. In every other case, the
        ' buf_vek(0, glob_z) reads below see whatever buf_vek already held from earlier work.
        If isBeamtenVersorgung Then
            Select Case buf_sd_dv
                Case "Aktive(r)", "ehem. Aktive(r)"
                    If BeamtenVektor.buf_isBeamterAufZeit Then
                        ' For a fixed-term civil servant, the whole buf_vek comes back from one
                        ' call built from the base amount, the start date and buf_ktab, so nothing
                        ' is copied row by row here.
                        buf_vek = BeamtenVektor.build_beamtenvektorenBAZ(buf_arbasiswert, buf_anrbeg, buf_ktab, True, True)
                    Else
                        ' buf_ktab, buf_kuerzungsfaktor and buf_kuerzErrechnen are set per person
                        ' by fn_buf_ktab. Unless that ran for this person, they still hold the
                        ' values of the person processed before.
                        RechArray = BeamtenVektor.build_beamtenvektoren(buf_anrbeg, buf_ktab, buf_kuerzungsfaktor, buf_kuerzErrechnen, True)
                        ' The same 76 ages are copied into all six rows 0 to 5; entries above age
                        ' 75 keep their previous contents.
                        For i = 0 To 75
                            For s = 0 To 5
                                ' RechArray must hold at least 76 entries. A shorter result raises
                                ' an index error, which goes to err_exit and marks the person
                                ' "Fehler".
                                buf_vek(s, i) = RechArray(i)
                            Next
                        Next
                    End If

                Case "Beamte auf Zeit"
                    buf_vek = BeamtenVektor.build_beamtenvektorenBAZSachsen(buf_arbasiswert, buf_anrbeg, buf_ktab, True)
                Case Else
                    ' For any other status under civil-servant pensions, buf_vek is left as it is,
                    ' and only prognose.aktFaktor is set, to 99.
                    prognose.aktFaktor = 99
            End Select
        End If

        swKapital = False
        ' glob_z is shared state. It is 0 on entry to the branches, set to a retirement or end age
        ' inside them, and reset to 0 after them. The error exit skips that reset, so glob_z then
        ' keeps its last value.
        glob_z = 0

        ' Reading glob_DD once means every call below uses the same DD, even if the shared value
        ' changes while this method runs.
        Dim DD As Double = vmb.glob_DD
        On Error GoTo err_exit
        ' -9999 makes the first "<> rentnerIndex" test in the blocks below recompute winkr, the
        ' commutation values and sigma. Later blocks skip that work when the index is unchanged,
        ' so winkr and sigma must always be set together with rentnerIndex.
        Dim rentnerIndex As Double = -9999
        SVRentenFaktor = 1
        Select Case buf_sd_dv
            ' Fixed-term civil servants take the same path as active and former active members.
            ' Differences come only from buf_vek, built above, and from the buf_sd_dv tests
            ' inside.
            Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"
                ' Fluctuation is prepared before xo is read and before any handleFluktuation call
                ' in the pension blocks below.
                vmf.prepareFluktuation()
                xo = vmb.get_Xo()
                ' Starts one year before the year of xo, so that row 2 also exists at GZ(xo) - 1,
                ' which the Teilwert interpolation below reads.
                ersterAktivenDatensatz = CInt(GZ(xo)) - 1
                ' Only these two groups of rules are handled. Any other buf_sd_versregel leaves
                ' buf_tw untouched for active-type members, apart from the final scaling and
                ' handlers.
                Select Case buf_sd_versregel
                    ' These three rules share one pension path. Their differences come only from
                    ' the isBeamtenVersorgung tests inside it.
                    Case "Dynamik", "Beamtenversorgung", "Gehaltsabhängig"
                        If buf_rentenleistung Then
                            If buf_AltersrenteJn Then
                                swRenten = True
                                glob_z = buf_Altersrente_ab
                                ' rentenfaktor decides whether disability terms enter row 3. It is
                                ' 1 when no disability pension exists (unless
                                ' buf_ar_nur_als_aktiver) or when it ends at buf_Invrente_bis, and
                                ' 0 when it runs open-ended. glob_z is the age later used for the
                                ' buf_vek and kuerzTab lookups.
                                If Not buf_InvrenteJn Then
                                    If buf_ar_nur_als_aktiver = False Then
                                        rentenfaktor = 1
                                    Else
                                        rentenfaktor = 0
                                    End If
                                ElseIf buf_Invrente_bis = 0 Then
                                    rentenfaktor = 0
                                Else
                                    rentenfaktor = 1
                                    glob_z = buf_Invrente_bis
                                End If
                                ' First real pension index. It replaces the -9999 marker, so the
                                ' later blocks that compare against rentnerIndex skip
                                ' recomputation as long as the index stays the same.
                                rentnerIndex = CDbl(buf_arrendynproz) / 100
                                winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                                ' Commutation values are prepared with the current winkr before
                                ' the fnn_ functions use them. Each later block that changes winkr
                                ' calls get_Komm_BW again.
                                get_Komm_BW(rechnungsZins, winkr, False)
                                ' The first argument, 0 here, is the same index passed to
                                ' Bilmog.handleDegrMNtel for this part. Row 4 uses 1, row 5 uses
                                ' 2, row 6 uses 3, row 7 uses 4, and the death benefits use 5 to
                                ' 7.
                                rxi = fn_interpol(0, buf_arbasiswert, DD)
                                ' Primes Bilmog with the undegressed vector for index 0 before the
                                ' loop requests per-year vectors with handleDegrMNtel.
                                Bilmog.prepareDegrMntel(rxi)
                                ' Reads buf_vek at glob_z, so glob_z must already hold the
                                ' retirement or disability end age chosen just above.
                                vmf.prepareFluktuationAR(buf_vek(0, glob_z), 0)

                                ' dsA stays getEndAktiv() for the degressive PUC methods and
                                ' outside present-value methods; otherwise it follows i.
                                Dim dsA As Integer = getEndAktiv()
                                ' The row 3 value written here for getEndAktiv() itself is
                                ' replaced later. The old-age loop after the active period starts
                                ' at getEndAktiv() and runs under the same buf_AltersrenteJn
                                ' condition.
                                For i = ersterAktivenDatensatz To getEndAktiv()
                                    If vma.isBarwertVerfahren Then
                                        Select Case rgPUCBewertung
                                            ' Under these five PUC variants rxi becomes a per-year
                                            ' vector from Bilmog and dsA stays fixed. Every other
                                            ' present-value variant keeps the interpolated rxi and
                                            ' moves dsA with i.
                                            Case PUC.degressiv,
                                                 PUC.TORLALIN,
                                                 PUC.degressivAbZusage,
                                                 PUC.CSCEintritt,
                                                 PUC.CSCZusage
                                                rxi = Bilmog.handleDegrMNtel(0, buf_tws(i), i)
                                            Case Else
                                                dsA = i
                                        End Select
                                    End If
                                    ' Only active members get the NVO additions. Former active
                                    ' members and fixed-term civil servants keep rxi as it is.
                                    If TORLALIN.isNVO AndAlso buf_sd_dv = "Aktive(r)" Then
                                        rxi = TORLALIN.addiereBausteineAR(rxi, GZ(xm), i, buf_tws(i).Year)
                                    End If

                                    ' With rentenfaktor 0 only fnn_zaxaA enters. With 1, fnn_axai
                                    ' - fnn_axaiz is added to it.
                                    If rentenfaktor = 0 Then
                                        ' dsA is the first argument here. It is getEndAktiv() or
                                        ' i, depending on the method chosen above.
                                        buf_tw(3, i) = vmb.fnn_zaxaA(dsA, i, DD, rxi, rechnungsZins, winkr, klasse, rentnerIndex, sigma)
                                    Else
                                        buf_tw(3, i) = rentenfaktor * vmb.fnn_axai(i, DD, rxi, rechnungsZins, winkr, sigma, invalwert, -1) -
                                                       rentenfaktor * vmb.fnn_axaiz(i, DD, rxi, rechnungsZins, winkr, sigma, rentnerIndex, klasse, invalwert, -1) +
                                                       vmb.fnn_zaxaA(dsA, i, DD, rxi, rechnungsZins, winkr, klasse, rentnerIndex, sigma)
                                    End If

                                    If useFluktuation Then
                                        ' Fluctuation is added only up to age x. With linear
                                        ' fluctuation x is -1, so nothing is added here.
                                        If i <= x Then buf_tw(3, i) += vmf.handleFluktuationAR(rechnungsZins, i, DD, winkr, sigma, buf_tws(i))
                                    End If
                                Next

                                ' Receives rxi as the loop left it. When degression or the NVO
                                ' additions replaced it, that is the vector of the last age
                                ' processed.
                                TORLALIN.prepareTORLALINAr(rxi)

                                If isBeamtenVersorgung Then
                                    ' The SV reduction applies only from five buf_svjahre on.
                                    ' Below that, SVRentenFaktor keeps its value 1 and
                                    ' bufkGRVJahre is not updated.
                                    If buf_svjahre >= 5 Then
                                        ' Computed once at the retirement age. It scales rows 3, 7
                                        ' and 8 in the active years and rows 3, 4, 6, 7 and 8 in
                                        ' the sums from getEndAktiv() on. It stays 1 unless this
                                        ' branch runs.
                                        SVRentenFaktor = CSng(kuerzSV.fn_KurzSVR(vmb.F_JG_A_GRV(buf_sd_versregel), DD, buf_Altersrente_ab, False, buf_anz_renten * buf_arbasiswert * buf_vek(0, glob_z) / 100, cache))
                                        ' Row 3 at getEndAktiv() is scaled here but rewritten by
                                        ' the later-years loop. For that year the factor then
                                        ' comes only from the summation into row 2.
                                        For i = ersterAktivenDatensatz To getEndAktiv()
                                            buf_tw(3, i) *= SVRentenFaktor
                                        Next
                                        ' Set only when the SV reduction applies. Otherwise
                                        ' vma.bufkGRVJahre keeps whatever it held before this
                                        ' call.
                                        vma.bufkGRVJahre = buf_svjahre
                                    End If
                                End If
                            End If

                            ' Row 4 is filled for the active years here. The years from
                            ' getEndAktiv() on are written again by the later-years block under
                            ' the same flag.
                            If buf_arhrentejn Then
                                swRenten = True

                                ' Recompute only when the index changed; winkr, the commutation
                                ' values and sigma must stay consistent with rentnerIndex.
                                If buf_arrendynproz / 100 <> rentnerIndex Then
                                    rentnerIndex = buf_arrendynproz / 100
                                    winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                    get_Komm_BW(rechnungsZins, winkr, False)
                                    sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                                End If

                                ' Index 1 selects the survivor part after old age. Its degressive
                                ' vectors come from the same index in the loop below.
                                rxi = fn_interpol(1, buf_arhbasiswert, DD)

                                Bilmog.prepareDegrMntel(rxi)

                                ' dsA is declared anew for this block, so it restarts at
                                ' getEndAktiv() and does not carry the value left by the old-age
                                ' loop.
                                Dim dsA As Integer = getEndAktiv()
                                For i = ersterAktivenDatensatz To getEndAktiv()
                                    If vma.isBarwertVerfahren Then
                                        Select Case rgPUCBewertung
                                            Case PUC.degressiv,
                                                 PUC.TORLALIN,
                                                 PUC.degressivAbZusage,
                                                 PUC.CSCEintritt,
                                                 PUC.CSCZusage
                                                rxi = Bilmog.handleDegrMNtel(1, buf_tws(i), i)
                                            Case Else
                                                dsA = i
                                        End Select
                                    End If

                                    ' Row 4 at getEndAktiv() is overwritten by the later-years
                                    ' loop that runs under the same buf_arhrentejn flag.
                                    buf_tw(4, i) = vmb.fnn_axrw(dsA, i, DD, rxi, winkr, sigma)
                                Next
                            End If

                            ' Row 5 holds the disability pension. It sets glob_z again, so the SV
                            ' factor for row 5 further down reads buf_vek at this block's end age.
                            If buf_InvrenteJn Then
                                swRenten = True

                                ' Without an end age, glob_z comes from the text form of
                                ' buf_Altersrente_ab through PrAllg.texttonum.
                                If buf_Invrente_bis = 0 Then
                                    rentenfaktor = 0
                                    glob_z = PrAllg.texttonum(CStr(buf_Altersrente_ab), 1)
                                Else
                                    rentenfaktor = 1
                                    glob_z = buf_Invrente_bis
                                End If

                                ' Unlike the blocks that first compare the index, this block
                                ' always recomputes rentnerIndex, winkr, the commutation values
                                ' and sigma.
                                rentnerIndex = CDbl(buf_arrendynproz) / 100
                                winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                get_Komm_BW(rechnungsZins, winkr, False)
                                sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)

                                ' Index 2 selects the disability part. Its degressive vectors come
                                ' from the same index through handleDegrMNtel.
                                rxi = fn_interpol(2, buf_irbasiswert, DD)

                                Bilmog.prepareDegrMntel(rxi)

                                ' Prepares fluctuation for the disability part before the loop
                                ' adds handleFluktuationIR to row 5.
                                vmf.prepareFluktuationIR()

                                For i = ersterAktivenDatensatz To getEndAktiv()
                                    If TORLALIN.isNVO AndAlso buf_sd_dv = "Aktive(r)" Then
                                        rxi = TORLALIN.addiereBausteineIR(rxi, GZ(xm), i, buf_tws(i).Year, cache)
                                    End If

                                    ' Degression here depends on rgDegressiv alone, not on the PUC
                                    ' list used for rows 3 and 4, and no dsA is passed to the row
                                    ' 5 formulas.
                                    If rgDegressiv Then rxi = Bilmog.handleDegrMNtel(2, buf_tws(i), i)

                                    If rentenfaktor = 0 Then
                                        ' An open-ended disability pension is valued with
                                        ' fnn_axai. A time-limited one uses fnn_axaiz, with
                                        ' rentnerIndex and klasse, times rentenfaktor 1.
                                        buf_tw(5, i) = vmb.fnn_axai(i, DD, rxi, rechnungsZins, winkr, sigma, invalwert, 5)
                                    Else
                                        buf_tw(5, i) = rentenfaktor * vmb.fnn_axaiz(i, DD, rxi, rechnungsZins, winkr, sigma, rentnerIndex, klasse, invalwert, 5)
                                    End If

                                    If useFluktuation Then
                                        If i <= x Then buf_tw(5, i) += vmf.handleFluktuationIR(rechnungsZins, i, DD, winkr, sigma, buf_tws(i))
                                    End If
                                Next
                                ' Receives the disability vector as the loop left it, which is the
                                ' last age's vector when degression or NVO replaced it.
                                TORLALIN.prepareTORLALINIr(rxi)
                                ' SvFaktor is set only in this branch. Without a disability
                                ' pension it keeps its default 0, so row 5 adds nothing to row 2
                                ' from getEndAktiv() on.
                                SvFaktor = 1
                                If isBeamtenVersorgung Then
                                    If buf_svjahre >= 5 Then
                                        ' After this loop SvFaktor holds the factor of
                                        ' getEndAktiv(), which is later applied to row 5 for every
                                        ' year after the active period. When buf_svjahre is below
                                        ' 5 it stays 1.
                                        For i = ersterAktivenDatensatz To getEndAktiv()
                                            ' Unlike the old-age factor, which is evaluated once
                                            ' at buf_Altersrente_ab with False, this factor is
                                            ' evaluated for each age i with True.
                                            SvFaktor = kuerzSV.fn_KurzSVR(vmb.F_JG_A_GRV(buf_sd_versregel), DD, i, True, buf_anz_renten * buf_arbasiswert * buf_vek(0, glob_z) / 100, cache)
                                            ' Each active year of row 5 is scaled by its own age's
                                            ' factor, not by one shared value.
                                            buf_tw(5, i) = buf_tw(5, i) * SvFaktor
                                        Next
                                    End If
                                End If
                            End If

                            If buf_irhrentejn Then
                                ' The survivor part after disability changes glob_z and swRenten
                                ' only when there is a disability pension but no old-age pension.
                                If buf_AltersrenteJn = False And buf_InvrenteJn Then
                                    swRenten = True
                                    If buf_Invrente_bis = 0 Then
                                        glob_z = PrAllg.texttonum(CStr(buf_Altersrente_ab), 1)
                                    Else
                                        glob_z = buf_Invrente_bis
                                    End If
                                End If
                                If buf_arrendynproz / 100 <> rentnerIndex Then
                                    rentnerIndex = buf_arrendynproz / 100
                                    winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                    get_Komm_BW(rechnungsZins, winkr, False)
                                    sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                                End If

                                ' Index 3 selects the survivor part after disability. Rows 6 and 7
                                ' use different indices, so their vectors do not mix.
                                rxi = fn_interpol(3, buf_irhbasiswert, DD)
                                Bilmog.prepareDegrMntel(rxi)
                                For i = ersterAktivenDatensatz To getEndAktiv()
                                    If rgDegressiv Then rxi = Bilmog.handleDegrMNtel(3, buf_tws(i), i)
                                    ' Row 6 has no later-years loop in this branch. Its value at
                                    ' getEndAktiv() is the one that passes through F_BWx and the
                                    ' final sum, and columns after that keep what buf_tw already
                                    ' held.
                                    buf_tw(6, i) = vmb.fnn_axaiw(i, DD, rxi, rechnungsZins, winkr, sigma, invalwert)
                                Next

                            End If

                            If buf_hblrentejn Then
                                swRenten = True
                                If buf_arrendynproz / 100 <> rentnerIndex Then
                                    rentnerIndex = buf_arrendynproz / 100
                                    winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                    get_Komm_BW(rechnungsZins, winkr, False)
                                    sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                                End If
                                ' Index 4 selects the general survivor part written to row 7.
                                rxi = fn_interpol(4, buf_hrbasiswert, DD)
                                Bilmog.prepareDegrMntel(rxi)
                                ' Each survivor part is counted once. When its own row is filled
                                ' (row 4 for buf_arhrentejn, row 6 for buf_irhrentejn), row 7
                                ' leaves it out; otherwise row 7 adds it in the loop below.
                                Dim arbegin = 1
                                Dim irbegin = 1
                                If buf_arhrentejn Then
                                    arbegin = 0
                                End If
                                If buf_irhrentejn Then
                                    irbegin = 0
                                End If

                                Dim dsA As Integer = getEndAktiv()
                                ' Row 7 is filled here only up to getEndAktiv() - 1. From
                                ' getEndAktiv() on, only the loop below writes it, and that loop
                                ' runs only when row 4 is not in use.
                                For i = ersterAktivenDatensatz To getEndAktiv() - 1
                                    If vma.isBarwertVerfahren Then
                                        Select Case rgPUCBewertung
                                            Case PUC.degressiv,
                                                 PUC.TORLALIN,
                                                 PUC.degressivAbZusage,
                                                 PUC.CSCEintritt,
                                                 PUC.CSCZusage
                                                rxi = Bilmog.handleDegrMNtel(4, buf_tws(i), i)
                                            Case Else
                                                dsA = i
                                        End Select
                                    End If

                                    If TORLALIN.isNVO AndAlso buf_sd_dv = "Aktive(r)" Then
                                        rxi = TORLALIN.addiereBausteineHR(rxi, GZ(xm), i, buf_hrstartwert / 100, buf_tws(i).Year)
                                    End If

                                    buf_tw(7, i) = vmb.fnn_axaaw(i, DD, rxi, rechnungsZins, winkr, sigma, invalwert)
                                    ' Adds the post-disability survivor value only when row 6 is
                                    ' not filled, so that value is not counted twice.
                                    If irbegin = 1 Then buf_tw(7, i) += vmb.fnn_axaiw(i, DD, rxi, rechnungsZins, winkr, sigma, invalwert)
                                    ' Adds the post-retirement survivor value only when row 4 is
                                    ' not filled. dsA here follows the same PUC rule as for rows 3
                                    ' and 4.
                                    If arbegin = 1 Then buf_tw(7, i) += vmb.fnn_axrw(dsA, i, DD, rxi, winkr, sigma)

                                Next
                                ' Receives row 7's vector as the loop left it, for use by
                                ' TORLALIN's later reads.
                                TORLALIN.prepareTORLALINHr(rxi)
                                If arbegin = 1 And buf_arhrentejn = False Then

                                    If TORLALIN.isNVO Then
                                        ' Under NVO the starting amount comes from TORLALIN
                                        ' instead of the interpolated vector.
                                        rente = TORLALIN.getDIHKrxiHr()
                                    Else
                                        ' The loop above may have replaced rxi with per-year
                                        ' vectors, so under degression it is rebuilt before the
                                        ' amount is read.
                                        If rgDegressiv Then rxi = fn_interpol(4, buf_hrbasiswert, DD)
                                        ' The starting amount is the vector's entry at
                                        ' getEndAktiv() + 1, one age past the last active age.
                                        rente = rxi(getEndAktiv() + 1)
                                    End If
                                    ' For a former employee with bufEhemAktSchonRatierlich False
                                    ' under degression, the amount is multiplied by the factor at
                                    ' the retirement age.
                                    If bufEhemAktSchonRatierlich = False And buf_sd_dv = "ehem. Aktive(r)" And rgDegressiv Then
                                        ' The degressive vector is indexed by age. It is built
                                        ' with the year of buf_tws at buf_Altersrente_ab and read
                                        ' at that same age.
                                        Dim arrente() = Bilmog.mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, "", buf_tws(buf_Altersrente_ab).Year, startDatDegressiv)
                                        rente *= arrente(buf_Altersrente_ab)
                                    End If

                                    ' Covers getEndAktiv() up to endeGesamt. F_BWx later converts
                                    ' these values and they are summed with SVRentenFaktor.
                                    For i = getEndAktiv() To endeGesamt
                                        ' Under both CSC variants nothing is valued after the
                                        ' active period, so row 7 is set to 0 for those years.
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(7, i) = 0
                                        Else
                                            ' The amount grows by the pension index for each year
                                            ' past the retirement age. Example: 1000 at 2 %
                                            ' becomes 1020, then 1040.40.
                                            If i > buf_Altersrente_ab Then rente += rente * rentnerIndex

                                            ' arbegin is 1 on this path, so the value is the grown
                                            ' amount times fn_axrw at age i.
                                            buf_tw(7, i) = arbegin * rente * vmb.fn_axrw(i, winkr, sigma)
                                            ' Negative values are cut to 0.
                                            If buf_tw(7, i) < 0 Then buf_tw(7, i) = 0
                                        End If
                                    Next
                                End If
                                If isBeamtenVersorgung Then
                                    If buf_svjahre >= 5 Then
                                        ' Scales row 7 for the active years with the same old-age
                                        ' SV factor as rows 3 and 8.
                                        For i = ersterAktivenDatensatz To getEndAktiv()
                                            buf_tw(7, i) *= SVRentenFaktor
                                        Next
                                    End If
                                End If
                            End If

                            If useFluktuation Then
                                If Not vmf.useLinearFluktuation Then
                                    ' Survivor fluctuation exists only for the non-linear variant
                                    ' and is prepared just before use. winkr and sigma at this
                                    ' point are those left by the last block that set them.
                                    vmf.prepareFluktuationHR()
                                    ' Runs from the first active row up to x. If x is below
                                    ' ersterAktivenDatensatz, the loop does not run.
                                    For i = ersterAktivenDatensatz To x
                                        ' Fluctuation is added only when at least one survivor
                                        ' part is switched on, though it always goes into row 7.
                                        If buf_hblrentejn Or buf_irhrentejn Or buf_arhrentejn Then
                                            buf_tw(7, i) += vmf.handleFluktuationHR(rechnungsZins, i, DD, winkr, sigma, 7, buf_tws(i))
                                        End If
                                    Next
                                End If
                            End If

                            If buf_SterbegeldJn Or buf_IrSterbegeldJn Or buf_ArSterbegeldJn Then
                                ' Without an old-age death benefit, one vector built from
                                ' buf_sgbasiswert is used, even when only the disability death
                                ' benefit is switched on.
                                If buf_ArSterbegeldJn = False Then
                                    swRenten = True
                                    If buf_arrendynproz / 100 <> rentnerIndex Then
                                        rentnerIndex = buf_arrendynproz / 100
                                        winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                        swRenten = True
                                        get_Komm_BW(rechnungsZins, winkr, False)
                                    End If

                                    ' Index 5 selects the general death benefit.
                                    rxi = fn_interpol(5, buf_sgbasiswert, DD)
                                    Bilmog.prepareDegrMntel(rxi)

                                    For i = ersterAktivenDatensatz To getEndAktiv()
                                        If rgDegressiv Then rxi = Bilmog.handleDegrMNtel(5, buf_tws(i), i)
                                        ' The same vector is passed for all three death-benefit
                                        ' inputs of axas.
                                        buf_tw(8, i) = vmb.axas(i + DD, rechnungsZins, winkr, rxi, rxi, rxi)
                                    Next
                                Else
                                    ' Fresh arrays for the three death-benefit kinds. Their
                                    ' length, 116, matches the interpolated vectors.
                                    Dim rxIr As Double() = New Double(115) {}
                                    Dim rxSg As Double() = New Double(115) {}
                                    Dim rxAr As Double() = New Double(115) {}

                                    swRenten = True
                                    If buf_arrendynproz / 100 <> rentnerIndex Then
                                        rentnerIndex = buf_arrendynproz / 100
                                        winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                        swRenten = True
                                        get_Komm_BW(rechnungsZins, winkr, False)
                                    End If

                                    ' Vectors for kinds not chosen stay the fresh arrays allocated
                                    ' above, so those kinds add nothing.
                                    If buf_SterbegeldJn Then rxSg = fn_interpol(5, buf_sgbasiswert, DD)
                                    If buf_ArSterbegeldJn Then rxAr = fn_interpol(6, buf_ArSgBasiswert, DD)
                                    If buf_IrSterbegeldJn Then rxIr = fn_interpol(7, buf_IrSgBasiswert, DD)
                                    ' The basic death-benefit vector is primed even when
                                    ' buf_SterbegeldJn is off, in which case it is the zero array
                                    ' from above.
                                    Bilmog.prepareDegrMntel(rxSg)
                                    ' The old-age and disability death benefits use separate
                                    ' Bilmog slots, prepareDegrMntel3 and prepareDegrMntel2, so
                                    ' their degressive state stays apart from the basic one.
                                    If buf_ArSterbegeldJn Then Bilmog.prepareDegrMntel3(rxAr)
                                    If buf_IrSterbegeldJn Then Bilmog.prepareDegrMntel2(rxIr)
                                    For i = ersterAktivenDatensatz To getEndAktiv()
                                        If rgDegressiv Then
                                            If buf_SterbegeldJn Then rxSg = Bilmog.handleDegrMNtel(5, buf_tws(i), i)
                                            If buf_ArSterbegeldJn Then rxAr = Bilmog.handleDegrMNtel3(6, buf_tws(i), i)
                                            If buf_IrSterbegeldJn Then rxIr = Bilmog.handleDegrMNtel2(7, buf_tws(i), i)
                                        End If
                                        ' The three vectors are passed in the order basic,
                                        ' disability, old-age.
                                        buf_tw(8, i) = vmb.axas(i + DD, rechnungsZins, winkr, rxSg, rxIr, rxAr)
                                    Next

                                End If
                                If isBeamtenVersorgung Then
                                    If buf_svjahre >= 5 Then
                                        ' Row 8 in the active years is scaled by the old-age SV
                                        ' factor, like rows 3 and 7.
                                        For i = ersterAktivenDatensatz To getEndAktiv()
                                            buf_tw(8, i) *= SVRentenFaktor
                                        Next
                                    End If
                                End If
                            End If

                            ' Row 2 is summed here only up to getEndAktiv() - 1. The year
                            ' getEndAktiv() is rebuilt further down together with the later years.
                            For i = ersterAktivenDatensatz To getEndAktiv() - 1
                                buf_tw(2, i) = buf_tw(3, i) + buf_tw(4, i) + buf_tw(5, i) + buf_tw(6, i) + buf_tw(7, i) + buf_tw(8, i)
                            Next

                            ' Only the two Teilwert methods compute a premium from xo here.
                            ' Engbroks computes its own per year in the loop below, and other
                            ' methods keep 0.
                            Select Case rechengrundlagen.getBewertungsverfahren()
                                Case "EStG Teilwertverfahren", "HGB Teilwertverfahren"
                                    ' Row 2 at xo is taken between GZ(xo) - 1 and GZ(xo): start at
                                    ' GZ(xo), go back DD of the step, then forward DD times the
                                    ' fraction xo - GZ(xo). Example: 10000 and 9000 with DD 0.25
                                    ' and fraction 0.5 give 10000 - 250 + 125 = 9875.
                                    tw_xm = buf_tw(2, GZ(xo))
                                    tw_xm -= (buf_tw(2, GZ(xo)) - buf_tw(2, GZ(xo) - 1)) * DD
                                    tw_xm += (buf_tw(2, GZ(xo)) - buf_tw(2, GZ(xo) - 1)) * DD * (xo - GZ(xo))
                                    ' A positive buf_VwWert lowers the base for the premium, but
                                    ' never below zero.
                                    If buf_VwWert > 0 Then
                                        tw_xm -= buf_VwWert
                                        If tw_xm < 0 Then tw_xm = 0
                                    End If
                                    ' If g is 0 the premium is set to 0 instead of dividing, and
                                    ' the reserve below becomes the present value times kuerzTab.
                                    ' Example: 9875 / 12.5 gives a premium of 790 per year.
                                    g = vmb.axza(xo, rechnungsZins, 0)
                                    If g = 0 Then
                                        kopraemie = 0
                                    Else
                                        kopraemie = tw_xm / g
                                    End If
                                Case Else
                                    kopraemie = 0
                            End Select
                            ' Former employees under Dynamik or Gehaltsabhängig get no premium, so
                            ' their reserve is the scaled present value.
                            If buf_sd_dv = "ehem. Aktive(r)" AndAlso (buf_sd_versregel = "Dynamik" Or buf_sd_versregel = "Gehaltsabhängig") Then kopraemie = 0

                            ' kuerzTab supplies one reduction factor per age. The choice depends
                            ' on civil-servant status, tzvariante and whether the factor is
                            ' computed.
                            If isBeamtenVersorgung Then
                                If GlobalVars.tzvariante = 1 Then
                                    ' Without buf_kuerzErrechnen, the one fixed factor is used for
                                    ' all 116 ages.
                                    If buf_kuerzErrechnen = False Then
                                        ' 116 entries, ages 0 to 115, all set to the fixed
                                        ' buf_kuerzungsfaktor.
                                        kuerzTab = New Double(115) {}
                                        For r = 0 To 115
                                            kuerzTab(r) = buf_kuerzungsfaktor
                                        Next
                                    Else
                                        ' With a computed factor under tzvariante 1, the age is
                                        ' measured from BeamtenVektor.f_anrbeg() with "O" and both
                                        ' flags True.
                                        kuerzTab = vmb.fn_K_TZ(vmb.f_Alter(buf_gebdat, BeamtenVektor.f_anrbeg(), "O"), DD, buf_ktab, True, True)
                                    End If
                                Else
                                    ' Any other tzvariante measures the age from buf_eintritt and
                                    ' passes False as the last flag.
                                    kuerzTab = vmb.fn_K_TZ(vmb.f_Alter(buf_gebdat, buf_eintritt, "O"), DD, buf_ktab, True, False)
                                End If

                            Else
                                ' Outside civil-servant pensions, fn_buf_ktab leaves every
                                ' buf_ktab slot at -1 before this call reads it.
                                kuerzTab = vmb.fn_K_TZ(vmb.f_Alter(buf_gebdat, buf_eintritt, "O"), DD, buf_ktab, True, True)

                            End If

                            ' Read at glob_z, the age set in the pension branches above.
                            labEhAktKZ = kuerzTab(glob_z)

                            For i = ersterAktivenDatensatz To getEndAktiv()
                                Select Case rechengrundlagen.getBewertungsverfahren()
                                    Case "HGB Anwartschaftsbarwertverfahren",
                                         "HGB Anwartschaftsbarwertverfahren (PUC)",
                                         "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                                        ' Present-value methods have no reserve row in the active
                                        ' years. Methods not listed in this Select leave row 1 as
                                        ' it was.
                                        buf_tw(1, i) = 0
                                    ' Uses the single premium from xo for every active year, so
                                    ' the reserve follows the present value minus a fixed premium
                                    ' stream.
                                    Case "HGB Teilwertverfahren", "EStG Teilwertverfahren"
                                        ' Reserve = present value minus the value of the remaining
                                        ' premiums, scaled by that year's kuerzTab. Example:
                                        ' (20000 - 790 * 10) * 0.8 = 9680.
                                        buf_tw(1, i) = (buf_tw(2, i) - kopraemie * vmb.axza(i + DD, rechnungsZins, 0)) * kuerzTab(i)
                                    Case "HGB modifiziertes Teilwertverfahren nach Engbroks"
                                        ' Former employees under Dynamik or Gehaltsabhängig get
                                        ' premium 0. The line below then gives present value times
                                        ' kuerzTab, as in the Teilwert case.
                                        If buf_sd_dv = "ehem. Aktive(r)" And (buf_sd_versregel = "Dynamik" Or buf_sd_versregel = "Gehaltsabhängig") Then
                                            kopraemie = 0
                                        Else
                                            ' n is i - xo converted to Integer, which rounds
                                            ' halves to even. For n <= 0 the sum loop does not
                                            ' run, sum0 stays 0, and the premium becomes txm / g1.
                                            Dim n As Integer = i - xo
                                            Dim txm As Decimal = buf_tw(2, GZ(i))
                                            txm = txm - (buf_tw(2, GZ(i)) - buf_tw(2, GZ(i) - 1)) * DD
                                            txm = txm + (buf_tw(2, GZ(i)) - buf_tw(2, GZ(i) - 1)) * DD * (xo - GZ(xo))

                                            Dim sum0 As Decimal = 0
                                            ' vn = v^n and sum0 = 1 + v + ... + v^(n-1), with v =
                                            ' 1 / (1 + rechnungsZins). Example at 5 % and n = 2:
                                            ' vn = 0.9070 and sum0 = 1.9524.
                                            Dim vn As Decimal = CDec((1 / (1 + rechnungsZins)) ^ n)
                                            ' g1 is read at age i, while the reserve line below
                                            ' subtracts the premium times axza at i + DD.
                                            Dim g1 As Double = axza(i, rechnungsZins, 0)
                                            For tempzaehler As Integer = 0 To n - 1
                                                sum0 += 1 / ((1 + rechnungsZins) ^ tempzaehler)
                                            Next
                                            If g1 + sum0 = 0 Then
                                                kopraemie = 0
                                            Else
                                                ' Example: txm 9000, vn 0.9070, sum0 1.9524 and g1
                                                ' 10 give 0.9070 * 9000 / (1.9524 + 9.070) = 8163 /
                                                ' 11.0224, about 740.58.
                                                kopraemie = vn * txm / (sum0 + vn * g1)
                                            End If

                                            ' Unlike the other methods, this premium changes every
                                            ' year. The premium of the valuation year is kept in
                                            ' kopraemieE for the label.
                                            If rgBerechnungsStichTag.Year = buf_gebdat.Year + i Then kopraemieE = kopraemie
                                        End If
                                        ' The reserve uses this year's Engbroks premium. A later
                                        ' year's premium therefore never changes an earlier year's
                                        ' row 1.
                                        buf_tw(1, i) = (buf_tw(2, i) - kopraemie * vmb.axza(i + DD, rechnungsZins, 0)) * kuerzTab(i)

                                End Select

                            Next

                            ' Years before the commitment date carry no value: every row from 1 to
                            ' the upper bound of the first dimension is zeroed, and row 0 is kept.
                            ' From that date on, only negative reserves are cut to 0. An
                            ' unreadable buf_sd_zusdat makes CDate fail and ends in err_exit.
                            For i = ersterAktivenDatensatz To getEndAktiv()
                                If buf_tws(i) >= CDate(buf_sd_zusdat) Then
                                    If buf_tw(1, i) < 0 Then buf_tw(1, i) = 0
                                Else
                                    For v = 1 To UBound(buf_tw)
                                        buf_tw(v, i) = 0
                                    Next
                                End If
                            Next

                            ' Rebuilds row 3 from getEndAktiv() on as a running pension, replacing
                            ' the active-period value at that age.
                            If buf_AltersrenteJn Then
                                ' Same glob_z rule as in the pensioner branch: a positive
                                ' buf_Altersrente_ab directly, otherwise its text form through
                                ' PrAllg.texttonum.
                                If buf_Altersrente_ab > 0 Then
                                    glob_z = buf_Altersrente_ab
                                Else
                                    glob_z = PrAllg.texttonum(CStr(buf_Altersrente_ab), 1)
                                End If
                                If buf_arrendynproz / 100 <> rentnerIndex Then
                                    rentnerIndex = buf_arrendynproz / 100
                                    winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                    get_Komm_BW(rechnungsZins, winkr, False)
                                    sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                                End If

                                ' Under NVO the old-age amount comes from TORLALIN, and rxi is not
                                ' rebuilt here.
                                If TORLALIN.isNVO Then
                                    rente = TORLALIN.getDIHKrxiAr()
                                Else
                                    ' rxi is rebuilt because the blocks above may have left a
                                    ' per-year or different part's vector in it.
                                    rxi = fn_interpol(0, buf_arbasiswert, DD)
                                    rente = rxi(getEndAktiv() + 1)
                                    If bufEhemAktSchonRatierlich = False And buf_sd_dv = "ehem. Aktive(r)" And rgDegressiv Then
                                        Dim daten() = Bilmog.mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, "", buf_tws(buf_Altersrente_ab).Year, startDatDegressiv)
                                        rente *= daten(buf_Altersrente_ab)
                                    End If
                                    ' The life-expectancy factor applies only in the TORLALIN
                                    ' version without NVO.
                                    If PrConst.TORLALINVersion AndAlso Not TORLALIN.isNVO Then
                                        rente = rente * TORLALIN.bufAnhebungLebenserwartung
                                    End If
                                End If

                                ' i still holds the exit value of the loop above. That is
                                ' getEndAktiv() + 1 after a full run, or its start value if the
                                ' loop never ran, which is then also above getEndAktiv(). So the
                                ' last part of this test is always true here.
                                If PrConst.rentenDynFJ And rentnerIndex > 0 And i > getEndAktiv() Then

                                    For i = getEndAktiv() To endeGesamt
                                        ' With vma.rgGhTechnRentner, rente is read again each year
                                        ' from rxi(i + 1). Growth then applies once to that year's
                                        ' entry instead of compounding.
                                        If vma.rgGhTechnRentner Then rente = rxi(i + 1)
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(3, i) = 0
                                        Else
                                            If i > buf_Altersrente_ab Then rente += rente * rentnerIndex
                                            ' The pension index passed here is recomputed from
                                            ' buf_arrendynproz, not taken from rentnerIndex, and
                                            ' klasse and sigma come from above.
                                            buf_tw(3, i) = rente * vmb.fn_axr12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                        End If
                                    Next

                                Else

                                    For i = getEndAktiv() To endeGesamt
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(3, i) = 0
                                        Else
                                            If vma.rgGhTechnRentner Then rente = rxi(i + 1)
                                            buf_tw(3, i) = rente * vmb.fn_axr12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                            ' Negative old-age values are cut to 0 only on this
                                            ' path. The path above keeps them.
                                            If buf_tw(3, i) < 0 Then buf_tw(3, i) = 0
                                        End If
                                    Next

                                End If

                            End If

                            If buf_arhrentejn Then

                                If buf_arrendynproz / 100 <> rentnerIndex Then
                                    rentnerIndex = buf_arrendynproz / 100
                                    winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                    get_Komm_BW(rechnungsZins, winkr, False)
                                    sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                                End If

                                ' Under NVO row 4 starts from TORLALIN's survivor amount, the same
                                ' source as row 7.
                                If TORLALIN.isNVO Then
                                    rente = TORLALIN.getDIHKrxiHr()
                                Else
                                    rxi = fn_interpol(1, buf_arhbasiswert, DD)
                                    ' The amount at getEndAktiv() + 1 of the survivor vector for
                                    ' index 1 is the starting value for the later years.
                                    rente = rxi(getEndAktiv() + 1)
                                End If

                                'Berechnung Ehemalige ???
                                If bufEhemAktSchonRatierlich = False And buf_sd_dv = "ehem. Aktive(r)" And rgDegressiv Then
                                    Dim daten() = Bilmog.mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, "", buf_tws(buf_Altersrente_ab).Year, startDatDegressiv)
                                    rente *= daten(buf_Altersrente_ab)
                                End If

                                ' i holds the exit value of the last For loop that ran before this
                                ' point, which is normally past getEndAktiv(). So the test does
                                ' not depend on the current year.
                                If PrConst.rentenDynFJ And rentnerIndex > 0 And i > getEndAktiv() Then

                                    For i = getEndAktiv() To endeGesamt
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(4, i) = 0
                                        Else
                                            If i > buf_Altersrente_ab Then rente += rente * rentnerIndex

                                            ' The amount grows only past buf_Altersrente_ab.
                                            ' Example: 500 at 2 % gives 510, then 520.20.
                                            buf_tw(4, i) = rente * vmb.fn_axrw(i, winkr, sigma)
                                        End If
                                    Next
                                Else

                                    ' Without yearly growth, the same starting amount is valued at
                                    ' every age. Negative values are not cut here.
                                    For i = getEndAktiv() To endeGesamt
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(4, i) = 0
                                        Else
                                            buf_tw(4, i) = rente * vmb.fn_axrw(i, winkr, sigma)
                                        End If
                                    Next
                                End If
                            End If

                            ' Only the basic and old-age death benefits continue after the active
                            ' period. A disability death benefit alone writes nothing from
                            ' getEndAktiv() on.
                            If buf_SterbegeldJn Or buf_ArSterbegeldJn Then
                                If buf_arrendynproz / 100 <> rentnerIndex Then
                                    rentnerIndex = buf_arrendynproz / 100
                                    winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                                    get_Komm_BW(rechnungsZins, winkr, False)
                                    sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                                End If

                                If TORLALIN.isNVO Then
                                    rente = TORLALIN.getDIHKrxiAr()
                                Else
                                    If buf_ArSterbegeldJn Then
                                        ' When both are switched on, the old-age death-benefit
                                        ' vector takes precedence over the basic one.
                                        rxi = vmb.fn_interpol(6, buf_ArSgBasiswert, DD)
                                    Else
                                        rxi = vmb.fn_interpol(5, buf_sgbasiswert, DD)
                                    End If

                                    ' The starting amount is read one age past getEndAktiv(), as
                                    ' for the pension rows.
                                    rente = rxi(getEndAktiv() + 1)
                                End If
                                If bufEhemAktSchonRatierlich = False And buf_sd_dv = "ehem. Aktive(r)" And rgDegressiv Then
                                    Dim daten() = Bilmog.mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, "", buf_tws(buf_Altersrente_ab).Year, startDatDegressiv)
                                    rente *= daten(buf_Altersrente_ab)
                                End If

                                ' As above, i is the exit value of the previous loop, not a year
                                ' being processed.
                                If PrConst.rentenDynFJ And rentnerIndex > 0 And i > getEndAktiv() Then

                                    For i = getEndAktiv() To endeGesamt
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(8, i) = 0
                                        Else
                                            If i > buf_Altersrente_ab Then rente += rente * rentnerIndex

                                            ' fn_axiS takes only the age and winkr, so sigma and
                                            ' klasse play no part in row 8.
                                            buf_tw(8, i) = rente * vmb.fn_axiS(i, winkr)
                                        End If
                                    Next
                                Else

                                    For i = getEndAktiv() To endeGesamt
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(8, i) = 0
                                        Else
                                            buf_tw(8, i) = rente * vmb.fn_axiS(i, winkr)
                                        End If
                                    Next
                                End If
                                swRenten = True

                            End If

                            ' Assigning an array copies only the reference, so dBW and buf_tw are
                            ' the same array. The loop below stays correct only because i ascends:
                            ' each step reads years i and i + 1 before either is overwritten, and
                            ' year i + 1 is rewritten only in the next step.
                            dBW = buf_tw

                            ' Row 9 is converted with the others but not summed into row 2. The
                            ' last year has no successor, so 0 is passed for it.
                            For i = getEndAktiv() To endeGesamt
                                For s = 3 To 9
                                    If i + 1 <= endeGesamt Then
                                        buf_tw(s, i) = vmb.F_BWx(i + DD, dBW(s, i), dBW(s, i + 1))
                                    Else
                                        buf_tw(s, i) = vmb.F_BWx(i + DD, dBW(s, i), 0)
                                    End If

                                Next
                            Next

                            ' Unlike the pensioner branches, which add to row 2, row 2 is rebuilt
                            ' from zero for these years.
                            buf_tw(2, getEndAktiv()) = 0
                            For i = getEndAktiv() To endeGesamt
                                buf_tw(2, i) = 0
                            Next

                            ' From getEndAktiv() on, the SV factors are applied here at summation
                            ' to the values from the later-year loops.
                            For i = getEndAktiv() To endeGesamt
                                buf_tw(2, i) = buf_tw(2, i) + (buf_tw(3, i) * SVRentenFaktor)
                                buf_tw(2, i) = buf_tw(2, i) + (buf_tw(4, i) * SVRentenFaktor)
                                buf_tw(2, i) = buf_tw(2, i) + (buf_tw(5, i) * SvFaktor)
                                buf_tw(2, i) = buf_tw(2, i) + (buf_tw(6, i) * SVRentenFaktor)
                                buf_tw(2, i) = buf_tw(2, i) + (buf_tw(7, i) * SVRentenFaktor)
                                buf_tw(2, i) = buf_tw(2, i) + (buf_tw(8, i) * SVRentenFaktor)

                                If vma.isBarwertVerfahren Then
                                    buf_tw(1, i) = 0
                                Else
                                    ' Years after the active period use the kuerzTab factor of
                                    ' getEndAktiv().
                                    buf_tw(1, i) = buf_tw(2, i) * kuerzTab(getEndAktiv())
                                End If
                            Next
                        End If

                    Case "Kapitalzusage"
                        ' kuerzTab is set here too, because the former-employee scaling at the end
                        ' needs it.
                        kuerzTab = vmb.fn_K_TZ(vmb.f_Alter(buf_gebdat, BeamtenVektor.f_anrbeg(), "G"), DD, buf_ktab, True, True)
                        ' Kapitalzusage fills buf_tw through getKapitalleistung alone, and none of
                        ' the pension rows, premium or F_BWx steps above run for it. The kuerzTab
                        ' line above measures the age with "G", where the pension path uses "O".
                        swKapital = getKapitalleistung(buf_tw, rechnungsZins, DD, buf_Altersrente_ab, buf_arbasiswert, False, buf_ktab)
                End Select

            ' For pensioners, rows 3 to 8 start at xmg - 1 and run to endeGesamt. Row 2 is then
            ' built by adding to its incoming values.
            Case "Rentner(in)"

                If buf_rentenleistung Then
                    If buf_AltersrenteJn Then
                        ' glob_z takes the retirement age when there is no disability pension, or
                        ' the disability end age when one exists. Otherwise it is left unchanged.
                        If buf_InvrenteJn = False Then
                            If buf_Altersrente_ab > 0 Then
                                glob_z = buf_Altersrente_ab
                            Else
                                glob_z = PrAllg.texttonum(CStr(buf_Altersrente_ab), 1)
                            End If
                            swRenten = True
                        Else
                            If buf_Invrente_bis > 0 Then
                                glob_z = buf_Invrente_bis
                                swRenten = True
                            Else
                                ' An open-ended disability pension together with an old-age
                                ' pension switches swRenten off here.
                                swRenten = False
                            End If
                        End If

                        ' Always recomputed at the start of the pensioner branch, so the -9999
                        ' marker never reaches the comparisons below.
                        rentnerIndex = CDbl(buf_arrendynproz) / 100

                        winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                        get_Komm_BW(rechnungsZins, winkr, False)
                        sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)

                        ' The base amount is reduced by the DD share of one year's increase, then
                        ' grows by the index once per year after the valuation year. Example: 1000
                        ' at 2 % with DD = 0.5 gives 990, then 1009.80.
                        sngRenteDegr = buf_arbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        ' Applies the TORLALIN life-expectancy factor to the old-age amount only.
                        ' The survivor and disability amounts below do not get it.
                        If PrConst.TORLALINVersion AndAlso Not TORLALIN.isNVO Then
                            sngRenteDegr *= TORLALIN.bufAnhebungLebenserwartung
                        End If

                        ' Without a disability pension, row 3 starts at getEndAktiv() - 1 at the
                        ' earliest, and later still when xmg - 1 is larger. Earlier ages keep what
                        ' buf_tw held.
                        If buf_InvrenteJn = False Then

                            For i = getEndAktiv() - 1 To endeGesamt

                                If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                    ' Growth applies only after the valuation year and only beyond
                                    ' getEndAktiv().
                                    If buf_tws(i).Year > rgBerechnungsStichTag.Year And i > getEndAktiv() Then sngRenteDegr += sngRenteDegr * rentnerIndex
                                End If
                                If i >= xmg - 1 Then
                                    ' The yearly amount is buf_anz_renten times the running
                                    ' amount, passed through handleSonderzahlungPA. Example: 12 *
                                    ' 990 passes 11880.
                                    buf_tw(3, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axr12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                End If

                            Next

                        Else
                            ' With a time-limited disability pension, row 3 runs from xmg - 1 and
                            ' switches from deferred to running valuation at getEndAktiv().
                            If buf_Invrente_bis > 0 Then

                                For i = xmg - 1 To endeGesamt

                                    If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                        ' Growth here does not wait for getEndAktiv(), only for
                                        ' years after the valuation year.
                                        If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                                    End If
                                    ' Before getEndAktiv() the value comes from fn_zaxiA12 with
                                    ' getEndAktiv() as its end; from then on it comes from
                                    ' fn_axr12.
                                    If i + DD < getEndAktiv() Then
                                        buf_tw(3, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_zaxiA12(i, getEndAktiv(), rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                    Else
                                        buf_tw(3, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axr12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                    End If
                                Next
                            End If
                        End If

                    End If

                    If buf_InvrenteJn Then
                        If buf_Invrente_bis > 0 Then
                            glob_z = buf_Invrente_bis
                            swRenten = True
                        ElseIf buf_AltersrenteJn = False Then
                            swRenten = True
                            glob_z = PrAllg.texttonum(CStr(buf_Altersrente_ab), 1)
                        End If

                        rentnerIndex = CDbl(buf_arrendynproz) / 100
                        winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                        get_Komm_BW(rechnungsZins, winkr, False)
                        sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)

                        ' The disability amount gets the same DD reduction but no TORLALIN
                        ' life-expectancy factor.
                        sngRenteDegr = buf_irbasiswert

                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        If buf_Invrente_bis > 0 Then

                            ' A time-limited disability pension is valued only up to getEndAktiv()
                            ' - 1.
                            For i = xmg - 1 To getEndAktiv() - 1
                                If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                    If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                                End If
                                ' Row 5 uses fn_axzi12, the time-limited form, up to getEndAktiv()
                                ' - 1.
                                buf_tw(5, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axzi12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                            Next
                        Else
                            ' An open-ended disability pension fills row 5 only when there is no
                            ' old-age pension.
                            If buf_AltersrenteJn = False Then
                                For i = xmg - 1 To endeGesamt
                                    If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                        If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                                    End If
                                    If i + DD < getEndAktiv() Then
                                        ' Before getEndAktiv() the disability annuity is valued
                                        ' with getEndAktiv() as its end. From then on, row 5
                                        ' switches to the old-age annuity fn_axr12.
                                        buf_tw(5, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axi12(i, getEndAktiv(), rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                    Else
                                        buf_tw(5, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axr12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                    End If
                                Next
                            End If

                        End If

                    End If

                    ' Row 4 for pensioners needs both an old-age pension and the survivor part
                    ' after it.
                    If buf_AltersrenteJn And buf_arhrentejn Then
                        swRenten = True
                        If buf_arrendynproz / 100 <> rentnerIndex Then
                            rentnerIndex = buf_arrendynproz / 100
                            winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                            get_Komm_BW(rechnungsZins, winkr, False)
                            sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        End If
                        sngRenteDegr = buf_arhbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        For i = xmg - 1 To endeGesamt
                            ' As for row 3 without disability, growth applies only beyond
                            ' getEndAktiv() and after the valuation year.
                            If PrConst.rentenDynFJ And rentnerIndex > 0 And i > getEndAktiv() Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                            End If
                            ' Row 4 is written only from i + DD >= getEndAktiv(). Earlier ages
                            ' keep what buf_tw held.
                            If i + DD >= getEndAktiv() Then
                                buf_tw(4, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axrw(i, winkr, sigma)
                            End If

                        Next
                    End If

                    ' Row 6 needs both a disability pension and the survivor part after it.
                    If buf_InvrenteJn And buf_irhrentejn Then
                        swRenten = True
                        If buf_arrendynproz / 100 <> rentnerIndex Then
                            rentnerIndex = buf_arrendynproz / 100
                            winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                            get_Komm_BW(rechnungsZins, winkr, False)
                            sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        End If
                        sngRenteDegr = buf_irhbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        For i = xmg - 1 To endeGesamt
                            If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                            End If
                            ' This test uses i alone, without DD, unlike the i + DD tests in the
                            ' other blocks.
                            If i < getEndAktiv() Then

                                buf_tw(6, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axiw(i, winkr, sigma, True)
                            Else
                                ' This block runs after the row 4 block above, so from
                                ' getEndAktiv() on it overwrites row 4. With buf_Invrente_bis = 0
                                ' it writes this value, otherwise 0.
                                If buf_Invrente_bis = 0 Then
                                    buf_tw(4, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axrw(i, winkr, sigma)
                                Else
                                    buf_tw(4, i) = 0
                                End If
                            End If
                        Next
                    End If

                    ' Row 7 for pensioners is valued with fn_axiw before getEndAktiv() and with
                    ' fn_axrw from then on.
                    If buf_hblrentejn Then
                        swRenten = True
                        If buf_arrendynproz / 100 <> rentnerIndex Then
                            rentnerIndex = buf_arrendynproz / 100
                            winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                            swRenten = True
                            get_Komm_BW(rechnungsZins, winkr, False)
                            sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        End If

                        sngRenteDegr = buf_hrbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        For i = xmg - 1 To endeGesamt

                            If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                            End If
                            ' Same single-count rule: row 7 takes the part before getEndAktiv()
                            ' only when there is no row 6, and the later part only when there is
                            ' no row 4.
                            If i + DD < getEndAktiv() Then
                                If buf_irhrentejn = False Then
                                    buf_tw(7, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axiw(i, winkr, sigma, True)
                                End If

                            Else
                                If buf_arhrentejn = False Then
                                    buf_tw(7, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axrw(i, winkr, sigma)
                                End If

                            End If
                        Next

                    End If

                    ' Row 8 starts from the death-benefit base, reduced by DD and grown like the
                    ' pensions.
                    If buf_SterbegeldJn Then
                        swRenten = True
                        If buf_arrendynproz / 100 <> rentnerIndex Then
                            rentnerIndex = buf_arrendynproz / 100
                            winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                            swRenten = True
                            get_Komm_BW(rechnungsZins, winkr, False)
                            sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        End If

                        sngRenteDegr = buf_sgbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        For i = xmg - 1 To endeGesamt

                            If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                            End If

                            ' Unlike the pension rows, the death benefit is neither multiplied by
                            ' buf_anz_renten nor passed through handleSonderzahlungPA.
                            buf_tw(8, i) = sngRenteDegr * fn_axiS(i, winkr)
                        Next

                    End If

                    ' dBW aliases buf_tw here too; keep i ascending so that year i + 1 is read
                    ' before it is overwritten.
                    dBW = buf_tw
                    For i = xmg - 1 To endeGesamt
                        For s = 3 To 9
                            If i + 1 <= endeGesamt Then
                                buf_tw(s, i) = vmb.F_BWx(i + DD, dBW(s, i), dBW(s, i + 1))
                            Else
                                buf_tw(s, i) = vmb.F_BWx(i + DD, dBW(s, i), 0)
                            End If
                        Next
                    Next

                    ' Row 2 is added to, not reset, so it must hold 0 for these years on entry.
                    ' Only rows 3 to 8 are summed; row 9 is converted above but left out.
                    For i = xmg - 1 To endeGesamt
                        For s = 3 To 8
                            buf_tw(2, i) = buf_tw(2, i) + buf_tw(s, i)
                        Next
                        If vma.isBarwertVerfahren Then
                            buf_tw(1, i) = 0
                        Else
                            buf_tw(1, i) = buf_tw(2, i)
                        End If
                    Next
                End If

            'Invalide, also auch 'BU'
            Case "Invalide"

                ' For invalids, rows 3 to 8 start at xmg - 1 and row 2 is added to, as for
                ' pensioners.
                If buf_rentenleistung Then
                    If buf_AltersrenteJn Then
                        ' Without a disability pension this case neither sets glob_z nor changes
                        ' swRenten.
                        If buf_InvrenteJn = False Then
                            ' nur rente nach ausscheiden als aktiver
                        Else
                            If buf_Invrente_bis > 0 Then
                                glob_z = buf_Invrente_bis
                                swRenten = True
                            Else
                                swRenten = False
                            End If
                        End If

                        rentnerIndex = CDbl(buf_arrendynproz) / 100
                        winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                        get_Komm_BW(rechnungsZins, winkr, False)
                        sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)

                        sngRenteDegr = buf_arbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        ' The life-expectancy factor applies to the old-age amount only, as in the
                        ' pensioner branch.
                        If PrConst.TORLALINVersion AndAlso Not TORLALIN.isNVO Then
                            sngRenteDegr *= TORLALIN.bufAnhebungLebenserwartung
                        End If

                        ' For an invalid, row 3 is written only when a disability pension exists
                        ' and it ends at buf_Invrente_bis. Otherwise row 3 keeps its incoming
                        ' values.
                        If buf_InvrenteJn Then
                            If buf_Invrente_bis > 0 Then

                                For i = xmg - 1 To endeGesamt

                                    If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                        If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                                    End If
                                    If i + DD < getEndAktiv() Then
                                        buf_tw(3, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_zaxiA12(i, getEndAktiv(), rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                    Else
                                        buf_tw(3, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axr12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                    End If
                                Next
                            End If
                        End If

                    End If

                    ' Row 5 for invalids follows the same rules as for pensioners: time-limited up
                    ' to getEndAktiv() - 1, or open-ended only without an old-age pension.
                    If buf_InvrenteJn Then
                        If buf_Invrente_bis > 0 Then
                            glob_z = buf_Invrente_bis
                            swRenten = True
                        ElseIf buf_AltersrenteJn = False Then
                            swRenten = True
                            glob_z = PrAllg.texttonum(CStr(buf_Altersrente_ab), 1)
                        End If

                        rentnerIndex = CDbl(buf_arrendynproz) / 100
                        winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                        get_Komm_BW(rechnungsZins, winkr, False)
                        sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)

                        ' As in the pensioner branch, the disability amount gets no
                        ' life-expectancy factor.
                        sngRenteDegr = buf_irbasiswert

                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        If buf_Invrente_bis > 0 Then

                            For i = xmg - 1 To getEndAktiv() - 1
                                If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                    If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                                End If
                                buf_tw(5, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axzi12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                            Next
                        Else
                            If buf_AltersrenteJn = False Then
                                For i = xmg - 1 To endeGesamt
                                    If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                        If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                                    End If
                                    If i + DD < getEndAktiv() Then
                                        buf_tw(5, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axi12(i, getEndAktiv(), rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                    Else
                                        buf_tw(5, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axr12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                    End If
                                Next
                            End If

                        End If

                    End If

                    ' Row 4 for invalids is written only from i + DD >= getEndAktiv(), with growth
                    ' only beyond getEndAktiv().
                    If buf_AltersrenteJn And buf_arhrentejn Then
                        swRenten = True
                        If buf_arrendynproz / 100 <> rentnerIndex Then
                            rentnerIndex = buf_arrendynproz / 100
                            winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                            get_Komm_BW(rechnungsZins, winkr, False)
                            sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        End If

                        sngRenteDegr = buf_arhbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        For i = xmg - 1 To endeGesamt
                            If PrConst.rentenDynFJ And rentnerIndex > 0 And i > getEndAktiv() Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                            End If
                            ' Ages before this threshold keep what row 4 held on entry.
                            If i + DD >= getEndAktiv() Then
                                buf_tw(4, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axrw(i, winkr, sigma)
                            End If

                        Next
                    End If

                    ' From getEndAktiv() on, this block overwrites row 4, as the matching
                    ' pensioner block does.
                    If buf_InvrenteJn And buf_irhrentejn Then
                        swRenten = True
                        If buf_arrendynproz / 100 <> rentnerIndex Then
                            rentnerIndex = buf_arrendynproz / 100
                            winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                            get_Komm_BW(rechnungsZins, winkr, False)
                            sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        End If
                        sngRenteDegr = buf_irhbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        For i = xmg - 1 To endeGesamt
                            If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                            End If
                            ' Like the pensioner block, the switch compares i itself, not i + DD,
                            ' with getEndAktiv().
                            If i < getEndAktiv() Then

                                buf_tw(6, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axiw(i, winkr, sigma, True)

                            Else
                                If buf_Invrente_bis = 0 Then
                                    buf_tw(4, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axrw(i, winkr, sigma)
                                Else
                                    buf_tw(4, i) = 0
                                End If
                            End If

                        Next

                    End If

                    ' Row 7 for invalids can combine two amounts, the survivor amount and a share
                    ' of the disability base.
                    If buf_hblrentejn Then
                        swRenten = True
                        If buf_arrendynproz / 100 <> rentnerIndex Then
                            rentnerIndex = buf_arrendynproz / 100
                            winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                            swRenten = True
                            get_Komm_BW(rechnungsZins, winkr, False)
                            sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        End If

                        Dim sngRenteDegrZusatz As Double

                        sngRenteDegr = buf_hrbasiswert
                        ' The extra amount is buf_hrGrundwert percent of the disability base.
                        ' Example: 2000 with 60 gives 1200, and the DD reduction below makes it
                        ' 1188 at 2 % with DD 0.5.
                        sngRenteDegrZusatz = buf_irbasiswert / 100 * buf_hrGrundwert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)
                        ' Both amounts get the same DD reduction, so their difference stays in
                        ' proportion.
                        sngRenteDegrZusatz -= DD * (sngRenteDegrZusatz * rentnerIndex)
                        For i = xmg - 1 To endeGesamt

                            If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                ' Both amounts grow together, so each year's split into the two
                                ' fn_axiw terms uses the same index.
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then
                                    sngRenteDegr += sngRenteDegr * rentnerIndex
                                    sngRenteDegrZusatz += sngRenteDegrZusatz * rentnerIndex

                                End If
                            End If
                            If i + DD < getEndAktiv() Then
                                If buf_irhrentejn = False Then
                                    ' For a percentage value with differing basis values, the
                                    ' amount is split into two parts. sngRenteDegr is valued with
                                    ' fn_axiw(..., True), and the difference sngRenteDegrZusatz -
                                    ' sngRenteDegr with fn_axiw(..., False).
                                    If buf_HrWertArt = "%" And buf_irbasiswert <> buf_arbasiswert Then
                                        Dim BauSto As Double = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axiw(i, winkr, sigma, True)

                                        Dim BauSto0 As Double = handleSonderzahlungPA(buf_anz_renten * (sngRenteDegrZusatz - sngRenteDegr)) * fn_axiw(i, winkr, sigma, False)
                                        buf_tw(7, i) = BauSto0 + BauSto
                                    Else
                                        buf_tw(7, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axiw(i, winkr, sigma, True)
                                    End If

                                End If

                            Else
                                If buf_arhrentejn = False Then
                                    buf_tw(7, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axrw(i, winkr, sigma)
                                End If

                            End If
                        Next

                    End If

                    ' Row 8 for invalids is built like the pensioner death benefit, without
                    ' buf_anz_renten or handleSonderzahlungPA.
                    If buf_SterbegeldJn Then
                        swRenten = True
                        If buf_arrendynproz / 100 <> rentnerIndex Then
                            rentnerIndex = buf_arrendynproz / 100
                            winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                            swRenten = True
                            get_Komm_BW(rechnungsZins, winkr, False)
                            sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        End If

                        sngRenteDegr = buf_sgbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        For i = xmg - 1 To endeGesamt

                            If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex
                            End If

                            ' fn_axiS takes only the age and winkr, so the death benefit does not
                            ' depend on sigma.
                            buf_tw(8, i) = sngRenteDegr * fn_axiS(i, winkr)
                        Next

                    End If

                    ' dBW aliases buf_tw; the ascending order is required as above.
                    dBW = buf_tw
                    For i = xmg - 1 To endeGesamt
                        For s = 3 To 9
                            If i + 1 <= endeGesamt Then
                                buf_tw(s, i) = vmb.F_BWx(i + DD, dBW(s, i), dBW(s, i + 1))
                            Else
                                buf_tw(s, i) = vmb.F_BWx(i + DD, dBW(s, i), 0)
                            End If
                        Next
                    Next

                    ' Row 2 is added to, not reset, so it must be 0 for these years on entry.
                    For i = xmg - 1 To endeGesamt
                        For s = 3 To 8
                            buf_tw(2, i) = buf_tw(2, i) + buf_tw(s, i)
                        Next
                        If vma.isBarwertVerfahren Then
                            buf_tw(1, i) = 0
                        Else
                            buf_tw(1, i) = buf_tw(2, i)
                        End If
                    Next
                End If

            'Witwen
            Case "Witwe(r)"
                ' For widows only row 7 is filled, and row 2 is later replaced by it.
                If buf_rentenleistung Then
                    If buf_hblrentejn Then
                        swRenten = True
                        rentnerIndex = CDbl(buf_arrendynproz) / 100
                        winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                        sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        get_Komm_BW(rechnungsZins, winkr, False)

                        sngRenteDegr = buf_hrbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        ' Widow amounts get the life-expectancy factor too.
                        If PrConst.TORLALINVersion AndAlso Not TORLALIN.isNVO Then
                            sngRenteDegr *= TORLALIN.bufAnhebungLebenserwartung
                        End If
                        For i = xmg - 1 To endeGesamt

                            If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then
                                    sngRenteDegr += sngRenteDegr * rentnerIndex
                                End If
                            End If

                            ' fn_axw12 receives rentnerIndex directly, where the other branches
                            ' pass buf_arrendynproz / 100 again.
                            buf_tw(7, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axw12(i, rechnungsZins, winkr, klasse, rentnerIndex, sigma)

                        Next

                    End If
                    ' dBW aliases buf_tw; the ascending order is required as above.
                    dBW = buf_tw
                    For i = xmg - 1 To endeGesamt
                        For s = 3 To 9
                            If i + 1 <= endeGesamt Then
                                buf_tw(s, i) = vmb.F_BWx(i + DD, dBW(s, i), dBW(s, i + 1))
                            Else
                                buf_tw(s, i) = vmb.F_BWx(i + DD, dBW(s, i), 0)
                            End If
                        Next
                    Next
                    For i = xmg - 1 To endeGesamt
                        ' For widows, row 2 is replaced by row 7 alone.
                        buf_tw(2, i) = buf_tw(7, i)
                        If vma.isBarwertVerfahren Then
                            buf_tw(1, i) = 0
                        Else
                            buf_tw(1, i) = buf_tw(2, i)
                        End If
                    Next
                End If

            'Waisen
            Case "Waise"

                ' For orphans only row 7 is valued, from age 0 up to endWaisen.
                If buf_rentenleistung Then
                    If buf_hblrentejn Then
                        swRenten = True
                        rentnerIndex = CDbl(buf_arrendynproz) / 100
                        winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                        sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        sngRenteDegr = buf_hrbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        ' The loop reads buf_tws from age 0, so buf_tws must have entries up to
                        ' endWaisen.
                        For i = 0 To endWaisen

                            If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex

                            End If

                            ' Row 7 is written only while i + DD < endWaisen. Later ages keep what
                            ' the array already held.
                            If i + DD < endWaisen Then
                                ' fn_az gets winkr, the age and DD, and takes no sigma or klasse.
                                buf_tw(7, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_az(winkr, i, DD)
                            End If
                        Next

                    End If

                    ' Orphan values skip the F_BWx conversion that the other statuses apply before
                    ' summing.
                    For i = 0 To endWaisen
                        buf_tw(2, i) = buf_tw(7, i)
                        If vma.isBarwertVerfahren Then
                            buf_tw(1, i) = 0
                        Else
                            buf_tw(1, i) = buf_tw(2, i)
                        End If
                    Next

                End If

            ' A lifelong orphan payment is valued in three age ranges: below 20, from 20 up to
            ' getEndAktiv(), and after that.
            Case "Waise (lebensl. Zahlung)"
                If buf_rentenleistung Then

                    If buf_hblrentejn Then
                        swRenten = True
                        rentnerIndex = CDbl(buf_arrendynproz) / 100
                        winkr = vmb.fn_ersatzzins(rechnungsZins, rentnerIndex)
                        sigma = vmb.fn_f_i_sigma_t(rechnungsZins, rentnerIndex, klasse)
                        get_Komm_BW(rechnungsZins, winkr, False)
                        ' With winkr = 0, q is 1 and the fraction below becomes 0/0, which in
                        ' Double gives NaN rather than an error.
                        Dim q As Double = 1 / (1 - winkr)
                        sngRenteDegr = buf_hrbasiswert
                        sngRenteDegr -= DD * (sngRenteDegr * rentnerIndex)

                        ' This loop runs over all ages, so buf_tws must have entries up to
                        ' endeGesamt.
                        For i = 0 To endeGesamt

                            If PrConst.rentenDynFJ And rentnerIndex > 0 Then
                                If buf_tws(i).Year > rgBerechnungsStichTag.Year Then sngRenteDegr += sngRenteDegr * rentnerIndex

                            End If

                            ' Before age 20 the value adds q^0 + q^1 + ... + q^(19 - i) to the
                            ' annuity value at 20. Example: winkr 0.04 and i = 18 give q = 1.0417
                            ' and a sum of 2.0417.
                            If i + DD < 20 Then
                                buf_tw(7, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) *
                                                (fn_axi12(20, getEndAktiv(), rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma) +
                                                (1 - q ^ (20 - i)) / (1 - q))
                            Else
                                ' From age 20 on, the value is fn_axi12 up to getEndAktiv(), then
                                ' the old-age annuity fn_axr12.
                                If i + DD < getEndAktiv() Then
                                    buf_tw(7, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axi12(i, getEndAktiv(), rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                Else
                                    buf_tw(7, i) = handleSonderzahlungPA(buf_anz_renten * sngRenteDegr) * fn_axr12(i, rechnungsZins, winkr, klasse, CDbl(buf_arrendynproz) / 100, sigma)
                                End If
                            End If

                        Next
                    End If

                    ' As for orphans with limited payment, there is no F_BWx conversion before row
                    ' 2 and row 1 are set.
                    For i = 0 To endeGesamt
                        buf_tw(2, i) = buf_tw(7, i)
                        If vma.isBarwertVerfahren Then
                            buf_tw(1, i) = 0
                        Else
                            buf_tw(1, i) = buf_tw(2, i)
                        End If
                    Next

                End If
        End Select

        Select Case buf_sd_dv

            Case "ehem. Aktive(r)"

                ' For former employees, rows 2 to 8 are scaled from buf_sd_abgdat on; row 1 is not
                ' rescaled here. kuerzTab is assigned only in the pension and Kapitalzusage
                ' branches above.
                For i = ersterAktivenDatensatz To getEndAktiv()
                    If IsDate(buf_tws(i)) AndAlso buf_tws(i) >= CDate(buf_sd_abgdat) Then
                        For s = 2 To 8
                            ' Rows 2 to 8 of each year get that year's factor. Row 1 already
                            ' includes kuerzTab under the Teilwert methods.
                            buf_tw(s, i) = buf_tw(s, i) * kuerzTab(i)
                        Next
                    End If
                Next

                ' Years after the active period are scaled with one factor, so the later-years
                ' values keep their ratio to each other.
                For i = getEndAktiv() + 1 To endeGesamt
                    If IsDate(buf_tws(i)) AndAlso buf_tws(i) >= CDate(buf_sd_abgdat) Then
                        For s = 2 To 8
                            ' After the active period, the factor of getEndAktiv() is used.
                            buf_tw(s, i) = buf_tw(s, i) * kuerzTab(getEndAktiv())
                        Next
                    End If
                Next

            Case "Aktive(r)", "Beamte auf Zeit"
                If isBeamtenVersorgung Then
                    ' For active civil servants all active years are scaled, whatever the dates.
                    ' Years after getEndAktiv() are not rescaled here.
                    For i = ersterAktivenDatensatz To getEndAktiv()
                        For s = 2 To 8
                            buf_tw(s, i) = buf_tw(s, i) * kuerzTab(i)
                        Next
                    Next
                End If

        End Select

        ' Resets the shared glob_z after all branches, so code that runs afterwards sees 0 as on
        ' entry.
        glob_z = 0

        ' The lab_ values below read buf_tw as returned by these three calls, while the function
        ' returns buf_tw_.
        buf_tw = TORLALIN.handleTORLALINLebenserwartung(buf_tw)

        ' handleBeteiligung also receives ersterAktivenDatensatz, which is 0 for statuses outside
        ' the active-type branch.
        buf_tw = handleBeteiligung(ersterAktivenDatensatz, buf_tw)

        ' The last of the three handlers. Its result is what the labels below read.
        buf_tw = systemTabellen.handleBesTabVerlauf(buf_tw, True)

        ' Reports xo as set in the active branch, or 0 otherwise.
        lab_BE_x0 = xo
        ' xm is rounded to two places through General.runden for display.
        lab_BE_altxm = General.runden(xm, 2)
        ' CLng and CInt round halves to even. A value out of range raises an overflow error, which
        ' goes to err_exit.
        lab_BE_gesamt = CLng(buf_tw(1, GZ(xm)))

        ' Reads row 1 one column after the one used for lab_BE_gesamt.
        lab_tw_folgejahr = CLng(buf_tw(1, GZ(xm) + 1))
        ' A premium outside the Integer range overflows and goes to err_exit.
        lab_BE_kopraemie = CInt(kopraemie)

        ' Under Engbroks, kopraemie ends as the value of the last year processed. If that is 0,
        ' the label falls back to the valuation-year premium.
        If lab_BE_kopraemie = 0 And rechengrundlagen.getBewertungsverfahren() = "HGB modifiziertes Teilwertverfahren nach Engbroks" Then lab_BE_kopraemie = CInt(kopraemieE)

        ' Reports the total row 2 at the same column as lab_BE_gesamt.
        lab_BE_bw65 = CLng(buf_tw(2, GZ(xm)))

        If (buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit") AndAlso buf_rentenleistung Then
            ' The reported factor combines kuerzTab and the SV factor only for active members with
            ' a pension; otherwise it is 1.
            lab_BE_kfaktor1 = kuerzTab(GZ(xm)) * SVRentenFaktor
        Else
            lab_BE_kfaktor1 = 1
        End If
        lab_BE_jgehalt = 0
        ' lab_BE_jgehalt is reset to 0 above, so it stays 0 unless there is a pension and at least
        ' five buf_svjahre.
        If buf_rentenleistung AndAlso buf_svjahre >= 5 Then
            lab_BE_jgehalt = vmb.F_JG_A_GRV(buf_sd_versregel)
        End If

        On Error GoTo err_exit
        Return buf_tw_

' Any runtime error after the handler was set lands here. The person is flagged "Fehler", and
' buf_tw_ is returned with the rows written before the error left as they are.
err_exit:
        ' err_msg is never filled before this point, so the message always comes from
        ' PrAllg.getErrorMsg(Err).
        If err_msg = "" Then err_msg = PrAllg.getErrorMsg(Err)
        ' Sets the calculation error flag that the reset near the start cleared.
        buf_berechnungsfehler = True
        ' Status and message are written to shared state, so the caller can see the failure after
        ' receiving buf_tw_.
        buf_sd_status = "Fehler"
        buf_sd_fehler = err_msg
        Return buf_tw_
    End Function

End Module

' Builds per-age tables of present values and reserves for pension-type benefits and writes them
' into the two-dimensional buf_tw array. Its first index is a row: 3 to 8 each hold one benefit
' kind, 2 holds their sum and 1 holds the reserve. Its second index is an age. get_BW is the entry
' point: it branches on the status text in buf_sd_dv, fills each benefit row from the flags and
' base amounts in the shared buf_* state, then derives row 2 and row 1 by the method that
' getBewertungsverfahren() returns. Whenever the dynamic rate changes, fn_ersatzzins derives
' ers_zs from zins and get_Komm_BW refills the shared d., a. and qx tables, which the annuity
' helpers further down read, so that refresh must come first. Capital commitments go through
' getKapitalleistung, which reads and changes the same globals, among them rgEndRentner and
' glob_z.
Imports HPR6.rinterface
Imports System.Math
Imports HPR6.fs_vars
Imports HPR6.Bilanzmodul
Module vmbZV
    Friend cZinsverlauf As Collection
    Structure zinsVerlauf
        Friend zinsfuss As Single
        Friend jahr As Integer
    End Structure
    ''' <summary>
    ''' Fills buf_tw in place, row by row and age by age, and returns bufBarwerteTab. That variable
    ''' is set to the incoming buf_tw reference at the start, so the returned reference is the array
    ''' the caller passed in, both after a normal run and after an error. The cache argument is only
    ''' handed on to fn_KurzSVR and TORLALIN.addiereBausteineIR. Result rows: 3 and 4 from the
    ''' old-age flags, 5 and 6 from the invalidity flags, 7 from buf_hblrentejn, 8 from
    ''' buf_SterbegeldJn, 2 the sum and 1 the reserve.
    ''' </summary>
    Friend Function get_BW(rtpath As String, zins() As Single, buf_tw As Double(,), cache As cache) As Double(,)
        Dim startTau As Integer
        Dim IRFaktor As Single
        Dim kopraemie As Double
        Dim min_av As Double
        Dim X5 As Integer
        Dim Bezugsbeginn As Boolean
        Dim bufTempHJ As Decimal
        Dim bewReserve As Double, eranteil_0 As Double
        Dim bufkopraemie As Double
        Dim min_av_tmp As Double
        ' Snapshot of rgEndRentner taken at entry. getKapitalleistung overwrites the global
        ' rgEndRentner and later sets it to 115, so every pensioner-age loop in this method uses
        ' this local copy instead of the global.
        Dim endRentner As Integer = rgEndRentner
        Dim currFehler As String = ""
        Dim ers_zs As Double() = Nothing
        Dim yx As Integer, u As Integer
        Dim ckx As Double
        Dim bufBarwerteTab As Double(,)
        Dim i_anz_renten As Integer
        Dim v2 As Double
        Dim i3 As Integer, i As Integer
        Dim Aktkz As Single
        Dim tmp_bez_tws As Integer
        Dim bufAnfangsReserve As Double
        Dim BW_x_i2 As Decimal
        Dim v_arr() As Double
        Dim BWTAbelle_KZ(9, 116) As Double
        Dim eranteil() As Double = Nothing
        Dim datenZeile As DataRow = Nothing
        Dim zl() As Double
        ' zl holds the per-age benefit amounts for whichever benefit row is being filled. It is
        ' replaced by each fn_interpol or handleDegrMNtel call, so its content always belongs to
        ' the branch that set it last.
        ReDim zl(115)

        'bis wann ist die Reserve unverfallbar?
        Unverfallbarkeit.get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)
        ' startTau is the last age that gets a fluctuation surcharge in the loops below. Linear
        ' fluctuation sets it to -1, so no age passes the "i3 <= startTau" test. Otherwise it is
        ' getEndAktiv() - 1 capped at 60: an end age of 65 gives 60, and an end age of 58 gives
        ' 57.
        If useFluktuation Then
            If useLinearFluktuation Then
                startTau = -1
            Else
                If getEndAktiv() - 1 < 60 Then
                    startTau = getEndAktiv() - 1
                Else
                    startTau = 60
                End If
            End If
        End If
        ' Only the reference is copied here. bufBarwerteTab and buf_tw point to the same array, so
        ' every later write to buf_tw elements is part of the returned result.
        bufBarwerteTab = buf_tw
        ' Caps the number of payments per year at 12 before it is passed to the annuity factor
        ' functions. A buf_anz_renten of 13 gives 12, and 4 stays 4.
        If buf_anz_renten < 12 Then
            i_anz_renten = CInt(buf_anz_renten)
        Else
            i_anz_renten = 12
        End If
        ' First value of ckx, from the rate at age CInt(xm) and buf_arrendynproz read as a
        ' percentage. Most benefit branches recompute it once they set min_av_tmp.
        ckx = fn_f_i_sigma_t(zins(CInt(xm)), CDbl(buf_arrendynproz) / 100, i_anz_renten)

        ' These two flags are set before the error handler is installed on the next line. An error
        ' raised by the Unverfallbarkeit call or by the ckx computation above therefore reaches
        ' the caller instead of errorHandling.
        glob_ptab_initial = True
        buf_berechnungsfehler = False
        On Error GoTo errorHandling

        ' In civil-servant mode, active statuses first get their buf_vek rows built. "Beamte auf
        ' Zeit" uses build_beamtenvektorenBAZ. The other two active statuses copy one vector into
        ' six rows.
        If isBeamtenVersorgung Then
            If buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit" Then
                If buf_sd_dv = "Beamte auf Zeit" Then
                    buf_vek = build_beamtenvektorenBAZ(buf_arbasiswert, CDate(buf_anrbeg), buf_ktab, True, True)
                Else
                    'Beamten Vektor
                    Dim buf As Double()
                    buf = build_beamtenvektoren(CDate(buf_anrbeg), buf_ktab, buf_kuerzungsfaktor, buf_kuerzErrechnen, True)
                    ' Copies entries 0 to 75 of the returned vector into each of the rows 0 to 5
                    ' of buf_vek, so every row holds the same values. buf must have at least 76
                    ' entries.
                    For i3 = 0 To 75
                        For i = 0 To 5
                            buf_vek(i, i3) = buf(i3)
                        Next i
                    Next i3
                End If
            Else
                prognose.aktFaktor = 99
            End If
        End If

        Bezugsbeginn = False
        glob_z = 0
        ' bufkopraemie holds glob_DD and is passed wherever the helpers take a DD argument. It is
        ' added to whole ages (i3 + bufkopraemie) as a fractional offset and also scales the
        ' one-off reduction of the pensioner starting amounts.
        bufkopraemie = glob_DD
        On Error GoTo errorHandling
        ' -9999 can never equal a rate taken from buf_arrendynproz / 100. So the first "<>
        ' min_av_tmp" test in a later benefit branch always rebuilds ers_zs, ckx and the shared
        ' tables, unless an earlier branch has already set min_av_tmp to that rate.
        min_av_tmp = -9999
        ' With Aktkz at 1, the multiplications by Aktkz below leave the rows unchanged unless the
        ' civil-servant reduction for five or more buf_svjahre replaces it.
        Aktkz = 1
        Select Case buf_sd_dv
            Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"
                prepareFluktuation()

                ' X5 is one below GZ(min_av), so the active-age loops also fill column GZ(min_av)
                ' - 1. The reserve interpolation further down reads that column together with
                ' column GZ(min_av).
                min_av = get_Xo()
                X5 = CInt(GZ(min_av)) - 1
                Select Case buf_sd_versregel
                    Case "Dynamik", "Beamtenversorgung", "Gehaltsabhängig"
                        If buf_rentenleistung Then
                            ' v2 decides whether the old-age row includes the invalidity terms.
                            ' Without invalidity pension, v2 is 0 only when buf_ar_nur_als_aktiver
                            ' is set. With invalidity pension, v2 is 0 when buf_Invrente_bis is 0,
                            ' and otherwise 1 with glob_z moved to buf_Invrente_bis.
                            If buf_AltersrenteJn Then
                                Bezugsbeginn = True
                                glob_z = buf_Altersrente_ab
                                If buf_InvrenteJn = False Then
                                    If buf_ar_nur_als_aktiver Then
                                        v2 = 0
                                    Else
                                        v2 = 1
                                    End If
                                Else
                                    If buf_Invrente_bis = 0 Then
                                        v2 = 0
                                    Else
                                        v2 = 1
                                        glob_z = buf_Invrente_bis
                                    End If
                                End If
                                ' The dynamic rate as a fraction, so a buf_arrendynproz of 2 gives
                                ' 0.02. ers_zs is then the substitute rate per age that every
                                ' annuity call below uses.
                                min_av_tmp = CDbl(buf_arrendynproz) / 100
                                ers_zs = fn_ersatzzins(zins, min_av_tmp)
                                ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                                ' Rebuilds the shared commutation tables from zins and the new
                                ' ers_zs. The fnn_* helpers called in the loop read d.dxa and the
                                ' other tables, so this call must come before the loop.
                                get_Komm_BW(zins, ers_zs)
                                ' Per-age amounts for the old-age benefit, from buf_arbasiswert
                                ' and the fractional offset. prepareDegrMntel is given the same
                                ' vector before any handleDegrMNtel call in the loop.
                                zl = fn_interpol(0, buf_arbasiswert, bufkopraemie)
                                prepareDegrMntel(zl)

                                prepareFluktuationAR(CSng(buf_vek(0, glob_z)), 0)
                                ' bv is the age whose amount fnn_zaxaA uses. Under the degressive
                                ' and CSC methods it stays at getEndAktiv() while zl is rebuilt
                                ' per age. Under any other PUC value with isBarwertVerfahren it
                                ' follows i3, so each age is valued with its own amount.
                                Dim bv As Integer = getEndAktiv()
                                For i3 = X5 To getEndAktiv()
                                    If isBarwertVerfahren Then
                                        Select Case rgPUCBewertung
                                            Case PUC.degressiv, PUC.TORLALIN
                                                zl = handleDegrMNtel(0, buf_tws(i3), i3)
                                            Case PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                                                zl = handleDegrMNtel(0, buf_tws(i3), i3)
                                            Case Else
                                                bv = i3
                                        End Select
                                    End If
                                    ' The TORLALIN building blocks are added only for "Aktive(r)", not
                                    ' for former actives.
                                    If TORLALIN.isNVO Then
                                        If buf_sd_dv = "Aktive(r)" Then
                                            zl = TORLALIN.addiereBausteineAR(zl, CInt(GZ(xm)), i3, buf_tws(i3).Year)
                                        End If
                                    End If
                                    ' With v2 = 0 only fnn_zaxaA is used. With v2 = 1 the row adds
                                    ' fnn_axai and subtracts fnn_axaiz, each with bufNr 3, which
                                    ' selects the glob_z amount in their "DEG" and "CSC" modes.
                                    If v2 = 0 Then
                                        buf_tw(3, i3) = fnn_zaxaA(bv, i3, bufkopraemie, zl, zins(i3), ers_zs(i3), i_anz_renten, min_av_tmp, ckx)
                                    Else
                                        buf_tw(3, i3) = v2 * fnn_axai(i3, bufkopraemie, zl, zins, ers_zs, ckx, invalwert, 3) - v2 * fnn_axaiz(i3, bufkopraemie, zl, zins, ers_zs, ckx, min_av_tmp, i_anz_renten, invalwert, 3) + fnn_zaxaA(bv, i3, bufkopraemie, zl, zins(i3), ers_zs(i3), i_anz_renten, min_av_tmp, ckx)

                                    End If

                                    ' The fluctuation surcharge is added only for ages up to
                                    ' startTau. When linear fluctuation has made startTau -1, no
                                    ' age receives it.
                                    If useFluktuation Then
                                        If i3 <= startTau Then
                                            buf_tw(3, i3) = buf_tw(3, i3) + CDbl(handleFluktuationAR(zins(i3), i3, CSng(bufkopraemie), CSng(ers_zs(i3)), ckx, buf_tws(i3)))

                                        End If
                                    End If
                                Next i3
                                ' Runs once after the loop, so it receives zl as the last age of
                                ' the loop left it.
                                prepareTORLALINAr(zl)

                                If isBeamtenVersorgung Then
                                    ' Five or more buf_svjahre replace Aktkz with the fn_KurzSVR
                                    ' factor and scale the active ages of row 3 by it. The same
                                    ' Aktkz later scales rows 3, 4, 6, 7 and 8 at pensioner ages
                                    ' and appears in lab_BE_kfaktor1.
                                    If buf_svjahre >= 5 Then
                                        'neuer Kürzungsfaktor SV Jahre
                                        Aktkz = CSng(fn_KurzSVR(F_JG_A_GRV(buf_sd_versregel), bufkopraemie, buf_Altersrente_ab, False, buf_anz_renten * buf_arbasiswert * CDbl(buf_vek(0, glob_z)) / 100, cache))
                                        For i3 = X5 To getEndAktiv()
                                            buf_tw(3, i3) = buf_tw(3, i3) * Aktkz
                                        Next i3

                                        bufkGRVJahre = buf_svjahre
                                    End If
                                End If
                            End If

                            If buf_arhrentejn Then
                                Bezugsbeginn = True
                                ' Rebuilds ers_zs, the shared tables and ckx only when the rate
                                ' differs from the one already loaded. After the old-age branch
                                ' has run, the rate is the same and the rebuild is skipped.
                                If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                                    min_av_tmp = CDbl(buf_arrendynproz) / 100
                                    ers_zs = fn_ersatzzins(zins, min_av_tmp)
                                    get_Komm_BW(zins, ers_zs)
                                    ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                                End If
                                zl = fn_interpol(1, buf_arhbasiswert, bufkopraemie)
                                prepareDegrMntel(zl)
                                ' Same bv rule as for row 3. fnn_axrw multiplies Rx(bv) by the
                                ' annuity from getEndAktiv() onward and scales the result by d.dxa
                                ' at the end age over the blended d.dxa at i3 + bufkopraemie.
                                Dim bv As Integer = getEndAktiv()
                                For i3 = X5 To getEndAktiv()
                                    If isBarwertVerfahren Then
                                        Select Case rgPUCBewertung
                                            Case PUC.degressiv, PUC.TORLALIN, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                                                zl = handleDegrMNtel(1, buf_tws(i3), i3)
                                            Case Else
                                                bv = i3
                                        End Select
                                    End If
                                    buf_tw(4, i3) = fnn_axrw(bv, i3, bufkopraemie, zl, ers_zs, ckx)
                                Next i3

                            End If

                            If buf_InvrenteJn Then
                                Bezugsbeginn = True
                                ' With buf_Invrente_bis = 0 the invalidity row uses the whole
                                ' fnn_axai and glob_z comes from buf_Altersrente_ab through
                                ' texttonum. Otherwise v2 = 1 selects fnn_axaiz and glob_z becomes
                                ' buf_Invrente_bis.
                                If buf_Invrente_bis = 0 Then
                                    v2 = 0
                                    glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
                                Else
                                    v2 = 1
                                    glob_z = buf_Invrente_bis
                                End If

                                min_av_tmp = CDbl(buf_arrendynproz) / 100
                                ers_zs = fn_ersatzzins(zins, min_av_tmp)
                                get_Komm_BW(zins, ers_zs)
                                ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                                zl = fn_interpol(2, buf_irbasiswert, bufkopraemie)
                                prepareDegrMntel(zl)

                                prepareFluktuationIR()
                                For i3 = X5 To getEndAktiv()
                                    If TORLALIN.isNVO Then
                                        If buf_sd_dv = "Aktive(r)" Then
                                            zl = TORLALIN.addiereBausteineIR(zl, CInt(GZ(xm)), i3, buf_tws(i3).Year, cache)
                                        End If
                                    End If
                                    ' Under rgDegressiv the amounts are rebuilt per age. This runs
                                    ' after the TORLALIN building blocks are added, so in that
                                    ' case the blocks added for this age are replaced.
                                    If rgDegressiv Then
                                        zl = handleDegrMNtel(2, buf_tws(i3), i3)
                                    End If
                                    If v2 = 0 Then
                                        buf_tw(5, i3) = fnn_axai(i3, bufkopraemie, zl, zins, ers_zs, ckx, invalwert, 5)
                                    Else
                                        buf_tw(5, i3) = v2 * fnn_axaiz(i3, bufkopraemie, zl, zins, ers_zs, ckx, min_av_tmp, i_anz_renten, invalwert, 5)
                                    End If

                                    If useFluktuation Then
                                        If i3 <= startTau Then
                                            buf_tw(5, i3) = buf_tw(5, i3) + CDbl(handleFluktuationIRZV(zins, i3, CSng(bufkopraemie), ers_zs, ckx, buf_tws(i3)))
                                        End If
                                    End If
                                Next i3

                                prepareTORLALINIr(zl)

                                ' IRFaktor stays 1 unless the per-age reduction loop below runs.
                                ' That loop leaves it at the factor for the last age,
                                ' getEndAktiv(), and the pensioner-age sum of row 5 further down
                                ' multiplies by that last value.
                                IRFaktor = 1
                                If isBeamtenVersorgung Then
                                    If buf_svjahre >= 5 Then
                                        'neuer Kürzungsfaktor SV Jahre
                                        For i3 = X5 To getEndAktiv()
                                            IRFaktor = CSng(fn_KurzSVR(F_JG_A_GRV(buf_sd_versregel), bufkopraemie, i3, True, buf_anz_renten * buf_arbasiswert * CDbl(buf_vek(0, glob_z)) / 100, cache))
                                            buf_tw(5, i3) = buf_tw(5, i3) * IRFaktor

                                        Next i3
                                    End If
                                End If
                            End If

                            If buf_irhrentejn = True Then
                                ' Only when there is invalidity pension but no old-age pension
                                ' does this branch set glob_z, so an earlier old-age setting of
                                ' glob_z is otherwise kept.
                                If buf_AltersrenteJn = False And buf_InvrenteJn Then
                                    Bezugsbeginn = True
                                    If buf_Invrente_bis = 0 Then
                                        glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
                                    Else
                                        glob_z = buf_Invrente_bis
                                    End If
                                End If

                                If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                                    min_av_tmp = CDbl(buf_arrendynproz) / 100
                                    ers_zs = fn_ersatzzins(zins, min_av_tmp)
                                    get_Komm_BW(zins, ers_zs)
                                    ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                                End If
                                zl = fn_interpol(3, buf_irhbasiswert, bufkopraemie)
                                prepareDegrMntel(zl)

                                For i3 = X5 To getEndAktiv()
                                    If rgDegressiv Then
                                        zl = handleDegrMNtel(3, buf_tws(i3), i3)
                                    End If
                                    ' Row 6 comes from fnn_axaiw, which divides its sum by the
                                    ' blended d.dxa at i3 + bufkopraemie and multiplies by ckx.
                                    buf_tw(6, i3) = fnn_axaiw(i3, bufkopraemie, zl, zins, ers_zs, ckx, invalwert)
                                Next i3

                            End If

                            If buf_hblrentejn Then
                                Bezugsbeginn = True
                                If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                                    min_av_tmp = CDbl(buf_arrendynproz) / 100
                                    ers_zs = fn_ersatzzins(zins, min_av_tmp)
                                    get_Komm_BW(zins, ers_zs)
                                    ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                                End If

                                zl = fn_interpol(4, buf_hrbasiswert, bufkopraemie)
                                prepareDegrMntel(zl)
                                ' yx and u switch parts of row 7 off when the matching row is
                                ' already computed on its own. yx is 0 when buf_arhrentejn is set
                                ' and u is 0 when buf_irhrentejn is set, so the fnn_axrw and
                                ' fnn_axaiw parts are not counted twice.
                                yx = 1
                                u = 1
                                If buf_arhrentejn Then
                                    yx = 0
                                End If
                                If buf_irhrentejn Then
                                    u = 0
                                End If

                                Dim bvAr = getEndAktiv()
                                ' The active loop stops one age before getEndAktiv(). When yx is
                                ' 1, the column at getEndAktiv() is written by the pensioner loop
                                ' further down.
                                For i3 = X5 To getEndAktiv() - 1
                                    If isBarwertVerfahren Then
                                        Select Case rgPUCBewertung
                                            Case PUC.degressiv, PUC.TORLALIN, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                                                zl = handleDegrMNtel(4, buf_tws(i3), i3)
                                            Case Else
                                                bvAr = i3
                                        End Select
                                    End If
                                    If TORLALIN.isNVO Then
                                        If buf_sd_dv = "Aktive(r)" Then
                                            zl = TORLALIN.addiereBausteineHR(zl, CInt(GZ(xm)), i3, buf_hrstartwert / 100, buf_tws(i3).Year)
                                        End If

                                    End If
                                    buf_tw(7, i3) = fnn_axaaw(i3, bufkopraemie, zl, zins, ers_zs, ckx, invalwert)
                                    If u = 1 Then
                                        buf_tw(7, i3) = buf_tw(7, i3) + u * fnn_axaiw(i3, bufkopraemie, zl, zins, ers_zs, ckx, invalwert)
                                    End If
                                    If yx = 1 Then
                                        buf_tw(7, i3) = buf_tw(7, i3) + yx * fnn_axrw(bvAr, i3, bufkopraemie, zl, ers_zs, ckx)
                                    End If
                                Next i3
                                prepareTORLALINHr(zl)

                                'zusätzlich die Ehemaligen Anwärter berechnen: t+1
                                If yx = 1 And Not buf_arhrentejn Then
                                    If TORLALIN.isNVO Then
                                        ' Starting amount for the pensioner ages of row 7. Under
                                        ' NVO it comes from TORLALIN.getDIHKrxiHr. Otherwise it is
                                        ' zl one age past getEndAktiv(), rebuilt first under
                                        ' rgDegressiv because the loop above left a per-age vector
                                        ' in zl.
                                        bufAnfangsReserve = TORLALIN.getDIHKrxiHr()
                                    Else
                                        If rgDegressiv Then
                                            zl = fn_interpol(4, buf_hrbasiswert, bufkopraemie)
                                        End If
                                        bufAnfangsReserve = zl(getEndAktiv() + 1)
                                    End If
                                    ' For a former active under rgDegressiv whose amounts are not
                                    ' already pro rata, the starting amount is multiplied by the
                                    ' mntelVektorDegressivJ entry at buf_Altersrente_ab.
                                    If bufEhemAktSchonRatierlich = False Then
                                        If buf_sd_dv = "ehem. Aktive(r)" Then
                                            If rgDegressiv Then
                                                Dim mntelV = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, "", buf_tws(buf_Altersrente_ab).Year, startDatDegressiv)
                                                bufAnfangsReserve = bufAnfangsReserve * mntelV(buf_Altersrente_ab)
                                            End If
                                        End If
                                    End If
                                    ' For every age from getEndAktiv() to endRentner, the amount
                                    ' grows by min_av_tmp once the age is past buf_Altersrente_ab,
                                    ' and negative results are set to 0. With a start of 1000,
                                    ' rate 0.01 and buf_Altersrente_ab 65, ages 65, 66 and 67 use
                                    ' 1000, 1010 and 1020.1. The CSC methods set the row to 0
                                    ' instead.
                                    For i3 = getEndAktiv() To endRentner
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(7, i3) = 0
                                        Else
                                            If i3 > buf_Altersrente_ab Then
                                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                            End If

                                            buf_tw(7, i3) = yx * bufAnfangsReserve * fn_axrw(i3, ers_zs, ckx)
                                            If 0 > buf_tw(7, i3) Then
                                                buf_tw(7, i3) = 0
                                            End If
                                        End If
                                    Next i3
                                End If
                                ' Outside civil-servant mode, this jump skips the Aktkz scaling of
                                ' row 7 and goes to the fluctuation step.
                                If Not isBeamtenVersorgung Then GoTo Weiter1
                                If buf_svjahre >= 5 Then
                                    For i3 = X5 To getEndAktiv()
                                        'neuer Kürzungsfaktor SV Jahre
                                        buf_tw(7, i3) = buf_tw(7, i3) * Aktkz
                                    Next i3
                                End If
                            End If


' The non-linear fluctuation surcharge for row 7 is added for ages X5 to startTau, and only when
' at least one of the three survivor flags is set. Because it sits after the label, it also runs
' when the row 7 block was skipped.
Weiter1:                    If useFluktuation Then
                                If useLinearFluktuation = False Then
                                    prepareFluktuationHR()
                                    For i3 = X5 To startTau
                                        If buf_hblrentejn Or buf_irhrentejn Or buf_arhrentejn Then
                                            buf_tw(7, i3) = buf_tw(7, i3) + CDbl(handleFluktuationHRZV(zins, i3, CSng(bufkopraemie), ers_zs, ckx, 7, buf_tws(i3)))
                                        End If
                                    Next i3

                                End If
                            End If
                            If buf_SterbegeldJn Then
                                Bezugsbeginn = True
                                If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                                    min_av_tmp = CDbl(buf_arrendynproz) / 100
                                    ers_zs = fn_ersatzzins(zins, min_av_tmp)
                                    Bezugsbeginn = True
                                    get_Komm_BW(zins, ers_zs)
                                End If

                                zl = fn_interpol(5, buf_sgbasiswert, bufkopraemie)
                                prepareDegrMntel(zl)

                                For i3 = X5 To getEndAktiv()
                                    If rgDegressiv Then
                                        zl = handleDegrMNtel(5, buf_tws(i3), i3)
                                    End If
                                    ' axas is evaluated at the fractional age i3 + bufkopraemie,
                                    ' and zl is passed for all three weight arguments.
                                    buf_tw(8, i3) = axas(i3 + bufkopraemie, zins, ers_zs, zl, zl, zl)
                                Next i3
                                If Not isBeamtenVersorgung Then GoTo Weiter11
                                If buf_svjahre >= 5 Then
                                    For i3 = X5 To getEndAktiv()
                                        'neuer Kürzungsfaktor SV Jahre
                                        buf_tw(8, i3) = buf_tw(8, i3) * Aktkz
                                    Next i3
                                End If
                            End If
' Row 2 is the plain sum of rows 3 to 8 for the active ages up to getEndAktiv() - 1. The pensioner
' ages get their own sum with the reduction factors further down.
Weiter11:                   For i3 = X5 To getEndAktiv() - 1
                                buf_tw(2, i3) = buf_tw(3, i3) + buf_tw(4, i3) + buf_tw(5, i3) + buf_tw(6, i3) + buf_tw(7, i3) + buf_tw(8, i3)
                            Next i3

                            ' Under the Teilwert methods, the reserve at the valuation age
                            ' interpolates row 2 between columns GZ(min_av) - 1 and GZ(min_av).
                            ' With values 900 and 1000, bufkopraemie 0.5 and min_av - GZ(min_av) =
                            ' 0.4, it is 1000 - 50 + 20 = 970.
                            Select Case getBewertungsverfahren()
                                Case "EStG Teilwertverfahren", "HGB Teilwertverfahren"
                                    bewReserve = buf_tw(2, CInt(GZ(min_av)))
                                    bewReserve -= (buf_tw(2, CInt(GZ(min_av))) - buf_tw(2, CInt(GZ(min_av) - 1))) * bufkopraemie
                                    bewReserve += ((buf_tw(2, CInt(GZ(min_av))) - buf_tw(2, CInt(GZ(min_av) - 1))) * bufkopraemie * (min_av - GZ(min_av)))

                                    ' A positive buf_VwWert is subtracted, and the result is kept
                                    ' at 0 or above.
                                    If buf_VwWert > 0 Then
                                        bewReserve -= buf_VwWert
                                        If bewReserve < 0 Then
                                            bewReserve = 0
                                        End If
                                    End If
                                    ' The annual premium is the reserve divided by axza at min_av.
                                    ' A zero axza gives a premium of 0 instead of a division.
                                    eranteil_0 = axza(min_av, zins)
                                    If eranteil_0 = 0 Then
                                        kopraemie = 0
                                    Else
                                        kopraemie = bewReserve / eranteil_0

                                    End If
                                Case Else
                                    kopraemie = 0
                            End Select
                            ' Former actives under "Dynamik" or "Gehaltsabhängig" get a premium of
                            ' 0, so their row 1 is row 2 times eranteil.
                            If buf_sd_dv = "ehem. Aktive(r)" AndAlso (buf_sd_versregel = "Dynamik" Or buf_sd_versregel = "Gehaltsabhängig") Then
                                kopraemie = 0
                            End If
                            'Feststellen, ob inaktive(r) oder aktive(r) , wegen Kürzungsfaktor
                            If isBeamtenVersorgung Then
                                If tzvariante = 1 Then
                                    If buf_kuerzErrechnen = False Then
                                        ReDim eranteil(115)
                                        For i3 = 0 To 115
                                            eranteil(i3) = buf_kuerzungsfaktor
                                        Next i3
                                    Else
                                        'Die nächste Zeile ist richtig: sonst konnte der Kürzungsfaktor 0 sein,
                                        'wenn der Altersrente_ab größer ist als die Endaktiv + xm
                                        eranteil = fn_K_TZ(f_Alter(buf_gebdat, CStr(f_anrbeg()), "O"), bufkopraemie, buf_ktab, True, True)
                                    End If
                                Else
                                    'neuer Kürzungsfaktor TZ
                                    eranteil = fn_K_TZ(f_Alter(buf_gebdat, buf_eintritt, "O"), bufkopraemie, buf_ktab, True, False)
                                End If

                            Else
                                eranteil = fn_K_TZ(f_Alter(buf_gebdat, buf_eintritt, "O"), bufkopraemie, buf_ktab, True, True)
                            End If


                            ' Label value taken at glob_z, which at this point holds whichever age
                            ' the last benefit branch set.
                            labEhAktKZ = CSng(eranteil(CInt(glob_z)))
                            ' v_arr is built from zins only on the first Engbroks age that needs
                            ' it and then reused for the remaining ages.
                            v_arr = Nothing
                            For i3 = X5 To getEndAktiv()
                                Select Case getBewertungsverfahren()
                                    ' The Anwartschaftsbarwert methods keep no reserve in row 1
                                    ' for active ages.
                                    Case "HGB Anwartschaftsbarwertverfahren", "HGB Anwartschaftsbarwertverfahren (PUC)"
                                        buf_tw(1, i3) = 0
                                    Case "HGB Teilwertverfahren", "EStG Teilwertverfahren"
                                        ' Teilwert reserve: row 2 minus the premium times axza at
                                        ' the fractional age, times eranteil at that age.
                                        buf_tw(1, i3) = (buf_tw(2, i3) - (kopraemie * axza(i3 + bufkopraemie, zins))) * eranteil(i3)
                                    Case "HGB modifiziertes Teilwertverfahren nach Engbroks"
                                        ' Under Engbroks the premium is recomputed for each age.
                                        ' Former actives under "Dynamik" or "Gehaltsabhängig" get
                                        ' 0 here as well.
                                        If buf_sd_dv = "ehem. Aktive(r)" And (buf_sd_versregel = "Dynamik" Or buf_sd_versregel = "Gehaltsabhängig") Then
                                            kopraemie = 0
                                        Else
                                            ' Number of years since min_av, rounded by CInt, which
                                            ' rounds .5 to even. An i3 of 40 with min_av 37.4
                                            ' gives 2.6 and so 3, while a difference of 2.5 gives
                                            ' 2.
                                            tmp_bez_tws = CInt(i3 - min_av)
                                            ' Same interpolation as for the Teilwert reserve, but
                                            ' based on the columns at GZ(i3) and the one below it,
                                            ' with min_av - GZ(min_av) as the fraction.
                                            bufTempHJ = CDec(buf_tw(2, CInt(GZ(i3))))
                                            bufTempHJ -= (buf_tw(2, CInt(GZ(i3))) - buf_tw(2, CInt(GZ(i3) - 1))) * bufkopraemie
                                            bufTempHJ += (buf_tw(2, CInt(GZ(i3))) - buf_tw(2, CInt(GZ(i3) - 1))) * bufkopraemie * (min_av - GZ(min_av))
                                            If v_arr Is Nothing Then
                                                v_arr = F_v(zins)
                                            End If
                                            ' Ratio of the v_arr entries at i3 and at
                                            ' CInt(min_av), taken as Decimal for the premium
                                            ' formula.
                                            BW_x_i2 = CDec(v_arr(i3) / v_arr(CInt(min_av)))
                                            eranteil_0 = axza(i3, zins)

                                            Dim v4 As Decimal = 0
                                            ' v4 is the sum of 1/(1 + zins(xm))^i over the elapsed
                                            ' years. For a rate of 0.02 and 3 years it is 1 +
                                            ' 0.980392 + 0.961169 = 2.941561. With no elapsed
                                            ' years the sum is 0.
                                            For i = 0 To tmp_bez_tws - 1
                                                v4 = v4 + (1 / (1 + zins(CInt(xm))) ^ i)
                                            Next i
                                            If eranteil_0 + v4 = 0 Then
                                                kopraemie = 0
                                            Else
                                                ' The premium spreads the interpolated value, scaled
                                                ' by BW_x_i2, over v4 plus BW_x_i2 times axza at i3.
                                                ' A zero denominator gives a premium of 0.
                                                kopraemie = (BW_x_i2 * bufTempHJ) / (v4 + BW_x_i2 * eranteil_0)
                                            End If
                                        End If
                                        buf_tw(1, i3) = (buf_tw(2, i3) - (kopraemie * axza(i3 + bufkopraemie, zins))) * eranteil(i3)

                                End Select


                            Next i3
                            ' Ages whose date in buf_tws lies before buf_sd_zusdat have all rows
                            ' from 1 to the upper bound cleared. The other ages only have a
                            ' negative row 1 raised to 0.
                            For i3 = X5 To getEndAktiv()
                                If buf_tws(i3) < CDate(buf_sd_zusdat) Then
                                    'Zusage war nach dem Eintritt
                                    For i = 1 To UBound(buf_tw, 1)
                                        buf_tw(i, i3) = 0
                                    Next i
                                Else
                                    If buf_tw(1, i3) < 0 Then
                                        buf_tw(1, i3) = 0
                                    End If
                                End If
                            Next i3


                            If buf_AltersrenteJn Then

                                ' A positive buf_Altersrente_ab is used directly. Otherwise glob_z
                                ' comes from its text form through texttonum.
                                If buf_Altersrente_ab > 0 Then
                                    glob_z = buf_Altersrente_ab
                                Else
                                    glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
                                End If

                                ' Reloads the rate-dependent tables only when the rate differs
                                ' from the one already loaded.
                                If (CDbl(buf_arrendynproz) / 100 <> min_av_tmp) Then
                                    min_av_tmp = CDbl(buf_arrendynproz) / 100
                                    ers_zs = fn_ersatzzins(zins, min_av_tmp)
                                    get_Komm_BW(zins, ers_zs)
                                    ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)

                                End If

                                ' The starting amount for the pensioner ages comes from TORLALIN under
                                ' NVO. Otherwise it is zl one age past getEndAktiv().
                                If TORLALIN.isNVO Then
                                    bufAnfangsReserve = TORLALIN.getDIHKrxiAr()
                                Else
                                    zl = fn_interpol(0, buf_arbasiswert, bufkopraemie)

                                    bufAnfangsReserve = zl(getEndAktiv() + 1)
                                    If True Or rgDegressiv = False Then
                                        If bufEhemAktSchonRatierlich = False Then
                                            If buf_sd_dv = "ehem. Aktive(r)" Then
                                                If rgDegressiv Then
                                                    Dim mntelV = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, "", buf_tws(buf_Altersrente_ab).Year, startDatDegressiv)
                                                    bufAnfangsReserve = bufAnfangsReserve * mntelV(buf_Altersrente_ab)
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' The TORLALIN life-expectancy factor is applied only outside NVO,
                                    ' because under NVO the TORLALIN amount is used directly.
                                    If PrConst.TORLALINVersion = True And Not TORLALIN.isNVO Then
                                        bufAnfangsReserve = bufAnfangsReserve * TORLALIN.bufAnhebungLebenserwartung
                                    End If
                                End If

                                'Rentendyn fj T_0
                                If rentenDynFJ And min_av_tmp > 0 And i3 > getEndAktiv() Then
                                    'nur Rentenanhebung als Aktiver
                                    For i3 = getEndAktiv() To endRentner
                                        ' Under the CSC methods row 3 is 0 at every pensioner age.
                                        ' Otherwise the starting amount grows by min_av_tmp for
                                        ' each age past buf_Altersrente_ab.
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(3, i3) = 0
                                        Else

                                            If i3 > buf_Altersrente_ab Then
                                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                            End If
                                            ' Ages below xmg are not written here and keep
                                            ' whatever the active-age part left.
                                            If i3 >= xmg Then
                                                buf_tw(3, i3) = bufAnfangsReserve * fn_axr12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                                            End If
                                        End If
                                    Next
                                Else
                                    ' In this loop the starting amount does not grow. Row 3 is set
                                    ' only from xmg on, and a negative result is replaced by 0.
                                    For i3 = getEndAktiv() To endRentner
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(3, i3) = 0
                                        Else

                                            If i3 >= xmg Then
                                                buf_tw(3, i3) = bufAnfangsReserve * fn_axr12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                                                If buf_tw(3, i3) < 0 Then
                                                    buf_tw(3, i3) = 0
                                                End If
                                            End If
                                        End If
                                    Next i3
                                End If
                            End If




                            ' Old-age survivor row 4 for pensioner ages. It is built like row 3
                            ' above, but uses fn_axrw and no xmg limit.
                            If buf_arhrentejn Then
                                If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                                    min_av_tmp = CDbl(buf_arrendynproz) / 100
                                    ers_zs = fn_ersatzzins(zins, min_av_tmp)
                                    get_Komm_BW(zins, ers_zs)
                                    ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)

                                End If
                                ' Under NVO, row 4 takes its starting amount from the same
                                ' TORLALIN.getDIHKrxiHr value as the survivor branch above.
                                If TORLALIN.isNVO Then
                                    bufAnfangsReserve = TORLALIN.getDIHKrxiHr
                                Else
                                    zl = fn_interpol(1, buf_arhbasiswert, bufkopraemie)
                                    bufAnfangsReserve = zl(getEndAktiv() + 1)
                                End If


                                ' Same adjustment for former actives under rgDegressiv as for the
                                ' other starting amounts.
                                If bufEhemAktSchonRatierlich = False Then
                                    If buf_sd_dv = "ehem. Aktive(r)" Then
                                        If rgDegressiv Then
                                            Dim mntelV = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, "", buf_tws(buf_Altersrente_ab).Year, startDatDegressiv)
                                            bufAnfangsReserve = bufAnfangsReserve * mntelV(buf_Altersrente_ab)
                                        End If
                                    End If
                                End If

                                If rentenDynFJ And min_av_tmp > 0 And i3 > getEndAktiv() Then
                                    ' Each age past buf_Altersrente_ab raises the starting amount
                                    ' by min_av_tmp before it is multiplied by fn_axrw for that
                                    ' age. The CSC methods zero the row.
                                    For i3 = getEndAktiv() To endRentner
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(4, i3) = 0
                                        Else
                                            If i3 > buf_Altersrente_ab Then
                                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                            End If
                                            buf_tw(4, i3) = bufAnfangsReserve * fn_axrw(i3, ers_zs, ckx)

                                        End If
                                    Next
                                Else
                                    For i3 = getEndAktiv() To endRentner
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(4, i3) = 0
                                        Else
                                            If i3 > buf_Altersrente_ab Then
                                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                            End If
                                            buf_tw(4, i3) = bufAnfangsReserve * fn_axrw(i3, ers_zs, ckx)

                                        End If
                                    Next i3
                                End If



                            End If

                            ' Death-benefit row 8 for pensioner ages. It uses fn_axiS on ers_zs
                            ' converted to Single and is not multiplied by buf_anz_renten.
                            If buf_SterbegeldJn Then

                                If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                                    min_av_tmp = CDbl(buf_arrendynproz) / 100
                                    ers_zs = fn_ersatzzins(zins, min_av_tmp)
                                    get_Komm_BW(zins, ers_zs)
                                    ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)

                                End If
                                ' Under NVO, row 8 starts from TORLALIN.getDIHKrxiAr. Otherwise it
                                ' starts from the fn_interpol(5) amount one age past
                                ' getEndAktiv().
                                If TORLALIN.isNVO Then
                                    bufAnfangsReserve = TORLALIN.getDIHKrxiAr()
                                Else

                                    zl = fn_interpol(5, buf_sgbasiswert, bufkopraemie)
                                    bufAnfangsReserve = zl(getEndAktiv() + 1)

                                End If
                                If bufEhemAktSchonRatierlich = False Then
                                    If buf_sd_dv = "ehem. Aktive(r)" Then
                                        If rgDegressiv Then
                                            Dim mntelV = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, "", buf_tws(buf_Altersrente_ab).Year, startDatDegressiv)
                                            bufAnfangsReserve = bufAnfangsReserve * mntelV(buf_Altersrente_ab)
                                        End If
                                    End If
                                End If
                                If rentenDynFJ And min_av_tmp > 0 And i3 > getEndAktiv() Then
                                    ' Same growth rule as for the other pensioner rows, with
                                    ' fn_axiS as the factor.
                                    For i3 = getEndAktiv() To endRentner
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(8, i3) = 0
                                        Else
                                            If i3 > buf_Altersrente_ab Then
                                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                            End If
                                            buf_tw(8, i3) = bufAnfangsReserve * fn_axiS(i3, doubleArrayToSingleArray(ers_zs))

                                        End If
                                    Next
                                Else
                                    For i3 = getEndAktiv() To endRentner
                                        If rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage Then
                                            buf_tw(8, i3) = 0
                                        Else
                                            If i3 > buf_Altersrente_ab Then
                                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                            End If
                                            buf_tw(8, i3) = bufAnfangsReserve * fn_axiS(i3, doubleArrayToSingleArray(ers_zs))

                                        End If
                                    Next i3
                                End If

                                'bufAnfangsreserve = gar nichts, da es nur ein Einmalbeitrag ist
                                Bezugsbeginn = True

                            End If
                            ' This copies only the reference, so BWTAbelle_KZ and buf_tw are the
                            ' same array. The loop runs upward through the ages, so when column i3
                            ' is rewritten, column i3 + 1 still holds its unblended value.
                            BWTAbelle_KZ = buf_tw
                            For i3 = getEndAktiv() To endRentner
                                For i = 3 To 9
                                    If i3 + 1 <= endRentner Then
                                        ' Each of rows 3 to 9 is blended between its value at i3
                                        ' and at i3 + 1 for the fractional age i3 + bufkopraemie.
                                        ' At the last age 0 stands in for the next value.
                                        buf_tw(i, i3) = F_BWx(i3 + bufkopraemie, BWTAbelle_KZ(i, i3), BWTAbelle_KZ(i, i3 + 1))
                                    Else
                                        buf_tw(i, i3) = F_BWx(i3 + bufkopraemie, BWTAbelle_KZ(i, i3), 0)
                                    End If
                                Next i
                            Next i3

                            buf_tw(2, getEndAktiv()) = 0

                            ' Row 2 at pensioner ages is cleared before the weighted sum, so only
                            ' the blended rows 3 to 8 count.
                            For i3 = getEndAktiv() To endRentner
                                buf_tw(2, i3) = 0
                            Next i3
                            ' Rows 3, 4, 6, 7 and 8 are weighted with Aktkz, and row 5 with
                            ' IRFaktor, which is its value for the last active age.
                            For i3 = getEndAktiv() To endRentner
                                buf_tw(2, i3) = buf_tw(2, i3) + (buf_tw(3, i3) * Aktkz)
                                buf_tw(2, i3) = buf_tw(2, i3) + (buf_tw(4, i3) * Aktkz)
                                buf_tw(2, i3) = buf_tw(2, i3) + (buf_tw(5, i3) * IRFaktor)
                                buf_tw(2, i3) = buf_tw(2, i3) + (buf_tw(6, i3) * Aktkz)
                                buf_tw(2, i3) = buf_tw(2, i3) + (buf_tw(7, i3) * Aktkz)
                                buf_tw(2, i3) = buf_tw(2, i3) + (buf_tw(8, i3) * Aktkz)
                                ' Under an Anwartschaftsbarwert method row 1 is 0. Otherwise it is
                                ' row 2 times the eranteil value at getEndAktiv(), used for every
                                ' pensioner age.
                                If isBarwertVerfahren Then
                                    buf_tw(1, i3) = 0
                                Else
                                    buf_tw(1, i3) = buf_tw(2, i3) * eranteil(getEndAktiv())

                                End If
                            Next i3
                        End If
                    ' A capital commitment gets eranteil computed with "G" and the start date from
                    ' f_anrbeg(), and all rows come from getKapitalleistung.
                    Case "Kapitalzusage"
                        eranteil = fn_K_TZ(f_Alter(buf_gebdat, CStr(f_anrbeg()), "G"), bufkopraemie, buf_ktab, True, True)
                        Bezugsbeginn = getKapitalleistung(buf_tw, zins, bufkopraemie, buf_Altersrente_ab, buf_arbasiswert, False, buf_ktab)
                End Select
            ' Pensioner status: every benefit row starts from its base amount and covers ages from
            ' xmg (or getEndAktiv()) to endRentner. Then all rows are blended and summed at
            ' BarwertTab2.
            Case "Rentner(in)"

                If buf_rentenleistung Then
                    If buf_AltersrenteJn Then

                        'Rentendyn fj
                        If buf_InvrenteJn = False Then
                            ' glob_z and Bezugsbeginn depend on whether an invalidity pension
                            ' exists. With one, glob_z moves to buf_Invrente_bis only when that is
                            ' positive.
                            If buf_Altersrente_ab > 0 Then
                                glob_z = buf_Altersrente_ab
                            Else
                                glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
                            End If

                            Bezugsbeginn = True
                        Else
                            If buf_Invrente_bis > 0 Then
                                glob_z = buf_Invrente_bis
                                Bezugsbeginn = True
                            Else
                                Bezugsbeginn = False
                            End If
                        End If

                        min_av_tmp = CDbl(buf_arrendynproz) / 100
                        ers_zs = fn_ersatzzins(zins, min_av_tmp)
                        get_Komm_BW(zins, ers_zs)
                        ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)

                        bufAnfangsReserve = buf_arbasiswert
                        ' One-off reduction of the starting amount by the fractional offset times
                        ' a year's dynamic increase. A buf_arbasiswert of 1200 with bufkopraemie
                        ' 0.5 and rate 0.02 gives 1200 - 0.5 * 24 = 1188.
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        ' Outside NVO, with PrConst.TORLALINVersion set, the starting amount is
                        ' raised by TORLALIN.bufAnhebungLebenserwartung.
                        If PrConst.TORLALINVersion = True And Not TORLALIN.isNVO Then
                            bufAnfangsReserve = bufAnfangsReserve * TORLALIN.bufAnhebungLebenserwartung
                        End If

                        If buf_InvrenteJn = False Then
                            For i3 = getEndAktiv() To endRentner

                                ' The amount grows only with rentenDynFJ set, a positive rate, an
                                ' age past getEndAktiv(), and a year in buf_tws after the year of
                                ' rgBerechnungsStichTag. The growth compounds: 1188 becomes
                                ' 1211.76 and then 1235.9952.
                                If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year And i3 > getEndAktiv() Then
                                    bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)

                                End If

                                ' Row 3 is written only from xmg on and is scaled by
                                ' buf_anz_renten.
                                If i3 >= xmg Then
                                    buf_tw(3, i3) = buf_anz_renten * bufAnfangsReserve * fn_axr12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)

                                End If

                            Next i3
                        Else
                            If buf_Invrente_bis > 0 Then
                                ' With a limited invalidity pension, row 3 runs from xmg. Ages
                                ' before getEndAktiv(), with the offset included, use fn_zaxiA12
                                ' up to the end age, and later ages use fn_axr12.
                                For i3 = xmg To endRentner

                                    If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                        bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                    End If

                                    If i3 + bufkopraemie < getEndAktiv() Then
                                        buf_tw(3, i3) = buf_anz_renten * bufAnfangsReserve * fn_zaxiA12(i3, getEndAktiv(), zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                                    Else
                                        buf_tw(3, i3) = buf_anz_renten * bufAnfangsReserve * fn_axr12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                                    End If

                                Next i3
                            End If
                        End If

                    End If
                    ' Invalidity pension for a pensioner. glob_z moves to buf_Invrente_bis when
                    ' that is positive. Otherwise, without an old-age pension, glob_z comes from
                    ' buf_Altersrente_ab.
                    If buf_InvrenteJn Then
                        If buf_Invrente_bis > 0 Then
                            Bezugsbeginn = True
                            glob_z = buf_Invrente_bis
                        Else
                            If buf_AltersrenteJn = False Then
                                Bezugsbeginn = True
                                glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
                            End If
                        End If

                        min_av_tmp = CDbl(buf_arrendynproz) / 100
                        ers_zs = fn_ersatzzins(zins, min_av_tmp)
                        get_Komm_BW(zins, ers_zs)
                        ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)

                        ' Same one-off reduction as for row 3, applied to buf_irbasiswert.
                        bufAnfangsReserve = buf_irbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))

                        If buf_Invrente_bis > 0 Then
                            ' A limited invalidity pension fills row 5 only up to getEndAktiv() -
                            ' 1, with fn_axzi12.
                            For i3 = xmg To getEndAktiv() - 1

                                If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                    bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                End If
                                buf_tw(5, i3) = buf_anz_renten * bufAnfangsReserve * fn_axzi12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                            Next i3
                        Else
                            ' An unlimited invalidity pension is valued in row 5 only when there
                            ' is no old-age pension. Before getEndAktiv() it uses fn_axi12,
                            ' afterwards fn_axr12.
                            If buf_AltersrenteJn = False Then
                                For i3 = xmg To endRentner
                                    If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                        bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                    End If
                                    If i3 + bufkopraemie < getEndAktiv() Then
                                        buf_tw(5, i3) = buf_anz_renten * bufAnfangsReserve * fn_axi12(i3, getEndAktiv(), zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)

                                    Else
                                        buf_tw(5, i3) = buf_anz_renten * bufAnfangsReserve * fn_axr12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)

                                    End If

                                Next i3
                            End If

                        End If
                    End If
                    ' Old-age survivor row 4 is written only for ages where i3 + bufkopraemie has
                    ' reached getEndAktiv().
                    If buf_AltersrenteJn And buf_arhrentejn Then
                        Bezugsbeginn = True
                        If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                            min_av_tmp = CDbl(buf_arrendynproz) / 100
                            ers_zs = fn_ersatzzins(zins, min_av_tmp)
                            get_Komm_BW(zins, ers_zs)
                            ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        End If
                        bufAnfangsReserve = buf_arhbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))

                        For i3 = xmg To endRentner
                            If rentenDynFJ And min_av_tmp > 0 And i3 > getEndAktiv() And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            If i3 + bufkopraemie >= getEndAktiv() Then
                                buf_tw(4, i3) = buf_anz_renten * bufAnfangsReserve * fn_axrw(i3, ers_zs, ckx)
                            End If
                        Next i3

                    End If

                    ' Invalidity survivor amounts go to row 6 before getEndAktiv(). From that age
                    ' on they go to row 4, but only when buf_Invrente_bis is 0; otherwise row 4 is
                    ' set to 0 there.
                    If buf_InvrenteJn And buf_irhrentejn Then
                        Bezugsbeginn = True
                        If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                            min_av_tmp = CDbl(buf_arrendynproz) / 100
                            ers_zs = fn_ersatzzins(zins, min_av_tmp)
                            get_Komm_BW(zins, ers_zs)
                            ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        End If
                        bufAnfangsReserve = buf_irhbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        For i3 = xmg To endRentner

                            If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            If i3 < getEndAktiv() Then
                                buf_tw(6, i3) = buf_anz_renten * bufAnfangsReserve * fn_axiw(i3, ers_zs, ckx)
                            Else
                                If buf_Invrente_bis = 0 Then
                                    buf_tw(4, i3) = buf_anz_renten * bufAnfangsReserve * fn_axrw(i3, ers_zs, ckx)
                                Else
                                    buf_tw(4, i3) = 0
                                End If
                            End If
                        Next i3


                    End If

                    ' Row 7 takes fn_axiw before getEndAktiv() unless buf_irhrentejn is set, and
                    ' fn_axrw afterwards unless buf_arhrentejn is set. This keeps row 7 from
                    ' repeating what rows 6 and 4 already hold.
                    If buf_hblrentejn Then
                        Bezugsbeginn = True
                        If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                            min_av_tmp = CDbl(buf_arrendynproz) / 100
                            ers_zs = fn_ersatzzins(zins, min_av_tmp)
                            Bezugsbeginn = True
                            get_Komm_BW(zins, ers_zs)
                            ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        End If
                        bufAnfangsReserve = buf_hrbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        For i3 = xmg To endRentner
                            If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            If i3 + bufkopraemie < getEndAktiv() Then

                                If buf_irhrentejn = False Then
                                    buf_tw(7, i3) = buf_anz_renten * bufAnfangsReserve * fn_axiw(i3, ers_zs, ckx)
                                End If
                            Else
                                If buf_arhrentejn = False Then
                                    buf_tw(7, i3) = buf_anz_renten * bufAnfangsReserve * fn_axrw(i3, ers_zs, ckx)
                                End If

                            End If

                        Next i3
                    End If

                    ' Death benefit for a pensioner, written for every age from xmg with fn_axiS,
                    ' with the same one-off reduction and growth rule as the other rows.
                    If buf_SterbegeldJn Then
                        Bezugsbeginn = True
                        If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                            min_av_tmp = CDbl(buf_arrendynproz) / 100
                            ers_zs = fn_ersatzzins(zins, min_av_tmp)
                            Bezugsbeginn = True
                            get_Komm_BW(zins, ers_zs)
                            ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        End If
                        bufAnfangsReserve = buf_sgbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        For i3 = xmg To endRentner
                            If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            buf_tw(8, i3) = bufAnfangsReserve * fn_axiS(i3, doubleArrayToSingleArray(ers_zs))

                        Next i3
                    End If
' The same in-place blending of rows 3 to 9 as for the active case, here from xmg to endRentner.
BarwertTab2:        'Barwerte
                    BWTAbelle_KZ = buf_tw
                    For i3 = xmg To endRentner
                        For i = 3 To 9
                            If i3 + 1 <= endRentner Then
                                buf_tw(i, i3) = F_BWx(i3 + bufkopraemie, BWTAbelle_KZ(i, i3), BWTAbelle_KZ(i, CInt(i3 + 1)))
                            Else
                                buf_tw(i, i3) = F_BWx(i3 + bufkopraemie, BWTAbelle_KZ(i, i3), 0)
                            End If
                        Next i
                    Next i3

                    ' Rows 3 to 8 are added onto what row 2 already holds at these ages. Row 1
                    ' then equals row 2, or 0 under an Anwartschaftsbarwert method.
                    For i3 = xmg To endRentner

                        For i = 3 To 8
                            buf_tw(2, i3) = buf_tw(2, i3) + buf_tw(i, i3)
                        Next i
                        If isBarwertVerfahren Then
                            buf_tw(1, i3) = 0
                        Else
                            buf_tw(1, i3) = buf_tw(2, i3)
                        End If
                    Next i3
                End If

            ' Invalid status follows the pensioner branch row for row, with its own labels.
            Case "Invalide"
                If buf_rentenleistung Then
                    If buf_AltersrenteJn Then

                        'Rentendyn fj
                        If buf_InvrenteJn = False Then
                        Else
                            If buf_Invrente_bis > 0 Then
                                glob_z = buf_Invrente_bis
                                Bezugsbeginn = True
                            Else
                                Bezugsbeginn = False
                            End If
                        End If

                        min_av_tmp = CDbl(buf_arrendynproz) / 100
                        ers_zs = fn_ersatzzins(zins, min_av_tmp)
                        get_Komm_BW(zins, ers_zs)
                        ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)

                        bufAnfangsReserve = buf_arbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        If PrConst.TORLALINVersion = True And Not TORLALIN.isNVO Then
                            bufAnfangsReserve = bufAnfangsReserve * TORLALIN.bufAnhebungLebenserwartung
                        End If

                        ' Without an invalidity pension, the old-age part writes nothing and jumps
                        ' to BarwertTab1. There the invalidity check is false as well, so the
                        ' first rows written are rows 4 and 7 onward.
                        If buf_InvrenteJn = False Then
                            GoTo BarwertTab1
                        Else
                            If buf_Invrente_bis > 0 Then
                                For i3 = xmg To endRentner

                                    If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                        bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                    End If

                                    If i3 + bufkopraemie < getEndAktiv() Then
                                        buf_tw(3, i3) = buf_anz_renten * bufAnfangsReserve * fn_zaxiA12(i3, getEndAktiv(), zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                                    Else
                                        buf_tw(3, i3) = buf_anz_renten * bufAnfangsReserve * fn_axr12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                                    End If

                                Next i3
                            End If
                        End If

                    End If
' Reached both by falling through and by the jump above. Row 5 follows the same rules as in the
' pensioner branch.
BarwertTab1:        If buf_InvrenteJn Then

                        If buf_Invrente_bis > 0 Then
                            Bezugsbeginn = True
                            glob_z = buf_Invrente_bis
                        Else
                            If buf_AltersrenteJn = False Then
                                Bezugsbeginn = True
                                glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
                            End If
                        End If

                        min_av_tmp = CDbl(buf_arrendynproz) / 100
                        ers_zs = fn_ersatzzins(zins, min_av_tmp)
                        get_Komm_BW(zins, ers_zs)
                        ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)

                        bufAnfangsReserve = buf_irbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))

                        If buf_Invrente_bis > 0 Then
                            For i3 = xmg To getEndAktiv() - 1

                                If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                    bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                End If
                                buf_tw(5, i3) = buf_anz_renten * bufAnfangsReserve * fn_axzi12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                            Next i3
                        Else
                            If buf_AltersrenteJn = False Then
                                For i3 = xmg To endRentner
                                    If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                        bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                                    End If
                                    If i3 + bufkopraemie < getEndAktiv() Then
                                        buf_tw(5, i3) = buf_anz_renten * bufAnfangsReserve * fn_axi12(i3, getEndAktiv(), zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)

                                    Else
                                        buf_tw(5, i3) = buf_anz_renten * bufAnfangsReserve * fn_axr12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)

                                    End If

                                Next i3
                            End If

                        End If
                    End If
                    ' Row 4 is written only from the age where i3 + bufkopraemie reaches
                    ' getEndAktiv(), as for pensioners.
                    If buf_AltersrenteJn And buf_arhrentejn Then
                        Bezugsbeginn = True
                        If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                            min_av_tmp = CDbl(buf_arrendynproz) / 100
                            ers_zs = fn_ersatzzins(zins, min_av_tmp)
                            get_Komm_BW(zins, ers_zs)
                            ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        End If
                        bufAnfangsReserve = buf_arhbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))

                        For i3 = xmg To endRentner
                            If rentenDynFJ And min_av_tmp > 0 And i3 > getEndAktiv() And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            If i3 + bufkopraemie >= getEndAktiv() Then
                                buf_tw(4, i3) = buf_anz_renten * bufAnfangsReserve * fn_axrw(i3, ers_zs, ckx)
                            End If
                        Next i3

                    End If

                    ' Same split between rows 6 and 4 at getEndAktiv() as in the pensioner branch.
                    If buf_InvrenteJn And buf_irhrentejn Then
                        Bezugsbeginn = True
                        If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                            min_av_tmp = CDbl(buf_arrendynproz) / 100
                            ers_zs = fn_ersatzzins(zins, min_av_tmp)
                            get_Komm_BW(zins, ers_zs)
                            ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        End If
                        bufAnfangsReserve = buf_irhbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        For i3 = xmg To endRentner

                            If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            If i3 < getEndAktiv() Then
                                buf_tw(6, i3) = buf_anz_renten * bufAnfangsReserve * fn_axiw(i3, ers_zs, ckx)
                            Else
                                If buf_Invrente_bis = 0 Then
                                    buf_tw(4, i3) = buf_anz_renten * bufAnfangsReserve * fn_axrw(i3, ers_zs, ckx)
                                Else
                                    buf_tw(4, i3) = 0
                                End If
                            End If
                        Next i3


                    End If

                    ' Same rule for row 7 as for pensioners: before getEndAktiv() only without
                    ' buf_irhrentejn, afterwards only without buf_arhrentejn.
                    If buf_hblrentejn Then
                        Bezugsbeginn = True
                        If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                            min_av_tmp = CDbl(buf_arrendynproz) / 100
                            ers_zs = fn_ersatzzins(zins, min_av_tmp)
                            Bezugsbeginn = True
                            get_Komm_BW(zins, ers_zs)
                            ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        End If
                        bufAnfangsReserve = buf_hrbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        For i3 = xmg To endRentner
                            If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            If i3 + bufkopraemie < getEndAktiv() Then

                                If buf_irhrentejn = False Then
                                    buf_tw(7, i3) = buf_anz_renten * bufAnfangsReserve * fn_axiw(i3, ers_zs, ckx)
                                End If
                            Else
                                If buf_arhrentejn = False Then
                                    buf_tw(7, i3) = buf_anz_renten * bufAnfangsReserve * fn_axrw(i3, ers_zs, ckx)
                                End If

                            End If

                        Next i3
                    End If

                    If buf_SterbegeldJn Then
                        Bezugsbeginn = True
                        If CDbl(buf_arrendynproz) / 100 <> min_av_tmp Then
                            min_av_tmp = CDbl(buf_arrendynproz) / 100
                            ers_zs = fn_ersatzzins(zins, min_av_tmp)
                            Bezugsbeginn = True
                            get_Komm_BW(zins, ers_zs)
                            ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        End If
                        bufAnfangsReserve = buf_sgbasiswert
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        For i3 = xmg To endRentner
                            If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            buf_tw(8, i3) = bufAnfangsReserve * fn_axiS(i3, doubleArrayToSingleArray(ers_zs))

                        Next i3
                    End If
' In-place blending of rows 3 to 9, followed by the row 2 and row 1 sums, as in the pensioner
' branch.
BarwertTab1a:       'Barwerte
                    BWTAbelle_KZ = buf_tw
                    For i3 = xmg To endRentner
                        For i = 3 To 9
                            If i3 + 1 <= endRentner Then
                                buf_tw(i, i3) = F_BWx(i3 + bufkopraemie, BWTAbelle_KZ(i, i3), BWTAbelle_KZ(i, CInt(i3 + 1)))
                            Else
                                buf_tw(i, i3) = F_BWx(i3 + bufkopraemie, BWTAbelle_KZ(i, i3), 0)
                            End If
                        Next i
                    Next i3

                    For i3 = xmg To endRentner

                        For i = 3 To 8
                            buf_tw(2, i3) = buf_tw(2, i3) + buf_tw(i, i3)

                        Next i
                        If isBarwertVerfahren Then
                            buf_tw(1, i3) = 0
                        Else
                            buf_tw(1, i3) = buf_tw(2, i3)
                        End If
                    Next i3
                End If
            ' Widow(er) status values only row 7, from buf_hrbasiswert, with fn_axw12 at every age
            ' from xmg to endRentner.
            Case "Witwe(r)"
                If buf_rentenleistung Then


                    If buf_hblrentejn Then
                        Bezugsbeginn = True
                        min_av_tmp = CDbl(buf_arrendynproz) / 100
                        ers_zs = fn_ersatzzins(zins, min_av_tmp)
                        ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        get_Komm_BW(zins, ers_zs)
                        bufAnfangsReserve = buf_hrbasiswert

                        ' One-off reduction of the survivor amount, followed by the TORLALIN raise
                        ' outside NVO.
                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        If PrConst.TORLALINVersion = True And Not TORLALIN.isNVO Then
                            bufAnfangsReserve = bufAnfangsReserve * TORLALIN.bufAnhebungLebenserwartung
                        End If
                        For i3 = xmg To endRentner
                            If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            buf_tw(7, i3) = buf_anz_renten * bufAnfangsReserve * fn_axw12(i3, zins(i3), ers_zs(i3), i_anz_renten, min_av_tmp, ckx)

                        Next i3
                    End If

' Blends and sums the rows as in the other branches, even when buf_hblrentejn is off and row 7 was
' not written here.
BarwertTab3:        BWTAbelle_KZ = buf_tw
                    For i3 = xmg To endRentner
                        For i = 3 To 9
                            If i3 + 1 <= endRentner Then
                                buf_tw(i, i3) = F_BWx(i3 + bufkopraemie, BWTAbelle_KZ(i, i3), BWTAbelle_KZ(i, CInt(i3 + 1)))
                            Else
                                buf_tw(i, i3) = F_BWx(i3 + bufkopraemie, BWTAbelle_KZ(i, i3), 0)
                            End If
                        Next i
                    Next i3
                    For i3 = xmg To endRentner
                        For i = 3 To 8
                            buf_tw(2, i3) = buf_tw(2, i3) + buf_tw(i, i3)
                        Next i
                        If isBarwertVerfahren Then
                            buf_tw(1, i3) = 0
                        Else
                            buf_tw(1, i3) = buf_tw(2, i3)
                        End If
                    Next i3
                End If
            ' Orphan status values row 7 up to endWaisen. v is F_v over ers_zs converted to Single
            ' and is handed to fn_az.
            Case "Waise"
                If buf_rentenleistung Then
                    If buf_hblrentejn Then
                        Bezugsbeginn = True
                        min_av_tmp = CDbl(buf_arrendynproz) / 100
                        ers_zs = fn_ersatzzins(zins, min_av_tmp)
                        ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)

                        bufAnfangsReserve = buf_hrbasiswert

                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        Dim v As Double()
                        v = F_v(doubleArrayToSingleArray(ers_zs))
                        For i3 = xmg To endWaisen
                            If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            ' Row 7 is written only while i3 + bufkopraemie is below endWaisen, so
                            ' later ages keep their earlier content.
                            If i3 + bufkopraemie < endWaisen Then
                                buf_tw(7, i3) = buf_anz_renten * bufAnfangsReserve * fn_az(ers_zs, i3, bufkopraemie, v)
                            End If
                        Next i3
                    End If

' Unlike the other branches, this one only sums rows 3 to 8 into row 2 and sets row 1, without the
' F_BWx blending.
BarwertTab4:        For i3 = xmg To endRentner
                        For i = 3 To 8
                            buf_tw(2, i3) = buf_tw(2, i3) + buf_tw(i, i3)
                        Next i
                        If isBarwertVerfahren Then
                            buf_tw(1, i3) = 0
                        Else
                            buf_tw(1, i3) = buf_tw(2, i3)
                        End If
                    Next i3
                End If
            ' Lifelong orphan status values row 7 through endRentner. Ages below 20 get a special
            ' term, ages up to getEndAktiv() use fn_axi12 and later ages use fn_axr12.
            Case "Waise (lebensl. Zahlung)"
                If buf_rentenleistung Then
                    If buf_hblrentejn Then
                        Bezugsbeginn = True
                        min_av_tmp = CDbl(buf_arrendynproz) / 100
                        ers_zs = fn_ersatzzins(zins, min_av_tmp)
                        ckx = fn_f_i_sigma_t(zins(CInt(xm)), min_av_tmp, i_anz_renten)
                        get_Komm_BW(zins, ers_zs)
                        Dim rv As Double
                        ' rv is the discount factor of the substitute rate at age xm. An
                        ' ers_zs(xm) of 0 makes rv 1, and the sum below is then the number of years.
                        rv = 1 / (1 + ers_zs(CInt(xm)))
                        bufAnfangsReserve = buf_hrbasiswert


                        bufAnfangsReserve = bufAnfangsReserve - (bufkopraemie * (bufAnfangsReserve * min_av_tmp))
                        For i3 = xmg To endRentner
                            If rentenDynFJ And min_av_tmp > 0 And buf_tws(i3).Year > rgBerechnungsStichTag.Year Then
                                bufAnfangsReserve = bufAnfangsReserve + (bufAnfangsReserve * min_av_tmp)
                            End If
                            ' Below age 20 the value is the annuity from 20 plus the geometric sum
                            ' (1 - rv^n)/(1 - rv) with n = 20 - i3. For ers_zs(xm) = 0.02 and n =
                            ' 3 the sum is about 2.94.
                            If i3 + bufkopraemie < 20 Then
                                buf_tw(7, i3) = buf_anz_renten * bufAnfangsReserve * (fn_axi12(20, getEndAktiv(), zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx) + If(rv = 1, CDbl(20 - i3), (1 - rv ^ (20 - i3)) / (1 - rv)))
                            Else
                                ' From age 20, the value uses fn_axi12 while i3 + bufkopraemie is
                                ' before getEndAktiv(), and fn_axr12 afterwards.
                                If i3 + bufkopraemie < getEndAktiv() Then
                                    buf_tw(7, i3) = buf_anz_renten * bufAnfangsReserve * fn_axi12(i3, getEndAktiv(), zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                                Else
                                    buf_tw(7, i3) = buf_anz_renten * bufAnfangsReserve * fn_axr12(i3, zins(i3), ers_zs(i3), i_anz_renten, CDbl(buf_arrendynproz) / 100, ckx)
                                End If
                            End If

                        Next i3
                    End If

                    For i3 = xmg To endRentner
                        For i = 3 To 8
                            buf_tw(2, i3) = buf_tw(2, i3) + buf_tw(i, i3)
                        Next i
                        If isBarwertVerfahren Then
                            buf_tw(1, i3) = 0
                        Else
                            buf_tw(1, i3) = buf_tw(2, i3)
                        End If
                    Next i3
                End If
        End Select
        ' For a former active, rows 2 to 8 are multiplied by eranteil at ages whose date is on or
        ' after buf_sd_abgdat. Active ages use their own factor.
        If buf_sd_dv = "ehem. Aktive(r)" Then
            For i3 = X5 To CInt(getEndAktiv())
                If IsDate(buf_tws(i3)) Then
                    If buf_tws(i3) >= CDate(buf_sd_abgdat) Then
                        For i = 2 To 8
                            buf_tw(i, i3) = buf_tw(i, i3) * eranteil(i3)
                        Next i
                    End If
                End If
            Next i3
            ' Pensioner ages of a former active all use the eranteil value at getEndAktiv().
            For i3 = CInt(getEndAktiv()) + 1 To endRentner
                If IsDate(buf_tws(i3)) Then
                    If buf_tws(i3) >= CDate(buf_sd_abgdat) Then
                        For i = 2 To 8
                            buf_tw(i, i3) = buf_tw(i, i3) * eranteil(CInt(getEndAktiv()))
                        Next i
                    End If
                End If
            Next i3

        ElseIf buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit" Then
            ' For active civil servants, rows 2 to 8 at active ages are scaled by eranteil with no
            ' date condition.
            If isBeamtenVersorgung Then
                For i3 = X5 To getEndAktiv()
                    For i = 2 To 8
                        buf_tw(i, i3) = buf_tw(i, i3) * eranteil(i3)
                    Next i
                Next i3
            End If
        End If

        ' glob_z is reset so that helpers called later do not see the age left by the last benefit
        ' branch.
        glob_z = 0
        ' The three adjustments run in this order, and each result replaces buf_tw before the next
        ' one reads it.
        buf_tw = handleTORLALINLebenserwartung(buf_tw)

        buf_tw = handleBeteiligung(X5, buf_tw)

        buf_tw = handleBesTabVerlauf(buf_tw, True)

        lab_BE_x0 = min_av
        lab_BE_altxm = runden(CSng(xm), 2)
        ' The labels read rows 1 and 2 at GZ(xm) and row 1 one age later. CLng and CInt round to
        ' whole numbers, and an overflow here goes to errorHandling because the handler is still
        ' active.
        lab_BE_gesamt = CLng(buf_tw(1, CInt(GZ(xm))))
        lab_tw_folgejahr = CLng(buf_tw(1, CInt(GZ(xm) + 1)))
        lab_BE_kopraemie = CInt(kopraemie)
        lab_BE_bw65 = CLng(buf_tw(2, CInt(GZ(xm))))
        If buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit" Then
            If buf_rentenleistung Then
                ' For active statuses with a pension benefit, the label combines the eranteil
                ' value at GZ(xm) with Aktkz. All other cases show 1.
                lab_BE_kfaktor1 = CSng(eranteil(CInt(GZ(xm))) * Aktkz)
            Else
                lab_BE_kfaktor1 = 1
            End If
        Else
            lab_BE_kfaktor1 = 1
        End If
        If buf_rentenleistung Then
            lab_BE_jgehalt = CSng(F_JG_A_GRV(buf_sd_versregel))
        Else
            lab_BE_jgehalt = 0
        End If
        On Error GoTo errorHandling
        Return bufBarwerteTab
' On any error after the handler was installed, the method stores the message from getErrorMsg,
' marks the calculation as failed through buf_berechnungsfehler, buf_sd_status and buf_sd_fehler,
' and returns the array with whatever was written before the error.
errorHandling:
        If currFehler = "" Then
            currFehler = getErrorMsg(Err())
        End If

        buf_berechnungsfehler = True
        buf_sd_status = "Fehler"
        buf_sd_fehler = currFehler
        Return bufBarwerteTab

    End Function

    ''' <summary>
    ''' Substitute rate per age, (1 + Zins(i)) / (1 + sigma) - 1. A rate of 0.05 with sigma 0.02
    ''' gives about 0.029412, and sigma 0 returns the rates unchanged. The array has 117 entries,
    ''' but only entries 0 to 115 are filled, so Zins needs at least 116.
    ''' </summary>
    Friend Function fn_ersatzzins(Zins() As Single, sigma As Double) As Double()
        Dim erg As Double() = New Double(116) {}
        For i = 0 To 115
            erg(i) = (1 + Zins(i)) / (1 + sigma) - 1
        Next i
        fn_ersatzzins = erg
    End Function

    ''' <summary>
    ''' Refills the shared per-age tables for ages 12 to rgEndRentner. d.dxg and d.dxa come from the
    ''' calculation rate, and the others from the substitute rate.
    ''' </summary>
    Private Sub getKommBW(rechnungsZins() As Single, ersatzZins() As Single)
        Dim i As Integer, werte() As Double = V_Dxr(ersatzZins)

        For i = 12 To rgEndRentner
            d.Dxr(i) = werte(i)
        Next i
        Dim xxx As Integer
        Select Case rgRichtTafel

            ' For the "Heubeck2005G" table, a.ayw is computed per age. evtl_lade_partnertafel(i)
            ' runs first, then F_ayw at qx.yx(i) + 1, which F_ayw clamps at rgEndRentner.
            Case "Heubeck2005G"

                glob_ptab_initial = True
                For i = 12 To rgEndRentner
                    xxx = qx.yx(i)


                    evtl_lade_partnertafel(i)
                    a.ayw(i) = F_ayw(xxx + 1, ersatzZins)
                Next i
                glob_ptab_initial = True
            Case Else
                werte = V_ayw(ersatzZins)

                For i = 12 To rgEndRentner
                    a.ayw(i) = werte(i)
                Next i
        End Select

        ' Only these two tables use rechnungsZins. All the others are built from ersatzZins.
        werte = (V_Dxg(rechnungsZins))
        For i = 12 To rgEndRentner
            d.dxg(i) = werte(i)
        Next i

        werte = (V_Dxa(rechnungsZins))

        For i = 12 To rgEndRentner
            d.dxa(i) = werte(i)
        Next i


        ' d.Dxi must be filled before a.axiw and a.axiS are built, because V_axiw and V_axiS read
        ' d.Dxi.
        werte = V_Dxi(ersatzZins)

        For i = 12 To rgEndRentner
            d.Dxi(i) = werte(i)
        Next i

        werte = V_axzi(ersatzZins)
        For i = 12 To rgEndRentner
            a.axzi(i) = werte(i)
        Next i
        werte = V_axr(ersatzZins)
        For i = 12 To rgEndRentner
            a.axr(i) = werte(i)
        Next i

        werte = V_axiw(ersatzZins)
        For i = 12 To rgEndRentner
            a.axiw(i) = werte(i)
        Next i

        werte = V_axiS(ersatzZins)
        For i = 12 To rgEndRentner
            a.axiS(i) = werte(i)
        Next i
    End Sub

    ''' <summary>
    ''' Selects between a single table build and two builds. Under rente, jubi or beihilfe with the
    ''' matching rgFluk* flag off, it switches back to the original tables when non-linear
    ''' fluctuation is active, builds once and returns. NIX, ATZ and the flagged kinds go on to the
    ''' block below.
    ''' </summary>
    Private Sub get_Komm_BW(rechnungsZins() As Single, ersatzZins() As Double)
        Dim i As Integer
        Select Case berechnung
            Case baustein.NIX, baustein.ATZ
            Case baustein.rente
                If rgFlukPension = False Then
                    If useFluktuation And useLinearFluktuation = False Then
                        switchToOrig()
                    End If
                    getKommBW(rechnungsZins, doubleArrayToSingleArray(ersatzZins))
                    Exit Sub
                End If
            Case baustein.jubi
                If rgFlukJubi = False Then
                    If useFluktuation And useLinearFluktuation = False Then
                        switchToOrig()
                    End If
                    getKommBW(rechnungsZins, doubleArrayToSingleArray(ersatzZins))
                    Exit Sub
                End If
            Case baustein.beihilfe
                If rgFlukBeih = False Then
                    If useFluktuation And useLinearFluktuation = False Then
                        switchToOrig()
                    End If
                    getKommBW(rechnungsZins, doubleArrayToSingleArray(ersatzZins))
                    Exit Sub
                End If
        End Select

        ' SD's mit Fluktuation
        If useFluktuation And useLinearFluktuation = False Then
            useORIG = False
            getKommBW(rechnungsZins, doubleArrayToSingleArray(ersatzZins))
            For i = 12 To rgEndRentner
                d.dxrDach(i) = d.Dxr(i)
                a.aywDach(i) = a.ayw(i)
                d.dxgDach(i) = d.dxg(i)
                d.dxaDach(i) = d.dxa(i)
                d.dxiDach(i) = d.Dxi(i)
            Next i

            For i = CInt(fluktuation.x0_fluk) To 70
                qx.qxaa(i) = qx.qxaaOrig(i)
                qx.IX(i) = qx.IxOrig(i)
            Next i

            useORIG = True
            getKommBW(rechnungsZins, doubleArrayToSingleArray(ersatzZins))

            For i = 12 To rgEndRentner
                d.dxrOrig(i) = d.Dxr(i)
                a.aywOrig(i) = a.ayw(i)
                d.dxgOrig(i) = d.dxg(i)
                d.dxaOrig(i) = d.dxa(i)
                d.dxiOrig(i) = d.Dxi(i)
            Next i

            ' Leaves the Dach tables active after both copies are made.
            switchToDach()
        Else
            useORIG = True
            getKommBW(rechnungsZins, doubleArrayToSingleArray(ersatzZins))
        End If
    End Sub

    ''' <summary>
    ''' Hilfsfunktion 5
    ''' </summary>
    Private Function fnn_axaiz(X As Integer, DD As Double, Rx() As Double, Zins() As Single, ersatzzins() As Double,
        f_i_sigma_t As Double, sigma As Double, anzzahlungen As Integer, invalwert As String, bufNr As Integer) As Double

        ' Sums the amount times Dxaiz_n over ages X to getEndAktiv() - 1 and divides by d.dxa(X).
        ' "Stichtag" keeps Rx(X) for every age. "DEG" and "CSC" use Rx(glob_z) when bufNr is 3, 10
        ' or 11. "CSC" skips age X. With getEndAktiv() 65 and X 62 the ages are 62 to 64, or 63
        ' and 64 under "CSC".
        If invalwert = "" Then
            fnn_axaiz = 0
            For i = 0 To getEndAktiv() - X - 1
                fnn_axaiz = fnn_axaiz + (Rx(X + i) * Dxaiz_n(X + i + DD, Zins(X + i), ersatzzins(X + i), f_i_sigma_t, sigma, anzzahlungen))
            Next i
        ElseIf invalwert = "Stichtag" Then
            fnn_axaiz = 0
            For i = 0 To getEndAktiv() - X - 1
                fnn_axaiz = fnn_axaiz + (Rx(X) * Dxaiz_n(X + i + DD, Zins(X + i), ersatzzins(X + i), f_i_sigma_t, sigma, anzzahlungen))
            Next i
        ElseIf invalwert = "DEG" Then
            fnn_axaiz = 0

            If bufNr = 3 Or bufNr = 10 Or bufNr = 11 Then
                For i = 0 To getEndAktiv() - X - 1
                    fnn_axaiz += Rx(glob_z) * Dxaiz_n(X + i + DD, Zins(X + i), ersatzzins(X + i), f_i_sigma_t, sigma, anzzahlungen)
                Next i

            ElseIf bufNr = -1 Then
                For i = 0 To getEndAktiv() - X - 1
                    fnn_axaiz = fnn_axaiz + (Rx(X + i) * Dxaiz_n(X + i + DD, Zins(X + i), ersatzzins(X + i), f_i_sigma_t, sigma, anzzahlungen))
                Next i
            Else
                For i = 0 To getEndAktiv() - X - 1
                    fnn_axaiz = fnn_axaiz + (Rx(X + i) * Dxaiz_n(X + i + DD, Zins(X + i), ersatzzins(X + i), f_i_sigma_t, sigma, anzzahlungen))
                Next i
            End If

        ElseIf invalwert = "CSC" Then
            fnn_axaiz = 0

            If bufNr = 3 Or bufNr = 10 Or bufNr = 11 Then
                For i = 1 To getEndAktiv() - X - 1
                    fnn_axaiz += Rx(glob_z) * Dxaiz_n(X + i + DD, Zins(X + i), ersatzzins(X + i), f_i_sigma_t, sigma, anzzahlungen)
                Next i
            Else
                For i = 1 To getEndAktiv() - X - 1
                    fnn_axaiz = fnn_axaiz + (Rx(X + i) * Dxaiz_n(X + i + DD, Zins(X + i), ersatzzins(X + i), f_i_sigma_t, sigma, anzzahlungen))
                Next i
            End If
        Else
            ' An unknown mode shows a message box and leaves the sum at 0, so the function returns
            ' 0.
            MsgBox("Unbekannter invalwert", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End If

        ' A zero d.dxa at age X gives 0 instead of a division.
        If d.dxa(X) = 0 Then
            fnn_axaiz = 0
        Else
            fnn_axaiz = fnn_axaiz / d.dxa(X)
        End If
    End Function

    ''' <summary>
    ''' Hilfsfunktion 9
    ''' </summary>
    Private Function fnn_axrw(X1 As Integer, X As Integer, DD As Double, Rx() As Double, ersatzzins() As Double, f_i_sigma_t As Double) As Double
        ' The amount at age X1, times the annuity from getEndAktiv(), times d.dxa at that end age,
        ' divided by d.dxa blended at X + DD. There is no zero check on the divisor.
        fnn_axrw = Rx(X1) * axrw_n(getEndAktiv(), ersatzzins, f_i_sigma_t) * d.dxa(getEndAktiv()) / (F_BWx(X + DD, d.dxa(X), d.dxa(X + 1)))
    End Function

    ''' <summary>
    ''' Hilfsfunktion 10
    ''' </summary>
    Private Function fnn_axaiw(X As Integer, DD As Double, Rx() As Double, Zins() As Single, ersatzzins() As Double, f_i_sigma_t As Double, invalwert As String) As Double

        ' The invalwert modes work as in fnn_axaiz, without the bufNr cases. The sum is then
        ' divided by dxa at X + DD and multiplied by f_i_sigma_t, and a zero divisor gives 0.
        If invalwert = "" Then
            fnn_axaiw = 0
            For i = 0 To getEndAktiv() - X - 1
                fnn_axaiw = fnn_axaiw + (Rx(X + i) * fnn_Dxaiw(X + i + DD, Zins(X + i), ersatzzins(X + i), 1))
            Next i
        ElseIf invalwert = "Stichtag" Then
            fnn_axaiw = 0
            For i = 0 To getEndAktiv() - X - 1
                fnn_axaiw = fnn_axaiw + (Rx(X) * fnn_Dxaiw(X + i + DD, Zins(X + i), ersatzzins(X + i), 1))
            Next i
        ElseIf invalwert = "DEG" Then
            fnn_axaiw = 0
            For i = 0 To getEndAktiv() - X - 1
                fnn_axaiw = fnn_axaiw + (Rx(X + i) * fnn_Dxaiw(X + i + DD, Zins(X + i), ersatzzins(X + i), 1))
            Next i
        ElseIf invalwert = "CSC" Then
            fnn_axaiw = 0
            For i = 1 To getEndAktiv() - X - 1
                fnn_axaiw = fnn_axaiw + (Rx(X + i) * fnn_Dxaiw(X + i + DD, Zins(X + i), ersatzzins(X + i), 1))
            Next i
        Else
            MsgBox("Unbekannter invalwert", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End If

        ' In the partner mode the sum is divided by d.dxa(X) and by lystrich at X - glob_Diff_x_y,
        ' without the zero check of the other branch.
        If glob_Indxy Then
            fnn_axaiw = ((fnn_axaiw / d.dxa(X)) / (lystrich(X - glob_Diff_x_y))) * f_i_sigma_t
        Else
            Dim v As Double = (F_BWx(X + DD, d.dxa(X), d.dxa(X + 1)))
            If v = 0 Then
                fnn_axaiw = 0
            Else
                fnn_axaiw = fnn_axaiw / v * f_i_sigma_t
            End If
        End If

    End Function

    ''' <summary>
    ''' Hilfsfunktion 11
    ''' </summary>
    Private Function fnn_axaaw(X As Integer, DD As Double, Rx() As Double, rechnungszins() As Single, ersatzzins() As Double,
            f_i_sigma_t As Double, invalwert As String) As Double


        ' Same modes as fnn_axaiw, but with fn_Dxaaw. Each age is rounded away from zero before
        ' the call, so 62 + 0.5 becomes 63. The rate array and f_i_sigma_t go into fn_Dxaaw, and
        ' no factor is applied after the sum.
        If invalwert = "" Then
            fnn_axaaw = 0
            For i = 0 To getEndAktiv() - X - 1
                fnn_axaaw = fnn_axaaw + (Rx(X + i) * fn_Dxaaw(CInt(Round(X + i + DD, MidpointRounding.AwayFromZero)), rechnungszins, ersatzzins(X + i), f_i_sigma_t))
            Next i
        ElseIf invalwert = "Stichtag" Then
            fnn_axaaw = 0
            For i = 0 To getEndAktiv() - X - 1
                fnn_axaaw = fnn_axaaw + (Rx(X) * fn_Dxaaw(CInt(Round(X + i + DD, MidpointRounding.AwayFromZero)), rechnungszins, ersatzzins(X + i), f_i_sigma_t))
            Next i
        ElseIf invalwert = "DEG" Then
            fnn_axaaw = 0
            For i = 0 To getEndAktiv() - X - 1
                fnn_axaaw = fnn_axaaw + (Rx(X + i) * fn_Dxaaw(CInt(Round(X + i + DD, MidpointRounding.AwayFromZero)), rechnungszins, ersatzzins(X + i), f_i_sigma_t))
            Next i
        ElseIf invalwert = "CSC" Then
            fnn_axaaw = 0
            For i = 1 To getEndAktiv() - X - 1
                fnn_axaaw = fnn_axaaw + (Rx(X + i) * fn_Dxaaw(CInt(Round(X + i + DD, MidpointRounding.AwayFromZero)), rechnungszins, ersatzzins(X + i), f_i_sigma_t))
            Next i
        Else
            MsgBox("Unbekannter invalwert", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End If

        ' The divisor is d.dxa(X) times lystrich in partner mode, and otherwise the blended d.dxa
        ' at X + DD, with 0 returned for a zero divisor.
        If glob_Indxy Then
            fnn_axaaw = ((fnn_axaaw / d.dxa(X)) / (lystrich(X - glob_Diff_x_y)))
        Else
            Dim v As Double = (F_BWx(X + DD, d.dxa(X), d.dxa(X + 1)))
            If v = 0 Then
                fnn_axaaw = 0
            Else
                fnn_axaaw = fnn_axaaw / v
            End If
        End If
    End Function

    ''' <summary>
    ''' Dxr = Dx der neuen Markoff Kette
    ''' Dxr = Dx(t=xr) = v(xr)^xr * lx(t=xr) * qxr
    ''' D.h., die Hilfstafel wird mit den Übergangswahrscheinlichkeiten in den Ruhestand pro AKtivem erstellt
    ''' </summary>

    Private Function F_Dxr(X As Integer, Zins() As Single) As Double

        ' Rebuilds the whole V_Dxr vector on every call and returns one entry, so callers in loops
        ' pay for a full table build each time.
        Dim v() As Double = V_Dxr(Zins)
        Dim Ergebnis As Double = v(X)
        F_Dxr = Ergebnis

    End Function

    ''' <summary>
    ''' axaS = ax(alle Renten) = axaaS  + axaiS 
    ''' </summary>
    ''' <param name="X">x-jähriger (Altersjahre)</param>
    ''' <param name="Zinsa">Zinsatz Aktivenzeit</param>
    ''' <param name="Zinsr">Zinsatz Rentnerzeit</param>
    ''' <param name="Sterb_Anw_aa">Sterbewahrscheinlichkeit AnwärterBestand</param>
    ''' <param name="Sterb_Anw_aai">Sterbewahrscheinlichkeit Arbeitsunfähige</param>
    ''' <param name="Sterb_Anw_r">Sterbewahrscheinlichkeit Rentner</param>

    Private Function F_axaS(X As Integer, Zinsa() As Single, Zinsr() As Double, Sterb_Anw_aa() As Double, Sterb_Anw_aai() As Double, Sterb_Anw_r() As Double) As Double

        ' Sum of the active-period part from F_axaaS and the invalidity part from F_axaiS at the
        ' same whole age.
        F_axaS = F_axaaS(X, Zinsa, Sterb_Anw_aa) + F_axaiS(X, Zinsr, Sterb_Anw_aai, Sterb_Anw_r)

    End Function

    ''' <summary>
    ''' axas ist ein BW bei Kapitalzusage = BW(axaaS + axaiS)
    ''' entspch. also gilt: 
    ''' ax(alle Renten) = axaaS  + axaiS = F_axaS
    ''' => BW( ax( alle Renten) ) wegen der kont. N_x
    ''' </summary>

    Private Function axas(X As Double, Zinsa() As Single, Zinsr() As Double, Sterb_Anw_aa() As Double, Sterb_Anw_ai() As Double, Sterb_Anw_r() As Double) As Double
        ' When X is less than 0.001 above GZ(X), the value at that whole age is used. If the next
        ' age is within getEndAktiv(), F_BWx blends the two neighbouring ages. Otherwise the value
        ' at getEndAktiv() is used.
        If X - GZ(X) < 0.001 Then
            axas = F_axaS(CInt(GZ(X)), Zinsa, Zinsr, Sterb_Anw_aa, Sterb_Anw_ai, Sterb_Anw_r)
        ElseIf X + 1 <= getEndAktiv() Then
            axas = F_BWx(X, F_axaS(CInt(GZ(X)), Zinsa, Zinsr, Sterb_Anw_aa, Sterb_Anw_ai, Sterb_Anw_r), F_axaS(CInt(GZ(X) + 1), Zinsa, Zinsr, Sterb_Anw_aa, Sterb_Anw_ai, Sterb_Anw_r))
        Else
            axas = F_axaS(getEndAktiv(), Zinsa, Zinsr, Sterb_Anw_aa, Sterb_Anw_ai, Sterb_Anw_r)
        End If

    End Function

    ''' <summary>
    ''' axza = axzaA (hier nur axza) ist eine Annuität über die Ehemaligen Aktive(n) bis zum Endalter einer Zeitrente nachschüssig
    ''' </summary>
    Private Function axza(X As Double, Zins() As Single, Optional endrentner As Integer = 0) As Double

        ' An endrentner of 0 means rgEndRentner. The result blends F_axza at GZ(X) and GZ(X) + 1.
        Dim endaktiv As Integer = getEndAktiv()
        If endrentner = 0 Then
            endrentner = rgEndRentner
        End If

        axza = F_BWx(X, F_axza(CInt(GZ(X)), Zins, endaktiv, endrentner), F_axza(CInt(GZ(X) + 1), Zins, endaktiv, endrentner))

    End Function

    Private Function F_axza(X As Integer, Zins() As Single, endaktiv As Integer, endrentner As Integer) As Double

        Dim zl() As Double, lxaa() As Double, Dxaa() As Double, axaa() As Double, Ergebnis As Double

        Dim qxaaL() As Double
        Dim ixL() As Double
        ' Local copies of qx.qxaa and qx.IX for ages 0 to endaktiv. Entries past endaktiv stay 0,
        ' so the table stops at that age.
        ReDim qxaaL(rgEndRentner + 1)
        ReDim ixL(rgEndRentner + 1)
        For i = 0 To endaktiv
            qxaaL(i) = qx.qxaa(i)
            ixL(i) = qx.IX(i)
        Next i

        ' The survivor counts start at 100000 at age 12. From them the code builds Dx, Nx with a
        ' tail of 0, and ax, and returns the ax entry at X.
        lxaa = V_lx(rgEndRentner + 1, 12, endaktiv, qxaaL, ixL, 100000, fluktuation.s)
        Dxaa = V_Dx(rgEndRentner + 1, 12, endaktiv, lxaa, Zins)
        zl = V_Nx(rgEndRentner + 1, 12, endaktiv, Dxaa, 0)
        axaa = V_ax(rgEndRentner + 1, 12, endaktiv, Dxaa, zl)
        Ergebnis = axaa(X)
        F_axza = Ergebnis
    End Function

    ''' <summary>
    ''' V_Dx: Leibelt_modul
    ''' Klammer Ausdruck in axza
    ''' Dx = Dxaa (oder Dxr) = lxaa * v(x)
    ''' </summary>
    Friend Function V_Dx(og As Integer, u As Integer, o As Integer, lx() As Double, Zins() As Single) As Double()

        ' Dx(i) = lx(i) * F_v(Zins)(i) for ages u to o. All other entries of the og + 1 array stay
        ' 0.
        Dim Dx() As Double, v() As Double
        ReDim Dx(og)

        v = F_v(Zins)
        For i = u To o
            Dx(i) = lx(i) * v(i)
        Next i
        V_Dx = Dx
    End Function

    ''' <summary>
    ''' axrw*, das ist der Barwert einer lebenslänglichen sofort beginnenden Rente, die zu Beginn eines jeden beginnenden Anwartschaftsjahres gezahlt wird
    ''' Mit anderen Worten: der Barwert, der zu Beginn des Anwartschaftsjahres vorhandenen, später aus dem aktiven Bereich in den Rentnerrestbestand wechselnden Anwärter
    ''' 
    ''' </summary>
    Friend Function fn_axrw(X As Integer, ersatzzins() As Double, f_i_sigma_t As Double) As Double
        ' Partner mode delegates to fn_axyrw with the partner age X - glob_Diff_x_y. Otherwise the
        ' sum of fn_Dxrw from X to rgEndRentner is divided by Dxr at X, which is rebuilt from the
        ' substitute rate.
        If glob_Indxy Then
            fn_axrw = fn_axyrw(X, X - glob_Diff_x_y, ersatzzins, f_i_sigma_t)
        Else
            Dim Zaehler As Double, Batbtb As Double
            For i = 0 To rgEndRentner - X
                Zaehler += fn_Dxrw(X + i, ersatzzins(X + i), f_i_sigma_t)
            Next i
            Batbtb = F_Dxr(X, doubleArrayToSingleArray(ersatzzins))


            ' Only with isRtModified() is a zero Dxr turned into a result of 0.
            If isRtModified() AndAlso Batbtb = 0 Then
                Return 0
            End If
            fn_axrw = Zaehler / Batbtb
        End If
    End Function

    ''' <summary>
    ''' axiS ist ein Kummulativ BW  mit der Rechnungsgrundlage aus der Teilbestandsumwandlung ab x als Aktiver bis xr
    ''' davon werden die in diesem Teilbestand versterbenden Rentner abgezogen um die bis xr gezahlten Rentseinmalbeträge 
    ''' 
    ''' Bei ax ist die Rentenbezahlung stets im Rentenzahlungsjahr abgebildet
    ''' Beim Summand axai ergibt sich langfristig ein um eine Jahresabzinsung falscher Betrag. Dies wird durch die Addition von dxa im Nenner ausgeglichen.
    ''' 
    ''' </summary>
    Private Function fn_axiS(X As Integer, Zins() As Single) As Double

        ' Death-benefit factor over both phases. The first backward pass runs from rgEndRentner
        ' down to getEndAktiv() over the qx.qxg table, with a half-year factor of vi to the power
        ' 1/2. The second pass continues down to age 12 with d.Dxi and qx.qxi. Each entry is the
        ' running sum divided by that age's D value.
        Dim Diskontiert() As Double, lxg() As Double, Dxg() As Double, zaehler() As Double, Einmalbetraege() As Double
        Dim nenner() As Double, axi() As Double, qxML() As Single, Ergebnis As Double, i As Integer

        ReDim qxML(rgEndRentner)

        ReDim Diskontiert(rgEndRentner)
        ReDim zaehler(rgEndRentner)
        ReDim axi(rgEndRentner)
        ReDim Einmalbetraege(rgEndRentner)
        ReDim nenner(rgEndRentner)

        ' The array named Diskontiert holds the qx.qxg probabilities, and the second decrement and
        ' qxML stay 0, so only qx.qxg reduces lxg.
        For i = 12 To rgEndRentner
            Diskontiert(i) = qx.qxg(i)
            zaehler(i) = 0
            qxML(i) = 0
        Next i
        lxg = V_lx(rgEndRentner, getEndAktiv(), rgEndRentner, Diskontiert, zaehler, 100000, qxML)
        Dxg = V_Dx(rgEndRentner, getEndAktiv(), rgEndRentner, lxg, Zins)


        ' backward   
        ' bis Endalter (Rentenalter) der aktivenzeit sofort die ux, hier: axsg (säule 5)
        Ergebnis = 0
        For i = rgEndRentner To getEndAktiv() Step -1
            axi(i) = Dxg(i) * qx.qxg(i) * vi(Zins(i)) ^ (1 / 2)
            Ergebnis = Ergebnis + axi(i)
            Einmalbetraege(i) = Ergebnis
            nenner(i) = Einmalbetraege(i) / Dxg(i)
        Next i

        Ergebnis = 0
        ' The second phase starts from Dxi at getEndAktiv() times the first-phase quotient there.
        ' nenner(getEndAktiv()) itself keeps its first-phase value.
        Ergebnis = F_Dxi(getEndAktiv(), Zins) * nenner(getEndAktiv())
        Einmalbetraege(getEndAktiv()) = Ergebnis
        For i = getEndAktiv() - 1 To 12 Step -1
            axi(i) = d.Dxi(i) * qx.qxi(i) * vi(Zins(i)) ^ (1 / 2)
            Ergebnis = Ergebnis + axi(i)
            Einmalbetraege(i) = Ergebnis
            nenner(i) = Einmalbetraege(i) / d.Dxi(i)
        Next i
        ' Ages below 12 were never filled and return 0.
        fn_axiS = nenner(X)

    End Function
    ''' <summary>
    ''' F_axaiE Ehemalige aktive 
    ''' </summary>
    Private Function F_axaiE(X As Integer, Zins() As Single, Sterb_Anw() As Double) As Double

        ' Backward sum from getEndAktiv() - 1 to 12 of d.dxa times qx.IX times vi to the power
        ' 1/2, weighted by the per-age amount in Sterb_Anw, divided by d.dxa at each age. For X at
        ' or past getEndAktiv() the result is 0.
        Dim aifunkE(rgEndRentner) As Double, Diskontiert() As Double, ErgebnisE As Double, Ergebnis As Double, nenner() As Double
        Dim i As Integer

        ReDim Diskontiert(rgEndRentner)
        ReDim nenner(rgEndRentner)

        Ergebnis = 0
        For i = getEndAktiv() - 1 To 12 Step -1
            aifunkE(i) = (d.dxa(i) * qx.IX(i)) * vi(Zins(i)) ^ (1 / 2)
            Ergebnis = Ergebnis + (Sterb_Anw(i) * aifunkE(i))
            Diskontiert(i) = Ergebnis
            nenner(i) = Diskontiert(i) / d.dxa(i)
        Next i
        ErgebnisE = nenner(X)
        F_axaiE = ErgebnisE

    End Function
    ''' <summary>
    ''' F_axaaS
    ''' Rechenausdruck in axaa->axia (Anwartschaftsbarwert)
    ''' </summary>
    Private Function F_axaaS(X As Integer, Zins() As Single, Sterb_Anw() As Double) As Double

        ' Same structure as F_axaiE, with qx.qxaa in place of qx.IX.
        Dim aifunkE(rgEndRentner) As Double, Diskontiert() As Double, ErgebnisE As Double, Ergebnis As Double, nenner() As Double
        Dim i As Integer

        ReDim Diskontiert(rgEndRentner)
        ReDim nenner(rgEndRentner)

        Ergebnis = 0
        For i = getEndAktiv() - 1 To 12 Step -1
            aifunkE(i) = (d.dxa(i) * qx.qxaa(i)) * vi(Zins(i)) ^ (1 / 2)
            Ergebnis = Ergebnis + (Sterb_Anw(i) * aifunkE(i))
            Diskontiert(i) = Ergebnis
            nenner(i) = Diskontiert(i) / d.dxa(i)
        Next i
        ErgebnisE = nenner(X)
        F_axaaS = ErgebnisE

    End Function

    ''' <summary>
    ''' Hilfsfunktion 8
    ''' </summary>
    Private Function fn_axiw(X As Integer, ersatzzins() As Double, f_i_sigma_t As Double) As Double


        ' Partner mode delegates to fn_axyiw. Otherwise the sum of Fn_Dxiw up to getEndAktiv() -
        ' 1, plus Dxi at the end age times fn_axrw there, is divided by Dxi(X). At X =
        ' getEndAktiv() the sum is empty and, with a nonzero Dxi, the result equals fn_axrw at the
        ' end age.
        If glob_Indxy Then
            fn_axiw = fn_axyiw(X, X - glob_Diff_x_y, ersatzzins, f_i_sigma_t)
        Else
            Dim Ergebnis As Double
            For i = 0 To getEndAktiv() - X - 1
                Ergebnis = Ergebnis + Fn_Dxiw(X + i, ersatzzins(X + i), f_i_sigma_t)
            Next i
            Ergebnis = Ergebnis + d.Dxi(getEndAktiv()) * fn_axrw(getEndAktiv(), ersatzzins, f_i_sigma_t)

            fn_axiw = Ergebnis / d.Dxi(X)
        End If

    End Function

    ''' <summary>
    ''' Hilfsfunktion 13
    ''' </summary>
    Private Function fn_az(ersatzzins() As Double, i As Integer, DD As Double, v() As Double) As Double
        ' Annuity-certain ratio of (1 - v(endWaisen) / v(i)) over (1 - 1 / (1 + ersatzzins(i))),
        ' passed with 1 to maximum. For ersatzzins 0.02 and a v ratio of 1/1.02^3, the ratio is
        ' 0.057678 / 0.019608, about 2.94.
        fn_az = maximum((1 - v(endWaisen) / v(i)) / (1 - 1 / (1 + ersatzzins(i))), 1)
    End Function

    ''' <summary>
    ''' Dxr = Dx der neuen Markoff Kette
    ''' Dxr = Dx(t=xr) = v(xr)^xr * lx(t=xr) * qxr
    ''' D.h., die Hilfstafel wird mit den Übergangswahrscheinlichkeiten in den Ruhestand pro AKtivem erstellt
    ''' </summary>    
    ''' <remarks>                                qxr * Inv-Ausschl</remarks>
    Private Function V_Dxr(Zins() As Single) As Double()
        ' Counts start at getEndAktiv() from F_Dxg at that age divided by the product of vi over
        ' ages 1 to getEndAktiv(). This takes that discounting out of the radix before V_Dx
        ' applies F_v again. Only qx.qxr reduces them afterwards.
        Dim Ergebnis() As Double, Diskontiert() As Double, lx() As Double, i As Integer, Ausgleich() As Single, Diskont As Double
        ReDim Ergebnis(rgEndRentner)
        ReDim Diskontiert(rgEndRentner)
        ReDim Ausgleich(rgEndRentner)

        For i = 0 To rgEndRentner
            Ergebnis(i) = qx.qxr(i)
            Diskontiert(i) = 0
            Ausgleich(i) = 0
        Next i
        Diskont = 1
        For i = 1 To getEndAktiv()
            Diskont *= vi(Zins(i))
        Next i

        lx = V_lx(rgEndRentner, getEndAktiv(), rgEndRentner, Ergebnis, Diskontiert, F_Dxg(getEndAktiv(), Zins) / Diskont, Ausgleich)
        V_Dxr = V_Dx(rgEndRentner, getEndAktiv(), rgEndRentner, lx, Zins)
    End Function

    ''' <summary>
    ''' F_ayw: Leibelt_modul
    ''' Ergebnis der Division im Klammerausdruck in F_axza (Anteil Aktive)
    ''' </summary>    
    Private Function F_ayw(X As Integer, Zins() As Single) As Double
        ' Ages past rgEndRentner are clamped to it. The whole vector is rebuilt on each call from
        ' qy.qxw with a radix of 100000 and F_Dyw at rgEndRentner as the Nx tail. The Static ael
        ' only keeps the last vector between calls.
        If X > rgEndRentner Then
            X = rgEndRentner
        End If
        Dim lx() As Double, D() As Double, zl() As Double, Ergebnis As Double, i As Integer
        Static ael() As Double
        Dim Sterbewkeit() As Double, Ausgleichszahlungen() As Single, Dy() As Double
        ReDim Sterbewkeit(rgEndRentner)
        ReDim Dy(rgEndRentner)

        ReDim Ausgleichszahlungen(rgEndRentner)
        For i = 0 To rgEndRentner
            Sterbewkeit(i) = qy.qxw(i)
            Dy(i) = 0
            Ausgleichszahlungen(i) = 0
        Next i
        lx = V_lx(rgEndRentner, 12, rgEndRentner, Sterbewkeit, Dy, 100000, Ausgleichszahlungen)
        D = V_Dx(rgEndRentner, 12, rgEndRentner, lx, Zins)
        zl = V_Nx(rgEndRentner, 12, rgEndRentner, D, F_Dyw(rgEndRentner, Zins))
        ael = V_ax(rgEndRentner, 12, rgEndRentner, D, zl)
        Ergebnis = ael(X)
        F_ayw = Ergebnis
    End Function
    ''' <summary>
    ''' V_ayw() wird von get_Kommutationszahlen aufgerufen. Es ist der Array zur Funktion F_ayw. Die Kommutationszahl Dxr() wird für die Funktion F_ayw bereitgestellt.
    ''' 22.7.2003
    ''' </summary>
    Private Function V_ayw(zins() As Single) As Double()
        ' Vector form of F_ayw. getKommBW copies it into a.ayw for tables other than
        ' "Heubeck2005G".
        Dim sterbewkeit() As Double, Ausgl_zahl() As Single, Dxrl() As Double, zahl() As Double, Nxr() As Double, arr() As Double
        ReDim sterbewkeit(rgEndRentner)
        ReDim Dxrl(rgEndRentner)
        ReDim Ausgl_zahl(rgEndRentner)
        For i = 0 To rgEndRentner
            sterbewkeit(i) = qy.qxw(i)
            Dxrl(i) = 0
            Ausgl_zahl(i) = 0
        Next i
        zahl = V_lx(rgEndRentner, 12, rgEndRentner, sterbewkeit, Dxrl, 100000, Ausgl_zahl)
        zahl = V_Dx(rgEndRentner, 12, rgEndRentner, zahl, zins)
        Nxr = V_Nx(rgEndRentner, 12, rgEndRentner, zahl, F_Dyw(rgEndRentner, zins))
        arr = V_ax(rgEndRentner, 12, rgEndRentner, zahl, Nxr)
        V_ayw = arr
    End Function


    ''' <summary>
    ''' Dxa = Dx der neuen Markoff Kette
    ''' Dxa = Dx(t=xa) = v(xa)^xa * lx(t=xa) * qxa
    ''' D.h., die Hilfstafel wird mit den Übergangswahrscheinlichkeiten aus dem Anwärtserbestand geführt
    ''' </summary>
    Private Function V_Dxa(Zins() As Single) As Double()
        ' D table of the active state, with qx.qxaa and qx.IX as the two decrements up to
        ' getEndAktiv(), fluktuation.s as the last V_lx argument, and a radix of 100000 at age 12.
        Dim lx() As Double, Dx() As Double, Sterbewkeit() As Double
        Dim Dy() As Double

        ReDim Sterbewkeit(rgEndRentner)
        ReDim Dy(rgEndRentner)
        Dim i As Integer

        For i = 0 To getEndAktiv()
            Sterbewkeit(i) = qx.qxaa(i)
            Dy(i) = qx.IX(i)
        Next i
        lx = V_lx(rgEndRentner, 12, getEndAktiv(), Sterbewkeit, Dy, 100000, fluktuation.s)
        Dx = V_Dx(rgEndRentner, 12, getEndAktiv(), lx, Zins)

        V_Dxa = Dx

    End Function
    ''' <summary>
    ''' Dxg = Dx der neuen Markoff Kette
    ''' Dxg = Dx(t=xg) = v(xg)^xg * lx(t=xg) * qxg
    ''' D.h., die Hilfstafel wird mit den Übergangswahrscheinlichkeiten in den Hinterbliebene aus der Anwartschaftszeit geführt
    ''' </summary>
    Private Function V_Dxg(Zins() As Single) As Double()
        ' D table from qx.qxg alone, for ages 12 to getEndAktiv(). The second decrement and the
        ' last V_lx argument are all 0.
        Dim lx() As Double, Dx() As Double, Sterbewkeit() As Double
        Dim Dy() As Double, Ausgleich() As Single

        ReDim Sterbewkeit(rgEndRentner)
        ReDim Dy(rgEndRentner)
        ReDim Ausgleich(rgEndRentner)
        Dim i As Integer
        For i = 0 To getEndAktiv()
            Sterbewkeit(i) = qx.qxg(i)
            Dy(i) = 0
            Ausgleich(i) = 0
        Next i
        lx = V_lx(rgEndRentner, 12, getEndAktiv(), Sterbewkeit, Dy, 100000, Ausgleich)
        Dx = V_Dx(rgEndRentner, 12, getEndAktiv(), lx, Zins)
        V_Dxg = Dx

    End Function
    ''' <summary> 
    ''' Dxi = Dx der neuen Markoff Kette
    ''' Dxi = Dx(t=xi) = v(xi)^xi * lx(t=xi) * qxi
    ''' D.h., die Hilfstafel wird mit den Übergangswahrscheinlichkeiten in die erwerbsunfähigkeit geführt. Dies allerdings nur bis zur wksch. UEbergang in den Rentnerbestand,
    ''' im Rentnerbestand gelten die entspr. Uebergangswkten dann aus dem Rentnerbestand
    ''' 
    ''' </summary>
    Private Function V_Dxi(Zins() As Single) As Double()
        ' D table through rgEndRentner using qx.qxi up to getEndAktiv() and qx.qxg after it, so
        ' one table spans both periods.
        Dim lx() As Double, Dx() As Double, Sterbewkeit() As Double
        Dim Dy() As Double, Ausgleich() As Single, i As Integer

        ReDim Sterbewkeit(rgEndRentner)
        ReDim Dy(rgEndRentner)
        ReDim Ausgleich(rgEndRentner)

        For i = 0 To getEndAktiv()
            Sterbewkeit(i) = qx.qxi(i)
            Dy(i) = 0
            Ausgleich(i) = 0
        Next i
        For i = getEndAktiv() + 1 To rgEndRentner
            Sterbewkeit(i) = qx.qxg(i)
            Ausgleich(i) = 0
        Next i

        lx = V_lx(rgEndRentner, 12, rgEndRentner, Sterbewkeit, Dy, 100000, Ausgleich)
        Dx = V_Dx(rgEndRentner, 12, rgEndRentner, lx, Zins)
        V_Dxi = Dx

    End Function
    ''' <summary>
    ''' v_axzi ay Inv-renten
    ''' </summary>
    Private Function V_axzi(Zins() As Single) As Double()
        ' Annuity vector from qx.qxi up to getEndAktiv(), with an Nx tail of 0.
        Dim lx() As Double, Dx() As Double, Nx() As Double, aayi() As Double, Sterbe_Ause() As Double, Nullwerte() As Double, Aus() As Single
        ReDim Sterbe_Ause(rgEndRentner)
        ReDim Nullwerte(rgEndRentner)
        ReDim Aus(rgEndRentner)
        Dim i As Integer
        For i = 0 To getEndAktiv()
            Sterbe_Ause(i) = qx.qxi(i)
            Nullwerte(i) = 0
            Aus(i) = 0
        Next i
        lx = V_lx(rgEndRentner, 12, getEndAktiv(), Sterbe_Ause, Nullwerte, 100000, Aus)
        Dx = V_Dx(rgEndRentner, 12, getEndAktiv(), lx, Zins)
        Nx = V_Nx(rgEndRentner, 12, getEndAktiv(), Dx, 0)
        aayi = V_ax(rgEndRentner, 12, getEndAktiv(), Dx, Nx)
        V_axzi = aayi
    End Function

    ''' <summary>
    ''' Like V_Dxr, then Nx with F_Dxr at rgEndRentner as the tail and ax from getEndAktiv() onward.
    ''' </summary>
    Private Function V_axr(Zins() As Single) As Double()
        Dim lx() As Double, Dx() As Double, Nx() As Double, aayr() As Double, Sterbe_Ause() As Double, Nullwerte() As Double, Aus() As Single
        Dim i As Integer, Diskont As Double
        ReDim Sterbe_Ause(rgEndRentner)
        ReDim Nullwerte(rgEndRentner)
        ReDim Aus(rgEndRentner)
        For i = 0 To rgEndRentner
            Sterbe_Ause(i) = qx.qxr(i)
            Nullwerte(i) = 0
            Aus(i) = 0
        Next i
        Diskont = 1
        For i = 1 To getEndAktiv()
            Diskont *= vi(Zins(i))
        Next i
        lx = V_lx(rgEndRentner, getEndAktiv(), rgEndRentner, Sterbe_Ause, Nullwerte, F_Dxg(getEndAktiv(), Zins) / Diskont, Aus)
        Dx = V_Dx(rgEndRentner, getEndAktiv(), rgEndRentner, lx, Zins)
        Nx = V_Nx(rgEndRentner, getEndAktiv(), rgEndRentner, Dx, F_Dxr(rgEndRentner, Zins))
        aayr = V_ax(rgEndRentner, getEndAktiv(), rgEndRentner, Dx, Nx)
        V_axr = aayr
    End Function

    ''' <summary>
    ''' Backward cumulative sum of Fn_Dxiw from getEndAktiv() - 1 down to 12, starting at 0 at the
    ''' end age. Every age then gets Dxi at the end age times fn_axrw there, and the total is
    ''' divided by d.Dxi at each age. It reads d.Dxi, so that table must already be filled.
    ''' </summary>
    Private Function V_axiw(ErsatzZins() As Single) As Double()

        Dim Dxiw() As Double, axiw() As Double, i As Integer

        ReDim Dxiw(rgEndRentner)
        ReDim axiw(rgEndRentner)


        Dxiw(getEndAktiv()) = 0
        For i = getEndAktiv() - 1 To 12 Step -1
            Dxiw(i) = Dxiw(i + 1) + Fn_Dxiw(i, ErsatzZins(i), 1)
        Next i

        For i = 0 To getEndAktiv()
            Dxiw(i) = Dxiw(i) + (d.Dxi(getEndAktiv()) * fn_axrw(getEndAktiv(), singleArrayToSdoubleArray(ErsatzZins), 1))

        Next i

        For i = 0 To getEndAktiv()
            axiw(i) = Dxiw(i) / d.Dxi(i)
        Next i

        V_axiw = axiw
    End Function

    ''' <summary>
    ''' axStrich brauchen wir bis getEndAktiv
    ''' </summary>
    Private Function V_axiS(Zins() As Single) As Double()

        ' Vector form of fn_axiS with the same two backward phases, returned whole for a.axiS.
        Dim lx() As Double, Dx() As Double, Einmalbetraege() As Double, Nullwerte() As Double, Diskontiert() As Double, aifun5() As Double
        Dim Ergebnis As Double, i As Integer
        Dim qxML() As Single, nenner() As Double

        ReDim Diskontiert(rgEndRentner)
        ReDim Nullwerte(rgEndRentner)
        ReDim aifun5(rgEndRentner)
        ReDim Einmalbetraege(rgEndRentner)
        ReDim nenner(rgEndRentner)
        ReDim qxML(rgEndRentner)

        For i = 0 To rgEndRentner
            Diskontiert(i) = qx.qxg(i)
            Nullwerte(i) = 0
            qxML(i) = 0
        Next i
        lx = V_lx(rgEndRentner, getEndAktiv(), rgEndRentner, Diskontiert, Nullwerte, 100000, qxML)
        Dx = V_Dx(rgEndRentner, getEndAktiv(), rgEndRentner, lx, Zins)


        ' backward   
        ' bis Endalter (Rentenalter) der aktivenzeit sofort die ux, hier: axsg (säule 5)
        Ergebnis = 0
        For i = rgEndRentner To getEndAktiv() Step -1
            aifun5(i) = Dx(i) * qx.qxg(i) * vi(Zins(i)) ^ (1 / 2)
            Ergebnis = Ergebnis + aifun5(i)
            Einmalbetraege(i) = Ergebnis
            nenner(i) = Einmalbetraege(i) / Dx(i)
        Next i

        Ergebnis = 0
        Ergebnis = F_Dxi(getEndAktiv(), Zins) * nenner(getEndAktiv())

        Einmalbetraege(getEndAktiv()) = Ergebnis
        For i = getEndAktiv() - 1 To 12 Step -1
            aifun5(i) = d.Dxi(i) * qx.qxi(i) * vi(Zins(i)) ^ (1 / 2)
            Ergebnis = Ergebnis + aifun5(i)
            Einmalbetraege(i) = Ergebnis
            nenner(i) = Einmalbetraege(i) / d.Dxi(i)
        Next i
        V_axiS = nenner

    End Function

    ''' <summary>
    ''' Hilfsfunktion 17
    ''' </summary>
    Friend Function Dxai_n(X As Double, rechnungszins() As Single, ersatzzins() As Double, f_i_sigma_t As Double) As Double
        ' Blends fn_Dxai at the two whole ages around X for the fractional age X.
        Dxai_n = F_BWx(X, fn_Dxai(CInt(GZ(X)), rechnungszins, ersatzzins, f_i_sigma_t), fn_Dxai(CInt(GZ(X) + 1), rechnungszins, ersatzzins, f_i_sigma_t))
    End Function
    ''' <summary>
    ''' Hilfsfunktion 17
    ''' </summary>

    Private Function fn_Dxai(X As Integer, rechnungszins() As Single, ersatzzins() As Double, f_i_sigma_t As Double) As Double
        ' Invalidity term: 0 from getEndAktiv() on. Before that it is Dxa times qx.IX times
        ' fn_axai_1_2 times vi to the power 1/2 at age X.
        If X >= getEndAktiv() Then
            fn_Dxai = 0
        Else
            fn_Dxai = F_Dxa(X, rechnungszins) * qx.IX(X) * fn_axai_1_2(X, rechnungszins(X), f_i_sigma_t) * vi(rechnungszins(X)) ^ (1 / 2)

        End If
    End Function
    ''' <summary>
    ''' Hilfsfunktion 9
    ''' </summary>
    Friend Function axrw_n(X As Double, ersatzzins() As Double, f_i_sigma_t As Double) As Double
        ' Blends fn_axrw at the two whole ages around X.
        axrw_n = F_BWx(X, fn_axrw(CInt(GZ(X)), ersatzzins, f_i_sigma_t), fn_axrw(CInt(GZ(X) + 1), ersatzzins, f_i_sigma_t))
    End Function
    ''' <summary>
    ''' Hilfsfunktion 11 
    ''' </summary>

    Friend Function fn_Dxaaw(X As Integer, rechnungszins As Single(), ersatzzins As Double, f_i_sigma_t As Double) As Double
        ' Survivor term of the active state: 0 from getEndAktiv() on. The partner part is the
        ' average of ly at qx.yx(X) and the next age in partner mode, and qx.hx(X) otherwise. The
        ' whole term is scaled by f_i_sigma_t.
        If X >= getEndAktiv() Then
            fn_Dxaaw = 0
        Else
            Dim zwischervar As Integer
            zwischervar = qx.yx(X)
            If glob_Indxy Then
                fn_Dxaaw = f_i_sigma_t * F_Dxa(X, rechnungszins) * qx.qxaa(X) * ((ly(zwischervar) + ly(zwischervar + 1)) / 2) * fn_ay1_2w(X, zwischervar, ersatzzins, f_i_sigma_t) * vi(rechnungszins(X)) ^ (1 / 2)
            Else
                fn_Dxaaw = f_i_sigma_t * F_Dxa(X, rechnungszins) * qx.qxaa(X) * qx.hx(X) * fn_ay1_2w(X, zwischervar, ersatzzins, f_i_sigma_t) * vi(rechnungszins(X)) ^ (1 / 2)
            End If
        End If
    End Function

    ''' <summary>
    ''' Starts at getEndAktiv() with d.dxa times a.axiS times the end-age weight. The backward pass
    ''' to age 12 adds d.dxa times qx.IX times the average of a.axiS at i and i + 1, times vi to the
    ''' power 1/2, weighted per age, and divides each sum by d.dxa there.
    ''' </summary>
    Private Function F_axaiS(X As Integer, Zinsr() As Double, Sterb_Anw_ai() As Double, Sterb_Anw_r() As Double) As Double


        Dim aifunk(rgEndRentner) As Double, Einmalbetraege() As Double
        Dim nenner() As Double, i As Integer, Qual As Double

        ReDim Einmalbetraege(rgEndRentner)
        ReDim nenner(rgEndRentner)


        Qual = d.dxa(getEndAktiv()) * a.axiS(getEndAktiv()) * Sterb_Anw_r(getEndAktiv())
        Einmalbetraege(getEndAktiv()) = Qual
        nenner(getEndAktiv()) = Einmalbetraege(getEndAktiv()) / d.dxa(X)
        ' t+.5 in axaiS
        For i = getEndAktiv() - 1 To 12 Step -1
            aifunk(i) = d.dxa(i) * qx.IX(i) * (a.axiS(i) + a.axiS(i + 1)) / 2 * vi(CSng(Zinsr(i))) ^ (1 / 2)

            Qual = Qual + aifunk(i) * Sterb_Anw_ai(i)
            Einmalbetraege(i) = Qual
            nenner(i) = Einmalbetraege(i) / d.dxa(i)
        Next i
        F_axaiS = nenner(X)

    End Function

    ''' <summary>
    ''' Hilfsfunktion 14
    ''' </summary>

    Private Function fn_axyrw(X As Integer, Y As Integer, ersatzzins() As Double, f_i_sigma_t As Double) As Double
        ' Partner retirement annuity: the fn_Dxyrw terms from X to rgEndRentner are divided by the
        ' partner survivors at Y, from qy.qxr with radix 100000, times Dxr at X.
        Dim Dxyrw As Double, lxr() As Double, i As Integer, Ausgl_zahl() As Single, sterbe_Ause() As Double, Nullwerte() As Double

        ReDim sterbe_Ause(rgEndRentner)
        ReDim Nullwerte(rgEndRentner)
        ReDim Ausgl_zahl(rgEndRentner)
        For i = 0 To rgEndRentner
            sterbe_Ause(i) = qy.qxr(i)
            Nullwerte(i) = 0
            Ausgl_zahl(i) = 0
        Next i

        lxr = V_lx(rgEndRentner, 12, rgEndRentner, sterbe_Ause, Nullwerte, 100000, Ausgl_zahl)
        For i = 0 To rgEndRentner - X
            Dxyrw = Dxyrw + (fn_Dxyrw(X + i, Y + i, ersatzzins(X + i), f_i_sigma_t))
        Next i

        ' The Y bound is tested before lxr(Y) is read, so a partner age past rgEndRentner returns
        ' 0 without indexing past the table.
        If Y > rgEndRentner Then
            fn_axyrw = 0
        ElseIf lxr(Y) = 0 Then
            fn_axyrw = 0
        Else
            fn_axyrw = Dxyrw / (lxr(Y) * F_Dxr(X, doubleArrayToSingleArray(ersatzzins)))
        End If
    End Function
    ''' <summary>
    ''' kommutationswert dxi der neuen Markoffkette
    ''' wird nur bis t=endaktiv bvenötigt.
    ''' </summary>

    Private Function F_Dxi(X As Integer, Zins() As Single) As Double
        ' Rebuilds V_Dxi completely and returns the entry at X.
        Dim v() As Double
        v = V_Dxi(Zins)
        F_Dxi = v(X)

    End Function

    ''' <summary>
    ''' hifsfunktion 16
    ''' </summary>
    Private Function fn_axyiw(X As Integer, Y As Integer, ersatzzins() As Double, f_i_sigma_t As Double) As Double
        ' Partner invalidity annuity: fn_Dxyiw terms up to getEndAktiv() - 1, plus the Dxi at the
        ' end age times the partner survivors and fn_axyrw shifted to the end age, divided by
        ' lxr(Y) times Dxi at X.
        Dim Dxyiw As Double, lxr() As Double, i As Integer, Ausg_za() As Single, Sterbs() As Double, Nullwerte() As Double

        ReDim Sterbs(rgEndRentner)
        ReDim Nullwerte(rgEndRentner)
        ReDim Ausg_za(rgEndRentner)
        For i = 0 To rgEndRentner
            ' Where qy.qxi is positive it is used, otherwise qy.qxr, so the partner table
            ' continues past the ages that have invalidity values.
            If qy.qxi(i) > 0 Then
                Sterbs(i) = qy.qxi(i)
            Else
                Sterbs(i) = qy.qxr(i)
            End If
            Nullwerte(i) = 0
            Ausg_za(i) = 0
        Next i


        lxr = V_lx(rgEndRentner, 12, rgEndRentner, Sterbs, Nullwerte, 100000, Ausg_za)
        For i = 0 To getEndAktiv() - X - 1
            Dxyiw = Dxyiw + (fn_Dxyiw(X + i, Y + i, ersatzzins, f_i_sigma_t))
        Next i
        Dxyiw = Dxyiw + (d.Dxi(getEndAktiv()) * lxr(Y + getEndAktiv() - X) * fn_axyrw(getEndAktiv(), Y + getEndAktiv() - X, ersatzzins, f_i_sigma_t))
        If Y > rgEndRentner Then
            fn_axyiw = 0
        ElseIf lxr(Y) = 0 Then
            fn_axyiw = 0
        Else
            fn_axyiw = Dxyiw / (lxr(Y) * F_Dxi(X, doubleArrayToSingleArray(ersatzzins)))
        End If
    End Function

    ''' <summary>
    ''' hilfsfunktion 7
    ''' </summary>
    Private Function F_Dxw(X As Integer, Zins() As Single) As Double

        ' D value at X from qx.qxw alone, built from age 12 with radix 100000.
        Dim lx() As Double, Dx() As Double, Sterbewkeit() As Double, Dy() As Double, Ausgleichszahlungen() As Single
        ReDim Sterbewkeit(rgEndRentner)
        ReDim Dy(rgEndRentner)
        ReDim Ausgleichszahlungen(rgEndRentner)
        Dim i As Integer
        For i = 12 To rgEndRentner
            Sterbewkeit(i) = qx.qxw(i)
            Dy(i) = 0
            Ausgleichszahlungen(i) = 0
        Next i
        lx = V_lx(rgEndRentner, 12, rgEndRentner, Sterbewkeit, Dy, 100000, Ausgleichszahlungen)
        Dx = V_Dx(rgEndRentner, 12, rgEndRentner, lx, Zins)
        F_Dxw = Dx(X)

    End Function
    ''' <summary>
    ''' hilfsfunktion 15
    ''' </summary>


    Private Function fn_Dxyiw(X As Integer, Y As Integer, ersatzzins() As Double, f_i_sigma_t As Double) As Double
        ' One partner invalidity term. A Y past rgEndRentner gives 0. At Y = rgEndRentner, 0
        ' stands in for the next age's survivors, so the average needs no entry past the table.
        Dim lx() As Double, Sterbewkeit() As Double, Dy() As Double, Ausgleichszahlungen() As Single, i As Integer
        ReDim Sterbewkeit(rgEndRentner)
        ReDim Dy(rgEndRentner)
        ReDim Ausgleichszahlungen(rgEndRentner)
        If Y > rgEndRentner Then
            fn_Dxyiw = 0
        Else
            For i = 12 To rgEndRentner
                If qy.qxi(i) > 0 Then
                    Sterbewkeit(i) = qy.qxi(i)
                Else
                    Sterbewkeit(i) = qy.qxr(i)
                End If
                Dy(i) = 0
                Ausgleichszahlungen(i) = 0
            Next i
            lx = V_lx(rgEndRentner, 12, rgEndRentner, Sterbewkeit, Dy, 100000, Ausgleichszahlungen)
            If Y = rgEndRentner Then
                fn_Dxyiw = d.Dxi(X) * qx.qxi(X) * (1 / 2) * (lx(Y) + 0) * fn_ay1_2w(X, Y, ersatzzins(X), f_i_sigma_t) * vi(CSng(ersatzzins(X))) ^ (1 / 2)
            Else
                fn_Dxyiw = d.Dxi(X) * qx.qxi(X) * (1 / 2) * (lx(Y) + lx(Y + 1)) * fn_ay1_2w(X, Y, ersatzzins(X), f_i_sigma_t) * vi(CSng(ersatzzins(X))) ^ (1 / 2)
            End If
        End If


    End Function
    ''' <summary>
    ''' kommutationswert dxg der neuen markoffkette
    ''' </summary>
    Private Function F_Dxg(X As Integer, Zins() As Single) As Double
        ' D value at X from qx.qxg for ages 12 to getEndAktiv(). V_Dxr and V_axr use it at the end
        ' age as their radix source.
        Dim lx() As Double, Dx() As Double, Sterbewkeit() As Double, Dy() As Double, Ausgleichszahlungen() As Single, i As Integer
        ReDim Sterbewkeit(rgEndRentner)
        ReDim Dy(rgEndRentner)
        ReDim Ausgleichszahlungen(rgEndRentner)
        For i = 12 To getEndAktiv()
            Sterbewkeit(i) = qx.qxg(i)
            Dy(i) = 0
            Ausgleichszahlungen(i) = 0
        Next i
        lx = V_lx(rgEndRentner, 12, getEndAktiv(), Sterbewkeit, Dy, 100000, Ausgleichszahlungen)
        Dx = V_Dx(rgEndRentner, 12, getEndAktiv(), lx, Zins)
        F_Dxg = Dx(X)
    End Function
    ''' <summary>
    ''' kommutationswert dyw der neuen markoffkette
    ''' </summary>
    Private Function F_Dyw(X As Integer, Zins() As Single) As Double
        ' D value at X from the partner table qy.qxw, used as the Nx tail in F_ayw and V_ayw.
        Dim lx() As Double, Dx() As Double, Sterbewkeit() As Double, Dy() As Double, Ausgleichszahlungen() As Single, i As Integer
        ReDim Sterbewkeit(rgEndRentner)
        ReDim Dy(rgEndRentner)
        ReDim Ausgleichszahlungen(rgEndRentner)
        For i = 12 To rgEndRentner
            Sterbewkeit(i) = qy.qxw(i)
            Dy(i) = 0
            Ausgleichszahlungen(i) = 0
        Next i
        lx = V_lx(rgEndRentner, 12, rgEndRentner, Sterbewkeit, Dy, 100000, Ausgleichszahlungen)
        Dx = V_Dx(rgEndRentner, 12, rgEndRentner, lx, Zins)
        F_Dyw = Dx(X)

    End Function

    ''' <summary>
    ''' Berechnung der kompletten komm tabelle für die FAV Versicherte (Leben+Invali)
    ''' Nun aber unter berücksichtigung der Besonderen kommutationszahlen 
    ''' Berücksichtigung der Berufsgruppen fähigkeit funk mittels der besond komm zahlen(funk 2)
    ''' </summary>

    Friend Function getKapitalleistung(buf_tw As Double(,), rechnungsZinsSatz() As Single, DD As Double, buf_Altersrente_ab As Single, buf_arbasiswert As Double, isJubi As Boolean, buf_ktab As Double()) As Boolean
        ' Capital commitment: rows 3, 5 and 7 for ages X5 to glob_z, row 2 as their sum, and row 1
        ' by valuation method. The return value is true when any benefit branch ran. It changes
        ' glob_z and, on the old-age path, rgEndRentner.
        Dim X6 As Integer
        Dim lh_b1() As Double, v2 As Single, min_av As Double
        Dim i As Integer
        Dim i3 As Integer, Bezugsbeginn As Boolean
        Dim BewReserve As Double, empf As Integer
        Dim i_anz_renten As Integer
        Dim ers_zs() As Double
        Dim ckx As Double
        Dim eranteil() As Double
        Dim X5 As Integer
        ' A single payment with dynamic rate 0, so fn_ersatzzins returns the calculation rates
        ' unchanged for ers_zs.
        i_anz_renten = 1
        ReDim lh_b1(115)

        X6 = rgEndRentner
        min_av = get_Xo()
        X5 = CInt(GZ(min_av)) - 1
        If buf_Altersrente_ab > 0 Then
            glob_z = CInt(buf_Altersrente_ab)
        Else
            glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
        End If
        ' Anniversary payments, and old-age benefits paid only to actives, use fnn_zaxaA alone.
        ' empf is the amount age: glob_z by default, or each age itself under the Barwert method
        ' for non-degressive anniversaries and for PUC values outside the listed ones.
        If isJubi = True Or (buf_AltersrenteJn And buf_ar_nur_als_aktiver) Then


            Bezugsbeginn = True
            v2 = 0
            ers_zs = fn_ersatzzins(rechnungsZinsSatz, v2)
            get_Komm_BW(rechnungsZinsSatz, ers_zs)
            ckx = fn_f_i_sigma_t(rechnungsZinsSatz(CInt(xm)), v2, i_anz_renten)

            lh_b1 = fn_interpol(0, CSng(buf_arbasiswert), DD)
            prepareDegrMntel(lh_b1)

            empf = glob_z
            For i3 = X5 To glob_z
                If isBarwertVerfahren Then
                    If berechnung = baustein.jubi Then
                        If rgDegressiv = False Then
                            empf = i3
                        End If

                    Else
                        Select Case rgPUCBewertung
                            Case PUC.degressiv, PUC.TORLALIN, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                            Case PUC.keine, PUC.keinAberProgressiv
                            Case Else
                                empf = i3
                        End Select
                    End If


                    If rgDegressiv Then
                        lh_b1 = handleDegrMNtel(0, buf_tws(i3), i3)
                    End If
                End If

                buf_tw(3, i3) = fnn_zaxaA(empf, i3, DD, lh_b1, rechnungsZinsSatz(i3), ers_zs(i3), i_anz_renten, v2, ckx)

            Next i3
        Else
            'Altersrente für Aktive
            If buf_AltersrenteJn And buf_ar_nur_als_aktiver = False Then
                Bezugsbeginn = True
                ' The global end age is shortened to buf_Altersrente_ab, so get_Komm_BW and the
                ' helpers fill and read tables only up to it. Because the Catch below swallows any
                ' exception, control always reaches the reset to 115.
                rgEndRentner = CInt(buf_Altersrente_ab)
                X6 = CInt(buf_Altersrente_ab)
                v2 = 0

                Try
                    ers_zs = fn_ersatzzins(rechnungsZinsSatz, v2)
                    ckx = fn_f_i_sigma_t(rechnungsZinsSatz(CInt(xm)), v2, i_anz_renten)
                    get_Komm_BW(rechnungsZinsSatz, ers_zs)
                    lh_b1 = fn_interpol(0, CSng(buf_arbasiswert), DD)
                    prepareDegrMntel(lh_b1)

                    empf = glob_z
                    For i3 = X5 To glob_z

                        If isBarwertVerfahren Then
                            If berechnung = baustein.jubi Then
                                If rgDegressiv = False Then
                                    empf = i3
                                End If

                            Else
                                ' Here each age uses its own amount unless rgDegressiv is set and
                                ' the PUC value is neither keine nor keinAberProgressiv.
                                If rgDegressiv = False Or rgPUCBewertung = PUC.keine Or rgPUCBewertung = PUC.keinAberProgressiv Then
                                    empf = i3
                                End If
                            End If

                            If rgDegressiv Then
                                lh_b1 = handleDegrMNtel(0, buf_tws(i3), i3)
                            End If

                        End If
                        buf_tw(3, i3) = (fnn_axai(i3, DD, lh_b1, rechnungsZinsSatz, ers_zs, ckx, invalwert, 3) -
                        (fnn_axaiz(i3, DD, lh_b1, rechnungsZinsSatz, ers_zs, ckx, v2, i_anz_renten, invalwert, 3))) +
                        (fnn_zaxaA(empf, i3, DD, lh_b1, rechnungsZinsSatz(i3), ers_zs(i3), i_anz_renten, v2, ckx))

                    Next i3
                Catch ex As Exception
                End Try
            End If

            'Bin Aktiver
            rgEndRentner = 115
            ' On this path the end age is set to 115, whatever it was before entry, and X6 follows
            ' it.
            X6 = 115
        End If
        If buf_InvrenteJn And Not isJubi Then
            Bezugsbeginn = True

            If buf_Invrente_bis > 0 Then
                glob_z = buf_Invrente_bis
            Else
                glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
            End If

            v2 = 0
            ers_zs = fn_ersatzzins(rechnungsZinsSatz, v2)
            get_Komm_BW(rechnungsZinsSatz, ers_zs)
            ckx = fn_f_i_sigma_t(rechnungsZinsSatz(CInt(xm)), v2, i_anz_renten)

            lh_b1 = fn_interpol(2, buf_irbasiswert, DD)
            prepareDegrMntel(lh_b1)

            For i3 = X5 To glob_z    'Ultimo Alters und/oder berufsunfähigkeitsrente
                If rgDegressiv Then
                    lh_b1 = handleDegrMNtel(2, buf_tws(i3), i3)
                End If
                ' Invalidity row 5 comes from F_axaiE with the per-age amounts from
                ' fn_interpol(2), which are rebuilt per age under rgDegressiv.
                buf_tw(5, i3) = (F_axaiE(i3, rechnungsZinsSatz, lh_b1))

            Next i3

        End If


        If buf_hblrentejn And Not (isJubi) Then

            Bezugsbeginn = True
            If buf_Altersrente_ab > 0 Then
                glob_z = CInt(buf_Altersrente_ab)
            Else
                glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
            End If

            v2 = 0
            ers_zs = fn_ersatzzins(rechnungsZinsSatz, v2)
            get_Komm_BW(rechnungsZinsSatz, ers_zs)
            ckx = fn_f_i_sigma_t(rechnungsZinsSatz(CInt(xm)), v2, i_anz_renten)

            lh_b1 = fn_interpol(4, buf_hrbasiswert, DD)
            prepareDegrMntel(lh_b1)

            For i3 = X5 To glob_z 'hinterbliebenen rente
                If rgDegressiv Then
                    lh_b1 = handleDegrMNtel(4, buf_tws(i3), i3)
                End If
                ' Survivor row 7 comes from F_axaaS with the fn_interpol(4) amounts.
                buf_tw(7, i3) = (F_axaaS(i3, rechnungsZinsSatz, lh_b1))
            Next i3

        End If
        ' Row 2 sums rows 3, 5 and 7. An age whose fractional age passes X6 is set to 0: with X6
        ' 115 and DD 0.5, age 115 is cleared.
        For i3 = X5 To X6
            buf_tw(2, i3) = (buf_tw(3, i3) + buf_tw(5, i3) + buf_tw(7, i3))
            If i3 + DD > X6 Then
                buf_tw(2, i3) = 0
            End If
        Next i3

        'Barwert einer Kapitalzahlung
        Select Case getBewertungsverfahren()
            ' Teilwert reserve: 0 for former actives; otherwise row 2 at GZ(min_av) divided by
            ' axza at min_av, with 0 for a zero divisor.
            Case "EStG Teilwertverfahren", "HGB Teilwertverfahren"
                Dim tmpReserve As Double, eranteil_0 As Double
                If buf_sd_dv = "ehem. Aktive(r)" Then
                    BewReserve = 0
                Else
                    eranteil_0 = axza(min_av, rechnungsZinsSatz)
                    If eranteil_0 = 0 Then
                        BewReserve = 0
                    Else
                        tmpReserve = buf_tw(2, CInt(GZ(min_av)))
                        BewReserve = tmpReserve / eranteil_0
                    End If

                End If
            Case Else
                BewReserve = 0
        End Select

        ' Anniversary payments call fn_K_TZ with False as the last argument and other payments
        ' with True.
        If isJubi Then
            eranteil = fn_K_TZ(f_Alter(buf_gebdat, CStr(f_anrbeg()), "G"), DD, buf_ktab, True, False)
        Else
            eranteil = fn_K_TZ(f_Alter(buf_gebdat, CStr(f_anrbeg()), "G"), DD, buf_ktab, True, True)

        End If



        min_av = get_Xo()
        ' Anniversary payments without opt_vtalter cut at buf_Altersrente_ab. All others cut at
        ' glob_z. Both paths compute row 1 by method first.
        If berechnung = baustein.jubi And opt_vtalter = False Then
            For i3 = X5 To glob_z
                Select Case getBewertungsverfahren()
                    Case "HGB Anwartschaftsbarwertverfahren", "HGB Anwartschaftsbarwertverfahren (PUC)"
                        buf_tw(1, i3) = 0
                    Case "HGB Teilwertverfahren", "EStG Teilwertverfahren"
                        buf_tw(1, i3) = ((buf_tw(2, i3) - (BewReserve * axza(i3 + DD, rechnungsZinsSatz))) * eranteil(i3))
                    Case "HGB modifiziertes Teilwertverfahren nach Engbroks"
                        If buf_sd_dv = "ehem. Aktive(r)" Then
                            BewReserve = 0
                        Else
                            Dim bufTempHJ As Decimal
                            bufTempHJ = CDec(buf_tw(2, CInt(GZ(i3))))
                            bufTempHJ -= (buf_tw(2, CInt(GZ(i3))) - buf_tw(2, CInt(GZ(i3) - 1))) * DD
                            bufTempHJ += ((buf_tw(2, CInt(GZ(i3))) - buf_tw(2, CInt(GZ(i3) - 1))) * DD) * (min_av - GZ(min_av))

                            Dim BW_x_i2 As Decimal
                            ' Discount over i3 - min_av years at the rate of age xm. For a rate of
                            ' 0.02 and 3 years it is 1/1.02^3, about 0.942322.
                            BW_x_i2 = CDec((1 / (1 + rechnungsZinsSatz(CInt(xm)))) ^ (i3 - min_av))
                            Dim eranteil_0 As Double
                            eranteil_0 = axza(i3, rechnungsZinsSatz)


                            Dim v4 As Decimal = 0
                            ' Sum of discount factors for the elapsed whole years, from 0 to
                            ' CInt(i3 - min_av) - 1. For 3 years at 0.02 it is about 2.941561.
                            For i = 0 To CInt(i3 - min_av - 1)
                                v4 += 1 / (1 + rechnungsZinsSatz(CInt(xm))) ^ i
                            Next i
                            If eranteil_0 + v4 = 0 Then
                                BewReserve = 0
                            Else
                                BewReserve = ((BW_x_i2 * bufTempHJ) / (v4 + (BW_x_i2 * eranteil_0)))
                            End If
                        End If
                        buf_tw(1, i3) = ((buf_tw(2, i3) - (BewReserve * axza(i3 + DD, rechnungsZinsSatz))) * eranteil(i3))


                End Select

            Next i3


            ' Ages whose fractional age passes buf_Altersrente_ab have rows 1, 2, 3, 5 and 7
            ' cleared. With 65 and DD 0.5, age 65 is cleared and 64 is kept. Earlier ages follow
            ' the buf_sd_zusdat rule of get_BW.
            For i3 = X5 To glob_z
                If i3 + DD <= buf_Altersrente_ab Then
                    If buf_tws(i3) < CDate(buf_sd_zusdat) Then
                        For i = 1 To UBound(buf_tw, 1)
                            buf_tw(i, i3) = 0
                        Next i
                    Else
                        If buf_tw(1, i3) < 0 Then
                            buf_tw(1, i3) = 0
                        End If
                    End If
                Else
                    buf_tw(1, i3) = 0
                    buf_tw(2, i3) = 0
                    buf_tw(3, i3) = 0
                    buf_tw(5, i3) = 0
                    buf_tw(7, i3) = 0
                End If
            Next i3
        Else
            For i3 = X5 To glob_z
                Select Case getBewertungsverfahren()
                    Case "HGB Anwartschaftsbarwertverfahren", "HGB Anwartschaftsbarwertverfahren (PUC)"
                        buf_tw(1, i3) = 0
                    Case "HGB Teilwertverfahren", "EStG Teilwertverfahren"
                        Dim bufTemp1 As Double
                        bufTemp1 = buf_tw(2, i3)
                        buf_tw(1, i3) = ((bufTemp1 - (BewReserve * axza(i3 + DD, rechnungsZinsSatz))) * eranteil(i3))
                    Case "HGB modifiziertes Teilwertverfahren nach Engbroks"

                        If buf_sd_dv = "ehem. Aktive(r)" Then
                            BewReserve = 0
                        Else


                            Dim bufTempHJ As Decimal
                            bufTempHJ = CDec(buf_tw(2, CInt(GZ(i3))))
                            bufTempHJ -= (buf_tw(2, CInt(GZ(i3))) - buf_tw(2, CInt(GZ(i3) - 1))) * DD
                            bufTempHJ += ((buf_tw(2, CInt(GZ(i3))) - buf_tw(2, CInt(GZ(i3) - 1))) * DD) * (min_av - GZ(min_av))


                            Dim BW_x_i2 As Decimal
                            BW_x_i2 = CDec((1 / (1 + rechnungsZinsSatz(CInt(xm)))) ^ (i3 - min_av))
                            Dim eranteil_0 As Double
                            eranteil_0 = axza(i3, rechnungsZinsSatz)

                            Dim v4 As Decimal = 0
                            For i = 0 To CInt(i3 - min_av - 1)
                                v4 += 1 / (1 + rechnungsZinsSatz(CInt(xm))) ^ i
                            Next i
                            If eranteil_0 + v4 = 0 Then
                                BewReserve = 0
                            Else
                                BewReserve = ((BW_x_i2 * bufTempHJ) / (v4 + (BW_x_i2 * eranteil_0)))
                            End If
                        End If
                        buf_tw(1, i3) = ((buf_tw(2, i3) - (BewReserve * axza(i3 + DD, rechnungsZinsSatz))) * eranteil(i3))

                End Select

            Next i3
            ' Same cut and date rule as above, with glob_z as the limit.
            For i3 = X5 To glob_z
                If i3 + DD <= glob_z Then
                    If buf_tws(i3) < CDate(buf_sd_zusdat) Then
                        For i = 1 To UBound(buf_tw, 1)
                            buf_tw(i, i3) = 0
                        Next i
                    Else
                        If buf_tw(1, i3) < 0 Then
                            buf_tw(1, i3) = 0
                        End If
                    End If
                Else
                    buf_tw(1, i3) = 0
                    buf_tw(2, i3) = 0
                    buf_tw(3, i3) = 0
                    buf_tw(5, i3) = 0
                    buf_tw(7, i3) = 0
                End If
            Next i3
        End If

        ' These labels are filled only while they are still 0. get_BW sets its own values after
        ' this function returns.
        If lab_BE_x0 = 0 Then
            lab_BE_x0 = min_av
        End If
        If lab_BE_altxm = 0 Then
            lab_BE_altxm = runden(CSng(xm), 2)
        End If
        Return Bezugsbeginn
    End Function
    ''' <summary>
    ''' Array of 117 entries, indexes 0 to 116, all holding wert.
    ''' </summary>
    Friend Function doubleToArray(wert As Double) As Double()
        Dim erg(116) As Double
        For i = 0 To 116
            erg(i) = wert
        Next i
        doubleToArray = erg
    End Function
    Friend Function singleToArray(wert As Single) As Single()
        Dim erg(116) As Single
        For i = 0 To 116
            erg(i) = wert
        Next i
        singleToArray = erg
    End Function
    ''' <summary>
    ''' Product of vi over the rates at ages 0 to X - 1. X = 0 gives 1.
    ''' </summary>
    Friend Function diskontierung(zins() As Single, X As Integer, u As Integer) As Double
        diskontierung = 1

        For i = 0 To X - 1
            diskontierung = diskontierung * vi(zins(i))
        Next i

    End Function
    ''' <summary>
    ''' Product of 1/(1 + zins(i)) for ages x to o - 1. x = 10, o = 12 at a rate of 0.02 gives
    ''' 1/1.02^2, about 0.961169, and x &gt;= o gives 1.
    ''' </summary>
    Private Function diskontierungWaisen(zins() As Single, x As Integer, o As Integer) As Double
        diskontierungWaisen = 1

        For i = x To o - 1
            diskontierungWaisen = diskontierungWaisen * (1 / (1 + zins(i)))
        Next i
    End Function
    ''' <summary>
    ''' Converts entries 0 to 115, so an input from fn_ersatzzins loses its entry 116, and the input
    ''' needs at least 116 entries.
    ''' </summary>
    Private Function doubleArrayToSingleArray(s() As Double) As Single()
        Dim erg(115) As Single
        For i = 0 To 115
            erg(i) = CSng(s(i))
        Next i
        doubleArrayToSingleArray = erg
    End Function
    ''' <summary>
    ''' Widens entries 0 to 115 to Double into a 116-entry array.
    ''' </summary>
    Private Function singleArrayToSdoubleArray(s() As Single) As Double()
        Dim erg(115) As Double
        For i = 0 To 115
            erg(i) = s(i)
        Next i
        singleArrayToSdoubleArray = erg
    End Function
    ''' <summary>
    ''' Hilfsfunktion 4
    ''' </summary>
    Private Function fnn_axai(X As Integer, DD As Double, Rx() As Double, rechnungszins As Single(), ersatzzins() As Double, f_i_sigma_t As Double, invalwert As String, bufNr As Integer) As Double
        ' Same modes and bufNr cases as fnn_axaiz, summing the amount times Dxai_n at the
        ' fractional ages. The sum is divided by d.dxa blended at X + DD, with 0 for a zero
        ' divisor.
        Dim ergebnis As Double

        If invalwert = "" Then
            ergebnis = 0
            For i = 0 To getEndAktiv() - X - 1
                ergebnis = ergebnis + (Rx(X + i) * Dxai_n(X + i + DD, rechnungszins, ersatzzins, f_i_sigma_t))
            Next i
        ElseIf invalwert = "Stichtag" Then
            ergebnis = 0
            For i = 0 To getEndAktiv() - X - 1
                ergebnis = ergebnis + (Rx(X) * Dxai_n(X + i + DD, rechnungszins, ersatzzins, f_i_sigma_t))
            Next i
        ElseIf invalwert = "DEG" Then
            ergebnis = 0
            If bufNr = 3 Or bufNr = 10 Or bufNr = 11 Then
                For i = 0 To getEndAktiv() - X - 1
                    ergebnis += Rx(glob_z) * Dxai_n(X + i + DD, rechnungszins, ersatzzins, f_i_sigma_t)
                Next i
            ElseIf bufNr = -1 Then
                For i = 0 To getEndAktiv() - X - 1
                    ergebnis = ergebnis + (Rx(X + i) * Dxai_n(X + i + DD, rechnungszins, ersatzzins, f_i_sigma_t))
                Next i
            Else
                For i = 0 To getEndAktiv() - X - 1
                    ergebnis = ergebnis + (Rx(X + i) * Dxai_n(X + i + DD, rechnungszins, ersatzzins, f_i_sigma_t))
                Next i
            End If
        ElseIf invalwert = "CSC" Then
            ergebnis = 0
            If bufNr = 3 Or bufNr = 10 Or bufNr = 11 Then

                For i = 1 To getEndAktiv() - X - 1

                    ergebnis += Rx(glob_z) * Dxai_n(X + i + DD, rechnungszins, ersatzzins, f_i_sigma_t)
                Next i

            Else
                For i = 1 To getEndAktiv() - X - 1
                    ergebnis = ergebnis + (Rx(X + i) * Dxai_n(X + i + DD, rechnungszins, ersatzzins, f_i_sigma_t))
                Next i
            End If

        Else
            ' An unknown mode shows a message box and leaves the sum at 0.
            MsgBox("Unbekannter invalwert", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End If

        Dim v As Double = F_BWx(X + DD, d.dxa(X), d.dxa(X + 1))
        If v = 0 Then
            fnn_axai = 0
        Else
            fnn_axai = ergebnis / v
        End If


    End Function
    ''' <summary>
    ''' kf funktion V19/1 und V20/1
    ''' </summary>
    Friend Function F_Dxa(X As Integer, Zins() As Single, Optional endaktiv As Integer = 0) As Double
        ' D value at X of the active state up to endaktiv, or up to getEndAktiv() when endaktiv is
        ' 0 or less. It uses qx.qxaa and qx.IX from age 12 and fluktuation.s as the last V_lx
        ' argument.
        Dim lx() As Double, Dx() As Double, Sterbewkeit() As Double, Ausgleichszahlungen() As Double, i As Integer, Ayr As Integer

        ReDim Sterbewkeit(rgEndRentner)
        ReDim Ausgleichszahlungen(rgEndRentner)
        If endaktiv > 0 Then
            Ayr = endaktiv
        Else
            Ayr = getEndAktiv()
        End If
        For i = 12 To Ayr
            Sterbewkeit(i) = qx.qxaa(i)
            Ausgleichszahlungen(i) = qx.IX(i)
        Next i
        lx = V_lx(rgEndRentner, 12, Ayr, Sterbewkeit, Ausgleichszahlungen, 100000, fluktuation.s)
        Dx = V_Dx(rgEndRentner, 12, Ayr, lx, Zins)
        F_Dxa = Dx(X)

    End Function
    ''' <summary>
    ''' Vektor V_v diskontsatz
    ''' </summary> 
    Private Function F_v(i() As Single) As Double()
        ' Running product per age. Entry 0 is vi of the age-0 rate, and each later entry
        ' multiplies the previous one by vi of the previous age's rate. The result always has 116
        ' entries.
        Dim erg(115) As Double
        erg(0) = vi(i(0))
        For j = 1 To 115
            erg(j) = erg(j - 1) * vi(i(j - 1))
        Next j
        F_v = erg
    End Function


End Module

' Computes per-age capital-benefit present values and the matching reserves in a two-dimensional
' array buf_tw, which is indexed as buf_tw(column, age). getKapitalleistung writes column 3 for
' the old-age part and columns 5, 7 and 8 for the other benefit kinds, then sums them into column
' 2. From that it derives a level amount K and writes the reserve into column 1. It shares module
' globals such as glob_z, rgEndRentner and the buf_* inputs with the rest of vmb, and it restores
' glob_z and rgEndRentner before returning. handleBeteiligung scales a finished array by a
' participation factor, handleSonderzahlungPA adds a fixed amount to a salary, and the two
' life-expectancy functions compute an expectancy from a survivor column built over qx.qxg.
Option Explicit On

Imports HPR6.PrAllg
Imports HPR6.ToolsBAV
Partial Friend Module vmb


    ''' <summary>
    ''' Holds per-age Double arrays for the a, g, r and i variants, each kept as a working array
    ''' plus an Orig and a Dach array.
    ''' </summary>
    Friend Structure DD
        Friend dxa() As Double
        Friend dxg() As Double
        Friend Dxr() As Double
        Friend Dxi() As Double
        Friend dxaOrig() As Double
        Friend dxaDach() As Double
        Friend dxgOrig() As Double
        Friend dxgDach() As Double
        Friend dxrOrig() As Double
        Friend dxrDach() As Double
        Friend dxiOrig() As Double
        Friend dxiDach() As Double
    End Structure

    <System.Runtime.InteropServices.ComVisible(False)>
    Friend Structure WW
        Friend qxaa() As Double
        Friend IX() As Double
        Friend qxi() As Double
        Friend qxg() As Double
        Friend qxr() As Double
        Friend qxw() As Double
        Friend hx() As Double
        Friend yx() As Int32
        Friend qxaaDach() As Double
        Friend IXDach() As Double
        Friend qxaaOrig() As Double
        Friend IxOrig() As Double
    End Structure

    <System.Runtime.InteropServices.ComVisible(False)>
    Friend Structure aa
        Friend ayw() As Double
        Friend axzi() As Double
        Friend axr() As Double
        Friend ayr() As Double
        Friend axiw() As Double
        Friend axiS() As Double
        Friend aywOrig() As Double
        Friend ayrOrig() As Double
        Friend aywDach() As Double
        Friend ayrDach() As Double
    End Structure


    <System.Runtime.InteropServices.ComVisible(False)>
    Friend Enum PUC
        keine = 0
        m_n_tel = 1
        degressiv = 2
        TORLALIN = 3
        progressiv = 4
        keinAberProgressiv = 5
        degressivAbZusage = 6
        m_n_telAbZusage = 7
        CSCEintritt = 8
        CSCZusage = 9
    End Enum

    ''' <summary>
    ''' Returns True when at least one benefit branch ran, and False when none ran or the outer
    ''' handler caught an error. Fills buf_tw from age xogz up to the current end age. isJubi
    ''' suppresses the disability, survivor and death-grant branches and changes the ktab call.
    ''' </summary>
    Friend Function getKapitalleistung(buf_tw(,) As Double, ByVal rechnungsZins As Single, ByVal DD As Double, ByVal buf_Altersrente_ab As Single, ByVal buf_arbasiswert As Double, isJubi As Boolean, buf_ktab() As Double) As Boolean
        'isJubi = True, wenn KL zur Berechnung des Jubiläumsbarwerts berechnet wird
        Dim t As Int32
        Dim neuberechnung As Boolean = False
        Dim ersatzzins As Double
        Dim f_i_sigma_t As Double
        Dim ab As Int32
        Dim i As Single
        ' Indices 0 to 115 match the age range used by the loops and by handleBeteiligung.
        Dim x_Degr_MNtel(115) As Double
        Dim z77 As Int32
        Dim qu As Int32
        Dim Ok As Double
        Dim K As Double
        Dim dxaOber As Double
        Dim ktab() As Double
        Dim j As Int32

        Dim m  As Int32


        qu = 1
        m = UBound(buf_tw, 2)

        ' z77 is the end age that the Finally block restores into rgEndRentner and m. For DAV 2004
        ' R it is the upper bound of buf_tw's age dimension, and otherwise it is the current
        ' rgEndRentner.
        If rgRichtTafel = "DAV 2004 R" Then
            z77 = UBound(buf_tw, 2)
        Else
            z77 = rgEndRentner
        End If

        Dim glob_z_save As Int32
        ' The branches overwrite glob_z with a payout or end age, so the caller's value is kept
        ' here and written back on error and at the end.
        glob_z_save = glob_z

        ' Payout ages below 12 or above 115 return False with an error status before any global
        ' has been changed. For example, 11.5 is rejected.
        If buf_Altersrente_ab < 12 Or buf_Altersrente_ab > 115 Then

            buf_sd_status = "Fehler"
            buf_sd_fehler = "Alter der Auszahlung falsch: " & buf_Altersrente_ab
            Return False
        End If

        Dim raa As Decimal
        Dim tba As Decimal
        Dim ar As Decimal
        Dim altxo_aa As Double = get_Xo()
        Dim xogz As Int32 = CInt(GZ(altxo_aa)) - 1

        ' After the range check the value is positive, so glob_z is the payout age rounded by
        ' CInt, which uses banker's rounding: 64.5 gives 64 and 65.5 gives 66.
        If buf_Altersrente_ab > 0 Then
            glob_z = CInt(buf_Altersrente_ab)
        Else
            glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
        End If

        Try
            ' These values hold only inside this Try, because the Finally block resets both to z77
            ' whatever happens.
            rgEndRentner = glob_z
            m = glob_z

            ' Jubilee runs and pensions paid only as an active member get only the deferred part,
            ' fnn_zaxaA. The ElseIf branch adds the fnn_axai minus fnn_axaiz terms to that part.
            If isJubi Or (buf_AltersrenteJn And buf_ar_nur_als_aktiver) Then

                neuberechnung = True
                i = 0
                ersatzzins = fn_ersatzzins(rechnungsZins, i)
                Call get_Komm_BW(rechnungsZins, ersatzzins, True)
                f_i_sigma_t = fn_f_i_sigma_t(rechnungsZins, i, qu)
                ' Selector 0 goes with the old-age base value. The later branches use selector 2
                ' for disability, 4 for survivors and 5 for the death grant, each with its own
                ' base value, and each calls prepareDegrMntel on the result.
                x_Degr_MNtel = fn_interpol(0, CSng(buf_arbasiswert), DD)
                Call prepareDegrMntel(x_Degr_MNtel)

                ab = glob_z
                ' For the degressive PUC methods, TORLALIN and both CSC methods, ab stays at the
                ' payout age. Otherwise it follows t.
                For t = xogz To glob_z
                    ' When isBarwertVerfahren is False, ab stays at glob_z and the prepared
                    ' x_Degr_MNtel is reused for every age.
                    If isBarwertVerfahren Then
                        If berechnung = baustein.jubi Then
                            If Not rgDegressiv Then
                                ab = t
                            End If
                        ElseIf (rgPUCBewertung <> vmb.PUC.degressiv And rgPUCBewertung <> vmb.PUC.TORLALIN And rgPUCBewertung <> vmb.PUC.degressivAbZusage And
                        rgPUCBewertung <> vmb.PUC.CSCEintritt And rgPUCBewertung <> vmb.PUC.CSCZusage) Then
                            ab = t
                        End If
                        If rgDegressiv Then
                            ' In degressive mode the table is rebuilt for each age from the date
                            ' in buf_tws(t), so the value passed to fnn_zaxaA depends on t.
                            x_Degr_MNtel = Bilmog.handleDegrMNtel(0, buf_tws(t), t)
                        End If
                    End If

                    buf_tw(3, t) = fnn_zaxaA(ab, t, DD, x_Degr_MNtel, rechnungsZins, ersatzzins, qu, i, f_i_sigma_t)  'Anwartschaft
                Next t

            ElseIf buf_AltersrenteJn And Not buf_ar_nur_als_aktiver Then
                neuberechnung = True
                rgEndRentner = CInt(buf_Altersrente_ab)
                m = CInt(buf_Altersrente_ab)

                i = 0
                ' Exceptions here do not reach the outer handler. neuberechnung stays True and
                ' column 3 keeps whatever ages were written before the failure.
                Try
                    ersatzzins = fn_ersatzzins(rechnungsZins, i)
                    f_i_sigma_t = fn_f_i_sigma_t(rechnungsZins, i, qu)
                    Call get_Komm_BW(rechnungsZins, ersatzzins, True)
                    'den echten Jahresbetrag nehmen
                    x_Degr_MNtel = fn_interpol(0, CSng(buf_arbasiswert), DD)
                    Call prepareDegrMntel(x_Degr_MNtel)
                    ab = glob_z
                    For t = xogz To glob_z
                        If isBarwertVerfahren Then
                            If berechnung = baustein.jubi Then
                                If Not rgDegressiv Then  'TFS#10792
                                    ab = t
                                End If
                            ElseIf rgDegressiv = False Or rgPUCBewertung = PUC.keine Or rgPUCBewertung = PUC.keinAberProgressiv Then
                                ab = t
                            End If
                            If rgDegressiv Then
                                x_Degr_MNtel = Bilmog.handleDegrMNtel(0, buf_tws(t), t)
                            End If
                        End If


                        ' Column 3 becomes fnn_axai minus fnn_axaiz plus the deferred fnn_zaxaA,
                        ' with the same DD, table, rates and invalwert used for each age.
                        buf_tw(3, t) = fnn_axai(t, DD, x_Degr_MNtel, rechnungsZins, ersatzzins, f_i_sigma_t, invalwert, 3) - fnn_axaiz(t, DD, x_Degr_MNtel, rechnungsZins, ersatzzins, f_i_sigma_t, i, qu, invalwert, 3) + fnn_zaxaA(ab, t, DD, x_Degr_MNtel, rechnungsZins, ersatzzins, qu, i, f_i_sigma_t)

                    Next t

                Catch ex As Exception
                    'ungeeigneten dx's sind abzufangen
                End Try

            End If
        Catch ex As Exception
            ' Returns False after restoring glob_z. The Finally block still resets rgEndRentner
            ' and m to z77 before control leaves.
            buf_sd_status = "Fehler"
            buf_sd_fehler = getErrorMsg(Err)
            neuberechnung = False
            glob_z = glob_z_save
            Return neuberechnung
        Finally
            rgEndRentner = z77
            m = z77

        End Try

        ' Ages run up to buf_Invrente_bis when that is positive, and otherwise up to the payout
        ' age. Results go into column 5.
        If buf_InvrenteJn And Not isJubi Then
            neuberechnung = True
            If buf_Invrente_bis > 0 Then
                glob_z = buf_Invrente_bis
            Else
                glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
            End If

            i = 0
            ersatzzins = fn_ersatzzins(rechnungsZins, i)
            Call get_Komm_BW(rechnungsZins, ersatzzins, True)
            f_i_sigma_t = fn_f_i_sigma_t(rechnungsZins, i, qu)
            x_Degr_MNtel = fn_interpol(2, buf_irbasiswert, DD)
            Call prepareDegrMntel(x_Degr_MNtel)
            For t = xogz To glob_z

                If rgDegressiv Then
                    x_Degr_MNtel = Bilmog.handleDegrMNtel(2, buf_tws(t), t)
                End If


                buf_tw(5, t) = F_axaiE(t, rechnungsZins, x_Degr_MNtel)
            Next t
        End If

        ' Results go into column 7, up to the payout age.
        If buf_hblrentejn And Not isJubi Then
            neuberechnung = True
            If buf_Altersrente_ab > 0 Then
                glob_z = CInt(buf_Altersrente_ab)
            Else
                glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
            End If

            i = 0
            ersatzzins = fn_ersatzzins(rechnungsZins, i)
            Call get_Komm_BW(rechnungsZins, ersatzzins, True)
            f_i_sigma_t = fn_f_i_sigma_t(rechnungsZins, i, qu)
            x_Degr_MNtel = fn_interpol(4, buf_hrbasiswert, DD)
            Call prepareDegrMntel(x_Degr_MNtel)
            For t = xogz To glob_z

                If rgDegressiv Then
                    x_Degr_MNtel = Bilmog.handleDegrMNtel(4, buf_tws(t), t)
                End If


                buf_tw(7, t) = F_axaaS(t, rechnungsZins, x_Degr_MNtel)
            Next t
        End If

        If buf_SterbegeldJn And Not isJubi Then
            neuberechnung = True
            If buf_Altersrente_ab > 0 Then
                glob_z = CInt(buf_Altersrente_ab)
            Else
                glob_z = CInt(texttonum(CStr(buf_Altersrente_ab), 1))
            End If

            i = 0
            ersatzzins = fn_ersatzzins(rechnungsZins, i)
            Call get_Komm_BW(rechnungsZins, ersatzzins, True)
            f_i_sigma_t = fn_f_i_sigma_t(rechnungsZins, i, qu)
            x_Degr_MNtel = fn_interpol(5, buf_sgbasiswert, DD)
            Call prepareDegrMntel(x_Degr_MNtel)
            ' A fresh zero-filled survivor array is passed into F_axaiS for each call. Results go
            ' into column 8.
            Dim lx_sg(115) As Double

            For t = xogz To glob_z

                If rgDegressiv Then
                    x_Degr_MNtel = Bilmog.handleDegrMNtel(5, buf_tws(t), t)
                End If


                buf_tw(8, t) = F_axaiS(t, rechnungsZins, x_Degr_MNtel, lx_sg)
            Next t
        End If

        ' m holds z77 again here. Columns 5, 7 and 8 are not written when their branch was
        ' skipped, so they add whatever the array already held. Ages where t + DD exceeds m get 0;
        ' for example, with m = 115 and DD = 0.5, age 115 gives 115.5 > 115, so the sum becomes 0.
        For t = xogz To m
            buf_tw(2, t) = buf_tw(3, t) + buf_tw(5, t) + buf_tw(7, t) + buf_tw(8, t)
            If t + DD > m Then

                buf_tw(2, t) = 0
            End If
        Next t

        ' K is computed only for the two Teilwert methods. Ok is column 2 at the entry age less
        ' buf_VwWert, floored at 0, and it is divided by axza at that age. For example, 10000 less
        ' 2000 divided by 16 gives K = 500. A zero divisor gives K = 0.
        Select Case rechengrundlagen.getBewertungsverfahren()
            Case "EStG Teilwertverfahren", "HGB Teilwertverfahren"
                If buf_sd_dv = "ehem. Aktive(r)" Then ' TFS#10792, TFS#12499
                    K = 0
                Else
                    If buf_VwWert > 0 Then
                        Ok = buf_tw(2, CInt(GZ(altxo_aa)))
                        Ok -= buf_VwWert
                        If Ok < 0 Then
                            Ok = 0
                        End If
                    End If
                    dxaOber = axza(altxo_aa, rechnungsZins, 0)

                    If dxaOber = 0 Then
                        K = 0
                    Else
                        If buf_VwWert <= 0 Then
                            Ok = buf_tw(2, CInt(GZ(altxo_aa)))
                        End If
                        K = (Ok) / dxaOber
                    End If
                End If
            Case Else
                K = 0
        End Select

        ' Both calls take the age at the commitment start from buf_gebdat. The last flag is False
        ' for jubilee runs and True otherwise.
        If isJubi Then  'korrektur vom 15.03.10
            ktab = fn_K_TZ(f_Alter(buf_gebdat, CStr(BeamtenVektor.f_anrbeg()), "G"), DD, buf_ktab, True, False)
        Else
            ktab = fn_K_TZ(f_Alter(buf_gebdat, CStr(BeamtenVektor.f_anrbeg()), "G"), DD, buf_ktab, True, True)
        End If

        ' Reloaded so that the Engbroks interpolation and the labels use the current entry age.
        altxo_aa = get_Xo()

        ' The anniversary branch cuts off at buf_Altersrente_ab instead of glob_z. Both Engbroks
        ' interpolations use the fraction of the entry age.
        If berechnung = baustein.jubi And Not opt_vtalter Then

            ' Fills reserve column 1 for every age according to the valuation method. The later
            ' loop then floors or clears the entries against the commitment date and the cut-off
            ' age.
            For t = xogz To glob_z

                Select Case rechengrundlagen.getBewertungsverfahren()
                    Case "HGB Anwartschaftsbarwertverfahren", "HGB Anwartschaftsbarwertverfahren (PUC)",
                        "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                        ' The Anwartschaftsbarwert methods keep no reserve in column 1.
                        buf_tw(1, t) = 0

                    Case "HGB Teilwertverfahren", "EStG Teilwertverfahren"
                        ' Reserve = (column 2 − K × axza(t + DD)) × ktab(t). For example, (12000 −
                        ' 500 × 14) × 1 gives 5000.
                        buf_tw(1, t) = (buf_tw(2, t) - K * axza(t + DD, rechnungsZins, 0)) * ktab(t)

                    Case "HGB modifiziertes Teilwertverfahren nach Engbroks"


                        If buf_sd_dv = "ehem. Aktive(r)" Then ' TFS#10792, TFS#12499 
                            K = 0
                        Else
                            ' tba interpolates column 2 between ages GZ(t)−1 and GZ(t). With B =
                            ' 1000, A = 900, DD = 0.5 and altxo_aa − GZ(altxo_aa) = 0.25, tba =
                            ' 1000 − 50 + 12.5 = 962.5.
                            tba = CDec(buf_tw(2, CInt(GZ(t))))
                            tba = CDec(tba - (buf_tw(2, CInt(GZ(t))) - buf_tw(2, CInt(GZ(t) - 1))) * DD)
                            tba = CDec(tba + (buf_tw(2, CInt(GZ(t))) - buf_tw(2, CInt(GZ(t) - 1))) * DD * (altxo_aa - GZ(altxo_aa)))

                            ' raa discounts over t − altxo_aa years. At a rate of 0.03 and 2
                            ' years, it is 1/1.0609 ≈ 0.9426.
                            raa = CDec((1 / (1 + rechnungsZins)) ^ (t - altxo_aa))

                            dxaOber = axza(t, rechnungsZins, 0)
                            ar = 0D
                            ' ar is an annuity-due factor over t − altxo_aa years, rounded by
                            ' CInt. For 2 years at 3% it is 1 + 1/1.03 ≈ 1.9709. When t is not
                            ' above the entry age, the loop does not run and ar stays 0.
                            For j = 0 To CInt(t - altxo_aa - 1)
                                ar = CDec(ar + 1 / ((1 + rechnungsZins) ^ j))
                            Next

                            If dxaOber + ar = 0 Then
                                K = 0
                            Else
                                ' K spreads the discounted interpolated value over ar plus the
                                ' discounted axza. The guard above returns K = 0 when that sum is
                                ' zero.
                                K = (raa * tba) / (ar + raa * dxaOber)
                            End If
                        End If

                        buf_tw(1, t) = (buf_tw(2, t) - K * axza(t + DD, rechnungsZins, 0)) * ktab(t)
                End Select
            Next

            ' Ages whose t + DD stays within the payout age keep their values, with a negative
            ' reserve floored at 0. Ages before buf_sd_zusdat have every column from 1 to the
            ' first dimension's upper bound cleared. Later ages clear columns 1, 2, 3, 5 and 7,
            ' but not column 8.
            For t = xogz To glob_z

                If t + DD <= buf_Altersrente_ab Then

                    If buf_tws(t) >= CDate(buf_sd_zusdat) Then

                        If buf_tw(1, t) < 0 Then
                            buf_tw(1, t) = 0

                        End If
                    Else  'vor Zusage alles auf 0 setzen
                        For j = 1 To UBound(buf_tw)
                            buf_tw(j, t) = 0
                        Next
                    End If

                Else
                    buf_tw(1, t) = 0
                    buf_tw(2, t) = 0
                    buf_tw(3, t) = 0
                    buf_tw(5, t) = 0
                    buf_tw(7, t) = 0
                End If

            Next t

        Else

            For t = xogz To glob_z

                Select Case rechengrundlagen.getBewertungsverfahren()
                    Case "HGB Anwartschaftsbarwertverfahren", "HGB Anwartschaftsbarwertverfahren (PUC)",
                        "IFRS (IAS 19) Anwartschaftsbarwertverfahren"

                        buf_tw(1, t) = 0

                    Case "HGB Teilwertverfahren", "EStG Teilwertverfahren"
                        buf_tw(1, t) = (buf_tw(2, t) - K * axza(t + DD, rechnungsZins, 0)) * ktab(t)

                    Case "HGB modifiziertes Teilwertverfahren nach Engbroks"

                        If buf_sd_dv = "ehem. Aktive(r)" Then ' TFS#10792, TFS#12499 
                            K = 0
                        Else

                            ' Same interpolation as in the jubilee branch. For example, B = 1000,
                            ' A = 900, DD = 0.5 and fraction 0.25 give 962.5.
                            tba = CDec(buf_tw(2, CInt(GZ(t))))
                            tba = CDec(tba - (buf_tw(2, CInt(GZ(t))) - buf_tw(2, CInt(GZ(t) - 1))) * DD)
                            tba = CDec(tba + (buf_tw(2, CInt(GZ(t))) - buf_tw(2, CInt(GZ(t) - 1))) * DD * (altxo_aa - GZ(altxo_aa)))

                            raa = CDec((1 / (1 + rechnungsZins)) ^ (t - altxo_aa))

                            dxaOber = axza(t, rechnungsZins, 0)
                            ar = 0D
                            ' CInt rounds t − altxo_aa − 1. For example, a difference of 2.5 gives
                            ' 1.5, which rounds to 2, so the loop runs three times.
                            For j = 0 To CInt(t - altxo_aa - 1)
                                ar = CDec(ar + 1 / ((1 + rechnungsZins) ^ j))
                            Next

                            If dxaOber + ar = 0 Then
                                K = 0
                            Else
                                K = (raa * tba) / (ar + raa * dxaOber)
                            End If
                        End If

                        buf_tw(1, t) = (buf_tw(2, t) - K * axza(t + DD, rechnungsZins, 0)) * ktab(t)
                End Select
            Next
            ' Same clean-up as in the jubilee branch, but the cut-off uses glob_z instead of
            ' buf_Altersrente_ab.
            For t = xogz To glob_z

                If t + DD <= glob_z Then

                    If buf_tws(t) >= CDate(buf_sd_zusdat) Then

                        If buf_tw(1, t) < 0 Then
                            buf_tw(1, t) = 0

                        End If
                    Else  'vor Zusage alles auf 0 setzen
                        For j = 1 To UBound(buf_tw)
                            buf_tw(j, t) = 0
                        Next
                    End If
                Else
                    buf_tw(1, t) = 0
                    buf_tw(2, t) = 0
                    buf_tw(3, t) = 0
                    buf_tw(5, t) = 0
                    buf_tw(7, t) = 0
                End If

            Next t


        End If

        ' Restored on the normal path. The outer Catch restores glob_z itself before returning.
        glob_z = glob_z_save

        ' lab_BE_x0 and lab_BE_altxm are filled only while they are still 0, so the first call's
        ' values stay. lab_BE_kopraemie is overwritten on each call with K rounded by CInt.
        If Not isJubi Then  'Labels hier bedienen
            If lab_BE_x0 = 0 Then
                lab_BE_x0 = altxo_aa
            End If

            If lab_BE_altxm = 0 Then
                lab_BE_altxm = General.runden(CSng(xm), 2)
            End If
            lab_BE_kopraemie = CInt(K)
        End If


        Return neuberechnung 'Gibt an, ob die KL neu berechnet wurde, ansonsten ValidM-Aufruf; true: gültig
    End Function

    ''' <summary>
    ''' Takes the index j from qx.yx(X). With glob_Indxy it uses the mean of ly(j) and ly(j+1);
    ''' otherwise it uses qx.hx(X). That value is multiplied by fn_ay1_2w and by the square root of
    ''' vi(ersatzzins).
    ''' </summary>
    Friend Function fn_Dxrw_FLuk(ByVal X As Int32, ersatzzins As Double, f_i_sigma_t As Double) As Double
        Dim j As Int32
        j = qx.yx(X)

        If glob_Indxy Then
            fn_Dxrw_FLuk = (ly(j) + ly(j + 1)) / 2 * fn_ay1_2w(X, j, ersatzzins, f_i_sigma_t) * vi(CSng(ersatzzins)) ^ 0.5
        Else
            fn_Dxrw_FLuk = qx.hx(X) * fn_ay1_2w(X, j, ersatzzins, f_i_sigma_t) * vi(CSng(ersatzzins)) ^ 0.5
        End If
    End Function
    ''' <summary>
    ''' Scales only when the factor lies strictly between 0 and 1. Columns 1 and 2 are always
    ''' scaled, and columns 3 to 8 are scaled only when their benefit flag is set, for every age
    ''' from xogz to 115. For example, factor 0.4 turns 10000 into 4000. The array is changed in
    ''' place and then returned.
    ''' </summary>
    Friend Function handleBeteiligung(xogz As Int32, buf_tw(,) As Double) As Double(,)

        If (buf_Beteiligungsfaktor > 0) Then


            If buf_Beteiligungsfaktor > 0 And buf_Beteiligungsfaktor < 1 Then

                For t As Int32 = xogz To 115
                    For qu As Int32 = 1 To 2
                        buf_tw(qu, t) = buf_tw(qu, t) * buf_Beteiligungsfaktor

                    Next

                Next t

                If buf_AltersrenteJn Then
                    For t As Int32 = xogz To 115
                        buf_tw(3, t) = buf_tw(3, t) * buf_Beteiligungsfaktor
                    Next
                End If

                If buf_arhrentejn Then
                    For t As Int32 = xogz To 115
                        buf_tw(4, t) = buf_tw(4, t) * buf_Beteiligungsfaktor
                    Next
                End If

                If buf_InvrenteJn Then
                    For t As Int32 = xogz To 115
                        buf_tw(5, t) = buf_tw(5, t) * buf_Beteiligungsfaktor
                    Next
                End If
                If buf_irhrentejn Then
                    For t As Int32 = xogz To 115
                        buf_tw(6, t) = buf_tw(6, t) * buf_Beteiligungsfaktor
                    Next
                End If
                If buf_hblrentejn Then
                    For t As Int32 = xogz To 115
                        buf_tw(7, t) = buf_tw(7, t) * buf_Beteiligungsfaktor
                    Next
                End If

                ' Column 8 is scaled if any of the three death-grant flags is set.
                If buf_SterbegeldJn Or buf_ArSterbegeldJn Or buf_IrSterbegeldJn Then
                    For t As Int32 = xogz To 115
                        buf_tw(8, t) = buf_tw(8, t) * buf_Beteiligungsfaktor
                    Next
                End If

            End If

        End If

        Return buf_tw
    End Function
    ''' <summary>
    ''' For Beamten pensions in the state named bundesLand(3), a positive salary of an active or
    ''' former active member gets 470 added in the two years tested and 320 otherwise; for example,
    ''' 30000 becomes 30320. Every other case returns the salary unchanged.
    ''' </summary>
    Friend Function handleSonderzahlungPA(jahresGehalt As Double) As Double

        If isBeamtenVersorgung Then
            If clsbundesland.name() = bundesLand(3) Then
                If (buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)") AndAlso (jahresGehalt > 0) Then
                    If (rgBerechnungsStichTag.Year = 2008 Or rgBerechnungsStichTag.Year = 2009) Then
                        jahresGehalt += 470
                    Else
                        jahresGehalt += 320
                    End If
                End If

            End If
        End If
        Return jahresGehalt
    End Function
    Friend Function mittlLebensErwartungNachBerechnung(x As Int32) As Double
        Dim dxgz(115) As Double
        Dim dummy As Double = 0
        ' Builds a survivor column from qx.qxg with a radix of 100000, from age 20 to 115.
        Dim lxg() As Double = V_lx(115, 20, 115, qx.qxg, dxgz, CDbl(100000), Nothing)

        ' The sum stops at age 100, so survivors beyond that age do not count. For x of 100 or
        ' more the loop does not run and the result becomes 0.5.
        For ii As Int32 = x + 1 To 100
            dummy = dummy + lxg(ii)
        Next

        ' From age 20 the sum is divided by lxg(x), and below age 20 by the radix. A zero lxg(x)
        ' returns 0.5 instead of dividing. For example, lxg(99) = 200 and lxg(100) = 100 give 0.5
        ' + 0.5 = 1.0.
        If x >= 20 Then

            If lxg(x) = 0.0 Then
                Return 0.5
            Else
                dummy = dummy / lxg(x)
            End If
        Else
            dummy = dummy / 100000
        End If

        dummy = dummy + 0.5
        If dummy < 0.5 Then
            dummy = 0.5
        End If


        Return dummy
    End Function
    ''' <summary>
    ''' Sets the birth date, the sex (CInt throws on a non-numeric string) and turns off
    ''' fluctuation. It then initialises vmb and loads the tables for the Richttafel taken from
    ''' rechengrundlagen, falling back to the default, before the expectation is computed.
    ''' </summary>
    Friend Function mittlLebensErwartungOhneBerechnung(ByVal x As Int32, ByVal geschl As String, gebdat As Date) As Double
        useFluktuation = False
        buf_gebdat = gebdat
        buf_geschlecht = CInt(geschl)

        Call initVMBWhileStarting(115, CStr(False))

        vmb.rgRichtTafel = rechengrundlagen.getRGa("Richttafel", PrConst.defaultRichttafel)
        fn_lade_sterbetafeln(DATA_MDB_RT, rgRichtTafel, False, 0.0)
        Return mittlLebensErwartungNachBerechnung(x)


    End Function

End Module

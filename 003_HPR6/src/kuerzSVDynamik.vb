''' <summary>
''' Estimates a monthly statutory pension from salary, birth date and retirement ages, and
''' separately derives a pension offset ratio from social insurance table values.
''' getMonatsrenteGRVDynamik and getMon both get earnings points from getEP, which adds the points
''' for years before and after a split age, and multiply them by the pension value from
''' systemTabellen and the access factor from getZugangsfaktor. getX0 and getBt supply the start age
''' and the high-earner factor. getMonatsrenteGRVDynamik also writes its intermediate values into
''' vmb labels. fn_KurzSVR_alt reads SV_BMG and SV_Kurz, which only get_SVDaten fills, so
''' get_SVDaten must run first.
''' </summary>
Module kuerzSVDynamik

    ''' <summary>
    ''' Filled with SV_Kurz by get_SVDaten from index 1 and 0 of the systemTabellen.getSV array;
    ''' fn_KurzSVR_alt divides the salary by it.
    ''' </summary>
    Private SV_BMG As Single    ' Der Wert des gewünschten Jahres spiegelt sich später in der UBG wider
    Private SV_Kurz As Single

    ' neu Dynamik 
    Friend Function getMonatsrenteGRVDynamik(gebDatum As Date, anzahlSVJahre As Integer, jahresGehalt As Double, _
                                             prognoseAlter As Double, rentenEintrittIst As Integer, isIR As Boolean, Cache As cache) As Double
        ' The split age zbzDyn separates years counted with the start-age formula from later years
        ' counted at the capped salary; BBG, GD, Bt, pension value, EP and access factor are
        ' copied to vmb labels as they are computed.
        Dim t_minimum As Double
        Dim rentenwert As Single
        Dim EP As Single
        Dim ggd As Double
        Dim bt As Double
        Dim gd As Double
        Dim bbg As Double
        Dim zbzDyn As Double
        Dim x0 As Double
        Dim zf As Single
        Dim x = prognoseAlter
        ' DateDiff with "yyyy" counts calendar-year boundaries, not completed years: born
        ' 15.11.1970 with a calculation date of 01.01.2020 gives 50, not 49.
        zbzDyn = DateDiff("yyyy", gebDatum, rgBerechnungsStichTag)
        ' t_minimum goes into getBt's Integer parameter, so it is converted implicitly there.
        t_minimum = minimum2(zbzDyn, x)
        bbg = systemTabellen.getBBG(rgBerechnungsStichTag.Year, clsbundesland.name)
        vmb.labGRVBBG = bbg
        gd = systemTabellen.getGD(rgBerechnungsStichTag.Year, clsbundesland.name)
        vmb.labGRVGD = gd
        ggd = jahresGehalt
        ' Returns 0 before getX0 divides the salary by GD.
        If gd = 0 Then
            Return 0
        End If
        ' A salary of 1.2 times GD falls in the 1.1 to 1.3 band and gives start age 21.
        x0 = getX0(ggd / gd)

        bt = getBt(ggd, bbg, t_minimum, x0)
        vmb.labGRVBt = bt
        rentenwert = systemTabellen.getRentenwert(rgBerechnungsStichTag, clsbundesland.name)
        vmb.labGRVRentenwert = rentenwert
        EP = getEP(x, x0, jahresGehalt, gd, bbg, bt, zbzDyn)
        vmb.labEPx = EP
        ' The target age comes from RentenEintritt.getRenteAbmitAnhebung; getZugangsfaktor
        ' compares it with rentenEintrittIst.
        zf = getZugangsfaktor(gebDatum, rentenEintrittIst, RentenEintritt.getRenteAbmitAnhebung("G", "", gebDatum, vmb.buf_sd_dv, vmb.buf_zulage, rentenEintrittIst, vmb.buf_laufbahn, vmb.buf_ktab, vmb.buf_kuerzErrechnen, Cache, True), isIR)
        vmb.labZFx = zf

        ' EP 36.21, pension value 35 and factor 0.856 give 1084.85 before rounding to 0 decimals.
        Return runden(EP * rentenwert * zf, 0)
    End Function

    'vorher: renjaeh
    Friend Function getMon(Stichtag As Date, _
                           BBG As Single, _
                           GH As Single, _
                           GD As Single, _
                           x0 As Integer, _
                           x As Integer, _
                           t2003 As Integer, _
                           rentenEinAlterIST As Integer, _
                           rentenEinAlterSOLL As Integer, _
                           gebdat As Date, _
                           isIR As Boolean) As Single

        ' Same chain as getMonatsrenteGRVDynamik, with caller-supplied BBG, GH and GD. The target
        ' age goes into getBt as t and the actual age goes into getEP as x. The product is not
        ' rounded and no vmb labels are written.
        Dim zbzDyn As Single
        Dim bt As Single

        ' The split age uses vmb.buf_gebdat, not the gebdat parameter.
        zbzDyn = DateDiff("yyyy", vmb.buf_gebdat, Stichtag)
        bt = getBt(GH, BBG, rentenEinAlterSOLL, x0)

        ' The pension value is still looked up for rgBerechnungsStichTag, not Stichtag.
        Return getEP(rentenEinAlterIST, x0, GH, GD, BBG, bt, zbzDyn) * systemTabellen.getRentenwert(rgBerechnungsStichTag, clsbundesland.name) _
            * getZugangsfaktor(gebdat, rentenEinAlterIST, rentenEinAlterSOLL, isIR)
    End Function

    ''' <summary>
    ''' The first matching band wins and upper bounds are inclusive: 0.4 gives 18, 0.41 gives 19,
    ''' and anything above 1.7 gives 24.
    ''' </summary>
    Private Function getX0(ggd As Double) As Integer
        Select Case ggd
            Case Is <= 0.4
                Return 18
            Case Is <= 0.7
                Return 19
            Case Is <= 1.1
                Return 20
            Case Is <= 1.3
                Return 21
            Case Is <= 1.5
                Return 22
            Case Is <= 1.7
                Return 23
            Case Else
                Return 24
        End Select

    End Function

    Private Function getBt(gehalt As Double, BBG As Double, t As Integer, x0 As Integer) As Double
        ' A factor above 1 only arises for salaries above 90% of BBG and when t exceeds x0, which
        ' also keeps the divisor t - x0 positive.
        If gehalt > 0.9 * BBG And t > x0 Then
            ' Depends on the shared vmb.buf_gebdat, not on a parameter.
            Dim t2003 = CInt(F_AlterVT(vmb.buf_gebdat, New DateTime(2003, 1, 1)))

            ' BBG 100000, salary 120000 (capped to 100000), t 40, x0 24, t2003 30: 1 + 10000/90000
            ' * (10/16) gives about 1.069. Only years after max(x0, t2003) raise the factor.
            Return 1 + (minimum2(gehalt, BBG) - 0.9 * BBG) / (0.9 * BBG) _
                * (maximum(t - maximum(x0, t2003), 0) / (t - x0))

        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Adds the points from getEP_Vt0x and getEP_Zt0x, then extends them to age 60 when x is below
    ''' 60.
    ''' </summary>
    Private Function getEP(x As Double, x0 As Double, G_ehalt As Double, GD As Double, BBG As Double, Bt As Double, t0 As Integer) As Double
        Dim EP As Double
        Dim EP_Vt0x As Double
        Dim EP_Zt0x As Double
        EP_Vt0x = getEP_Vt0x(x, t0, x0, G_ehalt, GD, BBG, Bt)
        EP_Zt0x = getEP_Zt0x(x, t0, G_ehalt, GD, BBG)

        ' x 50, x0 20, t0 40, G = GD = 45000, BBG 90000, Bt 1: 17.158 + 10 = 27.158, times 1 +
        ' 10/30, gives 36.21.
        EP = runden(((EP_Vt0x + EP_Zt0x) * (1 + maximum(60 - x, 0) / (x - x0))), 2)

        Return EP
    End Function

    Private Function getEP_Vt0x(x As Double, t0 As Double, x0 As Double, G As Double, GD As Double, BBG As Double, Bt As Double) As Double
        Dim Minima As Double = minimum2(t0, x)


        ' Counts years from x0 to min(t0, x), none if that is below x0. Each year is weighted
        ' 0.0831 plus 0.7748 times the salary (capped at 90% of BBG) over GD, times Bt.
        Return maximum(Minima - x0, 0) * _
            (0.0831 + 0.7748 * minimum2(0.9 * BBG, G) / GD * Bt)
    End Function

    Private Function getEP_Zt0x(x As Double, t0 As Double, G As Double, GD As Double, BBG As Double) As Double

        ' Each year from t0 up to x earns the salary, capped at BBG, divided by GD.
        Return maximum(x - t0, 0) * minimum2(G, BBG) / GD

    End Function

    ''' <summary>
    ''' Returns 1 minus 3.6% per year that rentenEintrittIst lies below the target age, or 1 plus 6%
    ''' per year above it. Only the reduction is capped.
    ''' </summary>
    Private Function getZugangsfaktor(gebDat As Date, rentenEintrittIst As Integer, rentenEintrittSoll As Integer, isIR As Boolean) As Double
        Dim zugSum As Single


        If rentenEintrittSoll > rentenEintrittIst Then    ' Späterer Rentenbeginn als erreicher Wert
            zugSum = (rentenEintrittSoll - rentenEintrittIst) * 3.6

            ' With isIR the reduction stops at 10.8%. Otherwise the cap depends on the target age;
            ' targets other than 65, 66 or 67 get no cap.
            If isIR Then
                If zugSum > 10.8 Then
                    zugSum = 10.8
                End If
            Else
                Select Case rentenEintrittSoll
                    Case 65
                        ' The date literals are parsed from day.month.year strings with the
                        ' current culture, and the two-digit years are read by its century window.
                        If gebDat < CType("30.05.46", Date) Then
                            If zugSum > 18 Then
                                zugSum = 18
                            End If
                        ElseIf gebDat < CType("30.05.47", Date) Then
                            If zugSum > 14.4 Then
                                zugSum = 14.4
                            End If
                        ElseIf gebDat < CType("30.05.48", Date) Then
                            If zugSum > 10.8 Then
                                zugSum = 10.8
                            End If
                        Else
                            If zugSum > 7.2 Then
                                zugSum = 7.2
                            End If
                        End If

                    Case 66
                        If zugSum > 10.8 Then
                            zugSum = 10.8
                        End If

                    Case 67
                        If zugSum > 14.4 Then
                            zugSum = 14.4
                        End If

                End Select

            End If

            ' Target 67 with actual age 63: 4 * 3.6 = 14.4, which hits the cap, giving 0.856.
            Return runden(1 - zugSum / 100, 3)

        ElseIf rentenEintrittSoll < rentenEintrittIst Then    ' früherer Rentenbeginn als erreichter Wert
            ' Actual age 68 with target 67 gives 1.06, with no upper limit.
            zugSum = (rentenEintrittIst - rentenEintrittSoll) * 6

            Return runden(1 + zugSum / 100, 3)

        Else                                                  ' Rentenbeginn ist gleich rentenEintrittIst
            Return 1
        End If

    End Function


    Private Function get_SVDaten(NormDatum As Date) As Boolean

        'Abfrage, ob SV-Daten in Ordnung sind.
        Try

            ' The array from getSV replaces this one; index 0 goes to SV_Kurz and index 1 to
            ' SV_BMG.
            Dim ReturnArray(1) As Single
            ReturnArray = systemTabellen.getSV(NormDatum, False)

            SV_BMG = ReturnArray(1)
            SV_Kurz = ReturnArray(0)

        Catch e As Exception
            ' On any exception the module fields keep their previous values and the caller gets
            ' False.
            MsgBox("Fehler in Zeile 2272: " & e.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Return False
        End Try

        Return True

    End Function
    Private Function fn_KurzSVR_alt(GH As Double, DD As Double) As Double
        Dim Prozent, KurzrenteJeMonat, Kuerzung, Auszahlung As Double

        fn_KurzSVR_alt = 0
        ' Salary as a share of SV_BMG picks a base rate from the cascade below.
        Prozent = GH / SV_BMG


        ' Each later If overrides the earlier ones, so the smallest threshold at or above Prozent
        ' decides. The rate rises 0.0075 per 0.01 step, from 0.805 above 0.99 to 1.09 at 0.62 or
        ' below; 0.855 yields 0.91.
        If Prozent > 0.99 Then
            fn_KurzSVR_alt = 0.805
        End If
        If Prozent <= 0.99 Then
            fn_KurzSVR_alt = 0.8125
        End If
        If Prozent <= 0.98 Then
            fn_KurzSVR_alt = 0.82
        End If
        If Prozent <= 0.97 Then
            fn_KurzSVR_alt = 0.8275
        End If
        If Prozent <= 0.96 Then
            fn_KurzSVR_alt = 0.835
        End If
        If Prozent <= 0.95 Then
            fn_KurzSVR_alt = 0.8425
        End If
        If Prozent <= 0.94 Then
            fn_KurzSVR_alt = 0.85
        End If
        If Prozent <= 0.93 Then
            fn_KurzSVR_alt = 0.8575
        End If
        If Prozent <= 0.92 Then
            fn_KurzSVR_alt = 0.865
        End If
        If Prozent <= 0.91 Then
            fn_KurzSVR_alt = 0.8725
        End If
        If Prozent <= 0.9 Then
            fn_KurzSVR_alt = 0.88
        End If
        If Prozent <= 0.89 Then
            fn_KurzSVR_alt = 0.8875
        End If
        If Prozent <= 0.88 Then
            fn_KurzSVR_alt = 0.895
        End If
        If Prozent <= 0.87 Then
            fn_KurzSVR_alt = 0.9025
        End If
        If Prozent <= 0.86 Then
            fn_KurzSVR_alt = 0.91
        End If
        If Prozent <= 0.85 Then
            fn_KurzSVR_alt = 0.9175
        End If
        If Prozent <= 0.84 Then
            fn_KurzSVR_alt = 0.925
        End If
        If Prozent <= 0.83 Then
            fn_KurzSVR_alt = 0.9325
        End If
        If Prozent <= 0.82 Then
            fn_KurzSVR_alt = 0.94
        End If
        If Prozent <= 0.81 Then
            fn_KurzSVR_alt = 0.9475
        End If
        If Prozent <= 0.8 Then
            fn_KurzSVR_alt = 0.955
        End If
        If Prozent <= 0.79 Then
            fn_KurzSVR_alt = 0.9625
        End If
        If Prozent <= 0.78 Then
            fn_KurzSVR_alt = 0.97
        End If
        If Prozent <= 0.77 Then
            fn_KurzSVR_alt = 0.9775
        End If
        If Prozent <= 0.76 Then
            fn_KurzSVR_alt = 0.985
        End If
        If Prozent <= 0.75 Then
            fn_KurzSVR_alt = 0.9925
        End If
        If Prozent <= 0.74 Then
            fn_KurzSVR_alt = 1
        End If
        If Prozent <= 0.73 Then
            fn_KurzSVR_alt = 1.0075
        End If
        If Prozent <= 0.72 Then
            fn_KurzSVR_alt = 1.015
        End If
        If Prozent <= 0.71 Then
            fn_KurzSVR_alt = 1.0225
        End If
        If Prozent <= 0.7 Then
            fn_KurzSVR_alt = 1.03
        End If
        If Prozent <= 0.69 Then
            fn_KurzSVR_alt = 1.0375
        End If
        If Prozent <= 0.68 Then
            fn_KurzSVR_alt = 1.045
        End If
        If Prozent <= 0.67 Then
            fn_KurzSVR_alt = 1.0525
        End If
        If Prozent <= 0.66 Then
            fn_KurzSVR_alt = 1.06
        End If
        If Prozent <= 0.65 Then
            fn_KurzSVR_alt = 1.0675
        End If
        If Prozent <= 0.64 Then
            fn_KurzSVR_alt = 1.075
        End If
        If Prozent <= 0.63 Then
            fn_KurzSVR_alt = 1.0825
        End If
        If Prozent <= 0.62 Then
            fn_KurzSVR_alt = 1.09
        End If


        fn_KurzSVR_alt = (fn_KurzSVR_alt * SV_Kurz)

        ' For an end of active service before 65, a per-year early-retirement cut applies, chosen
        ' by buf_geschlecht.
        If vmb.getEndAktiv() < 65 And buf_geschlecht = 0 Then
            ' True when buf_sd_zusdat is on or before 31.12.1991. The checks below then lower the
            ' cut by the year of the 65th birthday: 2001 or earlier gives 0, 2002 gives 0.009,
            ' 2003 gives 0.027.
            If DateDiff("d", vmb.buf_sd_zusdat, "31.12.1991") >= 0 Then

                Kuerzung = 0.036

                If DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2003") >= 0 Then
                    Kuerzung = 0.027
                End If

                If DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2002") >= 0 Then
                    Kuerzung = 0.009
                End If

                If DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2001") >= 0 Then
                    Kuerzung = 0
                End If


            Else
                Kuerzung = 0.036
            End If

            ' Altersrente_ab 62 with a cut of 0.036: 3 * 0.036 = 0.108, so the rate is multiplied
            ' by 0.892. Larger products are capped at 0.108.
            Auszahlung = minimum2(CInt(65 - vmb.buf_Altersrente_ab) * Kuerzung, 0.108)

            fn_KurzSVR_alt = fn_KurzSVR_alt * (1 - Auszahlung)
        End If

        If vmb.getEndAktiv() < 65 And buf_geschlecht = 1 Then

            Kuerzung = 0.036

            ' The year of the 65th birthday steps the cut from 0.036 down to 0.0324, 0.0252,
            ' 0.018, 0.0108, 0.0036 and 0 for 2006 back to 2001 or earlier. Later checks override
            ' earlier ones.
            If DateDiff("yyyy", DateAdd("yyyy", 65, vmb.buf_gebdat), "31.12.2006") >= 0 Then
                Kuerzung = 0.0324
            End If

            If DateDiff("yyyy", DateAdd("yyyy", 65, vmb.buf_gebdat), "31.12.2005") >= 0 Then
                Kuerzung = 0.0252
            End If

            If DateDiff("yyyy", DateAdd("yyyy", 65, vmb.buf_gebdat), "31.12.2004") >= 0 Then
                Kuerzung = 0.018
            End If

            If DateDiff("yyyy", DateAdd("yyyy", 65, vmb.buf_gebdat), "31.12.2003") >= 0 Then
                Kuerzung = 0.0108
            End If

            If DateDiff("yyyy", DateAdd("yyyy", 65, vmb.buf_gebdat), "31.12.2002") >= 0 Then
                Kuerzung = 0.0036
            End If

            If DateDiff("yyyy", DateAdd("yyyy", 65, vmb.buf_gebdat), "31.12.2001") >= 0 Then
                Kuerzung = 0
            End If

            Auszahlung = minimum2(CInt(65 - vmb.buf_Altersrente_ab) * Kuerzung, 0.108)

            fn_KurzSVR_alt = fn_KurzSVR_alt * (1 - Auszahlung)

        End If

        ' Prozent is reused here for the rate times service years times anrSVProzent, divided by
        ' 100.
        Prozent = fn_KurzSVR_alt * vmb.buf_svjahre * texttonum(vmb.anrSVProzent, 1) / 100

        ' Under Beamtenversorgung the ratio becomes 71.75 minus that value, divided by buf_vek at
        ' the end-of-activity age. A zero buf_vek entry gives 0.
        If vmb.buf_sd_versregel = "Beamtenversorgung" Then
            If Not (vmb.buf_sd_dv = "Aktive(r)" Or vmb.buf_sd_dv = "ehem. Aktive(r)") Then
                MsgBox("interner Fehler")
            End If
            If vmb.buf_vek(0, vmb.getEndAktiv()) = 0 Then
                fn_KurzSVR_alt = 0
            Else
                'Bei Beamtenversorung arbeitet man mit den Korrigierten Vomhundertsätzen (KVtS) für Pensionsberechtigte
                fn_KurzSVR_alt = (71.75 - Prozent) / vmb.buf_vek(0, vmb.getEndAktiv())
            End If
        Else
            fn_KurzSVR_alt = Prozent
        End If

        ' Any ratio above 1 is cut to 1 before the monthly limit is checked.
        If 1 < fn_KurzSVR_alt Then
            fn_KurzSVR_alt = 1
        End If

        'Änderung vor Einführung des Maximalbetrags nach §5 DstG Einschränkung der Anrechenbarkeit der Rente wg. Alters auf höchstens 11.780 € p.a. SV-Rente
        KurzrenteJeMonat = (1 - fn_KurzSVR_alt) * GH / 12

        ' If (1 - ratio) * GH / 12 exceeds rgSvAnrechEUR, the ratio is reset so that the monthly
        ' amount equals the limit. GH 60000 with ratio 0.5 gives 2500; a limit of 1000 gives 1 -
        ' 12000/60000 = 0.8.
        If KurzrenteJeMonat > vmb.rgSvAnrechEUR Then
            ' A zero salary gives 0 instead of dividing by GH.
            If GH = 0 Then
                fn_KurzSVR_alt = 0
            Else
                fn_KurzSVR_alt = 1 - vmb.rgSvAnrechEUR * 12 / GH
            End If
        End If

    End Function
End Module

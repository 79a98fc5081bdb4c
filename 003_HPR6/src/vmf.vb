''' <summary>
''' Computes fluctuation adjustments in one of two modes. In linear mode, handleFluktationLinear
''' reduces rows of a buf_Tw matrix by a per-age percentage from getFlukVektor, and the handle*
''' functions return 0. In table mode, prepareFluktuation sizes the Ax2, Ax3 and Ax4 caches, and
''' prepareFluktuationAR, IR and HR fill the shared matrices rur, rui, ruw, ruiw and rurw.
''' handleFluktuationAR, IR and HR, plus ZV variants that take per-age rate arrays, then compute one
''' value per age from those matrices. The sums read the Dach tables, and each helper named Keller
''' swaps the shared qx, d and a tables to their Orig copies for one inner call, then back to Dach.
''' </summary>
Module vmf

    ''' <summary>
    ''' Per-age caches for the IR (Ax2), HR (Ax3) and AR (Ax4) results. The ZV variants write into
    ''' the same Ax2 and Ax3 slots, so a later call for the same age overwrites the earlier value.
    ''' </summary>
    Dim Ax2() As Single = Nothing, Ax3() As Single = Nothing, Ax4() As Single = Nothing
    ''' <summary>
    ''' rur is a per-age vector from getRur. rui, ruw and ruiw are (age, age) matrices from getRui:
    ''' the first index carries the day ratio and gehaltsTrendVektor factor, the second the buf_vek
    ''' column.
    ''' </summary>
    Dim rur() As Single, rui(,) As Single, ruw(,) As Single
    Dim ruiw(,) As Single
    ''' <summary>
    ''' For each age, the column-glob_z entry of an AR matrix or of ruw, filled by
    ''' prepareFluktuationHR.
    ''' </summary>
    Dim rurw() As Single

    ''' <summary>
    ''' Shows which table set the working arrays hold: switchToOrig sets it True, switchToDach sets
    ''' it False.
    ''' </summary>
    Friend useORIG As Boolean = True
    Friend rgFlukPension As Boolean = False
    Friend rgFlukBeih As Boolean = False
    Friend rgFlukJubi As Boolean = False

    ''' <summary>
    ''' Linear mode settings. rgFlukEndalter and rgFlukWert feed getFlukVektor, and
    ''' vektorFluktutation holds the vector stored by buildFlukVektor.
    ''' </summary>
    Friend useLinearFluktuation As Boolean
    Friend rgFlukEndalter As Integer
    Friend rgFlukWert As Single
    Friend vektorFluktutation() As Single

    Friend rgAltersVerschiebung As Integer = 0

    ''' <summary>
    ''' Ages 0 up to this value get the full percentage in getFlukVektor, and the decline starts at
    ''' the next age.
    ''' </summary>
    Friend Const linearBeginnAlter = 20

    ''' <summary>
    ''' Releases every cached array. prepareFluktuation and the prepare* methods must run again
    ''' before a handle* call indexes Ax2, Ax3 or Ax4.
    ''' </summary>
    Friend Sub closeFLuk()
        On Error Resume Next
        vektorFluktutation = Nothing
        rur = Nothing
        rui = Nothing
        ruw = Nothing
        ruiw = Nothing
        rurw = Nothing


        Ax2 = Nothing
        Ax3 = Nothing
        Ax4 = Nothing
    End Sub

    ''' <summary>
    ''' Works only when useLinearFluktuation is set. It reduces rows of buf_Tw in place, so the
    ''' caller's array changes as well as being returned. Each step does value -= p/100 * value,
    ''' which multiplies by (1 - p/100): with p = 5, 1000 becomes 950.
    ''' </summary>
    Friend Function handleFluktationLinear(buf_Tw As Double(,)) As Double(,)
        If useLinearFluktuation Then
            Dim flukwert As Double
            Dim lVek() As Single
            ' An end age beyond retirement is replaced by buf_Altersrente_ab, so the percentage
            ' falls to 0 at retirement. Example: rgFlukEndalter 65, buf_Altersrente_ab 60 and
            ' rgFlukWert 5 give 5 through age 20, 2.5 at age 40 and 0 at 60.
            If rgFlukEndalter > buf_Altersrente_ab Then
                lVek = getFlukVektor(buf_Altersrente_ab, rgFlukWert)
            Else
                lVek = vektorFluktutation
            End If


            ' Starts at age 12 and stops at the first 0 percentage, which for a getFlukVektor
            ' vector is the end age, so a rate of 0 changes nothing. The AR, BEIH and JUB row
            ' groups follow their flags, while REDV_K and REDVUV_K are reduced at every age the
            ' loop visits.
            For alter = 12 To 70
                flukwert = lVek(alter)
                If flukwert = 0 Then Exit For

                If rgFlukPension Then
                    'AR
                    buf_Tw(tariftypes.AR, alter) -= flukwert / 100 * buf_Tw(tariftypes.AR, alter)
                    'ARH
                    buf_Tw(tariftypes.ARH, alter) -= flukwert / 100 * buf_Tw(tariftypes.ARH, alter)
                    'ARHNV
                    buf_Tw(tariftypes.ARHNV, alter) -= flukwert / 100 * buf_Tw(tariftypes.ARHNV, alter)
                    'ARHZV
                    buf_Tw(tariftypes.ARHZV, alter) -= flukwert / 100 * buf_Tw(tariftypes.ARHZV, alter)
                    'ARHTod
                    buf_Tw(tariftypes.ARHTOD, alter) -= flukwert / 100 * buf_Tw(tariftypes.ARHTOD, alter)
                    'ARHNVTod
                    buf_Tw(tariftypes.ARHNV_TOD, alter) -= flukwert / 100 * buf_Tw(tariftypes.ARHNV_TOD, alter)
                    'ARHZVTod
                    buf_Tw(tariftypes.ARHZV_TOD, alter) -= flukwert / 100 * buf_Tw(tariftypes.ARHZV_TOD, alter)
                    'AR BUV
                    buf_Tw(tariftypes.ARBUV, alter) -= flukwert / 100 * buf_Tw(tariftypes.ARBUV, alter)

                End If

                If rgFlukBeih Then
                    'BEIHC
                    buf_Tw(tariftypes.BEIHC, alter) -= flukwert / 100 * buf_Tw(tariftypes.BEIHC, alter)
                    'BEIHZ
                    buf_Tw(tariftypes.BEIHZ, alter) -= flukwert / 100 * buf_Tw(tariftypes.BEIHZ, alter)
                    'BEIH
                    buf_Tw(tariftypes.BEIH, alter) -= flukwert / 100 * buf_Tw(tariftypes.BEIH, alter)
                End If

                If rgFlukJubi Then
                    buf_Tw(tariftypes.JUB, alter) -= flukwert / 100 * buf_Tw(tariftypes.JUB, alter)
                End If

                'reDV
                buf_Tw(tariftypes.REDV_K, alter) -= flukwert / 100 * buf_Tw(tariftypes.REDV_K, alter)
                'reDVUV
                buf_Tw(tariftypes.REDVUV_K, alter) -= flukwert / 100 * buf_Tw(tariftypes.REDVUV_K, alter)
            Next
        End If

        Return buf_Tw
    End Function

    ''' <summary>
    ''' Returns the AR value for one age and caches it in Ax4(alter). It returns 0 when fluctuation
    ''' is off, in linear mode, for NIX and ATZ, and for rente, jubi or beihilfe when the matching
    ''' flag is off. Other berechnung values fall through to the calculation. prepareFluktuation and
    ''' prepareFluktuationAR must run first, because Ax4 and rur are read here.
    ''' </summary>
    Friend Function handleFluktuationAR(rechnungsZinsSatz As Single, alter As Integer, DD As Single, ersatzzins As Single, f_i_sigma_t As Double, stichtag As Date) As Double

        If useFluktuation Then
            If useLinearFluktuation Then Return 0

            Select Case berechnung
                Case baustein.NIX, baustein.ATZ
                    Return 0
                Case baustein.rente
                    If Not rgFlukPension Then Return 0
                Case baustein.jubi
                    If Not rgFlukJubi Then Return 0
                Case baustein.beihilfe
                    If Not rgFlukBeih Then Return 0
            End Select

            Dim mntelZ() As Double

            If rgDegressiv Then
                ' For degressive valuation, mntelVektorDegressivJ is used unless the PUC method is
                ' one of the two CSC variants, which use mntelVektorCSCJ. Without rgDegressiv, the
                ' scalar fn_Ax4 overload runs with factor 1.0.
                If rgPUCBewertung <> PUC.CSCEintritt And rgPUCBewertung <> PUC.CSCZusage Then
                    mntelZ = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                    Ax4(alter) = fn_Ax4(rur, rechnungsZinsSatz, alter, DD, ersatzzins, f_i_sigma_t, mntelZ)
                Else
                    mntelZ = mntelVektorCSCJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                    Ax4(alter) = fn_Ax4(rur, rechnungsZinsSatz, alter, DD, ersatzzins, f_i_sigma_t, mntelZ)
                End If
            Else
                Ax4(alter) = fn_Ax4(rur, rechnungsZinsSatz, alter, DD, ersatzzins, f_i_sigma_t, 1.0)
            End If


            handleFluktuationAR = Ax4(alter)
        Else
            handleFluktuationAR = 0
        End If

    End Function

    ''' <summary>
    ''' Applies the same gates as handleFluktuationAR but computes the IR value with fn_Ax2 over
    ''' rui, cached in Ax2(alter). mntelZ stays Nothing when rgDegressiv is off, and fn_Ax2 treats
    ''' that as factor 1 at every age.
    ''' </summary>
    Friend Function handleFluktuationIR(rechnungsZinsSatz As Single, alter As Integer, DD As Single, ersatzzins As Single, f_i_sigma_t As Double, stichtag As Date) As Double

        Dim mntelZ() As Double = Nothing
        If useFluktuation Then
            If useLinearFluktuation Then Return 0

            Select Case berechnung
                Case baustein.NIX, baustein.ATZ
                    Return 0
                Case baustein.rente
                    If Not rgFlukPension Then Return 0
                Case baustein.jubi
                    If Not rgFlukJubi Then Return 0
                Case baustein.beihilfe
                    If Not rgFlukBeih Then Return 0
            End Select

            If rgDegressiv Then

                If rgPUCBewertung <> PUC.CSCEintritt And rgPUCBewertung <> PUC.CSCZusage Then
                    mntelZ = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                Else
                    mntelZ = mntelVektorCSCJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                End If
            End If

            Ax2(alter) = fn_Ax2(rui, rechnungsZinsSatz, alter, DD, ersatzzins, f_i_sigma_t, mntelZ)

            handleFluktuationIR = Ax2(alter)
        Else
            handleFluktuationIR = 0
        End If
    End Function

    ''' <summary>
    ''' Builds the HR inputs from getRui. For rente with rgFlukPension, both branches clear rui, so
    ''' the IR path needs prepareFluktuationIR to run after this call. For NIX and ATZ only rur is
    ''' cleared. For jubi or beihilfe with the flag on, the matrices keep their contents.
    ''' </summary>
    Friend Sub prepareFluktuationHR()

        Select Case berechnung

            Case baustein.NIX, baustein.ATZ
                rur = Nothing
            Case baustein.rente
                If Not rgFlukPension Then
                    rui = Nothing
                    ruw = Nothing
                    ruiw = Nothing
                Else
                    rui = Nothing
                    ' ruw uses the ARHZV column scaled by buf_hrbasiswert times buf_anz_renten.
                    ruw = getRui(tariftypes.ARHZV, buf_hrbasiswert * buf_anz_renten)
                    ' Without a positive buf_irhbasiswert, ruiw refers to the same array as ruw,
                    ' so both weighted terms in fn_ax3_p1 and fn_ax3_p2 read identical values.
                    If buf_irhbasiswert > 0 Then
                        ruiw = getRui(tariftypes.ARHNV, buf_irhbasiswert * buf_anz_renten)
                    Else
                        ruiw = ruw
                    End If

                    ' rurw has entries 0 to 115, but only 0 to glob_z are filled. Each is that
                    ' row's column-glob_z entry, taken from an AR matrix when buf_arhbasiswert is
                    ' positive and from ruw otherwise.
                    ReDim rurw(115)
                    If buf_arhbasiswert > 0 Then
                        Dim _ur = getRui(tariftypes.AR, buf_arhbasiswert * buf_anz_renten)
                        For alter = 0 To glob_z
                            rurw(alter) = _ur(alter, glob_z)
                        Next
                    Else
                        For alter = 0 To glob_z
                            rurw(alter) = ruw(alter, glob_z)
                        Next
                    End If
                End If
            Case baustein.jubi
                If Not rgFlukJubi Then
                    rui = Nothing
                    ruw = Nothing
                    ruiw = Nothing
                End If
            Case baustein.beihilfe
                If Not rgFlukBeih Then
                    rui = Nothing
                    ruw = Nothing
                    ruiw = Nothing
                End If

        End Select
    End Sub

    ''' <summary>
    ''' HR counterpart of handleFluktuationIR, with the same gates and the same choice of mntel
    ''' vector. It calls fn_Ax3 over ruw, ruiw and rurw from prepareFluktuationHR and caches the
    ''' result in Ax3(alter).
    ''' </summary>
    Friend Function handleFluktuationHR(rechnungsZinsSatz As Single, alter As Integer, DD As Single, ersatzzins As Single, f_i_sigma_t As Double, vektorart As Integer, stichtag As Date) As Double

        Dim mntelZ() As Double = Nothing
        If useFluktuation Then
            If useLinearFluktuation Then Return 0

            Select Case berechnung
                Case baustein.NIX, baustein.ATZ
                    Return 0
                Case baustein.rente
                    If Not rgFlukPension Then Return 0
                Case baustein.jubi
                    If Not rgFlukJubi Then Return 0
                Case baustein.beihilfe
                    If Not rgFlukBeih Then Return 0
            End Select

            If rgDegressiv Then
                If rgPUCBewertung <> PUC.CSCEintritt And rgPUCBewertung <> PUC.CSCZusage Then
                    mntelZ = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                Else
                    mntelZ = mntelVektorCSCJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                End If
            Else
                mntelZ = Nothing
            End If
            Ax3(alter) = fn_Ax3(ruw, ruiw, rurw, rechnungsZinsSatz, alter, DD, ersatzzins, f_i_sigma_t, mntelZ)

            handleFluktuationHR = Ax3(alter)
        Else
            handleFluktuationHR = 0
        End If
    End Function

    ''' <summary>
    ''' Returns a new (glob_z+1) by (glob_z+1) matrix holding rui rescaled by buf_hrbasiswert /
    ''' buf_irbasiswert. Example: rui 100 with bases 600 and 1200 gives 50. A zero buf_irbasiswert
    ''' yields an all-zero matrix and no division runs.
    ''' </summary>
    Friend Function getRuiw(ByVal rui As Single(,)) As Single(,)

        Dim mntelZ() As Double
        Dim ii, jj As Integer

        Dim result As Single(,) = New Single(glob_z, glob_z) {}
        ' The result is bound before it is filled. Arrays are references, so filling result fills
        ' the returned matrix.
        getRuiw = result
        If buf_irbasiswert = 0 Then
            For ii = 0 To glob_z
                For jj = 0 To glob_z
                    result(ii, jj) = 0
                Next
            Next
        Else

            For ii = 0 To glob_z
                For jj = 0 To glob_z
                    ' Only the CSC variants of degressive valuation multiply by mntelZ(jj) from
                    ' handleDegrMNtel. The other cases use the plain ratio.
                    If rgDegressiv Then
                        If rgPUCBewertung <> PUC.CSCEintritt And rgPUCBewertung <> PUC.CSCZusage Then
                            mntelZ = handleDegrMNtel(0, CDate(buf_vdat(0, jj)), jj)
                            result(ii, jj) = rui(ii, jj) * buf_hrbasiswert / buf_irbasiswert
                        Else
                            mntelZ = handleDegrMNtel(0, CDate(buf_vdat(0, jj)), jj)
                            result(ii, jj) = CSng(rui(ii, jj) * buf_hrbasiswert / buf_irbasiswert * mntelZ(jj))
                        End If
                    Else
                        result(ii, jj) = rui(ii, jj) * buf_hrbasiswert / buf_irbasiswert
                    End If
                Next
            Next
        End If
    End Function

    ''' <summary>
    ''' In table mode, allocates Ax4, Ax2 and Ax3 with upper bound getEndAktiv, discarding earlier
    ''' values. Ages passed to the handle* functions must lie within 0 to getEndAktiv. Linear mode
    ''' leaves the arrays untouched.
    ''' </summary>
    Friend Sub prepareFluktuation()

        If useLinearFluktuation Then

        Else
            ReDim Ax4(getEndAktiv)
            ReDim Ax2(getEndAktiv)
            ReDim Ax3(getEndAktiv)
        End If
    End Sub
    ''' <summary>
    ''' Builds rur via getRur, with the same gates as handleFluktuationAR. For rente, the maximum is
    ''' vektorZ percent of buf_arbasiswert times buf_anz_renten: 50, 100 and 12 give 600. For
    ''' beihilfe it is 12 times bufTarifBEIH. jubi with its flag on leaves rur unchanged.
    ''' </summary>
    Friend Sub prepareFluktuationAR(vektorZ As Single, bufTarifBEIH As Single)
        If useFluktuation Then
            If useLinearFluktuation Then Exit Sub

            Select Case berechnung
                Case baustein.NIX, baustein.ATZ
                    rur = Nothing
                Case baustein.rente
                    If Not rgFlukPension Then
                        rur = Nothing
                    Else
                        rur = getRur(vektorZ * buf_arbasiswert * buf_anz_renten / 100)
                    End If
                Case baustein.jubi
                    If Not rgFlukJubi Then rur = Nothing
                Case baustein.beihilfe
                    If Not rgFlukBeih Then
                        rur = Nothing
                    Else
                        rur = getRur(bufTarifBEIH * 12)
                        'bufTarifBEIH ist bereits durchschnitt
                    End If
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Builds rui from the ARH column scaled by buf_irbasiswert times buf_anz_renten. Other cases
    ''' clear rui or leave it as it is, mirroring prepareFluktuationAR.
    ''' </summary>
    Friend Sub prepareFluktuationIR()

        If useFluktuation Then
            'Wenn fluktuation nicht aktiv ist, wird einfach 
            'ax3 = ax3
            'ueberall dort eingesetzt, wo ax3 im code und
            'in der Dokumentation des Gutachtens steht.

            If useLinearFluktuation Then Exit Sub

            Select Case berechnung
                Case baustein.NIX, baustein.ATZ
                    rui = Nothing
                Case baustein.rente
                    If Not rgFlukPension Then
                        rui = Nothing
                    Else
                        rui = getRui(tariftypes.ARH, buf_irbasiswert * buf_anz_renten)
                    End If
                Case baustein.jubi
                    If Not rgFlukJubi Then rui = Nothing
                Case baustein.beihilfe
                    If Not rgFlukBeih Then rui = Nothing
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Copies the Dach tables into the working arrays: qx.qxaa and qx.IX for ages x0_fluk to 70,
    ''' and d.Dxr, a.ayw, d.dxg, d.dxa and d.Dxi for ages x0_fluk to 115. Entries below x0_fluk stay
    ''' as they are. The gates match those of the handle* functions, so when reached from the fn_Ax*
    ''' sums it always copies.
    ''' </summary>
    Friend Sub switchToDach()

        If useLinearFluktuation Then Exit Sub

        Select Case berechnung
            Case baustein.NIX, baustein.ATZ
                Exit Sub
            Case baustein.rente
                If Not rgFlukPension Then Exit Sub
            Case baustein.jubi
                If Not rgFlukJubi Then Exit Sub
            Case baustein.beihilfe
                If Not rgFlukBeih Then Exit Sub
        End Select

        useORIG = False
        For i = CInt(fluktuation.x0_fluk) To 70
            qx.qxaa(i) = qx.qxaaDach(i)
            qx.IX(i) = qx.IXDach(i)
        Next

        For i = CInt(fluktuation.x0_fluk) To 115
            d.Dxr(i) = d.dxrDach(i)
            a.ayw(i) = a.aywDach(i)
            d.dxg(i) = d.dxgDach(i)
            d.dxa(i) = d.dxaDach(i)
            d.Dxi(i) = d.dxiDach(i)
        Next

    End Sub
    ''' <summary>
    ''' Copies the Orig tables back over the same ranges. Unlike switchToDach, it skips the
    ''' berechnung and flag checks and tests linear mode only.
    ''' </summary>
    Friend Sub switchToOrig()

        If useLinearFluktuation Then Exit Sub

        useORIG = True
        For i = CInt(fluktuation.x0_fluk) To 70
            qx.qxaa(i) = qx.qxaaOrig(i)
            qx.IX(i) = qx.IxOrig(i)
        Next

        For i = CInt(fluktuation.x0_fluk) To 115
            d.Dxr(i) = d.dxrOrig(i)
            a.ayw(i) = a.aywOrig(i)
            d.dxg(i) = d.dxgOrig(i)
            d.dxa(i) = d.dxaOrig(i)
            d.Dxi(i) = d.dxiOrig(i)
        Next

    End Sub

    ''' <summary>
    ''' For each age xx from X to glob_z - 1, adds dxaDach(xx) * fluktuation.s(xx) times the sum of
    ''' two terms. One is a same-age term, rui(xx, xx) with t2 and fn_axai_1_2_keller; the other is
    ''' a later-ages term, t1 * vi * fn_axai_keller. The total is divided by F_BWx at age X + DD
    ''' over the Dach values at X and X + 1.
    ''' </summary>
    Private Function fn_Ax2(ByVal rui As Single(,), ByVal zins As Single, ByVal X As Integer, ByVal DD As Double, ByVal ersatzZins As Double, ByVal f_i_sigma_t As Double, ByVal degVektor() As Double) As Single

        Dim summe As Double
        Dim deg As Double = 1
        Dim erster, zweiter, dritter As Double
        Dim xx As Integer
        Dim vi = vmb.vi(zins)

        For xx = X To glob_z - 1

            ' A missing vector or a non-positive entry counts as factor 1. Only positive entries
            ' scale the same-age term.
            If degVektor IsNot Nothing AndAlso degVektor(xx) > 0 Then
                deg = degVektor(xx)
            Else : deg = 1
            End If
            erster = rui(xx, xx) * vi ^ 0.5 * t2(xx) * fn_axai_1_2_keller(xx, ersatzZins, f_i_sigma_t) * deg
            zweiter = t1(xx) * vi * fn_axai_keller(xx, X, DD, rui, zins, ersatzZins, f_i_sigma_t, degVektor)
            dritter = d.dxaDach(xx) * fluktuation.s(xx) * (erster + zweiter)
            summe += dritter
        Next
        fn_Ax2 = CSng(summe / F_BWx(X + DD, d.dxaDach(X), d.dxaDach(X + 1)))

    End Function

    ''' <summary>
    ''' Each age xx from X to glob_z - 1 adds dxaDach(xx) * fluktuation.s(xx) * fn_ax3_p1. The total
    ''' is divided by F_BWx at X + DD over the Dach values at X and X + 1.
    ''' </summary>
    Private Function fn_Ax3(ByVal ruw(,) As Single, ByVal ruiw(,) As Single, ByVal rurw() As Single, ByVal zins As Double, ByVal X As Integer, ByVal DD As Double, ByVal ersatzZins As Double, ByVal f_i_sigma_t As Double, ByVal degVektor() As Double) As Single

        Dim temp As Double
        Dim summe As Double
        Dim xx As Integer
        Dim vi = vmb.vi(CSng(zins))

        For xx = X To glob_z - 1
            temp = d.dxaDach(xx) * fluktuation.s(xx) * fn_ax3_p1(xx, ruw, ruiw, rurw, CSng(zins), X, DD, ersatzZins, f_i_sigma_t, degVektor)
            summe += temp
        Next
        fn_Ax3 = CSng(summe / F_BWx(X + DD, d.dxaDach(X), d.dxaDach(X + 1)))

    End Function

    ''' <summary>
    ''' Each term is dxaDach(xx) * s(xx) * t1(xx) * vi, times the Orig ratio dxaOrig(glob_z) /
    ''' dxaOrig(xx + 1), times rur(xx) and degrMntelZ(xx). The axr12nKeller factor does not depend
    ''' on xx, so the result equals that factor times the sum of the rest, yet it is recomputed with
    ''' two table swaps on every iteration.
    ''' </summary>
    Private Function fn_Ax4(rur() As Single, zins As Single, X As Integer, DD As Double, ersatzZins As Double, f_i_sigma_t As Double, degrMntelZ() As Double) As Single
        Dim summe As Double
        Dim xx As Integer
        Dim vi = vmb.vi(zins)

        For xx = X To glob_z - 1
            summe += CDbl(d.dxaDach(xx) * fluktuation.s(xx) * t1(xx) * vi * d.dxaOrig(glob_z) / d.dxaOrig(xx + 1) * rur(xx) * degrMntelZ(xx) * axr12nKeller(glob_z, zins, ersatzZins, CInt(buf_anz_renten), CDbl(buf_arrendynproz) / 100, f_i_sigma_t))
        Next
        fn_Ax4 = CSng(summe / F_BWx(X + DD, d.dxaDach(X), d.dxaDach(X + 1)))
    End Function

    ''' <summary>
    ''' Same sum with one constant factor in place of the vector, called with 1.0 when rgDegressiv
    ''' is off.
    ''' </summary>
    Private Function fn_Ax4(rur() As Single, zins As Single, X As Integer, DD As Double, ersatzZins As Double, f_i_sigma_t As Double, degrMntelZ As Double) As Single
        Dim summe As Double
        Dim xx As Integer
        Dim vi = vmb.vi(zins)

        For xx = X To glob_z - 1
            summe += CDbl(d.dxaDach(xx) * fluktuation.s(xx) * t1(xx) * vi * d.dxaOrig(glob_z) / d.dxaOrig(xx + 1) * rur(xx) * degrMntelZ * axr12nKeller(glob_z, zins, ersatzZins, CInt(buf_anz_renten), CDbl(buf_arrendynproz) / 100, f_i_sigma_t))
        Next
        fn_Ax4 = CSng(summe / F_BWx(X + DD, d.dxaDach(X), d.dxaDach(X + 1)))
    End Function

    ''' <summary>
    ''' Sum of the two Orig entries for age u. An age past the end of qxaaOrig uses the last entry
    ''' of both tables.
    ''' </summary>
    Private Function sumQI(u As Integer) As Single
        If qx.qxaaOrig.Length > u Then
            Return CSng(qx.qxaaOrig(u) + qx.IxOrig(u))
        Else
            Return CSng(qx.qxaaOrig(qx.qxaaOrig.Length - 1) + qx.IxOrig(qx.qxaaOrig.Length - 1))
        End If

    End Function
    ''' <summary>
    ''' t1, t2 and t3 share the denominator 1 - q/2, with q = qxaaOrig + IxOrig. Their numerators 1
    ''' - q, IxOrig/2 and qxaaOrig/2 add to 1 - q/2, so the three sum to 1 for any age inside both
    ''' tables. Example: 0.01 and 0.01 give t1 = 0.98/0.99 ≈ 0.9899 and t2 = t3 ≈ 0.00505.
    ''' </summary>
    Private Function t1(u As Integer) As Single
        Dim q = sumQI(u)
        t1 = CSng((1 - q) / (1 - 0.5 * q))
    End Function
    Private Function t2(u As Integer) As Single
        Dim q = sumQI(u)
        If qx.IxOrig.Length > u Then
            t2 = CSng((0.5 * qx.IxOrig(u)) / (1 - 0.5 * q))
        Else
            t2 = CSng((0.5 * qx.IxOrig(qx.IxOrig.Length - 1)) / (1 - 0.5 * q))
        End If

    End Function
    Private Function t3(u As Integer) As Single
        If qx.qxaaOrig.Length > u Then
            t3 = CSng((0.5 * qx.qxaaOrig(u)) / (1 - 0.5 * sumQI(u)))
        Else
            t3 = CSng((0.5 * qx.qxaaOrig(qx.qxaaOrig.Length - 1)) / (1 - 0.5 * sumQI(u)))
        End If
    End Function
    ''' <summary>
    ''' Reads the working table qx.qxi, with no fallback for ages past its end. Example: qxi 0.02
    ''' gives 0.01/0.99 ≈ 0.0101.
    ''' </summary>
    Private Function t4(u As Integer) As Single
        t4 = CSng((0.5 * qx.qxi(u)) / (1 - 0.5 * qx.qxi(u)))
    End Function

    ''' <summary>
    ''' Sums Rui(u, i) * Dxai_n(i) over the ages after u. It divides by F_BWx at X + DD, using the
    ''' d.dxa entries at u + 1 and u + 2 while the Orig tables are active. degVektor(u) is applied
    ''' as it stands, so a zero entry zeroes the sum.
    ''' </summary>
    Private Function fn_axai_keller(u As Integer, X As Integer, DD As Double, Rui As Single(,), rechnungszins As Single, ersatzzins As Double, f_i_sigma_t As Double, degVektor As Double()) As Double
        'Titel: Leistungsbarwertformel fuer Fluktuation IR
        Dim summe, tmp As Double
        'schalten auf ORIG
        switchToOrig()
        For i = u + 1 To glob_z - 1
            If degVektor Is Nothing Then
                summe += Rui(u, i) * vmb.Dxai_n(i, rechnungszins, ersatzzins, f_i_sigma_t)
            Else
                summe += Rui(u, i) * degVektor(u) * vmb.Dxai_n(i, rechnungszins, ersatzzins, f_i_sigma_t)
            End If

        Next
        tmp = summe / F_BWx((X + DD), d.dxa(u + 1), d.dxa(u + 2))
        switchToDach()
        fn_axai_keller = tmp
    End Function

    ''' <summary>
    ''' Each Keller helper places one call between switchToOrig and switchToDach, so the inner
    ''' formula reads Orig while the caller keeps Dach. Each swap copies seven table ranges, and the
    ''' helpers run inside nested loops. An exception in the inner call leaves the Orig tables
    ''' active, since no Finally restores them.
    ''' </summary>
    Private Function fn_axai_1_2_keller(u As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        switchToOrig()
        fn_axai_1_2_keller = fn_axai_1_2(u, ersatzzins, f_i_sigma_t)
        switchToDach()

    End Function
    ''' <summary>
    ''' Evaluates axr12n at glob_z, reading buf_anz_renten and buf_arrendynproz / 100 from the
    ''' buffers.
    ''' </summary>
    Private Function axr12nKeller(X As Double, rechnungszins As Single, ersatzzins As Double, anzzahlungen As Integer, sigma As Double, f_i_sigma_t As Double) As Double
        switchToOrig()
        axr12nKeller = axr12n(glob_z, rechnungszins, ersatzzins, CInt(buf_anz_renten), CDbl(buf_arrendynproz) / 100, f_i_sigma_t)
        switchToDach()
    End Function
    Private Function fn_Dxrw_FL_Keller(X As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double

        switchToOrig()
        fn_Dxrw_FL_Keller = fn_Dxrw_FLuk(X, ersatzzins, f_i_sigma_t)
        switchToDach()
    End Function

    ''' <summary>
    ''' ruw(u, u) is weighted by t3, and ruiw(u, u) by t2 * t4, both times fn_Dxrw_FL_Keller(u). To
    ''' these is added t1 * vi / dxaOrig(u + 1) times fn_ax3_p2. With degVektor set, all three terms
    ''' are scaled by degVektor(u), including zero entries.
    ''' </summary>
    Private Function fn_ax3_p1(u As Integer, ruw(,) As Single, ruiw(,) As Single, rurw() As Single, zins As Single, X As Integer, DD As Double, ersatzZins As Double, f_i_sigma_t As Double, degVektor As Double()) As Single
        Dim vi = vmb.vi(zins)
        Dim erster, zweiter, dritter As Double
        If degVektor Is Nothing Then
            erster = ruw(u, u) * t3(u) * fn_Dxrw_FL_Keller(u, ersatzZins, f_i_sigma_t)
            zweiter = ruiw(u, u) * t2(u) * t4(u) * fn_Dxrw_FL_Keller(u, ersatzZins, f_i_sigma_t)
            dritter = t1(u) * vi / d.dxaOrig(u + 1) * fn_ax3_p2(u, ruw, ruiw, rurw, zins, X, DD, ersatzZins, f_i_sigma_t)
        Else
            erster = ruw(u, u) * t3(u) * fn_Dxrw_FL_Keller(u, ersatzZins, f_i_sigma_t) * degVektor(u)
            zweiter = ruiw(u, u) * t2(u) * t4(u) * fn_Dxrw_FL_Keller(u, ersatzZins, f_i_sigma_t) * degVektor(u)
            dritter = t1(u) * vi / d.dxaOrig(u + 1) * fn_ax3_p2(u, ruw, ruiw, rurw, zins, X, DD, ersatzZins, f_i_sigma_t) * degVektor(u)
        End If

        fn_ax3_p1 = CSng(erster + zweiter + dritter)
    End Function

    ''' <summary>
    ''' Adds ruw(u, ii) and ruiw(u, ii), weighted by Orig values at each later age ii up to glob_z -
    ''' 1, plus the tail dxaOrig(glob_z) * rurw(u) * fn_axrwKeller(glob_z). Each loop step does two
    ''' swap pairs.
    ''' </summary>
    Private Function fn_ax3_p2(u As Integer, ruw(,) As Single, ruiw(,) As Single, rurw() As Single, zins As Single, X As Integer, DD As Double, ersatzZins As Double, f_i_sigma_t As Double) As Single
        Dim erster, zweiter, dritter, summe As Double
        For ii = u + 1 To glob_z - 1
            erster = ruw(u, ii) * fn_DxaawKeller(ii, zins, ersatzZins, f_i_sigma_t)
            zweiter = ruiw(u, ii) * fn_DxaiwKeller(ii, ersatzZins, f_i_sigma_t)
            summe += erster + zweiter
        Next

        dritter = d.dxaOrig(glob_z) * rurw(u) * fn_axrwKeller(glob_z, CSng(ersatzZins), f_i_sigma_t)
        fn_ax3_p2 = CSng(dritter + summe)
    End Function

    Private Function fn_axrwKeller(X As Integer, ersatzzins As Single, f_i_sigma_t As Double) As Single
        switchToOrig()
        fn_axrwKeller = CSng(vmb.fn_axrw(X, ersatzzins, f_i_sigma_t))
        switchToDach()
    End Function
    Private Function fn_DxaawKeller(X As Integer, rechnungszins As Single, ersatzzins As Double, f_i_sigma_t As Double) As Single
        switchToOrig()
        fn_DxaawKeller = CSng(vmb.fn_Dxaaw(X, rechnungszins, ersatzzins, f_i_sigma_t))
        switchToDach()
    End Function
    Private Function fn_DxaiwKeller(X As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Single
        switchToOrig()
        fn_DxaiwKeller = CSng(fn_Dxaiw(X, ersatzzins, f_i_sigma_t))
        switchToDach()
    End Function

    ''' <summary>
    ''' Returns a vector over ages 0 to glob_z. Ages x0_fluk to buf_Altersrente_ab hold the day
    ''' ratio times maxAr times the gehaltsTrendVektor factor, rounded by CInt. Example: 0.5, 1200
    ''' and 1.0 give 600. All other entries stay 0.
    ''' </summary>
    Private Function getRur(ByVal maxAr As Single) As Single()

        Dim mntelZ() As Decimal

        Dim lJtmp As Double()
        Dim l_vdat As String()
        Dim l_eint As Date
        Dim datRentenEintritt As Date
        Dim dat_eintr As Integer
        Dim hjahr As Integer = buf_gebdat.Year
        Dim kz As Integer
        Dim jj As Integer
        Dim maxj As Integer

        ReDim lJtmp(117)
        ReDim l_vdat(117)
        Dim result(glob_z) As Single
        getRur = result

        l_eint = unverfallbarkeit.getUnverfallbarDatum(buf_sd_zusdat, buf_sd_dv, buf_gebdat, buf_sd_abgdat, rgBerechnungsStichTag, CDate(buf_eintritt))

        datRentenEintritt = RentenEintritt.getRentenEintrittsDatum(buf_Altersrente_ab, buf_gebdat)
        dat_eintr = CInt(DateDiff(DateInterval.Day, CDate(buf_eintritt), datRentenEintritt))


        ' Tagesdiff DUR-AZ
        ' Hilfsjahre je Person berechnet
        For kz = 0 To 115
            ' Builds the entry date's anniversary in year hjahr + kz from the first six characters
            ' of buf_eintritt, so the text must start with "dd.mm.". An invalid date such as 29.02
            ' in a non-leap year falls back to 28.02.
            l_vdat(kz) = buf_eintritt.ToString.Substring(0, 6) + Format(hjahr + kz, "0000")
            If Not IsDate(l_vdat(kz)) Then
                l_vdat(kz) = "28.02." + Format(hjahr + kz, "0000")
            End If
            lJtmp(kz) = 0
        Next

        mntelZ = gehaltsTrendVektor(CInt(xm), buf_Altersrente_ab)

        ' Index jj is calendar year minus birth year. Each anniversary from entry to retirement
        ' gets the days elapsed since entry divided by dat_eintr, capped at 1. Example: entry
        ' 01.04.2000 and retirement 01.04.2040 give 7305 / 14610 = 0.5 in 2020. An anniversary on
        ' or before l_eint gives 0.
        For jj = Year(CDate(buf_eintritt)) - hjahr To Year(datRentenEintritt) - hjahr
            lJtmp(jj) = DateDiff(DateInterval.Day, CDate(buf_eintritt), CDate(l_vdat(jj)), Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) / dat_eintr
            If lJtmp(jj) > 1 Then lJtmp(jj) = 1
            If CDate(l_vdat(jj)) < l_eint Then
                lJtmp(jj) = 0
            ElseIf l_eint >= CDate(l_vdat(jj)) Then
                lJtmp(jj) = 0
            End If
        Next

        ' From the retirement year index up to 116, the ratio is 1.
        For jj = Year(datRentenEintritt) - hjahr To 116
            lJtmp(jj) = 1
        Next

        For maxj = CInt(fluktuation.x0_fluk) To buf_Altersrente_ab
            result(maxj) = CInt(lJtmp(maxj) * maxAr * CDbl(mntelZ(maxj)))
        Next
    End Function
    ''' <summary>
    ''' Uses the same day ratio and gehaltsTrendVektor factor as getRur, spread into a matrix. For
    ''' ii and i from x0_fluk to buf_Altersrente_ab, result(ii, i) = ratio(ii) * buf_vek(vektorart,
    ''' i) / 100 * basiswert * factor(ii). Example: 0.5, 80, 1000 and 1.0 give 400. Values stay
    ''' unrounded Single, and other cells stay 0.
    ''' </summary>
    Friend Function getRui(ByVal vektorart As Integer, ByVal basiswert As Single) As Single(,)

        Dim lJtmp() As Double
        Dim l_vdat() As String
        Dim l_eint As Date
        Dim datRentenEintritt As Date
        Dim dat_eintr As Integer
        Dim hjahr As Integer = buf_gebdat.Year
        Dim kz As Integer
        Dim jj As Integer

        Dim ii As Integer
        Dim mntelZ() As Decimal

        ReDim lJtmp(117)
        ReDim l_vdat(117)
        Dim result(glob_z, glob_z) As Single
        getRui = result

        l_eint = unverfallbarkeit.getUnverfallbarDatum(buf_sd_zusdat, buf_sd_dv, buf_gebdat, buf_sd_abgdat, rgBerechnungsStichTag, CDate(buf_eintritt))
        datRentenEintritt = RentenEintritt.getRentenEintrittsDatum(buf_Altersrente_ab, buf_gebdat)
        dat_eintr = CInt(DateDiff(DateInterval.Day, CDate(buf_eintritt), datRentenEintritt))


        ' Tagesdiff DUR-AZ
        ' Hilfsjahre je Person berechnet
        For kz = 0 To 115
            l_vdat(kz) = buf_eintritt.ToString.Substring(0, 6) + Format(hjahr + kz, "0000")
            If Not IsDate(l_vdat(kz)) Then
                l_vdat(kz) = "28.02." + Format(hjahr + kz, "0000")
            End If
            lJtmp(kz) = 0
        Next

        mntelZ = gehaltsTrendVektor(CInt(xm), buf_Altersrente_ab)

        For jj = Year(CDate(buf_eintritt)) - hjahr To Year(datRentenEintritt) - hjahr
            lJtmp(jj) = DateDiff(DateInterval.Day, CDate(buf_eintritt), CDate(l_vdat(jj)), Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) / dat_eintr
            If lJtmp(jj) > 1 Then lJtmp(jj) = 1
            If CDate(l_vdat(jj)) < l_eint Then
                lJtmp(jj) = 0
            ElseIf l_eint >= CDate(l_vdat(jj)) Then
                lJtmp(jj) = 0
            End If
        Next

        For jj = Year(datRentenEintritt) - hjahr To 116
            lJtmp(jj) = 1
        Next

        For i = CInt(fluktuation.x0_fluk) To buf_Altersrente_ab
            For ii = CInt(fluktuation.x0_fluk) To buf_Altersrente_ab
                result(ii, i) = CSng(lJtmp(ii) * buf_vek(vektorart, i) / 100 * basiswert * CDbl(mntelZ(ii)))

            Next
        Next

    End Function

    ''' <summary>
    ''' Stores the vector that handleFluktationLinear uses when rgFlukEndalter does not exceed
    ''' buf_Altersrente_ab.
    ''' </summary>
    Friend Sub buildFlukVektor(ByVal endalter As Integer, ByVal wert As Single)
        vektorFluktutation = getFlukVektor(endalter, wert)
    End Sub

    ''' <summary>
    ''' Returns percentages for ages 0 to 70: the full value up to linearBeginnAlter, then a
    ''' straight decline to 0 at endalter. Example: endalter 30 and wert 5 give 5 through age 20,
    ''' 4.5 at 21, 2.5 at 25 and 0 from 30. An endalter of 20 or less leaves ages above 20 at 0, and
    ''' endalter must be at most 70 to stay inside the array.
    ''' </summary>
    Friend Function getFlukVektor(ByVal endalter As Integer, ByVal wert As Single) As Single()
        Dim result As Single() = New Single(70) {}
        getFlukVektor = result

        For i = 0 To linearBeginnAlter
            result(i) = wert
        Next
        Dim diff As Integer = endalter - linearBeginnAlter
        If diff <= 0 Then Exit Function
        For i = 1 To diff
            result(i + linearBeginnAlter) = CSng((diff - i) / diff * wert)
        Next

    End Function


#Region "ZV"

    ''' <summary>
    ''' ZV form of handleFluktuationIR, taking rechnungsZinsSatz and ersatzzins per age. It applies
    ''' the same gates and mntel choice and caches the result in the shared Ax2(alter).
    ''' </summary>
    Friend Function handleFluktuationIRZV(rechnungsZinsSatz As Single(), alter As Integer, DD As Single, ersatzzins As Double(), f_i_sigma_t As Double, stichtag As Date) As Double

        Dim mntelZ() As Double = Nothing
        If useFluktuation Then
            If useLinearFluktuation Then Return 0

            Select Case berechnung
                Case baustein.NIX, baustein.ATZ
                    Return 0
                Case baustein.rente
                    If Not rgFlukPension Then Return 0
                Case baustein.jubi
                    If Not rgFlukJubi Then Return 0
                Case baustein.beihilfe
                    If Not rgFlukBeih Then Return 0
            End Select

            If rgDegressiv Then

                If rgPUCBewertung <> PUC.CSCEintritt And rgPUCBewertung <> PUC.CSCZusage Then
                    mntelZ = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                Else
                    mntelZ = mntelVektorCSCJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                End If
            End If

            Ax2(alter) = fn_Ax2ZV(rui, rechnungsZinsSatz, alter, DD, ersatzzins, f_i_sigma_t, mntelZ)

            handleFluktuationIRZV = Ax2(alter)
        Else
            handleFluktuationIRZV = 0
        End If
    End Function

    ''' <summary>
    ''' Like fn_Ax2, but vi and the ersatzZins entry are taken at each loop age xx, while
    ''' fn_axai_kellerZV receives the whole arrays.
    ''' </summary>
    Private Function fn_Ax2ZV(ByVal rui As Single(,), ByVal zins As Single(), ByVal X As Integer, ByVal DD As Double, ByVal ersatzZins As Double(), ByVal f_i_sigma_t As Double, ByVal degVektor() As Double) As Single

        Dim summe As Double
        Dim deg As Double = 1
        Dim erster, zweiter, dritter As Double
        Dim xx As Integer

        For xx = X To glob_z - 1

            If degVektor IsNot Nothing AndAlso degVektor(xx) > 0 Then
                deg = degVektor(xx)
            Else : deg = 1
            End If
            Dim vi = vmb.vi(zins(xx))
            erster = rui(xx, xx) * vi ^ 0.5 * t2(xx) * fn_axai_1_2_keller(xx, ersatzZins(xx), f_i_sigma_t) * deg
            zweiter = t1(xx) * vi * fn_axai_kellerZV(xx, X, DD, rui, zins, ersatzZins, f_i_sigma_t, degVektor)
            dritter = d.dxaDach(xx) * fluktuation.s(xx) * (erster + zweiter)
            summe += dritter
        Next
        fn_Ax2ZV = CSng(summe / F_BWx(X + DD, d.dxaDach(X), d.dxaDach(X + 1)))

    End Function

    ''' <summary>
    ''' Like fn_axai_keller on the Orig tables, but passes the full rate arrays to vmbZV.Dxai_n.
    ''' </summary>
    Private Function fn_axai_kellerZV(u As Integer, X As Integer, DD As Double, Rui As Single(,), rechnungszins As Single(), ersatzzins As Double(), f_i_sigma_t As Double, degVektor As Double()) As Double
        'Titel: Leistungsbarwertformel fuer Fluktuation IR
        Dim summe, tmp As Double
        'schalten auf ORIG
        switchToOrig()
        For i = u + 1 To glob_z - 1
            If degVektor Is Nothing Then
                summe += Rui(u, i) * vmbZV.Dxai_n(i, rechnungszins, ersatzzins, f_i_sigma_t)
            Else
                summe += Rui(u, i) * degVektor(u) * vmbZV.Dxai_n(i, rechnungszins, ersatzzins, f_i_sigma_t)
            End If

        Next
        tmp = summe / F_BWx((X + DD), d.dxa(u + 1), d.dxa(u + 2))
        switchToDach()
        fn_axai_kellerZV = tmp
    End Function

    ''' <summary>
    ''' ZV form of handleFluktuationHR, cached in the shared Ax3(alter).
    ''' </summary>
    Friend Function handleFluktuationHRZV(rechnungsZinsSatz As Single(), alter As Integer, DD As Single, ersatzzins As Double(), f_i_sigma_t As Double, vektorart As Integer, stichtag As Date) As Double

        Dim mntelZ() As Double = Nothing
        If useFluktuation Then
            If useLinearFluktuation Then Return 0

            Select Case berechnung
                Case baustein.NIX, baustein.ATZ
                    Return 0
                Case baustein.rente
                    If Not rgFlukPension Then Return 0
                Case baustein.jubi
                    If Not rgFlukJubi Then Return 0
                Case baustein.beihilfe
                    If Not rgFlukBeih Then Return 0
            End Select

            If rgDegressiv Then
                If rgPUCBewertung <> PUC.CSCEintritt And rgPUCBewertung <> PUC.CSCZusage Then
                    mntelZ = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                Else
                    mntelZ = mntelVektorCSCJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, stichtag.Year, startDatDegressiv)
                End If
            Else
                mntelZ = Nothing
            End If
            Ax3(alter) = fn_Ax3ZV(ruw, ruiw, rurw, rechnungsZinsSatz, alter, DD, ersatzzins, f_i_sigma_t, mntelZ)

            handleFluktuationHRZV = Ax3(alter)
        Else
            handleFluktuationHRZV = 0
        End If
    End Function

    ''' <summary>
    ''' Like fn_Ax3, but uses fn_ax3_p1ZV, which reads the rates at each age u.
    ''' </summary>
    Private Function fn_Ax3ZV(ByVal ruw(,) As Single, ByVal ruiw(,) As Single, ByVal rurw() As Single, ByVal zins As Single(), ByVal X As Integer, ByVal DD As Double, ByVal ersatzZins As Double(), ByVal f_i_sigma_t As Double, ByVal degVektor() As Double) As Single

        Dim temp As Double
        Dim summe As Double
        Dim xx As Integer

        Dim vi = vmb.vi(zins(X))
        For xx = X To glob_z - 1
            temp = d.dxaDach(xx) * fluktuation.s(xx) * fn_ax3_p1ZV(xx, ruw, ruiw, rurw, zins, X, DD, ersatzZins, f_i_sigma_t, degVektor)
            summe += temp
        Next
        fn_Ax3ZV = CSng(summe / F_BWx(X + DD, d.dxaDach(X), d.dxaDach(X + 1)))

    End Function

    ''' <summary>
    ''' Like fn_ax3_p1, with vi and the ersatzZins entry taken at age u.
    ''' </summary>
    Private Function fn_ax3_p1ZV(u As Integer, ruw(,) As Single, ruiw(,) As Single, rurw() As Single, zins As Single(), X As Integer, DD As Double, ersatzZins As Double(), f_i_sigma_t As Double, degVektor As Double()) As Single
        Dim vi = vmb.vi(zins(u))
        Dim erster, zweiter, dritter As Double
        If degVektor Is Nothing Then
            erster = ruw(u, u) * t3(u) * fn_Dxrw_FL_Keller(u, ersatzZins(u), f_i_sigma_t)
            zweiter = ruiw(u, u) * t2(u) * t4(u) * fn_Dxrw_FL_Keller(u, ersatzZins(u), f_i_sigma_t)
            dritter = t1(u) * vi / d.dxaOrig(u + 1) * fn_ax3_p2ZV(u, ruw, ruiw, rurw, zins, X, DD, ersatzZins, f_i_sigma_t)
        Else
            erster = ruw(u, u) * t3(u) * fn_Dxrw_FL_Keller(u, ersatzZins(u), f_i_sigma_t) * degVektor(u)
            zweiter = ruiw(u, u) * t2(u) * t4(u) * fn_Dxrw_FL_Keller(u, ersatzZins(u), f_i_sigma_t) * degVektor(u)
            dritter = t1(u) * vi / d.dxaOrig(u + 1) * fn_ax3_p2ZV(u, ruw, ruiw, rurw, zins, X, DD, ersatzZins, f_i_sigma_t) * degVektor(u)
        End If

        fn_ax3_p1ZV = CSng(erster + zweiter + dritter)
    End Function

    ''' <summary>
    ''' Like fn_ax3_p2. The Dxaaw term gets the rate arrays with the ersatzZins entry at ii, the
    ''' Dxaiw term gets the ersatzZins entry at ii, and the tail term gets the full ersatzZins
    ''' array.
    ''' </summary>
    Private Function fn_ax3_p2ZV(u As Integer, ruw(,) As Single, ruiw(,) As Single, rurw() As Single, zins As Single(), X As Integer, DD As Double, ersatzZins As Double(), f_i_sigma_t As Double) As Single
        Dim erster, zweiter, dritter, summe As Double
        For ii = u + 1 To glob_z - 1
            erster = ruw(u, ii) * fn_DxaawKellerZV(ii, zins, ersatzZins, f_i_sigma_t)
            zweiter = ruiw(u, ii) * fn_DxaiwKeller(ii, ersatzZins(ii), f_i_sigma_t)
            summe += erster + zweiter
        Next

        dritter = d.dxaOrig(glob_z) * rurw(u) * fn_axrwKellerZV(glob_z, ersatzZins, f_i_sigma_t)
        fn_ax3_p2ZV = CSng(dritter + summe)
    End Function

    Private Function fn_DxaawKellerZV(X As Integer, rechnungszins As Single(), ersatzzins As Double(), f_i_sigma_t As Double) As Single
        switchToOrig()
        fn_DxaawKellerZV = CSng(vmbZV.fn_Dxaaw(X, rechnungszins, ersatzzins(X), f_i_sigma_t))
        switchToDach()
    End Function
    Private Function fn_axrwKellerZV(X As Integer, ersatzzins As Double(), f_i_sigma_t As Double) As Single
        switchToOrig()
        fn_axrwKellerZV = CSng(vmbZV.fn_axrw(X, ersatzzins, f_i_sigma_t))
        switchToDach()
    End Function

#End Region

End Module

' Builds actuarial commutation vectors and annuity factors for active members and pensioners, plus
' related part-time factors and table loading. The core chain is V_lx → V_Dx → V_Nx → V_ax:
' survivors from one or more decrement arrays, then discounted values Dx = lx·v^age, then backward
' sums Nx, then ax = Nx/Dx. The V_* and F_* builders fill their decrement arrays from qx (or from
' QY) up to getEndAktiv or rgEndRentner and run this chain over that age range. Several functions
' read Dt.Dxi and Dt.dxa, so the module field d must be filled before they run. QY must be filled
' by evtl_lade_partnertafel before F_ayw or V_ayw read QY.qxw.
Imports HPR6.PrAllg

Partial Module vmb
    ' Die Kommutationswerte, die getKommBW in d ablegt.
    Friend ReadOnly Property Dt As DD
        Get
            ' Inside fn_K_TZ the parameter d hides this field, so there d is the Double argument,
            ' not these values.
            Return d
        End Get
    End Property
#Region "Versorgungsbezeichnungen"
#End Region


#Region "Mathematische Kommutationswerte"

#End Region

    ''' <summary>
    ''' Temporary annuity-due for actives at age X. It runs on qx.qxaa and qx.IX up to endaktiv,
    ''' with fluktuation.s as a third decrement. Because Nx(endaktiv) is seeded with 0, ax(endaktiv)
    ''' is 0, and any X above endaktiv also returns 0.
    ''' </summary>
    Private Function F_axza(ByVal X As Integer, ByVal Zins As Single, ByVal endaktiv As Integer, ByVal endrentner As Integer) As Double
        Dim lxa(), Dxa(), Nxa(), axa() As Double
        ' Entries past endaktiv stay 0. V_lx only reads indices below endaktiv anyway.
        Dim qxa(rgEndRentner + 1) As Double
        Dim IXa(rgEndRentner + 1) As Double
        Dim i As Integer
        For i = 0 To endaktiv
            qxa(i) = qx.qxaa(i)
            IXa(i) = qx.IX(i)
        Next
        lxa = V_lx(rgEndRentner + 1, BeginAktiv, endaktiv, qxa, IXa, 1.0E+05, fluktuation.s)
        Dxa = V_Dx(rgEndRentner + 1, BeginAktiv, endaktiv, lxa, Zins)
        Nxa = V_Nx(rgEndRentner + 1, BeginAktiv, endaktiv, Dxa, 0)
        axa = V_ax(rgEndRentner + 1, BeginAktiv, endaktiv, Dxa, Nxa)
        F_axza = axa(X)
    End Function
    ''' <summary>
    ''' Gives ax = Nx/Dx for ages u..o; every other index stays 0. Example: Dx(60)=50 and Nx(60)=600
    ''' give ax(60)=12. An age whose Dx is exactly 0 gets 0, so there is no division by zero.
    ''' </summary>
    Friend Function V_ax(ByVal og As Integer, ByVal u As Integer, ByVal o As Integer, ByVal Dx() As Double, ByVal Nx() As Double) As Double()
        Dim ax(og) As Double, i As Integer
        For i = u To o
            If Dx(i) = 0 Then
                ax(i) = 0
            Else
                ax(i) = Nx(i) / Dx(i)
            End If
        Next i
        V_ax = ax
    End Function

    ''' <summary>
    ''' Backward sum of Dx with a caller-given closing value at o. Nx(o) is stw, not Dx(o). Example:
    ''' u=63, o=65, Dx(63)=10, Dx(64)=9, stw=0 gives Nx(64)=9 and Nx(63)=19. Passing another table's
    ''' D value as stw chains that table on after age o.
    ''' </summary>
    Friend Function V_Nx(ByVal og As Integer, ByVal u As Integer, ByVal o As Integer, ByVal Dx() As Double, ByVal stw As Double) As Double()
        Dim Nx(og) As Double
        Dim i As Integer

        Nx(o) = stw

        For i = o - 1 To u Step -1
            Nx(i) = Dx(i) + Nx(i + 1)
        Next
        V_Nx = Nx
    End Function

    ''' <summary>
    ''' Survivor vector starting at stw at age u. Each step multiplies by one minus the summed rates
    ''' at the earlier age. Example: 100000 with q=0.01 and i=0.005 gives 98500. Entries above o and
    ''' below u stay 0.
    ''' </summary>
    Friend Function V_lx(ByVal og As Integer, ByVal u As Integer, ByVal o As Integer, ByVal q() As Double, ByVal i() As Double, ByVal stw As Double, ByVal s() As Single) As Double()
        Dim lx(og) As Double
        Dim e As Integer
        lx(u) = stw
        For e = u To o - 1
            ' The third decrement s counts only when fluctuation is switched on and the ORIG mode
            ' is off.
            If useFluktuation And Not useORIG Then
                lx(e + 1) = lx(e) * (1 - q(e) - i(e) - s(e))
            Else
                lx(e + 1) = lx(e) * (1 - q(e) - i(e))
            End If
        Next
        V_lx = lx
    End Function

    ''' <summary>
    ''' Discounts by the absolute age, not by the years since u. Example: Zins=0.05 and i=2 give
    ''' lx·0.907. Ratios such as Nx/Dx are unaffected by this because the factors cancel.
    ''' </summary>
    Private Function V_Dx(ByVal og As Integer, ByVal u As Integer, ByVal o As Integer, ByVal lx() As Double, ByVal Zins As Single) As Double()
        Dim Dx(og) As Double
        Dim i As Integer

        For i = u To o
            Dx(i) = lx(i) * vi(Zins) ^ i
        Next
        V_Dx = Dx
    End Function

    ''' <summary>
    ''' One-year discount factor. Example: Zins=0.06 gives about 0.9434.
    ''' </summary>
    Friend Function vi(ByVal Zins As Single) As Double
        vi = 1 / (1 + Zins)
    End Function

    ''' <summary>
    ''' Returns a reduction factor per age 0..115. Each factor is the ratio of credited years
    ''' (nenner) to elapsed years since x1 (zähler). ktab must have at least 117 entries when
    ''' kuerzWegenTeilzeit is set. A table value of -1 means the age adds nothing to the shortfall.
    ''' </summary>
    Friend Function fn_K_TZ(ByVal x1 As Double, ByVal d As Double, ByVal ktab() As Double, ByVal kuerz_eak As Boolean, ByVal kuerzWegenTeilzeit As Boolean) As Double()

        Dim lx_aktiv(115) As Double, kgueltig_aktiv As Boolean
        Dim j As Integer
        Dim zähler(115) As Double
        Dim nenner(115) As Double
        Dim Tz_Faktor(115) As Double
        Dim fakty As Boolean
        Dim Tz_FaktorChangeAt0(116) As Double

        fakty = False
        For j = 0 To 116
            If kuerzWegenTeilzeit = False Then
                Tz_FaktorChangeAt0(j) = -1
            Else
                Tz_FaktorChangeAt0(j) = ktab(j)
            End If
        Next

        ' Former actives: ages after leaving get table value 0, a full missing year, unless
        ' treated as already pro rata or degressive. If entry and leaving fall in the same whole
        ' age, the first age after leaving instead gets the served months divided by 12.
        If buf_sd_dv = "ehem. Aktive(r)" Then
            If kuerz_eak = True Then
                If GZ(f_Alter(buf_gebdat, buf_sd_abgdat, "O")) = GZ(f_Alter(buf_gebdat, buf_eintritt, "O")) Then
                    fakty = True
                    kgueltig_aktiv = False
                End If
                If IsDate(buf_sd_abgdat) Then
                    For j = GZ(f_Alter(buf_gebdat, buf_sd_abgdat, "O")) + 1 To getEndAktiv()
                        If bufEhemAktSchonRatierlich = False Or buf_sd_versregel = "Beamtenversorgung" Then
                            If Not rgDegressiv Then Tz_FaktorChangeAt0(j) = 0
                        End If
                        If fakty = True Then
                            If kgueltig_aktiv = False Then
                                kgueltig_aktiv = True
                                Tz_FaktorChangeAt0(j) = DateDiff(DateInterval.Month, CDate(buf_eintritt), CDate(buf_sd_abgdat)) / 12
                            End If
                        End If
                    Next j
                End If
            End If
        End If

        ' lx_aktiv accumulates the shortfall, 1 minus the table value, over all ages with a value
        ' of at least 0. At the end age only the share (1-d) of that year counts.
        If Tz_FaktorChangeAt0(0) >= 0 Then lx_aktiv(0) = 1 - Tz_FaktorChangeAt0(0)
        For j = 1 To 115
            If Tz_FaktorChangeAt0(j) >= 0 Then
                If j = getEndAktiv() Then
                    lx_aktiv(j) = lx_aktiv(j - 1) + (1 - Tz_FaktorChangeAt0(j)) * (1 - d)
                Else
                    lx_aktiv(j) = lx_aktiv(j - 1) + (1 - Tz_FaktorChangeAt0(j))
                End If
            Else
                lx_aktiv(j) = lx_aktiv(j - 1)
            End If
        Next

        ' zähler is the time from x1 to age j plus d, limited to 0..(getEndAktiv-x1). Example:
        ' x1=40, d=0.5, end age 65, j=50 gives zähler=10.5. With lx_aktiv(50)=2, nenner is 8.5 and
        ' the factor is about 0.81.
        For j = minimum2(x1, 18) To 115
            zähler(j) = minimum2(maximum(j + d - x1, 0), getEndAktiv - x1)

            If j <= getEndAktiv Then
                nenner(j) = zähler(j) - lx_aktiv(j)
            Else
                nenner(j) = zähler(j) - lx_aktiv(getEndAktiv)
            End If
            ' A shortfall larger than the elapsed time would make nenner negative, so it is
            ' floored at 0.
            If nenner(j) < 0 Then nenner(j) = 0

        Next j

        For j = 0 To 115
            If zähler(j) > 0 Then
                ' Only Beamtenversorgung gets a factor per age. The three other rules use the
                ' end-age factor for every age. Any other rule leaves 0.
                Select Case buf_sd_versregel
                    Case "Beamtenversorgung"
                        If Not (buf_sd_dv = "Aktive(r)" Or
                                buf_sd_dv = "ehem. Aktive(r)" Or
                                buf_sd_dv = "Beamte auf Zeit") Then
                            MsgBox("interner Fehler")
                            Exit For

                        End If
                        Tz_Faktor(j) = nenner(j) / zähler(j)
                    Case "Dynamik", "Kapitalzusage", "Gehaltsabhängig"
                        Tz_Faktor(j) = nenner(getEndAktiv) / zähler(getEndAktiv)
                End Select
            Else
                ' With zähler 0, the factor is 0 unless nenner is nonzero. Ages below the loop
                ' start always have both at 0.
                If nenner(j) = 0 Then
                    Tz_Faktor(j) = 0
                Else
                    Tz_Faktor(j) = 1
                End If
            End If
        Next j
        'korr. 160105
        If Tz_Faktor(x1) = 0 AndAlso lx_aktiv(x1) <= 0 Then Tz_Faktor(x1) = 1

        fn_K_TZ = Tz_Faktor

        ' If no factor in ages 20..75 is positive, the loop ends with j=76, and that age decides
        ' the warning.
        If GlobalVars.isEntwUmgebung Then
            For j = 20 To 75
                If Tz_Faktor(j) > 0 Then Exit For
            Next
            If Tz_Faktor(j) = 0 Then
                MsgBox("KTZ ist 0", vbCritical)
            End If
        End If
    End Function

    ''' <summary>
    ''' Annual amount for the given rule: fn_g_a, with the salary source taken from the buffer,
    ''' multiplied by the number of pensions.
    ''' </summary>
    Friend Function F_JG_A_GRV(ByVal art As String) As Double
        Dim ja As Double
        ja = fn_g_a(art, buf_besold_aus_laufbahn, True) * buf_anz_renten
        F_JG_A_GRV = ja
    End Function

    ''' <summary>
    ''' Pension annuity at age X adjusted by the kt term. With gleichmäßig timing, the plain a.axr
    ''' value minus kt at the substitute rate. Otherwise a.axr scaled by f_i_sigma_t, minus kt at
    ''' the valuation rate divided by (1+sigma). Negative results become 0 only when isRtModified().
    ''' </summary>
    Friend Function fn_axr12(ByVal X As Integer, ByVal rechnungszins As Single, ByVal ersatzzins As Double,
                             ByVal anzzahlungen As Integer, ByVal sigma As Double, ByVal f_i_sigma_t As Double) As Double
        If rgRenDynZeitPunkt = "gleichmäßig" Then
            fn_axr12 = a.axr(X) - kt(ersatzzins, anzzahlungen)
        Else
            fn_axr12 = a.axr(X) * f_i_sigma_t - kt(rechnungszins, anzzahlungen) / (1 + sigma)
        End If
        If isRtModified() AndAlso fn_axr12 < 0 Then fn_axr12 = 0
    End Function

    ''' <summary>
    ''' Annuity from summed Fn_Dxrw values from X to rgEndRentner, divided by F_Dxr(X). In joint
    ''' mode it delegates to the two-life version with partner age X - glob_Diff_x_y. For X above
    ''' rgEndRentner the sum is empty and the result is 0.
    ''' </summary>
    Friend Function fn_axrw(ByVal X As Integer, ByVal ersatzzins As Single, ByVal f_i_sigma_t As Double) As Double
        If glob_Indxy = True Then
            fn_axrw = fn_axyrw(X, X - glob_Diff_x_y, ersatzzins, f_i_sigma_t)
        Else
            Dim Zähl As Double
            Dim nenn As Double
            Dim i As Integer
            For i = 0 To rgEndRentner - X
                Zähl = Zähl + Fn_Dxrw(X + i, ersatzzins, f_i_sigma_t)
            Next
            nenn = F_Dxr(X, ersatzzins)
            ' A zero denominator returns 0 only under isRtModified(). Otherwise the division goes
            ' ahead.
            If isRtModified() AndAlso nenn = 0.0 Then Return 0
            fn_axrw = Zähl / nenn
        End If
    End Function

    ''' <summary>
    ''' Value of a benefit on death, with deaths discounted half a year. In the pensioner phase,
    ''' Dx·qxg·v^0.5 is summed backwards from rgEndRentner to getEndAktiv and divided by Dx. Below
    ''' the end age, the sum continues with Dt.Dxi and qxi. Its seed is the end-age value converted
    ''' by F_Dxi(getEndAktiv), so both phases add up in the same D scale.
    ''' </summary>
    Private Function fn_axiS(ByVal X As Integer, ByVal Zins As Single) As Double
        Dim lxa(), Dxa() As Double, Sx(rgEndRentner) As Double
        Dim qxa(rgEndRentner) As Double, qxw2(rgEndRentner) As Single
        Dim IXa(rgEndRentner) As Double
        Dim Nxa(rgEndRentner) As Double
        Dim ZählförD As Double, SumAkTt(rgEndRentner) As Double, j As Integer
        For j = BeginAktiv To rgEndRentner
            qxa(j) = qx.qxg(j)
            IXa(j) = 0 'mit Storno
            qxw2(j) = 0 'ohne Storno
        Next
        ' lx starts at 100000 at getEndAktiv. Only the ratio Sx/Dx is used, so the start value
        ' cancels.
        lxa = V_lx(rgEndRentner, getEndAktiv, rgEndRentner, qxa, IXa, 100000.0#, qxw2)
        Dxa = V_Dx(rgEndRentner, getEndAktiv, rgEndRentner, lxa, Zins)
        ZählförD = 0
        For j = rgEndRentner To getEndAktiv Step -1 'Dt könnte für Beiträge vordistiniert sein. Daher diese Bedingung
            Nxa(j) = Dxa(j) * qx.qxg(j) * vi(Zins) ^ 0.5
            ZählförD = ZählförD + Nxa(j)
            Sx(j) = ZählförD
            SumAkTt(j) = Sx(j) / Dxa(j)
        Next j
        ZählförD = 0
        ZählförD = F_Dxi(getEndAktiv, Zins) * SumAkTt(getEndAktiv)
        Sx(getEndAktiv) = ZählförD
        For j = getEndAktiv - 1 To BeginAktiv Step -1
            Nxa(j) = Dt.Dxi(j) * qx.qxi(j) * vi(Zins) ^ 0.5
            ZählförD = ZählförD + Nxa(j)
            Sx(j) = ZählförD
            SumAkTt(j) = Sx(j) / Dt.Dxi(j)
        Next j

        fn_axiS = SumAkTt(X)
    End Function

    ''' <summary>
    ''' Linear interpolation between two present values, weighted by X - GZ(X). A weight of 0
    ''' returns BWu, and a weight of 1 returns BWo.
    ''' </summary>
    Friend Function F_BWx(ByVal X As Double, ByVal BWu As Double, ByVal BWo As Double) As Double
        Dim i As Double
        Dim ret As Double

        i = X - GZ(X)
        ret = BWu + (BWo - BWu) * i

        F_BWx = ret

    End Function


    ''' <summary>
    ''' Same backward death-benefit sum as in fn_axiS, but over the active ages only. It uses Dt.dxa
    ''' and qx.IX, with each age weighted by Sterb_Anw. Ages outside BeginAktiv..getEndAktiv-1
    ''' return 0.
    ''' </summary>
    Private Function F_axaiE(ByVal X As Integer, ByVal Zins As Single, ByVal Sterb_Anw() As Double) As Double
        Dim Nxa(rgEndRentner) As Double
        Dim Sx(rgEndRentner) As Double, SumAkTt(rgEndRentner) As Double, j As Integer, Zählförd As Double
        For j = getEndAktiv - 1 To BeginAktiv Step -1
            Nxa(j) = Dt.dxa(j) * qx.IX(j) * vi(Zins) ^ 0.5
            Zählförd = Zählförd + Sterb_Anw(j) * Nxa(j)
            Sx(j) = Zählförd
            SumAkTt(j) = Sx(j) / Dt.dxa(j)
        Next j

        F_axaiE = SumAkTt(X)
    End Function
    ''' <summary>
    ''' Identical to F_axaiE except that qx.qxaa replaces qx.IX.
    ''' </summary>
    Private Function F_axaaS(ByVal X As Integer, ByVal Zins As Single, ByVal Sterb_Anw() As Double) As Double
        Dim Nxa(rgEndRentner) As Double
        Dim Sx(rgEndRentner) As Double, SumAkTt(rgEndRentner) As Double, j As Integer, Zählförd As Double
        For j = getEndAktiv - 1 To BeginAktiv Step -1
            Nxa(j) = Dt.dxa(j) * qx.qxaa(j) * vi(Zins) ^ 0.5
            Zählförd = Zählförd + Sterb_Anw(j) * Nxa(j)
            Sx(j) = Zählförd
            SumAkTt(j) = Sx(j) / Dt.dxa(j)
        Next j

        F_axaaS = SumAkTt(X)
    End Function

    ''' <summary>
    ''' Deferred part: the fn_axr12 value at age z, discounted back to X by Dxi(z)/Dxi(X).
    ''' </summary>
    Friend Function fn_zaxiA12(ByVal X As Integer, ByVal z As Integer, ByVal rechnungszins As Single, ByVal ersatzzins As Double, ByVal anzzahlungen As Integer, ByVal sigma As Double, ByVal f_i_sigma_t As Double) As Double
        fn_zaxiA12 = fn_axr12(z, rechnungszins, ersatzzins, anzzahlungen, sigma, f_i_sigma_t) * Dt.Dxi(z) / Dt.Dxi(X)
    End Function

    ''' <summary>
    ''' Total annuity: the temporary part up to the end age plus the part deferred from z.
    ''' </summary>
    Friend Function fn_axi12(ByVal X As Integer, ByVal z As Integer, ByVal rechnungszins As Single, ByVal ersatzzins As Double, ByVal anzzahlungen As Integer, ByVal sigma As Double, ByVal f_i_sigma_t As Double) As Double
        fn_axi12 = fn_axzi12(X, rechnungszins, ersatzzins, anzzahlungen, sigma, f_i_sigma_t) + fn_zaxiA12(X, z, rechnungszins, ersatzzins, anzzahlungen, sigma, f_i_sigma_t)
    End Function

    ''' <summary>
    ''' Temporary annuity to the end age. The kt correction applies only to the payments before that
    ''' age. Example: Dxi(end)/Dxi(X)=0.4 keeps 0.6 of the correction.
    ''' </summary>
    Friend Function fn_axzi12(ByVal X As Integer, ByVal rechnungszins As Single, ByVal ersatzzins As Double,
                              ByVal anzzahlungen As Integer, ByVal sigma As Double,
                              ByVal f_i_sigma_t As Double) As Double
        If rgRenDynZeitPunkt = "gleichmäßig" Then
            fn_axzi12 = a.axzi(X) - kt(ersatzzins, anzzahlungen) * (1 - Dt.Dxi(getEndAktiv) / Dt.Dxi(X))
        Else
            fn_axzi12 = a.axzi(X) * f_i_sigma_t - kt(rechnungszins, anzzahlungen) / (1 + sigma) * (1 - Dt.Dxi(getEndAktiv) / Dt.Dxi(X))
        End If
    End Function

    ''' <summary>
    ''' Sums Fn_Dxiw from X to getEndAktiv-1. When irhbl is set, it adds the pension from the end
    ''' age valued with fn_axrw, then divides everything by Dt.Dxi(X). Joint mode delegates to the
    ''' two-life version.
    ''' </summary>
    Private Function fn_axiw(ByVal X As Integer, ByVal ersatzzins As Double, ByVal f_i_sigma_t As Double, Optional ByVal irhbl As Boolean = True) As Double

        If glob_Indxy = True Then
            Return fn_axyiw(X, X - glob_Diff_x_y, ersatzzins, f_i_sigma_t)
        End If
        Dim Zähl As Double
        Dim i As Integer
        For i = 0 To getEndAktiv - X - 1
            Zähl = Zähl + Fn_Dxiw(X + i, ersatzzins, f_i_sigma_t)
        Next
        If irhbl Then Zähl = Zähl + Dt.Dxi(getEndAktiv) * fn_axrw(getEndAktiv, ersatzzins, f_i_sigma_t)

        Return Zähl / Dt.Dxi(X)

    End Function

    ''' <summary>
    ''' Same pattern as fn_axr12, but based on F_axw and without the zero floor.
    ''' </summary>
    Friend Function fn_axw12(ByVal X As Integer, ByVal rechnungszins As Single, ByVal ersatzzins As Double, ByVal anzzahlungen As Integer, ByVal sigma As Double, ByVal f_i_sigma_t As Double) As Double
        If rgRenDynZeitPunkt = "gleichmäßig" Then
            fn_axw12 = F_axw(X, ersatzzins) - kt(ersatzzins, anzzahlungen)
        Else
            fn_axw12 = F_axw(X, ersatzzins) * f_i_sigma_t - kt(rechnungszins, anzzahlungen) / (1 + sigma)
        End If
    End Function

    ''' <summary>
    ''' Annuity-certain (1-v^n)/(1-v) for n = endWaisen - i - DD, never below 1. Example: rate 0.05
    ''' and n=3 give about 2.859. At zero rate n is returned without the floor.
    ''' </summary>
    Private Function fn_az(ByVal ersatzzins As Double, ByVal i As Integer, ByVal DD As Double) As Double
        If ersatzzins = 0 Then
            Return (endWaisen - i) - DD
        Else
            Return maximum((1 - (1 / (1 + ersatzzins)) ^ (endWaisen - i - DD)) / (1 - 1 / (1 + ersatzzins)), 1)
        End If
    End Function

    Friend Function F_AlterVT(ByVal a As Date, ByVal b As Date) As Double
        '31.12.92 - 30.1.92 müsste rauskommen: 1
        'Monate rechnen wie bbezUeberleitung
        Dim c As Double
        Dim d As Double
        Dim e As Double
        ' The constant equals the month weight plus the day weight, so 1 January maps to the plain
        ' year.
        c = Year(a) + Month(a) * 0.0833334 + a.Day * 0.0027777 + (-0.0861111)
        d = Year(b) + Month(b) * 0.0833334 + b.Day * 0.0027777 + (-0.0861111)
        ' Truncates to six decimals, then rounds half up. Example: 1 Jan to 1 Jul gives 0.5000004,
        ' which becomes 0.5 and then 1. Five months give 0.416667, which becomes 0.
        e = Int(Int((d - c) * 1000000) / 1000000 + 0.5)
        Return e
    End Function

    ''' <summary>
    ''' Pensioner Dx from the end age onward, with qx.qxr as the only nonzero decrement. The lx
    ''' start is F_Dxg(getEndAktiv)/v^getEndAktiv, so Dx at the end age equals F_Dxg there and the
    ''' two phases join without a jump.
    ''' </summary>
    Private Function V_Dxr(ByVal Zins As Single) As Double()
        Dim lxa() As Double, i As Integer
        Dim qxa(rgEndRentner) As Double, qxw2(rgEndRentner) As Double
        Dim IXa(rgEndRentner) As Single
        For i = 0 To rgEndRentner
            qxa(i) = qx.qxr(i)
            IXa(i) = 0 'mit Storno
            qxw2(i) = 0 'ohne Storno
        Next
        lxa = V_lx(rgEndRentner, getEndAktiv, rgEndRentner, qxa, qxw2, F_Dxg(getEndAktiv, Zins) / vi(Zins) ^ getEndAktiv, IXa)

        Return V_Dx(rgEndRentner, getEndAktiv, rgEndRentner, lxa, Zins)

    End Function

    ''' <summary>
    ''' Loads table values into QY for the year derived from the birth year and X - qx.yx(X),
    ''' counted from rgRTStartJahr.
    ''' </summary>
    Friend Sub evtl_lade_partnertafel(X As Integer)
        Dim sexp As Integer
        Dim prfx As String
        Dim rel_TafelJahr As Integer
        Dim q As Integer
        Static bufs As Integer
        Static bufal As Integer
        Dim piktreuEnd As Integer
        Dim x10w As Decimal
        Dim bDieseThrEinmalModif As Boolean   'um nicht mehrfach pro Schablone modifiziert zu verwenden.
        Dim ybh As Integer
        Dim qua As Integer

        bDieseThrEinmalModif = False

        piktreuEnd = rgRTEndeProjektion - rgRTStartJahr
        If buf_geschlecht = 1 Then
            sexp = 0
            prfx = "m"
        Else
            sexp = 1
            prfx = "w"
        End If

        ybh = Year(buf_gebdat)

        rel_TafelJahr = ybh + (X - qx.yx(X)) - rgRTStartJahr
        ' The year offset is clamped to 0..piktreuEnd. Hitting the upper bound sets
        ' labModRtProjektionsEnde.
        If rel_TafelJahr < 0 Then
            rel_TafelJahr = 0
        ElseIf rel_TafelJahr > piktreuEnd Then
            rel_TafelJahr = piktreuEnd
            labModRtProjektionsEnde = True
        End If

        ' The static cache holds only sex and year offset. A call with the same pair is skipped
        ' unless glob_ptab_initial is True. Both statics start at 0, so the first load for sex 0
        ' and offset 0 needs that flag.
        If sexp = bufs AndAlso rel_TafelJahr = bufal Then
            If glob_ptab_initial = False Then
                Exit Sub
            End If
        End If

        bufs = sexp
        bufal = rel_TafelJahr
        glob_ptab_initial = False
        Select Case rgRichtTafel
            Case "Heubeck2018G"
                lade_heubecktafeln2018(ybh + (X - qx.yx(X)), sexp)
                ' Copies columns 6, 0 and 1 into QY.qxw, qxr and qxi for ages 20..115.
                For q = 0 To 95
                    QY.qxw(q + 20) = heubtab2018(sexp, rel_TafelJahr, q, 6)
                    ' When modification is active and the multiplier is not 1, qxw is scaled. Once
                    ' any scaled value exceeds 1, that age and every later age are set to 1,
                    ' because the flag stays set. Negative values become 0.
                    If Not rgRTmodqxw = 1 And GlobalVars.glob_RTModify = True Then
                        QY.qxw(q + 20) = QY.qxw(q + 20) * rgRTmodqxw
                        If QY.qxw(q + 20) > 1 Or bDieseThrEinmalModif Then
                            QY.qxw(q + 20) = 1
                            bDieseThrEinmalModif = True
                        ElseIf QY.qxw(q + 20) < 0 Then
                            QY.qxw(q + 20) = 0
                        End If
                    End If
                    QY.qxr(q + 20) = heubtab2018(sexp, rel_TafelJahr, q, 0)
                    QY.qxi(q + 20) = heubtab2018(sexp, rel_TafelJahr, q, 1)
                Next
            Case "Heubeck2005G"
                lade_heubecktafeln2005(ybh + (X - qx.yx(X)), sexp)
                ' This case fills only QY.qxw, for ages 20..116. qxr and qxi keep their earlier
                ' values.
                For q = 0 To 96
                    QY.qxw(q + 20) = heubtab2005(sexp, rel_TafelJahr, q, 6)
                    If Not rgRTmodqxw = 1 And GlobalVars.glob_RTModify = True Then
                        QY.qxw(q + 20) = QY.qxw(q + 20) * rgRTmodqxw
                        If QY.qxw(q + 20) > 1 Or bDieseThrEinmalModif Then
                            QY.qxw(q + 20) = 1
                            bDieseThrEinmalModif = True
                        ElseIf QY.qxw(q + 20) < 0 Then
                            QY.qxw(q + 20) = 0
                        End If

                        ' Under modification, ages above 110 are additionally capped by a
                        ' Projektion value. cPlus is used when the birth year plus q reaches 2005,
                        ' cMinus otherwise.
                        If rgRichtTafel = "Heubeck2005G" AndAlso q > 90 Then
                            qua = buf_gebdat.Year
                            Dim prz As Integer = qua + q
                            If prz >= 2005 Then
                                x10w = Projektion.cPlus(qua, q, prfx)
                            ElseIf prz < 2005 Then
                                x10w = Projektion.cMinus(qua, q, prfx)
                            End If
                            If x10w < QY.qxw(q + 20) Then
                                QY.qxw(q + 20) = x10w
                            End If

                        End If
                    End If
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Annuity from QY.qxw as the single decrement over BeginAktiv..rgEndRentner. The backward sum
    ''' is closed with F_Dyw at rgEndRentner. X above rgEndRentner is clamped to that age.
    ''' </summary>
    Private Function F_ayw(ByVal X As Integer, ByVal Zins As Single) As Double
        Static ayw() As Double
        If X > rgEndRentner Then X = rgEndRentner
        Dim lxa(), Dxa(), Nxa() As Double, i As Integer
        Dim qxa(rgEndRentner) As Double, qxw2(rgEndRentner) As Double
        Dim IXa(rgEndRentner) As Single
        For i = 0 To rgEndRentner
            qxa(i) = QY.qxw(i)
            IXa(i) = 0 'mit Storno
            qxw2(i) = 0 'ohne Storno
        Next
        lxa = V_lx(rgEndRentner, BeginAktiv, rgEndRentner, qxa, qxw2, 1.0E+05, IXa)
        Dxa = V_Dx(rgEndRentner, BeginAktiv, rgEndRentner, lxa, Zins)
        Nxa = V_Nx(rgEndRentner, BeginAktiv, rgEndRentner, Dxa, F_Dyw(rgEndRentner, Zins))
        ayw = V_ax(rgEndRentner, BeginAktiv, rgEndRentner, Dxa, Nxa)
        F_ayw = ayw(X)
    End Function

    ''' <summary>
    ''' Same computation as F_ayw, but returns the whole vector.
    ''' </summary>
    Private Function V_ayw(ByVal zins As Single) As Double()
        Dim lxa(), Dxa(), Nxa() As Double, i As Integer
        Dim qxa(rgEndRentner) As Double, qxw2(rgEndRentner) As Double
        Dim IXa(rgEndRentner) As Single
        For i = 0 To rgEndRentner
            qxa(i) = QY.qxw(i)
            IXa(i) = 0 'mit Storno
            qxw2(i) = 0 'ohne Storno
        Next
        lxa = V_lx(rgEndRentner, BeginAktiv, rgEndRentner, qxa, qxw2, 1.0E+05, IXa)
        Dxa = V_Dx(rgEndRentner, BeginAktiv, rgEndRentner, lxa, zins)
        Nxa = V_Nx(rgEndRentner, BeginAktiv, rgEndRentner, Dxa, F_Dyw(rgEndRentner, zins))
        V_ayw = V_ax(rgEndRentner, BeginAktiv, rgEndRentner, Dxa, Nxa)
    End Function

    ''' <summary>
    ''' Active Dx vector with qx.qxaa, qx.IX and the fluctuation decrement, built as in F_axza. Ages
    ''' past getEndAktiv are 0.
    ''' </summary>
    Private Function V_Dxa(ByVal Zins As Single) As Double()
        Dim lxa() As Double, i As Integer
        Dim qxa(rgEndRentner) As Double
        Dim IXa(rgEndRentner) As Double
        For i = 0 To getEndAktiv
            qxa(i) = qx.qxaa(i)
            IXa(i) = qx.IX(i)
        Next
        lxa = V_lx(rgEndRentner, BeginAktiv, getEndAktiv, qxa, IXa, 1.0E+05, fluktuation.s)
        V_Dxa = V_Dx(rgEndRentner, BeginAktiv, getEndAktiv, lxa, Zins)
    End Function

    ''' <summary>
    ''' Dx vector up to the end age with qx.qxg as the only decrement.
    ''' </summary>
    Private Function V_Dxg(ByVal Zins As Single) As Double()
        Dim lxa() As Double, i As Integer
        Dim qxa(rgEndRentner) As Double, qxw2(rgEndRentner) As Single
        Dim IXa(rgEndRentner) As Double
        For i = 0 To getEndAktiv
            qxa(i) = qx.qxg(i)
            IXa(i) = 0
            qxw2(i) = 0
        Next
        lxa = V_lx(rgEndRentner, BeginAktiv, getEndAktiv, qxa, IXa, 100000.0#, qxw2)
        V_Dxg = V_Dx(rgEndRentner, BeginAktiv, getEndAktiv, lxa, Zins)
    End Function
    ''' <summary>
    ''' Single survivor chain over all ages: qx.qxi up to the end age, qx.qxg after it. This keeps
    ''' Dxi continuous across the end age.
    ''' </summary>
    Private Function V_Dxi(ByVal Zins As Single) As Double()
        Dim lxa() As Double, i As Integer
        Dim qxa(rgEndRentner) As Double, qxw2(rgEndRentner) As Single
        Dim IXa(rgEndRentner) As Double
        For i = 0 To getEndAktiv
            qxa(i) = qx.qxi(i)
            IXa(i) = 0
            qxw2(i) = 0
        Next
        For i = getEndAktiv + 1 To rgEndRentner
            qxa(i) = qx.qxg(i)
            qxw2(i) = 0
        Next

        lxa = V_lx(rgEndRentner, BeginAktiv, rgEndRentner, qxa, IXa, 1.0E+05, qxw2)
        V_Dxi = V_Dx(rgEndRentner, BeginAktiv, rgEndRentner, lxa, Zins)
    End Function

    ''' <summary>
    ''' Temporary annuity with qx.qxi up to the end age. The zero closing value makes
    ''' ax(getEndAktiv)=0.
    ''' </summary>
    Private Function V_axzi(ByVal Zins As Single) As Double()
        Dim lxa(), Dxa() As Double, i As Integer
        Dim qxa(rgEndRentner) As Double, qxw2(rgEndRentner) As Single
        Dim IXa(rgEndRentner) As Double
        For i = 0 To getEndAktiv
            qxa(i) = qx.qxi(i)
            IXa(i) = 0
            qxw2(i) = 0
        Next
        lxa = V_lx(rgEndRentner, BeginAktiv, getEndAktiv, qxa, IXa, 1.0E+05, qxw2)
        Dxa = V_Dx(rgEndRentner, BeginAktiv, getEndAktiv, lxa, Zins)
        Dim Na() As Double
        Na = V_Nx(rgEndRentner, BeginAktiv, getEndAktiv, Dxa, 0.0#)
        Return V_ax(rgEndRentner, BeginAktiv, getEndAktiv, Dxa, Na)
    End Function
    ''' <summary>
    ''' Pensioner annuity on the same starting scale as V_Dxr, closed at rgEndRentner with F_Dxr
    ''' there.
    ''' </summary>
    Private Function V_axr(ByVal Zins As Single) As Double()
        Dim lxa(), Dxa() As Double, i As Integer
        Dim qxa(rgEndRentner) As Double, qxw2(rgEndRentner) As Double
        Dim IXa(rgEndRentner) As Single
        For i = 0 To rgEndRentner
            qxa(i) = qx.qxr(i)
            IXa(i) = 0
            qxw2(i) = 0
        Next
        lxa = V_lx(rgEndRentner, getEndAktiv, rgEndRentner, qxa, qxw2, F_Dxg(getEndAktiv, Zins) / vi(Zins) ^ getEndAktiv, IXa)
        Dxa = V_Dx(rgEndRentner, getEndAktiv, rgEndRentner, lxa, Zins)
        Dim Na() As Double
        Na = V_Nx(rgEndRentner, getEndAktiv, rgEndRentner, Dxa, F_Dxr(rgEndRentner, Zins))
        Return V_ax(rgEndRentner, getEndAktiv, rgEndRentner, Dxa, Na)

    End Function
    ''' <summary>
    ''' Vector form of fn_axiw with f_i_sigma_t fixed at 1 and irhbl on. Ages below BeginAktiv keep
    ''' Nx 0 before the deferred pension is added, so they receive only that deferred part.
    ''' </summary>
    Private Function V_axiw(ByVal Zins As Single) As Double()
        '161205 Neuberechnungsbats. Wenn Rentnerbestand sehr groß, dauert Durchlaufzeit 5 Minuten und mehr.
        Dim Nx(rgEndRentner), axa(rgEndRentner) As Double, i As Integer
        Nx(getEndAktiv) = 0
        For i = getEndAktiv - 1 To BeginAktiv Step -1
            Nx(i) = Nx(i + 1) + Fn_Dxiw(i, Zins, 1)
        Next
        For i = 0 To getEndAktiv
            Nx(i) = Nx(i) + Dt.Dxi(getEndAktiv) * fn_axrw(getEndAktiv, Zins, 1.0)
        Next
        For i = 0 To getEndAktiv
            axa(i) = Nx(i) / Dt.Dxi(i)
        Next
        Return axa
    End Function
    ''' <summary>
    ''' Vector form of fn_axiS. With abgek set, the pensioner phase is skipped. SumAkTt(getEndAktiv)
    ''' then stays 0, so only deaths before the end age count.
    ''' </summary>
    Private Function V_axiS(ByVal Zins As Single, ByVal abgek As Boolean) As Double()
        Dim lxa(), Dxa() As Double, Sx(rgEndRentner) As Double
        Dim QXa(rgEndRentner) As Double, qxw2(rgEndRentner) As Single
        Dim IXa(rgEndRentner) As Double
        Dim Nxa(rgEndRentner) As Double
        Dim ZählförD As Double, SumAkTt(rgEndRentner) As Double, i As Integer
        If Not abgek Then
            For i = 0 To rgEndRentner
                QXa(i) = qx.qxg(i)
                IXa(i) = 0
                qxw2(i) = 0
            Next
            lxa = V_lx(rgEndRentner, getEndAktiv, rgEndRentner, QXa, IXa, 100000.0#, qxw2)
            Dxa = V_Dx(rgEndRentner, getEndAktiv, rgEndRentner, lxa, Zins)
            ZählförD = 0
            For i = rgEndRentner To getEndAktiv Step -1
                Nxa(i) = Dxa(i) * qx.qxg(i) * vi(Zins) ^ 0.5
                ZählförD = ZählförD + Nxa(i)
                Sx(i) = ZählförD
                SumAkTt(i) = Sx(i) / Dxa(i)
            Next
        End If
        ZählförD = 0
        ZählförD = F_Dxi(getEndAktiv, Zins) * SumAkTt(getEndAktiv)
        Sx(getEndAktiv) = ZählförD
        For i = getEndAktiv - 1 To BeginAktiv Step -1
            Nxa(i) = Dt.Dxi(i) * qx.qxi(i) * vi(Zins) ^ 0.5
            ZählförD = ZählförD + Nxa(i)
            Sx(i) = ZählförD
            SumAkTt(i) = Sx(i) / Dt.Dxi(i)
        Next i

        Return SumAkTt

    End Function
    ''' <summary>
    ''' Salary basis for Beamtenversorgung and the three listed statuses only; every other case
    ''' returns 0. It is either derived from grade, allowances and the reference date through
    ''' fn_g_a_b, or taken directly from buf_Gehalt.
    ''' </summary>
    Friend Function fn_g_a(ByVal art As String, aus_laufbahn As Boolean, ByVal leaveOpen As Boolean) As Double

        If art = "Beamtenversorgung" Then
            If Not (buf_sd_dv = "Aktive(r)" Or
                    buf_sd_dv = "ehem. Aktive(r)" Or
                    buf_sd_dv = "Beamte auf Zeit") Then
                Return 0
            End If
            If aus_laufbahn Then
                Return fn_g_a_b(buf_besoldungsgruppe, buf_familienzuschlag, buf_laufbahn, buf_zulage, rgBerechnungsStichTag, leaveOpen, Nothing)
            Else
                Return buf_Gehalt
            End If
        End If
        Return 0
    End Function

End Module

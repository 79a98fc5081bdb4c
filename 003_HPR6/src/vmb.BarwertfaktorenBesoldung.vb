' Computes annuity and commutation factors for active staff, pensioners and their partners, plus a
' pay amount read from pay tables. Most factor functions come in pairs: an outer function takes a
' fractional age X and hands F_BWx the results of an integer-age function at GZ(X) and GZ(X)+1.
' The integer-age functions multiply commutation values from d by rates from qx and QY, a mid-year
' survival ratio (1-q)/(1-0.5q), an annuity value from a, and the square root of vi at the rate
' used. All of them read shared module state such as getEndAktiv, BeginAktiv, rgEndRentner,
' glob_Indxy and rgRichtTafel, so the d, a, qx and QY tables must be filled before any of these
' functions runs. fn_g_a_b stands apart and sums pay components looked up in systemTabellen.
Option Strict Off
Option Explicit On

Partial Module vmb


    ''' <summary>
    ''' F_BWx receives the fractional age X together with fn_Dxai at the two neighbouring integer
    ''' ages GZ(X) and GZ(X)+1; Dxaiz_n, axr12n, axrw_n and fnn_Dxaiw follow the same pattern.
    ''' </summary>
    Friend Function Dxai_n(X As Double, rechnungszins As Single, ersatzzins As Double, f_i_sigma_t As Double) As Double
        Dxai_n = F_BWx(X, fn_Dxai(GZ(X), rechnungszins, ersatzzins, f_i_sigma_t), fn_Dxai(GZ(X) + 1, rechnungszins, ersatzzins, f_i_sigma_t))
    End Function

    Private Function fn_Dxai(X As Integer, rechnungszins As Single, ersatzzins As Double, f_i_sigma_t As Double) As Double
        ' Ages at or beyond getEndAktiv return 0, so the upper neighbour contributes nothing once
        ' it reaches the end of active service.
        If X < getEndAktiv() Then
            ' Product of F_Dxa (last argument 0), the IX rate at X, the mid-year annuity factor
            ' and the square root of vi at rechnungszins.
            fn_Dxai = F_Dxa(X, rechnungszins, 0) * qx.IX(X) * fn_axai_1_2(X, rechnungszins, f_i_sigma_t) * vi(rechnungszins) ^ 0.5
        Else
            fn_Dxai = 0
        End If
    End Function

    Friend Function fn_axai_1_2(X As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        ' With q = qxi(X) the ratio (1-q)/(1-0.5q) counts survival to the next age when
        ' transitions fall at mid-year; q = 0.02 gives 0.98/0.99 ≈ 0.9899. It is multiplied by the
        ' square root of vi, by F_axi from X+1 up to getEndAktiv, and by f_i_sigma_t.
        fn_axai_1_2 = (1 - qx.qxi(X)) / (1 - 0.5 * qx.qxi(X)) * vi(ersatzzins) ^ 0.5 * F_axi(X + 1, getEndAktiv(), ersatzzins) * f_i_sigma_t
    End Function

    ''' <summary>
    ''' Sum of the temporary annuity a.axzi(X) and the deferred part F_zaxiA that starts at age z.
    ''' </summary>
    Private Function F_axi(X As Integer, z As Integer, Zins As Single) As Double
        'Aktive Rentenbarwert

        F_axi = a.axzi(X) + F_zaxiA(X, z, Zins)
    End Function

    Private Function F_zaxiA(X As Integer, z As Integer, Zins As Single) As Double
        ' Moves the annuity value a.axr(z) at age z back to age X by the ratio Dxi(z)/Dxi(X); a
        ' zero Dxi(X) gives infinity or NaN, as Double division does.
        F_zaxiA = (a.axr(z)) * d.Dxi(z) / d.Dxi(X)
    End Function

    ''' <summary>
    ''' Same fractional-age combination as Dxai_n, here for Fn_Dxaiz, which adds the timing term kt
    ''' for anzzahlungen payments per year.
    ''' </summary>
    Friend Function Dxaiz_n(X As Double, Zins As Single, ersatzzins As Double, f_i_sigma_t As Double, sigma As Double, anzzahlungen As Integer) As Double
        Dxaiz_n = F_BWx(X, Fn_Dxaiz(GZ(X), Zins, ersatzzins, f_i_sigma_t, sigma, anzzahlungen), Fn_Dxaiz(GZ(X) + 1, Zins, ersatzzins, f_i_sigma_t, sigma, anzzahlungen))

    End Function

    Private Function Fn_Dxaiz(X As Integer, Zins As Single, ersatzzins As Double, f_i_sigma_t As Double, sigma As Double, anzzahlungen As Integer) As Double
        ' Zero at and beyond getEndAktiv, as in fn_Dxai; here the commutation value comes straight
        ' from d.dxa instead of F_Dxa.
        If X < getEndAktiv() Then
            Fn_Dxaiz = d.dxa(X) * qx.IX(X) * fn_axzi_1_2_12(X, Zins, f_i_sigma_t, sigma, anzzahlungen) * vi(Zins) ^ 0.5
        Else
            Fn_Dxaiz = 0
        End If
    End Function


    Private Function fn_axzi_1_2_12(X As Integer, ersatzzins As Double, f_i_sigma_t As Double, sigma As Double, anzzahlungen As Integer) As Double
        ' When rgRenDynZeitPunkt is "gleichmäßig", f_i_sigma_t and sigma are left out; otherwise
        ' a.axzi(X+1) is scaled by f_i_sigma_t and the deferred part by 1/(1+sigma). The deferred
        ' part is Dxi(getEndAktiv) times kt divided by Dxi(X+1).
        If rgRenDynZeitPunkt = "gleichmäßig" Then
            fn_axzi_1_2_12 = (1 - qx.qxi(X)) / (1 - 0.5 * qx.qxi(X)) * vi(ersatzzins) ^ 0.5 * (a.axzi(X + 1) + d.Dxi(getEndAktiv()) * kt(ersatzzins, anzzahlungen) / d.Dxi(X + 1))
        Else
            fn_axzi_1_2_12 = (1 - qx.qxi(X)) / (1 - 0.5 * qx.qxi(X)) * vi(ersatzzins) ^ 0.5 * (a.axzi(X + 1) * f_i_sigma_t + d.Dxi(getEndAktiv()) * kt(ersatzzins, anzzahlungen) / (1 + sigma) / d.Dxi(X + 1))
        End If

    End Function

    Friend Function axr12n(X As Double, rechnungszins As Single, ersatzzins As Double, anzzahlungen As Integer, sigma As Double, f_i_sigma_t As Double) As Double
        ' Without buf_rentenleistung the factor is 1, so multiplying by it leaves a value
        ' unchanged; fn_axr12 is evaluated only when the flag is set.
        If buf_rentenleistung = False Then
            axr12n = 1
        Else
            axr12n = F_BWx(X, fn_axr12(GZ(X), rechnungszins, ersatzzins, anzzahlungen, sigma, f_i_sigma_t), fn_axr12(GZ(X) + 1, rechnungszins, ersatzzins, anzzahlungen, sigma, f_i_sigma_t))

        End If
    End Function

    Friend Function axrw_n(X As Double, ersatzzins As Double, f_i_sigma_t As Double) As Double
        axrw_n = F_BWx(X, fn_axrw(GZ(X), ersatzzins, f_i_sigma_t), fn_axrw(GZ(X) + 1, ersatzzins, f_i_sigma_t))
    End Function

    Friend Function fnn_Dxaiw(X As Double, Zins As Single, ersatzzins As Double, f_i_sigma_t As Double) As Double
        ' Once X+1 exceeds getEndAktiv the upper neighbour is passed as 0 instead of being
        ' computed; with getEndAktiv = 65 and X = 64.5, 65.5 > 65, so F_BWx gets the lower-age
        ' value and 0.
        If X + 1 <= getEndAktiv() Then
            fnn_Dxaiw = F_BWx(X, fn_Dxaiw(GZ(X), ersatzzins, f_i_sigma_t), fn_Dxaiw(GZ(X) + 1, ersatzzins, f_i_sigma_t))
        Else
            fnn_Dxaiw = F_BWx(X, fn_Dxaiw(GZ(X), ersatzzins, f_i_sigma_t), 0)
        End If
    End Function

    Friend Function fn_Dxaiw(X As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        Dim gx As Integer
        gx = X
        ' Only an age exactly equal to getEndAktiv is zeroed; a larger X is not caught here and
        ' goes through the formula.
        If X = getEndAktiv() Then
            fn_Dxaiw = 0
        Else
            fn_Dxaiw = d.dxa(X) * qx.IX(X) * fn_axiw_1_2(gx, ersatzzins, f_i_sigma_t) * vi(ersatzzins) ^ 0.5
        End If
    End Function

    Private Function fn_axiw_1_2(X As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        Dim gy As Integer
        ' gy is the partner age for X from qx.yx, used for the fn_ay1_2w term.
        gy = qx.yx(X)
        ' The first term carries a.axiw at X+1 forward with the survival ratio; the second,
        ' weighted 0.5*q/(1-0.5q), adds fn_ay1_2w for those leaving during the year. With
        ' glob_Indxy the partner weight is the mean of ly at gy and gy+1 (0.9 and 0.8 give 0.85);
        ' otherwise the qx.hx value at X is used.
        If glob_Indxy Then
            fn_axiw_1_2 = (1 - qx.qxi(X)) / (1 - 0.5 * qx.qxi(X)) * vi(ersatzzins) ^ 0.5 * a.axiw(X + 1) + 0.5 * qx.qxi(X) / (1 - 0.5 * qx.qxi(X)) * ((ly(gy) + ly(gy + 1)) / 2) * fn_ay1_2w(X, gy, ersatzzins, f_i_sigma_t)
        Else
            fn_axiw_1_2 = (1 - qx.qxi(X)) / (1 - 0.5 * qx.qxi(X)) * vi(ersatzzins) ^ 0.5 * (a.axiw(X + 1)) + 0.5 * qx.qxi(X) / (1 - 0.5 * qx.qxi(X)) * qx.hx(X) * fn_ay1_2w(X, gy, ersatzzins, f_i_sigma_t)
        End If
    End Function

    Friend Function lystrich(inD As Long) As Double
        ' A zero ly entry at or past rgEndRentner is extrapolated by halving ly(rgEndRentner-1)
        ' once per year beyond it: with rgEndRentner = 110 and inD = 111 the result is ly(109)/2^2
        ' = ly(109)/4.
        If ly(inD) = 0 Then
            If inD >= rgEndRentner Then
                lystrich = ly(rgEndRentner - 1) / (2 ^ (inD - rgEndRentner + 1))
            Else
                ' A zero entry below rgEndRentner shows a message only when a person is calculated
                ' on screen; the function then returns the default 0.
                If berechenePersonOnScreen Then
                    MsgBox("Fehler ly(" & inD & ")")
                End If
            End If

        Else
            lystrich = ly(inD)
        End If
    End Function

    Friend Function fn_Dxaaw(X As Integer, rechnungszins As Single, ersatzzins As Double, f_i_sigma_t As Double) As Double
        Dim gy As Integer
        ' Zero at and beyond getEndAktiv; otherwise F_Dxa times the qxaa rate, the partner weight
        ' (ly mean with glob_Indxy, else qx.hx), fn_ay1_2w and the square root of vi, all scaled
        ' by f_i_sigma_t.
        If X < getEndAktiv() Then
            gy = qx.yx(X)

            If glob_Indxy Then

                fn_Dxaaw = f_i_sigma_t * F_Dxa(X, rechnungszins, 0) * qx.qxaa(X) * ((ly(gy) + ly(gy + 1)) / 2) * fn_ay1_2w(X, gy, ersatzzins, f_i_sigma_t) * vi(rechnungszins) ^ 0.5
            Else

                fn_Dxaaw = f_i_sigma_t * F_Dxa(X, rechnungszins, 0) * qx.qxaa(X) * qx.hx(X) * fn_ay1_2w(X, gy, ersatzzins, f_i_sigma_t) * vi(rechnungszins) ^ 0.5
            End If
        Else
            fn_Dxaaw = 0
        End If
    End Function

    Private Function F_axaiS(X As Integer, Zinsr As Double, Sterb_Anw_ai() As Double, Sterb_Anw_r() As Double) As Double
        'Aktive Barwert des Anwärterbestands zum Zeitpunkt t für eine Person, die im Zeitpunkt X lebt. (Vereinfachung für Rentnerbestand)
        Dim Faktor() As Double
        ' The value is built backward from getEndAktiv to BeginAktiv in one pass and the entry for
        ' X is returned; ages the loop does not reach keep 0 from ReDim, and an X above
        ' rgEndRentner raises an index error.
        ReDim Faktor(rgEndRentner)
        Dim Aktivenbestand() As Double
        ReDim Aktivenbestand(rgEndRentner)
        Dim Aktivenbestand_akt As Double
        Dim Barwert() As Double
        ReDim Barwert(rgEndRentner)
        Dim t As Integer

        ' Starting stock at the end age: d.dxa times a.axiS there, weighted by Sterb_Anw_r at that
        ' age.
        Aktivenbestand_akt = d.dxa(getEndAktiv()) * a.axiS(getEndAktiv()) * Sterb_Anw_r(getEndAktiv())
        Aktivenbestand(getEndAktiv()) = Aktivenbestand_akt

        Barwert(getEndAktiv()) = Aktivenbestand(getEndAktiv()) / d.dxa(X)

        For t = getEndAktiv() - 1 To BeginAktiv Step -1
            ' a.axiS is averaged between t and t+1 to value a transition in year t at mid-year,
            ' then multiplied by d.dxa(t), the IX rate and the square root of vi at Zinsr.
            Faktor(t) = d.dxa(t) * qx.IX(t) * (a.axiS(t) + a.axiS(t + 1)) / 2 * vi(Zinsr) ^ 0.5
            ' The running sum makes Aktivenbestand(t) the end stock plus every weighted Faktor
            ' from t up to getEndAktiv-1; dividing by d.dxa(t) then turns it into a per-head value
            ' at age t.
            Aktivenbestand_akt = Aktivenbestand_akt + Sterb_Anw_ai(t) * Faktor(t)
            Aktivenbestand(t) = Aktivenbestand_akt
            Barwert(t) = Aktivenbestand(t) / d.dxa(t)
        Next t

        F_axaiS = Barwert(X)
    End Function

    Private Function kt(i As Double, T As Integer) As Double
        Dim j As Integer
        Dim summe As Double

        ' Timing term for T payments per year at rate i: (1+i)/T times the sum of j/(T+j*i) for j
        ' = 0..T-1. For T = 2 and i = 0.02: 1.02/2 * 1/2.02 ≈ 0.2525. T = 0 returns 0, so T is
        ' never used as a divisor.
        If T <> 0 Then
            For j = 0 To T - 1
                summe = summe + j / (T + j * i)

            Next
            kt = (1 + i) / T * summe
        Else
            kt = 0
        End If
    End Function


    Private Function fn_axyrw(X As Integer, Y As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        Dim i As Integer
        Dim Zähler As Double
        Dim indexNegativ As Integer
        Dim qx_r() As Double
        ReDim qx_r(rgEndRentner)
        Dim lxr() As Double
        ReDim lxr(rgEndRentner)
        Dim li_x() As Single
        ReDim li_x(rgEndRentner)


        ' A survivor table lxr is rebuilt from QY.qxr on every call; fn_Dxyrw is then summed over
        ' the paired ages up to rgEndRentner and divided by lxr(Y) times F_Dxr(X).
        For i = 0 To rgEndRentner
            qx_r(i) = QY.qxr(i)
            lxr(i) = 0
            li_x(i) = 0
        Next

        ' V_lx receives the rates, the bounds BeginAktiv..rgEndRentner and the start value 100000,
        ' and its result replaces lxr.
        lxr = V_lx(rgEndRentner, BeginAktiv, rgEndRentner, qx_r, lxr, 100000, li_x)

        ' Both ages advance together: for X = 60 and rgEndRentner = 110 the loop adds 51 terms,
        ' ages 60..110 paired with Y..Y+50.
        For indexNegativ = 0 To rgEndRentner - X
            Zähler = Zähler + fn_Dxyrw(X + indexNegativ, Y + indexNegativ, ersatzzins, f_i_sigma_t)

        Next indexNegativ

        ' Y above rgEndRentner is tested before lxr(Y) is read, which keeps the index inside the
        ' array; a zero lxr(Y) returns 0 instead of dividing by zero.
        If Y > rgEndRentner Then
            fn_axyrw = 0
        ElseIf lxr(Y) = 0 Then
            fn_axyrw = 0
        Else
            fn_axyrw = Zähler / (lxr(Y) * F_Dxr(X, ersatzzins))
        End If
    End Function

    Friend Function fn_Dxrw(X As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        Dim gy As Integer
        gy = qx.yx(X)

        ' Same partner-weight choice as in fn_axiw_1_2, here built on d.Dxr and the qxr rate at
        ' age X.
        If glob_Indxy Then
            fn_Dxrw = d.Dxr(X) * qx.qxr(X) * ((ly(gy) + ly(gy + 1)) / 2) * fn_ay1_2w(X, gy, ersatzzins, f_i_sigma_t) * vi(ersatzzins) ^ 0.5
        Else
            fn_Dxrw = d.Dxr(X) * qx.qxr(X) * qx.hx(X) * fn_ay1_2w(X, gy, ersatzzins, f_i_sigma_t) * vi(ersatzzins) ^ 0.5
        End If
    End Function

    Private Function F_Dxi(X As Integer, Zins As Single) As Double
        'Dient lediglich der Übersichtlichkeit
        Dim Dxi() As Double
        ' V_Dxi is recomputed for the whole age range on each call, so calling F_Dxi in a loop
        ' repeats that work.
        Dxi = V_Dxi(Zins)

        F_Dxi = Dxi(X)
    End Function

    Private Function fn_axyiw(X As Integer, Y As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        ' Bildet den Quotienten aus Dyiw geteilt durch Dxiw
        Dim i As Integer
        Dim Zähler As Double
        Dim qx_i() As Double
        ReDim qx_i(rgEndRentner)
        Dim lxr() As Double
        ReDim lxr(rgEndRentner)
        Dim li_x() As Single
        ReDim li_x(rgEndRentner)

        Dim indexNegativ As Integer


        For i = 0 To rgEndRentner

            ' Where QY.qxi is not positive, the qxr rate at the same age is taken instead.
            If QY.qxi(i) > 0 Then
                qx_i(i) = QY.qxi(i)
            Else
                qx_i(i) = QY.qxr(i)
            End If
            lxr(i) = 0
            li_x(i) = 0
        Next

        lxr = V_lx(rgEndRentner, BeginAktiv, rgEndRentner, qx_i, lxr, 100000, li_x)

        ' Active part: fn_Dxyiw for each year from X to getEndAktiv-1, with the partner age moving
        ' in step.
        For indexNegativ = 0 To getEndAktiv() - X - 1
            Zähler = Zähler + fn_Dxyiw(X + indexNegativ, Y + indexNegativ, ersatzzins, f_i_sigma_t)

        Next indexNegativ
        ' Tail after active service: with X = 50, getEndAktiv = 65 and Y = 47 the loop adds 15
        ' terms and the tail uses partner age 47+15 = 62, weighted by lxr there and valued by
        ' fn_axyrw at the end age.
        Zähler = Zähler + d.Dxi(getEndAktiv()) * lxr(Y + getEndAktiv() - X) * fn_axyrw(getEndAktiv(), Y + getEndAktiv() - X, ersatzzins, f_i_sigma_t)

        ' Same guards as fn_axyrw: Y above rgEndRentner or a zero lxr(Y) gives 0.
        If Y > rgEndRentner Then
            fn_axyiw = 0
        ElseIf lxr(Y) = 0 Then
            fn_axyiw = 0
        Else
            fn_axyiw = Zähler / (lxr(Y) * F_Dxi(X, ersatzzins))

        End If
    End Function

    Friend Function Fn_Dxiw(X As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        Dim gy As Integer

        gy = qx.yx(X)
        ' Unlike fn_Dxrw there is no glob_Indxy branch; the qx.hx value at X is always the partner
        ' weight.
        Fn_Dxiw = d.Dxi(X) * qx.qxi(X) * qx.hx(X) * fn_ay1_2w(X, gy, ersatzzins, f_i_sigma_t) * vi(ersatzzins) ^ 0.5
    End Function

    Private Function F_axw(X As Integer, Zins As Single) As Double
        'Rentenbarwert der Witwen/Erziehungsrente


        Dim i As Integer
        Dim Dx() As Double
        Dim Nx() As Double
        Dim Zähler() As Double
        Dim xx() As Double
        Dim lx() As Double
        Dim li_x() As Single

        ReDim xx(rgEndRentner)

        ReDim lx(rgEndRentner)
        ReDim li_x(rgEndRentner)

        For i = 0 To rgEndRentner
            xx(i) = qx.qxw(i)
            lx(i) = 0
            li_x(i) = 0
        Next
        ' The survivor table comes from the qxw rates over ages 0..rgEndRentner; V_Dx discounts it
        ' at Zins, V_Nx sums it with F_Dxw at rgEndRentner as end value, and V_ax forms the
        ' annuity array whose entry X is returned.
        lx = V_lx(rgEndRentner, BeginAktiv, rgEndRentner, xx, lx, 100000, li_x)

        Dx = V_Dx(rgEndRentner, BeginAktiv, rgEndRentner, lx, Zins)

        Nx = V_Nx(rgEndRentner, BeginAktiv, rgEndRentner, Dx, F_Dxw(rgEndRentner, Zins))
        Zähler = V_ax(rgEndRentner, BeginAktiv, rgEndRentner, Dx, Nx)

        F_axw = Zähler(X)
    End Function

    Private Function F_Dxw(X As Integer, Zins As Single) As Double
        Dim i As Integer
        Dim Dx() As Double
        Dim lx() As Double
        Dim xx() As Double
        Dim li_x() As Single

        ReDim lx(rgEndRentner)
        ReDim xx(rgEndRentner)
        ReDim li_x(rgEndRentner)

        ' Rebuilds the same qxw survivor table and discounted values as F_axw and returns entry X;
        ' here the rates are filled only from BeginAktiv upward, lower entries staying 0 from
        ' ReDim.
        For i = BeginAktiv To rgEndRentner
            xx(i) = qx.qxw(i)
            lx(i) = 0
            li_x(i) = 0
        Next
        lx = V_lx(rgEndRentner, BeginAktiv, rgEndRentner, xx, lx, 100000, li_x)

        Dx = V_Dx(rgEndRentner, BeginAktiv, rgEndRentner, lx, Zins)

        F_Dxw = Dx(X)
    End Function

    ''' <summary>
    ''' Sums base pay, family supplement, Amtszulage and some special allowances from a pay table.
    ''' An unknown input, an unsupported family status, the wrong state for the HVB allowances or a
    ''' runtime error makes the whole result 0 rather than a partial sum.
    ''' </summary>
    Friend Function fn_g_a_b(besoldungsGruppe As String, famzuschlag As String, laufBahn As String, technikerZulage As String, stichTag As Date, leaveOpen As Boolean,
                             Optional besTab As systemTabellen.BesTab = Nothing) As Double
        'Die Besoldung richtet sich nach der aktuellen Besoldungstabelle

        If besTab Is Nothing Then
            besTab = systemTabellen.rgBesTab
        End If
        On Error GoTo L1
        Dim besZulSum As Double
        ' The first entries of PrConst.Tab_LBS and PrConst.Tab_BSG, as well as empty strings, mean
        ' no Laufbahn or group and give 0.
        If laufBahn = PrConst.Tab_LBS(0) Or laufBahn = "" Then
            Return 0
        End If
        If famzuschlag = "unbekannt" Then
            Return 0
        End If

        'Wenn Besoldungsgruppe unbekannt
        If besoldungsGruppe = PrConst.Tab_BSG(0) Or besoldungsGruppe.Length = 0 Then
            Return 0
        End If

        ' Both IsDate and PrAllg.isDatum must accept stichTag; otherwise a message appears only
        ' for on-screen calculation and 0 is returned.
        If Not IsDate(stichTag) Or Not PrAllg.isDatum(stichTag) Then
            If berechenePersonOnScreen Then
                PrAllg.show_msg("Das Feld Berechnungsstichtag in den Rechengrundlagen ist nicht korrekt.", Nothing, False, MsgBoxStyle.Exclamation)
            End If

            Return 0
        End If
        Dim stufe As Integer
        Dim stufenStr As String
        ' Characters 2 and 3 of the group must be numeric: "A13" gives "13", "A9" gives "9", while
        ' "AX1" returns 0.
        stufenStr = Mid(besoldungsGruppe, 2, 2)
        If Not IsNumeric(stufenStr) Then Return 0
        stufe = CType(stufenStr, Integer)
        'Wenn Besoldungsgruppe vorhanden

        Select Case besoldungsGruppe.Substring(0, 1)
            'Grundgehalt
            Case "A"
                'garantiert nur mit AmtsZuschlag
                besZulSum = systemTabellen.getBsgA(besoldungsGruppe, laufBahn, besTab, leaveOpen)

                'Technikerzulage

                If technikerZulage = "Technikerzulage" Then
                    ' Only A groups can receive the Technikerzulage.
                    besZulSum += systemTabellen.getTechnikerZuschlag(besoldungsGruppe, besTab)
                End If

                'Familienzuschlag
                Select Case famzuschlag
                    Case "unbekannt"
                        Return 0
                    Case "ledig"
                        'nichts
                    Case "verheiratet"
                        besZulSum += systemTabellen.getFamilienZuschlagA(besoldungsGruppe, besTab, leaveOpen, "")
                    Case "verh. beide im öff. Dienst"
                        ' When both spouses are in public service, half of the married supplement
                        ' is added.
                        besZulSum += systemTabellen.getFamilienZuschlagA(besoldungsGruppe, besTab, leaveOpen, "") / 2
                    Case Else
                        ' Any other family status is passed to the lookup only for the state and
                        ' from the year named in this condition; otherwise the whole result is 0.
                        If besTab.bundesLand = "Bayern" And besTab.zum.Year >= 2023 Then
                            besZulSum += systemTabellen.getFamilienZuschlagA(besoldungsGruppe, besTab, leaveOpen, famzuschlag)
                        Else
                            Return 0
                        End If
                End Select
            Case "B"
                besZulSum = systemTabellen.getBsgB(besoldungsGruppe, besTab, leaveOpen)
                'Familienzuschlag
                Select Case famzuschlag
                    Case "unbekannt"
                        Return 0
                    Case "ledig"
                        'nichts
                    Case "verheiratet"
                        besZulSum += systemTabellen.getFamilienZuschlagB(besoldungsGruppe, besTab, leaveOpen, "")
                    Case "verh. beide im öff. Dienst"
                        besZulSum += systemTabellen.getFamilienZuschlagB(besoldungsGruppe, besTab, leaveOpen, "") / 2
                    Case Else
                        If besTab.bundesLand = "Bayern" And besTab.zum.Year >= 2023 Then
                            besZulSum += systemTabellen.getFamilienZuschlagB(besoldungsGruppe, besTab, leaveOpen, famzuschlag)
                        Else
                            Return 0
                        End If
                End Select
            Case "C"
                besZulSum = systemTabellen.getBsgC(besoldungsGruppe, besTab, leaveOpen)
                'Familienzuschlag
                Select Case famzuschlag
                    Case "unbekannt"
                        Return 0
                    Case "ledig"
                        'nichts
                    Case "verheiratet"
                        besZulSum += systemTabellen.getFamilienZuschlagC(besoldungsGruppe, besTab, leaveOpen, "")
                    Case "verh. beide im öff. Dienst"
                        besZulSum += systemTabellen.getFamilienZuschlagC(besoldungsGruppe, besTab, leaveOpen, "") / 2
                    Case Else
                        If besTab.bundesLand = "Bayern" And besTab.zum.Year >= 2023 Then
                            besZulSum += systemTabellen.getFamilienZuschlagC(besoldungsGruppe, besTab, leaveOpen, famzuschlag)
                        Else
                            Return 0
                        End If
                End Select
            Case "R"
                besZulSum = systemTabellen.getBsgR(besoldungsGruppe, besTab, leaveOpen)
                'Familienzuschlag
                Select Case famzuschlag
                    Case "unbekannt"
                        Return 0
                    Case "ledig"
                        'nichts
                    Case "verheiratet"
                        ' R groups, like W groups, take their family supplement from the C table
                        ' at "C01" instead of their own group.
                        besZulSum += systemTabellen.getFamilienZuschlagC("C01", besTab, leaveOpen, "")
                    Case "verh. beide im öff. Dienst"
                        besZulSum += systemTabellen.getFamilienZuschlagC("C01", besTab, leaveOpen, "") / 2
                    Case Else
                        If besTab.bundesLand = "Bayern" And besTab.zum.Year >= 2023 Then
                            besZulSum += systemTabellen.getFamilienZuschlagC("C01", besTab, leaveOpen, famzuschlag)
                        Else
                            Return 0
                        End If
                End Select
            Case "W"
                besZulSum = systemTabellen.getBsgW(besoldungsGruppe, besTab, leaveOpen)
                'Familienzuschlag
                Select Case famzuschlag
                    Case "unbekannt"
                        Return 0
                    Case "ledig"
                        'nichts
                    Case "verheiratet"
                        besZulSum += systemTabellen.getFamilienZuschlagC("C01", besTab, leaveOpen, "")
                    Case "verh. beide im öff. Dienst"
                        besZulSum += systemTabellen.getFamilienZuschlagC("C01", besTab, leaveOpen, "") / 2
                    Case Else
                        If besTab.bundesLand = "Bayern" And besTab.zum.Year >= 2023 Then
                            besZulSum += systemTabellen.getFamilienZuschlagC("C01", besTab, leaveOpen, famzuschlag)
                        Else
                            Return 0
                        End If
                End Select
            Case "V"
                besZulSum = systemTabellen.getBsgV(besoldungsGruppe, besTab, leaveOpen)
                'wenn Verwaltungsposition: Grundgehalt nach A-Tabelle
                'Familienzuschlag
                Select Case famzuschlag
                    Case "unbekannt"
                        Return 0
                    Case "ledig"
                        'nichts
                    Case "verheiratet"
                        ' V groups use the A table for the family supplement with the letter
                        ' swapped: "V12" is looked up as "A12".
                        besZulSum += systemTabellen.getFamilienZuschlagA("A" & besoldungsGruppe.Substring(1), besTab, leaveOpen, "")
                    Case "verh. beide im öff. Dienst"
                        besZulSum += systemTabellen.getFamilienZuschlagA("A" & besoldungsGruppe.Substring(1), besTab, leaveOpen, "") / 2
                    Case Else
                        If besTab.bundesLand = "Bayern" And besTab.zum.Year >= 2023 Then
                            besZulSum += systemTabellen.getFamilienZuschlagA("A" & besoldungsGruppe.Substring(1), besTab, leaveOpen, famzuschlag)
                        Else
                            Return 0
                        End If
                End Select
        End Select

        Dim amtsZulage As Double
        ' The Amtszulage depends only on laufBahn and is added for every group letter.
        amtsZulage = systemTabellen.getAmtZu(laufBahn, besTab, leaveOpen)
        besZulSum += amtsZulage

        If technikerZulage = "Feuerwehrzulage" Then
            besZulSum = besZulSum + clsbundesland.getFeuerWehrZulage(besTab, leaveOpen)
        ElseIf technikerZulage = "HVB bis 10.000 Einw." Then
            Dim B01, B02, dif As Decimal
            ' These allowances apply only when clsbundesland.name equals PrConst.bundesLand(9);
            ' they add 27 % of the gap between two B grades, e.g. B01 = 8000 and B02 = 8500 give
            ' (8500-8000)*0.27 = 135. In any other state the whole result is 0.
            If clsbundesland.name = PrConst.bundesLand(9) Then
                B01 = systemTabellen.getBsgB("B01", besTab, leaveOpen)
                B02 = systemTabellen.getBsgB("B02", besTab, leaveOpen)
                dif = (B02 - B01) * 0.27
                besZulSum = besZulSum + dif
            Else
                Return 0
            End If
        ElseIf technikerZulage = "HVB ab 400.000 Einw." Then
            Dim B01, B02, dif As Decimal
            If clsbundesland.name = PrConst.bundesLand(9) Then
                B01 = systemTabellen.getBsgB("B09", besTab, leaveOpen)
                B02 = systemTabellen.getBsgB("B10", besTab, leaveOpen)
                dif = (B02 - B01) * 0.27
                besZulSum = besZulSum + dif
            Else
                Return 0
            End If
        ElseIf technikerZulage = "Regionspräsident(in)" Then
            Dim B01, B02, dif As Decimal
            If clsbundesland.name = PrConst.bundesLand(9) Then
                B01 = systemTabellen.getBsgB("B09", besTab, leaveOpen)
                B02 = systemTabellen.getBsgB("B10", besTab, leaveOpen)
                dif = (B02 - B01) * 0.27
                besZulSum = besZulSum + dif
            Else
                Return 0
            End If
        End If


        fn_g_a_b = besZulSum
        If berechenePersonOnScreen Then
            PrAllg.show_msg("", Nothing, False, MsgBoxStyle.Exclamation)
        End If
        Exit Function
' A runtime error in any lookup lands here and returns 0, which callers cannot tell apart from the
' 0 returned for unknown inputs.
L1:
        Return 0
    End Function

    Friend Function fn_ay1_2w(X As Integer, Y As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        'Jahresrentenfaktor: a^(1/2)w
        Dim gx As Integer

        ' For the two table names in the first Case, a.ayw is read at X, and the qxw rate uses Y
        ' with glob_Indxy or the partner age qx.yx(X) without it; for every other table both the
        ' rate and a.ayw(Y+1) use the partner age Y.
        Select Case rgRichtTafel
            Case "Heubeck2005G", "Heubeck2018G"
                'Heubeck 2005 G
                If glob_Indxy Then
                    fn_ay1_2w = (1 - QY.qxw(Y)) / (1 - 0.5 * QY.qxw(Y)) * vi(ersatzzins) ^ 0.5 * a.ayw(X) * f_i_sigma_t
                Else
                    gx = qx.yx(X)
                    ' evtl_lade_partnertafel(X) runs before QY.qxw is read in this branch.
                    evtl_lade_partnertafel(X)
                    fn_ay1_2w = (1 - QY.qxw(gx)) / (1 - 0.5 * QY.qxw(gx)) * vi(ersatzzins) ^ 0.5 * a.ayw(X) * f_i_sigma_t
                End If
            Case Else
                fn_ay1_2w = (1 - QY.qxw(Y)) / (1 - 0.5 * QY.qxw(Y)) * vi(ersatzzins) ^ 0.5 * a.ayw(Y + 1) * f_i_sigma_t
        End Select

    End Function

    Private Function fn_Dxyiw(X As Integer, Y As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
        Dim i As Integer
        Dim qx_i() As Double
        ReDim qx_i(rgEndRentner)
        Dim lxr() As Double
        ReDim lxr(rgEndRentner)
        Dim li_x() As Single
        ReDim li_x(rgEndRentner)

        ' A partner age past rgEndRentner yields 0 before any table is built.
        If Y > rgEndRentner Then
            fn_Dxyiw = 0
        Else
            For i = BeginAktiv To rgEndRentner
                If QY.qxi(i) > 0 Then
                    qx_i(i) = QY.qxi(i)
                Else
                    qx_i(i) = QY.qxr(i)
                End If
                lxr(i) = 0
                li_x(i) = 0
            Next
            lxr = V_lx(rgEndRentner, BeginAktiv, rgEndRentner, qx_i, lxr, 100000, li_x)

            ' The partner weight is the mean of lxr(Y) and lxr(Y+1); at Y = rgEndRentner the next
            ' entry is taken as 0, since Y+1 lies past the array's end.
            If Y = rgEndRentner Then
                fn_Dxyiw = d.Dxi(X) * qx.qxi(X) * 0.5 * (lxr(Y) + 0) * fn_ay1_2w(X, Y, ersatzzins, f_i_sigma_t) * vi(ersatzzins) ^ 0.5
            Else
                fn_Dxyiw = d.Dxi(X) * qx.qxi(X) * 0.5 * (lxr(Y) + lxr(Y + 1)) * fn_ay1_2w(X, Y, ersatzzins, f_i_sigma_t) * vi(ersatzzins) ^ 0.5
            End If
        End If
    End Function

End Module

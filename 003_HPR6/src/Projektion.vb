''' <summary>
''' Projects decrement tables per cohort year G for ages 20 to 115. It scales 2005 base rates by
''' age-specific trend factors, where G + x is the calendar year, and then writes or checks them in
''' one database table per sex and cohort. openProjektion must run first: it loads the trend and
''' base tables once into the module fields that every getFLD* function and cPlus/cMinus read.
''' closeProjektion clears those fields so the next open reloads them. create, erweiternPA and test
''' walk ages upward per cohort, because for ages up to the threshold getFLDQSG needs lxa and lxg at
''' age x, which the caller fills for x+1 after each row, starting from 100000 at age 20. Sex codes
''' "m" and "w" match in any case; any other code makes the table lookups give 0 and cPlus/cMinus
''' give 1.
''' </summary>
Friend Module Projektion
    ''' <summary>
    ''' Number of calendar years after or before 2005 over which the short-term rate fkx compounds;
    ''' beyond it cPlus and cMinus switch to the long-term rate flx, so changing it alters every
    ''' projected value.
    ''' </summary>
    Friend anzJahrKurzTrend As Integer = 10
#Region "private projektion declaration"
    ''' <summary>
    ''' Nothing means the tables are not loaded, which is the test openProjektion uses before
    ''' loading.
    ''' </summary>
    Private mdsProj As clsMultiDS

    ''' <summary>
    ''' Base rates by age column x (qxi, qxaa, qxg, qxw, ix) that the projected rates start from;
    ''' dtBasisW holds the same for women.
    ''' </summary>
    Private dtBasisM As DataTable
    Private dtBasisW As DataTable
    ''' <summary>
    ''' Rows keyed by flds, read without any trend correction by getFLDIS, getFLDHS and getFLDSS.
    ''' </summary>
    Private dt2005M As DataTable
    Private dt2005W As DataTable

    ''' <summary>
    ''' Trend pairs per age, keyed "i" &amp; age such as "i30"; looking up an age that is not
    ''' present throws in cPlus/cMinus.
    ''' </summary>
    Private colTrendM As Collection
    Private colTrendW As Collection

    ''' <summary>
    ''' Annual short-term (fkx) and long-term (flx) reduction rates for one age.
    ''' </summary>
    Private Class trend
        Friend flx As Single
        Friend fkx As Single
    End Class
#End Region

    ''' <summary>
    ''' Survivor columns indexed by age 0 to 115, shared between the table builders and getFLDQSG;
    ''' only index 20 is seeded, and index x+1 is written after row x, so rows must arrive in
    ''' ascending age without gaps.
    ''' </summary>
    Private lxa() As Single
    Private lxg() As Single

    ''' <summary>
    ''' Recomputes the stored lowercase "m" tables for cohorts 1955 to 2015 from the projection,
    ''' halting in the debugger through Stop where hs or ss differ from storage or where a stored
    ''' qsgr or qsw is zero.
    ''' </summary>
    Friend Sub test()
        Dim nextG As Integer
        Dim zeile As DataRow
        Dim dt As DataTable
        Dim mordw As String = "m"
        'global lx werte einlesen!
        ReDim lxa(115)
        ReDim lxg(115)
        ' Index 20 is never overwritten later, so each cohort restarts its survivor chain from
        ' 100000.
        lxa(20) = 100000
        lxg(20) = 100000
        openProjektion()
        For nextG = 1955 To 2015
            Dim Qxa(115) As Single
            Dim Qxg(115) As Single

            Dim Qxi(115) As Single
            Dim Ix(115) As Single
            Dim Hx(115) As Single
            Dim Sx(115) As Single
            Dim Sxx(115) As Single
            Dim mds As clsMultiDS
            mds = New clsMultiDS("Select * from " & mordw & nextG, mordw & nextG, hprhnConn, False, Nothing, False)
            dt = mds.DataTable(mordw & nextG)
            ' The survivor chain starts at age 20, so a table starting at any other age would feed
            ' unset lx values of 0 into getFLDQSG.
            If dt.Rows(0)("flds") <> 20 Then
                Stop
            End If
            'laden
            For Each zeile In dt.Rows
                Dim tmpx As Integer = zeile("flds")
                ' A DBNull qsi leaves Qxi at the array default of 0.
                If zeile("fldqsi") Is DBNull.Value Then
                Else
                    Qxi(tmpx) = getFLDQSI(mordw, nextG, zeile("flds"))
                    If CSng(zeile("fldqsi")) <> Qxi(tmpx) Then
                    End If
                End If
                Qxa(tmpx) = 0
                If zeile("fldqsa") Is DBNull.Value Then
                Else
                    Qxa(tmpx) = getFLDQSA(mordw, nextG, zeile("flds"))
                    If CSng(zeile("fldqsa")) <> Qxa(tmpx) Then
                    End If
                End If
                Ix(tmpx) = 0
                If zeile("fldis") Is DBNull.Value Then
                Else
                    ' Invalidity is recomputed from this cohort's projected Qxa, not read from
                    ' storage.
                    Ix(tmpx) = getFLDIS2(mordw, zeile("flds"), Qxa(tmpx))
                    If Math.Abs(zeile("fldis") - Ix(tmpx)) > 0.0000005 Then
                    End If
                End If
                Hx(tmpx) = getFLDHS(mordw, zeile("flds"))
                If CSng(zeile("fldhs")) <> Hx(tmpx) Then
                    Stop
                End If
                Sx(tmpx) = getFLDSS(mordw, zeile("flds"))
                If CSng(zeile("fldss")) <> Sx(tmpx) Then
                    Stop
                End If
                If zeile("fldqsgr") = 0 Then
                    Stop
                End If
                If zeile("fldqsw") = 0 Then
                    Stop
                End If

                ' The bound of 75 matches getFLDQSG's default WAlter of 74, so only these ages use
                ' and extend the lx chain.
                If tmpx < 75 Then
                    Qxg(tmpx) = getFLDQSG(mordw, nextG, zeile("flds"), Qxi(tmpx), Qxa(tmpx), Ix(tmpx), -1)
                    If Math.Abs(zeile("fldqsgr") - Qxg(tmpx)) > 0.0000005 Then
                    End If
                    ' Worked step: with lxg(20)=100000 and Qxg(20)=0.001, lxg(21)=99900.0.
                    lxg(tmpx + 1) = Math.Round(lxg(tmpx) * (1 - Qxg(tmpx)), 1)
                    lxa(tmpx + 1) = Math.Round(lxa(tmpx) * (1 - Qxa(tmpx) - Ix(tmpx)), 1)
                Else
                    Qxg(tmpx) = getFLDQSG(mordw, nextG, zeile("flds"), Qxi(tmpx), Qxa(tmpx), Ix(tmpx), -1)
                    If Math.Abs(zeile("fldqsgr") - Qxg(tmpx)) > 0.0000005 Then
                    End If
                End If

                Sxx(tmpx) = getFLDQSW(mordw, nextG, zeile("flds"))
            Next
        Next

    End Sub
    ''' <summary>
    ''' Adds column fldqsgrPA to each uppercase M table for cohorts 1887 to 2150 and fills it: ages
    ''' below 65 and above 74 copy fldqsgr, while ages 65 to 74 are recomputed with WAlter 64, which
    ''' moves them from the lx formula to base qxg times the trend factor.
    ''' </summary>
    Friend Sub erweiternPA()
        'global lx werte einlesen!
        ReDim lxa(115)
        ReDim lxg(115)
        Dim nextG As Integer
        Dim zeile As DataRow
        Dim dt As DataTable
        Dim mordw As String = "M"
        lxa(20) = 100000
        lxg(20) = 100000
        openProjektion()

        For nextG = 1887 To 2150
            Dim Qxa(115) As Single
            Dim Qxg(115) As Single

            Dim Qxi(115) As Single
            Dim Ix(115) As Single
            Dim Hx(115) As Single
            Dim Sx(115) As Single
            Dim Sxx(115) As Single


            Dim tabname As String
            tabname = mordw.ToUpper & nextG
            Try
                ' The ALTER fails when the column already exists; the exception is swallowed, so a
                ' rerun just overwrites the values.
                GlobalVars.hprhnConn.CallSQL("ALTER table " & tabname & " ADD fldqsgrPA Single", True, False)
            Catch ex As Exception
            End Try
            Dim mds As clsMultiDS
            ' ORDER BY flds gives the ascending age order the lx chain depends on.
            mds = New clsMultiDS("Select * from " & tabname & " ORDER BY flds", tabname, hprhnConn, False, Nothing, False)
            dt = mds.DataTable(tabname)
            'laden
            For Each zeile In dt.Rows
                Dim tmpx As Integer = zeile("flds")
                ' Null rates count as 0 here instead of leaving the row out of the chain.
                Dim qsi As Single = If(zeile("fldqsi") Is DBNull.Value, 0, zeile("fldqsi"))
                Dim qsa As Single = If(zeile("fldqsa") Is DBNull.Value, 0, zeile("fldqsa"))
                Dim isx As Single = If(zeile("fldis") Is DBNull.Value, 0, zeile("fldis"))
                If tmpx < 65 Then
                    Qxg(tmpx) = getFLDQSG(mordw, nextG, zeile("flds"), qsi, qsa, isx, -1, 64)
                    zeile("fldqsgrPA") = zeile("fldqsgr")
                    ' Only ages below 65 extend the chain, because from 65 on getFLDQSG with
                    ' WAlter 64 no longer reads lxa or lxg.
                    lxg(tmpx + 1) = Math.Round(lxg(tmpx) * (1 - Qxg(tmpx)), 1)
                    lxa(tmpx + 1) = Math.Round(lxa(tmpx) * (1 - qsa - isx), 1)
                Else
                    If tmpx > 74 Then
                        zeile("fldqsgrPA") = zeile("fldqsgr")
                    Else
                        Qxg(tmpx) = getFLDQSG(mordw, nextG, zeile("flds"), qsi, qsa, isx, -1, 64)
                        zeile("fldqsgrPA") = Math.Round(Qxg(tmpx), 6)
                    End If
                End If
            Next
            ' Writes back per cohort, so an error midway leaves the earlier cohorts already
            ' updated.
            mds.Update(tabname)
        Next

    End Sub
    ''' <summary>
    ''' Builds projected tables for cohorts 2016 to 2150 for one sex; Nothing or any code other than
    ''' m or w returns without doing anything.
    ''' </summary>
    Friend Sub create(ByVal geschl As String)
        If geschl Is Nothing OrElse (geschl.ToLower <> "m" AndAlso geschl.ToLower <> "w") Then
            Exit Sub
        End If
        'global lx werte einlesen!
        ReDim lxa(115)
        ReDim lxg(115)
        Dim nextG As Integer
        Dim zeile As DataRow
        Dim dt As DataTable

        lxa(20) = 100000
        lxg(20) = 100000
        openProjektion()

        For nextG = 2016 To 2150
            Dim Qxa(115) As Single
            Dim Qxg(115) As Single

            Dim Qxi(115) As Single
            Dim Ix(115) As Single
            Dim Hx(115) As Single
            Dim Sx(115) As Single
            Dim Sxx(115) As Single
            Dim tabname As String
            tabname = geschl.ToUpper & nextG
            Dim mds As clsMultiDS
            Try
                ' Creation fails if the table exists; the Catch then empties it so the inserted
                ' rows cannot clash on the flds primary key.
                GlobalVars.hprhnConn.CallSQL("create table " & tabname & " ( flds  integer PRIMARY KEY , fldqsa single,fldis single,fldqsi single,fldqsgr single,qxr single,fldqsw single,fldhs single, fldSs single)", True, False)
            Catch ex As Exception
                GlobalVars.hprhnConn.CallSQL("delete from " & tabname, True, False)

            End Try
            mds = New clsMultiDS("Select * from " & tabname, tabname, GlobalVars.hprhnConn, False, Nothing, False)
            dt = mds.DataTable(tabname)
            'laden
            For g As Integer = 20 To 115
                zeile = dt.NewRow
                dt.Rows.Add(zeile)
                zeile("flds") = g
                Qxi(g) = getFLDQSI(geschl, nextG, zeile("flds"))
                zeile("fldqsi") = Qxi(g)
                Qxa(g) = getFLDQSA(geschl, nextG, zeile("flds"))
                zeile("fldqsa") = Qxa(g)
                Ix(g) = getFLDIS2(geschl, zeile("flds"), Qxa(g))
                zeile("fldis") = Ix(g)
                Hx(g) = getFLDHS(geschl, zeile("flds"))
                zeile("fldhs") = Hx(g)
                Sx(g) = getFLDSS(geschl, zeile("flds"))
                zeile("fldss") = Sx(g)
                ' Below 75 getFLDQSG already rounds to 6 places, while its base-times-trend branch
                ' returns unrounded, hence the explicit rounding in the Else branch.
                If g < 75 Then
                    Qxg(g) = getFLDQSG(geschl, nextG, zeile("flds"), Qxi(g), Qxa(g), Ix(g), -1, 74)
                    zeile("fldqsgr") = Qxg(g)
                    lxg(g + 1) = Math.Round(lxg(g) * (1 - Qxg(g)), 1)
                    lxa(g + 1) = Math.Round(lxa(g) * (1 - Qxa(g) - Ix(g)), 1)
                Else
                    Qxg(g) = getFLDQSG(geschl, nextG, zeile("flds"), Qxi(g), Qxa(g), Ix(g), -1, 74)
                    zeile("fldqsgr") = Math.Round(Qxg(g), 6)
                End If
                Sxx(g) = getFLDQSW(geschl, nextG, zeile("flds"))
                zeile("fldqsw") = Math.Round(Sxx(g), 6)
            Next
            ' Inserts the cohort's 96 new rows, ages 20 to 115.
            mds.Update(tabname)
        Next

    End Sub

    ''' <summary>
    ''' Base qxw times the trend factor, with cPlus used from calendar year 2005 on and cMinus
    ''' before. With the default modFaktor of -1 the result is rounded to 6 places; a modFaktor of 0
    ''' or more instead returns the smaller of the factor alone and qxw times factor times
    ''' modFaktor, unrounded.
    ''' </summary>
    Friend Function getFLDQSW(ByVal geschl As String, ByVal G As Integer, ByVal x As Integer, Optional ByVal modFaktor As Single = -1) As Single
        Dim stmp As Single
        Dim qswx As Single

        Select Case geschl.ToLower
            Case "m"
                qswx = dtBasisM.Select("x=" & x)(0)("qxw")
            Case "w"
                qswx = dtBasisW.Select("x=" & x)(0)("qxw")
        End Select
        ' The inner test is the exact complement, so exactly one factor is always taken.
        If G + x >= 2005 Then
            stmp = cPlus(G, x, geschl)
        Else
            If G + x < 2005 Then
                stmp = cMinus(G, x, geschl)
            End If
        End If

        If modFaktor > -1 Then
            If stmp > qswx * stmp * modFaktor Then
                Return qswx * stmp * modFaktor
            Else
                Return stmp
            End If
        Else
            Return Math.Round(qswx * stmp, 6)
        End If
    End Function
    ''' <summary>
    ''' Above WAlter the rate is base qxg times the trend factor, with modFaktor handled as in
    ''' getFLDQSW but with no rounding on the default path. At or below WAlter it is qxi minus (qxi
    ''' - qxaa - ix·0.5qxi/(1-0.5qxi))·lxa(x)/lxg(x), rounded to 6 places. Example: qxi=0.01,
    ''' qxaa=0.002, ix=0.1 and equal lx values give 0.01 - 0.0074975, about 0.0025.
    ''' </summary>
    Friend Function getFLDQSG(ByVal geschl As String, ByVal G As Integer, ByVal x As Integer, ByVal qxi As Single, ByVal qxaa As Single, ByVal ix As Single, Optional ByVal modFaktor As Single = -1, Optional ByVal WAlter As Integer = 74) As Single
        'sterbewahrscheinlichkeit gestorben
        Dim stmp As Single
        Dim qgx As Single
        Dim qgRes As Single
        'Qxg = (Qxi - Ix * 0.5 * Qxi / (1 - 0.5 * Qxi)) * Lxa / Lxg
        If x > WAlter Then
            Select Case geschl.ToLower
                Case "m"
                    qgx = dtBasisM.Select("x=" & x)(0)("qxg")
                Case "w"
                    qgx = dtBasisW.Select("x=" & x)(0)("qxg")
            End Select
            If G + x >= 2005 Then
                stmp = cPlus(G, x, geschl)
            Else
                If G + x < 2005 Then
                    stmp = cMinus(G, x, geschl)
                End If
            End If
            If modFaktor > -1 Then
                If stmp > qgx * stmp * modFaktor Then
                    Return qgx * stmp * modFaktor
                Else
                    Return stmp
                End If
            Else
                Return qgx * stmp

            End If
        Else
            ' lxa(x) and lxg(x) must already be set by the caller; an lxg(x) of 0 gives a
            ' non-finite result.
            qgRes = 0.5 * qxi / (1 - 0.5 * qxi)
            qgRes = qxi - qxaa - ix * qgRes
            qgRes = qgRes * lxa(x) / lxg(x)
            qgRes = qxi - qgRes
            Return Math.Round(qgRes, 6)
        End If
    End Function
    ''' <summary>
    ''' Same split as getFLDQSG with the threshold fixed at 74 and no modFaktor, but it fetches its
    ''' own inputs: ix comes uncorrected from the 2005 table via getFLDIS, while qxi and qxaa are
    ''' projected for cohort G.
    ''' </summary>
    Friend Function getFLDQSG2(ByVal geschl As String, ByVal G As Integer, ByVal x As Integer) As Single
        Dim stmp As Single
        Dim qgx As Single

        Dim ix As Single
        Dim qgRes As Single
        'Qxg = (Qxi - Ix * 0.5 * Qxi / (1 - 0.5 * Qxi)) * Lxa / Lxg
        ix = getFLDIS(geschl, x)
        Dim qxi As Single
        qxi = getFLDQSI(geschl, G, x)
        Dim qxaa As Single
        qxaa = getFLDQSA(geschl, G, x)
        If x > 74 Then
            Select Case geschl.ToLower
                Case "m"
                    qgx = dtBasisM.Select("x=" & x)(0)("qxg")
                Case "w"
                    qgx = dtBasisW.Select("x=" & x)(0)("qxg")
            End Select
            If G + x >= 2005 Then
                stmp = cPlus(G, x, geschl)
            Else
                If G + x < 2005 Then
                    stmp = cMinus(G, x, geschl)
                End If
            End If
            Return qgx * stmp
        Else
            qgRes = 0.5 * qxi / (1 - 0.5 * qxi)
            qgRes = qxi - qxaa - ix * qgRes
            qgRes = qgRes * lxa(x) / lxg(x)
            qgRes = qxi - qgRes
            Return Math.Round(qgRes, 6)

        End If
    End Function
    ''' <summary>
    ''' Base qxaa for age x times the trend factor for calendar year G + x, rounded to 6 places.
    ''' </summary>
    Friend Function getFLDQSA(ByVal geschl As String, ByVal G As Integer, ByVal x As Integer) As Single
        'sterbewahrscheinlichkeit arbeitsunfähig
        Dim stmp As Single
        Dim qaax As Single
        Dim qaaRes As Single
        Select Case geschl.ToLower
            Case "m"
                qaax = dtBasisM.Select("x=" & x)(0)("qxaa")
            Case "w"
                qaax = dtBasisW.Select("x=" & x)(0)("qxaa")
        End Select

        If G + x >= 2005 Then
            stmp = cPlus(G, x, geschl)
        Else
            If G + x < 2005 Then
                stmp = cMinus(G, x, geschl)
            End If
        End If

        qaaRes = Math.Round(stmp * qaax, 6)
        Return qaaRes


    End Function
    ''' <summary>
    ''' Trend factor for calendar year G + x from 2005 on: fkx compounds for up to anzJahrKurzTrend
    ''' years, then flx for each later year. If minimum2 and maximum pick the smaller and larger
    ''' argument, then with the default 10, G=2000 and x=30 (year 2030) the factor is (1-fkx)^10 ·
    ''' (1-flx)^15.
    ''' </summary>
    Friend Function cPlus(ByVal G As Integer, ByVal x As Integer, ByVal geschl As String) As Single
        'berechnet den korrekturfaktor 
        Dim ftmp As Single
        Dim fkx As Single, flx As Single

        Dim trendx As trend
        ' An unknown sex code matches no case, leaving fkx and flx at 0 and the factor at 1.
        Select Case geschl.ToLower
            Case "m"
                trendx = colTrendM("i" & x)
                fkx = trendx.fkx
                flx = trendx.flx

            Case "w"
                trendx = colTrendW("i" & x)
                fkx = trendx.fkx
                flx = trendx.flx
        End Select


        ftmp = (1 - fkx) ^ minimum2(G + x - 2005, anzJahrKurzTrend) _
              * (1 - flx) ^ maximum(0, G + x - (2005 + anzJahrKurzTrend))
        Return Math.Round(ftmp, 6)

    End Function
    ''' <summary>
    ''' Mirror of cPlus for years before 2005: the exponents are at most 0, so with rates between 0
    ''' and 1 the factor is at least 1. For year 1990 with the default 10, the exponents are
    ''' max(-15,-10)=-10 and min(0,-5)=-5, giving (1-fkx)^-10 · (1-flx)^-5.
    ''' </summary>
    Friend Function cMinus(ByVal G As Integer, ByVal x As Integer, ByVal geschl As String) As Single
        'berechnet den korrekturfaktor 
        Dim ftmp As Single
        Dim fkx As Single, flx As Single
        Dim trendx As trend
        Select Case geschl.ToLower
            Case "m"
                trendx = colTrendM("i" & x)
                fkx = trendx.fkx
                flx = trendx.flx

            Case "w"
                trendx = colTrendW("i" & x)
                fkx = trendx.fkx
                flx = trendx.flx
        End Select

        ftmp = (1 - fkx) ^ maximum(G + x - 2005, -anzJahrKurzTrend) _
              * (1 - flx) ^ minimum2(0, G + x - (2005 - anzJahrKurzTrend))
        Return Math.Round(ftmp, 6)

    End Function
    ''' <summary>
    ''' Base qxi scaled by a trend factor c that phases in with age: up to 55 the factor is 1, from
    ''' 56 to 65 it is the blend (65-x + (x-55)·c)/10, for example half of 1 plus half of c at 60,
    ''' and above 65 it is the full c.
    ''' </summary>
    Friend Function getFLDQSI(ByVal geschl As String, ByVal G As Integer, ByVal x As Integer) As Single
        'invalidisierungswahrscheinlichkeit
        Dim stmp As Single
        Dim qixc As Single
        Dim qixg As Single
        Select Case geschl.ToLower
            Case "m"
                qixc = dtBasisM.Select("x=" & x)(0)("qxi")
            Case "w"
                qixc = dtBasisW.Select("x=" & x)(0)("qxi")
        End Select

        ' The conditions cover every age exactly once, so stmp is assigned before use.
        If x <= 55 Then
            stmp = 1
        End If
        If 56 <= x And x <= 65 And (G + x >= 2005) Then
            stmp = 65 - x + (-55 + x) * cPlus(G, x, geschl)
            stmp /= 10
        End If
        If 56 <= x And x <= 65 And (G + x < 2005) Then
            stmp = 65 - x + (-55 + x) * cMinus(G, x, geschl)
            stmp /= 10
        End If
        If x > 65 And (G + x >= 2005) Then
            stmp = cPlus(G, x, geschl)
        End If
        If x > 65 And (G + x < 2005) Then
            stmp = cMinus(G, x, geschl)
        End If

        qixg = qixc * stmp
        Return Math.Round(qixg, 6)


    End Function
    ''' <summary>
    ''' Projects the invalidity rate from base ix and qxaa. With a = (2 + qaa - ix)/2, r = a -
    ''' sqrt(a² - 2·qaa) is the smaller root of t² - 2at + 2qaa, and the result is ix·(1 -
    ''' 0.5·qxaaG)/(1 - 0.5·r), so it follows this cohort's projected qxaaG. A negative discriminant
    ''' makes Math.Sqrt return NaN, which carries through to the result.
    ''' </summary>
    Friend Function getFLDIS2(ByVal geschl As String, ByVal x As Integer, ByVal qxaaG As Single) As Single
        Dim qaa As Single, julia As Single
        Dim Min As Single
        Select Case geschl.ToLower
            Case "m"
                qaa = dtBasisM.Select("x=" & x)(0)("qxaa")
                julia = dtBasisM.Select("x=" & x)(0)("ix")
            Case "w"
                qaa = dtBasisW.Select("x=" & x)(0)("qxaa")
                julia = dtBasisW.Select("x=" & x)(0)("ix")
        End Select
        Min = julia * (1 - 0.5 * qxaaG) / (1 - 0.5 * (0.5 * (2 + qaa - julia) - Math.Sqrt((0.5 * (2 + qaa - julia)) ^ 2 - 2 * qaa)))
        Return Math.Round(Min, 6)
    End Function
    ''' <summary>
    ''' This and the next two functions return 2005 values by age with no trend; an age without a
    ''' row makes the (0) index throw, and an unknown sex returns 0.
    ''' </summary>
    Friend Function getFLDIS(ByVal geschl As String, ByVal x As Integer) As Single
        'arbeitsunfähigkeitsinvalidisierungswahrscheinlichkeit
        Dim ixtmp As Single
        Select Case geschl.ToLower
            Case "m"
                ixtmp = dt2005M.Select("flds=" & x)(0)("fldis")
            Case "w"
                ixtmp = dt2005W.Select("flds=" & x)(0)("fldis")
        End Select
        Return ixtmp

    End Function
    Friend Function getFLDHS(ByVal geschl As String, ByVal x As Integer) As Single
        'wiederzusetzungswahrscheinlichkeit
        Dim hxtmp As Single
        Select Case geschl.ToLower
            Case "m"
                hxtmp = dt2005M.Select("flds=" & x)(0)("fldhs")
            Case "w"
                hxtmp = dt2005W.Select("flds=" & x)(0)("fldhs")
        End Select
        Return hxtmp

    End Function
    Friend Function getFLDSS(ByVal geschl As String, ByVal x As Integer) As Single
        Dim sxtmp As Single
        Select Case geschl.ToLower
            Case "m"
                sxtmp = dt2005M.Select("flds=" & x)(0)("fldss")
            Case "w"
                sxtmp = dt2005W.Select("flds=" & x)(0)("fldss")
        End Select
        Return sxtmp

    End Function
    ''' <summary>
    ''' Loads only while mdsProj is Nothing, so repeated calls from the builders reuse the first
    ''' load until closeProjektion runs; a wait message is shown first when berechenePersonOnScreen
    ''' is set.
    ''' </summary>
    Friend Sub openProjektion()
        If mdsProj Is Nothing Then

            Dim dr As DataRow
            Dim dtTrendM As DataTable
            Dim dtTrendW As DataTable
            If berechenePersonOnScreen Then frmBestandFunc.globFrmBestand.ScreenWait(True, "Initialisiere Projektion")
            mdsProj = New clsMultiDS("Select x,flx,fkx from 2_TrendM", "2_TrendM", hprhnConn, False, Nothing, True)
            mdsProj.Add("Select x,flx,fkx from 2_TrendW", "2_TrendW", False, Nothing, True)
            mdsProj.Add("Select * from 1_Basis2005M", "1_Basis2005M", False, Nothing, True)
            mdsProj.Add("Select * from 1_Basis2005W", "1_Basis2005W", False, Nothing, True)
            mdsProj.Add("Select flds,fldis,fldhs,fldss from M2005", "M2005", False, Nothing, True)
            mdsProj.Add("Select flds,fldis,fldhs,fldss from W2005", "W2005", False, Nothing, True)

            dtTrendM = mdsProj.DataTable("2_TrendM")
            dtTrendW = mdsProj.DataTable("2_TrendW")
            dtBasisM = mdsProj.DataTable("1_Basis2005M")
            dtBasisW = mdsProj.DataTable("1_Basis2005W")
            dt2005M = mdsProj.DataTable("M2005")
            dt2005W = mdsProj.DataTable("W2005")

            colTrendM = New Collection
            For Each dr In dtTrendM.Rows
                Dim trendx As trend
                trendx = New trend
                trendx.fkx = dr("fkx").ToString
                trendx.flx = dr("flx").ToString
                ' Keys are "i" plus the age, matching the lookups in cPlus and cMinus; a duplicate
                ' age in the trend table makes Add throw.
                colTrendM.Add(trendx, "i" & dr("x"))
            Next
            colTrendW = New Collection
            For Each dr In dtTrendW.Rows
                Dim trendx As trend
                trendx = New trend
                trendx.fkx = dr("fkx").ToString
                trendx.flx = dr("flx").ToString
                colTrendW.Add(trendx, "i" & dr("x"))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Drops every reference so the next openProjektion reloads from the database; does nothing
    ''' when nothing is loaded.
    ''' </summary>
    Friend Sub closeProjektion()
        If Not mdsProj Is Nothing Then
            colTrendM = Nothing
            colTrendW = Nothing
            dtBasisM = Nothing
            dtBasisW = Nothing
            dt2005M = Nothing
            dt2005W = Nothing
            mdsProj = Nothing
        End If
    End Sub
End Module

' Projects age-dependent decrement probabilities for generation G by scaling the base rates in the
' 1_Basis2018 tables with a short-term and a long-term trend factor that depend on G + x.
' openProjektion must run first, because every getter reads the module-level base tables and trend
' collections it fills. create writes one table per sex and G from 2051 to 2150. test rereads the
' stored "2018w" tables for 1955 to 2150, recomputes each column and halts in the debugger on a
' mismatch. Both routines fill the shared lxa/lxg chains age by age, since getFLDQSG for age x
' reads lxa(x) and lxg(x) as left by the step for age x - 1.
Imports HPR5

Module Projektion2018
    ''' <summary>
    ''' Holds all nine loaded tables, and doubles as the loaded flag that openProjektion tests.
    ''' </summary>
    Private mdsProj As clsMultiDS
    ''' <summary>
    ''' Base tables per sex, looked up by column x, supplying qxr, qxw, qxaa, qxi, ix and qxg.
    ''' </summary>
    Private dtBasisM As DataTable
    Private dtBasisW As DataTable
    Private dtBasisU As DataTable
    ''' <summary>
    ''' Rows of the 2018?2018 tables, looked up by flds, supplying fldis, fldhs and fldss unchanged
    ''' for any G.
    ''' </summary>
    Private dt2005M As DataTable
    Private dt2005W As DataTable
    Private dt2005U As DataTable
    ''' <summary>
    ''' Trend records per sex, keyed "i" &amp; age; the key format must match the one used in
    ''' cKurz2018 and cLang2018.
    ''' </summary>
    Private colTrendM As Collection
    Private colTrendW As Collection
    Private colTrendu As Collection
    Friend anzJahrKurzTrend As Integer = 10
    ''' <summary>
    ''' Two chains indexed by age 0..115 and seeded with 100000 at age 20; lxa shrinks by qsa + is
    ''' per year and lxg by qsg. Their ratio at age x feeds getFLDQSG.
    ''' </summary>
    Private lxa As Double()
    Private lxg As Double()

    ''' <summary>
    ''' Reads each stored table for G 1955..2150, recomputes every column with the getters and stops
    ''' where a stored value differs. lxa/lxg are advanced in the same order as in create, so the
    ''' qsg check sees the same chain values.
    ''' </summary>
    Friend Sub test()
        Dim dr As DataRow
        Dim dt As DataTable
        Dim x As Integer
        Dim geschl As String

        ' Only the "w" tables are checked; the getters lower-case geschl, so "w" selects the W
        ' base and trend data.
        geschl = ("w"c)

        ' Indices from 21 upward are overwritten for each G, so every year restarts from 100000 at
        ' age 20.
        ReDim lxa(115)
        ReDim lxg(115)
        lxa(20) = 100000
        lxg(20) = 100000

        openProjektion()
        For G As Integer = 1955 To 2150
            ' Declared inside the G loop, so each year starts with zeroed arrays; an age whose
            ' fldqsi is null keeps qsi = 0 for the later qsg check.
            Dim qsg(115), qsi(115), qsa(115), [is](115), hs(115), ss(115), qsr(115), qsw(115) As Double
            Dim mds As New clsMultiDS("Select * from 2018" + geschl + G.ToString, geschl + G.ToString, HPRhnConn, False, Nothing, True)
            dt = mds.DataTable(geschl + G.ToString)
            ' The chain seed sits at age 20, so the first row read is expected to be age 20.
            If dt.Rows(0)("flds") <> 20 Then
                Stop
            End If
            For Each dr In dt.Rows
                x = dr("flds")
                If dr("fldqsi") IsNot DBNull.Value Then
                    qsi(x) = getFLDQSI(geschl, G, dr("flds"))
                    ' This column is compared exactly, while the others go through check with its
                    ' 6-digit tolerance.
                    If dr("fldqsi") <> qsi(x) Then
                        Stop
                    End If
                End If
                qsa(x) = 0
                If dr("fldqsa") IsNot DBNull.Value Then
                    qsa(x) = getFLDQSA(geschl, G, dr("flds"))
                    If Not check(dr("fldqsa"), qsa(x)) Then
                        Stop
                    End If
                End If
                [is](x) = 0
                If dr("fldis") IsNot DBNull.Value Then
                    ' The invalidity value depends on the projected qsa just computed, so qsa must
                    ' be set first.
                    [is](x) = getFLDIS2(geschl, dr("flds"), qsa(x))
                    If Not check(dr("fldis"), [is](x)) Then
                        Stop
                    End If
                End If
                hs(x) = getFLDHS(geschl, dr("flds"))
                If Not check(dr("fldhs"), hs(x)) Then Stop
                ss(x) = getFLDSS(geschl, dr("flds"))
                If Not check(dr("fldss"), ss(x)) Then Stop

                If dr("fldqsg") IsNot DBNull.Value Then
                    ' Uses lxa(x)/lxg(x), which the probe step of the previous age filled;
                    ' reordering the probe before this call would use the next age's values.
                    qsg(x) = getFLDQSG(geschl, G, dr("flds"), qsi(x), qsa(x), [is](x), -1, 74)
                    If Not check(dr("fldqsg"), qsg(x)) Then
                        Stop
                    End If
                End If

                'probe
                If x < 115 Then
                    ' Advances both chains to age x + 1 with rounding to one decimal; age 115 is
                    ' the last index, so no step is taken there.
                    lxg(x + 1) = math.Round(lxg(x) * (1 - qsg(x)), 1)
                    lxa(x + 1) = math.Round(lxa(x) * (1 - qsa(x) - [is](x)), 1)
                End If
                If dr("fldqsr") IsNot DBNull.Value Then
                    qsr(x) = getFLDQSR(geschl, G, dr("flds"), qsi(x), qsa(x), [is](x), -1, 74)
                    If Not check(dr("fldqsr"), qsr(x)) Then
                        Stop
                    End If
                End If
                qsw(x) = getFLDQSW(geschl, G, dr("flds"))
                If dr("fldqsw") IsNot DBNull.Value AndAlso Not check(dr("fldqsw"), qsw(x)) Then Stop
            Next
        Next

    End Sub
    ''' <summary>
    ''' Accepts a and b when they agree at 6 digits via runden, or when they differ by at most
    ''' 0.000002. Example: 0.1234564 and 0.1234581 round to 0.123456 and 0.123458, but the
    ''' difference is 0.0000017, so the result is True.
    ''' </summary>
    Private Function check(a As Double, b As Double) As Boolean
        Dim digit As Integer = 6

        If runden(a, digit) <> runden(b, digit) AndAlso (a - b > 0.000002 Or a - b < -0.000002) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' With modfaktor &gt; -1 the result is the smaller of cqxr and qxr * cqxr * modfaktor;
    ''' otherwise it is qxr * cqxr. Example: cqxr = 0.9, qxr = 0.01, modfaktor = 2 gives 0.018 &lt;
    ''' 0.9, so 0.018 is returned.
    ''' </summary>
    Friend Function getqxrModRt(geschl As String, G As Integer, x As Integer, modfaktor As Double, personengruppe As String, qxr As Double) As Double
        Dim cqxr As Double

        cqxr = getC(geschl, G, x, personengruppe)
        If modfaktor > -1.0# Then 'Bestand
            If cqxr > qxr * cqxr * modfaktor Then
                Return qxr * cqxr * modfaktor
            Else
                Return cqxr
            End If
        End If
        Return qxr * cqxr
    End Function
    ''' <summary>
    ''' Base qxr for age x times the short-term and long-term factors of group "r", rounded to 6
    ''' digits.
    ''' </summary>
    Private Function getFLDQSR(geschl As String, G As Integer, x As Integer, qxi As Double, qxaa As Double, ix As Double, Optional modFaktor As Double = -1, Optional WAlter As Integer = 74) As Double
        Dim ck As Double
        Dim cl As Double
        Dim rqsr As Double
        Dim drbasis As DataRow()
        Dim qxr As Double

        Select Case geschl.ToLower
            Case Is = "m"c
                drbasis = dtBasisM.Select("x=" & x)
                ' Prefixing "0" turns a null field into "0", so a missing rate reads as zero; a
                ' present value keeps its numeric value after the leading zero. A missing age row
                ' makes drbasis empty, and drbasis(0) then throws.
                qxr = "0" & drbasis(0)("qxr")
            Case Is = "w"c
                drbasis = dtBasisW.Select("x=" & x)
                qxr = "0" & drbasis(0)("qxr")
            Case Is = "u"c
                drbasis = dtBasisU.Select("x=" & x)
                qxr = "0" & drbasis(0)("qxr")
        End Select

        ck = cKurz2018(G, x, geschl, "r")
        cl = cLang2018(G, x, geschl, "r")
        rqsr = ck * cl * qxr

        Return math.Round(rqsr, 6)
    End Function
    ''' <summary>
    ''' Same projected qxr as getFLDQSR, scaled by modFaktor * anpFaktorFA after rounding, so the
    ''' returned value is not itself rounded. Example: 0.012345 * 0.9 * 1.1 = 0.01222155.
    ''' </summary>
    Friend Function getFLDQSRMODRT(geschl As String, G As Integer, x As Integer, modFaktor As Double, anpFaktorFA As Double) As Double
        Dim ck As Double
        Dim cl As Double
        Dim rqsr As Double
        Dim drbasis As DataRow()
        Dim qxr As Double

        Select Case geschl.ToLower
            Case Is = "m"c
                drbasis = dtBasisM.Select("x=" & x)
                qxr = "0" & drbasis(0)("qxr")
            Case Is = "w"c
                drbasis = dtBasisW.Select("x=" & x)
                qxr = "0" & drbasis(0)("qxr")
            Case Is = "u"c
                drbasis = dtBasisU.Select("x=" & x)
                qxr = "0" & drbasis(0)("qxr")
        End Select

        ck = cKurz2018(G, x, geschl, "r")
        cl = cLang2018(G, x, geschl, "r")
        rqsr = ck * cl * qxr

        Return math.Round(rqsr, 6) * modFaktor * anpFaktorFA
    End Function

    ''' <summary>
    ''' Builds the tables for M, W and U in turn; each create call reseeds lxa/lxg.
    ''' </summary>
    Friend Sub erweiternPA()
        create("M")
        create("W")
        create("U")
    End Sub


    ''' <summary>
    ''' For each G from 2051 to 2150, fills a table of ages 20..115 with all projected columns and
    ''' writes it back. Zero results are stored as null, except fldhs, which is always written.
    ''' </summary>
    Private Sub create(geschl As String)
        Dim dr As DataRow
        Dim dt As DataTable


        ReDim lxa(115)
        ReDim lxg(115)
        lxa(20) = 100000
        lxg(20) = 100000

        openProjektion()
        For G As Integer = 2051 To 2150
            Dim qsg(115), qsi(115), qsa(115), [is](115), hs(115), ss(115), qsr(115), qsw(115) As Double
            Dim tblname As String
            ' Example: geschl "m" and G 2051 give the table name "2018M2051".
            tblname = "2018" & geschl.ToUpper + G.ToString

            Try
                ' If the create statement throws, for example because the table already exists,
                ' its rows are deleted instead, so the table then starts empty either way.
                HPRhnConn.CallSQL("create table " + tblname + " ( flds  integer PRIMARY KEY,fldqsg double,fldqsr double,fldqsi double,fldqsa double,fldis double,fldhs double, fldSs double,fldqsw double)", True, True)
            Catch ex As Exception
                HPRhnConn.CallSQL("delete from " + tblname, True, False)
            End Try
            Dim mds As New clsMultiDS("Select * from " + tblname, tblname, HPRhnConn, False, Nothing, True)
            dt = mds.DataTable(tblname)
            ' The row is added before its fields are set, and the getters receive the age back
            ' through dr("flds").
            For x = 20 To 115
                dr = dt.NewRow
                dt.Rows.Add(dr)
                dr("flds") = x
                qsi(x) = getFLDQSI(geschl, G, dr("flds"))
                ' Null marks a zero rate; test skips null columns, so a zero and a missing value
                ' read the same there.
                If qsi(x) = 0 Then
                    dr("fldqsi") = DBNull.Value
                Else
                    dr("fldqsi") = math.Round(qsi(x), 6)
                End If
                qsa(x) = getFLDQSA(geschl, G, dr("flds"))
                If qsa(x) = 0 Then
                    dr("fldqsa") = DBNull.Value
                Else
                    dr("fldqsa") = math.Round(qsa(x), 6)
                End If
                [is](x) = getFLDIS2(geschl, dr("flds"), qsa(x))
                If [is](x) = 0 Then
                    dr("fldis") = DBNull.Value
                Else
                    dr("fldis") = [is](x)
                End If
                hs(x) = getFLDHS(geschl, dr("flds"))
                dr("fldhs") = hs(x)
                ss(x) = getFLDSS(geschl, dr("flds"))
                If ss(x) = 0 Then
                    dr("fldss") = DBNull.Value
                Else
                    dr("fldss") = math.Round(ss(x), 6)
                End If


                ' Needs the qsi, qsa and is values just computed for this age, plus lxa(x)/lxg(x)
                ' from the previous step.
                qsg(x) = getFLDQSG(geschl, G, dr("flds"), qsi(x), qsa(x), [is](x), -1, 74)
                If qsg(x) = 0 Then
                    dr("fldqsg") = DBNull.Value
                Else
                    dr("fldqsg") = math.Round(qsg(x), 6)
                End If

                'probe
                If x < 115 Then
                    ' Must follow the qsg call: the chain value for age x + 1 is built from this
                    ' age's qsg, qsa and is.
                    lxg(x + 1) = math.Round(lxg(x) * (1 - qsg(x)), 1)
                    lxa(x + 1) = math.Round(lxa(x) * (1 - qsa(x) - [is](x)), 1)
                End If

                qsr(x) = getFLDQSR(geschl, G, dr("flds"), qsi(x), qsa(x), [is](x), -1, 74)
                If qsr(x) = 0 Then
                    dr("fldqsr") = DBNull.Value
                Else
                    dr("fldqsr") = math.Round(qsr(x), 6)
                End If
                qsw(x) = getFLDQSW(geschl, G, dr("flds"))
                If qsw(x) = 0 Then
                    dr("fldqsw") = DBNull.Value
                Else
                    dr("fldqsw") = math.Round(qsw(x), 6)
                End If

            Next
            ' Writes the rows of one year before the next G replaces dt and mds.
            mds.Update(tblname)
        Next
    End Sub

    ''' <summary>
    ''' Base qxw times the factors of group "w", rounded to 6 digits. qxw is read without the "0"
    ''' prefix used by the other getters.
    ''' </summary>
    Friend Function getFLDQSW(geschl As String, G As Integer, x As Integer) As Double
        Dim ck As Double
        Dim cl As Double
        Dim qsW As Double
        Dim drbasis As DataRow()
        Dim qxw As Double

        Select Case geschl.ToLower
            Case Is = "m"c
                drbasis = dtBasisM.Select("x=" & x)
                qxw = drbasis(0)("qxw")
            Case Is = "w"c
                drbasis = dtBasisW.Select("x=" & x)
                qxw = drbasis(0)("qxw")
            Case Is = "u"c
                drbasis = dtBasisU.Select("x=" & x)
                qxw = drbasis(0)("qxw")
        End Select
        ck = cKurz2018(G, x, geschl, "w")
        cl = cLang2018(G, x, geschl, "w")
        qsW = qxw * (ck * cl)
        Return math.Round(qsW, 6)
    End Function

    ''' <summary>
    ''' Computes qsg = qxi - (qxi - qxaa - ix * a) * lxa(x) / lxg(x), with a = 0.5*qxi / (1 -
    ''' 0.5*qxi), from the chains passed in; lxg(x) must be nonzero. Example: qxi 0.01, qxaa 0.002,
    ''' ix 0.003 and a ratio of 1 give a = 0.0050251, so 0.01 - 0.0079849 = 0.002015.
    ''' </summary>
    Friend Function getFLDQSG(lxa() As Double, lxg() As Double, geschl As String, G As Integer, x As Integer, qxi As Double, qxaa As Double, ix As Double, Optional modFaktor As Double = -1, Optional WAlter As Integer = 74) As Double

        Dim qsG As Double = 0
        Dim ags As Double


        ags = 0.5 * qxi
        ags = ags / (1 - 0.5 * qxi)
        ags = qxi - qxaa - ix * ags
        ags = ags * lxa(x) / lxg(x)
        ags = qxi - ags

        Return runden(ags, 6)

    End Function
    ''' <summary>
    ''' Same formula as the public overload, but it reads the module-level lxa/lxg chains filled by
    ''' test and create.
    ''' </summary>
    Private Function getFLDQSG(geschl As String, G As Integer, x As Integer, qxi As Double, qxaa As Double, ix As Double, Optional modFaktor As Double = -1, Optional WAlter As Integer = 74) As Double
        Dim qsG As Double = 0
        Dim ags As Double


        ags = 0.5 * qxi
        ags = ags / (1 - 0.5 * qxi)
        ags = qxi - qxaa - ix * ags
        ags = ags * lxa(x) / lxg(x)
        ags = qxi - ags

        Return runden(ags, 6)

    End Function
#Disable Warning IDE1006 ' Namensformatvorlagen
    ''' <summary>
    ''' Alternative qsg: above age 74 it is the base qxg scaled by the "r" factors. Otherwise it
    ''' uses the getFLDQSG formula with projected qsi and qsa and with fldis from the dt2005 tables.
    ''' </summary>
    Private Function getFLDQSG2(geschl As String, G As Integer, x As Integer) As Double
#Enable Warning IDE1006 ' Namensformatvorlagen
        Dim FLDIS As Double = getFLDIS(geschl, x)
        Dim qsg1 As Double
        Dim qxaagu As Double = getFLDQSI(geschl, G, x)
        Dim qxaagd As Double = getFLDQSA(geschl, G, x)
        Dim qxgx As Double

        ' For x > 74 the result is returned without the 6-digit rounding applied below.
        If x > 74 Then
            Dim drbasis As DataRow()
            Select Case geschl.ToLower
                Case Is = "m"c
                    drbasis = dtBasisM.Select("x=" & x)
                    qxgx = drbasis(0)("qxg")
                Case Is = "w"c
                    drbasis = dtBasisW.Select("x=" & x)
                    qxgx = drbasis(0)("qxg")
                Case Is = "u"c
                    drbasis = dtBasisU.Select("x=" & x)
                    qxgx = drbasis(0)("qxg")
            End Select
            qsg1 = cKurz2018(G, x, geschl, "r") * cLang2018(G, x, geschl, "r")
            Return qxgx * qsg1
        End If

        getFLDQSG2 = (0.5 * qxaagu)
        getFLDQSG2 = getFLDQSG2 / (1 - (0.5 * qxaagu))
        getFLDQSG2 = qxaagu - qxaagd - FLDIS * getFLDQSG2
        getFLDQSG2 = getFLDQSG2 * lxa(x) / lxg(x)
        getFLDQSG2 = qxaagu - getFLDQSG2
        Return math.Round(getFLDQSG2, 6)
    End Function


    ''' <summary>
    ''' Base qxaa times the factors of group "a", rounded to 6 digits.
    ''' </summary>
    Friend Function getFLDQSA(geschl As String, G As Integer, x As Integer) As Double
        Dim qsA As Double
        Dim ck As Double
        Dim cl As Double

        Dim drbasis As DataRow()
        Dim qxaa As Double

        Select Case geschl.ToLower
            Case Is = "m"c
                drbasis = dtBasisM.Select("x=" & x)
                qxaa = "0" & drbasis(0)("qxaa")
            Case Is = "w"c
                drbasis = dtBasisW.Select("x=" & x)
                qxaa = "0" & drbasis(0)("qxaa")
            Case Is = "u"c
                drbasis = dtBasisU.Select("x=" & x)
                qxaa = "0" & drbasis(0)("qxaa")
        End Select

        ck = cKurz2018(G, x, geschl, "a")
        cl = cLang2018(G, x, geschl, "a")
        qsA = math.Round(ck * cl * qxaa, 6)
        Return qsA
    End Function


    ''' <summary>
    ''' Short-term factor (1 - fkx)^(G + x - 2018), with the exponent held to -10..10. Unknown
    ''' geschl leaves fkx at 0 and the factor at 1. personengruppe is matched case-sensitively,
    ''' while geschl is lowered first.
    ''' </summary>
    Friend Function cKurz2018(G As Integer, x As Integer, geschl As String, personengruppe As String) As Double
        Dim trend As trend
        Dim fkx As Double
        Dim flx As Double

        Select Case geschl.ToLower
            Case Is = "m"c
                ' A missing age key makes the Collection lookup throw.
                trend = colTrendM("i" & x)
                Select Case personengruppe
                    Case "a", "Aktive(r)", "ehem. Aktive(r)"
                        fkx = trend.fkxa
                        flx = trend.flxa
                    Case "i", "Invalide", "Waise (lebensl. Zahlung)"
                        fkx = trend.fkxi
                        flx = trend.flxi
                    Case "r", "Rentner(in)", "Waise"
                        fkx = trend.fkxr
                        flx = trend.flxr
                    Case Is = "w", "Witwe(r)"
                        fkx = trend.fkxw
                        flx = trend.flxw
                    ' Stop halts in the debugger; if execution continues, fkx stays 0.
                    Case Else
                        Stop
                End Select
            Case Is = "w"c
                trend = colTrendW("i" & x)
                Select Case personengruppe
                    Case "a", "Aktive(r)", "ehem. Aktive(r)"
                        fkx = trend.fkxa
                        flx = trend.flxa
                    Case "i", "Invalide", "Waise (lebensl. Zahlung)"
                        fkx = trend.fkxi
                        flx = trend.flxi
                    Case "r", "Rentner(in)", "Waise"
                        fkx = trend.fkxr
                        flx = trend.flxr
                    Case Is = "w", "Witwe(r)"
                        fkx = trend.fkxw
                        flx = trend.flxw
                    Case Else
                        Stop
                End Select
            Case Is = "u"c
                trend = colTrendu("i" & x)
                Select Case personengruppe
                    Case "a", "Aktive(r)", "ehem. Aktive(r)"
                        fkx = trend.fkxa
                        flx = trend.flxa
                    Case "i", "Invalide", "Waise (lebensl. Zahlung)"
                        fkx = trend.fkxi
                        flx = trend.flxi
                    Case "r", "Rentner(in)", "Waise"
                        fkx = trend.fkxr
                        flx = trend.flxr
                    Case Is = "w", "Witwe(r)"
                        fkx = trend.fkxw
                        flx = trend.flxw
                    Case Else
                        Stop
                End Select
        End Select

        ' Example: G 1990, x 40 gives 2030 > 2028, so the factor is (1 - fkx)^10; with fkx 0.02 it
        ' is 0.98^10 ≈ 0.817. G 1990, x 25 gives 2015, so 0.98^-3 ≈ 1.063.
        If G + x < 2008 Then
            cKurz2018 = (1 - fkx) ^ -10
        ElseIf G + x >= 2008 And G + x <= 2028 Then
            cKurz2018 = (1 - fkx) ^ (G + x - 2018)
        ElseIf G + x > 2028 Then
            cKurz2018 = (1 - fkx) ^ 10
        End If

    End Function
    ''' <summary>
    ''' Long-term factor, 1 for G + x from 2008 to 2028 and a power of (1 - flx) outside that range.
    ''' Together with cKurz2018 the product stays continuous at both ends of the range.
    ''' </summary>
    Friend Function cLang2018(G As Integer, x As Integer, geschl As String, personenGruppe As String) As Double
        Dim trend As trend
        Dim fkx As Double
        Dim flx As Double

        Select Case geschl.ToLower
            Case Is = "m"c
                trend = colTrendM("i" & x)
                Select Case personenGruppe
                    Case "a", "Aktive(r)", "ehem. Aktive(r)"
                        fkx = trend.fkxa
                        flx = trend.flxa
                    Case "i", "Invalide", "Waise (lebensl. Zahlung)"
                        fkx = trend.fkxi
                        flx = trend.flxi
                    Case "r", "Rentner(in)", "Waise"
                        fkx = trend.fkxr
                        flx = trend.flxr
                    Case Is = "w", "Witwe(r)"
                        fkx = trend.fkxw
                        flx = trend.flxw
                    Case Else
                        Stop
                End Select
            Case Is = "w"c
                trend = colTrendW("i" & x)
                Select Case personenGruppe
                    Case "a", "Aktive(r)", "ehem. Aktive(r)"
                        fkx = trend.fkxa
                        flx = trend.flxa
                    Case "i", "Invalide", "Waise (lebensl. Zahlung)"
                        fkx = trend.fkxi
                        flx = trend.flxi
                    Case "r", "Rentner(in)", "Waise"
                        fkx = trend.fkxr
                        flx = trend.flxr
                    Case Is = "w", "Witwe(r)"
                        fkx = trend.fkxw
                        flx = trend.flxw
                    Case Else
                        Stop
                End Select
            Case Is = "u"c
                trend = colTrendu("i" & x)
                Select Case personenGruppe
                    Case "a", "Aktive(r)", "ehem. Aktive(r)"
                        fkx = trend.fkxa
                        flx = trend.flxa
                    Case "i", "Invalide", "Waise (lebensl. Zahlung)"
                        fkx = trend.fkxi
                        flx = trend.flxi
                    Case "r", "Rentner(in)", "Waise"
                        fkx = trend.fkxr
                        flx = trend.flxr
                    Case Is = "w", "Witwe(r)"
                        fkx = trend.fkxw
                        flx = trend.flxw
                    Case Else
                        Stop
                End Select
        End Select

        ' Example: G 1960, x 20 gives 1980, so the exponent is -28; G 2100, x 30 gives 2130, so
        ' the exponent is 102.
        If G + x < 2008 Then
            cLang2018 = (1 - flx) ^ (G + x - 2008)
        ElseIf G + x >= 2008 And G + x <= 2028 Then
            cLang2018 = 1
        ElseIf G + x > 2028 Then
            cLang2018 = (1 - flx) ^ (G + x - 2028)
        End If

    End Function

    ''' <summary>
    ''' Same combined factor that the getters form inline as ck * cl.
    ''' </summary>
    Friend Function getC(geschl As String, G As Integer, x As Integer, personengruppe As String) As Double
        Return cLang2018(G, x, geschl, personengruppe) * cKurz2018(G, x, geschl, personengruppe)
    End Function

    ''' <summary>
    ''' Base qxi times the factors of group "i", rounded to 6 digits.
    ''' </summary>
    Friend Function getFLDQSI(geschl As String, G As Integer, x As Integer) As Double
        Dim ck As Double
        Dim cl As Double
        Dim qsi As Double
        Dim drbasis As DataRow()
        Dim qxi As Double

        Select Case geschl.ToLower
            Case Is = "m"c
                drbasis = dtBasisM.Select("x=" & x)
                qxi = "0" & drbasis(0)("qxi")
            Case Is = "w"c
                drbasis = dtBasisW.Select("x=" & x)
                qxi = "0" & drbasis(0)("qxi")
            Case Is = "u"c
                drbasis = dtBasisU.Select("x=" & x)
                qxi = "0" & drbasis(0)("qxi")
        End Select

        ck = cKurz2018(G, x, geschl, "i")
        cl = cLang2018(G, x, geschl, "i")
        qsi = math.Round(ck * cl * qxi, 6)
        Return qsi
    End Function

    ''' <summary>
    ''' ix * (1 - 0.5*qxaaG) / (1 - 0.5*(h - Sqrt(h^2 - 2*qxaa))), with h = 0.5*(2 + qxaa - ix);
    ''' base qxaa and ix enter the root and the projected qxaaG enters the numerator. If h^2 &lt;
    ''' 2*qxaa, Math.Sqrt yields NaN.
    ''' </summary>
    Friend Function getFLDIS2(geschl As String, x As Integer, qxaaG As Double) As Double
        Dim drbasis As DataRow()
        Dim qxaa As Double
        Dim ix As Double

        Select Case geschl.ToLower
            Case Is = "m"c
                drbasis = dtBasisM.Select("x=" & x)
                qxaa = "0" & drbasis(0)("qxaa")
                ix = "0" & drbasis(0)("ix")
            Case Is = "w"c
                drbasis = dtBasisW.Select("x=" & x)
                qxaa = "0" & drbasis(0)("qxaa")
                ix = "0" & drbasis(0)("ix")
            Case Is = "u"c
                drbasis = dtBasisU.Select("x=" & x)
                qxaa = "0" & drbasis(0)("qxaa")
                ix = "0" & drbasis(0)("ix")
        End Select

        getFLDIS2 = (ix * (1 - (0.5 * qxaaG)))
        ' Example: qxaa = qxaaG = 0.002 and ix = 0.003 give h = 0.9995, a root of 0.997497 and a
        ' denominator of 0.9989985, so 0.002997 / 0.9989985 ≈ 0.003000.
        getFLDIS2 = getFLDIS2 / (1 - 0.5 * ((0.5 * (2 + qxaa - ix)) - math.Sqrt((0.5 * (2 + qxaa - ix)) ^ 2 - 2 * qxaa)))
        Return math.Round(getFLDIS2, 6)
    End Function
    ''' <summary>
    ''' This getter, like getFLDHS and getFLDSS, returns the stored value for age x from the
    ''' 2018?2018 table, whatever G is. A geschl other than m, w or u returns 0, and a missing age
    ''' throws on (0).
    ''' </summary>
    Friend Function getFLDIS(geschl As String, x As Integer) As Double
        Select Case geschl.ToLower
            Case Is = "m"c
                Return dt2005M.Select("flds=" & x)(0)("fldis")
            Case Is = "w"c
                Return dt2005W.Select("flds=" & x)(0)("fldis")
            Case Is = "u"c
                Return dt2005U.Select("flds=" & x)(0)("fldis")
        End Select
    End Function
    Friend Function getFLDHS(geschl As String, x As Integer) As Double
        Select Case geschl.ToLower
            Case Is = "m"c
                Return dt2005M.Select("flds=" & x)(0)("fldhs")
            Case Is = "w"c
                Return dt2005W.Select("flds=" & x)(0)("fldhs")
            Case Is = "u"c
                Return dt2005U.Select("flds=" & x)(0)("fldhs")
        End Select
    End Function

    Friend Function getFLDSS(geschl As String, x As Integer) As Double
        Select Case geschl.ToLower
            Case Is = "m"c
                Return dt2005M.Select("flds=" & x)(0)("fldss")
            Case Is = "w"c
                Return dt2005W.Select("flds=" & x)(0)("fldss")
            Case Is = "u"c
                Return dt2005U.Select("flds=" & x)(0)("fldss")
        End Select
    End Function

    ''' <summary>
    ''' Loads the trend, base and reference tables once into the module fields and builds the trend
    ''' collections; later calls do nothing while mdsProj is set.
    ''' </summary>
    Friend Sub openProjektion()
        Dim dr As DataRow
        Dim dtM As DataTable
        Dim dtW As DataTable
        Dim dtU As DataTable
        Dim trend As trend

        If mdsProj Is Nothing Then
            If berechenePersonOnScreen Then frmBestandFunc.globFrmBestand.ScreenWait(True, "Initialisiere Projektion")

            mdsProj = New clsMultiDS("Select * from 2_Trend2018M", "2_Trend2018M", HPRhnConn, False, Nothing, True)
            mdsProj.Add("Select * from 2_Trend2018W", "2_Trend2018W", False, Nothing, True)
            mdsProj.Add("Select * from 2_Trend2018U", "2_Trend2018U", False, Nothing, True)
            mdsProj.Add("Select * from 1_Basis2018M", "1_Basis2018M", False, Nothing, True)
            mdsProj.Add("Select * from 1_Basis2018W", "1_Basis2018W", False, Nothing, True)
            mdsProj.Add("Select * from 1_Basis2018U", "1_Basis2018U", False, Nothing, True)

            ' These tables fill dt2005M/W/U, the fixed source of fldis, fldhs and fldss.
            mdsProj.Add("Select * from 2018M2018", "2018M2018", False, Nothing, True)
            mdsProj.Add("Select * from 2018W2018", "2018W2018", False, Nothing, True)
            mdsProj.Add("Select * from 2018U2018", "2018U2018", False, Nothing, True)

            dtM = mdsProj.DataTable("2_Trend2018M")
            dtW = mdsProj.DataTable("2_Trend2018W")
            dtU = mdsProj.DataTable("2_Trend2018U")

            dtBasisM = mdsProj.DataTable("1_Basis2018M")
            dtBasisW = mdsProj.DataTable("1_Basis2018W")
            dtBasisU = mdsProj.DataTable("1_Basis2018U")

            dt2005M = mdsProj.DataTable("2018M2018")
            dt2005W = mdsProj.DataTable("2018W2018")
            dt2005U = mdsProj.DataTable("2018U2018")

            ' Each row becomes one trend record keyed "i" & x; null rates become 0 through the "0"
            ' prefix, and a duplicate x makes Collection.Add throw.
            colTrendM = New Collection
            For Each dr In dtM.Rows
                trend = New trend
                trend.fkxa = "0" & dr("fkxa")
                trend.flxa = "0" & dr("flxa")
                trend.fkxi = "0" & dr("fkxi")
                trend.flxi = "0" & dr("flxi")
                trend.fkxr = "0" & dr("fkxr")
                trend.flxr = "0" & dr("flxr")
                trend.fkxw = "0" & dr("fkxw")
                trend.flxw = "0" & dr("flxw")
                colTrendM.Add(trend, "i" & dr("x"))
            Next

            colTrendW = New Collection
            For Each dr In dtW.Rows
                trend = New trend
                trend.fkxa = "0" & dr("fkxa")
                trend.flxa = "0" & dr("flxa")
                trend.fkxi = "0" & dr("fkxi")
                trend.flxi = "0" & dr("flxi")
                trend.fkxr = "0" & dr("fkxr")
                trend.flxr = "0" & dr("flxr")
                trend.fkxw = "0" & dr("fkxw")
                trend.flxw = "0" & dr("flxw")
                colTrendW.Add(trend, "i" & dr("x"))
            Next

            colTrendu = New Collection
            For Each dr In dtU.Rows
                trend = New trend
                trend.fkxa = "0" & dr("fkxa")
                trend.flxa = "0" & dr("flxa")
                trend.fkxi = "0" & dr("fkxi")
                trend.flxi = "0" & dr("flxi")
                trend.fkxr = "0" & dr("fkxr")
                trend.flxr = "0" & dr("flxr")
                trend.fkxw = "0" & dr("fkxw")
                trend.flxw = "0" & dr("flxw")
                colTrendu.Add(trend, "i" & dr("x"))
            Next

        End If
    End Sub
    Friend Sub closeProjektion()
    End Sub
    ''' <summary>
    ''' Per-age trend rates: fk* for the short-term factor and fl* for the long-term factor, for the
    ''' groups a, i, r and w.
    ''' </summary>
    Private Class trend
        Friend flxa As Double
        Friend fkxa As Double
        Friend fkxi As Double
        Friend flxi As Double
        Friend fkxr As Double
        Friend flxr As Double
        Friend fkxw As Double
        Friend flxw As Double
    End Class

End Module

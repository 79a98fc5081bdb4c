' Prepares per-person inputs in module-level buffers, and spreads the difference between two
' mortality-table results over result rows. fn_buf_ktab fills buf_kuerzungsfaktor,
' buf_kuerzErrechnen and the 117-slot buf_ktab from the person row and its yearly factor rows.
' getZinsVektor builds a yearly interest vector from the zinsvektor table and falls back to
' buf_VorsorgeZinsFuss where a year is missing. handleVerteilung needs the second result row to
' already hold values for both tables, and shifts a share of their difference into the Teilwert
' table and the main result row for the changeover year and the year after. The functions share
' module state such as buf_gebdat, rgBerechnungsStichTag and the glob_ flags instead of passing it
' as parameters.
Partial Module vma

    Friend Enum baustein
        NIX
        rente
        beihilfe
        jubi
        ATZ
    End Enum
    ''' <summary>
    ''' Always returns an empty string, so its effect lies only in the three buffers. Every branch
    ''' first resets buf_ktab slots 0 to 116 to -1, so no entry from a previous person survives, and
    ''' only the computed-factor branch then fills slots.
    ''' </summary>
    Friend Function fn_buf_ktab(buf_sd_versregel As String, drPerson As DataRow, drsTZ() As DataRow, gebdat As String) As String

        Dim j As Integer

        Dim dr As DataRow
        Dim k As Integer

        'nur für Beamtenversorgung wird der kuerzungsfaktor ermittelt
        Dim gebjahr As Integer = 0
        ' gebjahr stays 0 for an unparsable birth date, which sends the person to the first branch
        ' just like any rule other than Beamtenversorgung.
        If IsDate(gebdat) Then
            gebjahr = CDate(gebdat).Year
        End If
        If (buf_sd_versregel <> "Beamtenversorgung") Or gebjahr = 0 Then
            buf_kuerzungsfaktor = 0
            buf_kuerzErrechnen = True
            For j = 0 To 116
                buf_ktab(j) = -1
            Next
        ElseIf drPerson("KuerzErrechnen") Then
            buf_kuerzungsfaktor = 0
            buf_kuerzErrechnen = True
            For j = 0 To 116
                buf_ktab(j) = -1
            Next

            If drsTZ IsNot Nothing Then
                For j = 0 To drsTZ.Length - 1
                    dr = drsTZ(j)
                    If dr.RowState <> DataRowState.Deleted Then 'nur gültige DS akzeptieren

                        ' Only years with exactly four characters and non-empty factors are used.
                        If (dr("Jahr") & "").ToString.Length = 4 Then

                            If dr("Faktor").ToString.Length > 0 Then
                                ' The slot is the age reached in that year, e.g. birth year 1960
                                ' and Jahr 2021 give slot 61. Ages of 0 or below and above 116 are
                                ' ignored, so slot 0 always stays -1.
                                Dim jahr As Integer = dr("Jahr")
                                If (jahr - gebjahr > 0 And (jahr - gebjahr <= UBound(buf_ktab))) Then
                                    buf_ktab(jahr - gebjahr) = dr("Faktor").ToString
                                End If
                            End If

                        End If
                    End If
                Next
            End If
        Else
            ' Prefixing "0" turns an empty or null Kuerzfaktor into 0 before conversion. A zero
            ' factor is replaced by 1 both in the buffer and in the person row, so the row itself
            ' is changed as a side effect.
            buf_kuerzungsfaktor = "0" & drPerson("Kuerzfaktor")
            If buf_kuerzungsfaktor = 0 Then
                buf_kuerzungsfaktor = 1 'ab 03.10.2015
                drPerson("Kuerzfaktor") = 1
            End If
            buf_kuerzErrechnen = False
            For k = 0 To 116
                buf_ktab(k) = -1
            Next

        End If

        Return ""
    End Function
    ''' <summary>
    ''' Returns 117 yearly rates as fractions, where slot i belongs to the birth year from
    ''' buf_gebdat plus i, moved back one year when buf_rKorr is 1. Slot 116 is never written and
    ''' stays 0.
    ''' </summary>
    Private Function getZinsVektor(gebJahr As Integer, buf_tws() As Date) As Single()
        Dim buf_pers_gebdat As Date
        Dim rg_bewerber_stichtag As Date
        Dim buf_rKorr As Integer

        Dim drs() As DataRow
        Dim icount As Integer

        Dim buf_zinsvektor(116) As Single

        ' Loading from one year before the birth year covers the earliest year a shifted lookup
        ' can ask for.
        Dim clsZ As clsMultiDS = New clsMultiDS("Select * from zinsvektor WHERE jahr >= " & (buf_gebdat.Year - 1) & " order by jahr",
                                                    "zinsvektor",
                                                    hpr5Conn, False, Nothing, False)
        Dim dtZ As DataTable = clsZ.DataTable("zinsvektor")

        icount = 0

        ' Moving the birthday into 2000 and the reference day into 2001 keeps only their month and
        ' day. The comparison through vmb.f_Alter then depends on where both dates fall within the
        ' calendar year, not on the real years.
        buf_pers_gebdat = DateSerial(2000, buf_gebdat.Month, buf_gebdat.Day)
        rg_bewerber_stichtag = DateSerial(2001, rgBerechnungsStichTag.Month, rgBerechnungsStichTag.Day)

        If (vmb.f_Alter(buf_pers_gebdat, rg_bewerber_stichtag, "G") > 1.5) Then
            buf_rKorr = 1
        Else
            buf_rKorr = 0
        End If
        'ab dem ersten Jahr das vorsorgezinsfuss sichern
        For icount = 0 To 115
            ' Both sources are percentages divided by 100, e.g. 3.5 becomes 0.035.
            drs = dtZ.Select("Jahr=" & buf_gebdat.Year + icount - buf_rKorr)
            If drs.Length = 0 Then
                buf_zinsvektor(icount) = buf_VorsorgeZinsFuss / 100
            Else
                buf_zinsvektor(icount) = drs(0)("wert") / 100
            End If

        Next
        getZinsVektor = buf_zinsvektor
    End Function
    ''' <summary>
    ''' Acts only when the calculation year is the changeover year taken from ergStichtag18 or the
    ''' year after. In every other case, and for standard runs, non-Teilwert runs or tables other
    ''' than the two Heubeck names, it returns without changing anything. Its return value is always
    ''' an empty string.
    ''' </summary>
    Friend Function handleVerteilung(ByRef dtTw As DataTable, drErg As DataRow, drErg2 As DataRow) As String
        Dim Stichtag2018 As Date
        If glob_standard Then
            Return ""
        End If
        If Not isTeilwertVerfahren Then
            Return ""
        End If
        If drErg2.Item("ergStichtag18") Is DBNull.Value Then
            Return ""
        End If
        Stichtag2018 = CDate(drErg2.Item("ergStichtag18"))
        If Not (rgBerechnungsStichTag.Year = Stichtag2018.Year Or rgBerechnungsStichTag.Year = Stichtag2018.Year + 1) Then
            Return ""
        End If

        Dim differenzZuProgress As Double

        Dim differenzATZToProgress As Double

        Dim differenzJubToProgress As Double

        Dim differenzBeihfToProgress As Double

        Dim progressJahrDivBerechJahr As Double
        Dim progressJahrDivBerechJahrATZ As Double
        Dim progressJahrDivBerechJahrJUB As Double
        Dim progressJahrDivBerechJahrBeihf As Double

        Dim progressJahrDivBerechJahr2 As Double
        Dim progressJahrDivBerechJahrATZ2 As Double
        Dim progressJahrDivBerechJahrJUB2 As Double
        Dim progressJahrDivBerechJahrBeihf2 As Double
        Dim erg As String = ""

        ' Each difference is the 2018 value minus the 2005 value from the second result row, with
        ' null or empty read as 0. The ATZ, Jubiläum and Beihilfe differences stay 0 when their
        ' global flag is off.
        differenzZuProgress = ("0" & drErg2.Item("erg2018")) - ("0" & drErg2.Item("erg2005"))

        If glob_atz Then
            differenzATZToProgress = ("0" & drErg2.Item("ergATZ2018")) - ("0" & drErg2.Item("ergATZ2005"))
        End If
        If glob_Jubilaeum Then
            differenzJubToProgress = ("0" & drErg2.Item("ergJUB2018")) - ("0" & drErg2.Item("ergJUB2005"))
        End If
        If glob_beih Then
            differenzBeihfToProgress = ("0" & drErg2.Item("ergBH2018")) - ("0" & drErg2.Item("ergBH2005"))
        End If

        'Eine Gesamtdifferenz muss auf mehrere Jahre aufgeteilt werden.
        '31.03.2019
        If rgRichtTafel = "Heubeck2005G" Then
            'Ermittlüngsferrenzen je AK durch 3 teilen.
            progressJahrDivBerechJahr = differenzZuProgress * 1 / 3
            progressJahrDivBerechJahrATZ = differenzATZToProgress * 1 / 3
            progressJahrDivBerechJahrJUB = differenzJubToProgress * 1 / 3
            progressJahrDivBerechJahrBeihf = differenzBeihfToProgress * 1 / 3
        ElseIf rgRichtTafel = "Heubeck2018G" Then
            ' Example with a difference of 300: under Heubeck2005G the changeover year gets +100
            ' and the following year 0. Under Heubeck2018G the changeover year gets -200 and the
            ' following year -100.
            progressJahrDivBerechJahr = differenzZuProgress * -2 / 3
            progressJahrDivBerechJahrATZ = differenzATZToProgress * -2 / 3
            progressJahrDivBerechJahrJUB = differenzJubToProgress * -2 / 3
            progressJahrDivBerechJahrBeihf = differenzBeihfToProgress * -2 / 3

            ' These second-year amounts are set only under Heubeck2018G. Under Heubeck2005G they
            ' remain 0, so following-year values are only rounded by CLng.
            progressJahrDivBerechJahr2 = differenzZuProgress * -1 / 3 '1/3 der Differenz
            progressJahrDivBerechJahrBeihf2 = differenzBeihfToProgress * -1 / 3
            progressJahrDivBerechJahrATZ2 = differenzATZToProgress * -1 / 3
            progressJahrDivBerechJahrJUB2 = differenzJubToProgress * -1 / 3
        Else
            Return ""
        End If

        Dim dri As DataRow
        For Each dri In dtTw.Rows

            ' Changeover rows must match the full Stichtag date, while following-year rows match
            ' by year only. Pension (twg) and Beihilfe (bht) values change only where bwg is
            ' positive, while ATZ and Jubiläum values change regardless. CLng rounds each sum to a
            ' whole number with banker's rounding, e.g. 150.5 becomes 150.
            If dri.Item("Stichtag") = Stichtag2018 Then
                If "0" & dri.Item("bwg") > 0 AndAlso isTeilwertVerfahren Then
                    dri.Item("twg") = CLng(("0" & dri.Item("twg")) + progressJahrDivBerechJahr)
                    If glob_beih Then
                        dri.Item("bht") = CLng(("0" & dri.Item("bht")) + progressJahrDivBerechJahrBeihf)
                    End If
                End If
                If glob_atz Then
                    dri.Item("atz") = CLng(("0" & dri.Item("atz")) + progressJahrDivBerechJahrATZ)
                End If
                If glob_Jubilaeum Then
                    dri.Item("twj") = CLng(("0" & dri.Item("twj")) + progressJahrDivBerechJahrJUB)
                End If
            End If
            If CDate(dri.Item("Stichtag")).Year = Stichtag2018.Year + 1 Then
                If "0" & dri.Item("bwg") > 0 AndAlso isTeilwertVerfahren Then
                    dri.Item("twg") = CLng(("0" & dri.Item("twg")) + progressJahrDivBerechJahr2)
                    If glob_beih Then
                        dri.Item("bht") = CLng(("0" & dri.Item("bht")) + progressJahrDivBerechJahrBeihf2)
                    End If
                End If
                If glob_atz Then
                    dri.Item("atz") = CLng(("0" & dri.Item("atz")) + progressJahrDivBerechJahrATZ2)
                End If
                If glob_Jubilaeum Then
                    dri.Item("twj") = CLng(("0" & dri.Item("twj")) + progressJahrDivBerechJahrJUB2)
                End If
            End If

        Next
        ' The main result row gets the same amounts as the table rows for the year being
        ' calculated, but without the bwg check used for the table rows.
        If rgBerechnungsStichTag.Year = Stichtag2018.Year Then
            drErg("ErgTeilwertVorsorge") = CLng(("0" & drErg("ErgTeilwertVorsorge")) + progressJahrDivBerechJahr)
            If glob_atz Then
                drErg("ErgBarwertATZ") = CLng(("0" & drErg("ErgBarwertATZ")) + progressJahrDivBerechJahrATZ)
            End If
            If glob_Jubilaeum Then
                drErg("ergTeilwertJub") = CLng(("0" & drErg("ergTeilwertJub")) + progressJahrDivBerechJahrJUB)
            End If
            If glob_beih Then
                drErg("ergTeilwertBeihilfe") = CLng(("0" & drErg("ergTeilwertBeihilfe")) + progressJahrDivBerechJahrBeihf)
            End If
        End If
        If rgBerechnungsStichTag.Year = Stichtag2018.Year + 1 Then
            drErg("ErgTeilwertVorsorge") = CLng(("0" & drErg("ErgTeilwertVorsorge")) + progressJahrDivBerechJahr2)
            If glob_atz Then
                drErg("ErgBarwertATZ") = CLng(("0" & drErg("ErgBarwertATZ")) + progressJahrDivBerechJahrATZ2)
            End If
            If glob_Jubilaeum Then
                drErg("ergTeilwertJub") = CLng(("0" & drErg("ergTeilwertJub")) + progressJahrDivBerechJahrJUB2)
            End If
            If glob_beih Then
                drErg("ergTeilwertBeihilfe") = CLng(("0" & drErg("ergTeilwertBeihilfe")) + progressJahrDivBerechJahrBeihf2)
            End If
        End If


        Return erg

    End Function
End Module

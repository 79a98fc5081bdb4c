''' <summary>
''' Derives retirement ages and dates from a birth date, and reads shared state such as
''' clsbundesland, buf_gebdat, buf_anrbeg and rgBerechnungsStichTag. getRenteAbmitAnhebung picks a
''' whole-year age from the person, the client cache or the global RenteAb setting. It passes most
''' results through _45Dienstjahre and may cap them at a cutoff date using getRentenEintrittsDatum.
''' getRentenEintrittsDatumEcht builds an exact date from year and month tables, or gets it from the
''' state class.
''' </summary>
Module RentenEintritt

    Friend Function getRentenEintrittsDatumEcht(ByVal gebDat As Date, ByVal vers As String) As Date
        ' Civil-service pension or Altersgeld cases go to the state class when one is loaded; the
        ' fire-service flag comes from the shared buf_zulage.
        If (vers = "Beamtenversorgung" Or buf_isAltersgeld) AndAlso clsbundesland IsNot Nothing Then
            Return clsbundesland.getRentenEintrittsDatumEcht(gebDat, buf_zulage.StartsWith("Feuer"), rg45DienstJahre)
        End If
        ' For example, a birth date of 15.05.1960 gives 66 years and 4 months, so 15.09.2026,
        ' which the step below turns into 01.10.2026.
        Dim jahre As Single = getJahreEA(gebDat.Year)
        Dim monate As Single = getMonateEA(gebDat.Year)
        getRentenEintrittsDatumEcht = DateAdd(DateInterval.Year, jahre, gebDat)
        If monate > 0 Then
            getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, monate, getRentenEintrittsDatumEcht)
        End If
        With getRentenEintrittsDatumEcht
            If gebDat.Day <> 1 Then
                getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatumEcht)
                getRentenEintrittsDatumEcht = DateSerial(getRentenEintrittsDatumEcht.Year, getRentenEintrittsDatumEcht.Month, 1)
            End If
        End With
    End Function
    ''' <summary>
    ''' Base age by birth year: 65 up to 1957, 66 for 1958 to 1963, 67 from 1964.
    ''' </summary>
    Private Function getJahreEA(ByVal gebjahr As Integer) As Integer

        If gebjahr < 1958 Then : getJahreEA = 65 : End If
        If gebjahr > 1957 And gebjahr < 1964 Then : getJahreEA = 66 : End If
        If gebjahr > 1963 Then : getJahreEA = 67 : End If
    End Function

    ''' <summary>
    ''' Months added to the base age are 1 to 11 for 1947 to 1957, then 2 to 10 in steps of two for
    ''' 1959 to 1963, so 1958 gives exactly 66 years and 1964 on exactly 67.
    ''' </summary>
    Private Function getMonateEA(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1947 Then
            Return 0
        Else
            Select Case gebjahr
                Case 1947
                    Return 1
                Case 1948
                    Return 2
                Case 1949
                    Return 3
                Case 1950
                    Return 4
                Case 1951
                    Return 5
                Case 1952
                    Return 6
                Case 1953
                    Return 7
                Case 1954
                    Return 8
                Case 1955
                    Return 9
                Case 1956
                    Return 10
                Case 1957
                    Return 11
                Case 1959
                    Return 2
                Case 1960
                    Return 4
                Case 1961
                    Return 6
                Case 1962
                    Return 8
                Case 1963
                    Return 10
                Case Else
                    Return 0
            End Select
        End If

    End Function
    Friend Function getRentenEintrittsDatum(ByVal renteAb As Single, ByVal gebDat As Date) As Date
        Dim jahre, monate As Single
        jahre = Fix(renteAb)
        ' The fraction of a year becomes days at 365 per year, so renteAb 65.5 adds 65 years and
        ' then 182.5 days.
        monate = (renteAb - jahre) * 365
        getRentenEintrittsDatum = DateAdd(DateInterval.Year, jahre, gebDat)
        If monate > 0 Then
            getRentenEintrittsDatum = DateAdd(DateInterval.Day, monate, getRentenEintrittsDatum)
        End If
        With getRentenEintrittsDatum
            If gebDat.Day <> 1 Then
                getRentenEintrittsDatum = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatum)
                getRentenEintrittsDatum = DateSerial(getRentenEintrittsDatum.Year, getRentenEintrittsDatum.Month, 1)
            End If
        End With
    End Function
    Friend Function getRenteAbmitAnhebung(ByVal renteAbPerson As String, ByVal mid As String, ByVal gebDat As String, ByVal buf_sd_dv As String, ByVal buf_zulage As String, ByVal buf_eintritt As String, ByVal laufBahn As String, ByVal buf_ktab() As Double, ByVal buf_kuerzErrechnen As Boolean, ByVal mandantCache As cache, ByVal isBeamtenVersorgung As Boolean) As Integer
        ' The shared buf_rente45Dienstjahre is reset on every call, before any early return.
        buf_rente45Dienstjahre = 99
        If IsNumeric(renteAbPerson) Then
            ' Values up to 20, or text such as G, fall through to the later rules.
            If renteAbPerson > 20 Then Return renteAbPerson 'in Person definierte Rente anstatt Anhebung
        End If
        ' For fire-service civil servants, AltersgrenzeFeuerwehr gives the age and _45Dienstjahre
        ' then adjusts it, using the shared buf_gebdat and buf_anrbeg.
        If buf_zulage.StartsWith("Feuer") And isBeamtenVersorgung Then Return _45Dienstjahre.getRente45Dienstjahre(buf_eintritt, buf_anrbeg, buf_gebdat, AltersgrenzeFeuerwehr.getRenteAbFeuerwehr(renteAbPerson, laufBahn, gebDat), buf_kuerzErrechnen, buf_ktab, buf_sd_dv, buf_zulage, isBeamtenVersorgung)
        Dim mandantauswahl As String
        Dim gebJahr As Integer
        Dim renteab As String
        If IsNumeric(mid) Then
            mandantauswahl = mandantCache.getRenteAbMandant(mid)
            If IsNumeric(mandantauswahl) Then
                If mandantauswahl > 20 Then Return _45Dienstjahre.getRente45Dienstjahre(buf_eintritt, buf_anrbeg, buf_gebdat, mandantauswahl, buf_kuerzErrechnen, buf_ktab, buf_sd_dv, buf_zulage, isBeamtenVersorgung)
            End If
        End If
        ' The global setting defaults to 65; G at either level makes the age depend on birth year,
        ' and any other value is returned as the age.
        renteab = getDrRGa("RenteAb", 65)
        If renteab.ToUpper = "G" Or renteAbPerson.ToUpper = "G" Then

            If Not IsDate(gebDat) Then Return 0
            gebJahr = CDate(gebDat).Year
            ' Without a state class, or outside civil service, a 1952 birth year gives 65, 1953 to
            ' 1961 give 66, and 1962 on give 67.
            If clsbundesland Is Nothing Or Not glob_beamt Then
                If gebJahr < 1953 Then
                    getRenteAbmitAnhebung = 65
                ElseIf gebJahr < 1962 Then
                    getRenteAbmitAnhebung = 66
                Else
                    getRenteAbmitAnhebung = 67
                End If
            Else
                getRenteAbmitAnhebung = clsbundesland.getRentenEintrittsDatumGerundet(CDate(gebDat))
            End If
            getRenteAbmitAnhebung = _45Dienstjahre.getRente45Dienstjahre(buf_eintritt, buf_anrbeg, buf_gebdat, getRenteAbmitAnhebung, buf_kuerzErrechnen, buf_ktab, buf_sd_dv, buf_zulage, isBeamtenVersorgung)
        Else
            Return renteab
        End If
        ' A cutoff year above 1900 marks a set calculation date; the listed statuses are never
        ' capped.
        If rgBerechnungsStichTag.Year > 1900 Then
            Select Case buf_sd_dv
                Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit", "Invalide", "Waise (lebensl. Zahlung)"
                Case Else
                    ' A retirement date after the cutoff makes the age the cutoff year minus birth
                    ' year minus 1, so born 1960, age 67 and cutoff 2020 give 59; buf_gebdat is
                    ' used here, not gebDat.
                    If getRentenEintrittsDatum(getRenteAbmitAnhebung, buf_gebdat) > rgBerechnungsStichTag Then
                        getRenteAbmitAnhebung = rgBerechnungsStichTag.Year - buf_gebdat.Year - 1
                    End If
            End Select
        End If
    End Function
End Module

''' <summary>
''' Implements Bundesland under the name "Schleswig-Holstein" by turning a birth date into a date.
''' getRentenEintrittsDatumEcht chooses one of two year/month tables depending on whether zulage
''' starts with "Feuer", adds the years and then the months to the birth date, and moves any birth
''' day other than the 1st to the first of the following month. getRentenEintrittsDatumGerundet
''' gives whole years from the birth year alone, and the remaining members return fixed numbers. The
''' class holds no fields.
''' </summary>
Public Class SH : Implements Bundesland

    Public Function getName() As String Implements Bundesland.getName
        Return "Schleswig-Holstein"
    End Function

    ''' <summary>
    ''' The case-sensitive "Feuer" prefix selects the FWB tables.
    ''' </summary>
    Public Function getRentenEintrittsDatumEcht(gebDat As Date, zulage As String, rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht
        Return getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    ''' <summary>
    ''' Base years: up to 1957 gives 65, 1958 to 1963 gives 66, from 1964 on 67.
    ''' </summary>
    Private Function getJahreEA(gebjahr As Integer) As Integer
        If gebjahr < 1958 Then getJahreEA = 65
        If gebjahr > 1957 And gebjahr < 1964 Then getJahreEA = 66
        If gebjahr > 1963 Then getJahreEA = 67
    End Function

    ''' <summary>
    ''' One more month per year from 1947 (1) to 1957 (11), then two more per year from 1959 (2) to
    ''' 1963 (10). For 1958 and from 1964 on, Case Else gives 0, so the base years apply alone.
    ''' </summary>
    Private Function getMonateEA(gebjahr As Integer) As Integer
        If gebjahr < 1947 Then Return 0
        Select Case gebjahr
            Case 1947 : Return 1
            Case 1948 : Return 2
            Case 1949 : Return 3
            Case 1950 : Return 4
            Case 1951 : Return 5
            Case 1952 : Return 6
            Case 1953 : Return 7
            Case 1954 : Return 8
            Case 1955 : Return 9
            Case 1956 : Return 10
            Case 1957 : Return 11
            Case 1959 : Return 2
            Case 1960 : Return 4
            Case 1961 : Return 6
            Case 1962 : Return 8
            Case 1963 : Return 10
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Adds the whole years of renteAb, then its fraction times 365 as days, and then rounds to the
    ''' first of the next month the same way as the exact path.
    ''' </summary>
    Private Function getRentenEintrittsDatum(renteAb As Single, gebDat As Date) As Date
        Dim ganz As Single = Fix(renteAb)
        Dim monatzaehler As Single = (renteAb - ganz) * 365
        getRentenEintrittsDatum = DateAdd(DateInterval.Year, ganz, gebDat)
        If monatzaehler > 0 Then getRentenEintrittsDatum = DateAdd(DateInterval.Day, monatzaehler, getRentenEintrittsDatum)
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatum = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatum)
            getRentenEintrittsDatum = DateSerial(getRentenEintrittsDatum.Year, getRentenEintrittsDatum.Month, 1)
        End If
    End Function

    ''' <summary>
    ''' Example without "Feuer", born 15.03.1955: 65 years give 15.03.2020 and 9 months give
    ''' 15.12.2020. Because the day is not 1, the date moves to 15.01.2021 and DateSerial sets
    ''' 01.01.2021. Someone born on 01.03.1955 stays at 01.12.2020.
    ''' </summary>
    Private Function getRentenEintrittsDatumEcht(gebDat As Date, isFWB As Boolean, n45Dj As Boolean) As Date
        Dim jahreEA As Single
        Dim monateEA As Single
        If isFWB Then
            jahreEA = getJahreEAFWB(gebDat.Year)
            monateEA = getMonateEAFWB(gebDat)
        Else
            jahreEA = getJahreEA(gebDat.Year)
            monateEA = getMonateEA(gebDat.Year)
        End If
        getRentenEintrittsDatumEcht = DateAdd(DateInterval.Year, jahreEA, gebDat)
        If monateEA > 0 Then getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, monateEA, getRentenEintrittsDatumEcht)
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatumEcht)
            getRentenEintrittsDatumEcht = DateSerial(getRentenEintrittsDatumEcht.Year, getRentenEintrittsDatumEcht.Month, 1)
        End If
    End Function

    ''' <summary>
    ''' FWB base years: up to 1957 gives 60, 1958 to 1963 gives 61, from 1964 on 62.
    ''' </summary>
    Private Function getJahreEAFWB(gebjahr As Integer) As Integer
        If gebjahr > 1963 Then Return 62
        If gebjahr < 1958 Then Return 60 Else Return 61
    End Function

    ''' <summary>
    ''' Only 1952 depends on the month: January to May give 1 to 5, June or later 6. After that the
    ''' values match getMonateEA.
    ''' </summary>
    Private Function getMonateEAFWB(gebdat As Date) As Integer
        Select Case gebdat.Year
            Case Is < 1952 : Return 0
            Case 1952
                Select Case gebdat.Month
                    Case 1 : Return 1
                    Case 2 : Return 2
                    Case 3 : Return 3
                    Case 4 : Return 4
                    Case 5 : Return 5
                    Case Else : Return 6
                End Select
            Case 1953 : Return 7
            Case 1954 : Return 8
            Case 1955 : Return 9
            Case 1956 : Return 10
            Case 1957 : Return 11
            Case 1959 : Return 2
            Case 1960 : Return 4
            Case 1961 : Return 6
            Case 1962 : Return 8
            Case 1963 : Return 10
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Whole years only, for example 1952 gives 65, although the exact path adds 6 months for that
    ''' year.
    ''' </summary>
    Public Function getRentenEintrittsDatumGerundet(gebDat As Date) As Integer Implements Bundesland.getRentenEintrittsDatumGerundet
        Select Case gebDat.Year
            Case Is < 1953 : Return 65
            Case Is < 1962 : Return 66
            Case Else : Return 67
        End Select
    End Function

    ''' <summary>
    ''' Returns 60 whatever laufbahn is.
    ''' </summary>
    Public Function getRenteAbFeuerwehr(laufbahn As String, gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        Return 60
    End Function

    ''' <summary>
    ''' The 45-year thresholds are the same with and without FWB: 45 service years and age 65.
    ''' </summary>
    Public Function mindestDienstjahre45() As Integer Implements Bundesland.mindestDienstjahre45
        Return 45
    End Function

    Public Function mindestAlterFWB45() As Integer Implements Bundesland.mindestAlterFWB45
        Return 65
    End Function

    Public Function mindestDienstjahreFWB45() As Integer Implements Bundesland.mindestDienstjahreFWB45
        Return 45
    End Function

    Public Function mindestAlter45() As Integer Implements Bundesland.mindestAlter45
        Return 65
    End Function
End Class

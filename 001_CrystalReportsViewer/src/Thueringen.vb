''' <summary>
''' Implements Bundesland under the name "Thüringen" by turning a birth date into a date.
''' getRentenEintrittsDatumEcht chooses one of two year/month tables depending on whether zulage
''' starts with "Feuer", adds the years and then the months to the birth date, and moves any birth
''' day other than the 1st to the first of the following month. getRentenEintrittsDatumGerundet
''' gives whole years from the birth year, getRenteAbFeuerwehr maps a career label to an age, and
''' the remaining members return fixed numbers. The class holds no fields.
''' </summary>
Public Class Thueringen : Implements Bundesland

    Public Function getName() As String Implements Bundesland.getName
        Return "Thüringen"
    End Function

    ''' <summary>
    ''' The case-sensitive "Feuer" prefix selects the FWB tables.
    ''' </summary>
    Public Function getRentenEintrittsDatumEcht(gebDat As Date, zulage As String, rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht
        Return getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    ''' <summary>
    ''' Base years: up to 1957 gives 65, 1958 to 1963 gives 66, from 1964 on 67; getMonateEA adds
    ''' months on top.
    ''' </summary>
    Private Function getJahreEA(gebjahr As Integer) As Integer
        If gebjahr < 1958 Then getJahreEA = 65
        If gebjahr > 1957 And gebjahr < 1964 Then getJahreEA = 66
        If gebjahr > 1963 Then getJahreEA = 67
    End Function

    ''' <summary>
    ''' One more month per year from 1947 (1) to 1957 (11), then two more per year from 1959 (2) to
    ''' 1963 (10). For 1958 and from 1964 on, Case Else gives 0.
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
    ''' Whole years of renteAb, then its fraction times 365 as days, then the same
    ''' first-of-next-month rounding as the exact path.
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
    ''' Example with "Feuer", born 10.04.1952: 60 years and 4 months turn 10.04.2012 into
    ''' 10.08.2012. Because the day is not 1, the date becomes 01.09.2012. Without "Feuer" the same
    ''' birth date gives 65 years and 6 months, which is 10.10.2017 and then 01.11.2017.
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

    Private Function getMonateEAFWB(gebdat As Date) As Integer
        Select Case gebdat.Year
            ' Firefighters: before 1952 get 60 years flat. In 1952 the birth month sets 1 to 6
            ' months. 1958 gets exactly 61 years, from 1964 on 62.
            Case Is < 1952 : Return 0
            ' Example: a birth in April 1952 gives 4, and any month from June on gives 6.
            Case 1952
                Select Case gebdat.Month
                    Case 1 : Return 1
                    Case 2 : Return 2
                    Case 3 : Return 3
                    Case 4 : Return 4
                    Case 5 : Return 5
                    Case Else : Return 6
                End Select
            ' From 1953 on the values equal getMonateEA, rising one per year to 11 and then two
            ' per year from 1959.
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
    ''' Whole years from the birth year alone: before 1953 gives 65, 1953 to 1961 gives 66, later
    ''' 67.
    ''' </summary>
    Public Function getRentenEintrittsDatumGerundet(gebDat As Date) As Integer Implements Bundesland.getRentenEintrittsDatumGerundet
        Select Case gebDat.Year
            Case Is < 1953 : Return 65
            Case Is < 1962 : Return 66
            Case Else : Return 67
        End Select
    End Function

    ''' <summary>
    ''' Exact string match on the career label. "nicht einzuordnen" and any unknown label both give
    ''' 0, so a 0 cannot tell the two apart.
    ''' </summary>
    Public Function getRenteAbFeuerwehr(laufbahn As String, gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        Select Case laufbahn
            Case "nicht einzuordnen"
                Return 0
            Case "einfacher Dienst"
                Return 60
            Case "mittlerer Dienst bis A09"
                Return 60
            Case "gehobener Dienst ab A09"
                Return 62
            Case "höherer Dienst"
                Return 64
            Case "mittl. Dienst mit Amtszul. A09"
                Return 60
            Case "geh. Dienst mit Amtszul. A13"
                Return 62
            Case Else
                Return 0
        End Select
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

''' <summary>
''' Computes retirement data for Sachsen-Anhalt through the Bundesland contract. The exact date is
''' the birth date plus base years and extra months, read from general or firefighter birth-year
''' tables according to the zulage prefix. It is then moved to the first of the following month
''' unless the birth was on a first. A rounded whole-year age, a constant firefighter age and the
''' 45-year thresholds come from the other members, which share no state.
''' </summary>
Public Class SachsenAnhalt
    Implements Bundesland
#Region "Eigenschaften Sachsen-Anhalt"

    Function getName() As String Implements Bundesland.getName
        getName = "Sachsen-Anhalt"
    End Function

    Function getRentenEintrittsDatumEcht(ByVal gebDat As Date, ByVal zulage As String, ByVal rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht
        ' A zulage starting with "Feuer" (case-sensitive) routes to the firefighter tables. A
        ' Nothing zulage is not allowed, since StartsWith is called on it.
        getRentenEintrittsDatumEcht = getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    ''' <summary>
    ''' 65 before 1958, 66 for 1958 to 1963, 67 from 1964. The ranges meet without gaps or overlaps.
    ''' </summary>
    Private Function getJahreEA(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1958 Then getJahreEA = 65
        If gebjahr > 1957 And gebjahr < 1964 Then getJahreEA = 66
        If gebjahr > 1963 Then getJahreEA = 67
    End Function

    ''' <summary>
    ''' Additional months: one per year from 1947 (1) to 1957 (11), two per year from 1959 (2) to
    ''' 1963 (10). 1958 and all other years get 0.
    ''' </summary>
    Private Function getMonateEA(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1947 Then Return 0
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
    End Function

    ''' <summary>
    ''' Adds fractional years to the birth date, whole years first and then the fraction as days at
    ''' 365 per year, and finishes with the first-of-month rounding. A whole renteAb such as 66.0
    ''' skips the days.
    ''' </summary>
    Private Function getRentenEintrittsDatum(ByVal renteAb As Single, ByVal gebDat As Date) As Date
        Dim renteMonate As Single = Fix(renteAb)
        Dim renteTage As Single = (renteAb - renteMonate) * 365
        getRentenEintrittsDatum = DateAdd(DateInterval.Year, renteMonate, gebDat)
        If renteTage > 0 Then getRentenEintrittsDatum = DateAdd(DateInterval.Day, renteTage, getRentenEintrittsDatum)
        'Auf Ersten des Folgemonats aufrunden wenn Datum kein Ersten ist
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatum = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatum)
            getRentenEintrittsDatum = DateSerial(getRentenEintrittsDatum.Year, getRentenEintrittsDatum.Month, 1)
        End If
    End Function

    ''' <summary>
    ''' Example on the general path, born 29.02.1956: 65 years give 28.02.2021 (DateAdd clamps the
    ''' missing leap day), 10 months give 28.12.2021, and the rounding yields 01.01.2022.
    ''' </summary>
    Private Function getRentenEintrittsDatumEcht(ByVal gebDat As Date, ByVal isFWB As Boolean, ByVal n45Dj As Boolean) As Date
        Dim jahre As Single
        Dim monate As Single

        If isFWB Then
            jahre = getJahreEAFWB(gebDat.Year)
            monate = getMonateEAFWB(gebDat)
        Else
            jahre = getJahreEA(gebDat.Year)
            monate = getMonateEA(gebDat.Year)
        End If

        getRentenEintrittsDatumEcht = DateAdd(DateInterval.Year, jahre, gebDat)

        If monate > 0 Then getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, monate, getRentenEintrittsDatumEcht)
        'Auf Ersten des Folgemonats aufrunden wenn Datum kein Ersten ist
        If gebDat.Day <> 1 Then
            ' One month is added before snapping to day 1, so a date not on a first moves to the
            ' next month's first. DateAdd clamps end-of-month days, so no month is skipped.
            getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatumEcht)
            getRentenEintrittsDatumEcht = DateSerial(getRentenEintrittsDatumEcht.Year, getRentenEintrittsDatumEcht.Month, 1)
        End If
    End Function


    ''' <summary>
    ''' The firefighter base age is 60 up to 1957, 61 from 1958 to 1963 and 62 from 1964. Births in
    ''' 1958 and from 1964 get no extra months.
    ''' </summary>
    Private Function getJahreEAFWB(ByVal gebjahr As Integer) As Integer
        If (gebjahr < 1958) Then Return 60
        If (gebjahr > 1963) Then Return 62
        Return 61
    End Function

    ''' <summary>
    ''' Firefighter extra months. Example, born 17.05.1952: May gives 5 months, 60 years and 5
    ''' months give 17.10.2012, which rounds to 01.11.2012.
    ''' </summary>
    Private Function getMonateEAFWB(ByVal gebdat As Date) As Integer
        Dim gebjahr As Integer = gebdat.Year
        If gebjahr < 1952 Then Return 0
        Select Case gebjahr
            Case 1952
                Select Case gebdat.Month
                    Case 1
                        Return 1
                    Case 2
                        Return 2
                    Case 3
                        Return 3
                    Case 4
                        Return 4
                    Case 5
                        Return 5
                    Case Else
                        Return 6
                End Select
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
    End Function

    ''' <summary>
    ''' For every birth year this is the general years plus months, rounded to whole years with six
    ''' months or fewer rounding down: 1951 (65 y 5 m) gives 65, 1956 (65 y 10 m) gives 66.
    ''' </summary>
    Function getRentenEintrittsDatumGerundet(ByVal gebDat As Date) As Integer Implements Bundesland.getRentenEintrittsDatumGerundet
        Dim gebjahr As Integer = gebDat.Year
        If gebjahr < 1953 Then Return 65
        If gebjahr < 1962 Then Return 66
        Return 67
    End Function

    ''' <summary>
    ''' Always 60, whatever laufbahn and gebdat contain.
    ''' </summary>
    Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        Return 60
    End Function

    ''' <summary>
    ''' The 45-year rule thresholds are 45 service years and age 65, with the same values for
    ''' firefighters.
    ''' </summary>
    Function mindestDienstjahre45() As Integer Implements Bundesland.mindestDienstjahre45
        Return 45
    End Function

    Function mindestAlterFWB45() As Integer Implements Bundesland.mindestAlterFWB45
        Return 65
    End Function

    Function mindestDienstjahreFWB45() As Integer Implements Bundesland.mindestDienstjahreFWB45
        Return 45
    End Function

    Function mindestAlter45() As Integer Implements Bundesland.mindestAlter45
        Return 65
    End Function

#End Region
End Class

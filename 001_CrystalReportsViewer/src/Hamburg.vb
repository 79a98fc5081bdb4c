''' <summary>
''' Retirement rules for Hamburg; the firefighter age from getRenteAbFeuerwehr is a fixed 60.
''' </summary>
Public Class Hamburg
    Implements Bundesland
    Public Function getName() As String Implements Bundesland.getName
        Return "Hamburg"
    End Function
    ''' <summary>
    ''' Firefighter tables are chosen by a case-sensitive "Feuer" prefix on zulage.
    ''' </summary>
    Public Function getRentenEintrittsDatumEcht(gebDat As Date, zulage As String, rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht
        Return getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    Private Function getJahreEA(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1958 Then
            getJahreEA = 65
        End If
        If gebjahr > 1957 And gebjahr < 1964 Then
            getJahreEA = 66
        End If
        If gebjahr > 1963 Then
            getJahreEA = 67
        End If
    End Function

    ''' <summary>
    ''' Extra months, indexed by birth year only. A 1960 birth gets 4, so 66 years 4 months; 1958
    ''' gets 0.
    ''' </summary>
    Private Function getMonateEA(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1947 Then getMonateEA = 0 : Exit Function

        Select Case gebjahr
            Case 1947 : getMonateEA = 1
            Case 1948 : getMonateEA = 2
            Case 1949 : getMonateEA = 3
            Case 1950 : getMonateEA = 4
            Case 1951 : getMonateEA = 5
            Case 1952 : getMonateEA = 6
            Case 1953 : getMonateEA = 7
            Case 1954 : getMonateEA = 8
            Case 1955 : getMonateEA = 9
            Case 1956 : getMonateEA = 10
            Case 1957 : getMonateEA = 11
            Case 1959 : getMonateEA = 2
            Case 1960 : getMonateEA = 4
            Case 1961 : getMonateEA = 6
            Case 1962 : getMonateEA = 8
            Case 1963 : getMonateEA = 10
            Case Else : getMonateEA = 0
        End Select
    End Function

    ''' <summary>
    ''' The fraction of renteAb becomes days at 365 per year: 66.25 adds 66 years and 0.25 × 365
    ''' days. It then rounds to a month start unless the birth was on the 1st.
    ''' </summary>
    Private Function getRentenEintrittsDatum(ByVal renteAb As Single, ByVal gebDat As Date) As Date
        Dim ganzeJahre As Single = Fix(renteAb)
        Dim tageNachJahresanfang As Single = (renteAb - ganzeJahre) * 365

        getRentenEintrittsDatum = DateAdd(DateInterval.Year, ganzeJahre, gebDat)
        If tageNachJahresanfang > 0 Then getRentenEintrittsDatum = DateAdd(DateInterval.Day, tageNachJahresanfang, getRentenEintrittsDatum)
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatum = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatum)
            getRentenEintrittsDatum = DateSerial(getRentenEintrittsDatum.Year, getRentenEintrittsDatum.Month, 1)
        End If
    End Function

    ''' <summary>
    ''' Firefighter example: born 10 March 1952 plus 60 years is 10 March 2012. Adding 3 months
    ''' gives 10 June 2012, rolled to 1 July 2012.
    ''' </summary>
    Private Function getRentenEintrittsDatumEcht(ByVal gebDat As Date, ByVal isFWB As Boolean, ByVal n45Dj As Boolean) As Date
        Dim e1, e2 As Single

        If isFWB Then
            e1 = getJahreEAFWB(gebDat.Year)
            e2 = getMonateEAFWB(gebDat)
        Else
            e1 = getJahreEA(gebDat.Year)
            e2 = getMonateEA(gebDat.Year)
        End If

        ' A 29 February birth clamps to 28 February when the target year is not a leap year,
        ' before months are added.
        getRentenEintrittsDatumEcht = DateAdd(DateInterval.Year, e1, gebDat)
        If e2 > 0 Then getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, (e2), getRentenEintrittsDatumEcht)
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatumEcht)
            getRentenEintrittsDatumEcht = DateSerial(getRentenEintrittsDatumEcht.Year, getRentenEintrittsDatumEcht.Month, 1)
        End If
    End Function

    ''' <summary>
    ''' Firefighter base age: 60 through 1957, 61 from 1958 on.
    ''' </summary>
    Private Function getJahreEAFWB(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1958 Then
            Return 60
        ElseIf gebjahr < 1964 Then
            Return 61
        Else
            Return 62
        End If

    End Function

    Private Function getMonateEAFWB(ByVal gebdat As Date) As Integer
        Dim jahr As Integer = gebdat.Year
        If jahr < 1952 Then Return 0

        Select Case (jahr)
            Case 1952
                Select Case gebdat.Month
                    Case 1 : Return 1 ' Januar
                    Case 2 : Return 2
                    Case 3 : Return 3
                    Case 4 : Return 4
                    Case 5 : Return 5
                    Case Else : Return 6 ' Juni - Dez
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
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Whole years with 6 months rounding down: 1952 (65 y 6 m) gives 65, 1953 (65 y 7 m) gives 66.
    ''' </summary>
    Public Function getRentenEintrittsDatumGerundet(ByVal gebDat As Date) As Integer Implements Bundesland.getRentenEintrittsDatumGerundet
        Dim jahr As Integer = gebDat.Year
        If jahr < 1953 Then Return 65
        If jahr < 1962 Then Return 66
        Return 67
    End Function

    Public Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        Return 60
    End Function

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

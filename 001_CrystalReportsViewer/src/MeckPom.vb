''' <summary>
''' Supplies the Bundesland answers for the name "Mecklenburg-Vorpommern": a date built from the
''' birth date plus year and month tables, a whole-number age, an age based on gebdat, and four
''' constants. Data flows from the public getRentenEintrittsDatumEcht into a private overload that
''' reads both lookups for the chosen path, applies them with DateAdd and rounds to the start of a
''' month. getRenteAbFeuerwehr works only from the gebdat text and does not read laufbahn. The class
''' has no fields, so its members are independent of each other.
''' </summary>
Public Class MeckPom
    Implements Bundesland
    Public Function getName() As String Implements Bundesland.getName
        Return "Mecklenburg-Vorpommern"
    End Function
    Public Function getRentenEintrittsDatumEcht(gebDat As Date, zulage As String, rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht
        ' StartsWith here is culture-sensitive and case-sensitive, so only a literal "Feuer"
        ' prefix picks the FWB tables.
        Return getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    ''' <summary>
    ''' 1957 maps to 65 and 1958 to 66. getMonateEA adds 11 months for 1957, so the totals run from
    ''' 65 years 11 months to 66 years flat.
    ''' </summary>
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

    Private Function getMonateEA(ByVal gebjahr As Integer) As Integer
        ' The early exit and the Case Else give the same 0. The table itself covers only 1947 to
        ' 1957 and 1959 to 1963.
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

    Private Function getRentenEintrittsDatum(ByVal renteAb As Single, ByVal gebDat As Date) As Date
        ' Fix drops the fraction, so 67.0 gives 67 years and 0 days, and the day step is then
        ' skipped.
        Dim ganzeJahre As Single = Fix(renteAb)
        Dim tageNachJahresanfang As Single = (renteAb - ganzeJahre) * 365

        getRentenEintrittsDatum = DateAdd(DateInterval.Year, ganzeJahre, gebDat)
        If tageNachJahresanfang > 0 Then getRentenEintrittsDatum = DateAdd(DateInterval.Day, tageNachJahresanfang, getRentenEintrittsDatum)
        ' For a birth on the 1st, the date stays as computed, even when the day step left it in
        ' the middle of a month.
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatum = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatum)
            getRentenEintrittsDatum = DateSerial(getRentenEintrittsDatum.Year, getRentenEintrittsDatum.Month, 1)
        End If
    End Function

    Private Function getRentenEintrittsDatumEcht(ByVal gebDat As Date, ByVal isFWB As Boolean, ByVal n45Dj As Boolean) As Date
        Dim e1, e2 As Single

        ' Example, FWB path born 5 Dec 1952: month 12 falls to the Case Else, giving 60 years 6
        ' months.
        If isFWB Then
            e1 = getJahreEAFWB(gebDat.Year)
            e2 = getMonateEAFWB(gebDat)
        Else
            e1 = getJahreEA(gebDat.Year)
            e2 = getMonateEA(gebDat.Year)
        End If

        ' Regular example, born 1 Jan 1947: 65 years gives 1 Jan 2012, and 1 month more gives 1
        ' Feb 2012. No rounding follows because the day is 1.
        getRentenEintrittsDatumEcht = DateAdd(DateInterval.Year, e1, gebDat)
        If e2 > 0 Then getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, (e2), getRentenEintrittsDatumEcht)
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatumEcht)
            getRentenEintrittsDatumEcht = DateSerial(getRentenEintrittsDatumEcht.Year, getRentenEintrittsDatumEcht.Month, 1)
        End If
    End Function

    Private Function getJahreEAFWB(ByVal gebjahr As Integer) As Integer
        ' Same three year ranges as getJahreEA, each five years lower.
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

    Public Function getRentenEintrittsDatumGerundet(ByVal gebDat As Date) As Integer Implements Bundesland.getRentenEintrittsDatumGerundet
        ' Returns 65, 66 or 67 by birth year; the day and month of gebDat are not read.
        Dim jahr As Integer = gebDat.Year
        If jahr < 1953 Then Return 65
        If jahr < 1962 Then Return 66
        Return 67
    End Function

    Public Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        ' Parsing through IsDate and CDate depends on the current culture. Any string that IsDate
        ' accepts yields a year, so the branches below cover every parsed date.
        If IsDate(gebdat) Then
            Dim jahr As Integer = CDate(gebdat).Year
            ' The cut-offs are inclusive, so a 1955 birth gets 61 here, where getJahreEAFWB gives
            ' 60.
            If jahr <= 1952 Then Return 60
            If jahr <= 1961 Then Return 61
            Return 62
        Else
            Return 0
        End If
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

    ''' <summary>
    ''' Same constant 65 as mindestAlterFWB45.
    ''' </summary>
    Public Function mindestAlter45() As Integer Implements Bundesland.mindestAlter45
        Return 65
    End Function

End Class

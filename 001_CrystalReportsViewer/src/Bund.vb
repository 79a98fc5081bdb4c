''' <summary>
''' Derives a date from a birth date for the Bundesland interface, using the same year and month
''' tables and month-start rounding as the sibling classes. getRentenEintrittsDatumEcht routes
''' through a private overload that chooses the FWB or regular tables and adds years before months.
''' getRentenEintrittsDatum scales a fractional age instead; it is Friend here, so other code in the
''' assembly can call it. getRenteAbFeuerwehr parses gebdat as text and returns 0 when that text is
''' not a date.
''' </summary>
Public Class Bund
    Implements Bundesland
    Public Function getName() As String Implements Bundesland.getName
        Return "Bund"
    End Function
    Public Function getRentenEintrittsDatumEcht(gebDat As Date, zulage As String, rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht
        ' Throws on a Nothing zulage, since StartsWith is called on it directly.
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

    Private Function getMonateEA(ByVal gebjahr As Integer) As Integer
        ' Combined totals on the regular path: 1950 gives 65 years 4 months, 1960 gives 66 years 4
        ' months, and 1970 gives 67 years flat.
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

    Friend Function getRentenEintrittsDatum(ByVal renteAb As Single, ByVal gebDat As Date) As Date
        Dim ganzeJahre As Single = Fix(renteAb)
        ' Counts 365 days per year for the fraction regardless of leap years, so 66.25 becomes 66
        ' years plus 91.25 days.
        Dim tageNachJahresanfang As Single = (renteAb - ganzeJahre) * 365

        getRentenEintrittsDatum = DateAdd(DateInterval.Year, ganzeJahre, gebDat)
        If tageNachJahresanfang > 0 Then getRentenEintrittsDatum = DateAdd(DateInterval.Day, tageNachJahresanfang, getRentenEintrittsDatum)
        ' Same month-start rule as the dated path. A renteAb of 65 for a birth on 1 Jul 1950 gives
        ' 1 Jul 2015 unchanged, while a birth on 2 Jul 1950 gives 1 Aug 2015.
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatum = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatum)
            getRentenEintrittsDatum = DateSerial(getRentenEintrittsDatum.Year, getRentenEintrittsDatum.Month, 1)
        End If
    End Function

    Private Function getRentenEintrittsDatumEcht(ByVal gebDat As Date, ByVal isFWB As Boolean, ByVal n45Dj As Boolean) As Date
        Dim e1, e2 As Single

        If isFWB Then
            e1 = getJahreEAFWB(gebDat.Year)
            e2 = getMonateEAFWB(gebDat)
        Else
            e1 = getJahreEA(gebDat.Year)
            e2 = getMonateEA(gebDat.Year)
        End If

        getRentenEintrittsDatumEcht = DateAdd(DateInterval.Year, e1, gebDat)
        ' Month counts are at most 11, so even with the extra month below, the result lies no more
        ' than one year after the birth date plus e1 years.
        If e2 > 0 Then getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, (e2), getRentenEintrittsDatumEcht)
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatumEcht)
            getRentenEintrittsDatumEcht = DateSerial(getRentenEintrittsDatumEcht.Year, getRentenEintrittsDatumEcht.Month, 1)
        End If
    End Function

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

        ' 1958 takes the Case Else. So a birth on 20 Sep 1958 gets 61 years, reaching 20 Sep 2019,
        ' and then becomes 1 Oct 2019.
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
        Dim jahr As Integer = gebDat.Year
        ' These whole-age cut-offs of 1953 and 1962 are independent of the 1958 and 1964 used by
        ' getJahreEA.
        If jahr < 1953 Then Return 65
        If jahr < 1962 Then Return 66
        Return 67
    End Function

    Public Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        ' IsDate and CDate read the text under the current culture, so the same string can parse
        ' differently on differently configured machines. Text that does not parse returns 0.
        If IsDate(gebdat) Then
            Dim jahr As Integer = CDate(gebdat).Year
            ' The cut-offs are inclusive: 1952 gives 60, 1953 to 1961 give 61, and 1962 on gives
            ' 62. This differs from getJahreEAFWB, which switches at 1958 and 1964.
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

    Public Function mindestAlter45() As Integer Implements Bundesland.mindestAlter45
        Return 65
    End Function

End Class

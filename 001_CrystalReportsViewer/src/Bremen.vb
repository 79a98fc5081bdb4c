''' <summary>
''' Computes a date at an age that depends on the birth year, and exposes it through the Bundesland
''' interface together with whole-number ages and constants. getRentenEintrittsDatumEcht feeds the
''' birth year into year and month lookups; on the FWB path the month lookup takes the whole birth
''' date. It adds the results in that order and rounds to the start of a month.
''' getRentenEintrittsDatumGerundet works from the birth year alone, getRenteAbFeuerwehr returns 60
''' whatever it is given, and the members share no state.
''' </summary>
Public Class Bremen
    Implements Bundesland
    Public Function getName() As String Implements Bundesland.getName
        Return "Bremen"
    End Function
    Public Function getRentenEintrittsDatumEcht(gebDat As Date, zulage As String, rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht
        ' Only the leading "Feuer" of zulage is checked, so any text with that prefix selects the
        ' FWB tables. The call resolves to the Boolean overload, not back to itself.
        Return getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    ''' <summary>
    ''' Birth years map to 65 up to 1957, to 66 for 1958 to 1963, and to 67 from 1964.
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
        ' Years before 1947 and the Case Else both yield 0, so 1958 and 1964 onward add no months.
        ' From 1959 to 1963 the count climbs by two months per year.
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
        Dim ganzeJahre As Single = Fix(renteAb)
        Dim tageNachJahresanfang As Single = (renteAb - ganzeJahre) * 365

        getRentenEintrittsDatum = DateAdd(DateInterval.Year, ganzeJahre, gebDat)
        If tageNachJahresanfang > 0 Then getRentenEintrittsDatum = DateAdd(DateInterval.Day, tageNachJahresanfang, getRentenEintrittsDatum)
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatum = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatum)
            getRentenEintrittsDatum = DateSerial(getRentenEintrittsDatum.Year, getRentenEintrittsDatum.Month, 1)
        End If
    End Function

    Private Function getRentenEintrittsDatumEcht(ByVal gebDat As Date, ByVal isFWB As Boolean, ByVal n45Dj As Boolean) As Date
        Dim e1, e2 As Single

        ' The FWB month lookup needs the full date because 1952 births are split by month. The
        ' regular lookup needs only the year.
        If isFWB Then
            e1 = getJahreEAFWB(gebDat.Year)
            e2 = getMonateEAFWB(gebDat)
        Else
            e1 = getJahreEA(gebDat.Year)
            e2 = getMonateEA(gebDat.Year)
        End If

        ' Leap-day case on the regular tables, born 29 Feb 1956: 65 years lands on 28 Feb 2021
        ' because DateAdd clamps to the end of the month. 10 months more gives 28 Dec 2021, and
        ' the day test then yields 1 Jan 2022.
        getRentenEintrittsDatumEcht = DateAdd(DateInterval.Year, e1, gebDat)
        If e2 > 0 Then getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, (e2), getRentenEintrittsDatumEcht)
        If gebDat.Day <> 1 Then
            getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, 1, getRentenEintrittsDatumEcht)
            getRentenEintrittsDatumEcht = DateSerial(getRentenEintrittsDatumEcht.Year, getRentenEintrittsDatumEcht.Month, 1)
        End If
    End Function

    Private Function getJahreEAFWB(ByVal gebjahr As Integer) As Integer
        ' The FWB ages sit five years below the regular ones over the same year ranges: 60, 61 and
        ' 62 against 65, 66 and 67.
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
        ' Births before 1952 add no months, so they get exactly 60 years on the FWB path.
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
        Dim jahr As Integer = gebDat.Year
        ' The cut-offs are 1953 and 1962, so a 1958 birth gets 66 here, in line with the 66 years
        ' from getJahreEA.
        If jahr < 1953 Then Return 65
        If jahr < 1962 Then Return 66
        Return 67
    End Function

    Public Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        ' Returns 60 for every laufbahn and gebdat, since neither argument is read.
        Return 60
    End Function

    ''' <summary>
    ''' Same 45 and 65 constants as the other Bundesland classes shown.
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

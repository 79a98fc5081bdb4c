''' <summary>
''' Maps a birth date to a date reached at a table-driven age, with whole-age answers and constants,
''' all exposed through Bundesland. The dated path runs from the public getRentenEintrittsDatumEcht
''' into the private overload. That overload does the year lookup and the month lookup, adds years
''' and then months with DateAdd, and rounds to the start of a month. The FWB tables are used only
''' when zulage starts with "Feuer", while getRentenEintrittsDatumGerundet and getRenteAbFeuerwehr
''' use year cut-offs of their own. Nothing is cached, so the calls may come in any order.
''' </summary>
Public Class Hessen
    Implements Bundesland
    Public Function getName() As String Implements Bundesland.getName
        Return "Hessen"
    End Function
    Public Function getRentenEintrittsDatumEcht(gebDat As Date, zulage As String, rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht
        ' Texts that begin with a lower-case "feuer" do not start with "Feuer", so they fall to
        ' the regular tables.
        Return getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    ''' <summary>
    ''' With no matching branch the function would return 0, but the three conditions cover every
    ''' Integer.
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
        ' 1946 and earlier exit early with 0; from 1947 to 1957 the count adds one month for each
        ' year after 1946.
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

        ' For regular births in 1952 the month is ignored and 6 months are added, whereas the FWB
        ' lookup gives 1 to 6 depending on the birth month.
        If isFWB Then
            e1 = getJahreEAFWB(gebDat.Year)
            e2 = getMonateEAFWB(gebDat)
        Else
            e1 = getJahreEA(gebDat.Year)
            e2 = getMonateEA(gebDat.Year)
        End If

        getRentenEintrittsDatumEcht = DateAdd(DateInterval.Year, e1, gebDat)
        ' When e2 is 0 the month step is skipped, which leaves the same date that adding zero
        ' months would.
        If e2 > 0 Then getRentenEintrittsDatumEcht = DateAdd(DateInterval.Month, (e2), getRentenEintrittsDatumEcht)
        ' Worked FWB case, born 31 Jan 1955: 60 years gives 31 Jan 2015, and 9 months more gives
        ' 31 Oct 2015. The extra month clamps to 30 Nov 2015, and setting day 1 gives 1 Nov 2015.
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
        ' On the FWB path, births before 1952 get 60 years and no months.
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
        ' 1952 births get 65 here, though the regular dated path gives them 65 years 6 months.
        If jahr < 1953 Then Return 65
        If jahr < 1962 Then Return 66
        Return 67
    End Function

    Public Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        ' Returns 0 when IsDate rejects gebdat. Otherwise only the parsed year matters, and
        ' laufbahn is not read.
        If IsDate(gebdat) Then
            Dim jahr As Integer = CDate(gebdat).Year
            ' For example, "15.06.1961" parsed under a German culture gives the year 1961 and so
            ' returns 61.
            If jahr <= 1952 Then Return 60
            If jahr <= 1961 Then Return 61
            Return 62
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' A constant, as are the other three mindest members.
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

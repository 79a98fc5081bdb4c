''' <summary>
''' Computes retirement ages and retirement dates for Baden-Württemberg as one Bundesland
''' implementation. The public getRentenEintrittsDatumEcht picks a table set from the zulage text:
''' text starting with "Feuer" uses the fire-service tables of 60 to 62 years, and any other text
''' uses the standard tables of 65 to 67 years. Each table set supplies full years and extra months.
''' These are added to the birth date, and the result is moved to the first of a month. The
''' remaining interface members return a fixed number, or an age chosen by birth-year band.
''' </summary>
Public Class BadenWuerttemberg
    Implements Bundesland

    Public Function getName() As String Implements Bundesland.getName
        Return "Baden-Württemberg "
    End Function

    ''' <summary>
    ''' The prefix test is case-sensitive and anchored at the start, so "Feuerwehr" selects the
    ''' fire-service tables while " Feuer" or "feuer" does not. A null zulage throws on StartsWith.
    ''' </summary>
    Public Function getRentenEintrittsDatumEcht(ByVal gebDat As System.DateTime, ByVal zulage As String, ByVal rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht

        Return getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    ''' <summary>
    ''' The three bands cover every year, so a value is always assigned: 65 up to 1957, 66 for 1958
    ''' to 1963, and 67 from 1964.
    ''' </summary>
    Private Function getJahreEA(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1958 Then getJahreEA = 65
        If gebjahr > 1957 And gebjahr < 1964 Then getJahreEA = 66
        If gebjahr > 1963 Then getJahreEA = 67
    End Function

    ''' <summary>
    ''' Months are added on top of getJahreEA. They rise by one per year from 1 (1947) to 11 (1957),
    ''' then by two from 2 (1959) to 10 (1963). The year 1958, years before 1947 and years from 1964
    ''' add 0, so 1958 stays at a flat 66.
    ''' </summary>
    Private Function getMonateEA(ByVal gebjahr As Integer) As Integer
        Dim tmpmonat As Integer

        tmpmonat = 0

        If gebjahr < 1947 Then
            getMonateEA = 0
            Exit Function
        End If

        Select Case gebjahr
            Case 1947
                tmpmonat = 1
            Case 1948
                tmpmonat = 2
            Case 1949
                tmpmonat = 3
            Case 1950
                tmpmonat = 4
            Case 1951
                tmpmonat = 5
            Case 1952
                tmpmonat = 6
            Case 1953
                tmpmonat = 7
            Case 1954
                tmpmonat = 8
            Case 1955
                tmpmonat = 9
            Case 1956
                tmpmonat = 10
            Case 1957
                tmpmonat = 11

            Case 1959
                tmpmonat = 2
            Case 1960
                tmpmonat = 4
            Case 1961
                tmpmonat = 6
            Case 1962
                tmpmonat = 8
            Case 1963
                tmpmonat = 10
        End Select
        getMonateEA = tmpmonat
    End Function

    ''' <summary>
    ''' Splits a fractional age into whole years and a day count. For example, 65.5 gives 65 years
    ''' and 0.5 * 365 = 182.5 days, added in that order, before the same first-of-month step as
    ''' below.
    ''' </summary>
    Private Function getRentenEintrittsDatum(ByVal renteAb As Single, ByVal gebDat As System.DateTime) As Date
        Dim tmpjahre, tmpTage As Single

        Dim vollejahre As Single
        Dim tage As Single
        Dim tmpdatum As System.DateTime
        vollejahre = Fix(renteAb)
        tage = (renteAb - vollejahre) * 365

        tmpdatum = DateAdd(DateInterval.Year, vollejahre, gebDat)
        If tage > 0 Then tmpdatum = DateAdd(DateInterval.Day, tage, tmpdatum)

        If gebDat.Day <> 1 Then
            tmpdatum = DateAdd(DateInterval.Month, 1, tmpdatum)
            tmpdatum = DateSerial(tmpdatum.Year, tmpdatum.Month, 1)
        End If
        Return tmpdatum
    End Function

    ''' <summary>
    ''' Worked example for the standard tables: born 15 Mar 1955 gives 65 years plus 9 months, which
    ''' is 15 Dec 2020, and that becomes 1 Jan 2021. Born 1 Mar 1955 stays at 1 Dec 2020.
    ''' </summary>
    Private Function getRentenEintrittsDatumEcht(ByVal gebDat As System.DateTime, ByVal isFWB As Boolean, ByVal n45Dj As Boolean) As Date
        Dim tmpjahre, tmpMonate As Single


        Dim tmpdatum As System.DateTime


        If isFWB Then
            tmpjahre = getJahreEAFWB(gebDat.Year)
            tmpMonate = getMonateEAFWB(gebDat)
        Else
            tmpjahre = getJahreEA(gebDat.Year)
            tmpMonate = getMonateEA(gebDat.Year)
        End If

        tmpdatum = DateAdd(DateInterval.Year, tmpjahre, gebDat)
        If tmpMonate > 0 Then tmpdatum = DateAdd(DateInterval.Month, tmpMonate, tmpdatum)

        ' DateSerial drops the day after the one-month step, so every birthday not on the 1st
        ' lands on the first of the following month.
        If gebDat.Day <> 1 Then
            tmpdatum = DateAdd(DateInterval.Month, 1, tmpdatum)
            tmpdatum = DateSerial(tmpdatum.Year, tmpdatum.Month, 1)
        End If
        Return tmpdatum
    End Function

    ''' <summary>
    ''' Fire-service full years: 60 up to 1957, 61 for 1958 to 1963, and 62 from 1964.
    ''' </summary>
    Private Function getJahreEAFWB(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1958 Then
            getJahreEAFWB = 60
            Exit Function
        End If
        getJahreEAFWB = If(gebjahr < 1964, 61, 62)
    End Function

    ''' <summary>
    ''' Takes the whole date because the month matters for one birth year. For example, born 10 Apr
    ''' 1952 gives 60 years plus 4 months, which is 10 Aug 2012, and that becomes 1 Sep 2012.
    ''' </summary>
    Private Function getMonateEAFWB(ByVal gebdat As System.DateTime) As Integer
        Dim gebjahr As Integer
        Dim tmpmonat As Integer

        tmpmonat = 0

        gebjahr = gebdat.Year

        If gebjahr < 1952 Then
            getMonateEAFWB = 0
            Exit Function
        End If

        ' 1952 is split by birth month: January to May add 1 to 5 months, and June onward adds 6.
        ' 1958 and years from 1964 add nothing, which leaves a flat 61 or 62.
        Select Case gebjahr
            Case 1952
                Select Case gebdat.Month
                    Case 1
                        tmpmonat = 1
                    Case 2
                        tmpmonat = 2
                    Case 3
                        tmpmonat = 3
                    Case 4
                        tmpmonat = 4
                    Case 5
                        tmpmonat = 5
                    Case Else
                        tmpmonat = 6
                End Select
            Case 1953
                tmpmonat = 7
            Case 1954
                tmpmonat = 8
            Case 1955
                tmpmonat = 9
            Case 1956
                tmpmonat = 10
            Case 1957
                tmpmonat = 11
            Case 1959
                tmpmonat = 2
            Case 1960
                tmpmonat = 4
            Case 1961
                tmpmonat = 6
            Case 1962
                tmpmonat = 8
            Case 1963
                tmpmonat = 10
        End Select
        getMonateEAFWB = tmpmonat
    End Function

    ''' <summary>
    ''' Gives whole years by birth year only, with no months and no fire-service split: 65 before
    ''' 1953, 66 for 1953 to 1961, and 67 from 1962.
    ''' </summary>
    Function getRentenEintrittsDatumGerundet(ByVal gebDat As System.DateTime) As Integer Implements Bundesland.getRentenEintrittsDatumGerundet
        Dim gebjahr As Integer

        gebjahr = gebDat.Year

        If gebjahr < 1953 Then Return 65
        If gebjahr < 1962 Then Return 66
        Return 67
    End Function

    ''' <summary>
    ''' gebdat arrives as text, and anything IsDate rejects yields 0 instead of an age. These bands
    ''' (up to 1957, then up to 1966) differ from those in getJahreEAFWB.
    ''' </summary>
    Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        If (Not IsDate(gebdat)) Then Return 0
        Dim gebyear As Integer
        gebyear = CDate(gebdat).Year

        If gebyear <= 1957 Then Return 60
        If gebyear <= 1966 Then Return 61
        Return 62

    End Function

    ''' <summary>
    ''' The four 45-year members return constants: 45 service years and age 65, identical for the
    ''' general and the fire-service case.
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

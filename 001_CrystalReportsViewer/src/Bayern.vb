''' <summary>
''' Bayern's Bundesland implementation. The date arithmetic and the standard and fire-service tables
''' match Baden-Württemberg's line for line, and zulage chooses between the two table sets in the
''' same way. Only getRenteAbFeuerwehr differs, with year bands ending at 1954 and 1961. Dates are
''' built from the birth date plus full years and months, and are then moved to the first of a
''' month.
''' </summary>
Public Class Bayern
    Implements Bundesland

    Public Function getName() As String Implements Bundesland.getName
        Return "Bayern"
    End Function

    ''' <summary>
    ''' Routes to the private overload below. A zulage starting with the exact text "Feuer" counts
    ''' as fire service, and a null zulage throws.
    ''' </summary>
    Public Function getRentenEintrittsDatumEcht(ByVal gebDat As System.DateTime, ByVal zulage As String, ByVal rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht

        Return getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    ''' <summary>
    ''' Bands: 65 before 1958, 66 from 1958 through 1963, and 67 from 1964 onward.
    ''' </summary>
    Private Function getJahreEA(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1958 Then getJahreEA = 65
        If gebjahr > 1957 And gebjahr < 1964 Then getJahreEA = 66
        If gebjahr > 1963 Then getJahreEA = 67
    End Function

    ''' <summary>
    ''' Adds nothing for 1958 or from 1964, so those births get a flat 66 or 67. For example, 1960
    ''' gives 4 months.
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
    ''' Adds a fractional age as years plus (fraction * 365) days. For example, 66.25 gives 66 years
    ''' and 91.25 days, then the first-of-month step.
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
    ''' Worked example for the standard tables: born 20 Jul 1960 gives 66 years plus 4 months, which
    ''' is 20 Nov 2026, and the first-of-month step makes it 1 Dec 2026.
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
        ' Years are added before months, and the order matters. A birth on 29 Feb first clamps to
        ' 28 Feb in a non-leap target year, and the months are then counted from that day.
        If tmpMonate > 0 Then tmpdatum = DateAdd(DateInterval.Month, tmpMonate, tmpdatum)

        If gebDat.Day <> 1 Then
            tmpdatum = DateAdd(DateInterval.Month, 1, tmpdatum)
            tmpdatum = DateSerial(tmpdatum.Year, tmpdatum.Month, 1)
        End If
        Return tmpdatum
    End Function


    ''' <summary>
    ''' Fire-service years: 60 before 1958, 61 for 1958 to 1963, and 62 from 1964.
    ''' </summary>
    Private Function getJahreEAFWB(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1958 Then
            getJahreEAFWB = 60
            Exit Function
        End If
        getJahreEAFWB = If(gebjahr < 1964, 61, 62)
    End Function

    ''' <summary>
    ''' For births before 1952, only the whole years apply. For example, born 3 Sep 1952 gives 60
    ''' years plus 6 months, which is 3 Mar 2013, and that becomes 1 Apr 2013.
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
    ''' Gives a whole-year age with no month detail: 65 before 1953, 66 up to 1961, and 67 after
    ''' that.
    ''' </summary>
    Function getRentenEintrittsDatumGerundet(ByVal gebDat As System.DateTime) As Integer Implements Bundesland.getRentenEintrittsDatumGerundet
        Dim gebjahr As Integer

        gebjahr = gebDat.Year

        If gebjahr < 1953 Then Return 65
        If gebjahr < 1962 Then Return 66
        Return 67
    End Function


    ''' <summary>
    ''' Text that IsDate rejects returns 0. Otherwise the bands are 60 up to 1954, 61 for 1955 to
    ''' 1961, and 62 from 1962, cut at different years than getJahreEAFWB in this class.
    ''' </summary>
    Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr

        If (Not IsDate(gebdat)) Then Return 0

        Dim gebyear As Integer
        gebyear = CDate(gebdat).Year

        If gebyear <= 1954 Then Return 60
        If gebyear <= 1961 Then Return 61
        Return 62

    End Function

    ''' <summary>
    ''' The 45-year members return constants: 45 service years and age 65, for both the general and
    ''' the fire-service variants.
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

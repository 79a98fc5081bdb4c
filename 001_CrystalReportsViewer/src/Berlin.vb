''' <summary>
''' Berlin's Bundesland implementation. The date arithmetic and the standard and fire-service tables
''' match those of the other two states. Two members differ. getRentenEintrittsDatumGerundet returns
''' 65 whatever the birth date. getRenteAbFeuerwehr ignores the birth date and maps the career-track
''' text through AGFberlin to 60, 61 or 63, with 0 for text it does not know.
''' </summary>
Public Class Berlin
    Implements Bundesland

    Public Function getName() As String Implements Bundesland.getName
        Return "Berlin"
    End Function

    ''' <summary>
    ''' Uses the same "Feuer" prefix switch as the other states. It is case-sensitive, and it throws
    ''' when zulage is null.
    ''' </summary>
    Public Function getRentenEintrittsDatumEcht(ByVal gebDat As System.DateTime, ByVal zulage As String, ByVal rg45DJ As Boolean) As Date Implements Bundesland.getRentenEintrittsDatumEcht

        Return getRentenEintrittsDatumEcht(gebDat, zulage.StartsWith("Feuer"), rg45DJ)
    End Function

    ''' <summary>
    ''' Standard full years: 65 until 1957, 66 for 1958 to 1963, and 67 from 1964.
    ''' </summary>
    Private Function getJahreEA(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1958 Then getJahreEA = 65
        If gebjahr > 1957 And gebjahr < 1964 Then getJahreEA = 66
        If gebjahr > 1963 Then getJahreEA = 67
    End Function

    ''' <summary>
    ''' Gives 1 to 11 months for 1947 to 1957 and even steps of 2 to 10 for 1959 to 1963. Every
    ''' other year adds 0.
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
    ''' Whole years come from Fix and the remainder becomes fraction * 365 days. For example, 65.5
    ''' gives 65 years and 182.5 days.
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
    ''' Worked example for the standard tables: born 28 Feb 1949 gives 65 years plus 3 months, which
    ''' is 28 May 2014, and that becomes 1 Jun 2014. Born 29 Feb 1956 clamps to 28 Feb 2021, then
    ''' adds 10 months to 28 Dec 2021, which becomes 1 Jan 2022.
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

        ' Only a birthday on the 1st keeps the computed date. Any other day goes to the first of
        ' the next month.
        If gebDat.Day <> 1 Then
            tmpdatum = DateAdd(DateInterval.Month, 1, tmpdatum)
            tmpdatum = DateSerial(tmpdatum.Year, tmpdatum.Month, 1)
        End If
        Return tmpdatum
    End Function

    ''' <summary>
    ''' Fire-service years: 60 before 1958, 61 through 1963, and 62 afterwards.
    ''' </summary>
    Private Function getJahreEAFWB(ByVal gebjahr As Integer) As Integer
        If gebjahr < 1958 Then
            getJahreEAFWB = 60
            Exit Function
        End If
        getJahreEAFWB = If(gebjahr < 1964, 61, 62)
    End Function

    ''' <summary>
    ''' Born before 1952 adds no months. For example, born 1961 adds 6 months to 61 years, and born
    ''' 1958 adds none.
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
    ''' Returns 65 for every birth date, unlike the year bands used by the other states.
    ''' </summary>
    Function getRentenEintrittsDatumGerundet(ByVal gebDat As System.DateTime) As Integer Implements Bundesland.getRentenEintrittsDatumGerundet
        Dim gebjahr As Integer

        gebjahr = gebDat.Year


        Return 65
    End Function

    ''' <summary>
    ''' The fire-service age depends on laufbahn alone, so the gebdat text is never parsed here, and
    ''' invalid dates do not yield 0 as they do elsewhere.
    ''' </summary>
    Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer Implements Bundesland.getRenteAbFeuerwehr
        Return AGFberlin(laufbahn)
    End Function


    ''' <summary>
    ''' Matching is exact and case-sensitive against the fixed labels, including the umlaut, the
    ''' abbreviation dots and the zero in "A09". Callers must pass these texts unchanged. Results:
    ''' 60 for einfacher, mittlerer bis A09 and mittl. mit Amtszulage; 61 for gehobener and geh. mit
    ''' Amtszulage; 63 for höherer Dienst.
    ''' </summary>
    Friend Function AGFberlin(ByVal laufbahn As String) As Integer
        '===========================================================
        ' altersgrenze nach laufbahn
        '===========================================================
        Select Case laufbahn

            ' nicht einzuordnen
            '------------------
            Case "nicht einzuordnen"
                AGFberlin = 0

                ' einfacher dienst
                '-----------------
            Case "einfacher Dienst"
                AGFberlin = 60

                ' mittlerer dienst bis A9
                '------------------------
            Case "mittlerer Dienst bis A09"
                AGFberlin = 60
                ' gehobener dienst
                '-----------------
            Case "gehobener Dienst ab A09"
                AGFberlin = 61

                ' hoeherer dienst
                '-----------------
            Case "höherer Dienst"
                AGFberlin = 63

                ' mittlerer mit Amtszulage
            Case "mittl. Dienst mit Amtszul. A09"
                AGFberlin = 60

                ' gehobener mit Amtszulage
            Case "geh. Dienst mit Amtszul. A13"
                AGFberlin = 61

            ' Any label not listed, including an empty string, gives 0, which is the same value as
            ' "nicht einzuordnen". Callers cannot tell the two apart.
            Case Else
                AGFberlin = 0


        End Select

    End Function

    ''' <summary>
    ''' The 45-year members return constants: 45 service years and age 65 for both the general and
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

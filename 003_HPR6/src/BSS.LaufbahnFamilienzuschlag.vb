' Turns one input row into pay data. get_laufbahndaten maps the delivered pay grade to a career
' track number in laufbahn and a normalized grade in besoldungsgruppe. get_familienzuschlag maps
' the row's family status to a label in familienzuschlag. Where the grade calls for it, get_gehalt
' supplies a salary from the employee tariff. Depending on umsetzungslogik the fields are read
' from dtExcel by zeile or from the split fields in varr, so varr must hold the row that zeile
' names. Invalid data is reported through schreibe_fehler, and the function then returns False.
Imports System.Data
Imports System.IO.Compression
Imports System.Data.SqlClient
Partial Module BSS


    ''' <summary>
    ''' Returns True when the grade was recognized and, for a bare A9 or A13, a valid track code was
    ''' found; Münster rows return True at once with track 0 and grade "X".
    ''' </summary>
    Private Function get_laufbahndaten(zeile As Integer) As Boolean

        'einzustufender Bedienstete ist verbeamtet

        Dim bverb As Boolean = get_amtszulage(zeile)

        '------------------Ermittlung Besoldungsgruppe---------------------------------------------------

        Dim ok As Boolean
        ' False marks a bare "A9" or "A13", whose track cannot be told from the grade alone and is
        ' later taken from varr(19).
        Dim verbeamid As Boolean = True

        ' Raw grade as delivered; only the FFM branch rewrites it before the lookup.
        Dim Besoldungsgruppe_AG As String
        ' gehalt holds only a salary that get_gehalt reads for this row, never the previous row's.
        gehalt = 0

        ' Each export format keeps the pay grade in a different place: a named column for TalvoNia,
        ' field 12 for Aachen, and field 20 otherwise.
        Select Case umsetzungslogik
            Case bssTALVONIA
                Besoldungsgruppe_AG = Trim(dtExcel(0).Rows(zeile).Item(Global.HPR6.bssTALVONIA.dFeldName(0, 11)))
            Case bssAachen
                Besoldungsgruppe_AG = Trim(varr(12))
            Case "FFM"
                Besoldungsgruppe_AG = Trim(varr(20))
                ' Maps FFM spellings to forms the grade switch knows, and any other value passes
                ' unchanged. Because lowercase "a9" and "a13" become "A9 G.D." and "A13 H.D.", FFM
                ' rows never reach the bare A9/A13 handling.
                Select Case Besoldungsgruppe_AG.ToLower
                    Case "a9md"
                        Besoldungsgruppe_AG = "A9 M.D."
                    Case "a9gd", "a9"
                        Besoldungsgruppe_AG = "A9 G.D."
                    Case "a10md"
                        Besoldungsgruppe_AG = "A10"
                    Case "a13gd"
                        Besoldungsgruppe_AG = "A13 G.D."
                    Case "a13", "a13hd"
                        Besoldungsgruppe_AG = "A13 H.D."
                End Select
            ' Münster skips the grade table and the varr(19) check entirely, leaving gehalt at 0.
            Case bssMuenster
                Besoldungsgruppe_AG = ""
                laufbahn = 0
                besoldungsgruppe = "X"
                ok = True
                Return True
            Case Else
                Besoldungsgruppe_AG = Trim(varr(20))
        End Select

        ' Matching is done on the uppercased value, so "a14" and "A14" land in the same case.
        Select Case Besoldungsgruppe_AG.ToUpper

            Case "A1", "A2", "A3", "A4", "A5", "V01", "V02", "V03", "V04", "V05", "V013", "V023", "V033", "V043", "V053", "V1", "V2", "V3", "V4", "V5"
                laufbahn = 1
                ' Zeros are dropped, then the second character is kept, padded with a zero. For
                ' example "A3" gives "A03", "V4" gives "A04" and "V01" gives "A01".
                besoldungsgruppe = "A0" & Mid(Besoldungsgruppe_AG.Replace("0", ""), 2, 1)
                ok = True

            Case "A6", "A7", "A8", "A9", "A9 M.D.", "A9S3", "A83", "A73", "A9Z3", "A63", "V063", "V083", "V093", "V6", "V7", "V8", "V9", "V06", "V07", "V08", "V09"
                If Besoldungsgruppe_AG = "A9" Then
                    verbeamid = False
                End If
                laufbahn = 2
                ' Same zero-stripping rule as above, e.g. "V083" becomes "V83" and then "A08", and
                ' "A9 M.D." or "A9S3" become "A09".
                besoldungsgruppe = "A0" & Mid(Besoldungsgruppe_AG.Replace("0", ""), 2, 1)
                ok = True
                ' An A09 holder for whom get_amtszulage returned True moves from track 2 to track
                ' 5.
                If besoldungsgruppe = "A09" Then
                    If bverb Then
                        laufbahn = 5
                    End If
                End If

            Case "A9 G.D.", "A92", "V9 G.D.", "V092"
                laufbahn = 3
                besoldungsgruppe = "A09"
                ok = True

            Case "A10", "A11", "A12", "A13", "A13 G.D.", "A102", "A112", "A122", "A13S2", "A13Z2", "V10", "V11", "V12", "V13", "V112", "V122", "V132"
                If Besoldungsgruppe_AG = "A13" Then
                    verbeamid = False
                End If
                laufbahn = 3
                ' Keeps the two characters after the letter, e.g. "A102" gives "A10", "V132" gives
                ' "A13" and "A13 G.D." gives "A13".
                besoldungsgruppe = "A" & Mid(Besoldungsgruppe_AG, 2, 2)
                ok = True
                ' An A13 holder for whom get_amtszulage returned True moves from track 3 to track
                ' 6.
                If besoldungsgruppe = "A13" Then
                    If bverb Then
                        laufbahn = 6
                    End If
                End If

            Case "A13 H.D.", "A14", "A15", "A16", "A141", "A151", "A131", "A161"
                laufbahn = 4
                ' "A13 H.D." gives "A13" and "A141" gives "A14".
                besoldungsgruppe = "A" & Mid(Besoldungsgruppe_AG, 2, 2)
                ok = True

            Case "B1", "B2", "B3", "B4", "B5", "B6", "B7", "B8", "B9", "B31", "B51"
                laufbahn = 4
                ' The second character is padded with a zero, e.g. "B31" gives "B03" and "B5"
                ' gives "B05".
                besoldungsgruppe = "B0" & Mid(Besoldungsgruppe_AG, 2, 1)
                ok = True

            Case "B10", "B11"
                laufbahn = 4
                ' Two-digit B grades are already three characters long and stay as delivered.
                besoldungsgruppe = Mid(Besoldungsgruppe_AG, 1, 3)
                ok = True

            Case "FEST G.D", "FEST M.D"
                laufbahn = 0
                besoldungsgruppe = "X"
                ok = True

            Case "C1", "C2", "C3", "C4"
                laufbahn = 4
                besoldungsgruppe = "C0" & Mid(Besoldungsgruppe_AG, 2, 1)
                ok = True

            Case "C01", "C02", "C03", "C04"
                laufbahn = 4
                besoldungsgruppe = Besoldungsgruppe_AG
                ok = True

            Case "ANWÄRTMD"
                laufbahn = 2
                besoldungsgruppe = "A05"
                ok = True

            Case "ANWÄRTGD"
                laufbahn = 3
                besoldungsgruppe = "A09"
                ok = True

                '------Spezialfälle: das Gehalt wird dem Angestelltentarif entnommen-------------------------

            Case "V073".ToUpper
                ' x names the tariff entry that get_gehalt looks up; the row counts as valid only
                ' if that lookup yields a positive salary.
                x = "V073"
                get_gehalt(zeile)
                If gehalt > 0 Then
                    laufbahn = 0
                    besoldungsgruppe = "X"
                    ok = True
                Else
                    ok = False
                End If

            Case "V131".ToUpper
                ' A "V131" grade is looked up under the tariff key "V101".
                x = "V101"
                get_gehalt(zeile)
                If gehalt > 0 Then
                    laufbahn = 0
                    besoldungsgruppe = "X"
                    ok = True
                Else
                    ok = False
                End If

            Case "V102".ToUpper
                x = "V102"
                get_gehalt(zeile)
                If gehalt > 0 Then
                    laufbahn = 0
                    besoldungsgruppe = "X"
                    ok = True
                Else
                    ok = False
                End If

            ' An empty grade is accepted only when get_gehalt finds a positive salary for the row.
            Case ""
                get_gehalt(zeile)
                If gehalt > 0 Then
                    laufbahn = 0
                    besoldungsgruppe = "X"
                    ok = True
                Else
                    ok = False
                End If

            ' Any unlisted grade fails and is reported below with track 0 and grade "X".
            Case Else 'keine Besoldungsgruppe gefunden
                laufbahn = 0
                besoldungsgruppe = "X"
                ok = False

        End Select

        ' Both failure paths write the same message, so a row gets one message whichever of them
        ' failed.
        If Not ok Then
            schreibe_fehler(zeile, "ungültige/fehlende Laufbahninformation")
        Else
            Select Case umsetzungslogik
                ' TalvoNia rows skip the varr(19) lookup, so a bare A9 or A13 keeps the track set in
                ' the grade switch.
                Case bssTALVONIA
                Case Else
                    If Not verbeamid Then
                        ' The file's track code overrides the track set above. The mapping is 0→1,
                        ' 1→2, 2→5, 3→3, 4→6, 5→4, 6→7; e.g. a bare "A13" with code 4 ends on
                        ' track 6. An empty or other value fails.
                        Select Case varr(19)
                            Case ""
                                schreibe_fehler(zeile, "ungültige/fehlende Laufbahninformation")
                                ok = False
                            Case 0
                                laufbahn = 1
                            Case 1
                                laufbahn = 2
                            Case 2
                                laufbahn = 5
                            Case 3
                                laufbahn = 3
                            Case 4
                                laufbahn = 6
                            Case 5
                                laufbahn = 4
                            Case 6
                                laufbahn = 7
                            Case Else
                                schreibe_fehler(zeile, "ungültige/fehlende Laufbahninformation")
                                ok = False
                        End Select
                    End If
            End Select
        End If


        Return ok

    End Function

    ''' <summary>
    ''' Sets familienzuschlag for the row and returns False only for an unrecognized status value.
    ''' </summary>
    Private Function get_familienzuschlag(zeile As Integer) As Boolean

        Dim dv As DataView
        Dim ok As Boolean
        Dim ortsklasse As String
        Select Case umsetzungslogik

            Case bssTALVONIA

                ' RowFilter is set on the shared default view of the second table, so the filter
                ' stays applied after this call returns.
                dv = dtExcel(1).DefaultView
                ' Finds the family record by company code and personnel number; only the first
                ' match is read.
                dv.RowFilter = "BuKr = '" & dtExcel(0).Rows(zeile).Item("BuKr") & "' and PersNr = '" & dtExcel(0).Rows(zeile).Item("PersNr") & "'"

                ' No family record means no spouse component, so the row counts as single.
                If dv.Count = 0 Then
                    familienzuschlag = "ledig"
                    ok = True
                Else
                    Select Case dv(0).Item("Ehegattenbestandteil")
                        Case "voll"
                            familienzuschlag = "verheiratet"
                            ok = True
                        Case "halb"
                            familienzuschlag = "verh. beide im öff. Dienst"
                            ok = True
                        Case Else
                            schreibe_fehler(zeile, "ungültige Info Familienzuschlag: " & dv(0).Item("Ehegattenbestandteil"))
                            ok = False
                    End Select

                End If

            Case bssAachen

                ' Aachen keeps the spouse component in field 15: "voll" is full, "halb" is half,
                ' and an empty value or "kein Anspruch" means single.
                Select Case Trim(varr(15))
                    Case "voll"
                        familienzuschlag = "verheiratet"
                        ok = True
                    Case "halb"
                        familienzuschlag = "verh. beide im öff. Dienst"
                        ok = True
                    Case "", "kein Anspruch"
                        familienzuschlag = "ledig"
                        ok = True
                    Case Else
                        schreibe_fehler(zeile, "ungültige Info Familienzuschlag: " & varr(15))
                        ok = False
                End Select

            Case Else

                Dim fz As String
                ' Rows with no field 21 return True without touching familienzuschlag, which keeps
                ' whatever value an earlier call left there.
                If UBound(varr) > 20 Then
                    Select Case varr(21)

                        ' An empty field is accepted but recorded as "unbekannt".
                        Case ""
                            familienzuschlag = "unbekannt"
                            ok = True

                        Case "0"
                            familienzuschlag = "ledig"
                            ok = True

                        Case "1"
                            familienzuschlag = "verheiratet"
                            ok = True

                        Case "2"
                            familienzuschlag = "verh. beide im öff. Dienst"
                            ok = True

                        ' These values join a marital status with an entitlement, e.g. "verhhalb"
                        ' or "geschkein Anspruch"; the entitlement part decides the result.
                        Case "ledig", "geschkein Anspruch", "gesch", "ledigkein Anspruch", "verhkein Anspruch"
                            familienzuschlag = "ledig"
                            ok = True

                        Case "verhvoll", "ledigvoll", "geschvoll", "verwvoll", "verh", "getrvoll", "RegParvoll"
                            familienzuschlag = "verheiratet"
                            ok = True

                        Case "verhhalb", "ledighalb", "getrhalb", "geschhalb"
                            familienzuschlag = "verh. beide im öff. Dienst"
                            ok = True

                        ' Any other value is accepted only as a two-digit code 21–27 or 31–37.
                        Case Else

                            'für NRW

                            If ((CInt("0" & varr(21)) >= 21 And CInt("0" & varr(21)) <= 27) Or (CInt("0" & varr(21)) >= 31 And CInt("0" & varr(21)) <= 37)) Then

                                ' The first digit picks the level (2 gives "L", 3 gives "V") and
                                ' the second digit is the local class, e.g. "34" gives "Stufe V
                                ' Ortskl. 4".
                                fz = ""
                                ortsklasse = varr(21).Substring(1, 1)

                                If varr(21).Substring(0, 1) = "2" Then
                                    fz = "L"
                                Else
                                    fz = "V"
                                End If

                                familienzuschlag = "Stufe " & fz & " Ortskl. " & ortsklasse
                                ok = True
                            Else
                                ' Non-matching codes are reported with the raw field value.
                                schreibe_fehler(zeile, "ungültige Info Familienzuschlag: " & varr(21))
                                ok = False
                            End If

                    End Select
                Else
                    Return True
                End If
        End Select

        ' ok is set on every branch that reaches here.
        Return ok

    End Function

End Module

' Reads the personal data of one input row and stores it in module-level fields shared with the
' rest of the BSS module, such as gebdatum, eindatum, zusdatum, geschlecht, hblanteil, zahlanz and
' the allowance flags. Each routine picks its source by umsetzungslogik: either a column of the
' split row varr or, for TalvoNia, a field of the Excel table dtExcel(0) at row zeile. Failures
' are reported through schreibe_fehler with the row number, and the functions then return False.
' Order matters: get_gebdatum must run before get_eindatum, get_zusdatum and get_fzulage, which
' read gebdatum, and get_eindatum must run before get_zusdatum where zusdatum copies eindatum.
Imports HPR6.PrConst
Imports HPR6.AltersgrenzeFeuerwehr
Imports HPR6.RentenEintritt


Partial Module BSS

    ''' <summary>
    ''' Reads column 44 only when the row reaches that index. A blank cell stays empty, while a
    ''' non-blank one is normalized by dataufbe and must then pass IsDate. Both the explicit jump
    ''' and any runtime error end at fehler, which logs fem.
    ''' </summary>
    Private Function getATZRenteneintritt(zeile As Integer) As Boolean ' nur Bremen
        ' Default message for errors raised before the column is read. Once the value is known, it
        ' is replaced so that the log shows the raw text.
        Dim fem As String = "fehlerhafter Renteneintritt"
        On Error GoTo fehler

        If UBound(varr) > 43 Then ' 22
            fem = "fehlerhafter Renteneintritt: " & varr(44) ' 23
            atzRentenEintritt = varr(44).Trim ' 23
            If atzRentenEintritt <> "" Then
                atzRentenEintritt = dataufbe(atzRentenEintritt)
                If Not IsDate(atzRentenEintritt) Then GoTo fehler
            End If
        Else
            ' Short rows carry no retirement entry, and that is accepted as valid.
            atzRentenEintritt = ""
        End If

        ' Returning here keeps the success path from falling into the error handler below.
        Return True
fehler:
        schreibe_fehler(zeile, fem)
        Return False

    End Function
    ''' <summary>
    ''' Sets hblanteil for the row. Münster and Münster2 leave it unchanged, and TalvoNia and Aachen
    ''' always take vgHblfaktor. Otherwise a file value must lie between 55 and 60 inclusive.
    ''' </summary>
    Private Function get_hblanteil(zeile As Integer) As Boolean
        ' wird bei Hamburg kontrolliert, ansonsten kein Eintrag in den
        ' handschriftlichen Stammdaten

        Dim herr As Boolean
        Dim tem As String

        On Error GoTo fehler

        Select Case umsetzungslogik
            Case bssMuenster, bssMuenster2
                ' Hbl-Faktor spielt an WfaM keine Rolle
                Return True
            Case bssTALVONIA
                hblanteil = vgHblfaktor ' an TalvoNia gibt es keine individuellen HBL-Faktoren
                Return True
            Case bssAachen
                hblanteil = vgHblfaktor '=== Dummy-Wert
                Return True
        End Select
        ' The combo box value "v", trimmed and in any case, skips the file column entirely and
        ' marks hblanteil with -1.
        If cmbBSSHBLfaktor.Text.Trim.ToLower = "v" Then ' das ist egal
            herr = True
            hblanteil = -1
            Return herr
        End If
        ' Column 33 exists only if UBound exceeds 32. Shorter rows get "0", which the zero rule
        ' below turns into vgHblfaktor.
        If UBound(varr) > 32 Then ' 20
            tem = varr(33).Trim ' 20
        Else
            tem = "0"
        End If

        If tem <> "" Then
            ' A non-numeric value is logged here without returning, so the CSng conversion next
            ' raises, and the handler at fehler writes a second message and returns False.
            If Not IsNumeric(tem) Then
                ' For text input the whole input line inpzei goes into the message; for Excel
                ' input only the cell value does.
                If Not isExcel Then  '###>>>>> Excel #######
                    schreibe_fehler(zeile, "HBL-Faktor ist nicht nummerisch: '" & inpzei & "'")
                Else
                    schreibe_fehler(zeile, "HBL-Faktor ist nicht nummerisch: '" & tem & "'")
                End If
                herr = False
            End If
            hblanteil = CSng(tem)
            ' Zero means no individual value, so the default vgHblfaktor applies and the range
            ' check is skipped. Example: "0" gives vgHblfaktor, "57" is accepted, and "54" or "61"
            ' is logged and returns False.
            If hblanteil = 0 Then
                hblanteil = vgHblfaktor ' Tab VG
                Return True
            End If
            If hblanteil < 55 Then
                schreibe_fehler(zeile, "fehlerhafter HBL-Faktor: '" & tem & "'")
                Return False
            ElseIf hblanteil > 60 Then
                schreibe_fehler(zeile, "fehlerhafter HBL-Faktor: '" & tem & "'")
                Return False
            End If
        Else
            ' A blank cell also takes the default vgHblfaktor.
            hblanteil = vgHblfaktor ' Tab VG
        End If
        Return True

fehler:
        schreibe_fehler(zeile, "fehlerhafter HBL-Faktor: " & tem & " " & Err.Description)
        Return False
    End Function
    ''' <summary>
    ''' Aachen derives the entry date from the birth date, so gebdatum must already be set. For
    ''' gebdatum 15.03.1980, laufbahn 4 yields 15.03.2005 and any other value yields 15.03.1999.
    ''' Other rule sets read a column or the TalvoNia Excel field, and the result must be a date.
    ''' </summary>
    Private Function get_eindatum(zeile As Integer) As Boolean ' Eintrittsdatum in den Dienst
        Dim herr As Boolean

        If umsetzungslogik = bssAachen Then
            '  25. Geburtstag bei laufbahngruppe 4 bzw. 19. LG bei uebriges
            If laufbahn = 4 Then ' AL
                eindatum = DateAdd("yyyy", 25, gebdatum)
            Else
                eindatum = DateAdd("yyyy", 19, gebdatum)
            End If
            herr = True
        Else ' weitere BuLä
            Select Case umsetzungslogik
                Case bssWelser
                    eindatum = dataufbe(varr(7)) ' zusagedatum = begdat
                Case bssMuenster
                    eindatum = dataufbe(varr(6))
                Case bssTALVONIA
                    eindatum = dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 15)) ' "zusdat"
                Case Else
                    eindatum = dataufbe(varr(16)) ' 8
            End Select
            ' An invalid date is logged and returns False. The minimum-age step below is then
            ' skipped, since it also tests IsDate.
            If Not IsDate(eindatum) Then
                schreibe_fehler(zeile, "ungültiges Zugangsdatum '" & eindatum & "'")
                herr = False
            Else
                herr = True
            End If
        End If

        ' An entry date before the minimum age is raised to that birthday and logged, and the
        ' return value stays unchanged. Example: vgMindestalterEintritt 20, gebdatum 01.06.1985
        ' and eindatum 01.09.2004 give mindDatum 01.06.2005, which replaces eindatum.
        If vgMindestalterEintritt > 0 AndAlso IsDate(eindatum) Then
            Dim mindDatum As Date = DateAdd(DateInterval.Year, vgMindestalterEintritt, CDate(gebdatum))
            If eindatum < mindDatum Then
                eindatum = mindDatum
                schreibe_fehler(zeile, "Eintrittsdatum wg. Mindestalter geändert auf: " & eindatum)
            End If
        End If
        Return herr
    End Function
    ''' <summary>
    ''' Reads the sex code from the column of the rule set. Münster has no column and is fixed to
    ''' weiblich.
    ''' </summary>
    Private Function get_geschlecht(zeile As Integer) As Boolean
        Dim tem As String
        On Error GoTo fehler

        Select Case umsetzungslogik
            Case bssWelser
                tem = varr(4).Trim ' 4
            Case bssTALVONIA
                tem = dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 3))
            Case bssAachen
                tem = varr(11).Trim
            Case bssMuenster
                tem = "weiblich"
            Case Else
                tem = varr(9).Trim
        End Select
        ' Codes are compared in upper case: M, 1 or männlich give männlich, and W, 2, weiblich or
        ' F give weiblich. Any other value, including an empty cell, goes to fehler and returns
        ' False.
        Select Case tem.ToUpper
            Case "M", "1", "männlich".ToUpper
                geschlecht = "männlich"
            Case "W", "2", "weiblich".ToUpper, "F"
                geschlecht = "weiblich"
            Case Else
                GoTo fehler
        End Select

        Return True
fehler:
        schreibe_fehler(zeile, "ungültiges Geschlechtskennzeichen : " & tem)
        Return False
    End Function
    ''' <summary>
    ''' Reads the birth date from the column or Excel field of the rule set. gebjahr is set only
    ''' when the value is a valid date.
    ''' </summary>
    Private Function get_gebdatum(zeile As Integer) As Boolean
        Dim herr As Boolean

        Select Case umsetzungslogik
            Case bssWelser
                gebdatum = dataufbe(varr(3))
            Case bssMuenster
                gebdatum = dataufbe(varr(3))
            Case bssAachen
                gebdatum = dataufbe(varr(2))
            Case bssTALVONIA
                gebdatum = dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 14)) '  "gebdat"
            Case Else
                gebdatum = dataufbe(varr(8)) ' 5
        End Select

        If Not IsDate(gebdatum) Then
            schreibe_fehler(zeile, "ungültiges Geburtsdatum : " & gebdatum)
            herr = False
        Else
            herr = True
            gebjahr = Year(gebdatum)
        End If
        Return herr
    End Function
    ''' <summary>
    ''' Sets zahlanz as text. Münster, TalvoNia and Aachen always use vgRentenzahl. The error path is
    ''' reached only when CSng raises.
    ''' </summary>
    Private Function get_zahlanz(zeile As Integer) As Boolean
        Dim herr As Boolean
        Dim tem As String = ""

        On Error GoTo fehler
        Select Case umsetzungslogik
            Case bssMuenster
                zahlanz = vgRentenzahl
            Case bssTALVONIA
                zahlanz = vgRentenzahl ' die Anzahl der Jahreszahlungen ist einheitlich 20
            Case bssAachen
                zahlanz = vgRentenzahl
                herr = True
            Case Else ' Welser, Bremen
                ' As in get_hblanteil, "v" in the combo box ignores the file and leaves zahlanz
                ' empty.
                If cmbBSSHBLfaktor.Text.Trim.ToLower = "v" Then ' das ist egal
                    herr = True
                    zahlanz = ""
                    Return herr
                End If

                ' Column 29 is read only when present. Otherwise tem stays empty and the default
                ' branch below is taken.
                If UBound(varr) > 28 Then ' 16
                    tem = varr(29).Trim ' 16
                End If
                If Trim(tem) <> "" Then
                    ' The number is converted through CSng back into the text field, and zero
                    ' falls back to vgRentenzahl. A non-numeric value raises and ends at fehler.
                    zahlanz = CSng(tem)
                    If zahlanz = 0 Then
                        zahlanz = vgRentenzahl
                    End If
                Else
                    ' For a blank cell, a default vgRentenzahl of "g" in any case leaves zahlanz
                    ' empty, and any other default is copied.
                    If vgRentenzahl.ToLower = "g" Then
                        zahlanz = ""
                    Else
                        zahlanz = vgRentenzahl
                    End If
                End If
        End Select

        Return True
fehler:
        schreibe_fehler(zeile, "fehlerhafte Rentenanzahl: " & tem)
        Return False
    End Function
    ''' <summary>
    ''' Returns True if the person is entitled to the allowance.
    ''' </summary>
    Private Function get_amtszulage(zeile As Integer) As Boolean
        ' True, wenn zulageberechtigt
        Dim herr As Boolean
        Dim dvNew As DataView
        Select Case umsetzungslogik
            Case bssTALVONIA
                ' For TalvoNia, any row of dtExcel(4) with the same BuKr and PersNr as the current
                ' row counts as entitlement. The filter is set on the table's DefaultView, so it
                ' stays on that view after the call.
                dvNew = dtExcel(4).DefaultView
                dvNew.RowFilter = "BuKr = '" & dtExcel(0).Rows(zeile).Item("BuKr") & "' and PersNr = '" & dtExcel(0).Rows(zeile).Item("PersNr") & "'"
                If dvNew.Count = 0 Then
                    herr = False ' default = "keine Amtszulage"
                Else
                    herr = True
                End If
            Case Else  '  Reihenfolge in tempstammdaten.text
                herr = False ' default = "keine Amtszulage"
                ' Applies only if column 19 exists, and the value is compared without trimming.
                ' "2", "4", "A131" and "A9Z3" give True, while the listed grades and every other
                ' value give False.
                If UBound(varr) > 18 Then '          16
                    Select Case varr(19) '            14
                        Case "2", "4", "A131", "A9Z3"
                            herr = True
                        Case "A63", "A122", "A141", "A9S3", "A92", "A73", "A102", "A83", "A112", "A13S2",
                            "A151", "A161", "B31", "B51", "A13Z2"
                            herr = False
                        Case Else
                            herr = False
                    End Select
                End If
        End Select
        Return herr
    End Function
    ''' <summary>
    ''' Sets the two flags fzulage and feubea by rule set, and both flags are assigned on every
    ''' path, so no value from an earlier row remains.
    ''' </summary>
    Private Sub get_fzulage(zeile As Integer)
        Dim dvLoZ As DataView
        Dim tb As Integer
        Dim dtZulage As Date
        Dim grenz As String

        Select Case umsetzungslogik
            Case bssMuenster
                fzulage = False
                feubea = False
            Case bssTALVONIA
                ' TalvoNia checks wage type 0126 first, which sets both flags. Failing that, 1126
                ' sets only feubea, and with neither both stay False. The second filter replaces
                ' the first on the same DefaultView.
                dvLoZ = dtExcel(3).DefaultView
                dvLoZ.RowFilter = "BuKr = '" & dtExcel(0).Rows(zeile).Item("BuKr") & "' and PersNr = '" & dtExcel(0).Rows(zeile).Item("PersNr") & "' and Lohnart = '0126'"
                If dvLoZ.Count = 0 Then
                    dvLoZ.RowFilter = "BuKr = '" & dtExcel(0).Rows(zeile).Item("BuKr") & "' and PersNr = '" & dtExcel(0).Rows(zeile).Item("PersNr") & "' and Lohnart = '1126'"
                    If dvLoZ.Count = 0 Then
                        fzulage = False ' default = "keine Amtszulage"
                        feubea = False ' default = "keine Amtszulage"
                    Else
                        fzulage = False
                        feubea = True
                    End If
                Else
                    fzulage = True
                    feubea = True
                End If
            Case bssAachen ' 19
                feubea = False
                fzulage = False
                ' Aachen sets both flags only when column 7 is exactly "Beamte Feuerwehr".
                If UBound(varr) > 6 Then '  4
                    ' Ergänzt 13.5.20
                    Select Case varr(7) '  4
                        Case "Beamte Feuerwehr"
                            feubea = True
                            fzulage = True
                    End Select
                End If
            Case Else ' Welser
                fzulage = False
                feubea = False
                'varr:        0       1        2          3         4         5             6          7         8      9       10        11      12      13       14      15      16      17        18       19     20
                'varr(): inpzei, pernr, BelVgADwith, gebdatum, zusdatum, austdatum, BelVgAuswith, gebjahr, zulage1, zulage2, besat1, besatzu1, besat2, besatzu2, zusatz, zeielsv, rvatz, artatz, vollatz, sbv, bkvj
                '                       5         6         7           8        9    10          11      12    13       14    15      16     17     18      19     20     21
                If UBound(varr) > 21 Then ' >= 8
                    ' Column 22 is kept raw in zulageBSS and compared in upper case. J or F set
                    ' both flags, and FO sets only feubea.
                    zulageBSS = varr(22)  ' 20  J,F, FO, nichtFD BBesO A alt O
                    Select Case varr(22).ToUpper ' 20
                        Case "J", "F"
                            fzulage = True
                            feubea = True
                        Case "FO"
                            fzulage = False
                            feubea = True
                        Case "Feuerwehrtechn.D".ToUpper, "Feuerwehrtechn.D alt".ToUpper, "Feuerwehrtechn.D.  O".ToUpper
                            ' amtszulage
                            tb = AltersgrenzeFeuerwehr.AGFberlin(Tab_LBS(laufbahn))
                            ' For the technical fire-service values, the retirement date is
                            ' computed from the age limit of career group laufbahn and from
                            ' gebdatum, so both must be set before this call.
                            dtZulage = getRentenEintrittsDatum(tb, gebdatum)
                            ' Column 20 must hold at least two characters, or Substring raises.
                            ' A10 to A16 keep their second digit, so they do not match "A1"; in
                            ' A63 or A92 the third digit is a suffix.
                            grenz = varr(20).Substring(0, If(varr(20).Length > 2 AndAlso varr(20).Chars(1) = "1"c AndAlso Char.IsDigit(varr(20).Chars(2)), 3, 2)) '         18

                            ' Grades A1 to A9 keep the allowance if retirement falls before 2011,
                            ' and all other grades if it falls before 2008; otherwise only feubea
                            ' is set. Example: "A92" gives "A9", so retirement in 2010 sets both
                            ' flags, while "A122" gives "A12", so retirement in 2010 sets only
                            ' feubea.
                            Select Case grenz
                                Case "A1", "A2", "A3", "A4", "A5", "A6", "A7", "A8", "A9"
                                    If dtZulage.Year < 2011 Then
                                        fzulage = True
                                        feubea = True
                                    Else
                                        fzulage = False
                                        feubea = True
                                    End If
                                Case Else
                                    If dtZulage.Year < 2008 Then
                                        fzulage = True
                                        feubea = True
                                    Else
                                        fzulage = False
                                        feubea = True
                                    End If
                            End Select
                        ' These values, like any value not listed, leave both flags False.
                        Case "nichttVerwD BBesOA O".ToUpper, "Anwärter/in neu".ToUpper, "nichttVerwDBBesOAalt".ToUpper,
                            "nichttVerwD".ToUpper
                            ' o.K.
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Welser, Aachen and Münster copy eindatum, and TalvoNia reads the same Excel field as the entry
    ''' date. For those rule sets get_eindatum must run first.
    ''' </summary>
    Private Function get_zusdatum(zeile As Integer) As Boolean
        Dim herr As Boolean
        Dim mindDatum As Date

        Select Case umsetzungslogik
            Case bssWelser
                zusdatum = eindatum ' 2) war: dataufbe(aspl(3)) ' Eingabedatei
            Case bssTALVONIA
                zusdatum = dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 15))
            Case bssAachen, bssMuenster
                zusdatum = eindatum
            Case Else
                ' The remaining rule sets read the commitment date from column 18.
                zusdatum = dataufbe(varr(18)) ' 14
        End Select
        ' An invalid date returns False and skips the minimum-age step.
        If Not IsDate(zusdatum) Then
            schreibe_fehler(zeile, "ungültiges Zusagedatum")
            herr = False
        Else
            herr = True
        End If
        ' Unlike get_eindatum, this raises the date to the minimum-age birthday without a log
        ' entry. Example: vgMindestalterEintritt 18 and gebdatum 10.02.1990 move a zusdatum of
        ' 01.08.2007 to 10.02.2008.
        If vgMindestalterEintritt > 0 AndAlso herr Then
            mindDatum = DateAdd(DateInterval.Year, vgMindestalterEintritt, CDate(gebdatum))
            If zusdatum < mindDatum Then zusdatum = mindDatum
        End If

        Return herr
    End Function

End Module

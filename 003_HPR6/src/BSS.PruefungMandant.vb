' Checks each imported row and pulls its key values for the import layout chosen by
' umsetzungslogik, working on the row fields in the shared array varr. The functions mostly write
' results into shared variables such as mnr, pnr, bilmon, bilMonVorhanden, ausdatum and
' orgEinheit, and return only a success flag or status. test_if_gueltig sets pnr and mnr first, so
' error lines written by schreibe_fehler carry this row's numbers. get_mnr passes the member to
' no_mandant, which looks it up in the mandant table, may create it (using get_mbilmon for the
' month), and caches the outcome per member. All messages are appended as text lines to fehlertab.
Partial Module BSS


    ''' <summary>
    ''' Returns a status string, not a Boolean: "Leerzeile" or "Überschrift" for rows to skip,
    ''' "True", or text starting with "False" (the TalvoNia branch adds a reason after it). Any
    ''' exception is logged and gives "False".
    ''' </summary>
    Private Function test_if_gueltig(ByVal zeile As Integer) As String
        Try
            ' The empty-row test runs before padding, so a blank row is never padded or checked
            ' for length.
            If isLeereZeile(varr) Then Return "Leerzeile"
            If isUberschrift(zeile) Then Return "Überschrift"
            If Not colReihenfolge Is Nothing Then
                If varr.Length < colReihenfolge.Count Then
                    ' Pads varr to the expected column count so later fixed indexes exist; ReDim
                    ' Preserve leaves the new slots Nothing, which the loop turns into "".
                    ' Example: 10 fields and 20 columns give indexes 10 to 19 set to "".
                    ReDim Preserve varr(colReihenfolge.Count - 1)
                    For i As Integer = 0 To varr.Length - 1
                        If varr(i) Is Nothing Then varr(i) = ""
                    Next

                End If
            End If
            If varr.Length < 6 Then
                'Zwingende Felder sind 7 + Personalnummer (da i.d.R bei FDK=F)
                test_if_gueltig = "False"
                Return "False"
            End If
            ' pnr and mnr are set this early so that error lines for this row carry its numbers.
            ' With TORLALINVersion set they keep the values of the previous row.
            If varr.Length > 6 And Not PrConst.TORLALINVersion Then
                ' A row with exactly 7 fields updates mnr but keeps pnr from the previous row.
                If varr.Length > 7 Then pnr = varr(7)
                mnr = varr(0)
            End If

            Select Case umsetzungslogik
                Case bssVektor
                    ' This layout takes pnr from column 1, overwriting the column 7 value set
                    ' above.
                    pnr = varr(1)
                    Return bssVektoren.testGueltigVektoren(varr, zeile)
                Case bssTORLALINBestand
                    Return HPR6.bssTORLALIN.testGueltigBestandTORLALIN(varr, zeile)
                Case bssTORLALIN
                    Return HPR6.bssTORLALIN.testGueltigTORLALIN(varr, zeile)
                Case bssTALVONIA
                    ' With TalvoNia status 0 the row is accepted only when an exit date is found for
                    ' it.
                    If dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 9)) = 0 Then
                        ' Fills the shared ausdatum; its Boolean result is not used here, because
                        ' the IsDate check below decides.
                        get_austrittDatum(zeile)
                        'bei Status 0 muss ein Ausdatum vorhanden sein !
                        If IsDate(dataufbe(ausdatum)) Then
                            Return "True"
                        Else
                            Return "False 'Status 0 und kein Ausdatum --> verstorben, ... also"
                        End If
                    Else
                        Return "True"
                    End If
                Case bssAachen
                    ' An empty column 15 rejects the row only when column 9 is "verh"; every other
                    ' combination is accepted.
                    If Trim(varr(15)) = "" Then
                        If varr(9) = "verh" Then
                            Return "False"
                        Else
                            Return "True"
                        End If
                    Else
                        Return "True"
                    End If
                Case bssMandantIL
                    Return bssMandant.testGueltigMandant(varr, zeile)
                Case bssBRIVOFENBerlin
                    Return bssBRIVOFEN.testGueltigBRIVOFEN(varr, zeile)
                Case bssMuenster
                    Return "True"
                Case bssDyn
                    Return bssDynamik.testGueltigDynamik(varr, zeile)
                Case bssEvtaVik
                    Return HPR6.bssEVTAVIK.testGueltigEVTAVIK(varr, zeile)
                Case bssAtzAngestellte
                    Return bssATZ.testGueltigATZ(varr, zeile)
                Case bssJubilaeumsRueckstellung
                    Return bssJubi.testGueltigJubi(varr, zeile)
                Case bssBEA
                    Return bssBeamtenrecht.testGueltigBeamtenRecht(varr, zeile)
                Case bssKapital
                    Return bssKapitalzusage.testGueltigKapitalzusage(varr, zeile)
                Case bssVKD
                    Return BssVKDa.testGueltigVKD(varr, zeile)
                Case Else
                    ' Default layouts check only the first row: an empty column 0 rejects it, and
                    ' column 8 must give a date. Every later row falls through to "True".
                    If zeile = 0 Then
                        If varr(0).Trim.Length = 0 Then
                            Return "False"
                        Else
                            'bei der 1. Zeile mit Daten muss zumindest eine valide Eintrittsdatum vorhanden sein
                            If Not IsDate(dataufbe(dataufbe(varr(8)))) Then
                                Return "False"
                            End If
                        End If
                    End If
            End Select
            Return "True"
        Catch ex As Exception
            ' For example, an index beyond varr is logged with the current mnr and pnr, and the
            ' row is rejected.
            schreibe_fehler(zeile, ex.Message)
            Return "False"
        End Try
    End Function

    ''' <summary>
    ''' Sets the shared ausdatum for the current layout. Returns False only when a non-empty value
    ''' fails IsDate, after logging it. The ATZ layout returns at once and leaves ausdatum as the
    ''' previous row set it.
    ''' </summary>
    Private Function get_austrittDatum(ByVal zeile As Integer) As Boolean
        If umsetzungslogik = bssAtzAngestellte Then Return True

        If umsetzungslogik = bssTALVONIA Then
            With dtExcel(5).DefaultView
                ' Looks for the exit in table 5 using the BuKr and PersNr of the same row in table
                ' 0; the Beginn of the first match is taken.
                .RowFilter = "BuKr = '" & dtExcel(0).Rows(zeile).Item("BuKr") & "' and PersNr = '" & dtExcel(0).Rows(zeile).Item("PersNr") & "'"
                If .Count = 0 Then
                    ausdatum = ""
                Else
                    ausdatum = "" & .Item(0).Item("Beginn")
                End If
            End With
        ElseIf umsetzungslogik = bssAachen Then
            ausdatum = Trim(varr(18))
        ElseIf UBound(varr) > 16 Then
            If Trim(varr(17)) = "" Then
                ausdatum = ""
            ElseIf varr(17) <> "00000000" Then
                ausdatum = dataufbe(varr(17))
            Else
                ausdatum = ""
            End If
        Else
            ausdatum = ""
        End If
        ' An empty ausdatum means no exit and counts as valid; only non-empty text that IsDate
        ' rejects is an error.
        If Trim(ausdatum) <> "" Then
            If Not IsDate(ausdatum) Then
                schreibe_fehler(zeile, "ungültiges Austrittsdatum : " & ausdatum)
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Brings a date string to dd.MM.yyyy. Empty gives "". Text IsDate accepts but not already in
    ''' exact dd.MM.yyyy shape is parsed and reformatted. Exact dd.MM.yyyy is returned unchanged.
    ''' Anything else is split by position into day, month and year.
    ''' </summary>
    Friend Function dataufbe(ByVal indat As String) As String
        If indat.Trim = "" Then Return ""
        ' Mid is 1-based, so positions 3 and 6 are the two dots of dd.MM.yyyy; the length test
        ' rules out values such as "1.2.2020".
        If IsDate(indat) And (indat.Length <> 10 Or Mid(indat, 3, 1) <> "." Or Mid(indat, 6, 1) <> ".") Then
            Return Format(CDate(indat), "dd.MM.yyyy")
        End If
        If Mid(indat, 3, 1) = "." Then
            If Mid(indat, 6, 1) = "." Then
                Return indat
            Else
                Return Mid(indat, 1, 2) & "." & Mid(indat, 3, 2) & "." & Mid(indat, 5, 4)
            End If
        End If
        ' Assumes the digit form ddMMyyyy: "15032021" becomes "15.03.2021".
        Return Mid(indat, 1, 2) & "." & Mid(indat, 3, 2) & "." & Mid(indat, 5, 4)
    End Function

    Friend Sub schreibe_fehler(ByVal zeile As Integer, ByVal fehlertext As String)
        ' The row is shown one-based, so index 0 prints as "Zeile: 1"; "#####0" adds no padding.
        ' DoEvents lets the window repaint during long imports.
        fehlertab.Append("Zeile: " & Format(zeile + 1, "#####0") & " MNr: " & mnr & " PNr: " & pnr & " " & fehlertext & vbCrLf)
        Application.DoEvents()
    End Sub

    Friend Sub schreibe_info(ByVal text As String)
        fehlertab.Append(text & vbCrLf)
        Application.DoEvents()
    End Sub


    Friend Sub schreibe_info(ByVal zeile As Integer, ByVal text As String)
        ' Same row prefix as schreibe_fehler, but without mnr and pnr.
        fehlertab.Append("Zeile: " & Format(zeile + 1, "#####0") & " " & text & vbCrLf)
        Application.DoEvents()
    End Sub

    Private Function process_fehler(ByRef feh As Integer) As Integer
        ' Increments the caller's counter through ByRef, shows it in the result box and returns
        ' the new count.
        feh += 1
        txtBSSErgFehlerhaft.Text = feh
        process_fehler = feh
    End Function

    ''' <summary>
    ''' Sets mnr for the row. Returns True only when the member is found or created. A missing
    ''' member with the fmignore option returns False without a message; other failures are logged
    ''' and return False.
    ''' </summary>
    Private Function get_mnr(ByVal zeile As Integer) As Boolean

        Dim test_what As String = ""
        On Error GoTo L3

        ' Rows of the bssMandantIL, bssBRIVOFENBerlin and bssVKD layouts keep mnr as set in
        ' test_if_gueltig.
        Select Case umsetzungslogik
            Case bssMandantIL, bssBRIVOFENBerlin, bssVKD
                Return True
            Case bssTORLALINBestand
                ' An empty result sets mnr to "0" and leaves the Select with test_what empty, so
                ' the length check below sends the row to the error message.
                test_what = HPR6.bssTORLALIN.bssMnrTORLALINBestand(varr, mds)
                If test_what = "" Then
                    mnr = "0"
                Else
                    mnr = test_what.Trim
                    Return True
                End If
            Case bssTORLALIN
                test_what = HPR6.bssTORLALIN.bssMnrTORLALIN(varr, mds)
                If test_what = "" Then
                    mnr = "0"
                Else
                    mnr = test_what.Trim
                    Return True
                End If
            Case bssWelser
                test_what = tabelle.Trim.Replace("'", "")
            Case bssMuenster
                test_what = varr(4)
            Case bssTALVONIA
                test_what = dtExcel(0).Rows(zeile).Item("BuKr")
            Case bssAachen
                test_what = varr(3)
                ' In column 3, "00000000" is mapped to member "1".
                If test_what = "00000000" Then test_what = "1"
            Case bssBEA
                test_what = bssBeamtenrecht.getMnrBEA(varr, zeile)
            Case bssMandantIL
            Case bssDyn
                test_what = bssDynamik.getMnrDYN(varr, zeile)
            Case bssEvtaVik
                test_what = HPR6.bssEVTAVIK.getMnrEVTAVIK(varr, zeile)
            Case bssJubilaeumsRueckstellung
                test_what = bssJubi.getMnrJubi(varr, zeile)
            Case bssAtzAngestellte
                test_what = bssATZ.getMnrATZ(varr, zeile)
            Case bssKapital
                test_what = bssKapitalzusage.getMnrKapitalzusage(varr, zeile)
            Case Else
                test_what = varr(0)
        End Select
        ' The label L3 does not end the If block. The empty case and the missing-member case
        ' (unless fmignore) run on into the message below and return False.
        If test_what.Length = 0 Then
            mnr = "0"
        ElseIf no_mandant(zeile, test_what) Then
            mnr = "0"
            If cmbFehlendeMandanten.Text = fmignore Then Return False
        Else
            mnr = test_what.Trim
            Return True
        End If
L3:
        schreibe_fehler(zeile, "ungültige Mandantennummer: " & test_what)
        Return False
    End Function

    ''' <summary>
    ''' Returns True when the member counts as missing and False when it exists or was just created.
    ''' Each member's result is cached in notMandantExists under the member number, so the table is
    ''' searched once per member. Any runtime error is logged and returns True without caching.
    ''' </summary>
    Private Function no_mandant(ByVal zeile As Integer, ByVal mnr As String) As Boolean
        Dim dtM As DataTable = mds.get_DataTable(bssMandantIL)
        Dim dvM As DataView = dtM.DefaultView
        Dim drneu As DataRow
        On Error GoTo L0
        If Not notMandantExists.Contains(mnr) Then
            Dim mandantExists As Boolean
            If dtM.Rows.Count = 0 Then
                mandantExists = False
            Else
                ' The member number is matched exactly as text against Mitglied.
                dvM.RowFilter = "Mitglied = '" & mnr & "'"
                If dvM.Count = 0 Then
                    mandantExists = False
                Else
                    mandantExists = True
                End If
            End If

            If Not mandantExists Then
                ' A new row is built only when the combo box holds fmanlegen; otherwise the member
                ' is cached as missing.
                If cmbFehlendeMandanten.Text = fmanlegen Then
                    drneu = dtM.NewRow()
                    With drneu
                        Select Case umsetzungslogik
                            ' For the layouts that call a helper below, the helper fills drneu,
                            ' and a True result skips the insert. The Welser branch leaves
                            ' mandantExists False from the lookup, so its row is inserted.
                            Case bssTALVONIA
                                .Item("MandantName") = dtExcel(0).Rows(zeile).Item("Buchungskreis")
                                .Item("Mitglied") = mnr
                                .Item("MandantPLZ") = DBNull.Value
                                .Item("MandantStrasse") = DBNull.Value
                                .Item("MandantOrt") = DBNull.Value
                                .Item("BilMon") = DBNull.Value
                                .Item("Orgeinheit") = DBNull.Value
                                mandantExists = False
                            Case bssWelser
                                .Item("mandantname") = tabelle.Trim.Replace("'", "")
                                .Item("mitglied") = tabelle.Trim.Replace("'", "")
                            Case bssMuenster
                                .Item("MandantName") = mnr
                                .Item("Mitglied") = mnr
                                .Item("MandantPLZ") = DBNull.Value
                                .Item("MandantStrasse") = DBNull.Value
                                .Item("MandantOrt") = DBNull.Value
                                .Item("BilMon") = DBNull.Value
                                .Item("Orgeinheit") = DBNull.Value
                                mandantExists = False

                            Case bssBEA
                                mandantExists = bssBeamtenrecht.noMandantBEA(drneu, varr)

                            Case bssDyn
                                mandantExists = bssDynamik.noMandantDYN(drneu, varr)

                            Case bssEvtaVik
                                mandantExists = HPR6.bssEVTAVIK.noMandantEVTAVIK(drneu, varr)

                            Case bssJubilaeumsRueckstellung
                                mandantExists = bssJubi.noMandantJubi(drneu, varr)

                            Case bssAtzAngestellte
                                mandantExists = bssATZ.noMandantATZ(drneu, varr)
                            Case bssKapital
                                mandantExists = bssKapitalzusage.noMandantKapitalzusage(drneu, varr)
                            Case Else
                                ' The balance month must be read first; if get_mbilmon fails,
                                ' mandantExists becomes True, nothing is inserted and the member
                                ' is reported as missing.
                                If Not get_mbilmon(zeile) Then
                                    mandantExists = True
                                ElseIf umsetzungslogik = bssAachen Then
                                    If Trim(varr(4)) = "" Then
                                        .Item("MandantName") = mnr
                                    Else
                                        .Item("MandantName") = varr(4)
                                    End If
                                    .Item("Mitglied") = mnr
                                    .Item("MandantPLZ") = ""
                                    .Item("MandantStrasse") = ""
                                    .Item("MandantOrt") = ""
                                    .Item("BilMon") = bilmon
                                    .Item("Orgeinheit") = ""
                                Else
                                    '2017 => Mandantenbezeichnung ist optional
                                    If varr(2).Trim = "" Then
                                        .Item("MandantName") = "???"
                                    Else
                                        .Item("MandantName") = varr(2) & ""
                                    End If
                                    .Item("Mitglied") = mnr
                                    .Item("MandantPLZ") = Trim(varr(4))
                                    .Item("MandantStrasse") = Trim(varr(3))
                                    .Item("MandantOrt") = Trim(varr(5))
                                    .Item("BilMon") = bilmon
                                    .Item("Orgeinheit") = Trim(varr(1))
                                    'neu: Bundesland eintragen
                                    If varr.Length > 47 Then
                                        varr(47) = HPRSettings.korrigiereSachsen(varr(47))
                                        For ib As Integer = 0 To 17
                                            If PrConst.bundesLand(ib).ToLower = varr(47).Trim.ToLower Then
                                                .Item("Bundesland") = PrConst.bundesLand(ib)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    mandantExists = False
                                End If
                        End Select
                    End With
                    If Not mandantExists Then
                        'Noch die Anpassungen an die Spaltenbreiten:
                        If (drneu("MandantName") & "").ToString.Length > 50 Then drneu("MandantName") = drneu("MandantName").ToString.Substring(0, 50)
                        If (drneu("Mitglied") & "").ToString.Length > 50 Then drneu("Mitglied") = drneu("Mitglied").ToString.Substring(0, 50)
                        If (drneu("MandantPLZ") & "").ToString.Length > 15 Then drneu("MandantPLZ") = drneu("MandantPLZ").ToString.Substring(0, 15)
                        If (drneu("MandantStrasse") & "").ToString.Length > 50 Then drneu("MandantStrasse") = drneu("MandantStrasse").ToString.Substring(0, 50)
                        If (drneu("MandantOrt") & "").ToString.Length > 50 Then drneu("MandantOrt") = drneu("MandantOrt").ToString.Substring(0, 50)
                        If (drneu("Orgeinheit") & "").ToString.Length > 50 Then drneu("Orgeinheit") = drneu("Orgeinheit").ToString.Substring(0, 50)

                        ' Errors while setting SQLBestand are ignored; values below 0 leave the
                        ' column untouched.
                        On Error Resume Next
                        If sqlServer.SQLBestand > -1 Then
                            drneu("SQLBestand") = sqlServer.SQLBestand
                        End If
                        On Error GoTo L0
                        dtM.Rows.Add(drneu)
                        ' Saved at once, so the DataView lookup for a later row with the same
                        ' member finds it.
                        mds.Update(bssMandantIL)
                    End If
                    ' Cached as missing when the insert was skipped, so a later row with this
                    ' member is not offered for creation again.
                    notMandantExists.Add(mandantExists, mnr)
                Else
                    notMandantExists.Add(True, mnr)
                    Return True
                End If
            Else
                ' Found members are cached as present.
                notMandantExists.Add(False, mnr)
                Return False
            End If
        End If
        ' Cached members are answered here without searching the table again.
        Return notMandantExists(mnr)
L0:
        ' The error is logged and the member treated as missing; with no cache entry, the next row
        ' with this member is looked up again.
        schreibe_fehler(zeile, "Fehler bei Mandantenbearbeitung: " & Err.Description)
        Return True
    End Function

    Private Function get_orgEinheit(ByVal zeile As Integer) As Boolean
        Try
            Select Case umsetzungslogik
                Case Else
                    ' Column 1 is taken for every layout; only a varr too short for that index
                    ' reaches the error branch.
                    orgEinheit = varr(1)
            End Select
            Return True
        Catch ex As Exception
            schreibe_fehler(zeile, "ungültige Organisationseinheit")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets bilmon from column 6. TalvoNia, Aachen and Münster always use 0. An empty cell gives 0 with
    ''' bilMonVorhanden False, while "0" gives 0 with bilMonVorhanden True. Rows with fewer than 7
    ''' fields keep bilmon from the previous row. A non-numeric value makes CInt throw, which is
    ''' logged and returns False.
    ''' </summary>
    Private Function get_mbilmon(ByVal zeile As Integer) As Boolean
        Dim txt_if As String
        ' Reset before the layout switch, so TalvoNia, Aachen and Münster always report no month
        ' present.
        bilMonVorhanden = False
        Select Case umsetzungslogik
            Case bssTALVONIA
                bilmon = 0
            Case bssAachen
                bilmon = 0
            Case bssMuenster
                bilmon = 0
            Case Else
                If varr.Length > 6 Then
                    txt_if = varr(6)
                    On Error GoTo L0
                    If Trim(varr(6)) = "" Then
                        bilMonVorhanden = False
                        bilmon = 0
                    Else
                        bilMonVorhanden = True
                        If varr(6) = "0" Then
                            bilmon = 0
                        Else
                            bilmon = CInt(txt_if)
                        End If
                    End If
                Else
                    bilMonVorhanden = False
                End If
        End Select
        Return True
L0:
        schreibe_fehler(zeile, "ungültiger Bilanzmonat : " & txt_if)
        Return False
    End Function

    ''' <summary>
    ''' Sets pnr for the layout. Layouts that return early keep pnr as test_if_gueltig or an earlier
    ''' row left it. A value that is empty after trimming falls through to the message at L2 and
    ''' returns False.
    ''' </summary>
    Private Function get_pnr(ByVal zeile As Integer) As Boolean
        Dim feh_string As String
        On Error GoTo L2
        ' The preset True is what a non-empty pnr returns.
        get_pnr = True
        Select Case umsetzungslogik
            Case bssTORLALINBestand, bssTORLALIN, bssVKD
                Return True
            Case bssMandantIL
                Return True
            Case bssTALVONIA
                ' TalvoNia reads PersNr from the same row of table 0 instead of from varr.
                feh_string = dtExcel(0).Rows(zeile).Item("PersNr")
            Case bssAachen
                feh_string = varr(5)
            Case bssMuenster
                feh_string = varr(0)
            Case bssWelser
                feh_string = varr(6)
            Case bssBRIVOFENBerlin
                feh_string = ""
                Return True
            Case bssDyn, bssEvtaVik
                Return True
            Case bssBEA
                feh_string = bssBeamtenrecht.getPnrBEA(varr, zeile)
            Case bssKapital, bssVektor
                Return True
            Case Else
                feh_string = varr(7)
        End Select
        pnr = feh_string.Trim
        If pnr.Length <> 0 Then
            Return get_pnr
        End If
L2:
        ' Without a runtime error, Err.Description is empty, so only the empty number is shown.
        schreibe_fehler(zeile, "ungültige Personennummer: " & feh_string & " " & Err.Description)
        Return False

    End Function


End Module

' Reads the optional partial-retirement and subsidy columns of the current import row from the
' shared array varr and stores the results in module-level fields rather than returning them. Both
' readers log problems through schreibe_fehler with the row number and depend on umsetzungslogik
' to pick the column rules. The module also looks up client ids, caching each one per client
' number, and computes month ends. It checks a person's dates against the birth date, builds
' progress text and saves the delete-option and client choices of two combo boxes as system
' parameters.
Imports HPR5
Imports HPR6.clsMultiDS
Partial Module BSS

    ''' <summary>
    ''' Fills the atz_* fields, berechnungsVariante, atzJn, atzVorhanden and atzAnzZahlungen from
    ''' columns 34 to 42 and 50 of varr. Every path ends in Return False, so what it reads is passed
    ''' on only through these fields.
    ''' </summary>
    Friend Function get_atzdaten(zeile As Integer) As Boolean
        Dim rb As Boolean = False

        ' Resetting first means a row that is skipped or rejected never keeps the previous row's
        ' values.
        berechnungsVariante = ""
        atz_atzvdatum = ""
        atz_atzadatum = CDate(Nothing)
        atz_atzfdatum = CDate(Nothing)
        atz_atzgehalt = 0
        atz_atzsv = 0
        atz_atzaufstockung = 0
        atz_atzgrvzusatzbeitrag = "0"
        atz_atzeinmal = 0
        atzAnzZahlungen = 0
        atzJn = False
        atzVorhanden = False
        ' Needs at least 41 columns (indices 0 to 40); shorter rows keep the reset defaults.
        If UBound(varr) >= 40 Then
            ' Any failed conversion (CDate, CDbl, CSng) jumps to fehler15, which writes the error
            ' and leaves the row without partial-retirement data.
            On Error GoTo fehler15
            Dim f As String
            Select Case umsetzungslogik
                ' TalvoNia rows jump straight to the exit, leaving every field at its default.
                Case bssTALVONIA
                    GoTo beenden
                Case Else
                    If rb Then
                        f = "" & varr(37)
                        If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then varr(37) = CDbl("0" & varr(37)) * 100
                        f = "" & varr(38)
                        If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then varr(38) = CDbl("0" & varr(38)) * 100
                        f = "" & varr(39)
                        If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then varr(39) = CDbl("0" & varr(39)) * 100
                        f = "" & varr(40)
                        If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then varr(40) = CDbl("0" & varr(40)) * 100
                        If varr.Length > 41 Then
                            f = "" & varr(41)
                            If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then varr(41) = CDbl("0" & varr(41)) * 100
                        End If
                    Else
                        ' Amounts in columns 37 to 41 must be whole cents: "125000" passes,
                        ' "1250,00" or "1250.00" logs a message and ends the function before any
                        ' field is set.
                        f = "" & varr(37)
                        If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then
                            schreibe_fehler(zeile, "Brutto Teilzeitgehalt muss in Centbeträgen angegeben werden: " & f)
                            Return False
                        End If
                        f = "" & varr(38)
                        If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then
                            schreibe_fehler(zeile, "SV Beiträge muss in Centbeträgen angegeben werden: " & f)
                            Return False
                        End If
                        f = "" & varr(39)
                        If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then
                            schreibe_fehler(zeile, "Aufstockung muss in Centbeträgen angegeben werden: " & f)
                            Return False
                        End If
                        f = "" & varr(40)
                        If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then
                            schreibe_fehler(zeile, "Zusatzbeitrag GRV muss in Centbeträgen angegeben werden: " & f)
                            Return False
                        End If
                        If varr.Length > 41 Then
                            f = "" & varr(41)
                            If f.IndexOf(".") > -1 OrElse f.IndexOf(",") > -1 Then
                                schreibe_fehler(zeile, "Einmalaufwand muss in Centbeträgen angegeben werden: " & f)
                                Return False
                            End If
                        End If
                    End If

                    ' The date in column 35 decides whether any data is taken; columns 34 to 36 go
                    ' through dataufbe first, and atz_atzvdatum keeps the text while the other two
                    ' become Date values.
                    If IsDate(dataufbe("" & varr(35))) Then
                        atz_atzvdatum = dataufbe(varr(34))
                        atz_atzadatum = CDate(dataufbe(varr(35)))
                        atz_atzfdatum = CDate(dataufbe(varr(36)))
                        ' Prefixing "0" turns an empty column into 0; "123456" gives 1234.56 and
                        ' "" gives 0.
                        atz_atzgehalt = CDbl("0" & varr(37)) / 100
                        atz_atzsv = CDbl("0" & varr(38)) / 100
                        atz_atzaufstockung = CDbl("0" & varr(39)) / 100
                        atz_atzgrvzusatzbeitrag = CDbl("0" & varr(40)) / 100
                        If varr.Length > 41 Then
                            atz_atzeinmal = CDbl("0" & varr(41)) / 100
                        Else
                            atz_atzeinmal = 0
                        End If

                        'TASK 255
                        If varr.Length > 50 Then
                            ' Column 50 is optional and counts as 0 when the row has 50 or fewer
                            ' columns.
                            atzAnzZahlungen = CSng("0" & varr(50))
                        Else
                            atzAnzZahlungen = 0
                        End If
                        '/TASK 255

                        'TASK 134
                        If varr.Length > 42 Then
                            ' For bssAtzAngestellte an empty code means RG; the code is lowercased
                            ' and trimmed, so "p" and "P " both select P, and the short forms i or
                            ' ia select IAbf while ie selects IEntl.
                            If varr(42) = "" And umsetzungslogik = bssAtzAngestellte Then varr(42) = "RG"
                            Select Case Trim(varr(42).ToLower)
                                Case "P".ToLower
                                    berechnungsVariante = "P"
                                    atzJn = True
                                    atzVorhanden = True
                                Case "V".ToLower
                                    berechnungsVariante = "V"
                                    atzJn = True
                                    atzVorhanden = True
                                Case "IEntl".ToLower
                                    berechnungsVariante = "IEntl"
                                    atzJn = True
                                    atzVorhanden = True
                                Case "IAbf".ToLower
                                    berechnungsVariante = "IAbf"
                                    atzJn = True
                                    atzVorhanden = True
                                Case "DRP".ToLower
                                    berechnungsVariante = "DRP"
                                    atzJn = True
                                    atzVorhanden = True
                                Case "RG".ToLower
                                    berechnungsVariante = "RG"
                                    atzJn = True
                                    atzVorhanden = True
                                Case "i", "ia"
                                    berechnungsVariante = "IAbf"
                                    atzJn = True
                                    atzVorhanden = True
                                Case "ie"
                                    berechnungsVariante = "IEntl"
                                    atzJn = True
                                    atzVorhanden = True

                                Case Else ' neu
                                    ' An unrecognised code clears the variant and both flags, so
                                    ' the row is treated as having no partial-retirement data.
                                    berechnungsVariante = ""
                                    atzJn = False
                                    atzVorhanden = False
                            End Select
                        Else
                            ' A row without column 42 defaults to RG with both flags set.
                            berechnungsVariante = "RG"
                            atzJn = True
                            atzVorhanden = True
                        End If
                        'TASK 134 end
                    Else
                        ' kein atz-datum vorhanden
                        GoTo fehler15
                    End If

            End Select


            '******************************************************************************************************

        End If
beenden:
        Return False

fehler15:
        ' The explicit jump for a missing date also lands here; a message is written only when an
        ' error was actually raised.
        If Err.Number <> 0 Then schreibe_fehler(zeile, "Fehler in ATZ Daten: " & Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' Sets beih to 0, 1 or 2 from column 32, depending on anspruchsart. A missing column counts as
    ''' "0". Any other value is logged and returns False. Under TalvoNia, beih is always 0.
    ''' </summary>
    Private Function get_beih(zeile As Integer) As Boolean
        On Error GoTo fehler16
        Dim bv As String
        Select Case umsetzungslogik
            Case bssTALVONIA
                beih = 0
                '******************************************************************************************************
            Case Is = bssAachen
                ' A row with 32 or fewer columns counts as subsidy "0".
                If UBound(varr) > 31 Then
                    bv = varr(32)
                Else
                    bv = "0"
                End If
                Select Case Trim(bv)
                    Case "", "0"
                        beih = 0
                    Case "1"
                        ' Aachen accepts 1 only for claim types 1, 3, 4 and 6; any other type
                        ' yields 0 without a message, e.g. "1" with anspruchsart 5 gives 0.
                        Select Case anspruchsart
                            Case 1, 3, 4, 6
                                beih = CInt(bv)
                            Case Else
                                'TASK 255
                                'Rückwirkender Kla. u. ohne Bezug wurde abgeschafft
                                beih = 0
                        End Select
                    Case "2"
                        ' Aachen accepts 2 only for claim types 1, 3 and 6; "2" with anspruchsart
                        ' 4 gives 0.
                        Select Case anspruchsart
                            Case 1, 3, 6
                                beih = CInt(bv)
                            Case Else
                                beih = 0
                        End Select
                    Case Else

                        GoTo fehler16
                End Select
            Case Else

                '******************************************************************************************************
                If UBound(varr) > 31 Then
                    bv = varr(32)
                Else
                    bv = "0"
                End If
                '******************************************************************************************************

                beihV = ""
                beihP = ""
                ' Columns 51 and 52 hold cent values: "2500" becomes 25, and a blank column stays
                ' "". hasBeihilfeWerte becomes True as soon as column 51 exists, even when it is
                ' blank.
                If UBound(varr) > 50 Then
                    beihV = varr(51)
                    If beihV.Trim.Length > 0 Then
                        ' A non-numeric value raises a conversion error, which lands at fehler16.
                        beihV = CDbl(beihV) / 100
                    End If
                    If UBound(varr) > 51 Then beihP = varr(52)
                    If beihP.Trim.Length > 0 Then
                        beihP = CDbl(beihP) / 100
                    End If
                    hasBeihilfeWerte = True
                Else
                    hasBeihilfeWerte = False
                End If
                '******************************************************************************************************

                Select Case Trim(bv)
                    Case "0", ""
                        beih = 0
                    Case "1"
                        Select Case anspruchsart
                            ' Outside Aachen, 1 is allowed for more claim types and 2 for 1, 3, 6
                            ' and 8 to 11; other types again yield 0 silently.
                            Case 1, 3, 4, 5, 6, 7, 8, 9, 10
                                beih = CInt(bv)
                            Case Else
                                beih = 0

                        End Select
                    Case "2"
                        Select Case anspruchsart
                            Case 1, 3, 6, 8, 9, 10, 11
                                beih = CInt(bv)
                            Case Else
                                beih = 0
                        End Select

                    Case Else
                        GoTo fehler16
                End Select

        End Select
        ' Returning here keeps a successful run from falling into the error handler below.
        Return True
fehler16:
        ' Serves both unknown codes in column 32 and conversion errors, and the message quotes the
        ' column 32 value in either case.
        schreibe_fehler(zeile, "Ungültiger Wert in Beihilfe: " & bv)
        Return False
    End Function

    ''' <summary>
    ''' Builds text such as "17 von 250" for akt 17 and max 250.
    ''' </summary>
    Private Function get_fortschritt(max As Integer, akt As Integer) As String
        Dim s1, s2, s3 As String
        s1 = Trim(Format(max, "########"))
        s2 = Trim(Format(akt, "########"))
        s3 = s2 & " von " & s1
        Return s3
    End Function


    ''' <summary>
    ''' Returns the database id for client number mnr, querying the Mandant table once per number
    ''' and serving repeat calls from the mids collection.
    ''' </summary>
    Friend Function sucheMandantId(mnr As String) As Long
        Dim sql As String, ds As clsMultiDS
        ' The cache is created on first use and lives as long as the module's fields.
        If mids Is Nothing Then mids = New Collection

        'TASK 6.5.0.0
        If Not mids.Contains(mnr) Then
            'mid noch nicht vorhanden
            If sqlServer.SQLBestand > -1 Then
                ' When SQLBestand is -1 or more, only clients of that stock match; single quotes
                ' in mnr are doubled so the value stays inside the SQL literal.
                sql = "Select id,Mitglied from Mandant where Mitglied='" & Replace("" & mnr, "'", "''") & "' AND SQLBESTAND=" & sqlServer.SQLBestand
            Else
                sql = "Select id,Mitglied from Mandant where Mitglied='" & Replace("" & mnr, "'", "''") & "'"

            End If
            ds = New clsMultiDS(sql, bssMandantIL, hpr5Conn, False, Nothing, True)
            If ds.DataTable(bssMandantIL).Rows.Count = 0 Then
                ' nicht zurückbekommen oder gehört dem anderen bestand an
                mids.Add("-1", mnr)
            Else
                'mid zurück
                mids.Add(ds.DataTable(bssMandantIL).Rows(0)("id"), mnr)
            End If
        End If
        ' The cached value, id or "-1", is converted to Long for every caller.
        Return CLng(mids(mnr))
    End Function


    ''' <summary>
    ''' Shows a red warning for each option that deletes people or clients and black text when
    ''' nothing is deleted. Unmatched text leaves the label unchanged.
    ''' </summary>
    Private Sub cmbBSSDatenBankLoeschen_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbBSSDatenBankLoeschen.SelectedIndexChanged

        Select Case cmbBSSDatenBankLoeschen.Text
            Case dbBSSLoeAllePersonen
                lblBSSDescription.ForeColor = Color.Red
                lblBSSDescription.Text = "Es werden vor dem Importlauf alle Personen im Bestand gelöscht."
            Case dbBSSLoeAllePersonenImportierterMandanten
                lblBSSDescription.ForeColor = Color.Red
                lblBSSDescription.Text = "Es werden vor dem Importlauf nur die Personen gelöscht, die zu den in der Importdatei aufgeführten Mandanten gehören."
            Case dbBSSLoeAllePersonenMandanten
                lblBSSDescription.ForeColor = Color.Red
                lblBSSDescription.Text = "Es werden vor dem Importlauf alle Personen und alle Mandanten im Bestand gelöscht."
            Case dbBSSloeNichtImportiertePersonenVonMandanten
                lblBSSDescription.ForeColor = Color.Red
                lblBSSDescription.Text = "Es werden nach dem Importlauf nur vorhandene Personen gelöscht, die zu den in der Importdatei aufgeführten Mandanten gehören, aber nicht neu importiert wurden."
            Case dbBSSLoeNichts
                lblBSSDescription.ForeColor = Color.Black
                lblBSSDescription.Text = "Es wird nichts gelöscht."
            Case dbBSSLoeAllePersonenImportierterMandanten
                lblBSSDescription.ForeColor = Color.Red
                lblBSSDescription.Text = "Es werden nach dem Importlauf alle vorhandene Personen gelöscht die nicht neu importiert wurden."
        End Select
        ' The choice is saved under BSSDbLoe even when no case matched.
        setSysPar("BSSDbLoe", cmbBSSDatenBankLoeschen.Text)

    End Sub

    Private Sub cmbfmandant_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbFehlendeMandanten.SelectedIndexChanged

        ' Saves the selected client option under BSSMandant whenever the selection changes.
        setSysPar("BSSMandant", cmbFehlendeMandanten.Text)

    End Sub



    ''' <summary>
    ''' Returns the last day of the month of indatum; any day in April gives the 30th.
    ''' </summary>
    Friend Function ultimo(indatum As Date) As Date
        Dim dat As Date = Nothing
        Select Case Month(indatum)
            Case 1, 3, 5, 7, 8, 10, 12
                dat = DateSerial(Year(indatum), Month(indatum), 31)
            Case 4, 6, 9, 11
                dat = DateSerial(Year(indatum), Month(indatum), 30)
            Case 2
                ' Adding one day to the 28th stays in February only in a leap year, which selects
                ' the 29th; otherwise the 28th.
                If Month(DateAdd("d", 1, DateSerial(Year(indatum), Month(indatum), 28))) = 2 Then
                    dat = DateSerial(Year(indatum), Month(indatum), 29)
                Else
                    dat = DateSerial(Year(indatum), Month(indatum), 28)
                End If
        End Select

        Return dat
    End Function


    ''' <summary>
    ''' Returns True when a check fails and False when all pass. Each date that is set is compared
    ''' with gebdatum, and the checks stop at the first failure, so a row gets at most one message.
    ''' </summary>
    Public Function plausi_aktivendaten(zeile As String) As Boolean
        plausi_aktivendaten = True
        If IsDate(anrbeg) Then
            If CDate(anrbeg) < CDate(gebdatum) Then
                schreibe_fehler(zeile, "Anrechnungsbeginn liegt vor Geburtsdatum")
                Exit Function
            End If
        End If
        If IsDate(eindatum) Then
            If CDate(eindatum) < CDate(gebdatum) Then
                schreibe_fehler(zeile, "Firmeneintritt liegt vor Geburtsdatum")
                Exit Function
            End If
        End If
        If IsDate(ausdatum) Then
            If CDate(ausdatum) < CDate(gebdatum) Then
                schreibe_fehler(zeile, "Firmenaustritt liegt vor Geburtsdatum")
                Exit Function
            End If
        End If
        If IsDate(zusdatum) Then
            If CDate(zusdatum) < CDate(gebdatum) Then
                schreibe_fehler(zeile, "Zusagedatum liegt vor Geburtsdatum")
                Exit Function
            End If
        End If
        ' Reached only when no date lies before the birth date.
        plausi_aktivendaten = False
    End Function

End Module

''' <summary>
''' Imports per-person vector rows from a delimited file and writes them into the PersDyn and
''' PersVek tables. initVektoren must run first: it builds the column map colReihenfolge, sets the
''' captions and creates the cache used for the retirement-age lookup. For each row,
''' testGueltigVektoren checks and normalises the fields. getDataVektoren then stores them in
''' bssItem and in module-level fields, which putDataVektoren and berechneVektor read next, so these
''' calls must follow one another for the same row. putVektoren2Table separately rebuilds a person's
''' rows in a jubilee table from a parenthesised value string.
''' </summary>
Module bssVektoren
    ''' <summary>
    ''' Display captions, one per key in reihenfolgeLang and in the same order, separated by
    ''' semicolons.
    ''' </summary>
    Friend Const captionsVektoren As String = "Mandantennummer;Personennummer;Vektor;Art;Grundbetrag;Steigerung Wert;Wartezeit Anspruch;Wartezeit Dynamik;Begrenzung;Begrenzung Wert;Werte"
    Private Const reihenfolgeLang As String = "mnr;persnr;vektor;Art;Sockelbetrag;ArAnwDynBetrag;ArWartezeit;ArDynWartezeit;ArBegrArt;ArBegrWert;werte"
    ''' <summary>
    ''' Staging fields for the current row, filled by getDataVektoren and read by putDataVektoren
    ''' and berechneVektor; they keep the last row read until the next call overwrites them.
    ''' </summary>
    Private Vektor, Grundbetrag, Steigerung, WartezeitAnspruch, WartezeitDynamik, Begrenzung, BegrenzungWert, Werte, art As String
    ''' <summary>
    ''' Passed to RentenEintritt.getRenteAbmitAnhebung for every person, and replaced by a new
    ''' instance on each initVektoren call.
    ''' </summary>
    Private vektorCache As cache
    Friend Sub initVektoren()
        ' Turns the key list into the name-to-index map that every colReihenfolge("...") lookup in
        ' this module relies on.
        colReihenfolge = loadReihenfolge(Nothing, reihenfolgeLang)
        BSS.reihenfolge = reihenfolgeLang
        colReihenfolge = colReihenfolge
        captions = captionsVektoren
        vektorCache = New cache
    End Sub

    ''' <summary>
    ''' Returns the strings "True", "False" or "Überschrift" rather than a Boolean, so the caller
    ''' can tell a header row apart from an invalid row; it also rewrites the Vektor cell in varr to
    ''' its canonical spelling.
    ''' </summary>
    Friend Function testGueltigVektoren(ByRef varr() As String, ByVal zeile As Integer) As String
        ' mnr;persnr;vektor;Art;Sockelbetrag;ArAnwDynBetrag;ArWartezeit;ArDynWartezeit;ArBegrArt;ArBegrWert;werte

        If varr(colReihenfolge("mnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Mandantennummer fehlt")
            Return "False"
        End If
        If varr(colReihenfolge("persnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Personennummer fehlt")
            Return "False"
        End If
        ' Matching trims and lowercases the cell, so " STEIGERUNG (BETRAG) " hits the first case
        ' and is stored back as "Steigerung (Betrag)".
        Select Case varr(colReihenfolge("Vektor")).Trim.ToLower
            Case "Steigerung (Betrag)".ToLower
                varr(colReihenfolge("Vektor")) = "Steigerung (Betrag)"
                If Not plausiParameter(varr, zeile) Then Return "False"
            Case "Steigerung (Prozent)".ToLower
                varr(colReihenfolge("Vektor")) = "Steigerung (Prozent)"
                If Not plausiParameter(varr, zeile) Then Return "False"
            Case "m/n-tel ab Startdatum".ToLower
                varr(colReihenfolge("Vektor")) = "m/n-tel ab Startdatum"
                'nichts zu prüfen
            Case "m/n-tel ab Eintritt".ToLower
                varr(colReihenfolge("Vektor")) = "m/n-tel ab Eintritt"
                'nichts zu prüfen
            Case "m/n-tel ab Zusage".ToLower
                varr(colReihenfolge("Vektor")) = "m/n-tel ab Zusage"
                'nichts zu prüfen
            Case "Gehaltsabhängig (Steigerung %)".ToLower
                varr(colReihenfolge("Vektor")) = "Gehaltsabhängig (Steigerung %)"
                If Not plausiParameter(varr, zeile) Then Return "False"
            ' For this type only the increase amount is checked; Art, waiting times and limit
            ' fields are not validated.
            Case "m/n-tel bis 65 + Steigerung %".ToLower
                varr(colReihenfolge("Vektor")) = "m/n-tel bis 65 + Steigerung %"
                If Not IsNumeric(varr(colReihenfolge("ArAnwDynBetrag"))) Then
                    schreibe_fehler(zeile, "Steigerungsbetrag falsch")
                    Return "False"
                End If
            Case "Individuell".ToLower
                varr(colReihenfolge("Vektor")) = "Individuell"
                ' The plausiParameter result is ignored here, so errors are logged but an
                ' "Individuell" row still returns "True".
                plausiParameter(varr, zeile)
            ' A header row carries the caption "Vektor" in this column, which lowercases to
            ' "vektor" and is reported separately instead of as an error.
            Case "vektor"
                'eingelesen werden sollen die aktuellen Vektoren und keine Historie
                Return "Überschrift"
            Case Else
                schreibe_fehler(zeile, "unbekannter Vektor")
                Return "False"
            End Select

        Return "True"

    End Function
    ''' <summary>
    ''' Runs every check rather than stopping at the first failure, so one row can log several
    ''' messages; it returns False if any check failed.
    ''' </summary>
    Private Function plausiParameter(ByRef varr() As String, ByVal zeile As Integer) As Boolean
        'alle Felder potentiell ausgefüllt
        'Einschränkungen
        Dim wert As Boolean = True
        ' Not trimmed and case-sensitive, so "ar" or "Ar " is rejected; the accepted code also
        ' becomes the column prefix in putDataVektoren.
        Select Case varr(colReihenfolge("Art"))
            Case "Ar"
            Case "Ir"
            Case "Arh"
            Case "Irh"
            Case "Hr"
            Case "Stg"
            Case "IrStg"
            Case Else
                wert = False
                schreibe_fehler(zeile, "Vektor-Typ ist nicht korrekt!")
        End Select
        If Not IsNumeric(varr(colReihenfolge("Sockelbetrag"))) Then
            schreibe_fehler(zeile, "Sockelbetrag falsch")
            wert = False
        End If
        If Not IsNumeric(varr(colReihenfolge("ArAnwDynBetrag"))) Then
            wert = False
            schreibe_fehler(zeile, "Steigerungsbetrag falsch")
        End If
        If Not IsNumeric(varr(colReihenfolge("ArWartezeit"))) Then
            wert = False
            schreibe_fehler(zeile, "Wartezeit Anspruch falsch")
        End If
        If Not IsNumeric(varr(colReihenfolge("ArDynWartezeit"))) Then
            wert = False
            schreibe_fehler(zeile, "Wartezeit Dynamik falsch")
        End If
        ' This already requires a numeric limit value for every limit type, so a non-numeric value
        ' under the two types below logs both this message and the later one.
        If Not IsNumeric(varr(colReihenfolge("ArBegrWert"))) Then
            wert = False
            schreibe_fehler(zeile, "Begrenzung Wert falsch")
        End If
        ' An empty limit type is accepted just like "Keine Begrenzung".
        Select Case varr(colReihenfolge("ArBegrArt")).Trim.ToLower
            Case "Keine Begrenzung".ToLower
            Case "(maximale) Anzahl Steigerungen".ToLower, "Begrenzung auf Höchstbetrag".ToLower
                If Not IsNumeric(varr(colReihenfolge("ArBegrwert"))) Then
                    wert = False
                    schreibe_fehler(zeile, "Begrenzung nummerischer Wert erwartet")
                End If
            Case ""
            Case Else
                wert = False
                schreibe_fehler(zeile, "unbekannte Begrenzung")
        End Select

        ' An empty value is allowed; otherwise the value must be wrapped in brackets, e.g.
        ' "(2017|1500,00)(2018|1500,00)" passes and "2017|1500" fails. The content between the
        ' brackets is not checked here.
        If (varr(colReihenfolge("werte")) <> "") And ((Not varr(colReihenfolge("werte")).StartsWith("(")) Or (Not varr(colReihenfolge("werte")).EndsWith(")"))) Then
            wert = False
            schreibe_fehler(zeile, "Werte sind fehlerhaft!")
        End If
        Return wert
    End Function
    ''' <summary>
    ''' Creates a fresh bssBestand per row. Any exception, e.g. an index outside a short row, is
    ''' logged and yields False.
    ''' </summary>
    Friend Function getDataVektoren(ByVal varr() As String, ByVal zeile As Integer) As Boolean
        Try
            bssItem = New bssBestand
            bssItem.persNr(varr(colReihenfolge("persnr")), "J")
            bssItem.mnr(varr(colReihenfolge("mnr")), "J")
            'alle müssen gelesen werden
            art = varr(colReihenfolge("Art"))
            Vektor = varr(colReihenfolge("vektor"))
            Grundbetrag = varr(colReihenfolge("Sockelbetrag"))
            Steigerung = varr(colReihenfolge("ArAnwDynBetrag"))
            WartezeitAnspruch = varr(colReihenfolge("ArWartezeit"))
            WartezeitDynamik = varr(colReihenfolge("ArDynWartezeit"))
            Begrenzung = varr(colReihenfolge("ArBegrArt"))
            BegrenzungWert = varr(colReihenfolge("ArBegrWert"))
            Werte = varr(colReihenfolge("werte"))
            Return True
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return False
        End Try

    End Function

    'person wurde dazugeschrieben, PersVek wurde angelegt
    'es fehlen die Spalten Grundbetrag ArAnwDynBetrag ArWartezeit ArDynWartezeit ArBegrArt(->ArBegrwert)
    'Werte sind:(2017|1500,00)(2018|1500,00)

    'Berechnung über eigene Funktion, die Werte in der Tabelle PersVek aktualisieren
    'Wenn keine Werte angegeben sind, nur die alle anderen Felder updaten (evtl. berechnen)
    Friend Function putDataVektoren(ByRef mds As clsMultiDS, ByVal zeile As Integer) As String
        ' Returns "U" when the person was updated and "F" on any failure, with the error logged
        ' via schreibe_fehler.
        Dim dtPers As DataTable = mds.DataTable("Person")
        Dim dtPersDyn As DataTable = mds.DataTable("PersDyn")
        Dim dtVek As DataTable = mds.DataTable("PersVek")
        Dim dvPers As DataView = dtPers.DefaultView
        Dim dvPersDyn As DataView = dtPersDyn.DefaultView
        Dim dvMand As DataView = mds.DataTable("Mandant").DefaultView
        Dim persID, mandantId As Long
        Dim rowPers, rowPersDyn As DataRow
        Dim retval As String
        retval = ""

        Try
            mandantId = sucheMandantId(bssItem.mnr())
            ' The person is looked up by tenant id and personnel number; no match ends the row
            ' with "F".
            dvPers.RowFilter = "MID = '" & mandantId & "' AND PersNr = '" & bssItem.persNr & "'"
            If dvPers.Count = 0 Then
                schreibe_fehler(zeile, "Person nich vorhanden: " & bssItem.persNr)
                Return "F"
            End If
            rowPers = dvPers.Item(0).Row
            persID = CLng(rowPers.Item("id"))
            retval = "U"
            ' Takes the first PersDyn row of the person; if none exists, Item(0) throws and the
            ' catch below returns "F".
            dvPersDyn.RowFilter = "Persid=" & rowPers.Item("id")
            rowPersDyn = dvPersDyn.Item(0).Row
            'PersDYN-Verbindung zur PersVek auffrischen
            rowPersDyn.Item(art & "AnwDynArt") = Vektor
            ' A blank or non-numeric base amount leaves the stored SockelbetragPROZ untouched,
            ' which berechneVektor then reads.
            If IsNumeric(Grundbetrag) Then
                rowPersDyn.Item("SockelbetragPROZ") = screenToDb(Grundbetrag)
            End If
            rowPersDyn.Item(art & "AnwDynBetrag") = screenToDb(Steigerung)
            rowPersDyn.Item(art & "Wartezeit") = screenToDb(WartezeitAnspruch)
            rowPersDyn.Item(art & "DynWartezeit") = screenToDb(WartezeitDynamik)
            rowPersDyn.Item(art & "BegrArt") = screenToDb(Begrenzung)
            rowPersDyn.Item(art & "BegrWert") = screenToDb(BegrenzungWert)
            ' Without given values the vector is only calculated. Otherwise
            ' "(2017|1500,00)(2018|1500,00)" splits on ")" into "(2017|1500,00", "(2018|1500,00"
            ' and "", and the "(" is then removed from each piece.
            If Werte = "" Then
                ' The Boolean result of berechneVektor is not checked, so its logged errors do not
                ' turn the return value into "F"; exceptions it throws do reach the catch below.
                berechneVektor(rowPers, rowPersDyn, zeile)
            Else
                Dim arr As String() = Werte.Split(CChar(")"))
                For i = 0 To arr.Length - 1
                    arr(i) = arr(i).Replace("(", "")
                Next

                berechneVektor(rowPers, rowPersDyn, zeile, arr)
            End If
            ' Marks the person as freshly imported and clears any earlier error text.
            rowPers.Item("Fehlertext") = DBNull.Value
            rowPers.Item("AendDatum") = Now()
            rowPers.Item("Status") = "Import"
            rowPers.Item("Datum") = Now()
            ' Errors collected in bssItem turn the result into "F" even though the rows above were
            ' already changed.
            If bssItem.fehlertext <> "" Then
                schreibe_fehler(zeile, bssItem.fehlertext)
                Return "F"
            End If
            Return retval
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try

    End Function

    'arr enthält immer 3 Stellen leere ist nicht erlaubt
    'jede Zeile muss bereinigt werden
    Private Function berechneVektor(ByVal dr As DataRow, ByVal drPersDYN As DataRow, ByVal zeile As Integer, Optional ByVal werteArr() As String = Nothing) As Boolean

        ' Loads the person's PersVek rows through its own clsMultiDS, independent of the caller's
        ' mds, and writes them back with clsPV.Update at the end. Each missing or unreadable date
        ' logs the person number and returns False before any calculation.
        Dim persId As Long = dr.Item("id")
        Dim clsPV As New clsMultiDS("select * from persVek where persid=" & persId, "persvek", hpr5Conn, False, Nothing, True)
        'manuell pvs am Ende aktualisieren
        Dim pvs As DataTable = clsPV.DataTable("persvek")

        'die clsMultidsS enthält zwar einen Vektor, die aber beim Berechnen überflüssig ist, die Daten aber für die 
        'DYN-Tabelle gebraucht werden
        Dim eintritt As Date
        Try
            eintritt = CDate(dr.Item("DatumErstZugang"))
        Catch ex As Exception
            schreibe_fehler(zeile, "Person Nr. " & dr.Item("persnr") & " Eintritt: " & ex.Message)
            Return False
        End Try
        Dim zusage As Date
        Try
            ' A missing commitment date falls back to the entry date.
            If dr.Item("DatumZusage") Is DBNull.Value Then
                zusage = eintritt
            Else
                zusage = CDate(dr.Item("DatumZusage"))
            End If
        Catch ex As Exception
            schreibe_fehler(zeile, "Person Nr. " & dr.Item("persnr") & " Zusage: " & ex.Message)
            Return False
        End Try

        Try
            If dr.Item("GebDat") Is DBNull.Value Then
                schreibe_fehler(zeile, "Person Nr. " & dr.Item("persnr") & " Geburtsdatum fehlt")
                Return False
            End If
            buf_gebdat = CDate(dr.Item("GebDat"))
        Catch ex As Exception
            schreibe_fehler(zeile, "Person Nr. " & dr.Item("persnr") & " Geburtsdatum: " & ex.Message)
            Return False
        End Try

        Try
            ' Each argument gets & "", so DBNull fields reach the lookup as empty strings.
            buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung(dr.Item("RenteAb") & "", dr.Item("MID") & "", dr.Item("gebdat"), dr.Item("Personengruppe") & "", dr.Item("zulage") & "", dr.Item("DatumErstZugang") & "", dr.Item("laufbahn") & "", Nothing, False, vektorCache, False)
        Catch ex As Exception
            schreibe_fehler(zeile, "Person Nr. " & dr.Item("persnr") & ": " & ex.Message)
            Return False
        End Try
        ' A retirement age above 115 stops the calculation.
        If buf_Altersrente_ab > 115 Then
            schreibe_fehler(zeile, "Rente ab zu hoch: " & buf_Altersrente_ab)
            Return False
        End If

        'Übergabe der Rechengrundlage
        Dim versorgungsart, lauf, sockelbetrag As String
        Try
            versorgungsart = dr.Item("Versorgungsart")
            lauf = dr.Item("Personengruppe")
            ' Prefixing "0" keeps the string numeric when the field is empty: DBNull gives "0" and
            ' "25" gives "025".
            sockelbetrag = "0" & drPersDYN.Item("SockelbetragPROZ")
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return False
        End Try
        'Aufruf der Berechnung. Jetzt auch aus dem Import heraus
        If frmVektor.BerechneVektor(pvs, persId, drPersDYN, art, zusage, sockelbetrag,
        eintritt,
        buf_Altersrente_ab,
        buf_gebdat,
        versorgungsart,
        lauf,
        Nothing) Then dr.Item("status") = "Geändert"
        'die übergebenen Werte einsetzen
        If (Not werteArr Is Nothing) Then
            ' The given values are applied after the calculation, so they win over computed
            ' values. A year is written only where a PersVek row with that Jahr and VektorArt =
            ' art already exists; unmatched years are dropped.
            For Each s As String In werteArr
                If s.Trim = "" Then Continue For
                ' "2017|1500,00" gives jahr 2017 and a betrag converted from "1500,00" under the
                ' current culture. A piece without "|" throws out of this function to the caller's
                ' catch.
                Dim jahr As Integer = s.Trim.Split(CChar("|"))(0)
                Dim betrag As Double = s.Trim.Split(CChar("|"))(1)
                For Each dw As DataRow In pvs.Rows
                    If (dw.Item("Jahr") = jahr) And (dw.Item("VektorArt") = art) Then
                        dw.Item("Wert") = betrag
                    End If
                Next
            Next
        End If
        ' Saves the changed PersVek rows, including calculated rows whose values were not
        ' overridden.
        clsPV.Update("Persvek")
    End Function

    ''' <summary>
    ''' Deletes every row of the person in dtJub, then adds one row per "(jahr|betrag[|zins])"
    ''' entry. It returns "" on success or the exception message. The row filter stays set on the
    ''' table's default view afterwards.
    ''' </summary>
    Friend Function putVektoren2Table(ByVal dtJub As DataTable, ByVal jubiDaten As String, ByVal persId As Long) As String
        Dim bval As Boolean
        Dim rowPV As DataRow
        Dim arr(), teile() As String
        Dim i As Integer
        Dim dataVw As DataView = dtJub.DefaultView
        ' "(10|50000)(25|100000|3)" becomes "10|50000)25|100000|3)" and then splits into
        ' "10|50000", "25|100000|3" and "".
        jubiDaten = jubiDaten.Replace("(", "")
        arr = jubiDaten.Split(CChar(")"))
        Dim retval As String
        Try
            dataVw.RowFilter = "persid=" & persId
            ' Each delete shrinks the filtered view, so index 0 is removed until none is left.
            Do While dataVw.Count > 0
                dataVw.Delete(0)
            Loop
            For i = 0 To arr.Length - 1
                If arr(i) = "" Then Continue For
                If arr(i).Length <= 1 Then Continue For
                bval = True
                teile = arr(i).Split(CChar("|"))
                ' Both the year and the amount must be numeric and above zero, otherwise the entry
                ' is skipped. An entry without "|" throws, and the rows added so far remain in the
                ' table.
                If (IsNumeric(teile(0)) And IsNumeric(teile(1))) AndAlso (CDbl(teile(0)) > 0 And CDbl(teile(1)) > 0) Then
                    If IsDate(bssItem.austrittsDat) Then
                        ' An anniversary falling after a known exit date (entry date plus jahr
                        ' years) is skipped, and a note is left in bssItem.hinweis.
                        If DateAdd(DateInterval.Year, CInt(teile(0)), CDate(bssItem.eintrittDat())) > bssItem.austrittsDat Then
                            bval = False
                            bssItem.hinweis = "Austrittsdatum bekannt: " & bssItem.austrittsDat.ToString
                        End If
                    End If
                    If bval Then
                        rowPV = dtJub.NewRow
                        rowPV.Item("PersId") = persId
                        rowPV.Item("Jahr") = teile(0)
                        ' The amount is stored divided by 100, so 50000 becomes 500.
                        rowPV.Item("Betrag") = CDbl(teile(1)) / 100.0
                        rowPV.Item("zins") = DBNull.Value
                        ' The interest column stays DBNull unless a numeric third part is given,
                        ' e.g. "25|100000|3" stores 3.
                        If teile.Length > 2 AndAlso IsNumeric(teile(2)) Then
                            rowPV.Item("zins") = teile(2)
                        End If
                        dtJub.Rows.Add(rowPV)
                    End If
                End If
            Next
            retval = ""
        Catch ex As Exception
            retval = ex.Message
        End Try
        Return retval
    End Function
    ''' <summary>
    ''' Builds the explanatory text for the retirement-age option in cmbSonst_arab; "v" and "g" also
    ''' match because of ToUpper, and any other entry is quoted in the message.
    ''' </summary>
    Friend Function getINFOarab() As String
        Select Case cmbSonst_arab.Text.ToUpper
            Case "V"
                Return "Das Feld Altersrente wird geleert. Es gelten immer die Angaben der Rechengrundlage"
            Case "G"
                Return "Beim Renteneintrittsalter gilt die Angabe in der Rechengrundlage, wenn bei der Person nichts angegeben wurde"
            Case Else
                Return "Das Renteneintrittsalter wird mit " & cmbSonst_arab.Text & " belegt, wenn bei der Person nichts angegeben wurde"
        End Select
    End Function
    Friend Function getMnrVektoren(ByVal varr() As String, ByVal zeile As Integer) As String
        ' Returns the raw tenant number without trimming.
        Return varr(colReihenfolge("mnr"))
    End Function
    ''' <summary>
    ''' Fills a new tenant row from the import row, using "UNBEKANNT" when the name is blank. The
    ''' result is always False.
    ''' </summary>
    Friend Function noMandantVektoren(ByVal dr As DataRow, ByVal varr() As String) As Boolean

        With dr
            ' Appending "" turns a Nothing cell into an empty string before Trim.
            If (CStr(varr(colReihenfolge("mname")) & "")).Trim = "" Then
                .Item("MandantName") = "UNBEKANNT"
            Else
                .Item("MandantName") = CStr(varr(colReihenfolge("mname")) & "").Trim
            End If
            .Item("Mitglied") = CStr(varr(colReihenfolge("mnr")) & "").Trim

            .Item("MandantPLZ") = screenToDb(CStr(varr(colReihenfolge("mplz")) & "").Trim)
            .Item("MandantStrasse") = screenToDb(CStr(varr(colReihenfolge("mstrasse")) & "").Trim)
            .Item("MandantOrt") = screenToDb(CStr(varr(colReihenfolge("mOrt")) & "").Trim)
            .Item("BilMon") = screenToDb(CStr(varr(colReihenfolge("bilanzmonat")) & "").Trim)
            .Item("Orgeinheit") = screenToDb(CStr(varr(colReihenfolge("orgeinheit")) & "").Trim)
        End With
        Return False
    End Function

End Module

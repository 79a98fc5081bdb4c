''' <summary>
''' The three leave-day counters are module state. get_TalvoNia_utage writes them and get_TalvoNia_kuerzfak
''' reads them, so get_TalvoNia_utage must run for the same row first.
''' </summary>
Module bssTALVONIA
    ' Modul zur Berechnung der Gesamtkilometer 
    Friend dTabelleName() As String
    ''' <summary>
    ''' Expected column captions per table, indexed (table, position). Nothing here tells
    ''' fill_dbdefinitions that the definitions are not filled yet.
    ''' </summary>
    Friend dFeldName(,) As String = Nothing
    ''' <summary>
    ''' Found flags parallel to dFeldName. talvoniaXLSFelderVorhanden sets them and reports each
    ''' entry that is still False.
    ''' </summary>
    Private dffound(,) As Boolean
    ''' <summary>
    ''' Number of used names per table in dFeldName; the field check loops over only that many.
    ''' </summary>
    Private dFeldAnzahl() As Integer
    ''' <summary>
    ''' Number of expected workbooks (7), set by fill_dbdefinitions; the loops over tables run from
    ''' 0 to dtanz - 1.
    ''' </summary>
    Friend dtanz As Integer
    ''' <summary>
    ''' Each counter holds whole days from DateDiff. get_TalvoNia_utage resets all three to zero for
    ''' each row before adding.
    ''' </summary>
    Private utagev As Integer           ' Beurlaubungstage im VJ
    Private utageg As Integer           ' Beurlaubungstage im GJ
    Private utagez As Integer           ' Beurlaubungstage nach Stichtag
    Friend Function evtl_get_pfad(ByVal pfadname As String) As String
        ' wenn pfadname mit "/" endet, dann so belassen, sonst auf Verzeichnis kürzen
        If pfadname.EndsWith("/") Then
            evtl_get_pfad = pfadname
        Else
            evtl_get_pfad = get_pfad(pfadname)
        End If
    End Function

#Region "Übergabe xls-Datei"
    Private Function talvoniaXLSDateiOK(ByVal pfad As String, ByVal datei As String) As Boolean
        ' ermittelt Verfügbarkeit von pfad+datei
        ' Aktion: prüfen der Existenz
        If Dir(pfad & datei, FileAttribute.Normal) = "" Then
            PrAllg.show_msg("Datei '" & pfad & datei & "' fehlt", Nothing, True, MsgBoxStyle.Exclamation)
            talvoniaXLSDateiOK = False
        Else
            talvoniaXLSDateiOK = talvoniaXLSTabelleOK(pfad, datei)
        End If
    End Function
    Private Function talvoniaXLSTabelleOK(ByVal pfad As String, ByVal datei As String) As Boolean
        ' ermittelt Brauchbarkeit von pfad+datei
        ' Aktion: prüfen der Existenz der benötigten Spalten
        Dim dst As String = pfad & datei
        Dim myds As DataSet

        Try
            ' Tabelle1 einlesen
            myds = BSS.getDataSetFromExcel(dst, "Tabelle1$", Nothing, "Yes")
            If myds Is Nothing Then talvoniaXLSTabelleOK = False : Exit Function
            talvoniaXLSTabelleOK = talvoniaXLSFelderVorhanden(datei, myds)
        Catch ex As Exception
            ' Any exception while reading or checking gives False with no message, unlike the
            ' missing-file case.
            talvoniaXLSTabelleOK = False
        End Try
    End Function
#End Region

#Region "Übergabe xls, Felder prüfen"
    Private Function talvoniaXLSFelderVorhanden(ByVal datei As String, ByVal ds As DataSet) As Boolean
        ' Prüfung ob alle Felder aus Excel vorhanden sind
        Dim msg As String = ""
        Dim tbefehlt As Boolean = True
        Dim dateifound As Integer
        Dim tabelle As Integer
        ' Matches the file name ignoring case. If no name matches, tabelle keeps its default 0 and
        ' the Basisdaten list is checked.
        For dateifound = 0 To dtanz - 1
            If dTabelleName(dateifound).ToUpper = datei.ToUpper Then tabelle = dateifound : Exit For
        Next
        ' Each sheet column is compared with the expected names. The inner loop stops at the first
        ' name a column satisfies, so one column sets at most one flag.
        For a As Integer = 1 To ds.Tables(0).Columns.Count
            For i As Integer = 1 To dFeldAnzahl(tabelle)

                Select Case dFeldName(tabelle, i - 1)
                    Case "Knz# VersBez#"
                        ' Ausnahmefall Knz# VersBez#, nur der Anfang "Knz" ist zu prüfen
                        If Not ds.Tables(0).Columns(a - 1).Caption.StartsWith("Knz") Then Continue For
                        dffound(tabelle, i - 1) = True : Exit For
                    Case Else
                        ' alle anderen Felder auf volle Länge prüfen
                        If ds.Tables(0).Columns(a - 1).Caption = dFeldName(tabelle, i - 1) Then
                            dffound(tabelle, i - 1) = True : Exit For
                        End If
                End Select

            Next i
        Next a

        ' Flags are not reset between columns, so a field counts as found if any column matched
        ' it.
        For i As Integer = 1 To dFeldAnzahl(tabelle)
            ' Test, ob Felder nicht gefunden wurden
            If Not dffound(tabelle, i - 1) Then
                msg &= vbCrLf & " Feld '" & dFeldName(tabelle, i - 1) & "' nicht vorhanden."
                tbefehlt = False
            End If
        Next i
        ' Meldung nur für fehlende Felder
        If Not tbefehlt Then PrAllg.show_msg("Tabelle: " & datei & msg, Nothing, True, MsgBoxStyle.Exclamation)

        talvoniaXLSFelderVorhanden = tbefehlt
    End Function

    Private Function get_pfad(ByVal name As String) As String
        ' Verzeichnis ohne Dateiname
        Dim i As Integer = InStrRev(name, "\")
        If i > 0 Then
            get_pfad = Left(name, i)
        Else
            get_pfad = ""
        End If
    End Function
#End Region

#Region "Übergabe xls, Zusatzdaten-Struktur"

    ''' <summary>
    ''' Each workbook named in dTabelleName must exist in the folder of dateiname and pass the
    ''' column check. The first failure returns "". Otherwise the folder is returned.
    ''' </summary>
    Friend Function talvoniaXLSDateienOK(ByVal dateiname As String) As String
        ' Übergabe Pfad, dann
        ' Return = "" bei Fehler
        ' Return = Pfad, wenn i.O.
        fill_dbdefinitions()
        Dim i As Integer
        Dim pfad As String = get_pfad(dateiname)
        For i = 0 To dtanz - 1
            If Not talvoniaXLSDateiOK(pfad, dTabelleName(i)) Then talvoniaXLSDateienOK = "" : Exit Function
        Next
        talvoniaXLSDateienOK = pfad
    End Function

    Private Sub fill_dbdefinitions()
        ' Definition was in Zusatzdaten-Excel erwartet wird
        Dim i As Integer
        Dim j As Integer
        ' The definitions are filled only once. Later calls keep the arrays from the first call
        ' and only clear the found flags.
        If Not dFeldName Is Nothing Then Array.Clear(dffound, 0, dffound.Length) : Exit Sub
        dtanz = 7
        ' VB bounds are inclusive, so these arrays have room for indices 0 to 7 and 0 to 100. Only
        ' tables 0 to 6 and positions below dFeldAnzahl are used.
        ReDim dFeldName(dtanz, 100)
        ReDim dffound(dtanz, 100)
        ReDim dFeldAnzahl(dtanz)
        ReDim dTabelleName(dtanz)
        dTabelleName(0) = "Basisdaten.xls"
        dFeldAnzahl(0) = 19
        dFeldName(0, 0) = "BuKr"
        dFeldName(0, 1) = "Buchungskreis"
        dFeldName(0, 2) = "PersNr"
        dFeldName(0, 3) = "Anrede"
        dFeldName(0, 4) = "Vorname"
        dFeldName(0, 5) = "Nachname"
        dFeldName(0, 6) = "Straße und Hausnummer"
        dFeldName(0, 7) = "Postleitzahl"
        dFeldName(0, 8) = "Ort"
        ' get_TalvoNia_kuerzfak and get_TalvoNia_utage read entries 14, 15, 16 and 18 of this table by
        ' position, so reordering these names changes which column they read.
        dFeldName(0, 9) = "S"
        dFeldName(0, 10) = "Status Beschäftigung"
        dFeldName(0, 11) = "TrfGr"
        dFeldName(0, 12) = "Knz# VersBez#"                      ' Hinweis Ausnahmefall
        dFeldName(0, 13) = "Kennzeichen Versorgungsbezug"
        dFeldName(0, 14) = "GebDatum"
        dFeldName(0, 15) = "Datum"
        dFeldName(0, 16) = "ArbAnteil"
        dFeldName(0, 17) = "WoStd"
        dFeldName(0, 18) = "Teilzeitfaktor"

        dTabelleName(1) = "Familienzuschlag.xls"
        dFeldAnzahl(1) = 4
        dFeldName(1, 0) = "BuKr"
        dFeldName(1, 1) = "Buchungskreis"
        dFeldName(1, 2) = "PersNr"
        dFeldName(1, 3) = "Ehegattenbestandteil"

        dTabelleName(2) = "Gesamtbrutto.xls"
        dFeldAnzahl(2) = 5
        dFeldName(2, 0) = "BuKr"
        dFeldName(2, 1) = "Name der Firma"
        dFeldName(2, 2) = "PersNr"
        dFeldName(2, 3) = "LArt"
        dFeldName(2, 4) = "Betrag"

        dTabelleName(3) = "Zulagen.xls"
        dFeldAnzahl(3) = 5
        dFeldName(3, 0) = "BuKr"
        dFeldName(3, 1) = "Buchungskreis"
        dFeldName(3, 2) = "PersNr"
        dFeldName(3, 3) = "Lohnart"
        dFeldName(3, 4) = "Lohnarttext"

        dTabelleName(4) = "Amtszulagen.xls"
        dFeldAnzahl(4) = 5
        dFeldName(4, 0) = "BuKr"
        dFeldName(4, 1) = "Buchungskreis"
        dFeldName(4, 2) = "PersNr"
        dFeldName(4, 3) = "Lohnart"
        dFeldName(4, 4) = "Lohnarttext"

        dTabelleName(5) = "Ausgetreten.xls"
        dFeldAnzahl(5) = 5
        dFeldName(5, 0) = "BuKr"
        dFeldName(5, 1) = "Buchungskreis"
        dFeldName(5, 2) = "PersNr"
        dFeldName(5, 3) = "Status Beschäftigung"
        dFeldName(5, 4) = "Beginn"

        ' get_TalvoNia_utage reads the leave start and end through entries 6 and 7 of this table.
        dTabelleName(6) = "Beurlaubte.xls"
        dFeldAnzahl(6) = 8
        dFeldName(6, 0) = "BuKr"
        dFeldName(6, 1) = "Name der Firma"
        dFeldName(6, 2) = "PersNr"
        dFeldName(6, 3) = "Personalnummer"
        dFeldName(6, 4) = "AbAnArt"
        dFeldName(6, 5) = "Ab- oder Anwesenheitsart"
        dFeldName(6, 6) = "Beginn"
        dFeldName(6, 7) = "Ende"

        ' Marks every flag as not found before the first field check.
        For i = 0 To dtanz - 1
            For j = 0 To 99
                dffound(i, j) = False
            Next
        Next


    End Sub
#End Region

#Region "Berechnung der Kürzungssfaktoren"
    Friend Function get_TalvoNia_kuerzfak(ByVal zeile As Integer, ByVal dtExcel() As DataTable, ByVal anrbeg As Date, ByVal feubea As Boolean, ByVal feu_zurech As Integer, ByVal feu_arab As Integer, ByVal gebdatum As Date, ByVal vjStichTag As Date, ByVal stichTag As Date) As Single
        ' Tage bis VJ-Stichtag, zwischen VJ-Stichtag und Stichtag sowie nach Stichtag bis Rentenstichtag,
        ' jeweils abzüglich der Beurlaubungstage aus get_TalvoNia_utage, gewichtet mit dem Arbeitsanteil

        ' Rückgabewerte:
        ' <> 0 TalvoNiaFaktor verwenden
        ' = 0 sonst weitermachen

        Dim utage As Integer

        Dim reguruga As Single
        Dim reguruz As Single
        Dim tage1 As Integer
        Dim tage2 As Integer
        Dim tage3 As Integer

        Dim faktor_arbeitstag1 As Single
        Dim faktor_arbeitstag3 As Single

        Dim tagea As Integer
        Dim tageh As Integer
        Dim tagehg2 As Integer

        tagea = 0
        tage1 = 0
        tagehg2 = 0
        tage2 = 0
        tageh = 0
        tage3 = 0

        Dim rentenstichtag As Date
        ' The retirement date is gebdatum plus feu_arab years when feubea is set, otherwise plus
        ' vgSonst_arab years. It ends the last span.
        If feubea Then
            rentenstichtag = DateAdd("yyyy", feu_arab, gebdatum)
        Else
            rentenstichtag = DateAdd("yyyy", vgSonst_arab, gebdatum)
        End If

        ' Splits anrbeg to rentenstichtag into three spans: tagea up to vjStichTag, tagehg2 from
        ' the day after vjStichTag to stichTag, and tageh from the day after stichTag. Each span
        ' is cut where rentenstichtag falls, and a start after stichTag puts all days into tageh.
        If rentenstichtag <= vjStichTag Then
            ' Rentenstichtag vor VJ-Stichtag
            tagea = DateDiff("d", anrbeg, rentenstichtag)
        Else
            If anrbeg > stichTag Then
                ' kein Altvertrag
                tageh = DateDiff("d", anrbeg, rentenstichtag)
            Else
                If anrbeg <= vjStichTag Then
                    tagea = DateDiff("d", anrbeg, vjStichTag)
                    If rentenstichtag > stichTag Then
                        tageh = DateDiff("d", DateAdd("d", 1, stichTag), rentenstichtag)
                        tagehg2 = DateDiff("d", DateAdd("d", 1, vjStichTag), stichTag)
                    Else
                        tagehg2 = DateDiff("d", DateAdd("d", 1, vjStichTag), rentenstichtag)
                    End If
                Else
                    If rentenstichtag > stichTag Then
                        tageh = DateDiff("d", DateAdd("d", 1, stichTag), rentenstichtag)
                        tagehg2 = DateDiff("d", anrbeg, stichTag)
                    Else
                        tagehg2 = DateDiff("d", anrbeg, rentenstichtag)
                    End If
                End If
            End If
        End If

        ' # 3 Datumsteile addieren:
        utage = tagea + tagehg2 + tageh

        ' Zero total days returns 0, which tells the caller to go on without this factor. It also
        ' keeps the division below from dividing by zero.
        If utage = 0 Then
            get_TalvoNia_kuerzfak = 0.0
        Else

            ' ArbAnteil is a percentage: 75 gives 0.75, kept to four places. A non-numeric cell
            ' throws, and this function has no handler for it.
            reguruga = runden(CSng(Decimal.Divide(CDec(dtExcel(0).Rows(zeile)(dFeldName(0, 16))), 100)), 4)
            ' Teilzeitfaktor picks the weight for each span. K weights all three by the work
            ' share, V only the first two, G only the middle one, and Z the middle and last. Any
            ' other value leaves every weight at 0, so the result is 0.
            Select Case dtExcel(0).Rows(zeile)(dFeldName(0, 18))
                Case "K"
                    reguruz = reguruga
                    faktor_arbeitstag1 = reguruga
                    faktor_arbeitstag3 = reguruga

                Case "V"
                    reguruz = reguruga
                    faktor_arbeitstag1 = reguruga
                    faktor_arbeitstag3 = 1

                Case "G"
                    reguruz = 1
                    faktor_arbeitstag1 = reguruga
                    faktor_arbeitstag3 = 1

                Case "Z"
                    reguruz = 1
                    faktor_arbeitstag1 = reguruga
                    faktor_arbeitstag3 = reguruga
            End Select

            ' Tage abzüglich Beurlaubung gewichten
            tage1 = (tagea - utagev) * reguruz
            tage2 = (tagehg2 - utageg) * faktor_arbeitstag1
            tage3 = (tageh - utagez) * faktor_arbeitstag3

            ' Example with K, ArbAnteil 50 and no leave: spans of 1000, 400 and 2000 days give 500
            ' + 200 + 1000 = 1700, and 1700 / 3400 = 0.5 goes to runden with two places.
            get_TalvoNia_kuerzfak = runden(CSng((tage1 + tage2 + tage3) / (tagea + tagehg2 + tageh)), 2)
        End If

    End Function
#End Region

    Friend Function get_TalvoNia_utage(ByVal zeile As Integer, ByVal dtExcel() As DataTable, ByVal feubea As Boolean, ByVal feu_zurech As Integer, ByVal feu_arab As Integer, ByVal vjStichTag As Date, ByVal stichTag As Date) As Boolean
        ' ermittelt die Beurlaubungstage vor VJ-Stichtag, im GJ und nach Stichtag
        On Error GoTo ErrorRoutine

        Dim bbegin As Date
        Dim bende As Date
        Dim bviv As Date              '       Untergrenze
        Dim biarb As Date             '       Rentenstichtag
        Dim dvDataView As DataView

        get_TalvoNia_utage = True

        ' Reset for each row so counts from an earlier row do not carry over. With no matching
        ' leave rows they stay zero and the function returns True.
        utagev = 0
        utageg = 0
        utagez = 0

        ' Ermittlung der Urlaubstage an Hand der Beurlaubungsdaten durchführen
        dvDataView = dtExcel(6).DefaultView
        ' Single quotes are doubled so values that contain a quote stay valid inside the RowFilter
        ' string literals.
        Dim sFilter As String = "BuKr = '" & dtExcel(0).Rows(zeile)("BuKr").ToString().Replace("'", "''") & "' and PersNr = '" & dtExcel(0).Rows(zeile)("PersNr").ToString().Replace("'", "''") & "'"

        ' The filter is set on the table's default view and stays there after the function
        ' returns.
        dvDataView.RowFilter = sFilter
        If dvDataView.Count > 0 Then
            If feubea Then
                ' Leave may start no earlier than the Datum column, moved back feu_zurech years
                ' when feubea is set. It must end before the retirement date, which is computed as
                ' in get_TalvoNia_kuerzfak.
                bviv = DateAdd("yyyy", feu_zurech * -1, CDate(dtExcel(0).Rows(zeile)(dFeldName(0, 15))))
                biarb = DateAdd("yyyy", feu_arab, CDate(dtExcel(0).Rows(zeile)(dFeldName(0, 14))))
            Else
                bviv = CDate(dtExcel(0).Rows(zeile)(dFeldName(0, 15)))
                biarb = DateAdd("yyyy", vgSonst_arab, CDate(dtExcel(0).Rows(zeile)(dFeldName(0, 14))))
            End If

            For a As Integer = 0 To dvDataView.Count - 1
                bbegin = dvDataView.Item(a)(dFeldName(6, 6))        ' Beginn Beurlaubung
                bende = dvDataView.Item(a)(dFeldName(6, 7))         ' Ende Beurlaubung

                ' Beurlaubung vor Untergrenze
                If bbegin < bviv Then GoTo ErrorRoutine
                ' Beurlaubung bis nach Rentenstichtag
                If bende >= biarb Then GoTo ErrorRoutine

                ' Each leave row is split on the same boundaries as the spans in
                ' get_TalvoNia_kuerzfak, so utagev, utageg and utagez reduce tagea, tagehg2 and
                ' tageh. Example: leave from 30 days before vjStichTag to 30 days after it adds 30
                ' to utagev and 29 to utageg.
                If bende <= vjStichTag Then
                    ' Beurlaubung im Vorjahr
                    utagev = utagev + DateDiff("d", bbegin, bende)
                Else
                    If bbegin > stichTag Then
                        ' Beurlaubung nach Stichtag
                        utagez = utagez + DateDiff("d", bbegin, bende)
                    Else
                        If bbegin <= vjStichTag Then
                            utagev = utagev + DateDiff("d", bbegin, vjStichTag)
                            If bende > stichTag Then
                                utagez = utagez + DateDiff("d", DateAdd("d", 1, stichTag), bende)
                                utageg = utageg + DateDiff("d", DateAdd("d", 1, vjStichTag), stichTag)
                            Else
                                utageg = utageg + DateDiff("d", DateAdd("d", 1, vjStichTag), bende)
                            End If
                        Else
                            If bende > stichTag Then
                                utagez = utagez + DateDiff("d", DateAdd("d", 1, stichTag), bende)
                                utageg = utageg + DateDiff("d", bbegin, stichTag)
                            Else
                                utageg = utageg + DateDiff("d", bbegin, bende)
                            End If
                        End If
                    End If
                End If
            Next a
        End If

        ' A leave whose end lies before its start gives negative day counts. A negative total
        ' returns False without writing an error.
        If (utagev + utageg + utagez) < 0 Then get_TalvoNia_utage = False : Exit Function
        Exit Function
    ErrorRoutine:
        ' Reached through On Error and through the two range checks in the loop.
        schreibe_fehler(zeile, "Ungültiger Beurlaubungszeitraum")
        get_TalvoNia_utage = False
    End Function

End Module

''' <summary>
''' Imports one CSV line per person with jubilee (service anniversary) pledges into the Person and
''' persjub tables. initJubi has to run first, because it sets the shared column map that every
''' other routine uses to find fields in the split line. For each line, testGueltigJubi checks it,
''' getDataJubi copies it into the shared bssItem, and putDataJubi writes bssItem into the tables.
''' putDataJubi hands the jubilee string to putJubi2Table, which rebuilds that person's pledge rows.
''' noMandantJubi fills a Mandant row from the same line.
''' </summary>
Module bssJubi

    ''' <summary>
    ''' Field names in line order, so a name's position is its column index in the split line. The
    ''' empty slots reserve unused columns, which puts Jubiläumsdaten, jubistart and hinweis at the
    ''' end of the line.
    ''' </summary>
    Private Const reihenfolgeLang As String = "mnr;orgeinheit;mname;mstrasse;mplz;mOrt;bilanzmonat;persnr;gebdat;geschlecht;pname;pvorname;pstrasse;pplz;port;anspruchsart;eintrittsdatum;austrittsdatum;zusagedatum;laufbahn;bsg;fam;zulage;rgf;anrJahreGRV;anrfaktorGRV;anrBeginn;teilzeitdaten;kz;anzZahlungen;arwert;renteAb;;;;;;;;;;;;;;Jubiläumsdaten;jubistart;hinweis"
    ''' <summary>
    ''' Column headers that line up position by position with reihenfolgeLang.
    ''' </summary>
    Friend Const captionsJubi As String = "Mandantennummer;Organisationseinheit;Name Mandant;Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;Geburtsdatum;Geschlecht;Name Person;Vorname Person;Zusatzinfo 1;Zusatzinfo 2a;Zusatzinfo 2b;;Eintrittsdatum; Datum Austritt;;;;;;;;;;;;;;Rente ab;;;;;;;;;;;;;;Jubiläumsdaten;Jubiläum Startdatum;Hinweis"

    Friend Sub initJubi()
        ' Builds the name-to-index map that later lookups such as colReihenfolge("persnr") depend
        ' on.
        colReihenfolge = loadReihenfolge(Nothing, reihenfolgeLang)
        reihenfolge = reihenfolgeLang
        colReihenfolge = colReihenfolge
        captions = captionsJubi
    End Sub

    ''' <summary>
    ''' Returns the strings "True" or "False", not a Boolean. Checks run in a fixed order, and only
    ''' the first failure is logged for the line.
    ''' </summary>
    Friend Function testGueltigJubi(ByRef varr() As String, ByVal zeile As Integer) As String
        If varr(colReihenfolge("mnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Mandantennummer fehlt")
            Return "False"
        End If
        If varr(colReihenfolge("persnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Personennummer fehlt")
            Return "False"
        ElseIf varr.Length - 1 < colReihenfolge("Jubiläumsdaten") Then
            schreibe_fehler(zeile, "Keine Jubiläumszusage vorhanden")
            Return "False"
        ElseIf (varr(colReihenfolge("Jubiläumsdaten")).IndexOf("|") = -1) And varr(colReihenfolge("Jubiläumsdaten")).IndexOf(";") = -1 Then
            schreibe_fehler(zeile, "Keine Jubiläumszusage vorhanden")
            Return "False"
        ElseIf Not IsDate(dataufbe(varr(colReihenfolge("gebdat")))) Then
            schreibe_fehler(zeile, "Geburtsdatum falsch")
            Return "False"
        ElseIf Not IsDate(dataufbe(varr(colReihenfolge("eintrittsdatum")))) Then
            schreibe_fehler(zeile, "Eintrittsdatum falsch")
            Return "False"
        End If
        Return "True"
    End Function

    ''' <summary>
    ''' Refills the shared bssItem from the line. Any exception outside the inner Try blocks is
    ''' logged for the line and returns False.
    ''' </summary>
    Friend Function getDataJubi(ByVal varr() As String, ByVal zeile As Integer) As Boolean
        Dim ex As Exception
        Try
            bssItem = New bssBestand
            bssItem.persNr(varr(colReihenfolge("persnr")), "J")
            bssItem.mnr(varr(colReihenfolge("mnr")), "J")
            bssItem.gebDat(varr(colReihenfolge("gebdat")), "")
            bssItem.geschlecht = varr(colReihenfolge("geschlecht"))
            bssItem.name = varr(colReihenfolge("pname"))
            bssItem.vorname = varr(colReihenfolge("pvorname"))
            bssItem.pstrasse = varr(colReihenfolge("pstrasse"))
            ' Lines may end before the hinweis column. The resulting index error is swallowed, so
            ' the note simply stays unset.
            Try
                bssItem.hinweis = varr(colReihenfolge("hinweis"))
            Catch ex
            End Try
            bssItem.pplz = varr(colReihenfolge("pplz"))
            bssItem.port = varr(colReihenfolge("port"))
            bssItem.eintrittDat(varr(colReihenfolge("eintrittsdatum")))
            bssItem.zusageDat = varr(colReihenfolge("zusagedatum"))
            bssItem.renteAb(varr(colReihenfolge("renteAb")), "J")
            ' Normalises ";" to "|" so putJubi2Table only has to split on "|".
            bssItem.jubiDaten = varr(colReihenfolge("Jubiläumsdaten")).Replace(";", "|")
            Try
                If IsDate(varr(colReihenfolge("austrittsdatum"))) Then
                    bssItem.austrittsDat = varr(colReihenfolge("austrittsdatum"))
                End If
            Catch ex
            End Try
            Try
                ' jubistart is optional. The length check skips it on lines that stop before that
                ' column.
                If varr.Length > colReihenfolge("jubistart") Then
                    If IsDate(varr(colReihenfolge("jubistart"))) Then
                        bssItem.jubiStartDat = varr(colReihenfolge("jubistart"))
                    End If
                End If
            Catch ex
            End Try
            Return True
        Catch ex
            schreibe_fehler(zeile, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns "N" for a newly created person, "U" for an updated one and "F" when an error was
    ''' logged.
    ''' </summary>
    Friend Function putDataJubi(ByRef mds As clsMultiDS, ByVal zeile As Integer) As String
        Dim ex As Exception
        Dim dtPers As DataTable = mds.DataTable("Person")
        Dim dtDynPers As DataTable = mds.DataTable("PersDyn")
        Dim dtMand As DataTable = mds.DataTable("Mandant")
        Dim dvPers As DataView = dtPers.DefaultView
        Dim dvDyn As DataView = dtDynPers.DefaultView
        Dim dvMand As DataView = dtMand.DefaultView
        Dim dr As DataRow
        Dim mid As Long
        Dim pid As Long
        Dim neupers As String = ""
        Dim dtPersJ As DataTable
        dtPersJ = mds.DataTable("persjub")

        Try
            mid = sucheMandantId(bssItem.mnr)
            'Vorhanden ?
            dvPers.RowFilter = "MID = '" & mid & "' AND PersNr = '" & bssItem.persNr & "'"
            If dvPers.Count = 0 Then
                dr = dtPers.NewRow
                ' The row is added to the table before its id comes from the "Person" sequence.
                dtPers.Rows.Add(dr)
                pid = mds.GetNextSequence("Person", True)
                dr.Item("id") = pid
                neupers = "N"
            Else
                dr = dvPers.Item(0).Row
                pid = dr.Item("id")
                neupers = "U"
            End If
            dr.Item("PersNr") = bssItem.persNr
            dr.Item("MID") = mid
            ' Versorgungsart is filled only when empty, so an existing value survives the import.
            If dr.Item("Versorgungsart") & "" = "" Then
                dr.Item("Versorgungsart") = "Dynamik"
            End If
            dr.Item("Personengruppe") = "Aktive(r)"
            dr.Item("Bemerkungen") = bssItem.hinweis
            If bssItem.nameFormatted().Trim <> "" Then
                dr.Item("Name") = PrAllg.screenToDb(bssItem.nameFormatted)
            End If
            If (bssItem.pplz & bssItem.port).Trim <> "" Then
                dr.Item("ZusatzInfo1") = PrAllg.screenToDb(bssItem.pplz & " " & bssItem.port)
            End If
            If bssItem.pstrasse.Trim <> "" Then
                dr.Item("ZusatzInfo2") = PrAllg.screenToDb(bssItem.pstrasse)
            End If
            If bssItem.gebDat <> "" Then
                dr.Item("gebdat") = bssItem.gebDat
            End If
            If bssItem.geschlecht <> "" Then dr.Item("Geschlecht") = bssItem.geschlecht
            dr.Item("DatumErstZugang") = bssItem.eintrittDat
            ' Every imported person is treated as active, so any earlier leaving date is cleared.
            dr.Item("DatumAbgang") = DBNull.Value

            If bssItem.zusageDat.Trim <> "" Then dr.Item("DatumZusage") = bssItem.zusageDat

            ' The combo's setting decides RenteAb. With "V" it is always cleared. With "G" it is
            ' cleared unless the file value is numeric. Any other setting stores the file value.
            ' getINFOarab gives the matching text.
            If cmbSonst_arab.Text.ToUpper = "V" Then
                dr.Item("RenteAb") = DBNull.Value
            ElseIf cmbSonst_arab.Text.ToUpper = "G" And Not IsNumeric(bssItem.renteAb) Then
                dr.Item("RenteAb") = DBNull.Value
            Else
                dr.Item("RenteAb") = PrAllg.screenToDb(bssItem.renteAb)
            End If

            dr.Item("Fehlertext") = DBNull.Value
            If glob_Jubilaeum Then
                If bssItem.jubiDaten.ToString <> "" Then
                    ' Errors from the pledge rows do not throw here. They are collected in
                    ' fehlertext, and the line then returns "F".
                    Dim jubiFehler As String = putJubi2Table(dtPersJ, bssItem.jubiDaten, pid)
                    If jubiFehler <> "" Then bssItem.fehlertext &= jubiFehler & vbCrLf
                End If
            End If
            dr.Item("AendDatum") = Now
            dr.Item("Status") = "Import"
            dr.Item("Datum") = Now
            ' putJubi2Table can overwrite bssItem.hinweis with a leaving-date note after
            ' Bemerkungen was set above. This block appends that note unless Bemerkungen already
            ' contains it.
            If bssItem.hinweis <> "" Then
                If (dr.Item("Bemerkungen") & "").ToString.IndexOf(bssItem.hinweis) = -1 Then
                    If dr.Item("Bemerkungen") & "" = "" Then
                        dr.Item("Bemerkungen") = bssItem.hinweis
                    Else
                        dr.Item("Bemerkungen") &= ControlChars.CrLf & bssItem.hinweis
                    End If
                End If
            End If
            ' An unset jubiStartDat has a year no later than 1900, so it is stored as DBNull.
            If bssItem.jubiStartDat.Year > 1900 Then
                dr.Item("JubiStart") = bssItem.jubiStartDat
            Else
                dr.Item("JubiStart") = DBNull.Value
            End If
            If bssItem.fehlertext <> "" Then
                schreibe_fehler(zeile, bssItem.fehlertext)
                Return "F"
            Else
                Return neupers
            End If
        Catch ex
            schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try
    End Function

    ''' <summary>
    ''' Expects entries of the form "(years|amount|interest|leave)". Removing "(" and splitting on
    ''' ")" separates them. Example: "(10|50000)(25|100000|3)" gives "10|50000", "25|100000|3" and a
    ''' trailing "", which is skipped. Returns "" on success or the exception message.
    ''' </summary>
    Friend Function putJubi2Table(ByVal dtJub As System.Data.DataTable, ByVal jubiDaten As String, ByVal persId As Long) As String
        Dim arr() As String
        Dim i As Integer
        Dim arrDaten As String()
        Dim persJub As System.Data.DataRow
        Dim ok As Boolean
        Dim ex As Exception
        Dim dvjub As DataView = dtJub.DefaultView
        Dim jd As String = jubiDaten.Replace("(", "")
        arr = jd.Split(")")
        Try
            ' Every existing pledge row for this person is deleted before the new ones are added,
            ' so importing the same line again replaces the rows rather than duplicating them. An
            ' exception later in the loop leaves the deletions in place.
            dvjub.RowFilter = "persid=" & persId
            While dvjub.Count > 0
                dvjub.Delete(0)
            End While
            For i = 0 To arr.Length - 1
                If arr(i) <> "" Then
                    If arr(i).Length > 1 Then
                        ok = True
                        arrDaten = arr(i).Split("|")
                        ' An entry needs numeric years and amount, both greater than zero.
                        ' Otherwise it is dropped without any message.
                        If arrDaten.Length > 1 AndAlso (IsNumeric(arrDaten(0)) And IsNumeric(arrDaten(1))) Then
                            If Single.Parse(arrDaten(0)) > 0 And Single.Parse(arrDaten(1)) > 0 Then
                                ' A pledge is skipped when its anniversary falls after a known
                                ' leaving date. Example: entry 2005, 25 years gives 2030, which is
                                ' later than a 2020 leaving date, so no row is written and the
                                ' note is set.
                                If IsDate(bssItem.austrittsDat) AndAlso DateAdd(DateInterval.Year, CInt(arrDaten(0)), CDate(bssItem.eintrittDat)) > CDate(bssItem.austrittsDat) Then
                                    ok = False
                                    bssItem.hinweis = "Austrittsdatum bekannt: " & bssItem.austrittsDat.ToString
                                End If
                                If ok Then
                                    persJub = dtJub.NewRow
                                    persJub("PersId") = persId
                                    persJub("Jahr") = arrDaten(0)
                                    ' The amount is divided by 100, so "150000" is stored as 1500.
                                    persJub("Betrag") = CDbl(arrDaten(1)) / 100
                                    persJub("zins") = DBNull.Value
                                    ' Interest and leave are optional. A missing or non-numeric
                                    ' value is stored as DBNull.
                                    If arrDaten.Length > 2 Then
                                        If IsNumeric(arrDaten(2)) Then
                                            persJub("zins") = arrDaten(2)
                                        End If
                                    End If
                                    persJub("Urlaub") = DBNull.Value
                                    If arrDaten.Length > 3 Then
                                        If IsNumeric(arrDaten(3)) Then
                                            persJub("Urlaub") = arrDaten(3)
                                        End If
                                    End If
                                    dtJub.Rows.Add(persJub)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            Return ""
        Catch ex
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Returns the user-facing explanation of the retirement-age setting that putDataJubi applies
    ''' to RenteAb.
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

    Friend Function getMnrJubi(ByVal varr() As String, ByVal zeile As Integer) As String
        ' Returns the mandant number as it appears in the line, untrimmed, unlike noMandantJubi,
        ' which trims it.
        Return varr(colReihenfolge("mnr"))
    End Function

    ''' <summary>
    ''' Fills a new Mandant row from the line's mandant columns, using "UNBEKANNT" when the name is
    ''' blank. The function returns False on every path.
    ''' </summary>
    Friend Function noMandantJubi(ByVal dr As DataRow, ByVal varr() As String) As Boolean
        With dr
            If (varr(colReihenfolge("mname")) & "").Trim = "" Then
                .Item("MandantName") = "UNBEKANNT"
            Else
                .Item("MandantName") = (varr(colReihenfolge("mname")) & "").Trim
            End If
            .Item("Mitglied") = (varr(colReihenfolge("mnr")) & "").Trim
            .Item("MandantPLZ") = PrAllg.screenToDb((varr(colReihenfolge("mplz")) & "").Trim)
            .Item("MandantStrasse") = PrAllg.screenToDb((varr(colReihenfolge("mstrasse")) & "").Trim)
            .Item("MandantOrt") = PrAllg.screenToDb((varr(colReihenfolge("mOrt")) & "").Trim)
            .Item("BilMon") = PrAllg.screenToDb((varr(colReihenfolge("bilanzmonat")) & "").Trim)
            .Item("Orgeinheit") = PrAllg.screenToDb((varr(colReihenfolge("orgeinheit")) & "").Trim)
        End With
        Return False
    End Function

End Module

''' <summary>
''' Imports one client record from a split input line into the shared bssItem and writes it into the
''' "Mandant" table of a clsMultiDS. initMAN must run first: it builds colReihenfolge, the lookup
''' from column name to position, and sets the shared reihenfolge and captions. getDataMandant and
''' getMnrMAN use that lookup. testGueltigMandant checks the two required columns. getDataMandant
''' fills a new bssBestand, and putDataMandant then inserts or updates the matching row from it.
''' Problems are reported through schreibe_fehler together with the input line number.
''' </summary>
Module bssMandant
    '                   1            2            3            4          5     6          7           8         9                 10            11           12    13        14      15              16           17        18         19 
    Const reihenfolgeLang As String = "mnr;" & _
    "orgeinheit;" & _
    "mname;" & _
    "mstrasse;" & _
    "mplz;" & _
    "mOrt;" & _
    "bilanzmonat;" & _
   "Bundesland;" & _
    "renteab;" & _
    "Waisenendalter;" & _
    "Zinsgrundlage;" & _
    "zins;" & _
    "zinsBeih;" & _
    "zinsATZ;" & _
    "AnrechnungsfaktorGRV;" & _
    "Rentenzahl;" & _
    "HBL-Faktor;" & _
    "Textnr;" & _
    "Finanzierungsbeginn"

    ''' <summary>
    ''' Display captions must match reihenfolgeLang one to one by position, 19 entries each, so a
    ''' field added to one list must be added at the same place in the other.
    ''' </summary>
    Friend Const captionsMAN = "Mandantennummer;" & _
    "Organisationseinheit;" & _
    "Name Mandant;" & _
    "Strasse Mandant;" & _
    "PLZ Mandant;" & _
    "Ort Mandant;" & _
    "Bilanzmonat;" & _
    "Bundesland;" & _
    "Rente ab;" & _
    "Waisenendalter;" & _
    "Zinsgrundlage;" & _
    "Rechenzins;" & _
    "Rechenzins für Beihilfe;" & _
    "Rechenzins für ATZ;" & _
    "Anrechnungsfaktor GRV;" & _
    "Rentenzahl;" & _
    "HBL-Faktor;" & _
    "Textnr;" & _
    "Finanzierungsbeginn"

    ''' <summary>
    ''' Daten des Mandanten prüfen, sofern vorhanden
    ''' in varr(0)(2) stehen damit die für die Buchung notwendigen Daten zur Verfügung
    ''' </summary>
    ''' <param name="zeile">Fortlaufender Eintrag in Eingabedatei (±Listennr) für Fehlermeldung</param>
    Friend Function testGueltigMandant(ByVal varr() As String, ByVal zeile As Integer) As String
        ' Positions 0 and 2 are read directly, and they mean mnr and mname only under the long
        ' column order. The result is the string "True" or "False" rather than a Boolean, and only
        ' the first missing field is reported.
        If varr(0).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Mandantennummer fehlt")
            testGueltigMandant = "False"
            Exit Function
        End If
        If varr(2).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Mandantenname fehlt")
            testGueltigMandant = "False"
            Exit Function
        End If
        testGueltigMandant = "True"
    End Function

    Friend Sub initMAN()
        ' colReihenfolge maps each column name to its index in the input array, as used in the
        ' lookups below.
        colReihenfolge = loadReihenfolge(Nothing, reihenfolgeLang)
        reihenfolge = reihenfolgeLang
        colReihenfolge = colReihenfolge
        captions = captionsMAN
    End Sub

    ''' <summary>
    ''' Daten des Mandanten übertragen in bssItem
    ''' Diese werden zur Prüfung der Zahlbetraege (GRV) und natürlich auch
    ''' für die Erzeugung diverser Meldungen benötigt
    ''' </summary>
    ''' <param name="zeile">Fortlaufender Eintrag in Eingabedatei (±Listennr) für Fehlermeldung</param>
    Friend Function getDataMandant(ByVal varr() As String, ByVal zeile As Integer) As Boolean

        ' A new bssBestand per record keeps values from the previous record from carrying over,
        ' and putDataMandant reads this same shared bssItem afterwards.
        bssItem = New bssBestand

        Try

            ' bssVarr is assigned before any field is read through feld.
            bssVarr = varr
            bssItem.importLogik = "Mandant"
            ' The client number always comes from position 0, while name and organisation unit are
            ' taken straight from varr instead of through feld.
            bssItem.mnr(varr(0), "J")
            bssItem.orgEinheit = varr(colReihenfolge("orgeinheit"))
            bssItem.name = varr(colReihenfolge("mname"))
            bssItem.mstrasse = feld(colReihenfolge("mstrasse"))
            bssItem.mplz = feld(colReihenfolge("mplz"))
            bssItem.mort = feld(colReihenfolge("mOrt"))
            bssItem.bilanzMonat = feld(colReihenfolge("bilanzmonat"))
            bssItem.bundesLandM = feld(colReihenfolge("Bundesland"))
            bssItem.renteAb(feld(colReihenfolge("renteab")), "")
            bssItem.waisenEndAlter = feld(colReihenfolge("Waisenendalter"))
            bssItem.zinsGrundLage = feld(colReihenfolge("Zinsgrundlage"))
            bssItem.zinsVorsorge = feld(colReihenfolge("zins"))
            bssItem.zinsBeihilfe = feld(colReihenfolge("zinsBeih"))
            bssItem.zinsATZ = feld(colReihenfolge("zinsATZ"))
            bssItem.anrFaktorSV = feld(colReihenfolge("AnrechnungsfaktorGRV"))
            bssItem.anzZahlungen = feld(colReihenfolge("Rentenzahl"))
            bssItem.HBLAnteil = feld(colReihenfolge("HBL-Faktor"))
            bssItem.textNr = feld(colReihenfolge("Textnr"))
            bssItem.finanzierungsBeginn = feld(colReihenfolge("Finanzierungsbeginn"))
            getDataMandant = True

        Catch ex As Exception
            ' A missing column or a failing setter ends the import of this record with False, and
            ' the message is logged against the line.
            schreibe_fehler(zeile, ex.Message)
            getDataMandant = False

        End Try

    End Function


    Friend Function putDataMandant(ByRef mds As clsMultiDS, ByVal zeile As Integer) As String
        Dim row As DataRow = Nothing

        Dim mandantDt As DataTable = mds.DataTable("Mandant")
        Dim mandantDv As DataView = mandantDt.DefaultView
        Dim found As Boolean = False

        Try
            If mandantDt.Rows.Count = 0 Then
                found = False
            Else
                ' Single quotes are doubled for the filter expression, so a number O'1 becomes
                ' 'O''1'. The filter stays set on the table's DefaultView after the call.
                mandantDv.RowFilter = "Mitglied = '" & CStr(bssItem.mnr).Replace("'", "''") & "'"
                If mandantDv.Count = 0 Then
                    found = False
                Else
                    row = mandantDv(0).Row
                    found = True
                End If
            End If

            putDataMandant = ""

            ' Result codes: "N" for a new row, "U" for an update of the first matching row, "F" on
            ' failure.
            If Not found Then
                row = mandantDt.NewRow
                ' The new row is added to the table only after all fields are written and checked.
                putDataMandant = "N"
            Else
                putDataMandant = "U"
            End If
            row("Mitglied") = bssItem.mnr()
            row("Orgeinheit") = screenToDb(bssItem.orgEinheit)
            row("Mandantname") = screenToDb(bssItem.name)
            'Briefadresse            
            If bssItem.mplz <> "#" Then row("MandantPlz") = screenToDb(bssItem.mplz)
            If bssItem.mort <> "#" Then row("MandantOrt") = screenToDb(bssItem.mort)
            If bssItem.mstrasse <> "#" Then row("MandantStrasse") = screenToDb(bssItem.mstrasse)
            If bssItem.textNr <> "#" Then row("textnr") = screenToDb(bssItem.textNr)

            row("Bundesland") = screenToDb(bssItem.bundesLandM)
            row("BilMon") = screenToDb(bssItem.bilanzMonat)
            ' Appending "" turns DBNull into an empty string so the comparison works, and a
            ' balance month of 0 is stored as null.
            If row("BilMon") & "" = "0" Then row("BilMon") = DBNull.Value

            row("RenteAb") = screenToDb(bssItem.renteAb)
            row("WaisenEndAlter") = screenToDb(bssItem.waisenEndAlter)
            row("ZinsGrundLage") = screenToDb(bssItem.zinsGrundLage)
            row("RechnungsZins") = screenToDb(bssItem.zinsVorsorge)
            row("RechnungsZinsBH") = screenToDb(bssItem.zinsBeihilfe)
            row("RechnungsZinsATZ") = screenToDb(bssItem.zinsATZ)
            row("AnrSVProzent") = screenToDb(bssItem.anrFaktorSV)
            row("AnzZahlungen") = screenToDb(bssItem.anzZahlungen)
            row("HrWert") = screenToDb(bssItem.HBLAnteil)
            row("finBeg") = screenToDb(bssItem.finanzierungsBeginn)

            Try
                ' SQLBestand is written only when it is zero or more, and any exception here is
                ' discarded so the record still completes.
                If SQLBestand > -1 Then row("SQLBestand") = SQLBestand

            Catch ex As Exception

            End Try

            ' Setters on bssItem may collect errors in fehlertext. For an existing row the columns
            ' above are already changed when "F" is returned.
            If Not bssItem.fehlertext = "" Then
                schreibe_fehler(zeile, bssItem.fehlertext)
                putDataMandant = "F"
                Exit Function
            End If
            If Not found Then mandantDt.Rows.Add(row)
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            putDataMandant = "F"
        End Try
    End Function

    Friend Function getMnrMAN(ByVal varr() As String, ByVal zeile As Integer) As String
        ' Needs initMAN to have filled colReihenfolge, otherwise the lookup of "mnr" fails.
        getMnrMAN = varr(colReihenfolge("mnr"))
    End Function
End Module

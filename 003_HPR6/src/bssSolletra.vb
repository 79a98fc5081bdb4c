''' <summary>
''' Imports one personnel record, given as a string array, as up to three person rows for 10-, 25-
''' and 40-year service jubilees. import_solletra sets the cut-off to 31 December of the given year
''' and calls solletra_satz_jubilaeum once per jubilee. That routine computes the jubilee date from
''' the entry date, keeps it only if solletra_erreichbar accepts it, and gets the rounded age at
''' that date from Solletra_vtalter. solletra_insert_person then makes sure the member's Mandant row
''' exists and inserts or overwrites the matching Person row through the shared clsMultiDS, saving
''' each table right after changing it.
''' </summary>
Module bssSolletra


    Private Function solletra_erreichbar(ByVal jubdatum As Date, ByVal eindat As Date, _
        ByVal stichtag As Date, ByVal gebdat As Date, ByVal cmbSonst_arabText As String) As Boolean

        ' The upper limit is the birth date shifted by the number of years entered in
        ' cmbSonst_arabText and passed through BSS.ultimo; a non-numeric entry makes CInt throw.
        Dim ende As Date = BSS.ultimo(DateAdd("yyyy", CInt(cmbSonst_arabText), gebdat))
        ' A jubilee counts only if it falls after the cut-off date and no later than that limit;
        ' Nothing assigned to a Boolean result means False.
        If jubdatum <= stichtag Then
            solletra_erreichbar = Nothing
        ElseIf jubdatum > ende Then
            solletra_erreichbar = Nothing
        Else : solletra_erreichbar = True
        End If
    End Function


    Private Function Solletra_vtalter(ByVal jubdat As Date, ByVal gebdat As Date) As Single

        ' DateDiff with "yyyy" counts calendar-year boundaries, so the age is corrected to the
        ' nearest whole year with a window from six months before to one day short of six months
        ' after the birthday in that year. Example: born 15.03.1960, jubilee 01.12.2000 gives 40
        ' and a window of 15.09.1999 to 14.09.2000; the jubilee lies after it, so the result is
        ' 41.
        Dim gjahr As Integer = DateDiff("yyyy", gebdat, jubdat)
        Dim von As Date = DateAdd("m", -6, DateAdd("yyyy", gjahr, gebdat))
        Dim bis As Date = DateAdd("d", -1, DateAdd("m", 6, DateAdd("yyyy", gjahr, gebdat)))
        If von > jubdat Then gjahr -= 1 _
            Else If bis < jubdat Then gjahr += 1
        Solletra_vtalter = gjahr
    End Function


    Private Sub solletra_insert_person(ByVal jind As Integer, ByVal vtalter As Integer, _
                     ByVal gebdatum As Date, ByVal eindatum As Date, ByVal varr() As String, _
                     ByRef mds As clsMultiDS)

        Dim Rentenwert As Long
        ' Only 10, 25 and 40 set an amount; any other value leaves the pension value at 0.
        Select Case jind
            Case 10 : Rentenwert = 520
            Case 25 : Rentenwert = 1030
            Case 40 : Rentenwert = 2050
        End Select

        ' Each jubilee goes under its own member number, the base number from field 7 plus the
        ' jubilee years, e.g. 100 with 25 gives 125.
        Dim mnr_str As String = CStr(CInt(varr(7)) + jind)
        ' CLng drops leading zeros and blanks so the number compares with the stored PersNr; a
        ' non-numeric value throws here, before the error handler is active.
        Dim RngText As String = CStr(CLng(varr(0)))

        ' Any value other than m or M counts as female.
        Dim geschlecht As String = If(varr(3).ToLower = "m", "männlich", "weiblich")

        ' zunächst ggf. den Mandanten anlegen, ist evtl. noch nicht vorhanden!
        If Not solletra_ggf_insert_mandant(mnr_str, varr(8), mds) Then
            ' False comes back only from the mandant routine's error branch, which has already
            ' shown a message, so the person is skipped.
            Return
        End If

        ' From here on, any error ends the sub with a message and possibly no
        ' Update.
        On Error GoTo err_ausstieg

        Dim dvPerson As DataView, objDt As DataTable
        Dim dr As DataRow, schon_vorhanden As Boolean

        dvPerson = mds.get_DataTable("Person").DefaultView
        objDt = mds.get_DataTable("Person")
        ' An empty table skips the lookup and always creates a new row with the next id from the
        ' Person sequence.
        If dvPerson.Count = 0 Then
            schon_vorhanden = Nothing
            dr = objDt.NewRow
            dr("id") = mds.GetNextSequence("Person", True)
        Else
            ' Matching on member and personnel number makes a rerun for the same jubilee overwrite
            ' the existing row rather than add a duplicate.
            dvPerson.RowFilter = "Mitglied = " & mnr_str & " AND PersNr = " & RngText
            If dvPerson.Count = 0 Then
                schon_vorhanden = Nothing
                dr = objDt.NewRow
                dr("id") = mds.GetNextSequence("Person", True)
            Else
                schon_vorhanden = True
                dr = dvPerson.Item(0).Row
            End If
        End If

        ' Every column is reset, so an existing row loses earlier edits; only the old-age pension
        ' is switched on, with its amount from the jubilee and the retirement age set to the age
        ' at the jubilee.
        With dr
            .Item("Bemerkungen") = DBNull.Value
            .Item("ArWartezeit") = 0
            .Item("Fehlertext") = DBNull.Value
            .Item("PersNr") = RngText
            .Item("MID") = PrAllg.getMandantId(mnr_str, mds)
            .Item("GebDat") = Format(gebdatum, "dd.MM.yyyy")
            .Item("Geschlecht") = geschlecht
            .Item("Name") = Trim(varr(2)) & " " & Trim(varr(1))
            .Item("Strasse") = DBNull.Value
            .Item("PLZ") = DBNull.Value
            .Item("Ort") = DBNull.Value
            .Item("AnzZahlungen") = 1
            .Item("BeihilfeVJN") = False
            .Item("BeihilfePJN") = False
            .Item("Versorgungsart") = "Dynamik"
            .Item("Personengruppe") = "Aktive(r)"
            .Item("DatumAbgang") = DBNull.Value
            .Item("AbgangAusBv") = False
            .Item("RgfGehaltErrechnen") = False
            .Item("Laufbahn") = PrConst.Tab_LBS(0)
            .Item("Besoldungsgruppe") = PrConst.Tab_BSG(1)
            .Item("Familienzuschlag") = "unbekannt"
            .Item("Zulage") = "keine"
            .Item("RgfGehaltEingabe") = 0
            .Item("DatumErstZugang") = eindatum
            .Item("DatumZusage") = eindatum
            .Item("DatumAnrBeg") = eindatum
            .Item("AnrSVJahre") = 0
            .Item("RenteAb") = vtalter
            .Item("Kuerzfaktor") = 1
            .Item("KuerzErrechnen") = False
            .Item("ArJN") = True
            .Item("ArhJN") = False
            .Item("IrJN") = False
            .Item("IrhJN") = False
            .Item("HrJN") = False
            .Item("StgJN") = False
            .Item("IrAbgekuerzt") = False
            .Item("ArWert") = Rentenwert
            .Item("ArRenDynProz") = 0
            .Item("ArhWert") = 0
            .Item("ArhRenDynProz") = 0
            .Item("IrWert") = 0
            .Item("IrRenDynProz") = 0
            .Item("IrhWert") = 0
            .Item("IrhRenDynProz") = 0
            .Item("HrWert") = 0
            .Item("HrRenDynProz") = 0
            .Item("StgWert") = 0
            .Item("StgRenDynProz") = 0
            .Item("Status") = "Import"
            .Item("Datum") = Now()
            .Item("AendDatum") = Now()
        End With
        ' A row found through the view is already in the table; only a new row is added before the
        ' table is saved.
        If Not schon_vorhanden Then
            objDt.Rows.Add(dr)
        End If
        mds.Update("Person")
        Exit Sub

err_ausstieg:
        show_msg("Fehler beim Import der Person '" & RngText & "': " & Err.Description, Nothing, True, MsgBoxStyle.Exclamation)
    End Sub


    Private Function solletra_ggf_insert_mandant(ByVal mnr As String, _
            ByVal mname As String, ByRef mds As clsMultiDS) As Boolean

        Dim dtMand As DataTable, dvMand As DataView
        Dim dr As DataRow
        On Error GoTo err_ausstieg
        dtMand = mds.get_DataTable("Mandant")
        dvMand = dtMand.DefaultView
        ' The filter is applied only when the view has rows; with an empty table a Mandant is
        ' always created.
        If dvMand.Count > 0 Then
            dvMand.RowFilter = "Mitglied = " & mnr
            If dvMand.Count > 0 Then
                Return True
            End If
        End If
        ' The new Mandant gets only name, member number and BilMon; it is saved at once, before
        ' the person row is written.
        dr = dtMand.NewRow
        With dr
            .Item("MandantName") = mname
            .Item("Mitglied") = mnr
            .Item("MandantPLZ") = DBNull.Value
            .Item("MandantStrasse") = DBNull.Value
            .Item("MandantOrt") = DBNull.Value
            .Item("BilMon") = "0"
            .Item("Orgeinheit") = DBNull.Value
        End With
        dtMand.Rows.Add(dr)
        mds.Update("Mandant")
        Return True

err_ausstieg:
        ' After the message, Nothing returns False, which stops the person import.
        If Err.Number <> 0 Then
            show_msg("Fehler beim Erstellen des Mandanten '" & mname & "': " & Err.Description, Nothing, True, MsgBoxStyle.Exclamation)
            Return Nothing
        End If


    End Function


    Friend Sub import_solletra(ByVal varr() As String, ByVal txtBSSDatenAusJahrText As String, _
            ByVal cmbSonst_arabText As String, ByRef mds As clsMultiDS)
        ' Personen, die bei der jüngsten Beschreibung dieser Routine im Jahre 2020 ...
        ' ... noch lebten, waren zwischen 1925 und 1930 geboren - jetzt sind sie bei 90 ...
        ' ... jetzt bitte die Stichtagsjahre für jeden Lauf einzeln angeben 22.1.2024
        If Trim(varr(0)) = "" Then Return
        ' A non-numeric year makes CInt throw here, before any row is written.
        Dim stichtag As Date = DateSerial(CInt(txtBSSDatenAusJahrText), 12, 31)
        solletra_satz_jubilaeum(10, stichtag, cmbSonst_arabText, varr, mds)
        solletra_satz_jubilaeum(25, stichtag, cmbSonst_arabText, varr, mds)
        solletra_satz_jubilaeum(40, stichtag, cmbSonst_arabText, varr, mds)
    End Sub

    Private Sub solletra_satz_jubilaeum(ByVal jahreszahl As Integer, ByVal stichtag As Date,
            ByVal cmbSonst_arabText As String, ByVal varr() As String, ByRef mds As clsMultiDS)
        ' The implicit String-to-Date conversion of fields 4 and 6 follows the current culture and
        ' throws on text it cannot parse.
        Dim gebdatum As Date = varr(4)
        Dim eindatum As Date = varr(6)
        Dim RngText As String = varr(1)
        Dim jubdatum As Date = DateAdd("yyyy", jahreszahl, eindatum)
        Dim vtalter As Integer
        ' Age and person row are only computed for a jubilee inside the accepted date range.
        If solletra_erreichbar(jubdatum, eindatum, stichtag, gebdatum, cmbSonst_arabText) Then
            vtalter = Solletra_vtalter(jubdatum, gebdatum)
            solletra_insert_person(jahreszahl, vtalter, gebdatum, eindatum, varr, mds)
        End If
    End Sub

End Module

' Imports Excel workbooks through the Jet OLE DB provider into the personnel tables, and parses
' fields of the split input line held in varr. importSolvezaVersLuecke2 writes ArWert values from
' two named sheets into PersDyn. importEvtenor writes Person fields and per-year PersTz rows from
' Evtenor.xls. Each import loads its sheets into dtExcel and closes the connection, then loads the
' target tables through clsMultiDS. It matches each numeric spreadsheet row to a Person through
' DataView row filters, edits the rows in memory and saves them with Update at the end. Per-row
' problems go to schreibe_fehler and the loop continues.
Imports System.Data.OleDb
Imports System.Text

Partial Module BSS


    ''' <summary>
    ''' Returns False when the workbook cannot be opened or either sheet is missing, and True once
    ''' both passes have been saved. Rows that failed and were logged do not change that result.
    ''' </summary>
    Private Function importSolvezaVersLuecke2() As Boolean
        Dim sExcelfile As String
        Dim dr, dr1 As DataRow
        Dim oConnection As OleDb.OleDbConnection = Nothing
        Dim cmdExcel As OleDb.OleDbCommand
        Dim adpExcel As OleDb.OleDbDataAdapter
        Dim ds, dsExcel As DataSet
        Dim datatableExcel As DataTable
        dsExcel = New DataSet
        Dim exist As Boolean
        Dim geb As Date
        Dim dsMult As clsMultiDS
        Dim p As Integer
        Dim pnr As String
        Dim pnrint As Long
        Dim id As Long
        Dim PersonenGruppe As String
        Dim mes As String
        Dim ArWert As Single
        Dim dv_dyn As DataView
        Dim dv_stamm As DataView

        Dim icount As Integer = 0


        Try
            'Barwerte
            Try
                ' HDR=No makes the first sheet row a data row, so header lines arrive as ordinary
                ' rows and are filtered out later by the IsNumeric test on column 0.
                oConnection = New OleDb.OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;" & "data source=" & txtimppfad.Text & ";Extended Properties=""Excel 8.0;HDR=No;IMEX=0;"";")
            Catch ex As Exception
                show_msg("Microsoft Excel konnte nicht gestartet werden!", Nothing, True, 48)
                ' Exit Function without an assignment leaves the Boolean result at its default
                ' False. The Finally block below still runs.
                Exit Function
            End Try

            Try
                oConnection.Open()
            Catch ex As Exception
                show_msg("Microsoft Excel konnte nicht geöffnet werden!", Nothing, True, 48)
                Exit Function
            End Try

            ' ReDim clears both slots, so a sheet missing from this workbook shows up as Nothing
            ' instead of keeping a table from an earlier import.
            ReDim dtExcel(1)

            datatableExcel = oConnection.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

            For Each dr In datatableExcel.Rows
                Select Case dr("TABLE_NAME")
                    ' Jet lists whole worksheets with a trailing "$" and named ranges without it,
                    ' so both spellings are accepted.
                    Case "Barwerte", "Barwerte$"
                        ds = getDataSetFromExcel(txtimppfad.Text, dr("TABLE_NAME"), oConnection, "No")
                        If Not ds Is Nothing Then
                            dtExcel(0) = ds.Tables(0)
                        End If

                    Case "Anwartschaftswerte", "Anwartschaftswerte$"
                        ds = getDataSetFromExcel(txtimppfad.Text, dr("TABLE_NAME"), oConnection, "No")
                        If Not ds Is Nothing Then
                            dtExcel(1) = ds.Tables(0)
                        End If

                End Select
            Next

            'Existieret der Table?
            If (dtExcel(0) Is Nothing) Then
                show_msg("Arbeitsblatt 'Barwerte' wurde nicht gefunden!", Nothing, True, 48)
                importSolvezaVersLuecke2 = False
                Exit Function
            End If
            If (dtExcel(1) Is Nothing) Then
                show_msg("Arbeitsblatt 'Anwartschaftswerte' wurde nicht gefunden!", Nothing, True, 48)
                importSolvezaVersLuecke2 = False
                Exit Function
            End If


        Catch ex As Exception
            show_msg("Fehler in Zeile 4348: " & ex.Message, Nothing, True, 48)
            importSolvezaVersLuecke2 = False
            Exit Function
        Finally
            ' The connection is closed here on every path. The sheets already sit in DataTables,
            ' so the rest of the function works without it.
            If (oConnection IsNot Nothing) Then
                oConnection.Close()
            End If

        End Try

        ' Person and PersDyn are read into memory. All edits below stay local until Update writes
        ' PersDyn back.
        dsMult = New clsMultiDS("Select PersNr, ID,Name,GebDat,PersonenGruppe from Person", "Person", hpr5Conn, False, Nothing, True)
        dsMult.Add("Select * from PersDyn", "PersDyn", False, Nothing, False)

        dv_stamm = dsMult.dataTable("Person").DefaultView

        dv_dyn = dsMult.dataTable("PersDyn").DefaultView

        p = -1
        exist = False
        Dim datatableausExcel As DataTable
        datatableausExcel = dtExcel(0)

        ' This first pass covers the Barwerte sheet. Any glob_break ends it early, but the rows
        ' handled so far are still saved by the Update that follows.
        For Each dr In datatableausExcel.Rows
            If glob_break Then
                Exit For
            End If
            Try
                ' Appending "" turns DBNull into an empty string, which is not numeric. Leading
                ' header rows are skipped, and the first non-numeric row after any data row ends
                ' the pass.
                If IsNumeric(dr(0) & "") Then
                    exist = True
                    p = p + 1
                    ' On this sheet the value is in column 17, the personnel number in column 0,
                    ' the text for messages in column 1 and the birth date in column 4.
                    ArWert = dr(17)
                    pnrint = dr(0)
                    mes = dr(1)
                    geb = dr(4)


                    ' Both personnel number and birth date must match. The date is formatted as
                    ' text inside the filter expression.
                    dv_stamm.RowFilter = "PersNr=" & pnrint & " AND gebdat='" & geb & "'"
                    ' Only an exact single match is updated. Zero or several matches are logged
                    ' with the row counter p and the row is left alone.
                    If dv_stamm.Count = 1 Then
                        id = dv_stamm(0)("id")
                        PersonenGruppe = dv_stamm(0)("personenGruppe")
                        dv_dyn.RowFilter = "PersId=" & id
                        Select Case dv_dyn.Count
                            Case 0
                                ' If the person has no PersDyn row yet, a new one is added to the
                                ' table and then given its PersId. If one exists, the first row
                                ' the filter finds is reused.
                                dr1 = dsMult.DataTable("PersDyn").NewRow()
                                dsMult.DataTable("PersDyn").Rows.Add(dr1)

                                dr1("PersId") = id
                            Case Else
                                dr1 = dv_dyn.Item(0).Row
                        End Select

                        ' Both branches store the same value, so the result does not depend on
                        ' PersonenGruppe.
                        Select Case PersonenGruppe
                            Case "Aktive(r)", "ehem. Aktive(r)"
                                dr1("ArWert") = ArWert

                            Case Else
                                dr1("ArWert") = ArWert
                        End Select
                        ' Adding 1 to the text converts it to a number and writes the sum back,
                        ' giving a running count of updated persons.
                        txtBSSErgAktualisiert.Text += 1
                    ElseIf dv_stamm.Count > 1 Then
                        schreibe_fehler(p, "Person " & dv_stamm.Count & " mal gefunden: " & pnrint & " - " & mes)
                    Else
                        schreibe_fehler(p, "Person nicht gefunden: " & pnrint & " - " & mes)

                    End If

                    txtBSSErgDSGelesen.Text = p + 1
                    Application.DoEvents()
                Else
                    If exist Then
                        Exit For
                    End If
                End If

            Catch ex As Exception
                ' An exception on one row is logged with its counter and handed to process_fehler.
                ' The loop then carries on with the next row.
                schreibe_fehler(p, "Fehler: " & ex.Message)
                Dim aktcol As Integer
                aktcol = process_fehler(aktcol)
            End Try
        Next

        ' The Barwerte values are saved before the second sheet is read.
        dsMult.Update("PersDyn")

        p = -1

        ' The second pass takes the value from column 14 and matches on PersNr alone. It writes
        ' the same ArWert column, so for a person found on both sheets the Anwartschaftswerte
        ' value is the one finally saved.
        datatableausExcel = dtExcel(1)

        For Each dr In datatableausExcel.Rows
            If glob_break Then
                Exit For
            End If
            Try
                ' Non-numeric rows are skipped here without ending the loop, so the whole sheet is
                ' scanned.
                If IsNumeric(dr(0)) Then
                    p = p + 1
                    ArWert = dr(14)
                    pnrint = dr(0)
                    mes = dr(1)


                    dv_stamm.RowFilter = "PersNr=" & pnrint
                    If dv_stamm.Count = 1 Then
                        id = dv_stamm(0)("id")
                        PersonenGruppe = dv_stamm(0)("personenGruppe")
                        dv_dyn.RowFilter = "PersId=" & id
                        Select Case dv_dyn.Count
                            Case 0
                                dr1 = dsMult.DataTable("PersDyn").NewRow()
                                dsMult.DataTable("PersDyn").Rows.Add(dr1)

                                dr1("PersId") = id
                            Case Else
                                dr1 = dv_dyn.Item(0).Row
                        End Select

                        Select Case PersonenGruppe
                            Case "Aktive(r)", "ehem. Aktive(r)"
                                dr1("ArWert") = ArWert

                            Case Else
                                dr1("ArWert") = ArWert
                        End Select
                        txtBSSErgAktualisiert.Text += 1
                    ElseIf dv_stamm.Count > 1 Then
                        schreibe_fehler(p, "Person " & dv_stamm.Count & " mal gefunden: " & pnrint & " - " & mes)
                    Else
                        schreibe_fehler(p, "Person nicht gefunden: " & pnrint & " - " & mes)

                    End If

                    ' The read counter is incremented rather than set from p, so it continues from
                    ' the total of the first pass.
                    txtBSSErgDSGelesen.Text += 1
                    Application.DoEvents()
                End If
            Catch ex As Exception
                schreibe_fehler(p, "Fehler: " & ex.Message)
                Dim aktcol As Integer
                aktcol = process_fehler(aktcol)
            End Try
        Next


        ' Stores the second pass and reports success.
        dsMult.Update("PersDyn")
        importSolvezaVersLuecke2 = True

    End Function

    ''' <summary>
    ''' Writes the accumulated error text from lblBssFehlertext to a text file chosen by the user.
    ''' </summary>
    Private Sub btnBssSpeichernUnter_Click(sender As Object, e As EventArgs) Handles btnBssSpeichernUnter.Click
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.InitialDirectory = "c:\"
        SaveFileDialog1.Filter = "Textdatei (*.txt)|*.txt"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The True argument appends to an existing file instead of replacing it.
            ' Encoding.Default uses the system ANSI code page.
            Using objWriter As New System.IO.StreamWriter(SaveFileDialog1.FileName, True, System.Text.Encoding.Default)
                objWriter.Write(lblBssFehlertext.Text)
                objWriter.Close()
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Reads the Jubi data from field 45 into jubiDatenArr. The return value is True only when the
    ''' field is present but fails plausiJubiDaten. Callers learn whether usable data exists from
    ''' jubiDatenVorhanden, which is reset first.
    ''' </summary>
    Private Function get_Jubi_Daten(zeile As Integer) As Boolean
        jubiDatenVorhanden = False
        ' The field needs an index of at least 45; shorter lines count as having no Jubi data.
        If UBound(varr) < 45 Then
            get_Jubi_Daten = False
            Exit Function
        End If

        If varr(45).Length < 2 Then
            get_Jubi_Daten = False
            Exit Function
        End If


        ' For example, "(10|5000)(20;7500)" becomes "10|5000)20|7500)". Splitting on ")" then
        ' yields "10|5000", "20|7500" and a trailing empty element.
        Dim jd As String = Replace(Trim(varr(45)), "(", "").Replace(";", "|")

        jubiDatenArr = Split(jd, ")", -1)

        If Not plausiJubiDaten(zeile, jubiDatenArr) Then
            get_Jubi_Daten = True
            Exit Function
        End If

        jubiDatenVorhanden = True

        get_Jubi_Daten = False

    End Function

    ''' <summary>
    ''' Returns False and logs the first problem found. Returns True when every non-empty element
    ''' passes.
    ''' </summary>
    Private Function plausiJubiDaten(zeile As Integer, arr() As String) As Boolean

        Dim c As Collection = New Collection
        Dim i, jahr, betrag As Integer

        Dim jubiArr() As String
        Dim sicher As String

        Try

            For i = 0 To arr.Length - 1
                ' Empty elements, such as the one left after the final ")", are ignored.
                If arr(i) <> "" Then
                    If arr(i).Split("|").Length < 2 Then
                        schreibe_fehler(zeile, "Fehler in den Jubiläumsdaten: Format nicht richtig '(Jahr1|Betrag1)(Jahr2|Betrag2) ...'")
                        Return False
                    Else

                        jubiArr = arr(i).Split("|")

                        ' A year or amount that cannot be converted to Integer throws, and the
                        ' Catch turns that into a logged error.
                        jahr = jubiArr(0)
                        betrag = jubiArr(1)

                        If jubiArr.Length > 2 Then
                            sicher = jubiArr(2)
                        Else
                            sicher = "0"
                        End If

                        ' Integer conversion would round decimal text rather than reject it, so
                        ' any separator in the amount is refused explicitly.
                        If jubiArr(1).IndexOf(",") > -1 OrElse jubiArr(1).IndexOf(".") > -1 Then
                            schreibe_fehler(zeile, "Fehler in den Jubiläumsdaten: Betrag muß in Cent angegeben werden.")
                            Return False
                        End If

                        ' The optional third part defaults to "0". If it is not numeric, a fourth
                        ' part is required. "10|5000|x" fails, while "10|5000|x|y" passes.
                        If Not IsNumeric(sicher) Then
                            If jubiArr.Length < 4 Then
                                schreibe_fehler(zeile, "Fehler in den Jubiläumsdaten: Zins falsch.")
                                Return False
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            schreibe_fehler(zeile, "Fehler in den Jubiläumsdaten: " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sets beteiligungsfaktor from field 46. A missing or non-numeric field gives 0 without a
    ''' message. The function returns False only when the conversion in the Try block throws.
    ''' </summary>
    Private Function getBeteiligungsfaktor(zeile As Integer) As Boolean

        Dim bet As Single

        ' UBound above 45 means index 46 exists.
        If UBound(varr) > 45 Then

            If IsNumeric(varr(46)) Then
                bet = varr(46).Trim

                ' A negative value such as -2 is logged but still stored below.
                If bet < 0 Then
                    schreibe_fehler(zeile, "Beteiligungsfaktor ist negativ: '" & bet & "'")
                End If
            Else
                bet = 0
            End If
        Else
            bet = 0
        End If


        If Not bet = 0 Then
            If Not IsNumeric(bet) Then
                If Not isExcel Then
                    schreibe_fehler(zeile, "Beteiligungsfaktor ist nicht nummerisch: '" & inpzei & "'")
                Else
                    schreibe_fehler(zeile, "Beteiligungsfaktor ist nicht nummerisch: '" & bet & "'")
                End If
                getBeteiligungsfaktor = False
            End If

            ' The Single is widened to Double for beteiligungsfaktor.
            Try
                beteiligungsfaktor = CDbl(bet)
                getBeteiligungsfaktor = True
            Catch ex As Exception
                If Not isExcel Then
                    schreibe_fehler(zeile, "Beteiligungsfaktor ist nicht nummerisch: '" & inpzei & "'")
                Else
                    schreibe_fehler(zeile, "Beteiligungsfaktor ist nicht nummerisch: '" & bet & "'")
                End If
                getBeteiligungsfaktor = False
                Exit Function
            End Try
        Else
            beteiligungsfaktor = 0
            getBeteiligungsfaktor = True
        End If


    End Function

    ''' <summary>
    ''' Reads the fixed workbook Evtenor.xls and updates Person fields and the PersTz year rows of
    ''' each matched person. Errors are only logged.
    ''' </summary>
    Private Sub importEvtenor()
        Dim sExcelfile As String
        Dim dr, dr1, dr2 As DataRow
        Dim oConnection As OleDb.OleDbConnection = Nothing
        Dim cmdExcel As OleDb.OleDbCommand
        Dim adpExcel As OleDb.OleDbDataAdapter
        Dim ds, dsExcel As DataSet
        Dim datatableExcel As DataTable
        dsExcel = New DataSet
        Dim exist As Boolean
        Dim geb As Date
        Dim dsMult As clsMultiDS
        Dim p As Integer
        Dim Vorname As String
        Dim id As Long
        Dim tmparr() As String
        Dim jahr As Integer
        Dim fakt As Single
        Dim f As String
        Dim fjarr() As String
        Dim dvMaster As DataView
        Dim dvDyn As DataView
        Dim dtDyn As DataTable
        Dim vbmp As Single
        Dim stress As String

        Dim icount As Integer = 0


        Try
            'Evtenor.xls

            Try
                ' The workbook path is built from applicationPath, not from the path entered in
                ' txtimppfad.
                oConnection = New OleDb.OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;" & "data source=" & applicationPath & "/Evtenor.xls;Extended Properties=""Excel 8.0;HDR=No;IMEX=0;"";")
            Catch ex As Exception
                show_msg("Microsoft Excel konnte nicht gestartet werden!", Nothing, True, 48)
                Exit Sub
            End Try

            Try
                oConnection.Open()
            Catch ex As Exception
                show_msg("Microsoft Excel konnte nicht geöffnet werden!", Nothing, True, 48)
                Exit Sub
            End Try

            ReDim dtExcel(1)

            datatableExcel = oConnection.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            ' Whichever table the schema lists first is used; the sheet name is not checked.
            dr = datatableExcel.Rows(0)

            ds = getDataSetFromExcel(txtimppfad.Text, dr("TABLE_NAME"), oConnection, "No")
            If Not ds Is Nothing Then
                dtExcel(0) = ds.Tables(0)
            End If

            'Existiert der Table?
            If (dtExcel(0) Is Nothing) Then
                show_msg("Arbeitsblatt wurde nicht gefunden!", Nothing, True, 48)
                Exit Sub
            End If


        Catch ex As Exception
            show_msg("Fehler in Zeile 4348: " & ex.Message, Nothing, True, 48)
            Exit Sub
        Finally
            If (oConnection IsNot Nothing) Then
                oConnection.Close()
            End If

        End Try

        ' Only the Person columns this import reads or writes are loaded, together with all PersTz
        ' rows.
        dsMult = New clsMultiDS("Select PersNr, ID,Name,GebDat,DatumAnrBeg,Familienzuschlag,Zulage,AnrSVJahre,KuerzErrechnen from Person", "Person", hpr5Conn, False, Nothing, True)

        dsMult.Add("Select * from PersTz", "PersTz", False, Nothing, False)

        dvMaster = dsMult.dataTable("Person").DefaultView
        dtDyn = dsMult.dataTable("PersTz")
        dvDyn = dtDyn.DefaultView

        p = -1
        exist = False
        Dim datatableausExcel As DataTable
        datatableausExcel = dtExcel(0)

        For Each dr In datatableausExcel.Rows
            If glob_break Then
                Exit For
            End If
            Try
                mnr = ""

                ' This uses the same rule as the Barwerte pass: header rows are skipped, and the
                ' first non-numeric row after data ends the loop.
                If IsNumeric(dr(0) & "") Then
                    exist = True
                    p = p + 1
                    pnr = dr(0)
                    Vorname = dr(1)
                    geb = dr(2)
                    ' gebjahr bounds the plausible part-time years below.
                    gebjahr = geb.Year
                    stress = dr(1) & ""


                    dvMaster.RowFilter() = "PersNr=" & pnr & " AND gebdat='" & geb & "'"


                    ' Both zero and several matches end up in the "nicht gefunden" branch.
                    If dvMaster.Count = 1 Then

                        dr1 = dvMaster(0).Row
                        id = dr1("id")

                        ' Only non-empty cells overwrite stored values, so blank columns 3 to 6
                        ' keep what the database already holds.
                        If CStr(dr(3) & "") <> "" Then
                            dr1("DatumAnrBeg") = dr(3) & ""
                        End If

                        If CStr(dr(4) & "") <> "" Then
                            dr1("Familienzuschlag") = dr(4) & ""
                        End If


                        If CStr(dr(6) & "") <> "" Then
                            dr1("AnrSVJahre") = dr(6) & ""
                        End If

                        If CStr(dr(5) & "") <> "" Then
                            dr1("Zulage") = dr(5) & ""
                        End If

                        ' Set for every matched person, whether or not any part-time data follows.
                        dr1("KuerzErrechnen") = True

                        'Teilzeitdaten suchen
                        f = CStr(dr(7) & "").ToString.Replace("(", "")

                        ' Column 7 holds "(Jahr;Faktor)" groups. For example, "(2010;F)(2011;1)"
                        ' becomes the elements "2010|F", "2011|1" and an empty remainder.
                        tzfjarr = Split(f.Replace(";", "|"), ")", -1, CompareMethod.Binary)

                        ' Part-time rows are only rebuilt when plausiTZ accepts the list.
                        ' Otherwise the existing PersTz rows stay as they are.
                        If plausiTZ(p, tzfjarr) Then

                            ReDim tzfarr(UBound(tzfjarr))
                            ReDim tzjarr(UBound(tzfjarr))

                            ' The loop stops one short of UBound, skipping the empty remainder
                            ' left by the final ")".
                            For i As Integer = 0 To UBound(tzfjarr) - 1
                                tzfjarr(i) = Trim(Replace(tzfjarr(i), ")", ""))

                                tmparr = Split(tzfjarr(i), "|", -1, CompareMethod.Binary)

                                ' Each group must have exactly two parts; anything else raises
                                ' error 99.
                                If UBound(tmparr) = 1 Then
                                    fakt = tmparr(1)
                                    jahr = tmparr(0)

                                    ' The year must lie between the birth year and the birth year
                                    ' plus 115, and the factor between 0 and 1. Err.Raise jumps to
                                    ' the row's Catch. The Person fields already set on dr1 are
                                    ' still saved, but no PersTz row of that person is touched.
                                    If jahr < gebjahr Then
                                        Err.Raise(98)
                                    ElseIf jahr > (gebjahr + 115) Then
                                        Err.Raise(98)
                                    ElseIf fakt < 0 Then
                                        Err.Raise(97)
                                    ElseIf fakt > 1 Then
                                        Err.Raise(97)
                                    Else
                                        tzjarr(i) = jahr
                                        tzfarr(i) = fakt
                                    End If
                                Else
                                    Err.Raise(99, "", "")
                                End If

                            Next

                            dvDyn.RowFilter = "PersId=" & id
                            ' Existing rows are deleted backwards because each deletion removes
                            ' the row from the filtered view and shifts the later indices.
                            For i As Integer = dvDyn.Count - 1 To 0 Step -1
                                dvDyn(i).Delete()
                            Next
                            ' The filter is cleared so the view no longer hides rows of other
                            ' persons.
                            dvDyn.RowFilter = ""

                            For i As Integer = 0 To UBound(tzjarr) - 1
                                ' Years with factor 1 are not stored, so only the years that
                                ' differ from a factor of 1 get a PersTz row.
                                If tzfarr(i) <> 1 Then
                                    dr2 = dtDyn.NewRow
                                    dr2("PersId") = id
                                    dr2("Jahr") = tzjarr(i)
                                    dr2("Faktor") = tzfarr(i)
                                    dtDyn.Rows.Add(dr2)
                                End If
                            Next
                        End If

                        txtBSSErgAktualisiert.Text += 1
                    Else
                        ' Only the text from column 1 identifies the row in this message.
                        schreibe_fehler(p, "Evtenor.xls-Person nicht gefunden:  - " & stress)
                        Dim aktcol As Integer
                        aktcol = process_fehler(aktcol)
                    End If

                    txtBSSErgDSGelesen.Text = p + 1
                    Application.DoEvents()
                Else
                    If exist Then
                        Exit For
                    End If
                End If
            Catch ex As Exception
                schreibe_fehler(p, "Fehler: " & ex.Message)
                Dim aktcol As Integer
                aktcol = process_fehler(aktcol)
            End Try
        Next

        ' Person is written before PersTz, so the master changes are saved first.
        dsMult.Update("Person")
        dsMult.Update("PersTz")


    End Sub


End Module

' Imports two values per person from an Excel workbook into the PersDyn table: the
' Versorgungslücke from sheet "Barwerte" and the Anwartschaftsbarwert from sheet
' "Anwartschaftswerte". Each data row is matched to exactly one Person by PersNr and birth date,
' and the matching PersDyn row is updated or created. Excel is driven late-bound through COM. All
' changes are kept in memory and written back with a single Update call at the end. Invalid or
' unmatched rows are reported through schreibe_fehler and are not imported.
Partial Module BSS

#Region "Variablen-Deklarationen"
#End Region
    Private Function importMuensterVersLuecke() As Boolean
        Dim FehlerVorhanden As Integer
        Dim TextFehler As Integer = 0
        Dim aktualisieren As Integer = 1
        Dim nichtVorhandenAktualisieren As Integer = 2
        Dim xlZeile As Integer
        Dim qresult As Single
        ' Excel objects are declared As Object and bound late, so no Excel interop reference is
        ' needed.
        Dim xlApp As Object = Nothing
        Dim WB As Object = Nothing
        Dim WS_HB As Object = Nothing
        ' Becomes True only when this function starts Excel itself. The Finally block then quits
        ' Excel only in that case, so an instance the user already has open is left running.
        Dim wbGeoeffnet As Boolean
        Dim da_zrmv2, da_percv3 As DataView
        Try
            wbGeoeffnet = False
            Try
                ' Reuses a running Excel instance if there is one. If none is running, GetObject
                ' throws, and the empty Catch leaves xlApp as Nothing.
                xlApp = GetObject(, "Excel.Application")
            Catch ex As Exception
            End Try
            If xlApp Is Nothing Then
                wbGeoeffnet = True
                xlApp = CreateObject("Excel.Application")
            End If
            If xlApp Is Nothing Then
                Call PrAllg.show_msg("Microsoft Excel ist nicht vorhanden", Nothing, True, MsgBoxStyle.Exclamation)
                Return False
            End If
            ' The path comes from the form's import path text box. Nothing is passed for
            ' UpdateLinks.
            WB = xlApp.Workbooks.Open(txtimppfad.Text, Nothing)
            WS_HB = WB.Worksheets("Barwerte")

            ' Skips the header block: data starts at the first row whose column 1 holds a number.
            xlZeile = 1
            Do While Not IsNumeric(WS_HB.Cells(xlZeile, 1).Value())
                xlZeile = xlZeile + 1
                System.Windows.Forms.Application.DoEvents()
            Loop
            ' Loads the person key columns and all PersDyn rows into one container. The two
            ' DataViews below filter it in memory instead of querying the database per row.
            Dim mdperc As clsMultiDS = New clsMultiDS("Select PersNr, ID,Name,GebDat,PersonenGruppe from Person", "Person", GlobalVars.hpr5Conn, False, Nothing, True)
            mdperc.Add("Select * from PersDyn", "PersDyn", False, Nothing, False)
            da_percv3 = mdperc.DataTable("Person").DefaultView
            da_zrmv2 = mdperc.DataTable("PersDyn").DefaultView

            Dim id As Long
            Dim personengruppe As String
            Dim personennr As Long
            Dim publicname As String
            Dim geburtsdatum As Date
            ' Reads rows until column 1 is no longer numeric, so the first empty or text cell ends
            ' the import of this sheet.
            Do While IsNumeric(WS_HB.Cells(xlZeile, 1).Value)
                ' Appending "" turns an empty cell value into a string before conversion.
                personennr = CType(WS_HB.Cells(xlZeile, 1).Value & "", Long)
                publicname = CType(WS_HB.Cells(xlZeile, 2).Value & "", String)

                'Testen, ob die Eingabewerte korrekt eingegeben sind
                If Not IsNumeric(WS_HB.Cells(xlZeile, 18).Value & "") Then
                    Call schreibe_fehler(TextFehler, "Versorgungslücke falsch: " & personennr & " - " & publicname)
                    FehlerVorhanden = process_fehler(FehlerVorhanden)
                ElseIf Not IsDate(WS_HB.Cells(xlZeile, 5).Value & "") Then
                    Call schreibe_fehler(TextFehler, "Geburtsdatum falsch: " & personennr & " - " & publicname)
                    FehlerVorhanden = process_fehler(FehlerVorhanden)
                Else
                    qresult = WS_HB.Cells(xlZeile, 18).Value   'Versorgungslücke
                    geburtsdatum = WS_HB.Cells(xlZeile, 5).Value
                    ' The birth date is turned into text by the current culture, e.g. "PersNr=4711
                    ' AND gebdat='<date text>'". It must compare equal to the stored gebdat for a
                    ' match.
                    da_percv3.RowFilter = "PersNr=" & personennr & " AND gebdat='" & geburtsdatum & "'"

                    ' Only a unique match is imported. Zero or several matches go to the error
                    ' branch below.
                    If da_percv3.Count = 1 Then
                        id = CType(da_percv3.Item(0)("id"), Long)
                        personengruppe = CType(da_percv3.Item(0)("personenGruppe"), String)
                        da_zrmv2.RowFilter = "PersId=" & id

                        Dim cntr As Integer = da_zrmv2.Count
                        Dim dr As DataRow
                        ' If no PersDyn row exists for this person, a new one is added to the
                        ' table before PersId is set. Update later inserts it.
                        If cntr = 0 Then
                            dr = mdperc.DataTable("PersDyn").NewRow()
                            mdperc.DataTable("PersDyn").Rows.Add(dr)
                            dr.Item("PersId") = id
                        Else
                            dr = da_zrmv2.Item(0).Row
                        End If
                        Select Case personengruppe
                            Case "Aktive(r)", "ehem. Aktive(r)"
                                dr.Item("ArWert") = qresult
                            Case Else
                                dr.Item("ArWert") = qresult
                        End Select
                        'Daten auf dem Formular übertragen
                        txtBSSErgAktualisiert.Text = CType(txtBSSErgAktualisiert.Text, Double) + 1
                    Else
                        If da_percv3.Count > 1 Then
                            Call schreibe_fehler(TextFehler, "Person " & da_percv3.Count & " mal gefunden: " & personennr & " - " & publicname)
                        Else
                            Call schreibe_fehler(TextFehler, "Person nicht gefunden: " & personennr & " - " & publicname)
                        End If
                        FehlerVorhanden = process_fehler(FehlerVorhanden)
                    End If
                End If
                xlZeile = xlZeile + 1
                ' A user break jumps to ExitSub, so rows imported so far are still saved.
                If GlobalVars.glob_break Then GoTo ExitSub
                System.Windows.Forms.Application.DoEvents()
            Loop
            'Anwartschaftswerte korrigieren
            '**************************************
            WS_HB = WB.Worksheets("Anwartschaftswerte")

            xlZeile = 1
            Do While Not IsNumeric(WS_HB.Cells(xlZeile, 1).Value())
                xlZeile = xlZeile + 1
                System.Windows.Forms.Application.DoEvents()
            Loop
            Do While IsNumeric(WS_HB.Cells(xlZeile, 1).Value)
                personennr = WS_HB.Cells(xlZeile, 1).Value
                publicname = WS_HB.Cells(xlZeile, 2).Value
                ' Here column 15 holds the value. The birth date is again checked in column 5.
                If Not IsNumeric(WS_HB.Cells(xlZeile, 15).Value & "") Then
                    Call schreibe_fehler(TextFehler, "Anwartschaftsbarwert falsch: " & personennr & " - " & publicname)
                    FehlerVorhanden = process_fehler(FehlerVorhanden)
                ElseIf Not IsDate(WS_HB.Cells(xlZeile, 5).Value & "") Then
                    Call schreibe_fehler(TextFehler, "Geburtsdatum falsch: " & personennr & " - " & publicname)
                    FehlerVorhanden = process_fehler(FehlerVorhanden)
                Else
                qresult = WS_HB.Cells(xlZeile, 15).Value   'Anwartschaftsbarwert
                geburtsdatum = WS_HB.Cells(xlZeile, 5).Value
                da_percv3.RowFilter = "PersNr=" & personennr & " AND gebdat='" & geburtsdatum & "'"

                If da_percv3.Count = 1 Then
                    id = CType(da_percv3.Item(0)("id"), Long)
                    personengruppe = CType(da_percv3.Item(0)("personenGruppe"), String)
                    da_zrmv2.RowFilter = "PersId=" & id

                    Dim cntr As Integer = da_zrmv2.Count
                    Dim dr As DataRow
                    If cntr = 0 Then
                        dr = mdperc.DataTable("PersDyn").NewRow()
                        mdperc.DataTable("PersDyn").Rows.Add(dr)
                        dr.Item("PersId") = id
                    Else
                        dr = da_zrmv2.Item(0).Row
                    End If
                    Select Case personengruppe
                        Case "Aktive(r)", "ehem. Aktive(r)"
                            dr.Item("ArWert") = qresult
                        Case Else
                            dr.Item("ArWert") = qresult
                    End Select
                    'Daten auf dem Formular übertragen
                    txtBSSErgAktualisiert.Text = CType(txtBSSErgAktualisiert.Text, Double) + 1
                ElseIf da_percv3.Count > 1 Then
                    Call schreibe_fehler(TextFehler, "Person " & da_percv3.Count & " mal gefunden: " & personennr & " - " & publicname)
                Else
                    Call schreibe_fehler(TextFehler, "Person nicht gefunden: " & personennr & " - " & publicname)
                End If
                End If
                xlZeile = xlZeile + 1
                If GlobalVars.glob_break Then GoTo ExitSub
                System.Windows.Forms.Application.DoEvents()
            Loop
ExitSub:
            ' Writes all new and changed PersDyn rows in one step. It runs both after normal
            ' completion and after a break.
            mdperc.Update("PersDyn")
            Return True
        Catch ex As Exception
            ' After an error the function reaches End Function without Return, so it yields False,
            ' and nothing is written to PersDyn.
            MsgBox(ex.Message)
        Finally
            If Not WS_HB Is Nothing Then
                WS_HB = Nothing
            End If
            If Not WB Is Nothing Then
                ' The workbook is always closed without saving. The import only reads from it.
                WB.Close(SaveChanges:=False)
                WB = Nothing
            End If
            If Not xlApp Is Nothing Then
                If wbGeoeffnet Then xlApp.Quit()
                xlApp = Nothing
            End If
        End Try
    End Function

End Module

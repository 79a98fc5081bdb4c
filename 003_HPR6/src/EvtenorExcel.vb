''' <summary>
''' Fills an Excel template with person data from a database and reports progress through a
''' BackgroundWorker. The constructor opens the workbook through COM late binding.
''' loadAvailablePersonsFromExcel reads person numbers and names from sheet 1 into a dictionary
''' keyed by person number. loadPersonsFromDatabase then matches database rows against that
''' dictionary, adds unknown persons when all_selected is set, and fills in category, results,
''' comment and leaving date; findOldPeople gives still-unclassified persons "NV", and
''' writeDataToExcel writes the values back before close saves and quits. The shared hasError flag,
''' set by an exception, a consistency check or stopActions, makes each later load, classify or
''' write step do nothing.
''' </summary>
Public Class EvtenorExcel
    ''' <summary>
    ''' Rows 11 to 1200 hold persons already in the template, and rows 1200 to 1400 are the area for
    ''' persons added from the database. The value also seeds newRowCounter and decides in
    ''' writeDataToExcel whether number and name are written.
    ''' </summary>
    Const BORDER_NEW_PERSONS = 1200


    ''' <summary>
    ''' 1-based column numbers on sheet 1: 7 holds the person number, 8 the name, 9 the change date,
    ''' 10 the comment, 12 the category and 18 the result.
    ''' </summary>
    Const EXCEL_NO_CELL_NUMBER = 7
    Const EXCEL_NAME_CELL_NUMBER = 8
    Const EXCEL_CHANGE_CELL_NUMBER = 9
    Const EXCEL_COMMENT_CELL_NUMBER = 10
    Const EXCEL_CATEGORY_CELL_NUMBER = 12
    Const EXCEL_RESULT_CELL_NUMBER = 18

    Dim app As Object
    Dim templateExcel As Object
    Dim aktConn As clsConn
    Dim mandanten As String
    Dim bw As Boolean
    Dim bg As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Keyed by the trimmed person number; every step reads or updates this one dictionary, so the
    ''' steps must run in order.
    ''' </summary>
    Dim persons As New Dictionary(Of String, Person)
    Dim personsnew As New Dictionary(Of String, Person)
    ''' <summary>
    ''' Maps a mandant id to a fixed category that overrides the rules in getCategory; the
    ''' constructor replaces it with the caller's dictionary.
    ''' </summary>
    Dim mc As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Next sheet row for a person added from the database: the first addition gets row 1200, the
    ''' next 1201.
    ''' </summary>
    Dim newRowCounter As Integer = BORDER_NEW_PERSONS
    Dim hasError As Boolean = False
    Dim message As String = ""
    ''' <summary>
    ''' Counters for the summary in close: anzb is the number of rows in the Person query, anzeup
    ''' counts matched persons and anzeneu counts added ones.
    ''' </summary>
    Dim anzb As Integer
    Dim anzeup As Integer
    Dim anzeneu As Integer

    Public Sub New(template As String, conn As clsConn, bg As System.ComponentModel.BackgroundWorker, barwert As Boolean, mandanten As String, mc As Dictionary(Of Integer, String))

        Try
            ' bg is assigned first so that writeException can report a failure in any of the
            ' following steps.
            Me.bg = bg
            app = CreateObject("Excel.Application")
            templateExcel = app.Workbooks.Open(template)
            aktConn = hpr5Conn
            bw = barwert
            aktConn = conn
            Me.mandanten = mandanten
            Me.mc = mc


            anzb = 0
            anzeneu = 0
            anzeup = 0

            hasError = False

        Catch ex As Exception
            writeException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A duplicate person number keeps only the last row read, because a later row overwrites the
    ''' dictionary entry. When all_selected is False, the new-person area is read like the main
    ''' area. When all_selected is True, that area must be empty, otherwise hasError is set.
    ''' </summary>
    Public Sub loadAvailablePersonsFromExcel(all_selected As Boolean)
        If Not hasError Then
            Try
                Dim row As Integer = 11
                Dim persNo, persName
                Dim pers As Person

                Do

                    persNo = templateExcel.Sheets(1).cells(row, EXCEL_NO_CELL_NUMBER).value
                    persName = templateExcel.Sheets(1).cells(row, EXCEL_NAME_CELL_NUMBER).value

                    ' Excel returns Nothing for an empty cell; a row is taken only if both number
                    ' and name are non-empty after trimming.
                    If Not persNo Is Nothing And Not persName Is Nothing Then
                        If Not persNo.ToString().Trim.Equals("") And Not persName.ToString().Trim.Equals("") Then
                            pers = New Person
                            pers.persNr = persNo.ToString().Trim
                            pers.name = persName.ToString().Trim
                            pers.row = row

                            If Not persons.ContainsKey(pers.persNr) Then
                                persons.Add(pers.persNr, pers)
                            Else
                                persons(pers.persNr) = pers
                            End If
                        End If
                    End If
                    ' Progress is row relative to 1200, so row 600 reports 50 percent.
                    writeMessage("Personen aus Excel einlesen!", row, BORDER_NEW_PERSONS)
                    ' Checking hasError on each row lets stopActions end the scan after the
                    ' current row.
                    If hasError Then Exit Do
                    row += 1
                Loop While row <= BORDER_NEW_PERSONS


                If all_selected = False Then

                    Dim persNoNew, persNameNew
                    Dim rownew As Integer = BORDER_NEW_PERSONS
                    Dim pers_new As Person

                    Do

                        persNoNew = templateExcel.Sheets(1).cells(rownew, EXCEL_NO_CELL_NUMBER).value
                        persNameNew = templateExcel.Sheets(1).cells(rownew, EXCEL_NAME_CELL_NUMBER).value

                        If Not persNoNew Is Nothing And Not persNameNew Is Nothing Then
                            If Not persNoNew.ToString().Trim.Equals("") And Not persNameNew.ToString().Trim.Equals("") Then
                                pers_new = New Person
                                pers_new.persNr = persNoNew.ToString().Trim
                                pers_new.name = persNameNew.ToString().Trim
                                pers_new.row = rownew

                                If Not persons.ContainsKey(pers_new.persNr) Then
                                    persons.Add(pers_new.persNr, pers_new)
                                Else
                                    persons(pers_new.persNr) = pers_new
                                End If
                            End If
                        End If
                        writeMessage("Personen aus Excel einlesen!", rownew, 1400)

                        If hasError Then Exit Sub

                        rownew += 1
                    Loop While rownew <= 1400

                Else

                    Dim persNoNew, persNameNew
                    Dim rownew As Integer = BORDER_NEW_PERSONS
                    Dim pers_new As Person

                    Do

                        persNoNew = templateExcel.Sheets(1).cells(rownew, EXCEL_NO_CELL_NUMBER).value
                        persNameNew = templateExcel.Sheets(1).cells(rownew, EXCEL_NAME_CELL_NUMBER).value

                        ' Unlike the reading loop, no trimming happens here, so a cell holding
                        ' only spaces also counts as filled and stops the run.
                        If Not persNoNew Is Nothing And Not persNameNew Is Nothing Then

                            MsgBox("Bitte zuerst den Bereich neuer Personen im Excel leeren!")
                            hasError = True
                            Exit Do

                        End If
                        rownew += 1
                    Loop While rownew <= 1400

                End If

            Catch ex As Exception
                writeException(ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Persons are matched to Excel entries by PersNr only. A database person missing from the
    ''' dictionary is either added, when all_selected is True, or ends the run with hasError set.
    ''' Every matched or added person is then given category, results, comment and possibly a change
    ''' date.
    ''' </summary>
    Public Sub loadPersonsFromDatabase(auswertungsjahr As Integer, all_selected As Boolean)
        Dim addToList As Boolean = False
        If Not hasError Then
            Try
                Dim ds As clsMultiDS
                Dim i As Integer = 1
                Dim mandantname As String = ""

                ' mandanten is inserted verbatim as the WHERE condition, so the caller must pass a
                ' complete SQL condition.
                ds = New clsMultiDS("SELECT * FROM Person WHERE " & mandanten, "Person", aktConn)

                anzb = ds.DataTable("Person").Rows.Count

                ds.Add("SELECT * FROM PersErg", "PersErg")
                ds.Add("select * from mandant", "Mandant")

                Dim dvE As DataView = ds.DataTable("PersErg").DefaultView


                For Each r As DataRow In ds.DataTable("Person").Rows
                    Dim persnr As String = "" & r("PersNr").ToString().Trim
                    Dim name As String = "" & r("Name").ToString().Trim
                    Dim versart As String = "" & r("Versorgungsart").ToString().Trim
                    Dim persGr As String = "" & r("Personengruppe").ToString().Trim
                    Dim kommentar As String = "" & r("Bemerkungen").ToString().Trim
                    ' A default Date equals Nothing in Visual Basic and serves as the marker for
                    ' no leaving date, tested later here and in writeDataToExcel.
                    Dim datumAbgang As Date = New Date

                    If Not r("DatumAbgang") Is System.DBNull.Value Then
                        ' Only persons with Versorgungsart "Beamtenversorgung" and group "ehem.
                        ' Aktive(r)" keep their leaving date.
                        If versart = "Beamtenversorgung" AndAlso persGr = "ehem. Aktive(r)" Then
                            datumAbgang = CDate(r("DatumAbgang"))
                        End If
                    End If

                    If Not persons.ContainsKey(persnr) Then

                        If all_selected = True Then
                            addToList = True
                        Else
                            MsgBox("ungleiche Bestände, kein Update möglich")
                            hasError = True
                            addToList = False
                            ' Leaving the loop keeps any persons already added earlier in this
                            ' loop.
                            Exit For
                        End If
                    Else
                        addToList = False
                    End If

                    If addToList = True Then
                        Dim p As New Person
                        p.persNr = persnr
                        p.name = name
                        p.row = newRowCounter
                        p.auswahl = True
                        newRowCounter += 1
                        persons.Add(persnr, p)
                        anzeneu += 1
                    Else
                        anzeup += 1
                    End If
                    Dim dvM As DataView = ds.DataTable("Mandant").DefaultView
                    ' The filter text is built from the row's MID, for example "id = 5". Exactly
                    ' one match yields the mandant name; otherwise the name stays empty, which
                    ' only affects the "verstorben" test in getCategory.
                    dvM.RowFilter = "id = " & r("MID")
                    If dvM.Count = 1 Then
                        mandantname = dvM(0)("Mandantname")
                    Else
                        mandantname = ""
                    End If
                    persons(persnr).typ = getCategory(versart, persGr, CInt(r("MID")), r, mandantname)

                    ' Only the first matching PersErg row is used; with no match both results are
                    ' set to 0.
                    dvE.RowFilter = "PersId = " & r("id").ToString
                    If dvE.Count > 0 Then
                        persons(persnr).ergebnis_bw = dvE(0)("ErgBarwertVorsorge")
                        persons(persnr).ergebnis_tw = dvE(0)("ErgTeilwertVorsorge")
                    Else
                        persons(persnr).ergebnis_bw = 0
                        persons(persnr).ergebnis_tw = 0
                    End If

                    persons(persnr).kommentar = kommentar

                    ' A leaving year earlier than auswertungsjahr leaves wechsel at its default,
                    ' so no change date is written for that person.
                    If Not datumAbgang = Nothing Then
                        If Year(datumAbgang) >= auswertungsjahr Then
                            persons(persnr).wechsel = datumAbgang
                        End If
                    End If

                    ' Marks every database person for writing; persons found only in Excel keep
                    ' auswahl False and are written only when all_selected is True.
                    persons(persnr).auswahl = True

                    writeMessage("Personen aus Datenbank einlesen!", i, ds.DataTable("Person").Rows.Count)
                    i += 1

                    If hasError Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
                writeException(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A mapping in mc for the mandant id wins outright. Otherwise civil-service persons get W, A
    ''' or V by group, replaced by NV when the mandant name contains "verstorben" in any case; all
    ''' others get O if active, else E. Example: "Beamtenversorgung", "Aktive(r)", mandant
    ''' "Verstorbene" gives A, then NV.
    ''' </summary>
    Private Function getCategory(versArt As String, persGr As String, mid As Integer, persrow As DataRow, mandantname As String) As String
        Dim ret As String = ""

        If mc.ContainsKey(mid) Then
            ret = mc(mid)
        Else
            If versArt = "Beamtenversorgung" Then
                Select Case persGr
                    Case "ehem. Aktive(r)"
                        ret = "W"
                    Case "Aktive(r)"
                        ret = "A"
                    Case Else
                        ret = "V"
                End Select
                If mandantname.ToLower.Contains("verstorben") = True Then
                    ret = "NV"
                End If
            Else
                If persGr = "Aktive(r)" Then
                    ret = "O"
                Else
                    ret = "E"
                End If
            End If

        End If

        Return ret
    End Function

    ''' <summary>
    ''' Must run after loadPersonsFromDatabase: persons it did not classify, such as Excel rows with
    ''' no database record, still have an empty typ and become "NV".
    ''' </summary>
    Public Sub findOldPeople()
        If Not hasError Then
            Try
                Dim i As Integer = 1
                For Each key As String In persons.Keys
                    If persons(key).typ.Trim = "" Then
                        persons(key).typ = "NV"
                    End If
                    writeMessage("Nicht vorhandene Leute ermitteln!", i, persons.Count)
                    i += 1
                    If hasError Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
                writeException(ex)
            End Try
        End If
    End Sub

    Public Sub writeDataToExcel(all_selected As Boolean)
        If Not hasError Then
            Try
                Dim i As Integer = 1


                For Each p As Person In persons.Values

                    If all_selected = True Or p.auswahl = True Then


                        ' Rows below 1200 already show number and name in the template, so only
                        ' added rows get them written.
                        If p.row >= BORDER_NEW_PERSONS Then
                            templateExcel.Sheets(1).cells(p.row, EXCEL_NO_CELL_NUMBER).value = p.persNr
                            templateExcel.Sheets(1).cells(p.row, EXCEL_NAME_CELL_NUMBER).value = p.name
                        End If

                        templateExcel.Sheets(1).cells(p.row, EXCEL_CATEGORY_CELL_NUMBER).value = p.typ
                        ' bw picks which result goes into the result column: the Barwert value
                        ' when True, otherwise the Teilwert value.
                        If bw = True Then
                            templateExcel.Sheets(1).cells(p.row, EXCEL_RESULT_CELL_NUMBER).value = p.ergebnis_bw
                        Else
                            templateExcel.Sheets(1).cells(p.row, EXCEL_RESULT_CELL_NUMBER).value = p.ergebnis_tw
                        End If


                        If p.wechsel <> Nothing Then
                            templateExcel.Sheets(1).cells(p.row, EXCEL_CHANGE_CELL_NUMBER).value = p.wechsel

                        End If
                        ' The comment is always written, so an empty database remark clears the
                        ' cell.
                        templateExcel.Sheets(1).cells(p.row, EXCEL_COMMENT_CELL_NUMBER).value = p.kommentar

                        writeMessage("Daten in Excel schreiben!", i, persons.Count)
                        i += 1

                        If hasError Then
                            Exit For
                        End If

                    End If

                Next
            Catch ex As Exception
                writeException(ex)
            End Try
        End If
    End Sub

    Public Function getMessage() As String
        Return message
    End Function

    ''' <summary>
    ''' Saves the template file in place and quits Excel; this runs regardless of hasError, and the
    ''' summary is reported at 100 percent.
    ''' </summary>
    Public Sub close()
        templateExcel.Close(SaveChanges:=True)
        app.Quit()
        writeMessage("Vorgang abgeschlossen. " & anzb & " Personen aus Bestand, " & anzeup & " aktualsiert " & anzeneu & " hinzugefügt", 100, 100)

    End Sub

    ''' <summary>
    ''' Each running loop checks hasError per item, so the current step stops after its current item
    ''' and all later steps are skipped.
    ''' </summary>
    Public Sub stopActions()
        hasError = True
    End Sub

    ''' <summary>
    ''' Reports progress 0 with the exception text and sets hasError, which makes every later step
    ''' skip its work.
    ''' </summary>
    Private Sub writeException(ex As Exception)
        message = "Ausnahme: " & ex.Message
        bg.ReportProgress(0)

        hasError = True
    End Sub

    ''' <summary>
    ''' The percentage is value divided by one hundredth of max: value 45 with max 90 gives a step
    ''' length of 0.9 and 50 percent, and row 1200 against 1400 gives 86.
    ''' </summary>
    Private Sub writeMessage(text As String, value As Integer, max As Integer)
        message = text

        Dim steplen As Double = max / 100

        bg.ReportProgress(CInt(value / steplen))


    End Sub


    ''' <summary>
    ''' One person's data for a single sheet row: row is the sheet row, a default wechsel means no
    ''' change date, and auswahl starts False.
    ''' </summary>
    Class Person
        Public persNr As String = ""
        Public name As String = ""
        Public row As Integer = 0
        Public wechsel As Date
        Public kommentar As String = ""
        Public typ As String = ""
        Public ergebnis_bw As Double = 0.0
        Public ergebnis_tw As Double = 0.0
        Public auswahl As Boolean
    End Class
End Class

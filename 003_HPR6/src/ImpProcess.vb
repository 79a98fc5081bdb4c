' Runs a file import on a BackgroundWorker. DoWork opens a delimited text file or an Excel sheet
' and turns each data row into a dictionary keyed by its heading. It then maps those values onto
' the schema's fields and saves Mandant, Person and further tables row by row through
' ImportExport. Progress goes to the form through ReportProgress, whose user state is either a
' number that resets the bar's maximum or a Result whose counters fill the form's text boxes. The
' completion handler can compute vectors, then shows the final counts and the messages collected
' in msgs.
Imports System.ComponentModel

Public Class ImpProcess
    Inherits BackgroundWorker

    Public Shared lastKey As String = ""

    'Ablauflogik:
    'Einlesen der schema-Einstellung
    'Einlesen der Textdatei in data
    'Lesen der Überschrift als einzelne Felder
    'Zerlegen jeder einzelnen Zeile in Standard-Arrays
    'Einlesen der Zielfelder und zuordnen der Werte für jede neue Datenzeile
    'Speichern von Mandant, Person und weiteren Tabellen
    '-------------------------------------------------------------
    Dim schema As ImpExpSchema
    Dim customSchema As CustomSchema
    Dim frm As frmImpExp
    Dim ds As DataSet
    Dim stream As IO.StreamReader
    ''' <summary>
    ''' Filled in the constructor and passed unchanged to loadOrSaveForeignTables for every row that
    ''' has a saved person.
    ''' </summary>
    Dim keys As New Dictionary(Of String, String)
    ''' <summary>
    ''' Column numbers taken from the processor in the constructor. Each one present in a row is
    ''' handed to addItem and, after the person is saved, to the processor's update calls.
    ''' </summary>
    Dim excluded As New List(Of Integer)
    Dim processor As New ImpExpProcessor
    Dim isCustom As Boolean
    ''' <summary>
    ''' Messages for the log grid: the key is the row count starting at 2 for row errors, 1 for file
    ''' errors and -1 for Excel read errors. Add throws on a repeated key, so each key may be added
    ''' only once per run.
    ''' </summary>
    Dim msgs As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Seconds already shown in the form's time box at construction. The displayed time is this
    ''' value plus the seconds elapsed since the Result was created.
    ''' </summary>
    Dim timeToConvert As Double

    ''' <summary>
    ''' Counters of one run, passed to the UI as ReportProgress user state and as e.Result. start is
    ''' the creation time in Unix milliseconds and is the base of the elapsed-time display.
    ''' </summary>
    Public Class Result
        Public gelesen As Integer
        Public fehlerfrei As Integer
        Public fehlerhaft As Integer
        Public erstellt As Integer
        Public aktualisiert As Integer
        Public ungueltig As Integer
        Public start As Long

        Public Sub New(ByVal gelesen As Integer, ByVal fehlerfrei As Integer, ByVal fehlerhaft As Integer,
                       ByVal erstellt As Integer, ByVal aktualisiert As Integer, ByVal ungueltig As Integer)
            start = DateTimeOffset.UtcNow.ToUnixTimeMilliseconds
            Me.gelesen = gelesen
            Me.fehlerfrei = fehlerfrei
            Me.fehlerhaft = fehlerhaft
        End Sub
    End Class

    Public Sub New(ByVal schema As ImpExpSchema, ByVal frm As frmImpExp)
        ' excluded comes from the processor created by the field initializer, before DoWork
        ' replaces processor with a fresh instance.
        excluded = processor.getList
        Me.schema = schema
        If TypeOf Me.schema Is CustomSchema Then
            isCustom = True
            customSchema = Me.schema
        Else
            isCustom = False
            customSchema = Nothing
        End If
        Me.frm = frm
        timeToConvert = Me.frm.txtImpExpTime.Text
        ' Without this, the ReportProgress calls from DoWork would throw instead of raising
        ' ProgressChanged.
        Me.WorkerReportsProgress = True
        keys.Add("TZ", "PersTZ")
        keys.Add("JUB", "PersJub")
    End Sub


    ''' <summary>
    ''' Runs on the worker thread. It reads every row first, closes the file, builds saveData, then
    ''' saves row by row while reporting progress. The Result put into e.Result is read by finish.
    ''' </summary>
    Protected Sub import(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles Me.DoWork
        msgs.Clear()
        ' A numeric user state makes update set the bar's maximum to 100 and reset its value to 0.
        ReportProgress(0, 100)
        processor = New ImpExpProcessor
        Dim data As List(Of Dictionary(Of String, String))
        Dim saveData As New ImpExpFeldCollection
        Dim treffer As List(Of Integer)
        Dim res As New Result(0, 0, 0, 0, 0, 0)
        data = New List(Of Dictionary(Of String, String))

        ' A file that cannot be opened ends the run before any database work, and e.Result holds
        ' the empty counts.
        Try
            openFile()
        Catch ex As Exception
            msgs.Add(1, ex.Message)
            writeLog(ex.Message, True, ToolTipIcon.Error)
            ReportProgress(100, ex.Message)
            e.Result = res
            Exit Sub
        End Try

        Try
            ' If reading throws, data keeps the empty list assigned above, and Finally still
            ' closes the file.
            data = writeLine(res)
        Catch ex As Exception
            msgs.Add(1, ex.Message)
            writeLog(ex.Message, True, ToolTipIcon.Error)
        Finally
            closeFile()
        End Try

        saveData = New ImpExpFeldCollection
        Dim count As Integer = 2
        ' Number of rows between Result reports, about a 23rd of the data. The Double quotient is
        ' rounded on assignment. For example, 100 rows give 4.35, so 4, and a report whenever
        ' count is divisible by 4. Fewer than 12 rows give 0 and a report after every row.
        Dim diff As Integer = data.Count / 23

        'Werte aus Input in _save setzen
        ImportExport.initLoeschlogik(schema)
        ' Each input row becomes one row of saveData. A schema field is taken only when the row
        ' has a key of the form Tabelle.Name, such as Mandant.Mitglied. A failing addItem is
        ' printed to the console and skips just that field.
        For Each zeile In data
            saveData.newRow()
            For Each f In schema.Felder
                Try
                    Dim key = f.Tabelle & "." & f.Name
                    If zeile.ContainsKey(key) Then
                        saveData.addItem(f, zeile(f.Tabelle & "." & f.Name), excluded)
                    End If
                Catch ex1 As Exception
                    Console.WriteLine(ex1.Message)
                End Try
            Next
            ' Each row with a Mandant.Mitglied value is also passed to importLoeschlogik, after
            ' initLoeschlogik was called once for the schema.
            If zeile.ContainsKey("Mandant.Mitglied") Then ImportExport.importLoeschlogik(schema, zeile("Mandant.Mitglied"))
        Next

        saveData.newRow()
        ReportProgress(10)
        treffer = New List(Of Integer)
        ImportExport.getData(True)
        ' Rows without Mandant.Mitglied are counted invalid and skipped. Otherwise the Mandant is
        ' loaded or saved first and its id feeds loadOrSavePerson. Only a person id other than 0
        ' and -1 leads on to the foreign tables and the processor update.
        For i As Integer = 0 To saveData.length - 1
            Try
                If Not saveData.has(i, "Mandant.Mitglied") Then
                    msgs.Add(count, "Mitglied fehlt!")
                    res.ungueltig += 1
                    Continue For
                End If

                'save mandant
                Dim mid As Integer = ImportExport.loadOrSaveMandant(saveData, i, schema)
                If Not treffer.Contains(mid) Then treffer.Add(mid)

                'save person
                Dim pid As Integer = ImportExport.loadOrSavePerson(saveData, i, mid, schema, res)

                'other tables
                If pid <> -1 And pid <> 0 Then
                    ImportExport.loadOrSaveForeignTables(saveData, i, excluded, keys, pid, schema)
                    'map intermediate data import/export
                    processor.getDB(pid)
                    ' For every excluded column present in the row, the record loaded by getDB
                    ' receives the value through all three update calls, followed by one save per
                    ' person.
                    For Each ex As Integer In excluded
                        If saveData.has(i, ex) Then
                            processor.updateTZ(ex, saveData.getItem(i, ex))
                            processor.updateJub(ex, saveData.getItem(i, ex))
                            processor.updateVek(ex, saveData.getItem(i, ex))
                        End If
                    Next
                    processor.save()
                Else
                    ' Without a usable person id, a row that still carries Person.PersNr is not
                    ' counted as invalid.
                    If Not saveData.has(i, "Person.PersNr") Then
                        msgs.Add(count, "Personendaten fehlerhaft!")
                        res.ungueltig += 1
                        Continue For
                    End If
                End If
            Catch ex As Exception
                ' An exception from any save call marks only this row invalid, and the loop goes
                ' on with the next row.
                msgs.Add(count, ex.Message)
                writeLog(ex.Message, False, ToolTipIcon.Error)
                res.ungueltig += 1
            Finally
                ' Finally also runs after Continue For, so skipped rows advance count here too.
                count += 1
                ' The zero check is needed because Integer Mod by zero throws.
                If diff <> 0 Then
                    If count Mod diff = 0 Then ReportProgress(0, res)
                Else
                    ReportProgress(0, res)
                End If
            End Try
            ' The cancel flag is a shared field of the form, checked after each row.
            ' updateSequence still runs after an early exit.
            If frmImpExp.IS_CANCELLED Then Exit For
        Next
        ImportExport.updateSequence()
        e.Result = res
    End Sub

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call. A Result updates the counters, a numeric
    ''' user state sets the maximum, and otherwise the percentage becomes the bar value if it does
    ''' not exceed the maximum.
    ''' </summary>
    Protected Sub update(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles Me.ProgressChanged
        Try
            If TypeOf e.UserState Is Result Then
                Dim res As Result = e.UserState
                frm.txtImpExpGelesen.Text = res.gelesen
                frm.txtImpExpFehlerfrei.Text = res.fehlerfrei
                frm.txtImpExpFehlerhaft.Text = res.fehlerhaft

                frm.txtImpExpErstellt.Text = res.erstellt
                frm.txtImpExpAktualisiert.Text = res.aktualisiert
                frm.txtImpExpUngueltig.Text = res.ungueltig
                ' For example, 12 seconds shown at start plus 3500 ms since res.start displays
                ' 15.5.
                frm.txtImpExpTime.Text = "" & (timeToConvert + ((DateTimeOffset.UtcNow.ToUnixTimeMilliseconds - res.start) / 1000))
                ' Each Result report moves the bar 4 steps, capped at the maximum. For example,
                ' from 10 with a maximum of 100, the bar is full after 23 reports.
                If frm.pbImportExport.Maximum > frm.pbImportExport.Value Then
                    frm.pbImportExport.Value = Math.Min(frm.pbImportExport.Maximum, frm.pbImportExport.Value + 4)
                End If
            ElseIf IsNumeric(e.UserState & "") Then
                frm.pbImportExport.Maximum = e.UserState
                frm.pbImportExport.Value = 0
            ElseIf e.ProgressPercentage <= frm.pbImportExport.Maximum Then
                frm.pbImportExport.Value = e.ProgressPercentage
            End If
            Application.DoEvents()
        Catch ex As Exception
            writeLog(ex.Message, True, ToolTipIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends. Vectors are computed first, then the form is
    ''' re-enabled and the final counts and all collected messages are shown. Reading e.Result
    ''' throws if DoWork itself threw, and the Catch logs that.
    ''' </summary>
    Protected Sub finish(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles Me.RunWorkerCompleted
        Try
            berechneVektoren()
            frm.enDis(True)
            Dim res As Result = e.Result
            frm.txtImpExpGelesen.Text = res.gelesen
            frm.txtImpExpFehlerfrei.Text = res.fehlerfrei
            frm.txtImpExpFehlerhaft.Text = res.fehlerhaft

            frm.txtImpExpErstellt.Text = res.erstellt
            frm.txtImpExpAktualisiert.Text = res.aktualisiert
            frm.txtImpExpUngueltig.Text = res.ungueltig
            frm.txtImpExpTime.Text = "" & (timeToConvert + ((DateTimeOffset.UtcNow.ToUnixTimeMilliseconds - res.start) / 1000))
            ' The grid is rebuilt from msgs, with one row per key and the key as the row number.
            frm.grdImpExpLog.Rows.Clear()
            For Each k In msgs.Keys
                frm.grdImpExpLog.Rows.Add(k, msgs(k))
            Next
            frm.pbImportExport.Value = frm.pbImportExport.Maximum
            frm.lblImpExpState.Text = ""
            frm.cmdImExpCancel.Visible = False
            writeLog("Es wurden " & res.gelesen & " Zeilen gelesen und davon wurden " & res.erstellt & " erstellt und " & res.aktualisiert & " aktualisiert!", True, ToolTipIcon.Info)
            Application.DoEvents()
        Catch ex As Exception
            writeLog(ex.Message, True, ToolTipIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Does its work only when the form's vector box is checked. The RenteAb setting is read into
    ''' vmb.rgRenteAb before frmVektor computes using the form's progress bar. Finally sets that bar
    ''' visible in every case.
    ''' </summary>
    Private Sub berechneVektoren()
        Try
            If frm.chkImpExpVektoren.Checked Then
                frm.lblImpExpState.Text = "Vektoren berechnen"
                Application.DoEvents()

                'read RenteAb-Radiobutton Auswahl
                vmb.rgRenteAb = rechengrundlagen.getDrRGa("RenteAb", CStr(65))

                Dim vektorForm = New frmVektor
                vektorForm.berechneVektoren(frm.pbImportExport, -1, Nothing)

            End If

        Catch ex As Exception
            writeLog(ex.Message, True, ToolTipIcon.Error)
        Finally
            frm.pbImportExport.Visible = True
        End Try
    End Sub


    ''' <summary>
    ''' Appends to the schema's log file when one is set. The message is shown through the form only
    ''' when ballon is True, and row-level errors pass False.
    ''' </summary>
    Private Sub writeLog(ByVal msg As String, ByVal ballon As Boolean, ByVal icon As ToolTipIcon)
        If schema.Log.Trim <> "" Then My.Computer.FileSystem.WriteAllText(schema.Log.Trim, msg & vbNewLine, True)
        If ballon Then frm.writeMsg(msg, icon)
    End Sub

    ''' <summary>
    ''' Reads the whole sheet named table into a new DataSet through OleDb, with the name written as
    ''' [table$]. On failure the message is stored under key -1 in msgs and the exception is
    ''' rethrown to openFile.
    ''' </summary>
    Private Function excelToDT(ByVal path As String, ByVal table As String) As DataSet
        Try
            Dim cn As System.Data.OleDb.OleDbConnection = ImportExport.connect(path)
            'Select all.
            Dim da As New System.Data.OleDb.OleDbDataAdapter("select * FROM [" & table & "$]", cn)
            Dim ds As New DataSet
            'Fill the DataSet.
            da.Fill(ds)
            cn.Close()
            Return ds
        Catch ex As Exception
            ' This uses indexer assignment rather than Add, so a second failure overwrites key -1
            ' instead of throwing.
            msgs(-1) = ex.Message
            Throw
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The extension decides the source. A .xlsx or .xls file is read completely into ds here, and
    ''' anything else is opened as a text stream that writeLine reads and closeFile closes.
    ''' </summary>
    Private Sub openFile()
        If schema.Pfad.Trim.EndsWith(".xlsx") Or schema.Pfad.Trim.EndsWith(".xls") Then
            Try
                ds = excelToDT(schema.Pfad.Trim, "Tabelle1")
            Catch ex As Exception
                ' DoWork runs off the UI thread, so the input box is shown through frm.Invoke. If
                ' the entered sheet name also fails, the exception reaches DoWork, which ends the
                ' run.
                Dim name As String = frm.Invoke(Function() InputBox("Tabelle mit Name 'Tabelle1' nicht gefunden. Bitte geben Sie einen anderen Tabellen-Namen ein."))
                ds = excelToDT(schema.Pfad.Trim, name)
            End Try
        Else
            stream = My.Computer.FileSystem.OpenTextFileReader(schema.Pfad, System.Text.Encoding.Default)
        End If
    End Sub

    ''' <summary>
    ''' Turns each data row into a dictionary from heading to cell text and counts it as fehlerfrei
    ''' or fehlerhaft. A custom schema may rewrite each dictionary before it is stored.
    ''' </summary>
    Private Function writeLine(ByRef res As Result) As List(Of Dictionary(Of String, String))
        Dim data As New List(Of Dictionary(Of String, String))
        If schema.Pfad.Trim.EndsWith(".xlsx") Or schema.Pfad.Trim.EndsWith(".xls") Then
            ' Rows(0) holds the headings, so row starts at 1 and is raised to 2 before the first
            ' data row, Rows(1), is read.
            Dim row As Integer = 1
            With ds.Tables(0)
                ' Reading stops after the last row, or after a row whose first cell is empty; that
                ' row itself is still added.
                Do
                    Try
                        row += 1
                        Dim col As Integer = 0
                        Dim zeile As New Dictionary(Of String, String)
                        ' Columns are read until the column count is reached or the heading just
                        ' used is empty.
                        Do
                            Try
                                col += 1
                                ' A repeated heading makes Add throw, and the empty Catch keeps
                                ' the first value.
                                zeile.Add("" & .Rows(0).Item(col - 1), "" & .Rows(row - 1).Item(col - 1))
                            Catch ex2 As Exception
                            End Try

                        Loop Until col >= .Columns.Count OrElse .Rows(0).Item(col - 1) & "" = ""
                        If isCustom Then zeile = customSchema.ModifyDataToImport(zeile, hpr5Conn)
                        data.Add(zeile)
                        res.fehlerfrei += 1
                    Catch ex As Exception
                        writeLog(ex.Message, False, ToolTipIcon.Error)
                        res.fehlerhaft += 1
                    Finally
                        res.gelesen += 1
                    End Try
                Loop Until row >= .Rows.Count OrElse .Rows(row - 1).Item(0) & "" = ""
            End With
        Else
            ' The first line gives the headings, split by the schema's separator like every data
            ' line.
            Dim ueber As String = stream.ReadLine
            Dim ueberZ As String() = ueber.Split(schema.Separator)
            Dim zeile As String = ""
            ' ReadLine returns Nothing at the end of the file, which the empty-string
            ' concatenation turns into a blank line. The first blank line therefore ends reading,
            ' even in the middle of the file.
            Do
                zeile = stream.ReadLine
                If ("" & zeile).Trim <> "" Then
                    Try
                        Dim zeileZ As String() = zeile.Split(schema.Separator)
                        Dim zeileD As New Dictionary(Of String, String)
                        For i As Integer = 0 To ueberZ.Length - 1
                            If i >= zeileZ.Length Then
                                If Not zeileD.ContainsKey(ueberZ(i)) Then zeileD.Add(ueberZ(i), "")
                            Else
                                If ueberZ(i) <> "" Then
                                    If Not zeileD.ContainsKey(ueberZ(i)) Then zeileD.Add(ueberZ(i), zeileZ(i))
                                End If
                            End If
                        Next
                        If isCustom Then zeileD = customSchema.ModifyDataToImport(zeileD, hpr5Conn)
                        data.Add(zeileD)
                        res.fehlerfrei += 1
                    Catch ex As Exception
                        writeLog(ex.Message, False, ToolTipIcon.Error)
                        res.fehlerhaft += 1
                    Finally
                        res.gelesen += 1
                    End Try
                End If
            Loop Until ("" & zeile).Trim = ""
        End If
        ' Sets the bar to 10 once reading is done.
        ReportProgress(10)
        Return data
    End Function

    ''' <summary>
    ''' Excel data is already in ds, with its connection closed in excelToDT, so only the text
    ''' stream needs closing.
    ''' </summary>
    Private Sub closeFile()
        If schema.Pfad.Trim.EndsWith(".xlsx") Or schema.Pfad.Trim.EndsWith(".xls") Then

        Else
            stream.Close()
        End If
    End Sub

End Class

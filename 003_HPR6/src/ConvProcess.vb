' Converts legacy import files into a new delimited format on a BackgroundWorker thread. The
' constructor fixes the output path. DoWork then takes one of two paths: the universal-interface
' path rewrites the header and keeps the matching columns, while the built-in-schema path reads
' rows by fixed column position into one dictionary per row and writes them out through
' dictionaryToFile. Errors collect in msgs, and finish copies them into the form's log grid
' together with the elapsed time; both conversion paths signal autoResetEvent when done.
' readHeaderOfUniversal is a separate shared helper that ticks the grid rows matching a universal
' file's header.
Imports HPR6
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.IO

''' <summary>
''' Holds the schema, the form and the output path for one conversion run; DoWork, ProgressChanged
''' and RunWorkerCompleted are wired to convert, update and finish through Handles clauses.
''' </summary>
Public Class ConvProcess
    Inherits BackgroundWorker

    ''' <summary>
    ''' Describes the input: Pfad is the source file, Separator splits columns, Felder lists the
    ''' target fields and Name selects the built-in converter. convertBSSToNewFormat overwrites
    ''' Eingebaut and Felder from the stored schema of the same name.
    ''' </summary>
    Private schema As ImpExpSchema
    Private frm As frmImpExp
    ''' <summary>
    ''' True selects the built-in-schema conversion, False the universal-interface conversion.
    ''' </summary>
    Private bss As Boolean
    ''' <summary>
    ''' Output file: either the input file itself or a fresh temp CSV, fixed in the constructor and
    ''' returned by getPath.
    ''' </summary>
    Private path As String
    ''' <summary>
    ''' Error log shown by finish; every Add in this class stores an exception message under key -1.
    ''' </summary>
    Private msgs As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Signalled in the Finally blocks of both conversion paths, so a thread waiting on it resumes
    ''' even when the conversion fails.
    ''' </summary>
    Private autoResetEvent As AutoResetEvent
    ''' <summary>
    ''' Duration of the last DoWork run in milliseconds, read through getTime and shown in seconds
    ''' by finish.
    ''' </summary>
    Private timeInMillis As Long
    Public Sub New(schema As ImpExpSchema, frm As frmImpExp, bss As Boolean, ByRef autoResetEvent As AutoResetEvent)
        Me.schema = schema
        Me.frm = frm
        Me.bss = bss
        Me.autoResetEvent = autoResetEvent

        ' With overwrite checked, the result replaces the input file, so an .xls/.xlsx input is
        ' written back through Excel by writeText; otherwise a GUID-named .csv in the temp folder
        ' is used, which always takes the plain-text branch of writeText.
        If Me.frm.chkOverwriteExistingFile.Checked Then
            path = Me.schema.Pfad.Trim()
        Else
            path = System.IO.Path.GetTempPath() + Guid.NewGuid.ToString + ".csv"
        End If

        ' Needed so the ReportProgress calls in the converters raise ProgressChanged instead of
        ' throwing InvalidOperationException.
        Me.WorkerReportsProgress = True
    End Sub

    ''' <summary>
    ''' Callers use this after completion to find the written file, which differs from the input
    ''' unless overwrite was chosen.
    ''' </summary>
    Public Function getPath() As String
        Return path
    End Function

    Public Function getTime() As Long
        Return timeInMillis
    End Function

    ''' <summary>
    ''' Runs on the worker thread. The timing brackets the whole conversion, including any InputBox
    ''' the user must answer, so time spent waiting for the user counts in the reported duration.
    ''' </summary>
    Protected Sub convert(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Me.DoWork
        Dim start = DateTimeOffset.UtcNow.ToUnixTimeMilliseconds
        If Not bss Then
            convertUSToNewFormat()
        Else
            convertBSSToNewFormat()
        End If
        Dim ende = DateTimeOffset.UtcNow.ToUnixTimeMilliseconds
        ' Example: start 1000 and end 3500 give 2500, which finish displays as 2.5 seconds.
        timeInMillis = ende - start
    End Sub

    ''' <summary>
    ''' The Invoke marshals the update to the form's thread; percentages above 100 are not passed to
    ''' the progress bar, and any error here is only written to the console.
    ''' </summary>
    Protected Sub update(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles Me.ProgressChanged
        Try
            frm.Invoke(Function()
                           If (e.ProgressPercentage <= 100) Then
                               frm.pbImportExport.Value = e.ProgressPercentage
                           End If
                           Return Nothing
                       End Function)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after DoWork returns, including when a conversion logged an error instead of throwing:
    ''' the log grid is rebuilt from msgs and the elapsed time is shown in seconds.
    ''' </summary>
    Protected Sub finish(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Me.RunWorkerCompleted
        Try
            frm.grdImpExpLog.Rows.Clear()
            For Each key As Integer In msgs.Keys
                frm.grdImpExpLog.Rows.Add(key, msgs(key))
            Next
            ' Integer milliseconds divided by 1000 gives a Double, so 2500 becomes 2.5, formatted
            ' with the current culture.
            frm.txtImpExpTime.Text = "" & timeInMillis / 1000
            ' Lets the form repaint the grid and the text box before control goes back to the
            ' caller.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            frm.writeMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Universal-interface path: expects '[Metadata]' on the first line, a header naming the
    ''' columns on the second, '[Data]' on the third and data lines after it. Header names are
    ''' resolved to Tabelle.Name, and each data line keeps only the values of columns whose name
    ''' resolved, in header order, so header and data stay aligned. The result is built as one
    ''' string and written to path in a single call.
    ''' </summary>
    Private Sub convertUSToNewFormat()
        Try
            ' Cleared for each run so finish shows only this conversion's messages.
            msgs.Clear()
            '---- Read Input File ----
            Dim input = My.Computer.FileSystem.ReadAllText(schema.Pfad.Trim(), System.Text.Encoding.GetEncoding(1252))
            Dim lines As String() = input.Split(vbCrLf)

            ' Fixed layout check: a file with fewer than three lines throws an index error here,
            ' which ends up in the log just like the explicit exception.
            If lines(0).Trim() <> "[Metadata]" Or lines(2).Trim() <> "[Data]" Then
                Throw New Exception("Fehler beim Konvertieren von einer Universalschnittstellen-Datei in das neue Format!")
            End If

            '---- Build and write the Header for the Output File ----
            Dim uniqueNames As New Dictionary(Of String, Integer)
            ' Fallback candidates for header matching; they are replaced by the schema's own
            ' fields whenever the schema lists more than one.
            Dim globFelder As List(Of ImpExpFeld) = ImportExport.loadFields()
            Dim line As String = ""
            ' The first line that is not a section marker is treated as the header; every later
            ' non-marker line is data.
            Dim isHeader As Boolean = True
            Dim head As String = ""
            For i As Integer = 0 To lines.Length - 1
                ' Section markers produce no output, so the [Metadata] and [Data] lines never
                ' reach the file.
                If lines(i).Trim() = "[Metadata]" Or lines(i).Trim() = "[Data]" Then
                    ' --- Continue with next row ---
                ElseIf isHeader Then
                    Dim header As String = ""
                    head = lines(i).Trim()
                    ' Each header name is matched case-insensitively against the Name of the
                    ' candidate fields. A name with no match is left out of the output header, and
                    ' below its data column is dropped too.
                    For Each feldHead As String In head.Split(schema.Separator)
                        Dim felder As New List(Of ImpExpFeld)
                        If schema.Felder.Count > 1 Then
                            globFelder = schema.Felder
                        End If

                        For Each feld As ImpExpFeld In globFelder
                            If feldHead.Trim().ToLower() = feld.Name.ToLower() Then
                                felder.Add(feld)
                            End If
                        Next

                        ' One match yields Tabelle.Name; two or more matches need the user to pick
                        ' one.
                        If felder.Count = 1 Then
                            header = header & felder(0).Tabelle & "." & felder(0).Name & schema.Separator
                        ElseIf felder.Count > 1 Then
                            ' If the answer is not a number or is out of range, CInt or Item
                            ' throws and the catch falls back to the first match.
                            Try
                                ' --- Field name is not unique: the user chooses the table ---
                                If uniqueNames.ContainsKey(feldHead) Then
                                    header = header & felder.Item(uniqueNames(feldHead) - 1).Tabelle & "." & felder.Item(uniqueNames(feldHead) - 1).Name & schema.Separator
                                Else
                                    Dim question As String = "Felder sind nicht eindeutig!"
                                    Dim num As Integer = 1
                                    For Each f In felder
                                        question = question & vbCrLf & num & ": " & f.Tabelle & "." & f.Name
                                        num = num + 1
                                    Next

                                    ' The InputBox lists the candidates numbered from 1, and the
                                    ' answer is stored in uniqueNames so the same ambiguous name
                                    ' is asked only once per run. Example: candidates A.Name and
                                    ' B.Name with answer 2 give B.Name.
                                    Dim number As String = InputBox(question)
                                    header = header & felder.Item(CInt(number) - 1).Tabelle & "." & felder.Item(CInt(number) - 1).Name & schema.Separator
                                    uniqueNames.Add(feldHead, CInt(number))
                                End If
                            Catch ex As Exception
                                ' Reached on non-numeric, empty or out-of-range answers;
                                ' uniqueNames is not updated then, so a repeated name asks again.
                                header = header & felder(0).Tabelle & "." & felder(0).Name & schema.Separator
                            End Try
                        End If
                    Next
                    ' Appending ')' and then replacing separator plus ')' strips only the trailing
                    ' separator. Example with ';': 'A.x;B.y;' becomes 'A.x;B.y;)' and then
                    ' 'A.x;B.y'.
                    header = (header & ")").Replace(schema.Separator & ")", "")
                    line &= header & vbCrLf
                    isHeader = False
                Else
                    ' num is the position in the header, which is also the position of the value
                    ' in the data line.
                    Dim num As Integer = 0
                    ' Data lines are filtered by the header names rather than by their own
                    ' content, repeating the field lookup used for the header so the same columns
                    ' survive.
                    For Each feldCol As String In head.Split(schema.Separator)
                        Dim felder As New List(Of ImpExpFeld)
                        If schema.Felder.Count > 1 Then
                            globFelder = schema.Felder
                        End If

                        For Each feld As ImpExpFeld In globFelder
                            If feldCol.Trim.ToLower() = feld.Name.ToLower() Then
                                felder.Add(feld)
                            End If
                        Next

                        ' Unmatched header columns are skipped but still advance num, keeping the
                        ' index in step with the data line.
                        If felder.Count = 0 Then
                            ' --- Continue with next field ---
                        Else
                            ' --- Write data of felder with index num into file and continue with next index ---
                            Try
                                ' The data line is split again for every column; a line shorter
                                ' than the header throws on the index, and the empty catch leaves
                                ' that value out.
                                line = line & lines(i).Trim().Split(schema.Separator)(num) & schema.Separator
                            Catch ex As Exception
                                ' --- Continue with next field
                            End Try
                        End If

                        num = num + 1
                    Next
                    ' Removes the separator left after the last value before ending the line; line
                    ' holds the whole output so far, and only its tail is affected.
                    If line.EndsWith(schema.Separator) Then
                        line = line.Substring(0, line.Length - schema.Separator.Length)
                    End If
                    line = line & vbCrLf
                End If
            Next

            '---- write Output File ----
            My.Computer.FileSystem.WriteAllText(path, line, False)
        Catch ex As Exception
            ' The error is both stored for the log grid and shown through the form.
            msgs.Add(-1, ex.Message)
            frm.writeMsg(ex)
        Finally
            ' Progress is set to 100 whether or not the conversion succeeded.
            ReportProgress(100)
            autoResetEvent.Set()
        End Try
    End Sub

    ''' <summary>
    ''' Built-in path: the schema is refreshed from the stored definition of the same name, then the
    ''' trimmed, lower-cased name picks one fixed-column converter. A name matching no case writes
    ''' no output file and adds no message.
    ''' </summary>
    Private Sub convertBSSToNewFormat()
        Try
            '---- Validate parts ----
            Dim blueprint As ImpExpSchema = ImportExport.getSchema(schema.Name.Trim())
            schema.Eingebaut = blueprint.Eingebaut
            schema.Felder = blueprint.Felder
            msgs.Clear()

            ' Only built-in schemas have converters below; any other schema is rejected with an
            ' exception that is logged under -1.
            If Not schema.Eingebaut Then
                Throw New Exception("Es muss ein eingebautes Schema gewählt werden!")
            End If
            ' Trimming and lower-casing let names such as ' DYNAMIK ' or 'Jubiläum' select their
            ' converters.
            Select Case schema.Name.Trim().ToLower()
                Case "atz angestellte"
                    convertATZToNewFormat()

                Case "jubiläum"
                    convertJubiToNewFormat()

                Case "mandant"
                    convertMandantToNewFormat()

                Case "kapitalzusage"
                    convertKapitalzusageToNewFormat()

                Case "dynamik"
                    convertDynamikToNewFormat()

                Case "beamtenrecht"
                    convertBeamtenrechtToNewFormat()
            End Select
        Catch ex As Exception
            msgs.Add(-1, ex.Message)
            frm.writeMsg(ex)
        Finally
            autoResetEvent.Set()
        End Try
    End Sub

    ''' <summary>
    ''' Plausibility check on the first row: returns true as soon as one non-DBNull value contains
    ''' no dot. Example: {"1.2", DBNull, "abc"} passes because of "abc", while {"1.2", "3.4"} fails.
    ''' An empty string has no dot, so a single blank text cell is enough to pass. Empty content or
    ''' an empty first row is rejected.
    ''' </summary>
    Private Function validate(ByVal content As Object()()) As Boolean
        If content.Length = 0 Then
            Return False
        Else
            If content(0).Length = 0 Then
                Return False
            Else
                Dim value As Object
                For Each value In content(0)
                    If value IsNot DBNull.Value Then
                        If Not (("" & value).Contains(".")) Then
                            Return True
                        End If
                    End If
                Next
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' ATZ layout: maps columns by position into per-row dictionaries, sets fixed values for
    ''' Versorgungsart, Personengruppe and ATZJN, turns rows without Mandant.Mitglied into Nothing
    ''' and writes the result.
    ''' </summary>
    Private Sub convertATZToNewFormat()
        Dim content As Object()() = readText(schema.Pfad.Trim(), 45)

        If validate(content) Then
            ' One dictionary per input row, pre-filled with every schema key set to an empty
            ' string, so keys never written below still produce empty columns.
            Dim fields As Dictionary(Of String, String)() = felderToDictionary(content)
            ' faktor controls how often progress is reported: only rows whose index is a multiple
            ' of it call ReportProgress, with i / faktor.
            Dim faktor As Integer = ImportExport.getFaktor(content.Length)

            ' Rows are not checked for Nothing here, so every entry of content must be a filled
            ' array.
            For i As Integer = 0 To content.Length - 1

                ' --- i = individual Person row --- 
                For j As Integer = 0 To content(i).Length - 1

                    ' --- j = individual Person column --- 
                    setDataATZ(i, j, content(i), fields)
                Next

                ' These are set after the column loop, so the constants win over anything the
                ' columns wrote.
                fields(i)("Person.Versorgungsart") = "Dynamik"
                fields(i)("Person.Personengruppe") = "Aktive(r)"
                fields(i)("Person.ATZJN") = "1"

                ' Reading this key requires Mandant.Mitglied to be in schema.Felder or to have
                ' been written by column 0; a missing key raises KeyNotFoundException, which ends
                ' the conversion in convertBSSToNewFormat's catch. Rows with a blank value become
                ' Nothing and are skipped by dictionaryToFile.
                If fields(i)("Mandant.Mitglied").Trim() = "" Then
                    fields(i) = Nothing
                End If

                If i Mod faktor = 0 Then
                    ' ReportProgress takes an Integer, so the quotient is converted to Integer by
                    ' rounding.
                    ReportProgress(i / faktor)
                End If

                ' IS_CANCELLED is a shared flag on the form class; leaving the loop still falls
                ' through to writing the file.
                If frmImpExp.IS_CANCELLED Then
                    Exit For
                End If
            Next

            dictionaryToFile(fields)
        End If
    End Sub

    ''' <summary>
    ''' Maps one cell by its fixed column index to a Tabelle.Name key. Blank cells return early, so
    ''' the key keeps the empty default from felderToDictionary, and columns without a case are
    ''' ignored.
    ''' </summary>
    Private Sub setDataATZ(ByVal row As Integer, ByVal column As Integer, ByVal values As Object(), ByRef fields As Dictionary(Of String, String)())
        If ("" & values(column)).Trim() = "" Then
            Exit Sub
        End If

        Select Case column
            Case 0
                fields(row)("Mandant.Mitglied") = "" & "" & values(column)
            Case 1
                fields(row)("Mandant.OrgEinheit") = "" & values(column)
            Case 2
                fields(row)("Mandant.MandantName") = "" & values(column)
            Case 3
                fields(row)("Mandant.MandantStrasse") = "" & values(column)
            Case 4
                fields(row)("Mandant.MandantPLZ") = "" & values(column)
            Case 5
                fields(row)("Mandant.MandantOrt") = "" & values(column)
            Case 7
                fields(row)("Person.PersNr") = "" & values(column)
            Case 8
                fields(row)("Person.GebDat") = "" & values(column)
            Case 9
                ' geschlecht returns 'männlich' only for an exact 'M'; any other non-blank code
                ' becomes 'weiblich'.
                fields(row)("Person.Geschlecht") = geschlecht("" & values(column))
            Case 10
                ' Column 11 is used here and has no case of its own: 'X' in column 10 and 'Y' in
                ' column 11 give 'X, Y', while a blank column 11 gives just 'X'.
                Dim preName As String = "" & values(11)
                If preName.Trim() <> "" Then
                    fields(row)("Person.Name") = "" & values(column) & ", " & "" & values(11)
                Else
                    fields(row)("Person.Name") = "" & values(column)
                End If
            Case 31
                fields(row)("Person.RenteAb") = "" & values(column)
            Case 34
                fields(row)("Person.VertragsDatum") = "" & values(column)
            Case 35
                fields(row)("Person.BeginnArbeitsphase") = "" & values(column)
            Case 36
                fields(row)("Person.BeginnFreistellungsPhase") = "" & values(column)
            Case 37
                ' dblWert divides by 100: a cell '123456' becomes 1234.56, stored in the
                ' dictionary as its string form.
                fields(row)("Person.BruttoTeilzeitGehalt") = dblWert("" & values(column))
            Case 38
                fields(row)("Person.SVBeitraege") = dblWert("" & values(column))
            Case 39
                fields(row)("Person.AufstockungsBetrag") = dblWert("" & values(column))
            Case 40
                fields(row)("Person.ZusatzbeitragGRV") = dblWert("" & values(column))
            Case 41
                fields(row)("Person.EinmalAufwand") = dblWert("" & values(column))
            Case 42
                ' atzBerArt maps unknown or blank codes to 'RG'.
                fields(row)("Person.ATZBerArt") = atzBerArt("" & values(column))
            Case 43
                fields(row)("Person.ZinsATZ") = "" & values(column)
            Case 44
                fields(row)("Person.ATZRentenEintritt") = "" & values(column)
        End Select
    End Sub

    ''' <summary>
    ''' Same flow as the ATZ converter with the Jubiläum column layout. Rows that are Nothing are
    ''' skipped, and the only fixed values set here are Versorgungsart and Personengruppe.
    ''' </summary>
    Private Sub convertJubiToNewFormat()
        Dim content As Object()() = readText(schema.Pfad.Trim(), 47)

        If validate(content) Then
            Dim fields As Dictionary(Of String, String)() = felderToDictionary(content)
            Dim faktor As Integer = ImportExport.getFaktor(content.Length)

            For i As Integer = 0 To content.Length - 1

                If Not content(i) Is Nothing Then
                    ' --- i = individual Person row --- 
                    For j As Integer = 0 To content(i).Length - 1

                        ' --- j = individual Person column --- 
                        setDataJubi(i, j, content(i), fields)
                    Next

                    fields(i)("Person.Versorgungsart") = "Dynamik"
                    fields(i)("Person.Personengruppe") = "Aktive(r)"

                    If fields(i)("Mandant.Mitglied").Trim() = "" Then
                        fields(i) = Nothing
                    End If

                    If i Mod faktor = 0 Then
                        ReportProgress(i / faktor)
                    End If

                    If frmImpExp.IS_CANCELLED Then
                        Exit For
                    End If
                End If
            Next

            dictionaryToFile(fields)
        End If
    End Sub

    ''' <summary>
    ''' Jubiläum layout: the shared leading columns match setDataATZ, and BilMon, the ZusatzInfo
    ''' fields and the jubilee columns 45 and 46 are added; blank cells are skipped.
    ''' </summary>
    Private Sub setDataJubi(ByVal row As Integer, ByVal column As Integer, ByVal values As Object(), ByRef fields As Dictionary(Of String, String)())
        If ("" & values(column)).Trim() = "" Then
            Exit Sub
        End If

        Select Case column
            Case 0
                fields(row)("Mandant.Mitglied") = "" & values(column)
            Case 1
                fields(row)("Mandant.OrgEinheit") = "" & values(column)
            Case 2
                fields(row)("Mandant.MandantName") = "" & values(column)
            Case 3
                fields(row)("Mandant.MandantStrasse") = "" & values(column)
            Case 4
                fields(row)("Mandant.MandantPLZ") = "" & values(column)
            Case 5
                fields(row)("Mandant.MandantOrt") = "" & values(column)
            Case 6
                fields(row)("Mandant.BilMon") = "" & values(column)
            Case 7
                fields(row)("Person.PersNr") = "" & values(column)
            Case 8
                fields(row)("Person.GebDat") = "" & values(column)
            Case 9
                fields(row)("Person.Geschlecht") = geschlecht("" & values(column))
            Case 10
                Dim preName As String = "" & values(11)
                If preName.Trim() <> "" Then
                    fields(row)("Person.Name") = "" & values(column) & ", " & "" & values(11)
                Else
                    fields(row)("Person.Name") = "" & values(column)
                End If
            Case 12
                fields(row)("Person.ZusatzInfo1") = "" & values(column)
            Case 13
                ' Column 14 has no case of its own and is joined to column 13 with a space; with
                ' column 14 blank the result ends in a space, which the Trim in dictionaryToFile
                ' removes.
                fields(row)("Person.ZusatzInfo2") = "" & values(column) & " " & "" & values(14)
            Case 16
                ' The same date fills both DatumErstZugang and DatumZusage.
                fields(row)("Person.DatumErstZugang") = "" & values(column)
                fields(row)("Person.DatumZusage") = "" & values(column)
            Case 31
                fields(row)("Person.RenteAb") = "" & values(column)
            Case 45
                ' jubi normalises the pair-list format and scales its second numbers by 1/100.
                fields(row)("PersJub.jubilaeum") = jubi("" & values(column))
            Case 46
                fields(row)("Person.JubiStart") = "" & values(column)
        End Select
    End Sub

    ''' <summary>
    ''' Mandant layout with one client per row and no Person fields; no fixed values are added, and
    ''' rows without Mitglied are turned into Nothing.
    ''' </summary>
    Private Sub convertMandantToNewFormat()
        Dim content As Object()() = readText(schema.Pfad.Trim(), 19)

        If validate(content) Then
            Dim fields As Dictionary(Of String, String)() = felderToDictionary(content)
            Dim faktor As Integer = ImportExport.getFaktor(content.Length)

            For i As Integer = 0 To content.Length - 1
                Dim line As String() = content(i)
                ' --- i = individual Mandant row --- 
                For j As Integer = 0 To line.Length - 1
                    ' --- j = individual Mandant column --- 
                    setDataMandant(i, j, line, fields)
                Next

                If fields(i)("Mandant.Mitglied").Trim() = "" Then
                    fields(i) = Nothing
                End If

                If i Mod faktor = 0 Then
                    ReportProgress(i / faktor)
                End If

                If frmImpExp.IS_CANCELLED Then
                    Exit For
                End If
            Next

            dictionaryToFile(fields)
        End If
    End Sub

    ''' <summary>
    ''' Columns 0 to 18 map one-to-one onto Mandant keys; blank cells are skipped.
    ''' </summary>
    Private Sub setDataMandant(ByVal row As Integer, ByVal column As Integer, ByVal values As String(), ByRef fields As Dictionary(Of String, String)())
        If ("" & values(column)).Trim() = "" Then
            Exit Sub
        End If

        Select Case column
            Case 0
                fields(row)("Mandant.Mitglied") = "" & values(column)
            Case 1
                fields(row)("Mandant.OrgEinheit") = "" & values(column)
            Case 2
                fields(row)("Mandant.MandantName") = "" & values(column)
            Case 3
                fields(row)("Mandant.MandantStrasse") = "" & values(column)
            Case 4
                fields(row)("Mandant.MandantPLZ") = "" & values(column)
            Case 5
                fields(row)("Mandant.MandantOrt") = "" & values(column)
            Case 6
                fields(row)("Mandant.BilMon") = "" & values(column)
            Case 7
                fields(row)("Mandant.Bundesland") = "" & values(column)
            Case 8
                fields(row)("Mandant.RenteAb") = "" & values(column)
            Case 9
                fields(row)("Mandant.WaisenEndAlter") = "" & values(column)
            Case 10
                fields(row)("Mandant.ZinsGrundlage") = "" & values(column)
            Case 11
                fields(row)("Mandant.RechnungsZins") = "" & values(column)
            Case 12
                fields(row)("Mandant.RechnungsZinsBH") = "" & values(column)
            Case 13
                fields(row)("Mandant.RechnungsZinsATZ") = "" & values(column)
            Case 14
                fields(row)("Mandant.AnrSVProzent") = "" & values(column)
            Case 15
                fields(row)("Mandant.AnzZahlungen") = "" & values(column)
            Case 16
                fields(row)("Mandant.HrWert") = "" & values(column)
            Case 17
                fields(row)("Mandant.textnr") = "" & values(column)
            Case 18
                fields(row)("Mandant.finBeg") = "" & values(column)
        End Select
    End Sub

    ''' <summary>
    ''' Kapitalzusage layout: rows that are Nothing are skipped, and Versorgungsart is fixed to
    ''' 'Kapitalzusage' after the column loop.
    ''' </summary>
    Private Sub convertKapitalzusageToNewFormat()
        Dim content As Object()() = readText(schema.Pfad.Trim(), 49)

        If validate(content) Then
            Dim fields As Dictionary(Of String, String)() = felderToDictionary(content)
            Dim faktor As Integer = ImportExport.getFaktor(content.Length)

            For i As Integer = 0 To content.Length - 1
                Dim line As String() = content(i)

                If Not line Is Nothing Then
                    ' --- i = individual row --- 
                    For j As Integer = 0 To line.Length - 1

                        ' --- j = individual column --- 
                        setDataKapitalzusage(i, j, line, fields)
                    Next

                    fields(i)("Person.Versorgungsart") = "Kapitalzusage"

                    If fields(i)("Mandant.Mitglied").Trim() = "" Then
                        fields(i) = Nothing
                    End If

                    If i Mod faktor = 0 Then
                        ReportProgress(i / faktor)
                    End If
                End If
            Next

            dictionaryToFile(fields)
        End If
    End Sub

    ''' <summary>
    ''' Unlike ATZ and Jubiläum, blank cells are not skipped here, so functions such as geschlecht
    ''' and bool also receive blank input and write their fallback values.
    ''' </summary>
    Private Sub setDataKapitalzusage(ByVal row As Integer, ByVal column As Integer, ByVal values As String(), ByRef fields As Dictionary(Of String, String)())
        Select Case column
            Case 0
                fields(row)("Mandant.Mitglied") = "" & values(column)

            Case 1
                fields(row)("Mandant.OrgEinheit") = "" & values(column)
            Case 2
                fields(row)("Mandant.MandantName") = "" & values(column)
            Case 3
                fields(row)("Mandant.MandantStrasse") = "" & values(column)
            Case 4
                fields(row)("Mandant.MandantPLZ") = "" & values(column)
            Case 5
                fields(row)("Mandant.MandantOrt") = "" & values(column)
            Case 6
                fields(row)("Mandant.BilMon") = "" & values(column)
            Case 7
                fields(row)("Person.PersNr") = "" & values(column)
            Case 8
                fields(row)("Person.GebDat") = "" & values(column)
            Case 9
                fields(row)("Person.Geschlecht") = geschlecht("" & values(column))
            Case 10
                Dim preName As String = "" & values(11)
                If preName.Trim() <> "" Then
                    fields(row)("Person.Name") = "" & values(column) & ", " & "" & values(11)
                Else
                    fields(row)("Person.Name") = "" & values(column)
                End If
            Case 12
                fields(row)("Person.ZusatzInfo1") = "" & values(column)
            Case 13
                fields(row)("Person.ZusatzInfo2") = "" & values(column) & " " & "" & values(14)
            Case 15
                ' Column 15 only triggers this case; the decision uses column 17, where blank
                ' gives 'Aktive(r)' and any value gives 'ehem. Aktive(r)'. Column 17 itself is
                ' also stored as DatumAbgang.
                If ("" & values(17)).Trim() = "" Then
                    fields(row)("Person.Personengruppe") = "Aktive(r)"
                Else
                    fields(row)("Person.Personengruppe") = "ehem. Aktive(r)"
                End If
            Case 16
                fields(row)("Person.DatumErstZugang") = "" & values(column)
            Case 17
                fields(row)("Person.DatumAbgang") = "" & values(column)
            Case 18
                fields(row)("Person.DatumZusage") = "" & values(column)

            Case 19
                ' The single-argument dblWert divides by 100, so '250000' becomes 2500.
                fields(row)("PersDyn.ArWert") = dblWert("" & values(column))
                ' The stored string is compared numerically with &H0 (zero), so ArJN becomes '1'
                ' only for a non-zero amount and otherwise keeps its empty default.
                If fields(row)("PersDyn.ArWert") <> &H0 Then
                    fields(row)("PersDyn.ArJN") = "1"
                End If
            Case 21
                ' The two-string dblWert treats column 41 as the value kind: '%' keeps the number,
                ' any other non-blank kind divides by 100, and a blank or missing kind also keeps
                ' it (getVal returns '' past the row end). Example: '5' with '%' gives 5, and
                ' '5000' with 'EUR' gives 50.
                fields(row)("PersDyn.IrWert") = dblWert("" & values(column), getVal(values, 41))
                If fields(row)("PersDyn.IrWert") <> &H0 Then
                    fields(row)("PersDyn.IrJN") = "1"
                End If
            Case 24
                ' Same pattern, with column 44 as the kind of HrWert.
                fields(row)("PersDyn.HrWert") = dblWert("" & values(column), getVal(values, 44))
                If fields(row)("PersDyn.HrWert") <> &H0 Then
                    fields(row)("PersDyn.HrJN") = "1"
                End If
            Case 28
                ' bool gives '1' for 'ja' in any letter case and '0' for everything else,
                ' including blank.
                fields(row)("PersDyn.ArNurAktiver") = bool("" & values(column))
            Case 31
                fields(row)("Person.RenteAb") = "" & values(column)
            Case 33
                fields(row)("Person.FinBeg") = "" & values(column)

            Case 34
                ' vektor accepts only two texts and turns everything else into an empty string.
                fields(row)("PersDyn.ArAnwDynArt") = vektor("" & values(column))
            Case 36
                fields(row)("PersDyn.IrAnwDynArt") = vektor("" & values(column))
            Case 39
                fields(row)("PersDyn.HrAnwDynArt") = vektor("" & values(column))

            Case 41
                fields(row)("PersDyn.IrWertArt") = "" & values(column)
            Case 44
                fields(row)("PersDyn.HrWertArt") = "" & values(column)

            Case 46
                fields(row)("Person.Beteiligung") = "" & values(column)

            Case 47
                fields(row)("Mandant.Bundesland") = "" & values(column)

            Case 48
                fields(row)("Person.ZinsVorsorge") = "" & values(column)
        End Select
    End Sub

    ''' <summary>
    ''' Dynamik layout: column 15 holds a claim code (A, R, I, W, WA, WB) that steers several later
    ''' columns, so the ascending column loop must handle column 15 before columns 19 to 44.
    ''' </summary>
    Private Sub convertDynamikToNewFormat()
        Dim content As Object()() = readText(schema.Pfad.Trim(), 54)

        If validate(content) Then
            Dim fields As Dictionary(Of String, String)() = felderToDictionary(content)
            Dim faktor As Integer = ImportExport.getFaktor(content.Length)

            For i As Integer = 0 To content.Length - 1
                Dim line As String() = content(i)

                If Not line Is Nothing Then
                    ' --- i = individual row --- 
                    For j As Integer = 0 To line.Length - 1

                        ' --- j = individual column --- 
                        setDataDynamik(i, j, line, fields)
                    Next

                    fields(i)("Person.Versorgungsart") = "Dynamik"
                    If fields(i)("Mandant.Mitglied").Trim() = "" Then
                        fields(i) = Nothing
                    End If

                    If i Mod faktor = 0 Then
                        ReportProgress(i / faktor)
                    End If

                    If frmImpExp.IS_CANCELLED Then
                        Exit For
                    End If
                End If
            Next

            dictionaryToFile(fields)
        End If
    End Sub

    ''' <summary>
    ''' Several cases read other columns of the row or fields written by earlier cases, so the
    ''' ascending order of the caller's loop is part of the logic.
    ''' </summary>
    Private Sub setDataDynamik(ByVal row As Integer, ByVal column As Integer, ByVal values As String(), ByRef fields As Dictionary(Of String, String)())
        Select Case column
            Case 0
                fields(row)("Mandant.Mitglied") = "" & values(column)

            Case 1
                fields(row)("Mandant.OrgEinheit") = "" & values(column)
            Case 2
                fields(row)("Mandant.MandantName") = "" & values(column)
            Case 3
                fields(row)("Mandant.MandantStrasse") = "" & values(column)
            Case 4
                fields(row)("Mandant.MandantPLZ") = "" & values(column)
            Case 5
                fields(row)("Mandant.MandantOrt") = "" & values(column)
            Case 6
                fields(row)("Mandant.BilMon") = "" & values(column)
            Case 7
                fields(row)("Person.PersNr") = "" & values(column)
            Case 8
                fields(row)("Person.GebDat") = "" & values(column)
            Case 9
                fields(row)("Person.Geschlecht") = geschlecht("" & values(column))
            Case 10
                Dim preName As String = "" & values(11)
                If preName.Trim() <> "" Then
                    fields(row)("Person.Name") = "" & values(column) & ", " & "" & values(11)
                Else
                    fields(row)("Person.Name") = "" & values(column)
                End If
            Case 12
                fields(row)("Person.ZusatzInfo1") = "" & values(column)
            Case 13
                fields(row)("Person.ZusatzInfo2") = "" & values(column) & " " & "" & values(14)
            Case 15
                ' anspruch maps the claim code to a Personengruppe, using column 17 to split 'A'
                ' into active and former active; unknown codes become 'Aktive(r)'.
                fields(row)("Person.Personengruppe") = anspruch("" & values(column), "" & values(17))
            Case 16
                fields(row)("Person.DatumErstZugang") = "" & values(column)
            Case 17
                fields(row)("Person.DatumAbgang") = "" & values(column)
            Case 18
                ' A blank Zusage date falls back to DatumErstZugang, which column 16 wrote in the
                ' previous iteration.
                If ("" & values(18)).Trim() = "" Then
                    fields(row)("Person.DatumZusage") = fields(row)("Person.DatumErstZugang")
                Else
                    fields(row)("Person.DatumZusage") = "" & values(column)
                End If
            Case 19
                ' For code 'R' the value kind is EUR. With code 'I' ArJN is forced to '0';
                ' otherwise it becomes '1' for a non-zero amount.
                If ("" & values(15)).Trim() = "R" Then
                    fields(row)("PersDyn.rWertArt") = "EUR"
                End If
                fields(row)("PersDyn.ArWert") = dblWert("" & values(column))
                If ("" & values(15)).Trim() <> "I" Then
                    If fields(row)("PersDyn.ArWert") <> &H0 Then
                        fields(row)("PersDyn.ArJN") = "1"
                    End If
                Else
                    fields(row)("PersDyn.ArJN") = "0"
                End If
            Case 20
                ' Column 41 supplies the kind here, and its raw text is stored as ArhWertArt when
                ' column 41 is reached.
                fields(row)("PersDyn.ArhWert") = dblWert("" & values(column), getVal(values, 41))
                If fields(row)("PersDyn.ArhWert") <> &H0 Then
                    fields(row)("PersDyn.ArhJN") = "1"
                End If
            Case 21
                ' Code 'R' clears IrWert and sets IrJN to '0'. Code 'I' treats the value as EUR
                ' divided by 100, and column 42 later leaves IrWertArt alone for 'I', so the EUR
                ' written here stays. All other codes use column 42 as the kind.
                If ("" & values(15)).Trim() <> "R" Then
                    If ("" & values(15)).Trim() = "I" Then
                        fields(row)("PersDyn.IrWert") = dblWert("" & values(column))
                        fields(row)("PersDyn.IrWertArt") = "EUR"
                    Else
                        fields(row)("PersDyn.IrWert") = dblWert("" & values(column), getVal(values, 42))
                    End If
                    If fields(row)("PersDyn.IrWert") <> &H0 Then
                        fields(row)("PersDyn.IrJN") = "1"
                    End If
                Else
                    fields(row)("PersDyn.IrJN") = "0"
                    fields(row)("PersDyn.IrWert") = ""
                End If
            Case 22
                fields(row)("PersDyn.IrhWert") = dblWert("" & values(column), getVal(values, 43))
                If fields(row)("PersDyn.IrhWert") <> &H0 Then
                    fields(row)("PersDyn.IrhJN") = "1"
                End If

            Case 23
                ' For the codes W, WA and WB, HrWert is stored as EUR divided by 100, and column
                ' 44 skips HrWertArt for them so the EUR stays. All other codes use column 44 as
                ' the kind.
                If ("" & values(15)).Trim() = "W" Or ("" & values(15)).Trim() = "WA" Or ("" & values(15)).Trim() = "WB" Then
                    fields(row)("PersDyn.HrWert") = dblWert("" & values(column))
                    fields(row)("PersDyn.HrWertArt") = "EUR"
                Else
                    fields(row)("PersDyn.HrWert") = dblWert("" & values(column), getVal(values, 44))
                End If
                If fields(row)("PersDyn.HrWert") <> &H0 Then
                    fields(row)("PersDyn.HrJN") = "1"
                End If
            Case 24
                fields(row)("PersDyn.StgWert") = dblWert("" & values(column), getVal(values, 45))
                If fields(row)("PersDyn.StgWert") <> &H0 Then
                    fields(row)("PersDyn.StgJN") = "1"
                End If

            Case 25
                fields(row)("Person.GebDatPartner") = "" & values(column)
            Case 26
                fields(row)("PersDyn.ArRenDynProz") = "" & values(column)
            Case 27
                fields(row)("PersDyn.IrAbgekuerzt") = bool("" & values(column))
            Case 28
                fields(row)("PersDyn.ArNurAktiver") = bool("" & values(column))
            Case 29
                fields(row)("Person.AnzZahlungen") = "" & values(column)
            Case 30
                fields(row)("Person.RenteBis") = "" & values(column)
            Case 31
                fields(row)("Person.RenteAb") = "" & values(column)

            Case 32
                ' Beihilfe code: '1' sets V only, '2' sets V and P, and any other non-blank value
                ' clears both; a blank cell leaves the empty defaults.
                If ("" & values(column)).Trim() <> "" Then
                    Select Case ("" & values(column)).Trim()
                        Case "1"
                            fields(row)("Person.BeihilfeVJN") = "1"
                            fields(row)("Person.BeihilfePJN") = "0"
                        Case "2"
                            fields(row)("Person.BeihilfeVJN") = "1"
                            fields(row)("Person.BeihilfePJN") = "1"
                        Case Else
                            fields(row)("Person.BeihilfeVJN") = "0"
                            fields(row)("Person.BeihilfePJN") = "0"
                    End Select
                End If
            Case 33
                fields(row)("Person.FinBeg") = "" & values(column)

            Case 34
                fields(row)("PersDyn.ArAnwDynArt") = vektor("" & values(column))
            Case 35
                fields(row)("PersDyn.ArhAnwDynArt") = vektor("" & values(column))
            Case 36
                fields(row)("PersDyn.IrAnwDynArt") = vektor("" & values(column))
            Case 37
                fields(row)("PersDyn.IrhAnwDynArt") = vektor("" & values(column))
            Case 38
                fields(row)("PersDyn.HrAnwDynArt") = vektor("" & values(column))
            Case 39
                fields(row)("PersDyn.StgAnwDynArt") = vektor("" & values(column))

            Case 41
                fields(row)("PersDyn.ArhWertArt") = "" & values(column)
            Case 42
                If ("" & values(15)).Trim() <> "I" Then
                    ' getValIfEmptyDef returns '%' when column 42 is blank. Example: IrWert cell
                    ' '3' with a blank kind stays 3, because column 21 passed the raw blank kind
                    ' to dblWert, and IrWertArt then becomes '%'.
                    fields(row)("PersDyn.IrWertArt") = getValIfEmptyDef(values, column, "%")
                End If
            Case 43
                fields(row)("PersDyn.IrhWertArt") = getValIfEmptyDef(values, column, "%")
            Case 44
                If Not (("" & values(15)).Trim() = "W" Or ("" & values(15)).Trim() = "WA" Or ("" & values(15)).Trim() = "WB") Then
                    fields(row)("PersDyn.HrWertArt") = getValIfEmptyDef(values, column, "%")
                End If
            Case 45
                fields(row)("PersDyn.StgWertArt") = getValIfEmptyDef(values, column, "%")
            Case 46
                fields(row)("Person.Beteiligung") = "" & values(column)
            Case 47
                fields(row)("Mandant.Bundesland") = "" & values(column)
            Case 48
                fields(row)("Person.ZinsVorsorge") = "" & values(column)
            Case 49
                ' Column 51 is the kind for ArStg and column 52 the kind for IrStg; both kinds
                ' default to '%' when written in cases 51 and 52.
                fields(row)("PersDyn.ArStg") = dblWert("" & values(column), getVal(values, 51))
                If fields(row)("PersDyn.ArStg") <> &H0 Then
                    fields(row)("PersDyn.ArStgJN") = "1"
                End If
            Case 50
                fields(row)("PersDyn.IrStg") = dblWert("" & values(column), getVal(values, 52))
                If fields(row)("PersDyn.IrStg") <> &H0 Then
                    fields(row)("PersDyn.IrStgJN") = "1"
                End If
            Case 51
                fields(row)("PersDyn.ArStgWertArt") = getValIfEmptyDef(values, column, "%")
            Case 52
                fields(row)("PersDyn.IrStgWertArt") = getValIfEmptyDef(values, column, "%")
        End Select
    End Sub

    ''' <summary>
    ''' Beamtenrecht layout with 54 columns. Columns 0 to 18 mirror Dynamik except that the claim
    ''' code goes through anspruchBea, and later columns derive career, pay, benefit and ATZ fields.
    ''' Application.DoEvents runs together with each progress report.
    ''' </summary>
    Private Sub convertBeamtenrechtToNewFormat()
        Dim content As Object()() = readText(schema.Pfad.Trim(), 54)

        If validate(content) Then
            Dim fields As Dictionary(Of String, String)() = felderToDictionary(content)
            Dim faktor As Integer = ImportExport.getFaktor(content.Length)

            For i As Integer = 0 To content.Length - 1
                Dim line As Object() = content(i)

                If Not line Is Nothing Then
                    ' --- i = individual row --- 
                    For j As Integer = 0 To line.Length - 1

                        ' --- j = individual column --- 
                        setDataBeamtenrecht(i, j, line, fields)
                    Next

                    fields(i)("Person.Versorgungsart") = "Beamtenversorgung"

                    If fields(i)("Mandant.Mitglied").Trim() = "" Then
                        fields(i) = Nothing
                    End If

                    If i Mod faktor = 0 Then
                        ReportProgress(i / faktor)
                        ' --- Aktualisiert die UI ---
                        Application.DoEvents()
                    End If

                    If frmImpExp.IS_CANCELLED Then
                        Exit For
                    End If
                End If
            Next

            dictionaryToFile(fields)
        End If
    End Sub

    ''' <summary>
    ''' Later cases read fields written by earlier columns: 15 sets Personengruppe, which 30 and 33
    ''' use, and 16 feeds 18. Columns must therefore be processed in ascending order.
    ''' </summary>
    Private Sub setDataBeamtenrecht(ByVal row As Integer, ByVal column As Integer, ByVal values As Object(), ByRef fields As Dictionary(Of String, String)())
        If column >= values.Length Then
            Exit Sub
        End If
        Select Case column
            Case 0
                fields(row)("Mandant.Mitglied") = "" & values(column)
            Case 1
                fields(row)("Mandant.OrgEinheit") = "" & values(column)
            Case 2
                fields(row)("Mandant.MandantName") = "" & values(column)
            Case 3
                fields(row)("Mandant.MandantStrasse") = "" & values(column)
            Case 4
                fields(row)("Mandant.MandantPLZ") = "" & values(column)
            Case 5
                fields(row)("Mandant.MandantOrt") = "" & values(column)
            Case 6
                fields(row)("Mandant.BilMon") = "" & values(column)
            Case 7
                fields(row)("Person.PersNr") = "" & values(column)
            Case 8
                fields(row)("Person.GebDat") = "" & values(column)
            Case 9
                fields(row)("Person.Geschlecht") = geschlecht("" & values(column))
            Case 10
                Dim preName As String = "" & values(11)
                If preName.Trim() <> "" Then
                    fields(row)("Person.Name") = "" & values(column) & ", " & "" & values(11)
                Else
                    fields(row)("Person.Name") = "" & values(column)
                End If
            Case 12
                fields(row)("Person.ZusatzInfo1") = "" & values(column)
            Case 13
                fields(row)("Person.ZusatzInfo2") = "" & values(column) & " " & "" & values(14)
            Case 15
                ' anspruchBea maps 'R' to 'Versorgungsempfänger' instead of 'Rentner(in)' and
                ' treats 'BAZ' like 'A'; column 30 chooses its defaults by these group names.
                fields(row)("Person.Personengruppe") = anspruchBea("" & values(column), "" & values(17), fields, row)
            Case 16
                fields(row)("Person.DatumErstZugang") = "" & values(column)
            Case 17
                fields(row)("Person.DatumAbgang") = "" & values(column)
            Case 18
                If ("" & values(18)).Trim() = "" Then
                    fields(row)("Person.DatumZusage") = fields(row)("Person.DatumErstZugang")
                Else
                    fields(row)("Person.DatumZusage") = "" & values(column)
                End If

            Case 19
                ' lfb prefers the numeric career code in column 19 and falls back to the pay grade
                ' in column 20.
                fields(row)("Person.Laufbahn") = lfb("" & values(column), "" & values(20))
                ' --- Utilizes column 20 ---
            Case 20
                ' besoldung pads two-character grades, so 'A5' becomes 'A05', and maps the
                ' M.D./G.D./H.D. variants of A9 and A13 to 'A09' and 'A13'.
                fields(row)("Person.Besoldungsgruppe") = besoldung("" & values(column))

            Case 21
                fields(row)("Person.Familienzuschlag") = famZu("" & values(column))

            Case 22
                fields(row)("Person.Zulage") = zulage("" & values(column))

            Case 23
                ' The salary is stored divided by 100. RgfGehaltErrechnen is '0' only when lfb
                ' cannot place the person, for example with a blank column 19 and the grade 'A13'
                ' without a suffix.
                Dim pay As Double = dblWert("" & values(column))
                fields(row)("Person.RgfGehaltEingabe") = pay
                If lfb("" & values(19), "" & values(20)) = "nicht einzuordnen" Then
                    fields(row)("Person.RgfGehaltErrechnen") = "0"
                Else
                    fields(row)("Person.RgfGehaltErrechnen") = "1"
                End If
            Case 24
                fields(row)("Person.AnrSVJahre") = "" & values(column)
            Case 25
                fields(row)("Person.AnrSVProzent") = "" & values(column)
            Case 26
                If ("" & values(column)).Trim() = "" Then
                    ' A blank start date falls back to the raw value of column 18, not to the
                    ' DatumErstZugang fallback that column 18 itself may have used.
                    fields(row)("Person.DatumAnrBeg") = "" & values(18)
                Else
                    fields(row)("Person.DatumAnrBeg") = "" & values(column)
                End If
            Case 27
                ' Semicolons in the part-time list become '|', and any non-empty list sets
                ' KuerzErrechnen to '1'.
                fields(row)("PersTZ.Teilzeit") = ("" & values(column)).Replace(";", "|")
                If ("" & values(column)) <> "" Then
                    fields(row)("Person.KuerzErrechnen") = "1"
                Else
                    fields(row)("Person.KuerzErrechnen") = "0"
                End If
            Case 28
                ' A fixed factor from column 28 is taken only when column 27 gave no part-time
                ' list.
                If ("" & values(27)) = "" Then
                    fields(row)("Person.Kuerzfaktor") = "" & values(column)
                End If
            Case 29
                fields(row)("Person.AnzZahlungen") = "" & values(column)

            Case 30
                ' How column 30 is used depends on the group set by column 15. Actives and former
                ' actives get fixed percentages (IR 100 %, Stg 200 %), Versorgungsempfänger take
                ' it as current pay and AR value, invalids take it as the EUR IR value, and widows
                ' and orphans as the EUR HR value. Unlisted groups get nothing here.
                Select Case fields(row)("Person.Personengruppe")
                    Case "Aktive(r)", "ehem. Aktive(r)"
                        ' --- Anwartschaft = RE
                        fields(row)("PersDyn.ArWert") = ""
                        fields(row)("PersDyn.ArJN") = "1"

                        ' --- Individuelle RE
                        fields(row)("PersDyn.IrWert") = "100"
                        fields(row)("PersDyn.IrJN") = "1"
                        fields(row)("PersDyn.IrWertArt") = "%"

                        ' --- Stgw. RE
                        fields(row)("PersDyn.StgJN") = "1"
                        fields(row)("PersDyn.StgWert") = "200"
                        fields(row)("PersDyn.StgWertArt") = "%"

                        ' --- Waisen-Hr ---
                        fields(row)("PersDyn.HrJN") = "1"
                        fields(row)("PersDyn.HrWertArt") = "%"
                    Case "Versorgungsempfänger"
                        ' --- RG
                        fields(row)("Person.RgfGehaltEingabe") = dblWert("" & values(column), 2)
                        fields(row)("PersDyn.ArWert") = dblWert("" & values(column), 2)
                        fields(row)("PersDyn.ArJN") = "1"

                        ' --- Individuelle RE
                        fields(row)("PersDyn.IrWert") = ""
                        fields(row)("PersDyn.IrJN") = "0"
                        fields(row)("PersDyn.IrWertArt") = "%"

                        ' --- Stgw. RE
                        fields(row)("PersDyn.StgJN") = "1"
                        fields(row)("PersDyn.StgWert") = "200"
                        fields(row)("PersDyn.StgWertArt") = "%"
                    Case "Invalide"
                        fields(row)("PersDyn.ArWert") = "0"
                        fields(row)("PersDyn.ArJN") = "0"
                        fields(row)("PersDyn.IrWert") = dblWert("" & values(column), 2)
                        fields(row)("PersDyn.IrJN") = "1"
                        fields(row)("PersDyn.IrWertArt") = "EUR"
                        fields(row)("PersDyn.StgJN") = "1"
                        fields(row)("PersDyn.StgWert") = "200"
                        fields(row)("PersDyn.StgWertArt") = "%"
                    Case "Witwe(r)", "Waise", "Waise (lebensl. Zahlung)"
                        fields(row)("PersDyn.ArWert") = "0"
                        fields(row)("PersDyn.ArJN") = "1"
                        fields(row)("PersDyn.IrWert") = "0"
                        fields(row)("PersDyn.IrJN") = "0"
                        fields(row)("PersDyn.IrWertArt") = ""

                        fields(row)("PersDyn.HrWert") = dblWert("" & values(column), 2)
                        fields(row)("PersDyn.HrJN") = "1"
                        fields(row)("PersDyn.HrWertArt") = "EUR"

                        fields(row)("PersDyn.StgJN") = "0"
                        fields(row)("PersDyn.StgWert") = ""
                        fields(row)("PersDyn.StgWertArt") = "%"
                End Select
            Case 31
                fields(row)("Person.RenteAb") = "" & values(column)
            Case 32
                If ("" & values(column)).Trim() <> "" Then
                    Select Case ("" & values(column)).Trim()
                        Case "1"
                            fields(row)("Person.BeihilfeVJN") = "1"
                            fields(row)("Person.BeihilfePJN") = "0"
                        Case "2"
                            fields(row)("Person.BeihilfeVJN") = "1"
                            fields(row)("Person.BeihilfePJN") = "1"
                        Case Else
                            fields(row)("Person.BeihilfeVJN") = "0"
                            fields(row)("Person.BeihilfePJN") = "0"
                    End Select
                End If
            Case 33
                ' For widow and orphan groups HrWert was already set in EUR by column 30 and is
                ' kept; all other groups take column 33 as a percentage.
                If Not (fields(row)("Person.Personengruppe") = "Witwe(r)" Or fields(row)("Person.Personengruppe") = "Waise" Or fields(row)("Person.Personengruppe") = "Waise (lebensl. Zahlung)") Then
                    fields(row)("PersDyn.HrWert") = "" & values(column)
                    fields(row)("PersDyn.HrJN") = "1"
                    fields(row)("PersDyn.HrWertArt") = "%"
                End If
            Case 34
                fields(row)("Person.Vertragsdatum") = "" & values(column)
            Case 35
                fields(row)("Person.BeginnArbeitsphase") = "" & values(column)
            Case 36
                fields(row)("Person.BeginnFreistellungsPhase") = "" & values(column)
            Case 37
                ' dblWert with -1 divides by 100 without rounding; a non-zero part-time salary
                ' marks the person as ATZ.
                If dblWert("" & values(column), -1) <> &H0 Then
                    fields(row)("Person.ATZJN") = "1"
                Else
                    fields(row)("Person.ATZJN") = "0"
                End If
                fields(row)("Person.BruttoTeilzeitGehalt") = dblWert("" & values(column), -1)
            Case 38
                fields(row)("Person.SVBeitraege") = dblWert("" & values(column), -1)
            Case 39
                fields(row)("Person.AufstockungsBetrag") = dblWert("" & values(column), -1)
            Case 40
                fields(row)("Person.ZusatzbeitragGRV") = dblWert("" & values(column), -1)
            Case 41
                fields(row)("Person.EinmalAufwand") = dblWert("" & values(column), -1)
            Case 42
                fields(row)("Person.ATZBerArt") = atzBerArt("" & values(column))
            Case 43
                fields(row)("Person.RenteBis") = "" & values(column)
            Case 44
                fields(row)("Person.ATZRentenEintritt") = "" & values(column)
            Case 45
                fields(row)("PersJub.jubilaeum") = jubi("" & values(column))
            Case 46
                fields(row)("Person.Beteiligung") = "" & values(column)
            Case 47
                fields(row)("Mandant.Bundesland") = "" & values(column)
            Case 48
                fields(row)("Person.ZinsVorsorge") = "" & values(column)
            Case 49
                fields(row)("Person.ZinsATZ") = "" & values(column)
            Case 50
                fields(row)("Person.atzAnzZahlungen") = "" & values(column)
            Case 51
                fields(row)("Person.BeihilfeVBetrag") = dblWert("" & values(column), -1)
            Case 52
                fields(row)("Person.BeihilfePBetrag") = dblWert("" & values(column), -1)
            Case 53
                fields(row)("Person.Wahldatum") = "" & values(column)
        End Select
    End Sub

    ''' <summary>
    ''' Returns def when index is past the end of the row, so short rows do not throw; a value that
    ''' exists but is blank is returned unchanged.
    ''' </summary>
    Private Function getVal(ByVal values As String(), ByVal index As Integer, Optional ByVal def As String = "") As String
        If index >= values.Length Then
            Return def
        Else
            Return values(index)
        End If
    End Function

    ''' <summary>
    ''' Like getVal, but a blank value also yields def. Example with def '%': a missing index or '
    ''' ' both give '%', while 'EUR' stays 'EUR'.
    ''' </summary>
    Private Function getValIfEmptyDef(ByVal values As String(), ByVal index As Integer, Optional ByVal def As String = "") As String
        If index >= values.Length Then
            Return def
        Else
            If ("" & values(index)).Trim() = "" Then
                Return def
            Else
                Return values(index)
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds one dictionary per input row, with every Tabelle.Name from schema.Felder mapped to an
    ''' empty string; a name listed twice is added once. Because each row starts from the same key
    ''' sequence, dictionaryToFile can take the header from any one of them.
    ''' </summary>
    Private Function felderToDictionary(ByVal lines As Object()()) As Dictionary(Of String, String)()
        ' VB array bounds are upper indexes, so Length - 1 gives exactly one slot per input row.
        Dim fields As Dictionary(Of String, String)() = New Dictionary(Of String, String)(lines.Length - 1) {}

        For i As Integer = 0 To lines.Length - 1
            fields(i) = New Dictionary(Of String, String)

            For Each feld As ImpExpFeld In schema.Felder
                If Not fields(i).ContainsKey(feld.Tabelle & "." & feld.Name) Then
                    fields(i).Add(feld.Tabelle & "." & feld.Name, "")
                End If
            Next
        Next

        Return fields
    End Function

    ''' <summary>
    ''' Writes a header from the keys of the first non-Nothing dictionary, then one line per
    ''' non-Nothing dictionary with its trimmed values joined by schema.Separator. An empty array
    ''' produces an empty file, while an array holding only Nothing makes First throw.
    ''' </summary>
    Private Sub dictionaryToFile(ByVal fields As Dictionary(Of String, String)())
        Dim sepLen As Integer = schema.Separator.Length
        Dim rowLen As Integer = vbCrLf.Length
        Dim line As StringBuilder = New StringBuilder

        If fields.Length <> 0 Then
            Dim i As Integer

            ' Keys and Values of one dictionary enumerate in matching order, so header columns
            ' line up with row values as long as each row holds the same keys as the first.
            For Each key As String In fields.First(Function(f) f IsNot Nothing).Keys
                line.Append(key).Append(schema.Separator)
            Next
            ' Drops the separator after the last key before ending the header line.
            line.Remove(line.Length - sepLen, sepLen).Append(vbCrLf)

            For i = 0 To fields.Length - 1
                If Not fields(i) Is Nothing Then
                    For Each value As String In fields(i).Values
                        ' Each value is trimmed, so surrounding spaces and line breaks do not
                        ' reach the file, and the separator follows every value.
                        line.Append("" & value.Trim()).Replace(vbCrLf, "", line.Length - rowLen, rowLen).Append(schema.Separator)
                    Next

                    line.Remove(line.Length - sepLen, sepLen).Append(vbCrLf)
                End If
            Next
        End If
        ' Removes the final line break so the file does not end with an empty line.
        If line.ToString().EndsWith(vbCrLf) Then
            line.Remove(line.Length - rowLen, rowLen)
        End If
        writeText(Me.path, line.ToString())
    End Sub

    ''' <summary>
    ''' Converts a number according to its kind: blank or '0' gives 0, kind '%' or a blank kind
    ''' keeps the number, and any other kind divides by 100, rounded when round is given. Example:
    ''' '5000' with 'EUR' gives 50, and '3' with '%' gives 3. Conversion follows the current
    ''' culture, and non-numeric text throws here.
    ''' </summary>
    Private Function dblWert(ByVal value As String, ByVal type As String, Optional ByVal round As Integer = -1) As Double
        If ("" & value).Trim() = "" Then
            Return 0
        ElseIf value.Trim() = "0" Then
            Return 0
        End If

        If ("" & type).Trim() <> "" Then
            If ("" & type).Trim() = "%" Then
                Return value
            Else
                If round <> -1 Then
                    Return Math.Round(value / 100, round)
                Else
                    Return CDbl(value) / 100
                End If
            End If
        Else
            Return value
        End If
    End Function

    ''' <summary>
    ''' Always divides by 100, rounding to round decimals unless round is -1; blank, '0' and
    ''' unparsable text give 0. Calls with an Integer second argument such as 2 or -1 bind to this
    ''' overload, while a String kind from getVal binds to the one above. Example: '123456' with 2
    ''' gives 1234.56.
    ''' </summary>
    Private Function dblWert(ByVal value As String, Optional ByVal round As Integer = -1) As Double
        If ("" & value).Trim() = "" Then
            Return 0
        ElseIf value.Trim() = "0" Then
            Return 0
        End If

        Try
            If round <> -1 Then
                Return Math.Round(value / 100, round)
            Else
                Return CDbl(value) / 100
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Career level from a numeric code '0' to '6', otherwise from the grade: A1 to A9 and 'A9
    ''' M.D.' give middle service, 'A9 G.D.' to 'A13 G.D.' give upper service, and 'A13 H.D.', A14
    ''' to A16 and anything starting with B or C give higher service. The grade is matched
    ''' case-insensitively but untrimmed, so ' A10' gives 'nicht einzuordnen'.
    ''' </summary>
    Private Function lfb(ByVal value As String, ByVal gruppe As String) As String
        value = ("" & value).Trim()

        Select Case value
            Case "0"
                Return "einfacher Dienst"
            Case "1"
                Return "mittlerer Dienst bis A09"
            Case "2"
                Return "mittl. Dienst mit Amtszul. A09"
            Case "3"
                Return "gehobener Dienst ab A09"
            Case "4"
                Return "geh. Dienst mit Amtszul. A13"
            Case "5"
                Return "höherer Dienst"
            Case "6"
                Return "geh. Dienst A09 mit Amtszul."
        End Select
        If "" & gruppe = "" Then
            Return "nicht einzuordnen"
        Else
            Select Case ("" & gruppe).ToLower()
                Case "a1"
                    Return "mittlerer Dienst bis A09"
                Case "a2"
                    Return "mittlerer Dienst bis A09"
                Case "a3"
                    Return "mittlerer Dienst bis A09"
                Case "a4"
                    Return "mittlerer Dienst bis A09"
                Case "a5"
                    Return "mittlerer Dienst bis A09"
                Case "a6"
                    Return "mittlerer Dienst bis A09"
                Case "a7"
                    Return "mittlerer Dienst bis A09"
                Case "a8"
                    Return "mittlerer Dienst bis A09"
                Case "a9"
                    Return "mittlerer Dienst bis A09"
                Case "a9 m.d."
                    Return "mittlerer Dienst bis A09"
                Case "a9 g.d."
                    Return "gehobener Dienst ab A09"
                Case "a10"
                    Return "gehobener Dienst ab A09"
                Case "a11"
                    Return "gehobener Dienst ab A09"
                Case "a12"
                    Return "gehobener Dienst ab A09"
                Case "a13 g.d."
                    Return "gehobener Dienst ab A09"
                Case "a13 h.d."
                    Return "höherer Dienst"
                Case "a14"
                    Return "höherer Dienst"
                Case "a15"
                    Return "höherer Dienst"
                Case "a16"
                    Return "höherer Dienst"
            End Select

            If ("" & gruppe).ToLower().StartsWith("b") Or ("" & gruppe).ToLower().StartsWith("c") Then
                Return "höherer Dienst"
            End If

            Return "nicht einzuordnen"
        End If
    End Function

    ''' <summary>
    ''' Longer grades such as 'A10' are returned trimmed but otherwise unchanged; only values
    ''' shorter than three characters get a zero inserted after the first character.
    ''' </summary>
    Private Function besoldung(ByVal value As String) As String
        value = ("" & value).Trim()

        Select Case value
            Case "A9 M.D."
                Return "A09"
            Case "A9 G.D."
                Return "A09"
            Case "A13 G.D."
                Return "A13"
            Case "A13 H.D."
                Return "A13"
            Case Else
                If value.Length < 3 And value.Length <> 0 Then
                    Dim characters As Char() = value.ToCharArray()
                    Return characters(0) & "0" & characters(1)
                Else
                    Return value
                End If
        End Select
    End Function

    ''' <summary>
    ''' Accepts the codes '0', '1' and '2'; anything else, including blank, gives 'unbekannt'.
    ''' </summary>
    Private Function famZu(ByVal value As String) As String
        value = ("" & value).Trim()

        Select Case value
            Case "0"
                Return "ledig"
            Case "1"
                Return "verheiratet"
            Case "2"
                Return "verh. beide im öff. Dienst"
        End Select

        Return "unbekannt"
    End Function

    ''' <summary>
    ''' 'J' and 'F' both mean Feuerwehrzulage; codes are case-sensitive, and unknown or blank values
    ''' give 'keine'.
    ''' </summary>
    Private Function zulage(ByVal value As String) As String
        value = ("" & value).Trim()

        Select Case value
            Case "J"
                Return "Feuerwehrzulage"
            Case "F"
                Return "Feuerwehrzulage"
            Case "FO"
                Return "Feuerwehrbeamter ohne Feuerwehrzulage"
            Case "T"
                Return "Technikerzulage"
        End Select

        Return "keine"
    End Function

    ''' <summary>
    ''' The code comparison ignores case. 'A' needs the exit date to tell actives from former
    ''' actives, and unknown codes default to 'Aktive(r)'.
    ''' </summary>
    Private Function anspruch(ByVal value As String, ByVal austritt As String) As String
        value = ("" & value).Trim()

        Select Case value.ToUpper()
            Case "A"
                If ("" & austritt).Trim() = "" Then
                    Return "Aktive(r)"
                Else
                    Return "ehem. Aktive(r)"
                End If
            Case "R"
                Return "Rentner(in)"
            Case "I"
                Return "Invalide"
            Case "W"
                Return "Witwe(r)"
            Case "WA"
                Return "Waise"
            Case "WB"
                Return "Waise (lebensl. Zahlung)"
        End Select

        Return "Aktive(r)"
    End Function

    ''' <summary>
    ''' Beamtenrecht variant of anspruch: 'R' yields 'Versorgungsempfänger', 'BAZ' is handled like
    ''' 'A', and unknown codes default to 'Aktive(r)'.
    ''' </summary>
    Private Function anspruchBea(ByVal value As String, ByVal austritt As String, ByRef fields As Dictionary(Of String, String)(), ByVal row As Integer) As String
        value = ("" & value).Trim()

        Select Case value.ToUpper()
            Case "A"
                If ("" & austritt).Trim() = "" Then
                    Return "Aktive(r)"
                Else
                    Return "ehem. Aktive(r)"
                End If
            Case "R"
                Return "Versorgungsempfänger"
            Case "I"
                Return "Invalide"
            Case "W"
                Return "Witwe(r)"
            Case "WA"
                Return "Waise"
            Case "WB"
                Return "Waise (lebensl. Zahlung)"
            Case "BAZ"
                If ("" & austritt).Trim() = "" Then
                    Return "Aktive(r)"
                Else
                    Return "ehem. Aktive(r)"
                End If
        End Select

        Return "Aktive(r)"
    End Function

    ''' <summary>
    ''' 'm/n-tel' is widened to 'm/n-tel ab Eintritt' and 'm/n-tel ab Zusage' is kept; the
    ''' comparison is case-sensitive after trimming.
    ''' </summary>
    Private Function vektor(ByVal value As String) As String
        If ("" & value).Trim() = "" Then
            Return ""
        End If

        If value.Trim() = "m/n-tel" Then
            Return "m/n-tel ab Eintritt"
        End If

        If value.Trim() = "m/n-tel ab Zusage" Then
            Return "m/n-tel ab Zusage"
        End If

        Return ""
    End Function

    Private Function bool(ByVal value As String) As String
        If value.Trim().ToLower() = "ja" Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

    ''' <summary>
    ''' Exact, case-sensitive test for 'M'; 'm', blank or any other code gives 'weiblich'.
    ''' </summary>
    Private Function geschlecht(ByVal value As String) As String
        If value = "M" Then
            Return "männlich"
        Else
            Return "weiblich"
        End If
    End Function

    ''' <summary>
    ''' Case-sensitive and untrimmed; anything not listed, including blank, becomes 'RG'.
    ''' </summary>
    Private Function atzBerArt(ByVal value As String) As String
        Select Case value
            Case "IA"
                Return "IAbf"
            Case "I"
                Return "IAbf"
            Case "IE"
                Return "IEntl"
            Case "V"
                Return "V"
            Case "DRP"
                Return "DRP"
            Case "RG"
                Return "RG"
            Case "P"
                Return "P"
            Case Else
                Return "RG"
        End Select
    End Function

    ''' <summary>
    ''' Expects parenthesised pairs such as '(25;5000)(40|10000)'. The outer parentheses are cut,
    ''' the pairs are split on ')(', the second number of each pair is divided by 100 through text
    ''' replacement and ';' becomes '|', giving '(25|50)(40|100)'. A pair without a separator, or
    ''' whose division fails, stays as it was; an empty first pair makes the result ''.
    ''' </summary>
    Private Function jubi(ByVal value As String) As String
        If value.Trim() <> "" Then
            Dim lines As String() = value.Substring(1, value.Length - 2).Split(New String() {")("}, StringSplitOptions.None)
            Dim values As String() = New String(lines.Length - 1) {}
            For i As Integer = 0 To lines.Length - 1
                Try
                    Dim v As String() = Nothing
                    If lines(i).Contains("|") Then
                        v = lines(i).Split("|")
                    ElseIf lines(i).Contains(";") Then
                        v = lines(i).Split(";")
                    End If

                    If v IsNot Nothing Then
                        lines(i) = lines(i).Replace(v(1), v(1) / 100)
                    End If
                Catch ex As Exception

                Finally
                    values(i) = lines(i)
                End Try
            Next
            If ("" & values(0)).Trim() <> "" Then
                Return "(" & Strings.Join(values, ")(").Replace(";", "|") & ")"
            End If
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Pre-selects grid rows for a universal file: the text between [metadata] and [data] is the
    ''' header line. Each header name ticks at most one grid row whose column 3 equals it
    ''' case-insensitively, and every other row is unticked. Excel files and blank path or separator
    ''' are ignored.
    ''' </summary>
    Public Shared Sub readHeaderOfUniversal(ByVal path As String, ByVal separator As String, ByVal grd As DataGridView)
        Try
            If ("" & path.Trim() <> "") And ("" & separator.Trim() <> "") Then
                If Not path.Trim().EndsWith(".xlsx") Then
                    If Not path.Trim().EndsWith(".xls") Then
                        Dim content As String = My.Computer.FileSystem.ReadAllText(path, System.Text.Encoding.Default)
                        ' --- [Metadata] ist vorhanden? ---
                        If content.ToLower().Contains("[metadata]") And content.ToLower().Contains("[data]") Then
                            ' The content is lower-cased before splitting, so the markers match in
                            ' any case; exactly one [metadata] with one [data] after it is
                            ' required.
                            Dim metaData As String() = content.ToLower().Split(New String() {"[metadata]"}, StringSplitOptions.None)
                            If metaData.Length = 2 Then
                                Dim temp As String() = metaData(1).ToLower().Split(New String() {"[data]"}, StringSplitOptions.None)
                                ' --- erste Zeile [Data] ist vorhanden? ---
                                If temp.Length = 2 Then
                                    Dim data As String = temp(0).Trim()
                                    ' '<TAB>' is the textual setting that stands for a tab
                                    ' separator.
                                    If separator = "<TAB>" Then
                                        separator = vbTab
                                    End If
                                    Dim header As String() = data.Split(separator)
                                    Dim indexes As List(Of Integer) = New List(Of Integer)

                                    ' All grid rows start unticked, and indexes holds the rows
                                    ' that can still be matched.
                                    For Each row As DataGridViewRow In grd.Rows
                                        If Not row.IsNewRow Then
                                            row.Cells(0).Value = False
                                            indexes.Add(row.Index)
                                        End If
                                    Next

                                    For Each column As String In header
                                        For Each index As Integer In indexes
                                            ' --- Ist nicht das add-Row ---
                                            If Not (grd.Rows.Item(index).IsNewRow) Then
                                                Dim cellName As String = ("" & grd.Rows.Item(index).Cells(3).Value).ToString().Trim().ToLower()
                                                Dim columnName As String = column.Trim().ToLower()

                                                ' These names also occur on rows whose column 4 is
                                                ' 'Mandant'; those rows are skipped, so the header
                                                ' name ticks another row with the same name.
                                                If (columnName = "hrwert" Or columnName = "renteab" Or columnName = "anrsvprozent" Or columnName = "anzzahlungen" Or columnName = "finbeg") AndAlso grd.Rows.Item(index).Cells(4).Value = "Mandant" Then
                                                    Continue For
                                                End If

                                                If cellName = columnName Then
                                                    grd.Rows.Item(index).Cells(0).Value = True
                                                    ' A matched row is removed so it cannot be ticked
                                                    ' twice; Exit For is required because continuing to
                                                    ' enumerate a List after Remove throws.
                                                    indexes.Remove(index)
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, such as an unreadable file, is shown to the user with the full
            ' exception text.
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns one array per row: for .xls/.xlsx files the sheet's ItemArray values read through
    ''' OLE DB, otherwise the lines of the text file split by schema.Separator. The data itself is
    ''' always read from schema.Pfad; the path argument only chooses the branch.
    ''' </summary>
    Private Function readText(ByVal path As String, ByVal max As Integer) As Object()()
        If path.Trim().EndsWith(".xlsx") Or path.Trim.EndsWith(".xls") Then
            Dim ds As DataSet = Nothing
            Try
                ' The sheet 'Tabelle1' is tried first. On failure the user is asked for a sheet
                ' name through an InputBox invoked on the form's thread, and a second failure
                ' propagates to convertBSSToNewFormat's catch.
                ds = excelToDT(schema.Pfad.Trim(), "Tabelle1")
            Catch ex As Exception
                ' --- Bitten um anderen Tabellen-Namen ein
                Dim tableName As String = frm.Invoke(Function()
                                                         Return InputBox("Tabelle mit Name 'Tabelle1' nicht gefunden. Bitte geben Sie einen anderen Tabellen-Namen ein.")
                                                     End Function)
                ds = excelToDT(schema.Pfad.Trim(), tableName)
            End Try
            ' Two empty slots, returned if counting or copying fails before content is replaced.
            Dim content As Object()() = New Object(1)() {}
            Dim table As DataTable = ds.Tables(0)

            ' --- Ermitteln, wie viele Zeilen tatsächlich gefüllt sind ---
            Try
                ' Counts rows up to and including the first row with an empty first cell. Example:
                ' three filled rows followed by a blank one give count 4, and the blank fourth row
                ' is later turned into Nothing by the Mitglied check. If the sheet ends without a
                ' blank row, the index error ends the loop at the same count.
                Dim count As Integer = 0
                Try
                    Do
                        count += 1
                    Loop Until table.Rows(count - 1)(0) & "" = ""
                Catch ex As Exception
                End Try
                content = New Object(count - 1)() {}

                ' --- Excel-Datei einlesen ---
                For i As Integer = 0 To count - 1
                    Try
                        ' ItemArray keeps DBNull for empty cells, which validate skips; a row that
                        ' fails to copy leaves Nothing in content and is reported on the form.
                        content(i) = table.Rows(i).ItemArray()
                    Catch ex As Exception
                        frm.writeMsg(ex)
                    End Try
                Next
            Catch ex As Exception
                msgs.Add(-1, ex.Message)
            End Try

            table = Nothing
            Return content
        Else
            ' The text branch reads with the system default encoding, unlike the Windows-1252 read
            ' of the universal path.
            Dim content As String = My.Computer.FileSystem.ReadAllText(schema.Pfad.Trim(), System.Text.Encoding.Default)
            Dim lines As String() = content.Split(vbCrLf)
            Dim fields As Object()() = New Object(lines.Length - 1)() {}

            For i As Integer = 0 To lines.Length - 1
                ' Every line becomes a row, including the first, which is the row validate
                ' inspects.
                fields(i) = lines(i).Split(schema.Separator)
            Next

            Return fields
        End If
    End Function

    ''' <summary>
    ''' Reads the whole sheet through the connection from ImportExport.connect; ']' is removed from
    ''' the name and '$' appended, which is how OLE DB addresses a worksheet in a bracketed query.
    ''' </summary>
    Private Function excelToDT(ByVal path As String, ByVal table As String) As DataSet
        Try
            Dim cn As OleDb.OleDbConnection = ImportExport.connect(path)
            Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter("select * FROM [" & ("" & table).Replace("]", "") & "$]", cn)
            Dim ds As DataSet = New DataSet
            da.Fill(ds)
            cn.Close()

            Return ds
        Catch ex As Exception
            ' The error is passed on, so that readText asks for another sheet name, and a second
            ' failure is logged under -1 by the converter.
            Throw
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Excel targets are filled cell by cell through late-bound Excel automation; other paths
    ''' receive the content as one text file. The only caller passes Me.path, which is also the save
    ''' target.
    ''' </summary>
    Private Sub writeText(ByVal path As String, ByVal content As String)
        If path.Trim().EndsWith(".xlsx") Or path.Trim().EndsWith(".xls") Then

            Dim excel As Object = CreateObject("Excel.Application")
            Dim wb = excel.Workbooks.add
            Dim ws As Object = wb.Worksheets(1)

            Try
                Dim lines As String() = content.Split(vbCrLf)
                For i As Integer = 0 To lines.Length - 1
                    Dim cells As String() = lines(i).Split(schema.Separator)

                    For j = 0 To cells.Length - 1
                        ' The leading apostrophe makes Excel store every value as text, so a value
                        ' such as '0012' keeps its zeros.
                        ws.Cells(i + 1, j + 1) = "'" + cells(j)
                    Next
                Next
            Catch ex As Exception
                msgs.Add(-1, ex.Message)
            Finally
                ' Saving and closing run in Finally, so the workbook is saved and Excel quits even
                ' after a cell error, which is logged under -1.
                wb.SaveAs(Me.path)
                wb.close
                excel.Quit
            End Try
        Else
            My.Computer.FileSystem.WriteAllText(Me.path, content, False)
        End If
    End Sub

End Class

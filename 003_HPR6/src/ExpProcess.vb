' Runs an export on a BackgroundWorker: the constructor opens the output target, then DoWork
' groups the schema's fields by table, builds one SELECT with joins and filters, and writes a
' header followed by one separator-joined line per result row. Output goes either to an Excel
' workbook through late-bound COM or to a text file, and the open, write and close steps each
' choose between them by the path's extension. Progress events carry either a bar maximum or a
' Result with row counters, which the update handler copies to the form. The completion handler
' closes the output and lists per-row error messages. Fields whose numbers are in the processor's
' excluded list are not selected from the database but filled per row by processor calls.
Imports System.ComponentModel
Imports System.Data
Imports System.IO
Imports HPRDB

Public Class ExpProcess
    Inherits BackgroundWorker

    Dim schema As ImpExpSchema
    Dim custSchema As CustomSchema
    Dim frm As frmImpExp
    '*Export
    Private oExcel As Object
    Private oBook As Object
    Private oSheet As Object
    ''' <summary>
    ''' Next worksheet row to fill; reset to 1 at the start of each export and advanced by
    ''' writeLine.
    ''' </summary>
    Private excelLine As Integer
    Private stream As StreamWriter
    ''' <summary>
    ''' Table names mapped to the aliases used in every generated clause; keys.Item throws for a
    ''' table not listed here, so such a field fails the query build.
    ''' </summary>
    Dim keys As New Dictionary(Of String, String)
    ''' <summary>
    ''' Row counters sent with ReportProgress and returned in e.Result: each visited row adds one to
    ''' gelesen and one to either fehlerfrei (written) or fehlerhaft (threw).
    ''' </summary>
    Private Class Result
        Public gelesen As Integer
        Public fehlerfrei As Integer
        Public fehlerhaft As Integer

        Sub New(gelesen As Integer, fehlerfrei As Integer, fehlerhaft As Integer)
            Me.gelesen = gelesen
            Me.fehlerfrei = fehlerfrei
            Me.fehlerhaft = fehlerhaft
        End Sub
    End Class

    Dim isCustom As Boolean
    ''' <summary>
    ''' Field numbers (ImpExpFeld.Nummer) that are not read from the database.
    ''' </summary>
    Dim excluded As New List(Of Integer) 'Excluded Fieldnumbers

    ''' <summary>
    ''' Error messages keyed by the zero-based row number; gelesen differs for each row, so Add
    ''' never meets a duplicate within one export.
    ''' </summary>
    Private msgs As New Dictionary(Of Integer, String)
    Sub New(schema As ImpExpSchema, frm As frmImpExp)
        ' processor is a field with an initializer, which runs before this constructor body, so it
        ' is usable here although declared further down.
        excluded = processor.getList
        Me.schema = schema
        If TypeOf schema Is CustomSchema Then
            isCustom = True
            custSchema = CType(schema, CustomSchema)
        Else
            isCustom = False
            custSchema = Nothing
        End If
        Me.frm = frm
        Me.WorkerReportsProgress = True
        keys.Add("Mandant", "M")
        keys.Add("Person", "P")
        keys.Add("PersDyn", "PD")
        keys.Add("PersErg", "P1")
        keys.Add("PersErg2", "P2")
        keys.Add("PersTZ", "TZ")
        keys.Add("PersVek", "VEK")
        keys.Add("PersJub", "JUB")
        ' The target is opened now, before the worker starts; a failure is only logged, and the
        ' worker then has no open target.
        Try
            openFile()
        Catch ex As Exception
            writeLog(ex.Message, True, ToolTipIcon.Error)
        End Try
    End Sub

    Private processor As New ImpExpProcessor
    Protected Sub export(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles MyBase.DoWork
        excelLine = 1
        msgs.Clear()
        Dim tables As New Dictionary(Of String, List(Of ImpExpFeld))
        'Elemente sortieren
        Dim key As String = "Person" 'Tabelle für die SQLABfrage
        ' Groups fields by table in first-seen order; the same descriptor is not added twice to
        ' one table's list.
        For Each feld As ImpExpFeld In schema.Felder
            If tables.ContainsKey(feld.Tabelle) Then
                If Not tables.Item(feld.Tabelle).Contains(feld) Then
                    tables.Item(feld.Tabelle).Add(feld)
                End If
            Else
                Dim list As New List(Of ImpExpFeld)
                list.Add(feld)
                tables.Add(feld.Tabelle, list)
            End If
        Next
        ' Without any Person field the query starts from Mandant, and then no ID column is
        ' selected and getDB is not called.
        If Not tables.ContainsKey("Person") Then
            key = "Mandant"
        End If

        ' The header may show aliases, while splitHeader keeps Table.Field names for matching
        ' fields in the loop. Both walk the same dictionary and skip PersErg.ErgEndalter, so their
        ' positions agree.
        Dim header As String = buildHeader(tables)
        ' Table.Field names in header order, independent of aliases.
        Dim splitHeader() As String = headerNames(tables)
        writeLine(header)


        ' The SELECT list comes from excludeColumn, so excluded fields have no result column;
        ' indexFld therefore tracks result columns separately from the header position.
        Dim ds As New clsMultiDS("SELECT " & buildColumns(tables) & " FROM " & buildJoin(tables) & buildWhere(tables), key, hpr5Conn)
        ReportProgress(0, 100)
        ' Rows per 1% step, with banker's rounding: 250 rows give CInt(2.5) = 2, and 50 rows or
        ' fewer give 0, in which case progress is reported after every row. The preceding
        ' ReportProgress(0, 100) sets the bar maximum to 100.
        Dim blockgroesse As Integer = CInt(ds.DataTable(key).Rows.Count / 100)
        Dim res As New Result(0, 0, 0)
        Dim index As Integer = 0
        For Each r As DataRow In ds.DataTable(key).Rows
            Try
                Dim columns(splitHeader.Length - 1) As String
                Dim id As Integer = 0
                If key = "Person" Then id = CInt(r("ID"))
                ' getDB receives this row's ID before any process* call for the row, and those
                ' calls take only a field number.
                If key = "Person" Then processor.getDB(id)
                Dim vals() As Object = r.ItemArray
                Dim indexFld As Integer = 0 'Fieldindex

                For index = 0 To splitHeader.Length - 1
                    Dim tbl As String = splitHeader(index).Split("."c)(0)
                    Dim fld As String = splitHeader(index).Split("."c)(1)
                    Dim fieldnr As Integer = 0
                    ' fieldnr is set only when the matching field is excluded; otherwise it stays
                    ' 0 and the database path below is taken.
                    For Each feld As ImpExpFeld In schema.Felder
                        If tbl = feld.Tabelle And fld = feld.Name Then
                            If excluded.Contains(feld.Nummer) Then
                                fieldnr = feld.Nummer
                                Exit For
                            End If
                        End If
                    Next
                    ' For an excluded field the processor results are tried as TZ, Jub, then Vek,
                    ' and the last non-empty one is kept.
                    If excluded.Contains(fieldnr) Then
                        Dim value As String = "" & processor.processTZ(fieldnr)
                        If value <> "" Then
                            columns(index) = value
                        End If
                        value = "" & processor.processJub(fieldnr)
                        If value <> "" Then
                            columns(index) = value
                        End If
                        value = "" & processor.processVek(fieldnr)
                        If value <> "" Then
                            columns(index) = value
                        End If
                    Else
                        ' The ID column is read but never written. indexFld counts the data
                        ' columns and skips it.
                        If key = "Person" AndAlso ds.DataTable(key).Columns.Item(indexFld).ColumnName.ToUpper = "ID" Then indexFld += 1
                        ' vals follows the SELECT order. That order matches splitHeader because
                        ' buildColumns and headerNames walk the same tables in the same order,
                        ' with excluded fields skipped by the other branch.
                        Dim value As String = CStr("" & vals(indexFld))
                        ' With FeldWerteIgnorieren the trimmed default always replaces the
                        ' database value; otherwise the default fills only an empty value.
                        For Each feld As ImpExpFeld In tables(tbl)
                            If feld.Name = fld Then
                                If feld.FeldWerteIgnorieren Then
                                    value = feld.DefaultValue.Trim
                                    Exit For
                                Else
                                    If value = "" Then
                                        value = feld.DefaultValue.Trim
                                    End If
                                    Exit For
                                End If
                            End If
                        Next
                        ' Line breaks and the separator inside a value become [nl] and [sep], so
                        ' each record stays on one line with a fixed column count; with separator
                        ' ";" the value "a;b" becomes "a[sep]b".
                        columns(index) = "" & value.Replace(vbNewLine, "[nl]").Replace(schema.Separator, "[sep]")
                        indexFld += 1
                    End If
                Next

                Dim line As String = Join(columns, schema.Separator)
                writeLine(line)
                res.fehlerfrei += 1
            Catch ex As Exception
                ' A failing row is logged without a balloon and its message kept for the log grid;
                ' the loop carries on with the next row.
                msgs.Add(res.gelesen, ex.Message)
                writeLog(ex.Message, False, ToolTipIcon.Error)
                res.fehlerhaft += 1
            End Try
            res.gelesen += 1
            If blockgroesse <> 0 Then
                If res.gelesen Mod blockgroesse = 0 Then
                    ReportProgress(0, res)
                End If
            Else
                ReportProgress(0, res)
            End If
            ' The cancel flag is checked once per row after the counters are updated, so a
            ' cancelled export still returns a Result.
            If frmImpExp.IS_CANCELLED Then Exit For
        Next

        e.Result = res
    End Sub

    ''' <summary>
    ''' A Result state copies the counters and advances the bar by one step, never past Maximum; a
    ''' numeric state resets the bar with that value as its maximum.
    ''' </summary>
    Protected Sub update(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles MyBase.ProgressChanged
        If TypeOf e.UserState Is Result Then
            Dim tmp As Result = CType(e.UserState, Result)
            frm.txtImpExpGelesen.Text = CStr(tmp.gelesen)
            frm.txtImpExpFehlerfrei.Text = CStr(tmp.fehlerfrei)
            frm.txtImpExpFehlerhaft.Text = CStr(tmp.fehlerhaft)
            If frm.pbImportExport.Maximum > frm.pbImportExport.Value Then
                frm.pbImportExport.Value += 1
            End If
        ElseIf IsNumeric(e.UserState & "") Then
            frm.pbImportExport.Maximum = CInt(e.UserState)
            frm.pbImportExport.Value = 0
        End If
        Application.DoEvents()
    End Sub

    Protected Sub finish(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MyBase.RunWorkerCompleted
        Try
            ' The output is closed first, so it is saved even if a later form update fails; if
            ' DoWork threw, reading e.Result throws and the catch only logs it.
            closeFile()
            frm.enDis(True)
            Dim res As Result = CType(e.Result, Result)
            frm.txtImpExpGelesen.Text = CStr(res.gelesen)
            frm.txtImpExpFehlerfrei.Text = CStr(res.fehlerfrei)
            frm.txtImpExpFehlerhaft.Text = CStr(res.fehlerhaft)
            frm.grdImpExpLog.Rows.Clear()
            ' Each grid row shows the zero-based row number and its message.
            For Each index As Integer In msgs.Keys
                frm.grdImpExpLog.Rows.Add(index, msgs.Item(index))
            Next
            frm.lblImpExpState.Text = ""
            frm.cmdImExpCancel.Visible = False
            writeLog("Es wurden " & res.gelesen & " Zeilen gelesen und davon waren " & res.fehlerfrei & " fehlerfrei!", True, ToolTipIcon.Info)
            frm.pbImportExport.Visible = False
            Application.DoEvents()
        Catch ex As Exception
            writeLog(ex.Message, True, ToolTipIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every grouped field, excluded ones included, writing the alias when set and otherwise
    ''' Table.Field. Aliases come from excludeColumnGetAlias, so an excluded field always shows
    ''' Table.Field.
    ''' </summary>
    Private Function buildHeader(tables As Dictionary(Of String, List(Of ImpExpFeld))) As String
        Dim reVal As String = ""
        Dim tableFields As Dictionary(Of String, List(Of String)) = excludeColumn(tables)
        Dim tableFieldsAlias As Dictionary(Of String, String) = excludeColumnGetAlias(tables)
        Dim tableIndex As Integer = 0
        Dim tableMax As Integer = tables.Keys.Count
        Dim fieldIndex As Integer = 0
        Dim fieldMax As Integer = 0
        For Each name In tables.Keys
            tableIndex += 1
            Dim names As New List(Of String)
            fieldMax = tables(name).Count
            fieldIndex = 0
            For Each feld As ImpExpFeld In tables(name)
                fieldIndex += 1
                If name = "PersErg" And feld.Name = "ErgEndalter" Then
                    'Do nothing
                Else
                    If tableFieldsAlias.ContainsKey(name & "." & feld.Name) AndAlso tableFieldsAlias.Item(name & "." & feld.Name) <> "" Then
                        reVal = reVal & tableFieldsAlias.Item(name & "." & feld.Name)
                    Else
                        reVal = reVal & name & "." & feld.Name
                    End If
                    ' The separator follows every entry except the last field of the last table;
                    ' with two tables of two fields each, entries 1 to 3 get one and entry 4 does
                    ' not.
                    If fieldIndex < fieldMax Or tableIndex < tableMax Then
                        reVal = reVal & schema.Separator
                    End If
                End If


            Next
        Next
        Return reVal
    End Function

    ''' <summary>
    ''' Same walk and ErgEndalter skip as buildHeader but always Table.Field, so export can split
    ''' each name at the dot.
    ''' </summary>
    Private Function headerNames(tables As Dictionary(Of String, List(Of ImpExpFeld))) As String()
        Dim names As New List(Of String)
        For Each name In tables.Keys
            For Each feld As ImpExpFeld In tables(name)
                If Not (name = "PersErg" And feld.Name = "ErgEndalter") Then names.Add(name & "." & feld.Name)
            Next
        Next
        Return names.ToArray
    End Function
    ''' <summary>
    ''' Each join wraps the previous expression in parentheses. Only tables with a non-excluded
    ''' field are joined. Mandant joins on Person.MID, PersErg uses LEFT JOIN so persons without
    ''' such a row stay in, and other tables use INNER JOIN on PersID.
    ''' </summary>
    Private Function buildJoin(tables As Dictionary(Of String, List(Of ImpExpFeld))) As String
        Dim tableFields As Dictionary(Of String, List(Of String)) = excludeColumn(tables)
        Dim reVal As String = ""
        If Not tableFields.ContainsKey("Person") Then
            reVal = "Mandant " & keys.Item("Mandant")
        Else
            reVal = "Person " & keys.Item("Person")
            For Each name As String In tableFields.Keys
                If name.Trim <> "Person" Then
                    If name.Trim = "Mandant" Then
                        reVal = "(" & reVal & " INNER JOIN " & name & " " & keys.Item(name) & " ON " & keys.Item(name) & ".ID=" & keys.Item("Person") & ".MID)"
                    ElseIf name.Trim = "PersErg" Then
                        reVal = "(" & reVal & " LEFT JOIN " & name & " " & keys.Item(name) & " ON " & keys.Item(name) & ".PersID=" & keys.Item("Person") & ".ID) "
                    Else
                        reVal = "(" & reVal & " INNER JOIN " & name & " " & keys.Item(name) & " ON " & keys.Item(name) & ".PersID=" & keys.Item("Person") & ".ID) "
                    End If

                End If
            Next
            ' Outside Access, Mandant is joined even without Mandant fields because buildWhere
            ' filters on its SQLBestand column.
            If hpr5Conn.server <> serverTyp.ACCESS AndAlso Not tableFields.ContainsKey("Mandant") Then
                reVal = "(" & reVal & " INNER JOIN Mandant " & keys.Item("Mandant") & " ON " & keys.Item("Mandant") & ".ID=" & keys.Item("Person") & ".MID)"
            End If
        End If
        Return reVal
    End Function
    ''' <summary>
    ''' Emits alias.column for each non-excluded field, with P.ID placed before the Person columns.
    ''' The trailing ", " is removed by appending ")" and deleting ", )", so "P.ID, P.Name, "
    ''' becomes "P.ID, P.Name".
    ''' </summary>
    Private Function buildColumns(tables As Dictionary(Of String, List(Of ImpExpFeld))) As String
        Dim tableFields As Dictionary(Of String, List(Of String)) = excludeColumn(tables)
        Dim reVal As String = ""
        For Each name As String In tableFields.Keys
            If name.Trim = "Person" Then reVal = reVal & keys.Item(name) & ".ID, "
            For Each col As String In tableFields.Item(name)
                If name = "PersErg" And col = "ErgEndalter" Then
                Else
                    reVal = reVal & keys.Item(name) & "." & col & ", "
                End If

            Next
        Next
        reVal = (reVal & ")").Replace(", )", "")
        Return reVal
    End Function

    Private Function buildWhere(tables As Dictionary(Of String, List(Of ImpExpFeld))) As String
        Dim reVal As String = ""
        If tables.ContainsKey("Person") Then
            ' Each list becomes an OR group with quotes doubled; Versorgungsart {A, B} gives
            ' (P.versorgungsart='A' OR P.versorgungsart='B'). The groups and the schema's own SQL
            ' text are joined with AND.
            If schema.Versorgungsart.Count <> 0 Then reVal = "(" & keys.Item("Person") & ".versorgungsart='" & Join(schema.Versorgungsart.Select(Function(v) ("" & v).Replace("'", "''")).ToArray, "' OR " & keys.Item("Person") & ".versorgungsart='") & "')"
            If schema.Personengruppe.Count <> 0 Then
                If reVal.Trim <> "" Then reVal = reVal & " AND "
                reVal = reVal & "(" & keys.Item("Person") & ".personengruppe='" & Join(schema.Personengruppe.Select(Function(v) ("" & v).Replace("'", "''")).ToArray, "' OR " & keys.Item("Person") & ".personengruppe='") & "')"
            End If
            If schema.SQLAbfrage.Trim <> "" Then
                If reVal.Trim <> "" Then reVal = reVal & " AND "
                reVal = reVal & schema.SQLAbfrage.Trim
            End If
        End If
        If reVal.Trim <> "" Then
            reVal = " WHERE " & reVal
        End If
        ' Outside Access the Mandant SQLBestand condition is always added, also for Mandant-only
        ' exports.
        If hpr5Conn.server <> serverTyp.ACCESS Then
            If reVal.Trim = "" Then
                reVal = " WHERE " & keys.Item("Mandant") & ".SQLBestand=" & sqlServer.SQLBestand
            Else
                reVal = reVal & " AND " & keys.Item("Mandant") & ".SQLBestand=" & sqlServer.SQLBestand
            End If
        End If
        Return reVal
    End Function

    ''' <summary>
    ''' Copies field names per table, leaving out fields whose number is excluded; a table with all
    ''' fields excluded gets no entry. Repeated names within a table are kept.
    ''' </summary>
    Private Function excludeColumn(tables As Dictionary(Of String, List(Of ImpExpFeld))) As Dictionary(Of String, List(Of String))
        Dim reVal As New Dictionary(Of String, List(Of String))
        Dim alias_ As String
        For Each table As String In tables.Keys
            alias_ = keys.Item(table)
            'Felder durchlaufen
            For Each feld As ImpExpFeld In tables(table)
                Dim skip As Boolean = False
                'Zuerst prüfen ob ein ausgeschlossenes Feld dabei ist
                For Each nr As Integer In excluded
                    If nr = feld.Nummer Then
                        skip = True
                        Exit For
                    End If
                Next
                If Not skip Then ' Alles hinzufügen
                    If reVal.ContainsKey(table) Then
                        reVal.Item(table).Add(feld.Name)
                    Else
                        Dim list As New List(Of String)
                        list.Add(feld.Name)
                        reVal.Add(table, list)
                    End If
                End If
            Next
        Next
        Return reVal
    End Function

    ''' <summary>
    ''' Same filtering, but maps "Table.Field" to the alias; the first occurrence wins, and a
    ''' missing alias becomes an empty string, which buildHeader treats as no alias.
    ''' </summary>
    Private Function excludeColumnGetAlias(tables As Dictionary(Of String, List(Of ImpExpFeld))) As Dictionary(Of String, String)
        Dim reVal As New Dictionary(Of String, String)
        Dim alias_ As String
        For Each table As String In tables.Keys
            alias_ = keys.Item(table)
            'Felder durchlaufen
            For Each feld As ImpExpFeld In tables(table)
                Dim skip As Boolean = False
                'Zuerst prüfen ob ein ausgeschlossenes Feld dabei ist
                For Each nr As Integer In excluded
                    If nr = feld.Nummer Then
                        skip = True
                        Exit For
                    End If
                Next
                If Not skip Then ' Alles hinzufügen
                    If Not reVal.ContainsKey(table & "." & feld.Name) Then
                        reVal.Add(table & "." & feld.Name, "" & feld.AliasName)
                    End If
                End If
            Next
        Next
        Return reVal
    End Function

    ''' <summary>
    ''' Appends to the schema's log file when a log path is set; the form balloon appears only on
    ''' request, and failing export rows pass False.
    ''' </summary>
    Private Sub writeLog(msg As String, ballon As Boolean, icon As ToolTipIcon)
        If schema.Log.Trim <> "" Then
            My.Computer.FileSystem.WriteAllText(schema.Log.Trim, msg & vbNewLine, True)
        End If
        If ballon Then
            frm.writeMsg(msg, icon)
        End If
    End Sub

#Region "Öffnen /Schliessen"
    ''' <summary>
    ''' The extension test is case-sensitive and repeated identically in writeLine and closeFile, so
    ''' all three pick the same target. Text output overwrites any existing file.
    ''' </summary>
    Private Sub openFile()
        If schema.Pfad.Trim.EndsWith(".xlsx") Or schema.Pfad.Trim.EndsWith(".xls") Then
            'Excel
            oExcel = CreateObject("Excel.Application")
            oBook = oExcel.Workbooks.Add
            oSheet = oBook.Worksheets(1)
        Else
            'Textdatei
            stream = My.Computer.FileSystem.OpenTextFileWriter(schema.Pfad, False)
        End If

    End Sub

    Private Sub writeLine(line As String)
        If schema.Pfad.Trim.EndsWith(".xlsx") Or schema.Pfad.Trim.EndsWith(".xls") Then
            ' Cells are split on the first character of Separator, trimmed, and prefixed with an
            ' apostrophe so Excel stores them as text.
            Dim splitted() As String = line.Split(CChar(schema.Separator))
            For index As Integer = 1 To splitted.Length
                oSheet.Cells(excelLine, index) = "'" & splitted(index - 1).Trim
            Next
            excelLine += 1
        Else
            stream.WriteLine(line)
        End If
    End Sub

    Private Sub closeFile()
        If schema.Pfad.Trim.EndsWith(".xlsx") Or schema.Pfad.Trim.EndsWith(".xls") Then
            ' SaveAs writes the workbook to the schema path before Quit ends Excel; the text
            ' writer is flushed before closing.
            oBook.SaveAs(schema.Pfad.Trim)
            oBook.close()
            oExcel.Quit()
        Else
            stream.Flush()
            stream.Close()
        End If
    End Sub


#End Region
End Class

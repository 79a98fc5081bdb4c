''' <summary>
''' Imports and exports person-related data as a separated text file, following a named schema.
''' Setting a non-empty name, in the constructor or through Name, runs loadData. That reads the
''' path, separator, person-creation flag and field list from IESchemas and turns each field into a
''' Column through FldInfo; both directions depend on those Columns. Export loads the filtered
''' Person rows, their Mandant rows by mid and each other configured table by persId, then writes a
''' header of labels and one quoted line per person. Import checks the file header against Columns,
''' then for each line finds the Mandant by Mitglied and loads or creates the person and one row per
''' other table. Each table is saved and dropped before the next lookup, and status text for every
''' line builds up in Ergebnis, which both directions return.
''' </summary>
Public Class ImpExpGenerell
    Inherits ImpExpBasis
    ''' <summary>
    ''' Schema name; it is used unescaped only in memory, and loadData doubles single quotes before
    ''' putting it into SQL.
    ''' </summary>
    Private strName As String
    ''' <summary>
    ''' Maps each trimmed table name to the column names configured for it. It is rebuilt on every
    ''' export, and the Person and Mandant entries are removed once their queries are built, so only
    ''' the remaining tables stay in it.
    ''' </summary>
    Private tables As New Dictionary(Of String, List(Of String))()
    Public Sub New(ByVal worker As System.ComponentModel.BackgroundWorker, ByVal name As String)
        MyBase.New(worker, Nothing)
        strName = name
        ' With an empty name nothing is loaded, so Columns, path and separator keep whatever the
        ' base class starts with.
        If strName <> "" Then
            loadData()
        End If
    End Sub

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal value As String)
            strName = value
            ' A non-empty name reloads the whole schema. An empty name only clears Columns, so
            ' Pfad, Separator and PersonenAnlegen keep the values of the previous schema.
            If Not strName = "" Then
                loadData()
            Else
                Columns = Nothing
            End If


        End Set
    End Property

    ''' <summary>
    ''' Validation does no checking here and reports the accumulated status unchanged.
    ''' </summary>
    Public Overrides Function validate() As String
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Expects a header line followed by data lines whose header includes the labels Mitglied and
    ''' PersNr. Each data line is imported on its own, so a failing line adds its error message and
    ''' the next line still runs.
    ''' </summary>
    Protected Overrides Function doImport() As String
        Dim lstLine As New List(Of String)
        Try
            'Datei öffnen und erste Zeile prüfen, ob Spaltenbezeichnungen stimmen
            WF.open(Me.Pfad, Me.Separator, True)
            Try
                Dim allLines As List(Of List(Of String)) = WF.allLine()
                Dim d As Integer
                If Not allLines Is Nothing Then
                    lstLine.AddRange(allLines(0))
                    For d = 0 To Me.Columns.Count - 1
                        If lstLine(d) <> Columns(d).Label Then
                            Ergebnis = "Spalten stimmen mit den Spalten der Umsetzungslogik nich überein"
                            Return Ergebnis
                        End If
                    Next

                    Dim i As Integer
                    For i = 1 To allLines.Count - 1
                        'für jede zu importierende Zeile
                        BackgroundWorker.ReportProgress(100 / (allLines.Count - 1) * i)
                        Try
                            ' Keys are the header labels. A duplicate label, or a line with fewer
                            ' cells than the header, throws here and only that line fails.
                            Dim htImportZeile As New Dictionary(Of String, String)
                            Dim row() As String = allLines(i).ToArray
                            Dim spaltenindex As Integer
                            For spaltenindex = 0 To lstLine.Count - 1
                                htImportZeile.Add(lstLine(spaltenindex), row(spaltenindex))
                            Next
                            'Person finden
                            Dim mds As clsMultiDS = Nothing
                            ' mds is Nothing here, so convertMitgliedToMid creates a fresh
                            ' clsMultiDS for this line through the ByRef parameter. An unknown
                            ' Mitglied throws and fails only this line.
                            Dim mid As Long = convertMitgliedToMid(htImportZeile("Mitglied"), mds)
                            ' Returns Nothing only when the person is missing and PersonenAnlegen
                            ' is off; a new person is added with only MID set.
                            Dim dtPers As DataTable = getPersonDataTable(htImportZeile("PersNr"), mid, mds)
                            If Not dtPers Is Nothing Then
                                'alle anderen Tabellen als Person finden
                                Dim foreignTables As New List(Of String)
                                For Each col As Column In Columns
                                    ' These are the distinct tables other than Person and Mandant;
                                    ' getForeignTables loads them and they are saved after all
                                    ' values are written.
                                    If Not foreignTables.Contains(col.Table) And col.Table <> "Person" And col.Table <> "Mandant" Then
                                        foreignTables.Add(col.Table)
                                    End If
                                Next
                                'Person updaten
                                Dim drPers As DataRow = dtPers.Rows(0)
                                For Each col As Column In Columns
                                    ' Blank cells leave the existing person field untouched, so
                                    ' only filled cells overwrite data.
                                    If col.Table = "Person" And htImportZeile(col.Label).Trim <> "" Then
                                        Dim item As DataColumn = drPers.Table.Columns(col.ColumnName)
                                        Dim value As String = htImportZeile(col.Label)
                                        drPers(col.ColumnName) = convertToDataType(item, value)
                                    End If
                                Next

                                ' The person must be written before getId runs, because a newly
                                ' created person has a database id only after the update.
                                ' DeleteTable frees the name Person so getId can load it again.
                                mds.Update("Person")
                                mds.DeleteTable("Person")
                                Dim persId As Long = getId(htImportZeile("PersNr"), mid, mds)
                                'sfremdtabelle einfügen
                                getForeignTables(foreignTables, persId, mds)
                                'für jede Spalte in spaltenzuordnung
                                For Each col As Column In Columns
                                    'wenn tabelle nicht Person oder Mandant -> also Dynamik
                                    If Not col.Table = "Person" And col.Table <> "Mandant" Then
                                        'finde Record von neuer Dynamik Tabelle
                                        Dim drDyn As DataRow = mds.DataTable(col.Table).Rows(0)
                                        'setze feld der Spalte auf Wert der Spalte von Zeile der Importdatei
                                        Dim item As DataColumn = drDyn.Table.Columns(col.ColumnName)
                                        ' Unlike Person columns, blank values are written here
                                        ' too, and convertToDataType turns them into 0, False, an
                                        ' empty string or DBNull depending on the column type.
                                        Dim value As String = htImportZeile(col.Label)

                                        ' Rows(0) exists because getForeignTables adds a row when
                                        ' the person has none in that table.
                                        drDyn(col.ColumnName) = convertToDataType(item, value)
                                    End If
                                Next
                                ' Each foreign table is saved and then removed from mds.
                                For Each item In foreignTables
                                    mds.Update(item)
                                    mds.DeleteTable(item)
                                Next
                            Else
                                ' The status text is replaced, not appended, and the loop ends, so
                                ' no later lines are imported.
                                Ergebnis = "Person existiert nicht!"
                                Exit For
                            End If

                            Ergebnis = Ergebnis & "Zeile " & i & " erfolgreich importiert!" & vbNewLine
                        Catch ex As Exception
                            ' The error is recorded with the line number and the loop goes on with
                            ' the next line.
                            Ergebnis = Ergebnis & "Zeile " & i & ": " & ex.Message & vbNewLine
                        End Try
                    Next

                End If
            Catch ex As Exception
                ' Catches errors outside the per-line handling, such as a header shorter than
                ' Columns.
                Ergebnis = Ergebnis & ex.ToString & vbNewLine
            End Try

        Catch ex As Exception
            ' Failures opening the file are shown to the user and do not reach Ergebnis.
            MsgBox(ex.ToString)
        Finally
            ' Runs on every path, including the early header-mismatch Return. That Return has
            ' already fixed its string, so the returned text lacks this suffix while the Ergebnis
            ' field still gets it.
            Ergebnis = Ergebnis & "Import abgeschlossen!"
            WF.close()
        End Try
        Return Ergebnis
    End Function

    Protected Overrides Function doExport() As String
        Try
            ' ladeDatenVonDatenbank needs at least one Person column and one Mandant column in
            ' Columns, because it reads those table entries directly.
            Dim mds As clsMultiDS = ladeDatenVonDatenbank(Filter)


            Dim strSpaltenkgf As New List(Of String)
            For Each col As Column In Columns
                ' A separator inside a label is replaced by the *sep* token; on import
                ' convertToDataType turns the token back into the separator for string columns.
                strSpaltenkgf.Add("""" & col.Label.Replace(Separator, "*sep*") & """")
            Next
            ' Schreiben
            WF.open(Me.Pfad, Me.Separator, False)
            WF.line(Join(strSpaltenkgf.ToArray, Separator))
            For i = 0 To mds.DataTable("Person").Rows.Count - 1
                ' Math.Max keeps a single person from dividing by zero. With 3 persons the steps
                ' are 100 / 2 * i, giving 0, 50 and 100.
                Me.BackgroundWorker.ReportProgress(100 / Math.Max(1, mds.DataTable("Person").Rows.Count - 1) * i)
                Try
                    Dim strZeile As New List(Of String)
                    For Each col As Column In Columns
                        ' A column named mitglied (in any case) adds one field for each Mandant
                        ' row whose id equals the person's mid. With no match, the line has one
                        ' field less than the header.
                        If col.ColumnName.ToLower() = "mitglied" Then
                            For Each dr As DataRow In mds.DataTable("Mandant").Rows
                                If dr("id") = mds.DataTable("Person").Rows(i)("mid") Then
                                    strZeile.Add("""" & dr("mitglied").Replace(Separator, "*sep*") & """")
                                End If
                            Next
                        Else
                            ' Mandant rows are matched by the person's mid, other tables by persId.
                            ' A missing row gives an empty value. Double quotes become single quotes
                            ' so the field quoting stays intact.
                            Dim drPerson As DataRow = mds.DataTable("Person").Rows(i)
                            Dim treffer() As DataRow
                            If col.Table.Trim = "Person" Then
                                treffer = New DataRow() {drPerson}
                            ElseIf col.Table.Trim = "Mandant" Then
                                treffer = mds.DataTable(col.Table).Select("id=" & drPerson("mid").ToString)
                            Else
                                treffer = mds.DataTable(col.Table).Select("persId=" & drPerson("id").ToString)
                            End If
                            Dim strWert As String = ""
                            ' Only the first matching row is used, so a person with several rows
                            ' in a foreign table exports only one of them.
                            If treffer.Length > 0 Then strWert = treffer(0).Item(col.ColumnName).ToString()
                            strZeile.Add("""" & strWert.Replace("""", "'").Replace(Separator, "*sep*") & """")
                        End If
                    Next

                    WF.line(Join(strZeile.ToArray, Separator))
                    ' i + 1 numbers the persons from 1 in the status text.
                    Ergebnis = Ergebnis & "Zeile " & i + 1 & " erfolgreich exportiert!" & vbNewLine
                Catch ex As Exception
                    ' A failing person is logged and the remaining persons are still written.
                    Ergebnis = Ergebnis & ex.ToString & vbNewLine
                End Try

            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Ergebnis = Ergebnis & "Export abgeschlossen!"
            WF.close()
        End Try
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Chooses the conversion from the lowercase name of the column's .NET type. A blank value
    ''' becomes DBNull for dates, 0 for numbers, False for Boolean and an empty string for String.
    ''' Otherwise CDate, CDbl, CInt, CLng or CBool parse it, and a value that does not parse throws
    ''' to the caller's per-line handler. For example, "42" for an Int32 column becomes 42 and ""
    ''' becomes 0.
    ''' </summary>
    Private Function convertToDataType(ByVal column As DataColumn, ByVal value As String)
        Dim tmpvalue As Object

        If Not column Is Nothing AndAlso Not column.DataType Is Nothing AndAlso Not column.DataType.Name Is Nothing Then

            If column.DataType.Name.ToLower.Trim = "datetime" Then
                If value Is Nothing OrElse value.Trim = "" Then
                    tmpvalue = DBNull.Value
                Else
                    tmpvalue = CDate(value)
                End If
                Return tmpvalue
            ElseIf column.DataType.Name.ToLower.Trim = "double" Then
                If value Is Nothing OrElse value.Trim = "" Then
                    tmpvalue = 0.0
                Else
                    tmpvalue = CDbl(value)
                End If
                Return tmpvalue
            ElseIf column.DataType.Name.ToLower.Trim = "single" Then
                If value Is Nothing OrElse value.Trim = "" Then
                    tmpvalue = 0.0
                Else
                    tmpvalue = CDbl(value)
                End If
                Return tmpvalue
            ElseIf column.DataType.Name.ToLower.Trim = "int16" Then
                If value Is Nothing OrElse value.Trim = "" Then
                    tmpvalue = 0
                Else
                    tmpvalue = CInt(value)
                End If
                Return tmpvalue
            ElseIf column.DataType.Name.ToLower.Trim = "int32" Then
                If value Is Nothing OrElse value.Trim = "" Then
                    tmpvalue = 0
                Else
                    tmpvalue = CInt(value)
                End If
                Return tmpvalue
            ElseIf column.DataType.Name.ToLower.Trim = "int64" Then
                If value Is Nothing OrElse value.Trim = "" Then
                    tmpvalue = 0
                Else
                    tmpvalue = CLng(value)
                End If
                Return tmpvalue
            ElseIf column.DataType.Name.ToLower.Trim = "boolean" Then
                If value Is Nothing OrElse value.Trim = "" Then
                    tmpvalue = False
                Else
                    tmpvalue = CBool(value)
                End If
                Return tmpvalue
            ElseIf column.DataType.Name.ToLower.Trim = "date" Then
                If value Is Nothing OrElse value.Trim = "" Then
                    tmpvalue = DBNull.Value
                Else
                    tmpvalue = CDate(value)
                End If
                Return tmpvalue
            ElseIf column.DataType.Name.ToLower.Trim = "string" Then
                If value Is Nothing OrElse value.Trim = "" Then
                    tmpvalue = ""
                Else
                    ' Turns the export token back into the separator for string columns.
                    tmpvalue = value.Replace("*sep*", Separator)
                End If
                Return tmpvalue
            End If
        End If
        ' A missing column or an unlisted type keeps the text as a string, again with *sep* turned
        ' back into the separator.
        Return value.Replace("*sep*", Separator)
    End Function
    Private Sub loadData()
        ' Loads the schema row by name, with single quotes doubled, together with the whole
        ' FldInfo table used to resolve field names.
        Dim mds As New clsMultiDS("SELECT * FROM IESchemas WHERE schName='" & Replace(strName, "'", "''") & "'", "IESchemas", GlobalVars.hpr5Conn, False)
        mds.Add("SELECT * FROM FldInfo", "FldInfo", False)
        Dim sfields As String = ""
        Dim tmpArr() As String
        Dim dv As DataView
        Dim lstColumns As List(Of Column)
        Dim tmpName As String
        Dim dt As DataTable = mds.DataTable("IESchemas")
        ' Without a matching schema row, sfields stays empty and Columns is left as it was.
        If dt.Rows.Count <> 0 Then
            With dt.Rows(0)
                Pfad = "" & .Item("schTextDatei")
                Separator = "" & .Item("schTrenn")
                PersonenAnlegen = .Item("schPersAnlegen")
                sfields = "" & .Item("schFields")
            End With
        End If
        dt = Nothing
        If sfields.Trim <> "" Then
            lstColumns = New List(Of Column)
            ' schFields is a comma list such as "Name, Vorname". Each part is trimmed, looked up
            ' by FldName in FldInfo and skipped if unknown. The trimmed part becomes the label,
            ' FldInfo's table becomes the table and FldName becomes the column name.
            tmpArr = sfields.Split(",")
            dv = mds.DataTable("FldInfo").DefaultView
            For Each tmpName In tmpArr
                dv.RowFilter = "FldName='" & Replace(tmpName.Trim, "'", "''") & "'"
                If dv.Count <> 0 Then
                    lstColumns.Add(New Column(dv(0)("TableName").ToString, tmpName.Trim, dv(0)("FldName").ToString))
                End If
            Next
            Me.Columns = lstColumns
        End If
    End Sub

    ''' <summary>
    ''' Loads the data for export in three steps, each limited by the previous one: Person by the
    ''' filter, Mandant by the collected mids, then every other table by the collected person ids.
    ''' Each step adds its table to the same clsMultiDS under the table's own name.
    ''' </summary>
    Private Function ladeDatenVonDatenbank(ByVal aktFilter As Filter) As clsMultiDS
        tables.Clear()
        For Each col As Column In Columns
            If Not tables.ContainsKey(col.Table.Trim) Then
                Dim list As New List(Of String)
                list.Add(col.ColumnName)
                tables.Add(col.Table.Trim, list)
            Else
                tables(col.Table.Trim).Add(col.ColumnName)
            End If
        Next

        Dim mds As clsMultiDS = Nothing
        Dim where As String = buildFilterString(aktFilter)
        Dim mid As New List(Of String)
        Dim persId As New List(Of String)
        ' Zunächst Personen Draufziehen
        If mds Is Nothing Then
            ' id and mid are always fetched, because the later steps and doExport match rows by
            ' them.
            mds = New clsMultiDS("SELECT id, mid, " + Join(tables("Person").ToArray, ", ") + " FROM Person" & where, "Person", GlobalVars.hpr5Conn, False)
        Else
            mds.Add("SELECT id, mid, " + Join(tables("Person").ToArray, ", ") + " FROM  Person" & where, "Person", False)
        End If
        tables.Remove("Person")
        'Alle Mids rausfinden und in Liste mid Speichern
        For Each dr As DataRow In mds.DataTable("Person").Rows
            If Not mid.Contains(dr("MID").ToString) Then
                ' Mids are collected without duplicates. For example, persons with mid 3, 3 and 7
                ' give IN (3,7).
                mid.Add(dr("MID").ToString)
            End If
            persId.Add(dr("id").ToString)
        Next
        'Danach Mandant draufziehen
        If mid.Count = 0 Then mid.Add("NULL")
        ' With no persons, the lists hold NULL, so the IN clauses stay valid SQL and return no
        ' rows.
        If persId.Count = 0 Then persId.Add("NULL")
        mds.Add("SELECT id, " + Join(tables("Mandant").ToArray, ", ") + " FROM Mandant WHERE id in (" + Join(mid.ToArray, ",") + ")", "Mandant", False)
        tables.Remove("Mandant")
        'und nun alle übrigen Tabellen der Import Spalten für alle Personen draufziehen
        For Each tbl As String In tables.Keys
            ' Each remaining table must have a persId column; it is fetched with id for matching
            ' in doExport.
            mds.Add("SELECT id, persId, " + Join(tables(tbl).ToArray, ", ") + " FROM " + tbl + " WHERE persId in (" + Join(persId.ToArray, ",") + ")", tbl, False)
        Next
        Return mds

    End Function
    ''' <summary>
    ''' Returns the first Mandant id whose Mitglied matches, and throws if there is none. The
    ''' Mandant table is dropped afterwards so the same mds can load it again later.
    ''' </summary>
    Private Function convertMitgliedToMid(ByVal mitglied As String, ByRef mds As clsMultiDS) As Long
        If mds Is Nothing Then
            mds = New clsMultiDS("SELECT id FROM Mandant WHERE Mitglied='" + Replace(mitglied, "'", "''") + "'", "Mandant", GlobalVars.hpr5Conn, False)
        End If
        Dim result As Long = CLng(mds.DataTable("Mandant").Rows(0)("id"))
        mds.DeleteTable("Mandant")
        Return result
    End Function
    Private Function getPersonDataTable(ByVal persNr As String, ByVal mid As Long, ByRef mds As clsMultiDS) As DataTable
        ' Loads the person by PersNr and MID under the table name Person; the caller updates it
        ' and removes it afterwards.
        mds.Add("SELECT * FROM Person WHERE PersNr='" + Replace(persNr, "'", "''") + "' and MID=" + CStr(mid), "Person", False)
        If mds.DataTable("Person").Rows.Count = 0 Then
            If PersonenAnlegen Then
                ' A new person gets only MID here; the caller fills the other fields from the
                ' import line before saving.
                Dim drNeu As DataRow = mds.DataTable("Person").NewRow
                drNeu("MID") = mid
                mds.DataTable("Person").Rows.Add(drNeu)
                Return mds.DataTable("Person")
            Else
                Return Nothing
            End If
        Else
            Return mds.DataTable("Person")
        End If
    End Function
    ''' <summary>
    ''' Reloads the saved person only to read its database id, then drops the table so Person can be
    ''' loaded again.
    ''' </summary>
    Private Function getId(ByVal persNr As String, ByVal mid As Long, ByRef mds As clsMultiDS) As Long
        mds.Add("SELECT id FROM Person WHERE PersNr='" + Replace(persNr, "'", "''") + "' and MID=" + CStr(mid), "Person", False)
        'Falls mehrere Personen mit derselben Persnr in Datenbank, dann erste Pers nehmen
        Dim result As Long = CLng(mds.DataTable("Person").Rows(0)("id"))
        mds.DeleteTable("Person")
        Return result
    End Function
    ''' <summary>
    ''' For each table, loads the person's rows by PersId and adds a new row holding only PersId if
    ''' there are none. The caller then writes into Rows(0) and saves the table.
    ''' </summary>
    Private Sub getForeignTables(ByVal tables As List(Of String), ByVal pid As Long, ByRef mds As clsMultiDS)
        For Each table In tables
            mds.Add("SELECT * FROM " + table + " WHERE PersId=" + CStr(pid), table, False)
            If mds.DataTable(table).Rows.Count = 0 Then
                Dim drNeu As DataRow = mds.DataTable(table).NewRow
                drNeu("PersId") = pid
                mds.DataTable(table).Rows.Add(drNeu)
            End If
        Next
    End Sub
End Class

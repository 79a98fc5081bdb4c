Imports System.Text

Module Historie
    ''' <summary>
    ''' Archives the current state of a person as pos 1 and moves older states back by one. Pos 10
    ''' is dropped, so at most ten states are kept. Nothing happens if the person row does not
    ''' exist.
    ''' </summary>
    Sub archivierePersonendaten(ByVal id As Integer)
        Dim histMDS As New clsMultiDS("SELECT [ID], [persId], [historie].[pos], [inhalt] FROM [historie] WHERE [persId]=" & id, "historie", GlobalVars.hpr5Conn, False, Nothing, False)
        histMDS.Add("select [id] from [person] where [id] = " & id, "person", False, Nothing, False)
        Dim currItem As DataRow
        If (histMDS.DataTable("person").Rows.Count > 0) Then
            For Each currItem In histMDS.DataTable("historie").Rows
                ' Column 2 is pos, by the order of the SELECT. Exit For is needed because removing
                ' a row while the loop enumerates the rows throws.
                If (currItem(2) = 10) Then
                    ' Rows.Remove takes the row out of the table without marking it deleted, so
                    ' Update would not delete it; the DELETE below removes it from the database.
                    histMDS.DataTable("historie").Rows.Remove(currItem)
                    Exit For
                End If
            Next
            ' This must run before the shift is saved, otherwise the former pos 9 would already be
            ' 10 and be deleted.
            GlobalVars.hpr5Conn.CallSQL("DELETE FROM historie WHERE Persid=" & id & " AND pos=10", False, False)
            For Each currItem In histMDS.DataTable("historie").Rows
                currItem(2) = currItem(2) + 1
            Next
            ' Saving the shift first means the old pos 1 is already 2 when the new pos 1 row is
            ' inserted.
            histMDS.Update("historie")
            Dim historieRow As DataRow = histMDS.DataTable("historie").NewRow
            historieRow(1) = id
            historieRow(2) = 1
            ' getSaveString also loads Person, PersDyn, PersJub, PersTZ and PersVek into histMDS.
            historieRow(3) = getSaveString(id, histMDS)
            histMDS.DataTable("historie").Rows.Add(historieRow)
            histMDS.Update("historie")
        End If
        histMDS = Nothing
    End Sub

    ''' <summary>
    ''' Returns, per stored pos, the columns whose value differs, keyed "Table.Column" with the
    ''' stored value. The first row read is compared with the current data, each further row with
    ''' the row read before it. Columns present in only one of the two states are not listed.
    ''' </summary>
    Function unterschiedeAnzeigen(ByVal id As Integer) As Dictionary(Of Integer, Dictionary(Of String, String))
        Dim Unterschiede As New Dictionary(Of Integer, Dictionary(Of String, String))
        Dim histMDS As New clsMultiDS("SELECT pos, inhalt FROM historie WHERE persId=" & id & " ORDER BY pos", "historie", GlobalVars.hpr5Conn, False, Nothing, False)
        Dim akt As String = getSaveString(id, histMDS)

        'Speichert alle Veränderungen
        Dim einzelnerUnterschied As Dictionary(Of String, String)

        Dim akt_map As Dictionary(Of String, Dictionary(Of String, String)) = stringToMap(akt)
        Dim itemMap As Dictionary(Of String, Dictionary(Of String, String))
        'Vergleicht für jedes Element aus dem Datenbestand...
        Dim pos As Integer
        For Each row As DataRow In histMDS.DataTable("historie").Rows
            einzelnerUnterschied = New Dictionary(Of String, String)
            pos = row("pos")
            itemMap = stringToMap(row("inhalt"))
            'für jeden gespeicherten Zustand...
            For Each item As KeyValuePair(Of String, Dictionary(Of String, String)) In akt_map
                For Each itemEntry As KeyValuePair(Of String, String) In item.Value
                    For Each itemCompIn As KeyValuePair(Of String, Dictionary(Of String, String)) In itemMap
                        For Each itemCompInEntry As KeyValuePair(Of String, String) In itemCompIn.Value
                            If item.Key = itemCompIn.Key AndAlso itemEntry.Key = itemCompInEntry.Key AndAlso itemEntry.Value <> itemCompInEntry.Value Then
                                einzelnerUnterschied.Add(itemCompIn.Key & "." & itemCompInEntry.Key, itemCompInEntry.Value)
                            End If
                        Next
                    Next
                Next
            Next
            Unterschiede.Add(pos, einzelnerUnterschied)
            ' From here the state just read is the reference for the next row.
            akt_map = stringToMap(row("inhalt"))
        Next

        Return Unterschiede
    End Function

    ''' <summary>
    ''' Writes the state stored at position over the current data of the person. Rows(0) throws if
    ''' no history row exists at that position.
    ''' </summary>
    Sub zurueckrollen(ByVal id As Integer, ByVal position As Integer)
        Dim Unterschiede As New Dictionary(Of Integer, Dictionary(Of String, String))
        Dim heute As Date = Date.Today
        Dim histMDS As New clsMultiDS("SELECT * FROM historie WHERE persId=" & id & " AND pos=" & position, "historie", GlobalVars.hpr5Conn, False, Nothing, False)

        'Speichert alle Veränderungen
        'Dictionary von Dictionarys, wobei gilt: Key(main) ist die Tabelle, die Elemente sind alle Spaltennamen, die dann gesetzt werden müssen
        'Entry(Key,Value) einer gesetzten Spalte(Key) muss auf den Wert(Value) gesetzt werden

        Dim rest As String = histMDS.DataTable("historie").Rows(0)("inhalt")
        Dim restmap As New Dictionary(Of String, Dictionary(Of String, String))

        restmap = stringToMap(rest)

        'Bestand der Datenbank wird hier eingespielt:
        loadData(id, histMDS)

        ' Bestandsdaten werden wiederhergestellt
        For Each item As KeyValuePair(Of String, Dictionary(Of String, String)) In restmap
            For Each itemEntry As KeyValuePair(Of String, String) In item.Value
                ' Person and PersDyn only ever use their first row.
                If (item.Key = "Person" Or item.Key = "PersDyn") Then
                    Try
                        histMDS.DataTable(item.Key).Rows(0)(itemEntry.Key) = itemEntry.Value
                    Catch ex As Exception
                        ' A stored value the column cannot take, such as the empty string written
                        ' for a null, is set to null.
                        histMDS.DataTable(item.Key).Rows(0)(itemEntry.Key) = DBNull.Value
                    End Try
                End If
                ' Each call applies only keys starting with its table name and ignores the rest.
                setToMds(item, itemEntry, histMDS, "PersVek")
                setToMds(item, itemEntry, histMDS, "PersTZ")
                setToMds(item, itemEntry, histMDS, "PersJub")
            Next
        Next

        ' Current rows beyond the archived ones are deleted.
        For Each tabelle As String In New String() {"PersVek", "PersTZ", "PersJub"}
            Dim anzahl As Integer = 0
            While restmap.ContainsKey(tabelle & (anzahl + 1)) AndAlso restmap(tabelle & (anzahl + 1)).Count > 0
                anzahl += 1
            End While
            For i As Integer = histMDS.DataTable(tabelle).Rows.Count - 1 To anzahl Step -1
                histMDS.DataTable(tabelle).Rows(i).Delete()
            Next
        Next

        'Datensätze aktualisieren:
        histMDS.Update("Person")
        histMDS.Update("PersDyn")
        histMDS.Update("PersVek")
        histMDS.Update("PersTZ")
        histMDS.Update("PersJub")
    End Sub


    ''' <summary>
    ''' Writes one stored column into the row numbered in the key, e.g. "PersTZ2" goes to Rows(1). A
    ''' number beyond the existing rows adds a row for its first column, and the following columns
    ''' of the same key then find it by count. For example, with 2 rows "PersTZ3" adds a third row
    ''' and later columns go to Rows(2).
    ''' </summary>
    Private Sub setToMds(ByVal entry As KeyValuePair(Of String, Dictionary(Of String, String)), ByVal Column As KeyValuePair(Of String, String), ByRef mds As clsMultiDS, ByVal table As String)
        If (entry.Key.StartsWith(table)) Then
            ' The text after the table name is converted implicitly to Integer and throws if it is
            ' not a number.
            Dim number As Integer = entry.Key.Replace(table, "")
            If (number <= mds.DataTable(table).Rows.Count) Then
                mds.DataTable(table).Rows(number - 1)(Column.Key) = Column.Value
            Else
                Dim row As DataRow = mds.DataTable(table).NewRow
                row(Column.Key) = Column.Value
                mds.DataTable(table).Rows.Add(row)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes Table{[col:value,col:value,]}. Each row goes into its own block, a table without rows
    ''' writes one empty block, and
    ''' null is written as an empty value. The format has no escaping, so "]}" in a value, or a comma
    ''' followed by text and a colon, splits it when read back.
    ''' </summary>
    Private Sub dtToString(ByVal table As String, ByVal mds As clsMultiDS, ByRef content As StringBuilder)
        If mds.DataTable(table).Rows.Count = 0 Then
            content.Append(table).Append("{[").Append("]}")
        End If
        Dim row As DataRow
        For Each row In mds.DataTable(table).Rows
            content.Append(table).Append("{[")
            Dim col As DataColumn
            For Each col In mds.DataTable(table).Columns
                content.Append(col.ColumnName).Append(":").Append(row(col.ColumnName)).Append(",")
            Next
            content.Append("]}")
        Next
    End Sub

    ''' <summary>
    ''' Parses the string built by getSaveString. The first block must be Person and the second
    ''' PersDyn. Further blocks are sorted by name prefix, and any other block is dropped. Each kept
    ''' block gets a numbered key, e.g. the first PersTZ block becomes PersTZ1.
    ''' </summary>
    Private Function stringToMap(ByVal content As String) As Dictionary(Of String, Dictionary(Of String, String))
        Dim map As New Dictionary(Of String, Dictionary(Of String, String))
        ' Teil-Strings
        Dim bestandS As String = content.Substring(0, content.IndexOf("]}") + 2) ' dreht sich immer um die Strings der Write-()
        ' Replace removes every occurrence of the block, not only the first.
        content = content.Replace(bestandS, "")
        Dim jubiS As String = content.Substring(0, content.IndexOf("]}") + 2) ' dreht sich immer um die Strings der Write-()
        content = content.Replace(jubiS, "")
        Dim tzListe As New List(Of String)
        Dim vekListe As New List(Of String)
        Dim jubList As New List(Of String)
        Dim sI As String
        While content <> ""
            sI = content.Substring(0, content.IndexOf("]}") + 2) ' dreht sich immer um die Strings der Write-()
            content = content.Replace(sI, "")
            If sI.StartsWith("PersJub") Then
                jubList.Add(sI)
            End If
            If sI.StartsWith("PersTZ") Then
                tzListe.Add(sI)
            End If
            If sI.StartsWith("PersVek") Then
                vekListe.Add(sI)
            End If
        End While
        ' Teilstrings in Map einspeisen
        stringToMapEntry("Person", bestandS.Replace("Person{[", "").Replace("]}", ""), map)
        stringToMapEntry("PersDyn", jubiS.Replace("PersDyn{[", "").Replace("]}", ""), map)
        For i As Integer = 1 To tzListe.Count
            stringToMapEntry("PersTZ" & i, tzListe(i - 1).Replace("PersTZ{[", "").Replace("]}", ""), map)
        Next
        For i As Integer = 1 To vekListe.Count
            stringToMapEntry("PersVek" & i, vekListe(i - 1).Replace("PersVek{[", "").Replace("]}", ""), map)
        Next
        For i As Integer = 1 To jubList.Count
            stringToMapEntry("PersJub" & i, jubList(i - 1).Replace("PersJub{[", "").Replace("]}", ""), map)
        Next

        Return map
    End Function

    ''' <summary>
    ''' Splits col:value pairs at each comma that starts the next pair or ends the block, so a value
    ''' such as 1234,5 or "Muster, Max" stays whole. The key is the text before the first colon.
    ''' Blank entries from the trailing comma are skipped. A repeated column keeps its first value,
    ''' so a multi-row block keeps only its first row.
    ''' </summary>
    Private Sub stringToMapEntry(ByVal table As String, ByVal content As String, ByRef map As Dictionary(Of String, Dictionary(Of String, String)))
        Dim stell As Dictionary(Of String, String) = New Dictionary(Of String, String)

        Dim entries() As String = RegularExpressions.Regex.Split(content, ",(?=[^,:]+:|$)")
        Dim singleValue As String
        For Each singleValue In entries
            singleValue = singleValue.Trim()
            If singleValue <> "" AndAlso singleValue.Contains(":") Then
                If Not stell.ContainsKey(singleValue.Split(":")(0)) Then
                    stell.Add(singleValue.Split(":")(0), singleValue.Replace(singleValue.Split(":")(0) & ":", ""))
                End If
            End If
        Next
        map.Add(table, stell)

    End Sub

    ''' <summary>
    ''' The block order must match stringToMap: Person first, then PersDyn.
    ''' </summary>
    Private Function getSaveString(ByVal id As Integer, ByVal mds As clsMultiDS) As String
        loadData(id, mds)
        Dim content As New StringBuilder
        dtToString("Person", mds, content)
        dtToString("PersDyn", mds, content)
        dtToString("PersJub", mds, content)
        dtToString("PersTZ", mds, content)
        dtToString("PersVek", mds, content)
        Return content.ToString()
    End Function

    ''' <summary>
    ''' mds is passed ByVal, so a clsMultiDS created here for Nothing is not seen by the caller. A
    ''' failure loading Person is passed on to the caller.
    ''' </summary>
    Private Sub loadData(ByVal id As Integer, ByVal mds As clsMultiDS)
        Try
            If (mds Is Nothing) Then
                mds = New clsMultiDS("SELECT * FROM Person WHERE ID=" & id, "Person", GlobalVars.hpr5Conn, False, Nothing, False)
            Else
                mds.Add("SELECT * FROM Person WHERE ID=" & id, "Person", False, Nothing, False)
            End If
        Catch ex As Exception
            Throw
        End Try
        mds.Add("SELECT * FROM PersDyn WHERE PersId=" & id, "PersDyn", False, Nothing, False)
        mds.Add("SELECT * FROM PersJub WHERE PersId=" & id, "PersJub", False, Nothing, False)
        mds.Add("SELECT * FROM PersTZ WHERE PersId=" & id, "PersTZ", False, Nothing, False)
        mds.Add("SELECT * FROM PersVek WHERE PersId=" & id, "PersVek", False, Nothing, False)
    End Sub

End Module

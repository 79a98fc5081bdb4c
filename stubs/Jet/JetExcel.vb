' Stand-in für den Jet/ACE-OLE-DB-Provider (System.Data.OleDb) über SQLite: eine Excel-Mappe
' hinter einer Jet-Verbindung (Extended Properties=Excel 8.0/12.0), gelesen über NPOI. Wie bei
' Jet ist jedes Blatt eine Tabelle [Name$]; mit HDR=No heißen die Spalten F1, F2, ...
Imports System.IO
Imports NPOI.SS.UserModel

Namespace Global.System.Data.OleDb

    Friend Class JetExcel

        Private ReadOnly book As IWorkbook
        Private ReadOnly hdr As Boolean

        Friend Sub New(ByVal file As String, ByVal hdr As Boolean)
            Using fs As FileStream = IO.File.OpenRead(file)
                book = WorkbookFactory.Create(fs)
            End Using
            Me.hdr = hdr
        End Sub

        Friend Function sheetNames() As List(Of String)
            Dim names As New List(Of String)
            For i As Integer = 0 To book.NumberOfSheets - 1
                names.Add(book.GetSheetName(i))
            Next
            Return names
        End Function

        ''' <summary>
        ''' SELECT * FROM [Blatt$]: der benutzte Bereich des Blatts. Eine Spalte, deren Werte alle
        ''' Zahlen (Datum, Ja/Nein) sind, hat diesen Typ, jede andere ist Text.
        ''' </summary>
        Friend Function selectSheet(ByVal sql As String) As DataTable
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(sql, "\bFROM\s+(\[[^\]]*\]|\S+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim name As String = m.Groups(1).Value.Trim("["c, "]"c).Trim("'"c).TrimEnd("$"c)
            Dim sheet As ISheet = book.GetSheet(name)
            If Not m.Success OrElse sheet Is Nothing Then Throw New OleDbException("Das Objekt '" & name & "' wurde in der Excel-Mappe nicht gefunden.", Nothing)

            Dim firstCol As Integer = Integer.MaxValue, lastCol As Integer = -1
            For r As Integer = sheet.FirstRowNum To sheet.LastRowNum
                Dim row As IRow = sheet.GetRow(r)
                If row IsNot Nothing AndAlso row.FirstCellNum >= 0 Then
                    firstCol = Math.Min(firstCol, row.FirstCellNum)
                    lastCol = Math.Max(lastCol, row.LastCellNum - 1)
                End If
            Next
            Dim values As New List(Of Object())
            For r As Integer = sheet.FirstRowNum To If(lastCol < 0, -1, sheet.LastRowNum)
                Dim row As IRow = sheet.GetRow(r)
                Dim vals(lastCol - firstCol) As Object
                For c As Integer = firstCol To lastCol
                    vals(c - firstCol) = cellValue(If(row Is Nothing, Nothing, row.GetCell(c)))
                Next
                values.Add(vals)
            Next

            Dim dt As New DataTable(name & "$")
            For col As Integer = 0 To lastCol - firstCol
                Dim c As Integer = col
                Dim colName As String = "F" & (c + 1)
                If hdr AndAlso values.Count > 0 AndAlso Not IsDBNull(values(0)(c)) Then colName = CStr(values(0)(c))
                If dt.Columns.Contains(colName) Then colName = "F" & (c + 1)
                Dim data As IEnumerable(Of Object) = values.Skip(If(hdr, 1, 0)).Select(Function(v) v(c)).Where(Function(v) Not IsDBNull(v))
                Dim types As List(Of Type) = data.Select(Function(v) v.GetType).Distinct.ToList
                ' Each column takes the CLR type of its data cells only when every non-empty cell
                ' below the header has that one type, otherwise String. Jet's Excel driver instead
                ' guesses from the first rows only (eight by default) by majority, so its column
                ' types can differ from these.
                dt.Columns.Add(colName, If(types.Count = 1, types(0), GetType(String)))
            Next
            For Each vals As Object() In values.Skip(If(hdr, 1, 0))
                Dim dr As DataRow = dt.NewRow
                For c As Integer = 0 To vals.Length - 1
                    dr(c) = If(IsDBNull(vals(c)) OrElse dt.Columns(c).DataType IsNot GetType(String), vals(c), Convert.ToString(vals(c)))
                Next
                dt.Rows.Add(dr)
            Next
            Return dt
        End Function

        Private Function cellValue(ByVal cell As ICell) As Object
            If cell Is Nothing Then Return DBNull.Value
            Dim t As CellType = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            Select Case t
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(cell) Then Return cell.DateCellValue
                    Return cell.NumericCellValue
                Case CellType.String
                    If cell.StringCellValue = "" Then Return DBNull.Value
                    Return cell.StringCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue
                Case Else
                    Return DBNull.Value
            End Select
        End Function

    End Class

End Namespace

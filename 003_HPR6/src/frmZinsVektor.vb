''' <summary>
''' Shows and edits a year-to-value series from the zinsvektor table as a two-row grid, with years
''' in row 0 and values in row 1. Loading lays out 100 consecutive years from the earliest stored
''' year. OK deletes every stored row and writes all grid columns back. The paste handler merges
''' clipboard lines of the form year, tab, value into the grid. Button1 copies the grid out in that
''' same format, so the two handlers round-trip.
''' </summary>
Friend Class frmZinsVektor

    Private Sub frmZinsVektor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.fill()
    End Sub

    Private Sub fill()
        ' Ordering by jahr makes tb.Rows(0) the earliest stored year, which becomes the first grid
        ' column.
        Dim ds As New clsMultiDS("Select * from zinsvektor order by jahr", "zinsvektor", GlobalVars.hpr5Conn, False, Nothing, False)
        Dim tb As DataTable = ds.DataTable("zinsvektor")
        Dim rows() As DataRow
        Dim startJahr As Integer
        vekGrid.ColumnCount = 100
        vekGrid.Rows.Add()
        vekGrid.Rows.Add()
        Dim headerRow As DataGridViewRow = vekGrid.Rows(0)
        Dim wertRow As DataGridViewRow = vekGrid.Rows(1)
        If tb.Rows.Count = 0 Then
            startJahr = Now.Year
        Else
            startJahr = tb.Rows(0)("jahr")

        End If
        ' An empty table or a first year before 2000 falls back to the current year. For example,
        ' a first stored year of 1995 starts the grid at this year, so the earlier years are not
        ' shown.
        If startJahr < 2000 Then startJahr = Now.Year
        Dim i As Integer
        For i = 0 To 99
            headerRow.Cells(i).Value = (startJahr + i).ToString
            ' Years with no stored row show "0". The "" & below turns a DBNull wert into an empty
            ' string.
            rows = tb.Select("Jahr=" & (startJahr + i).ToString)
            If rows.Length = 0 Then
                wertRow.Cells(i).Value = "0"
            Else
                wertRow.Cells(i).Value = "" & rows(0)("wert")
            End If
        Next
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Because the table was just emptied, the reloaded tb is normally empty, so each column
        ' appends a new row.
        GlobalVars.hpr5Conn.CallSQL("delete from zinsvektor", True, False)
        Dim ds As New clsMultiDS("Select * from zinsvektor", "zinsvektor", GlobalVars.hpr5Conn, False, Nothing, False)
        Dim tb As DataTable = ds.DataTable("zinsvektor")
        Dim row As DataRow
        Dim colCount As Integer = 0
        ' Commits a cell still being edited so its typed value is read below.
        vekGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)

        Dim headerRow As DataGridViewRow = vekGrid.Rows(0)
        Dim wertRow As DataGridViewRow = vekGrid.Rows(1)
        For Each col As DataGridViewColumn In vekGrid.Columns
            If colCount < tb.Rows.Count Then
                row = tb.Rows(colCount)
            Else
                row = tb.NewRow
                tb.Rows.Add(row)
            End If
            ' The "0" prefix turns an empty header into "0"; a header of "2030" becomes "02030",
            ' which converts to 2030.
            row("jahr") = "0" & headerRow.Cells(colCount).Value
            ' Non-numeric or empty values leave wert unset on that row.
            If IsNumeric(wertRow.Cells(colCount).Value) Then
                row("wert") = wertRow.Cells(colCount).Value
            End If
            colCount += 1
        Next
        ds.Update(tb.TableName)
        Me.Close()
    End Sub

    Private Sub cmdBerechnen_Click(sender As Object, e As EventArgs) Handles cmdBerechnen.Click
        Dim s As String = My.Computer.Clipboard.GetText()
        ' Both a CRLF and a tab are required, so single-line or untabbed text is ignored.
        If Not s.IndexOf(vbCrLf) > -1 Then Exit Sub
        If Not s.IndexOf(vbTab) > -1 Then Exit Sub
        ' Splitting on CR leaves a leading LF on later lines; Trim removes it from s1 and s2.
        Dim zin() As String = s.Split(vbCr)
        If zin.Length < 2 Then Exit Sub ' nothing to do
        Dim headerRow As DataGridViewRow = vekGrid.Rows(0)
        Dim row As DataGridViewRow = vekGrid.Rows(1)
        Dim s1, s2 As String
        Dim i, i1 As Integer
        For i = 0 To zin.Length - 1
            If zin(i).IndexOf(vbTab) > -1 Then
                s1 = zin(i).Split(vbTab)(0).Trim
                s2 = zin(i).Split(vbTab)(1).Trim
                For i1 = 0 To vekGrid.ColumnCount - 1
                    If headerRow.Cells(i1).Value = s1 Then
                        row.Cells(i1).Value = s2
                        ' Resetting i1 to 0 marks a match. Without a match the loop ends with i1
                        ' equal to ColumnCount, and a new column is appended. For example, "2150"
                        ' then tab then "1,2" adds a column.
                        i1 = 0
                        Exit For
                    End If
                Next
                If i1 = vekGrid.ColumnCount Then
                    vekGrid.ColumnCount += 1
                    headerRow.Cells(vekGrid.ColumnCount - 1).Value = s1
                    row.Cells(vekGrid.ColumnCount - 1).Value = s2
                End If
            End If
        Next


    End Sub

    Private Sub ctxWertFort_Click(sender As Object, e As EventArgs) Handles ctxWertFort.Click
        Try
            If vekGrid.SelectedCells.Count > 0 Then
                Dim colIndex As Integer = vekGrid.SelectedCells.Item(0).ColumnIndex
                Dim rowIndex As Integer
                ' Row 1 is used while visible, otherwise row 2.
                If vekGrid.Rows(1).Visible Then
                    rowIndex = 1
                Else
                    rowIndex = 2
                End If
                If Not IsNumeric(vekGrid.Rows(rowIndex).Cells(colIndex).Value & "") Then
                    MsgBox("Nummerischer Wert erwartet!", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Exit Sub
                End If
                Dim wert As Double = vekGrid.Rows(rowIndex).Cells(colIndex).Value
                Dim i As Integer
                ' Copies the value into every column from the current cell's column to the last.
                For i = vekGrid.CurrentCell.ColumnIndex To vekGrid.ColumnCount - 1
                    vekGrid.Rows(rowIndex).Cells(i).Value = wert
                Next

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer
        For i = 0 To vekGrid.Columns.Count - 1
            ' Each column becomes year, tab, value, CRLF, which is the format the paste handler
            ' reads.
            sb.Append(vekGrid.Rows(0).Cells(i).Value).Append(vbTab)
            sb.Append(vekGrid.Rows(1).Cells(i).Value)
            sb.Append(vbCrLf)
        Next
        My.Computer.Clipboard.SetText(sb.ToString)
    End Sub
End Class

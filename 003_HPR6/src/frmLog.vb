''' <summary>
''' Form that shows analysis log rows from dgvLog in an 800-pixel-wide window. When the log has
''' fewer than 1000 rows, each cell's value is copied into its tooltip.
''' </summary>
Public Class frmLog

    Private Sub frmLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Width = 800

        Me.Text = "Protokoll der Analyse des zu exportierenden Bestands"
        Dim mrow As DataGridViewRow
        Dim i As Integer

        ' Logs of 1000 or more rows get no tooltips at all, which skips a loop over every cell.
        If dgvLog.Rows.Count < 1000 Then

            ' setzen der Tooltip Texte
            For Each mrow In dgvLog.Rows
                For i = 0 To mrow.Cells.Count - 1
                    mrow.Cells(i).ToolTipText = CStr(mrow.Cells(i).Value)
                Next
            Next
        End If
    End Sub
End Class

''' <summary>
''' Lists the entries of cTabellen, which the caller must fill before the form loads. Confirming
''' copies the selected entry's text into tabelleName; cancelling, or confirming with nothing
''' selected, leaves it empty.
''' </summary>
Friend Class frmBSSTabellenWahl
    Friend cTabellen As Collection
    Friend tabelleName As String = ""
    Private Sub frmBSSTabellenWahl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        For i As Integer = 1 To cTabellen.Count()
            lst.Items.Add(cTabellen(i))
        Next
    End Sub
    Private Sub btnDatabasesResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If lst.SelectedItem IsNot Nothing Then
            tabelleName = lst.SelectedItem.ToString
        End If
        Me.Close()
    End Sub
    Private Sub btnDatabasesCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
End Class

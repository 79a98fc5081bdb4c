''' <summary>
''' Gates data loading on a number fixed at construction. load passes its ids, count and progress
''' bar to the subclass's loadData only when the given nr equals the stored one; otherwise it
''' returns Nothing without loading.
''' </summary>
Public MustInherit Class DSLoader

   Private nr As String

   Public MustOverride Function loadData(ByVal mid As Long,
                                           ByVal pid As Long,
                                           ByVal bid As Long,
                                           ByVal anzahlTW As Integer,
                                           ByVal pb As ToolStripProgressBar) As DataSet

   Public Sub New(ByVal nr As String)
      Me.nr = nr
   End Sub

   Public Function load(ByVal nr As String,
                        ByVal mid As Long,
                        ByVal pid As Long,
                        ByVal bid As Long,
                        ByVal anzahlTW As Integer,
                        ByVal pb As ToolStripProgressBar) As DataSet

      If Not (Me.nr = nr) Then
         Return Nothing
      End If
      Return Me.loadData(mid, pid, bid, anzahlTW, pb)

   End Function

End Class

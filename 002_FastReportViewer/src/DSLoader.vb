' Base class for data loaders tied to one report number: load passes its arguments on to the
' subclass's loadData only when the number matches.
Imports System.Data
Imports System.Windows.Forms

Public MustInherit Class DSLoader
    Dim nr As String

    Public Sub New(nr As String)
        Me.nr = nr
    End Sub

    Public MustOverride Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

    Public Function load(nr As String, mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet
        ' A loader registered for another report number returns Nothing instead of loading data.
        If Me.nr <> nr Then Return Nothing

        Return loadData(mid, pid, bid, anzahlTW, pb)
    End Function

End Class

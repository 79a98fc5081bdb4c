' Stand-in für FastReport .NET: die Vorschau (FastReport.Preview.PreviewControl) zeigt die
' aufbereiteten Seiten als Text.
Namespace Preview

    Public Class PreviewControl
        Inherits UserControl

        Private ReadOnly txt As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both,
            .Dock = DockStyle.Fill, .Font = New System.Drawing.Font(FontFamily.GenericMonospace, 9)}

        ''' <summary>
        ''' These four properties are stored but never used; pages appear as plain text, not
        ''' rendered.
        ''' </summary>
        Public Property Exports As PreviewExports
        Public Property Buttons As PreviewButtons
        Public Property PageOffset As Point
        Public Property SaveInitialDirectory As String

        Public Sub New()
            Controls.Add(txt)
        End Sub

        Public Sub Clear()
            txt.Clear()
        End Sub

        Friend Sub ShowPages(pages As List(Of PreparedPage))
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To pages.Count - 1
                sb.AppendLine("----- " & Utils.Res.Get("Page", "Seite") & " " & (i + 1) & " -----")
                For Each line In pages(i).Lines
                    sb.AppendLine(PreparedPage.LineText(line))
                Next
            Next
            txt.Text = sb.ToString
            txt.Select(0, 0)
        End Sub
    End Class

End Namespace

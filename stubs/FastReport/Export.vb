' Stand-in für FastReport .NET: Export der aufbereiteten Seiten (FastReport.Export), PDF über das
' Paket PdfPig, XLSX über NPOI.
Imports NPOI.XSSF.UserModel
Imports UglyToad.PdfPig.Content
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer

Namespace Export

    Public MustInherit Class ExportBase
        Public Property BaseName As String = ""
        Public Property ShowProgress As Boolean
        Friend MustOverride Sub Export(pages As List(Of PreparedPage), fileName As String)
    End Class

End Namespace

Namespace Export.Pdf

    ''' <summary>
    ''' A4, 9 pt; die Zellen stehen an ihrer Position aus der Vorlage (1/96 Zoll). Die Schrift ist eine
    ''' TrueType-Schrift des Systems (eingebettet), ohne eine solche Helvetica mit nur ASCII-Zeichen.
    ''' </summary>
    Public Class PDFExport
        Inherits ExportBase
        Public Property EmbeddingFonts As Boolean

        Private Shared ReadOnly schriften() As String = {
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "arial.ttf"),
            "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf"}

        Friend Overrides Sub Export(pages As List(Of PreparedPage), fileName As String)
            Dim builder As New PdfDocumentBuilder
            Dim ttf = schriften.FirstOrDefault(Function(f) File.Exists(f))
            Dim font = If(ttf Is Nothing, builder.AddStandard14Font(Standard14Font.Helvetica), builder.AddTrueTypeFont(File.ReadAllBytes(ttf)))
            For Each page In pages
                Dim pdfPage = builder.AddPage(PageSize.A4)
                Dim y As Double = pdfPage.PageSize.Height - 40
                For Each line In page.Lines
                    For Each cell In line
                        Dim text = cell.Text.Replace(vbTab, " ")
                        If ttf Is Nothing Then text = New String(text.Select(Function(c) If(AscW(c) < 32 Or AscW(c) > 126, "?"c, c)).ToArray)
                        pdfPage.AddText(text, 9, New PdfPoint(40 + cell.Left * 0.75, y), font)
                    Next
                    y -= 12
                Next
            Next
            File.WriteAllBytes(fileName, builder.Build())
        End Sub
    End Class

End Namespace

Namespace Export.OoXML

    ''' <summary>
    ''' Ein Blatt, je Zeile der aufbereiteten Seiten eine Zeile, je Textobjekt eine Zelle.
    ''' </summary>
    Public Class Excel2007Export
        Inherits ExportBase
        Public Property PrintOptimized As Boolean
        Public Property Wysiwyg As Boolean

        Friend Overrides Sub Export(pages As List(Of PreparedPage), fileName As String)
            Dim wb As New XSSFWorkbook
            Dim sheet = wb.CreateSheet("Bericht")
            Dim r As Integer = 0
            For Each page In pages
                For Each line In page.Lines
                    Dim row = sheet.CreateRow(r)
                    For c As Integer = 0 To line.Count - 1
                        row.CreateCell(c).SetCellValue(line(c).Text)
                    Next
                    r += 1
                Next
            Next
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                wb.Write(fs)
            End Using
        End Sub
    End Class

End Namespace

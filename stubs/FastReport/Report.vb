' Stand-in für FastReport .NET (Berichts-Engine, von keiner Registry geliefert): nur die Typen und
' Member, die FastReportViewer und HPR6 aufrufen. Liest die .frx-Vorlage (XML), setzt Parameter und
' registrierte Daten ein, liest Tabellen ohne solche über die Verbindung der Vorlage und bereitet
' die Seiten als schlichte Textzeilen auf.
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports FastReport.Data

Public Class Base
    Public Property Name As String = ""
    Public Property Parent As Base
End Class

Public Class TextObject
    Inherits Base
    Public Property Text As String = ""
    Public Property Font As System.Drawing.Font = New System.Drawing.Font("Arial", 10)
    Friend Left, Top As Single
End Class

''' <summary>
''' Band oder Berichtsseite der Vorlage, Art = Elementname (ReportPage, DataBand, PageHeaderBand, ...).
''' </summary>
Friend Class BandBase
    Inherits Base
    Friend Art As String
    Friend DataSource As String
    Friend ReadOnly Objects As New List(Of TextObject)
    Friend ReadOnly Bands As New List(Of BandBase)
End Class

Friend Class PreparedCell
    Friend Left As Single
    Friend Text As String
End Class

Friend Class PreparedPage
    Friend ReadOnly Lines As New List(Of List(Of PreparedCell))

    ''' <summary>
    ''' Eine Zeile als Text, die Zellen ungefähr an ihrer Position (8 Einheiten je Zeichen).
    ''' </summary>
    Friend Shared Function LineText(line As List(Of PreparedCell)) As String
        Dim sb As New System.Text.StringBuilder
        For Each cell In line
            Dim col As Integer = CInt(cell.Left / 8)
            If sb.Length < col Then sb.Append(" "c, col - sb.Length) Else If sb.Length > 0 Then sb.Append(" "c)
            sb.Append(cell.Text)
        Next
        Return sb.ToString
    End Function
End Class

Public Class ReportInfo
    Public Property Name As String = ""
    Public Property Version As String = ""
    Public Property Description As String = ""
End Class

Public Class Dictionary
    Inherits Base
    Public ReadOnly Property Connections As New List(Of DataConnectionBase)
End Class

''' <summary>
''' Nur zum Umwandeln der Zahlenwerte der Aufrufer; die Textvorschau hat keine Knöpfe.
''' </summary>
<Flags>
Public Enum PreviewExports
    None = 0
End Enum

<Flags>
Public Enum PreviewButtons
    None = 0
End Enum

Public Class Report
    Inherits Base
    Implements IDisposable

    Friend Const LinesPerPage As Integer = 60

    Public ReadOnly Property ReportInfo As New ReportInfo
    Public ReadOnly Property Dictionary As New Dictionary
    Public ReadOnly Property Parameters As New NamedCollection(Of Parameter)
    Public ReadOnly Property AllObjects As New List(Of Base)
    Public Property DoublePass As Boolean
    Public Property Preview As Global.FastReport.Preview.PreviewControl

    Friend ReadOnly PreparedPages As New List(Of PreparedPage)
    Private ReadOnly pages As New List(Of BandBase)
    Private ReadOnly data As New List(Of DataSet)
    Private ReadOnly queried As New DataSet
    ''' <summary>
    ''' Relationen der Vorlage zwischen registrierten Tabellen: Eltern, Kind, Elternspalte, Kindspalte.
    ''' </summary>
    Private ReadOnly relations As New List(Of String())
    Private ReadOnly current As New Global.System.Collections.Generic.Dictionary(Of DataTable, DataRow)

    Public Sub Load(fileName As String)
        Clear()
        Dim doc As New XmlDocument
        doc.Load(fileName)
        Dim root = doc.DocumentElement
        ReportInfo.Name = root.GetAttribute("ReportInfo.Name")
        ReportInfo.Version = root.GetAttribute("ReportInfo.Version")
        ReportInfo.Description = root.GetAttribute("ReportInfo.Description")
        For Each el In root.ChildNodes.OfType(Of XmlElement)()
            If el.Name = "Dictionary" Then
                LoadDictionary(el)
            ElseIf el.Name = "ReportPage" Then
                pages.Add(LoadBand(el, Me))
            End If
        Next
    End Sub

    Private Sub LoadDictionary(el As XmlElement)
        For Each item In el.ChildNodes.OfType(Of XmlElement)()
            If item.Name = "Relation" Then
                relations.Add({item.GetAttribute("ParentDataSource"), item.GetAttribute("ChildDataSource"), item.GetAttribute("ParentColumns"), item.GetAttribute("ChildColumns")})
            ElseIf item.Name = "Parameter" Then
                Parameters.Add(New Parameter With {.Name = item.GetAttribute("Name"), .Description = item.GetAttribute("Description"), .Parent = Dictionary})
            ElseIf item.Name.EndsWith("DataConnection") Then
                Dim conn As DataConnectionBase
                Select Case item.Name
                    Case "MsAccessDataConnection" : conn = New MsAccessDataConnection
                    Case "OleDbDataConnection" : conn = New OleDbDataConnection
                    Case Else : conn = New DataConnectionBase
                End Select
                conn.Name = item.GetAttribute("Name")
                conn.Alias = item.GetAttribute("Alias")
                conn.ConnectionString = item.GetAttribute("ConnectionString")
                conn.Parent = Dictionary
                For Each tbl In item.GetElementsByTagName("TableDataSource").OfType(Of XmlElement)()
                    Dim source As New TableDataSource With {.Name = tbl.GetAttribute("Name"), .Alias = tbl.GetAttribute("Alias"), .SelectCommand = tbl.GetAttribute("SelectCommand"), .Parent = conn}
                    For Each par In tbl.GetElementsByTagName("CommandParameter").OfType(Of XmlElement)()
                        source.Parameters.Add(New CommandParameter With {.Name = par.GetAttribute("Name"), .Expression = par.GetAttribute("Expression"),
                                              .DefaultValue = par.GetAttribute("DefaultValue"), .Parent = source})
                    Next
                    conn.Tables.Add(source)
                Next
                Dictionary.Connections.Add(conn)
            End If
        Next
    End Sub

    Private Function LoadBand(el As XmlElement, parent As Base) As BandBase
        Dim band As New BandBase With {.Name = el.GetAttribute("Name"), .Parent = parent, .Art = el.Name, .DataSource = el.GetAttribute("DataSource")}
        AllObjects.Add(band)
        For Each child In el.ChildNodes.OfType(Of XmlElement)()
            ' Only TextObject elements and elements whose name ends in Band are read; other report
            ' objects such as pictures, lines or tables are skipped entirely, where FastReport
            ' would render them.
            If child.Name = "TextObject" Then
                Dim t As New TextObject With {.Name = child.GetAttribute("Name"), .Parent = band, .Text = child.GetAttribute("Text"),
                    .Left = CSng(Val(child.GetAttribute("Left"))), .Top = CSng(Val(child.GetAttribute("Top")))}
                ' "Tahoma, 8pt, style=Bold": nur Familie und Größe
                Dim font = child.GetAttribute("Font").Split(","c)
                If font.Length > 1 Then t.Font = New System.Drawing.Font(font(0).Trim, CSng(Val(font(1))))
                band.Objects.Add(t)
                AllObjects.Add(t)
            ElseIf child.Name.EndsWith("Band") Then
                band.Bands.Add(LoadBand(child, band))
            End If
        Next
        Return band
    End Function

    Public Sub RegisterData(ds As DataSet)
        data.Add(ds)
    End Sub

    Public Sub SetParameterValue(name As String, value As Object)
        Dim p = Parameters.FindByName(name)
        If p Is Nothing Then
            p = New Parameter With {.Name = name, .Parent = Dictionary}
            Parameters.Add(p)
        End If
        p.Value = value
    End Sub

#Region "Aufbereiten"

    ''' <summary>
    ''' Jede Seite der Vorlage beginnt eine neue Seite; Seitenkopf und -fuß stehen auf jeder Seite.
    ''' </summary>
    Public Sub Prepare()
        PreparedPages.Clear()
        queried.Tables.Clear()
        For Each page In pages
            Dim header As New List(Of List(Of PreparedCell))
            Dim footer As New List(Of List(Of PreparedCell))
            Dim body As New List(Of List(Of PreparedCell))
            For Each band In page.Bands
                Select Case band.Art
                    Case "PageHeaderBand" : PrintBand(band, header)
                    Case "PageFooterBand" : PrintBand(band, footer)
                    Case Else : PrintBand(band, body)
                End Select
            Next
            ' Pages break after a fixed number of text lines rather than by band heights and paper
            ' size as in FastReport; for example, 5 header and 3 footer lines leave 60 − 5 − 3 =
            ' 52 body lines per page.
            Dim size As Integer = Math.Max(1, LinesPerPage - header.Count - footer.Count)
            Dim i As Integer = 0
            Do
                Dim prepared As New PreparedPage
                prepared.Lines.AddRange(header)
                prepared.Lines.AddRange(body.Skip(i).Take(size))
                prepared.Lines.AddRange(footer)
                PreparedPages.Add(prepared)
                i += size
            Loop While i < body.Count
        Next
        For n As Integer = 0 To PreparedPages.Count - 1
            ' [TotalPages#] is correct after every Prepare because all pages exist before
            ' numbering, and DoublePass is stored but never read; in FastReport the total page
            ' count needs a double pass.
            PreparedPages(n) = Numbered(PreparedPages(n), n + 1)
        Next
    End Sub

    Private Function Numbered(page As PreparedPage, nr As Integer) As PreparedPage
        Dim result As New PreparedPage
        For Each line In page.Lines
            result.Lines.Add(line.Select(Function(c) New PreparedCell With {.Left = c.Left,
                .Text = c.Text.Replace("[Page#]", CStr(nr)).Replace("[TotalPages#]", CStr(PreparedPages.Count))}).ToList)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Ein DataBand wiederholt sich für jede Zeile seiner Datenquelle (unter einem Master nur für
    ''' dessen Kindzeilen, wenn das DataSet oder die Vorlage die Relation kennt); Kopf und Fuß der
    ''' Daten stehen einmal davor und danach. Eine Datenquelle ohne Daten druckt nichts.
    ''' </summary>
    Private Sub PrintBand(band As BandBase, lines As List(Of List(Of PreparedCell)), Optional master As DataRow = Nothing)
        If band.Art <> "DataBand" OrElse band.DataSource = "" Then
            PrintObjects(band, lines)
            For Each child In band.Bands
                PrintBand(child, lines, master)
            Next
            Return
        End If
        Dim table = FindTable(band.DataSource)
        If table Is Nothing Then Return
        Dim rows As IEnumerable(Of DataRow) = table.Rows.Cast(Of DataRow)()
        If master IsNot Nothing Then
            Dim rel = table.ParentRelations.Cast(Of DataRelation)().FirstOrDefault(Function(r) r.ParentTable Is master.Table)
            If rel IsNot Nothing Then rows = master.GetChildRows(rel)
            Dim frxRel = relations.FirstOrDefault(Function(r) FindTable(r(0)) Is master.Table AndAlso FindTable(r(1)) Is table)
            If rel Is Nothing AndAlso frxRel IsNot Nothing Then
                rows = rows.Where(Function(r) r(frxRel(3)).ToString = master(frxRel(2)).ToString).ToList
            End If
        End If
        For Each child In band.Bands.Where(Function(b) b.Art = "DataHeaderBand")
            PrintBand(child, lines, master)
        Next
        For Each row In rows
            current(table) = row
            PrintObjects(band, lines)
            For Each child In band.Bands.Where(Function(b) b.Art <> "DataHeaderBand" And b.Art <> "DataFooterBand")
                PrintBand(child, lines, row)
            Next
        Next
        current.Remove(table)
        For Each child In band.Bands.Where(Function(b) b.Art = "DataFooterBand")
            PrintBand(child, lines, master)
        Next
    End Sub

    ''' <summary>
    ''' Objekte gleicher Höhe (Top) bilden eine Zeile, nach Left geordnet; mehrzeiliger Text gibt
    ''' mehrere Zeilen.
    ''' </summary>
    Private Sub PrintObjects(band As BandBase, lines As List(Of List(Of PreparedCell)))
        ' Layout is reduced to text lines: objects share a line only when their Top is exactly
        ' equal, and width, height, borders and the loaded Font are not applied, unlike
        ' FastReport's positioned rendering.
        For Each grp In band.Objects.GroupBy(Function(o) o.Top).OrderBy(Function(g) g.Key)
            Dim cells = grp.OrderBy(Function(o) o.Left).Select(Function(o) New With {o.Left,
                .Parts = Evaluate(o.Text).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))}).ToList
            For i As Integer = 0 To cells.Max(Function(c) c.Parts.Length) - 1
                Dim line As New List(Of PreparedCell)
                For Each c In cells
                    If i < c.Parts.Length AndAlso c.Parts(i) <> "" Then line.Add(New PreparedCell With {.Left = c.Left, .Text = c.Parts(i)})
                Next
                lines.Add(line)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Ersetzt [Parameter], [Tabelle.Spalte] (aktuelle Zeile, sonst die erste) und [Date]; alles
    ''' andere in Klammern bleibt stehen.
    ''' </summary>
    Private Function Evaluate(text As String) As String
        Return Regex.Replace(text, "\[([^\[\]]+)\]",
            Function(m)
                Dim token = m.Groups(1).Value.Trim
                If token = "Date" Then Return Today.ToShortDateString
                Dim p = Parameters.FindByName(token)
                If p IsNot Nothing Then Return If(p.Value Is Nothing, "", p.Value.ToString)
                Dim dot = token.LastIndexOf("."c)
                If dot > 0 Then
                    Dim table = FindTable(token.Substring(0, dot))
                    Dim col = token.Substring(dot + 1)
                    If table IsNot Nothing AndAlso table.Columns.Contains(col) Then
                        Dim row As DataRow = Nothing
                        If Not current.TryGetValue(table, row) AndAlso table.Rows.Count > 0 Then row = table.Rows(0)
                        If row Is Nothing Then Return ""
                        ' ein Datum ohne Uhrzeit als Datum (Format Datum eines Textobjekts)
                        If TypeOf row(col) Is Date AndAlso CDate(row(col)).TimeOfDay.Ticks = 0 Then Return CDate(row(col)).ToShortDateString
                        Return row(col).ToString
                    End If
                End If
                ' FastReport would compile and evaluate any bracketed expression; here anything
                ' not matched above is left in the output verbatim, brackets included.
                Return m.Value
            End Function)
    End Function

    ''' <summary>
    ''' Registrierte Tabelle nach Name, sonst nach dem Alias der gleichnamigen Tabelle der Vorlage.
    ''' </summary>
    Private Function FindTable(name As String) As DataTable
        Dim names As New List(Of String) From {name}
        For Each conn In Dictionary.Connections
            names.AddRange(conn.Tables.Where(Function(t) t IsNot Nothing AndAlso t.Name = name AndAlso t.Alias <> "").Select(Function(t) t.Alias))
        Next
        For Each n In names
            For Each ds In data
                For Each table As DataTable In ds.Tables
                    If String.Equals(table.TableName, n, StringComparison.OrdinalIgnoreCase) Then Return table
                Next
            Next
        Next
        Return Query(name)
    End Function

    ''' <summary>
    ''' Eine Tabelle der Vorlage ohne registrierte Daten liest sich einmal je Aufbereitung über ihre
    ''' Verbindung (Jet-Ersatz): SelectCommand mit den CommandParameter in ihrer Reihenfolge, Wert aus
    ''' der Expression ([Parameter]) oder sonst DefaultValue.
    ''' </summary>
    Private Function Query(name As String) As DataTable
        If queried.Tables.Contains(name) Then Return queried.Tables(name)
        For Each conn In Dictionary.Connections
            Dim source = conn.Tables.FirstOrDefault(Function(t) t IsNot Nothing AndAlso (t.Name = name OrElse t.Alias = name) AndAlso t.SelectCommand <> "")
            If source Is Nothing OrElse conn.ConnectionString = "" Then Continue For
            Dim table As New DataTable(name)
            ' Every connection type goes through OleDb here, whatever element the template names,
            ' and OleDb binds parameters by position, so their order in the template must match
            ' the placeholders in SelectCommand.
            Using con As New Global.System.Data.OleDb.OleDbConnection(conn.ConnectionString),
                  da As New Global.System.Data.OleDb.OleDbDataAdapter(source.SelectCommand, con)
                For Each par In source.Parameters
                    Dim p = Parameters.FindByName(par.Expression.Trim("["c, "]"c))
                    Dim value As Object = If(p Is Nothing OrElse p.Value Is Nothing, CObj(par.DefaultValue), p.Value)
                    da.SelectCommand.Parameters.Add(New Global.System.Data.OleDb.OleDbParameter(par.Name, value))
                Next
                da.Fill(table)
            End Using
            queried.Tables.Add(table)
            Return table
        Next
        Return Nothing
    End Function

#End Region

#Region "Ausgabe"

    Public Sub Show()
        Prepare()
        ShowPrepared()
    End Sub

    ''' <summary>
    ''' In die zugewiesene Vorschau, sonst in ein eigenes Vorschaufenster.
    ''' </summary>
    Public Sub ShowPrepared()
        If Preview IsNot Nothing Then
            Preview.ShowPages(PreparedPages)
            Return
        End If
        Using frm As New Form With {.Text = ReportInfo.Name, .Width = 900, .Height = 800}
            Dim pv As New Global.FastReport.Preview.PreviewControl With {.Dock = DockStyle.Fill}
            frm.Controls.Add(pv)
            pv.ShowPages(PreparedPages)
            frm.ShowDialog()
        End Using
    End Sub

    Public Sub Export(export As Global.FastReport.Export.ExportBase, fileName As String)
        export.Export(PreparedPages, fileName)
    End Sub

    Public Sub ShowPrintDialog(settings As PrinterSettings)
        Using dlg As New PrintDialog With {.PrinterSettings = settings}
            If dlg.ShowDialog() = DialogResult.OK Then PrintPrepared(settings)
        End Using
    End Sub

    ''' <summary>
    ''' Druckt die aufbereiteten Seiten über das Drucksystem; mit PrintToFile als PDF in PrintFileName.
    ''' </summary>
    Public Sub PrintPrepared(settings As PrinterSettings)
        If PreparedPages.Count = 0 Then Return
        ' With PrintToFile set and a file name given, the pages are exported as PDF instead of
        ' being written as printer-driver output.
        If settings.PrintToFile AndAlso settings.PrintFileName <> "" Then
            Export(New Global.FastReport.Export.Pdf.PDFExport, settings.PrintFileName)
            Return
        End If
        Dim index As Integer = 0
        Using doc As New PrintDocument With {.PrinterSettings = settings, .DocumentName = ReportInfo.Name},
              font As New System.Drawing.Font("Arial", 9)
            AddHandler doc.PrintPage,
                Sub(sender, e)
                    Dim y As Single = e.MarginBounds.Top
                    For Each line In PreparedPages(index).Lines
                        For Each cell In line
                            ' Einheiten der Vorlage: 1/96 Zoll, Drucker: 1/100 Zoll
                            e.Graphics.DrawString(cell.Text, font, Brushes.Black, e.MarginBounds.Left + cell.Left * 100 / 96, y)
                        Next
                        y += font.GetHeight(e.Graphics)
                    Next
                    index += 1
                    e.HasMorePages = index < PreparedPages.Count
                End Sub
            doc.Print()
        End Using
    End Sub

    Public Sub Clear()
        ReportInfo.Name = ""
        ReportInfo.Version = ""
        ReportInfo.Description = ""
        Dictionary.Connections.Clear()
        Parameters.Clear()
        AllObjects.Clear()
        PreparedPages.Clear()
        pages.Clear()
        data.Clear()
        relations.Clear()
        current.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
    End Sub

#End Region

End Class

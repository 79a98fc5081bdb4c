' Stand-in für die Crystal Reports Laufzeit: setzt einen Bericht aus Vorlage, Daten, Parametern,
' Auswahlformel und Sortierung in Zeilen um und gibt sie als PDF (PdfPig), XLS (NPOI), Druck oder
' Vorschautext aus.
Imports System.Text.RegularExpressions
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Public Module Ausgabe

        ''' <summary>
        ''' Der Bericht als Zeilen aus Zellen: ein Kopf- oder Fußbereich gibt eine Zeile (ohne Inhalt
        ''' keine), ein Detailbereich eine je ausgewähltem Datensatz; Unterberichte folgen.
        ''' </summary>
        Public Function zeilen(doc As ReportDocument) As List(Of String())
            ' Unlike Crystal Reports, which places each object at its position on the page with
            ' its own font and format, this stub turns each section into one row of cell texts in
            ' object order. Detail sections repeat once per selected record, and subreports are
            ' appended after the whole main report rather than appearing inside their section.
            Dim result As New List(Of String())
            For Each sec As Section In doc.ReportDefinition.Sections
                If sec.Suppress Then Continue For
                If sec.TableName <> "" Then
                    For Each row As DataRow In datensaetze(doc, sec.TableName)
                        result.Add(sec.ReportObjects.Select(Function(o) wert(doc, o, row, sec.TableName)).ToArray)
                    Next
                Else
                    Dim z As String() = sec.ReportObjects.Select(Function(o) wert(doc, o, Nothing, "")).ToArray
                    If z.Any(Function(c) c <> "") Then result.Add(z)
                End If
            Next
            For Each sr As ReportDocument In doc.Subreports
                result.AddRange(zeilen(sr))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Der Bericht als Text, eine Zeile je Berichtszeile (für die Vorschau).
        ''' </summary>
        Public Function text(doc As ReportDocument) As String
            Return String.Join(vbCrLf, zeilen(doc).Select(Function(z) String.Join("   ", z)))
        End Function

        ''' <summary>
        ''' Die Datensätze einer Berichtstabelle nach Auswahlformel und Sortierung.
        ''' </summary>
        Friend Function datensaetze(doc As ReportDocument, tableName As String) As DataRow()
            Dim t As Table = doc.Database.Tables(tableName)
            If t Is Nothing Then Return New DataRow() {}
            Dim dt As DataTable = daten(t)
            If dt Is Nothing Then Return New DataRow() {}
            Dim sort As String = String.Join(", ", doc.DataDefinition.SortFields.
                Where(Function(s) s.Field IsNot Nothing AndAlso s.Field.TableName.Equals(t.Name, StringComparison.OrdinalIgnoreCase) AndAlso dt.Columns.Contains(s.Field.Name)).
                Select(Function(s) "[" & s.Field.Name & "]" & If(s.SortDirection = SortDirection.DescendingOrder, " DESC", " ASC")))
            Dim filter As String = zeilenfilter(doc, doc.RecordSelectionFormula, t.Name)
            Try
                ' Crystal Reports evaluates the selection formula in its own formula language and
                ' reports a formula error when it is invalid. Here only the forms that
                ' zeilenfilter translates reach DataTable.Select, and a formula Select cannot
                ' evaluate selects every row.
                Return dt.Select(filter, sort)
            Catch ex As Exception When TypeOf ex Is EvaluateException OrElse TypeOf ex Is SyntaxErrorException
                ' Eine Formel, die sich auf diese Tabelle nicht anwenden lässt, wählt nichts ab.
                Return dt.Select("", sort)
            End Try
        End Function

        ''' <summary>
        ''' Die übergebenen Daten der Tabelle; ohne sie liest die Tabelle sich aus der Datenbank, an der
        ''' sie angemeldet ist (Datei im DatabaseName, über OleDb).
        ''' </summary>
        Private Function daten(t As Table) As DataTable
            If t.Data IsNot Nothing Then Return t.Data
            Dim ci As ConnectionInfo = t.LogOnInfo.ConnectionInfo
            If ci Is Nothing OrElse Not IO.File.Exists(ci.DatabaseName) Then Return Nothing
            Try
                ' Crystal Reports logs on through the report's own database driver using the user
                ' and password from the logon info. This stub ignores those credentials and only
                ' opens the named file through the Jet OLE DB provider.
                Using con As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ci.DatabaseName)
                    Using da As New OleDb.OleDbDataAdapter("SELECT * FROM [" & t.Name.Replace("]", "]]") & "]", con)
                        Dim dt As New DataTable(t.Name)
                        da.Fill(dt)
                        t.Data = dt
                    End Using
                End Using
            Catch ex As Exception
                Trace.WriteLine("Tabelle " & t.Name & " nicht lesbar: " & ex.Message)
            End Try
            Return t.Data
        End Function

        ''' <summary>
        ''' Übersetzt die Auswahlformel in einen Zeilenfilter der Tabelle: {?P} wird zum Wert des
        ''' Parameters, {Tabelle.Feld} zur Spalte, ein Feld einer verknüpften Tabelle zur verknüpften
        ''' Spalte, "in [a, b]" zu "IN (a, b)". Nennt die Formel eine andere, nicht verknüpfte Tabelle,
        ''' gilt sie für diese Tabelle nicht ("").
        ''' </summary>
        Friend Function zeilenfilter(doc As ReportDocument, formula As String, tableName As String) As String
            If formula Is Nothing OrElse formula.Trim = "" Then Return ""
            Dim fremd As Boolean = False
            Dim f As String = Regex.Replace(formula, """([^""]*)""", Function(m) "'" & m.Groups(1).Value.Replace("'", "''") & "'")
            f = Regex.Replace(f, "\bin\s*\[([^\]]*)\]", "IN ($1)", RegexOptions.IgnoreCase)
            f = Regex.Replace(f, "\{\?([^}]+)\}", Function(m) literal(parameterwert(doc, m.Groups(1).Value)))
            f = Regex.Replace(f, "\{([^}.]+)\.([^}]+)\}",
                Function(m)
                    Dim tab As String = m.Groups(1).Value, fld As String = m.Groups(2).Value
                    If tab.Equals(tableName, StringComparison.OrdinalIgnoreCase) Then Return "[" & fld & "]"
                    For Each l As TableLink In doc.Database.Links
                        Dim s As FieldDefinition = l.SourceFields(0), d As FieldDefinition = l.DestinationFields(0)
                        If s.TableName.Equals(tab, StringComparison.OrdinalIgnoreCase) AndAlso s.Name.Equals(fld, StringComparison.OrdinalIgnoreCase) AndAlso d.TableName.Equals(tableName, StringComparison.OrdinalIgnoreCase) Then Return "[" & d.Name & "]"
                        If d.TableName.Equals(tab, StringComparison.OrdinalIgnoreCase) AndAlso d.Name.Equals(fld, StringComparison.OrdinalIgnoreCase) AndAlso s.TableName.Equals(tableName, StringComparison.OrdinalIgnoreCase) Then Return "[" & s.Name & "]"
                    Next
                    fremd = True
                    Return m.Value
                End Function)
            ' A formula that names a table with no link to this one is dropped for this table, so
            ' all its rows pass. Crystal Reports would apply such a formula across the joined
            ' data.
            If fremd Then Return ""
            Return Regex.Replace(f, "\blike\s*", " LIKE ", RegexOptions.IgnoreCase)
        End Function

        Private Function parameterwert(doc As ReportDocument, name As String) As Object
            Dim pf As ParameterField = doc.ParameterFields(name)
            Return If(pf Is Nothing, Nothing, pf.Value)
        End Function

        Private Function literal(v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return "NULL"
            If TypeOf v Is String Then Return "'" & CStr(v).Replace("'", "''") & "'"
            If TypeOf v Is Date Then Return "#" & CDate(v).ToString("MM\/dd\/yyyy", Globalization.CultureInfo.InvariantCulture) & "#"
            If TypeOf v Is Boolean Then Return If(CBool(v), "True", "False")
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Der Text eines Berichtsobjekts: Verweise {?Parameter}, {@Formel} und {Tabelle.Feld} werden
        ''' durch ihre Werte ersetzt, ein Feld aus dem aktuellen Datensatz oder sonst aus dem ersten
        ''' ausgewählten seiner Tabelle.
        ''' </summary>
        Private Function wert(doc As ReportDocument, o As ReportObject, row As DataRow, rowTable As String) As String
            If TypeOf o Is TextObject Then Return ersetzen(doc, CType(o, TextObject).Text, row, rowTable, 0)
            Dim fo As FieldObject = CType(o, FieldObject)
            If fo.DataSource Is Nothing Then Return ""
            Return ersetzen(doc, fo.DataSource.FormulaName, row, rowTable, 0)
        End Function

        Private Function ersetzen(doc As ReportDocument, s As String, row As DataRow, rowTable As String, tiefe As Integer) As String
            Return Regex.Replace(s, "\{([^}]*)\}",
                Function(m)
                    Dim n As String = m.Groups(1).Value
                    If n.StartsWith("?") Then Return wertText(parameterwert(doc, n.Substring(1)))
                    If n.StartsWith("@") Then
                        Dim ff As FormulaFieldDefinition = doc.DataDefinition.FormulaFields(n.Substring(1))
                        ' Crystal Reports evaluates a formula field as an expression. Here only
                        ' the references inside its text are replaced, and any operators or
                        ' functions appear verbatim. Nesting deeper than ten levels yields an
                        ' empty string.
                        If ff Is Nothing OrElse tiefe > 10 Then Return ""
                        Return ersetzen(doc, ff.Text, row, rowTable, tiefe + 1)
                    End If
                    Dim i As Integer = n.IndexOf("."c)
                    If i < 0 Then Return m.Value
                    Dim tab As String = n.Substring(0, i), fld As String = n.Substring(i + 1)
                    Dim r As DataRow = row
                    If r Is Nothing OrElse Not tab.Equals(rowTable, StringComparison.OrdinalIgnoreCase) Then
                        r = verknuepft(doc, datensaetze(doc, tab), row, rowTable, tab).FirstOrDefault
                    End If
                    If r Is Nothing OrElse Not r.Table.Columns.Contains(fld) Then Return ""
                    Return wertText(r(fld))
                End Function)
        End Function

        ''' <summary>
        ''' Die Datensätze der Tabelle tab, die über eine Verknüpfung der Vorlage zum aktuellen
        ''' Datensatz gehören; ohne aktuellen Datensatz oder Verknüpfung alle.
        ''' </summary>
        Private Function verknuepft(doc As ReportDocument, rows As DataRow(), row As DataRow, rowTable As String, tab As String) As IEnumerable(Of DataRow)
            If row Is Nothing Then Return rows
            For Each l As TableLink In doc.Database.Links
                Dim a As FieldDefinition = l.SourceFields(0), b As FieldDefinition = l.DestinationFields(0)
                If b.TableName.Equals(rowTable, StringComparison.OrdinalIgnoreCase) Then
                    Dim c As FieldDefinition = a : a = b : b = c
                End If
                If a.TableName.Equals(rowTable, StringComparison.OrdinalIgnoreCase) AndAlso b.TableName.Equals(tab, StringComparison.OrdinalIgnoreCase) AndAlso row.Table.Columns.Contains(a.Name) Then
                    Dim wert As String = Convert.ToString(row(a.Name))
                    Return rows.Where(Function(x) x.Table.Columns.Contains(b.Name) AndAlso Convert.ToString(x(b.Name)) = wert)
                End If
            Next
            Return rows
        End Function

        Private Function wertText(v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If TypeOf v Is Date Then
                Dim d As Date = CDate(v)
                Return If(d.TimeOfDay.Ticks = 0, d.ToShortDateString, d.ToString)
            End If
            ' Every floating-point or decimal value gets two decimals and group separators,
            ' whatever format the field has in the report. Crystal Reports uses the field's own
            ' format settings.
            If TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then Return Format(v, "#,##0.00")
            Return v.ToString
        End Function

        ''' <summary>
        ''' Schreibt die Zeilen als PDF (A4, 9 pt, Seitenumbruch nach Bedarf). Die Schrift ist eine
        ''' TrueType-Schrift des Systems (eingebettet), ohne eine solche Helvetica mit nur ASCII-Zeichen.
        ''' </summary>
        Friend Sub alsPdf(z As List(Of String()), fileName As String)
            Dim builder As New UglyToad.PdfPig.Writer.PdfDocumentBuilder()
            Dim ttf As String = {IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "arial.ttf"),
                                 "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf"}.FirstOrDefault(Function(f) IO.File.Exists(f))
            Dim font = If(ttf Is Nothing, builder.AddStandard14Font(UglyToad.PdfPig.Fonts.Standard14Fonts.Standard14Font.Helvetica), builder.AddTrueTypeFont(IO.File.ReadAllBytes(ttf)))
            Dim page As UglyToad.PdfPig.Writer.PdfPageBuilder = Nothing
            Dim y As Double = 0
            For Each line As String In druckzeilen(z, 110)
                If page Is Nothing OrElse y < 40 Then
                    page = builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4)
                    y = 800
                End If
                If ttf Is Nothing Then line = New String(line.Select(Function(c) If(AscW(c) < 32 Or AscW(c) > 126, "?"c, c)).ToArray)
                If line.Trim <> "" Then page.AddText(line, 9, New UglyToad.PdfPig.Core.PdfPoint(40, y), font)
                y -= 12
            Next
            If page Is Nothing Then builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4)
            IO.File.WriteAllBytes(fileName, builder.Build())
        End Sub

        ''' <summary>
        ''' Schreibt die Zeilen als Excel-Arbeitsmappe (.xls), eine Zelle je Berichtsobjekt.
        ''' </summary>
        Friend Sub alsXls(z As List(Of String()), fileName As String)
            Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook()
            Dim sheet = wb.CreateSheet("Bericht")
            For r As Integer = 0 To z.Count - 1
                Dim row = sheet.CreateRow(r)
                For c As Integer = 0 To z(r).Length - 1
                    Dim d As Double
                    If Double.TryParse(z(r)(c), d) Then row.CreateCell(c).SetCellValue(d) Else row.CreateCell(c).SetCellValue(z(r)(c))
                Next
            Next
            Using fs As New IO.FileStream(fileName, IO.FileMode.Create)
                wb.Write(fs)
            End Using
        End Sub

        ''' <summary>
        ''' Druckt die Zeilen über das Drucksystem mit den Drucker- und Seiteneinstellungen; mit
        ''' PrintToFile als PDF in PrintFileName.
        ''' </summary>
        Friend Sub drucken(z As List(Of String()), printerSettings As Drawing.Printing.PrinterSettings, pageSettings As Drawing.Printing.PageSettings)
            If printerSettings.PrintToFile AndAlso printerSettings.PrintFileName <> "" Then
                alsPdf(z, printerSettings.PrintFileName)
                Return
            End If
            Dim lines As List(Of String) = druckzeilen(z, 100)
            Dim naechsteZeile As Integer = 0
            Using pd As New Drawing.Printing.PrintDocument
                pd.PrinterSettings = printerSettings
                If pageSettings IsNot Nothing Then pd.DefaultPageSettings = pageSettings
                ' Every line prints in Courier New 9 regardless of each object's Font, whereas
                ' Crystal Reports prints with the fonts set in the report.
                Using font As New Drawing.Font("Courier New", 9)
                    AddHandler pd.PrintPage,
                        Sub(sender As Object, e As Drawing.Printing.PrintPageEventArgs)
                            Dim y As Single = e.MarginBounds.Top
                            Dim h As Single = font.GetHeight(e.Graphics)
                            While naechsteZeile < lines.Count AndAlso y + h <= e.MarginBounds.Bottom
                                e.Graphics.DrawString(lines(naechsteZeile), font, Drawing.Brushes.Black, e.MarginBounds.Left, y)
                                y += h
                                naechsteZeile += 1
                            End While
                            e.HasMorePages = naechsteZeile < lines.Count
                        End Sub
                    pd.Print()
                End Using
            End Using
        End Sub

        Private Function druckzeilen(z As List(Of String()), breite As Integer) As List(Of String)
            Dim result As New List(Of String)
            For Each zeile As String() In z
                Dim s As String = String.Join("   ", zeile)
                Do
                    result.Add(If(s.Length > breite, s.Substring(0, breite), s))
                    s = If(s.Length > breite, s.Substring(breite), "")
                Loop While s <> ""
            Next
            Return result
        End Function

    End Module

End Namespace

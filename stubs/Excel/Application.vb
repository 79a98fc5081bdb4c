' Platzhalter für Excel (ein Wirtsprogramm, das hier nicht zu haben ist): die Klasse, die VBs
' CreateObject("Excel.Application") über ihre ProgId findet, mit nur den Mitgliedern, die HPR6
' spät gebunden aufruft (Workbooks.Add/Open, Worksheets/Sheets, Cells(z, s)[.Value], SaveAs,
' Close, Quit). Die Arbeitsmappen liest und schreibt NPOI; neue Mappen sind .xlsx-Mappen.
Imports System.IO
Imports System.Runtime.InteropServices
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks()

        ''' <summary>
        ''' Empty in this stub, since there is no process to end; in Excel, Quit closes the
        ''' application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Dim wb As New XSSFWorkbook()
            wb.CreateSheet("Tabelle1")
            Return New Workbook(wb, Nothing)
        End Function

        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing) As Workbook
            Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Return New Workbook(WorkbookFactory.Create(fs), Filename)
            End Using
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly mappe As IWorkbook
        Private datei As String

        Friend Sub New(ByVal mappe As IWorkbook, ByVal datei As String)
            Me.mappe = mappe
            Me.datei = datei
        End Sub

        ''' <summary>Blatt nach Nummer (ab 1) oder Name.</summary>
        Public Function Worksheets(ByVal Index As Object) As Worksheet
            Dim blatt As ISheet
            If TypeOf Index Is String Then
                blatt = mappe.GetSheet(CStr(Index))
            Else
                blatt = mappe.GetSheetAt(CInt(Index) - 1)
            End If
            If blatt Is Nothing Then Throw New ArgumentException("Das Blatt '" & CStr(Index) & "' gibt es nicht.")
            Return New Worksheet(blatt)
        End Function

        Public Function Sheets(ByVal Index As Object) As Worksheet
            Return Worksheets(Index)
        End Function

        Public Sub SaveAs(ByVal Filename As String)
            datei = Filename
            Using fs As New FileStream(Filename, FileMode.Create, FileAccess.Write)
                mappe.Write(fs, True)
            End Using
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            ' If SaveChanges is omitted, nothing is saved and no question is asked, whereas Excel
            ' prompts about unsaved changes.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then SaveAs(datei)
            mappe.Close()
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly blatt As ISheet

        Friend Sub New(ByVal blatt As ISheet)
            Me.blatt = blatt
        End Sub

        ''' <summary>Zelle in Zeile und Spalte (ab 1); eine Zuweisung setzt ihren Wert.</summary>
        Public Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Object
            Get
                Return New Range(blatt, RowIndex - 1, ColumnIndex - 1)
            End Get
            Set(ByVal value As Object)
                Dim zelle As New Range(blatt, RowIndex - 1, ColumnIndex - 1)
                zelle.Value = value
            End Set
        End Property
    End Class

    Public Class Range
        Private ReadOnly blatt As ISheet
        Private ReadOnly zeile As Integer
        Private ReadOnly spalte As Integer

        Friend Sub New(ByVal blatt As ISheet, ByVal zeile As Integer, ByVal spalte As Integer)
            Me.blatt = blatt
            Me.zeile = zeile
            Me.spalte = spalte
        End Sub

        ''' <summary>
        ''' Zahl (Double), Datum, Text oder Wahrheitswert; eine leere Zelle gibt Nothing. Ein Text mit
        ''' führendem Apostroph wird ohne ihn als Text gespeichert.
        ''' </summary>
        Public Property Value As Object
            Get
                Dim z As ICell = blatt.GetRow(zeile)?.GetCell(spalte)
                If z Is Nothing Then Return Nothing
                Dim typ As CellType = If(z.CellType = CellType.Formula, z.CachedFormulaResultType, z.CellType)
                Select Case typ
                    Case CellType.Numeric
                        If DateUtil.IsCellDateFormatted(z) Then Return z.DateCellValue
                        Return z.NumericCellValue
                    Case CellType.String
                        Return z.StringCellValue
                    Case CellType.Boolean
                        Return z.BooleanCellValue
                End Select
                ' A cell holding an error value gives Nothing here, while Excel returns an error
                ' number.
                Return Nothing
            End Get
            Set(ByVal value As Object)
                Dim r As IRow = If(blatt.GetRow(zeile), blatt.CreateRow(zeile))
                Dim z As ICell = If(r.GetCell(spalte), r.CreateCell(spalte))
                If value Is Nothing OrElse IsDBNull(value) Then
                    z.SetBlank()
                ElseIf TypeOf value Is String Then
                    Dim s As String = CStr(value)
                    ' The string is always stored as text, while Excel converts an assigned string
                    ' that looks like a number or date into that value.
                    z.SetCellValue(If(s.StartsWith("'"), s.Substring(1), s))
                ElseIf TypeOf value Is Date Then
                    z.SetCellValue(CDate(value))
                ElseIf TypeOf value Is Boolean Then
                    z.SetCellValue(CBool(value))
                Else
                    z.SetCellValue(CDbl(value))
                End If
            End Set
        End Property
    End Class

End Namespace

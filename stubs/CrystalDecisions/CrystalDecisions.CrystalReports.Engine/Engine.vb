' Stand-in für die Crystal Reports Laufzeit (CrystalDecisions.CrystalReports.Engine): das
' Berichtsdokument mit Vorlage, Tabellen, Parametern, Formeln, Sortierung und Auswahlformel, nur mit
' den Mitgliedern, die HPR 6 und seine Berichtsbibliothek aufrufen. Die Vorlagen (.rpt) sind hier
' schlichte XML-Dateien (Aufbau in Vorlage.vb), die Ausgabe (Vorschau, PDF, XLS, Druck) ist Text in
' Zeilen und Spalten (Ausgabe.vb).
Imports System.ComponentModel
Imports System.Reflection
Imports CrystalDecisions.Shared

<Assembly: AssemblyVersion("13.0.4000.0")>
<Assembly: AssemblyFileVersion("13.0.4000.0")>

Namespace CrystalDecisions.CrystalReports.Engine

    ''' <summary>
    ''' Ein Bericht: lädt seine Vorlage, nimmt Daten (SetDataSource oder Anmeldung an die Datenbank),
    ''' Parameter, Auswahlformel und Sortierung und gibt ihn als PDF, XLS oder Druck aus.
    ''' </summary>
    Public Class ReportDocument
        Inherits Component

        Private _fileName As String = ""

        Public Property Name As String = ""
        Public ReadOnly Property SummaryInfo As New SummaryInfo
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property ReportDefinition As New ReportDefinition
        Public ReadOnly Property Subreports As New Subreports
        Public ReadOnly Property DataSourceConnections As New DataSourceConnections
        Public ReadOnly Property PrintOptions As New PrintOptions

        ''' <summary>
        ''' Der Pfad der geladenen Vorlage; Setzen lädt sie.
        ''' </summary>
        Public Property FileName As String
            Get
                Return _fileName
            End Get
            Set(value As String)
                Load(value)
            End Set
        End Property

        Public ReadOnly Property ParameterFields As ParameterFields
            Get
                Return DataDefinition.ParameterFields
            End Get
        End Property

        Public Property RecordSelectionFormula As String
            Get
                Return DataDefinition.RecordSelectionFormula
            End Get
            Set(value As String)
                DataDefinition.RecordSelectionFormula = value
            End Set
        End Property

        Private _clientDocument As Object

        ''' <summary>
        ''' Das Client-Dokument (Assembly CrystalDecisions.ReportAppServer.ClientDoc, über den Namen).
        ''' </summary>
        Public ReadOnly Property ReportClientDocument As Object
            Get
                If _clientDocument Is Nothing Then
                    _clientDocument = Activator.CreateInstance(Type.GetType("CrystalDecisions.ReportAppServer.ClientDoc.ReportClientDocumentClass, CrystalDecisions.ReportAppServer.ClientDoc", True), Me)
                End If
                Return _clientDocument
            End Get
        End Property

        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return _fileName <> ""
            End Get
        End Property

        Public Sub Load(filename As String)
            If Not IO.File.Exists(filename) Then Throw New IO.FileNotFoundException("Die Berichtsdatei wurde nicht gefunden.", filename)
            Using s As IO.Stream = IO.File.OpenRead(filename)
                Dim x As Xml.Linq.XElement = Xml.Linq.XElement.Load(s)
                ' Eine Datei ohne Zusammenfassung, etwa eine FastReport-Vorlage (.frx), ist kein Bericht der Laufzeit.
                If x.Name.LocalName <> "Report" OrElse x.Element("SummaryInfo") Is Nothing Then Throw New IO.InvalidDataException("Laden des Berichts fehlgeschlagen: " & filename)
                Vorlage.lesen(Me, x)
            End Using
            _fileName = filename
        End Sub

        ''' <summary>
        ''' Gibt die Daten des Berichts frei; die Vorlage bleibt beschrieben.
        ''' </summary>
        Public Sub Close()
            For Each t As Table In Database.Tables
                t.Data = Nothing
            Next
            For Each sr As ReportDocument In Subreports
                sr.Close()
            Next
        End Sub

        Public Function Clone() As Object
            Dim doc As New ReportDocument
            If IsLoaded Then doc.Load(_fileName)
            Return doc
        End Function

        ''' <summary>
        ''' Übergibt die Daten: ein DataSet verteilt seine Tabellen über den Namen an die
        ''' Berichtstabellen, eine einzelne DataTable geht an die gleichnamige oder sonst die erste.
        ''' </summary>
        Public Sub SetDataSource(dataSet As Object)
            Dim ds As DataSet = TryCast(dataSet, DataSet)
            Dim dt As DataTable = TryCast(dataSet, DataTable)
            If ds Is Nothing AndAlso dt Is Nothing Then Throw New ArgumentException("Als Datenquelle dienen nur DataSet und DataTable.")
            If ds IsNot Nothing Then
                For Each t As Table In Database.Tables
                    If ds.Tables.Contains(t.Name) Then t.Data = ds.Tables(t.Name)
                Next
            ElseIf Database.Tables.Count > 0 Then
                Dim t As Table = If(Database.Tables(dt.TableName), Database.Tables(0))
                t.Data = dt
            End If
        End Sub

        Public Sub SetDatabaseLogon(user As String, password As String)
            For Each t As Table In Database.Tables
                t.LogOnInfo.ConnectionInfo.UserID = user
                t.LogOnInfo.ConnectionInfo.Password = password
            Next
        End Sub

        Public Sub ExportToDisk(formatType As ExportFormatType, fileName As String)
            Select Case formatType
                Case ExportFormatType.PortableDocFormat
                    Ausgabe.alsPdf(Ausgabe.zeilen(Me), fileName)
                Case ExportFormatType.Excel
                    Ausgabe.alsXls(Ausgabe.zeilen(Me), fileName)
                Case Else
                    Throw New NotSupportedException("Das Exportformat " & formatType.ToString & " wird nicht unterstützt.")
            End Select
        End Sub

        Public Sub PrintToPrinter(printerSettings As Drawing.Printing.PrinterSettings, pageSettings As Drawing.Printing.PageSettings, reformatReportPageSettings As Boolean)
            Ausgabe.drucken(Ausgabe.zeilen(Me), printerSettings, pageSettings)
        End Sub

        ''' <summary>
        ''' Druckt auf den Drucker der PrintOptions; startPageN und endPageN 0 heißen alle Seiten.
        ''' </summary>
        Public Sub PrintToPrinter(nCopies As Integer, collated As Boolean, startPageN As Integer, endPageN As Integer)
            Dim ps As New Drawing.Printing.PrinterSettings
            If PrintOptions.PrinterName <> "" Then ps.PrinterName = PrintOptions.PrinterName
            ps.Copies = CShort(Math.Max(1, nCopies))
            ps.Collate = collated
            If PrintOptions.PrinterDuplex <> PrinterDuplex.Default Then ps.Duplex = CType(PrintOptions.PrinterDuplex, Drawing.Printing.Duplex)
            If startPageN > 0 Then
                ps.PrintRange = Drawing.Printing.PrintRange.SomePages
                ps.FromPage = startPageN
                ps.ToPage = If(endPageN > 0, endPageN, Integer.MaxValue)
            End If
            Ausgabe.drucken(Ausgabe.zeilen(Me), ps, ps.DefaultPageSettings)
        End Sub
    End Class

    ''' <summary>
    ''' Ein in ein Programm eingebetteter Bericht.
    ''' </summary>
    Public Class ReportClass
        Inherits ReportDocument

        ''' <summary>
        ''' Lädt die Vorlage aus der Ressource FullResourceName der Assembly, die den Bericht ableitet.
        ''' </summary>
        Public Sub New()
            Using s As IO.Stream = [GetType]().Assembly.GetManifestResourceStream(FullResourceName)
                If s IsNot Nothing Then Vorlage.lesen(Me, Xml.Linq.XElement.Load(s))
            End Using
        End Sub

        Public Overridable Property ResourceName As String = ""
        Public Overridable Property NewGenerator As Boolean
        Public Overridable Property FullResourceName As String = ""
    End Class

    ''' <summary>
    ''' Eine Liste über die Position oder den Namen (ohne Groß-/Kleinschreibung).
    ''' </summary>
    Public Class BenannteListe(Of T)
        Inherits List(Of T)
        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                Return Find(Function(x) String.Equals(CallByName(x, "Name", CallType.Get), name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class SummaryInfo
        Public Property ReportTitle As String = ""
        Public Property ReportSubject As String = ""
        Public Property ReportAuthor As String = ""
        Public Property ReportComments As String = ""
        Public Property KeywordsInReport As String = ""
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
        Public ReadOnly Property Links As New TableLinks
    End Class

    ''' <summary>
    ''' Die Tabellen eines Berichts, über die Position oder den Namen (ohne Groß-/Kleinschreibung).
    ''' </summary>
    Public Class Tables
        Inherits BenannteListe(Of Table)
    End Class

    ''' <summary>
    ''' Eine Berichtstabelle. Ihre Zeilen kommen aus SetDataSource oder, ohne übergebene Daten, aus
    ''' der Datenbank, an der sie angemeldet ist.
    ''' </summary>
    Public Class Table
        Public Property Name As String = ""
        Public ReadOnly Property Fields As New DatabaseFieldDefinitions
        Public Property LogOnInfo As New TableLogOnInfo
        Friend Property Data As DataTable

        Public Sub ApplyLogOnInfo(logOnInfo As TableLogOnInfo)
            Me.LogOnInfo = logOnInfo
        End Sub

        Public Sub SetDataSource(dataSet As Object)
            Dim ds As DataSet = TryCast(dataSet, DataSet)
            If ds IsNot Nothing Then
                If ds.Tables.Contains(Name) Then Data = ds.Tables(Name) Else If ds.Tables.Count > 0 Then Data = ds.Tables(0)
            Else
                Data = CType(dataSet, DataTable)
            End If
        End Sub
    End Class

    Public Class FieldDefinition
        Public Property Name As String = ""
        Public Property TableName As String = ""
        Public Overridable ReadOnly Property FormulaName As String
            Get
                If TableName = "" Then Return "{" & Name & "}"
                Return "{" & TableName & "." & Name & "}"
            End Get
        End Property
    End Class

    Public Class DatabaseFieldDefinition
        Inherits FieldDefinition
    End Class

    Public Class FormulaFieldDefinition
        Inherits FieldDefinition
        Public Property Text As String = ""
        Public Overrides ReadOnly Property FormulaName As String
            Get
                Return "{@" & Name & "}"
            End Get
        End Property
    End Class

    Public Class DatabaseFieldDefinitions
        Inherits BenannteListe(Of DatabaseFieldDefinition)
    End Class

    Public Class FormulaFieldDefinitions
        Inherits BenannteListe(Of FormulaFieldDefinition)
    End Class

    Public Class TableLink
        Public ReadOnly Property SourceFields As New DatabaseFieldDefinitions
        Public ReadOnly Property DestinationFields As New DatabaseFieldDefinitions
    End Class

    Public Class TableLinks
        Inherits List(Of TableLink)
    End Class

    Public Enum SortDirection
        AscendingOrder = 1
        DescendingOrder = 0
    End Enum

    Public Class SortField
        Public Property Field As FieldDefinition
        Public Property SortDirection As SortDirection = SortDirection.AscendingOrder
    End Class

    Public Class SortFields
        Inherits List(Of SortField)
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New ParameterFields
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
        Public ReadOnly Property SortFields As New SortFields
        Public Property RecordSelectionFormula As String = ""
    End Class

    ''' <summary>
    ''' Die Bereiche (Sections) mit ihren Berichtsobjekten, in der Reihenfolge der Ausgabe.
    ''' </summary>
    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections

        ''' <summary>
        ''' Alle Berichtsobjekte aller Bereiche.
        ''' </summary>
        Public ReadOnly Property ReportObjects As ReportObjects
            Get
                Dim all As New ReportObjects
                For Each s As Section In Sections
                    all.AddRange(s.ReportObjects)
                Next
                Return all
            End Get
        End Property
    End Class

    Public Class Section
        Public Property Name As String = ""
        ''' <summary>
        ''' Detailbereich: eine Zeile je Datensatz dieser Tabelle; leer bei Kopf- und Fußbereichen.
        ''' </summary>
        Public Property TableName As String = ""
        Public Property Suppress As Boolean
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    Public Class Sections
        Inherits BenannteListe(Of Section)
    End Class

    Public MustInherit Class ReportObject
        Public Property Name As String = ""
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Font As New Drawing.Font("Tahoma", 9)
        Public MustOverride ReadOnly Property Kind As ReportObjectKind
    End Class

    Public Class TextObject
        Inherits ReportObject
        Public Property Text As String = ""
        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.TextObject
            End Get
        End Property
    End Class

    Public Class FieldObject
        Inherits ReportObject
        Public Property DataSource As FieldDefinition
        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.FieldObject
            End Get
        End Property
    End Class

    Public Class ReportObjects
        Inherits BenannteListe(Of ReportObject)
    End Class

    Public Class Subreports
        Inherits BenannteListe(Of ReportDocument)
    End Class

    Public Class DataSourceConnections
        Inherits List(Of ConnectionInfo)
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
        Public Property PrinterDuplex As PrinterDuplex = PrinterDuplex.Default
    End Class

    ''' <summary>
    ''' Die Klasse, an deren ProgId HPR6 die installierte Laufzeit erkennt
    ''' (CreateObject("CrystalReports13.CellModeller.1"), Optionen).
    ''' </summary>
    <Runtime.InteropServices.ProgId("CrystalReports13.CellModeller.1")>
    Public Class CellModeller
    End Class

End Namespace

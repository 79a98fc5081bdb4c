' Stand-in für die Crystal Reports Laufzeit (CrystalDecisions.ReportAppServer.ReportDefModel): das
' Objektmodell, über das ein Bericht Feld- und Textobjekte ersetzt (z. B. Name und Personalnummer
' anonymisiert). Jedes Objekt steht für ein Berichtsobjekt des ReportDocument (Engine).
Imports System.Reflection
Imports Engine = CrystalDecisions.CrystalReports.Engine

<Assembly: AssemblyVersion("13.0.4000.0")>
<Assembly: AssemblyFileVersion("13.0.4000.0")>

Namespace CrystalDecisions.ReportAppServer.ReportDefModel

    Public Enum CrReportObjectKindEnum
        crReportObjectKindField = 1
        crReportObjectKindText = 2
        crReportObjectKindLine = 3
        crReportObjectKindBox = 4
        crReportObjectKindSubreport = 5
    End Enum

    Public Class FontClass
        Public Property Name As String = "Tahoma"
        Public Property Size As Single = 9
        Public Property Bold As Boolean
        Public Property Italic As Boolean
    End Class

    Public Class FontColorClass
        Public Property Font As New FontClass
    End Class

    Public MustInherit Class ReportObject
        Public Property Name As String = ""
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property FontColor As New FontColorClass
        ''' <summary>
        ''' Das Berichtsobjekt des ReportDocument, für das dieses Objekt steht (Nothing für neue).
        ''' </summary>
        Public Property EngineObject As Engine.ReportObject
        Public MustOverride ReadOnly Property Kind As CrReportObjectKindEnum

        Protected Sub uebernehmen(o As Engine.ReportObject)
            EngineObject = o
            Name = o.Name : Left = o.Left : Top = o.Top : Width = o.Width : Height = o.Height
        End Sub
    End Class

    Public Class FieldObject
        Inherits ReportObject
        ''' <summary>
        ''' Das angezeigte Feld, z. B. "{Person.Name}".
        ''' </summary>
        Public Property DataSource As String = ""

        Public Sub New()
        End Sub

        Public Sub New(o As Engine.FieldObject)
            uebernehmen(o)
            If o.DataSource IsNot Nothing Then DataSource = o.DataSource.FormulaName
        End Sub

        Public Overrides ReadOnly Property Kind As CrReportObjectKindEnum
            Get
                Return CrReportObjectKindEnum.crReportObjectKindField
            End Get
        End Property
    End Class

    Public Interface ISCRParagraphTextElement
        Property Text As String
    End Interface

    Public Interface ISCRParagraphFieldElement
        Property DataSource As String
    End Interface

    Public Class ParagraphTextElementClass
        Implements ISCRParagraphTextElement
        Public Property Text As String = "" Implements ISCRParagraphTextElement.Text
    End Class

    Public Class ParagraphFieldElementClass
        Implements ISCRParagraphFieldElement
        Public Property DataSource As String = "" Implements ISCRParagraphFieldElement.DataSource
    End Class

    Public Class ParagraphElementsClass
        Inherits List(Of Object)
        Public Overloads Sub Remove(index As Integer)
            RemoveAt(index)
        End Sub
        Public Function FindIndexOf(element As Object) As Integer
            Return IndexOf(element)
        End Function
    End Class

    Public Class ParagraphClass
        Public Property ParagraphElements As New ParagraphElementsClass
        Public Property FontColor As New FontColorClass
    End Class

    Public Class ParagraphsClass
        Inherits List(Of ParagraphClass)
    End Class

    ''' <summary>
    ''' Ein Textobjekt aus Absätzen; Textelemente stehen wörtlich, Feldelemente für ihr Feld.
    ''' </summary>
    Public Class TextObjectClass
        Inherits ReportObject
        Public Property Paragraphs As New ParagraphsClass

        Public Sub New()
        End Sub

        Public Sub New(o As Engine.TextObject)
            uebernehmen(o)
            ' The whole engine text becomes a single literal text element in one paragraph, so a
            ' field reference such as "{?Headline}" stays inside that text instead of appearing as
            ' a separate field element as in RAS.
            Dim p As New ParagraphClass
            p.ParagraphElements.Add(New ParagraphTextElementClass With {.Text = o.Text})
            Paragraphs.Add(p)
        End Sub

        Public Overrides ReadOnly Property Kind As CrReportObjectKindEnum
            Get
                Return CrReportObjectKindEnum.crReportObjectKindText
            End Get
        End Property

        ''' <summary>
        ''' Der Text im Format des ReportDocument: Feldelemente als "{Tabelle.Feld}".
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return String.Join(vbLf, Paragraphs.Select(Function(p) String.Concat(p.ParagraphElements.Select(
                    Function(e) If(TypeOf e Is ISCRParagraphFieldElement, CType(e, ISCRParagraphFieldElement).DataSource, CType(e, ISCRParagraphTextElement).Text)))))
            End Get
        End Property

        Public Function Clone(deep As Boolean) As TextObjectClass
            ' The deep argument is ignored: the paragraph lists are new, but their elements are
            ' the same objects, so changing an element's Text also changes the original, and
            ' FontColor is not copied but starts at its defaults; in RAS, Clone(True) copies the
            ' elements too.
            Dim c As New TextObjectClass With {.EngineObject = EngineObject, .Name = Name, .Left = Left, .Top = Top, .Width = Width, .Height = Height}
            For Each p As ParagraphClass In Paragraphs
                Dim pc As New ParagraphClass
                pc.ParagraphElements.AddRange(p.ParagraphElements)
                c.Paragraphs.Add(pc)
            Next
            Return c
        End Function
    End Class

    Public Class ReportObjectsClass
        Inherits List(Of ReportObject)
    End Class

    Public Class SectionClass
        Public Property Name As String = ""
        Public Property ReportObjects As New ReportObjectsClass
        Public Property EngineSection As Engine.Section
    End Class

    Public Class SectionsClass
        Inherits List(Of SectionClass)
    End Class

    Public Class AreaClass
        Public Property Sections As New SectionsClass
    End Class

    Public Class AreasClass
        Inherits List(Of AreaClass)
    End Class

    Public Class ReportDefinitionClass
        Public Property Areas As New AreasClass
    End Class

    Public Module Modell
        ''' <summary>
        ''' Das Objekt des Objektmodells zu einem Berichtsobjekt des ReportDocument.
        ''' </summary>
        Public Function zuObjekt(o As Engine.ReportObject) As ReportObject
            ' Only field and text objects are modelled; a line, box or subreport object fails the
            ' cast on the next line.
            If TypeOf o Is Engine.FieldObject Then Return New FieldObject(CType(o, Engine.FieldObject))
            Return New TextObjectClass(CType(o, Engine.TextObject))
        End Function
    End Module

End Namespace

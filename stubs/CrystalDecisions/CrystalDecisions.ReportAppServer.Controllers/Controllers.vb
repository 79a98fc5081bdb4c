' Stand-in für die Crystal Reports Laufzeit (CrystalDecisions.ReportAppServer.Controllers): fügt
' Berichtsobjekte eines ReportDocument hinzu, entfernt und ändert sie.
Imports System.Reflection
Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports Engine = CrystalDecisions.CrystalReports.Engine

<Assembly: AssemblyVersion("13.0.4000.0")>
<Assembly: AssemblyFileVersion("13.0.4000.0")>

Namespace CrystalDecisions.ReportAppServer.Controllers

    Public Class ReportObjectControllerClass
        Private ReadOnly doc As Engine.ReportDocument

        Public Sub New(doc As Engine.ReportDocument)
            Me.doc = doc
        End Sub

        Public Function GetReportObjectsByKind(kind As CrReportObjectKindEnum) As ReportObjectsClass
            Dim result As New ReportObjectsClass
            For Each o As Engine.ReportObject In doc.ReportDefinition.ReportObjects
                If CInt(o.Kind) = CInt(kind) Then result.Add(Modell.zuObjekt(o))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Fügt ein neues Textobjekt in den Bereich ein (ohne Bereich in den ersten).
        ''' </summary>
        Public Sub Add(reportObject As ReportObject, section As Object)
            Dim ziel As Engine.Section = If(section Is Nothing, doc.ReportDefinition.Sections.FirstOrDefault, CType(section, SectionClass).EngineSection)
            ' Only text objects can be added here; any other kind, such as a FieldObject, fails
            ' this cast, while the Crystal Reports RAS controller adds report objects of every
            ' kind.
            Dim t As TextObjectClass = CType(reportObject, TextObjectClass)
            Dim neu As New Engine.TextObject With {.Name = t.Name, .Text = t.Text, .Left = t.Left, .Top = t.Top, .Width = t.Width, .Height = t.Height}
            t.EngineObject = neu
            ziel.ReportObjects.Add(neu)
        End Sub

        Public Sub Remove(reportObject As ReportObject)
            For Each s As Engine.Section In doc.ReportDefinition.Sections
                s.ReportObjects.Remove(reportObject.EngineObject)
            Next
        End Sub

        ''' <summary>
        ''' Übernimmt den Text des geänderten Textobjekts in das Berichtsobjekt des alten.
        ''' </summary>
        Public Sub Modify(oldObject As ReportObject, newObject As ReportObject)
            ' Only the text of a text object is taken over; position, size, font and any change to
            ' a field object are dropped, whereas the RAS controller applies the whole modified
            ' object.
            Dim t As Engine.TextObject = TryCast(oldObject.EngineObject, Engine.TextObject)
            If t IsNot Nothing AndAlso TypeOf newObject Is TextObjectClass Then t.Text = CType(newObject, TextObjectClass).Text
        End Sub
    End Class

    Public Class ReportDefController2Class
        Private ReadOnly doc As Engine.ReportDocument

        Public Sub New(doc As Engine.ReportDocument)
            Me.doc = doc
            ReportObjectController = New ReportObjectControllerClass(doc)
        End Sub

        Public ReadOnly Property ReportObjectController As ReportObjectControllerClass

        ''' <summary>
        ''' Die Bereiche des Berichts mit ihren Objekten (ein Gebiet), zum Zeitpunkt des Abrufs.
        ''' </summary>
        Public ReadOnly Property ReportDefinition As ReportDefinitionClass
            Get
                Dim area As New AreaClass
                For Each s As Engine.Section In doc.ReportDefinition.Sections
                    Dim sc As New SectionClass With {.Name = s.Name, .EngineSection = s}
                    sc.ReportObjects.AddRange(s.ReportObjects.Select(AddressOf Modell.zuObjekt))
                    area.Sections.Add(sc)
                Next
                Dim rd As New ReportDefinitionClass
                rd.Areas.Add(area)
                Return rd
            End Get
        End Property
    End Class

End Namespace

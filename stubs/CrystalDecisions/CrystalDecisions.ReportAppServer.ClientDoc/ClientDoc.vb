' Stand-in für die Crystal Reports Laufzeit (CrystalDecisions.ReportAppServer.ClientDoc): das
' Client-Dokument eines ReportDocument, der Zugang zu seinen Controllern.
Imports System.Reflection
Imports CrystalDecisions.ReportAppServer.Controllers
Imports Engine = CrystalDecisions.CrystalReports.Engine

<Assembly: AssemblyVersion("13.0.4000.0")>
<Assembly: AssemblyFileVersion("13.0.4000.0")>

Namespace CrystalDecisions.ReportAppServer.ClientDoc

    Public Class ReportClientDocumentClass
        Public Sub New(doc As Engine.ReportDocument)
            ReportDefController = New ReportDefController2Class(doc)
        End Sub

        Public ReadOnly Property ReportDefController As ReportDefController2Class
    End Class

End Namespace

' Stand-in für FastReport .NET: Einstellungen und Sprachdatei (FastReport.Utils).
Namespace Utils

    Public Class Config
        Public Shared ReadOnly Property PreviewSettings As New PreviewSettings
        Public Shared ReadOnly Property ReportSettings As New ReportSettings
    End Class

    Public Class PreviewSettings
        Public Property PagesInCache As Integer
    End Class

    Public Class ReportSettings
        Public Property ShowProgress As Boolean
        Public Property ShowPerformance As Boolean
    End Class

    ''' <summary>
    ''' Sprachdatei: XML, dessen Wurzelattribute die Texte der Vorschau tragen, z. B. Page="Seite".
    ''' </summary>
    Public Class Res
        Private Shared locale As XmlDocument

        Public Shared Sub LoadLocale(stream As Stream)
            Dim doc As New XmlDocument
            doc.Load(stream)
            locale = doc
        End Sub

        Friend Shared Function [Get](key As String, defaultText As String) As String
            If locale Is Nothing OrElse Not locale.DocumentElement.HasAttribute(key) Then Return defaultText
            Return locale.DocumentElement.GetAttribute(key)
        End Function
    End Class

End Namespace

' Stand-in für FastReport .NET: Datenverbindungen, Tabellen und Parameter der Berichtsvorlage
' (FastReport.Data), nur die Member, die FastReportViewer aufruft.
Namespace Data

    Public Class DataConnectionBase
        Inherits Base
        Public Property ConnectionString As String = ""
        Public Property [Alias] As String = ""
        Public ReadOnly Property Tables As New List(Of TableDataSource)
    End Class

    Public Class MsAccessDataConnection
        Inherits DataConnectionBase
    End Class

    Public Class OleDbDataConnection
        Inherits DataConnectionBase
    End Class

    Public Class TableDataSource
        Inherits Base
        Public Property [Alias] As String = ""
        Public Property SelectCommand As String = ""
        Public ReadOnly Property Parameters As New NamedCollection(Of CommandParameter)
    End Class

    Public Class CommandParameter
        Inherits Base
        Friend Expression As String = ""
        Friend DefaultValue As String = ""
    End Class

    ''' <summary>
    ''' Parameter der Vorlage bzw. einer Tabelle; FindByName vergleicht Groß-/Kleinschreibung genau.
    ''' </summary>
    Public Class NamedCollection(Of T As Base)
        Inherits List(Of T)
        Public Function FindByName(name As String) As T
            Return Find(Function(p) p.Name = name)
        End Function
    End Class

    Public Class Parameter
        Inherits Base
        Public Property Value As Object
        Public Property Description As String = ""
    End Class

End Namespace

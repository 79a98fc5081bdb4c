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
        Public ReadOnly Property Parameters As New CommandParameterCollection
    End Class

    Public Class CommandParameter
        Inherits Base
    End Class

    ''' <summary>
    ''' FindByName vergleicht Groß-/Kleinschreibung genau.
    ''' </summary>
    Public Class CommandParameterCollection
        Inherits List(Of CommandParameter)
        Public Function FindByName(name As String) As CommandParameter
            Return Find(Function(p) p.Name = name)
        End Function
    End Class

    Public Class Parameter
        Inherits Base
        Public Property Value As Object
        Public Property Description As String = ""
    End Class

    Public Class ParameterCollection
        Inherits List(Of Parameter)
        Public Function FindByName(name As String) As Parameter
            Return Find(Function(p) p.Name = name)
        End Function
    End Class

End Namespace

' Stand-in für die Crystal Reports Laufzeit (CrystalDecisions.Shared): Anmeldedaten, Parameter und
' Aufzählungen, nur mit den Mitgliedern, die HPR 6 und seine Berichtsbibliothek aufrufen.
Imports System.Reflection

<Assembly: AssemblyVersion("13.0.4000.0")>
<Assembly: AssemblyFileVersion("13.0.4000.0")>

Namespace CrystalDecisions.Shared

    Public Enum ExportFormatType
        NoFormat = 0
        CrystalReport = 1
        RichText = 2
        WordForWindows = 3
        Excel = 4
        PortableDocFormat = 5
    End Enum

    Public Enum ConnectionInfoType
        Unknown = 0
        SQL = 1
        CRQE = 2
        MetaData = 3
    End Enum

    Public Enum ParameterValueKind
        NumberParameter = 0
        CurrencyParameter = 1
        BooleanParameter = 2
        DateParameter = 3
        StringParameter = 4
        DateTimeParameter = 5
        TimeParameter = 6
    End Enum

    Public Enum PrinterDuplex
        [Default] = 0
        Simplex = 1
        Vertical = 2
        Horizontal = 3
    End Enum

    Public Enum ReportObjectKind
        FieldObject = 1
        TextObject = 2
        LineObject = 3
        BoxObject = 4
        SubreportObject = 5
    End Enum

    ''' <summary>
    ''' Name/Wert-Paar der Verbindungsattribute.
    ''' </summary>
    Public Class NameValuePair2
        Public Property Name As Object
        Public Property Value As Object
        Public Sub New()
        End Sub
        Public Sub New(name As Object, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' Die Verbindungsattribute (NameValuePair2) als Liste.
    ''' </summary>
    Public Class NameValuePairs2
        Inherits Collections.ArrayList

        Private Function suchen(name As Object) As NameValuePair2
            For Each p As NameValuePair2 In Me
                If Equals(p.Name, name) Then Return p
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Setzt den Wert zum Namen; ein neuer Name wird angehängt.
        ''' </summary>
        Public Sub [Set](name As Object, value As Object)
            Dim p As NameValuePair2 = suchen(name)
            If p Is Nothing Then Add(New NameValuePair2(name, value)) Else p.Value = value
        End Sub

        Public Function LookupValue(name As Object) As Object
            Dim p As NameValuePair2 = suchen(name)
            Return If(p Is Nothing, Nothing, p.Value)
        End Function
    End Class

    Public Class DbConnectionAttributes
        Public Property Collection As New NameValuePairs2
    End Class

    ''' <summary>
    ''' Anmeldedaten einer Datenquelle. DatabaseName ist bei Dateidatenbanken der Pfad der Datei.
    ''' </summary>
    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
        Public Property IntegratedSecurity As Boolean
        Public Property Type As ConnectionInfoType = ConnectionInfoType.CRQE
        Public Property Attributes As New DbConnectionAttributes

        Public Sub SetConnection(server As String, database As String, user As String, password As String)
            ServerName = server : DatabaseName = database : UserID = user : Me.Password = password
        End Sub
        Public Sub SetConnection(server As String, database As String, integratedSecurity As Boolean)
            ServerName = server : DatabaseName = database : Me.IntegratedSecurity = integratedSecurity
        End Sub
        Public Sub SetLogon(user As String, password As String)
            UserID = user : Me.Password = password
        End Sub
    End Class

    Public Class TableLogOnInfo
        Public Property TableName As String = ""
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Class ParameterDiscreteValue
        Public Property Value As Object
    End Class

    ''' <summary>
    ''' Die aktuellen Werte eines Parameters.
    ''' </summary>
    Public Class ParameterValues
        Inherits List(Of ParameterDiscreteValue)
        Public Overloads Sub AddValue(value As Object)
            Add(New ParameterDiscreteValue With {.Value = value})
        End Sub
    End Class

    Public Interface IParameterField
        ReadOnly Property Name As String
        Property CurrentValues As ParameterValues
    End Interface

    Public Class ParameterField
        Implements IParameterField
        Public Property Name As String Implements IParameterField.Name
        Public Property ParameterValueType As ParameterValueKind = ParameterValueKind.StringParameter
        Public Property CurrentValues As New ParameterValues Implements IParameterField.CurrentValues
        Public Property PromptText As String = ""

        Public ReadOnly Property ParameterFieldName As String
            Get
                Return Name
            End Get
        End Property

        ''' <summary>
        ''' Der zuletzt gesetzte Wert, Nothing ohne Wert.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                Return If(CurrentValues.Count = 0, Nothing, CurrentValues(CurrentValues.Count - 1).Value)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Parameter eines Berichts, über die Position oder den Namen (ohne Groß-/Kleinschreibung).
    ''' </summary>
    Public Class ParameterFields
        Inherits List(Of ParameterField)
        Default Public Overloads ReadOnly Property Item(name As String) As ParameterField
            Get
                Return Find(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class ExportOptions
        Public Property ExportFormatType As ExportFormatType
    End Class

    Public Class RequestContext
    End Class

End Namespace

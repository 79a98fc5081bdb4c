''' <summary>
''' Holds the settings of one field: label, name, table, data type, number and an optional default,
''' alias and flag. Identity rests on the number alone. Equals, GetHashCode and ToString all use
''' Nummer, so two instances with the same number count as the same key in the dictionaries and
''' lists ImpExpFeldCollection builds, even when their table or name differ.
''' </summary>
Public Class ImpExpFeld
    Private strLabel As String
    Private strName As String
    Private strTabelle As String
    Private intNummer As Integer
    Private strDefault As String
    Private boolImmer As Boolean
    Private strDatenTyp As String
    Private strAlias As String

    ''' <summary>
    ''' Leaves every string empty and Nummer at 0. DefaultValue and AliasName stay Nothing and
    ''' FeldWerteIgnorieren stays False, since no constructor sets them.
    ''' </summary>
    Public Sub New()
        Me.New("", "", "", "", 0)
    End Sub

    ''' <summary>
    ''' Enough to build a lookup key, because equality ignores every member but the number.
    ''' </summary>
    Public Sub New(nummer As Integer)
        Me.New("", "", "", "", nummer)
    End Sub

    Public Sub New(label As String, name As String, tabelle As String, datenTyp As String, nummer As Integer)
        Me.strLabel = label
        Me.strName = name
        Me.strTabelle = tabelle
        Me.strDatenTyp = datenTyp
        Me.intNummer = nummer
    End Sub

    Public Property Label As String
        Get
            Return strLabel
        End Get
        Set(value As String)
            strLabel = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return strName
        End Get
        Set(value As String)
            strName = value
        End Set
    End Property


    Public Property Tabelle As String
        Get
            Return strTabelle
        End Get
        Set(value As String)
            strTabelle = value
        End Set
    End Property

    Public Property Nummer As Integer
        Get
            Return intNummer
        End Get
        Set(value As Integer)
            intNummer = value
        End Set
    End Property

    Public Property DefaultValue As String
        Get
            Return strDefault
        End Get
        Set(value As String)
            strDefault = value
        End Set
    End Property


    Public Property FeldWerteIgnorieren As Boolean
        Get
            Return boolImmer
        End Get
        Set(value As Boolean)
            boolImmer = value
        End Set
    End Property

    Public Property AliasName As String
        Get
            Return strAlias
        End Get
        Set(value As String)
            strAlias = value
        End Set
    End Property

    Public Property DatenTyp As String
        Get
            Return strDatenTyp
        End Get
        Set(value As String)
            strDatenTyp = value
        End Set
    End Property

    ''' <summary>
    ''' Returns only the number, e.g. Nummer 42 gives "42", so a field shown as text appears as its
    ''' number.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return CStr(Nummer)
    End Function

    ''' <summary>
    ''' Hashing on Nummer matches Equals. A field's number must not change while it is a dictionary
    ''' key, or the entry can no longer be found.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return Nummer
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other As ImpExpFeld = TryCast(obj, ImpExpFeld)
        Return other.Nummer = Nummer
    End Function
End Class

''' <summary>
''' Holds a set of settings as plain properties: several strings, two flags, two string lists and
''' the ordered list of ImpExpFeld definitions. Nothing is validated or derived. ToString returns
''' Name, so wherever the object is shown as text, its name appears.
''' </summary>
Public Class ImpExpSchema
    Private strName As String
    Private strSeparator As String
    Private strPfad As String
    Private strLog As String
    Private strSQLAbfrage As String
    Private boolPersonenAnlegen As Boolean
    ''' <summary>
    ''' The lists start empty, so their getters return a usable list without setup. The setters
    ''' replace the whole list and can store Nothing.
    ''' </summary>
    Private lstVersorgungsart As List(Of String) = New List(Of String)
    Private lstPersonengruppe As List(Of String) = New List(Of String)
    Private strLoeschLogik As String
    Private lstFelder As List(Of ImpExpFeld) = New List(Of ImpExpFeld)
    Private boolEingebaut As Boolean

    ''' <summary>
    ''' Only Name gets a start value of "". The other strings stay Nothing until set, so readers
    ''' must allow for Nothing.
    ''' </summary>
    Public Sub New()
        strName = ""
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public Property Name As String
        Get
            Return strName
        End Get
        Set(value As String)
            strName = value
        End Set
    End Property


    Public Property Separator As String
        Get
            Return strSeparator
        End Get
        Set(value As String)
            strSeparator = value
        End Set
    End Property

    Public Property Pfad As String
        Get
            Return strPfad
        End Get
        Set(value As String)
            strPfad = value
        End Set
    End Property

    Public Property Log As String
        Get
            Return strLog
        End Get
        Set(value As String)
            strLog = value
        End Set
    End Property

    Public Property SQLAbfrage As String
        Get
            Return strSQLAbfrage
        End Get
        Set(value As String)
            strSQLAbfrage = value
        End Set
    End Property

    Public Property PersonenAnlegen As Boolean
        Get
            Return boolPersonenAnlegen
        End Get
        Set(value As Boolean)
            boolPersonenAnlegen = value
        End Set
    End Property


    ''' <summary>
    ''' Both list getters return the live list, so adding to it changes this schema directly.
    ''' </summary>
    Public Property Personengruppe As List(Of String)
        Get
            Return lstPersonengruppe
        End Get
        Set(value As List(Of String))
            lstPersonengruppe = value
        End Set
    End Property

    Public Property Versorgungsart As List(Of String)
        Get
            Return lstVersorgungsart
        End Get
        Set(value As List(Of String))
            lstVersorgungsart = value
        End Set
    End Property


    Public Property LoeschLogik As String
        Get
            Return strLoeschLogik
        End Get
        Set(value As String)
            strLoeschLogik = value
        End Set
    End Property

    Public Property Eingebaut As Boolean
        Get
            Return boolEingebaut
        End Get
        Set(value As Boolean)
            boolEingebaut = value
        End Set
    End Property

    ''' <summary>
    ''' Holds field objects that compare by number, so Contains or IndexOf finds any field with an
    ''' equal Nummer.
    ''' </summary>
    Public Property Felder As List(Of ImpExpFeld)
        Get
            Return lstFelder
        End Get
        Set(value As List(Of ImpExpFeld))
            lstFelder = value
        End Set
    End Property
End Class

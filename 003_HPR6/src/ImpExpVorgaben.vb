''' <summary>
''' Holds settings with fixed start values: several text codes such as "G" and "60" and several
''' whole numbers. Each property only stores and returns its own field. The one exception is
''' FeuerwehrZurechnung, which keeps an Integer behind a String property.
''' </summary>
Public Class ImpExpVorgaben
    ''' <summary>
    ''' A new instance starts with these values, e.g. AnzZahlungen "G", Hibli "60" and
    ''' AltersgeldInvalidenrente 100. No constructor changes them.
    ''' </summary>
    Private strAnzZahlungen As String = "G"
    Private strAktivenEndAlter As String = "G"
    ''' <summary>
    ''' Hibli is kept as text, while AltersgeldHibli below is an Integer with the same start value
    ''' 60. They are separate fields, so setting one leaves the other unchanged.
    ''' </summary>
    Private strHibli As String = "60"
    Private strBenutzerdefiniert As String = ""
    Private intMindestAlter As Integer = 0
    Private intMindestAlterEintritt As Integer = 0
    Private intFeuerwehrGRVJahre As Integer = 5
    Private intFeuerwehrZurechnung As Integer = 3
    Private strAltersgeldAbschlaegeAlter As String = "G"
    Private intAltersgeldInvalidenrente As Integer = 100
    Private intAltersgeldHibli As Integer = 60
    Private intAltersgeldSterbegeld As Integer = 0

    Public Property AnzZahlungen As String
        Get
            Return strAnzZahlungen
        End Get
        Set(value As String)
            strAnzZahlungen = value
        End Set
    End Property

    Public Property AktivenEndAlter As String
        Get
            Return strAktivenEndAlter
        End Get
        Set(value As String)
            strAktivenEndAlter = value
        End Set
    End Property

    Public Property Hibli As String
        Get
            Return strHibli
        End Get
        Set(value As String)
            strHibli = value
        End Set
    End Property

    Public Property Benutzerdefiniert As String
        Get
            Return strBenutzerdefiniert
        End Get
        Set(value As String)
            strBenutzerdefiniert = value
        End Set
    End Property


    Public Property MindestAlter As Integer
        Get
            Return intMindestAlter
        End Get
        Set(value As Integer)
            intMindestAlter = value
        End Set
    End Property

    Public Property MindestAlterEintritt As Integer
        Get
            Return intMindestAlterEintritt
        End Get
        Set(value As Integer)
            intMindestAlterEintritt = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 5 and, unlike FeuerwehrZurechnung, is read and set as an Integer directly.
    ''' </summary>
    Public Property FeuerwehrGRVJahre As Integer
        Get
            Return intFeuerwehrGRVJahre
        End Get
        Set(value As Integer)
            intFeuerwehrGRVJahre = value
        End Set
    End Property

    ''' <summary>
    ''' The getter turns the stored Integer into text, e.g. 3 gives "3". The setter converts back
    ''' with CInt, so "4" stores 4 and reads back as "4". Empty or non-numeric text makes CInt throw
    ''' before the assignment, so the old value stays.
    ''' </summary>
    Public Property FeuerwehrZurechnung As String
        Get
            Return CStr(intFeuerwehrZurechnung)
        End Get
        Set(value As String)
            intFeuerwehrZurechnung = CInt(value)
        End Set
    End Property

    Public Property AltersgeldAbschlaegeAlter As String
        Get
            Return strAltersgeldAbschlaegeAlter
        End Get
        Set(value As String)
            strAltersgeldAbschlaegeAlter = value
        End Set
    End Property


    Public Property AltersgeldInvalidenrente As Integer
        Get
            Return intAltersgeldInvalidenrente
        End Get
        Set(value As Integer)
            intAltersgeldInvalidenrente = value
        End Set
    End Property

    Public Property AltersgeldHibli As Integer
        Get
            Return intAltersgeldHibli
        End Get
        Set(value As Integer)
            intAltersgeldHibli = value
        End Set
    End Property

    Public Property AltersgeldSterbegeld As Integer
        Get
            Return intAltersgeldSterbegeld
        End Get
        Set(value As Integer)
            intAltersgeldSterbegeld = value
        End Set
    End Property
End Class

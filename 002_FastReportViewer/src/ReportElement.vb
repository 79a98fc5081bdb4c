' Describes one report file as a catalogue entry: its file name, number, headline, last change
' time, type, version, category, keywords and visibility. The path constructor fills these from
' the file on disk. SerializeData writes them into a single ";;"-separated line of ten fields, and
' DeserializeData reads such a line back into an instance made with the empty constructor.
' ToString gives the "number | name" text used for display.
Imports System.IO
Imports FastReport

Public Class ReportElement

    Private _FileName As String
    Private _Headline As String
    Private _LastChangeTimeUTC As Date?
    Private _Name As String
    Private _Number As String
    Private _Type As String
    Private _Category As String
    Private _Keywords As String
    Private _Version As String
    Private _Visibility As Boolean

#Region "Constructors"

    ''' <summary>
    ''' Takes the file name and UTC last write time from the file itself; visibility starts True and
    ''' the headline empty.
    ''' </summary>
    Sub New(path As String, Optional number As String = "")

        _FileName = System.IO.Path.GetFileName(path)
        _LastChangeTimeUTC = File.GetLastWriteTimeUtc(path)
        If String.IsNullOrWhiteSpace(number) Then
            ' Default number is the file name without extension and "HPR": "HPR101.frx"
            ' gives "101".
            _Number = System.IO.Path.GetFileNameWithoutExtension(path).Replace("HPR", "").Trim
        Else
            _Number = number
        End If
        _Headline = String.Empty
        _Visibility = True

    End Sub

    ''' <summary>
    ''' Leaves every field at its default (Nothing, Visibility False) until DeserializeData or the
    ''' setters fill it.
    ''' </summary>
    Sub New()
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property FileName() As String
        Get
            Return _FileName
        End Get
    End Property

    Public Property Headline() As String
        Get
            Return _Headline
        End Get
        Set
            _Headline = Value
        End Set
    End Property

    Public ReadOnly Property LastChangeTimeUTC() As Date?
        Get
            Return _LastChangeTimeUTC
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set
            _Name = Value
        End Set
    End Property

    Public ReadOnly Property Number() As String
        Get
            Return _Number
        End Get
    End Property

    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set
            _Type = Value
        End Set
    End Property

    Public Property Category() As String
        Get
            Return _Category
        End Get
        Set
            _Category = Value
        End Set
    End Property

    Public Property Keywords() As String
        Get
            Return _Keywords
        End Get
        Set
            _Keywords = Value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set
            _Version = Value
        End Set
    End Property

    Public Property Visibility() As Boolean
        Get
            Return _Visibility
        End Get
        Set
            _Visibility = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Yields e.g. "101 | Payroll"; a name that is Nothing leaves "101 | ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Number & " | " & _Name
    End Function

#End Region

#Region "Serializers"


    ''' <summary>
    ''' Fields are read by position in the order SerializeData writes them. Fewer than eight parts
    ''' changes nothing. Exactly ten parts also set category and keywords, so lines with eight or
    ''' nine parts leave those two unchanged.
    ''' </summary>
    Public Sub DeserializeData(data As String)
        Dim daten = data.Split({";;"}, StringSplitOptions.None)
        If daten.Length >= 8 Then
            _FileName = daten(0)
            _Headline = daten(1)
            ' An empty or unreadable date field gives no change time instead of failing in CDate.
            If Not IsDate(daten(2)) Then
                _LastChangeTimeUTC = Nothing
            Else
                _LastChangeTimeUTC = CDate(daten(2))
            End If
            _Name = daten(3)
            _Number = daten(4)
            _Type = daten(5)
            _Version = daten(6)
            ' Expects "True" or "False" as written by Boolean.ToString.
            _Visibility = CBool(daten(7))
        End If
        If daten.Length = 10 Then
            _Category = daten(8)
            _Keywords = daten(9)
        End If
    End Sub

    ''' <summary>
    ''' Always writes ten fields in a fixed order: file, headline, date, name, number, type,
    ''' version, visibility, category, keywords.
    ''' </summary>
    Public Function SerializeData() As String
        If _LastChangeTimeUTC.HasValue Then
            Return _FileName & ";;" &
                   _Headline & ";;" &
                   _LastChangeTimeUTC.ToString & ";;" &
                   _Name & ";;" &
                   _Number & ";;" &
                   _Type & ";;" &
                   _Version & ";;" &
                   _Visibility.ToString & ";;" &
                   _Category & ";;" &
                   _Keywords
        Else
            ' Without a change time, the date field is written as empty, so ";;;;" keeps all later
            ' fields in their positions.
            Return _FileName & ";;" &
                   _Headline & ";;;;" &
                   _Name & ";;" &
                   _Number & ";;" &
                   _Type & ";;" &
                   _Version & ";;" &
                   _Visibility.ToString & ";;" &
                   _Category & ";;" &
                   _Keywords
        End If
    End Function

#End Region

End Class

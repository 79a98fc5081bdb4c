''' <summary>
''' Holds the metadata of one report file and converts it to and from one text line. The path
''' constructor reads the file name and last-write time from disk and derives the number. The empty
''' constructor leaves every field unset, so DeserializeData can fill it from a string made by
''' SerializeData.
''' </summary>
Public Class ReportElement

   Private _FileName As String
   Private _Headline As String
   Private _LastChangeTimeUTC As Date?
   Private _Name As String
   Private _Number As String
   Private _Type As String
   Private _Version As String
   Private _Visibility As Boolean

   Public Sub New(path As String, Optional number As String = "")
      _FileName = IO.Path.GetFileName(path)
      _LastChangeTimeUTC = IO.File.GetLastWriteTimeUtc(path)
      If String.IsNullOrWhiteSpace(number) Then
         ' Without an explicit number, it comes from the file name: "HPR 012.rpt" gives "HPR 012",
         ' then " 012" once HPR is removed, then "012" after Trim.
         _Number = IO.Path.GetFileNameWithoutExtension(path).Replace("HPR", "").Trim
      Else
         _Number = number
      End If
      _Headline = String.Empty
      _Visibility = True
   End Sub

   Public Sub New()
   End Sub

   Public ReadOnly Property FileName As String
      Get
         Return _FileName
      End Get
   End Property

   Public Property Headline As String
      Get
         Return _Headline
      End Get
      Set(value As String)
         _Headline = value
      End Set
   End Property

   Public ReadOnly Property LastChangeTimeUTC As Date?
      Get
         Return _LastChangeTimeUTC
      End Get
   End Property

   Public Property Name As String
      Get
         Return _Name
      End Get
      Set(value As String)
         _Name = value
      End Set
   End Property

   Public ReadOnly Property Number As String
      Get
         Return _Number
      End Get
   End Property

   Public Property Type As String
      Get
         Return _Type
      End Get
      Set(value As String)
         _Type = value
      End Set
   End Property

   Public Property Version As String
      Get
         Return _Version
      End Get
      Set(value As String)
         _Version = value
      End Set
   End Property

   Public Property Visibility As Boolean
      Get
         Return _Visibility
      End Get
      Set(value As Boolean)
         _Visibility = value
      End Set
   End Property

   Public Overrides Function ToString() As String
      Return _Number & " | " & _Name
   End Function

   Public Sub DeserializeData(data As String)
      ' Fields are split on ";;", so a field that itself contains ";;" changes the count. Any
      ' string that does not give exactly eight parts is ignored, and the object keeps its current
      ' values.
      Dim a = data.Split(New String() {";;"}, StringSplitOptions.None)
      If a.Length = 8 Then
         _FileName = a(0)
         _Headline = a(1)
         ' An empty or unparsable date field becomes Nothing, which is what SerializeData writes
         ' when no time is set. Parsing uses the current culture, as ToString does when writing.
         If Not IsDate(a(2)) Then
            _LastChangeTimeUTC = Nothing
         Else
            _LastChangeTimeUTC = CType(a(2), Date)
         End If
         _Name = a(3)
         _Number = a(4)
         _Type = a(5)
         _Version = a(6)
         _Visibility = CType(a(7), Boolean)
      End If
   End Sub

   Public Function SerializeData() As String
      If _LastChangeTimeUTC.HasValue Then
         Return _FileName & ";;" &
                _Headline & ";;" &
                _LastChangeTimeUTC.ToString & ";;" &
                _Name & ";;" &
                _Number & ";;" &
                _Type & ";;" &
                _Version & ";;" &
                _Visibility.ToString
      End If
      ' With no time set, the date field is left empty, giving ";;;;" between headline and name,
      ' so the line still splits into eight parts.
      Return _FileName & ";;" &
             _Headline & ";;;;" &
             _Name & ";;" &
             _Number & ";;" &
             _Type & ";;" &
             _Version & ";;" &
             _Visibility.ToString
   End Function

End Class

''' <summary>
''' The separated text file of the import and export: open it for reading or writing, then write
''' each line with line or read all lines with allLine, then close. A class with shared members,
''' so that the names open, line and close stay out of the namespace.
''' </summary>
Friend NotInheritable Class WF
    Private Shared leser As IO.StreamReader
    Private Shared schreiber As IO.StreamWriter
    Private Shared trenner As String

    ''' <summary>
    ''' lesen True opens an existing file for reading; False creates or overwrites the file.
    ''' A file still open is closed first.
    ''' </summary>
    Friend Shared Sub open(ByVal pfad As String, ByVal separator As String, ByVal lesen As Boolean)
        close()
        trenner = separator
        If lesen Then
            leser = New IO.StreamReader(pfad, Text.Encoding.Default, True)
        Else
            schreiber = New IO.StreamWriter(pfad, False, Text.Encoding.Default)
        End If
    End Sub

    Friend Shared Sub line(ByVal zeile As String)
        schreiber.WriteLine(zeile)
    End Sub

    ''' <summary>
    ''' All non-empty lines split at the separator, with the quotes around a field removed, so
    ''' """a"";""b""" with ";" gives a and b. Nothing when the file holds no line.
    ''' </summary>
    Friend Shared Function allLine() As List(Of List(Of String))
        Dim zeilen As New List(Of List(Of String))
        Do While Not leser.EndOfStream
            Dim zeile As String = leser.ReadLine()
            If zeile.Trim.Length = 0 Then Continue Do
            Dim felder As New List(Of String)
            For Each feld As String In zeile.Split(New String() {trenner}, StringSplitOptions.None)
                If feld.Length >= 2 AndAlso feld.StartsWith("""") AndAlso feld.EndsWith("""") Then feld = feld.Substring(1, feld.Length - 2)
                felder.Add(feld)
            Next
            zeilen.Add(felder)
        Loop
        If zeilen.Count = 0 Then Return Nothing
        Return zeilen
    End Function

    Friend Shared Sub close()
        If leser IsNot Nothing Then leser.Close()
        leser = Nothing
        If schreiber IsNot Nothing Then schreiber.Close()
        schreiber = Nothing
    End Sub
End Class

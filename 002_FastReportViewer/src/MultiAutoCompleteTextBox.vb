''' <summary>
''' An autocomplete text box that suggests completions for the segment after the last delimiter,
''' drawing on keys and their aliases from a source dictionary. Suggestions appear in a list inside
''' a split container's second panel, which is collapsed whenever there is nothing to show. Each
''' edit filters the keyword list by case-insensitive prefix and then forwards the whole text to a
''' callback. Clicking a key replaces the last segment with it, while clicking an alias inserts the
''' first key that lists it. Call setOnTextChanged before any text change, since onChange invokes
''' the callback without checking it.
''' </summary>
Public Class MultiAutoCompleteTextBox


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Toggling flips the panel's collapsed state from whatever InitializeComponent set.
        showOrHide()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Sub onChange(sender As Object, e As EventArgs) Handles txt.TextChanged
        Dim lastPart As String = GetLastPart()
        lst.Items.Clear()
        For Each kw As String In keywords
            ' Both sides are lowered and the keyword trimmed, so the text "x, Be" gives the part
            ' "Be", which matches " beta"; an empty part matches every keyword.
            If kw.Trim.ToLower().StartsWith(lastPart.ToLower()) Then
                lst.Items.Add(kw)
            End If
        Next
        showOrHideByState(lst.Items.Count <> 0)
        onTextChange.Invoke(txt.Text)
    End Sub
    Sub clickItem(sender As Object, e As EventArgs) Handles lst.Click
        If lst.SelectedItem <> "" Then
            If source.Keys.Contains(lst.SelectedItem) Then
                Dim lastpart As String = GetLastPart()
                If lastpart <> "" Then
                    ' The last segment is at the end of the text, so the last ordinal match is it:
                    ' in "ab, a" the part "a" is found at index 4, not 0.
                    Dim partIndex As Integer = txt.Text.LastIndexOf(lastpart, StringComparison.Ordinal)
                    txt.Text = txt.Text.Remove(partIndex, lastpart.Length).Insert(partIndex, CStr(lst.SelectedItem))
                Else
                    ' With an empty segment, the selected key is appended followed by a comma and
                    ' a space.
                    txt.Text = txt.Text & lst.SelectedItem & ", "
                End If

            Else
                For Each key In source.Keys
                    For Each elem In source(key)
                        ' The first key in dictionary order with an alias equal to the selection
                        ' wins.
                        If elem = CStr(lst.SelectedItem) Then
                            Dim lastpart As String = GetLastPart()
                            If lastpart <> "" Then
                                Dim partIndex As Integer = txt.Text.LastIndexOf(lastpart, StringComparison.Ordinal)
                                txt.Text = txt.Text.Remove(partIndex, lastpart.Length).Insert(partIndex, key)
                            Else
                                txt.Text = txt.Text & key
                            End If
                            showOrHideByState(False)

                            Return
                        End If
                    Next
                Next
            End If
        End If
        ' Reached after a key is chosen or when nothing is selected.
        showOrHideByState(False)

    End Sub
    Public Property FieldText As String
        Get
            Return txt.Text
        End Get
        Set(value As String)
            txt.Text = value

        End Set

    End Property

    Sub setDelimiter(delimiter As String)
        Me.delimiter = delimiter
    End Sub
    Sub setOnTextChanged(onTextChanged As Func(Of String, Boolean))
        onTextChange = onTextChanged
    End Sub
    Sub setSource(source As Dictionary(Of String, String()))
        Me.source = source

        keywords.Clear()
        ' Keys are followed by their aliases in dictionary order, which is the order suggestions
        ' are listed.
        For Each key In Me.source.Keys
            keywords.Add(key)
            For Each elem In Me.source(key)
                keywords.Add(elem)
            Next
        Next
    End Sub
    Sub setSource(source As List(Of String))
        ' Builds a new dictionary, so a dictionary passed earlier to the other overload is left as it
        ' is; a repeated string is suggested twice.
        Me.source = New Dictionary(Of String, String())()
        keywords.Clear()
        For Each key As String In source
            keywords.Add(key)
            ' Each string becomes a key with no aliases, so clicking it always takes the key
            ' branch of clickItem.
            Me.source(key) = {}
        Next
    End Sub
    Private Sub showOrHide()
        If splContainer.Panel2Collapsed = True Then
            splContainer.Panel2Collapsed = False
        Else
            splContainer.Panel2Collapsed = True
        End If

    End Sub
    Private Sub showOrHideByState(state As Boolean)
        splContainer.Panel2Collapsed = Not state
    End Sub

    Private Function getLastPart() As String
        Dim txtText As String = txt.Text
        ' For "a, b" the match is at 1, and the text from index 2 trimmed gives "b"; only one
        ' character after the match is skipped.
        Dim commaIndex As Integer = txtText.LastIndexOf(delimiter)
        Dim part As String
        If commaIndex = -1 Then
            part = txt.Text.Trim()
        Else
            part = txt.Text.Substring(commaIndex + 1).Trim()
        End If
        Return part
    End Function

    Private source As Dictionary(Of String, String()) = New Dictionary(Of String, String())()
    Private keywords As List(Of String) = New List(Of String)()
    Private delimiter As String = ","
    ''' <summary>
    ''' onChange ignores the Boolean the callback returns.
    ''' </summary>
    Private onTextChange As Func(Of String, Boolean)
End Class

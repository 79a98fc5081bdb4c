' Runs a step-by-step wizard over a doubly linked chain of WizardElement(Of String) steps,
' starting at the head of the chain and moving with the Previous, Next and Finish buttons. Each
' button first stores the current field's answer through takeAnswer, which blocks the move when
' the element's validate function rejects it. PreviousElement and NextElement skip steps that are
' disabled or whose NeedsAnswer conditions are not met by answers found by FindAnswer. showElement
' then rebuilds the single input control in pnlField that takeAnswer reads back, and Finish hands
' the current element to onFinish.
Imports System.Windows.Forms
Public Class frmWizard
    '----------------------------------------------------------------------------------------
    '+++++++++++++++++++++++++++++++++++++++++ Variablen +++++++++++++++++++++++++++++++++++
    '----------------------------------------------------------------------------------------
    'Das Element, welches Bearbeitet wird
    Private element As WizardElement(Of String)
    '----------------------------------------------------------------------------------------
    Private onFinish As Func(Of WizardElement(Of String), Boolean)
    '----------------------------------------------------------------------------------------
    Private interceptResult As List(Of String)
    '----------------------------------------------------------------------------------------
    '+++++++++++++++++++++++++++++++++++++++++ Konstruktoren ++++++++++++++++++++++++++++++
    '----------------------------------------------------------------------------------------
    Public Sub New(wizardElement As WizardElement(Of String), onFinish As Func(Of WizardElement(Of String), Boolean))
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' element must be set first, because FirstElement and showElement both read it;
        ' showElement runs last so pnlField holds the control that takeAnswer later reads.
        element = wizardElement
        Me.onFinish = onFinish
        FirstElement()
        showElement()
    End Sub
    '----------------------------------------------------------------------------------------
    '+++++++++++++++++++++++++++++++++++++++++ Event-Handler ++++++++++++++++++++++++++++++++
    '----------------------------------------------------------------------------------------
    Private Sub cmdPrevious_Click(sender As Object, e As EventArgs) Handles cmdPrevious.Click
        'Ersteinmal die Antwort abgreiefen!
        If takeAnswer() Then
            ' Reached only when validation passes, so a rejected answer keeps the wizard on the
            ' same step.
            PreviousElement()
            showElement()
        End If
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click
        'Ersteinmal die Antwort abgreiefen!
        If takeAnswer() Then
            ' The answer is stored before moving, so the NeedsAnswer checks in NextElement already
            ' see it.
            NextElement()
            showElement()
        End If

    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        'Ersteinmal die Antwort abgreiefen!
        If takeAnswer() Then
            ' Stepping back, showing, then stepping forward again and showing puts the panel back
            ' on the last step, which is the element onFinish receives.
            PreviousElement()
            showElement()
            NextElement()
            showElement()
            onFinish.Invoke(element)
        End If
    End Sub

    '----------------------------------------------------------------------------------------
    '+++++++++++++++++++++++++++++++++++++++++ Private methode +++++++++++++++++++++++++++++++
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Geht auf das erste Element
    ''' </summary>
    Private Sub FirstElement()
        ' Each PreviousElement call lands on an earlier element or stops at the head, so the loop
        ' ends at the head of the chain, even when the head's own conditions fail.
        While Not element.PreviousElement Is Nothing
            PreviousElement()
        End While
    End Sub
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Geht auf das nächste Element
    ''' </summary>
    Private Sub NextElement()
        If Not element.NextElement Is Nothing Then
            element = element.NextElement
            ' Example: if NeedsAnswer maps "Format" to {"PDF"}, this step is kept only if the
            ' nearest element with ID "Format", searched backwards from here, answered "PDF"; an
            ' answer of "CSV", or no such element, skips it.
            Dim IsOk As Boolean = True
            For Each ID In element.NeedsAnswer.Keys
                If Not element.NeedsAnswer(ID).Contains(FindAnswer(element, ID)) Then
                    IsOk = False
                    Exit For
                End If
            Next
            ' A skipped step recurses onward; when there is no further element the recursion stops
            ' and that step stays current.
            If Not IsOk Or Not element.Enabled Then NextElement()
        End If
    End Sub
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Geht auf das vorherige Element
    ''' </summary>
    Private Sub PreviousElement()
        If Not element.PreviousElement Is Nothing Then
            element = element.PreviousElement
            Dim IsOk As Boolean = True
            For Each ID In element.NeedsAnswer.Keys
                If Not element.NeedsAnswer(ID).Contains(FindAnswer(element, ID)) Then
                    IsOk = False
                    Exit For
                End If
            Next
            ' Mirror of NextElement moving backwards; at the head of the chain a skipped step
            ' stays current.
            If Not IsOk Or Not element.Enabled Then PreviousElement()
        End If
    End Sub
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Findet die Antwort einer ID in der Kette
    ''' </summary>
    ''' <param name="element">
    ''' Das Element Start element bei der Suche
    ''' </param>
    ''' <param name="id">
    ''' Die ID nach welcher gesucht wird
    ''' </param>
    Private Function FindAnswer(element As WizardElement(Of String), id As String) As String
        ' The search includes the start element itself, and the nearest match walking backwards
        ' wins.
        If element.ID = id Then Return element.Answer
        If Not element.PreviousElement Is Nothing Then
            Return FindAnswer(element.PreviousElement, id)
        Else
            ' When no element with this ID is found, the result is an empty string, which passes a
            ' NeedsAnswer check only if that set contains the empty string.
            Return ""
        End If
    End Function
    '----------------------------------------------------------------------------------------
    Private Sub showElement()
        Me.Text = element.Title
        lblHeader.Text = element.Header
        lblDescription.Text = element.Description
        lblQuestion.Text = element.Question
        ' Finish is enabled only on the last element of the chain, and Next on every other
        ' element.
        cmdPrevious.Enabled = Not element.PreviousElement Is Nothing
        cmdNext.Enabled = Not element.NextElement Is Nothing
        cmdFinish.Enabled = element.NextElement Is Nothing

        ' Read before InterceptAction runs; the interception only fills PredictedPossibilities,
        ' whose first entry pre-fills the field, while the list items still come from
        ' Possibilities.
        Dim possibilities = element.Possibilities
        If Not element.InterceptAction Is Nothing Then
            element.PredictedPossibilities = element.InterceptAction.Invoke(element.getResults(Nothing, False, Nothing))
        End If
        ' pnlField keeps at most one control, which takeAnswer reads as Controls(0).
        pnlField.Controls.Clear()
        If element.GetType.GenericTypeArguments(0).Name = "String" Then
            If Not element.MultiSelection Then
                If element.DropDown Then
                    ' A dropdown with exactly one possibility is shown as a checkbox; takeAnswer
                    ' stores its text when it is checked and an empty string when it is not.
                    If Not possibilities.Count = 1 Then
                        Dim listBox As New ComboBox
                        listBox.Items.AddRange(possibilities.ToArray)
                        If element.PredictedPossibilities.Count >= 1 Then
                            listBox.Text = element.PredictedPossibilities(0)
                        End If
                        pnlField.Controls.Add(listBox)
                        listBox.Dock = DockStyle.Fill
                    Else
                        Dim checkBox As New CheckBox
                        checkBox.Name = possibilities(0)
                        checkBox.Text = possibilities(0)
                        checkBox.Checked = (element.Answer = possibilities(0))
                        pnlField.Controls.Add(checkBox)
                        checkBox.Dock = DockStyle.Fill
                    End If
                Else
                    Dim textbox As New TextBox
                    Dim autoComplete As New AutoCompleteStringCollection
                    autoComplete.AddRange(possibilities.ToArray)
                    textbox.AutoCompleteSource = AutoCompleteSource.CustomSource
                    textbox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    textbox.AutoCompleteCustomSource = autoComplete
                    If element.PredictedPossibilities.Count >= 1 Then
                        textbox.Text = element.PredictedPossibilities(0)
                    End If
                    pnlField.Controls.Add(textbox)
                    textbox.Dock = DockStyle.Fill
                End If
            Else
                ' Multi-selection gets no prediction pre-fill; takeAnswer joins the checked items
                ' instead of reading the text.
                Dim listBox As New CheckedListBox
                listBox.Items.AddRange(possibilities.ToArray)
                pnlField.Controls.Add(listBox)
                listBox.Dock = DockStyle.Fill
            End If
        End If
        ' A stored non-empty answer overrides the predicted value, so revisiting a step shows what
        ' was entered earlier.
        If Not (element.Answer Is Nothing) AndAlso Not element.Answer = "" Then
            pnlField.Controls(0).Text = element.Answer
        End If
    End Sub
    '----------------------------------------------------------------------------------------
    Private Function takeAnswer() As Boolean
        Dim checkBox = TryCast(pnlField.Controls(0), CheckBox)
        ' validate receives this text, which for a checked list is the control's Text rather than
        ' the joined selection.
        Dim fieldText = If(checkBox Is Nothing OrElse checkBox.Checked, pnlField.Controls(0).Text, "")
        If element.validate Is Nothing OrElse element.validate.Invoke(fieldText) Then
            If Not element.MultiSelection Then
                element.Answer = fieldText
                Application.DoEvents()
            Else
                Dim listBox = DirectCast(pnlField.Controls(0), CheckedListBox)
                ' An upper bound of Count - 1 gives an empty array when nothing is checked, so the
                ' answer becomes an empty string; checked items A and C give "A,C".
                Dim selections(listBox.CheckedItems.Count - 1) As String
                For i = 0 To listBox.CheckedItems.Count - 1
                    selections(i) = listBox.CheckedItems(i).ToString
                Next
                Dim result = String.Join(",", selections)
                element.Answer = result
            End If
            Return True
        Else
            Return False
        End If
    End Function
End Class

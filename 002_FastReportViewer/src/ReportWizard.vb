''' <summary>
''' Drives a report-setup wizard over a doubly linked chain of generic steps, each step holding its
''' texts, choices and answer. ReportWizard builds a four-step chain with Init/InitMulti and add,
''' then opens frmWizard modally. When the form calls back with a step, the answers are joined by
''' walking PreviousElement links back to the head, and the result is written to the given TextBox.
''' WizardElement can also collect answers into an ID-keyed dictionary from the head forward, and
''' fall back to a predicted answer when a step is disabled.
''' </summary>
Public Class ReportWizard
    Private wizard As ReportWizard
    Public Sub New(txt As TextBox)
        Dim frm As frmWizard = Nothing
        ' The lambda uses frm, which is still Nothing here; it only runs after the assignment,
        ' once frmWizard invokes it. Returning True and closing the form ends the ShowDialog call
        ' below.
        frm = New frmWizard(initData(), Function(element As WizardElement(Of String))
                                            Dim versorgung As String = ""
                                            ' Answers are collected from the given step backwards,
                                            ' so they come out in reverse order: with answers
                                            ' Liste, Personen, Versorgung, Prognose and the last
                                            ' step passed in, the text is "Prognose, Versorgung,
                                            ' Personen, Liste".
                                            Do
                                                ' A separator is added only between parts; if the
                                                ' text so far already ends in a comma, the next
                                                ' answer is appended as is.
                                                If versorgung <> "" AndAlso Not versorgung.Trim.EndsWith(",") Then
                                                    versorgung &= ", " & element.Answer
                                                Else
                                                    versorgung &= element.Answer
                                                End If
                                                element = element.PreviousElement
                                            Loop Until element Is Nothing
                                            ' Strips a trailing comma by appending ")" and then
                                            ' removing ",)": "Liste," becomes "Liste,)" and then
                                            ' "Liste".
                                            If versorgung.Trim.EndsWith(",") Then versorgung = (versorgung.Trim() & ")").Replace(",)", "")
                                            txt.Text = versorgung
                                            frm.Close()
                                            Return True
                                        End Function)
        frm.ShowDialog()
    End Sub
    Private Function initData() As WizardElement(Of String)
        ' The first step is the head and is the value returned; the other steps are linked after
        ' it in order.
        Dim ret = WizardElement(Of String).Init(
            "type", "Wählen Sie einen Typ aus!", "Bitte wählen Sie einen Typ für den Bericht aus!", "Bitte wählen Sie einen Typ für den Bericht!" & vbNewLine & "Liste entspricht einer Übersicht von Personen oder Mandanten" & vbNewLine & "Detail entspricht einem Ergebnis-Bericht" & vbNewLine & "Grafik entspricht einem Bericht mit einer grafischen Darstellung", "Welchen Typ benötigen Sie?", True, "Liste", "Detail", "Grafik", ""
        )
        Dim dataElement = WizardElement(Of String).Init(
            "data", "Wählen Sie die Daten aus!", "Bitte wählen Sie die Daten aus, welche Sie benötigen!", "Bitte wählen Sie die Daten zwischen Mandanten und Personen!", "Welche Daten benötigen Sie?", True, "Mandanten", "Personen", ""
         )
        Dim moduleElement = WizardElement(Of String).InitMulti(
            "module", "Wählen Sie Module aus!", "Bitte wählen Sie Module aus!", "Bitte wählen Sie mindestens ein Modul! (Versorgung, Jubiläum, Altersteilzeit, Beihilfe)", "Welche Module wollen Sie wählen?", "Versorgung", "Jubiläum", "Altersteilzeit", "Beihilfe"
        )
        Dim extensionElement = WizardElement(Of String).InitMulti(
            "extension", "Wählen Sie Erweiterungen aus!", "Bitte wählen Sie Erweiterungen aus!", "Bitte wählen Sie zusätzliche Erweiterungen aus!", "Welche Erweiterungen benötigen Sie?", "Vergleichszins", "Zinsaufwand", "Unterschiedsbetrag", "Unverfallbar", "Modifikation", "Prognose", "Vektoren", "Liquidität"
        )
        ' add returns its argument, so each call in this chain links onto the new tail; ret stays
        ' the head.
        ret.add(dataElement).add(moduleElement).add(extensionElement)
        Return ret
    End Function
End Class
Public Class WizardElement(Of T)
    Private strheader As String
    Private strTitle As String
    Private strDescription As String
    Private strQuestion As String
    Private lstPossibilities As List(Of T)
    ''' <summary>
    ''' Starts empty; Answer reads its first item when the step is disabled, so it must be filled
    ''' before that can happen.
    ''' </summary>
    Private lstPredictedPossibilities As New List(Of T)
    Private isDropDown As Boolean
    Private isMultiSelection As Boolean
    ''' <summary>
    ''' Default value used only while OnEnabled is not set; the Enabled getter overwrites it
    ''' otherwise.
    ''' </summary>
    Private isEnabled As Boolean = True
    Private tAnswer As T
    Private weNext As WizardElement(Of T)
    Private wePrevious As WizardElement(Of T)
    Private strID As String
    Private dictNeedsAnswer As New Dictionary(Of String, List(Of T))
    Private funcInterceptAction As Func(Of Dictionary(Of String, T), List(Of T))
    Private funcOnEnabled As Func(Of Boolean)
    Private funcValidate As Func(Of T, Boolean)

    ''' <summary>
    ''' Builds a single-choice step; the trailing arguments become its choices in the given order.
    ''' </summary>
    Public Shared Function Init(id As String, title As String, header As String, description As String, quesion As String, [dropDown] As Boolean, ParamArray values As T()) As WizardElement(Of T)
        Return New WizardElement(Of T)() With {
            .ID = id,
            .Title = title,
            .Header = header,
            .Description = description,
            .Question = quesion,
            .DropDown = [dropDown],
            .MultiSelection = False,
            .Possibilities = values.ToList(),
            .NeedsAnswer = New Dictionary(Of String, List(Of T))()
        }
    End Function
    ''' <summary>
    ''' Same as Init, but the step is never a drop-down and always allows multiple choices.
    ''' </summary>
    Public Shared Function InitMulti(id As String, title As String, header As String, description As String, quesion As String, ParamArray values As T()) As WizardElement(Of T)
        Return New WizardElement(Of T)() With {
                .ID = id,
                .Title = title,
                .Header = header,
                .Description = description,
                .Question = quesion,
                .DropDown = False,
                .MultiSelection = True,
                .Possibilities = values.ToList(),
                 .NeedsAnswer = New Dictionary(Of String, List(Of T))()
            }
    End Function
    ''' <summary>
    ''' Follows PreviousElement links recursively until a step has none. With an argument it starts
    ''' from that step, otherwise from this one.
    ''' </summary>
    Public Function getFirst(Optional element As WizardElement(Of T) = Nothing) As WizardElement(Of T)
        If element IsNot Nothing Then
            If element.PreviousElement IsNot Nothing Then
                Return getFirst(element.PreviousElement)
            End If
            Return element
        End If
        If PreviousElement IsNot Nothing Then
            Return getFirst(PreviousElement)
        End If
        Return Me
    End Function
    ''' <summary>
    ''' Outside calls leave starts False, so any passed element is replaced by the chain's head, and
    ''' every step from there to the tail is visited. The recursive calls pass starts True to keep
    ''' the current step.
    ''' </summary>
    Public Function getResults(Optional element As WizardElement(Of T) = Nothing, Optional starts As Boolean = False, Optional dict As Dictionary(Of String, T) = Nothing) As Dictionary(Of String, T)
        If Not starts Then
            element = getFirst()
        End If
        If dict Is Nothing Then dict = New Dictionary(Of String, T)()
        ' When two steps share an ID, the later step's answer overwrites the earlier one.
        If dict.ContainsKey(element.ID) Then
            dict(element.ID) = element.Answer
        Else
            dict.Add(element.ID, element.Answer)
        End If
        ' Recursion depth equals the chain length; the same dictionary instance is threaded
        ' through and returned.
        If element.NextElement IsNot Nothing Then
            dict = getResults(element.NextElement, True, dict)
        End If
        Return dict
    End Function
    ''' <summary>
    ''' Links only forward from this step; any step previously after it is dropped from the chain,
    ''' and the argument's own NextElement is kept.
    ''' </summary>
    Public Function [add](element As WizardElement(Of T)) As WizardElement(Of T)
        NextElement = element
        element.PreviousElement = Me
        Return element
    End Function
    Public Property ID As String
        Set(value As String)
            strID = value
        End Set
        Get
            Return strID
        End Get
    End Property
    Public Property NeedsAnswer As Dictionary(Of String, List(Of T))
        Set(value As Dictionary(Of String, List(Of T)))
            dictNeedsAnswer = value
        End Set
        Get
            Return dictNeedsAnswer
        End Get
    End Property
    Public Property Header As String
        Set(value As String)
            strheader = value
        End Set
        Get
            Return strheader
        End Get
    End Property
    Public Property Title As String
        Set(value As String)
            strTitle = value
        End Set
        Get
            Return strTitle
        End Get
    End Property
    Public Property Description As String
        Set(value As String)
            strDescription = value
        End Set
        Get
            Return strDescription
        End Get
    End Property
    Public Property Question As String
        Set(value As String)
            strQuestion = value
        End Set
        Get
            Return strQuestion
        End Get
    End Property
    Public Property Possibilities As List(Of T)
        Set(value As List(Of T))
            lstPossibilities = value
        End Set
        Get
            Return lstPossibilities
        End Get
    End Property
    Public Property PredictedPossibilities As List(Of T)
        Set(value As List(Of T))
            lstPredictedPossibilities = value
        End Set
        Get
            Return lstPredictedPossibilities
        End Get
    End Property
    Public Property DropDown As Boolean
        Set(value As Boolean)
            isDropDown = value
        End Set
        Get
            Return isDropDown
        End Get
    End Property
    Public Property MultiSelection As Boolean
        Set(value As Boolean)
            isMultiSelection = value
        End Set
        Get
            Return isMultiSelection
        End Get
    End Property
    Public Property OnEnabled As Func(Of Boolean)
        Set(value As Func(Of Boolean))
            funcOnEnabled = value
        End Set
        Get
            Return funcOnEnabled
        End Get
    End Property
    Public Property Enabled As Boolean
        Set(value As Boolean)
            isEnabled = value
        End Set
        Get
            ' When OnEnabled is set, every read reevaluates it and stores the result, replacing
            ' any value assigned through the setter.
            If funcOnEnabled IsNot Nothing Then isEnabled = funcOnEnabled.Invoke()
            Return isEnabled
        End Get
    End Property
    Public Property Answer As T
        Set(value As T)
            tAnswer = value
        End Set
        Get
            ' A disabled step that has OnEnabled and no answer yet takes the first predicted
            ' choice. It is stored, so later reads keep it even if the step becomes enabled again.
            ' And evaluates all three parts, so Enabled is queried each time.
            If Not Enabled And OnEnabled IsNot Nothing And tAnswer Is Nothing Then
                tAnswer = PredictedPossibilities(0)
            End If
            Return tAnswer
        End Get
    End Property
    Public Property NextElement As WizardElement(Of T)
        Set(value As WizardElement(Of T))
            weNext = value
        End Set
        Get
            Return weNext
        End Get
    End Property
    Public Property PreviousElement As WizardElement(Of T)
        Set(value As WizardElement(Of T))
            wePrevious = value
        End Set
        Get
            Return wePrevious
        End Get
    End Property
    Public Property InterceptAction As Func(Of Dictionary(Of String, T), List(Of T))
        Set(value As Func(Of Dictionary(Of String, T), List(Of T)))
            funcInterceptAction = value
        End Set
        Get
            Return funcInterceptAction
        End Get
    End Property
    Public Property validate As Func(Of T, Boolean)
        Set(value As Func(Of T, Boolean))
            funcValidate = value
        End Set
        Get
            Return funcValidate
        End Get
    End Property
    ''' <summary>
    ''' Shared per closed generic type, such as WizardElement(Of String). Succeeds when the text
    ''' form of the item converts with CDate under the current culture. A Nothing item fails inside
    ''' the Try, so the result is False.
    ''' </summary>
    Public Shared validateDate As Func(Of T, Boolean) =
        Function(item As T)
            Try
                Dim d As Date = CDate(item.ToString())
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    ''' <summary>
    ''' Same pattern with CSng: "3,5" or "3.5" passes or fails depending on the current culture's
    ''' decimal separator.
    ''' </summary>
    Public Shared validateSingle As Func(Of T, Boolean) =
        Function(item As T)
            Try
                Dim d As Single = CSng(item.ToString())
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    ''' <summary>
    ''' CInt rounds rather than rejecting fractions, so "2.5" converts to 2 and is accepted;
    ''' out-of-range values such as "3000000000" overflow and return False.
    ''' </summary>
    Public Shared validateInteger As Func(Of T, Boolean) =
        Function(item As T)
            Try
                Dim d As Integer = CInt(item.ToString())
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

End Class

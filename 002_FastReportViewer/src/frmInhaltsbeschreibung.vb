' A dialog that asks for a content description for an electronic file and exposes the trimmed text
' through Inhaltsbeschreibung. Pressing Return in the text box runs the same check as OK. OK
' refuses empty input and keeps the dialog open.
Imports QUALELIO
Friend Class frmInhaltsbeschreibung

    Private Const DEFAULT_FORM_TITLE As String = "Inhaltsbeschreibung für Elektronische Akte"

    Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

#Region " Properties "

    Public ReadOnly Property Inhaltsbeschreibung() As String
        Get
            Return txtInhaltsbeschreibung.Text.Trim()
        End Get
    End Property

#End Region

    Private Sub frmInhalt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Utils.Application.GetTitleShort(DEFAULT_FORM_TITLE)

        General.changeCHMPath(HelpHPR)
    End Sub

    ''' <summary>
    ''' Other keys are left to the text box, and only Return is routed to the OK button.
    ''' </summary>
    Private Sub txtInhaltsbeschreibung_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInhaltsbeschreibung.KeyDown
        If e.KeyCode <> Keys.Return Then
            Return
        End If

        btnOK.PerformClick()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Inhaltsbeschreibung is trimmed, so input of only spaces counts as empty.
        If Me.Inhaltsbeschreibung.Length = 0 Then
            MessageBox.Show("Bitte geben Sie eine Inhaltsbeschreibung für die Elektronische Akte an.", Utils.Application.GetTitleShort(DEFAULT_FORM_TITLE), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtInhaltsbeschreibung.Focus()
            ' Resetting DialogResult to None prevents any result set for the OK click from closing
            ' the form while the input is empty.
            Me.DialogResult = DialogResult.None
        End If
    End Sub


End Class

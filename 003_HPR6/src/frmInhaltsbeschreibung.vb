' Dialog that asks for a content description for an electronic file, accepting OK only when the
' trimmed text is non-empty, with Enter in the text box routed through the same check.
Imports QUALELIO.Utils.Application

Friend Class frmInhaltsbeschreibung

    Private Const DEFAULT_FORM_TITLE As String = "Inhaltsbeschreibung für Elektronische Akte"

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Public ReadOnly Property Inhaltsbeschreibung() As String
        Get
            ' Trimmed, so a description made only of spaces has length 0 and is rejected by
            ' btnOK_Click.
            Return txtInhaltsbeschreibung.Text.Trim
        End Get
    End Property

    Private Sub frmInhalt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = GetTitleShort(DEFAULT_FORM_TITLE)

        ' Pfad der CHM Datei für die Online-Hilfe einstellen
        General.changeCHMPath(HelpHPR)
    End Sub

    Private Sub txtInhaltsbeschreibung_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInhaltsbeschreibung.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Pressing Enter triggers the OK button's click, so it gets the same empty-text check
            ' as a mouse click.
            btnOK.PerformClick()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Inhaltsbeschreibung.Length = 0 Then
            MessageBox.Show("Bitte geben Sie eine Inhaltsbeschreibung für die Elektronische Akte an.", GetTitleShort(DEFAULT_FORM_TITLE), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtInhaltsbeschreibung.Focus()
            ' Resetting to None keeps the dialog open so the user can correct the entry.
            Me.DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub

End Class

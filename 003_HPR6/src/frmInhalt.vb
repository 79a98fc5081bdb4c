''' <summary>
''' Dialog that asks for an individual label for the electronic file's contents. The ok field
''' records whether it was confirmed (True) or cancelled (False).
''' </summary>
Friend Class frmInhalt
    Friend ok As Boolean

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmInhalt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "HPR Pensionsrückstellung - Inhaltsangabe el. Akte"
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ok = False
        Me.Hide()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Confirming requires non-empty text; otherwise a message appears and focus returns to the
        ' text box.
        If Me.txtInhaltEAkte.TextLength > 0 Then
            ok = True
            Me.DialogResult = DialogResult.OK
        Else
            MsgBox("Bitte geben Sie noch eine Individuelle Bezeichnung an.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Me.txtInhaltEAkte.Focus()
        End If
    End Sub

End Class

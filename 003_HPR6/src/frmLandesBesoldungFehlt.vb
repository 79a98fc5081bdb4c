''' <summary>
''' Form that, on load, puts the value of noLic4Landesbesoldung into Label1 in place of the
''' placeholder "xxx". When LinkLabel1 is clicked, it passes a mailto address to the system.
''' </summary>
Friend Class frmLandesBesoldungFehlt
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim target As String = "mailto:vertrieb@softwarehaus.example"
        ' Process.Start hands the mailto URI to whichever mail handler the system has registered.
        System.Diagnostics.Process.Start(target)
    End Sub

    Private Sub frmLandesBesoldungFehlt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = Label1.Text.Replace("xxx", noLic4Landesbesoldung)
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub
End Class

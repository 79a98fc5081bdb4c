''' <summary>
''' Zeigt die archivierten Stände einer Person (Modul Historie): je Stand die Felder, deren Wert
''' sich vom nächstjüngeren Stand unterscheidet (Stand 1 gegenüber den aktuellen Daten), mit dem
''' damals gespeicherten Wert. Auf Wunsch wird die Person auf den gewählten Stand zurückgesetzt.
''' </summary>
Friend Class frmHistorie

    Private persId As Integer
    Private unterschiede As Dictionary(Of Integer, Dictionary(Of String, String))

    Friend Sub New(ByVal persId As Integer)
        InitializeComponent()
        Me.persId = persId
    End Sub

    Private Sub frmHistorie_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        unterschiede = Historie.unterschiedeAnzeigen(persId)
        Dim positionen As New List(Of Integer)(unterschiede.Keys)
        positionen.Sort()
        lstStand.Items.Clear()
        For Each pos As Integer In positionen
            lstStand.Items.Add(pos)
        Next
        cmdZurueckrollen.Enabled = lstStand.Items.Count > 0
        If lstStand.Items.Count > 0 Then lstStand.SelectedIndex = 0
    End Sub

    Private Sub lstStand_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstStand.SelectedIndexChanged
        grdUnterschiede.Rows.Clear()
        If lstStand.SelectedItem Is Nothing Then Exit Sub
        For Each feld As KeyValuePair(Of String, String) In unterschiede(CInt(lstStand.SelectedItem))
            grdUnterschiede.Rows.Add(feld.Key, feld.Value)
        Next
    End Sub

    Private Sub cmdZurueckrollen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdZurueckrollen.Click
        If lstStand.SelectedItem Is Nothing Then Exit Sub
        If MsgBox("Sollen die Daten der Person auf den Stand " & lstStand.SelectedItem & " zurückgesetzt werden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.Yes Then
            Historie.zurueckrollen(persId, CInt(lstStand.SelectedItem))
            Me.Close()
        End If
    End Sub

End Class

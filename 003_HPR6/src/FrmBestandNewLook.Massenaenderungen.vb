' Handles the form's client and person list events. Mass edit turns each client entry in
' lsbMassenMandanten into its Person ids through hpr5Conn and passes them to frmFelder. Drag and
' drop moves the selected persons in lstPersonen to the client dropped on, with one UPDATE per
' person, then reloads the list. Other handlers reload the person group combo, toggle the partial
' retirement controls and set a border colour.
Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region "Support"

#End Region

#Region "Mass Edit"
    Private Sub cmdMassenFelder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMassenFelder.Click
        'Liste der IDs bilden
        Dim lstPersonenIds As New List(Of Integer)
        Dim str As String
        Dim dsTemp As clsMultiDS
        Dim mid As String
        For Each str In lsbMassenMandanten.Items
            ' Takes the text before the first colon, trimmed, as the member number, e.g. "4711 :
            ' Name" gives "4711".
            mid = str.Split(CChar(":"))(0).Trim
            dsTemp = New clsMultiDS("SELECT Id FROM Mandant WHERE Mitglied='" & Replace(mid, "'", "''") & "'", "Mandant", hpr5Conn, False, Nothing, False)
            ' Only the first matching client's Id is used, and Rows(0) needs at least one match.
            dsTemp.Add("SELECT * FROM Person WHERE Mid=" & dsTemp.DataTable("Mandant").Rows(0)(0), "Person", False, Nothing, False)
            For Each dtr As DataRow In dsTemp.DataTable("Person").Rows
                lstPersonenIds.Add(CInt(dtr("id")))
            Next
            dsTemp.DeleteTable("Person")
        Next

        'frmFelder Window öffnen
        Dim f As New frmFelder(lstPersonenIds)
        f.ShowDialog()
    End Sub
#End Region

#Region "Drag&Drop"
    Private Sub lstMandanten_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstMandanten.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub lstMandanten_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstMandanten.DragDrop
        'Find the item under the drop position
        Dim p As New System.Drawing.Point(e.X, e.Y)
        ' e.X and e.Y are screen coordinates, so they are converted to list coordinates before
        ' hit-testing.
        Dim pC As System.Drawing.Point = lstMandanten.PointToClient(p)
        Dim lsvItem As ListViewItem = lstMandanten.GetItemAt(pC.X, pC.Y)

        ' A drop on empty space, with no item under it, does nothing.
        If Not lsvItem Is Nothing Then
            Dim dlgr As DialogResult = MessageBox.Show("Sind Sie sicher, dass Sie die Personen verschieben wollen?", "Verschieben?", MessageBoxButtons.YesNo)
            If dlgr = System.Windows.Forms.DialogResult.Yes Then
                'Update Statement absetzen
                For Each lvw As ListViewItem In lstPersonen.SelectedItems
                    ' The target item's Tag holds the client id and each selected item's Tag holds
                    ' a person id.
                    hpr5Conn.CallSQL("UPDATE Person SET MID=" & CInt(lsvItem.Tag) & " WHERE id=" & CInt(lvw.Tag), False, False)
                Next
                'Refresh der PErsonenliste
                personenFillLstVw(False, "", False, False)
            End If

        End If
    End Sub

#End Region



    Private Sub cmbMandantVersorgungsart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMandantVersorgungsart.SelectedIndexChanged
        ' The person groups offered depend on the chosen supply type text, and the old selection
        ' is then cleared.
        ComboBoxLoader.loadPersonengruppe(cmbMandantPersonengruppe, cmbMandantVersorgungsart.Text)
        cmbMandantPersonengruppe.SelectedItem = ""
    End Sub

    'Navi-Buttons
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The flag is set only for the duration of SelectTab and reset right after.
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPersonenDaten)
        alllowTabControlDeselect = False
    End Sub

    Private Sub chkATZ_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkATZ.CheckedChanged
        Dim ctrl As Control
        For Each ctrl In tabAltersteilzeit.Controls
            ctrl.Enabled = chkATZ.Checked
        Next
        ' If chkATZ sits on that tab, the loop disables it too, so it is re-enabled to stay
        ' clickable.
        chkATZ.Enabled = True
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlg As New System.Windows.Forms.ColorDialog

        dlg.Color = gbOpt.BorderColor

        dlg.ShowDialog()

        ' On Cancel the dialog keeps the preset colour, so the border stays unchanged.
        gbOpt.BorderColor = dlg.Color

    End Sub


End Class

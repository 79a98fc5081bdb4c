Imports System.Data.SqlClient
Imports System.IO.File
Imports HPR6.PrAllg
Imports HPR6.PrConst
Imports System.Data.OleDb

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form
    'Declarations


#Region "Benutzerverwaltung"
    ''' <summary>
    ''' Blocks deleting the last row that holds the Admin right, and records the id of each deleted
    ''' saved row in colBVDeletePersonen.
    ''' </summary>
    Private Sub grdBenutzerVerwaltung_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdBVAccess.UserDeletingRow

        Dim colIndexAdmin As Integer = grdBVAccess.Columns("Admin").Index
        Dim i As Integer = e.Row.Index
        Dim c As Integer = 0
        If grdBVAccess.Rows.Count <> 2 Then
            If grdBVAccess.Rows(i).Cells(colIndexAdmin).Value = True Then
                If grdBVAccess.Rows.Count > 0 Then
                    For Each dgvr As DataGridViewRow In grdBVAccess.Rows
                        If dgvr.Cells("Admin").Value Then c = c + 1
                    Next
                    ' The count includes the row being deleted, so a value below 2 means that row
                    ' is the only admin. With one admin, c is 1 and the deletion is cancelled.
                    If c < 2 Then
                        MsgBox("Mindestens ein Benutzer muß die Berechtigung 'Admin' besitzen", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        e.Cancel = True
                        Exit Sub
                    End If

                End If
            End If
        End If


        ' Appending "" turns Nothing or DBNull into an empty string, so rows without an id are not
        ' recorded.
        If (grdBVAccess.Rows(i).Cells("id").Value & "").ToString.Length > 0 Then
            ' The collection is created on the first recorded deletion.
            If colBVDeletePersonen Is Nothing Then colBVDeletePersonen = New Microsoft.VisualBasic.Collection
            colBVDeletePersonen.Add(grdBVAccess.Rows(i).Cells("id").Value)
        End If
    End Sub
#End Region

#Region "Notify Form"
    Private Sub TabControl1_Deselecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tbcRG.Deselecting
        ' Only a code-driven switch raises this flag. It is never raised by the user clicking a
        ' tab.
        If Not (alllowTabControlDeselect) Then
            e.Cancel = True
            Exit Sub
        End If
        If lookForDirtyPanelOrCancel() Then
            e.Cancel = True
        Else
            ' e.TabPage is the page being left. Its own toolbar is undocked and the main
            ' ToolStrip1 goes back on top.
            Select Case e.TabPage.Name
                Case TabPageEAkte.Name
                    toolBarEakte.Dock = DockStyle.None
                    ToolStrip1.Dock = DockStyle.Top
                    toolBarEakte.SendToBack()
                Case TabPageImpExp.Name
                    ' A blank path leaves the stored setting unchanged.
                    If txtTextDatei.Text.Trim <> "" Then
                        My.Settings.fileUni = txtTextDatei.Text.Trim
                    End If

                    toolBarImpExp.Dock = DockStyle.None
                    ToolStrip1.Dock = DockStyle.Top
                    toolBarImpExp.SendToBack()
                Case tabStart.Name
                Case TabPageBeamtenSchnittstelle.Name
                    BSS.closeBSS()
            End Select
        End If
    End Sub

#End Region
#Region "Listen drucken"
#End Region

End Class

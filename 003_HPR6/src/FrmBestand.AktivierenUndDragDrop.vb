' Handles the form regaining focus and files being dropped on it. Deactivate sets frmDeactiveated,
' and the next Activated consumes it. On that call, Activated looks up the planning mandant's
' member, makes sure it is listed in lstMandanten, and shows that mandant when the person id is
' not a number or names no stored person. DragEnter only offers a Move effect for database-type
' extensions. DragDrop checks the dropped file with isHPR6ValidDB, explains any rejected result in
' a message box, and otherwise records the file as recent and switches to it.
Imports System.IO

Imports HPRCommon
Imports HPRCommon.CommonFuncs
Imports HPRCommon.HPRTypes

Imports Person
Imports HPRDB
Imports System.ComponentModel
Imports HPR17


Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Private WithEvents chkIEMandantenAnlegen As System.Windows.Forms.CheckBox
    Private WithEvents opt_genauesalter As System.Windows.Forms.RadioButton
    Private WithEvents opt_vtalter As System.Windows.Forms.RadioButton

    Private Sub FrmBestand_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Dim resTable As DataTable
        Dim sql As String
        Dim item As ListViewItem = Nothing
        Dim available As Boolean = False
        Dim multiDs As clsMultiDS

        ' With this, any failing statement below (query, cast, lookup) is skipped without an
        ' error, and execution continues with the next line.
        On Error Resume Next
        ' The flag is cleared first, so a second activation without a Deactivate in between does
        ' nothing.
        If Not planungsDingsStarted And frmDeactiveated Then
            frmDeactiveated = False

            If hpr5Conn Is Nothing Then Exit Sub

            ' A value above -1 restricts the lookup to the planning mandant of that SQLBESTAND;
            ' otherwise the flag is compared with true and no such filter applies.
            If sqlServer.SQLBestand > -1 Then
                sql = "Select mitglied from mandant where isPlanungsMandant=1 AND SQLBESTAND=" & sqlServer.SQLBestand
            Else
                sql = "Select mitglied from mandant where isPlanungsMandant=true"
            End If

            multiDs = New clsMultiDS(sql, "mandant", hpr5Conn, False)
            If multiDs Is Nothing Then Exit Sub


            resTable = multiDs.DataTable("mandant")

            ' Only the first returned row's mitglied is used from here on.
            If resTable.Rows.Count = 0 Then Exit Sub

            For Each item In lstMandanten.Items
                If item.Text = resTable.Rows(0)("mitglied") Then
                    available = True
                    Exit For
                End If
            Next
            ' The list may be stale, so it is refilled once and searched again before giving up.
            If Not available Then
                frmBestandFunc.mandantenFillLstVw()
                For Each item In lstMandanten.Items
                    If item.Text = resTable.Rows(0)("mitglied") Then
                        available = True
                        Exit For
                    End If
                Next
            End If

            ' Because Exit For leaves item on the matching entry, item.Selected marks the planning
            ' mandant. The mandant is only shown when the numeric id finds no person row;
            ' non-numeric text shows it directly.
            If IsNumeric(txtPersonId.Text) Then
                multiDs.Add("select id from person where id=" & txtPersonId.Text, "person")
                resTable = multiDs.DataTable("person")
                If resTable.Rows.Count = 0 Then
                    If available Then item.Selected = True
                    showMandant(True)
                End If
            Else
                showMandant(True)
            End If
        End If
    End Sub

    Private Sub FrmBestand_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' Arms the next Activated call.
        frmDeactiveated = True
    End Sub

    Private Sub FrmBestand_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        Dim sDatei As String
        Dim files() As String
        Dim ext As String


        files = e.Data.GetData(System.Windows.Forms.DataFormats.FileDrop)

        ' Only the first of several dropped files is considered.
        sDatei = files(0)
        Try
            ' Drops are ignored entirely in a remote session.
            If isRemote Then Exit Sub
            ext = System.IO.Path.GetExtension(sDatei).ToLower

            ' Repeats the DragEnter extension test, so any other file type ends here.
            Select Case ext
                Case ".mdb", ".hpr", ".accdb"
                Case Else
                    Exit Sub
            End Select

            If File.Exists(sDatei) Then
                Dim dict As Collection

                dict = isHPR6ValidDB(sDatei)

                ' Result 0 means the file is accepted. Results 1, 2 and 5 show a reason and stop.
                ' Any other value is not matched by a Case, so it also continues to the open step.
                Select Case CShort(dict("ret"))
                    Case 0
                    Case 1
                        Dim sErr As String

                        sErr = "Die Datei '" & sDatei & "' ist eine HPR 4 Datenbank! Sie kann nur mit HPR Version 4 geöffnet werden." & vbCrLf & "Benutzen Sie ggf. das Menü 'Bestand->Import/Export->Daten aus HPR4 importieren' um die Daten zu übernehmen."

                        MsgBox(sErr, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Exit Sub
                    Case 2
                        Dim sErr As String
                        sErr = "Die Datei '" & sDatei & "' ist KEINE HPR Datenbank!" & vbCrLf & vbCrLf
                        sErr = sErr & dict("message")
                        MsgBox(sErr, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Exit Sub
                    Case 5
                        Dim sErr As String
                        sErr = "Die Datei '" & sDatei & "' ist eine HPR 5 Datenbank! Sie kann nur mit HPR Version 5 geöffnet werden." & vbCrLf & "Benutzen Sie ggf. das Menü 'Bestand->Import/Export->Daten aus HPR4 importieren' um die Daten zu übernehmen."
                        MsgBox(sErr, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Exit Sub
                End Select
                ' The file is put in the recent list before changeDb switches the form to it.
                recentlist.addRecentList(DATA_MDB, sDatei)
                changeDb(sDatei)
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 110: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub FrmBestand_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        ' Returning DragDropEffects.None for non-file data or other extensions refuses the drop,
        ' so DragDrop does not run for those files.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files As Object
            Dim ext As String
            files = e.Data.GetData(DataFormats.FileDrop)
            ext = Path.GetExtension(files(0)).ToLower

            Select Case ext
                Case ".mdb", ".hpr", ".accdb"
                    e.Effect = DragDropEffects.Move
                Case Else
                    e.Effect = DragDropEffects.None
            End Select
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

End Class

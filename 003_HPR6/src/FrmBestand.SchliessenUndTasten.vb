' Handles how the form closes and how it reacts to keys. Before the form closes or a print preview
' opens, the dirty-check functions look at the panels of the selected tab. If any have changed,
' they ask the user whether to save and call the matching save routine. They return True only when
' the user cancels or the save fails, and the caller then stops. FormClosing runs this check,
' shuts down modules and connections and stores column order, window state and bounds in
' My.Settings, skipping any step that raises an error. KeyDown and KeyUp map F1, Ctrl combinations
' and Enter to help, search, copy, select-all, list stepping and save.
Imports HPR6.frmBestandFunc
Imports HPR6.sqlServer

Imports Microsoft.Win32
Imports System.Diagnostics.CodeAnalysis
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so Handles clauses can bind to them; the shortcut handler below clicks
    ''' the context menu items and the print checks read the text boxes and grids.
    ''' </summary>
    Private WithEvents ctxPersonenAusschneiden As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ctxPersonenKopieren As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ctxMandantKopieren As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tabPageLizenz As System.Windows.Forms.TabPage
    Private WithEvents tabMandant As System.Windows.Forms.TabPage
    Private WithEvents pnlMandantEdit As System.Windows.Forms.Panel
    Private WithEvents txt_mp_Mitglied As System.Windows.Forms.TextBox
    Private WithEvents txt_mp_Name As System.Windows.Forms.TextBox
    Private WithEvents tabOptionen As System.Windows.Forms.TabPage
    Private WithEvents pnlAnsichtErgebnis As System.Windows.Forms.Panel
    Private WithEvents pnlOptionenGutachten As System.Windows.Forms.Panel
    Private WithEvents pnlOptionenEMailAdresse As System.Windows.Forms.Panel
    Private WithEvents pnlOptionenBeschrZusatzinfo As System.Windows.Forms.Panel
    Private WithEvents pnlOptionenDrucken As System.Windows.Forms.Panel
    Private WithEvents pnlOptionenFarben As System.Windows.Forms.Panel
    Private WithEvents pnlOptionenAnsicht As System.Windows.Forms.Panel
    Private WithEvents tabRechenGrundLage As System.Windows.Forms.TabPage
    Private WithEvents pnlRG As System.Windows.Forms.Panel
    Private WithEvents pnlEinstellungenEakte As System.Windows.Forms.Panel
    Private WithEvents txtPersonNummer As System.Windows.Forms.TextBox
    Private WithEvents txtPersonName As System.Windows.Forms.TextBox
    Private WithEvents grdErgebnis As System.Windows.Forms.DataGridView
    Private WithEvents grdKuerzungsFaktor As System.Windows.Forms.DataGridView


    ''' <summary>
    ''' Returns True when closing must be stopped and False when it may go on. Example: on the
    ''' options tab the colours panel differs from its cache, the user answers Yes and save()
    ''' returns False, so resp becomes Cancel and the function returns True.
    ''' </summary>
    Private Function lookForDirtyPanelOrCancel() As Boolean
        Dim resp As MsgBoxResult = MsgBoxResult.Yes

        Try
            Try
                ' Without save permission nothing is asked and the caller always proceeds.
                If berechtigungSpeichern = False Then
                    resp = MsgBoxResult.Yes
                Else
                    Try
                        Select Case tabControl1.SelectedTab.Name

                            Case tabOptionen.Name
                                If isDatenCacheChanged(pnlOptionenAnsicht) _
                                  Or isDatenCacheChanged(pnlOptionenDrucken) _
                                  Or isDatenCacheChanged(pnlOptionenFarben) _
                                  Or isDatenCacheChanged(pnlOptionenBeschrZusatzinfo) _
                                  Or isDatenCacheChanged(pnlOptionenEMailAdresse) _
                                  Or isDatenCacheChanged(pnlOptionenGutachten) _
                                  Or isDatenCacheChanged(pnlAnsichtErgebnis) Then

                                    ' AbortRetryIgnore (2) Or OkCancel (1) combines to 3, the
                                    ' YesNoCancel style, so the answer is Yes, No or Cancel. No
                                    ' lets the caller proceed without saving.
                                    resp = MsgBox("Wollen Sie die Änderungen an den Optionen speichern?", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                                    If resp = MsgBoxResult.Yes Then
                                        If save() = False Then resp = MsgBoxResult.Cancel
                                    End If
                                End If
                            Case tabMandant.Name
                                ' The Mandant and person tabs hand the question to their own
                                ' functions, which return the same Yes, No or Cancel codes.
                                resp = askMandantSavingOrCancel()

                            Case tabPerson.Name
                                resp = askPersonSavingOrCancel()
                            Case tabRechenGrundLage.Name
                                If isDatenCacheChanged(pnlRG) Then
                                    resp = MsgBox("Wollen Sie die Änderungen an den Rechengrundlagen speichern?", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                                    If resp = MsgBoxResult.Yes Then    'Yes
                                        If save() = False Then resp = MsgBoxResult.Cancel
                                    End If
                                End If
                            Case tabBeihilfe.Name
                                If isDatenCacheChanged(pnlRgBhT) Then
                                    resp = MsgBox("Wollen Sie die Änderungen an den Beihilfetarifen speichern?", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                                    If resp = MsgBoxResult.Yes Then
                                        If save() = False Then resp = MsgBoxResult.Cancel
                                    End If
                                End If

                            Case TabPageEAP.Name
                                ' Either of the two parameter panels being changed triggers a
                                ' single question and one save() call for both.
                                If isDatenCacheChanged(pnlEAkteParam) Or isDatenCacheChanged(pnlRechenGrundLageBeamten) Then
                                    resp = MsgBox("Wollen Sie die Änderungen an den Parametern speichern?", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                                    If resp = MsgBoxResult.Yes Then
                                        If save() = False Then resp = MsgBoxResult.Cancel
                                    End If
                                End If
                            Case TabPageEAkte.Name
                                ' eigene Speicherroutine
                            Case Else

                        End Select
                    Catch ex As Exception
                        ' A save error is reported and turned into Cancel only when a tab is
                        ' selected; if SelectedTab is Nothing, the exception from the Select is
                        ' dropped and resp stays Yes.
                        If Not tabControl1.SelectedTab Is Nothing Then
                            MsgBox("Fehler beim Speichern: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                            resp = MsgBoxResult.Cancel
                        End If
                    End Try
                End If
                ' Only Cancel, whether chosen or forced by a failed save, blocks the caller; Yes
                ' after a successful save and No both fall through.
                If resp = MsgBoxResult.Cancel Then
                    Return True
                End If

                ' Reached only when the caller may proceed; both cache fields are released here,
                ' whatever was answered.
                datenCacheMP = Nothing
                datenCache2 = Nothing
            Catch ex As Exception
                MsgBox("Fehler in Zeile 220: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try
        Finally

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Same True/False contract as lookForDirtyPanelOrCancel, but only the Mandant and person tabs
    ''' are checked, with a text explaining that the preview prints stored data. Errors in the check
    ''' are swallowed and leave resp at Yes, so the preview proceeds.
    ''' </summary>
    Private Function lookForDirtyPanelOrCancelBeforePrint() As Boolean
        Dim resp As MsgBoxResult = MsgBoxResult.Yes

        Try
            Try
                If berechtigungSpeichern = False Then
                    resp = MsgBoxResult.Yes
                Else
                    Try
                        Select Case tabControl1.SelectedTab.Name

                            Case tabMandant.Name
                                resp = askMandantSavingOrCancelBeforePrint()

                            Case tabPerson.Name
                                resp = askPersonSavingOrCancelBeforePrint()

                        End Select
                    Catch ex As Exception

                    End Try
                End If
                If resp = MsgBoxResult.Cancel Then
                    Return True
                End If

                datenCacheMP = Nothing
                datenCache2 = Nothing
            Catch ex As Exception
                MsgBox("Fehler in Zeile 220: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try
        Finally

        End Try
        Return False
    End Function

    Private Function askMandantSavingOrCancelBeforePrint() As MsgBoxResult
        ' Asks only when a name or member number is filled in and the edit panel differs from its
        ' cache. The dialog names the Mandant by its name, or by its member number when the name
        ' is empty.
        If CBool(txt_mp_Name.TextLength > 0 Or txt_mp_Mitglied.TextLength > 0) AndAlso isDatenCacheChanged(pnlMandantEdit) Then
            Dim resp As MsgBoxResult
            Dim mymsg = "Bevor Sie die Druckvorschau verwenden, möchten wir Sie darauf hinweisen, dass die aktuellen Daten gespeichert werden müssen, um sicherzustellen, dass alle relevanten Informationen im Druck berücksichtigt werden." & vbCrLf & vbCrLf
            If txt_mp_Name.TextLength > 0 Then
                resp = MsgBox(mymsg & "Wollen Sie die Änderungen am Mandanten '" & txt_mp_Name.Text & "' speichern?", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
            Else
                resp = MsgBox(mymsg & "Wollen Sie die Änderungen am Mandanten '" & txt_mp_Mitglied.Text & "' speichern?", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
            End If

            ' A failed saveMandant turns Yes into Cancel so the preview is not opened.
            If resp = MsgBoxResult.Yes Then
                If saveMandant() = False Then
                    Return MsgBoxResult.Cancel
                End If
            End If
            ' When nothing needs asking, the function ends without an explicit Return and yields
            ' the enum's default value zero, which the caller handles like any answer other than
            ' Cancel.
            Return resp
        End If
    End Function
    Private Function askPersonSavingOrCancelBeforePrint() As MsgBoxResult
        ' With the save button disabled, or while showRGinterim is set, there is nothing to save
        ' and the preview proceeds.
        If Not toolSave.Enabled Then Return MsgBoxResult.No
        If showRGinterim Then Return MsgBoxResult.No

        If isPersonChanged() Then
            Dim mymsg = "Bevor Sie die Druckvorschau verwenden, möchten wir Sie darauf hinweisen, dass die aktuellen Daten gespeichert werden müssen, um sicherzustellen, dass alle relevanten Informationen im Druck berücksichtigt werden." & vbCrLf & vbCrLf
            Dim answer As MsgBoxResult
            ' The person is named by the trimmed name when it has text, otherwise by the person
            ' number.
            If CBool(txtPersonName.Text.Trim.Length > 0) Then
                answer = MsgBox(mymsg & "Wollen Sie die Änderungen an der Person '" & txtPersonName.Text & "' speichern?", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
            Else
                answer = MsgBox(mymsg & "Wollen Sie die Änderungen an der Person '" & txtPersonNummer.Text & "' speichern?", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
            End If
            If answer = MsgBoxResult.Yes Then
                ' Moving focus away and calling EndEdit commits an edit still open in the text box
                ' or the reduction-factor grid. DoEvents lets the resulting validation events run
                ' before savePerson reads the values.
                txtPersonName.Focus()
                grdKuerzungsFaktor.EndEdit()
                Application.DoEvents()
                If savePerson() = False Then Return MsgBoxResult.Cancel
            End If
            Return answer
        End If
        Return MsgBoxResult.No

    End Function

    ''' <summary>
    ''' Closing is refused while glob_break is False, with a status-bar hint to cancel the running
    ''' action first. Otherwise, outside remote mode, the dirty check may cancel the close before
    ''' any module is shut down. Databases and the connection are closed in every mode.
    ''' </summary>
    Private Sub FrmBestand_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Every failing step is skipped and the next one runs, so an error in one shutdown call
        ' cannot block the others or leave the form open.
        On Error Resume Next

        Err.Clear()

        If Not glob_break Then
            Me.StatusStripInfo.Text = "Um das Programm zu beenden müßen Sie zuerst die laufende Aktion abbrechen"
            e.Cancel = True
            Exit Sub
        End If

        If Not isRemote Then
            'Status speichern
            Call frmBestandFunc.columnReordered(lstPersonen)
            Call frmBestandFunc.columnReordered(lstMandanten)

            ' Cancel from the save dialog or a failed save keeps the form open and resets the wait
            ' screen.
            If lookForDirtyPanelOrCancel() Then
                e.Cancel = True
                ScreenWait(False, "")
                Exit Sub
            End If

            ' Disabling the form blocks input during shutdown; its visibility is then set to
            ' whatever doJumpList returns.
            Me.Enabled = False
            Application.DoEvents()
            Me.Visible = modjumpList.doJumpList()

            Call handle_sperre(-1, -1)

            Call BSS.closeBSS()
            Call StartModul.saveAnsicht("", Me.grdErgebnis)
            Call rechengrundlagen.closeRG()
            Call sysparFNC.closeSysPar()

            If Not hpr5Conn Is Nothing Then
                ' SQLBestand is written back only for server types other than Access.
                If hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
                    Call DBInfo.saveSQLBestand(SQLBestand)
                End If
            End If
        End If
        ' Runs in remote mode too, after the module shutdown calls above.
        Call StartModul.closeDatabases()
        Call closeConn()

        If Not isRemote Then
            GC.Collect()
            ' The window state is stored as an integer before the form is restored, so a maximized
            ' window is remembered as maximized.
            My.Settings.windowState = CInt(Me.WindowState)

            Select Case Me.WindowState
                Case FormWindowState.Maximized
                    ' The form is first restored and hidden so Height, Width, Top and Left give
                    ' the normal bounds rather than the maximized ones. DoEvents lets the state
                    ' change take effect before they are read.
                    Me.WindowState = FormWindowState.Normal
                    Me.Visible = False
                    Application.DoEvents()
                    My.Settings.frmBestandHeight = Me.Height
                    My.Settings.frmBestandWidth = Me.Width
                    My.Settings.frmBestandTop = Me.Top
                    My.Settings.frmBestandLeft = Me.Left
                Case FormWindowState.Normal
                    My.Settings.frmBestandHeight = Me.Height
                    My.Settings.frmBestandWidth = Me.Width
                    My.Settings.frmBestandTop = Me.Top
                    My.Settings.frmBestandLeft = Me.Left
            End Select

            ' Tabs with their own module get a second close call for that module; the e-Akte tab
            ' is handled further down through option_eakte.
            Select Case tabControl1.SelectedTab.Name
                Case TabPageBeamtenSchnittstelle.Name
                    Call BSS.closeBSS()
                Case TabPageImpExp.Name
                    Call ImpExp.closeIE()
                Case TabPageEAkte.Name

            End Select


            My.Settings.Save()

            mdsPersonen = Nothing
            datenCache2 = Nothing
            datenCacheMP = Nothing
            colPID2MID = Nothing
            ' The e-Akte grid's column layout is read and saved before closeEA shuts that module
            ' down.
            If option_eakte Then
                Dim lvCols As String = getListViewCols(grdEakte)
                Call saveListViewsSettings(grdEakte, lvCols)
                Call closeEA()
            End If

        End If
        ' The global form reference is cleared last; on a terminal server the session is then
        ' deleted.
        globFrmBestand = Nothing
        If isTerminalServer() = True Then Call deleteSession()
    End Sub

    Private Sub FrmBestand_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' F1 opens the help file of HelpProvider1. Mono does not pass the help request of a control
        ' without help of its own on to the window, so the key is taken here.
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
            e.Handled = True
        End If
        ' Without save permission, key presses are suppressed on every tab except the licence tab,
        ' so input there stays possible.
        If berechtigungSpeichern = False Then
            If Not tabControl1.SelectedTab Is tabPageLizenz Then e.SuppressKeyPress = True
            Exit Sub
        End If
    End Sub

    <System.Runtime.InteropServices.ComVisible(False)>
    Private Sub FrmBestand_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        ' Errors from any shortcut are ignored. In remote mode no shortcut, including Enter, is
        ' handled.
        On Error Resume Next
        If isRemote Then Exit Sub
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.D
                    isDebugMode = Not isDebugMode
                    Call toggleDebugMode()

                ' The search tab opens with the person search panel shown and the Mandant panel
                ' hidden. alllowTabControlDeselect is raised only around the SelectTab call and
                ' reset right after it.
                Case Keys.F
                    alllowTabControlDeselect = True
                    pnlSuchenPerson.Visible = True
                    pnlSuchenMandant.Visible = False
                    tabControl1.SelectTab(TabPageSuchen)
                    alllowTabControlDeselect = False
                Case Keys.C
                    ' Tabs are compared by Text here, not by Name. On the Mandant tab, copying
                    ' needs exactly one selected Mandant; on every other tab the person copy item
                    ' is clicked.
                    If Me.tabControl1.SelectedTab.Text = Me.tabMandant.Text Then
                        If Me.lstMandanten.SelectedItems.Count = 1 Then
                            Me.ctxMandantKopieren.PerformClick()
                        End If
                    Else
                        Me.ctxPersonenKopieren.PerformClick()
                    End If
                ' Cut always acts on persons, whatever tab is shown.
                Case Keys.X
                    Me.ctxPersonenAusschneiden.PerformClick()
                ' Selects every item of the list on the current tab and then refreshes the display
                ' for that selection.
                Case Keys.A
                    If Me.tabControl1.SelectedTab.Text = Me.tabMandant.Text Then
                        For Each lstItmChildren As ListViewItem In Me.lstMandanten.Items
                            lstItmChildren.Selected = True
                        Next
                        Call mandantAnzeigen(False)
                    Else
                        For Each lstItmChildren As ListViewItem In Me.lstPersonen.Items
                            lstItmChildren.Selected = True
                        Next
                        Call personAnzeigen()
                    End If
                ' With exactly one item selected, the selection moves one row; for example, index
                ' 4 becomes index 5. A left click at the current cursor position is then simulated
                ' so the list's click handler loads the new row.
                Case Keys.Down
                    If tabControl1.SelectedTab.Name = tabMandant.Name And lstMandanten.SelectedItems.Count = 1 Then
                        Dim iTop = lstMandanten.SelectedItems(0).Index
                        Call lstMandanten.SelectedItems().Clear()
                        lstMandanten.Items(iTop + 1).Selected = True
                        Dim eventArgs2 As New MouseEventArgs(MouseButtons.Left, 1, Cursor.Position.X, Cursor.Position.Y, 1)
                        lstMandanten_MouseClick(sender, eventArgs2)
                    ElseIf tabControl1.SelectedTab.Name = tabPerson.Name And lstPersonen.SelectedItems.Count = 1 Then
                        Dim iTop = lstPersonen.SelectedItems(0).Index
                        Call lstPersonen.SelectedItems().Clear()
                        lstPersonen.Items(iTop + 1).Selected = True
                        Dim eventArgs2 As New MouseEventArgs(MouseButtons.Left, 1, Cursor.Position.X, Cursor.Position.Y, 1)
                        lstPersonen_MouseClick(sender, eventArgs2)
                    End If
                ' Mirrors Ctrl+Down, moving the single selection one row up, for example from
                ' index 4 to 3, before the simulated click.
                Case Keys.Up
                    If tabControl1.SelectedTab.Name = tabMandant.Name And lstMandanten.SelectedItems.Count = 1 Then
                        Dim iTop = lstMandanten.SelectedItems(0).Index
                        Call lstMandanten.SelectedItems().Clear()
                        lstMandanten.Items(iTop - 1).Selected = True
                        Dim eventArgs2 As New MouseEventArgs(MouseButtons.Left, 1, Cursor.Position.X, Cursor.Position.Y, 1)
                        lstMandanten_MouseClick(sender, eventArgs2)
                    ElseIf tabControl1.SelectedTab.Name = tabPerson.Name And lstPersonen.SelectedItems.Count = 1 Then
                        Dim iTop = lstPersonen.SelectedItems(0).Index
                        Call lstPersonen.SelectedItems().Clear()
                        lstPersonen.Items(iTop - 1).Selected = True
                        Dim eventArgs2 As New MouseEventArgs(MouseButtons.Left, 1, Cursor.Position.X, Cursor.Position.Y, 1)
                        lstPersonen_MouseClick(sender, eventArgs2)
                    End If
                Case Keys.S
                    ' The result of save() is not checked here; any message comes from save
                    ' itself.
                    Call save()
            End Select
        End If

        ' Enter is turned into a Tab key press, so it moves focus to the next control, with or
        ' without Ctrl.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            SendKeys.SendWait(vbTab)
        End If

    End Sub
    ''' <summary>
    ''' Walks down the ActiveControl chain through nested container controls and returns the
    ''' innermost active control. A control that is not a ContainerControl is returned unchanged,
    ''' and a container without an active control yields Nothing.
    ''' </summary>
    Private Function FindFocussedControl(ByVal ctr As Control) As Control
        Dim ctrContainer As ContainerControl

        ctrContainer = TryCast(ctr, ContainerControl)

        While Not (ctrContainer Is Nothing)
            ctr = ctrContainer.ActiveControl
            ctrContainer = TryCast(ctr, ContainerControl)
        End While
        Return ctr
    End Function

End Class

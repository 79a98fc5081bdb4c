' Event handlers and helpers of the main form FrmBestand: report printing, guarded tab changes,
' user administration for Access (table ktab) and SQL Server (sp_helpuser and role queries),
' copying a Mandant, the remote start path, enabling of controls, the jubilee grid and a ListView
' column sorter. Code that changes the tab wraps SelectTab in alllowTabControlDeselect = True …
' False, because TabControl1_Deselecting cancels every change while the flag is False. A remote
' run goes through remoteNew, then buildStartScreenRemote, then remoteBerechnen. Most database
' work uses the shared connection hpr5Conn through clsMultiDS.
Imports System.IO
Imports System.Text

Partial Class FrmBestand

    ''' <summary>
    ''' Shows the Gutachten report for one Mandant in a modal report form. init gets the persons
    ''' from My.Settings.LetztePersonen, the category "Mandant" and the Stichtag of the calculation
    ''' bases, and showReport then picks the report for mid. Once the Try is entered, the Finally
    ''' block also runs after the Exit Sub in the Catch. It closes and disposes the form and ends
    ''' the wait screen. The E-Akte panel is refilled only when its tab is the one shown.
    ''' </summary>
    Private Sub buildMandantGutachten(ByVal mid As Integer)
        Dim rfrmCrystalRp As New frmCrystalRp
        Try
            frmBestandFunc.globFrmBestand.ScreenWait(True)
            ' CDate throws when the stored Stichtag is not a date. The Catch reports this and no
            ' report is shown.
            rfrmCrystalRp.init(My.Settings.LetztePersonen, "Mandant", CDate(getDrRGa("Stichtag", defStichtag)), mdsPersonen, lblPersonZusatz1.Text, lblPersonZusatz2.Text, 0)
            rfrmCrystalRp.showReport("Gutachten", "Mandant", mdsPersonen, CStr(mid))
            rfrmCrystalRp.ShowDialog()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 15230: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Exit Sub
        Finally
            rfrmCrystalRp.closeMe()
            rfrmCrystalRp.Close()
            rfrmCrystalRp.Dispose()
            rfrmCrystalRp = Nothing
            frmBestandFunc.globFrmBestand.ScreenWait(False)
            If tabControl1.SelectedTab.Text = TabPageEAkte.Text Then
                fillPnlEakte()
            End If
    End Try
    End Sub

    Private Sub Berech_RentEnd_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Berech_RentEnd.Validating
        ' The end age is capped at 115. Otherwise it must be above Berech_AktEnd, e.g. AktEnd 65
        ' and RentEnd 60 gives 66; without an active end age (page not filled) there is nothing to compare.
        ' The box is shown, filled and stored only with showRentnerEndalter; Mono validates the hidden one at close too.
        If Not showRentnerEndalter Then Exit Sub
        ' Because of the ElseIf, a value capped to 115 is not compared with Berech_AktEnd in the
        ' same pass. Val("0" & text) reads an empty box as 0, so an empty RentEnd with AktEnd 65
        ' becomes 66.
        If IsNumeric(Berech_RentEnd.Text) AndAlso CDbl(Berech_RentEnd.Text) > 115 Then
            Beep()
            Berech_RentEnd.Text = 115
        ElseIf IsNumeric(Berech_AktEnd.Text) AndAlso Val("0" & Berech_RentEnd.Text) <= Val("0" & Berech_AktEnd.Text) Then
            Beep()
            Berech_RentEnd.Text = CDbl(Berech_AktEnd.Text) + 1
        End If
    End Sub

    ''' <summary>
    ''' e.TabPage is the page being left. While alllowTabControlDeselect is False every change is
    ''' cancelled, so only code that sets the flag around SelectTab can switch pages. Even then
    ''' lookForDirtyPanelOrCancel may cancel, and the cleanup for the old page runs only when it
    ''' does not.
    ''' </summary>
    Private Sub TabControl1_Deselecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabControl1.Deselecting
        If Not (alllowTabControlDeselect) Then
            e.Cancel = True
            Exit Sub
        End If
        If lookForDirtyPanelOrCancel() Then
            e.Cancel = True
        Else
            Select Case e.TabPage.Name
                Case TabPageEAkte.Name
                    ' Leaving the E-Akte page undocks its own tool bar and puts the main
                    ' ToolStrip1 back on top. Leaving the Import/Export page below does the same
                    ' with toolBarImpExp.
                    toolBarEakte.Dock = DockStyle.None
                    ToolStrip1.Dock = DockStyle.Top
                    toolBarEakte.SendToBack()
                Case TabPageImpExp.Name
                    ' A blank path is not stored, so the last non-empty file name stays in
                    ' My.Settings.fileUni.
                    If txtTextDatei.Text.Trim <> "" Then
                        My.Settings.fileUni = txtTextDatei.Text.Trim
                    End If

                    toolBarImpExp.Dock = DockStyle.None
                    ToolStrip1.Dock = DockStyle.Top
                    toolBarImpExp.SendToBack()
                Case tabStart.Name
                Case TabPageBeamtenSchnittstelle.Name
                    ' Leaving the Beamten-Schnittstelle page closes BSS before the other page is
                    ' shown.
                    BSS.closeBSS()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fills the user administration page for the kind of database behind hpr5Conn. For Access it
    ''' lists the users of table ktab in grdBVAccess. For SQL Server it lists the database users
    ''' with their server and database roles in grdBVSqlServer. Only the matching panel is made
    ''' visible, and afterwards the connection is closed if it is still open.
    ''' </summary>
    Private Sub fillPnlBenutzerVerwaltung()

        Dim rowIndex As Integer = 0
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            Try
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                pnlBVAccess.Visible = True
                pnlBVSqlServer.Visible = False
                grdBVAccess.Rows.Clear()
                ' Deletions collected before an earlier save are dropped, because the grid is
                ' rebuilt from the table.
                colBVDeletePersonen = Nothing
                Dim mds As New clsMultiDS("Select * from ktab order by kn", "ktab", hpr5Conn, False, Nothing, False)
                Dim dt As DataTable = mds.DataTable("ktab")
                Dim row As DataRow
                Dim dgvr As DataGridViewRow
                If hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
                    grdBVAccess.Columns("Kennwort").Visible = False
                Else
                    grdBVAccess.Columns("Kennwort").Visible = True
                End If
                For Each row In dt.Rows
                    If Not IsDBNull(row("kn")) Then
                        ' The row with the special name checked here is not listed; its kk is kept
                        ' in dbKennwort instead. rowIndex counts only the listed rows, so after
                        ' the Clear above it stays equal to the index of the grid row just added.
                        If row("kn").ToString = "hpruniv" Then
                            dbKennwort = row("kk").ToString
                        Else
                            grdBVAccess.Rows.Add()
                            If Not IsDBNull(row("kn")) Then
                                grdBVAccess.Rows(rowIndex).Cells("Benutzername").Value = row("kn").ToString
                                If row("kn").ToString.Length > 0 Then
                                    ' kk is never put into the grid. A non-empty name gets the
                                    ' mask "*****", which saveBVAccess reads as "keep the stored
                                    ' kk".
                                    grdBVAccess.Rows(rowIndex).Cells("Kennwort").Value = "*****"
                                End If
                            End If

                            dgvr = grdBVAccess.Rows(rowIndex)
                            If row("ID") IsNot DBNull.Value Then dgvr.Cells("ID").Value = row("ID").ToString
                            If row("Rechnen") IsNot DBNull.Value Then dgvr.Cells("Rechnen").Value = row("Rechnen").ToString
                            If row("Verwaltung") IsNot DBNull.Value Then dgvr.Cells("Verwalten").Value = row("Verwaltung").ToString
                            If row("Admin") IsNot DBNull.Value Then dgvr.Cells("Admin").Value = row("Admin").ToString
                            rowIndex = rowIndex + 1
                        End If
                    End If
                Next
            Catch ex As Exception
                MsgBox("Fehler in Zeile 8394: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Finally
                Cursor = System.Windows.Forms.Cursors.Default
            End Try
        Else
            Try
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                pnlBVAccess.Visible = False
                pnlBVSqlServer.Visible = True
                grdBVSqlServer.Rows.Clear()
                ' suser_name() returns the login of the current connection. It is used below to
                ' lock the row of the logged-in user.
                Dim mds As New clsMultiDS("select suser_name()", "ktab", hpr5Conn, False, Nothing, True)
                Dim userToday As String = mds.DataTable("ktab").Rows(0).Item(0)
                ' sp_helpuser returns one row per database user with username, loginname and sid.
                ' Rows without a sid are skipped below.
                mds = New clsMultiDS("sp_helpuser", "ktab", hpr5Conn, True, Nothing, True)
                Dim dt As DataTable = mds.DataTable("ktab")
                Dim userName As String
                Dim colUserNames As New Collection
                Dim row As DataRow
                Dim v As Object
                Dim dgvr As DataGridViewRow
                cmdBVSqlServerAddUser.Enabled = True
                For Each row In dt.Rows
                    If Not (row("sid") Is DBNull.Value) Then
                        ' An empty username falls back to the login name. guest and names already
                        ' listed, tracked in colUserNames, are skipped, so each name appears once.
                        If row("username") = "" Then
                            userName = row("loginname") & ""
                        Else
                            userName = row("username")
                        End If
                        If userName <> "guest" AndAlso Not colUserNames.Contains(userName) Then
                            colUserNames.Add("", userName)
                            dgvr = grdBVSqlServer.Rows(grdBVSqlServer.Rows.Add)
                            ' The dbo row is shown together with its login, as "dbo - " followed
                            ' by the login name.
                            If row("username") = "dbo" Then
                                dgvr.Cells(1).Value = userName & " - " & row("loginname") & ""
                            Else
                                dgvr.Cells(1).Value = userName
                            End If
                            ' Server roles are queried only for users other than dbo, and quotes
                            ' in names are doubled so they stay inside the SQL string literal.
                            ' When SQL Server answers NULL, both server-role cells are locked and
                            ' grayed, and adding users is disabled for the whole panel.
                            If (row("username") & "") <> "dbo" Then
                                v = hpr5Conn.CallSQL("select IS_SRVROLEMEMBER ('sysadmin','" & CStr(row("username") & "").Replace("'", "''") & "')", True, True)
                                If v Is DBNull.Value Then
                                    dgvr.Cells("sysadmin").ReadOnly = True
                                    dgvr.Cells("dbcreator").ReadOnly = True
                                    dgvr.Cells("sysadmin").Style.BackColor = Color.LightGray
                                    dgvr.Cells("dbcreator").Style.BackColor = Color.LightGray
                                    cmdBVSqlServerAddUser.Enabled = False
                                Else
                                    dgvr.Cells("sysadmin").Value = v
                                    dgvr.Cells("dbcreator").Value = hpr5Conn.CallSQL("select IS_SRVROLEMEMBER ('dbcreator','" & CStr(row("username") & "").Replace("'", "''") & "')", True, True)
                                End If
                            Else
                                dgvr.Cells("sysadmin").ReadOnly = True
                                dgvr.Cells("dbcreator").ReadOnly = True
                                dgvr.Cells("sysadmin").Style.BackColor = Color.LightGray
                                dgvr.Cells("dbcreator").Style.BackColor = Color.LightGray
                            End If
                            ' Database roles are read for every listed user, dbo included, and the
                            ' membership value returned is shown as is.
                            dgvr.Cells("db_owner").Value = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_owner','" & userName.Replace("'", "''") & "')", True, True)
                            dgvr.Cells("db_writer").Value = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datawriter','" & userName.Replace("'", "''") & "')", True, True)
                            dgvr.Cells("db_reader").Value = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datareader','" & userName.Replace("'", "''") & "')", True, True)

                            ' Rows without a name, the dbo row and the row of the logged-in user
                            ' (matched by user or login name) are made read-only and gray, so
                            ' these entries cannot be changed here.
                            If userName = "" Or row("username") = "dbo" Then
                                dgvr.ReadOnly = True
                                dgvr.DefaultCellStyle.BackColor = Color.LightGray

                            End If
                            If userToday = (row("username") & "") Or userToday = (row("loginname") & "") Then
                                dgvr.ReadOnly = True
                                dgvr.DefaultCellStyle.BackColor = Color.LightGray
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                MsgBox("Fehler in Zeile 8394: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Finally
                Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
        If Not (hpr5Conn.isClosed) Then hpr5Conn.CloseConn()
    End Sub

    ''' <summary>
    ''' Writes grdBVAccess back into ktab and returns True on success. Each grid row with a name is
    ''' matched to a table row by its id through a RowFilter on the default view. A row without an
    ''' id, or with an id that is no longer found, becomes a new ktab row. Pending deletions are
    ''' applied, then one Update writes all changes. Afterwards the page is rebuilt so new users
    ''' show their ids, and the permissions are set again.
    ''' </summary>
    Private Function saveBVAccess() As Boolean
        Dim saveNewUser As Boolean = False
        Dim i As Integer
        Dim row As DataRow
        Dim dgvr As DataGridViewRow
        Dim originalUser As Boolean = False
        Dim rowIndex As Integer = 0
        ' EndEdit commits a cell that is still being edited, so its value is read below.
        ' proofGrdBenutzer with column -1 checks the whole grid, and on failure nothing is saved.
        grdBVAccess.EndEdit()
        If Not frmBestandFunc.proofGrdBenutzer(-1, grdBVAccess) Then
            Return False
        End If
        Try
            Dim mds As New clsMultiDS("Select * from ktab", "ktab", hpr5Conn, False, Nothing, False)
            Dim dt As DataTable = mds.DataTable("ktab")
            Dim dv As DataView = dt.DefaultView

            For Each dgvr In grdBVAccess.Rows
                ' Rows with an empty name, such as the grid's blank new row, are skipped.
                If (dgvr.Cells("Benutzername").Value & "").Length > 0 Then
                    If (dgvr.Cells("id").Value & "") = "" Then
                        row = dt.NewRow
                        saveNewUser = True
                    Else
                        dv.RowFilter = "id='" & dgvr.Cells("id").Value & "'"
                        If dv.Count > 0 Then
                            row = dv.Item(0).Row
                            saveNewUser = False
                        Else
                            row = dt.NewRow
                            saveNewUser = True
                        End If
                    End If
                    row("kn") = dgvr.Cells("Benutzername").Value
                    ' The mask "*****" leaves kk as stored. Any other text is written as the new
                    ' password.
                    If dgvr.Cells("Kennwort").Value = "*****" Then
                        'Pfui, das ist noch von hardcodeten Kennwörtern, aber wegen der Einfachheit
                        'im Moment beibehalten.
                        'Änderungen müssen mit neuem Ändern Dialog vorgenommen werden!!!!
                    Else
                        row("kk") = dgvr.Cells("Kennwort").Value
                    End If
                    ' A check box cell that was never set holds Nothing. It is stored as False so
                    ' the column gets no null.
                    If dgvr.Cells("Rechnen").Value Is Nothing Then
                        row("Rechnen") = False
                    Else
                        row("Rechnen") = dgvr.Cells("Rechnen").Value
                    End If
                    If dgvr.Cells("Verwalten").Value Is Nothing Then
                        row("Verwaltung") = False
                    Else
                        row("Verwaltung") = dgvr.Cells("Verwalten").Value
                    End If
                    If dgvr.Cells("Admin").Value Is Nothing Then
                        row("Admin") = False
                    Else
                        row("Admin") = dgvr.Cells("Admin").Value
                    End If
                    ' A new row is added to the table only after all its fields are set, and
                    ' saveNewUser is reset for the next grid row.
                    If saveNewUser Then
                        dt.Rows.Add(row)
                        saveNewUser = False
                    End If
                End If
            Next
            If Not colBVDeletePersonen Is Nothing Then
                ' colBVDeletePersonen is a VB Collection and counts from 1. Each id found is
                ' deleted in the table, so the Update below removes it from the database. The
                ' collection is cleared afterwards.
                For i = 1 To colBVDeletePersonen.Count
                    dv.RowFilter = "id='" & colBVDeletePersonen.Item(i) & "'"
                    If dv.Count > 0 Then
                        row = dv.Item(0).Row
                        row.Delete()
                    End If
                Next
                colBVDeletePersonen = Nothing
            End If
            mds.Update("ktab")
            show_msg("Benutzer gespeichert.", Nothing, False, MsgBoxStyle.Exclamation)
        Catch ex As Exception
            show_msg("Fehler beim Speichern der Benutzer: " & ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try

        'Die Benutzerliste muß neu aufgebaut werden da möglicherweise neue Benutzer angelegt wurden
        fillPnlBenutzerVerwaltung()

        'Jetzt die Berechtigungen neu setzen (da sonst auch die Berechtigungen des gerade angelegten Benutzers sofort gelten - sonderbar)
        setBerechtigungen()
        Return True
    End Function

    ''' <summary>
    ''' The result is ignored. On failure the grid keeps its edits so the user can try again.
    ''' </summary>
    Private Sub btnBenutzerVerwaltungOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBVAccessOK.Click
        saveBVAccess()
    End Sub

    Private Sub grdBenutzerVerwaltung_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdBVAccess.CellValueChanged
        ' CanFocus is False while the grid or one of its parents is hidden or disabled, so values
        ' set while filling the page before it is shown are not checked. Here the changed column
        ' is passed, while saving passes -1.
        If grdBVAccess.CanFocus Then
            frmBestandFunc.proofGrdBenutzer(e.ColumnIndex, grdBVAccess)
        End If
    End Sub

    ''' <summary>
    ''' The password page serves both database and user passwords. This entry puts the user label in
    ''' the place of the database description and hides that description.
    ''' </summary>
    Private Sub mnuBenutzerKennwortAendern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBenutzerKennwortAendern.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabPageKennwortVerwaltung)
        alllowTabControlDeselect = False
        lblUserKennWtVerwaltung.Visible = True
        lblUserKennWtVerwaltung.Top = lblDBKennwortVerwaltungDescription.Top
        lblDBKennwortVerwaltungDescription.Visible = False

    End Sub

    Private Sub btnBenutzerVerwaltungCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBVAccessCancel.Click
        abbrechen()
    End Sub

    ''' <summary>
    ''' Opens the list printing dialog for a report category. On the person page it prints the
    ''' current person, elsewhere the persons stored in My.Settings.LetztePersonen; the "0" prefix
    ''' turns an empty setting into "0". For category "Person" the category becomes "NewPerson" for
    ''' an unsaved new person, or "DirtyPerson" when there are unsaved changes.
    ''' </summary>
    Private Sub listenDruck(ByVal kategorie As String, Optional ByVal custom As String = "")
        Dim frm As frmCrystalRp = Nothing
        Dim selPerson As String
        Try
            frm = New frmCrystalRp
        Catch ex As Exception
            MsgBox(ex, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            If tabControl1.SelectedTab.Name = tabPerson.Name Then
                ' Moving the focus to grdErgebnis makes the control being edited validate first,
                ' so pending edits are taken into account before isPersonChanged is asked.
                grdErgebnis.Focus()
                ' CLng throws on a non-numeric id, and the Catch reports it as a printing error.
                selPerson = CLng(txtPersonId.Text)
            Else
                selPerson = "0" & My.Settings.LetztePersonen
            End If
            ' A list of selected persons such as "(12,40)" is passed on as "12;40".
            If kategorie = "Person" AndAlso custom <> "" Then selPerson = custom.Trim("("c, ")"c).Replace(","c, ";"c)
            If kategorie = "Person" Then
                If isPersonNew Then
                    kategorie = "NewPerson"
                ElseIf isPersonChanged() Then
                    kategorie = "DirtyPerson"
                End If
            End If

            frm.init(selPerson, kategorie, _
                     rechengrundlagen.getDrRGa("Stichtag", defStichtag), mdsPersonen, lblPersonZusatz1.Text, lblPersonZusatz2.Text, 0)

            frm.ShowDialog()
        Catch ex As Exception
            show_msg("Fehler beim Drucken: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            frm.closeMe()
            frm.Close()
            frm.Dispose()
            frm = Nothing
            Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

	''' <summary>
	''' Copies the current Mandant together with its persons. The Tag of every entry in lstPersonen
	''' is joined into selectedPersonen, and selectedPersonen4move = False marks a copy rather than
	''' a move. Clearing txt_mp_MandantId makes saveMandant store a new Mandant under a name with a
	''' copy suffix. personenEinfügen inserts the listed persons only when that save succeeds.
	''' </summary>
	Private Sub mandantKopieren() Handles mnuMandantKopieren.Click, ctxMandantKopieren.Click
		Dim intI As Integer
		Dim personenMid As New StringBuilder

		intI = 1
		Try
			ScreenWait(True, "")
			show_msg("Kopiere Mandant", Nothing, False, MsgBoxStyle.Exclamation)
			' DoEvents lets the status text paint before the long work starts.
			System.Windows.Forms.Application.DoEvents()
			For intI = 0 To lstPersonen.Items.Count - 1
				personenMid = personenMid.Append(";" & lstPersonen.Items(intI).Tag.ToString)
			Next
			' Substring(1) cuts off the leading ";" of the first entry, so ";7;9" gives "7;9". An
			' empty list gives "".
			If personenMid.Length = 0 Then
				selectedPersonen = ""
			Else
				selectedPersonen = personenMid.ToString.Substring(1)
			End If
			selectedPersonen4move = False
			txt_mp_MandantId.Text = ""

			' The name is cut to 40 characters before the suffix is added, and the result to 50.
			' If " (Kopie)" is already taken, intI counts up until " (Kopie n )" is free in
			' lstMandanten. A 40-character name with " (Kopie 12 )" has 52 characters and loses
			' its last two.
			If txt_mp_Mitglied.TextLength > 40 Then txt_mp_Mitglied.Text = txt_mp_Mitglied.Text.Substring(0, 40)
			If frmBestandFunc.existsMandantNummer(txt_mp_Mitglied.Text & " (Kopie)", Me.lstMandanten) = True Then
				While frmBestandFunc.existsMandantNummer(txt_mp_Mitglied.Text & " (Kopie " & intI & " )", Me.lstMandanten) = True
					intI += 1
				End While
				txt_mp_Mitglied.Text = txt_mp_Mitglied.Text & " (Kopie " & intI & " )"
			Else
				txt_mp_Mitglied.Text = txt_mp_Mitglied.Text & " (Kopie)"
			End If
			If txt_mp_Mitglied.TextLength > 50 Then txt_mp_Mitglied.Text = txt_mp_Mitglied.Text.Substring(0, 50)
			If saveMandant() = True Then 'Speichert den Mandanten und verändert die Pnl_Mandant_Tag
				show_msg("Kopiere Personen", Nothing, False, MsgBoxStyle.Exclamation)
				System.Windows.Forms.Application.DoEvents()
				selectedPersonen4move = False
				personenEinfügen()
			End If
		Catch exp As Exception
			show_msg(exp.Message, Nothing, True, MsgBoxStyle.Exclamation)
		Finally
			ScreenWait(False, "")
		End Try
		' The status line is cleared whether or not the copy succeeded.
		show_msg("", Nothing, True, MsgBoxStyle.Exclamation)
	End Sub

	Private Sub btnInfoFortsetzen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfoFortsetzen.Click
		' The button is disabled before berechnen, so it cannot start a second run. This handler
		' does not enable it again.
		btnInfoFortsetzen.Enabled = False
		Try
			berechnen()
		Catch exp As Exception
			MsgBox("Fehler in Zeile 14952: " & exp.Message & vbCrLf & exp.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
		End Try
	End Sub

	''' <summary>
	''' Selects the next person in the info list after the selected one whose status begins with
	''' "Fehler"; after the last entry the search goes on from the top.
	''' </summary>
	Private Sub btnInfoNaechsterFehler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfoNaechsterFehler.Click
		Dim start As Integer = 0
		If lstInfo.SelectedIndices.Count > 0 Then start = lstInfo.SelectedIndices(0) + 1
		For i As Integer = 0 To lstInfo.Items.Count - 1
			' Mod wraps the index around. With 5 items and item 3 selected, start is 4 and the
			' order is 4, 0, 1, 2, 3, so the selected item is checked last. An empty list skips
			' the loop, so Mod never divides by zero.
			Dim itm As ListViewItem = lstInfo.Items((start + i) Mod lstInfo.Items.Count)
			If itm.SubItems("Status") IsNot Nothing AndAlso itm.SubItems("Status").Text.StartsWith("Fehler") Then
				lstInfo.SelectedItems.Clear()
				itm.Selected = True
				lstInfo.EnsureVisible(itm.Index)
				lstInfo.Focus()
				Exit Sub
			End If
		Next
	End Sub

	Private Sub btnSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSupport.Click
		Dim mID As Long
		mID = txtPersonMID.Text
		' When support.speichereWerte returns False, nothing is refreshed. Otherwise the person
		' panel and the full person list are rebuilt to show the stored values.
		If support.speichereWerte(mdsPersonen, mID) = False Then Exit Sub
		fillPnlPerson(-1)
		personenFillLstVw(False, "", False, False)    'alles
	End Sub

	Private Sub pnlVersorgungsArt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grpVersorgungsart.Validating
		' isDatenCacheChanged compares the group's controls with the cached data. A change marks
		' the person as "Geändert" with the current time, and personIsDirty keeps that state for
		' later checks. The handler for grpDienstverhältnis below works the same way.
		If isDatenCacheChanged(grpVersorgungsart) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	Private Sub pnlDienstverhältnis_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grpDienstverhältnis.Validating
		If isDatenCacheChanged(grpDienstverhältnis) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	Private Sub mnuReports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReports.Click
		' Errors while filling the reports page are swallowed, so the wait screen after the Try is
		' ended in every case.
		Try
			ScreenWait(True, "")
			ReportsVerwaltung.fillPnlReports()
			alllowTabControlDeselect = True
			tabControl1.SelectTab(TabPageReports)
			alllowTabControlDeselect = False
		Catch Exp As Exception
		End Try
		ScreenWait(False, "")
	End Sub

	Private Sub txtEndeAmtszeit_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtEndeAmtszeit.Validating
		' The date is normalised first. The vector is updated only when txtDatumErstZugang can
		' take focus, that is when its panel is shown and enabled.
		PrAllg.normalize_date(sender)
		If Me.txtDatumErstZugang.CanFocus Then
			Me.updateBeamtenVektorOnScreen()
		End If
	End Sub

    ''' <summary>
    ''' Runs a calculation without user interaction. The info page is filled for "Bestand", shown
    ''' and stretched over the form height, then berechnen runs and persTwZufPrintPR prints. Any
    ''' error ends the run with a message.
    ''' </summary>
    Private Sub remoteBerechnen()
        Try
            '1 mandant selektieren
            alllowTabControlDeselect = True
            fillPnlInfo("Bestand")
            tabControl1.SelectTab(tabPageInfo)
            alllowTabControlDeselect = False
            pnlInfo.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom
            pnlInfo.Left = 0
            pnlInfo.Height = Height - 65
            berechnen()
            persTwZufPrintPR()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13794: " & ex.Message & vbNewLine & ex.StackTrace, vbInformation, "HPR Pensionsrückstellung")
        End Try


    End Sub

    Private Function remoteNew(command As String) As Boolean
        ' isRemote is set first and stays True even when the path below is empty or missing.
        isRemote = True
        Dim db As String

        ' The database path is the second "|"-separated part of the command. A command without "|"
        ' has no such part, and the indexing throws.
        db = command.Split("|"c)(1)

        ' With an existing file, the databases are opened, the start screen is built and the
        ' calculation runs with glob_beih, glob_atz and glob_Jubilaeum cleared. False is returned
        ' only when buildStartScreenRemote fails; an empty or missing path still returns True.
        If db.Length > 0 Then
            If File.Exists(db) Then
                setDatabasesPath(db)
                openSYSTEMDatabases()
                If Not buildStartScreenRemote() Then Return False
                Show()
                glob_beih = False
                glob_atz = False
                glob_Jubilaeum = False
                remoteBerechnen()

            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Prepares the form for a remote run and returns True when it is ready. The Static initDone
    ''' keeps its value across calls, so openDatabases runs only once; it is reset when hpr5Conn is
    ''' Nothing. An invalid or expired licence shows the licence page and returns False. The Finally
    ''' ends the wait screen on every return from the Try.
    ''' </summary>
    Private Function buildStartScreenRemote() As Boolean
        Dim lizStateShowMsg As Boolean = False
        Static initDone As Boolean = False
        Try
            Cursor = Cursors.WaitCursor

            Try
                ' The menus and the Mandant and person lists are hidden for the run. Errors here
                ' are ignored.
                MenuStrip1.Visible = False
                ToolStrip1.Visible = False
                lstMandanten.Visible = False
                lstPersonen.Visible = False
            Catch ex As Exception

            End Try

            '------------------------------- checkingLicence -----------------------------------
            If isSimulationBWTab Then
                ' In simulation mode the licence check is skipped and these three options are
                ' turned off.
                glob_atz = False
                glob_beih = False
                glob_Jubilaeum = False
            Else
                Try
                    ' ok and demo continue. An exception thrown by the check is only reported, and
                    ' the start goes on.
                    Select Case StartModul.checkLicence(licenceString)
                        Case licenceState.ok
                        Case licenceState.demo
                        Case licenceState.ungültig
                            If txtLicence.Text.Length > 0 Then lblLicenceDescription.Text = "Diese Lizenz ist nicht gültig."
                            txtBenutzerFirma.Text = firma
                            txtBenutzerName.Text = registrierterBenutzerName
                            alllowTabControlDeselect = True
                            tabControl1.SelectTab(tabPageLizenz)
                            alllowTabControlDeselect = False
                            Cursor = Cursors.Default
                            Return False
                        Case licenceState.abgelaufen
                            lblLicenceDescription.ForeColor = Color.Red
                            lblLicenceDescription.Text = "Ihre Demolizenz ist abgelaufen." & vbNewLine _
                                     & "Bitte setzen Sie sich mit uns in Verbindung um eine Folgelizenz zu erhalten." & vbNewLine _
                                     & "Falls Sie bereits HPR gekauft haben tragen Sie hier Ihre erworbene Lizenz ein."
                            txtBenutzerFirma.Text = firma
                            txtBenutzerName.Text = registrierterBenutzerName
                            alllowTabControlDeselect = True
                            tabControl1.SelectTab(tabPageLizenz)
                            alllowTabControlDeselect = False
                            Cursor = Cursors.Default
                            Return False
                    End Select
                Catch ex As Exception
                    MsgBox("Fehler während der Lizenzprüfung: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try


            End If


            '------------------------------- openDatabases -----------------------------------

            If hpr5Conn Is Nothing Then initDone = False
            If Not initDone Then
                If Not openDatabases() Then Return False
                initDone = True
            End If


            '------------------------------- checkinPassword ----------------------------------
            Try
                fillCmbsWithConstants()
            Catch ex As Exception
                MsgBox("Fehler während des Füllens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            Try
                ' The password panel is built only while no valid password has been entered. A
                ' failure there returns False.
                If Not kennwortEingabeOk Then
                    If buildPnlKennwortAbfrage() = False Then Return False
                End If
            Catch ex As Exception
                MsgBox("Fehler während der Kennwortprüfung: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            '------------------------------- set globalVars -----------------------------------
            '------------------------------- getRechenstichtag,atz_time,renteAb75 wg. Heubeckline atz -----------------------------------
            ' --> checkDatabases
            '--> insert Datasets in Tables
            '--> copy distinct Namen from BestandTWBW to TestTable

            If initDone Then
                ' Every path that gets here has initDone True, so this block runs on each call. If
                ' addMyDbAccount fails, End stops the program at once.
                If addMyDbAccount() Then
                Else
                    End
                End If
                checkDatabases(hpr5Conn, -1)

                Try
                    ' rgInit and initSysPar load the calculation bases before the state rules.
                    ' _modBundesland.init uses the stored BundesLand (default "Bund") and the
                    ' Stichtag. Errors from that step and from init45Dienstjahre are ignored.
                    rgInit(Nothing)
                    initSysPar(-1, Nothing)
                    Try
                        _modBundesland.init(getDrRGa("BundesLand", "Bund"), CDate(getDrRGa("Stichtag", defStichtag)))
                        init45Dienstjahre()
                    Catch ex As Exception

                    End Try
                    If isSimulationBWTab Then
                        ' Simulation mode turns rentenDynFJ off and changes the window title.
                        rentenDynFJ = False
                        Text = "HPR - Berechnung Barwerttabelle"
                    End If
                Catch ex As Exception
                    MsgBox("Fehler während des Öffnens der Rechengrundlagen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

                '------------------------------- produce  List of Mandanten -----------------------------------
                '------------------------------- set all lstviews.columns -----------------------------------
                '------------------------------- lstMandanten.items.add(Mandant.name,Mandant.id -----------------------------------

                Try
                    buildLstViewColumns(lstMandanten)
                    mandantenFillLstVw()
                Catch ex As Exception
                    MsgBox("Fehler während des Aufbauens der Listen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

                strBewertung.Text = getAktVorlage()


            End If
            ' The info panel becomes the form's top-docked content, the split container is hidden,
            ' and the form gets a fixed size of 700 by 1000 for the run.
            pnlInfo.Anchor = AnchorStyles.None
            pnlInfo.Parent = Me
            pnlInfo.Dock = DockStyle.Top
            SplitContainer1.Visible = False
            pnlInfo.Height = 950
            pnlInfo.BringToFront()
            Height = 1000
            Width = 700
            buildStartBerechtigungen()

            Show()
            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 0: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ScreenWait(False, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Under "EStG Teilwertverfahren" the end age and probability fields are disabled, and the two
    ''' check boxes keep their current state. For other methods, "Linear" enables both fields and
    ''' the other named choice disables them. With either of these two choices, chkRGFlukBeih and
    ''' chkRGFlukJubi follow glob_beih and glob_Jubilaeum. Any other choice disables all four
    ''' controls.
    ''' </summary>
    Private Sub cmbFluktuation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFluktuation.SelectedIndexChanged
        '1. Teilwertverfahren keine Fluktuation
        '2. Heubeck
        '3. Linear
        Select Case cmbBewertungsVerfahren.Text
            Case "EStG Teilwertverfahren"
                txtRgFLukEndAlter.Enabled = False
                txtRgFlukWahrscheinlichkeit.Enabled = False
            Case Else
                Select Case cmbFluktuation.Text

                    Case "nach Heubeck"
                        txtRgFLukEndAlter.Enabled = False
                        txtRgFlukWahrscheinlichkeit.Enabled = False
                        chkRGFlukBeih.Enabled = glob_beih
                        chkRGFlukJubi.Enabled = glob_Jubilaeum
                    Case "Linear"
                        txtRgFLukEndAlter.Enabled = True
                        txtRgFlukWahrscheinlichkeit.Enabled = True
                        chkRGFlukBeih.Enabled = glob_beih
                        chkRGFlukJubi.Enabled = glob_Jubilaeum
                    Case Else
                        txtRgFLukEndAlter.Enabled = False
                        txtRgFlukWahrscheinlichkeit.Enabled = False
                        chkRGFlukBeih.Enabled = False
                        chkRGFlukJubi.Enabled = False
                End Select
        End Select
    End Sub

    Private Sub cmbRgBilmon_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbRgBilmon.SelectedValueChanged
        handleVTAlter()
    End Sub

    Sub handleVTAlter()
    End Sub

    Private Sub mnuProgAlleDelete_Click(sender As System.Object, e As System.EventArgs) Handles mnuProgAlleDelete.Click
        dgrPrognose.Rows.Clear()
    End Sub

    Private Sub mnuProgDelete_Click(sender As System.Object, e As System.EventArgs) Handles mnuProgDelete.Click
        ' A row is removed only when exactly one row is selected. With several rows selected, the
        ' grid stays unchanged.
        If dgrPrognose.SelectedRows.Count = 1 Then
            dgrPrognose.Rows.Remove(dgrPrognose.SelectedRows(0))
        End If
    End Sub

    ''' <summary>
    ''' Returns to the info page, with the flag letting the change pass TabControl1_Deselecting. The
    ''' next two handlers do the same.
    ''' </summary>
    Private Sub mnuPersonSuchenZurListe_Click(sender As System.Object, e As System.EventArgs) Handles mnuPersonSuchenZurListe.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabPageInfo)
        alllowTabControlDeselect = False
    End Sub

    Private Sub mnuMandantBerechnZurListe_Click(sender As System.Object, e As System.EventArgs) Handles mnuMandantBerechnZurListe.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabPageInfo)
        alllowTabControlDeselect = False

    End Sub

    Private Sub mnuBestandBerechnenZurListe_Click(sender As System.Object, e As System.EventArgs) Handles mnuBestandBerechnenZurListe.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabPageInfo)
        alllowTabControlDeselect = False
    End Sub

    Private Sub mnuMandant_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles mnuMandant.DropDownOpening
        setMnuInfolist()
    End Sub

    ''' <summary>
    ''' All three entries are disabled first and then enabled by listenstatus. After a Mandant or
    ''' Bestand calculation the two calculation entries are enabled, and after a person search the
    ''' search entry. Any other status, including "mandantenanzeigen" and "personenanzeigen", leaves
    ''' all three disabled.
    ''' </summary>
    Private Sub setMnuInfolist()
        mnuBestandBerechnenZurListe.Enabled = False
        mnuMandantBerechnZurListe.Enabled = False
        mnuPersonSuchenZurListe.Enabled = False
        Select Case listenstatus

            Case "mandantenanzeigen"

            Case "personenanzeigen"

            Case "mandantberechnen", "bestandberechnen"
                mnuMandantBerechnZurListe.Enabled = True
                mnuBestandBerechnenZurListe.Enabled = True
            Case "personsuchen"
                mnuPersonSuchenZurListe.Enabled = True
        End Select

    End Sub

    Private Sub handleTXTAltersverschiebung()

        ' The field is enabled only for the two tables named here, only outside "EStG
        ' Teilwertverfahren" (compared ignoring case), and then only when glob_AltersVerschiebung
        ' is set. In every other case it stays disabled.
        txtRgAltersVerschiebung.Enabled = False
        If Combo_RT.Text = "Heubeck2018G" Or Combo_RT.Text = "Heubeck2005G" Then
            If cmbBewertungsVerfahren.Text.ToLower <> "EStG Teilwertverfahren".ToLower Then
                txtRgAltersVerschiebung.Enabled = glob_AltersVerschiebung
            End If
        End If

    End Sub

    Private Sub fillCmbMntelVersorgung()
        ' The options depend on the valuation method; any other method leaves the list empty. The
        ' TORLALIN option is added last, and only in the TORLALIN version.
        cmbMntelVersorgung.Items.Clear()
        Select Case cmbBewertungsVerfahren.Text
            Case "HGB Anwartschaftsbarwertverfahren"
                cmbMntelVersorgung.Items.Add("Keine m/n-tel Kürzung")
                cmbMntelVersorgung.Items.Add("Kürzung nach m/n-tel ab Eintritt")
                cmbMntelVersorgung.Items.Add("Kürzung nach m/n-tel ab Zusage")
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel")
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel ab Zusage")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Eintritt")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Zusage")
                cmbMntelVersorgung.Items.Add("progressives m/n-tel ab Eintritt")
                cmbMntelVersorgung.Items.Add("Keine m/n-tel Kürzung (progressiv)")
                If TORLALINVersion Then cmbMntelVersorgung.Items.Add("degressives m/n-tel TORLALIN")
            ' IFRS and the PUC variant below offer the same four options, against nine for the HGB
            ' method above.
            Case "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel")
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel ab Zusage")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Eintritt")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Zusage")
                If TORLALINVersion Then cmbMntelVersorgung.Items.Add("degressives m/n-tel TORLALIN")
            Case "HGB Anwartschaftsbarwertverfahren (PUC)"
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel")
                cmbMntelVersorgung.Items.Add("Kürzung nach degressivem m/n-tel ab Zusage")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Eintritt")
                cmbMntelVersorgung.Items.Add("Dienstzeitaufwand (CSC) ab Zusage")
                If TORLALINVersion Then cmbMntelVersorgung.Items.Add("degressives m/n-tel TORLALIN")

        End Select

    End Sub

    Private Sub mandantTextColor(c As Control)
        ' Text beginning with "(" gets the normal colour of txtAnrSVJahre, and any other text is
        ' shown in red. So "(12)" is shown normally and "12" in red.
        If c.Text.StartsWith("(") Then
            c.ForeColor = txtAnrSVJahre.ForeColor
        Else
            c.ForeColor = Color.Red
        End If

    End Sub

    Private Sub buildPnlDienstVerhältnis(ByVal ansicht As String)
        ' ansicht is a code made of a prefix and a suffix, and "B-AZ" shows the end of the term of
        ' office and is then handled as "B-AK". The suffix "-AK" hides the leaving date and "-EAK"
        ' shows it; "-EAK" does not end with "-AK", so the two tests do not overlap. Any other
        ' suffix hides the whole group. The prefix "B" sets the Dienstverhältnis labels and shows
        ' Anrechnungsbeginn, while other prefixes use the Beschäftigungsverhältnis labels and hide
        ' it.
        If ansicht = "B-AZ" Then
            Me.txtEndeAmtszeit.Visible = True
            Me.lblEndeAmtszeit.Visible = True
            ansicht = "B-AK"
        Else
            Me.txtEndeAmtszeit.Visible = False
            Me.lblEndeAmtszeit.Visible = False
        End If
        'UIBeschriftung
        If ansicht.EndsWith("-AK") Then
            Me.txtDatumAbgang.Visible = False
            Me.lblDatumAbgang.Visible = False
        ElseIf ansicht.EndsWith("-EAK") Then
            Me.txtDatumAbgang.Visible = True
            Me.lblDatumAbgang.Visible = True
        Else
            grpDienstverhältnis.Visible = False
            Exit Sub
        End If
        If ansicht.StartsWith("B") Then
            Me.grpDienstverhältnis.Text = "Dienstverhältnis"
            Me.lblDatumErstZugang.Text = "Eintrittsdatum"
            Me.lblDatumAnrBeg.Text = "Anrechnungsbeginn"
            Me.lblDatumAnrBeg.Visible = True
            Me.txtDatumAnrBeg.Visible = True
        Else
            Me.grpDienstverhältnis.Text = "Beschäftigungsverhältnis"
            Me.lblDatumErstZugang.Text = "Firmeneintritt"
            Me.lblDatumAnrBeg.Text = "Anrechnungsbeginn"
            Me.lblDatumAnrBeg.Visible = False
            Me.txtDatumAnrBeg.Visible = False
        End If
        Me.grpDienstverhältnis.Visible = True


    End Sub

    Private Sub mnuBenuterverwaltung_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBenutzerverwaltung.Click
        ' The page is filled before it is selected, and the flag lets the change pass
        ' TabControl1_Deselecting.
        Call fillPnlBenutzerVerwaltung()
        Me.alllowTabControlDeselect = True
        Me.tabControl1.SelectTab(Me.TabBenutzerVerwaltung)
        Me.alllowTabControlDeselect = False
    End Sub

    Private Sub fillPnlJub(ByVal PersJub As DataTable, ByVal cache As cache)
        Dim dRteEintritt As Date
        Dim hatSchonRente = False

        ' The grid is cleared first, so every early exit below leaves it empty. That happens
        ' without the jubilee option, without rows, or when buf_Altersrente_ab lies outside 0 to
        ' 115.
        grdJubi.CancelEdit()
        grdJubi.Rows.Clear()

        If Not glob_Jubilaeum Then Exit Sub
        If PersJub Is Nothing Then Exit Sub
        If PersJub.Rows.Count = 0 Then Exit Sub

        If buf_Altersrente_ab < 0 Or buf_Altersrente_ab > 115 Then Exit Sub

        Try
            ' The retirement date is derived only for a positive age and a valid birth date.
            ' hatSchonRente then turns on the graying below, and an error here leaves it False.
            If buf_Altersrente_ab > 0 And IsDate(txtGebDat.Text) Then
                dRteEintritt = getRentenEintrittsDatum(buf_Altersrente_ab, CDate(txtGebDat.Text))
                hatSchonRente = True
            End If
        Catch ex As Exception

        End Try

        With grdJubi
            Try
                For Each DR As DataRow In PersJub.Rows
                    If DR.RowState = DataRowState.Deleted Then Continue For
                    If Not (DR("Jahr") & "" = "") Then
                        .Rows.Add()
                        ' The grid shows its blank new row last, so the row just added is at Count
                        ' - 2.
                        Dim oRow = .Rows(.Rows.Count - 2)
                        oRow.Cells(0).Value = DR("Jahr")
                        oRow.Cells(1).Value = DR("Urlaub")
                        oRow.Cells(2).Value = DR("Betrag")

                        ' A stored numeric zins is shown as it is. Otherwise the rate is looked up
                        ' in the cache for the jubilee date, which is the entry date plus Jahr
                        ' years, and shown in parentheses. For example, entry date 01.04.1990 with
                        ' Jahr 25 looks up 01.04.2015.
                        If IsNumeric("" & DR("zins")) Then
                            oRow.Cells(3).Value = DR("zins")
                        Else
                            'Eventuell neu berechnen
                            Dim dZ = CDate(txtDatumErstZugang.Text)
                            oRow.Cells(3).Value = "(" & cache.getJahresZinsFussOhneBerechnung(txtPersonMID.Text, Vart.jubi, -1, DateSerial(CInt(dZ.Year + DR("Jahr")), dZ.Month, dZ.Day))("zins") & ")"
                        End If

                        Try
                            If txtDatumErstZugang.Text <> "" Then
                                If hatSchonRente Then
                                    If "" & DR("Jahr") <> "" Then
                                        ' Jubilees that fall after retirement are grayed. For
                                        ' example, entry 01.09.2000 with Jahr 40 falls on
                                        ' 01.09.2040, which is later than a retirement on
                                        ' 01.06.2038, so the first three cells turn gray. An error
                                        ' only skips the graying of that row.
                                        If DateAdd(DateInterval.Year, CDbl(DR("Jahr")), CDate(txtDatumErstZugang.Text)) > dRteEintritt Then
                                            oRow.Cells(0).Style.ForeColor = SystemColors.GrayText
                                            oRow.Cells(1).Style.ForeColor = SystemColors.GrayText
                                            oRow.Cells(2).Style.ForeColor = SystemColors.GrayText
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                Next

                ' The grid is padded until it has at least four rows, the new row included.
                Do While .RowCount <= 3
                    .Rows.Add()
                Loop

            Catch ex As Exception

            End Try
        End With
    End Sub

    ''' <summary>
    ''' Based on .Net ListView Sorter Found on MSDN http://support.microsoft.com/kb/319401/en-us
    ''' </summary>
    ''' <remarks>ListView Column Sorter</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Private Class ListViewComparer
        Implements System.Collections.IComparer

        Private m_ColumnNumber As Integer
        Private m_SortOrder As SortOrder
        ''' <summary>
        ''' Data type of the sorted column, read from ListViewProperties. "DATUM" and "ZAHL" (in any
        ''' case) sort as dates and numbers, and any other value sorts as text. It stays "Text"
        ''' unless exactly one row matches and its Datentyp is not null.
        ''' </summary>
        Private m_datentyp As String


        Friend Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder, ByVal lst As ListView, ByVal tabellenName As String)
            ' Initialize the column number and sort order.
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
            Dim columnName As String

            ' The column is looked up by its Name, or by its header text when the Name is empty,
            ' together with tabellenName. Quotes are doubled for the SQL literal.
            columnName = lst.Columns.Item(column_number).Name
            If columnName = "" Then
                columnName = lst.Columns.Item(column_number).Text
            End If

            Dim dtListViewProperties As DataTable
            Dim drListViewProperties As DataRow
            Dim ds As clsMultiDS

            'Ergebnisse holen
            ds = New clsMultiDS("Select Datentyp,Tabelle,Feld from ListViewProperties where Tabelle='" & Replace(tabellenName, "'", "''") & "' and Feld='" & Replace(columnName, "'", "''") & "'", "ListViewProperties", hpr5Conn, False, Nothing, False)

            dtListViewProperties = ds.DataTable("ListViewProperties")
            m_datentyp = "Text"
            If dtListViewProperties.Rows.Count = 1 Then


                drListViewProperties = dtListViewProperties.Rows(0)

                If Not IsDBNull(drListViewProperties("Datentyp")) Then
                    m_datentyp = dtListViewProperties.Rows(0)("Datentyp").ToString
                End If
            End If

        End Sub

        ' Compare the items in the appropriate column
        ' for objects x and y.

        Private Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim item_x As ListViewItem = CType(x, ListViewItem)
            Dim item_y As ListViewItem = CType(y, ListViewItem)
            Dim string_x As String
            Dim string_y As String

            ' Get the sub-item values.
            If item_x.SubItems.Count <= m_ColumnNumber Then
                string_x = ""
            Else
                string_x = item_x.SubItems(m_ColumnNumber).Text
            End If

            If item_y.SubItems.Count <= m_ColumnNumber Then
                string_y = ""
            Else
                string_y = item_y.SubItems(m_ColumnNumber).Text
            End If

            Select Case m_datentyp.ToUpper()
                Case "DATUM"
                    ' Empty dates become the earliest possible date, so blank cells come first in
                    ' ascending order. CDate parses with the current culture.
                    If string_x.Length = 0 Then string_x = "01.01.0001 00:00:01"
                    If string_y.Length = 0 Then string_y = "01.01.0001 00:00:01"
                    If m_SortOrder = SortOrder.Ascending Then
                        Return Date.Compare(CDate(string_x), CDate(string_y))
                    Else
                        Return Date.Compare(CDate(string_y), CDate(string_x))
                    End If
                Case "ZAHL"
                    If m_SortOrder = SortOrder.Ascending Then
                        ' The "0" prefix turns an empty cell into 0, and "12" becomes "012", which
                        ' is still 12.
                        Return CDbl("0" & string_x).CompareTo(CDbl("0" & string_y))
                    Else
                        Return CDbl("0" & string_y).CompareTo(CDbl("0" & string_x))
                    End If
                Case Else
                    If m_SortOrder = SortOrder.Ascending Then
                        ' When both texts together form a number, the shorter one sorts first, so
                        ' "9" comes before "10" instead of after it. Texts of equal length, and
                        ' all other texts, compare as strings. The descending branch mirrors this.
                        If IsNumeric(string_x & string_y) Then
                            If string_y.Length > string_x.Length Then
                                Return -1
                            ElseIf string_y.Length < string_x.Length Then
                                Return 1
                            End If
                        End If
                        Return String.Compare(string_x, string_y)
                    Else
                        If IsNumeric(string_x & string_y) Then
                            If string_y.Length > string_x.Length Then
                                Return 1
                            ElseIf string_y.Length < string_x.Length Then
                                Return -1
                            End If
                        End If
                        Return String.Compare(string_y, string_x)
                    End If
            End Select

        End Function

    End Class

    Private Sub checkBesoldung()
        ' For the state at index 9 of bundesLand, three extra entries are added to cmbZulage;
        ' checking the first one keeps them from being added twice. Any other state removes them
        ' again, so after a change of state the list matches the new state.
        Select Case clsbundesland.name

            Case bundesLand(9)
                If Not cmbZulage.Items.Contains("HVB bis 10.000 Einw.") Then
                    cmbZulage.Items.Add("HVB bis 10.000 Einw.")
                    cmbZulage.Items.Add("HVB ab 400.000 Einw.")
                    cmbZulage.Items.Add("Regionspräsident(in)")
                End If
            Case Else
                If cmbZulage.Items.Contains("HVB bis 10.000 Einw.") Then
                    cmbZulage.Items.Remove("HVB bis 10.000 Einw.")
                    cmbZulage.Items.Remove("HVB ab 400.000 Einw.")
                    cmbZulage.Items.Remove("Regionspräsident(in)")
                End If
        End Select

    End Sub

    Private Sub ToolStripMenuGrdErgebnisKopieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuGrdErgebnisKopieren.Click
        ' All cells are selected first, so GetClipboardContent returns the whole grid rather than
        ' only the user's selection.
        grdErgebnis.SelectAll()
        Clipboard.SetDataObject(grdErgebnis.GetClipboardContent())
        ContextMenuGrdErgebnis.Close()
    End Sub

    Private Sub ctxErgebnisClose_Click(sender As Object, e As System.EventArgs) Handles ctxErgebnisClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ContextMenuGrdErgebnis.Close()
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Works only for an active person, using the values summed by bssTORLALIN.getSummBausteine.
    ''' jahresBausteinAG is scaled by the factor for the age in the current year and annualised when
    ''' the current year is the entry year. The result goes to bssTORLALIN.getIrWert together with
    ''' the retirement age and a start year. vmb.rgRenteAb is set from the calculation bases first,
    ''' with 65 as the default.
    ''' </summary>
    Private Sub mnuTORLALINCheckIR_Click(sender As System.Object, e As System.EventArgs) Handles mnuTORLALINCheckIR.Click
        Dim alterImAktJahr As Single
        Dim ruhestandsRestlaufzeit As Single
        Dim werte As Collection
        Dim endBaustein As Single
        Dim anpassungsfaktor As Single
        Dim zusageJahr As Integer

        Try
            vmb.rgRenteAb = getDrRGa("RenteAb", 65) 'alterGrenze = 65
            bssTORLALIN.openBausteineMDS(hpr5Conn)
            werte = bssTORLALIN.getSummBausteine(txtPersonId.Text)

            If cmbPersonenGruppe.Text = "Aktive(r)" Then
                alterImAktJahr = werte("aktjahr") - CDate(txtGebDat.Text).Year
                anpassungsfaktor = TORLALIN.getRentenFaktor(alterImAktJahr)
                If anpassungsfaktor <> 0 Then
                    ' With jahresBausteinAG 300 and a factor of 150, the result is 300 * 100 / 150
                    ' = 200. A factor of 0 skips the division and gives 30000.
                    endBaustein = werte("jahresBausteinAG") * 100 / anpassungsfaktor
                Else
                    endBaustein = werte("jahresBausteinAG") * 100
                End If


                ' In the entry year only part of the year counts. An entry on 15 September gives
                ' 13 - 9 = 4 months, minus 0.5 because the day is after the 10th, so 3.5; 200 /
                ' 3.5 * 12 gives about 685.7.
                If werte("aktjahr") = CDate(txtDatumErstZugang.Text).Year Then
                    ruhestandsRestlaufzeit = 13 - CDate(txtDatumErstZugang.Text).Month
                    If CDate(txtDatumErstZugang.Text).Day > 10 Then
                        ruhestandsRestlaufzeit = ruhestandsRestlaufzeit - 0.5
                    End If
                    endBaustein = (endBaustein / ruhestandsRestlaufzeit) * 12
                End If

                ' Commitments dated after 31.12.2003 use their own year, and earlier ones use the
                ' entry year.
                If CDate(txtDatumZusage.Text) > DateSerial(2003, 12, 31) Then
                    zusageJahr = CDate(txtDatumZusage.Text).Year
                Else
                    zusageJahr = CDate(txtDatumErstZugang.Text).Year
                End If


                ' When aktjahr is -1, zusageJahr is passed in its place as the year argument.
                ' Otherwise aktjahr is used.
                If werte("aktjahr") = -1 Then
                    bssTORLALIN.getIrWert(CDate(txtGebDat.Text),
                                      rentenEintritt.getRenteAbmitAnhebung("G", "", txtGebDat.Text, cmbPersonenGruppe.Text, "", "", "", Nothing, False, New cache(), False),
                                      zusageJahr, werte("erworben"), endBaustein, zusageJahr, alterImAktJahr, True)
                Else
                    bssTORLALIN.getIrWert(CDate(txtGebDat.Text),
                                  rentenEintritt.getRenteAbmitAnhebung("G", "", txtGebDat.Text, cmbPersonenGruppe.Text, "", "", "", Nothing, False, New cache(), False),
                                  zusageJahr, werte("erworben"), endBaustein, werte("aktjahr"), alterImAktJahr, True)
                End If

            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 17944: " & ex.Message, vbInformation, "HPR Pensionsrückstellung")
        End Try
    End Sub

End Class

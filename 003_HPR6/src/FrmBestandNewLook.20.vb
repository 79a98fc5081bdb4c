Imports System.Data.SqlClient
Imports System.IO.File
Imports HPR6.PrAllg
Imports HPR6.PrConst
Imports System.Data.OleDb

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form
    'Declarations


#Region "Benutzerverwaltung"
    Private Sub fillPnlBenutzerVerwaltung()

        Dim rowIndex As Integer = 0
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            Try
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                pnlBVAccess.Visible = True
                pnlBVSqlServer.Visible = False
                grdBVAccess.Rows.Clear()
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
                        If row("kn").ToString = "hpruniv" Then
                            dbKennwort = row("kk").ToString
                        Else
                            grdBVAccess.Rows.Add()
                            If Not IsDBNull(row("kn")) Then
                                grdBVAccess.Rows(rowIndex).Cells("Benutzername").Value = row("kn").ToString
                                If row("kn").ToString.Length > 0 Then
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
                Dim mds As New clsMultiDS("select suser_name()", "ktab", hpr5Conn, False, Nothing, True)
                Dim userToday As String = mds.DataTable("ktab").Rows(0).Item(0)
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
                        If row("username") = "" Then
                            userName = row("loginname") & ""
                        Else
                            userName = row("username")
                        End If
                        If userName <> "guest" AndAlso Not colUserNames.Contains(userName) Then
                            colUserNames.Add("", userName)
                            dgvr = grdBVSqlServer.Rows(grdBVSqlServer.Rows.Add)
                            If row("username") = "dbo" Then
                                dgvr.Cells(1).Value = userName & " - " & row("loginname") & ""
                            Else
                                dgvr.Cells(1).Value = userName
                            End If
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
                            dgvr.Cells("db_owner").Value = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_owner','" & userName.Replace("'", "''") & "')", True, True)
                            dgvr.Cells("db_writer").Value = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datawriter','" & userName.Replace("'", "''") & "')", True, True)
                            dgvr.Cells("db_reader").Value = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datareader','" & userName.Replace("'", "''") & "')", True, True)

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
    Private Function saveBVAccess() As Boolean
        Dim saveNewUser As Boolean = False
        Dim i As Integer
        Dim row As DataRow
        Dim dgvr As DataGridViewRow
        Dim originalUser As Boolean = False
        Dim rowIndex As Integer = 0
        grdBVAccess.EndEdit()
        If Not frmBestandFunc.proofGrdBenutzer(-1, grdBVAccess) Then
            Return False
        End If
        Try
            Dim mds As New clsMultiDS("Select * from ktab", "ktab", hpr5Conn, False, Nothing, False)
            Dim dt As DataTable = mds.DataTable("ktab")
            Dim dv As DataView = dt.DefaultView

            For Each dgvr In grdBVAccess.Rows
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
                    If dgvr.Cells("Kennwort").Value = "*****" Then
                        'Pfui, das ist noch von hardcodeten Kennwörtern, aber wegen der Einfachheit
                        'im Moment beibehalten.
                        'Änderungen müssen mit neuem Ändern Dialog vorgenommen werden!!!!
                    Else
                        row("kk") = dgvr.Cells("Kennwort").Value
                    End If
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
                    If saveNewUser Then
                        dt.Rows.Add(row)
                        saveNewUser = False
                    End If
                End If
            Next
            If Not colBVDeletePersonen Is Nothing Then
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
    Private Sub btnBenutzerVerwaltungOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBVAccessOK.Click
        saveBVAccess()
    End Sub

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
                    If c < 2 Then
                        MsgBox("Mindestens ein Benutzer muß die Berechtigung 'Admin' besitzen", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        e.Cancel = True
                        Exit Sub
                    End If

                End If
            End If
        End If


        If (grdBVAccess.Rows(i).Cells("id").Value & "").ToString.Length > 0 Then
            If colBVDeletePersonen Is Nothing Then colBVDeletePersonen = New Microsoft.VisualBasic.Collection
            colBVDeletePersonen.Add(grdBVAccess.Rows(i).Cells("id").Value)
        End If
    End Sub
#End Region

#Region "Notify Form"
    Private Sub TabControl1_Deselecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tbcRG.Deselecting
        If Not (alllowTabControlDeselect) Then
            e.Cancel = True
            Exit Sub
        End If
        If lookForDirtyPanelOrCancel() Then
            e.Cancel = True
        Else
            Select Case e.TabPage.Name
                Case TabPageEAkte.Name
                    toolBarEakte.Dock = DockStyle.None
                    ToolStrip1.Dock = DockStyle.Top
                    toolBarEakte.SendToBack()
                Case TabPageImpExp.Name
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
    Private Sub grdBenutzerVerwaltung_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdBVAccess.CellValueChanged
        If grdBVAccess.CanFocus Then
            frmBestandFunc.proofGrdBenutzer(e.ColumnIndex, grdBVAccess)
        End If
    End Sub

    Private Sub mnuBenutzerKennwortAendern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBenutzerKennwortAendern.Click
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPageKennwortVerwaltung)
        alllowTabControlDeselect = False
        lblUserKennWtVerwaltung.Visible = True
        lblUserKennWtVerwaltung.Top = lblDBKennwortVerwaltungDescription.Top
        lblDBKennwortVerwaltungDescription.Visible = False

    End Sub
    Private Sub btnBenutzerVerwaltungCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBVAccessCancel.Click
        abbrechen()
    End Sub


#End Region
#Region "Listen drucken"
    Private Sub listenDruck(ByVal kategorie As String)
        Dim frm As frmCrystalRp = Nothing
        Dim selPerson As String
        Try
            frm = New frmCrystalRp
        Catch ex As Exception
            MsgBox(ex, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            If tbcRG.SelectedTab.Name = tabPersonenDaten.Name Then
                grdErgebnis.Focus()
                selPerson = CLng(txtPersonId.Text)
            Else
                selPerson = "0" & My.Settings.LetztePersonen
            End If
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

#End Region

End Class

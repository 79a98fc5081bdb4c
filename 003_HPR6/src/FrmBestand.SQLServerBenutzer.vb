' Part of FrmBestand that handles several administration screens: it syncs SQL Server role
' memberships of logins from a grid, deletes persons or clients of the dataset, and lists other
' databases so they can be dropped. It also edits the persjubAllgemein rows and toggles the
' deviating HR and Stg inputs. Database work goes through hpr5Conn (CallSQL, CallSP, clsMultiDS),
' and when sqlServer.SQLBestand is greater than -1, the mandant and persjubAllgemein queries are
' limited to that dataset number. Handlers that change data end by refreshing the affected lists
' or grid. The deviation toggles share state: showHibliAbw also re-applies showStgAbw, and the
' vector panel is rebuilt only while reactOnChanges is set.
Imports System.IO
Imports System.Data.SqlClient

Imports HPRDB

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so that the Handles clauses further down in this file
    ''' can attach to them.
    ''' </summary>
    Private WithEvents grdSystemJubi As System.Windows.Forms.DataGridView
    Private WithEvents cmdVekIrSg As System.Windows.Forms.Button
    Private WithEvents cmdVekArSg As System.Windows.Forms.Button
    Private WithEvents cmbIrStgWertArt As System.Windows.Forms.ComboBox
    Private WithEvents cmbArStgWertArt As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Handles each editable grid row whose cell 1 holds a login. For each role, it asks SQL Server
    ''' for the current membership and adds or drops the login only when that differs from the
    ''' checkbox. For example, IS_SRVROLEMEMBER returning 0 with sysadmin checked calls
    ''' sp_addsrvrolemember, returning 1 with sysadmin unchecked calls sp_dropsrvrolemember, and any
    ''' other combination makes no call.
    ''' </summary>
    Private Sub saveBVSqlServer()
        Dim row As DataGridViewRow
        ' Row 0 holds the first procedure parameter and row 1 the second; columns 0 to 2 hold
        ' name, value and SqlDbType, and column 3 is not set here.
        Dim spParam(1, 3) As Object
        Dim Wert As Object
        Dim lgn As String


        ' Commits a pending cell edit so the checkbox values read below include the user's last
        ' click.
        grdBVSqlServer.EndEdit()

        For Each row In grdBVSqlServer.Rows
            ' Read-only rows are left out of the sync.
            If Not row.ReadOnly Then
                lgn = row.Cells(1).Value
                If Not lgn Is Nothing Then
                    spParam(0, 0) = "@loginame"
                    spParam(0, 1) = lgn
                    spParam(0, 2) = SqlDbType.VarChar
                    ' The server-role checks run only when the cell has a value; the database-role
                    ' checks below run for every login regardless.
                    If Not row.Cells("sysadmin").Value Is Nothing Then
                        spParam(1, 0) = "@rolename "
                        spParam(1, 1) = "sysadmin"
                        spParam(1, 2) = SqlDbType.VarChar
                        ' Single quotes in the login are doubled so it stays inside the SQL
                        ' literal, for example O'Neil becomes O''Neil.
                        Wert = hpr5Conn.CallSQL("select IS_SRVROLEMEMBER ('sysadmin','" & Replace(lgn, "'", "''") & "')", True, True)
                        If Wert = 0 And row.Cells("sysadmin").Value Then
                            hpr5Conn.CallSP("sp_addsrvrolemember", spParam, True)
                        End If
                        If Wert = 1 And row.Cells("sysadmin").Value = False Then
                            hpr5Conn.CallSP("sp_dropsrvrolemember", spParam, True)
                        End If
                    End If

                    If Not row.Cells("dbcreator").Value Is Nothing Then
                        spParam(1, 0) = "@rolename "
                        spParam(1, 1) = "dbcreator"
                        spParam(1, 2) = SqlDbType.VarChar
                        Wert = hpr5Conn.CallSQL("select IS_SRVROLEMEMBER ('dbcreator','" & Replace(lgn, "'", "''") & "')", True, True)
                        If Wert = 0 And row.Cells("dbcreator").Value Then
                            hpr5Conn.CallSP("sp_addsrvrolemember", spParam, True)
                        End If
                        If Wert = 1 And row.Cells("dbcreator").Value = False Then
                            hpr5Conn.CallSP("sp_dropsrvrolemember", spParam, True)
                        End If
                    End If

                    ' Database roles take @membername, so row 0 of spParam is overwritten here,
                    ' while row 1 is refilled for each role.
                    spParam(0, 0) = "@membername"
                    spParam(0, 1) = lgn
                    spParam(0, 2) = SqlDbType.VarChar

                    spParam(1, 0) = "@rolename "
                    spParam(1, 1) = "db_owner"
                    spParam(1, 2) = SqlDbType.VarChar
                    ' IS_ROLEMEMBER is evaluated in the database hpr5Conn is connected to, so
                    ' these changes apply to the current dataset database only.
                    Wert = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_owner','" & Replace(lgn, "'", "''") & "')", True, True)

                    If Wert = 0 And row.Cells("db_owner").Value Then
                        hpr5Conn.CallSP("sp_addrolemember", spParam, True)
                    End If
                    If Wert = 1 And row.Cells("db_owner").Value = False Then
                        hpr5Conn.CallSP("sp_droprolemember", spParam, True)
                    End If

                    spParam(1, 0) = "@rolename "
                    spParam(1, 1) = "db_datawriter"
                    spParam(1, 2) = SqlDbType.VarChar
                    Wert = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datawriter','" & Replace(lgn, "'", "''") & "')", True, True)
                    ' The grid columns db_writer and db_reader drive the roles db_datawriter and
                    ' db_datareader.
                    If Wert = 0 And row.Cells("db_writer").Value Then
                        hpr5Conn.CallSP("sp_addrolemember", spParam, True)
                    End If
                    If Wert = 1 And row.Cells("db_writer").Value = False Then
                        hpr5Conn.CallSP("sp_droprolemember", spParam, True)
                    End If

                    spParam(1, 0) = "@rolename "
                    spParam(1, 1) = "db_datareader"
                    spParam(1, 2) = SqlDbType.VarChar
                    Wert = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datareader','" & Replace(lgn, "'", "''") & "')", True, True)
                    If Wert = 0 And row.Cells("db_reader").Value Then
                        hpr5Conn.CallSP("sp_addrolemember", spParam, True)
                    End If
                    If Wert = 1 And row.Cells("db_reader").Value = False Then
                        hpr5Conn.CallSP("sp_droprolemember", spParam, True)
                    End If
                End If
            End If
        Next

        ' Reloads the user grid so it shows the memberships as they now stand on the server.
        fillPnlBenutzerVerwaltung()
    End Sub


    Private Sub cmdBVSqlServerAddUser_Click(sender As System.Object, e As System.EventArgs) Handles cmdBVSqlServerAddUser.Click
        ' The list is refreshed only when addUser reports success.
        If sqlServer.addUser(hpr5Conn) Then
            fillPnlBenutzerVerwaltung()
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick an .hpr file as the default for new SQL Server databases. The dialog
    ''' starts at the stored setting, or at the Daten folder under getProgramData when no default is
    ''' stored. Only the text box is updated here, not My.Settings.
    ''' </summary>
    Private Sub cmdEinstellungenDefSQLServer_Click(sender As System.Object, e As System.EventArgs) Handles cmdEinstellungenDefSQLServer.Click
        Dim oFD As OpenFileDialog

        oFD = New OpenFileDialog
        With oFD
            .Title = "HPR PensionsrückstellungHPR Bestand für Vorgaben neue MS SQL Server"
            .CheckFileExists = False
            .Filter = "HPR Bestand |*.hpr"
            .Multiselect = False
            If My.Settings.defaultNewSQLDB = "" Then
                .FileName = getProgramData() & "\Daten\bestand.hpr"
            Else
                .FileName = My.Settings.defaultNewSQLDB
            End If

            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' CheckFileExists is off, so existence is checked here and a missing file leaves the
            ' text box unchanged.
            If System.IO.File.Exists(.FileName) Then
                txtEinstellungenDefSqlServer.Text = .FileName
            Else
                MsgBox("Datei nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Exit Sub
            End If


        End With
    End Sub

    Private Sub cmdMandantInfoAlleAnz_Click(sender As System.Object, e As System.EventArgs) Handles cmdMandantInfoAlleAnz.Click
        personenFillLstVw(True, "", False, False)
    End Sub

    ''' <summary>
    ''' After confirmation, removes the rows of person and its result tables. The persjub and
    ''' persErgZinsen tables are cleared only when glob_Jubilaeum is set. The client and person
    ''' lists are then reloaded.
    ''' </summary>
    Private Sub mnuBestandDeletePersonen_Click(sender As System.Object, e As System.EventArgs) Handles mnuBestandDeletePersonen.Click
        Dim ly As MsgBoxResult

        ly = MsgBox("Sollen alle Personen des Bestandes gelöscht werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo,
            "HPR Pensionsrückstellung")

        If ly = MsgBoxResult.No Then
            Exit Sub
        End If

        ScreenWait(True, "")

        hpr5Conn.CallSQL("delete from person", True, False)

        If glob_Jubilaeum Then
            hpr5Conn.CallSQL("delete from persjub", True, False)
            hpr5Conn.CallSQL("delete from persErgZinsen", True, False)
        End If

        hpr5Conn.CallSQL("delete from persErg2", True, False)
        hpr5Conn.CallSQL("delete from persErg", True, False)
        hpr5Conn.CallSQL("delete from persTW ", True, False)
        Try
            ' Runs after person is emptied and removes PersAnrGRV rows that no longer match a
            ' person id; any error from this statement is ignored.
            hpr5Conn.CallSQL("delete from PersAnrGRV where not persid in(select id from Person)", True, False)
        Catch ex As Exception

        End Try
        frmBestandFunc.mandantenFillLstVw()

        personenFillLstVw(True, "", False, False)

        ScreenWait(False, "")
    End Sub

    ''' <summary>
    ''' With SQLBestand = 3 the statement becomes "delete from mandant WHERE SQLBestand=3" and the
    ''' prompt names the dataset; with -1 every mandant row is deleted.
    ''' </summary>
    Private Sub mnuBestandDeleteMandanten_Click(sender As System.Object, e As System.EventArgs) Handles mnuBestandDeleteMandanten.Click
        Dim ly As MsgBoxResult
        Dim txt As String

        If sqlServer.SQLBestand > -1 Then
            txt = "Sollen alle Mandanten mit den Personen des Bestandes " & sqlServer.SQLBestandName & " gelöscht werden?"
        Else
            txt = "Sollen alle Mandanten mit den Personen des Bestandes gelöscht werden?"
        End If

        ly = MsgBox(txt, MsgBoxStyle.Question + MsgBoxStyle.YesNo,
            "HPR Pensionsrückstellung")

        If ly = MsgBoxResult.No Then
            Exit Sub
        End If

        ScreenWait(True, "")

        If sqlServer.SQLBestand > -1 Then
            txt = "delete from mandant WHERE SQLBestand=" & sqlServer.SQLBestand
        Else
            txt = "delete from mandant"
        End If
        hpr5Conn.CallSQL(txt, True, False)

        frmBestandFunc.mandantenFillLstVw()

        personenFillLstVw(True, "", False, False)

        ScreenWait(False, "")
    End Sub

    ''' <summary>
    ''' The database list is built each time the submenu opens; ScreenWait brackets the call, and
    ''' any exception from building the list is discarded.
    ''' </summary>
    Private Sub mnuSQLKillDB_DropDownOpening(sender As Object, e As EventArgs) Handles mnuSQLKillDB.DropDownOpening
        ScreenWait(True, "")
        Try
            buildDBList()
        Catch
        End Try
        ScreenWait(False, "")
    End Sub

    ''' <summary>
    ''' Fills the drop-database submenu with the names from GetDatabaseList, skipping the connected
    ''' database by case-insensitive comparison. When the list is empty, it shows a single
    ''' placeholder item that has no click handler.
    ''' </summary>
    Private Sub buildDBList()
        Dim lst As List(Of String)
        Dim strng As String
        Dim item As ToolStripMenuItem

        If hpr5Conn Is Nothing Then Exit Sub
        ' Clearing happens before the ACCESS check, so old entries disappear even when no list is
        ' built.
        mnuSQLKillDB.DropDownItems.Clear()
        If hpr5Conn.server = serverTyp.ACCESS Then Exit Sub

        lst = sqlServer.GetDatabaseList(hpr5Conn)


        Try
            If lst.Count = 0 Then
                item = New ToolStripMenuItem
                item.Text = "Kein weiterer HPR Bestand vorhanden"
                item.Tag = "Kein weiterer HPR Bestand vorhanden"
                mnuSQLKillDB.DropDownItems.Add(item)
            End If
            For Each strng In lst
                If strng.ToUpper = hpr5Conn.db.ToUpper Then
                Else
                    item = New ToolStripMenuItem
                    item.Text = strng
                    item.Tag = strng
                    ' Each item carries its database name in Tag, which dropDatabase reads when
                    ' the item is clicked.
                    AddHandler item.Click, AddressOf dropDatabase
                    mnuSQLKillDB.DropDownItems.Add(item)
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler in Zeile 20142: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Reads Tag through late binding on the sender menu item and passes that database name to
    ''' sqlServer.dropDatabase.
    ''' </summary>
    Private Sub dropDatabase(sender As Object, e As EventArgs)
        sqlServer.dropDatabase(sender.tag)
    End Sub

    Private Sub mnuSystemJubiDaten_Click(sender As System.Object, e As System.EventArgs) Handles mnuSystemJubiDaten.Click
        fillPnlSystemJubi()
        ' The flag is raised only for the duration of the SelectTab call and is reset right after.
        alllowTabControlDeselect = True

        tabControl1.SelectTab(tabJubi)
        alllowTabControlDeselect = False
    End Sub


    ''' <summary>
    ''' Loads persjubAllgemein ordered by year into grdSystemJubi and sets the combo box from the
    ''' JubiAllg parameter. If building the dataset throws, it creates the table and its SQLBestand
    ''' index and then retries the same query once.
    ''' </summary>
    Private Sub fillPnlSystemJubi()
        Dim grwData As System.Data.DataTable
        Dim row As DataGridViewRow
        Dim jubiRow As DataRow
        Dim sql As String = ""
        Dim ds As clsMultiDS
        Dim comm As String

        Try
            If sqlServer.SQLBestand > -1 Then
                sql = "SELECT * FROM persjubAllgemein WHERE SQLBestand=" & sqlServer.SQLBestand & " ORDER BY jahr"
            Else
                sql = "SELECT * FROM persjubAllgemein ORDER BY jahr"
            End If
            ds = New clsMultiDS(sql, "persjubAllgemein", hpr5Conn, False, Nothing, False)
        Catch ex As Exception
            comm = "CREATE TABLE PersjubAllgemein ([id] counter primary key NOT NULL,[Jahr] smallint NULL,[Betrag] single NULL,[Zins] single NULL,[Urlaub] single NULL, [SQLBestand] int NULL )"
            hpr5Conn.CallSQL(comm, True, False)
            comm = "CREATE NONCLUSTERED INDEX [IX_PersjubAllgemein_SQLBestand] ON [PersjubAllgemein] ([SQLBestand] Asc)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
            hpr5Conn.CallSQL(comm, True, False)
            ds = New clsMultiDS(sql, "persjubAllgemein", hpr5Conn, False, Nothing, False)
        End Try

        grwData = ds.DataTable("persjubAllgemein")

        ' The second column (Urlaub) is shown only when glob_beamt is set.
        grdSystemJubi.Columns(1).Visible = glob_beamt
        grdSystemJubi.CancelEdit()

        grdSystemJubi.Rows.Clear()

        Try
            For Each jubiRow In grwData.Rows
                ' Rows with an empty or null Jahr are skipped; concatenating with an empty string
                ' turns DBNull into an empty string for this test.
                If Not jubiRow("Jahr") & "" = "" Then
                    grdSystemJubi.Rows.Add()
                    ' Count - 2 addresses the row just added, which sits before the grid's
                    ' trailing new-row entry.
                    row = grdSystemJubi.Rows(grdSystemJubi.Rows.Count - 2)
                    row.Cells(0).Value = jubiRow("Jahr")
                    row.Cells(1).Value = jubiRow("Urlaub")
                    row.Cells(2).Value = jubiRow("Betrag")
                End If
            Next
            ' Pads the grid to four rows; for example, one data row plus the new row gives two, so
            ' two more are added.
            While grdSystemJubi.RowCount <= 3
                grdSystemJubi.Rows.Add()
            End While
        Catch ex As Exception
        End Try

        ' Maps the stored code to the combo text, with N used when the parameter is absent;
        ' saveSystemJubi applies the reverse mapping.
        Select Case sysparFNC.getSysPar("JubiAllg", "N")
            Case "I"
                cmbJubiAllgemein.Text = "immer verwenden"
            Case "V"
                cmbJubiAllgemein.Text = "als Vorgabe"
            Case "N"
                cmbJubiAllgemein.Text = "nicht verwenden"
        End Select
    End Sub

    ''' <summary>
    ''' Stores the JubiAllg choice first, so it is saved even if the grid then fails the
    ''' plausibility check and False is returned. On success, it reloads the same rows, writes the
    ''' grid into them with persJubToDataRow and persists them via Update.
    ''' </summary>
    Private Function saveSystemJubi() As Boolean
        Dim sql As String
        Dim odt As System.Data.DataTable
        Dim ds As clsMultiDS

        Select Case cmbJubiAllgemein.Text
            Case "immer verwenden"
                sysparFNC.setSysPar("JubiAllg", "I")
            Case "als Vorgabe"
                sysparFNC.setSysPar("JubiAllg", "V")
            Case "nicht verwenden"
                sysparFNC.setSysPar("JubiAllg", "N")
        End Select

        If Not jub.plausiJubiDatenFromGrid(grdSystemJubi) Then Return False

        If sqlServer.SQLBestand > -1 Then
            sql = "SELECT * FROM persjubAllgemein WHERE SQLBestand=" & sqlServer.SQLBestand & " ORDER BY jahr"
        Else
            sql = "SELECT * FROM persjubAllgemein ORDER BY jahr"
        End If
        ds = New clsMultiDS(sql, "persjubAllgemein", hpr5Conn, False, Nothing, False)
        odt = ds.DataTable("persjubAllgemein")
        frmBestandFunc.persJubToDataRow(odt, -1, grdSystemJubi)
        ds.Update("persjubAllgemein")

        Return True
    End Function



    ''' <summary>
    ''' Enables both deviation checkboxes and adds the tabAbwZusagen tab.
    ''' </summary>
    Private Sub konzeptAGAktiver(ByVal pnlHeight As Integer, ByVal pnlTop As Integer, ByVal pnlAbweichungWidth As Integer, ByVal pnlAbweichungLeft As Integer)

        chkAbwHBL.Enabled = True
        chkAbwStg.Enabled = True
        addTab(tabAbwZusagen)

    End Sub

    ''' <summary>
    ''' Updates the Stg inputs at once; the vector panel is rebuilt only when reactOnChanges is set,
    ''' so setting Checked while it is off changes the inputs alone.
    ''' </summary>
    Private Sub chkAbwStg_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAbwStg.CheckedChanged
        showStgAbw(chkAbwStg.Checked)
        If reactOnChanges Then
            buildPnlVektor("")
        End If
    End Sub



    ''' <summary>
    ''' An amount must be entered before the vector form for ArSg opens; after the form, the vector
    ''' panel is rebuilt.
    ''' </summary>
    Private Sub cmdVekArSg_Click(sender As System.Object, e As System.EventArgs) Handles cmdVekArSg.Click
        If txtArStg.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & lblIrSg.Text & "' ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            txtArStg.Focus()
        Else
            showVektorFrm("ArSg")
            buildPnlVektor("")
        End If
    End Sub

    Private Sub cmdVekIrSg_Click(sender As System.Object, e As System.EventArgs) Handles cmdVekIrSg.Click
        If txtIrStg.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & lblArSg.Text & "' ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            txtIrStg.Focus()
        Else
            showVektorFrm("IrSg")
            buildPnlVektor("")
        End If
    End Sub

    ''' <summary>
    ''' When the value type is "%", the vector button for this amount is disabled.
    ''' </summary>
    Private Sub cmbArStgWertArt_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbArStgWertArt.SelectedIndexChanged
        If cmbArStgWertArt.Text = "%" Then
            cmdVekArSg.Enabled = False
        Else
            cmdVekArSg.Enabled = True
        End If
    End Sub

    Private Sub cmbIrStgWertArt_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbIrStgWertArt.SelectedIndexChanged
        If cmbIrStgWertArt.Text = "%" Then
            cmdVekIrSg.Enabled = False
        Else
            cmdVekIrSg.Enabled = True
        End If
    End Sub

    Private Sub chkAbwHBL_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAbwHBL.CheckedChanged
        showHibliAbw(chkAbwHBL.Checked)
        If reactOnChanges Then
            buildPnlVektor("")
        End If
    End Sub

    ''' <summary>
    ''' Enables the HR value fields and relabels chkHrJN. It then re-applies showStgAbw from
    ''' chkAbwStg, so the Stg fields follow their own checkbox rather than this state.
    ''' </summary>
    Private Sub showHibliAbw(ByVal state As Boolean)

        txtArhWert.Enabled = state
        txtIrhWert.Enabled = state
        If state Then
            chkHrJN.Text = "Hbl. Rente bei Tod als Aktiver (HR)"
        Else
            chkHrJN.Text = "Hinterbliebenenrente (HR)"
        End If
        showStgAbw(chkAbwStg.Checked)
    End Sub

    ''' <summary>
    ''' Enables the Stg amount fields and switches the checkbox caption between the general wording
    ''' and the wording for death while active.
    ''' </summary>
    Private Sub showStgAbw(ByVal state As Boolean)
        txtArStg.Enabled = state
        txtIrStg.Enabled = state

        If state Then
            chkStgJN.Text = "Sterbegeld bei Tod als Aktiver (Stg)"
        Else
            chkStgJN.Text = "Sterbegeld (Stg)"
        End If
    End Sub

End Class

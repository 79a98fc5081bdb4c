' Maintains the SQL Server users, server and database roles, the list of other stock databases
' that can be dropped, the bulk deletion of persons and clients, the general jubilee table, the
' death-benefit input switches and the creation of a new Access stock from a template. Grid edits
' are written back by comparing each checkbox with the server's current membership, and the user
' panel is reloaded afterwards. Most handlers go through the shared hpr5Conn connection and
' sqlServer.SQLBestand, where -1 means the whole database and any other value limits reads and
' deletes to that stock. Tab switches from code set alllowTabControlDeselect only around the
' SelectTab call.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Windows.Forms.CrystalReportViewer
Imports System.Runtime.CompilerServices
Imports DynamicDotNetTWAIN
Imports System.Drawing.Imaging
Imports System.Net.Mime.MediaTypeNames
Imports System.Drawing.Image
Imports System.IO
Imports <xmlns:ns="http://www.gdv-online.de/vu">
Imports HPR6.HtmlAgilityPack
Imports Interop.JRO
Partial Public Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes role membership for every editable grid row with a login in cell 1. For each role,
    ''' the current membership (0 or 1) is read first. A role is added only when the result is 0 and
    ''' the box is ticked, and dropped only when it is 1 and the box is cleared, so any other result
    ''' changes nothing. Example: IS_SRVROLEMEMBER returns 1 and "sysadmin" is unticked, so
    ''' sp_dropsrvrolemember runs.
    ''' </summary>
    Private Sub saveBVSqlServer()

        Dim col As DataGridViewRow
        Dim sadm As Object
        Dim dadm As Object

        grdBVSqlServer.EndEdit()

        ' One parameter table is reused for every call. Row 0 holds the login and row 1 holds the
        ' role, each as name, value and SqlDbType in columns 0 to 2.
        Dim parameterArray As Array = Array.CreateInstance(GetType(Object), 2, 4)


        For Each col In grdBVSqlServer.Rows
            If Not col.ReadOnly Then
                Dim login As String = col.Cells(1).Value
                If Not login Is Nothing Then

                    parameterArray(0, 0) = "@loginame"
                    parameterArray(0, 1) = login
                    parameterArray(0, 2) = SqlDbType.VarChar
                    ' The server-role checks run only when the cell holds a value, so an untouched
                    ' sysadmin or dbcreator cell leaves the server role as it is.
                    If Not col.Cells("sysadmin").Value Is Nothing Then

                        parameterArray(1, 0) = "@rolename "
                        parameterArray(1, 1) = "sysadmin"
                        parameterArray(1, 2) = SqlDbType.VarChar
                        ' Single quotes in the login are doubled so that the name stays inside the
                        ' SQL string literal.
                        sadm = hpr5Conn.CallSQL("select IS_SRVROLEMEMBER ('sysadmin','" & login.Replace("'", "''") & "')", True, True)


                        If sadm = 0 And col.Cells("sysadmin").Value Then

                            hpr5Conn.CallSP("sp_addsrvrolemember", parameterArray, True)

                        End If

                        If sadm = 1 And col.Cells("sysadmin").Value = False Then

                            hpr5Conn.CallSP("sp_dropsrvrolemember", parameterArray, True)

                        End If

                    End If


                    If Not col.Cells("dbcreator").Value Is Nothing Then

                        parameterArray(1, 0) = "@rolename "
                        parameterArray(1, 1) = "dbcreator"
                        parameterArray(1, 2) = SqlDbType.VarChar
                        sadm = hpr5Conn.CallSQL("select IS_SRVROLEMEMBER ('dbcreator','" & login.Replace("'", "''") & "')", True, True)

                        If sadm = 0 And col.Cells("dbcreator").Value Then

                            hpr5Conn.CallSP("sp_addsrvrolemember", parameterArray, True)

                        End If

                        If sadm = 1 And col.Cells("dbcreator").Value = False Then

                            hpr5Conn.CallSP("sp_dropsrvrolemember", parameterArray, True)

                        End If

                    End If

                    ' The database-role procedures take @membername instead of @loginame, so row 0
                    ' is renamed before the db_owner, db_datawriter and db_datareader checks. Row
                    ' 1 is then rewritten for each role in turn.
                    parameterArray(0, 0) = "@membername"
                    parameterArray(0, 1) = login
                    parameterArray(0, 2) = SqlDbType.VarChar

                    parameterArray(1, 0) = "@rolename "
                    parameterArray(1, 1) = "db_owner"
                    parameterArray(1, 2) = SqlDbType.VarChar
                    dadm = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_owner','" & login.Replace("'", "''") & "')", True, True)

                    If dadm = 0 And col.Cells("db_owner").Value Then

                        hpr5Conn.CallSP("sp_addrolemember", parameterArray, True)

                    End If

                    If dadm = 1 And col.Cells("db_owner").Value = False Then

                        hpr5Conn.CallSP("sp_droprolemember", parameterArray, True)

                    End If

                    parameterArray(1, 0) = "@rolename "
                    parameterArray(1, 1) = "db_datawriter"
                    parameterArray(1, 2) = SqlDbType.VarChar
                    dadm = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datawriter','" & login.Replace("'", "''") & "')", True, True)

                    ' The grid column is named "db_writer" while the role queried and changed is
                    ' db_datawriter. Likewise, "db_reader" maps to db_datareader below.
                    If dadm = 0 And col.Cells("db_writer").Value Then

                        hpr5Conn.CallSP("sp_addrolemember", parameterArray, True)

                    End If

                    If dadm = 1 And col.Cells("db_writer").Value = False Then

                        hpr5Conn.CallSP("sp_droprolemember", parameterArray, True)

                    End If

                    parameterArray(1, 0) = "@rolename "
                    parameterArray(1, 1) = "db_datareader"
                    parameterArray(1, 2) = SqlDbType.VarChar
                    dadm = hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datareader','" & login.Replace("'", "''") & "')", True, True)

                    If dadm = 0 And col.Cells("db_reader").Value Then

                        hpr5Conn.CallSP("sp_addrolemember", parameterArray, True)

                    End If

                    If dadm = 1 And col.Cells("db_reader").Value = False Then

                        hpr5Conn.CallSP("sp_droprolemember", parameterArray, True)

                    End If


                End If
            End If
        Next col
        ' The panel is reloaded so that the grid shows the memberships as they are after the
        ' changes.
        Call fillPnlBenutzerVerwaltung()
    End Sub
    Private Sub cmdBVSqlServerAddUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBVSqlServerAddUser.Click

        ' The panel is refreshed only when addUser reports success.
        If sqlServer.addUser(hpr5Conn) = True Then

            Call fillPnlBenutzerVerwaltung()

        End If

    End Sub
    ''' <summary>
    ''' Chooses the stock file used as the template for new SQL Server databases. It starts from the
    ''' saved setting or from the bundled Daten\bestand.hpr.
    ''' </summary>
    Private Sub cmdOptDefSQLServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlg As New OpenFileDialog
        Dim t As String

        With dlg
            t = .Title
            .Title = "HPR PensionsrückstellungHPR Bestand für Vorgaben neue MS SQL Server"
            ' CheckFileExists is off, so the dialog accepts any name and the File.Exists check
            ' below rejects missing files with a message instead.
            .CheckFileExists = False
            .Filter = "HPR Bestand |*.hpr"
            .Multiselect = False
            If My.Settings.defaultNewSQLDB = "" Then
                .FileName = applicationPath & "\Daten\bestand.hpr"

            Else
                .FileName = My.Settings.defaultNewSQLDB
            End If

            If .ShowDialog = DialogResult.Cancel Then

                Exit Sub

            End If

            If File.Exists(.FileName) = False Then

                MsgBox("Datei nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Exit Sub

            End If

            txtOptDefSqlServer.Text = .FileName

        End With
    End Sub
    Private Sub cmdMandantInfoAlleAnz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMandantInfoAlleAnz.Click

        Call personenFillLstVw(True, "", False, False)

    End Sub
    Private Sub mnuBestandDeletePersonen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBestandDeletePersonen.Click

        ' The deletion is irreversible and affects every person in the connected database, so the
        ' user must confirm first.
        If MsgBox("Sollen alle Personen des Bestandes gelöscht werden?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = vbNo Then
            Exit Sub
        End If

        ScreenWait(True, "")
        hpr5Conn.CallSQL("delete from person", True, False)
        ' The jubilee tables persjub and persErgZinsen are cleared only when the jubilee module is
        ' active.
        If glob_Jubilaeum Then
            hpr5Conn.CallSQL("delete from persjub", True, False)
            hpr5Conn.CallSQL("delete from persErgZinsen", True, False)
        End If
        hpr5Conn.CallSQL("delete from persErg2", True, False)
        hpr5Conn.CallSQL("delete from persErg", True, False)
        hpr5Conn.CallSQL("delete from persTW ", True, False)
        ' Orphaned PersAnrGRV rows are removed in a guarded call. Any error is swallowed so that
        ' the lists are still refreshed and the wait screen is closed.
        Try
            hpr5Conn.CallSQL("delete from PersAnrGRV where not persid in(select id from Person)", True, False)
        Catch ex As Exception

        End Try

        frmBestandFunc.mandantenFillLstVw()
        Call personenFillLstVw(True, "", False, False)

        ScreenWait(False, "")

    End Sub

    Private Sub mnuBestandDeleteMandanten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBestandDeleteMandanten.Click

        Dim sql As String

        ' With a selected SQL stock (SQLBestand > -1), both the prompt and the delete name that
        ' stock and limit the delete to its clients. With -1, every client is deleted.
        If sqlServer.SQLBestand > -1 Then
            sql = "Sollen alle Mandanten mit den Personen des Bestandes " & sqlServer.SQLBestandName & " gelöscht werden?"

        Else
            sql = "Sollen alle Mandanten mit den Personen des Bestandes gelöscht werden?"

        End If


        If MsgBox(sql, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = vbNo Then
            Exit Sub
        End If

        ScreenWait(True, "")

        If sqlServer.SQLBestand > -1 Then
            sql = "delete from mandant WHERE SQLBestand=" & sqlServer.SQLBestand

        Else
            sql = "delete from mandant"

        End If
        hpr5Conn.CallSQL(sql, True, False)

        frmBestandFunc.mandantenFillLstVw()
        Call personenFillLstVw(True, "", False, False)

        ScreenWait(False, "")

    End Sub

    ''' <summary>
    ''' The list of databases is rebuilt every time the menu opens, so it reflects the server's
    ''' current state. Any error just leaves the menu as built so far.
    ''' </summary>
    Private Sub mnuSQLKillDB_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSQLKillDB.DropDownOpening

        ScreenWait(True, "")

        Try
            Call buildDBList()

        Catch ex As Exception

        End Try

        ScreenWait(False, "")

    End Sub
    Private Sub buildDBList()

        'schreibt die Namen der HPR Bestände auf der sqlserver an Instanz mnuSQLKillDB

        Dim c As Integer
        Dim i As ToolStripMenuItem
        Dim dbliste As Collection
        Dim dnoi As ToolStripMenuItem

        ' Without a connection the old entries are kept. For an Access connection the menu was
        ' already cleared above, so it stays empty.
        If hpr5Conn Is Nothing Then

            GoTo enddbList

        End If

        mnuSQLKillDB.DropDownItems.Clear()

        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then

            GoTo enddbList

        End If


        dbliste = sqlServer.getDBList(hpr5Conn)

        With mnuSQLKillDB

            Try


                ' An empty list gets one informational entry with no Click handler, so choosing it
                ' does nothing.
                If dbliste.Count = 0 Then
                    dnoi = New ToolStripMenuItem
                    dnoi.Text = "Kein weiterer HPR Bestand vorhanden"
                    dnoi.Tag = "Kein weiterer HPR Bestand vorhanden"
                    .DropDownItems.Add(dnoi)
                End If

                ' The Collection is 1-based. The open database is skipped by a case-insensitive
                ' name comparison, so it can never be offered for dropping.
                For c = 1 To dbliste.Count
                    If dbliste(c).ToString.ToUpper <> hpr5Conn.db.ToUpper Then
                        i = New ToolStripMenuItem
                        i.Text = dbliste(c).ToString
                        ' Tag carries the database name that dropDatabase reads back from the
                        ' clicked item.
                        i.Tag = dbliste(c).ToString
                        AddHandler i.Click, AddressOf dropDatabase
                        .DropDownItems.Add(i)
                    End If

                Next c

            Catch ex As Exception

                MsgBox("Fehler in Zeile 20142: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

            End Try


        End With

enddbList:
    End Sub

    Private Sub dropDatabase(ByVal sender As Object, ByVal e As System.EventArgs)

        ' sender is the menu item built in buildDBList. Its Tag holds the database name.
        sqlServer.dropDatabase(sender.tag)

    End Sub

    Private Sub mnuSystemJubiDaten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSystemJubiDaten.Click

        Call fillPnlSystemJubi()

        ' The flag is set only for the duration of the SelectTab call and cleared right after.
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabJubi)
        alllowTabControlDeselect = False


    End Sub
    ''' <summary>
    ''' Loads the general jubilee amounts per year into grdSystemJubi and sets the combo from the
    ''' JubiAllg system parameter.
    ''' </summary>
    Private Sub fillPnlSystemJubi()

        Dim row As DataRow
        Dim dr As DataGridViewRow

        Dim mDS As clsMultiDS
        Dim sql As String = ""
        Dim dt As DataTable

        Try

            ' The query is filtered by SQLBestand when a stock is selected, matching the filter
            ' used in saveSystemJubi.
            If sqlServer.SQLBestand > -1 Then
                sql = "SELECT * FROM persjubAllgemein WHERE SQLBestand=" & sqlServer.SQLBestand & " ORDER BY jahr"

            Else
                sql = "SELECT * FROM persjubAllgemein ORDER BY jahr"

            End If
            mDS = New clsMultiDS(sql, "persjubAllgemein", hpr5Conn, False, Nothing, False)

        Catch ex As Exception

            ' Any failure of the first load is treated as a missing table. The table and its
            ' SQLBestand index are created, then the same query is run again. A second failure is
            ' not caught here.
            Dim jubcrt As String = "CREATE TABLE PersjubAllgemein (" & _
                                                "[id] counter primary key NOT NULL," & _
                                                "[Jahr] smallint NULL," & _
                                                "[Betrag] single NULL," & _
                                                "[Zins] single NULL," & _
                                                "[Urlaub] single NULL, " & _
                                                "[SQLBestand] int NULL " & _
                                                  " )"
            hpr5Conn.CallSQL(jubcrt, True, False)
            jubcrt = "CREATE NONCLUSTERED INDEX [IX_PersjubAllgemein_SQLBestand] ON [PersjubAllgemein] ([SQLBestand] Asc)" & _
                                                "WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
            hpr5Conn.CallSQL(jubcrt, True, False)

            mDS = New clsMultiDS(sql, "persjubAllgemein", hpr5Conn, False, Nothing, False)

        End Try

        dt = mDS.DataTable("persjubAllgemein")

        ' Column 1 (Urlaub) is shown only when glob_beamt is set.
        grdSystemJubi.Columns(1).Visible = glob_beamt

        grdSystemJubi.CancelEdit()
        grdSystemJubi.Rows.Clear()

        With grdSystemJubi

            Try
                For Each row In dt.Rows
                    ' Appending "" turns a DBNull year into an empty string, so rows without a
                    ' year are skipped.
                    If Not row("Jahr") & "" = "" Then
                        .Rows.Add()
                        ' The grid keeps its blank new-row last, so the row just added is second
                        ' from the end.
                        dr = .Rows(.Rows.Count - 2)
                        dr.Cells(0).Value = row("Jahr")
                        dr.Cells(1).Value = row("Urlaub")
                        dr.Cells(2).Value = row("Betrag")
                    End If
                Next row

                ' The grid is padded to at least four rows. Example: with no data, RowCount is 1
                ' (the new-row), so three rows are added.
                Do While .RowCount <= 3
                    .Rows.Add()

                Loop

            Catch ex As Exception


            End Try

        End With

        Dim ied As String = sysparFNC.getSysPar("JubiAllg", "N")

        ' Stored codes I, V and N map to the three combo texts. Any other value leaves the combo
        ' text unchanged.
        If ied = "I" Then
            cmbJubiAllgemein.Text = "immer verwenden"

        ElseIf ied = "V" Then
            cmbJubiAllgemein.Text = "als Vorgabe"

        ElseIf ied = "N" Then
            cmbJubiAllgemein.Text = "nicht verwenden"

        End If

    End Sub
    ''' <summary>
    ''' Saves the jubilee settings and returns False only when plausiJubiDatenFromGrid rejects the
    ''' grid.
    ''' </summary>
    Private Function saveSystemJubi() As Boolean

        Dim mDS As clsMultiDS
        Dim sql As String
        Dim dt As DataTable

        ' The usage mode is stored before validation, so it is kept even when the grid data is
        ' rejected.
        Select Case cmbJubiAllgemein.Text

            Case "immer verwenden"
                Call sysparFNC.setSysPar("JubiAllg", "I")

            Case "als Vorgabe"
                Call sysparFNC.setSysPar("JubiAllg", "V")

            Case "nicht verwenden"
                Call sysparFNC.setSysPar("JubiAllg", "N")

        End Select

        If jub.plausiJubiDatenFromGrid(grdSystemJubi) = False Then

            Return False

        End If

        ' The rows are reloaded with the same stock filter as in fillPnlSystemJubi, so the grid is
        ' written back into the same set of rows.
        If sqlServer.SQLBestand > -1 Then
            sql = "SELECT * FROM persjubAllgemein WHERE SQLBestand=" & sqlServer.SQLBestand & " ORDER BY jahr"

        Else
            sql = "SELECT * FROM persjubAllgemein ORDER BY jahr"

        End If

        mDS = New clsMultiDS(sql, "persjubAllgemein", hpr5Conn, False, Nothing, False)
        dt = mDS.DataTable("persjubAllgemein")

        ' -1L is passed as the person id, which is the value used for the general jubilee rows.
        ' The grid values are then written into dt before the update.
        frmBestandFunc.persJubToDataRow(dt, -1L, grdSystemJubi)

        mDS.Update("persjubAllgemein")

        Return True

    End Function

    Private Sub cmdVekIrSg_Click(sender As Object, e As EventArgs) Handles cmdVekIrSg.Click

        ' The vector form is opened only once an amount has been entered. Otherwise the user is
        ' pointed to the empty field.
        If txtIrStg.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & lblIrSg.Text & "' ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            txtIrStg.Focus()
            Exit Sub
        End If

        Call showVektorFrm("IrSg")
    End Sub
    Private Sub cmdVekArSg_Click(sender As Object, e As EventArgs) Handles cmdVekArSg.Click

        If txtArStg.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & lblArSg.Text & "' ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            txtArStg.Focus()
            Exit Sub
        End If

        Call showVektorFrm("ArSg")
    End Sub
    Private Sub cmbArStgWertArt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbArStgWertArt.SelectedIndexChanged

        ' A percentage value disables the vector button, which is enabled again for any other
        ' value type.
        If cmbArStgWertArt.Text = "%" Then

            cmdVekArSg.Enabled = False


        Else
            cmdVekArSg.Enabled = True
        End If

    End Sub
    Private Sub cmbIrStgWertArt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbIrStgWertArt.SelectedIndexChanged

        If cmbIrStgWertArt.Text = "%" Then

            cmdVekIrSg.Enabled = False

        Else
            cmdVekIrSg.Enabled = True

        End If
    End Sub
    Private Sub chkAbwStg_CheckedChanged(sender As Object, e As EventArgs) Handles chkAbwStg.CheckedChanged

        ' When the separate death-benefit option is ticked, the label changes to refer to death as
        ' an active employee, and both amount fields become editable.
        If chkAbwStg.Checked = True Then

            chkStgJN.Text = "Sterbegeld bei Tod als Aktiver"
            txtArStg.Enabled = True
            txtIrStg.Enabled = True

        Else
            chkStgJN.Text = "Sterbegeld"
            txtArStg.Enabled = False
            txtIrStg.Enabled = False

        End If
    End Sub
    Private Sub chkAbwHBL_CheckedChanged(sender As Object, e As EventArgs) Handles chkAbwHBL.CheckedChanged

        ' Same switch as chkAbwStg for the survivor's pension and its two value fields.
        If chkAbwHBL.Checked = True Then

            chkHrJN.Text = "Hbl. Rente bei Tod als Aktiver"
            txtArhWert.Enabled = True
            txtIrhWert.Enabled = True

        Else
            chkHrJN.Text = "Hinterbliebenenrente"
            txtArhWert.Enabled = False
            txtIrhWert.Enabled = False

        End If

    End Sub
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Private Sub AccessCreateNewDB()

        Try


            With New SaveFileDialog

                ' The overwrite prompt is off because an existing file is handled below: it is
                ' never overwritten, only opened or listed.
                .OverwritePrompt = False
                .Title = "Verzeichnis und Name des neuen Bestandes"
                .CheckPathExists = True
                .AddExtension = True
                .DefaultExt = "accdb"
                .InitialDirectory = My.Settings.NeuerBestand
                .Filter = "Microsoft Access | *.accdb"

                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then

                    Exit Sub

                End If

                ' The chosen directory is remembered as soon as the dialog is confirmed, even if
                ' no new file is created.
                My.Settings.NeuerBestand = Path.GetDirectoryName(.FileName)


                If File.Exists(.FileName) = True Then

                    If MsgBox("Bestand schon vorhanden!" & vbCrLf & vbCrLf &
                           "Soll der neue Bestand geöffnet werden?",
                           MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = vbYes Then

                        changeDb(.FileName)
                        Exit Sub

                    Else
                        Call recentlist.addRecentList(.FileName, "")
                        Exit Sub
                    End If

                End If

                FileCopy(applicationPath & "\Daten\bestand.hpr", .FileName)

                'Der Backup erstellt ReadOnly Dateien
                'Das Attribut ReadOnly wird nun hier entfernt.
                Dim FInfo As FileInfo
                FInfo = New FileInfo(.FileName)

                'ReadOnly Attribut entfernen
                If FInfo.IsReadOnly Then
                    ' Xor clears only the read-only bit, which is known to be set at this point.
                    FInfo.Attributes = FInfo.Attributes Xor FileAttributes.ReadOnly
                End If

                If MsgBox("Neuer Bestand wurde angelegt!" & vbCrLf & vbCrLf &
                           "Soll der neue Bestand geöffnet werden?",
                           MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = vbYes Then

                    changeDb(.FileName)

                Else
                    Call recentlist.addRecentList(.FileName, "")

                End If


            End With

        Catch ex As Exception
            MsgBox("Fehler in Zeile 20405: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

    End Sub

    ''' <summary>
    ''' Both the import menu entry and the SQL "data from Access" entry open the same import tab.
    ''' </summary>
    Private Sub RechengrundlagenImportierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _
mnuImpRG.Click,
mnuSQLDatenAusACC.Click

        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabImpACC)
        alllowTabControlDeselect = False

    End Sub
End Class

' A form for viewing and editing a table of age/factor rows, and three system parameters, BBG,
' EntgeltTrend and BBGTrend. On load, fillPnl reads the table into the grid. If that first read
' throws, it creates the table, seeds it and reads it again. cmdImport replaces the grid's rows in
' memory with rows from a spreadsheet. Nothing reaches the database until the OK button calls
' Update and then saves the parameters. The field mds is the data set shared by loading, importing
' and saving.
Imports System.Windows.Forms

Friend Class frmVerrentungsFaktoren
    ''' <summary>
    ''' Set only in fillPnl. It stays Nothing if both reads fail. The OK button then skips Update,
    ''' and an import fails inside its Try and shows the error message.
    ''' </summary>
    Private mds As clsMultiDS

    Private Sub frmVerrentungsFaktoren_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.fillPnl()
    End Sub

    Private Sub btnLicenceCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLicenceCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' fillPnl calls this with True before loading and with False afterwards. The form stays
    ''' disabled with the wait cursor between the two calls.
    ''' </summary>
    Private Sub screenWait(ByVal wait As Boolean)
        If wait = True Then
            Me.Enabled = False
            Cursor.Current = Cursors.WaitCursor
        Else
            Me.Enabled = True
            Cursor.Current = Cursors.Default
        End If
    End Sub
    Private Sub fillPnl()
        Dim mDT As DataTable

        Try
            Me.screenWait(True) 'wait cursor
            ' Any exception from this first read is taken to mean the table is missing. The table
            ' is then created, seeded and read a second time.
            Try ' gibt es die Tabelle verrentungsfaktoren
                Me.mds = New clsMultiDS("select * from verrentungsfaktoren order by age", "verrentungsfaktoren", _
                                        GlobalVars.hpr5Conn, False, Nothing, False)

            Catch eX As Exception
                'Tabelle muss neu angelegt werden
                GlobalVars.hpr5Conn.CallSQL("CREATE TABLE verrentungsfaktoren(id COUNTER primary key,age integer,faktor single)", True, False)
                Application.DoEvents()
                ' Seeding happens only on the create path, so an existing but empty table stays
                ' empty.
                Me.initializeTORLALIN()
                Me.mds = New clsMultiDS("select * from verrentungsfaktoren order by age", "verrentungsfaktoren", _
                                        GlobalVars.hpr5Conn, False, Nothing, False)
            End Try
            ' The grid is bound directly to the data set's table, so grid edits and imported rows
            ' are pending changes that Update can later write.
            mDT = Me.mds.DataTable("verrentungsfaktoren")
            grdVerrentungsFaktoren.DataSource = mDT
            ' An empty default means a parameter that was never stored shows as a blank box.
            txtBBG.Text = sysparFNC.getSysPar("BBG", "")
            txtEntgeltTrend.Text = sysparFNC.getSysPar("EntgeltTrend", "")
            txtBBGTrend.Text = sysparFNC.getSysPar("BBGTrend", "")

        Catch eX As Exception
            ' If the second read also fails, this message shows and mds stays Nothing.
            MsgBox("Fehler in Zeile 16: " & eX.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        ' This sits outside the Try, so the form is re-enabled after both a normal load and a
        ' failed one.
        Me.screenWait(False) ' wait = false
    End Sub

    Private Sub btnLicenceOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLicenceOk.Click
        ' Update runs before the BBG check. Table edits are therefore saved even when the check
        ' below stops the user and keeps the form open.
        If Me.mds IsNot Nothing Then
            Me.mds.Update("verrentungsfaktoren")
        End If
        ' Only BBG is validated. For example, "abc" shows the prompt and exits, while "1000"
        ' passes. The two trend boxes are saved as typed.
        If Not IsNumeric(txtBBG.Text) Then
            MsgBox("Bitte geben Sie noch den aktuellen BBG ein", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End If
        sysparFNC.setSysPar("BBG", txtBBG.Text)
        sysparFNC.setSysPar("EntgeltTrend", txtEntgeltTrend.Text)
        sysparFNC.setSysPar("BBGTrend", txtBBGTrend.Text)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Inserts 48 rows, one per age from 20 to 67, each through its own CallSQL call. The factor
    ''' falls as age rises, from 15.21 at 20 to 4.76 at 67. The table's COUNTER column assigns the
    ''' id.
    ''' </summary>
    Private Sub initializeTORLALIN()
        'age int,faktor single
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(20,15.21)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(21,14.79)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(22,14.4)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(23,14.01)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(24,13.64)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(25,13.28)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(26,12.94)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(27,12.6)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(28,12.28)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(29,11.97)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(30,11.66)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(31,11.37)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(32,11.08)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(33,10.8)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(34,10.54)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(35,10.28)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(36,10.02)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(37,9.78)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(38,9.54)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(39,9.31)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(40,9.09)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(41,8.87)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(42,8.66)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(43,8.46)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(44,8.25)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(45,8.06)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(46,7.87)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(47,7.68)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(48,7.5)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(49,7.32)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(50,7.15)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(51,6.99)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(52,6.83)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(53,6.67)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(54,6.52)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(55,6.37)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(56,6.23)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(57,6.1)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(58,5.97)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(59,5.84)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(60,5.72)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(61,5.6)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(62,5.48)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(63,5.35)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(64,5.22)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(65,5.08)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(66,4.92)", True, False)
        GlobalVars.hpr5Conn.CallSQL("Insert into verrentungsfaktoren(age,faktor)values(67,4.76)", True, False)
    End Sub

    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Dim mOpen As New OpenFileDialog
        Dim mFilename, mExcelTable As String
        Dim mExcelConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim mRow, mNewRow As DataRow
        Dim mDS As DataSet
        Dim mDT, mDTExcel As DataTable
        Dim mDV As DataView
        Try
            mOpen.CheckFileExists = True
            ' Cancelling the dialog leaves the grid untouched. Because no connection exists yet,
            ' the Finally block below has nothing to dispose.
            If mOpen.ShowDialog() = DialogResult.Cancel Then Exit Sub
            mFilename = mOpen.FileName
            mOpen = Nothing
            ' HDR=No makes the first sheet row an ordinary data row with positional columns. Any
            ' header text is dropped later by the numeric check.
            mExcelConn = New System.Data.OleDb.OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;data source=" & mFilename & ";Extended Properties=""Excel 8.0;HDR=No;IMEX=0;"";")
            mExcelConn.Open()
            ' The first entry of the schema table is used as the sheet name. A workbook with no
            ' tables makes Rows(0) throw, and the Catch below reports it.
            mDT = mExcelConn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            mRow = mDT.Rows(0)
            mExcelTable = CStr(mRow.Item("TABLE_NAME"))
            'this table 1 is from the xls
            mDS = BSS.getDataSetFromExcel(mFilename, mExcelTable, mExcelConn, "No")
            mDTExcel = mDS.Tables(0)

            ' The DefaultView is fed by mds, so this throws if mds is Nothing.
            mDT = Me.mds.DataTable("verrentungsfaktoren")
            mDV = mDT.DefaultView
            ' Each Delete takes the row out of the view's current rows, so this loop ends once the
            ' view is empty. Loaded rows become pending deletes for Update, while rows added since
            ' the last save are simply dropped.
            While mDV.Count > 0
                mDV.Item(0).Delete()
            End While

            For Each mRow In mDTExcel.Rows
                ' Appending "" turns a DBNull cell into an empty string, so blank cells fail
                ' IsNumeric instead of throwing. Column 0 is used as age and column 1 as faktor. A
                ' row such as "Alter", "Faktor" is skipped, while 65 and 5.08 becomes a new row.
                If IsNumeric(mRow.Item(1) & "") And IsNumeric(mRow.Item(0) & "") Then
                    mNewRow = mDT.NewRow
                    mNewRow.Item("age") = mRow.Item(0)
                    ' The faktor value is converted with CSng and then passed through
                    ' General.runden with 2 before it is stored.
                    mNewRow.Item("faktor") = General.runden(CSng(mRow.Item(1)), 2)
                    mDT.Rows.Add(mNewRow)
                End If
            Next

        Catch eX As Exception
            ' A failure part-way through the loop leaves the rows already added, and the deletions
            ' already made, pending in the grid.
            MsgBox(eX.Message)
        Finally
            ' This runs on success, on error and after the early Exit Sub. The null check covers
            ' the cases where no connection was ever created.
            If mExcelConn IsNot Nothing Then
                mExcelConn.Dispose()
            End If
        End Try
    End Sub
End Class

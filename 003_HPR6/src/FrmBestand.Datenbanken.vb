' Opens, restores and displays the inventory data for the main form. At startup the two open
' functions connect the inventory database and the system databases, and the restore handlers
' replace either database from a backup. An Access restore first checks the chosen file through a
' throwaway connection, then closes the live hpr5Conn and copies the file over DATA_MDB before
' rebuilding the start screen. A SQL Server restore is handed to restoreMSSQLDB. Both open
' functions write failures into lblDatabaseErrorMessage, switch to tabDatenbank and return False,
' while the display routines read the PersErg, Person and PersLiq tables that mdsPersonen must
' already hold.
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

#Region " global used Vars "

#End Region

    ''' <summary>
    ''' Receives the error text from openDatabases and openSYSTEMDatabases, and
    ''' systemTabellen.openConn is handed this label to write into.
    ''' </summary>
    Private WithEvents lblDatabaseErrorMessage As Label
    ''' <summary>
    ''' Only cleared here, in fill_grdErgebnisKompakt when there is no result to show.
    ''' </summary>
    Private WithEvents txtRechengrundlagen As Label
    ''' <summary>
    ''' Holds the one-line summary of the stored calculation result for the selected person.
    ''' </summary>
    Private WithEvents lblRechenergebnis As Label

    Private Sub mnuDBWiederherstellen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDBWiederherstellen.Click
        Dim myOpenFileDialog As New OpenFileDialog
        Dim connMngr As clsConn = Nothing
        Dim loginDlg As clsLogin
        Dim lngAntw As Integer
        Try
            ' The Access branch restores by copying a file, while any other server type restores a
            ' backup through SQL Server.
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                ScreenWait(True, "")
                myOpenFileDialog.FileName = "hpr*.mdb" 'Default file name
                myOpenFileDialog.DefaultExt = "mdb" 'Default file extension
                myOpenFileDialog.Title = "Datenwiederherstellung Bestand"
                myOpenFileDialog.Filter = " (*.mdb)|*.mdb" ' Filter files by extension

                'Display OpenFileDialog by calling ShowDialog method
                Dim dioRes As DialogResult = myOpenFileDialog.ShowDialog

                'Determine whether or not user clicked OK button
                If dioRes = Windows.Forms.DialogResult.Cancel Then Exit Sub 'User clicked Cancel; so, cancel the close operation

                If Not IO.File.Exists(myOpenFileDialog.FileName) Then
                    lngAntw = MsgBox("Datei existiert nicht! Keine Rücksicherung durchgeführt.", MsgBoxStyle.Critical, myOpenFileDialog.Title)
                    Exit Sub
                End If
                ' The comparison ignores case, so picking the database that is currently open in
                ' any spelling is refused instead of being copied onto itself.
                If String.Compare(myOpenFileDialog.FileName, DATA_MDB, True) = 0 Then
                    show_msg("Die geöffnete Datenbank stimmt mit der gewählten überein", MsgBoxStyle.Information)
                    Exit Sub
                End If
                Try
                    ' The candidate gets its own connection, so the live connection hpr5Conn stays
                    ' untouched while the file is checked.
                    loginDlg = New clsLogin("admin", HPRDB.hppw, "", myOpenFileDialog.FileName, getProvider(myOpenFileDialog.FileName), "", False, False)
                    connMngr = loginDlg.GetConn
                    connMngr.Provider = getProvider(myOpenFileDialog.FileName)
                    connMngr.SetConn(loginDlg.GetConnStr)
                    ' The same structural check that openDatabases uses is run against the
                    ' candidate with -1, and only a file that passes may overwrite the inventory.
                    If Not checkDatabases(connMngr, -1) Then
                        show_msg("Die angewählte Datenbank ist keine gültige HPR Bestandsdatenbank.", Nothing, True, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                Catch ex As Exception
                    show_msg("Die angewählte Datenbank ist keine gültige HPR Bestandsdatenbank.", Nothing, True, MsgBoxStyle.Exclamation)
                    Exit Sub
                Finally
                    ' Runs on every path, including the Exit Sub inside the Try, so the candidate
                    ' file is released before it is copied or abandoned.
                    If Not connMngr Is Nothing Then connMngr.CloseConn()
                End Try
                ' The live connection is closed and dropped before the copy, so FileCopy does not
                ' overwrite a database the application still holds open; buildStartScreen then
                ' works from the new file.
                If Not hpr5Conn Is Nothing Then
                    If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
                    hpr5Conn = Nothing
                End If
                ' The recently used person and client lists are emptied, because they refer to the
                ' database that is about to be replaced.
                My.Settings.LetztePersonen = ""
                My.Settings.LetzteMandanten = ""
                FileCopy(myOpenFileDialog.FileName, DATA_MDB)
                Call buildStartScreen()
                show_msg("Wiederherstellung des Bestandes erfolgreich.", Nothing, False, MsgBoxStyle.Exclamation)
            Else
                ' Backup and Restore of MS SQL Server

                Dim OFD As New OpenFileDialog
                OFD.CheckPathExists = True
                OFD.Filter = ".bak|*.bak| Alle Dateien|*.*"
                OFD.Title = "Verzeichnis und Name der Bakupdatei"
                ' Starts the dialog in the folder stored in SQLNetDrive, but only when that
                ' setting is not empty.
                If My.Settings.SQLNetDrive.Length > 0 Then
                    OFD.InitialDirectory = My.Settings.SQLNetDrive
                End If
                OFD.ShowDialog()

                ' The dialog's result is not checked, so an empty file name is what marks a
                ' cancelled dialog here.
                If OFD.FileName = "" Then Exit Sub
                ScreenWait(True, "")
                Dim answer As MsgBoxResult
                answer = MsgBox("Soll die Datenbank " &
                          hpr5Conn.db &
                          " wiederhergestellt werden?" & vbNewLine _
                           & " Die Daten dieser Datenbank werden überschrieben und gehen verloren!", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                If answer = MsgBoxResult.No Then Exit Sub
                ' restoreMSSQLDB returns Nothing on success and otherwise an object that is cast
                ' to Exception to show its message.
                Dim myErr As Object = restoreMSSQLDB(OFD.FileName, hpr5Conn.db)
                If myErr Is Nothing Then
                    ' Reloads the client list so that it shows the restored data.
                    mandantenFillLstVw()
                    MsgBox("Bestand wurde wiederhergestellt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Else
                    MsgBox(DirectCast(myErr, Exception).Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 12760: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Exit Sub
        Finally
            ' Runs on every exit, including the early Exit Subs, so the wait screen switched on
            ' above is always switched off again.
            ScreenWait(False, "")
        End Try
    End Sub
    Private Function openDatabases() As Boolean
        Dim DbFileStuff As Collection
        Dim DBerr As Short
        Try
            ScreenWait(True, "")
            ' The path is treated as a SQL Server address only with three or more colon-separated
            ' parts and glob_SQLSERVER set. For "A:B:C" the call becomes openSQLSERVER("B", "C",
            ' "A", userId, ""), while a local path such as "C:\x.mdb" splits into two parts and
            ' falls through to the Access branch.
            If DATA_MDB.Split(":").Length > 2 And glob_SQLSERVER Then
                If Not openSQLSERVER(DATA_MDB.Split(":")(1), DATA_MDB.Split(":")(2), DATA_MDB.Split(":")(0), userId, "") Then
                    Err.Raise(555, , "Datenbank kann nicht geöffnet werden: " & vbNewLine & DATA_MDB)
                End If
            Else
                SQLBestand = -1
                If Not IO.File.Exists(DATA_MDB) Then
                    Err.Raise(555, , "Datenbank nicht vorhanden: " & DATA_MDB & vbNewLine & vbNewLine & "Lösungsvorschlag: Über den Menüpunkt 'Bestand>neuen Bestand anlegen' können Sie eine neue Bestandsdatenbank anlegen.")
                End If

                Dim fI As New IO.FileInfo(DATA_MDB)
                If fI.IsReadOnly = True Then
                    ' IsReadOnly being True means the ReadOnly bit is set, so Xor clears just that
                    ' bit and leaves the other attributes alone.
                    fI.Attributes = fI.Attributes Xor IO.FileAttributes.ReadOnly
                End If
                fI = Nothing
                DbFileStuff = HPRDB.isHPR6ValidDB(DATA_MDB)
                ' isHPR6ValidDB returns a Collection with a "ret" entry. Codes 1 to 4 stop the
                ' opening, while 0 and values of 5 or more let it continue.
                DBerr = CShort(DbFileStuff("ret"))
                If DBerr > 0 And DBerr < 5 Then
                    Err.Raise(555, , "Datenbank kann nicht geöffnet werden: " & vbNewLine & DATA_MDB & vbNewLine & vbNewLine & "Lösungsvorschlag: Über den Menüpunkt 'Bestand>neuen Bestand anlegen' können Sie eine neue Bestandsdatenbank anlegen.")
                End If
                Dim acConnMngr As clsConn
                Dim loginDlg As clsLogin
                loginDlg = New clsLogin("admin", HPRDB.hppw, "", DATA_MDB, getProvider(DATA_MDB), "", False, False)
                acConnMngr = loginDlg.GetConn
                ' hpr5Conn is shared with the restore handler, which closes it and sets it to
                ' Nothing before copying over DATA_MDB.
                hpr5Conn = acConnMngr
                hpr5Conn.Provider = getProvider(DATA_MDB)
                hpr5Conn.SetConn(loginDlg.GetConnStr)
                buildScreenACCESS()
            End If
            ' The structural check is skipped when isRemote is set, and this holds for both the
            ' SQL Server and the Access path.
            If Not isRemote Then
                If Not checkDatabases(hpr5Conn, -1) Then
                    MsgBox(dataBaseErrorText, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    lblDatabaseErrorMessage.Text = dataBaseErrorText
                    ' The flag is raised only for the duration of the forced SelectTab call and
                    ' lowered right after it.
                    alllowTabControlDeselect = True
                    tabControl1.SelectTab(tabDatenbank)
                    alllowTabControlDeselect = False
                    Return False
                End If
            End If
            planungsDingsStarted = False
        Catch ex As Exception
            MsgBox("Fehler: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            lblDatabaseErrorMessage.Text = ex.Message
            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabDatenbank)
            alllowTabControlDeselect = False
            Return False
        Finally
            ScreenWait(False, "")
        End Try
        Return True
    End Function
    Private Function openSYSTEMDatabases() As Boolean
        Dim loginDlg As clsLogin
        Dim dumm As Exception
        Dim fI As System.IO.FileInfo

        Try
            ScreenWait(True, "")
            If Not systemTabellen.openConn(lblDatabaseErrorMessage) Then
                alllowTabControlDeselect = True
                tabControl1.SelectTab(tabDatenbank)
                alllowTabControlDeselect = False
                Return False
            End If
            ' The setup runs only while hprhnConn is still Nothing, so once a call has succeeded,
            ' later calls only reopen systemTabellen.
            If hprhnConn Is Nothing Then
                Try
                    ' This database is optional. A missing file leaves hpr5db2Conn unset, and any
                    ' exception here is caught into dumm and ignored, so it cannot stop the
                    ' opening.
                    If IO.File.Exists(DATA_MDB_RT) Then
                        fI = New System.IO.FileInfo(DATA_MDB_RT)
                        If fI.IsReadOnly = True Then
                            fI.Attributes = fI.Attributes Xor IO.FileAttributes.ReadOnly
                        End If
                        fI = Nothing

                        loginDlg = New clsLogin("admin", HPRDB.hppw, "", DATA_MDB_RT, getProvider(DATA_MDB_RT), "", False, False)
                        hpr5db2Conn = loginDlg.GetConn
                        hpr5db2Conn.Provider = getProvider(DATA_MDB_RT)
                        hpr5db2Conn.SetConn(loginDlg.GetConnStr)
                    End If
                Catch ex As Exception
                    dumm = ex
                End Try
                ' Unlike the optional file above, this connection uses rtpw, and a failure here
                ' reaches the outer Catch and makes the function return False.
                loginDlg = New clsLogin("admin", rtpw, "", DATA_MDB_RTN, getProvider(DATA_MDB_RTN), "", False, False)
                hprhnConn = loginDlg.GetConn
                hprhnConn.Provider = getProvider(DATA_MDB_RTN)
                hprhnConn.SetConn(loginDlg.GetConnStr)
                ' These are called only after hprhnConn has been assigned, which fixes the highest
                ' birth years for both table generations before checkAktual runs.
                heub2005G.maxGebJahrHPRHN = heub2005G.getMaxGebJahr()
                heub2018G.maxGebJahrHPRHN = heub2018G.getMaxGebJahr()
                heub2018G.checkAktual()

            End If
            planungsDingsStarted = False
        Catch ex As Exception
            lblDatabaseErrorMessage.Text = ex.Message
            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabDatenbank)
            alllowTabControlDeselect = False
            Return False
        Finally
            ScreenWait(False, "")
        End Try
        Return True
    End Function
    Private Sub menuRichtTafelnWiederherstellen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRichtTafelnWiederherstellen.Click
        Dim myOpenFileDialog As New OpenFileDialog
        Dim connMngr As clsConn = Nothing
        Dim loginDlg As clsLogin
        Dim lngAntw As Integer
        Dim mdsDummy As clsMultiDS
        Try
            ' Restoring needs an existing DATA_MDB_RT as the target, so without one the dialog is
            ' never shown.
            If Not System.IO.File.Exists(DATA_MDB_RT) Then
                MsgBox("Fehler: die Datei 'hpr5db2.mdb' im Verzeichnis 'Daten' ist nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Exit Sub
            End If
            ScreenWait(True, "")
            myOpenFileDialog.FileName = "hpr5db2*.mdb" 'Default file name
            myOpenFileDialog.DefaultExt = "mdb" 'Default file extension
            myOpenFileDialog.Title = "Datenwiederherstellung Individuelle Richttafeln"
            myOpenFileDialog.Filter = " (*.mdb)|*.mdb" ' Filter files by extension

            'Display OpenFileDialog by calling ShowDialog method
            Dim dioRes As DialogResult = myOpenFileDialog.ShowDialog
            If dioRes = Windows.Forms.DialogResult.Cancel Then Exit Sub

            ' Dir returns an empty string for a path that does not exist, which catches a name
            ' typed into the dialog that points to no file.
            If Dir(myOpenFileDialog.FileName) = "" Then
                lngAntw = MsgBox("Datei existiert nicht! Keine Rücksicherung durchgeführt.", MsgBoxStyle.Critical, myOpenFileDialog.Title)
                Exit Sub
            End If
            ' Lets the form repaint after the dialog closes, before the slower connection attempt
            ' starts.
            Application.DoEvents()
            Try
                loginDlg = New clsLogin("admin", HPRDB.hppw, "", myOpenFileDialog.FileName, getProvider(myOpenFileDialog.FileName), "", False, False)
                connMngr = loginDlg.GetConn
                connMngr.Provider = getProvider(myOpenFileDialog.FileName)
                connMngr.SetConn(loginDlg.GetConnStr)
                ' A file counts as a valid table database only if a Richttafeln table can be read
                ' from it, and any exception while connecting or querying counts as invalid.
                mdsDummy = New clsMultiDS("Select * from Richttafeln", "Richttafeln", connMngr, False, Nothing, False)
                If mdsDummy.DataTable("Richttafeln") Is Nothing Then
                    show_msg("Die angewählte Datenbank ist keine gültige HPR Richttafel Datenbank.", Nothing, True, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Catch ex As Exception
                show_msg("Die angewählte Datenbank ist keine gültige HPR Richttafel Datenbank.", Nothing, True, MsgBoxStyle.Exclamation)
                Exit Sub
            Finally
                If Not connMngr Is Nothing Then connMngr.CloseConn()
            End Try
            Try
                ' The copy has its own handler, so a failed copy gets a specific message and does
                ' not fall through to the generic error box.
                FileCopy(myOpenFileDialog.FileName, DATA_MDB_RT)
            Catch ex As Exception
                show_msg("Fehler beim Kopieren der Datenbank.", Nothing, True, MsgBoxStyle.Exclamation)
                Exit Sub
            End Try
            show_msg("Wiederherstellung der Richttafeln erfolgreich.", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1290: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Exit Sub
        Finally
            ScreenWait(False, "")
        End Try
    End Sub

    Private Sub toolDrucken_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolDrucken.Click
        ' Client lists are printed from the client tab and the info tab, and person lists from
        ' every other tab.
        Select Case tabControl1.SelectedTab.Name

            Case tabMandant.Name, tabPageInfo.Name

                listenDruck("Mandant", "")

            Case Else
                listenDruck("Person", "")
        End Select

    End Sub

    Private Sub fill_grdErgebnisKompakt(Optional ByVal reset As Boolean = False)

        ' Eine noch nie berechnete Person hat keine Ergebniszeile: die Zeile bleibt leer.
        If reset OrElse mdsPersonen.DataTable("PersErg").Rows.Count = 0 Then
            lblRechenergebnis.Text = ""
            txtRechengrundlagen.Text = ""
            Exit Sub
        End If

        Dim myForm As String = "Stichtag: {0}, Barwert: {1}, Teilwert: {2}"
        Dim myAtzForm As String
        Dim dR As DataRow
        Dim isATZ As Boolean
        Dim myStichtag As Date
        Dim myBarwert As String
        Dim myATZBarwert As String
        Dim myTeilwert As String

        ' Person must hold a row; Rows(0) throws otherwise.
        dR = mdsPersonen.DataTable("PersErg").Rows(0)
        ' The ATZ amount is appended only when the ATZJN field of the person row is true, which
        ' requires that row to exist as well.
        isATZ = CBool(mdsPersonen.DataTable("Person").Rows(0).Item("ATZJN"))
        myStichtag = CDate("" & dR.Item("ErgStichtag"))
        ' Prefixing "0" turns DBNull into "0", which converts to 0, and leaves a stored value such
        ' as 1234.5 as "01234.5", which converts to 1234.5.
        myBarwert = Format(CDbl(0 & dR.Item("ErgBarwertVorsorge")), "#,###.##")
        myTeilwert = Format(CDbl(0 & dR.Item("ErgTeilwertVorsorge")), "#,###.##")
        myATZBarwert = Format(CDbl(0 & dR.Item("ErgBarwertATZ")), "#,###.##")
        myAtzForm = ""
        If isATZ Then myAtzForm = String.Format(", ATZ: {0}", myATZBarwert)

        ' For example, a key date of 31.12.2020 with the ATZ flag set gives "Stichtag: 31.12.2020,
        ' Barwert: …, Teilwert: …, ATZ: …".
        lblRechenergebnis.Text = String.Format(myForm, myStichtag.ToString("dd.MM.yyyy"), myBarwert, myTeilwert) & myAtzForm
    End Sub

    Private Sub fill_grdLiquiditaet()
        Dim i, rowIdxAktuell As Integer
        Dim stichtagsJahr As Integer
        Dim ZusageDS As System.Data.DataTable
        Dim rr As DataRow
        Dim rowCount As Integer = 116
        Dim enu As System.Collections.IEnumerator
        Dim aktuellesJahr As Boolean
        Dim myRow As DataGridViewRow

        ' The year to highlight comes from the calculation key date, and defStichtag is used when
        ' that value is not a valid date.
        If IsDate(rechengrundlagen.getDrRGa("Stichtag", CStr(defStichtag))) Then
            stichtagsJahr = Year(CDate(rechengrundlagen.getDrRGa("Stichtag", CStr(defStichtag))))
        Else
            stichtagsJahr = defStichtag.Year
        End If

        ZusageDS = mdsPersonen.DataTable("PersLiq")
        If ZusageDS.Rows.Count = 0 Then
            grdLiquiditaet.Rows.Clear()
            grdLiquiditaet.RowCount = 0
            Exit Sub
        End If
        grdLiquiditaet.Rows.Clear()
        ' The grid is sized to 116 rows up front, and the PersLiq rows fill it from index 0 in
        ' their table order.
        grdLiquiditaet.RowCount = rowCount
        i = -1
        enu = ZusageDS.Rows.GetEnumerator

        While enu.MoveNext
            rr = DirectCast(enu.Current, DataRow)
            i = i + 1
            myRow = grdLiquiditaet.Rows.Item(i)
            myRow.Cells.Item(0).Value = rr("Stichtag") & ""
            aktuellesJahr = False
            If IsDate(rr("Stichtag") & "") Then
                ' A row whose key date falls in the calculation year is highlighted and remembered
                ' for scrolling, and if several rows match, the last one wins.
                If stichtagsJahr = Year(CDate(rr("Stichtag"))) Then
                    rowIdxAktuell = i
                    aktuellesJahr = True
                End If
            End If

            If rr("AlterAmSt") Is System.DBNull.Value Then
                myRow.Cells.Item(1).Value = ""
            Else
                myRow.Cells.Item(1).Value = Format(rr("AlterAmSt"), "N")
            End If

            ' The total column is the sum of the five separate liquidity amounts that follow it in
            ' columns 3 to 7.
            myRow.Cells.Item(2).Value = numGRDergebnis(rr("LiqAR") + rr("LiqIR") + rr("LiqHR") + rr("LiqJub") + rr("LiqATZ"))
            myRow.Cells.Item(3).Value = numGRDergebnis(rr("LiqAR"))
            myRow.Cells.Item(4).Value = numGRDergebnis(rr("LiqIR"))
            myRow.Cells.Item(5).Value = numGRDergebnis(rr("LiqHR"))
            myRow.Cells.Item(6).Value = numGRDergebnis(rr("LiqJub"))
            myRow.Cells.Item(7).Value = numGRDergebnis(rr("LiqATZ"))

            If aktuellesJahr Then
                myRow.DefaultCellStyle.ForeColor = My.Settings.FarbeHevorhebung
            Else
                myRow.DefaultCellStyle.ForeColor = Color.Black
            End If
        End While
        Try
            ' Scrolls to the highlighted year, or to row 0 when no year matched. Any exception
            ' from setting the scroll position is caught and ignored, so the grid stays as filled.
            grdLiquiditaet.FirstDisplayedScrollingRowIndex = rowIdxAktuell
        Catch ex As Exception

        End Try
    End Sub
End Class

' Opens the data connections this form depends on, then fills and configures its result grid.
' openDatabases chooses between a SQL Server target and a local Access file, and stores the Access
' connection in GlobalVars.hpr5Conn. openSYSTEMDatabases opens the system tables and builds the
' guideline-table connections only while GlobalVars.hprhnConn is Nothing. When either method
' fails, it writes the message to lblDatabaseErrorMessage and selects the database tab, with
' alllowTabControlDeselect set True only around that switch. fill_grid writes the rows of the
' PersTW table into a result grid, and the context-menu handlers toggle which grid columns are
' visible and save that choice.
Option Strict Off
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports System.ComponentModel

Partial Friend Class FrmBestandNewLook

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once a connection is set up and, unless running remotely,
    ''' StartModul.checkDatabases accepts it. Every Err.Raise inside the Try lands in the Catch,
    ''' which shows the text, copies it to the label, selects the database tab and returns False.
    ''' Finally ends the wait screen on every path.
    ''' </summary>
    Private Function openDatabases() As Boolean
        Dim dbInfo As Collection
        Dim login As clsLogin
        Dim fi As System.IO.FileInfo
        Dim ret As Short
        Try
            ScreenWait(True, "")
            ' DATA_MDB is read as colon-separated parts. "a:b:c" passes "b", "c" and then "a" to
            ' openSQLSERVER. A plain drive path such as "C:\x.mdb" splits into only two parts, so
            ' it takes the Access branch even when glob_SQLSERVER is set.
            If GlobalVars.DATA_MDB.Split(":"c).Length > 2 And GlobalVars.glob_SQLSERVER Then
                If Not Me.openSQLSERVER(GlobalVars.DATA_MDB.Split(":"c)(1), GlobalVars.DATA_MDB.Split(":"c)(2), GlobalVars.DATA_MDB.Split(":"c)(0), userId, "") Then
                    Err.Raise(555, , "Datenbank kann nicht geöffnet werden: " & vbCrLf & GlobalVars.DATA_MDB)
                End If
            Else
                ' SQLBestand is set to -1 before any file check, so it stays -1 even when the
                ' checks below raise.
                sqlServer.SQLBestand = -1
                If Not System.IO.File.Exists(GlobalVars.DATA_MDB) Then
                    Err.Raise(555, , "Datenbank nicht vorhanden: " & GlobalVars.DATA_MDB & vbCrLf & vbCrLf & "Lösungsvorschlag: Über den Menüpunkt 'Bestand>neuen Bestand anlegen' können Sie eine neue Bestandsdatenbank anlegen.")
                End If
                fi = New System.IO.FileInfo(GlobalVars.DATA_MDB)
                ' XOR flips only the ReadOnly bit. Because this runs only when IsReadOnly is true,
                ' the flip always clears the bit and never sets it.
                If fi.IsReadOnly Then
                    fi.Attributes = fi.Attributes Xor System.IO.FileAttributes.ReadOnly
                End If
                fi = Nothing
                dbInfo = HPRDB.isHPR6ValidDB(GlobalVars.DATA_MDB)
                ret = CShort(dbInfo("ret"))
                ' isHPR6ValidDB returns a Collection keyed "ret". Values 1 through 4 reject the
                ' file. Zero, negative values and values of 5 or more let the open continue.
                If ret > 0 And ret < 5 Then
                    Err.Raise(555, , "Datenbank kann nicht geöffnet werden: " & vbCrLf & GlobalVars.DATA_MDB & vbCrLf & vbCrLf & "Lösungsvorschlag: Über den Menüpunkt 'Bestand>neuen Bestand anlegen' können Sie eine neue Bestandsdatenbank anlegen.")
                End If
                ' The connection object from clsLogin is stored globally, and its provider and
                ' connection string are then set explicitly from the same path before
                ' buildScreenACCESS runs.
                login = New clsLogin("admin", HPRDB.hppw(), "", GlobalVars.DATA_MDB, HPRDB.getProvider(GlobalVars.DATA_MDB), "")
                GlobalVars.hpr5Conn = login.GetConn
                GlobalVars.hpr5Conn.Provider = HPRDB.getProvider(GlobalVars.DATA_MDB)
                GlobalVars.hpr5Conn.SetConn(login.GetConnStr)
                buildScreenACCESS()
            End If
            ' AndAlso skips checkDatabases entirely when PrAllg.isRemote is true. A failed check
            ' shows dataBaseErrorText in both a message box and the label.
            If Not PrAllg.isRemote AndAlso Not StartModul.checkDatabases(GlobalVars.hpr5Conn, -1) Then
                MsgBox(StartModul.dataBaseErrorText, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                lblDatabaseErrorMessage.Text = StartModul.dataBaseErrorText
                alllowTabControlDeselect = True
                tbcRG.SelectTab(tabDatenbank)
                alllowTabControlDeselect = False
                Return False
            End If
            ' Reached only on success, so planungsDingsStarted is not reset when opening fails.
            planungsDingsStarted = False
        Catch ex As Exception
            MsgBox("Fehler: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            lblDatabaseErrorMessage.Text = ex.Message
            alllowTabControlDeselect = True
            tbcRG.SelectTab(tabDatenbank)
            alllowTabControlDeselect = False
            Return False
        Finally
            ScreenWait(False, "")
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns False, after selecting the database tab, when systemTabellen.openConn fails; that
    ''' call receives the label so it can show its own error. Connections are built only while
    ''' hprhnConn is Nothing, so repeated calls keep the existing ones. Unlike openDatabases, errors
    ''' here go only to the label, with no message box.
    ''' </summary>
    Private Function openSYSTEMDatabases() As Boolean
        Dim login As clsLogin
        Dim fi As System.IO.FileInfo
        Try
            ScreenWait(True, "")
            If Not systemTabellen.openConn(lblDatabaseErrorMessage) Then
                alllowTabControlDeselect = True
                tbcRG.SelectTab(tabDatenbank)
                alllowTabControlDeselect = False
                Return False
            End If
            If GlobalVars.hprhnConn Is Nothing Then
                ' The DATA_MDB_RT connection is optional. A missing file skips it, and any
                ' exception while opening it is swallowed, so hpr5db2Conn may stay unset while the
                ' method carries on.
                Try
                    If System.IO.File.Exists(GlobalVars.DATA_MDB_RT) Then
                        fi = New System.IO.FileInfo(GlobalVars.DATA_MDB_RT)
                        If fi.IsReadOnly Then
                            fi.Attributes = fi.Attributes Xor System.IO.FileAttributes.ReadOnly
                        End If
                        fi = Nothing
                        login = New clsLogin("admin", HPRDB.hppw(), "", GlobalVars.DATA_MDB_RT, HPRDB.getProvider(GlobalVars.DATA_MDB_RT), "")
                        GlobalVars.hpr5db2Conn = login.GetConn
                        GlobalVars.hpr5db2Conn.Provider = HPRDB.getProvider(GlobalVars.DATA_MDB_RT)
                        GlobalVars.hpr5db2Conn.SetConn(login.GetConnStr)
                    End If
                Catch ex As Exception
                End Try
                ' DATA_MDB_RTN uses rtpw rather than hppw. Exceptions here are not swallowed; they
                ' reach the outer Catch and the method returns False.
                login = New clsLogin("admin", HPRDB.rtpw(), "", GlobalVars.DATA_MDB_RTN, HPRDB.getProvider(GlobalVars.DATA_MDB_RTN), "")
                GlobalVars.hprhnConn = login.GetConn
                GlobalVars.hprhnConn.Provider = HPRDB.getProvider(GlobalVars.DATA_MDB_RTN)
                GlobalVars.hprhnConn.SetConn(login.GetConnStr)
                ' These birth-year maxima and checkAktual run only on the pass that assigns
                ' hprhnConn, not on later calls.
                heub2005G.maxGebJahrHPRHN = heub2005G.getMaxGebJahr()
                heub2018G.maxGebJahrHPRHN = heub2018G.getMaxGebJahr()
                heub2018G.checkAktual()
            End If
            planungsDingsStarted = False
        Catch ex As Exception
            lblDatabaseErrorMessage.Text = ex.Message
            alllowTabControlDeselect = True
            tbcRG.SelectTab(tabDatenbank)
            alllowTabControlDeselect = False
            Return False
        Finally
            ScreenWait(False, "")
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Replaces the DATA_MDB_RT file with an .mdb the user chooses. The steps run in order: require
    ''' the current file, pick a file, confirm it exists, check it by querying the Richttafeln
    ''' table, close that connection, and only then copy over the target. Any failure before
    ''' FileCopy leaves the target untouched.
    ''' </summary>
    Private Sub menuRichtTafelnWiederherstellen_Click(sender As Object, e As EventArgs) Handles mnuRichtTafelnWiederherstellen.Click
        Dim login As clsLogin
        Dim mds As clsMultiDS
        Dim dlg As OpenFileDialog
        Dim antwort As Integer
        Dim conn As clsConn = Nothing
        dlg = New OpenFileDialog()
        Try
            ' The restore only goes ahead when a current file exists to replace. Since this is
            ' already inside the Try, Finally still ends the wait screen after Exit Sub.
            If Not System.IO.File.Exists(GlobalVars.DATA_MDB_RT) Then
                MsgBox("Fehler: die Datei 'hpr5db2.mdb' im Verzeichnis 'Daten' ist nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Exit Sub
            End If
            ScreenWait(True, "")
            dlg.FileName = "hpr5db2*.mdb"
            dlg.DefaultExt = "mdb"
            dlg.Title = "Datenwiederherstellung Individuelle Richttafeln"
            dlg.Filter = " (*.mdb)|*.mdb"
            ' Cancelling the dialog exits without changes; Finally still runs.
            If dlg.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
            ' After a confirmed choice, the existence test on FileName decides whether to
            ' continue.
            If Dir(dlg.FileName, FileAttribute.Normal) = "" Then
                antwort = MsgBox("Datei existiert nicht! Keine Rücksicherung durchgeführt.", MsgBoxStyle.Critical, dlg.Title)
                Exit Sub
            End If
            Application.DoEvents()
            Try
                login = New clsLogin("admin", HPRDB.hppw(), "", dlg.FileName, HPRDB.getProvider(dlg.FileName), "")
                conn = login.GetConn
                conn.Provider = HPRDB.getProvider(dlg.FileName)
                conn.SetConn(login.GetConnStr)
                ' The chosen file counts as valid only when "Select * from Richttafeln" yields a
                ' table, and a query exception is treated the same way. conn starts as Nothing, so
                ' Finally closes it only if clsLogin produced one, and it is closed before the
                ' file is overwritten.
                mds = New clsMultiDS("Select * from Richttafeln", "Richttafeln", conn, False, Nothing, False)
                If mds.DataTable("Richttafeln") Is Nothing Then
                    PrAllg.show_msg("Die angewählte Datenbank ist keine gültige HPR Richttafel Datenbank.", Nothing, True, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Catch ex As Exception
                PrAllg.show_msg("Die angewählte Datenbank ist keine gültige HPR Richttafel Datenbank.", Nothing, True, MsgBoxStyle.Exclamation)
                Exit Sub
            Finally
                If conn IsNot Nothing Then
                    conn.CloseConn()
                End If
            End Try
            Try
                ' FileCopy overwrites DATA_MDB_RT. A copy error gets its own message and skips the
                ' success notice.
                FileCopy(dlg.FileName, GlobalVars.DATA_MDB_RT)
            Catch ex As Exception
                PrAllg.show_msg("Fehler beim Kopieren der Datenbank.", Nothing, True, MsgBoxStyle.Exclamation)
                Exit Sub
            End Try
            PrAllg.show_msg("Wiederherstellung der Richttafeln erfolgreich.", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1290: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ScreenWait(False, "")
        End Try
    End Sub

    ''' <summary>
    ''' Passes "Mandant" to listenDruck when the client tab or the info tab is active, and "Person"
    ''' for every other tab.
    ''' </summary>
    Private Sub toolDrucken_Click(sender As Object, e As EventArgs) Handles toolDrucken.Click
        Select Case tbcRG.SelectedTab.Name
            Case tabMandant.Name, tabPageInfo.Name
                listenDruck("Mandant")
            Case Else
                listenDruck("Person")
        End Select
    End Sub

    ''' <summary>
    ''' Writes each PersTW row into the grid row with the same index, after preallocating 116 rows.
    ''' The row whose Stichtag falls in the year of the calculation basis date is coloured red and
    ''' scrolled into view. When nurStichtag is set, only that row remains in the grid.
    ''' </summary>
    Private Sub fill_grid(grid As DataGridView, Optional nurStichtag As Boolean = False)
        Dim stichtagZeile As Integer
        If nurStichtag Then
            grid.Rows.Clear()
        End If
        Dim dr As DataRow
        Dim tabelle As DataTable
        Dim zeile As Integer
        Dim istStichtag As Boolean
        Dim stichtagJahr As Integer
        Dim gridRow As DataGridViewRow
        Dim stichtagRow As DataGridViewRow
        Dim zinsCache As cache
        Dim personRow As DataRow
        Dim mitZins As Boolean
        Dim zinsVorsorge As Single

        ' The comparison year comes from the rechengrundlagen "Stichtag" value, which falls back
        ' to PrConst.defStichtag. If the stored value is not a date, the year of defStichtag is
        ' used instead.
        If IsDate(rechengrundlagen.getDrRGa("Stichtag", CStr(PrConst.defStichtag))) Then
            stichtagJahr = Year(CDate(rechengrundlagen.getDrRGa("Stichtag", CStr(PrConst.defStichtag))))
        Else
            stichtagJahr = PrConst.defStichtag.Year
        End If
        tabelle = mdsPersonen.DataTable("PersTW")
        ' An empty table leaves an empty grid and exits before the scroll and before the prognosis
        ' checkbox are touched.
        If tabelle.Rows.Count = 0 Then
            grid.Rows.Clear()
            grid.RowCount = 0
            Exit Sub
        End If
        grid.Rows.Clear()
        grid.RowCount = 116
        zeile = -1
        stichtagRow = Nothing
        For Each dr In tabelle.Rows
            zeile += 1
            istStichtag = False
            ' Only the year is compared, so any row dated within the target year matches. In full
            ' mode the loop keeps going, so the last matching row decides stichtagZeile.
            If IsDate(dr("Stichtag") & "") AndAlso stichtagJahr = Year(CDate(dr("Stichtag"))) Then
                stichtagZeile = zeile
                istStichtag = True
            End If
            ' Skipped rows still advance zeile, so a matching row is written into the preallocated
            ' grid row at its own index.
            If nurStichtag And Not istStichtag Then
                Continue For
            End If
            gridRow = grid.Rows(zeile)
            gridRow.Cells(0).Value = dr("Stichtag") & ""
            ' The "N" format shows the age with the current culture's decimals and separators;
            ' DBNull shows as empty.
            If dr("dezalter") IsNot DBNull.Value Then
                gridRow.Cells(1).Value = Format(dr("dezalter"), "N")
            Else
                gridRow.Cells(1).Value = ""
            End If
            gridRow.Cells(2).Value = numGRDergebnis(dr("twg"))
            gridRow.Cells(3).Value = numGRDergebnis(dr("bwg"))
            gridRow.Cells(4).Value = numGRDergebnis(dr("bwa"))
            gridRow.Cells(5).Value = numGRDergebnis(dr("bwah"))
            gridRow.Cells(6).Value = numGRDergebnis(dr("bwi"))
            gridRow.Cells(7).Value = numGRDergebnis(dr("bwih"))
            gridRow.Cells(8).Value = numGRDergebnis(dr("bwh"))
            gridRow.Cells(9).Value = numGRDergebnis(dr("bwsg"))
            ' Columns 10–12, 13–16 and 17 are written only when their global flags are set. The
            ' three extra ATZ cells sit in a Try, so an exception leaves the cells set so far and
            ' skips the rest.
            If GlobalVars.glob_beih Then
                gridRow.Cells(10).Value = numGRDergebnis(dr("bht"))
                gridRow.Cells(11).Value = numGRDergebnis(dr("bhv"))
                gridRow.Cells(12).Value = numGRDergebnis(dr("bhh"))
            End If
            If GlobalVars.glob_atz Then
                gridRow.Cells(13).Value = numGRDergebnis(dr("atz"))
                Try
                    gridRow.Cells(14).Value = numGRDergebnis(dr("atzerfrckstd"))
                    gridRow.Cells(15).Value = numGRDergebnis(dr("atzaufstck"))
                    gridRow.Cells(16).Value = numGRDergebnis(dr("atzeinmalaufw"))
                Catch ex As Exception
                End Try
            End If
            If GlobalVars.glob_Jubilaeum Then
                gridRow.Cells(17).Value = numGRDergebnis(dr("twj"))
            End If
            ' pfaktor is rounded to four decimals. An empty value, or the prognosis flag being
            ' off, gives an empty cell.
            If GlobalVars.glob_prognose Then
                Try
                    If dr("pfaktor") & "" = "" Then
                        gridRow.Cells(18).Value = ""
                    Else
                        gridRow.Cells(18).Value = Math.Round(dr("pfaktor"), 4)
                    End If
                Catch ex As Exception
                End Try
            Else
                gridRow.Cells(18).Value = ""
            End If
            ' Column 19 shows the row's own Rechenzins when it is numeric. Otherwise it shows
            ' vma.buf_VorsorgeZinsFuss, which is computed only while it is 0 and reused after
            ' that. The computation uses ZinsVorsorge from the first Person row, or -1 with
            ' mitZins False when that value is null.
            If GlobalVars.glob_zinsvektor Then
                Try
                    If IsNumeric(dr("Rechenzins") & "") Then
                        gridRow.Cells(19).Value = dr("Rechenzins") & ""
                    Else
                        If vma.buf_VorsorgeZinsFuss = 0 Then
                            personRow = mdsPersonen.DataTable("Person").Rows(0)
                            mitZins = False
                            If Not IsDBNull(personRow("ZinsVorsorge")) Then
                                zinsVorsorge = CSng(personRow("ZinsVorsorge"))
                                mitZins = True
                            Else
                                mitZins = False
                                zinsVorsorge = -1
                            End If
                            zinsCache = New cache()
                            ' buf_mid is filled from the first Mandant row when it is 0. If it is
                            ' then -1 and a client is selected in lstMandanten, the Tag of the
                            ' selected item replaces it.
                            If vmb.buf_mid = 0 Then
                                vmb.buf_mid = CLng(mdsPersonen.DataTable("Mandant").Rows(0)("id"))
                            End If
                            If vmb.buf_mid = -1 AndAlso lstMandanten.SelectedItems.Count <> 0 Then
                                vmb.buf_mid = CInt(lstMandanten.SelectedItems(0).Tag)
                            End If
                            vma.buf_VorsorgeZinsFuss = CSng(zinsCache.getVorsorgeZinsFussOhneBerechnung(vmb.buf_mid, zinsVorsorge, vmb.buf_sd_versregel, mitZins)("zins"))
                        End If
                        gridRow.Cells(19).Value = vma.buf_VorsorgeZinsFuss
                    End If
                Catch ex As Exception
                End Try
            End If
            ' Rechenzins2 is written only when both interest flags are set; twg2 and bwg2 need
            ' only glob_7jahreZins.
            If GlobalVars.glob_7jahreZins Then
                Try
                    If GlobalVars.glob_zinsvektor Then
                        gridRow.Cells(20).Value = numGRDergebnis(dr("Rechenzins2"))
                    End If
                    gridRow.Cells(21).Value = numGRDergebnis(dr("twg2"))
                    gridRow.Cells(22).Value = numGRDergebnis(dr("bwg2"))
                Catch ex As Exception
                End Try
            End If
            If istStichtag Then
                gridRow.DefaultCellStyle.ForeColor = Color.Red
            Else
                gridRow.DefaultCellStyle.ForeColor = Color.Black
            End If
            ' In nurStichtag mode the first matching row is captured and the loop stops there.
            If nurStichtag And istStichtag Then
                stichtagRow = gridRow
                Exit For
            End If
        Next
        ' The grid is cleared and only the captured row is added back, so it ends up empty when no
        ' row matched.
        If nurStichtag Then
            grid.Rows.Clear()
            If stichtagRow IsNot Nothing Then
                grid.Rows.Add(stichtagRow)
            End If
        End If
        Try
            ' stichtagZeile defaults to 0, so with no match the grid scrolls to the top. Any
            ' exception, such as an index beyond the rows left after filtering, is ignored.
            grid.FirstDisplayedScrollingRowIndex = stichtagZeile
        Catch ex As Exception
        End Try
        Try
            ' The checkbox is reset first, so it stays False unless the first perserg row has a
            ' non-empty mitPrognose.
            chkPrognoseZumStichtag.Checked = False
            If mdsPersonen.DataTable("perserg").Rows.Count > 0 AndAlso mdsPersonen.DataTable("perserg").Rows(0)("mitPrognose") & "" <> "" Then
                chkPrognoseZumStichtag.Checked = CBool(mdsPersonen.DataTable("perserg").Rows(0)("mitPrognose"))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' DBNull gives "". Otherwise CInt rounds half to even and "#,###" adds group separators:
    ''' 1234.5 becomes 1234 and is shown as "1,234" under an English culture. Zero formats as "",
    ''' and values that cannot be converted also give "".
    ''' </summary>
    Private Function numGRDergebnis(o As Object) As String
        If o Is DBNull.Value Then
            Return ""
        End If
        Try
            numGRDergebnis = Format(CInt(o), "#,###")
        Catch ex As Exception
            numGRDergebnis = ""
        End Try
    End Function

    ''' <summary>
    ''' When the menu closes, the current column layout is saved through StartModul.saveAnsicht
    ''' under the text of txt_mp_MandantId. Errors are ignored, and the cursor is always restored
    ''' afterwards.
    ''' </summary>
    Private Sub ContextMenuGrdErgebnis_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles ContextMenuGrdErgebnis.Closing
        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            ContextMenuGrdErgebnis.AutoClose = True
            ContextMenuGrdErgebnis.Close()
            Application.DoEvents()
            StartModul.saveAnsicht(txt_mp_MandantId.Text, grdErgebnis)
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Items tagged "text" do nothing. Otherwise the clicked item's check is toggled and every
    ''' column is resynced: menu item i drives column i-2, so item 5 controls column 3. A hidden
    ''' menu item forces its column hidden regardless of its check.
    ''' </summary>
    Private Sub ContextMenuGrdErgebnis_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuGrdErgebnis.ItemClicked
        Dim i As Integer = 0
        If e.ClickedItem.Tag = "text" Then
            Exit Sub
        End If
        Dim menuItem As ToolStripMenuItem
        Try
            CType(e.ClickedItem, ToolStripMenuItem).Checked = Not CType(e.ClickedItem, ToolStripMenuItem).Checked
            For i = 2 To grdErgebnis.ColumnCount + 1
                menuItem = CType(ContextMenuGrdErgebnis.Items(i), ToolStripMenuItem)
                If menuItem.Visible Then
                    grdErgebnis.Columns(i - 2).Visible = menuItem.Checked
                Else
                    grdErgebnis.Columns(i - 2).Visible = False
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ContextMenuGrdErgebnis_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuGrdErgebnis.Opening
        ' The menu's items and check states come from jub.openContextMenuGrdErgebnis.
        jub.openContextMenuGrdErgebnis(ContextMenuGrdErgebnis, grdErgebnis)
    End Sub

    ''' <summary>
    ''' No Handles clause here, so this runs only where it is attached elsewhere; it resets the
    ''' columns and then closes the menu.
    ''' </summary>
    Private Sub ToolStripMenuGrdErgebnisReset_Click(sender As Object, e As EventArgs)
        Try
            Me.Cursor = Cursors.WaitCursor
            resetGrdErgebnis()
            Application.DoEvents()
            ContextMenuGrdErgebnis.Close()
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub resetGrdErgebnis()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Each semicolon-separated entry holds a header, a width and a visibility flag. The 21
            ' entries follow the order in which fill_grid writes cells 0 through 20, and the last
            ' three start hidden. Both strings are identical, so the long and short grids get the
            ' same headers.
            Dim spaltenLang As String = "Stichtag,75,True;Alter,45,True;Teilwert,65,True;Barwert,65,True;BW AR,65,True;BW ARh,65,True;BW IR,65,True;BW IRh,65,True;BW HR,65,True;BW Stg,65,True;Teilw Beih,65,True;BW BeihVers,65,True;BW BeihEp,65,True;BW ATZ,65,True;ATZ ER,65,True;ATZ Auf,65,True;ATZ EA,65,True;TW Jub,50,True;Prognoseerhöhung ges.,80,false;Rechenzins,75,false;Rechenzins2,75,false"
            frmBestandFunc.ergebnis_HeadPaint(spaltenLang.Split(";"c), grdErgebnis)
            Dim spaltenKurz As String = "Stichtag,75,True;Alter,45,True;Teilwert,65,True;Barwert,65,True;BW AR,65,True;BW ARh,65,True;BW IR,65,True;BW IRh,65,True;BW HR,65,True;BW Stg,65,True;Teilw Beih,65,True;BW BeihVers,65,True;BW BeihEp,65,True;BW ATZ,65,True;ATZ ER,65,True;ATZ Auf,65,True;ATZ EA,65,True;TW Jub,50,True;Prognoseerhöhung ges.,80,false;Rechenzins,75,false;Rechenzins2,75,false"
            frmBestandFunc.ergebnis_HeadPaint(spaltenKurz.Split(";"c), grdErgebnisKurz)
            Application.DoEvents()
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ContextMenuEakte_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuEakte.Opening
        ' Showing a file needs a selected entry, while adding and scanning follow the enabled
        ' state of the matching toolbar buttons.
        If grdEakte.SelectedItems.Count = 0 Then
            ctxEAkteAnzeigen.Enabled = False
        Else
            ctxEAkteAnzeigen.Enabled = True
        End If
        ctxEAkteHinzufuegen.Enabled = tlEakteOpenFile.Enabled
        ctxEAkteScannen.Enabled = tlEakteScannen.Enabled
    End Sub
End Class

' Drives the client (Mandant) and person lists of this form. mandantenContextBerechtigungen sets
' the enabled state and captions of the client context menu from the selection, the berechtigung
' flags and the pending selectedPersonen, and it runs each time that menu opens. When the client
' selection is shown, mandantAnzeigen can call personenFillLstVw. That method builds a SQL query
' over the selected client ids, maps client ids to names, and passes each person row to
' addPersonenLstvItem, which builds a list item from the saved column layout and records the
' person's client in colPID2MID. Column layouts from HPRSettings are semicolon-separated entries
' whose first comma part is a column name.
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form


#Region "Declarations"
#End Region


#Region "Mandanten Context Menu"

    'ctxMandantPersonenEinfügen
    Private WithEvents ctxMandantPersonenEinfügen As ToolStripMenuItem
    'ctxMandantNeu
    Private WithEvents ctxMandantNeu As ToolStripMenuItem
    'ctxMandantenDelete
    Private WithEvents ctxMandantenDelete As ToolStripMenuItem
    'ctxMandantSpalten
    'ctxMandantKopieren

#End Region

#Region "Components"
    Private WithEvents pnlMandantInfo As System.Windows.Forms.Panel
    Private WithEvents lblMandantInfo As System.Windows.Forms.Label
#End Region

    ''' <summary>
    ''' Reads the saved lstMandanten layout, for example "Name,200;Ort,100", which splits into the
    ''' entries "Name" and "Ort"; the column menu items keyed by those names get checked.
    ''' </summary>
    Private Sub mandantenContextBerechtigungen()
        Dim i As Integer
        Dim origHeaderSetting As String = HPRSettings.getListViewSetting("lstMandanten")
        Dim sSpalten() As String = origHeaderSetting.Split(";")
        Dim sSpalten2() As String
        Dim tsItem As ToolStripMenuItem
        Dim anzahlPersonen As Integer

        'neu
        If txt_mp_MandantId.TextLength = 0 Then
            ' A new client needs a client id in the detail field; with empty text the entry stays
            ' disabled whatever berechtigungNeu says.
            ctxMandantNeu.Enabled = False
        Else
            ctxMandantNeu.Enabled = berechtigungNeu
        End If

        'copy
        If lstMandanten.SelectedItems.Count <> 1 Then
            ctxMandantKopieren.Enabled = False
        Else
            ctxMandantKopieren.Enabled = True
        End If

        ' Both insert entries start disabled and are enabled only when persons are pending and
        ' exactly one target client is selected.
        mnuMandantPersonenInsert.Enabled = False
        ctxMandantPersonenEinfügen.Enabled = False

        If selectedPersonen.Length > 0 Then
            If lstMandanten.SelectedItems.Count = 1 Then
                ' selectedPersonen holds semicolon-separated ids; "12;15;20" gives 3 and the
                ' caption "3 Personen einfügen".
                anzahlPersonen = selectedPersonen.Split(";").Length
                ctxMandantPersonenEinfügen.Enabled = berechtigungPersonenMove
                mnuMandantPersonenInsert.Enabled = berechtigungPersonenMove
                If anzahlPersonen = 1 Then
                    ctxMandantPersonenEinfügen.Text = "Eine Person einfügen"
                Else
                    ctxMandantPersonenEinfügen.Text = anzahlPersonen & " Personen einfügen"
                End If
                mnuMandantPersonenInsert.Text = ctxMandantPersonenEinfügen.Text
            End If
        End If

        'delete
        If lstMandanten.SelectedItems.Count = 0 Then
            ctxMandantenDelete.Enabled = False
        Else
            ctxMandantenDelete.Enabled = berechtigungDelete
            If lstMandanten.SelectedItems.Count = 1 Then
                ctxMandantenDelete.Text = "Mandant löschen"
            Else
                ctxMandantenDelete.Text = lstMandanten.SelectedItems.Count & " Mandanten löschen"
            End If
        End If

        ' Unchecking comes before the empty-setting check, so with no saved layout every column
        ' entry ends unchecked.
        Try
            'clear checked flag
            For Each tsItem In ctxMandantSpalten.DropDownItems
                tsItem.Checked = False
            Next

            If origHeaderSetting.Length = 0 Then Exit Sub

            'set checked flag
            For i = 0 To sSpalten.Length - 1
                sSpalten2 = sSpalten(i).Split(",")
                ' The lookup is by item name; a column name with no matching menu item yields
                ' Nothing and is skipped.
                tsItem = ctxMandantSpalten.DropDownItems.Item(sSpalten2(0))
                If tsItem IsNot Nothing Then
                    tsItem.Checked = True
                End If
            Next

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1897: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

#Region "Context Menu Mandanten"

    ''' <summary>
    ''' Refreshes the permission-dependent entries first, then sets visibility for the automation
    ''' entries.
    ''' </summary>
    Private Sub ContextMenuStripMandanten_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripMandanten.Opening
        mandantenContextBerechtigungen()

        'disable einstellungen ändern for Standard
        If stufe = "Standard" Then
            EinstellungenÄndernToolStripMenuItem.Enabled = False
        Else
            EinstellungenÄndernToolStripMenuItem.Enabled = True
        End If

        ' Visible when glob_ErfassungsClient is set or the system parameter AUTOVersion equals
        ' "Erfassungs-Client"; Or evaluates getSysPar even when the flag is already true.
        ctxMandantStatistiken.Visible = glob_ErfassungsClient Or sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client"
        ctxPersonenSenden.Visible = glob_ErfassungsClient Or sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client"
        ' The count covers every item currently in lstPersonen, not just the selected ones.
        ctxPersonenSenden.Text = $"{lstPersonen.Items.Count} Personen senden"
        sepMandantAuto.Visible = glob_ErfassungsClient Or sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client"

    End Sub

#End Region 'Context Menu Mandanten

#Region "Filling of Listviews"

    Private Sub btnDatabasesResume_Click(sender As System.Object, e As System.EventArgs) Handles btnDatabasesResume.Click
        buildStartScreen()
    End Sub

    Private Sub btnDatabasesCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnDatabasesCancel.Click
        abbrechen()
    End Sub

    ''' <summary>
    ''' sucheAktiv colours the search button red and copies showReallyAll into searchFilter.
    ''' showReallyAll ignores the client selection, showAll removes the row limit, and otherwise at
    ''' most anzahlPersonenLimiter rows load. where is appended as raw SQL, so it must begin with a
    ''' space and a connector such as AND, and it may end with ORDER BY.
    ''' </summary>
    Private Sub personenFillLstVw(ByVal showAll As Boolean, Optional ByVal where As String = "", Optional sucheAktiv As Boolean = False, Optional ByVal showReallyAll As Boolean = False)
        Dim MIDListe As String = "", anzahlPersonenLimiter As Integer = 1500, sorter As System.Collections.IComparer = Nothing
        Dim mds As clsMultiDS, cols() As String, sqlstring As String
        Static lastused As String = ""
        Dim mid2mandant As Dictionary(Of Integer, String), subSql As String, anzahlApiStatus As Integer, dr As DataRow, dt As DataTable
        Try
            If sucheAktiv Then
                cmdPersonenSuchen.BackColor = Color.Red
                searchFilter = showReallyAll
            Else
                cmdPersonenSuchen.BackColor = SystemColors.Control
                searchFilter = False
            End If

            cols = HPRSettings.getListViewSetting("lstPersonen").Split(";")
            sqlstring = ""

            pnlMandantInfo.Visible = False
            lblMandantInfo.Text = ""

            MIDListe = getSelektierteMAndanten()
            ' With no client selected the list is emptied and the row count label is left
            ' unchanged.
            If MIDListe.Length = 0 Then
                lstPersonen.Items.Clear()
                Return
            End If
            lastused = MIDListe
            'User has no access to the chosen table
            If lstPersonen.Columns.Count = 0 Then Exit Sub

            Try
                lstPersonen.Visible = True
                lstPersonen.Items.Clear()                           'aktualisierung der personen bei jedem aufruf der personenliste durchführen
                mid2mandant = New Dictionary(Of Integer, String)    'get all associated Ids for the name lookup

                Try
                    subSql = ""
                    Try
                        ' If the count query throws, for example when Person has no apiStatus
                        ' column, the catch leaves subSql empty and the list query runs without
                        ' that column.
                        If (glob_ErfassungsClient Or glob_BerechnungsAutomatisierung) And Not sysparFNC.getSysPar("AUTOVersion", "") = "" Then
                            anzahlApiStatus = hpr5Conn.CallSQL("SELECT count(apiStatus) from Person", True, False)
                            subSql = ",apiStatus"
                            lstPersonen.StateImageList = apiStates
                        Else
                            lstPersonen.StateImageList = Nothing
                        End If
                    Catch ex As Exception
                    End Try
                    ' Example: MIDListe "3,7" in limited mode gives "select top 1500 PersNr,...
                    ' from Person where MID in (3,7)" followed by where.
                    If showReallyAll Then
                        sqlstring = "select PersNr,Name,Status,Datum,Fehlertext,Id,mid,Personengruppe,Bemerkungen" & subSql & " from Person where 1=1" & where
                    Else
                        If showAll Then
                            sqlstring = "select PersNr,Name,Status,Datum,Fehlertext,Id,mid,Personengruppe,Bemerkungen" & subSql & " from Person where MID in (" & MIDListe & ")" & where
                        Else
                            sqlstring = "select top " & anzahlPersonenLimiter & " PersNr,Name,Status,Datum,Fehlertext,Id,mid,Personengruppe,Bemerkungen" & subSql & " from Person where MID in (" & MIDListe & ")" & where
                        End If
                    End If
                    mds = New clsMultiDS(sqlstring, "Person", hpr5Conn, False, Nothing, True)
                    ' The Mandant table is loaded only to fill the id-to-name map and is then
                    ' dropped, so mds keeps only Person; a duplicate client id makes Add throw,
                    ' and the catch below shows it and returns.
                    mds.Add("SELECT * FROM Mandant", "Mandant", False, Nothing, False)
                    For Each dr In mds.DataTable(("Mandant")).Rows
                        mid2mandant.Add(dr("id"), dr("MandantName"))
                    Next
                    mds.DeleteTable("Mandant")
                    dt = mds.DataTable("Person")
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 2012: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    Return
                End Try
                ' Rebuilt on every fill; addPersonenLstvItem adds one entry per row, keyed by
                ' person id, holding that person's MID.
                colPID2MID = New Microsoft.VisualBasic.Collection()

                'To eliminate sorting problems, sorter is deactivated for population of the listview
                sorter = lstPersonen.ListViewItemSorter
                lstPersonen.ListViewItemSorter = Nothing
                For Each DataRow As DataRow In dt.Rows                  'Add a ListViewItem for every row in the DataTable
                    ' Rows whose MID has no client record get no client name, so they have no
                    ' tooltip.
                    If mid2mandant.ContainsKey(DataRow("MID")) Then
                        addPersonenLstvItem(cols, DataRow, mid2mandant(DataRow("MID")))
                    Else
                        addPersonenLstvItem(cols, DataRow)
                    End If
                Next DataRow
                ' Only in limited mode: if 1500 rows came back, a count query with the same filter
                ' minus any ORDER BY part gives the total, e.g. "1500 Personen von 4200 werden
                ' angezeigt"; if it fails, the panel stays hidden.
                If showAll = False And Not showReallyAll Then
                    If dt.Rows.Count >= anzahlPersonenLimiter Then
                        Try
                            lblMandantInfo.Text = anzahlPersonenLimiter & " Personen von " & hpr5Conn.CallSQL("SELECT Count(*)FROM Person WHERE MID in (" & MIDListe & ")" & Split(where, "ORDER BY")(0), True, False) & " werden angezeigt"
                            lblMandantInfo.Visible = True
                            pnlMandantInfo.Visible = True
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 2061: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Finally
                ' Putting the sorter back after all items are added restores the user's sort
                ' order, and the Finally does this even when filling failed.
                If sorter IsNot Nothing Then
                    lstPersonen.ListViewItemSorter = sorter
                End If
            End Try

            ' The group filter menu is rebuilt only on unfiltered loads, so a filtered reload
            ' keeps the current check marks; each rebuilt group starts checked.
            If where = "" Then
                Try
                    'refill
                    Dim gruppen As List(Of String) = getPersGr()
                    ctxPersonFiltern.DropDownItems.Clear()
                    Dim s As String
                    For Each s In gruppen
                        Dim ts As New ToolStripMenuItem
                        ts.Text = s
                        ts.Checked = True
                        ctxPersonFiltern.DropDownItems.Add(ts)
                    Next
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End Try
            End If

            txtListenDaten.Text = "Anzahl Zeilen: " & lstPersonen.Items.Count
        Catch ex As Exception
            MsgBox("Fehler in Zeile 2070: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

#Region "addPersonenLstvItem"

    ''' <summary>
    ''' Returns the distinct person groups of the first selected client only; the Tag goes into the
    ''' SQL unquoted, so it must be a numeric id, and a NULL group becomes "" through concatenation.
    ''' </summary>
    Private Function getPersGr() As List(Of String)
        Dim dt As DataTable
        Dim lResult As New List(Of String)
        Dim dr As DataRow
        If lstMandanten.SelectedItems.Count = 0 Then Return lResult
        dt = (New clsMultiDS("SELECT Personengruppe FROM Person WHERE mid=" & lstMandanten.SelectedItems(0).Tag & " GROUP BY Personengruppe", "Person", hpr5Conn, False, Nothing, False)).DataTable("Person")
        For Each dr In dt.Rows
            lResult.Add("" & dr("Personengruppe"))
        Next

        Return lResult
    End Function

    ''' <summary>
    ''' Builds one list item whose text is the first layout column and whose subitems are the rest.
    ''' Each call overwrites ShowItemToolTips, so the last row added decides whether tooltips show.
    ''' </summary>
    Private Sub addPersonenLstvItem(ByVal cols() As String, ByVal dr As DataRow, Optional ByVal mandant As String = "")
        Dim col As String, itemText As String
        Try
            lstPersonen.ShowItemToolTips = (Not mandant = "")
            Dim lvsi() As ListViewItem.ListViewSubItem, sVal As String
            ReDim lvsi(cols.Length)
            If cols(0).Length > 0 Then
                col = cols(0).Split(",")(0)
                itemText = dr(col) & ""
                If IsDBNull(itemText) Then itemText = ""
            Else
                itemText = ""
            End If

            Dim lstviewPers As New ListViewItem(itemText)

            ' With automation active, extendDatabase runs once per row before the apiStatus state
            ' icon is read.
            If (glob_ErfassungsClient Or glob_BerechnungsAutomatisierung) And Not sysparFNC.getSysPar("AUTOVersion", "") = "" Then
                frmUebertragung.extendDatabase()

                Try
                    sVal = "" & dr("apiStatus")
                    ' A missing or non-numeric apiStatus throws and the catch sets -1 (no icon);
                    ' status 2 gives "02", which converts back to index 2.
                    Dim tmp As Integer = sVal
                    lstviewPers.StateImageIndex = "0" & CStr(tmp)
                Catch ex As Exception
                    lstviewPers.StateImageIndex = -1
                End Try
            End If


            ' The person id is stored both as Tag and as Name, so items can be found by id key.
            lstviewPers.Tag = CStr(dr("Id"))

            Dim colenn As System.Collections.IEnumerator
            ' The enumerator is advanced once to consume the first entry, whose text overrides the
            ' value set earlier; the loop below starts at the second entry.
            colenn = cols.GetEnumerator
            colenn.Reset()
            colenn.MoveNext()
            col = colenn.Current.ToString.Split(",")(0)
            If col.Length > 0 Then itemText = dr(col).ToString Else itemText = ""

            lstviewPers.Text = itemText.ToString
            lstviewPers.Name = dr("id")
            If mandant <> "" Then lstviewPers.ToolTipText = "Mandant: " & mandant


            ' Each non-empty entry becomes a subitem named after its column, and DBNull becomes
            ' "". Empty entries add no subitem, so later subitems shift left relative to cols. A
            ' column missing from the row adds nothing, and its message is suppressed for
            ' apiStatus.
            Do While colenn.MoveNext
                Try
                    If colenn.Current.ToString.Length > 0 Then
                        Try
                            col = colenn.Current.ToString.Split(",")(0)
                            If IsDBNull(dr(col)) Then
                                itemText = ""
                            Else
                                itemText = dr(col).ToString
                            End If


                            Dim lvsiTemp As New ListViewItem.ListViewSubItem
                            lvsiTemp.Text = itemText.ToString
                            lvsiTemp.Name = col

                            lstviewPers.SubItems.Add(lvsiTemp)
                        Catch ex As Exception
                            If col <> "apiStatus" Then
                                MsgBox("Fehler in Zeile 2582: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                            End If
                        End Try
                    End If
                Catch ex As System.Exception
                End Try
            Loop

            lstPersonen.Items.Add(lstviewPers)
            ' Stores the person's MID under the person id key; duplicate ids throw into the outer
            ' catch after the item has already been added.
            colPID2MID.Add(dr("MID"), dr("id"), Nothing, Nothing)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 2600: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

#End Region


#End Region 'Filling of Listviews

#Region "Listview Mandanten"

    ''' <summary>
    ''' Moves the view to the next client below the current top item whose sort-column text starts
    ''' with the typed letter, ignoring case. Because the search starts after TopItem, repeated
    ''' presses step forward without wrapping. Nothing happens while no sort column is set, and an
    ''' empty cell throws into the silent catch, ending that search.
    ''' </summary>
    Private Sub mandantInListeSuchen(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim i As Int32
        With lstMandanten
            Try
                If lstMandantenSortCol > -1 Then
                    For i = .TopItem.Index + 1 To .Items.Count - 1
                        If .Items.Item(i).SubItems.Item(lstMandantenSortCol).Text.Substring(0, 1).ToUpper = e.KeyChar.ToString.ToUpper Then
                            .TopItem = .Items(i)
                            .TopItem = .Items(i)
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception

            End Try
        End With

    End Sub

    Private Sub lstMandanten_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstMandanten.KeyPress
        mandantInListeSuchen(e)
    End Sub

    Private Sub lstMandanten_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstMandanten.KeyUp
        If e.KeyCode = Keys.Delete Then MandantenDelete()
    End Sub

#Region "Mandant Anzeigen"

    ''' <summary>
    ''' Does nothing with no selection or while doNothing is set. It optionally reloads persons,
    ''' stores the selected ids in settings, then shows the client panel or, for a multi-selection
    ''' without calculation permission, the info tab.
    ''' </summary>
    Private Sub mandantAnzeigen(ByVal refreshPersonen As Boolean)

        Dim i As Integer
        Dim selectedMIDs As String = ""

        If lstMandanten.SelectedItems.Count = 0 Then Exit Sub
        If doNothing Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor

            If refreshPersonen Then
                Try
                    personenFillLstVw(False)
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 2895: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try
            End If

            For i = 0 To lstMandanten.SelectedItems.Count - 1
                If Not lstMandanten.SelectedItems(i) Is Nothing Then
                    ' Tags 3 and 7 build ";3;7", which Substring(1) below turns into "3;7".
                    selectedMIDs &= ";" & lstMandanten.SelectedItems(i).Tag.ToString
                End If
            Next

            Try
                If selectedMIDs.Length = 0 Then
                    My.Settings.LetzteMandanten = ""
                Else
                    My.Settings.LetzteMandanten = selectedMIDs.Substring(1)
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 2914: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            If lstMandanten.SelectedItems.Count = 1 Then
                fillPnlMandant("" & lstMandanten.SelectedItems(0).Tag)
            ElseIf berechtigungBerechnung Then  'nur das erste item
                fillPnlMandant("" & lstMandanten.SelectedItems(0).Tag)
            Else
                ' The flag is true only around SelectTab, presumably letting the tab-change
                ' handling allow leaving the current tab; the Exit Sub below still runs the
                ' Finally but skips clearing LetztePersonen.
                alllowTabControlDeselect = True
                fillPnlInfo("lstviewPersonen", "")
                listenstatus = "mandantenanzeigen"
                tabControl1.SelectTab(tabPageInfo)
                alllowTabControlDeselect = False
                Exit Sub
            End If

            If Not lstMandanten.CanFocus Then Exit Sub
        Catch ex As Exception
            MsgBox("Fehler in Zeile 2933: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ' Runs on every path, including the early exits, so the connection opened by the fills
            ' and queries is closed.
            If Not hpr5Conn.isClosed() Then
                hpr5Conn.CloseConn()
            End If
            Me.Cursor = Cursors.Default
        End Try
        ' The remembered person selection is cleared only when the client list can take focus.
        If lstMandanten.CanFocus Then My.Settings.LetztePersonen = ""
    End Sub
#End Region 'Mandant Anzeigen

#End Region 'Listview Mandanten


End Class

' Enables, disables and labels the toolbar buttons, main-menu items and context-menu items of the
' holdings form. The decision rests on the selected tab, whether the shown person or mandant is
' still new, whether the selected mandant is archived, and the permission flags in HPRSettings.
' showMandant and showPerson fill the display panels first and then call setBerechtigungen, so
' command state always follows what is on screen. buildContextMenues fills the column-chooser
' dropdowns from ListViewProperties, and their click handlers rebuild the list view columns. The
' cut and copy handlers leave semicolon-joined person ids in selectedPersonen, with
' selectedPersonen4move telling a move from a copy.
Imports HPR6.GlobalConst
Imports HPR6.programInfo
Imports HPR6.MDIMain
Imports HPR6.Constants
Imports HPR6.BerufsUnfaehigkeit
Imports HPR6.lohnSteuerPersonen
Imports QUALELIO.Utils.Converter

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses in this class can bind to these items, as
    ''' ctxPersonSpalten's DropDownItemClicked handler does below.
    ''' </summary>
    Private WithEvents ctxMandantBerechnen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ctxMandantDrucken As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ctxPersonenDelete As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ctxPersonSpalten As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolDrucken As System.Windows.Forms.ToolStripButton
    Private WithEvents mnuMandantKopieren As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tabDatenbank As System.Windows.Forms.TabPage

    ''' <summary>
    ''' Recomputes the state of every command from the current tab, the list selection, the archived
    ''' flag and the permissions, so it can safely be called again after any of these change.
    ''' </summary>
    Private Sub setBerechtigungen()
        ' With Resume Next a failing statement is skipped and the remaining assignments still run,
        ' so one broken control or query does not leave the rest of the commands unset.
        On Error Resume Next
        Dim dsTemp As clsMultiDS
        Dim mandId As Long
        Dim archiviert As Boolean
        ' On the mandant tab the record counts as new when the mandant id textbox is empty, and on
        ' any other tab it stays False.
        Dim personIstNew As Boolean = False
        '// check if next actions are allowed
        Select Case tabControl1.SelectedTab.Name
            Case tabPerson.Name
                personIstNew = isPersonNew
            Case tabMandant.Name
                If txt_mp_MandantId.TextLength = 0 Then personIstNew = True
            Case Else
        End Select
        mandId = -1
        ' ToLong falls back to -1 when the Tag is not numeric, and -1 is also used when nothing is
        ' selected, so the lookup below then runs with id=-1.
        If lstMandanten.SelectedItems.Count > 0 Then mandId = ToLong(lstMandanten.SelectedItems(0).Tag, -1)

        dsTemp = New clsMultiDS("SELECT archiviert FROM Mandant WHERE id=" & mandId, "Mandant", hpr5Conn)
        ' Rows.Count is converted to Boolean, so any nonzero count reads the flag, and archiviert
        ' stays False when no row comes back or the query fails.
        If dsTemp.DataTable("Mandant").Rows.Count Then
            archiviert = CBool(dsTemp.DataTable("Mandant").Rows(0).Item("archiviert"))
        Else : archiviert = False
        End If

        ' Printing is allowed by permission only on the person, mandant and info tabs, and the
        ' tooltip names what would be printed.
        Select Case tabControl1.SelectedTab.Name
            Case tabPerson.Name
                toolDrucken.Enabled = HPRSettings.berechtigungDrucken
                toolDrucken.ToolTipText = "Person drucken"
            Case tabMandant.Name
                toolDrucken.Enabled = HPRSettings.berechtigungDrucken
                toolDrucken.ToolTipText = "Mandant drucken"
            Case tabPageInfo.Name
                toolDrucken.Enabled = HPRSettings.berechtigungDrucken
                toolDrucken.ToolTipText = "Mandant drucken"
            Case Else
                toolDrucken.ToolTipText = ""
                toolDrucken.Enabled = False
        End Select
        If tabControl1.SelectedTab.Name = tabPerson.Name Or tabControl1.SelectedTab.Name = tabPageInfo.Name Then
            mnuPersonDrucken.Enabled = HPRSettings.berechtigungDrucken
            ctxPersonDrucken.Enabled = HPRSettings.berechtigungDrucken
        Else
            mnuPersonDrucken.Enabled = False
            ctxPersonDrucken.Enabled = False
        End If

        If tabControl1.SelectedTab.Name = tabMandant.Name Then
            mnuMandantDrucken.Enabled = HPRSettings.berechtigungDrucken
            ctxMandantDrucken.Enabled = HPRSettings.berechtigungDrucken
        Else
            mnuMandantDrucken.Enabled = HPRSettings.berechtigungDrucken
            ctxMandantDrucken.Enabled = HPRSettings.berechtigungDrucken
        End If

        ' In the standard configuration, person calculation is offered only on the person tab, the
        ' mandant context entry is hidden, and the mandant menu entry depends only on permission
        ' and the archived flag.
        If glob_standard Then ' standardkonfiguraton => only one person per mandant
            If tabControl1.SelectedTab.Name = tabPerson.Name Then
                toolBerechnen.Enabled = HPRSettings.berechtigungBerechnung And Not (archiviert)
                ctxPersonBerechnen.Enabled = HPRSettings.berechtigungBerechnung And Not (archiviert)
                mnuPersonBerechnen.Enabled = HPRSettings.berechtigungBerechnung And Not (archiviert)
            Else
                toolBerechnen.Enabled = False
                ctxPersonBerechnen.Enabled = False
                mnuPersonBerechnen.Enabled = False
            End If
            ctxMandantBerechnen.Visible = False

            mnuMandantBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
        Else
            ' A new, unsaved record allows only person-level calculation, and only on the person
            ' tab, while mandant-level calculation stays off everywhere.
            If personIstNew Then
                If tabControl1.SelectedTab.Name = tabPerson.Name Then
                    toolBerechnen.Enabled = HPRSettings.berechtigungBerechnung And Not (archiviert)
                    ctxPersonBerechnen.Enabled = HPRSettings.berechtigungBerechnung And Not (archiviert)
                    mnuPersonBerechnen.Enabled = HPRSettings.berechtigungBerechnung And Not (archiviert)
                    ctxMandantBerechnen.Enabled = False
                    mnuMandantBerechnen.Enabled = False
                Else
                    mnuPersonBerechnen.Enabled = False
                    toolBerechnen.Enabled = False
                    ctxPersonBerechnen.Enabled = False
                    ctxMandantBerechnen.Enabled = False
                    mnuMandantBerechnen.Enabled = False
                End If
            Else
                ' For an existing record each tab gets its own mix, and every enabled calculation
                ' command also requires the mandant not to be archived.
                Select Case tabControl1.SelectedTab.Name
                    Case tabPerson.Name
                        toolBerechnen.Enabled = HPRSettings.berechtigungBerechnung And Not (archiviert)
                        ctxPersonBerechnen.Enabled = HPRSettings.berechtigungBerechnung And Not (archiviert)
                        ctxMandantBerechnen.Enabled = False
                        '// here berechung = if personchecked or onePersonView => mandant berechnen
                        mnuMandantBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
                        ' On the person tab the person menu entry follows the mandant-calculation
                        ' permission, while the toolbar and context entries follow
                        ' berechtigungBerechnung.
                        mnuPersonBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
                    Case tabMandant.Name
                        toolBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
                        ctxPersonBerechnen.Enabled = False
                        ctxMandantBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
                        mnuMandantBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
                        mnuPersonBerechnen.Enabled = False
                    Case tabPageInfo.Name
                        toolBerechnen.Enabled = (HPRSettings.berechtigungBerechnung And Not (archiviert))
                        ctxPersonBerechnen.Enabled = (HPRSettings.berechtigungBerechnung And Not (archiviert))
                        ctxMandantBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
                        mnuMandantBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
                        mnuPersonBerechnen.Enabled = False
                    Case Else
                        toolBerechnen.Enabled = False
                        ctxPersonBerechnen.Enabled = False
                        ctxMandantBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
                        mnuMandantBerechnen.Enabled = (HPRSettings.berechtigungMandantBerechnen And Not (archiviert))
                        mnuPersonBerechnen.Enabled = False
                End Select
            End If
        End If

        ' On the mandant tab the e-file commands start disabled and are re-enabled only when
        ' exactly one mandant is selected and option_eakte is set; with two mandants selected they
        ' stay off.
        If tabControl1.SelectedTab.Name = tabMandant.Name Then
            ctxMandantGutachten.Enabled = HPRSettings.berechtigungGuta
            mnuMandantGutachten.Enabled = HPRSettings.berechtigungGuta
            ctxElAkte.Enabled = False
            mnuMandantEAkte.Enabled = False
            'Mandantenview of tabMandant
            If lstMandanten.SelectedItems.Count = 1 Then
                ' in Mandanten view if selected tab is tabMandant
                If option_eakte Then
                    ctxElAkte.Enabled = HPRSettings.berechtigungEakteSehen
                    mnuMandantEAkte.Enabled = HPRSettings.berechtigungEakteSehen
                End If
            End If
        End If
        ' Every delete command is reset first, so only the branch for the current tab can turn any
        ' of them back on.
        Me.toolDelete.Enabled = False
        Me.toolDelete.ToolTipText = ""
        Me.mnuMandantDelete.Enabled = False
        Me.mnuPersonDelete.Enabled = False
        ctxMandantenDelete.Enabled = False
        ctxPersonenDelete.Enabled = False
        Select Case Me.tabControl1.SelectedTab.Name
            Case tabMandant.Name
                ' wenn nur ein Mandantfeld bearbeitet wird, dann kann dieser Mandant nicht gelöscht werden
                If txt_mp_MandantId.TextLength > 0 Then
                    ' In this branch the id textbox is not empty, so personIstNew is False and the
                    ' permission alone decides.
                    toolDelete.Enabled = (HPRSettings.berechtigungDelete = True) And Not (personIstNew)
                    mnuMandantDelete.Enabled = (HPRSettings.berechtigungDelete = True) And Not (personIstNew)
                    ctxMandantenDelete.Enabled = True
                    toolDelete.ToolTipText = "Mandant löschen"
                End If
            Case tabPerson.Name
                If isPersonNew Then
                    'false
                Else
                    toolDelete.Enabled = (HPRSettings.berechtigungDelete = True) And Not (personIstNew)
                    mnuPersonDelete.Enabled = (HPRSettings.berechtigungDelete = True) And Not (personIstNew)
                    ctxPersonenDelete.Enabled = True
                    toolDelete.ToolTipText = "Person löschen"
                End If
            ' On the Beihilfe tab the toolbar delete is the only delete command that can be
            ' enabled.
            Case tabBeihilfe.Name
                toolDelete.Enabled = HPRSettings.berechtigungDelete
                toolDelete.ToolTipText = "Beihilfetarif löschen"
            Case Else
        End Select

        ' The toolbar button is additionally blocked while showRGinterim is set, but the menu
        ' entry is not.
        toolMandantNeu.Enabled = HPRSettings.berechtigungNeu And Not (showRGinterim)
        mnuMandantHinzufügen.Enabled = HPRSettings.berechtigungNeu
        ' A mandant can be copied only from the mandant tab and only once it is saved; the context
        ' entry simply mirrors the menu entry.
        mnuMandantKopieren.Enabled = (HPRSettings.berechtigungNeu And (Not personIstNew) And tabControl1.SelectedTab.Name = tabMandant.Name)
        ctxMandantKopieren.Enabled = mnuMandantKopieren.Enabled

        ' A new person needs exactly one selected mandant, and the tooltip names that mandant from
        ' txt_mp_Name.
        If (lstMandanten.SelectedItems.Count = 1) And Not (personIstNew) Then
            toolPersonNeu.Enabled = (HPRSettings.berechtigungNeu And (Not (personIstNew))) And Not (showRGinterim)
            toolPersonNeu.ToolTipText = "Neue Person für Mandant " & txt_mp_Name.Text
            mnuPersonNeu.Enabled = (HPRSettings.berechtigungNeu And Not (personIstNew))
            mnuPersonNeu.ToolTipText = "Neue Person für Mandant " & txt_mp_Name.Text
            ctxPersonNeu.Enabled = (HPRSettings.berechtigungNeu And Not (personIstNew))
        Else
            toolPersonNeu.Enabled = False
            toolPersonNeu.ToolTipText = ""
            mnuPersonNeu.Enabled = False
            mnuPersonNeu.ToolTipText = ""
            ctxPersonNeu.Enabled = False
        End If

        ' A copy can only be made from an existing person shown on the person tab.
        If tabControl1.SelectedTab.Name <> tabPerson.Name Then
            mnuPersonNeuKopie.Enabled = False
            ctxPersonNeuCopy.Enabled = False
            toolNeuePersonKopieren.Enabled = False
        Else
            mnuPersonNeuKopie.Enabled = (HPRSettings.berechtigungNeu And Not (isPersonNew))
            ctxPersonNeuCopy.Enabled = (HPRSettings.berechtigungNeu And Not (isPersonNew))
            toolNeuePersonKopieren.Enabled = (HPRSettings.berechtigungNeu And Not (isPersonNew))
        End If

        ' Save also requires the edit area to be enabled on the person and mandant tabs, is always
        ' on for options, is off on the read-only tabs, and otherwise follows the save permission.
        Select Case tabControl1.SelectedTab.Name
            Case tabPerson.Name
                toolSave.Enabled = HPRSettings.berechtigungSpeichern And tabPerson.Enabled
            Case tabMandant.Name
                toolSave.Enabled = HPRSettings.berechtigungSpeichern And pnlMandantEdit.Enabled
            Case TabPageEAP.Name
                toolSave.Enabled = HPRSettings.berechtigungParamEakte
            Case TabPageBeamtenSchnittstelle.Name
                toolSave.Enabled = False
            Case tabDatenbank.Name
                toolSave.Enabled = False
            Case tabPageInfo.Name
                toolSave.Enabled = False
            Case tabPageKonvert.Name
                toolSave.Enabled = False
            Case tabOptionen.Name
                toolSave.Enabled = True
            Case Else
                toolSave.Enabled = HPRSettings.berechtigungSpeichern
        End Select
        mnuRechenGrundLagen.Enabled = HPRSettings.berechtigungRG
    End Sub
    ''' <summary>
    ''' The command states are recomputed after the mandant is displayed so that they reflect the
    ''' new record. Any exception is shown with its stack trace instead of being passed on.
    ''' </summary>
    Friend Sub showMandant(ByVal refreshPersonenLst As Boolean)
        Try
            mandantAnzeigen(refreshPersonenLst)
            setBerechtigungen()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 3617: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the ListViewProperties rows cannot be read for either list, and True
    ''' otherwise. Each menu item's Name holds the Feld value and its Text the caption.
    ''' </summary>
    Private Function buildContextMenues() As Boolean
        Dim aRow As DataRow
        Dim dt As DataTable
        Dim ds As clsMultiDS
        Dim mnu As ToolStripMenuItem

        'Ctx Mandant Spalten-dropdown-menu inital befüllen
        Try
            Try
                Me.ctxMandantSpalten.DropDownItems.Clear()
                ds = New clsMultiDS("Select * from ListViewProperties where Tabelle='Mandant'", "ListViewProperties", hpr5Conn, , , True)
                dt = ds.DataTable("ListViewProperties")
                For Each aRow In dt.Rows
                    mnu = New ToolStripMenuItem
                    mnu.Name = aRow("Feld").ToString
                    mnu.Text = CStr(aRow("Beschriftung"))
                    Me.ctxMandantSpalten.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnu})
                    ' The Mitglied entry is still added but hidden, so it cannot be picked from
                    ' the dropdown.
                    If aRow("Feld") = "Mitglied" Then
                        mnu.Visible = False
                    End If
                Next
            Catch ex As Exception
                ' Only a failure on the mandant columns is reported to the user; a failure on the
                ' person columns returns False without a message.
                MsgBox("Die Datei '" & hpr5Conn.db & "' ist KEINE HPR Datenbank!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Return False
            End Try
            Try
                'Ctx Person Spalten-dropdown-menu inital befüllen
                Me.ctxPersonSpalten.DropDownItems.Clear()
                ds = New clsMultiDS("Select * from ListViewProperties where Tabelle='Person'", "ListViewProperties", hpr5Conn, , , True)
                dt = ds.DataTable("ListViewProperties")
                For Each aRow In dt.Rows
                    mnu = New ToolStripMenuItem
                    mnu.Name = aRow("Feld").ToString
                    mnu.Text = CStr(aRow("Beschriftung"))
                    Me.ctxPersonSpalten.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnu})
                    ' PersNr is hidden in the same way as Mitglied above.
                    If aRow("Feld") = "PersNr" Then
                        mnu.Visible = False
                    End If
                Next
            Catch ex As Exception
                Return False
            End Try
        Catch ex As Exception
        End Try
        Return True
    End Function
    ''' <summary>
    ''' The columns are rebuilt only after the clicked item has been passed to
    ''' toggleColumnVisibility, so the rebuild sees that change.
    ''' </summary>
    Private Sub mnuMandantSpalten_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ctxMandantSpalten.DropDownItemClicked
        toggleColumnVisibility(lstMandanten, sender, e)
        buildLstViewColumns(lstMandanten)
    End Sub
    Private Sub mnuPersonSpalten_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ctxPersonSpalten.DropDownItemClicked
        toggleColumnVisibility(lstPersonen, sender, e)
        buildLstViewColumns(lstPersonen)
    End Sub
    ''' <summary>
    ''' Jumps to the next person whose text in the sort column starts with the typed character,
    ''' ignoring case. The search starts after the focused item and does not wrap around. For
    ''' example, with focus on index 3 and key "m", items from index 4 onward are checked for "M" or
    ''' "m". An empty cell makes Substring throw, and the catch then ends the search silently.
    ''' </summary>
    Private Sub personInListeSuchen(e As System.Windows.Forms.KeyPressEventArgs)
        Dim lst As ListView
        Dim i As Integer
        lst = lstPersonen
        Try
            If lst.FocusedItem Is Nothing Then Exit Sub
            ' A sort column of -1 means no column is sorted, so there is nothing to search by.
            If lstPersonenSortCol > -1 Then
                For i = (lst.FocusedItem.Index + 1) To (lst.Items.Count - 1)
                    If lst.Items.Item(i).SubItems.Item(lstPersonenSortCol).Text.Substring(0, 1).ToUpper = e.KeyChar.ToString.ToUpper Then
                        lst.TopItem = lst.Items.Item(i)
                        lst.TopItem = lst.Items.Item(i)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub lstPersonen_KeyPress(sender As Object, e As KeyPressEventArgs) Handles lstPersonen.KeyPress
        personInListeSuchen(e)
    End Sub
    ''' <summary>
    ''' Remembers the selected person ids in LetztePersonen (ids 12 and 40 give "12;40") and then
    ''' shows the selection. Several selected people open the summary on the info tab, a single one
    ''' opens the person tab, and an empty list clears the person panel with -1.
    ''' </summary>
    Private Sub personAnzeigen()
        Dim anItem As ListViewItem
        Dim ids As New Text.StringBuilder
        Dim showPerId As Long
        For Each anItem In lstPersonen.SelectedItems
            If ids.Length = 0 Then
                ids.Append(anItem.Tag.ToString)
            Else
                ids.Append(";").Append(anItem.Tag.ToString)
            End If
        Next
        My.Settings.LetztePersonen = ids.ToString

        If lstPersonen.SelectedItems.Count > 1 Then
            ' alllowTabControlDeselect is raised only around SelectTab, so the tab can change here
            ' without staying open to other tab changes.
            alllowTabControlDeselect = True
            fillPnlInfo("Person", "")
            listenstatus = "personenanzeigen"
            tabControl1.SelectTab(tabPageInfo)
            alllowTabControlDeselect = False
        Else
            If (tabControl1.SelectedTab.Name <> tabPerson.Name) Then
                alllowTabControlDeselect = True
                tabControl1.SelectTab(tabPerson)
                alllowTabControlDeselect = False
            End If
            If lstPersonen.SelectedItems.Count = 1 Then
                ' With exactly one selected item, the last selected item is the only one.
                showPerId = CLng(lstPersonen.SelectedItems(lstPersonen.SelectedItems.Count - 1).Tag)
                fillPnlPerson(showPerId)
            Else
                If lstPersonen.Items.Count <= 0 Then
                    fillPnlPerson(-1)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skipped while doNothing is set or nothing is selected, so the panel and the commands keep
    ''' their previous state.
    ''' </summary>
    Private Sub showPerson()
        If doNothing = True Then Exit Sub
        If lstPersonen.SelectedItems.Count = 0 Then Exit Sub
        Me.personAnzeigen()
        setBerechtigungen()
    End Sub
    ''' <summary>
    ''' Marks the selected persons for a move. The leading separator is stripped, so ids 5 and 7
    ''' build ";5;7" and store "5;7", and an empty selection stores "".
    ''' </summary>
    Private Sub ctxPersonenAusschneiden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxPersonenAusschneiden.Click
        Dim s As String
        s = ""
        For i As Integer = 0 To Me.lstPersonen.SelectedItems.Count - 1
            s = s & ";" & Me.lstPersonen.SelectedItems(i).Tag.ToString
        Next
        If s.Length = 0 Then
            selectedPersonen = ""
        Else
            selectedPersonen = s.Substring(1)
        End If
        selectedPersonen4move = True
    End Sub
    Private Sub ctxPersonenKopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxPersonenKopieren.Click
        Dim s As String
        s = ""
        For i As Integer = 0 To Me.lstPersonen.SelectedItems.Count - 1
            s = s & ";" & Me.lstPersonen.SelectedItems(i).Tag.ToString
        Next
        If s.Length = 0 Then
            selectedPersonen = ""
        Else
            selectedPersonen = s.Substring(1)
        End If
        ' False marks these ids for copying, as opposed to the move set by the cut handler.
        selectedPersonen4move = False
    End Sub
    ''' <summary>
    ''' Checks whether a personnel number already exists under the given mandant. Single quotes are
    ''' doubled for the SQL literal, so "A'1" becomes "A''1". A non-numeric mandantNr makes CLng
    ''' throw, and any such failure returns True, so callers treat an error as "exists".
    ''' </summary>
    Private Function personExists(ByVal personNr As String, ByVal mandantNr As String) As Boolean
        Dim ds As clsMultiDS
        Dim dt As DataTable
        Try
            ds = New clsMultiDS("Select * from Person where PersNr='" & Replace(personNr, "'", "''") & "' and MID=" & CLng(mandantNr), "Person", hpr5Conn)
            dt = ds.DataTable("Person")
        Catch ex As Exception
            MsgBox("Fehler bei Suchen nach Person " & personNr & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Return True
        End Try
        If dt.Rows.Count > 0 Then Return True
        Return False
    End Function
End Class

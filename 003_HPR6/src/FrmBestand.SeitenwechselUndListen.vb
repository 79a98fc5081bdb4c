' Handles tab switching, list sorting and column setup for the form's lstMandanten and lstPersonen
' lists. The tab-change handler prepares the selected page (focus, default buttons, combo
' contents, fill routines) and then always runs lookForCachingDaten and setBerechtigungen. Both
' lists use the header ImageIndex as sort state: 0 marks ascending, 1 descending and 2 no sort. A
' column click first clears the icons on the other columns, and the sort method then picks the
' direction. The visible columns are a saved string of "Feld,Breite" pairs joined by semicolons:
' the context menu adds or removes entries, and buildLstViewColumns turns the string into headers
' using labels and alignment from the ListViewProperties table.
Imports System.Data.OleDb
Imports HPR6.frmLZBestandFunc
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every tab change. The wait cursor is reset in the Finally block whatever happens.
    ''' Errors from a single page's setup are shown by the inner handler, so caching and permissions
    ''' are still applied afterwards; errors from those two calls are swallowed by the outer
    ''' handler.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabControl1.SelectedIndexChanged


        Try
            ' The page is chosen by comparing the selected tab's Name with each page's Name, so
            ' pages are told apart by control name, not by index.
            Dim tabC As System.Windows.Forms.TabControl = CType(sender, TabControl)
            Dim configName As String

            Cursor = Cursors.WaitCursor

            Try
                ' The page panel is centred before any page-specific work, so controls filled
                ' below are laid out in the centred panel.
                frmBestandFunc.centerActivePanel(tabControl1)

                System.Windows.Forms.Application.DoEvents()
                StatusStripInfo.Text = ""

                tabControl1.Show()
                ' The import/export toolbar is hidden for every page, and only the TabPageImpExp
                ' case shows it again, so it stays visible only on that page.
                toolBarImpExp.Visible = False

                'und nun: abhängig von der Tab-Page jeweils die Objekte füllen
                Select Case tabC.SelectedTab.Name
                    Case tabPerson.Name
                        ' Only the person, client and e-file pages record themselves as the last
                        ' active page; the other pages leave the previous value unchanged.
                        tabLetztesAktivesName = tabPerson.Name

                        System.Windows.Forms.Application.DoEvents()

                        ' On the person page, a visible lock icon puts its tooltip text into the
                        ' status strip, which was cleared just above.
                        If StatusStripLockedIcon.Visible = True Then _
                            StatusStripInfo.Text = StatusStripLockedIcon.ToolTipText

                        Call updatTxtRechnerischOnScreen()


                        Try
                            ' The service-relationship panel is rebuilt from the pension type
                            ' derived from the current text of both combos. A failure here is
                            ' ignored on purpose so the rest of the tab switch still runs.
                            Call buildPnlDienstVerhältnis(frmBestandFunc.getVersorgungsArt(cmbVersorgungsart.Text, cmbPersonenGruppe.Text))
                            resizeGroupboxes()
                        Catch ex As Exception
                            'eventuell tritt ein Fehler auf, wenn das Applications-Table noch nicht existiert, 
                            '- egal
                        End Try


                    Case tabPageLizenz.Name
                        'nein: die gewünschte Reihenfolge der Eingabefelder durch den Endanwender gewünscht
                        If txtLicence.TextLength = 0 Then
                            ' Focus goes to the licence field while it is empty; once a licence is
                            ' entered, focus starts on the user name instead.
                            ActiveControl = txtLicence
                        Else
                            ActiveControl = txtBenutzerName
                        End If

                        Call fillPnlLicence()


                    Case tabPageKennwortVerwaltung.Name
                        '05.12.2011: diese Zeile ändern, damit auch ohne Benutzerkennwort das Passwort geregelt werden kann
                        '29.12.2011: Benutzer-Verwaltung: in eigenen TabPage ausgelagert

                        configName = HPRSettings.datenBankKennWort & ""

                        'Nun: Rechtebehandlung: nach FAgleiter die Eingabe einer Frage: ob das Kennwort geändert werden soll/kann hat anscheinend wenig Sinn.
                        'daher: entfällt das Leerkennwort-Problem

                        If HPRSettings.isBenutzerKennwortAktiv Or Not (GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS) Then
                            'egal was dort steht: setFocus und löschen:
                            txtKennwortBisher.ReadOnly = False
                            ' When user passwords are active, or the connection is not an Access
                            ' server, the old-password field is always editable and focused, and
                            ' all three password boxes are emptied.
                            txtKennwortBisher.Focus()
                            txtKennwortBisher.Text = ""
                            txtNeuesKennwort.Text = ""
                            txtNeuesKennwortBest.Text = ""

                        Else
                            'nur bei ACCESS

                            If configName.Length > 0 Then
                                '20.01.2012: wenn dort ein kennwort eingegeben ist, dann soll es nur frei änderbar sein
                                'wenn dort auch was steht

                                txtKennwortBisher.ReadOnly = False
                                ' Access without user passwords: the old password can only be
                                ' typed when a database password is stored in the settings. With
                                ' none stored, the field is read-only and focus skips to the new
                                ' password.
                                txtKennwortBisher.Focus()
                            Else
                                txtKennwortBisher.ReadOnly = True
                                txtNeuesKennwort.Focus()
                            End If
                            txtKennwortBisher.Text = ""
                            txtNeuesKennwort.Text = ""
                            txtNeuesKennwortBest.Text = ""

                        End If


                        ' Setting AcceptButton and CancelButton makes Enter and Esc trigger this
                        ' page's OK and Cancel buttons.
                        AcceptButton = btnKennwortVerwaltungOk
                        CancelButton = btnKennwortVerwaltungCancel

                    Case tabMandant.Name
                        tabLetztesAktivesName = tabMandant.Name

                    Case TabPageEAkte.Name
                        tabLetztesAktivesName = TabPageEAkte.Name
                        Call fillPnlEakte()

                    Case TabPageEAP.Name
                        Call fillPnlEakteParam()

                    Case TabBenutzerVerwaltung.Name
                        AcceptButton = btnBVAccessOK
                        CancelButton = btnBVAccessCancel

                    Case TabPageSuchen.Name
                        ' Enter on the search page starts the person search.
                        AcceptButton = cmdSuchenPerson

                        'elegante und performante Lösung: prüfen ob Items darin sind
                        If cmbSuchenPerson.Items.Count <> 0 And _
                               cmbSuchenPerson.Items.Contains(sysparFNC.getSysPar("BeschriftungZusatz1", "Zusatzinfo 1")) And _
                               cmbSuchenPerson.Items.Contains(sysparFNC.getSysPar("BeschriftungZusatz2", "Zusatzinfo 2")) Then

                            'alles super
                        Else
                            'eigentlich müßte nur ein neuer Eintrag zu Personatz_1 hinzugenommen werden, versichere ich mich hier mal:

                            cmbSuchenPerson.Items.Clear()
                            ' The search-field lists are rebuilt only when the person list is
                            ' empty or lacks either configurable label, so a label changed in the
                            ' system parameters is picked up here. Index 1 selects "Name" in both
                            ' combos.
                            cmbSuchenPerson.Items.Add("Nummer")
                            cmbSuchenPerson.Items.Add("Name")
                            cmbSuchenPerson.Items.Add(sysparFNC.getSysPar("BeschriftungZusatz1", "Zusatzinfo 1"))
                            cmbSuchenPerson.Items.Add(sysparFNC.getSysPar("BeschriftungZusatz2", "Zusatzinfo 2"))
                            cmbSuchenPerson.Items.Add("Status")
                            cmbSuchenPerson.Items.Add("Hinweis")
                            cmbSuchenPerson.SelectedIndex = 1

                            ' The client search list is reset together with the person list, even
                            ' when only the person labels changed.
                            cmbSuchenMandant.Items.Clear()
                            cmbSuchenMandant.Items.Add("Nummer")
                            cmbSuchenMandant.Items.Add("Name")
                            cmbSuchenMandant.Items.Add("Org-Einheit")
                            cmbSuchenMandant.SelectedIndex = 1

                        End If


                    Case TabPageImpExp.Name
                        toolBarImpExp.Visible = True
                    Case tabPageKennwortEingabe.Name
                        'nein: die gewünschte Reihenfolge der Eingabefelder durch den Endanwender gewünscht
                        ActiveControl = txtKennWort

                        AcceptButton = btnKennwortEingabeOk
                        CancelButton = btnKennwortEingabeAbbruch

                    ' This page is matched by its literal name rather than through a control
                    ' reference like the other cases.
                    Case "tabRTMod"
                        '12.12.2013: NEU in Version D
                        Call fillPnlRTmod()

                End Select
            Catch ex As Exception
                'eventuell tritt ein Fehler auf, wenn das Applications-Table noch nicht existiert, 
                '- egal
                MsgBox("Fehler in Zeile 1352: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            ' Runs after every tab switch, including one whose page setup failed, followed by the
            ' permission update.
            Call lookForCachingDaten()

            Call setBerechtigungen()

        Catch ex As Exception
        Finally
            Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Shows the import/export toolbar docked at the top of ToolStrip1's container and undocks
    ''' ToolStrip1, the same layout used for the e-file toolbar. It then passes ImpExp the labels of
    ''' the two additional-info fields from the system parameters, with defaults when none are set.
    ''' </summary>
    Private Sub fillPnlImpExp()
        Dim beschriftungErstZusatz, beschriftungZweitZusatz As String

        beschriftungErstZusatz = sysparFNC.getSysPar("BeschriftungZusatz1", "Zusatzinformation1")
        beschriftungZweitZusatz = sysparFNC.getSysPar("BeschriftungZusatz2", "Zusatzinformation2")

        toolBarImpExp.Parent = ToolStrip1.Parent
        toolBarImpExp.Visible = True
        toolBarImpExp.Dock = DockStyle.Top
        toolBarImpExp.BringToFront()
        SplitContainer1.BringToFront()

        ToolStrip1.Dock = DockStyle.None

        ImpExp.init(beschriftungErstZusatz, beschriftungZweitZusatz)


    End Sub

    '20.08.2020
    Friend Sub fillPnlEakte()
        ' Static, so it keeps its value for the lifetime of the form. The saved sort order is
        ' therefore applied only on the first fill, and later fills keep whatever order the user
        ' has chosen.
        Static blEakteSortiert As Boolean = True

        ' The e-file grid belongs to one client, so nothing happens unless exactly one client is
        ' selected.
        If lstMandanten.SelectedItems.Count <> 1 Then Exit Sub

        ' Both save buttons start disabled for each new fill.
        tlEakteSave.Enabled = False
        tlEakteSaveRemove.Enabled = False

        ' The grid takes the place of the person list in the same parent: the list is hidden and
        ' the grid fills the space.
        grdEakte.Parent = lstPersonen.Parent
        grdEakte.Visible = True
        lstPersonen.Visible = False
        grdEakte.Dock = DockStyle.Fill

        ' The toolbar is docked into ToolStrip1's container, and ToolStrip1 is undocked so the two
        ' do not stack. Docking lays out from the back: SplitContainer1 in front fills what is left
        ' below the toolbar.
        toolBarEakte.Parent = ToolStrip1.Parent
        toolBarEakte.Visible = True
        toolBarEakte.Dock = DockStyle.Top
        toolBarEakte.BringToFront()
        SplitContainer1.BringToFront()
        ' The whole toolbar follows the e-file save permission.
        toolBarEakte.Enabled = berechtigungEakteSpeichern

        ToolStrip1.Dock = DockStyle.None

        ' Clearing runs before the grid is filled with the e-files of the client whose id is in
        ' txt_mp_MandantId.
        clearEakte("start")
        Eakte.fillGridEakte(grdEakte, txt_mp_MandantId.Text)

        If blEakteSortiert Then
            eaktenSortieren(My.Settings.eAkteSortIndex)
            blEakteSortiert = False
        End If
    End Sub

    Private Sub SplitContainer2_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer2.SplitterMoved
        ' The splitter position is stored only while the form can take focus, meaning it is
        ' visible and enabled. Splitter moves caused while the form is hidden or disabled are not
        ' saved. The tab control is resized each time so it keeps filling the new panel size.
        If CanFocus Then
            My.Settings.SplitterDistance2 = SplitContainer2.SplitterDistance
            resizeTabControl()
        End If

    End Sub

    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        If CanFocus Then
            My.Settings.SplitterDistance1 = SplitContainer1.SplitterDistance
            resizeTabControl()
        End If
    End Sub

    ''' <summary>
    ''' Moves the tab control partly outside its parent so its tab headers and borders are hidden
    ''' and the pages fill the parent. Example: a parent 600 wide and 400 high gives a control at
    ''' (-5, -23) sized 615 by 425. Errors are ignored because this runs from splitter events.
    ''' </summary>
    Private Sub resizeTabControl()
        If tabControl1.Parent Is Nothing Then Exit Sub
        Try


            ' The 23 pixels moved up are made up by the extra 25 added to the height below.
            tabControl1.Top = -23
            tabControl1.Left = -5

            tabControl1.Width = CDbl(tabControl1.Parent.Width.ToString) + 15
            tabControl1.Height = CDbl(tabControl1.Parent.Height.ToString) + 25

            ' Anchoring on all four sides keeps the page filling the parent when the parent is
            ' resized later without a splitter move.
            tabControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

            Call centerActivePanel(tabControl1)


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the client list by one column. The click handler always stores "1" or "2" before
    ''' calling this, and these are cast to SortOrder as Ascending and Descending. Example: stored
    ''' "1", the click turns it into "2", so the sort is Descending, the header gets ImageIndex 1,
    ''' and 2 is saved back.
    ''' </summary>
    Friend Sub mandantenSortieren(ByVal columnIndex As Integer)

        Dim oColHead As ColumnHeader = lstMandanten.Columns(columnIndex)
        Dim mandantSortDirection As SortOrder
        ' Static, so the previously sorted header is remembered between calls and used when no
        ' stored order exists.
        Static LastMandantColHeader As ColumnHeader = Nothing
        ' The column is also recorded in the form field lstMandantenSortCol, separately from the
        ' saved setting.
        lstMandantenSortCol = columnIndex

        ' Toggle the sort order and set the ImageIndex of the ColumnHeader
        '28.05.2023:
        Dim value As String = My.Settings.mandantSortOrder.ToString

        ' With no stored order, the direction comes from the header icons: the same column showing
        ' the ascending icon flips to descending, anything else sorts ascending, and a different
        ' column's old header is reset to no icon.
        If value = "" Then
            If LastMandantColHeader Is Nothing Then
                mandantSortDirection = SortOrder.Ascending
            Else
                If oColHead.Equals(LastMandantColHeader) Then
                    If LastMandantColHeader.ImageIndex = 0 Then
                        mandantSortDirection = SortOrder.Descending
                    Else
                        mandantSortDirection = SortOrder.Ascending
                    End If
                Else
                    LastMandantColHeader.ImageIndex = 2
                    mandantSortDirection = SortOrder.Ascending
                End If
            End If
        Else
            mandantSortDirection = CType(value, SortOrder)
        End If

        LastMandantColHeader = oColHead

        If mandantSortDirection = SortOrder.Ascending Then
            LastMandantColHeader.ImageIndex = 0
        Else
            LastMandantColHeader.ImageIndex = 1
        End If

        ' The comparer gets the column, the direction, the list and the "Mandant" kind. The column
        ' index and direction are then saved in the settings so the next run can restore them.
        lstMandanten.ListViewItemSorter = New ListViewComparer(columnIndex, mandantSortDirection, lstMandanten, "Mandant")

        My.Settings.MandantSortIndex = CShort(columnIndex)
        My.Settings.mandantSortOrder = CInt(mandantSortDirection)

        ' Perform the sort with these new sort options.
        lstMandanten.Sort()
        'aktullen Mandanten auch wieder anzeigen
        If lstMandanten.SelectedItems.Count > 0 Then
            ' After sorting, the list is scrolled so the first selected client stays in view.
            lstMandanten.SelectedItems(0).EnsureVisible()
        End If
    End Sub

    Private Sub lstMandanten_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstMandanten.ColumnClick
        ' The icons on all other columns are cleared before sorting, so only the clicked column
        ' shows a sort arrow.
        removeSortIcon(e.Column, lstMandanten)

        '23.05.2023:
        Dim so As String = My.Settings.mandantSortOrder
        ' The stored order alternates between "1" (ascending) and "2" (descending) on every header
        ' click, even when the user moves to a different column.
        If so = "1" Then
            My.Settings.mandantSortOrder = "2"
        Else
            My.Settings.mandantSortOrder = "1"
        End If

        mandantenSortieren(e.Column)
    End Sub

    Private Sub lstMandanten_ColumnReordered(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles lstMandanten.ColumnReordered

        If e.NewDisplayIndex = 0 Then
            e.Cancel = True
            Beep()
            Exit Sub
        End If
    End Sub
    Private Sub lstMandanten_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lstMandanten.ColumnWidthChanged
        Call frmBestandFunc.columnWidthChanged(lstMandanten, e)
    End Sub

    ''' <summary>
    ''' Sorts the person list purely from header state: the first sort, or a click on a new column,
    ''' sorts ascending; clicking the same column again flips the direction. Example: Name gives
    ''' ascending, Name again gives descending, then Status resets Name's icon to 2 and sorts Status
    ''' ascending. Only the column index is saved, not the direction.
    ''' </summary>
    Private Sub personenSortieren(ByVal columnIndex As Integer)

        Dim oColHead As ColumnHeader = lstPersonen.Columns(columnIndex)
        Dim personenSortDirection As SortOrder
        Static LastPersonenColHeader As ColumnHeader = Nothing
        lstPersonenSortCol = columnIndex
        ' Toggle the sort order and set the ImageIndex of the ColumnHeader
        If LastPersonenColHeader Is Nothing Then
            personenSortDirection = SortOrder.Ascending
        Else
            If oColHead.Equals(LastPersonenColHeader) Then
                If LastPersonenColHeader.ImageIndex = 0 Then
                    personenSortDirection = SortOrder.Descending
                Else
                    personenSortDirection = SortOrder.Ascending
                End If
            Else
                LastPersonenColHeader.ImageIndex = 2
                personenSortDirection = SortOrder.Ascending
            End If
        End If
        LastPersonenColHeader = oColHead
        If personenSortDirection = SortOrder.Ascending Then
            LastPersonenColHeader.ImageIndex = 0
        Else
            LastPersonenColHeader.ImageIndex = 1
        End If

        lstPersonen.ListViewItemSorter = New ListViewComparer(columnIndex, personenSortDirection, lstPersonen, "Person")
        ' Unlike the client list, the direction is not stored, so the next session starts
        ' ascending.
        My.Settings.PersonSortIndex = columnIndex

        ' Perform the sort with these new sort options.
        lstPersonen.Sort()
        'aktullen Mandanten auch wieder anzeigen
        If lstPersonen.SelectedItems.Count > 0 Then
            lstPersonen.SelectedItems(0).EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Sets ImageIndex 2, the no-sort icon, on every column except the one at the given index; the
    ''' sort method then sets the icon of that column.
    ''' </summary>
    Private Sub removeSortIcon(ByVal index As Integer, lst As ListView)
        For Each s As ColumnHeader In lst.Columns
            If s.Index <> index Then s.ImageIndex = 2
        Next
    End Sub

    Private Sub lstPersonen_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstPersonen.ColumnClick
        removeSortIcon(e.Column, lstPersonen)

        personenSortieren(e.Column)
    End Sub

    Private Sub lstPersonen_ColumnReordered(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles lstPersonen.ColumnReordered
        ' Dropping a column into display position 0 is cancelled with a beep, so the first column
        ' stays fixed in place. Reorders to any other position are allowed.
        If e.NewDisplayIndex = 0 Then
            e.Cancel = True
            Beep()
            Exit Sub
        End If
    End Sub

    Private Sub lstPersonen_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lstPersonen.ColumnWidthChanged
        ' Both lists save width changes through the same shared helper.
        Call frmBestandFunc.columnWidthChanged(lstPersonen, e)
    End Sub

    ''' <summary>
    ''' Adds or removes the clicked column in the list's saved "Feld,Breite;..." string. A column
    ''' already present is removed by moving every later entry one slot forward and blanking the
    ''' last slot. Example: "Name,150;Status,80" with Name clicked becomes "Status,80;". A missing
    ''' column is appended with its width from ListViewProperties.
    ''' </summary>
    Private Sub toggleColumnVisibility(ByVal lst As ListView, ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Dim value As Object, lstVwColl() As String, lstVwColl2() As String
        Dim row As DataRow, dt As DataTable
        Dim configString As String

        Dim ctx As ToolStripMenuItem
        Dim toggleFound As Boolean

        Dim fieldname As String

        configString = getListViewCols(lst)

        lstVwColl = configString.Split(";")
        ctx = CType(sender, ToolStripMenuItem)
        toggleFound = False
        ' The menu item's Name has to match the field name used in the saved string and in
        ' ListViewProperties.
        fieldname = e.ClickedItem.Name
        Try
            Dim l As Integer

            For l = 0 To lstVwColl.Length - 1
                lstVwColl2 = lstVwColl(l).Split(",")

                ' Once the field is found, every remaining slot is overwritten by its successor;
                ' slots before the match stay unchanged.
                If lstVwColl2(0) = fieldname Then toggleFound = True

                If toggleFound Then
                    If l < lstVwColl.Length - 1 Then
                        lstVwColl(l) = lstVwColl(l + 1)
                    Else
                        lstVwColl(l) = ""
                    End If
                End If
            Next

            configString = Join(lstVwColl, ";")

            If toggleFound = False Then
                ' nur ein Update auf EIN Datensatz, 
                Dim mdsLstView As New clsMultiDS("Select Breite from ListViewProperties where Feld='" & fieldname & "'",
                            "ListViewProperties", GlobalVars.hpr5Conn, False, Nothing, False)

                '16.06.2011: nein: auf Properties Tabelle zugreifen:
                dt = mdsLstView.DataTable("ListViewProperties")
                ' Assumes the field has a row in ListViewProperties; if there is none, the
                ' exception is caught by the handler below and shown.
                row = dt.Rows(0)

                'Achtung: hier wird im Moment nicht die verschiebung geprüft und berücksichtigt
                'letztes elem abgreifen und +1 zur Summe: beim Mandanten Statistik sollte dies
                'schon berücksichtigt sein

                value = row.Item("Breite")
                ' A null or empty stored width falls back to 200, so a newly shown column always
                ' gets a usable width.
                If IsDBNull(value) Then value = "200"
                If value.ToString.Length = 0 Then value = "200"

                ' With no columns left, the new pair becomes the whole string, so no leading
                ' semicolon is written.
                If configString.Length = 0 Then
                    configString = fieldname & "," & value
                Else
                    configString = configString & ";" & fieldname & "," & value
                End If

            End If

            ' The string is saved first and the list is then refilled, so the refill builds its
            ' columns from the new string.
            HPRSettings.saveListViewsSettings(lst, configString)

            Select Case lst.Name
                Case "lstMandanten"
                    frmBestandFunc.mandantenFillLstVw()
                Case "lstPersonen"
                    ' benötigt die DB-Abfrage um das GridFeld in FillColumns herzustellen
                    Call personenFillLstVw(False, "", False, False)
            End Select

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1664: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    'hier die Kontext-Spaltensipezifizierungen definieren; erfordert bei jedem update eine Code-Änderung hier hinzufügen
    Private Sub personenContextBerechtigungen()
        ' Sets up the person context menu just before it opens: cut, copy, paste and delete depend
        ' on the selection and the permissions, and the column submenu's check marks are synced
        ' with the saved column string.
        Dim configString As String, configStringArray() As String, i, elemAnz As Integer, toggleStringArray() As String

        configString = HPRSettings.getListViewSetting("lstPersonen")
        configStringArray = configString.Split(";")

        If lstPersonen.SelectedItems.Count > 0 Then
            ctxPersonenAusschneiden.Enabled = berechtigungPersonenMove
            ctxPersonenKopieren.Enabled = berechtigungPersonenMove
        Else
            ctxPersonenAusschneiden.Enabled = False
            ctxPersonenKopieren.Enabled = False
        End If

        ' Paste starts disabled and is enabled only when persons are held in selectedPersonen and
        ' exactly one client is selected as the target.
        ctxPersonPersonenEinfügen.Enabled = False

        If selectedPersonen.Length > 0 _
            AndAlso lstMandanten.SelectedItems.Count = 1 Then


            ' selectedPersonen holds entries separated by semicolons, so the number of parts is
            ' the number of persons to paste. Example: two ids joined by ";" give "2 Personen
            ' einfügen".
            elemAnz = selectedPersonen.Split(";").Length
            ctxPersonPersonenEinfügen.Enabled = berechtigungPersonenMove

            If elemAnz = 1 Then
                ctxPersonPersonenEinfügen.Text = "Eine Person einfügen"
            Else
                ctxPersonPersonenEinfügen.Text = elemAnz & " Personen einfügen"
            End If
        End If

        If lstPersonen.SelectedItems.Count = 0 Then
            ctxPersonenDelete.Enabled = False
            ctxPersonenDelete.Text = "Person löschen"
        Else
            ' Delete follows the delete permission, and its text shows the number of selected
            ' persons when more than one is selected.
            ctxPersonenDelete.Enabled = berechtigungDelete
            If lstPersonen.SelectedItems.Count = 1 Then
                ctxPersonenDelete.Text = "Person löschen"
            Else
                ctxPersonenDelete.Text = lstPersonen.SelectedItems.Count & " Personen löschen"
            End If
        End If

        Dim ctx As ToolStripMenuItem
        Try
            ' All column items are unchecked first, so a column removed from the string does not
            ' stay checked.
            For Each ctx In ctxPersonSpalten.DropDownItems
                ctx.Checked = False
            Next

            If configString.Length = 0 Then Exit Sub

            For i = 0 To configStringArray.Length - 1
                toggleStringArray = configStringArray(i).Split(",")
                ' Items are looked up by the field name before the comma; this lookup returns
                ' Nothing for a name with no matching item, so unknown fields are skipped.
                ctx = ctxPersonSpalten.DropDownItems(toggleStringArray(0))
                If Not ctx Is Nothing Then
                    ctx.Checked = True
                End If
            Next

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1744: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try

    End Sub


    Private Sub ContextMenuStripPersonen_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripPersonen.Opening
        Call personenContextBerechtigungen()


        ' The statistics and send items and their separator are shown only for the capture client,
        ' either by the global flag or when the AUTOVersion system parameter is
        ' "Erfassungs-Client".
        Me.ctxPersonStatistiken.Visible = glob_ErfassungsClient Or sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client"
        Me.ctxPersonSenden.Visible = glob_ErfassungsClient Or sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client"
        Me.sepPersonAuto.Visible = glob_ErfassungsClient Or sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client"

    End Sub

    ''' <summary>
    ''' Rebuilds a list's headers from its saved column string, in the saved order. Each column
    ''' takes its label and alignment from the single ListViewProperties row whose Feld matches.
    ''' Lists other than lstMandanten and lstPersonen keep their current columns.
    ''' </summary>
    Private Sub buildLstViewColumns(ByVal lst As ListView)
        Dim lstVwDef As String = HPRSettings.getListViewSetting(lst.Name)
        Dim lstVwDefCol() As String = lstVwDef.Split(";")

        Dim mdsLstView As clsMultiDS, dt As DataTable
        Dim x As DataView

        Dim colHeader As System.Windows.Forms.ColumnHeader
        Dim lstVwDefSpalten() As String

        Dim sqlString As String = ""

        'lstVwDefSpalten(0) ist der Name der Spalte; lstVwDefSpalten(1) die Breite
        Try

            Select Case lst.Name
                Case "lstMandanten"
                    ' sonderbehandlung: wenn ohne vers_G und auto dann die Eingabefelder PLZ; ORt und Straße raus:
                    If (glob_BerechnungsAutomatisierung And glob_ErfassungsClient And sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung") _
                                Or (glob_BerechnungsAutomatisierung And Not glob_ErfassungsClient) Then
                        'die 3 eingabefelder entfernen
                        sqlString = "Select * from ListViewProperties where Tabelle='Mandant' and not Feld='MandantPLZ' and not Feld='MandantOrt' and not Feld='MandantStraße'"

                    Else
                        sqlString = "Select * from ListViewProperties where Tabelle='Mandant'"

                    End If

                Case "lstPersonen"
                    sqlString = "Select * from ListViewProperties where Tabelle='Person'"
                Case Else
                    Exit Sub
            End Select
            ' If the query fails, the message includes the SQL text and the method returns before
            ' the existing columns are cleared.
            mdsLstView = New clsMultiDS(sqlString, "ListViewProperties", GlobalVars.hpr5Conn, False, Nothing, True)
            'nun aber setzen: die Aufstellung wird anschließend nicht mehr geändert

            dt = mdsLstView.DataTable("ListViewProperties")

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1778: " & ex.Message & vbCrLf & "Abfrage: " & sqlString, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Exit Sub
        End Try

        x = dt.DefaultView

        ' The old headers are removed only once the property table has loaded.
        lst.Columns.Clear()

        Dim i As Integer
        '25.01.2015: ist Ok!!
        For i = 0 To lstVwDefCol.Length - 1
            lstVwDefSpalten = lstVwDefCol(i).Split(",")

            ' Entries without a comma, such as blank slots left by toggleColumnVisibility, are
            ' skipped.
            If lstVwDefSpalten.Length > 1 Then
                Try
                    colHeader = New ColumnHeader()

                    colHeader.Name = lstVwDefSpalten(0)

                    Try
                        ' A width that is not a number is ignored, and the header keeps its
                        ' default width.
                        colHeader.Width = CInt(lstVwDefSpalten(1))
                    Catch ex As Exception
                    End Try

                    x.RowFilter = "Feld='" & lstVwDefSpalten(0) & "'"
                    ' A column is added only when exactly one property row matches, so unknown or
                    ' duplicate field names are left out.
                    If x.Count = 1 Then
                        Dim value As Object, value2 As Object

                        value2 = x.Item(0).Item("Beschriftung")

                        If Not IsDBNull(value2) Then colHeader.Text = value2.ToString

                        value = x.Item(0).Item("Ausrichtung")


                        If Not IsDBNull(value) Then
                            ' Alignment accepts German or English words in any letter case; other
                            ' values leave the default alignment.
                            Select Case value.ToString.ToLower
                                Case "rechts", "right"
                                    colHeader.TextAlign = HorizontalAlignment.Right
                                Case "links", "left"
                                    colHeader.TextAlign = HorizontalAlignment.Left
                                Case "mitte", "center"
                                    colHeader.TextAlign = HorizontalAlignment.Center
                            End Select
                        End If

                        lst.Columns.Add(colHeader)

                    End If

                Catch ex As Exception
                    ' A failure on one column is reported and the loop goes on with the next
                    ' entry.
                    MsgBox("Fehler in Zeile 1826: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try


            End If
        Next

    End Sub


End Class

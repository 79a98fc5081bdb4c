' Handles the main form's tab switching, the sizing of its split panes and tab control, and the
' column setup, sorting and context menu of the Mandanten and Personen list views. Column layouts
' are kept as a string of "Feld,Breite" entries joined by semicolons. toggleColumnVisibility edits
' and saves that string, personenContextBerechtigungen reads it to tick the column menu, and
' buildLstViewColumns turns it into headers with captions and alignment from the
' ListViewProperties table. Sorting keeps the last sorted column of each list in a Static variable
' and shows the direction through header image indexes: 0 for ascending, 1 for descending and 2
' for none. My.Settings holds the sort column of each list and, for Mandanten, the sort order. The
' e-file and import/export panels are shown by moving their toolbars into ToolStrip1's parent and
' undocking ToolStrip1.
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Windows.Forms

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on each tab change. It prepares the chosen page (focus, default buttons, panel
    ''' contents) inside an inner Try that reports errors, then calls lookForCachingDaten,
    ''' setBerechtigungen and API.ladeDaten. The outer Try swallows errors from those calls, and its
    ''' Finally restores the cursor that is set to WaitCursor below.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbcRG.SelectedIndexChanged
        Try
            Dim tb As TabControl = CType(sender, TabControl)
            Dim kw As String
            Dim parentName As String
            Me.Cursor = Cursors.WaitCursor
            Try
                Call frmBestandFunc.centerActivePanel(tbcRG)
                Application.DoEvents()
                StatusStripInfo.Text = ""
                tbcRG.Show()
                ' The import/export toolbar is hidden here for whichever tab was chosen and is
                ' shown again only in the TabPageImpExp case.
                toolBarImpExp.Visible = False

                parentName = tb.SelectedTab.Name
                Select Case parentName
                    Case tabPersonenDaten.Name
                        ' Only the person, Mandant and e-file tabs are recorded as the last active
                        ' tab; the other tabs leave tabLetztesAktivesName unchanged.
                        tabLetztesAktivesName = tabPersonenDaten.Name
                        Application.DoEvents()
                        If StatusStripLockedIcon.Visible Then
                            StatusStripInfo.Text = StatusStripLockedIcon.ToolTipText
                        End If

                        Call updatTxtRechnerischOnScreen()

                    Case tabPageLizenz.Name
                        ' An empty licence box gets focus first; once a key has been entered,
                        ' focus goes to the user name instead.
                        If txtLicence.TextLength = 0 Then
                            ActiveControl = txtLicence
                        Else
                            ActiveControl = txtBenutzerName
                        End If
                        fillPnlLicence()
                    Case tabPageKennwortVerwaltung.Name
                        ' Appending an empty string turns Nothing into "", so the Length test
                        ' below cannot fail when no database password is set.
                        kw = HPRSettings.datenBankKennWort & ""
                        ' With user passwords active, or on a server other than Access, the old
                        ' password must be typed. On Access without user passwords, the
                        ' old-password box becomes read-only when the database password is empty,
                        ' and focus goes straight to the new password.
                        If HPRSettings.isBenutzerKennwortAktiv Or hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
                            txtKennwortBisher.ReadOnly = False
                            txtKennwortBisher.Focus()
                            txtKennwortBisher.Text = ""
                            txtNeuesKennwort.Text = ""
                            txtNeuesKennwortBest.Text = ""
                        Else
                            If kw.Length > 0 Then
                                txtKennwortBisher.ReadOnly = False
                                txtKennwortBisher.Focus()
                            Else
                                txtKennwortBisher.ReadOnly = True
                                txtNeuesKennwort.Focus()
                            End If
                            txtKennwortBisher.Text = ""
                            txtNeuesKennwort.Text = ""
                            txtNeuesKennwortBest.Text = ""
                        End If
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
                        AcceptButton = cmdSuchenPerson
                        ' The search combos are rebuilt when they are empty, or when either
                        ' configured caption for the extra info fields is no longer among the
                        ' items, e.g. after the BeschriftungZusatz1 setting changed. Index 1
                        ' selects "Name" in both combos.
                        If cmbSuchenPerson.Items.Count = 0 Or _
                                (Not cmbSuchenPerson.Items.Contains(sysparFNC.getSysPar("BeschriftungZusatz1", "Zusatzinfo 1")) Or _
                                 Not cmbSuchenPerson.Items.Contains(sysparFNC.getSysPar("BeschriftungZusatz2", "Zusatzinfo 2"))) Then
                            cmbSuchenPerson.Items.Clear()
                            cmbSuchenPerson.Items.Add("Nummer")
                            cmbSuchenPerson.Items.Add("Name")
                            cmbSuchenPerson.Items.Add(sysparFNC.getSysPar("BeschriftungZusatz1", "Zusatzinfo 1"))
                            cmbSuchenPerson.Items.Add(sysparFNC.getSysPar("BeschriftungZusatz2", "Zusatzinfo 2"))
                            cmbSuchenPerson.Items.Add("Status")
                            cmbSuchenPerson.Items.Add("Hinweis")
                            cmbSuchenPerson.SelectedIndex = 1
                            cmbSuchenMandant.Items.Clear()
                            cmbSuchenMandant.Items.Add("Nummer")
                            cmbSuchenMandant.Items.Add("Name")
                            cmbSuchenMandant.Items.Add("Org-Einheit")
                            cmbSuchenMandant.SelectedIndex = 1
                        End If
                    Case TabPageImpExp.Name
                        toolBarImpExp.Visible = True
                    Case tabPageKennwortEingabe.Name
                        ActiveControl = txtKennWort
                        AcceptButton = btnKennwortEingabeOk
                        CancelButton = btnKennwortEingabeAbbruch
                    ' This page is matched by its literal name instead of a control reference.
                    Case "tabRTMod"
                        Call fillPnlRTmod()
                End Select

            Catch ex As Exception
                MsgBox("Fehler in Zeile 1352: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

            ' These calls run after the page setup even when that setup raised an error, because
            ' the inner Catch only reports the error.
            Call lookForCachingDaten()
            Call setBerechtigungen()

            Call API.ladeDaten()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shows the import/export toolbar in place of ToolStrip1 by giving it ToolStrip1's parent,
    ''' docking it on top and undocking ToolStrip1. It then passes the captions configured for the
    ''' two extra info fields, with fixed defaults, to ImpExp.init.
    ''' </summary>
    Private Sub fillPnlImpExp()
        Dim beschriftungZus1 As String = sysparFNC.getSysPar("BeschriftungZusatz1", "Zusatzinformation1")
        Dim beschriftungZus2 As String = sysparFNC.getSysPar("BeschriftungZusatz2", "Zusatzinformation2")
        toolBarImpExp.Parent = ToolStrip1.Parent
        toolBarImpExp.Visible = True
        toolBarImpExp.Dock = DockStyle.Top
        toolBarImpExp.BringToFront()
        ToolStrip1.Dock = DockStyle.None

        ImpExp.init(beschriftungZus1, beschriftungZus2)
    End Sub

    ''' <summary>
    ''' Zeigt das Panel mit der Eakte an. Die ausgewählte(n) Person(en müssen bereits bekannt sein
    ''' </summary>
    Friend Sub fillPnlEakte()
        ' Static, so the saved e-file sort is applied only on the first call that passes the
        ' selection check; later calls keep the sort the user chose since then.
        Static Dim first As Boolean = True

        ' The e-file grid is filled for one Mandant, whose id is read from txt_mp_MandantId, so
        ' nothing happens unless exactly one Mandant is selected.
        If lstMandanten.SelectedItems.Count <> 1 Then
            Exit Sub
        End If

        ' Both save buttons start disabled each time the panel is shown.
        tlEakteSave.Enabled = False
        tlEakteSaveRemove.Enabled = False
        ' The grid takes the place of the person list: it moves into the same parent and fills it,
        ' and the person list is hidden.
        grdEakte.Parent = lstPersonen.Parent
        grdEakte.Visible = True
        lstPersonen.Visible = False
        grdEakte.Dock = DockStyle.Fill

        toolBarEakte.Parent = ToolStrip1.Parent
        toolBarEakte.Visible = True
        toolBarEakte.Dock = DockStyle.Top
        toolBarEakte.BringToFront()
        ' The toolbar is always made visible but is enabled only when berechtigungEakteSpeichern
        ' is set.
        toolBarEakte.Enabled = HPRSettings.berechtigungEakteSpeichern
        ToolStrip1.Dock = DockStyle.None

        Call clearEakte("start")
        Eakte.fillGridEakte(grdEakte, txt_mp_MandantId.Text)
        If first Then
            Call eaktenSortieren(My.Settings.eAkteSortIndex)
            first = False
        End If
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub SplitContainer2_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer2.SplitterMoved
        ' CanFocus is false while the form is hidden or disabled, so splitter moves at such times
        ' are neither stored nor followed by a resize.
        If Not Me.CanFocus Then Exit Sub
        My.Settings.SplitterDistance2 = SplitContainer2.SplitterDistance
        Call resizeTabControl()
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        If Not Me.CanFocus Then Exit Sub
        My.Settings.SplitterDistance1 = SplitContainer1.SplitterDistance
        Call resizeTabControl()
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub SplitContainer3_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer3.SplitterMoved
        If Not Me.CanFocus Then Exit Sub
        My.Settings.splitterdistance3 = SplitContainer3.SplitterDistance

        Call resizeTabControl()
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub resizeTabControl()
        ' There is nothing to size against while the tab control has no parent.
        If tbcRG.Parent Is Nothing Then Exit Sub
        Try
            ' The control starts 23 pixels above and 5 pixels left of its parent's origin and is
            ' made 15 pixels wider and 25 taller, so it overlaps the parent on every side. For a
            ' 600 by 400 parent it becomes 615 by 425. The addition converts the ToString result
            ' back to a number.
            tbcRG.Top = -23
            tbcRG.Left = -5
            tbcRG.Width = tbcRG.Parent.Width.ToString + 15
            tbcRG.Height = tbcRG.Parent.Height.ToString + 25
            tbcRG.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            Call frmBestandFunc.centerActivePanel(tbcRG)
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Friend Sub mandantenSortieren(ByVal columnIndex As Integer)
        ' Sorts lstMandanten by the given column. If My.Settings.mandantSortOrder holds a value,
        ' that order is used as is. Only when the setting is empty does the direction come from
        ' toggling against the previous column's icon. Column and order are written back to
        ' My.Settings, so a later call repeats them.
        Dim new_sort_column As ColumnHeader = lstMandanten.Columns(columnIndex)
        Static Dim old_sort_column As ColumnHeader

        lstMandantenSortCol = columnIndex
        ' SortOrder values are None 0, Ascending 1 and Descending 2, so a stored "1" sorts
        ' ascending and "2" sorts descending.
        Dim so As String = My.Settings.mandantSortOrder.ToString
        Dim sort_order As SortOrder
        If so = "" Then
            If old_sort_column Is Nothing Then
                ' No previous column. Sort ascending.
                sort_order = SortOrder.Ascending
            Else
                ' See if this is the same column.
                If new_sort_column.Equals(old_sort_column) Then
                    ' Same column. Switch the sort order.
                    If old_sort_column.ImageIndex = 0 Then
                        sort_order = SortOrder.Descending
                    Else
                        sort_order = SortOrder.Ascending
                    End If
                Else
                    ' New column. Sort ascending.
                    old_sort_column.ImageIndex = 2
                    sort_order = SortOrder.Ascending
                End If
            End If
        Else
            sort_order = CType(so, SortOrder)
        End If

        ' Display the new sort order.
        old_sort_column = new_sort_column
        If sort_order = SortOrder.Ascending Then
            ' The toggle branches above read these indexes back to choose the next direction.
            old_sort_column.ImageIndex = 0
        Else
            old_sort_column.ImageIndex = 1
        End If

        ' Create a comparer.
        lstMandanten.ListViewItemSorter = New ListViewComparer(columnIndex, sort_order, lstMandanten, "Mandant")
        My.Settings.MandantSortIndex = CShort(columnIndex)
        My.Settings.mandantSortOrder = CInt(sort_order)
        ' Sort.
        lstMandanten.Sort()

        ' After sorting, the first selected item is scrolled into view so the selection does not
        ' drop off screen.
        If lstMandanten.SelectedItems.Count > 0 Then
            lstMandanten.SelectedItems(0).EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub lstMandanten_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstMandanten.ColumnClick
        ' Clears the icons of the other columns, then flips the stored order between "1" and "2"
        ' before sorting. The setting is therefore never empty at this point, so
        ' mandantenSortieren uses it directly. For example, a stored "1" becomes "2", and the list
        ' sorts descending with image 1 on the clicked column.
        Call removeSortIcon(e.Column, lstMandanten)
        If My.Settings.mandantSortOrder = "1" Then
            My.Settings.mandantSortOrder = "2"
        Else
            My.Settings.mandantSortOrder = "1"
        End If
        Call mandantenSortieren(e.Column)
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub lstMandanten_ColumnReordered(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles lstMandanten.ColumnReordered
        ' No column may be dropped into display position 0; such a drag is cancelled with a beep.
        If e.NewDisplayIndex = 0 Then
            e.Cancel = True
            Beep()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub lstMandanten_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lstMandanten.ColumnWidthChanged
        Call frmBestandFunc.columnWidthChanged(lstMandanten, e)
    End Sub

    Private Sub personenSortieren(ByVal columnIndex As Integer)
        ' Unlike the Mandant list, the direction here depends only on the previous column held in
        ' the Static variable. Clicking the same column flips ascending (image 0) to descending
        ' and back. Clicking another column resets the old icon to 2 and sorts ascending. Only the
        ' column index is saved to My.Settings.
        Dim new_sort_column As ColumnHeader = lstPersonen.Columns(columnIndex)
        Static Dim old_sort_column As ColumnHeader

        lstPersonenSortCol = columnIndex

        Dim sort_order As SortOrder
        If old_sort_column Is Nothing Then
            ' No previous column. Sort ascending.
            sort_order = SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sort_column.Equals(old_sort_column) Then
                ' Same column. Switch the sort order.
                If old_sort_column.ImageIndex = 0 Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                old_sort_column.ImageIndex = 2
                sort_order = SortOrder.Ascending
            End If
        End If

        ' Display the new sort order.
        old_sort_column = new_sort_column
        If sort_order = SortOrder.Ascending Then
            old_sort_column.ImageIndex = 0
        Else
            old_sort_column.ImageIndex = 1
        End If

        ' Create a comparer.
        lstPersonen.ListViewItemSorter = New ListViewComparer(columnIndex, sort_order, lstPersonen, "Person")
        My.Settings.PersonSortIndex = columnIndex

        ' Sort.
        lstPersonen.Sort()
        If lstPersonen.SelectedItems.Count > 0 Then lstPersonen.SelectedItems(0).EnsureVisible()
    End Sub

    Private Sub removeSortIcon(ByVal index As Integer, ByVal lst As ListView)
        ' Sets image 2, the no-sort icon, on every column except the one at index, so only the
        ' clicked column can keep a direction icon.
        Dim hdr As ColumnHeader
        For Each hdr In lst.Columns
            If hdr.Index <> index Then
                hdr.ImageIndex = 2
            End If
        Next
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub lstPersonen_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstPersonen.ColumnClick
        Call removeSortIcon(e.Column, lstPersonen)

        Call personenSortieren(e.Column)
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub lstPersonen_ColumnReordered(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles lstPersonen.ColumnReordered
        If e.NewDisplayIndex = 0 Then
            e.Cancel = True
            Beep()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' intern
    ''' </summary>
    Private Sub lstPersonen_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lstPersonen.ColumnWidthChanged
        Call frmBestandFunc.columnWidthChanged(lstPersonen, e)
    End Sub

    Private Sub toggleColumnVisibility(ByVal lst As ListView, ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        ' The layout string of lst is changed only when the sending menu item is not checked. In
        ' that case the field named by the clicked item is removed if present and appended
        ' otherwise. In every case the string is saved and the list is refilled.
        Dim ctlSpalte As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim gelöscht As Boolean = False
        Dim Name As String = e.ClickedItem.Name
        Dim feldeigenschaftstr As String = getListViewCols(lst)
        Dim feldeigenschaften() As String
        Dim feldattribute() As String
        Dim breite As Object
        Dim i As Integer

        feldeigenschaften = feldeigenschaftstr.Split(CType(";", Char))
        Try
            If Not ctlSpalte.Checked Then
                ' Once the matching entry is found, it and each later entry are overwritten by
                ' their successor, and the last entry becomes empty. For example, removing B from
                ' "A,100;B,80;C,50" gives "A,100;C,50;". The empty tail is skipped by
                ' buildLstViewColumns because it has no width part.
                For i = 0 To feldeigenschaften.Length - 1

                    feldattribute = CStr(feldeigenschaften(i)).Split(CType(",", Char))

                    If CStr(feldattribute(0)) = Name Then gelöscht = True
                    If gelöscht Then
                        If i < feldeigenschaften.Length - 1 Then
                            feldeigenschaften(i) = feldeigenschaften(i + 1)
                        Else
                            feldeigenschaften(i) = ""
                        End If
                    End If
                Next
                feldeigenschaftstr = Join(feldeigenschaften, ";")
                ' A field not yet in the layout is appended with its stored width from
                ' ListViewProperties, or with 200 when that width is null or empty. A field with
                ' no row there raises an exception on Rows(0), which the Catch below reports.
                If Not gelöscht Then
                    ' Single quotes in the field name are doubled so the name stays one SQL string
                    ' literal.
                    Dim dsp As New clsMultiDS("Select Breite from ListViewProperties where Feld='" & Name.Replace("'", "''") & "'", "ListViewProperties", hpr5Conn, False, Nothing, False)
                    Dim dt As DataTable = dsp.DataTable("ListViewProperties")
                    Dim drow As DataRow = dt.Rows(0)
                    breite = drow("Breite")
                    If IsDBNull(breite) Then breite = "200"
                    If breite.ToString.Length = 0 Then breite = "200"
                    If feldeigenschaftstr.Length = 0 Then
                        feldeigenschaftstr = Name & "," & breite
                    Else
                        feldeigenschaftstr = feldeigenschaftstr & ";" & Name & "," & breite
                    End If
                End If
            End If
            Call saveListViewsSettings(lst, feldeigenschaftstr)
            ' The list is rebuilt from the saved layout, so the change shows at once.
            Select Case lst.Name
                Case "lstMandanten"
                    Call frmBestandFunc.mandantenFillLstVw()
                Case "lstPersonen"
                    Call personenFillLstVw(False, "", False, False)
            End Select
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1664: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the person context menu each time it opens. Cut, copy and delete follow the
    ''' selection and the user's rights. Paste needs a non-empty selectedPersonen and exactly one
    ''' selected Mandant. The column submenu is ticked from the saved layout.
    ''' </summary>
    Private Sub personenContextBerechtigungen()
        Dim i As Integer
        Dim feldeigenschaftstr As String = HPRSettings.getListViewSetting("lstPersonen")
        Dim feldeigenschaften() As String = feldeigenschaftstr.Split(CType(";", Char))
        Dim feldattribute() As String
        Dim activ As Boolean
        Dim ctlSpalte As ToolStripMenuItem
        Dim anz As Integer

        If lstPersonen.SelectedItems.Count > 0 Then
            ctxPersonenAusschneiden.Enabled = berechtigungPersonenMove
            ctxPersonenKopieren.Enabled = berechtigungPersonenMove
        Else
            ctxPersonenAusschneiden.Enabled = False
            ctxPersonenKopieren.Enabled = False
        End If

        ctxPersonPersonenEinfügen.Enabled = False
        If selectedPersonen.Length > 0 AndAlso lstMandanten.SelectedItems.Count = 1 Then
            ' selectedPersonen holds entries joined by semicolons, so "4;9;12" counts as 3 and
            ' produces the label "3 Personen einfügen".
            anz = selectedPersonen.Split(CType(";", Char)).Length
            ctxPersonPersonenEinfügen.Enabled = berechtigungPersonenMove
            If anz = 1 Then
                ctxPersonPersonenEinfügen.Text = "Eine Person einfügen"
            Else
                ctxPersonPersonenEinfügen.Text = CStr(anz) & " Personen einfügen"
            End If
        End If

        If lstPersonen.SelectedItems.Count = 0 Then
            ctxPersonenDelete.Enabled = False
            ctxPersonenDelete.Text = "Person löschen"
        Else
            ctxPersonenDelete.Enabled = berechtigungDelete
            If lstPersonen.SelectedItems.Count = 1 Then
                ctxPersonenDelete.Text = "Person löschen"
            Else
                ctxPersonenDelete.Text = CStr(lstPersonen.SelectedItems.Count) & " Personen löschen"
            End If
        End If

        Try
            ' All column entries are unticked first, so a field missing from the layout shows
            ' unchecked; an empty layout exits here with nothing ticked.
            For Each ctlSpalte In ctxPersonSpalten.DropDownItems
                ctlSpalte.Checked = False
            Next

            If feldeigenschaftstr.Length = 0 Then Exit Sub
            For i = 0 To feldeigenschaften.Length - 1
                feldattribute = CStr(feldeigenschaften(i)).Split(CChar(","))
                ' Looking up a drop-down item by a name that does not exist returns Nothing, so
                ' layout fields without a menu entry are skipped.
                ctlSpalte = CType(ctxPersonSpalten.DropDownItems(feldattribute(0)), ToolStripMenuItem)
                If Not ctlSpalte Is Nothing Then
                    ctlSpalte.Checked = True
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1744: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub ContextMenuStripPersonen_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripPersonen.Opening
        Call personenContextBerechtigungen()
    End Sub

    ''' <summary>
    ''' Rebuilds the columns of lst from its saved layout. Each "Feld,Breite" entry becomes a header
    ''' in the stored order, with caption and alignment taken from the ListViewProperties row of the
    ''' same field.
    ''' </summary>
    Private Sub buildLstViewColumns(ByVal lst As ListView)
        Dim hdr As ColumnHeader
        Dim breite As Object
        Dim Ausrichtung As Object
        Dim Titel As Object
        Dim feldeigenschaftstr As String = getListViewSetting(lst.Name)
        Dim feldeigenschaften() As String = feldeigenschaftstr.Split(CType(";", Char))
        Dim feldattribute() As String
        Dim dsp As clsMultiDS
        Dim dt As DataTable
        Dim i As Integer
        Dim dv As DataView
        Dim SQL As String = ""
        Try
            ' Only the two known list views are handled; for any other name the columns stay
            ' untouched. Existing columns are cleared only after the query succeeded, so a failed
            ' query keeps the current headers.
            Select Case lst.Name
                Case "lstMandanten"
                    SQL = "Select * from ListViewProperties where Tabelle='Mandant'"
                Case "lstPersonen"
                    SQL = "Select * from ListViewProperties where Tabelle='Person'"
                Case Else
                    Exit Sub
            End Select
            dsp = New clsMultiDS(SQL, "ListViewProperties", hpr5Conn, False, Nothing, True)
            dt = dsp.DataTable("ListViewProperties")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1778: " & ex.Message & vbNewLine & "Abfrage: " & SQL, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Exit Sub
        End Try
        dv = dt.DefaultView
        lst.Columns.Clear()
        For i = 0 To feldeigenschaften.Length - 1
            feldattribute = CStr(feldeigenschaften(i)).Split(CType(",", Char))
            ' Entries without a width part, such as the empty one left by a column removal, are
            ' skipped.
            If feldattribute.Length > 1 Then
                Try
                    hdr = New ColumnHeader
                    hdr.Name = feldattribute(0)
                    ' A width that is not a number leaves the header at its default width.
                    Try
                        hdr.Width = CInt(feldattribute(1))
                    Catch ex As Exception
                    End Try
                    ' Caption and alignment are applied only when exactly one property row matches
                    ' the field; otherwise the header keeps its default caption and alignment.
                    dv.RowFilter = "Feld='" & feldattribute(0) & "'"
                    If dv.Count = 1 Then
                        Titel = dv(0).Item("Beschriftung")
                        If Not IsDBNull(Titel) Then
                            hdr.Text = Titel.ToString
                        End If
                        Ausrichtung = dv(0).Item("Ausrichtung")
                        If Not IsDBNull(Ausrichtung) Then
                            ' Alignment words are matched case-insensitively in German or English;
                            ' any other value keeps the default alignment.
                            Select Case Ausrichtung.ToString.ToLower
                                Case "rechts", "right"
                                    hdr.TextAlign = HorizontalAlignment.Right
                                Case "links", "left"
                                    hdr.TextAlign = HorizontalAlignment.Left
                                Case "mitte", "center"
                                    hdr.TextAlign = HorizontalAlignment.Center
                            End Select
                        End If
                    End If
                    lst.Columns.Add(hdr)
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 1826: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try
            End If
        Next
    End Sub

End Class

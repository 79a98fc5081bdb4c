' Manages the Mandanten list on this form and the person list that depends on it. Opening the
' Mandanten context menu runs mandantenContextBerechtigungen, which sets each command from the
' selection, the pending selectedPersonen list and the HPRSettings permissions, then ticks the
' column menu items from the stored "lstMandanten" layout. mandantAnzeigen reloads persons through
' personenFillLstVw, saves the selection to My.Settings and shows either the Mandant panel or the
' info tab. personenFillLstVw builds the SQL from getSelektierteMAndanten and adds each row
' through addPersonenLstvItem, which also records person id to MID in colPID2MID. Both lists use a
' stored layout: entries separated by semicolons, each with the column name as its first
' comma-separated field.
Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region "Kontextmenue"
    ''' <summary>
    ''' Handles ContextMenuStrip.Opening. 
    ''' </summary>
    Private Sub mandantenContextBerechtigungen()
        ' Sets the enabled state and text of the Mandanten menu commands for the current
        ' selection, then mirrors the stored column layout in the check marks of
        ' ctxMandantSpalten.
        Dim i As Integer
        Dim aSpalten() As String
        Dim aColInfo() As String
        Dim tsmnItem As ToolStripMenuItem
        Dim s As String = HPRSettings.getListViewSetting("lstMandanten")

        aSpalten = s.Split(";")
        ' "New" needs a current Mandant id in the detail field, and then also the permission.
        If txt_mp_MandantId.TextLength = 0 Then
            ctxMandantNeu.Enabled = False
        Else
            ctxMandantNeu.Enabled = HPRSettings.berechtigungNeu
        End If
        ' Both insert commands start disabled and are enabled only when persons are pending and
        ' exactly one Mandant is selected.
        Me.mnuMandantPersonenInsert.Enabled = False
        ctxMandantPersonenEinfügen.Enabled = False
        If selectedPersonen.Length > 0 Then
            If lstMandanten.SelectedItems.Count = 1 Then
                Dim anzPersonen As Integer
                ' The count is the number of semicolon-separated ids, e.g. "12;15;20" gives 3 and
                ' the text "3 Personen einfügen".
                anzPersonen = selectedPersonen.Split(";").Length
                ctxMandantPersonenEinfügen.Enabled = HPRSettings.berechtigungPersonenMove
                Me.mnuMandantPersonenInsert.Enabled = HPRSettings.berechtigungPersonenMove
                If anzPersonen = 1 Then
                    ctxMandantPersonenEinfügen.Text = "Eine Person einfügen"
                Else
                    ctxMandantPersonenEinfügen.Text = anzPersonen & " Personen einfügen"
                End If
                Me.mnuMandantPersonenInsert.Text = Me.ctxMandantPersonenEinfügen.Text
            End If
        End If
        ' The delete text follows the selection count, e.g. three selected Mandanten give "3
        ' Mandanten löschen".
        If lstMandanten.SelectedItems.Count = 0 Then
            Me.ctxMandantenDelete.Enabled = False
        Else
            Me.ctxMandantenDelete.Enabled = HPRSettings.berechtigungDelete
            If lstMandanten.SelectedItems.Count = 1 Then
                Me.ctxMandantenDelete.Text = "Mandant löschen"

            Else
                Me.ctxMandantenDelete.Text = lstMandanten.SelectedItems.Count & " Mandanten löschen"
            End If
        End If
        Try
            ' All checks are cleared first, so a column missing from the setting shows unchecked
            ' and an empty setting leaves every item unchecked.
            For Each tsmnItem In Me.ctxMandantSpalten.DropDownItems
                tsmnItem.Checked = False
            Next
            If s.Length = 0 Then Exit Sub
            For i = 0 To aSpalten.Length - 1
                aColInfo = aSpalten(i).Split(",")
                ' The string indexer looks up the menu item by its Name and returns Nothing when
                ' there is none, so unknown column names are skipped.
                tsmnItem = Me.ctxMandantSpalten.DropDownItems(aColInfo(0))
                If tsmnItem IsNot Nothing Then
                    tsmnItem.Checked = True
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1897: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub ContextMenuStripMandanten_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripMandanten.Opening
        mandantenContextBerechtigungen()
    End Sub

    Private Sub btnDatabasesResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        buildStartScreen()
    End Sub

    Private Sub btnDatabasesCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        abbrechen()
    End Sub

#Region "listenstatus"

    ''' <summary>
    ''' Fills lstPersonen for the selected Mandanten. showReallyAll drops the MID restriction,
    ''' showAll drops the row cap, and where is appended verbatim after the condition, so it must
    ''' begin with a space and a continuation such as AND or ORDER BY.
    ''' </summary>
    Private Sub personenFillLstVw(ByVal showAll As Boolean, Optional ByVal where As String = "", Optional ByVal sucheAktiv As Boolean = False, Optional ByVal showReallyAll As Boolean = False)
        Dim sql As String = ""
        ' Row cap used when neither show flag is set.
        Dim anzGelesen As Integer = 1500
        Dim alterSortierer As System.Collections.IComparer = Nothing
        Dim ds As clsMultiDS
        Dim aPersCols() As String
        Try
            If sucheAktiv Then
                ' A red search button marks that the list is currently filtered by a search.
                cmdPersonenSuchen.BackColor = Color.Red
            Else
                cmdPersonenSuchen.BackColor = SystemColors.Control
            End If
            Dim s As String = HPRSettings.getListViewSetting("lstPersonen")

            aPersCols = s.Split(";")
            Dim sqlcols As String = ""
            ' Static, so it keeps the last non-empty selection SQL between calls of this method.
            Static listenGruppeStatic As String = ""
            pnlMandantInfo.Visible = False
            lblMandantInfo.Text = ""
            ' An empty selection clears the list and ends the fill, even when showReallyAll is
            ' set.
            sql = getSelektierteMAndanten()

            If sql.Length = 0 Then
                lstPersonen.Items.Clear()
                Exit Sub
            Else
                listenGruppeStatic = sql
            End If
            ' Without configured columns the method exits before clearing, so the existing items
            ' stay.
            If lstPersonen.Columns.Count = 0 Then
                Exit Sub
            End If

            Try
                lstPersonen.Visible = True
                lstPersonen.Items.Clear()
                Dim tbl As DataTable
                Try
                    If showReallyAll Then
                        sqlcols = "select PersNr,Name,Status,Datum,Fehlertext,Id,mid,Personengruppe,Bemerkungen from Person where 1=1" & where
                    ElseIf showAll Then
                        sqlcols = "select PersNr,Name,Status,Datum,Fehlertext,Id,mid,Personengruppe,Bemerkungen from Person where MID in (" & sql & ")" & where
                    Else
                        sqlcols = "select top " & anzGelesen & " PersNr,Name,Status,Datum,Fehlertext,Id,mid,Personengruppe,Bemerkungen from Person where MID in (" & sql & ")" & where
                    End If
                    ds = New clsMultiDS(sqlcols, "Person", hpr5Conn, False, , True)
                    tbl = ds.DataTable("Person")
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 2012: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    Exit Sub
                End Try
                Dim row As DataRow
                ' Rebuilt on every load, so the map holds only the persons loaded now.
                colPID2MID = New Microsoft.VisualBasic.Collection
                ' The sorter is detached while items are added so the list is not sorted on each
                ' add; the Finally block puts it back even after an error.
                alterSortierer = Me.lstPersonen.ListViewItemSorter
                lstPersonen.ListViewItemSorter = Nothing
                For Each row In tbl.Rows
                    addPersonenLstvItem(aPersCols, row)
                Next
                If Not showAll AndAlso Not showReallyAll Then
                    ' Reaching the cap means more rows may exist. The total counts the persons of
                    ' the selected clients that match where, e.g. "1500 Personen von 4200 werden
                    ' angezeigt". A failing count query only leaves the label hidden.
                    If tbl.Rows.Count >= anzGelesen Then
                        Try
                            ' The ORDER BY part of where is cut off because a COUNT query cannot
                            ' be ordered, e.g. " AND Status='A' ORDER BY Name" leaves " AND
                            ' Status='A' ".
                            Me.lblMandantInfo.Text = anzGelesen & " Personen von " & hpr5Conn.CallSQL("SELECT Count(*)FROM Person WHERE MID in (" & sql & ")" & Split(where, "ORDER BY")(0), True, False) & " werden angezeigt"
                            Me.lblMandantInfo.Visible = True
                            Me.pnlMandantInfo.Visible = True
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 2061: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Finally
                If alterSortierer IsNot Nothing Then
                    lstPersonen.ListViewItemSorter = alterSortierer
                End If
            End Try
            ' The filter menu is rebuilt only for unfiltered loads, so a filtered reload keeps the
            ' choices taken from the full list.
            If where = "" Then
                Try
                    ctxPersonFiltern.DropDownItems.Clear()
                    Dim li As New List(Of String)
                    Dim tvi As ListViewItem
                    ' SubItems(5) is the sixth column of the layout; each distinct text becomes
                    ' one checked menu entry. Any error here, e.g. a layout with fewer columns,
                    ' leaves the menu as far as it got.
                    For Each tvi In lstPersonen.Items
                        If li.Contains(tvi.SubItems(5).Text) = False Then
                            li.Add(tvi.SubItems(5).Text)
                        End If
                    Next
                    For Each sFilter As String In li
                        Dim mi As New ToolStripMenuItem()
                        mi.Text = sFilter
                        mi.Checked = True
                        ctxPersonFiltern.DropDownItems.Add(mi)
                    Next
                Catch ex As Exception

                End Try
            End If
            Me.txtListenDaten.Text = "Anzahl Zeilen: " & lstPersonen.Items.Count
        Catch ex As Exception
            MsgBox("Fehler in Zeile 2070: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub
    ''' <summary>
    ''' Builds one list item from a row by the layout: the first entry gives the item text and each
    ''' later non-empty entry adds a subitem named after its column. Tag and Name both hold the
    ''' person Id.
    ''' </summary>
    Private Sub addPersonenLstvItem(ByVal cols() As String, ByVal dr As DataRow)

        Const separator As String = ","
        Dim colinfo() As String
        Dim currCol As String
        Dim zchn As String

        Try
            Dim itemPerson As ListViewItem
            Dim subItems(cols.Length) As ListViewItem.ListViewSubItem
            Dim subitem As ListViewItem.ListViewSubItem
            Dim e As IEnumerator
            'First Subitem of listview is displayed in firste column of ListViewItem.
            If cols(0).Length > 0 Then
                colinfo = cols(0).Split(separator)
                currCol = colinfo(0)
                ' Concatenating with "" turns a DBNull value into an empty string.
                zchn = dr(currCol) & ""
                If IsDBNull(zchn) Then zchn = ""
            Else
                zchn = ""
            End If
            Dim x As Object
            itemPerson = New ListViewItem(zchn)
            itemPerson.Tag = CStr(dr("Id"))
            ' The enumerator reads the first entry again and sets the item text from it, so an
            ' empty first entry gives an empty text.
            e = cols.GetEnumerator
            e.Reset()
            e.MoveNext()
            colinfo = e.Current.ToString.Split(separator)
            currCol = colinfo(0)
            If currCol.Length > 0 Then x = dr(currCol) Else x = ""
            itemPerson.Text = x.ToString
            itemPerson.Name = CStr(dr("id"))
            ' Empty entries, e.g. after a trailing semicolon, add no subitem, so subitem positions
            ' count only non-empty entries.
            Do While e.MoveNext
                Try
                    If e.Current.ToString.Length > 0 Then
                        Try
                            colinfo = e.Current.ToString.Split(separator)
                            currCol = colinfo(0)
                            If IsDBNull(dr(currCol)) Then
                                zchn = ""
                            Else
                                x = dr(currCol)
                                zchn = x.ToString
                            End If
                            subitem = New ListViewItem.ListViewSubItem
                            subitem.Text = zchn.ToString
                            subitem.Name = currCol
                            itemPerson.SubItems.Add(subitem)
                        Catch ex As Exception
                            MsgBox("Fehler in Zeile 2582: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                        End Try
                    End If
                Catch ex As Exception

                End Try
            Loop
            lstPersonen.Items.Add(itemPerson)
            ' The person id string is the key and MID the value; a duplicate id makes Add throw,
            ' and the outer handler reports it after the item is already in the list.
            colPID2MID.Add(dr("MID"), CStr(dr("id")))
        Catch ex As Exception
            MsgBox("Fehler in Zeile 2600: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

#End Region


#End Region

    Private Sub lstMandanten_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstMandanten.KeyUp
        ' The Delete key starts the same deletion as MandantenDelete does elsewhere.
        If e.KeyCode = Keys.Delete Then
            MandantenDelete()
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected Mandanten. refreshPersonen reloads the person list with the row cap; no
    ''' selection or a set doNothing flag ends the method at once.
    ''' </summary>
    Private Sub mandantAnzeigen(ByVal refreshPersonen As Boolean)
        Dim i As Integer
        Dim sMandant As String = ""
        If lstMandanten.SelectedItems.Count = 0 Then Exit Sub
        If doNothing Then Exit Sub
        Try
            Me.Cursor = Cursors.WaitCursor
            If refreshPersonen Then
                Try
                    personenFillLstVw(False)
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 2895: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try
            End If
            For i = 0 To Me.lstMandanten.SelectedItems.Count - 1
                If Not lstMandanten.SelectedItems(i) Is Nothing Then
                    ' Tags are joined with a leading semicolon that is dropped when saving, e.g.
                    ' tags 3 and 7 give ";3;7" and are stored as "3;7".
                    sMandant = sMandant & ";" & lstMandanten.SelectedItems(i).Tag.ToString
                End If
            Next
            Try
                If sMandant.Length = 0 Then
                    My.Settings.LetzteMandanten = ""
                Else
                    My.Settings.LetzteMandanten = sMandant.Substring(1)
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 2914: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try
            ' One selection, or several with the calculation permission, shows the panel of the
            ' first selected Mandant; otherwise the info tab opens.
            If Me.lstMandanten.SelectedItems.Count = 1 Then
                fillPnlMandant("" & lstMandanten.SelectedItems(0).Tag)
            ElseIf HPRSettings.berechtigungBerechnung Then
                fillPnlMandant("" & lstMandanten.SelectedItems(0).Tag)
            Else
                ' The flag is raised only around SelectTab so the tab control accepts this tab
                ' change.
                alllowTabControlDeselect = True
                fillPnlInfo("lstviewPersonen")
                listenstatus = "mandantenanzeigen"
                tbcRG.SelectTab(Me.tabPageInfo)
                alllowTabControlDeselect = False
                ' Leaving here still runs the Finally block, so the connection is closed and the
                ' cursor reset.
                Exit Sub
            End If
            If Not lstMandanten.CanFocus Then Exit Sub
        Catch ex As Exception
            MsgBox("Fehler in Zeile 2933: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ' Closes the connection that the loading left open.
            If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
            Me.Cursor = Cursors.Default
        End Try
        ' The last persons are reset only when the Mandanten list can take focus.
        If lstMandanten.CanFocus Then
            My.Settings.LetztePersonen = ""
        End If
    End Sub

End Class

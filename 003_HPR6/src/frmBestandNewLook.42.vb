Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region "Support"

    ''' <summary>
    ''' Based on .Net ListView Sorter Found on MSDN http://support.microsoft.com/kb/319401/en-us
    ''' </summary>
    ''' <remarks>ListView Column Sorter</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Private Class ListViewComparer
        Implements System.Collections.IComparer

        Private m_ColumnNumber As Integer
        Private m_SortOrder As SortOrder
        Private m_datentyp As String


        ''' <summary>
        ''' Looks up the column's stored data type in ListViewProperties by table and column name,
        ''' so sorting depends on that table and not on the cell text.
        ''' </summary>
        Friend Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder, ByVal lst As ListView, ByVal tabellenName As String)
            ' Initialize the column number and sort order.
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
            Dim columnName As String

            columnName = lst.Columns.Item(column_number).Name
            ' A column without a Name is looked up by its header text instead.
            If columnName = "" Then
                columnName = lst.Columns.Item(column_number).Text
            End If

            Dim dtListViewProperties As DataTable
            Dim drListViewProperties As DataRow
            Dim ds As clsMultiDS

            'Ergebnisse holen
            ds = New clsMultiDS("Select Datentyp,Tabelle,Feld from ListViewProperties where Tabelle='" & Replace(tabellenName, "'", "''") & "' and Feld='" & Replace(columnName, "'", "''") & "'", "ListViewProperties", hpr5Conn, False, Nothing, False)

            dtListViewProperties = ds.DataTable("ListViewProperties")
            m_datentyp = "Text"
            ' With no row or several matching rows, or a null Datentyp, the type stays "Text".
            If dtListViewProperties.Rows.Count = 1 Then


                drListViewProperties = dtListViewProperties.Rows(0)

                If Not IsDBNull(drListViewProperties("Datentyp")) Then
                    m_datentyp = dtListViewProperties.Rows(0)("Datentyp").ToString
                End If
            End If

        End Sub

        ' Compare the items in the appropriate column
        ' for objects x and y.

        Private Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim item_x As ListViewItem = CType(x, ListViewItem)
            Dim item_y As ListViewItem = CType(y, ListViewItem)
            Dim string_x As String
            Dim string_y As String

            ' Get the sub-item values.
            If item_x.SubItems.Count <= m_ColumnNumber Then
                string_x = ""
            Else
                string_x = item_x.SubItems(m_ColumnNumber).Text
            End If

            If item_y.SubItems.Count <= m_ColumnNumber Then
                string_y = ""
            Else
                string_y = item_y.SubItems(m_ColumnNumber).Text
            End If

            Select Case m_datentyp.ToUpper()
                Case "DATUM"
                    ' Empty dates are replaced by a minimal date, so they sort first ascending and
                    ' last descending.
                    If string_x.Length = 0 Then string_x = "01.01.0001 00:00:01"
                    If string_y.Length = 0 Then string_y = "01.01.0001 00:00:01"
                    If m_SortOrder = SortOrder.Ascending Then
                        Return Date.Compare(CDate(string_x), CDate(string_y))
                    Else
                        Return Date.Compare(CDate(string_y), CDate(string_x))
                    End If
                Case "ZAHL"
                    If m_SortOrder = SortOrder.Ascending Then
                        ' The "0" prefix turns empty text into 0 and leaves numbers unchanged,
                        ' e.g. "0" & "7" = "07" = 7.
                        Return CDbl("0" & string_x).CompareTo(CDbl("0" & string_y))
                    Else
                        Return CDbl("0" & string_y).CompareTo(CDbl("0" & string_x))
                    End If
                Case Else
                    If m_SortOrder = SortOrder.Ascending Then
                        ' If both texts together form a number, the shorter one sorts first, e.g.
                        ' "9" before "10". Texts of equal length fall through to the plain string
                        ' compare.
                        If IsNumeric(string_x & string_y) Then
                            If string_y.Length > string_x.Length Then
                                Return -1
                            ElseIf string_y.Length < string_x.Length Then
                                Return 1
                            End If
                        End If
                        Return String.Compare(string_x, string_y)
                    Else
                        ' Mirrors the ascending rule, so "10" comes before "9".
                        If IsNumeric(string_x & string_y) Then
                            If string_y.Length > string_x.Length Then
                                Return 1
                            ElseIf string_y.Length < string_x.Length Then
                                Return -1
                            End If
                        End If
                        Return String.Compare(string_y, string_x)
                    End If
            End Select

        End Function

    End Class
#End Region

#Region "Mass Edit"
    Private Sub cmdMassenFelder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMassenFelder.Click
        'Liste der IDs bilden
        Dim lstPersonenIds As New List(Of Integer)
        Dim str As String
        Dim dsTemp As clsMultiDS
        Dim mid As String
        For Each str In lsbMassenMandanten.Items
            ' Only the text before the first colon of each list entry is used as the Mitglied
            ' value.
            mid = str.Split(CChar(":"))(0).Trim
            dsTemp = New clsMultiDS("SELECT Id FROM Mandant WHERE Mitglied='" & Replace(mid, "'", "''") & "'", "Mandant", hpr5Conn, False, Nothing, False)
            ' Only the first Mandant row with that Mitglied is used for the person lookup.
            dsTemp.Add("SELECT * FROM Person WHERE Mid=" & dsTemp.DataTable("Mandant").Rows(0)(0), "Person", False, Nothing, False)
            For Each dtr As DataRow In dsTemp.DataTable("Person").Rows
                lstPersonenIds.Add(CInt(dtr("id")))
            Next
            dsTemp.DeleteTable("Person")
        Next

        'frmFelder Window öffnen
        Dim f As New frmFelder(lstPersonenIds)
        f.ShowDialog()
    End Sub
#End Region

#Region "Drag&Drop"
    Private Sub lstMandanten_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstMandanten.DragEnter
        ' Every drag is accepted as a move. The drop reads the persons from the lstPersonen
        ' selection, not from the drag data.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub lstMandanten_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstMandanten.DragDrop
        'Find the item under the drop position
        Dim p As New System.Drawing.Point(e.X, e.Y)
        ' e.X and e.Y are screen coordinates. GetItemAt needs client coordinates.
        Dim pC As System.Drawing.Point = lstMandanten.PointToClient(p)
        Dim lsvItem As ListViewItem = lstMandanten.GetItemAt(pC.X, pC.Y)

        ' A drop on empty space moves nothing.
        If Not lsvItem Is Nothing Then
            Dim dlgr As DialogResult = MessageBox.Show("Sind Sie sicher, dass Sie die Personen verschieben wollen?", "Verschieben?", MessageBoxButtons.YesNo)
            If dlgr = System.Windows.Forms.DialogResult.Yes Then
                'Update Statement absetzen
                For Each lvw As ListViewItem In lstPersonen.SelectedItems
                    ' Each selected person gets the Tag of the firm under the cursor as its MID,
                    ' one UPDATE per person.
                    hpr5Conn.CallSQL("UPDATE Person SET MID=" & CInt(lsvItem.Tag) & " WHERE id=" & CInt(lvw.Tag), False, False)
                Next
                'Refresh der PErsonenliste
                personenFillLstVw(False, "", False, False)
            End If

        End If
    End Sub

#End Region



    Private Sub cmbMandantVersorgungsart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMandantVersorgungsart.SelectedIndexChanged
        ComboBoxLoader.loadPersonengruppe(cmbMandantPersonengruppe, cmbMandantVersorgungsart.Text)
        ' Clears the group choice after the groups are reloaded for the new pension type.
        cmbMandantPersonengruppe.SelectedItem = ""
    End Sub

    'Navi-Buttons
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The flag is True only while this SelectTab call runs.
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabPersonenDaten)
        alllowTabControlDeselect = False
    End Sub

    Private Sub chkATZ_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkATZ.CheckedChanged
        Dim ctrl As Control
        For Each ctrl In tabAltersteilzeit.Controls
            ctrl.Enabled = chkATZ.Checked
        Next
        ' If chkATZ sits on this tab, the loop disables it too when unchecked. This keeps it
        ' clickable.
        chkATZ.Enabled = True
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlg As New System.Windows.Forms.ColorDialog

        dlg.Color = gbOpt.BorderColor

        ' On Cancel, dlg.Color keeps the value assigned above, so the border colour is unchanged.
        dlg.ShowDialog()

        gbOpt.BorderColor = dlg.Color

    End Sub


End Class

' Edits field definitions when no person list is given, or the values of those fields for a list
' of person IDs. In definition mode the grid is bound to the felder table of a clsMultiDS. Typ is
' validated on CellEndEdit, saving is blocked while any cell has ErrorText, and the context menu
' deletes fields and reloads. In value mode the grid is built by hand, and saving replaces each
' listed person's felder_person rows.
Imports System.Collections.Generic
Imports System.ComponentModel

Public Class frmFelder

  ''' <summary>
  ''' Holds the felder table from Load or reload, while felder_person tables are added and dropped
  ''' around each single query or insert.
  ''' </summary>
  Private mds As clsMultiDS
  ''' <summary>
  ''' Nothing selects definition mode and anything else selects value mode, which Load, save,
  ''' CellEndEdit and the menu Opening handler all check.
  ''' </summary>
  Private lst As List(Of Integer)

  Public Sub New(Optional ByVal lst As List(Of Integer) = Nothing)
    InitializeComponent()
    Me.lst = lst
  End Sub

  Private Sub frmFelder_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    mds = New clsMultiDS("SELECT felder.id, felder.name AS Name, felder.typ AS Typ, felder.moeglicheWerte AS [Mögliche Werte (durch ; getrennt)], felder.nullWert AS [Leerer Wert] FROM felder", "felder", hpr5Conn, False, Nothing, False)

    If lst Is Nothing Then
      grdFelder.DataSource = mds.DataTable("felder")
      grdFelder.Columns(0).Visible = False
    Else
      grdFelder.AllowUserToAddRows = False

      ' The columns are built by hand so that ID sits at index 0, Name at 1 and Wert at 2, the
      ' indexes that saving relies on.
      grdFelder.Columns.Clear()
      Dim columnId As New DataGridViewTextBoxColumn
      columnId.Name = "ID"
      columnId.Visible = False
      Dim columnName As New DataGridViewTextBoxColumn
      columnName.Name = "Name"
      columnName.HeaderText = "Name"
      columnName.ReadOnly = True
      Dim columnWert As New DataGridViewTextBoxColumn
      columnWert.Name = "Wert"
      columnWert.HeaderText = "Wert"

      grdFelder.Columns.Add(columnId)
      grdFelder.Columns.Add(columnName)
      grdFelder.Columns.Add(columnWert)

      For Each dr As DataRow In mds.DataTable("felder").Rows
        Dim r As DataGridViewRow = grdFelder.Rows(grdFelder.Rows.Add())

        r.Cells(0).Value = dr("id")
        r.Cells(1).Value = dr("Name")

        ' Values are prefilled only for a single person, so with two or more persons every Wert
        ' cell starts empty.
        If lst.Count = 1 Then
          ' Each field runs one query, and only the first row's wert is shown. Dropping the table
          ' afterwards lets the next Add reuse the name felder_person.
          mds.Add("SELECT wert from felder_person WHERE persId=" & lst(0) & " AND feldId=" & dr("id"), "felder_person", False, Nothing, False)
          Dim dt As DataTable = mds.DataTable("felder_person")

          If dt.Rows.Count <> 0 Then
            r.Cells(2).Value = dt.Rows(0)(0)
          End If
          mds.DeleteTable("felder_person")
        End If
      Next
    End If
  End Sub

  Private Sub cmdFelderSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdFelderSave.Click
    ' EndEdit commits the cell still being edited, which applies its value and runs CellEndEdit
    ' validation before the checks below.
    grdFelder.EndEdit()

    If lst Is Nothing Then
      If Not HasErrorText() Then
        mds.Update("felder")
        Me.Close()
      End If
    Else
      For Each persId As Integer In lst
        ' All of a person's existing values are deleted first, then one row is inserted per
        ' non-empty Wert cell, so a blank field leaves no row. For example, two persons with one
        ' filled field give two deletes and two inserts.
        hpr5Conn.CallSQL("DELETE FROM felder_person WHERE persId=" & persId, False, False)
        For Each r As DataGridViewRow In grdFelder.Rows
          If r.Cells(2).Value IsNot Nothing AndAlso r.Cells(2).Value.ToString.Trim <> "" Then
            ' WHERE 1=2 returns no rows but supplies the schema for NewRow. Indexes 1 to 3 follow
            ' the column order of SELECT *, and index 0 is left unset.
            mds.Add("SELECT * FROM felder_person WHERE 1=2", "felder_person", False, Nothing, False)
            Dim datrow As DataRow = mds.DataTable("felder_person").NewRow()
            datrow(1) = persId
            datrow(2) = r.Cells(0).Value
            datrow(3) = r.Cells(2).Value
            mds.DataTable("felder_person").Rows.Add(datrow)
            mds.Update("felder_person")
            mds.DeleteTable("felder_person")
          End If
        Next
      Next
      Me.Close()
    End If
  End Sub

  Private Sub grdFelder_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFelder.CellEndEdit
    If lst Is Nothing Then
      If e.ColumnIndex = grdFelder.Columns("Typ").Index Then
        Dim c As DataGridViewTextBoxCell = grdFelder.Rows(e.RowIndex).Cells(e.ColumnIndex)
        ' The Value is compared as a string against the four allowed type names, and any other
        ' text sets ErrorText, which HasErrorText then uses to block saving.
        If Not (c.Value = "Ganzzahl" Or c.Value = "Gleitkommazahl" Or c.Value = "Text" Or c.Value = "Wahrheitswert") Then
          c.ErrorText = "Feld muss einer dieser Werte enthalten: Ganzzahl, Gleitkommazahl, Text, Wahrheitswert."
        Else
          c.ErrorText = ""
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns True at the first cell carrying error text, and otherwise falls through to the default
  ''' False.
  ''' </summary>
  Private Function HasErrorText() As Boolean
    For Each r As DataGridViewRow In grdFelder.Rows
      For Each c As DataGridViewCell In r.Cells
        If c.ErrorText.Length > 0 Then
          Return True
        End If
      Next
    Next
  End Function

  Private Sub ctxSelectedLine_Click(sender As System.Object, e As System.EventArgs) Handles ctxSelectedLine.Click
    For Each r As DataGridViewRow In grdFelder.SelectedRows
      If r.IsNewRow Then Continue For
      ' The field's person values are deleted before the field itself.
      hpr5Conn.CallSQL("DELETE FROM felder_person WHERE feldId=" + r.Cells("ID").Value.ToString, False, False)
      hpr5Conn.CallSQL("DELETE FROM felder WHERE ID=" + r.Cells("ID").Value.ToString, False, False)
    Next
    reload()
  End Sub

  Private Sub ctxAllLines_Click(sender As System.Object, e As System.EventArgs) Handles ctxAllLines.Click
    ' Walks every row, selected or not, and skips only the placeholder row for new entries.
    For Each r As DataGridViewRow In grdFelder.Rows
      If r.IsNewRow Then Continue For
      hpr5Conn.CallSQL("DELETE FROM felder_person WHERE feldId=" + r.Cells("ID").Value.ToString, False, False)
      hpr5Conn.CallSQL("DELETE FROM felder WHERE ID=" + r.Cells("ID").Value.ToString, False, False)
    Next
    reload()
  End Sub

  Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ctxFelder.Opening
    ctxSelectedLine.Enabled = Not grdFelder.SelectedRows.Count = 0
    ' Both delete items are shown only in definition mode, so reload only ever rebuilds the bound
    ' felder layout.
    ctxSelectedLine.Visible = lst Is Nothing
    ctxAllLines.Visible = lst Is Nothing
  End Sub

  ''' <summary>
  ''' Recreates mds and rebinds the grid, which discards any unsaved edits.
  ''' </summary>
  Private Sub reload()
    mds = New clsMultiDS("SELECT felder.id, felder.name AS Name, felder.typ AS Typ, felder.moeglicheWerte AS [Mögliche Werte (durch ; getrennt)], felder.nullWert AS [Leerer Wert] FROM felder", "felder", hpr5Conn, False, Nothing, False)
    grdFelder.DataSource = mds.DataTable("felder")
    grdFelder.Columns(0).Visible = False
  End Sub
End Class

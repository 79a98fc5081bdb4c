''' <summary>
''' Runs a bulk change, bulk delete or count over the Person records that match user-built
''' conditions, optionally limited to a set of `mid` values. Each row of grdConditions becomes a
''' WHERE condition and each row of grdValues becomes an assigned value, both through the nested
''' Column and Condition types. The columns dictionary, filled by loadData during Load, supplies the
''' choices for every field combo and the type of each field. The three button handlers collect both
''' grids into lists, and the build functions turn those lists into a SELECT statement whose rows
''' are then changed, deleted or counted. Progress and results appear in pbMassenAenderung and
''' lblSuccess.
''' </summary>
Public Class frmMassenAenderungen
    ''' <summary>
    ''' Maps each operator label shown in the operator combo to a String.Format template whose {0}
    ''' takes the value; for example, "enthält" with Meier gives " like '%Meier%'". buildWhere looks
    ''' labels up by exact text, so an unknown or empty label raises KeyNotFoundException.
    ''' </summary>
    Private operators As New Dictionary(Of String, String)
    ''' <summary>
    ''' Keyed by the fldDescription text from FldInfo, which is also the text shown in the field
    ''' combos, so a combo selection is used directly as the lookup key.
    ''' </summary>
    Private columns As New Dictionary(Of String, Column)
    ''' <summary>
    ''' When not empty, this text is inserted as-is into "Person.mid in (...)" on every query, and
    ''' the grid selection on TabPage2 is ignored.
    ''' </summary>
    Private mid As String

    ''' <summary>
    ''' The optional argument defaults to empty, which leaves filtering by `mid` to the grid on
    ''' TabPage2.
    ''' </summary>
    Sub New(Optional ByVal mid As String = "")
        ' Dieser Aufruf ist erforderlich.
        InitializeComponent()

        Me.mid = mid

        ' These labels must match the texts that grdConditions_CellEndEdit puts into each operator
        ' cell, because buildWhere finds the template by that text.
        operators.Add("gleich", "={0}")
        operators.Add("ungleich", "<>{0}")
        operators.Add("enthält", " like '%{0}%'")
        operators.Add("enthält nicht", " not like '%{0}%'")

        operators.Add("größer als", ">{0}")
        operators.Add("größer, gleich als", ">={0}")
        operators.Add("kleiner als", "<{0}")
        operators.Add("kleiner, gleich als", "<={0}")

    End Sub

    ''' <summary>
    ''' Builds the form in a fixed order: tab visibility, then field metadata, then combo items. Any
    ''' exception is shown in red in lblSuccess rather than ending the load.
    ''' </summary>
    Private Sub frmMassenAenderungen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If mid <> "" Then
                ' With a fixed `mid`, selecting rows in grdMandanten has no purpose. buildWhere
                ' then checks Contains(TabPage2) and skips the grid.
                TabControl1.TabPages.Remove(TabPage2)
            End If

            ' Must run before the loop below, because that loop reads the keys that loadData adds
            ' to columns.
            loadData()

            ' Both field combo columns receive the same list, so any field can be used either as a
            ' condition or as a change target.
            For Each key As String In columns.Keys
                colField.Items.Add(key)
                colConditionField.Items.Add(key)
            Next

            ' Gives the column-level combo one valid item; the real choices for each row are set
            ' per cell once a field is picked.
            colConditionOperator.Items.Add("gleich")

            changeCHMPath(HelpProvider1)
        Catch ex As Exception
            writeMsg(ex.Message, -1)
        End Try
    End Sub

#Region "Handle Events"

    ''' <summary>
    ''' Runs when the user leaves a cell. Only a change in the field column (index 0) rebuilds that
    ''' row's operator cell and value cell so they match the type of the chosen field. A field cell
    ''' without a value gives a null schema, and the resulting exception is shown by the Catch.
    ''' </summary>
    Private Sub grdConditions_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdConditions.CellEndEdit
        Try
            If e.ColumnIndex = 0 Then
                Dim schema As Column = getConditions(e.RowIndex)

                Dim type As Column.ColumnType = schema.getColumnType

                Dim cbxColumnOperator As DataGridViewComboBoxCell = grdConditions.Rows(e.RowIndex).Cells(1)
                ' Clears the operator items left from any field picked earlier, so each row offers
                ' only operators valid for its current type.
                cbxColumnOperator.Items.Clear()
                ' Dates and booleans allow only equality and get "gleich" preselected. Numbers get
                ' comparisons, and all other types get equality and like-matching. Only dt and
                ' bool are preselected; for the other types the user must choose an operator, or
                ' buildWhere cannot find a template.
                Select Case type
                    Case Column.ColumnType.dt, Column.ColumnType.bool
                        cbxColumnOperator.Items.Add("gleich")
                        cbxColumnOperator.Value = "gleich"
                    Case Column.ColumnType.int, Column.ColumnType.sng
                        cbxColumnOperator.Items.Add("gleich")
                        cbxColumnOperator.Items.Add("ungleich")
                        cbxColumnOperator.Items.Add("größer als")
                        cbxColumnOperator.Items.Add("größer, gleich als")
                        cbxColumnOperator.Items.Add("kleiner als")
                        cbxColumnOperator.Items.Add("kleiner, gleich als")
                    Case Else
                        cbxColumnOperator.Items.Add("gleich")
                        cbxColumnOperator.Items.Add("ungleich")
                        cbxColumnOperator.Items.Add("enthält")
                        cbxColumnOperator.Items.Add("enthält nicht")
                End Select

                Dim colFieldCell As DataGridViewComboBoxCell = grdConditions.Rows(e.RowIndex).Cells(0)
                Dim colValueCell As DataGridViewCell = Nothing
                ' Replaces the value cell with a cell type that fits the field. The Tag tells
                ' TypeValidating which parse check to run, and replacing the cell drops any value
                ' typed earlier.
                Select Case type
                    Case Column.ColumnType.bool
                        colValueCell = New DataGridViewCheckBoxCell()
                        colValueCell.Value = False
                    Case Column.ColumnType.dt
                        colValueCell = New DataGridViewTextBoxCell()
                        colValueCell.Tag = "date"
                    Case Column.ColumnType.int
                        colValueCell = New DataGridViewTextBoxCell()
                        colValueCell.Tag = "integer"
                    Case Column.ColumnType.sng
                        colValueCell = New DataGridViewTextBoxCell()
                        colValueCell.Tag = "single"
                    Case Else
                        ' Concatenating with "" turns a Nothing value into an empty string before
                        ' Trim and ToLower. The field text is compared in lower case, so
                        ' "Geschlecht" selects the first fixed list.
                        Select Case ("" & colFieldCell.Value).ToString.Trim.ToLower
                            Case "geschlecht"
                                colValueCell = New DataGridViewComboBoxCell()
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("männlich")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("weiblich")
                            Case "versorgungsart"
                                colValueCell = New DataGridViewComboBoxCell()
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("Dynamik")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("Beamtenversorgung")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("Kapitalzusage")
                            Case "personengruppe"
                                colValueCell = New DataGridViewComboBoxCell()
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("Aktive(r)")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("ehem. Aktive(r)")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("Waise")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("Waise (lebensl. Zahlung)")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("Witwe(r)")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("Rentner(in)")
                                DirectCast(colValueCell, DataGridViewComboBoxCell).Items.Add("Versorgungsempfänger")
                            Case Else
                                colValueCell = New DataGridViewTextBoxCell()
                        End Select
                        ' Every field of type none gets the "string" tag. TypeValidating has no
                        ' case for it, so any text is accepted.
                        colValueCell.Tag = "string"
                End Select
                ' Assigning a new cell object to Cells(2) is what changes the cell type; setting
                ' only the Value would keep the old editor.
                grdConditions.Rows(e.RowIndex).Cells(2) = colValueCell
            End If

        Catch ex As Exception
            writeMsg(ex.Message, -1)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as the conditions handler for the change grid, where the value sits in column
    ''' 1 and there is no operator column. The change grid adds further fixed lists for more
    ''' none-typed fields.
    ''' </summary>
    Private Sub grdValues_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdValues.CellEndEdit
        Try
            If e.ColumnIndex = 0 Then
                Dim schema As Column = getValues(e.RowIndex)

                Dim type As Column.ColumnType = schema.getColumnType

                Dim colFieldCell As DataGridViewComboBoxCell = grdValues.Rows(e.RowIndex).Cells(0)
                Dim colValueCell As DataGridViewCell = grdValues.Rows(e.RowIndex).Cells(1)
                Dim newCell As DataGridViewCell = Nothing
                Select Case type
                    Case Column.ColumnType.bool
                        newCell = New DataGridViewCheckBoxCell()
                        newCell.Value = False
                    Case Column.ColumnType.dt
                        newCell = New DataGridViewTextBoxCell()
                        newCell.Tag = "date"
                    Case Column.ColumnType.int
                        newCell = New DataGridViewTextBoxCell()
                        newCell.Tag = "integer"
                    Case Column.ColumnType.sng
                        newCell = New DataGridViewTextBoxCell()
                        newCell.Tag = "single"
                    Case Else
                        Select Case ("" & colFieldCell.Value).ToString.Trim.ToLower
                            Case "geschlecht"
                                newCell = New DataGridViewComboBoxCell()
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("männlich")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("weiblich")
                            Case "versorgungsart"
                                newCell = New DataGridViewComboBoxCell()
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Dynamik")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Beamtenversorgung")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Kapitalzusage")
                            Case "personengruppe"
                                newCell = New DataGridViewComboBoxCell()
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Aktive(r)")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("ehem. Aktive(r)")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Waise")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Waise (lebensl. Zahlung)")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Witwe(r)")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Rentner(in)")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Versorgungsempfänger")
                            ' Fields whose lower-case name matches one of these get a fixed list
                            ' of display texts; the chosen text becomes the value that
                            ' buildChangeQuery writes.
                            Case "arhwertart", "irwertart", "irhwertart", "hrwertart", "stgwertart"
                                newCell = New DataGridViewComboBoxCell()
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("%")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("EUR")
                            Case "arbegrart", "arhbegrart", "irbegrart", "irhbegrart", "hrbegrart", "stgbegrart"
                                newCell = New DataGridViewComboBoxCell()
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Keine Begrenzung")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Begrenzung auf Höchstbetrag")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("(maximale) Anzahl Steigerungen")
                            Case "aranwdynart", "arhanwdynart", "iranwdynart", "irhanwdynart", "hranwdynart", "stganwdynart"
                                newCell = New DataGridViewComboBoxCell()
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Keine")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Steigerung (Betrag)")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Steigerung (Prozent)")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Individuell")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Zielwert")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("m/n-tel ab Startdatum")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("m/n-tel ab Eintritt")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("m/n-tel ab Zusage")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Gehaltsabhängig (Steigerung %)")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("Beamtenrecht")
                                DirectCast(newCell, DataGridViewComboBoxCell).Items.Add("m/n-tel bis 65 + Steigerung %")
                            Case Else
                                newCell = New DataGridViewTextBoxCell()
                        End Select
                        newCell.Tag = "string"
                End Select
                ' Putting the new cell into Cells(1) of the same row replaces the old editor and
                ' clears its value.
                grdValues.Rows(e.RowIndex).Cells(1) = newCell
            End If

        Catch ex As Exception
            writeMsg(ex.Message, -1)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both grids. Only text cells are checked, and an empty entry is always accepted.
    ''' Setting e.Cancel keeps the user in the cell until the text parses for the type named in the
    ''' cell's Tag.
    ''' </summary>
    Private Sub TypeValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdConditions.CellValidating, grdValues.CellValidating
        Try
            If TypeOf CType(sender, DataGridView).Rows(e.RowIndex).Cells(e.ColumnIndex) Is DataGridViewTextBoxCell Then
                Dim cell As DataGridViewTextBoxCell = CType(sender, DataGridView).Rows(e.RowIndex).Cells(e.ColumnIndex)
                If e.FormattedValue IsNot Nothing AndAlso e.FormattedValue.ToString <> "" Then
                    Select Case cell.Tag.ToString.Trim.ToLower()
                        Case "date"
                            ' IsDate uses the current culture, so the accepted date formats follow
                            ' the system settings.
                            If Not IsDate(e.FormattedValue.ToString()) Then
                                e.Cancel = True
                            End If
                        Case "integer"
                            ' IsNumeric passes "3.7", and the Integer assignment then rounds it
                            ' rather than failing. This check therefore mainly rejects values
                            ' outside Integer range: for example, "3000000000" overflows, the
                            ' Catch sets Cancel, and the cell stays in edit mode.
                            If Not IsNumeric(e.FormattedValue) Then
                                e.Cancel = True
                            Else
                                Try
                                    Dim n As Integer = e.FormattedValue
                                Catch ex As Exception
                                    e.Cancel = True
                                End Try
                            End If
                        Case "single"
                            If Not IsNumeric(e.FormattedValue) Then
                                e.Cancel = True
                            Else
                                Try
                                    Dim n As Single = e.FormattedValue
                                Catch ex As Exception
                                    e.Cancel = True
                                End Try
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            writeMsg(ex.Message, -1)
        End Try
    End Sub

    ''' <summary>
    ''' Collects both grids into condition lists and asks for confirmation. After a Yes, it rewrites
    ''' every matching person through buildChangeQuery and reports the number of rows.
    ''' </summary>
    Private Sub cmdAusführen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAusfuehren.Click
        Try
            ' Commits any cell still being edited, so the value the user last typed is the one
            ' read below.
            grdConditions.EndEdit()
            grdValues.EndEdit()

            Dim lsWhere As New List(Of Condition)
            Dim lsSet As New List(Of Condition)

            ' Rows.Count includes the grid's empty new row. Its field cell is Nothing, so
            ' generateWherePart returns Nothing for it and the row is skipped.
            For row As Integer = 0 To grdConditions.Rows.Count - 1
                Dim cond As Condition = generateWherePart(row)

                If cond IsNot Nothing Then
                    lsWhere.Add(cond)
                End If
            Next

            For row As Integer = 0 To grdValues.Rows.Count - 1
                Dim cond As Condition = generateSetPart(row)

                If cond IsNot Nothing Then
                    lsSet.Add(cond)
                End If
            Next

            ' Only a Yes answer continues; No leaves the data and lblSuccess unchanged.
            Dim response = MsgBox("Sind Sie sicher, dass Sie sämtliche Personen, welche die Bedingungen erfüllen, ändern wollen?", MsgBoxStyle.YesNo, "Sind Sie sicher?")

            If response = MsgBoxResult.Yes Then
                Dim result = buildChangeQuery(lsSet, lsWhere)

                If TypeOf result Is String Then
                    writeMsg(result.ToString & " Datensätze wurden erfolgreich geändert", 1)
                ElseIf TypeOf result Is OleDb.OleDbException Then
                    Dim m As OleDb.OleDbException = result
                    Throw New Exception(m.Message)
                End If
            End If
        Catch ex As Exception
            writeMsg(ex.Message, -1)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same collection steps as the change handler. lsSet affects only which tables are
    ''' joined, so it can narrow the matched persons through the inner join.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Try
            grdConditions.EndEdit()
            grdValues.EndEdit()

            Dim lsWhere As New List(Of Condition)
            Dim lsSet As New List(Of Condition)

            For row As Integer = 0 To grdConditions.Rows.Count - 1
                Dim cond As Condition = generateWherePart(row)

                If cond IsNot Nothing Then
                    lsWhere.Add(cond)
                End If
            Next

            For row As Integer = 0 To grdValues.Rows.Count - 1
                Dim cond As Condition = generateSetPart(row)

                If cond IsNot Nothing Then
                    lsSet.Add(cond)
                End If
            Next

            Dim response = MsgBox("Sind Sie sicher, dass Sie sämtliche Personen, welche die Bedingungen erfüllen, löschen wollen?", MsgBoxStyle.YesNo, "Sind Sie sicher?")

            If response = MsgBoxResult.Yes Then
                ' The returned text is the number of rows the selection query returned, which is
                ' shown as the count of deleted records.
                Dim result = buildDeleteQuery(lsSet, lsWhere)

                If TypeOf result Is String Then
                    writeMsg(result.ToString & " Datensätze wurden erfolgreich gelöscht!", 1)
                ElseIf TypeOf result Is OleDb.OleDbException Then
                    Dim m As OleDb.OleDbException = result
                    Throw New Exception(m.Message)
                End If
            End If

        Catch ex As Exception
            writeMsg(ex.Message, -1)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same selection as a count query without asking for confirmation, so the user can
    ''' preview how many records a change would reach.
    ''' </summary>
    Private Sub cmdCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCount.Click
        Try
            grdConditions.EndEdit()
            grdValues.EndEdit()

            Dim lsWhere As New List(Of Condition)
            Dim lsSet As New List(Of Condition)

            For row As Integer = 0 To grdConditions.Rows.Count - 1
                Dim cond As Condition = generateWherePart(row)

                If cond IsNot Nothing Then
                    lsWhere.Add(cond)
                End If
            Next

            For row As Integer = 0 To grdValues.Rows.Count - 1
                Dim cond As Condition = generateSetPart(row)

                If cond IsNot Nothing Then
                    lsSet.Add(cond)
                End If
            Next

            ' Includes lsSet so the joins, and with them the count, match what buildChangeQuery
            ' would select.
            Dim result = buildCountQuery(lsSet, lsWhere)

            If TypeOf result Is String Then
                writeMsg("Die Massenänderung würde " & result.ToString & " Personen betreffen!", 1)
            ElseIf TypeOf result Is OleDb.OleDbException Then
                Dim m As OleDb.OleDbException = result
                Throw New Exception(m.Message)
            End If

        Catch ex As Exception
            writeMsg(ex.Message, -1)
        End Try
    End Sub

#End Region

#Region "Build SQL Query"

    ''' <summary>
    ''' Selects Person.id plus one column per set condition for every matching person, then changes
    ''' each loaded row in memory and writes them back with a single rs.Update call. Returns the row
    ''' count as text.
    ''' </summary>
    Private Function buildChangeQuery(ByVal lsSet As List(Of Condition), ByVal lsWhere As List(Of Condition))
        ' For example, setting PersDyn.Betrag with a condition on Person.Alter gives "SELECT
        ' Person.id, PersDyn.Betrag FROM (Person INNER JOIN PersDyn ON Person.id=PersDyn.persId)
        ' WHERE  Person.Alter>30".
        Dim query As String = "SELECT " & buildColumns(lsSet) & " FROM " & buildJoins(lsSet, lsWhere) & buildWhere(lsWhere)

        Dim rs As New clsMultiDS(query, "Person", hpr5Conn, False, Nothing, False)

        Dim dataRows As DataRowCollection = rs.DataTable("Person").Rows

        ' The bar's maximum equals the number of rows, and updateProgress adds one per row, so the
        ' value ends exactly at the maximum. DoEvents lets the bar and label repaint while the
        ' loop keeps the UI thread busy.
        pbMassenAenderung.Maximum = dataRows.Count
        pbMassenAenderung.Value = 0
        Application.DoEvents()

        For Each dr As DataRow In dataRows
            ' Set condition i is written to result column i + 1, because buildColumns puts
            ' Person.id in column 0 and then the set columns in list order.
            For i As Integer = 0 To lsSet.Count - 1
                Dim value As String = lsSet(i).getValue.Trim

                ' A leading "*" multiplies the stored value and a leading "+" adds to it. For
                ' example, "*1.05" on 200 gives 210 and "+10" on 200 gives 210; any other text
                ' replaces the value. Replace removes every "*" or "+" in the text, not only the
                ' leading one.
                If value.StartsWith("*") Then
                    value = value.Replace("*", "").Trim
                    dr(i + 1) = dr(i + 1) * value
                ElseIf value.StartsWith("+") Then
                    value = value.Replace("+", "").Trim
                    dr(i + 1) = dr(i + 1) + value
                Else
                    dr(i + 1) = value
                End If
            Next

            ' dr(0) is Person.id, because of the column order that buildColumns produces.
            writeMsg("Aktualisiere Person mit ID " & dr(0), 0)
            updateProgress()
        Next

        ' All changes are collected first and handed to rs.Update for the "Person" table only
        ' after every row has been processed.
        rs.Update("Person")

        Return dataRows.Count.ToString
    End Function

    ''' <summary>
    ''' Selects the ids of matching persons and deletes each person with one statement per table.
    ''' Returns the number of selected rows as text.
    ''' </summary>
    Private Function buildDeleteQuery(ByVal lsSet As List(Of Condition), ByVal lsWhere As List(Of Condition))
        Dim query As String = "SELECT Person.id FROM " & buildJoins(lsSet, lsWhere) & buildWhere(lsWhere)

        Dim rs As New clsMultiDS(query, "Person", hpr5Conn, False, Nothing, False)

        Dim dataRows As DataRowCollection = rs.DataTable("Person").Rows

        pbMassenAenderung.Maximum = dataRows.Count
        pbMassenAenderung.Value = 0
        Application.DoEvents()

        For Each dr As DataRow In dataRows
            Dim PersId As Integer = dr("id")

            ' Rows keyed by PersId in the dependent tables are removed before the Person row
            ' itself, so no dependent row is left pointing at a deleted id.
            hpr5Conn.CallSQL("DELETE FROM PersAnrGRV WHERE PersId=" & PersId, False, True)
            hpr5Conn.CallSQL("DELETE FROM PersDyn WHERE PersId=" & PersId, False, True)
            hpr5Conn.CallSQL("DELETE FROM PersErg WHERE PersId=" & PersId, False, True)
            hpr5Conn.CallSQL("DELETE FROM PersErg2 WHERE PersId=" & PersId, False, True)
            hpr5Conn.CallSQL("DELETE FROM PersErgZinsen WHERE PersId=" & PersId, False, True)
            hpr5Conn.CallSQL("DELETE FROM PersJub WHERE PersId=" & PersId, False, True)
            hpr5Conn.CallSQL("DELETE FROM PersTW WHERE PersId=" & PersId, False, True)
            hpr5Conn.CallSQL("DELETE FROM PersTZ WHERE PersId=" & PersId, False, True)
            hpr5Conn.CallSQL("DELETE FROM PersVek WHERE PersId=" & PersId, False, True)
            hpr5Conn.CallSQL("DELETE FROM Person WHERE id=" & PersId, False, True)

            writeMsg("Lösche Person mit ID " & PersId, 0)
            updateProgress()
        Next

        ' The count is taken from the rows loaded before the loop; it does not come from the
        ' DELETE statements.
        Return dataRows.Count.ToString
    End Function

    ''' <summary>
    ''' Counts the rows produced by the same joins and WHERE clause as the change and delete paths,
    ''' and returns the single cell of the result as text.
    ''' </summary>
    Private Function buildCountQuery(ByVal lsSet As List(Of Condition), ByVal lsWhere As List(Of Condition))
        Dim query As String = "SELECT count(*) FROM " & buildJoins(lsSet, lsWhere) & buildWhere(lsWhere)

        Dim rs As New clsMultiDS(query, "Person", hpr5Conn, False, Nothing, False)

        Return rs.DataTable("Person").Rows.Item(0).Item(0).ToString
    End Function

    ''' <summary>
    ''' Builds the WHERE clause as a chain of " AND ..." pieces: one per condition, then an optional
    ''' Person.mid filter. The leading AND is then turned into WHERE. An empty result means no
    ''' filter at all.
    ''' </summary>
    Private Function buildWhere(ByVal conditions As List(Of Condition)) As String
        Dim where As String = ""

        For Each cond As Condition In conditions
            Dim col As Column = cond.getColumn

            ' Date values, and none-typed values compared with gleich or ungleich, are wrapped in
            ' quotes with inner quotes doubled ('O''Neil'). Numbers and booleans go through
            ' toSqlLiteral. Other none-typed operators are like-templates that already contain the
            ' quotes.
            If col.getColumnType = Column.ColumnType.dt Or (col.getColumnType = Column.ColumnType.none And (cond.getOperator = "gleich" Or cond.getOperator = "ungleich")) Then
                where &= " AND " & col.getTable & "." & col.getColumn & String.Format(operators.Item(cond.getOperator), "'" & cond.getValue.Replace("'", "''") & "'")
            ElseIf col.getColumnType = Column.ColumnType.int Or col.getColumnType = Column.ColumnType.sng Or col.getColumnType = Column.ColumnType.bool Then
                where &= " AND " & col.getTable & "." & col.getColumn & String.Format(operators.Item(cond.getOperator), toSqlLiteral(cond.getValue, col.getColumnType))
            Else
                where &= " AND " & col.getTable & "." & col.getColumn & String.Format(operators.Item(cond.getOperator), cond.getValue.Replace("'", "''"))
            End If
        Next

        ' Remains empty unless the grid on TabPage2 provides a selection.
        Dim mids As String = ""

        If mid = "" Then
            If TabControl1.TabPages.Contains(TabPage2) Then
                Dim selected As New List(Of String)

                For Each row As DataGridViewRow In grdMandanten.Rows
                    ' The checkbox column decides which rows count; each checked row contributes
                    ' the id from its colID cell.
                    If row.Cells(colSelected.Name).Value Then
                        selected.Add(row.Cells(colID.Name).Value)

                    End If
                Next

                If selected.Count <> 0 Then
                    For Each mandantId As String In selected
                        mids &= mandantId & ", "
                    Next

                    ' For example, ids 3 and 5 give "3, 5, " then "3, 5, )", and removing ", )"
                    ' leaves "3, 5".
                    mids = (mids & ")").Replace(", )", "")
                Else
                    mids = ""
                End If
            End If
        Else
            where &= " AND Person.mid in (" & mid & ")"
        End If

        ' If no row is checked, no mid filter is added, so persons with any mid value can match.
        If mids <> "" Then
            where &= " AND Person.mid in (" & mids & ")"
        End If

        ' With no conditions and no mid filter, nothing is appended to the FROM clause.
        If where.Trim = "" Then
            Return ""
        End If

        ' For example, " AND Person.Alter>30 AND Person.mid in (3, 5)" becomes " WHERE
        ' Person.Alter>30 AND Person.mid in (3, 5)" after prefixing "(" and replacing "( AND".
        Return ("(" & where).Replace("( AND", " WHERE ")
    End Function

    ''' <summary>
    ''' Turns condition text into a number or boolean literal for the numeric and bool branches of
    ''' buildWhere. Text that cannot be parsed throws FormatException, which the click handler's
    ''' Catch shows in red.
    ''' </summary>
    Private Function toSqlLiteral(ByVal value As String, ByVal type As Column.ColumnType) As String
        Dim text As String = ("" & value).Trim
        Dim b As Boolean
        ' For boolean columns, "True" or "false" becomes True or False. Text that does not parse
        ' as a boolean falls through to the numeric parse below.
        If type = Column.ColumnType.bool AndAlso Boolean.TryParse(text, b) Then
            Return b.ToString
        End If

        Dim d As Double
        ' Parses with the invariant culture, so only "." is the decimal separator. For example,
        ' "3,5" fails, because Float style does not allow group separators.
        If Not Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
            Throw New FormatException("Ungültiger Wert: " & text)
        End If

        ' The "R" format writes the parsed number in round-trip form with "." as separator; for
        ' example, "1e3" becomes "1000".
        Return d.ToString("R", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Builds the SELECT list for buildChangeQuery with Person.id first and then one table.column
    ''' per set condition, in list order, which is the order buildChangeQuery relies on.
    ''' </summary>
    Private Function buildColumns(ByVal conditions As List(Of Condition)) As String
        Dim schema As String = ""

        For Each cond As Condition In conditions
            Dim col As Column = cond.getColumn

            schema &= ", " & col.getTable & "." & col.getColumn
        Next

        ' With no set conditions, all columns are selected; the change loop then has nothing to
        ' assign.
        If schema.Trim = "" Then
            Return "*"
        End If

        ' For example, ", Person.Name, PersDyn.Betrag" becomes "Person.id, Person.Name,
        ' PersDyn.Betrag" once the leading "(, " is replaced.
        Return ("(" & schema).Replace("(, ", "Person.id, ")
    End Function

    ''' <summary>
    ''' Builds the FROM clause by inner-joining each distinct non-Person table used by either list
    ''' on its persId column. A person without a matching row in a joined table is therefore not
    ''' selected.
    ''' </summary>
    Private Function buildJoins(ByVal lsSet As List(Of Condition), ByVal lsWhere As List(Of Condition)) As String

        Dim tables As New List(Of String)

        For Each cond As Condition In lsSet
            ' Person is the base table and each other table is joined at most once, even when
            ' several conditions use it.
            If Not tables.Contains(cond.getColumn.getTable) And cond.getColumn.getTable <> "Person" Then
                tables.Add(cond.getColumn.getTable)
            End If
        Next

        For Each cond As Condition In lsWhere
            If Not tables.Contains(cond.getColumn.getTable) And cond.getColumn.getTable <> "Person" Then
                tables.Add(cond.getColumn.getTable)
            End If
        Next

        ' With one joined table the result is "(Person INNER JOIN PersDyn ON
        ' Person.id=PersDyn.persId)". Each further table wraps the previous text in one more pair
        ' of parentheses.
        Dim schema As String = "Person"

        For Each table As String In tables
            schema = "(" & schema & " INNER JOIN " & table & " ON Person.id=" & table & ".persId)"
        Next

        Return schema

    End Function

#End Region

#Region "Hilfsfunktionen"

    ''' <summary>
    ''' Fills columns from the FldInfo rows for the Person and PersDyn tables that are not excluded,
    ''' and fills grdMandanten from Mandant. Both queries share one clsMultiDS through rs.Add.
    ''' </summary>
    Private Sub loadData()
        Try
            Dim rs As New clsMultiDS("SELECT fldDescription, fldName, TableName, DatenTyp FROM FldInfo WHERE (TableName='Person' OR TableName='PersDyn') AND fldExcluded=0", "FldInfo", hpr5Conn, False, Nothing, False)

            rs.Add("SELECT Mitglied, MandantName, id, OrgEinheit FROM Mandant", "Mandant", False, Nothing, False)

            For Each dr As DataRow In rs.DataTable("FldInfo").Rows
                ' Rows without a field name are skipped, so they never appear in the field combos.
                If dr("fldName") Is DBNull.Value Then
                    Continue For
                End If

                ' A repeated fldDescription makes Add throw. The Catch then stops the load,
                ' leaving the later fields and the Mandant grid unfilled.
                columns.Add(dr("fldDescription"), New Column("" & dr("fldName"), "" & dr("TableName"), "" & dr("DatenTyp")))
            Next

            ' Clears the grid first, so the rows added below are the only ones present.
            grdMandanten.Rows.Clear()

            For Each dr As DataRow In rs.DataTable("Mandant").Rows
                Dim row As DataGridViewRow = grdMandanten.Rows.Item(grdMandanten.Rows.Add)

                row.Cells(colName.Name).Value = dr("MandantName")
                row.Cells(colID.Name).Value = dr("id")
                row.Cells(colOrgEinheit.Name).Value = dr("OrgEinheit")
                row.Cells(colMitglied.Name).Value = dr("Mitglied")
            Next
        Catch ex As Exception
            writeMsg(ex.Message, -1)
        End Try
    End Sub

    ''' <summary>
    ''' Turns one row of grdConditions into a Condition holding the column, the value text and the
    ''' operator label. Returns Nothing for rows without a field, which the callers skip.
    ''' </summary>
    Private Function generateWherePart(ByVal row As Integer) As Condition
        Dim col As Column = getConditions(row)
        If col Is Nothing Then
            Return Nothing
        End If

        Dim type As Column.ColumnType = col.getColumnType
        Dim columnName As String = col.getColumn
        ' Concatenating with "" turns an empty cell into "" instead of Nothing. For a checkbox
        ' cell, this gives "True" or "False".
        Dim columnValue As String = "" & grdConditions.Rows(row).Cells(2).Value
        Dim columnOperator As String = "" & grdConditions.Rows(row).Cells(1).Value

        If columnName.Trim = "" Then
            Return Nothing
        End If

        ' Boolean text is reduced to "True" or "False" when it matches either word in any case;
        ' other text is passed on in lower case.
        Select Case type
            Case Column.ColumnType.bool
                If columnValue.ToLower = "true" Then
                    columnValue = "" & True
                ElseIf columnValue.ToLower = "false" Then
                    columnValue = "" & False
                Else
                    columnValue = "" & columnValue.ToLower
                End If
            Case Else
                columnValue = "" & columnValue
        End Select

        Return New Condition(col, columnValue, columnOperator)
    End Function

    ''' <summary>
    ''' Builds a Condition for one row of grdValues with an empty operator, since set parts only
    ''' carry a column and a value. The value text keeps any leading "*" or "+" that
    ''' buildChangeQuery interprets.
    ''' </summary>
    Private Function generateSetPart(ByVal row As Integer) As Condition
        Dim col As Column = getValues(row)
        If col Is Nothing Then
            Return Nothing
        End If

        Dim type As Column.ColumnType = col.getColumnType
        Dim columnName As String = col.getColumn
        Dim columnValue As String = "" & grdValues.Rows(row).Cells(1).Value

        If columnName.Trim = "" Then
            Return Nothing
        End If

        Select Case type
            Case Column.ColumnType.bool
                If columnValue.ToLower = "true" Then
                    columnValue = "" & True
                ElseIf columnValue.ToLower = "false" Then
                    columnValue = "" & False
                Else
                    columnValue = columnValue.ToLower
                End If
            Case Else
                columnValue = "" & columnValue
        End Select

        Return New Condition(col, columnValue)
    End Function

    ''' <summary>
    ''' Returns the Column for the field chosen in a condition row, or Nothing when no field is
    ''' selected yet, as on the grid's new row.
    ''' </summary>
    Private Function getConditions(ByVal row As Integer) As Column
        Dim cell As DataGridViewCell = grdConditions.Rows(row).Cells(0)
        If cell.Value IsNot Nothing Then
            ' The cell text comes from the combo items, which are exactly the dictionary keys, so
            ' the lookup finds a match.
            Return columns(cell.Value.ToString)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the Column for the field chosen in a change row, or Nothing when none is selected.
    ''' </summary>
    Private Function getValues(ByVal row As Integer) As Column
        Dim cell As DataGridViewCell = grdValues.Rows(row).Cells(0)
        If cell.Value IsNot Nothing Then
            Return columns(cell.Value.ToString)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Shows a message in lblSuccess: state 0 in the normal text color, -1 in red for errors and 1
    ''' in green for success. Any other state keeps the previous color.
    ''' </summary>
    Private Sub writeMsg(ByVal msg As String, Optional ByVal state As Integer = 0)
        If state = 0 Then
            lblSuccess.ForeColor = SystemColors.ControlText
        ElseIf state = -1 Then
            lblSuccess.ForeColor = Color.Red
        ElseIf state = 1 Then
            lblSuccess.ForeColor = Color.Green
        End If

        lblSuccess.Text = msg
    End Sub

    ''' <summary>
    ''' Advances the bar by one and repaints. Callers set Maximum to their row count first, so the
    ''' value never passes it.
    ''' </summary>
    Private Sub updateProgress()

        pbMassenAenderung.Value = pbMassenAenderung.Value + 1
        Application.DoEvents()

    End Sub

#End Region

    ''' <summary>
    ''' Holds one field's column name, table name and a type parsed from the FldInfo type text. The
    ''' type decides operators, editors, validation and literal formatting throughout the form.
    ''' </summary>
    Public Class Column
        Enum ColumnType
            none = 0
            int = 1
            sng = 2
            dt = 3
            bool = 4
        End Enum

        Private name As String
        Private table As String
        Private type As ColumnType

        ''' <summary>
        ''' Maps "integer", "single", "date" and "boolean" (any case, trimmed) to their types. Any
        ''' other text, such as "" from a null DatenTyp, leaves the type at none.
        ''' </summary>
        Sub New(ByVal name As String, ByVal table As String, ByVal type As String)
            Me.name = name
            Me.table = table

            If type Is Nothing Then
                Me.type = ColumnType.none
            ElseIf type Is DBNull.Value Then
                Me.type = ColumnType.none
            Else
                Select Case type.ToLower.Trim
                    Case "integer"
                        Me.type = ColumnType.int
                    Case "single"
                        Me.type = ColumnType.sng
                    Case "date"
                        Me.type = ColumnType.dt
                    Case "boolean"
                        Me.type = ColumnType.bool
                End Select
            End If
        End Sub

        Public Function getTable() As String
            Return table
        End Function

        Public Function getColumn() As String
            Return name
        End Function

        Public Function getColumnType() As ColumnType
            Return type
        End Function
    End Class

    ''' <summary>
    ''' Pairs a Column with the value text and, for WHERE conditions, the operator label that
    ''' buildWhere looks up in operators.
    ''' </summary>
    Public Class Condition
        Private col As Column
        Private op As String
        Private value As String

        ''' <summary>
        ''' The operator defaults to empty for set parts, which never reach the operator lookup.
        ''' </summary>
        Sub New(ByVal col As Column, ByVal value As String, Optional ByVal op As String = "")
            Me.col = col
            Me.value = value
            Me.op = op
        End Sub

        Public Function getColumn() As Column
            Return col
        End Function

        Public Function getValue() As String
            Return value
        End Function

        Public Function getOperator() As String
            Return op
        End Function
    End Class


End Class

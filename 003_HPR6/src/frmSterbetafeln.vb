Friend Class frmSterbetafeln

	Private hasChanges As Boolean = False

    Private Sub frmSterbetafeln_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is never cancelled, so declining the prompt discards the edits.
        askForSave()
    End Sub

    Private Sub askForSave()
        'Wenn die Tabelle ungespeichert ist, soll eine frage kommen, ob man sie
        'immer noch speichern will.
        If hasChanges Then
            If MsgBox("Wollen Sie die Änderungen speichern?" & vbNewLine & "Klicken Sie auf OK um zu Speichern", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.Yes Then
                grid2table(Combo_SterbeT.Text)
            End If
            ' The flag is cleared whether or not the user saved, so the question is asked once per
            ' round of edits.
            hasChanges = False
        End If
    End Sub

    Private Sub Sterbetafeln_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Text = "HPR Pensionsrückstellung Richttafeln bearbeiten"

            General.initHelp(Me.HelpProvider1)

            fillCmbWithRichttafeln()

            General.changeCHMPath(Me.HelpProvider1)

        Catch exc As Exception
            PrAllg.show_msg("Fehler beim Laden der Richttafeln: " & exc.Message, Nothing, True, MsgBoxStyle.Exclamation)
        End Try

        ' Placed after the Try block, so the cursor is reset even though load errors are
        ' swallowed.
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub fillCmbWithRichttafeln()
        'Als nächstes werden alle Richttafeln aufgelistet, die es in der
        'Access-DB gibt, allerdings ohne die Doppeltafel

        Dim tilist As Microsoft.VisualBasic.Collection = indivRichttafeln.getIndivRichttafeln()
        Dim tiEnum As IEnumerator = tilist.GetEnumerator

        Combo_SterbeT.Items.Clear()
        Do While tiEnum.MoveNext
            Dim tName As String = CStr(tiEnum.Current)
            ' Names containing a space are never listed.
            If tName.IndexOf(" ") <= -1 Then Combo_SterbeT.Items.Add(tName)
        Loop

        If Combo_SterbeT.Items.Count > 0 Then
            Combo_SterbeT.SelectedIndex = 0
        Else
            Combo_SterbeT.Text = ""
            ' With no tables listed, the Muster template is shown so the grid has rows to edit.
            table2grid("Muster")
        End If

    End Sub

    ''' <summary>
    ''' Speichert eine Tabelle im Grid ins übergebenen Table.
    ''' </summary>
    ''' <param name="tabelle">Das Table, in das gespeichert werden soll.</param>
    Private Sub grid2table(ByVal tabelle As String)
        'Anstatt der alten Prozedur mit DELETE und INSERT wird hier die Variante mit
        'direkt von Table 2 Grid verwendet

        DBG_RT.EndEdit()

        If tabelle.Trim.Length = 0 Then Exit Sub

        Dim XRow As DataGridViewRow
        Dim newRow As DataRow
        Dim Ftabelle As DataTable
        Dim colName As String
        Dim iCol As Integer

        Try
            ' This reads no rows, so the DataTable is empty and Update inserts every row
            ' added below.
            Dim rtDS As New clsMultiDS("Select * from [" & tabelle.Replace("]", "]]") & "] where 1=0", tabelle, GlobalVars.hpr5db2Conn, False, Nothing, False)
            Ftabelle = rtDS.DataTable(tabelle)

            For Each XRow In DBG_RT.Rows
                newRow = Ftabelle.NewRow

                ' Grid columns are matched to the DataTable by position, and the grid column's
                ' name is then used as the field name. The last field of the DataTable is never
                ' written, so the grid's column order and names must match the table's leading
                ' columns.
                For iCol = 0 To newRow.ItemArray.Length - 2
                    colName = DBG_RT.Columns.Item(iCol).Name
                    If colName = "Jahr" Then
                        ' The "0" prefix makes an empty cell store 0: "" becomes "0", and "12"
                        ' becomes "012", which is 12. A value that is not numeric after the prefix
                        ' throws here and is reported by the outer Catch.
                        newRow.Item(colName) = CInt("0" & XRow.Cells(colName).Value)
                    Else
                        newRow.Item(colName) = CDbl("0" & XRow.Cells(colName).Value)
                    End If
                Next

                Ftabelle.Rows.Add(newRow)
            Next

            Try
                ' Once every grid row has been converted, all rows are deleted and then every grid
                ' row is inserted again, so the saved table always mirrors the whole grid. A failed
                ' delete is ignored.
                GlobalVars.hpr5db2Conn.CallSQL("Delete from [" & tabelle.Replace("]", "]]") & "]", True, False)
            Catch exc As Exception
                'nichts tun - kann auch schon leer sein
                If Debugger.IsAttached Then Debugger.Break()
            End Try

            rtDS.Update(tabelle)
            hasChanges = False
        Catch ex As Exception
            PrAllg.show_msg("Fehler beim Speichern der Tabelle: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub table2grid(ByVal tabelle As String)
        'Lädt die übergebene Tabelle ins DataGrid
        If tabelle.Trim.Length = 0 Then Exit Sub

        ' Cleared before the grid is filled, so loading a table never counts as an edit.
        hasChanges = False

        Try
            Dim RTDS As New clsMultiDS("Select * from [" & tabelle.Replace("]", "]]") & "]", tabelle, GlobalVars.hpr5db2Conn, False, Nothing, False)
            Dim mTab As DataTable = RTDS.DataTable(tabelle)
            Dim mRow As DataRow
            Dim colname As String
            Dim iRow, iCol As Integer
            'Zuerst werden alle Zeilen gelöscht
            DBG_RT.Rows.Clear()

            For Each mRow In mTab.Rows
                iRow = DBG_RT.Rows.Add

                For iCol = 0 To mRow.ItemArray.Length - 2
                    colname = DBG_RT.Columns.Item(iCol).Name
                    ' Values are shown as text, and a DBNull field shows as an empty cell.
                    DBG_RT.Rows(iRow).Cells(colname).Value = mRow.Item(colname).ToString
                Next
            Next
        Catch exc As Exception
            PrAllg.show_msg("Fehler beim Anzeigen der Tabelle: " & exc.Message, Nothing, True, MsgBoxStyle.Exclamation)
        End Try

    End Sub


    Private Sub Combo_SterbeT_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo_SterbeT.DropDown
        ' Asked before the selection can change, because the grid is reloaded on change.
        askForSave()
    End Sub

    Private Sub Combo_SterbeT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo_SterbeT.KeyPress
        askForSave()
    End Sub

    Private Sub Combo_SterbeT_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo_SterbeT.SelectedIndexChanged
        ' Spaces become underscores, as they do when saving.
        table2grid(Me.Combo_SterbeT.Text.Replace(" ", "_"))
    End Sub

    Private Sub tlSpeichern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlSpeichern.Click
        'Es soll die Tabelle gespeichert werden. Dabei wird zunächst erfasst,
        'in welche Tabelle gespeichert werden soll. Es muss in jedem Fall bereits
        'ein neuer Eintrage in der Tabelle Richttafeln gemacht werden, da der name
        'sonst nicht im Combo erscheint. Als nächstes wird die Access-Tabelle mit
        'Daten gefüllt.
        Dim rt As String = Combo_SterbeT.Text

        Try
            rt = Combo_SterbeT.Text.Trim().Replace(" ", "_")

            If rt.Trim.Length = 0 Then
                MsgBox("Bitte geben Sie einen Namen für diese Richttafel an.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Combo_SterbeT.Focus()
                Exit Sub
            End If

            If rt.Trim = "Demorichttafel" Then
                MsgBox("Der Name Demorichttafel ist nicht erlaubt.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Combo_SterbeT.Focus()
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor

            'Zuerst wird nachgesehen, ob die Tabelle in Richttafeln (Access)
            'vorhanden ist
            Dim RTdetailDs As New clsMultiDS("Select * from Richttafeln where Name='" & rt.Replace("'", "''") & "'", "Richttafeln", GlobalVars.hpr5db2Conn, False, Nothing, False)
            Dim RTdRow As DataRow
            Dim RTDataTable As DataTable = RTdetailDs.DataTable("Richttafeln")
            Dim oldValue As String

            ' For a new name, the entry in Richttafeln is written first, and then the table is
            ' created as a copy of Muster. grid2table then replaces the copied rows with the grid.
            If RTDataTable.Rows.Count = 0 Then
                oldValue = Combo_SterbeT.Text
                'Die Tabelle ist noch nicht vorhanden. Es wird eine neue Richttafel angelegt
                RTdRow = RTDataTable.NewRow
                RTdRow.Item("Name") = rt
                RTdRow.EndEdit()
                RTDataTable.Rows.Add(RTdRow)
                RTdetailDs.Update("Richttafeln")

                'Als nächstes wird die physikalische Tabelle angelegt
                GlobalVars.hpr5db2Conn.CallSQL("SELECT Muster.* INTO [" & rt.Replace("]", "]]") & "] FROM Muster;", True, False)

                grid2table(rt)
                fillCmbWithRichttafeln()
                ' The refill selects the first entry and loads that table into the grid. The typed
                ' name is put back into the text afterwards.
                Combo_SterbeT.Text = oldValue

                PrAllg.show_msg("Richttafel '" & rt & "' wurde neu angelegt.", Nothing, True, MsgBoxStyle.Exclamation)
                indivRichttafeln.addRTtoList(rt)
                Exit Sub

            Else
                ' SelectedIndex is -1 only when the name was typed rather than picked, so only
                ' then is overwriting confirmed.
                If Combo_SterbeT.SelectedIndex = -1 Then
                    'Zeile gibt es schon, es soll aber überschrieben werden
                    If MsgBox("Eine Richttafel mit diesem Namen ist schon vorhanden! Wollen Sie diese Richttafel überschreiben ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
                grid2table(rt)

                PrAllg.show_msg("Richttafel '" & rt & "' wurde gespeichert.", Nothing, True, MsgBoxStyle.Exclamation)
            End If


        Catch ex As Exception
            MsgBox("Fehler beim Speichern der Richttafel '" & Combo_SterbeT.Text & "'." & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    'Flag setzen, dass sich der Inhalt geändert hat
    Private Sub DBG_RT_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DBG_RT.CellBeginEdit
        ' The flag is set as soon as editing starts, even if the value ends up unchanged.
        hasChanges = True
    End Sub

    Private Sub DBG_RT_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DBG_RT.CellEndEdit
        ' Appending "" turns a Nothing cell value into an empty string before trimming.
        Dim xVal As String = (DBG_RT.Rows(e.RowIndex).Cells(e.ColumnIndex).Value & "").ToString.Trim()

        If xVal.Length = 0 Then Exit Sub

        If IsNumeric(xVal) = False Then
            Beep()
            DBG_RT.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
            Exit Sub
        End If

    End Sub

    Private Sub DBG_RT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DBG_RT.KeyPress
        ' Only digits, comma, period and backspace pass, plus Chr(22), Chr(3) and Chr(24), the
        ' characters produced by Ctrl+V, Ctrl+C and Ctrl+X. A minus sign cannot be typed.
        If ("1234567890,." & ControlChars.Back & Chr(22) & Chr(3) & Chr(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

    End Sub

    Private Sub C_STNeu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C_STNeu.Click
        Me.Cursor = Cursors.WaitCursor

        For Each XRow As DataGridViewRow In DBG_RT.Rows
            For Each XCell As DataGridViewCell In XRow.Cells
                ' Read-only cells, meaning the Alter column, keep their values. Setting values in
                ' code does not raise CellBeginEdit, so hasChanges is left as it was.
                If XCell.ReadOnly = False Then XCell.Value = "0"
            Next
        Next

        Me.Cursor = Cursors.Default
    End Sub


    Private Sub C_STdelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C_STdelete.Click
        Dim RTDataTable As DataTable
        Dim rt As String = Combo_SterbeT.Text

        rt = Combo_SterbeT.Text.Trim

        ' This check runs before the empty-name check and ignores case. If nothing is stored in
        ' the Rechengrundlagen, PrConst.defaultRichttafel is the protected name.
        If rt.ToLower = rechengrundlagen.getDrRGa("Richttafel", PrConst.defaultRichttafel).ToLower Then
            MsgBox("Diese Richttafel ist in den Rechengrundlagen als aktiv eingetragen und kann daher nicht gelöscht werden.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End If

        If rt.Trim.Length = 0 Then
            MsgBox("Bitte wählen Sie zuerst eine Tabelle aus", MsgBoxStyle.Question, "HPR Pensionsrückstellung")
            Combo_SterbeT.Focus()
            Exit Sub
        End If

        If MsgBox("Soll die Tabelle '" & rt & "' wirklich gelöscht werden ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.No Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        Try
            Dim RTdetailDs As New clsMultiDS("Select * from Richttafeln where Name='" & rt.Replace("'", "''") & "'", "Richttafeln", GlobalVars.hpr5db2Conn, False, Nothing, False)

            ' Die Zeile aus dem Table Richttafeln löschen
            RTDataTable = RTdetailDs.DataTable("Richttafeln")
            If RTDataTable.Rows.Count > 0 Then
                ' Only the first matching row is removed.
                RTDataTable.Rows(0).Delete()
                RTdetailDs.Update("Richttafeln")
            End If

            'Als nächstes wird die physikalische Tabelle gelöscht
            GlobalVars.hpr5db2Conn.CallSQL("DROP TABLE [" & rt.Replace("]", "]]") & "];", True, False)

            fillCmbWithRichttafeln()

            indivRichttafeln.deleteRTfromList(rt)

        Catch ex As Exception
            PrAllg.show_msg("Fehler in Zeile 306: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        End Try

        Me.Cursor = Cursors.Default


    End Sub

	Friend Function richtTafelExists(ByVal TableName As String) As Boolean
		'Gibt TRUE zurück, wenn die Tafel schon existiert, False wenn sie noch nicht vorhanden ist
		Dim RTdetailDs As New clsMultiDS("Select * from Richttafeln where Name='" & TableName.Replace("'", "''") & "'", "Richttafeln", GlobalVars.hpr5db2Conn, False, Nothing, False)

		Dim IdTable As DataTable = RTdetailDs.DataTable("Richttafeln")
		If IdTable.Rows.Count = 0 Then Return False

		Return True

	End Function

	Private Sub ctxKopieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxKopieren.Click
		Dim i, j As Integer
		Dim sb As New System.Text.StringBuilder

		For j = 0 To DBG_RT.RowCount - 1
			For i = 0 To DBG_RT.Columns.Count - 1
				' A tab follows every cell, including the Alter column and the last cell. Each row
				' ends in CRLF, which is the layout the paste handler expects.
				sb.Append(DBG_RT.Rows(j).Cells(i).Value).Append(Chr(9))
			Next
			sb.Append(Chr(13) & Chr(10))
		Next

		My.Computer.Clipboard.SetText(sb.ToString)

	End Sub

	Private Sub ctxEinfuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxEinfuegen.Click
		Dim stxt As String
		Dim retLines() As String
		Dim sbx As New System.Text.StringBuilder

		stxt = My.Computer.Clipboard.GetText

		' Clipboard text must contain at least one CRLF and one tab, otherwise nothing changes.
		If stxt.IndexOf(Chr(13) & Chr(10)) = -1 Then Return
		If stxt.IndexOf(Chr(9)) = -1 Then Return
		'Let's go
		retLines = stxt.Split(Chr(13))

		If retLines.Length < 2 Then Return

		hasChanges = True

		Dim i, j As Integer
		Try
			' Every editable cell is preset to "1", so cells the clipboard does not cover keep
			' "1".
			For i = 0 To DBG_RT.RowCount - 1
				For j = 1 To DBG_RT.Columns.Count - 1
					DBG_RT.Rows(i).Cells(j).Value = "1"
				Next
			Next i
		Catch ex As Exception
			MsgBox("Fehler beim Erstellen der Tabelle! " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
		End Try

		Dim myLine() As String

		' Clipboard line i goes into grid row i. Lines are split on CR only, so every line after
		' the first starts with LF. That LF lands in field 0, which is skipped together with the
		' Alter column.
		For i = 0 To DBG_RT.RowCount - 1		'alle Zeilen gehen durch (beide Texte müssen gleich lang sein)
			If i >= retLines.Length Then Exit For
			myLine = retLines(i).Split(Chr(9))  'Zeile zerlegen

			For j = 1 To DBG_RT.Columns.Count - 1
				' Short lines leave the rest of the row at "1". Extra fields and extra lines are
				' ignored.
				If j < myLine.Length Then DBG_RT.Rows(i).Cells(j).Value = myLine(j)
			Next j

		Next i
	End Sub

End Class

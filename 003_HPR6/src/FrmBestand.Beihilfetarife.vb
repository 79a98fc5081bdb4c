' Loads a tariff chosen in cmbBhtTabellen into four header text boxes and an age-indexed grid,
' saves them back, and returns the tab control to the tab that was last active. fillBhtGrid reads
' the tariff through beihilfe.getBeihilfeTarif and uses resetBhtGrid to lay out one row per age.
' saveBeihilfe checks the boxes, writes the BhTarif header row and replaces its BhtWerte rows with
' the grid contents. It then calls saveBeihAlternativ for the per-year grids and refreshes the
' panel with fillPnlBHT. Zero rates show red while chkBeihGetrennt is checked, and hpr5Conn is
' closed once the save finishes.
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Private Sub fillBhtGrid()
        ' reintritt stays 0 until the first tariff row arrives; a 0 makes resetBhtGrid start the
        ' grid at 60.
        Dim reintritt As Integer = 0

#Region "exit conditions"
        ' While bhtDoNothing is set, the grid and text boxes keep whatever they show.
        If bhtDoNothing Then
            Exit Sub
        End If
        ' With no stored tariff behind the combo box text, the value is not numeric, and the grid
        ' shows empty rows for ages 60 to 67.
        If Not IsNumeric(cmbBhtTabellen.SelectedValue) Then
            resetBhtGrid(reintritt)
            Exit Sub
        End If
#End Region

        Try
            Me.Cursor = Cursors.WaitCursor

            ' The old rows are cleared first, so no rates from a tariff shown earlier can remain
            ' in the grid.
            grdBht.Rows.Clear()

#Region "BhtWerte laden"
            Dim bhtTarif As beihilfe.beihilfeTarif = beihilfe.getBeihilfeTarif(cmbBhtTabellen.SelectedValue, cmbBhtTabellen.Text, False, False)
            Dim dt As DataTable = bhtTarif.werte

            txtRGTarifWABeihM.Text = bhtTarif.WaM
            txtRGTarifWABeihW.Text = bhtTarif.WaW
            txtRGTarifIrBeihM.Text = bhtTarif.IrM
            txtRGTarifIrBeihW.Text = bhtTarif.IrW

            Try
                ' Prefixing "0" turns an empty box into "0", so an empty rate counts as zero and
                ' "12" becomes "012", which compares as 12. Non-numeric text makes the comparison
                ' throw, and the empty Catch then leaves the colour as it was.
                If "0" & txtRGTarifWABeihM.Text = 0 And chkBeihGetrennt.Checked = True Then
                    txtRGTarifWABeihM.ForeColor = Color.Red
                Else
                    txtRGTarifWABeihM.ForeColor = txtBeihlfeTarif.ForeColor
                End If
            Catch ex As Exception

            End Try

            Try
                If "0" & txtRGTarifWABeihW.Text = 0 And chkBeihGetrennt.Checked = True Then
                    txtRGTarifWABeihW.ForeColor = Color.Red
                Else
                    txtRGTarifWABeihW.ForeColor = txtBeihlfeTarif.ForeColor
                End If
            Catch ex As Exception

            End Try

            Try
                If "0" & txtRGTarifIrBeihM.Text = 0 And chkBeihGetrennt.Checked = True Then
                    txtRGTarifIrBeihM.ForeColor = Color.Red
                Else
                    txtRGTarifIrBeihM.ForeColor = txtBeihlfeTarif.ForeColor
                End If
            Catch ex As Exception

            End Try

            Try
                If "0" & txtRGTarifIrBeihW.Text = 0 And chkBeihGetrennt.Checked = True Then
                    txtRGTarifIrBeihW.ForeColor = Color.Red
                Else
                    txtRGTarifIrBeihW.ForeColor = txtBeihlfeTarif.ForeColor
                End If
            Catch ex As Exception

            End Try


            Dim rowNr As Integer
            Dim dRow As DataRow
            Dim gRow As DataGridViewRow
            ' With no value rows, the grid falls back to ages 60 to 67 with empty rates.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                For Each dRow In dt.Rows
                    ' Only the first value row builds the grid. resetBhtGrid caps the start at 60,
                    ' so reintritt is read back from row 0: a first age of 62 gives a grid
                    ' starting at 60 and a reintritt of 60, not 62.
                    If reintritt = 0 Then
                        reintritt = dRow("RentenEintrittsalter")
                        resetBhtGrid(reintritt)
                        reintritt = grdBht.Rows(0).Cells(0).Value
                    End If
                    ' A row's grid index is its age minus the first row's age. For example, with a
                    ' first age of 58 the grid holds 58 to 67, and age 62 lands in row 4. Rows
                    ' are added for ages above 67.
                    rowNr = dRow("RentenEintrittsalter") - reintritt

                    ' Ages below the grid's start give a negative index and are dropped. The loop
                    ' grows the grid one age at a time, so age 70 on a 60 to 67 grid adds rows for
                    ' 68, 69 and 70.
                    If rowNr > -1 Then
                        Do While rowNr >= grdBht.Rows.Count
                            Dim k = grdBht.Rows.Add()
                            grdBht.Rows(k).Cells(0).Value = reintritt + k
                        Loop
                        gRow = grdBht.Rows(rowNr)
                        ' Rates go into the cells as text with two decimals, and saveBeihilfe
                        ' later reads these cells back.
                        gRow.Cells(1).Value = Format(dRow("tarif_m"), "#,##0.00")
                        gRow.Cells(2).Value = Format(dRow("tarif_w"), "#,##0.00")
                        ' The "0" prefix makes an empty cell read as zero before the red marking
                        ' is decided.
                        If (CDbl("0" & gRow.Cells(1).Value) = 0) And (chkBeihGetrennt.Checked = True) Then
                            gRow.Cells(1).Style.ForeColor = Color.Red
                        End If
                        If (CDbl("0" & gRow.Cells(2).Value) = 0) And (chkBeihGetrennt.Checked = True) Then
                            gRow.Cells(2).Style.ForeColor = Color.Red
                        End If
                    End If
                Next
            Else
                resetBhtGrid(reintritt)
            End If
#End Region

        Catch ex As Exception
            ' A failed load leaves the grid in whatever state it reached and only shows the
            ' message.
            show_msg("Fehler beim Laden der Beihilfetabelle: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds grdBht with one row per age from the start age up to 67 and leaves the rate columns
    ''' empty. A start above 60 is lowered to 60 and 0 means 60, so 55 gives 13 rows (55 to 67) and
    ''' 63 gives 8 rows (60 to 67).
    ''' </summary>
    Private Sub resetBhtGrid(reintritt As Integer)
        If reintritt > 60 Then
            reintritt = 60
        End If

        If reintritt = 0 Then
            reintritt = 60
        End If
        grdBht.Rows.Clear()
        For index As Integer = reintritt To 67
            Dim rInd = grdBht.Rows.Add
            grdBht.Rows.Item(rInd).Cells(0).Value = index
        Next
    End Sub

    ''' <summary>
    ''' Returns True when the tariff was saved, and also when the user declines to overwrite an
    ''' existing tariff of the same name. Returns False on invalid input or on any exception.
    ''' </summary>
    Private Function saveBeihilfe() As Boolean
        Try

            Me.Cursor = Cursors.WaitCursor

            ' Moving focus to the combo box and processing pending messages lets a cell or box
            ' still being edited finish its edit before the values are read.
            cmbBhtTabellen.Focus()
            Application.DoEvents()

            ' Empty boxes pass here and are stored as 0 further down; only non-empty, non-numeric
            ' text stops the save.
            If txtRGTarifWABeihM.TextLength > 0 Then
                If IsNumeric(txtRGTarifWABeihM.Text) = False Then
                    show_msg("Bitte geben Sie den Beihilfetarif für Waisen in Euro an", txtRGTarifWABeihM, True, MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
            If txtRGTarifWABeihW.TextLength > 0 Then
                If IsNumeric(txtRGTarifWABeihW.Text) = False Then
                    show_msg("Bitte geben Sie den Beihilfetarif für Waisen in Euro an", txtRGTarifWABeihW, True, MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
            If txtRGTarifIrBeihM.TextLength > 0 Then
                If IsNumeric(txtRGTarifIrBeihM.Text) = False Then
                    show_msg("Bitte geben Sie den Beihilfetarif für Invaliden in Euro an", txtRGTarifIrBeihM, True, MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
            If txtRGTarifIrBeihW.TextLength > 0 Then
                If IsNumeric(txtRGTarifIrBeihW.Text) = False Then
                    show_msg("Bitte geben Sie den Beihilfetarif für Invaliden in Euro an", txtRGTarifIrBeihW, True, MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            'Standardeinstellungen merken
            setSysPar("Beih-TarifBearb", cmbBhtTabellen.Text)

            Dim bhtId As Integer
            Dim mDs As clsMultiDS
            Dim dt As DataTable
            Dim dtRow As DataRow
            ' No SelectedValue means the name was typed rather than chosen. The name is looked up
            ' with its quotes doubled, and only within the current SQLBestand when that is greater
            ' than -1.
            If cmbBhtTabellen.SelectedValue Is Nothing Then
                Dim stmt As String
                If SQLBestand > -1 Then
                    stmt = "Select * from BhTarif where Name='" & cmbBhtTabellen.Text.Replace("'", "''") & "' AND SQLBestand=" & SQLBestand
                Else
                    stmt = "Select * from BhTarif where Name='" & cmbBhtTabellen.Text.Replace("'", "''") & "'"
                End If
                mDs = New clsMultiDS(stmt, "BhTarif", hpr5Conn, False, Nothing, True)
                dt = mDs.DataTable("BhTarif")
                If dt.Rows.Count > 0 Then
                    ' Answering No ends the method with True, and nothing is written.
                    If MsgBox("Tarif schon vorhanden! Wollen Sie diesen Tarif überschreiben?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.No Then
                        Return True
                    End If
                    bhtId = dt.Rows(0).Item("id")
                    ' The matching row is reloaded by its id so that mDs holds it for the update
                    ' below. Its old value rows are deleted before the grid rows are written
                    ' again.
                    mDs = New clsMultiDS("Select * from BhTarif where id=" & bhtId, "BhTarif", hpr5Conn, False, Nothing, True)
                    dtRow = mDs.DataTable("BhTarif").Rows(0)
                    hpr5Conn.CallSQL("Delete from bhtWerte where BhtId=" & bhtId, True, False)
                Else
                    ' A new tariff gets its id from the sequence, and the value rows below refer
                    ' to that same id.
                    bhtId = mDs.GetNextSequence("BhTarif", True)
                    dtRow = dt.NewRow
                    dtRow("Name") = cmbBhtTabellen.Text
                    dtRow("id") = bhtId
                    If SQLBestand > -1 Then dtRow("SQLBestand") = SQLBestand
                    dt.Rows.Add(dtRow)
                End If
            Else
                ' A chosen entry carries the tariff id as its value. All value rows of that tariff
                ' are deleted, so the grid replaces them entirely.
                bhtId = cmbBhtTabellen.SelectedValue
                mDs = New clsMultiDS("Select * from BhTarif where id=" & bhtId, "BhTarif", hpr5Conn, False, Nothing, True)
                dt = mDs.DataTable("BhTarif")

                dtRow = dt.Rows(0)
                hpr5Conn.CallSQL("Delete from bhtWerte where BhtId=" & bhtId, True, False)
            End If

            ' Empty or non-numeric header boxes are stored as 0.
            If IsNumeric(txtRGTarifWABeihM.Text) Then
                dtRow("waM") = txtRGTarifWABeihM.Text
            Else
                dtRow("waM") = 0
            End If
            If IsNumeric(txtRGTarifWABeihW.Text) Then
                dtRow("waW") = txtRGTarifWABeihW.Text
            Else
                dtRow("waW") = 0
            End If
            If IsNumeric(txtRGTarifIrBeihM.Text) Then
                dtRow("IrM") = txtRGTarifIrBeihM.Text
            Else
                dtRow("IrM") = 0
            End If
            If IsNumeric(txtRGTarifIrBeihW.Text) Then
                dtRow("IrW") = txtRGTarifIrBeihW.Text
            Else
                dtRow("IrW") = 0
            End If

            ' The header row is written first; the BhtWerte rows that follow point to it through
            ' bhtId.
            mDs.Update("BhTarif")

            ' Selecting by BhtId -1 gives the BhtWerte columns to add new rows to, one for each
            ' grid row.
            mDs = New clsMultiDS("Select * from BhtWerte where BhtId= -1", "BhtWerte", hpr5Conn, False, Nothing, True)
            dt = mDs.DataTable("BhtWerte")

            For Each dgRow As DataGridViewRow In grdBht.Rows
                dtRow = dt.NewRow
                dtRow("BhtId") = bhtId
                ' The "0" prefix turns an empty age or rate into zero; an age of 62 becomes "062",
                ' which the column stores as 62.
                dtRow("RentenEintrittsAlter") = "0" & dgRow.Cells(0).Value
                ' A cell that the column cannot convert is stored as 0 and signalled with a beep,
                ' and the save goes on.
                Try
                    If dgRow.Cells(1).Value Is Nothing Then
                        dtRow("tarif_m") = 0
                    Else
                        dtRow("tarif_m") = "0" & dgRow.Cells(1).Value
                    End If

                Catch ex As Exception
                    dtRow("tarif_m") = 0
                    Beep()
                End Try
                Try
                    If dgRow.Cells(2).Value Is Nothing Then
                        dtRow("tarif_w") = 0
                    Else
                        dtRow("tarif_w") = "0" & dgRow.Cells(2).Value
                    End If

                Catch ex As Exception
                    dtRow("tarif_w") = 0
                    Beep()
                End Try
                dt.Rows.Add(dtRow)
            Next

            mDs.Update("BhtWerte")

            ' saveBeihAlternativ reports its own errors and does not pass them on. The settings
            ' below and the success message follow whatever happened there.
            saveBeihAlternativ()
            setSysPar("Beihilfeausgaben", txtRgBeihilfeausgaben.Text)
            setSysPar("BeihAllgemein", chkBeihAllgemein.Checked)
            setSysPar("BeihAlternativ", chkBeihAlternativ.Checked)
            show_msg("Beihilfetabelle gespeichert.", Nothing, False, MsgBoxStyle.Information)

            ' Refills the panel from the stored settings, so it shows what was just saved.
            fillPnlBHT(getSysParAllItems)

            Me.Cursor = Cursors.Default

            Return True
        Catch ex As Exception
            show_msg("Fehler beim Speichern der Beihilfetabelle: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            ' The connection is closed after a successful save and after a failed one alike.
            If Not hpr5Conn Is Nothing AndAlso hpr5Conn.isClosed = False Then
                hpr5Conn.CloseConn()
            End If
            Me.Cursor = Cursors.Default
        End Try
        ' Only an exception leads here, since both the validation exits and the success path
        ' return earlier.
        Return False
    End Function
    ''' <summary>
    ''' Merges the rows of grdBeihAlternativVers (Typ "Versicherter") and grdBeihAlternativAng (Typ
    ''' "Partner") into the whole BhtAlternativ table, then writes every change with one Update. Any
    ''' exception is shown as its full text and not passed to the caller.
    ''' </summary>
    Private Sub saveBeihAlternativ()
        Try
            Dim mDs As New clsMultiDS("SELECT * FROM BhtAlternativ", "BhtAlternativ", hpr5Conn, False, Nothing, False)
            With mDs.DataTable("BhtAlternativ")
                Dim tRow As DataRow
                Dim updated As Boolean

                For Each gRow As DataGridViewRow In grdBeihAlternativVers.Rows
                    tRow = Nothing
                    ' A table row matches when it has the same ID as the grid row, whatever its
                    ' Typ, or when its Jahr equals the grid's year and its Typ is "Versicherter".
                    ' The first match found is reused, so a grid row without an ID updates the
                    ' stored row for that year instead of adding a second one.
                    For Each dRow As DataRow In .Rows
                        updated = False
                        If IsDBNull(dRow("ID")) Then
                            updated = False
                        Else
                            If IsDBNull(gRow.Cells(0).Value) Then
                                updated = False
                            Else
                                updated = (dRow("ID") = gRow.Cells(0).Value)
                            End If

                        End If
                        If (dRow("Jahr") = gRow.Cells(1).Value And dRow("Typ") & "" = "Versicherter") Or updated Then
                            tRow = dRow
                            Exit For
                        End If
                    Next

                    ' Without a match, a new row gets the Typ fixed here. In both cases Jahr,
                    ' Anzahl and Zahlungen are then copied from the grid.
                    If tRow Is Nothing Then
                        tRow = .NewRow
                        tRow("Typ") = "Versicherter"
                    End If
                    tRow("Jahr") = gRow.Cells(1).Value
                    tRow("Anzahl") = gRow.Cells(2).Value
                    tRow("Zahlungen") = gRow.Cells(3).Value
                    ' Only rows with an empty ID are added, which covers rows just made by NewRow.
                    ' Rows loaded with an ID are changed in place.
                    If IsDBNull(tRow("ID")) Then
                        .Rows.Add(tRow)
                    End If
                Next

                ' The same matching runs for the partner grid. Rows added by the first loop are
                ' searched too, but their Typ is "Versicherter" and their ID is empty, so they
                ' never match here.
                For Each gRow As DataGridViewRow In grdBeihAlternativAng.Rows
                    tRow = Nothing
                    For Each dRow As DataRow In .Rows
                        updated = False
                        If IsDBNull(dRow("ID")) Then
                            updated = False
                        Else
                            If IsDBNull(gRow.Cells(0).Value) Then
                                updated = False
                            Else
                                updated = (dRow("ID") = gRow.Cells(0).Value)
                            End If

                        End If
                        If (dRow("Jahr") = gRow.Cells(1).Value And dRow("Typ") & "" = "Partner") Or updated Then
                            tRow = dRow
                            Exit For
                        End If
                    Next
                    If tRow Is Nothing Then
                        tRow = .NewRow
                        tRow("Typ") = "Partner"
                    End If
                    tRow("Jahr") = gRow.Cells(1).Value
                    tRow("Anzahl") = gRow.Cells(2).Value
                    tRow("Zahlungen") = gRow.Cells(3).Value
                    If IsDBNull(tRow("ID")) Then
                        .Rows.Add(tRow)
                    End If
                Next
            End With
            ' Rows present in the table but in neither grid are left as they are by this Update.
            mDs.Update("BhtAlternativ")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

#Region "Tabcontrol-Tables"

#End Region

    ''' <summary>
    ''' Switches tabControl1 back to the tab named in tabLetztesAktivesName, first refilling its
    ''' panel where needed. The Mandant panel is reloaded with the id in txt_mp_MandantId, or with
    ''' -1 when that box is empty; the Person panel is reloaded with -1 only when no person id is
    ''' shown. Any other tab name, or a fill method that returns False, leaves flg False, and the
    ''' tab does not change.
    ''' </summary>
    Friend Sub goBack()
        Dim flg As Boolean

        Select Case tabLetztesAktivesName
            Case tabMandant.Name
                If txt_mp_MandantId.TextLength = 0 Then
                    flg = fillPnlMandant(-1)
                Else
                    flg = fillPnlMandant(txt_mp_MandantId.Text)
                End If
            Case tabPerson.Name
                If txtPersonId.TextLength = 0 Then
                    flg = fillPnlPerson(-1)
                Else
                    flg = True
                End If
            Case TabPageEAkte.Name
                flg = True
        End Select

        If flg = False Then Exit Sub

        ' alllowTabControlDeselect is True only for the duration of this SelectTab call.
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabLetztesAktivesName)
        alllowTabControlDeselect = False
    End Sub
End Class

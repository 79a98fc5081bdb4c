' Runs the Beihilfe tariff tab of FrmBestandNewLook, plus a few helpers used across the form.
' fillPnlBHT loads the tariff names into the combo box and restores the selection and options from
' system parameters. It then calls fillBhtGrid and fillBhtAlternativ to fill the age/rate grid and
' the year grid. saveBeihilfe writes both grids and the four rate boxes back to BhTarif, BhtWerte
' and BhtAlternativ, and ends by calling fillPnlBHT again. The bhtDoNothing flag is shared by
' fillPnlBHT and fillBhtGrid to hold off grid rebuilding while the combo is rebound; handle_sperre
' writes lock rows to Sperren, replacing the lock it took before, goBack returns to the last
' active tab and btnATZ_Click opens the ATZ dialog.
Option Strict Off
Option Explicit On

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes an edit lock for member mnr and person pnr by writing a row to Sperren, after deleting
    ''' the lock this form took last. A pnr of -1 means a lock on the whole Mandant, and -1 for both
    ''' only releases. Returns True when editing may go on and False when someone else holds the
    ''' lock. It also returns False after an error, because the Catch has no Return.
    ''' </summary>
    Private Function handle_sperre(mnr As Long, pnr As Long) As Boolean
        ' Static locals keep their values between calls on the same form, which is how the
        ' previously taken lock is known here.
        Static dbsperre As Integer = -1
        Static dbsperreMnr As Long = -1
        Static dbsperrePnr As Long = -1
        Try
            ' Without save permission no lock is written or released, and editing is allowed
            ' anyway.
            If Not berechtigungSpeichern Then Return True
            ' Either key above -1 means a lock is held, so it is deleted first and a new lock
            ' replaces it rather than adding to it.
            If dbsperreMnr > -1 Or dbsperrePnr > -1 Then
                Dim s As String
                s = "Delete from Sperren where Mitglied = " & dbsperreMnr & " and PersNr = " & dbsperrePnr
                hpr5Conn.CallSQL(s, True, True)
                dbsperreMnr = -1
                dbsperrePnr = -1
            End If
            ' Release-only call: both keys -1 leaves the form holding no lock.
            If (mnr = -1 And pnr = -1) Then
                dbsperreMnr = mnr
                dbsperrePnr = pnr
                Return True
            End If
            Dim sql As String
            sql = "Select * from Sperren where Mitglied = " & mnr & " and PersNr = " & pnr
            Dim msds As New clsMultiDS(sql, "Sperren", hpr5Conn, False, Nothing, True)
            Dim tblSperren As DataTable = msds.DataTable("Sperren")
            ' Any row found for this pair belongs to someone else, since this form's own lock was
            ' deleted just above.
            If tblSperren.Rows.Count > 0 Then
                StatusStripUnlockedIcon.Visible = False
                StatusStripLockedIcon.Visible = True
                If pnr = -1 Then
                    StatusStripLockedIcon.ToolTipText = "Mandant ist von " & tblSperren.Rows(0)("Anwender") & " gesperrt"
                Else
                    StatusStripLockedIcon.ToolTipText = "Person ist von " & tblSperren.Rows(0)("Anwender") & " gesperrt"
                End If
                show_msg(StatusStripLockedIcon.ToolTipText, Nothing, False, MsgBoxStyle.Exclamation)
                Return False
            Else
                Dim NewRow As DataRow = tblSperren.NewRow
                NewRow("Mitglied") = mnr
                NewRow("Persnr") = pnr
                NewRow("Datum") = Today
                ' The logged-on user name wins; appending "" turns Nothing into an empty string,
                ' so the registered name is used when it is missing or empty.
                If (angemeldeterBenutzer & "").Length > 0 Then
                    NewRow("Anwender") = angemeldeterBenutzer
                Else
                    NewRow("Anwender") = registrierterBenutzerName
                End If
                ' The name is cut to its first 50 characters, e.g. a 60-character name keeps
                ' characters 1 to 50.
                If (NewRow("anwender") & "").ToString.Length > 50 Then NewRow("anwender") = NewRow("anwender").ToString.Substring(0, 50)
                tblSperren.Rows.Add(NewRow)
                msds.Update("Sperren")
                ' The pair is remembered only after the insert succeeded, so the next call deletes
                ' exactly this row.
                dbsperreMnr = mnr
                dbsperrePnr = pnr
                dbsperre = SQLBestand
                StatusStripUnlockedIcon.Visible = True
                StatusStripLockedIcon.Visible = False
                If pnr = -1 Then
                    StatusStripUnlockedIcon.ToolTipText = "Mandant kann bearbeitet werden"
                Else
                    StatusStripUnlockedIcon.ToolTipText = "Person kann bearbeitet werden"
                End If
                show_msg("", Nothing, False, MsgBoxStyle.Exclamation)
                Return True
            End If
        Catch ex As Exception
            show_msg("Fehler beim Sperren: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Loads the tariff names into the combo box and restores the edited and active tariff names
    ''' and the three option check boxes from system parameters. It then rebuilds both grids.
    ''' </summary>
    Private Sub fillPnlBHT(ByVal colSysPar As Collection)
        Dim tabname As String
        Dim curTarif As String
        tabname = cmbBhtTabellen.SelectedText
        Try
            Dim sql As String
            ' When SQLBestand is above -1 the list holds only tariffs of that value; otherwise
            ' every tariff is listed.
            If SQLBestand > -1 Then
                sql = "Select Name,Id from BhTarif WHERE SQLBestand=" & SQLBestand & " order by Name"
            Else
                sql = "Select Name,Id from BhTarif order by Name"
            End If
            Dim msds As New clsMultiDS(sql, "BhTarif", hpr5Conn, False, Nothing, False)
            Dim Tarife As DataTable
            Tarife = msds.DataTable("BhTarif")
            ' While bhtDoNothing is True, fillBhtGrid returns at once; the flag covers the
            ' rebinding and text setting, and the grid is built by the explicit call below.
            bhtDoNothing = True
            cmbBhtTabellen.DataSource = Nothing
            ' With no tariffs the DataSource stays Nothing, so SelectedValue is not numeric and
            ' fillBhtGrid shows an empty age grid.
            If Tarife.Rows.Count <> 0 Then
                cmbBhtTabellen.DisplayMember = "Name"
                cmbBhtTabellen.ValueMember = "id"
                cmbBhtTabellen.DataSource = Tarife
            End If
            curTarif = getSysPar("Beih-TarifBearb", "Beispieltarif")
            ' Setting Text picks the list entry with that name if one exists; "Beispieltarif" is
            ' the fallback when no parameter is stored.
            cmbBhtTabellen.Text = curTarif
            curTarif = getSysPar("Beih-Tarif", "Beispieltarif")
            txtBeihlfeTarif.Text = curTarif
            bhtDoNothing = False

            fillBhtGrid()
            fillBhtAlternativ()

            txtRgBeihilfeausgaben.Text = getSysPar("Beihilfeausgaben", "0")
            chkBeihAllgemein.Checked = CBool(getSysPar("BeihAllgemein", "False"))
            chkBeihAlternativ.Checked = CBool(getSysPar("BeihAlternativ", "False"))
            ' Getrennt is checked only when neither of the other two options is.
            chkBeihGetrennt.Checked = Not chkBeihAllgemein.Checked And Not chkBeihAlternativ.Checked
        Catch ex As Exception
            show_msg("Fehler beim Laden der Beihilfe Tabellennamen!", Nothing, True, MsgBoxStyle.Exclamation)
            ' The flag is also cleared here, so a failed load does not leave fillBhtGrid blocked.
            bhtDoNothing = False
        End Try

    End Sub

    ''' <summary>
    ''' Shows the rows of BhtAlternativ (Jahr, Anzahl, Zahlungen) in the year grid. An empty table
    ''' gets three rows for the years before the Stichtag year, e.g. Stichtag year Y gives Y-1, Y-2
    ''' and Y-3, with Anzahl and Zahlungen left empty.
    ''' </summary>
    Private Sub fillBhtAlternativ()
        grdBeihAlternativ.Rows.Clear()
        Dim mds As New clsMultiDS("SELECT * FROM BhtAlternativ", "BhtAlternativ", hpr5Conn, False, Nothing, False)
        With mds.DataTable("BhtAlternativ")
            If .Rows.Count = 0 Then
                ' These rows exist only in memory; saveBeihAlternativ writes them when the user
                ' saves.
                For i = 1 To 3
                    Dim r As DataRow
                    r = .NewRow
                    r("Jahr") = CDate(getSettetRG("Stichtag", Now)).Year - i
                    .Rows.Add(r)
                Next
            End If
            For Each r As DataRow In .Rows
                Dim row As DataGridViewRow
                Dim i = grdBeihAlternativ.Rows.Add()
                row = grdBeihAlternativ.Rows(i)
                row.Cells(0).Value = r.Item("Jahr")
                row.Cells(1).Value = r.Item("Anzahl")
                row.Cells(2).Value = r.Item("Zahlungen")
            Next
        End With

    End Sub
    ''' <summary>
    ''' Rebuilds the age grid for the tariff chosen in the combo. Column 0 holds the pension entry
    ''' age, and columns 1 and 2 the tarif_m and tarif_w rates. The four text boxes get the tariff's
    ''' Waisen and Invaliden rates.
    ''' </summary>
    Private Sub fillBhtGrid()
        Dim RentenEintrittsAlter As Integer = 0
        If bhtDoNothing Then Exit Sub
        ' A non-numeric id means no tariff is chosen. The two checks turn the start age 0 into 60,
        ' giving eight empty rows for ages 60 to 67.
        If Not IsNumeric(cmbBhtTabellen.SelectedValue) Then
            If RentenEintrittsAlter > 60 Then RentenEintrittsAlter = 60
            If RentenEintrittsAlter = 0 Then RentenEintrittsAlter = 60
            grdBht.Rows.Clear()
            For i = RentenEintrittsAlter To 67
                Dim j = grdBht.Rows.Add()
                grdBht.Rows(j).Cells(0).Value = i
            Next
            Exit Sub
        End If
        Try
            Me.Cursor = Cursors.WaitCursor
            grdBht.Rows.Clear()

            Dim bhtClass As beihilfe.beihilfeTarif
            ' The tariff is read with the current states of the Allgemein and Alternativ check
            ' boxes.
            bhtClass = beihilfe.getBeihilfeTarif(cmbBhtTabellen.SelectedValue, Nothing, chkBeihAllgemein.Checked, chkBeihAlternativ.Checked)
            Dim tbl As DataTable

            tbl = bhtClass.werte
            txtRGTarifWABeihM.Text = bhtClass.WaM
            txtRGTarifWABeihW.Text = bhtClass.WaW
            txtRGTarifIrBeihM.Text = bhtClass.IrM
            txtRGTarifIrBeihW.Text = bhtClass.IrW
            Try
                ' The "0" prefix makes an empty box read as 0 and leaves numbers unchanged, e.g.
                ' "12" becomes "012", which is 12. A zero rate turns red, and text that cannot be
                ' converted throws into the empty Catch, so the colour stays as it was.
                If CDbl("0" & Me.txtRGTarifWABeihM.Text) = 0 Then Me.txtRGTarifWABeihM.ForeColor = Color.Red Else Me.txtRGTarifWABeihM.ForeColor = txtBeihlfeTarif.ForeColor
            Catch ex As Exception

            End Try
            Try
                If CDbl("0" & Me.txtRGTarifWABeihW.Text) = 0 Then Me.txtRGTarifWABeihW.ForeColor = Color.Red Else Me.txtRGTarifWABeihW.ForeColor = txtBeihlfeTarif.ForeColor

            Catch ex As Exception

            End Try
            Try

                If CDbl("0" & Me.txtRGTarifIrBeihM.Text) = 0 Then Me.txtRGTarifIrBeihM.ForeColor = Color.Red Else Me.txtRGTarifIrBeihM.ForeColor = txtBeihlfeTarif.ForeColor
            Catch ex As Exception

            End Try
            Try

                If CDbl("0" & Me.txtRGTarifIrBeihW.Text) = 0 Then Me.txtRGTarifIrBeihW.ForeColor = Color.Red Else Me.txtRGTarifIrBeihW.ForeColor = txtBeihlfeTarif.ForeColor
            Catch ex As Exception

            End Try

            If Not tbl Is Nothing Then
                If tbl.Rows.Count > 0 Then
                    For Each r As DataRow In tbl.Rows
                        ' The first value row sets the grid's start age, capped at 60. If that row
                        ' has age 63, the grid covers 60 to 67 and the row lands at index 3. Rows
                        ' are added for ages above 67.
                        If RentenEintrittsAlter = 0 Then
                            RentenEintrittsAlter = CInt(r.Item("RentenEintrittsalter"))
                            If RentenEintrittsAlter > 60 Then RentenEintrittsAlter = 60
                            If RentenEintrittsAlter = 0 Then RentenEintrittsAlter = 60
                            For i = RentenEintrittsAlter To 67
                                Dim j = grdBht.Rows.Add()
                                grdBht.Rows(j).Cells(0).Value = i
                            Next
                        End If
                        Dim row As DataGridViewRow
                        ' The row index is the age minus the start age; a negative index, for an
                        ' age below the start age, is skipped.
                        Dim rowIndex = CInt(r.Item("RentenEintrittsalter") - RentenEintrittsAlter)
                        If rowIndex > -1 Then
                            ' Ages past the last grid row extend the grid one row at a time, each
                            ' labelled start age plus its index. For example, start 60 and age 70
                            ' add rows 8 to 10 for ages 68 to 70.
                            Do While rowIndex >= grdBht.Rows.Count
                                Dim k = grdBht.Rows.Add()
                                grdBht.Rows(k).Cells(0).Value = RentenEintrittsAlter + k
                            Loop
                            row = grdBht.Rows(rowIndex)
                            ' Rates are shown with two decimals and thousands grouping; the checks
                            ' below mark a zero rate red.
                            row.Cells(1).Value = Format(r.Item("tarif_m"), "#,##0.00")
                            row.Cells(2).Value = Format(r.Item("tarif_w"), "#,##0.00")
                            If CDbl("0" & row.Cells(1).Value) = 0 Then row.Cells(1).Style.ForeColor = Color.Red
                            If CDbl("0" & row.Cells(2).Value) = 0 Then row.Cells(2).Style.ForeColor = Color.Red
                        End If

                    Next
                    ' Exit Sub inside Try still runs the Finally, so the cursor is reset.
                    Exit Sub
                End If
            End If

            ' Reached when the tariff has no value rows. RentenEintrittsAlter is still 0 here, so
            ' the grid lists ages 0 to 67.
            For i = RentenEintrittsAlter To 67
                Dim j = grdBht.Rows.Add()
                grdBht.Rows(j).Cells(0).Value = i
            Next
        Catch ex As Exception
            show_msg("Fehler beim Laden der Beihilfetabelle: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Checks the four rate boxes, writes the tariff header to BhTarif and replaces its BhtWerte
    ''' rows with the grid contents. It then saves the year grid and the option parameters and
    ''' reloads the panel. Returns True on success or when the user declines to overwrite, and False
    ''' on invalid input or an error.
    ''' </summary>
    Private Function saveBeihilfe() As Boolean
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Focus leaves the grids and DoEvents lets pending UI messages run before any value is
            ' read.
            Me.cmbBhtTabellen.Focus()
            Application.DoEvents()
            ' An empty box passes; only non-empty, non-numeric text stops the save, and that box
            ' gets the focus.
            If txtRGTarifWABeihM.TextLength > 0 AndAlso Not IsNumeric(txtRGTarifWABeihM.Text) Then
                show_msg("Bitte geben Sie den Beihilfetarif für Waisen in Euro an", txtRGTarifWABeihM, True, MsgBoxStyle.Exclamation)
                Return False
            End If
            If txtRGTarifWABeihW.TextLength > 0 AndAlso Not IsNumeric(txtRGTarifWABeihW.Text) Then
                show_msg("Bitte geben Sie den Beihilfetarif für Waisen in Euro an", txtRGTarifWABeihW, True, MsgBoxStyle.Exclamation)
                Return False
            End If
            If txtRGTarifIrBeihM.TextLength > 0 AndAlso Not IsNumeric(txtRGTarifIrBeihM.Text) Then
                show_msg("Bitte geben Sie den Beihilfetarif für Invaliden in Euro an", txtRGTarifIrBeihM, True, MsgBoxStyle.Exclamation)
                Return False
            End If
            If txtRGTarifIrBeihW.TextLength > 0 AndAlso Not IsNumeric(txtRGTarifIrBeihW.Text) Then
                show_msg("Bitte geben Sie den Beihilfetarif für Invaliden in Euro an", txtRGTarifIrBeihW, True, MsgBoxStyle.Exclamation)
                Return False
            End If
            Dim keys As New Collection
            Dim values As New Collection
            ' The edited tariff name is stored first, so fillPnlBHT reselects it after the save;
            ' the name stays stored even if the save stops later.
            keys.Add("Beih-TarifBearb")
            values.Add(cmbBhtTabellen.Text, "Beih-TarifBearb")
            setSysPar(keys, values)
            Dim msds As clsMultiDS
            Dim PrimaryKey As Integer
            Dim row As DataRow
            ' SelectedValue is Nothing when the typed name matches no list entry. The name is then
            ' looked up in BhTarif with single quotes doubled for the SQL literal, limited to
            ' SQLBestand when that is above -1.
            If cmbBhtTabellen.SelectedValue Is Nothing Then
                Dim sql As String
                If SQLBestand > -1 Then
                    sql = "Select * from BhTarif where Name='" & cmbBhtTabellen.Text.Replace("'", "''") & "' AND SQLBestand=" & SQLBestand
                Else
                    sql = "Select * from BhTarif where Name='" & cmbBhtTabellen.Text.Replace("'", "''") & "'"
                End If
                msds = New clsMultiDS(sql, "BhTarif", hpr5Conn, False, Nothing, True)
                Dim tblTarif = msds.DataTable("BhTarif")
                If tblTarif.Rows.Count > 0 Then
                    ' Declining returns True; nothing has been written by then except the name
                    ' parameter.
                    If MsgBox("Tarif schon vorhanden! Wollen Sie diesen Tarif überschreiben?", vbYesNo + vbQuestion, "HPR Pensionsrückstellung") = MsgBoxResult.No Then Return True

                    PrimaryKey = tblTarif.Rows(0)("id")
                    ' Reloading by id leaves msds holding just this one tariff row for the Update
                    ' below.
                    msds = New clsMultiDS("Select * from BhTarif where id=" & PrimaryKey, "BhTarif", hpr5Conn, False, Nothing, True)
                    row = msds.DataTable("BhTarif").Rows(0)

                    ' The old value rows are deleted here, before the new ones are written from
                    ' the grid further down.
                    hpr5Conn.CallSQL("Delete from bhtWerte where BhtId=" & PrimaryKey, True, False)
                Else
                    ' A new tariff takes its id from GetNextSequence, and that id is also the
                    ' BhtId of its value rows.
                    PrimaryKey = msds.GetNextSequence("BhTarif", True)
                    row = tblTarif.NewRow
                    row("Name") = Me.cmbBhtTabellen.Text
                    row("id") = PrimaryKey
                    If SQLBestand > -1 Then row("SQLBestand") = SQLBestand
                    tblTarif.Rows.Add(row)
                End If
            Else
                PrimaryKey = cmbBhtTabellen.SelectedValue
                msds = New clsMultiDS("Select * from BhTarif where id=" & PrimaryKey, "BhTarif", hpr5Conn, False, Nothing, True)
                row = msds.DataTable("BhTarif").Rows(0)
                hpr5Conn.CallSQL("Delete from bhtWerte where BhtId=" & PrimaryKey, True, False)
            End If

            ' Each rate field stores the entered number, or 0 for empty text; non-numeric text was
            ' already rejected above.
            If IsNumeric(txtRGTarifWABeihM.Text) Then
                row("waM") = txtRGTarifWABeihM.Text
            Else
                row("waM") = 0
            End If
            If IsNumeric(txtRGTarifWABeihW.Text) Then
                row("waW") = txtRGTarifWABeihW.Text
            Else
                row("waW") = 0
            End If
            If IsNumeric(txtRGTarifIrBeihM.Text) Then
                row("IrM") = txtRGTarifIrBeihM.Text
            Else
                row("IrM") = 0
            End If
            If IsNumeric(txtRGTarifIrBeihW.Text) Then
                row("IrW") = txtRGTarifIrBeihW.Text
            Else
                row("IrW") = 0
            End If
            msds.Update("BhTarif")

            ' The query with BhtId = -1 supplies the BhtWerte column layout, and each grid row is
            ' added to it as a new row under PrimaryKey.
            msds = New clsMultiDS("Select * from BhtWerte where BhtId= -1", "BhtWerte", hpr5Conn, False, Nothing, True)
            Dim tblBhts As DataTable
            tblBhts = msds.DataTable("BhtWerte")
            For Each zeile As DataGridViewRow In grdBht.Rows
                Dim bhtRow As DataRow
                bhtRow = tblBhts.NewRow
                bhtRow("BhtId") = PrimaryKey
                ' The "0" prefix turns an empty cell into "0" and keeps numbers, e.g. age 63
                ' becomes "063".
                bhtRow("RentenEintrittsAlter") = "0" & zeile.Cells(0).Value
                ' A rate that cannot be stored is replaced by 0 and signalled with a beep rather
                ' than stopping the save.
                Try
                    If zeile.Cells(1).Value Is Nothing Then
                        bhtRow("tarif_m") = 0
                    Else
                        bhtRow("tarif_m") = "0" & zeile.Cells(1).Value
                    End If
                Catch ex As Exception
                    bhtRow("tarif_m") = 0
                    Beep()
                End Try
                Try
                    If zeile.Cells(2).Value Is Nothing Then
                        bhtRow("tarif_w") = 0
                    Else
                        bhtRow("tarif_w") = "0" & zeile.Cells(2).Value
                    End If
                Catch ex As Exception
                    bhtRow("tarif_w") = 0
                    Beep()
                End Try

                tblBhts.Rows.Add(bhtRow)
            Next
            msds.Update("BhtWerte")
            ' saveBeihAlternativ passes its errors on, so a failure there stops the rest of the
            ' save.
            saveBeihAlternativ()
            setSysPar("Beihilfeausgaben", txtRgBeihilfeausgaben.Text)
            setSysPar("BeihAllgemein", CStr(chkBeihAllgemein.Checked))
            setSysPar("BeihAlternativ", CStr(chkBeihAlternativ.Checked))

            show_msg("Beihilfetabelle gespeichert.", Nothing, False, MsgBoxStyle.Exclamation)
            ' Reloading rereads the tariff list, so a newly created tariff appears in the combo
            ' with its id.
            fillPnlBHT(getSysParAllItems())
            Me.Cursor = Cursors.Default
            Return True
        Catch ex As Exception
            show_msg("Fehler beim Speichern der Beihilfetabelle: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            ' The Finally closes hpr5Conn on every path, including the early returns for invalid
            ' input or a declined overwrite.
            If hpr5Conn IsNot Nothing AndAlso Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
            Me.Cursor = Cursors.Default
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Writes the year grid back to BhtAlternativ. Each grid row updates the table row with the
    ''' same Jahr, found by a linear search, or else becomes a new row. Errors are rethrown to
    ''' saveBeihilfe.
    ''' </summary>
    Private Sub saveBeihAlternativ()
        Try
            Dim mds As New clsMultiDS("SELECT * FROM BhtAlternativ", "BhtAlternativ", hpr5Conn, False, Nothing, False)
            With mds.DataTable("BhtAlternativ")
                For Each r As DataGridViewRow In grdBeihAlternativ.Rows
                    Dim zeile As DataRow = Nothing
                    For Each row As DataRow In .Rows
                        If row.Item("Jahr") = r.Cells(0).Value Then
                            zeile = row
                            Exit For
                        End If
                    Next
                    If zeile Is Nothing Then
                        zeile = .NewRow
                        zeile.Item("Jahr") = r.Cells(0).Value
                    End If
                    zeile.Item("Anzahl") = r.Cells(1).Value
                    zeile.Item("Zahlungen") = r.Cells(2).Value
                    ' A row whose ID is DBNull is added to the table; rows loaded with an ID were
                    ' changed in place, and the Update saves them.
                    If IsDBNull(zeile("ID")) Then .Rows.Add(zeile)
                Next
            End With
            mds.Update("BhtAlternativ")
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the tab named in tabLetztesAktivesName. First it reloads an empty Mandant or
    ''' person panel when no record id is shown. A fill call returning False, or a tab name not
    ''' listed here, leaves the current tab selected.
    ''' </summary>
    Friend Sub goBack()
        Dim ok As Boolean
        Select Case tabLetztesAktivesName
            Case tabMandant.Name
                If txt_mp_MandantId.TextLength = 0 Then
                    ok = fillPnlMandant(-1)
                Else
                    ok = fillPnlMandant(txt_mp_MandantId.Text)
                End If
            Case tabPersonenDaten.Name
                ' With no person id shown, both the person panel and its own-fields panel are
                ' reset with -1; a shown person is kept as it is.
                If txtPersonId.TextLength = 0 Then
                    ok = fillPnlPerson(-1)
                    fillPnlEigeneFelder(-1)
                Else
                    ok = True
                End If
            Case TabPageEAkte.Name
                ok = True
        End Select
        If Not ok Then Exit Sub
        ' alllowTabControlDeselect is True only for the duration of the SelectTab call.
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabLetztesAktivesName)
        alllowTabControlDeselect = False
    End Sub

    ''' <summary>
    ''' Opens the frmATZ dialog for the loaded person, passing the person row, the retirement date
    ''' as Stichtag and the member number. The person is marked changed when the dialog reports
    ''' edits.
    ''' </summary>
    Private Sub btnATZ_Click(sender As Object, e As EventArgs)
        Dim f As New frmATZ
        Try
            Dim stichtag As Date
            ' The retirement date is computed only when a birth date is entered and
            ' vmb.buf_Altersrente_ab is above 0; otherwise Stichtag is Nothing, the default Date
            ' value.
            If txtGebDat.Text <> "" AndAlso vmb.buf_Altersrente_ab > 0 Then
                stichtag = RentenEintritt.getRentenEintrittsDatum(vmb.buf_Altersrente_ab, CDate(txtGebDat.Text))
            Else
                stichtag = Nothing
            End If
            ' CLng of an empty or non-numeric member number throws, which ends in the Catch
            ' message.
            f.init(mdsPersonen.DataTable("Person").Rows(0), stichtag,
                   CLng(txtPersonMID.Text), New cache)
            f.ShowDialog()
            If f.isDirty Then
                personIsDirty = True
                lblStatus.Text = "Geändert"
            End If
            f.Dispose()
            ' Setting f to Nothing after Dispose keeps the Finally from disposing it again; if an
            ' error comes first, the Finally does the disposing.
            f = Nothing
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13241: " & ex.Message, vbInformation, "HPR Pensionsrückstellung")
        Finally
            If f IsNot Nothing Then f.Dispose()
        End Try


    End Sub
End Class

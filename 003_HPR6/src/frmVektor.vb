' Lets a user view, edit and compute the yearly vector (a percentage and an amount per year) of
' one benefit kind for one person, and writes the result back into tables the caller supplies.
' init copies the inputs into fields, filters the caller's vector table to the chosen kind and
' fills the combo lists. fillFrm then loads that kind's dynamics settings into the controls and
' calls ausgabe to render the stored vector into a three-row grid whose columns are years.
' doComputeBasisvektor validates the inputs, gets a new vector from vektorBerechnung and writes it
' cell by cell through setTextMatrix, and personToDataRow and persTZtoDataRow copy the screen
' back. The doNothing flag blocks computation while the form is loading, and BerechneVektor runs
' the same chain without showing the form so that berechneVektoren can process many persons from
' the database in one batch.
Imports System.Text
Imports HPR6.PrAllg

<System.Runtime.InteropServices.ComVisible(False)>
Friend Class frmVektor

    ''' <summary>
    ''' Date of the pension promise, set by init; it is also the default start date when no stored
    ''' start date exists.
    ''' </summary>
    Private zusageDatum As Date
    Private sockelBetragEUR As String    'Basis - Anwartschaft Invalidenrente (zugesagte Invalidenrente)
    ''' <summary>
    ''' Start percentage for the salary-linked dynamics kind, read from the SockelBetragProz column
    ''' in fillFrm.
    ''' </summary>
    Private sockelBetragProz As String
    Private eintrittDatum As Date
    ''' <summary>
    ''' Retirement age in years; init replaces the default 65, and getRentenBeginn turns it into
    ''' RentenEintrittDatum.
    ''' </summary>
    Private privRenteAb As Integer = 65
    Private privGebDat As Date
    Private privPersonenGruppe As String
    Private RentenEintrittDatum As Date ' Alterrente ab Datum (voller Rentenanspruch)
    ''' <summary>
    ''' When True, year columns outside the window set by setTextMatrix stay visible; init sets it
    ''' for survivor and death-benefit kinds, and cmdShowAll sets it on request.
    ''' </summary>
    Private showAll As Boolean = False
    ''' <summary>
    ''' Kind code such as "Ar", "Ir" or "Sg"; it selects the column prefix in the dynamics row, the
    ''' vector table filter and the form title.
    ''' </summary>
    Private vektorArt As String
    Private personId As Long
    ''' <summary>
    ''' Either a DataTable (its first row is used) or a single DataRow; fillFrm and personToDataRow
    ''' tell the two apart with TypeName.
    ''' </summary>
    Private persDyn As Object
    Private tblPersVek As DataTable
    ''' <summary>
    ''' Default view of the caller's vector table, so rows edited or added through it land directly
    ''' in that table.
    ''' </summary>
    Private persVekView As DataView
    Private zusageDatumJahr As Integer
    Private doNothing As Boolean 'true während des Ladens des Formulars
    ''' <summary>
    ''' Filled by buildGrid from Bilmog.mntelVektor each time the grid is rebuilt.
    ''' </summary>
    Private vekBilMoG() As Decimal
    ''' <summary>
    ''' Reset to False by init and set to True after a successful computation.
    ''' </summary>
    Friend isDirty As Boolean = False
    Private versorgungsArt As String
    ''' <summary>
    ''' Caller's reduction-factor grid, kept by init so persTZtoDataRow can copy the edited rows
    ''' back; it is set to Nothing after that copy, so a second call does nothing.
    ''' </summary>
    Private privGrd As DataGridView

    ''' <summary>
    ''' Returns -1 when the amount box holds no number or the conversion fails, so callers can tell
    ''' "no usable amount" apart from a real value.
    ''' </summary>
    Friend Function getSockelBetrag() As Single
        Try
            If IsNumeric(txtSockelbetrag.Text) Then
                Return CSng(txtSockelbetrag.Text)
            End If
            Return -1
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Computes a vector without showing the form: load inputs, fill controls, compute, write back.
    ''' doNothing must be cleared before the computation because doComputeBasisvektor exits at once
    ''' while it is True. personToDataRow runs even when the computation returns False, so the grid
    ''' as rendered from the stored vector is written back in that case.
    ''' </summary>
    Friend Function BerechneVektor(ByRef persVek As DataTable, ByVal personId As Long,
                                   ByRef personDyn As Object, vektorArt As String,
                                   zusageDatum As String, sockelBetrag As String,
                                   eintrittDatum As Date, renteAb As Integer, gebDat As Date, versorgungsArt As String,
                                   personenGruppe As String, ByRef grdKuerzungsFaktor As DataGridView) As Boolean
        Call init(persVek, personId, personDyn, vektorArt, zusageDatum, sockelBetrag,
                   eintrittDatum, renteAb, gebDat, versorgungsArt, personenGruppe, grdKuerzungsFaktor)
        Call fillFrm()
        doNothing = False
        BerechneVektor = doComputeBasisvektor()
        Call personToDataRow()
    End Function

    Private Sub fillgrd()

    End Sub

    ''' <summary>
    ''' Copies the reduction-factor rows (year, factor) from this form's grid back into the caller's
    ''' grid. Rows whose first cell is empty, such as the new-row placeholder, are skipped.
    ''' </summary>
    Friend Sub persTZtoDataRow()
        ' Commits a cell still being edited, so the value typed last is part of the copy.
        grdKuerzungsFaktor.EndEdit()
        ' Nothing when init received no grid or when the rows were already copied back.
        If privGrd Is Nothing Then Exit Sub
        ' Cleared first so the caller's grid ends up as a copy of this form's grid instead of
        ' getting the rows appended again.
        privGrd.Rows.Clear()

        For Each row As DataGridViewRow In grdKuerzungsFaktor.Rows
            If row.Cells(0).Value Is Nothing Then
            Else
                Dim aRow As Integer = privGrd.Rows.Add
                privGrd.Rows(aRow).Cells(0).Value = row.Cells(0).Value
                privGrd.Rows(aRow).Cells(1).Value = row.Cells(1).Value
            End If
        Next
        privGrd = Nothing
    End Sub

    ''' <summary>
    ''' Copies all inputs into fields and prepares the controls, but shows nothing. Because of On
    ''' Error Resume Next, a failing step is skipped and the rest still runs; for example, a
    ''' zusageDatum that is not a date leaves the date fields at their defaults while everything
    ''' else is set.
    ''' </summary>
    Friend Sub init(ByRef persVek As DataTable, ByVal personId As Long,
                     ByRef personDyn As Object, vektorArt As String,
                     zusageDatum As String, sockelBetrag As String,
                     eintrittDatum As Date, renteAb As Integer, gebDat As Date, versorgungsArt As String,
                     personenGruppe As String, ByRef pgrdKuerzungsFaktor As DataGridView)
        On Error Resume Next
        ' Keeps event handlers from starting a computation while controls are being filled.
        doNothing = True
        Me.zusageDatum = CDate(zusageDatum)
        zusageDatumJahr = Year(CDate(zusageDatum))
        sockelBetragEUR = sockelBetrag
        ' Copies the caller's reduction-factor rows into the form's own grid so edits can be
        ' cancelled without touching the caller's grid.
        If Not pgrdKuerzungsFaktor Is Nothing Then
            privGrd = pgrdKuerzungsFaktor
            grdKuerzungsFaktor.Rows.Clear()
            Dim aRow As Integer
            For Each row As DataGridViewRow In pgrdKuerzungsFaktor.Rows
                If row.Cells(0).Value Is Nothing Then
                Else
                    aRow = grdKuerzungsFaktor.Rows.Add
                    grdKuerzungsFaktor.Rows(aRow).Cells(0).Value = row.Cells(0).Value
                    grdKuerzungsFaktor.Rows(aRow).Cells(1).Value = row.Cells(1).Value
                End If
            Next
        End If

        Me.eintrittDatum = eintrittDatum
        privRenteAb = renteAb
        privGebDat = gebDat
        Me.vektorArt = vektorArt
        Me.versorgungsArt = versorgungsArt
        privPersonenGruppe = personenGruppe
        ' The window title names the benefit kind; codes not listed here leave the title
        ' unchanged.
        Select Case vektorArt
            Case "Ar"
                Text = "Vektorenermittlung Altersrente"
            Case "Arh"
                Text = "Vektorenermittlung Hinterbliebenenrente bei Tod nach Renteneintritt"
            Case "Ir"
                Text = "Vektorenermittlung Invalidenrente"
            Case "Irh"
                Text = "Vektorenermittlung Hinterbliebenenrente bei Tod als Invalide"
            Case "Hr"
                Text = "Vektorenermittlung Hinterbliebenenrente"
            Case "Sg"
                Text = "Vektorenermittlung Sterbegeld"
            Case "ArSg"
                Text = "Vektorenermittlung Sterbegeld nach Renteneintritt"
            Case "IrSg"
                Text = "Vektorenermittlung Sterbegeld als Invalide"
        End Select
        ' The filter keeps only this kind's vector rows, so the position in the view matches the
        ' grid column (view row n is column n+1) in ausgabe and personToDataRow.
        persVekView = persVek.DefaultView
        persVekView.RowFilter = "VektorArt='" & vektorArt & "'"
        Me.personId = personId
        persDyn = personDyn
        ' Must follow the assignment of privGebDat and privRenteAb above, because getRentenBeginn
        ' reads both.
        RentenEintrittDatum = getRentenBeginn(privRenteAb)

        ' These item texts are the same strings that handleScreen, fillFrm, buildGrid and
        ' doComputeBasisvektor compare against, so renaming an item means changing those
        ' comparisons too.
        cmbDynArt.Items.Clear()
        cmbDynArt.Items.Add("Individuell")
        cmbDynArt.Items.Add("Keine")
        cmbDynArt.Items.Add("Steigerung (Betrag)")
        cmbDynArt.Items.Add("Steigerung (Prozent)")
        cmbDynArt.Items.Add("m/n-tel ab Startdatum")
        cmbDynArt.Items.Add("m/n-tel ab Eintritt")
        cmbDynArt.Items.Add("m/n-tel ab Zusage")
        cmbDynArt.Items.Add("Gehaltsabhängig (Steigerung %)")
        cmbDynArt.Items.Add("m/n-tel bis 65 + Steigerung %")

        cmbBegrArt.Items.Clear()
        cmbBegrArt.Items.Add("Keine Begrenzung")
        cmbBegrArt.Items.Add("(maximale) Anzahl Steigerungen")
        cmbBegrArt.Items.Add("Begrenzung auf Höchstbetrag")

        ' Default start date; fillFrm overwrites it with the stored start date of the kind when
        ' one exists.
        txtStartDatum.Text = Format(CDate(zusageDatum), "dd.MM.yyyy")
        isDirty = False
        doNothing = False

        ' Survivor and death-benefit kinds show every year column, not just the window around
        ' employment and retirement.
        Select Case vektorArt
            Case "Sg", "Hr", "Arh", "Irh", "ArSg", "IrSg"
                showAll = True
        End Select
    End Sub

    ''' <summary>
    ''' Enables only the inputs the chosen dynamics kind uses; the reduction-factor grid is disabled
    ''' first and turned back on only for the increase kinds and the salary-linked kind. A text that
    ''' matches no case (for example an empty one) leaves the text boxes as they were.
    ''' </summary>
    Private Sub handleScreen()
        grdKuerzungsFaktor.Enabled = False
        Select Case cmbDynArt.Text
            Case "Individuell"
                txtBegrWert.Enabled = False
                txtDynBetrag.Enabled = False
                txtDynWartezeit.Enabled = False
                txtWartezeit.Enabled = False
                txtSockelbetrag.Enabled = False
            Case "Keine"
                txtBegrWert.Enabled = False
                txtDynBetrag.Enabled = False
                txtDynWartezeit.Enabled = False
                txtWartezeit.Enabled = False
                txtSockelbetrag.Enabled = False
            Case "Steigerung (Betrag)", "Steigerung (Prozent)"
                txtBegrWert.Enabled = False
                txtDynBetrag.Enabled = True
                txtDynWartezeit.Enabled = True
                txtWartezeit.Enabled = True
                ' The limit value box is used only when a limit kind is chosen; "Keine Begrenzung"
                ' leaves it disabled.
                Select Case cmbBegrArt.Text
                    Case "Keine Begrenzung"
                        txtBegrWert.Enabled = False
                    Case "(maximale) Anzahl Steigerungen", "Begrenzung auf Höchstbetrag"
                        txtBegrWert.Enabled = True
                End Select
                txtSockelbetrag.Enabled = True
                grdKuerzungsFaktor.Enabled = True
            Case "Gehaltsabhängig (Steigerung %)"
                txtBegrWert.Enabled = False
                txtDynBetrag.Enabled = True
                txtDynWartezeit.Enabled = True
                txtWartezeit.Enabled = True
                Select Case cmbBegrArt.Text
                    Case "Keine Begrenzung"
                        txtBegrWert.Enabled = False
                    Case "(maximale) Anzahl Steigerungen", "Begrenzung auf Höchstbetrag"
                        txtBegrWert.Enabled = True
                End Select
                txtSockelbetrag.Enabled = True
                grdKuerzungsFaktor.Enabled = True
            ' "Beamtenrecht" is not among the items init adds, but the combo text can still arrive
            ' from the stored dynamics row through fillFrm.
            Case "Beamtenrecht", "m/n-tel ab Startdatum", "m/n-tel ab Eintritt", "m/n-tel ab Zusage"
                txtBegrWert.Enabled = False
                txtDynBetrag.Enabled = False
                txtDynWartezeit.Enabled = False
                txtWartezeit.Enabled = False
                txtSockelbetrag.Enabled = False

            ' This kind takes only the increase rate; start amount and waiting times stay locked.
            Case "m/n-tel bis 65 + Steigerung %"
                txtBegrWert.Enabled = False
                txtDynBetrag.Enabled = True
                txtDynWartezeit.Enabled = False
                txtWartezeit.Enabled = False
                txtSockelbetrag.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' Drops the references to the caller's tables and stores the window position as "Top;Left",
    ''' the format frmVektor_Load reads back.
    ''' </summary>
    Private Sub frmVektor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        persDyn = Nothing
        tblPersVek = Nothing
        persVekView = Nothing
        My.Settings.frmVek = CStr(Top) & ";" & CStr(Left)
    End Sub

    ''' <summary>
    ''' Restores the saved window position and fills the controls. Each coordinate is applied only
    ''' when it is positive, and a missing or non-numeric part (for example an empty setting, where
    ''' values(1) does not exist) is ignored by its own Try block.
    ''' </summary>
    Private Sub frmVektor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        doNothing = True
        Dim Settings As String = My.Settings.frmVek
        Dim values() As String = Settings.Split(";"c)
        Try
            If CDbl(values(0)) > 0 Then Top = CInt(values(0))
        Catch ex As Exception
        End Try
        Try
            If CDbl(values(1)) > 0 Then Left = CInt(values(1))
        Catch ex As Exception
        End Try

        Call General.initHelp(HelpProvider1)
        fillFrm()
        setzeFarben(Me)
        ' Computing is allowed only for users with save permission.
        cmdBerechnen.Enabled = HPRSettings.berechtigungSpeichern
        cmdBerechnen.Focus()
        doNothing = False
        General.changeCHMPath(HelpProvider1)
    End Sub

    Private Sub btnBerechnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        doComputeBasisvektor()
    End Sub

    ''' <summary>
    ''' Validates the inputs, rebuilds the grid and fills it with a newly computed vector. Returns
    ''' True on success; it returns False without computing while doNothing is set, when plausi or
    ''' plausi_basisvektor fails, for "Individuell" (the vector is typed in by hand), for a missing
    ''' or pre-1900 start date, and on any runtime error, which is reported through the Fehler
    ''' label.
    ''' </summary>
    Private Function doComputeBasisvektor() As Boolean
        Dim start As Integer, resulta(116, 3) As String, StartDatum As Date
        If doNothing Then Exit Function
        If Not plausi() Then Exit Function
        On Error GoTo Fehler
        doComputeBasisvektor = False
        ' A hand-entered vector must not be overwritten by a computed one.
        If cmbDynArt.Text = "Individuell" Then
            Exit Function
        End If
        If Not IsDate(txtStartDatum.Text) Then
            MsgBox("Startdatum fehlt", MsgBoxStyle.Information)
            txtStartDatum.Focus()
            Exit Function
        End If
        ' Normalises the start date to dd.MM.yyyy, e.g. "1.2.2020" becomes "01.02.2020", so the
        ' length check and later CDate calls see one fixed format.
        txtStartDatum.Text = Format(CDate(txtStartDatum.Text), "dd.MM.yyyy")
        If txtStartDatum.Text.Length <> 10 Then Exit Function
        StartDatum = CDate(txtStartDatum.Text)
        If StartDatum.Year < 1900 Then
            MsgBox("Startdatum falsch", MsgBoxStyle.Information)
            txtStartDatum.Focus()
            Exit Function
        End If
        ' A non-numeric start amount is treated as 0 instead of stopping the computation.
        If Not IsNumeric(txtSockelbetrag.Text) Then txtSockelbetrag.Text = CStr(0)

        If Not plausi_basisvektor() Then
            Exit Function
        Else
            ' DateTime.MinValue gives day and month 1, so every year cell starts as 01.01.;
            ' setTextMatrix then overwrites the cells that the result fills.
            Call buildGrid(DateTime.MinValue)
            ' The retirement date is passed twice: once for the person's own retirement age and
            ' once for age 65, both worked out from privGebDat.
            resulta = vektorBerechnung.doComputeBasisVektor(txtSockelbetrag.Text, CDate(txtStartDatum.Text), privGebDat, txtWartezeit.Text, txtDynWartezeit.Text, cmbDynArt.Text, txtDynBetrag.Text, eintrittDatum, zusageDatum, cmbBegrArt.Text, txtBegrWert.Text, RentenEintrittDatum, privRenteAb, getRentenBeginn(65), grdKuerzungsFaktor)
            Dim m As Integer = resulta.GetUpperBound(0)
            ' Resizes only the second dimension to indices 0..3, so the column lookups below do
            ' not fail whatever width the result had.
            ReDim Preserve resulta(m, 3)
            ' Result row "start" goes to grid column start+1, because column 0 holds the row
            ' labels; the last result row is not displayed.
            For start = 0 To resulta.GetUpperBound(0) - 1
                Call setTextMatrix(start + 1, 0, resulta(start, vektorBerechnung.cjahr))
                ' Code 2 writes the percentage row and code 3 writes the amount row; in
                ' setTextMatrix the first argument is the grid column.
                Call setTextMatrix(start + 1, 2, numToText(resulta(start, vektorBerechnung.cprozent), "JJ4J", 1))
                Call setTextMatrix(start + 1, 3, numToText(resulta(start, vektorBerechnung.cbetrag), "JJ2J", 1))
            Next start
            vekGrid.AutoResizeColumns()
        End If
        ' Marks that the grid now holds values not yet written back.
        isDirty = True
        doComputeBasisvektor = True
        Exit Function
Fehler:
        MsgBox("Fehler bei der Berechnung: " & Err.Description, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
    End Function

    ''' <summary>
    ''' Despite the parameter names, "row" is the grid column and "col" is the grid row, so
    ''' textMatrix(5, 0) reads the year cell of column 5. Returns "" when the column does not exist
    ''' or any error occurs.
    ''' </summary>
    Private Function textMatrix(ByVal row As Integer, ByVal col As Integer) As String
        Try
            If vekGrid.Rows(col).Cells.Count > row Then
                textMatrix = CStr(vekGrid.Rows(col).Cells(row).Value)
                Exit Function
            End If
            textMatrix = ""
        Catch ex As Exception
            textMatrix = ""
        End Try
    End Function

    ''' <summary>
    ''' Writes one value into the three-row grid. "row" is the grid column, and col is a code: 0 for
    ''' the year row, 2 for the percentage row (grid row 1) and 3 for the amount row (grid row 2);
    ''' code 1 writes nothing. Any exception is swallowed, so a value that fails to convert leaves
    ''' the cell as it was.
    ''' </summary>
    Private Sub setTextMatrix(ByVal row As Integer, ByVal col As Integer, ByVal value As String)
        Dim enggras As Date
        Try
            ' A year column is visible when its date lies from one year before entry up to two
            ' years after retirement. Example: entry 01.04.2010 and retirement 01.01.2040 show
            ' dates from 01.04.2009 up to (but not including) 01.01.2042; other columns follow
            ' showAll.
            enggras = DateAdd(DateInterval.Year, -1, eintrittDatum) 'Ausnahme Engres
            ' For "m/n-tel ab Startdatum" with a start date earlier than entry, the window opens
            ' one year before the start date instead.
            If cmbDynArt.Text = "m/n-tel ab Startdatum" AndAlso IsDate(txtStartDatum.Text) Then
                If CDate(txtStartDatum.Text) < eintrittDatum Then
                    enggras = DateAdd(DateInterval.Year, -1, CDate(txtStartDatum.Text)) 'Ausnahme Engres
                End If
            End If
            Select Case col
                Case 0
                    ' Adds a column when the target index is past the current column count.
                    If vekGrid.ColumnCount > row Then
                        vekGrid.Rows(0).Cells(row).Value = value
                    Else
                        vekGrid.ColumnCount = vekGrid.ColumnCount + 1
                        vekGrid.Rows(0).Cells(row).Value = value
                    End If
                    ' An empty year marks the end of the table; that column is hidden unless
                    ' showAll is set.
                    If value = "" Then 'Tabellenende
                        If vekGrid.Rows(0).Cells.Count > row Then
                            vekGrid.Columns(row).Visible = showAll
                        End If
                    Else
                        If enggras <= CDate(value) AndAlso CDate(value) < DateAdd(DateInterval.Year, 2, RentenEintrittDatum) Then
                            If vekGrid.Rows(0).Cells.Count > row Then vekGrid.Columns(row).Visible = True
                        Else
                            If row < vekGrid.Columns.Count Then
                                vekGrid.Columns(row).Visible = showAll
                            End If
                        End If
                    End If
                Case 1 'prozentzahlen werden nicht mehr angzeit
                Case 2
                    If vekGrid.Rows(0).Cells.Count > row Then
                        If value = "" Then
                            value = "0"
                        End If
                        ' An empty percentage counts as 0 and is rounded to four decimals; a
                        ' non-numeric value makes CSng fail, and the Catch leaves the cell
                        ' unchanged.
                        vekGrid.Rows(1).Cells(row).Value = General.runden(CSng(value), 4)
                    End If
                Case 3
                    If vekGrid.Rows(0).Cells.Count > row Then
                        vekGrid.Rows(2).Cells(row).Value = numToText(value, "JJ2J", 1)
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: every column is removed, 117 columns (0 to 116) are added,
    ''' and three rows are created for year, percentage and amount, with the labels in column 0. All
    ''' year columns start hidden except in "Individuell" mode; setTextMatrix later shows the
    ''' columns that fall inside its window.
    ''' </summary>
    Private Sub buildGrid(ByVal vekDate As Date)
        Dim start As Integer, helper As Integer
        helper = 1
        Try
            For start = vekGrid.Columns.Count - 1 To 0 Step -1
                vekGrid.Columns.Remove(vekGrid.Columns(start).Name)
            Next start
        Catch ex As Exception
            MsgBox("Fehler beim Erstellen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        Try
            For start = 0 To 116
                vekGrid.Columns.Add(CStr(start), "")
            Next start
        Catch ex As Exception
            MsgBox("Fehler beim Erstellen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        Try
            vekGrid.Rows.Add()
            vekGrid.Rows.Add()
            vekGrid.Rows.Add()
            ' Set after adding the three rows so the grid shows no extra row for new entries.
            vekGrid.AllowUserToAddRows = False

            vekGrid.Rows(0).Cells(0).Value = "Jahr"
            vekGrid.Rows(1).Cells(0).Value = "Vektor (%)"
            vekGrid.Rows(2).Cells(0).Value = "Betrag (EUR)"

            vekBilMoG = Bilmog.mntelVektor(eintrittDatum, privGebDat, privRenteAb, privPersonenGruppe)
            ' Amount-based kinds show the amount row and hide the percentage row; every other kind
            ' shows percentages.
            If cmbDynArt.Text = "Steigerung (Betrag)" OrElse cmbDynArt.Text = "Individuell" OrElse cmbDynArt.Text = "Zielwert" Then
                vekGrid.Rows(1).Visible = False
                vekGrid.Rows(2).Visible = True
            Else
                vekGrid.Rows(1).Visible = True
                vekGrid.Rows(2).Visible = False
            End If
            vekGrid.Columns(0).Visible = True
            With vekGrid.Rows(0)
                ' Column n gets the date with birth year + n, taking day and month from vekDate.
                ' Example: vmb.buf_gebdat in 1970 and vekDate 15.03.2020 give "15.03.1971" in
                ' column 1 and "15.03.2086" in column 116. The year comes from vmb.buf_gebdat, not
                ' privGebDat; in the code shown here berechneVektoren sets it.
                For start = 0 To .Cells.Count - 2
                    .Cells(start + 1).Value = Format(DateSerial(vmb.buf_gebdat.Year + helper + start, vekDate.Month, vekDate.Day), "dd.MM.yyyy")
                Next start
            End With
            Try
                ' In hand-entry mode a column stays visible only when its year cell is numeric and
                ' at least helper - 1, which is 0.
                If cmbDynArt.Text = "Individuell" Then
                    With vekGrid.Rows(0)
                        For start = 1 To 116
                            If IsNumeric(.Cells(start).Value) AndAlso .Cells(start).Value >= helper - 1 Then
                                vekGrid.Columns(start).Visible = True
                            Else
                                vekGrid.Columns(start).Visible = False
                            End If
                        Next start
                    End With
                Else
                    For start = 1 To 116
                        vekGrid.Columns(start).Visible = False
                    Next start
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Erstellen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                Exit Sub
            End Try
        Catch ex As Exception
            MsgBox("Fehler beim Erstellen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Checks the inputs a computed vector needs and shows the first problem through show_msg. It
    ''' returns True only when all checks pass; the first call to show_msg, with an empty text,
    ''' clears an earlier message.
    ''' </summary>
    Private Function plausi_basisvektor() As Boolean
        plausi_basisvektor = False

        'Check Startdatum
        show_msg("", Nothing, True, MsgBoxStyle.Exclamation)
        If Not IsDate(txtStartDatum.Text) Then
            show_msg("Startdatum fehlt", Nothing, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If
        ' A start date before the birth date is rejected.
        If CDate(txtStartDatum.Text) < privGebDat Then
            show_msg("Startdatum falsch", Nothing, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If

        ' For the salary-linked kind the start box holds a percentage, so it must be numeric and
        ' at most 99.
        If cmbDynArt.Text = "Gehaltsabhängig (Steigerung %)" Then
            If Not IsNumeric(txtSockelbetrag.Text) Then
                show_msg("Der Startbetrag muß größer 0 sein.", txtSockelbetrag, True, MsgBoxStyle.Exclamation)
                Exit Function
            End If
            If CDbl(txtSockelbetrag.Text) > 99 Then
                show_msg("Tragen Sie im Feld 'Start %' einen Wert zwischen 0 und 100 ein", txtSockelbetrag, True, MsgBoxStyle.Exclamation)
                Exit Function
            End If
        End If
        If CDbl("0" & sockelBetragEUR) = 0 Then
        End If
        ' Prefixing "0" lets an empty value convert to 0 instead of failing (65 becomes "065",
        ' which is 65); a retirement age of 0 is rejected.
        If CInt("0" & privRenteAb) = 0 Then
            Call show_msg("Das 'Rente ab' Datum ist nicht korrekt eingetragen", Nothing, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If
        If isDatum(CStr(zusageDatum)) = False Then
            Call show_msg("Das Zusagedatum ist nicht korrekt eingetragen", Nothing, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If
        ' This checks the amount given to init, not the text box.
        If Not IsNumeric(sockelBetragEUR) Then
            Call show_msg("Der Sockelbetrag ist nicht korrekt eingetragen", Nothing, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If
        If isDatum(CStr(eintrittDatum)) = False Then
            Call show_msg("Das Eintrittdatum ist nicht korrekt eingetragen", Nothing, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If
        If Not IsNumeric(privRenteAb) Then
            Call show_msg("Das Renteneintrittsalter ist nicht korrekt eingetragen", Nothing, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If
        If isDatum(CStr(privGebDat)) = False Then
            Call show_msg("Das Geburtsdatum ist nicht korrekt eingetragen", Nothing, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If
        plausi_basisvektor = True
    End Function

    ''' <summary>
    ''' Converts a retirement age into a date through RentenEintritt together with privGebDat, so
    ''' privGebDat must already be set.
    ''' </summary>
    Private Function getRentenBeginn(ByVal renteAb As Integer) As Date
        getRentenBeginn = RentenEintritt.getRentenEintrittsDatum(renteAb, privGebDat)
    End Function

    ''' <summary>
    ''' Loads the stored dynamics settings of the current kind into the controls, fills in defaults,
    ''' sets the start value and renders the stored vector. With an empty dynamics table it exits
    ''' before anything is rendered.
    ''' </summary>
    Private Sub fillFrm()
        Dim personDynRow As DataRow
        Dim errMsg As String
        Try
            If TypeName(persDyn) = "DataTable" Then
                If persDyn.Rows.Count = 0 Then Exit Sub
                personDynRow = persDyn.Rows(0)
            Else
                personDynRow = persDyn
            End If

            Try
                ' Each kind reads its own column set; the prefix is the kind code, except that
                ' "Sg" uses "Stg" and the two combined kinds use "ArStg" and "IrStg".
                Select Case vektorArt
                    Case "Ar"
                        ' The stored text "Keine Dynamik" is shown as the combo item "Keine"; any
                        ' other stored text is shown unchanged.
                        If "" & personDynRow("ArAnwDynArt") = "Keine Dynamik" Then
                            cmbDynArt.Text = "Keine"
                        Else
                            cmbDynArt.Text = "" & personDynRow("ArAnwDynArt")
                        End If
                        txtDynBetrag.Text = "" & personDynRow("ArAnwDynBetrag")
                        cmbBegrArt.Text = "" & personDynRow("ArBegrArt")
                        txtBegrWert.Text = "" & personDynRow("ArBegrWert")
                        txtWartezeit.Text = "" & personDynRow("ArWartezeit")
                        txtDynWartezeit.Text = "" & personDynRow("ArDynWartezeit")
                        txtStartDatum.Text = "" & personDynRow("ArStartDatum")
                    Case "Arh"
                        If "" & personDynRow("ArhAnwDynArt") = "Keine Dynamik" Then
                            cmbDynArt.Text = "Keine"
                        Else
                            cmbDynArt.Text = "" & personDynRow("ArhAnwDynArt")
                        End If
                        txtDynBetrag.Text = "" & personDynRow("ArhAnwDynBetrag")
                        cmbBegrArt.Text = "" & personDynRow("ArhBegrArt")
                        txtBegrWert.Text = "" & personDynRow("ArhBegrWert")
                        txtWartezeit.Text = "" & personDynRow("ArhWartezeit")
                        txtDynWartezeit.Text = "" & personDynRow("ArhDynWartezeit")
                        txtStartDatum.Text = "" & personDynRow("ArhStartDatum")
                    Case "Ir"
                        If "" & personDynRow("IrAnwDynArt") = "Keine Dynamik" Then
                            cmbDynArt.Text = "Keine"
                        Else
                            cmbDynArt.Text = "" & personDynRow("IrAnwDynArt")
                        End If
                        txtDynBetrag.Text = "" & personDynRow("IrAnwDynBetrag")
                        cmbBegrArt.Text = "" & personDynRow("IrBegrArt")
                        txtBegrWert.Text = "" & personDynRow("IrBegrWert")
                        txtWartezeit.Text = "" & personDynRow("IrWartezeit")
                        txtDynWartezeit.Text = "" & personDynRow("IrDynWartezeit")
                        txtStartDatum.Text = "" & personDynRow("IrStartDatum")
                    Case "Irh"
                        If "" & personDynRow("IrhAnwDynArt") = "Keine Dynamik" Then
                            cmbDynArt.Text = "Keine"
                        Else
                            cmbDynArt.Text = "" & personDynRow("IrhAnwDynArt")
                        End If
                        txtDynBetrag.Text = "" & personDynRow("IrhAnwDynBetrag")
                        cmbBegrArt.Text = "" & personDynRow("IrhBegrArt")
                        txtBegrWert.Text = "" & personDynRow("IrhBegrWert")
                        txtWartezeit.Text = "" & personDynRow("IrhWartezeit")
                        txtDynWartezeit.Text = "" & personDynRow("IrhDynWartezeit")
                        txtStartDatum.Text = "" & personDynRow("IrhStartDatum")
                    Case "Hr"
                        If "" & personDynRow("HrAnwDynArt") = "Keine Dynamik" Then
                            cmbDynArt.Text = "Keine"
                        Else
                            cmbDynArt.Text = "" & personDynRow("HrAnwDynArt")
                        End If
                        txtDynBetrag.Text = "" & personDynRow("HrAnwDynBetrag")
                        cmbBegrArt.Text = "" & personDynRow("HrBegrArt")
                        txtBegrWert.Text = "" & personDynRow("HrBegrWert")
                        txtWartezeit.Text = "" & personDynRow("HrWartezeit")
                        txtDynWartezeit.Text = "" & personDynRow("HrDynWartezeit")
                        txtStartDatum.Text = "" & personDynRow("HrStartDatum")
                    Case "Sg"
                        If "" & personDynRow("StgAnwDynArt") = "Keine Dynamik" Then
                            cmbDynArt.Text = "Keine"
                        Else
                            cmbDynArt.Text = "" & personDynRow("StgAnwDynArt")
                        End If
                        txtDynBetrag.Text = "" & personDynRow("StgAnwDynBetrag")
                        cmbBegrArt.Text = "" & personDynRow("StgBegrArt")
                        txtBegrWert.Text = "" & personDynRow("StgBegrWert")
                        txtWartezeit.Text = "" & personDynRow("StgWartezeit")
                        txtDynWartezeit.Text = "" & personDynRow("StgDynWartezeit")
                        txtStartDatum.Text = "" & personDynRow("StgStartDatum")
                    Case "ArSg"
                        If "" & personDynRow("ARStgAnwDynArt") = "Keine Dynamik" Then
                            cmbDynArt.Text = "Keine"
                        Else
                            cmbDynArt.Text = "" & personDynRow("ArStgAnwDynArt")
                        End If
                        txtDynBetrag.Text = "" & personDynRow("ArStgAnwDynBetrag")
                        cmbBegrArt.Text = "" & personDynRow("ArStgBegrArt")
                        txtBegrWert.Text = "" & personDynRow("ArStgBegrWert")
                        txtWartezeit.Text = "" & personDynRow("ArStgWartezeit")
                        txtDynWartezeit.Text = "" & personDynRow("ArStgDynWartezeit")
                        txtStartDatum.Text = "" & personDynRow("ArStgStartDatum")
                    Case "IrSg"
                        If "" & personDynRow("IRStgAnwDynArt") = "Keine Dynamik" Then
                            cmbDynArt.Text = "Keine"
                        Else
                            cmbDynArt.Text = "" & personDynRow("IrStgAnwDynArt")
                        End If
                        txtDynBetrag.Text = "" & personDynRow("IrStgAnwDynBetrag")
                        cmbBegrArt.Text = "" & personDynRow("IrStgBegrArt")
                        txtBegrWert.Text = "" & personDynRow("IrStgBegrWert")
                        txtWartezeit.Text = "" & personDynRow("IrStgWartezeit")
                        txtDynWartezeit.Text = "" & personDynRow("IrStgDynWartezeit")
                        txtStartDatum.Text = "" & personDynRow("IrStgStartDatum")
                End Select
            Catch ex As Exception
            End Try
            ' Defaults for a kind with no stored settings: start at the promise date, no dynamics,
            ' no limit.
            If txtStartDatum.Text.Length = 0 Then
                txtStartDatum.Text = Format(zusageDatum, "dd.MM.yyyy")
            End If
            If cmbDynArt.Text.Length = 0 Then cmbDynArt.Text = "Keine"
            If cmbBegrArt.Text.Length = 0 Then cmbBegrArt.Text = "Keine Begrenzung"
            ' The salary-linked kind shows the stored start percentage (DBNull gives 0); every
            ' other kind shows the amount passed to init.
            Select Case cmbDynArt.Text
                Case "Gehaltsabhängig (Steigerung %)"
                    If personDynRow("SockelBetragProz") Is System.DBNull.Value Then
                        txtSockelbetrag.Text = CStr(0)
                        sockelBetragProz = CStr(0)
                    Else
                        sockelBetragProz = CStr(personDynRow("SockelBetragPROZ"))
                        txtSockelbetrag.Text = sockelBetragProz
                    End If
                Case Else
                    txtSockelbetrag.Text = sockelBetragEUR
            End Select

            Call ausgabe()
        Catch ex As Exception
            errMsg = "Fehler in Zeile 793: " & ex.Message
            MsgBox(errMsg, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the grid using the start date's day and month, then writes each stored vector row
    ''' of the filtered view into the column of the same position. The amount is Wert × amount / 100
    ''' with the product rounded by CLng before the division. Example: Wert 12 and amount 2500 give
    ''' 30000 / 100 = 300.
    ''' </summary>
    Private Sub ausgabe()
        Dim start As Integer, vekdate As Date, wert As Single
        Call buildGrid(CDate(txtStartDatum.Text))
        vekdate = CDate(txtStartDatum.Text)
        For start = 1 To persVekView.Count
            wert = CLng(("0" & persVekView(start - 1)("Wert")) * sockelBetragEUR) / 100
            Call setTextMatrix(start, 0, "" & persVekView(start - 1)("Datum"))
            Call setTextMatrix(start, 2, "" & persVekView(start - 1)("Wert"))
            Call setTextMatrix(start, 3, CStr(wert))
        Next start
        vekGrid.AutoResizeColumns()
    End Sub

    ''' <summary>
    ''' Writes the screen back into the caller's tables. The dynamics settings are written only when
    ''' persDyn is a DataTable, and a table without rows first gets a new row carrying PersId. The
    ''' vector is written through the filtered view, one view row per grid column that holds a date.
    ''' </summary>
    Private Sub personToDataRow()
        Dim start As Integer, personDynRow As DataRow
        Try
            If TypeName(persDyn) = "DataTable" Then
                If persDyn.Rows.Count = 0 Then
                    personDynRow = persDyn.NewRow
                    personDynRow("PersId") = personId
                    persDyn.Rows.Add(personDynRow)
                Else
                    personDynRow = persDyn.Rows(0)
                End If
                Try
                    Select Case vektorArt
                        Case "Ar"
                            personDynRow("ArAnwDynArt") = screenToDb(cmbDynArt.Text)
                            personDynRow("ArAnwDynBetrag") = screenToDb(txtDynBetrag.Text)
                            personDynRow("ArBegrArt") = screenToDb(cmbBegrArt.Text)
                            personDynRow("ArBegrWert") = screenToDb(txtBegrWert.Text)
                            personDynRow("ArWartezeit") = screenToDb(txtWartezeit.Text)
                            personDynRow("ArDynWartezeit") = screenToDb(txtDynWartezeit.Text)
                            personDynRow("ArStartDatum") = txtStartDatum.Text
                        Case "Arh"
                            personDynRow("ArhAnwDynArt") = screenToDb(cmbDynArt.Text)
                            personDynRow("ArhAnwDynBetrag") = screenToDb(txtDynBetrag.Text)
                            personDynRow("ArhBegrArt") = screenToDb(cmbBegrArt.Text)
                            personDynRow("ArhBegrWert") = screenToDb(txtBegrWert.Text)
                            personDynRow("ArhWartezeit") = screenToDb(txtWartezeit.Text)
                            personDynRow("ArhDynWartezeit") = screenToDb(txtDynWartezeit.Text)
                            personDynRow("ArhStartDatum") = txtStartDatum.Text
                        Case "Ir"
                            personDynRow("IrAnwDynArt") = screenToDb(cmbDynArt.Text)
                            personDynRow("IrAnwDynBetrag") = screenToDb(txtDynBetrag.Text)
                            personDynRow("IrBegrArt") = screenToDb(cmbBegrArt.Text)
                            personDynRow("IrBegrWert") = screenToDb(txtBegrWert.Text)
                            personDynRow("IrWartezeit") = screenToDb(txtWartezeit.Text)
                            personDynRow("IrDynWartezeit") = screenToDb(txtDynWartezeit.Text)
                            personDynRow("IrStartDatum") = txtStartDatum.Text
                        Case "Irh"
                            personDynRow("IrhAnwDynArt") = screenToDb(cmbDynArt.Text)
                            personDynRow("IrhAnwDynBetrag") = screenToDb(txtDynBetrag.Text)
                            personDynRow("IrhBegrArt") = screenToDb(cmbBegrArt.Text)
                            personDynRow("IrhBegrWert") = screenToDb(txtBegrWert.Text)
                            personDynRow("IrhWartezeit") = screenToDb(txtWartezeit.Text)
                            personDynRow("IrhDynWartezeit") = screenToDb(txtDynWartezeit.Text)
                            personDynRow("IrhStartDatum") = txtStartDatum.Text
                        Case "Hr"
                            personDynRow("HrAnwDynArt") = screenToDb(cmbDynArt.Text)
                            personDynRow("HrAnwDynBetrag") = screenToDb(txtDynBetrag.Text)
                            personDynRow("HrBegrArt") = screenToDb(cmbBegrArt.Text)
                            personDynRow("HrBegrWert") = screenToDb(txtBegrWert.Text)
                            personDynRow("HrWartezeit") = screenToDb(txtWartezeit.Text)
                            personDynRow("HrDynWartezeit") = screenToDb(txtDynWartezeit.Text)
                            personDynRow("HrStartDatum") = txtStartDatum.Text
                        Case "Sg"
                            personDynRow("StgAnwDynArt") = screenToDb(cmbDynArt.Text)
                            personDynRow("StgAnwDynBetrag") = screenToDb(txtDynBetrag.Text)
                            personDynRow("StgBegrArt") = screenToDb(cmbBegrArt.Text)
                            personDynRow("StgBegrWert") = screenToDb(txtBegrWert.Text)
                            personDynRow("StgWartezeit") = screenToDb(txtWartezeit.Text)
                            personDynRow("StgDynWartezeit") = screenToDb(txtDynWartezeit.Text)
                            personDynRow("StgStartDatum") = txtStartDatum.Text
                        Case "ArSg"
                            personDynRow("ArStgAnwDynArt") = screenToDb(cmbDynArt.Text)
                            personDynRow("ArStgAnwDynBetrag") = screenToDb(txtDynBetrag.Text)
                            personDynRow("ArStgBegrArt") = screenToDb(cmbBegrArt.Text)
                            personDynRow("ArStgBegrWert") = screenToDb(txtBegrWert.Text)
                            personDynRow("ArStgWartezeit") = screenToDb(txtWartezeit.Text)
                            personDynRow("ArStgDynWartezeit") = screenToDb(txtDynWartezeit.Text)
                            personDynRow("ArStgStartDatum") = txtStartDatum.Text
                        Case "IrSg"
                            personDynRow("IrStgAnwDynArt") = screenToDb(cmbDynArt.Text)
                            personDynRow("IrStgAnwDynBetrag") = screenToDb(txtDynBetrag.Text)
                            personDynRow("IrStgBegrArt") = screenToDb(cmbBegrArt.Text)
                            personDynRow("IrStgBegrWert") = screenToDb(txtBegrWert.Text)
                            personDynRow("IrStgWartezeit") = screenToDb(txtWartezeit.Text)
                            personDynRow("IrStgDynWartezeit") = screenToDb(txtDynWartezeit.Text)
                            personDynRow("IrStgStartDatum") = txtStartDatum.Text
                    End Select
                Catch ex As Exception
                End Try
                ' ZusageDatum ist in DS inkludiert
                Select Case cmbDynArt.Text
                    Case "Gehaltsabhängig (Steigerung %)"
                        If IsNumeric(txtSockelbetrag.Text) Then
                            personDynRow("SockelBetragPROZ") = txtSockelbetrag.Text
                        Else
                            personDynRow("SockelBetragPROZ") = 0
                        End If
                    Case Else
                End Select
            End If
            ' Column start matches view row start-1. Missing rows are appended; VektorArt is set
            ' before EndEdit so the new row still passes the view's filter. View rows past the
            ' last dated column are left as they are.
            For start = 1 To 115
                If IsDate("" & textMatrix(start, 0)) Then
                    If persVekView.Count <= start - 1 Then
                        persVekView.AddNew()
                    End If
                    persVekView(start - 1)("PersId") = personId
                    persVekView(start - 1)("VektorArt") = vektorArt
                    If IsDate(textMatrix(start, 0)) Then
                        persVekView(start - 1)("Jahr") = Year(CDate(textMatrix(start, 0)))
                    Else
                        persVekView(start - 1)("Jahr") = textMatrix(start, 0)
                    End If
                    persVekView(start - 1)("Datum") = textMatrix(start, 0)
                    ' Wert is taken from grid row 1, the percentage row.
                    persVekView(start - 1)("Wert") = screenToDb("" & textMatrix(start, 1))
                    persVekView(start - 1).EndEdit()
                    ' In hand-entry mode writing stops once the year is more than 114 years after
                    ' the birth year, e.g. after 2065 for someone born in 1950.
                    If cmbDynArt.Text = "Individuell" AndAlso CDbl(persVekView(start - 1)("Jahr").ToString) - privGebDat.Year > 114 Then
                        Exit Sub
                    End If
                End If
            Next start
        Catch ex As Exception
            MsgBox("Fehler beim Schreiben der Person " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Closes without writing anything back to the caller's tables.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Commits the open grid edit and moves focus away, then lets DoEvents run the pending end-edit
    ''' events (such as the amount-to-percent conversion) before the screen is written back. Only a
    ''' valid start date is required; any exception is ignored and the form stays open.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            vekGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
            txtBegrWert.Focus()
            System.Windows.Forms.Application.DoEvents()
            If plausi() Then
                personToDataRow()
                persTZtoDataRow()
                Me.Close()
            End If
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Checks only that the start date box holds a non-blank date.
    ''' </summary>
    Private Function plausi() As Boolean
        If Not IsDate(txtStartDatum.Text) OrElse txtStartDatum.Text.Trim.Length = 0 Then
            show_msg("Startdatum nicht korrekt.", txtStartDatum, True, MsgBoxStyle.Exclamation)
            Return False
        End If
        Return True
    End Function

    Private Sub txtRenDynProz_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not "1234567890,.".IndexOf(CStr(e.KeyChar)) > -1 AndAlso e.KeyChar <> Chr(8) AndAlso e.KeyChar <> Chr(22) AndAlso e.KeyChar <> Chr(3) AndAlso e.KeyChar <> Chr(24) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the new dynamics kind. Hand entry blocks the compute button, shows the amount row
    ''' and rebuilds the grid empty; every other kind enables computing and shows the percentage
    ''' row. handleScreen runs last, so its enable settings override the ones made here.
    ''' </summary>
    Private Sub cmbDynArt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDynArt.SelectedIndexChanged
        Call toggleButtons()
        If cmbDynArt.Text = "Individuell" Then
            cmdBerechnen.Enabled = False
            If vekGrid.Rows.Count = 3 Then
                vekGrid.Rows(1).Visible = False
                vekGrid.Rows(2).Visible = True
            End If
            Call buildGrid(CDate(txtStartDatum.Text))
        Else
            cmdBerechnen.Enabled = True
            If vekGrid.Rows.Count = 3 Then
                vekGrid.Rows(1).Visible = True
                vekGrid.Rows(2).Visible = False
            End If
        End If
        txtSockelbetrag.Enabled = True
        lblStartwert.Text = "Grundbetrag"
        Select Case cmbDynArt.Text
            Case "Steigerung (Prozent)"
                txtSockelbetrag.Enabled = False
            Case "Gehaltsabhängig (Steigerung %)"
                lblStartwert.Text = "Start%"
        End Select
        Call handleScreen()
    End Sub

    ''' <summary>
    ''' The year row is read-only; the check uses the first selected cell.
    ''' </summary>
    Private Sub vekgrid_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles vekGrid.CellBeginEdit
        If vekGrid.SelectedCells(0).RowIndex = 0 Then e.Cancel = True
    End Sub

    Private Sub vekgrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles vekGrid.CellEndEdit
        Call eur2Proz(e.RowIndex, e.ColumnIndex)
    End Sub

    ''' <summary>
    ''' After an edit in the amount row, works out the percentage as amount / start amount × 100
    ''' into row 1, e.g. 300 with a start amount of 2500 gives 12. A percentage entry is only
    ''' checked to be non-negative. On a conversion error or a negative value the cell is cleared
    ''' and a message names the expected input.
    ''' </summary>
    Private Sub eur2Proz(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)
        Dim eurasF As Single, s As String = "" & vekGrid.Rows(RowIndex).Cells(ColumnIndex).Value
        On Error GoTo Fehler
        If s Is Nothing Then Exit Sub
        If s.Length = 0 Then Exit Sub
        If RowIndex = 1 Then
            eurasF = CDbl(s)
            If eurasF < 0 Then GoTo Fehler
        Else
            eurasF = CDbl(s)
            vekGrid.Rows(1).Cells(ColumnIndex).Value = numToText(eurasF / CDbl(txtSockelbetrag.Text) * 100, "JJ4J", 1)
        End If
        Exit Sub
Fehler:
        If RowIndex = 2 Then
            MsgBox("Bitte tragen Sie einen gültigen Wert als Betrag(EUR) ein", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Else
            MsgBox("Bitte tragen Sie einen Wert größer 0 als Vektor(%) ein", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End If
        vekGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ""
    End Sub

    ''' <summary>
    ''' Hands the start date box to normalize_date when focus leaves it.
    ''' </summary>
    Private Sub txtStartDatum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartDatum.LostFocus
        normalize_date(sender)
    End Sub

    Private Sub txtStartDatum_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartDatum.TextChanged
        Call toggleButtons()
    End Sub

    ''' <summary>
    ''' Commits the reduction-factor edit so the computation sees it, then makes OK the Enter key's
    ''' target.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBerechnen.Click
        grdKuerzungsFaktor.EndEdit()
        doComputeBasisvektor()
        AcceptButton = cmdOk
    End Sub

    ''' <summary>
    ''' Runs after any input change: Enter now triggers a recomputation instead of OK, and computing
    ''' stays tied to save permission.
    ''' </summary>
    Private Sub toggleButtons()
        cmdBerechnen.Enabled = HPRSettings.berechtigungSpeichern
        AcceptButton = cmdBerechnen
    End Sub

    Private Sub txtSockelbetrag_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSockelbetrag.TextChanged
        toggleButtons()
    End Sub

    Private Sub txtBegrWert_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBegrWert.TextChanged
        toggleButtons()
    End Sub

    Private Sub txtDynBetrag_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDynBetrag.TextChanged
        toggleButtons()
    End Sub

    Private Sub txtDynWartezeit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDynWartezeit.TextChanged
        toggleButtons()
    End Sub

    Private Sub txtRenDynProz_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        toggleButtons()
    End Sub

    Private Sub txtWartezeit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWartezeit.TextChanged
        toggleButtons()
    End Sub

    ''' <summary>
    ''' The limit kind decides whether the limit value box is usable.
    ''' </summary>
    Private Sub cmbBegrArt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBegrArt.SelectedIndexChanged
        Call toggleButtons()
        Call handleScreen()
    End Sub

    ''' <summary>
    ''' Paste is offered only for text with a line break and a tab whose first line splits into at
    ''' least two tab-separated fields, the format ctxKopieren produces. Copy is offered once the
    ''' grid has more than the label column.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

        If My.Computer.Clipboard.ContainsText Then
            ctxEinfuegen.Enabled = True
            Dim clipboardText As String = My.Computer.Clipboard.GetText
            If clipboardText.IndexOf(vbCrLf) = -1 Then
                ctxEinfuegen.Enabled = False
            End If
            If clipboardText.IndexOf(vbTab) = -1 Then
                ctxEinfuegen.Enabled = False
            End If
            If ctxEinfuegen.Enabled Then
                Dim lines() As String = clipboardText.Split(vbCr(0))
                If lines.Length < 2 Then
                    ctxEinfuegen.Enabled = False
                Else
                    Dim spalten() As String = lines(0).Split(vbTab(0))
                    If spalten.Length < 2 Then
                        ctxEinfuegen.Enabled = False
                    End If
                End If
            End If
        Else
            ctxEinfuegen.Enabled = False
        End If
        If vekGrid.ColumnCount > 1 Then
            ctxKopieren.Enabled = True
        Else
            ctxKopieren.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Copies one "date&lt;TAB&gt;value" line per column, hidden columns included, taking the value
    ''' from whichever of the percentage and amount rows is visible, so the text can be pasted back
    ''' with ctxEinfuegen.
    ''' </summary>
    Private Sub ctxKopieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxKopieren.Click
        Dim i As Integer
        Dim proz As Integer
        Dim sb As New System.Text.StringBuilder
        If vekGrid.Rows(1).Visible Then proz = 1 Else proz = 2
        For i = 1 To vekGrid.Columns.Count - 1
            sb.Append(textMatrix(i, 0)).Append(vbTab)
            sb.Append(textMatrix(i, proz))
            sb.Append(vbCrLf)
        Next
        My.Computer.Clipboard.SetText(sb.ToString)
    End Sub

    ''' <summary>
    ''' Pastes "date&lt;TAB&gt;value" lines into a rebuilt grid. Each line with exactly two fields
    ''' and a valid date writes its value into the column with the same year; a "%" sign is removed
    ''' and an empty value counts as 0. Errors are collected per line and shown together at the end.
    ''' </summary>
    Private Sub ctxEinfuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxEinfuegen.Click
        Dim sb As New System.Text.StringBuilder
        Dim clipboardText As String
        Dim lines() As String
        If Not IsDate(txtStartDatum.Text) Then
            MsgBox("Startdatum fehlt", MsgBoxStyle.Information)
            txtStartDatum.Focus()
            Exit Sub
        End If
        Dim i, j, k As Integer
        Dim tkz As String

        ' k is the visible grid row, and k + 1 is the setTextMatrix code for that row.
        If vekGrid.Rows(1).Visible Then k = 1 Else k = 2

        clipboardText = My.Computer.Clipboard.GetText
        If clipboardText.IndexOf(vbCrLf) = -1 Then Exit Sub
        If clipboardText.IndexOf(vbTab) = -1 Then Exit Sub

        lines = clipboardText.Split(vbCr(0))
        If lines.Length < 2 Then
            Exit Sub
        End If
        Try
            For i = vekGrid.Columns.Count - 1 To 0 Step -1
                vekGrid.Columns.Remove(vekGrid.Columns(i).Name)
            Next
        Catch ex As Exception
            MsgBox("Fehler beim Erstellen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try

        vekGrid.AllowUserToAddRows = True
        ' The grid starts with 115 columns; setTextMatrix adds more as the loop below reaches
        ' higher indices.
        vekGrid.ColumnCount = 115
        vekGrid.Rows.Add()
        vekGrid.Rows.Add()
        vekGrid.Rows.Add()
        vekGrid.AllowUserToAddRows = False

        vekGrid.Rows(0).Cells(0).Value = "Jahr"
        vekGrid.Rows(1).Cells(0).Value = "Vektor (%)"
        vekGrid.Rows(2).Cells(0).Value = "Betrag (EUR)"

        ' Debug mode shows both value rows.
        If GlobalVars.isDebugMode Then
            vekGrid.Rows(1).Visible = True
            vekGrid.Rows(2).Visible = True
        Else
            If cmbDynArt.Text = "Steigerung (Betrag)" OrElse cmbDynArt.Text = "Individuell" Then
                vekGrid.Rows(1).Visible = False
                vekGrid.Rows(2).Visible = True
            Else
                vekGrid.Rows(1).Visible = True
                vekGrid.Rows(2).Visible = False
            End If
        End If
        ' Zeile mit den Jahren füllen
        For i = 1 To 116
            ' Zeile mit den Jahren
            tkz = txtStartDatum.Text.ToString.Substring(0, 6) & Format(Year(privGebDat) + i, "0000")
            ' A day that does not exist in that year falls back to 28.02.; e.g. start "29.02.2020"
            ' and birth year 1970 give "28.02.1971" for column 1.
            If Not IsDate(tkz) Then
                tkz = "28.02." & Format(Year(privGebDat) + i, "0000")
            End If
            Call setTextMatrix(i, 0, tkz)
            ' Zeile mit Vektoren
            Call setTextMatrix(i, 1, CStr(0))
            ' Zeile mit Beträgen
            Call setTextMatrix(i, 2, CStr(0))
        Next

        For i = 1 To lines.Length
            Dim spalten() As String = lines(i - 1).Split(vbTab(0))
            If spalten.Length = 2 Then
                Try
                    If IsDate(spalten(0)) Then
                        For j = 0 To 115
                            If CDate(textMatrix(j + 1, 0)).Year = CDate(spalten(0)).Year Then
                                ' "0" is prefixed so an empty value converts to 0; "12%" becomes
                                ' "012" and then 12.
                                setTextMatrix(j + 1, k + 1, CStr(CSng("0" & spalten(1).Replace("%", ""))))
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As Exception
                    sb.Append("Fehler in Zeile " & CStr(i) & ": " & ex.Message).Append(vbCrLf)
                End Try
            Else
                ' lässt sich nicht aufteilen
                ' Zeile ignorieren
            End If
        Next

        ' Pasted amounts are turned into percentages column by column, just as after a manual
        ' edit.
        If k = 2 Then
            For i = 1 To 115
                eur2Proz(2, i)
            Next
        End If
        If sb.Length > 0 Then
            MsgBox(sb.ToString, MsgBoxStyle.Information)
        End If
        AcceptButton = cmdOk
    End Sub

    ''' <summary>
    ''' Copies the selected cell's value in the visible value row into every column from the current
    ''' column through 115, deriving percentages for amounts through eur2Proz. A non-numeric source
    ''' cell gives a message; other errors are ignored.
    ''' </summary>
    Private Sub ctxWertFort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxWertFort.Click
        Dim wert As Double, col As Integer
        Dim proz As Integer
        Try
            If vekGrid.SelectedCells.Count > 0 Then
                col = vekGrid.SelectedCells(0).ColumnIndex
                If vekGrid.Rows(1).Visible Then proz = 1 Else proz = 2
                If Not IsNumeric("" & vekGrid.Rows(proz).Cells(col).Value) Then
                    MsgBox("Nummerischer Wert erwartet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Exit Sub
                End If
                wert = CDbl(vekGrid.Rows(proz).Cells(col).Value)
                For i As Integer = vekGrid.CurrentCell.ColumnIndex To 115
                    vekGrid.Rows(proz).Cells(i).Value = wert
                    Call eur2Proz(proz, i)
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Batch run: loads every person with versorgungsart 'Dynamik' or 'Kapitalzusage' (limited to
    ''' one mandant when mid is not -1) and recomputes their vectors through BerechneVektor on this
    ''' form without showing it. colpersId, when given, limits the run to keys of the form
    ''' "i&lt;mid&gt;x&lt;persId&gt;", e.g. "i3x17". Finally always closes the connection and hides
    ''' the progress bar.
    ''' </summary>
    Friend Sub berechneVektoren(ByVal pb As ToolStripProgressBar, ByVal mid As Long, Optional ByVal colpersId As Collection = Nothing)
        Try
            Dim p1 As Integer = 0
            Dim msppdynVek As clsMultiDS
            If mid > -1 Then
                msppdynVek = New clsMultiDS("select * from person where (versorgungsart='Dynamik' OR versorgungsart='Kapitalzusage') AND mid=" & CStr(mid), "person", GlobalVars.hpr5Conn, False, Nothing, True)
            Else
                msppdynVek = New clsMultiDS("select * from person where versorgungsart='Dynamik' OR versorgungsart='Kapitalzusage'", "person", GlobalVars.hpr5Conn, False, Nothing, True)
            End If
            msppdynVek.Add("select * from mandant where id=" & CStr(mid), "mandant", False, Nothing, True)
            Dim persRow As DataRow
            Dim persvek As DataTable
            Dim persDynTbl As DataTable
            Dim persId As Long
            If Not pb Is Nothing Then
                pb.Minimum = 0
                pb.Maximum = msppdynVek.DataTable("person").Rows.Count
                pb.Visible = True
            End If

            '-------------------------------------------------------------------
            For Each persRow In msppdynVek.DataTable("person").Rows
                ' Only active and former active persons are processed; the group is also stored in
                ' vmb.buf_sd_dv.
                vmb.buf_sd_dv = persRow("personengruppe") & ""
                Select Case vmb.buf_sd_dv
                    Case "Aktive(r)", "ehem. Aktive(r)"
                    Case Else
                        Continue For
                End Select
                If Not pb Is Nothing Then
                    pb.Value = p1
                End If
                ' p1 counts only persons that passed the group filter.
                p1 += 1
                System.Windows.Forms.Application.DoEvents()
                persId = CLng(persRow("Id"))
                If Not colpersId Is Nothing Then
                    If Not colpersId.Contains("i" & CStr(mid) & "x" & CStr(persId)) Then Continue For
                End If
                ' Vector and dynamics rows are loaded per person; a person without a dynamics row
                ' gets no computation, but the vector table is still saved.
                Dim msPersVek As New clsMultiDS("select * from persVek where persid=" & CStr(persId), "persvek", GlobalVars.hpr5Conn, False, Nothing, True)
                msPersVek.Add("select * from persdyn where persid=" & CStr(persId), "persdyn", False, Nothing, True)
                persvek = msPersVek.DataTable("persvek")
                persDynTbl = msPersVek.DataTable("persdyn")
                If persDynTbl.Rows.Count > 0 Then
                    Dim erstZugangDate As Date
                    Dim zusageDate As Date
                    Try
                        ' Persons without a readable first-access date are skipped; a missing
                        ' promise date falls back to the first-access date.
                        erstZugangDate = CDate(persRow("DatumErstZugang"))
                    Catch ex As Exception
                        Continue For
                    End Try
                    Try
                        If persRow("DatumZusage") Is System.DBNull.Value Then
                            zusageDate = erstZugangDate
                        Else
                            zusageDate = CDate(persRow("DatumZusage"))
                        End If

                    Catch ex As Exception
                        Continue For
                    End Try
                    Try
                        If persRow("GebDat") Is System.DBNull.Value Then
                            Continue For
                        Else
                            ' The birth date goes into vmb.buf_gebdat, which buildGrid uses for
                            ' the year row.
                            vmb.buf_gebdat = CDate(persRow("GebDat"))
                        End If
                    Catch ex As Exception
                        Continue For
                    End Try
                    ' AltersrenteAb neu bestimmen, um probleme bei der Laufbahn zu lösen
                    Try
                        ' The retirement age is recalculated per person from the person row
                        ' instead of being read as stored.
                        vmb.buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung(persRow("RenteAb") & "", persRow("MID") & "",
                                                            CStr(persRow("gebdat")),
                                                            persRow("Personengruppe") & "",
                                                            persRow("zulage") & "",
                                                            persRow("DatumErstZugang") & "",
                                                            persRow("laufbahn") & "",
                                                            Nothing, False, New cache(), False)

                    Catch ex As Exception
                        Continue For
                    End Try
                    ' A retirement age above 115 stops the whole batch, so the person statuses
                    ' collected so far are not saved.
                    If vmb.buf_Altersrente_ab > 115 Then
                        MsgBox("Rente ab zu hoch", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                        Exit Sub
                    End If
                    ' -------------------------------------------------------------------------------------
                    Dim versArt As String
                    Dim PersonenGruppe As String
                    Dim arwert As Decimal
                    Dim irwert As Decimal
                    Dim hrwert As Decimal
                    Dim stgwert As Decimal
                    Dim arstg As Decimal
                    Dim irstg As Decimal
                    Try
                        versArt = CStr(persRow("Versorgungsart"))
                        PersonenGruppe = CStr(persRow("Personengruppe"))
                        ' "0" & value turns a null amount into 0 and keeps "1500" as 1500
                        ' ("01500"); a conversion failure skips the rest of this person, including
                        ' the vector save.
                        arwert = CDec("0" & persDynTbl.Rows(0)("arwert"))
                    Catch ex As Exception
                        Continue For
                    End Try
                    ' Old-age and invalidity vectors are always computed; the four kinds below are
                    ' computed only when their amount is positive. All calls share persvek, and
                    ' init resets the filter each time.
                    If BerechneVektor(persvek, persId, persDynTbl, "Ar", CStr(zusageDate), CStr(arwert), erstZugangDate, vmb.buf_Altersrente_ab, vmb.buf_gebdat, versArt, PersonenGruppe, Nothing) Then
                        persRow("status") = "Aktualisiert"
                    End If
                    Try
                        versArt = CStr(persRow("Versorgungsart"))
                        PersonenGruppe = CStr(persRow("Personengruppe"))
                        irwert = CDec("0" & persDynTbl.Rows(0)("irwert"))
                    Catch ex As Exception
                        Continue For
                    End Try
                    If BerechneVektor(persvek, persId, persDynTbl, "Ir", CStr(zusageDate), CStr(irwert), erstZugangDate, vmb.buf_Altersrente_ab, vmb.buf_gebdat, versArt, PersonenGruppe, Nothing) Then
                        persRow("status") = "Aktualisiert"
                    End If
                    Try
                        versArt = CStr(persRow("Versorgungsart"))
                        PersonenGruppe = CStr(persRow("Personengruppe"))
                        hrwert = CDec("0" & persDynTbl.Rows(0)("hrwert"))
                    Catch ex As Exception
                        Continue For
                    End Try
                    If hrwert > 0 Then
                        If BerechneVektor(persvek, persId, persDynTbl, "Hr", CStr(zusageDate), CStr(hrwert), erstZugangDate, vmb.buf_Altersrente_ab, vmb.buf_gebdat, versArt, PersonenGruppe, Nothing) Then
                            persRow("status") = "Aktualisiert"
                        End If
                    End If
                    Try
                        versArt = CStr(persRow("Versorgungsart"))
                        PersonenGruppe = CStr(persRow("Personengruppe"))
                        stgwert = CDec("0" & persDynTbl.Rows(0)("StgWert"))
                    Catch ex As Exception
                        Continue For
                    End Try
                    If stgwert > 0 Then
                        If BerechneVektor(persvek, persId, persDynTbl, "Sg", CStr(zusageDate), CStr(stgwert), erstZugangDate, vmb.buf_Altersrente_ab, vmb.buf_gebdat, versArt, PersonenGruppe, Nothing) Then
                            persRow("status") = "Aktualisiert"
                        End If
                    End If

                    Try
                        versArt = CStr(persRow("Versorgungsart"))
                        PersonenGruppe = CStr(persRow("Personengruppe"))
                        arstg = CDec("0" & persDynTbl.Rows(0)("ArStg"))
                    Catch ex As Exception
                        Continue For
                    End Try
                    If arstg > 0 Then
                        If BerechneVektor(persvek, persId, persDynTbl, "ArSg", CStr(zusageDate), CStr(arstg), erstZugangDate, vmb.buf_Altersrente_ab, vmb.buf_gebdat, versArt, PersonenGruppe, Nothing) Then
                            persRow("status") = "Aktualisiert"
                        End If
                    End If

                    Try
                        versArt = CStr(persRow("Versorgungsart"))
                        PersonenGruppe = CStr(persRow("Personengruppe"))
                        irstg = CDec("0" & persDynTbl.Rows(0)("IrStg"))

                    Catch ex As Exception
                        Continue For
                    End Try

                    If irstg > 0 Then
                        If BerechneVektor(persvek, persId, persDynTbl, "IrSg", CStr(zusageDate), CStr(irstg), erstZugangDate, vmb.buf_Altersrente_ab, vmb.buf_gebdat, versArt, PersonenGruppe, Nothing) Then
                            persRow("status") = "Aktualisiert"
                        End If
                    End If
                End If
                ' Saves this person's vector rows before moving on to the next person.
                msPersVek.Update("persvek")
            Next
            ' Saves the "Aktualisiert" statuses of all persons in one update at the end.
            msppdynVek.Update("person")
            Exit Sub
        Catch ex As Exception
            '--------------------------------------------------------------------------------
            MsgBox("Fehler in Zeile 1652: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            If Not GlobalVars.hpr5Conn.isClosed Then Call GlobalVars.hpr5Conn.CloseConn()
            vma.closeMe()
            If Not pb Is Nothing Then pb.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Re-renders the stored vector with every column shown; values computed but not yet written
    ''' back are replaced by the stored ones.
    ''' </summary>
    Private Sub cmdShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowAll.Click
        showAll = True
        Call ausgabe()
    End Sub

    Private Sub VektorDateKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStartDatum.KeyPress
        ' Digits and "." pass, plus Backspace (8), Ctrl+V (22), Ctrl+C (3) and Ctrl+X (24).
        If Not "1234567890.".IndexOf(CStr(e.KeyChar)) > -1 AndAlso e.KeyChar <> Chr(8) AndAlso e.KeyChar <> Chr(22) AndAlso
            e.KeyChar <> Chr(3) AndAlso e.KeyChar <> Chr(24) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Waiting times accept whole numbers only; the same control keys as in the date box pass
    ''' through.
    ''' </summary>
    Private Sub VektorNumericKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDynWartezeit.KeyPress, txtWartezeit.KeyPress
        If Not "1234567890".IndexOf(CStr(e.KeyChar)) > -1 AndAlso e.KeyChar <> Chr(8) AndAlso e.KeyChar <> Chr(22) AndAlso
            e.KeyChar <> Chr(3) AndAlso e.KeyChar <> Chr(24) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Amounts accept digits, comma and dot plus the control keys; a second comma is rejected,
    ''' while dots are not counted.
    ''' </summary>
    Private Sub VektorDecimalKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSockelbetrag.KeyPress, txtBegrWert.KeyPress, txtDynBetrag.KeyPress
        If Not "1234567890,.".IndexOf(CStr(e.KeyChar)) > -1 AndAlso e.KeyChar <> Chr(8) AndAlso e.KeyChar <> Chr(22) AndAlso
            e.KeyChar <> Chr(3) AndAlso e.KeyChar <> Chr(24) Then
            e.Handled = True
        End If
        If CStr(e.KeyChar) = "," AndAlso CType(sender, TextBox).Text.IndexOf(",") > -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks reduction-factor entries: column 0 needs a four-character whole number such as
    ''' "2025", and column 1 a factor from 0 to 1, which is stored back as a number. Empty input is
    ''' accepted; any other value (for example "25" or 1.5) shows a message and clears the cell.
    ''' </summary>
    Private Sub grdKuerzungsFaktor_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdKuerzungsFaktor.CellEndEdit
        Dim wert As Double
        Dim jahr As Integer
        Dim value As String = CStr(grdKuerzungsFaktor.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)

        On Error GoTo Fehler
        If value Is Nothing Then Exit Sub
        If value.Trim.Length = 0 Then Exit Sub

        If e.ColumnIndex = 0 Then
            If value.Length = 4 Then
                jahr = CInt(value)
                Exit Sub
            End If
        Else
            wert = CDbl(value)
            If wert > 1 Or wert < 0 Then GoTo Fehler
            grdKuerzungsFaktor.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = wert
            Exit Sub
        End If
Fehler:
        If e.ColumnIndex = 0 Then
            show_msg("Bitte tragen Sie das Jahr vierstellig in die Teilzeittabelle ein.", Nothing, True, MsgBoxStyle.Exclamation)
        Else
            show_msg("Bitte tragen Sie einen Wert zwischen 0 und 1 in den Faktor der Teilzeittabelle ein.", Nothing, True, MsgBoxStyle.Exclamation)
        End If
        grdKuerzungsFaktor.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
    End Sub

End Class

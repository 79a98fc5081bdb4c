' Builds and lays out the year-by-year vector grid on the person screen, sizes the group boxes in
' the flow panel around it, and handles menu, context-menu and control events for printing,
' statistics and data transfer. buildVektorGrid clears grdVektoren and creates one column per
' year, from the vector cut-off date up to the retirement year. It then adds one row per vector
' kind in a fixed order, but only when that row received values and its checkbox passes
' isActiveVektor. rebuild_flowpanel derives a height from the grid's row count, applies it to
' whichever benefit group box is visible and then calls resizeGroupboxes, while the form Resize
' and VisibleChanged handlers keep grpDynVektoren and the ATZ tables fitted to the panel. The
' transfer menu items open frmUebertragung in send, receive or automatic mode, and the receive
' item is enabled from the message that showApiState returns.
Imports System.ComponentModel
Imports System.IO

Partial Friend Class FrmBestand
	Inherits Form
#Region "Aktualisieren der Vektoren-Tabelle"

    ''' <summary>
    ''' Vektoren-Tabelle aktualisieren
    ''' </summary>
    ''' <remarks>Wird von aktualisiereGrid() aufgerufen</remarks>
    Private Sub buildVektorGrid(ByVal vekDate As String, ByVal gebdat As String, ByVal renteAb As Single, ByVal persVek As DataTable, ByVal drDyn As DataRow)
        'Tabelle leeren
        Try
            ' The grid stays hidden while it is rebuilt. Each of the three blocks below catches
            ' its own exception, so a failure in one still lets the next run, and the grid is
            ' shown again at the end (or in the early exit further down).
            grdVektoren.Visible = False
            grdVektoren.Rows.Clear()
            grdVektoren.Columns.Clear()
            ' Both fonts are reset to Regular while keeping their family and size, so any style
            ' applied to the grid elsewhere does not carry over into the rebuilt table.
            grdVektoren.DefaultCellStyle.Font = New Font(grdVektoren.DefaultCellStyle.Font.FontFamily, grdVektoren.DefaultCellStyle.Font.Size, FontStyle.Regular)
            grdVektoren.ColumnHeadersDefaultCellStyle.Font = New Font(grdVektoren.ColumnHeadersDefaultCellStyle.Font.FontFamily, grdVektoren.ColumnHeadersDefaultCellStyle.Font.Size, FontStyle.Regular)

        Catch ex As Exception
            MsgBox("Fehler beim Zurücksetzen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        'Spalten erstellen
        Try
            ' If either date string cannot be converted, or the retirement date cannot be
            ' computed, the method returns with the grid visible but empty, because its rows and
            ' columns were already cleared above.
            Dim vekDatum, rentDatum As Date 'vekDat = Vektor-Stichtag; rentDat = Rentenbeginn
            Try
                vekDatum = CDate(vekDate)
                rentDatum = RentenEintritt.getRentenEintrittsDatum(renteAb, CDate(gebdat))
            Catch ex As Exception
                'Konvertierung fehlgeschlagen!
                grdVektoren.Visible = True
                Exit Sub
            End Try
            ' The first column holds the vector name. Its header shows only day and month of the
            ' cut-off date, e.g. "31.12." for 31.12.2020.
            Dim hSpalte As New DataGridViewTextBoxColumn()    'erste Spalte
            Dim dtNeu As Date
            dtNeu = New Date(vekDatum.Year, vekDatum.Month, vekDatum.Day)
            hSpalte.HeaderText = Format(dtNeu, "dd.MM.")
            hSpalte.Width = 50
            grdVektoren.Columns.Add(hSpalte)
            ' This adds one column per calendar year from the cut-off year through the retirement
            ' year, at most 61. Example: cut-off 2020 and retirement 2025 give columns 2020 to
            ' 2025, and at jahr = 6 the check 2025 < 2026 exits the loop. A retirement year before
            ' the cut-off year gives no year columns.
            For jahr As Integer = 0 To 60
                If rentDatum.Year < vekDatum.Year + jahr Then Exit For
                ' A 29 February cut-off date falls back to the last day of February in a non-leap
                ' year.
                Dim dtNeuNeu As New Date(vekDatum.Year + jahr, vekDatum.Month, Math.Min(vekDatum.Day, Date.DaysInMonth(vekDatum.Year + jahr, vekDatum.Month)))
                Dim hhSpalte As New DataGridViewTextBoxColumn 'weitere Spalten
                ' The header is the bare four-digit year. The fill loop below matches this header
                ' text against each row's Jahr field, so a year only gets a value if it has a
                ' column.
                hhSpalte.HeaderText = dtNeuNeu.ToString("yyyy")
                hhSpalte.Width = 100
                grdVektoren.Columns.Add(hhSpalte)
            Next
        Catch ex As Exception
            MsgBox("Fehler beim Erstellen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        'Werte in Tabelle schreiben
        Try
            'Vektorbezeichnungen ermitteln
            Dim arrNames As New List(Of String)
            ' Collects the distinct, trimmed VektorArt values of the rows that are not marked
            ' deleted.
            For Each dr As DataRow In persVek.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    If Not arrNames.Contains(("" & dr.Item("VektorArt")).trim) Then
                        arrNames.Add(("" & dr.Item("VektorArt")).trim)
                    End If
                End If
            Next
            'Vektoren nur in einer Sonderreihenfolge anzeigen:
            Dim arrVekTab As New List(Of String)
            ' Rows appear only in this fixed order: Ar, Ir, Arh, Irh, Hr, ArSg, IrSg, Sg. A kind
            ' not in this list never gets a row. The string matching is case-sensitive.
            If arrNames.Contains("Ar") Then arrVekTab.Add("Ar")
            If arrNames.Contains("Ir") Then arrVekTab.Add("Ir")
            If arrNames.Contains("Arh") Then arrVekTab.Add("Arh")
            If arrNames.Contains("Irh") Then arrVekTab.Add("Irh")
            If arrNames.Contains("Hr") Then arrVekTab.Add("Hr")
            If arrNames.Contains("ArSg") Then arrVekTab.Add("ArSg")
            If arrNames.Contains("IrSg") Then arrVekTab.Add("IrSg")
            If arrNames.Contains("Sg") Then arrVekTab.Add("Sg")

            'Vektoren und nach ArtWerten itterieren
            Dim Vekview As DataView = persVek.DefaultView
            For Each Vek As String In arrVekTab
                ' The filter is set on the table's shared DefaultView, so each pass of the loop
                ' sees only the rows of one kind. The last filter is still set on
                ' persVek.DefaultView after the method returns.
                Vekview.RowFilter = "VektorArt='" & Vek & "'"
                'Zeilen und Spalten können nicht einfach durchitteriert werden, da Spalten versetzt auf die Zeilen verteilt sind 

                If Not (Vek.ToLower = "ar") Then
                    ' "Sg", "ArSg" and "IrSg" are renamed so that isActiveVektor has a case for
                    ' them, whether or not drDyn is set.
                    If Vek.ToLower = "sg" Then Vek = "Stg"
                    If Vek.ToLower = "arsg" Then Vek = "ArStg"
                    If Vek.ToLower = "irsg" Then Vek = "IrStg"
                    If Not drDyn Is Nothing Then
                        Dim WertArt As String = "" & drDyn.Item(Vek & "WertArt")
                        If WertArt.Trim = "%" Then
                        End If
                    End If
                End If
                'nur die nicht-leeren Spalten runterzählen (Variable ANZ)
                Dim anz As Integer = 0
                'Zeile für Vektor anlegen
                Dim itms(grdVektoren.Columns.Count) As Object 'eine Spalte mehr als Spaltenanzahl
                'Vektor anlegen
                itms(0) = Vek.ToUpper
                'Werte zuordnen, den Spalten die Spaltenbreite zuweisen
                For Each vekdr As DataRowView In Vekview
                    '1-Start-Index der SPalte
                    For x = 1 To grdVektoren.Columns.Count - 1
                        ' Every year column is narrowed to 50 here, overriding the width of 100
                        ' set when the columns were created. This only happens when at least one
                        ' vector kind has rows.
                        grdVektoren.Columns(x).Width = 50
                        ' Each value goes into the first column whose header equals its Jahr, and
                        ' anz counts the placed values. A year outside the column range is
                        ' dropped. If two rows share a year, the later value overwrites the
                        ' earlier one, but both are counted.
                        If grdVektoren.Columns(x).HeaderText = vekdr.Item("Jahr") Then
                            itms(x) = vekdr.Item("Wert")
                            anz = anz + 1
                            Exit For
                        End If
                    Next
                Next
                ' A row is added only when at least one value fell into a year column and the
                ' kind's checkbox is set. Otherwise the kind is left out entirely.
                If anz > 0 Then
                    'es gibt ELemente in der Spalte, d.h. der Vektor hat etwas zu zeigen
                    'Schaue, ob der Vektor anzeigbar ist:
                    If isActiveVektor(Vek) Then
                        'Vektoren eintragen, aktive Vektoren
                        grdVektoren.Rows(grdVektoren.Rows.Add(itms)).Height = 22
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler beim Befüllen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        ' This is reached even after errors in any block, because each block handles its own
        ' exception. Only the early exit on bad dates skips it, and that path sets Visible itself.
        grdVektoren.Visible = True
    End Sub

    ''' <summary>
    ''' Prüft, ob der Vektor anzeigbar ist. Kriterien sind Zuschalter
    ''' </summary>
    ''' <param name="art"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isActiveVektor(ByVal art As String) As Boolean
        ' Returns True only when the checkbox belonging to the kind is checked, and False for any
        ' other name. "Stg", "ArStg" and "IrStg" arrive here as the renamed forms of Sg, ArSg and
        ' IrSg. Arh and Irh share chkAbwHBL, and ArStg and IrStg share chkAbwStg.
        isActiveVektor = False
        Select Case art.ToLower
            Case "ar"
                If chkArJN.Checked = True Then isActiveVektor = True
            Case "ir"
                If chkIrJN.Checked = True Then isActiveVektor = True
            Case "hr"
                If chkHrJN.Checked = True Then isActiveVektor = True
            Case "stg"
                If chkStgJN.Checked = True Then isActiveVektor = True
            Case "arh", "irh"
                If chkAbwHBL.Checked = True Then isActiveVektor = True
            Case "arstg", "irstg"
                If chkAbwStg.Checked = True Then isActiveVektor = True
        End Select
    End Function
#End Region

	Private Sub rebuild_flowpanel()
		' Höhe bestimmen.
		Dim lngHoeheFlow As Long = (grdVektoren.Rows.Count + 1) * 22 + 20 + 18
		' grpVersorgungsLeistungen is reset to 117 first. In its branch below, the grid height is
		' therefore compared against 117. With 126 the box grows to 126; with 104 the panel takes
		' 117, or 200 when glob_NurAtz is set.
		grpVersorgungsLeistungen.Height = 117
		' When dynamic vectors are shown, the visible benefit box sits beside them at a fixed
		' width. Both get the same height: the grid height if it is at least the box height,
		' otherwise the box height, or 200 in glob_NurAtz mode.
		If grpDynVektoren.Visible = True Then 'Den DatagridView für die Bezüge in der Flow-Layout-anzeige einknipsen
			If grpBezuege.Visible = True Then 'zusätzliche Beihilfe
				'wenn größer als Bezuegedaten, dann auch vergrößern.
				If lngHoeheFlow < grpBezuege.Size.Height Then
					If glob_NurAtz = True Then
						lngHoeheFlow = 200
					Else
                        lngHoeheFlow = grpBezuege.Size.Height
                    End If
				Else
					grpBezuege.Height = CInt(lngHoeheFlow)
				End If
				grpBezuege.Anchor = (AnchorStyles.Left Or AnchorStyles.Top)
				grpBezuege.Width = 328
			ElseIf grpVersorgungsLeistungen.Visible = True Then 'normaler Angestellter
				'wenn größer als Bezuegedaten, dann auch vergrößern.
				If lngHoeheFlow < grpVersorgungsLeistungen.Size.Height Then
                    If glob_NurAtz = True Then
                        lngHoeheFlow = 200
                    Else
                        lngHoeheFlow = grpVersorgungsLeistungen.Size.Height
                    End If
                Else
					grpVersorgungsLeistungen.Height = CInt(lngHoeheFlow)
				End If
				grpVersorgungsLeistungen.Anchor = (AnchorStyles.Left Or AnchorStyles.Top)
				grpVersorgungsLeistungen.Width = 414
			Else
				'wenn größer als Bezuegedaten, dann auch vergrößern.
				If lngHoeheFlow < grpBezuegeBeamte.Size.Height Then
                    If glob_NurAtz = True Then
                        lngHoeheFlow = 200
                    Else
                        lngHoeheFlow = grpBezuegeBeamte.Size.Height
                    End If
                Else
					grpBezuegeBeamte.Height = CInt(lngHoeheFlow)
				End If
				grpBezuegeBeamte.Anchor = (AnchorStyles.Left Or AnchorStyles.Top)
				grpBezuegeBeamte.Width = 324
            End If
            ' The dynamic vector group always gets the height settled in the branches above.
            grpDynVektoren.Height = CInt(lngHoeheFlow)
        ElseIf grpBezuege.Visible = True Then 'zusätzliche Beihilfe zusammen mit HPR-Bezügen
            If glob_NurAtz = True Then
                lngHoeheFlow = 200
            Else
                lngHoeheFlow = grpBezuege.Size.Height
            End If
            grpBezuege.Anchor = (AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right)
            grpBezuege.Width = grpPersonenDaten.Width
        Else  'kein Dynamischer Vektor vorhanden: die angestammten Bezüge einfügen.
            If grpVersorgungsLeistungen.Visible = True Then
                If glob_NurAtz = True Then
                    lngHoeheFlow = 200
                Else
                    lngHoeheFlow = grpVersorgungsLeistungen.Size.Height
                End If
                grpVersorgungsLeistungen.Anchor = (AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right)
                grpVersorgungsLeistungen.Width = grpPersonenDaten.Width
            Else 'Beamten-Bezüge einfügen.
                If glob_NurAtz = True Then
                    lngHoeheFlow = 200
                Else
                    lngHoeheFlow = grpBezuegeBeamte.Size.Height
                End If
                grpBezuegeBeamte.Anchor = (AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right)
                grpBezuegeBeamte.Width = grpPersonenDaten.Width
            End If
      End If
        ' The flow panel gets the chosen height plus 9. resizeGroupboxes runs only after that
        ' height has been set.
        flwPnl.Height = CInt(lngHoeheFlow + 9)
        resizeGroupboxes()
    End Sub

    ''' <summary>
    ''' Sorgt dafür, dass der Vektor die Zeile ausfüllt.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub resizeVektorToFillRow()
        Dim BrtWidth As Integer = 0
        If grpBezuege.Visible = True Then BrtWidth = grpBezuege.Width
        Dim BeamtenWidth As Integer = 0
        If grpBezuegeBeamte.Visible = True Then BeamtenWidth = grpBezuegeBeamte.Width
        Dim VersorgungWidth As Integer = 0
        If grpVersorgungsLeistungen.Visible = True Then VersorgungWidth = grpVersorgungsLeistungen.Width
        Dim PanelWidth As Integer = flwPnl.Width
        ' The vector group gets whatever width the visible benefit boxes leave, less 12. Example:
        ' a panel width of 1000 with only grpBezuege visible at 328 gives 660. If 200 or less
        ' would remain, it takes the panel width minus 30 instead.
        Dim vector_width = PanelWidth - (BrtWidth + BeamtenWidth + VersorgungWidth + 12)
        If vector_width > 200 Then
            grpDynVektoren.Size = New Size(vector_width, grpDynVektoren.Size.Height)
        Else
            grpDynVektoren.Size = New Size(PanelWidth - 30, grpDynVektoren.Size.Height)
        End If
    End Sub

    ''' <summary>
    ''' ATZ-Tabellen dynamisch anpassen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub resizeATZBildschirm()
        'wenn der Macrodirekt geladen ist, dann sind die Größenverhältnisse anders als wenn er von hand geladen ist.
        If glob_NurAtz AndAlso flwPnl.Controls.ContainsKey("grpATZ") Then
            'ATZ-Tabelle vergrößern
            If glob_Jubilaeum Then
                ' This applies only in glob_NurAtz mode with grpATZ in the panel. When the jubilee
                ' group is present, the ATZ table leaves 362 pixels of width for it; otherwise it
                ' takes the panel width minus 10. Every group handled here gets the panel height
                ' minus 10.
                If flwPnl.Controls.ContainsKey("grpJubi") Then
                    flwPnl.Controls.Item("grpATZ").Width = flwPnl.Width - 362
                    flwPnl.Controls.Item("grpATZ").Height = flwPnl.Height - 10
                    flwPnl.Controls.Item("grpJubi").Height = flwPnl.Height - 10
                Else
                    flwPnl.Controls.Item("grpATZ").Width = flwPnl.Width - 10
                    flwPnl.Controls.Item("grpATZ").Height = flwPnl.Height - 10
                End If
            Else
                flwPnl.Controls.Item("grpATZ").Width = flwPnl.Width - 10
                flwPnl.Controls.Item("grpATZ").Height = flwPnl.Height - 10
                If flwPnl.Controls.ContainsKey("grpJubi") Then
                    flwPnl.Controls.Item("grpJubi").Height = flwPnl.Height - 10
                End If
            End If
        End If
    End Sub

    'Stellt sicher, dass der Vektor immer in Zeile passt. 
    Private Sub FrmBestand_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Both adjustments run on every resize of the form, because the free width used by each
        ' depends on flwPnl's current size.
        resizeVektorToFillRow()
        resizeATZBildschirm()
    End Sub

	Private Sub grpBezuege_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grpBezuege.VisibleChanged
        ' Showing or hiding grpBezuege changes the width that resizeVektorToFillRow subtracts, so
        ' the vector group is refitted here.
        resizeVektorToFillRow()
        resizeATZBildschirm()

    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' The dialog starts with the panel's current color. If the dialog is cancelled, Color
        ' keeps that value, so the panel is unchanged.
        Dim obj_Dlg As New ColorDialog
        obj_Dlg.Color = Panel20.BackColor
        obj_Dlg.ShowDialog()
        Panel20.BackColor = obj_Dlg.Color
    End Sub

    Private Sub lblFehlertext_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFehlertext.TextChanged
        ' The error text and the result labels are mutually exclusive. Text made only of
        ' whitespace counts as no error.
        If lblFehlertext.Text.Trim <> "" Then
            lblFehlertext.Visible = True
            lblRechenergebnis.Visible = False
            Label203.Visible = False
		Else
			lblFehlertext.Visible = False
			lblRechenergebnis.Visible = True
			Label203.Visible = True
		End If
    End Sub

    Private Sub grpErgebnis_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpErgebnis.Resize
        do_grpErgebnis_Resize()
    End Sub

    Private Sub do_grpErgebnis_Resize()
        ' Each control is stretched to the right edge of grpErgebnis with a 4-pixel margin.
        ' lblFehlertext starts after lblStatus, and txtRechengrundlagen also fills the remaining
        ' height.
        lblFehlertext.Size = New Size(grpErgebnis.Width - (lblStatus.Location.X + lblStatus.Width + 4), lblFehlertext.Size.Height)
        lblRechenergebnis.Size = New Size(grpErgebnis.Width - (lblRechenergebnis.Location.X + 4), lblRechenergebnis.Size.Height)
        txtRechengrundlagen.Size = New Size(grpErgebnis.Width - (txtRechengrundlagen.Location.X + 4), grpErgebnis.Height - (txtRechengrundlagen.Location.Y + 4))
    End Sub

    Private Sub chkArJN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkArJN.CheckedChanged
        ' The vector panel is rebuilt only while reactOnChanges is True, so checkbox changes made
        ' while that flag is False do not trigger a rebuild. The same holds for the three handlers
        ' below.
        If reactOnChanges = True Then
            buildPnlVektor("")
        End If
    End Sub

    Private Sub chkIrJN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIrJN.CheckedChanged
        If reactOnChanges = True Then
            buildPnlVektor("")
        End If
    End Sub

    Private Sub chkHrJN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHrJN.CheckedChanged
        If reactOnChanges = True Then
            buildPnlVektor("")
        End If
    End Sub

	Private Sub chkStgJN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStgJN.CheckedChanged
		If reactOnChanges = True Then
			buildPnlVektor("")
		End If
	End Sub

    Private Sub Panel14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel14.Click
        ' When both report options are disabled, this is taken to mean Crystal Reports is missing.
        ' Answering Yes starts Setup.exe from the current directory and closes this form.
        If rbFastReports.Enabled = False And rbCrystalReports.Enabled = False Then 'Dann Crystal Reports installieren
            Dim msgboxtxt As MsgBoxResult = MsgBox("Crystal Reports ist nicht installiert. Wollen Sie das jetzt nachholen?", MsgBoxStyle.YesNo)
            If msgboxtxt = MsgBoxResult.Yes Then
                Process.Start(My.Computer.FileSystem.CurrentDirectory & "/Setup.exe")
                Me.Close()
            End If
        End If
    End Sub


#Region " Datenbankmenüpunkte "

#Region " Initialisierung von Daten - Fastreports etc. "
    ''' <summary>
    ''' Wird ausgeführt wenn das Berichtsverzeichnis neu eingestellt wird.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bwInitialize_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwInitialize.DoWork
        ' DoWork runs on a BackgroundWorker thread, so InitializeReports runs off the UI thread.
        ReportViewer.InitializeReports()
    End Sub


#End Region

    Private Sub grayOutGridView(sender As Object)
        If TypeOf (sender) Is DataGridView Then
            Dim dg = DirectCast(sender, DataGridView)
            ' With Enabled False, the grid's cells and headers get system gray colors, the current
            ' cell is cleared, and editing is blocked. EnableHeadersVisualStyles must be False for
            ' the header colors to show. Re-enabling sets fixed Window and ControlText colors
            ' rather than restoring earlier ones.
            If Not (dg.Enabled) Then
                dg.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
                dg.DefaultCellStyle.ForeColor = System.Drawing.SystemColors.GrayText
                dg.ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
                dg.ColumnHeadersDefaultCellStyle.ForeColor = System.Drawing.SystemColors.GrayText
                dg.CurrentCell = Nothing
                dg.ReadOnly = True
                dg.EnableHeadersVisualStyles = False
            Else
                dg.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Window
                dg.DefaultCellStyle.ForeColor = System.Drawing.SystemColors.ControlText
                dg.ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.SystemColors.Window
                dg.ColumnHeadersDefaultCellStyle.ForeColor = System.Drawing.SystemColors.ControlText
                dg.ReadOnly = False
                dg.EnableHeadersVisualStyles = True
            End If
        End If
    End Sub

    Private Sub grdBht_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdBht.EnabledChanged, grdBeihAlternativAng.EnabledChanged, grdBeihAlternativVers.EnabledChanged
        ' One handler serves three grids; sender tells which grid changed.
        grayOutGridView(sender)
    End Sub

    Private Sub txtDatumZusage_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDatumZusage.Validating
        ' The date is normalized before it is used below. e.Cancel is never set, so focus can
        ' leave the field in every case.
        PrAllg.normalize_date(sender)
        ' Vector updates run only while the field can take focus. Beamtenversorgung refreshes the
        ' civil-servant vector, while other types warn if evtl_shift_vektoren reports that vectors
        ' were shifted.
        If txtDatumZusage.CanFocus = True Then
            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                updateBeamtenVektorOnScreen()
            Else
                'Versorgungsart berücksichtigen
                If evtl_shift_vektoren() = True Then
                    PrAllg.show_msg("Individuelle Vektoren müssen neu aufgebaut werden!", Nothing, True, MsgBoxStyle.Exclamation)
                End If
            End If
        End If
    End Sub

    Private Sub StatusStripDatenbank_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusStripDatenbank.Click
        ' The status strip text is treated as the database file path. Clicking it opens the
        ' containing folder, and nothing happens if that file does not exist.
        If My.Computer.FileSystem.FileExists(StatusStripDatenbank.Text) Then
            Dim fi As New FileInfo(StatusStripDatenbank.Text)
            Process.Start(fi.Directory.FullName)
        End If
    End Sub


#End Region

    Private Sub InstallationÜberprüfenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstallationÜberprüfenToolStripMenuItem.Click
        Dim frm As New frmInstallationCheck
        frm.Show()

    End Sub

    Private Function showApiState() As String
        Try
            ' The message is placed in the transfer menu's tooltip and returned. Any exception
            ' yields an empty string, which the caller treats as nothing to receive.
            Dim msg As String = BerechnungsAutomatisierung.printFetchDataMessage(Nothing, Nothing)
            Dim _hasNewData = BerechnungsAutomatisierung.hasNewData(msg)
            menUebertragung.ToolTipText = msg
            Application.DoEvents()
            Return msg
        Catch ex As Exception
            'Nichts anzeigen
        End Try
        Return ""
    End Function


   
    Private Sub ctxPersonStatistiken_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxPersonStatistiken.Click
        If lstPersonen.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' Person statistics pass -1 in the first slot and the selected person's Tag in the second.
        ' The Mandant variant below reverses this, and menStatistics passes -1 in both.
        Dim frmStats As New frmStatistics(-1, lstPersonen.SelectedItems.Item(0).Tag)
        frmStats.ShowDialog()
        frmStats.Dispose()
    End Sub

    Private Sub ctxMandantStatistiken_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxMandantStatistiken.Click
        If lstMandanten.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim frmStats As New frmStatistics(lstMandanten.SelectedItems.Item(0).Tag, -1)
        frmStats.ShowDialog()
        frmStats.Dispose()
    End Sub


    Private Sub menParameter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menParameter.Click
        Dim frmParams As New frmParameter
        frmParams.ShowDialog()
        frmParams.Dispose()
    End Sub


    ''' <summary>
    ''' Hier die Werte anzeigen, bei denen etwas reingekommen ist.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub menUebertragung_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles menUebertragung.DropDownOpening
        ' User management, statistics and automation are shown only when the automation flag is
        ' set and the AUTOVersion system parameter has this exact text. The check is repeated each
        ' time the menu opens.
        If (GlobalVars.glob_BerechnungsAutomatisierung = True) And (sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung") Then
            menBenutzerverwaltung.Visible = True
            menStatistics.Visible = True
            menStartAutomation.Visible = True
        Else
            menBenutzerverwaltung.Visible = False
            menStatistics.Visible = False
            menStartAutomation.Visible = False
        End If

        Dim api As String = showApiState()
        ' Receiving is enabled only when showApiState returns a message, which is then shown in
        ' parentheses on the item.
        If api = "" Then
            menReceive.Text = "Empfangen"
            menReceive.Enabled = False
        Else
            menReceive.Text = "Empfangen (" & api & ")"
            menReceive.Enabled = True
        End If
    End Sub

    Private Sub menBenutzerverwaltung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menBenutzerverwaltung.Click
        'frmBenutzerverwaltung aufmachen.
        Dim frmBenutzerverwaltung As New frmBenutzerverwaltung
        frmBenutzerverwaltung.ShowDialog()
        frmBenutzerverwaltung.Dispose()
    End Sub

    Private Sub menStatistics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menStatistics.Click
        'Statistik aufrufen
        Dim frmStats As New frmStatistics(-1, -1)
        frmStats.ShowDialog()
        frmStats.Dispose()
    End Sub

    Private Sub menSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menSend.Click
        'Senden aufrufen - Datei senden.
        Dim frmSenden As New frmUebertragung(frmUebertragung.Modus.Send, "", -1, -1)
        frmSenden.setLabel(lblApi)
        frmSenden.ShowDialog()
        frmSenden.Dispose()
    End Sub


    Private Sub menReceive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menReceive.Click
        'Empfangen aufrufen - Datei holen
        Dim frmEmpfangen As New frmUebertragung(frmUebertragung.Modus.Receive, "", -1, -1)
        frmEmpfangen.setLabel(lblApi)
        frmEmpfangen.ShowDialog()
        frmEmpfangen.Dispose()
    End Sub

    Private Sub menStartAutomation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menStartAutomation.Click
        'Automatisierung starten
        Dim frmSenden As New frmUebertragung(frmUebertragung.Modus.Automatic, "", -1, -1)
        frmSenden.ShowDialog()
    End Sub

    Private Sub menUebertragung_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles menUebertragung.DropDownClosed
        ' Each time the menu closes, its text color returns to the default text color.
        menUebertragung.ForeColor = System.Drawing.SystemColors.ControlText
    End Sub

    Private Sub ctxMandantSpalten_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxMandantSpalten.DropDownOpening
        Try
            ' Every column item is first made visible again, so the hiding below is worked out
            ' anew on each opening.
            For Each m As ToolStripItem In ctxMandantSpalten.DropDownItems
                m.Visible = True
            Next
            'In der Erfassung für Mobile Abzugeben Spalten-Anzahl reduzieren: 
            If (((glob_BerechnungsAutomatisierung = True) And (glob_ErfassungsClient = True)) And (sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung")) Or ((glob_BerechnungsAutomatisierung = True) And (glob_ErfassungsClient = False)) Then
                For Each m As ToolStripItem In ctxMandantSpalten.DropDownItems
                    Dim mname = m.Text.ToLower
                    If (mname = "plz") Or (mname = "ort") Or (mname = "straße") Then
                        m.Visible = False
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub ContextMenuDrucken_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuDrucken.Opening
        Dim ctrl = ContextMenuDrucken.SourceControl
        ' Unless My.Settings.fr is set, the menu is cancelled before it shows.
        If My.Settings.fr = False Then
            'Hier gibt es noch keine CR-Module
            e.Cancel = True
            ContextMenuDrucken.Close()
            Exit Sub
        End If
        ' Menus opened from Panel4, Panel5 or tabMandant list reports for the selected Mandant,
        ' and all others list reports for the selected person. Items are built only when exactly
        ' one entry is selected.
        Select Case ctrl.Name
            Case "Panel4", "Panel5", "tabMandant"
                If lstMandanten.SelectedItems.Count = 1 Then
                    ReportViewer.buildContextMenu(lstMandanten.SelectedItems(0).Tag, ContextMenuDrucken)
                End If
            Case Else
                If lstPersonen.SelectedItems.Count = 1 Then
                    ReportViewer.buildContextMenu(lstPersonen.SelectedItems(0).Tag, ContextMenuDrucken)
                End If
        End Select
    End Sub

    Private Sub ctxPersonSenden_Click(sender As Object, e As EventArgs) Handles ctxPersonSenden.Click
        Try
            ' Without a selected Mandant or person, SelectedItems(0) throws. The exception is
            ' caught and its message shown, so no dialog opens.
            Dim frmSenden As New frmUebertragung(frmUebertragung.Modus.Send, "", lstMandanten.SelectedItems(0).Tag, lstPersonen.SelectedItems(0).Tag)
            frmSenden.setLabel(lblApi)
            frmSenden.ShowDialog()
            frmSenden.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ctxPersonenSenden_Click(sender As Object, e As EventArgs) Handles ctxPersonenSenden.Click
        Try
            Dim frmSenden As New frmUebertragung(frmUebertragung.Modus.Send, "", lstMandanten.SelectedItems(0).Tag, -1)
            frmSenden.setLabel(lblApi)
            frmSenden.ShowDialog()
            frmSenden.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub mnuHilfe_DropDownOpening(sender As Object, e As EventArgs) Handles mnuHilfe.DropDownOpening
        Try
            ' The runtime update item is hidden by default. It is shown only when
            ' hasCurrentCRVersion returns False, and stays hidden if that check throws.
            mnuUpdateRuntime.Visible = False
            If ReportViewer.hasCurrentCRVersion = False Then
                mnuUpdateRuntime.Visible = True
            End If

        Catch ex As Exception
            mnuUpdateRuntime.Visible = False
        End Try
    End Sub

    Private Sub mnuUpdateRuntime_Click(sender As Object, e As EventArgs) Handles mnuUpdateRuntime.Click
        ' The version is the one hasCurrentCRVersion loads: the first entry of General.CRVersions in
        ' CrystalReportsViewer.dll ("version|publicKeyToken"). The installer file names come from the
        ' settings.
        Dim crVersions As String() = New LateBinding("CrystalReportsViewer.dll").GetClassType("CrystalReportsViewer.General").GetField("CRVersions", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        ReportViewer.updateCrystalReports(crVersions(0).Split("|"c)(0), My.Settings.CRLaufzeitDatei32, My.Settings.CRLaufzeitDatei64)
    End Sub

End Class

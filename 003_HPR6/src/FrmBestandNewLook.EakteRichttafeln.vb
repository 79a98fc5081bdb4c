' Manages the electronic-file tab, draws the civil-servant vector grid from the person's form
' fields, and handles menu commands for the tables dialog, backup and database restore. On the
' file tab, clearEakte sets the toolbar, the scanner control and the browser for one of four
' modes; the open, show and cancel handlers call it before showing content.
' updateBeamtenVektorOnScreen copies many form fields into shared buf_ and rg fields, runs
' plausiBVek, then calls the vector builders and writes their results into grdBeamtenVektor.
' Restore either copies a chosen Access file over the data file after checking it, or hands a SQL
' Server backup file to restoreMSSQLDB after the user confirms.
Imports frmBestNewLook
Imports frmBestandFunc
Imports HPR5_Tools
Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region "Variablendeklaration"
#End Region
#Region "E-AKTE 06.07.2015"
    ''' <summary>
    ''' Does nothing unless fetchImageComponents returns True. Otherwise it calls
    ''' eakteVorgangHinzufuegen and clears the date box. Any exception is shown in a message box
    ''' instead of being passed on.
    ''' </summary>
    Private Sub tlEakteOpenFile_Click(sender As Object, e As EventArgs) Handles tlEakteOpenFile.Click

        Try
            If Not fetchImageComponents() Then
                Return
            End If
            eakteVorgangHinzufuegen()
            txtElAkteDatum.Text = ""
        Catch ex As Exception
            MsgBox("Fehler in Zeile 12098: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub
    ''' <summary>
    ''' Bound to the cancel button's Click event despite its name; it returns the tab to "start"
    ''' mode.
    ''' </summary>
    Private Sub tlEakteNew_Click(sender As Object, e As EventArgs) Handles tlEakteAbbrechen.Click

        clearEakte("start")
    End Sub
    ''' <summary>
    ''' Resets the file tab for the mode named in aktion: "start", "show", "scannen" or "openFile".
    ''' Any other string only stops and hides the browser and clears the three text fields. On Error
    ''' Resume Next skips a failing statement and runs the rest, so one bad control does not stop
    ''' the reset.
    ''' </summary>
    Private Sub clearEakte(ByVal aktion As String)

        On Error Resume Next

        If Not WebBrowser1 Is Nothing Then
            WebBrowser1.Stop()
            WebBrowser1.Visible = False
        End If
        txtEakteDatei.Text = ""
        txtEakteInhalt.Text = ""
        lblSeiten.Text = ""
        ' The scanner control may be Nothing, so each branch checks it before casting it to
        ' Control or removing images.
        Dim twain As Dynamsoft.DotNet.TWAIN.DynamicDotNetTwain = Eakte.getTwain
        Dim i As Integer
        Select Case aktion
            Case "start"
                tlEakteSave.Enabled = False
                tlEakteSaveRemove.Enabled = False
                txtEakteDatei.Enabled = True
                ' Only toolbar items from index 5 onward are disabled; the first five keep their
                ' state. With five or fewer items the loop does not run.
                For i = 5 To toolBarEakte.Items.Count - 1
                    toolBarEakte.Items(i).Enabled = False
                Next
                imageManClear()
                tlEakteScannen.Enabled = True
                tlEakteOpenFile.Enabled = True
                tlEakteAbbrechen.Enabled = False
                tlEakteFitToHeight.Enabled = False
                tlEakteFitToWidth.Enabled = False
                tlEakteRotateLeft.Enabled = False
                tlEakteRotateRight.Enabled = False
                tlEakteZoomIn.Enabled = False
                tlEakteZoomOut.Enabled = False
                tbxCurrentImageIndex.Text = ""
                tbxTotalImageNum.Text = ""
                If Not twain Is Nothing Then
                    CType(twain, Control).Visible = False
                End If
            ' Unlike "start", this disables the file-name box, enables cancel and removes all
            ' scanned images so an earlier scan is not shown with the opened entry.
            Case "show"
                tlEakteSave.Enabled = False
                tlEakteSaveRemove.Enabled = False
                txtEakteDatei.Enabled = False
                For i = 5 To toolBarEakte.Items.Count - 1
                    toolBarEakte.Items(i).Enabled = False
                Next
                imageManClear()
                tlEakteScannen.Enabled = True
                tlEakteAbbrechen.Enabled = True
                tlEakteOpenFile.Enabled = True
                tlEakteFitToHeight.Enabled = False
                tlEakteFitToWidth.Enabled = False
                tlEakteRotateLeft.Enabled = False
                tlEakteRotateRight.Enabled = False
                tlEakteZoomIn.Enabled = False
                tlEakteZoomOut.Enabled = False
                tbxCurrentImageIndex.Text = ""
                tbxTotalImageNum.Text = ""
                If Not twain Is Nothing Then
                    CType(twain, Control).Visible = False
                    twain.RemoveAllImages()
                End If
            ' The only mode that shows the scanner control and enables save and the view tools. It
            ' skips imageManClear and the toolbar loop, and it keeps the page counters, so the
            ' pages already scanned stay visible.
            Case "scannen"
                tlEakteSave.Enabled = True
                tlEakteSaveRemove.Enabled = False
                txtEakteDatei.Enabled = False
                tlEakteScannen.Enabled = True
                tlEakteAbbrechen.Enabled = True
                tlEakteOpenFile.Enabled = False
                If Not twain Is Nothing Then
                    CType(twain, Control).Visible = True
                    CType(twain, Control).BringToFront()
                End If
                tlEakteFitToHeight.Enabled = True
                tlEakteFitToWidth.Enabled = True
                tlEakteRotateLeft.Enabled = True
                tlEakteRotateRight.Enabled = True
                tlEakteZoomIn.Enabled = True
                tlEakteZoomOut.Enabled = True
            ' Enables both save buttons and disables scanning, so a chosen file cannot be mixed
            ' with a scan.
            Case "openFile"
                tlEakteSave.Enabled = True
                tlEakteSaveRemove.Enabled = True
                txtEakteDatei.Enabled = False
                For i = 5 To toolBarEakte.Items.Count - 1
                    toolBarEakte.Items(i).Enabled = False
                Next
                imageManClear()
                tlEakteScannen.Enabled = False
                tlEakteAbbrechen.Enabled = True
                tlEakteOpenFile.Enabled = True
                tlEakteFitToHeight.Enabled = False
                tlEakteFitToWidth.Enabled = False
                tlEakteRotateLeft.Enabled = False
                tlEakteRotateRight.Enabled = False
                tlEakteZoomIn.Enabled = False
                tlEakteZoomOut.Enabled = False
                If Not twain Is Nothing Then
                    CType(twain, Control).Visible = False
                    twain.RemoveAllImages()
                End If
                tbxCurrentImageIndex.Text = ""
                tbxTotalImageNum.Text = ""
        End Select
    End Sub
    ''' <summary>
    ''' Shows the first selected row of grdEakte: the file path comes from the row's Tag, the date
    ''' from sub-item 0 and the content from sub-item 1. If no row is selected, the resulting
    ''' exception is swallowed by the outer empty Catch. Finally always ends the wait cursor,
    ''' including on the early Return when the file is missing.
    ''' </summary>
    Private Sub eakteVorgangAnzeigen()

        ScreenWait(True)
        Try
            Dim fileName As String
            With grdEakte.SelectedItems(0)
                fileName = .Tag
                txtEakteInhalt.Text = .SubItems(1).Text
                txtElAkteDatum.Text = .SubItems(0).Text
            End With
            If Not IO.File.Exists(fileName) Then
                show_msg("Die Datei '" & fileName & "' ist nicht vorhanden.", , True, MsgBoxStyle.Exclamation)
                Return
            End If
            ' The flag is set only around SelectTab, so this switch to the tab is allowed while
            ' other tab changes keep their normal check.
            If tbcRG.SelectedTab.Name <> TabPageEAkte.Name Then
                alllowTabControlDeselect = True
                tbcRG.SelectTab(TabPageEAkte)
                alllowTabControlDeselect = False
            End If
            ' The extension is the text after the last dot, e.g. "C:\Akte\brief.v2.PDF" gives
            ' "PDF", which matches "pdf" after ToLower. A path with no dot yields the whole path
            ' and falls to Case Else.
            Dim ext As String = fileName.Split(CChar("."))(fileName.Split(CChar(".")).Length - 1)
            ' clearEakte clears txtEakteInhalt, so the next line sets it again from the row. The
            ' date box is not touched by clearEakte and keeps the value set above.
            clearEakte("show")
            txtEakteInhalt.Text = grdEakte.SelectedItems(0).SubItems(1).Text
            Select Case ext.ToLower
                Case "pdf"
                    ' PDFs open in the embedded browser, placed at 3,44 with the size of
                    ' lblImageControl.
                    WebBrowser1.SetBounds(3, 44, lblImageControl.Width, lblImageControl.Height)
                    WebBrowser1.Navigate(fileName)
                    WebBrowser1.Visible = True
                Case Else
                    Try
                        ' Any other file type is opened outside the form by starting a process
                        ' with the file path. A failure is reported without leaving the method.
                        Dim p1 As New Process()
                        p1.StartInfo.FileName = fileName
                        p1.StartInfo.CreateNoWindow = True
                        p1.Start()
                    Catch ex As Exception
                        show_msg(ex.Message, MsgBoxStyle.Information, True, MsgBoxStyle.Exclamation)
                    End Try
            End Select
        Catch ex As Exception
        Finally
            ScreenWait(False)
        End Try
    End Sub
    ''' <summary>
    ''' Sorts the list by the index of the clicked column.
    ''' </summary>
    Private Sub grdEakte_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles grdEakte.ColumnClick

        eaktenSortieren(e.Column)
    End Sub
    ''' <summary>
    ''' Shows the double-clicked entry only when fetchImageComponents returns True.
    ''' </summary>
    Private Sub grdEakte_DoubleClick(sender As Object, e As EventArgs) Handles grdEakte.DoubleClick

        If Not fetchImageComponents() Then
            Return
        Else
            eakteVorgangAnzeigen()
        End If
    End Sub
    Private Sub tlEakteFitToHeight_Click(sender As Object, e As EventArgs) Handles tlEakteFitToHeight.Click

        Eakte.eakteFitToHeight()
    End Sub
#End Region
#Region "Makler Equity Anbindung 2019"
#End Region
#Region "Beamtenvektor 30.06.2020"
#Region "Beamtenvektor Funktionen"
    ''' <summary>
    ''' Redraws the vector grid only for civil-servant pensions and the three listed person groups.
    ''' It also needs a valid birth date and a non-zero buf_Altersrente_ab. Any exception while the
    ''' shared fields are filled ends the method silently, and nothing is drawn.
    ''' </summary>
    Private Sub updateBeamtenVektorOnScreen()

        If doNothing Then Return
        If cmbVersorgungsart.Text <> "Beamtenversorgung" Then Return
        Select Case cmbPersonenGruppe.Text
            Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"
                If Not IsDate(txtGebDat.Text) Then Return
                If buf_Altersrente_ab = 0 Then Return
                ' glob_z is given the retirement age from buf_Altersrente_ab before anything else
                ' is read.
                glob_z = buf_Altersrente_ab

                Dim amtszeitregel As Boolean
                Try
                    grdBeamtenVektor.Visible = True
                    setBewertungsverfahren(strBewertung.Text)
                    amtszeitregel = getSettetRG("Amtszeitregelung", "True")
                    buf_gebdat = txtGebDat.Text
                    buf_zulage = cmbZulage.Text
                    rgBerechnungsStichTag = getDrRGa("Stichtag", defStichtag)
                    ' The pension-promise date is used when valid; otherwise the first entry date
                    ' is used.
                    If IsDate(txtDatumZusage.Text) Then
                        buf_sd_zusdat = txtDatumZusage.Text
                    Else
                        buf_sd_zusdat = txtDatumErstZugang.Text
                    End If
                    buf_sd_dv = cmbPersonenGruppe.Text
                    buf_sd_versregel = cmbVersorgungsart.Text
                    buf_sd_abgdat = txtDatumAbgang.Text
                    buf_BV_abg_aus_bv = False
                    buf_familienzuschlag = cmbFamilienZuschlag.Text
                    buf_anrbeg = fn_anrbeg(txtDatumAnrBeg.Text, txtDatumErstZugang.Text, txtDatumZusage.Text)
                    ' If fn_anrbeg returns Nothing, the update stops before the grid is built.
                    If buf_anrbeg Is Nothing Then
                        Return
                    End If
                    rgRenteAb = getSettetRG("RenteAb", 65)
                    buf_SterbegeldJn = True
                    buf_AltersrenteJn = True
                    buf_InvrenteJn = True
                    buf_Invrente_bis = buf_Altersrente_ab
                    buf_eintritt = txtDatumErstZugang.Text
                    buf_EndeAmtszeit = txtEndeAmtszeit.Text
                    buf_ArSterbegeldJn = False
                    buf_IrSterbegeldJn = False

                    If rgBerechnungsStichTag < "16.05.1995" Then
                        Return
                    End If

                    ' For fixed-term officials the retirement age shown is the age at the end of
                    ' the term: days divided by 365.25, rounded to whole years. Example: born
                    ' 01.01.1960, term ends 01.01.2025, 23742 days / 365.25 = 65.002, shown as 65.
                    If cmbPersonenGruppe.Text = "Beamte auf Zeit" Then
                        If IsDate(txtEndeAmtszeit.Text) And IsDate(txtGebDat.Text) Then
                            txtRenteAb.Text = runden((DateDiff(DateInterval.Day, txtGebDat.Text, txtEndeAmtszeit.Text) / 365.25), 0)
                        End If
                    End If

                    getBundesland(mdsPersonen, rgBerechnungsStichTag)
                Catch ex As Exception
                    Return
                End Try

                ' The grid is built only if the plausibility check passes on the fields set above.
                If Not plausiBVek() Then Return

                Try

                    buf_Bemerk = ""
                    buildGrid(txtGebDat.Text, grdBeamtenVektor)
                    ' The index is calendar year minus birth year, e.g. born 1960, grid year 2025
                    ' gives index 65. Entries not set from the grid stay -1.
                    Dim AntrgZeitraeume(116) As Double
                    ' All 117 slots start at -1; index 0 is the birth year itself.
                    For i As Integer = 0 To 116
                        AntrgZeitraeume(i) = -1
                    Next
                    Dim gebJahr As Integer
                    gebJahr = Year(CType(txtGebDat.Text, Date))

                    If optKuerzErrechnen.Checked Then
                        buf_kuerzungsfaktor = 0
                        buf_kuerzErrechnen = True
                        ' Takes only rows whose first cell has exactly four characters and whose
                        ' second cell is not empty. The index must be 1 to 116: born 1960, year
                        ' 2077 gives 117 and is skipped, and the year 1960 gives 0 and is skipped
                        ' too. The text in the second cell is stored as a Double.
                        For Each row As DataGridViewRow In grdKuerzungsFaktor.Rows
                            If (CType((CType(row.Cells(0).Value, Object) & ""), String)).ToString.Length = 4 Then
                                If (CType((CType(row.Cells(1).Value, Object) & ""), String)).ToString.Length > 0 Then
                                    Dim nr As Integer = CInt((CType(row.Cells(0).Value, Object) & ""))
                                    If (nr - gebJahr > 0) And (nr - gebJahr <= UBound(AntrgZeitraeume)) Then
                                        AntrgZeitraeume(nr - gebJahr) = (CType(row.Cells(1).Value, Object) & "").ToString
                                    End If
                                End If
                            End If
                        Next

                    Else
                        ' The "0" prefix turns an empty box into 0, and a factor of 0 is replaced
                        ' by 1 and written back. For example, an empty box becomes "0", then 1,
                        ' and the box then shows 1.
                        buf_kuerzungsfaktor = CDbl("0" & txtKuerzfaktor.Text)
                        If buf_kuerzungsfaktor = 0 Then buf_kuerzungsfaktor = 1
                        txtKuerzfaktor.Text = buf_kuerzungsfaktor
                        buf_kuerzErrechnen = False
                    End If

                    If optRgfGehaltNichtErrechnen.Checked Then
                        ' The salary base comes from the entered value or the calculated one, with
                        ' the same "0" prefix so that an empty box gives 0.
                        buf_arbasiswert = CSng("0" & txtRgfGehaltEingabe.Text)
                    Else
                        buf_arbasiswert = CSng("0" & txtRechnerisch.Text)
                    End If

                    Dim vec(116) As Double                         'arbasis *  vec() / 100
                    ' The fixed-term rule needs both the checkbox and the "Amtszeitregelung"
                    ' setting. Without a valid election date the entry date is used.
                    If chkIsBeamterAufZeit.Checked And amtszeitregel Then
                        buf_isBeamterAufZeit = True
                        If Not IsDate(txtBAZWahl.Text) Then
                            buf_Wahldatum = buf_eintritt
                        Else
                            buf_Wahldatum = txtBAZWahl.Text
                        End If
                    Else
                        buf_isBeamterAufZeit = False
                        buf_Wahldatum = Nothing
                    End If

                    Dim anrbeg As String = txtDatumAnrBeg.Text
                    ' Both fixed-term branches make the same call, with f_anrbeg used when the
                    ' start-date box has no valid date. Row 1 of the two-dimensional result
                    ' becomes the 117-entry vector. A Nothing result ends the update with the grid
                    ' only partly redrawn.
                    If chkIsBeamterAufZeit.Checked And amtszeitregel Then
                        ' Aktiver als Beamter auf Zeit
                        Dim vecmed(,) As Double
                        If IsDate(anrbeg) Then
                            vecmed = build_beamtenvektorenBAZ(buf_arbasiswert, anrbeg, AntrgZeitraeume, False, False)
                        Else
                            vecmed = build_beamtenvektorenBAZ(buf_arbasiswert, f_anrbeg, AntrgZeitraeume, False, False)
                        End If
                        If vecmed Is Nothing Then
                            Return
                        End If
                        vec = New Double(116) {}   'arbasis * vec() / 100
                        For i As Integer = 0 To 116
                            vec(i) = vecmed(1, i)
                        Next
                    ElseIf cmbPersonenGruppe.Text = "Beamte auf Zeit" Then
                        Dim vecmed(,) As Double
                        If IsDate(anrbeg) Then
                            vecmed = build_beamtenvektorenBAZ(buf_arbasiswert, anrbeg, AntrgZeitraeume, False, False)
                        Else
                            vecmed = build_beamtenvektorenBAZ(buf_arbasiswert, f_anrbeg, AntrgZeitraeume, False, False)
                        End If
                        If vecmed Is Nothing Then
                            Return
                        End If
                        vec = New Double(116) {}   'arbasis * vec() / 100
                        For i As Integer = 0 To 116
                            vec(i) = vecmed(1, i)
                        Next
                    Else    'Beamtenversorgung und Aktiver als Beamter
                        ' The regular path reads "RentenEinIR" into rgRentenEinWgIR before calling
                        ' the builder. ReDim Preserve makes the result exactly 117 entries,
                        ' padding a shorter vector with zeros or cutting a longer one.
                        rgRentenEinWgIR = getDrRGa("RentenEinIR", "True")
                        If IsDate(anrbeg) Then
                            vec = build_beamtenvektoren(anrbeg, AntrgZeitraeume, buf_kuerzungsfaktor, buf_kuerzErrechnen, False)
                        Else
                            vec = build_beamtenvektoren(f_anrbeg, AntrgZeitraeume, buf_kuerzungsfaktor, buf_kuerzErrechnen, False)
                        End If
                        ReDim Preserve vec(116)
                    End If
                    Try
                        ' Fills grid rows 1 to 71 for vector entries 0 to 70. Column 0 comes from
                        ' buf_vdat, column 2 holds the percentage and column 3 holds base times
                        ' percentage / 100, e.g. 3000 * 1.5 / 100 = 45. An error while filling is
                        ' ignored and leaves the remaining rows as they were.
                        For i As Integer = 0 To 70
                            setTextMatrix(i + 1, 0, buf_vdat(0, i), txtGebDat.Text, grdBeamtenVektor)
                            setTextMatrix(i + 1, 2, numToText(vec(i), "JJ2J", 1), txtGebDat.Text, grdBeamtenVektor)
                            setTextMatrix(i + 1, 3, numToText(buf_arbasiswert * vec(i) / 100.0, "JJ2J", 1), txtGebDat.Text, grdBeamtenVektor)
                        Next
                    Catch ex As Exception

                    End Try

                    Dim n As Integer

                    'wieviele Spalten geh. zu einem Jahr?
                    n = rgBerechnungsStichTag.Year - buf_gebdat.Year + 5
                    ' n is the column for the reporting year, i.e. year minus birth year plus 5,
                    ' e.g. 2024 - 1960 + 5 = 69. It steps left to the nearest visible cell and
                    ' stops once n drops below 10. Setting CurrentCell scrolls the grid there,
                    ' then the selection is removed. If n is past the last cell, nothing scrolls.
                    If grdBeamtenVektor.Rows(0).Cells.Count > n Then
                        Do While Not grdBeamtenVektor.Rows(0).Cells(n).Visible
                            n -= 1
                            If n < 10 Then Exit Do
                        Loop
                        If grdBeamtenVektor.Rows(0).Cells(n).Visible Then
                            grdBeamtenVektor.CurrentCell = grdBeamtenVektor.Rows(0).Cells(n)
                            grdBeamtenVektor.CurrentCell.Selected = False
                        End If
                    End If

                    ' buf_Bemerk was cleared before buildGrid. For fixed-term officials its text
                    ' becomes the tooltip on the grid and on its first child control.
                    If buf_sd_dv = "Beamte auf Zeit" Then
                        ToolTip1.SetToolTip(grdBeamtenVektor.Controls(0), buf_Bemerk)
                        ToolTip1.SetToolTip(grdBeamtenVektor, buf_Bemerk)
                    End If
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 12280: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End Try
        End Select
    End Sub
#End Region
#End Region
#Region "Menueverlagerung 28.06.2020"
    ''' <summary>
    ''' Opens the tables dialog modally only when hpr5db2Conn exists. The form is disposed in either
    ''' case.
    ''' </summary>
    Private Sub menuRichtTafelnBearbeiten_Click(sender As Object, e As EventArgs) Handles mnuRichtTafelnBearbeiten.Click
        Dim frmSterbe As New frmSterbetafeln

        If GlobalVars.hpr5db2Conn Is Nothing Then
            MsgBox("Fehler: die Datei 'hpr5db2.mdb' im Verzeichnis 'Daten' ist nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Else
            Try
                frmSterbe.ShowDialog()
            Catch ex As Exception
                MsgBox("Fehler in Zeile 12086: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try
        End If
        frmSterbe.Dispose()
    End Sub

    ''' <summary>
    ''' Backup is left entirely to backupRichttafel.
    ''' </summary>
    Private Sub menuRichtTafelnSichern_Click(sender As Object, e As EventArgs) Handles mnuRichtTafelnSichern.Click

        backupRichttafel()
    End Sub

    ''' <summary>
    ''' Restores the stock data either from an Access file copied over the data file or from a SQL
    ''' Server backup file. Finally resets the wait cursor on every path, including each early
    ''' Return inside the Try.
    ''' </summary>
    Private Sub mnuDBWiederherstellen_Click(sender As Object, e As EventArgs) Handles mnuDBWiederherstellen.Click
        Dim oLog As clsLogin
        Dim conn As clsConn = Nothing

        Dim fdia As New OpenFileDialog
        Dim d As Integer
        Try
            If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                ScreenWait(True)
                fdia.FileName = "hpr*.mdb"
                fdia.DefaultExt = "mdb"
                fdia.Title = "Datenwiederherstellung Bestand"
                fdia.Filter = " (*.mdb)|*.mdb"
                If fdia.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    Return
                End If
                If Not IO.File.Exists(fdia.FileName) Then
                    d = MsgBox("Datei existiert nicht! Keine Rücksicherung durchgeführt.", MsgBoxStyle.Critical, fdia.Title)
                    Return
                End If
                ' The file names are compared without regard to case, so a differently cased path
                ' to the open data file is still refused.
                If String.Compare(fdia.FileName, GlobalVars.DATA_MDB, True) = 0 Then
                    show_msg("Die geöffnete Datenbank stimmt mit der gewählten überein", MsgBoxStyle.Information)
                    Return
                End If
                Try
                    ' The chosen file is opened as admin and checked with checkDatabases before
                    ' anything is overwritten. The test connection is closed in Finally whether or
                    ' not the check passes.
                    oLog = New clsLogin("admin", HPRDB.hppw, "", fdia.FileName, HPRDB.getProvider(fdia.FileName), "") 'wg.Passwort=hppw
                    conn = oLog.GetConn
                    conn.Provider = HPRDB.getProvider(fdia.FileName)
                    conn.SetConn(oLog.GetConnStr)
                    If Not checkDatabases(conn, -1) Then
                        show_msg("Die angewählte Datenbank ist keine gültige HPR Bestandsdatenbank.", , True, MsgBoxStyle.Exclamation)
                        Return
                    End If
                Catch ex As Exception
                    show_msg("Die angewählte Datenbank ist keine gültige HPR Bestandsdatenbank.", , True, MsgBoxStyle.Exclamation)
                    Return
                Finally
                    If Not conn Is Nothing Then
                        conn.CloseConn()
                    End If
                End Try
                ' The global connection is closed and cleared before FileCopy overwrites the data
                ' file, so the copy is not made while the file is still open through it.
                If Not (GlobalVars.hpr5Conn Is Nothing) Then
                    If Not GlobalVars.hpr5Conn.isClosed() Then
                        GlobalVars.hpr5Conn.CloseConn()
                    End If
                    GlobalVars.hpr5Conn = Nothing
                End If
                ' The saved last-used persons and clients are cleared, then buildStartScreen
                ' rebuilds the start screen from the restored file.
                My.Settings.LetztePersonen = ""
                My.Settings.LetzteMandanten = ""
                FileCopy(fdia.FileName, GlobalVars.DATA_MDB)
                buildStartScreen()
                show_msg("Wiederherstellung des Bestandes erfolgreich.", Nothing, False, MsgBoxStyle.Exclamation)
            Else    ' GlobalVars.hpr5Conn.server = HPRDB.serverTyp.MSSQL
                ' SQL Server path: an empty file name after the dialog counts as a cancel.
                Dim dial As New OpenFileDialog
                dial.CheckPathExists = True
                dial.Filter = ".bak|*.bak| Alle Dateien|*.*"
                dial.Title = "Verzeichnis und Name der Bakupdatei"
                If My.Settings.SQLNetDrive.Length > 0 Then
                    dial.InitialDirectory = My.Settings.SQLNetDrive
                End If
                dial.ShowDialog()
                If dial.FileName = "" Then
                    Return
                End If
                ScreenWait(True)
                ' The user must confirm overwriting the current database; answering No returns,
                ' and Finally still ends the wait cursor.
                If MsgBox("Soll die Datenbank " & GlobalVars.hpr5Conn.db & " wiederhergestellt werden?" & vbCrLf & _
                  " Die Daten dieser Datenbank werden überschrieben und gehen verloren!", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "HPR Pensionsrückstellung") = vbNo Then
                    Return
                End If

                ' restoreMSSQLDB returns Nothing on success; otherwise its result is treated as an
                ' Exception whose message is shown. On success the client list is refilled.
                Dim res = restoreMSSQLDB(dial.FileName, GlobalVars.hpr5Conn.db)
                If res Is Nothing Then
                    mandantenFillLstVw()
                    MsgBox("Bestand wurde wiederhergestellt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Else
                    MsgBox(CType(res, Exception).Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 12760: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ScreenWait(False)
        End Try
    End Sub
#End Region
End Class

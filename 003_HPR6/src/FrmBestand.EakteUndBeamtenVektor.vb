' Drives the electronic-file tab of FrmBestand and the grid of civil-servant salary vectors.
' Opening a PDF, showing a listed entry and cancelling all pass through clearEakte, whose mode
' string decides which toolbar buttons are enabled and whether the TWAIN control is shown.
' fetchImageComponents must succeed first, so that the Eakte module holds the form's controls
' before any document is loaded. PDFs are shown in WebBrowser1, and other file types are handed to
' Process.Start. updateBeamtenVektorOnScreen copies form fields into shared buf_ and rg variables,
' has BeamtenVektor build up to 117 yearly values counted from the birth year, and writes the
' first 71 of them into grdVektoren. Two menu handlers open the mortality-table dialog and back
' the tables up.
Imports System.IO
Imports System.Math

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Neuen Eakte Vorgang hinzufügen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub eakteVorgangHinzufuegen()

        ' Stays True throughout; the Select Case below compares the .pdf test against it, so a
        ' True test takes the display branch.
        Dim bl_validFile As Boolean = True
        Dim datei As String = ""

        Dim openDialog As New OpenFileDialog

        Try
            ' Parameters are reloaded on each call, so a root folder set in the parameter dialog
            ' in the meantime is seen. An empty archive root stops here, before any UI state
            ' changes.
            Call Eakte.loadEakteParams()

            If Eakte.archiveWurzel = "" Then
                Call PrAllg.show_msg("Vor der Verwendung der el. Akte müssen Sie zuerst im Menü 'System -> Parameter el. Akte' die el. Akte einrichten.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Puts the toolbar into the new-document state (save enabled, scanning disabled)
            ' before the dialog opens, so cancelling the dialog must reset it to 'start' again
            ' below.
            Call clearEakte("openFile")

            ' The last used folder is reused only if it is set and still exists; otherwise the
            ' dialog starts at the drive root.
            If My.Settings.initialDirEakte = "" OrElse Not Directory.Exists(My.Settings.initialDirEakte) Then
                openDialog.InitialDirectory = "c:\"
            Else
                openDialog.InitialDirectory = My.Settings.initialDirEakte
            End If

            openDialog.Filter = "Vorgänge (*.pdf)|*.pdf"
            openDialog.FilterIndex = 1
            openDialog.RestoreDirectory = True

            If openDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                ' A chosen name that does not end in .pdf (compared in lower case) is handed to
                ' Eakte.eakteOpenFile, and this method ends without displaying anything.
                If openDialog.FileName.ToLower.EndsWith(".pdf") Then
                    'ok
                Else
                    'macht keinen Sinn weil Vorgang nicht gespeichert wird.
                    Call Eakte.eakteOpenFile()
                    Exit Sub
                End If

                'openDialog.FileName - Test for ending of pdf-file

                Select Case openDialog.FileName.ToLower.EndsWith(".pdf")

                    Case bl_validFile

                        ' The browser is pointed at a temporary copy, so the viewer does not open
                        ' the chosen file itself, while txtEakteDatei still shows the original
                        ' path.
                        datei = Microsoft.VisualBasic.FileIO.FileSystem.GetTempFileName
                        FileCopy(openDialog.FileName, datei)

                        ' The browser takes the placeholder label's place and is anchored on all
                        ' sides, so it resizes with the panel.
                        Me.WebBrowser1.Size = Me.lblImageControl.Size
                        Me.WebBrowser1.Location = Me.lblImageControl.Location
                        Me.WebBrowser1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
                        Me.WebBrowser1.Navigate(datei)
                        Me.WebBrowser1.Visible = True
                        ' Lets pending messages run so the navigation starts before focus moves to
                        ' the content box.
                        System.Windows.Forms.Application.DoEvents()
                        Me.txtEakteDatei.Text = openDialog.FileName
                        Me.txtEakteInhalt.Focus()
                        ' Remembered so the next dialog opens in this folder, subject to the
                        ' existence check above.
                        My.Settings.initialDirEakte = Path.GetDirectoryName(openDialog.FileName)

                    Case False
                        Exit Sub

                End Select

            Else

                ' The dialog was cancelled, so the 'openFile' state set before it was shown is
                ' undone.
                Call clearEakte("start")

            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 12087: " + ex.Message, 48, "HPR Pensionsrückstellung")
        End Try


    End Sub

    ''' <summary>
    ''' Beim Scannen die entsprechende Objekte holen und keine entpsrechende dann einen Fehler anzeigen.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fetchImageComponents() As Boolean
        ' Returns False only when preparing the TWAIN control throws; otherwise the result is
        ' whatever Eakte.init reports. If Eakte provides a TWAIN control, it is moved onto
        ' pnlEakte, hidden, at the placeholder label's position and size, so clearEakte("scannen")
        ' later only has to make it visible.
        Try

            Dim twain = Eakte.getTwain()

            If Not twain Is Nothing Then
                With twain
                    .Parent = pnlEakte
                    .Visible = False
                    .Location = lblImageControl.Location
                    .Size = lblImageControl.Size
                End With
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 12850: " + ex.Message, 64, "HPR Pensionsrückstellung")
            Return False
        End Try

        ' The form's E-Akte text boxes, the save buttons, the page label and the date box are
        ' handed to Eakte.init; both callers stop when it returns False.
        Dim txtEakteDatei_REF = Me.txtEakteDatei
        Dim txtEakteInhalt_REF = Me.txtEakteInhalt
        Dim txt_mp_Mitglied_REF = Me.txt_mp_Mitglied
        Dim txt_mp_Name_REF = Me.txt_mp_Name
        Dim txt_mp_MandantId_REF = Me.txt_mp_MandantId
        Dim tlEakteSave_REF = Me.tlEakteSave
        Dim tlEakteSaveRemove_REF = Me.tlEakteSaveRemove
        Return Eakte.init(txtEakteDatei_REF, txtEakteInhalt_REF, txt_mp_Mitglied_REF, txt_mp_Name_REF, txt_mp_MandantId_REF, tlEakteSave_REF, tlEakteSaveRemove_REF,
        Me.lblSeiten, Me.txtElAkteDatum)

    End Function

    Private Sub tlEakteOpenFile_Click(sender As Object, e As EventArgs) Handles tlEakteOpenFile.Click
        ' Both E-Akte entry points call fetchImageComponents first. The date box is emptied after
        ' the add step because clearEakte never clears it, so a date from a previously shown entry
        ' would otherwise remain.
        Try
            If Not fetchImageComponents() Then Exit Sub
            eakteVorgangHinzufuegen()
            Me.txtElAkteDatum.Text = ""
        Catch ex As Exception
            MsgBox("Fehler in Zeile 12098: " + ex.Message, 48, "HPR Pensionsrückstellung")
        End Try

    End Sub

    Private Sub tlEakteAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlEakteAbbrechen.Click

        ' Resets the tab to the state before a document is chosen or scanned.
        Call clearEakte("start")

    End Sub

    Private Sub clearEakte(aktion As String)

        ' A failing step is skipped and the remaining resets still run, so a missing browser or
        ' TWAIN control cannot stop the method.
        On Error Resume Next
        If Not WebBrowser1 Is Nothing Then

            WebBrowser1.Stop()
            WebBrowser1.Visible = False

        End If

        ' Cleared in every mode; a mode string not listed below gets only these common steps.
        Me.txtEakteDatei.Text = ""
        Me.txtEakteInhalt.Text = ""
        Me.lblSeiten.Text = ""

        Dim twainControl As Dynamsoft.DotNet.TWAIN.DynamicDotNetTwain = Eakte.getTwain()

        Select Case aktion

            Case "start" 'vor Datei waehlen oder scannen

                ' 'start' hides the TWAIN control but keeps its images. It is the only mode that
                ' disables Abbrechen and the only one that re-enables the file box.
                Me.tlEakteSave.Enabled = False
                Me.tlEakteSaveRemove.Enabled = False

                txtEakteDatei.Enabled = True

                Dim i As Integer
                ' Disables every toolbar item from index 5 upward; items 0 to 4 keep their state
                ' and are set one by one below. With five or fewer items the loop does not run.
                For i = 5 To Me.toolBarEakte.Items.Count - 1

                    Me.toolBarEakte.Items(i).Enabled = False

                Next

                Call Eakte.imageManClear()
                Me.tlEakteScannen.Enabled = True
                Me.tlEakteOpenFile.Enabled = True
                Me.tlEakteAbbrechen.Enabled = False
                Me.tlEakteFitToHeight.Enabled = False
                Me.tlEakteFitToWidth.Enabled = False
                Me.tlEakteRotateLeft.Enabled = False
                Me.tlEakteRotateRight.Enabled = False
                Me.tlEakteZoomIn.Enabled = False
                Me.tlEakteZoomOut.Enabled = False
                Me.tbxCurrentImageIndex.Text = ""
                Me.tbxTotalImageNum.Text = ""

                If Not twainControl Is Nothing Then

                    twainControl.Visible = False

                End If

            Case "show" 'Ansicht aus Bestand im EAkte-Tab

                ' 'show' is like 'start' except that Abbrechen stays enabled, the file box is
                ' locked and scanned images are removed.
                Me.tlEakteSave.Enabled = False
                Me.tlEakteSaveRemove.Enabled = False
                Me.txtEakteDatei.Enabled = False
                Dim i As Integer
                For i = 5 To Me.toolBarEakte.Items.Count - 1

                    Me.toolBarEakte.Items(i).Enabled = False

                Next
                Call Eakte.imageManClear()
                Me.tlEakteScannen.Enabled = True
                Me.tlEakteAbbrechen.Enabled = True
                Me.tlEakteOpenFile.Enabled = True
                Me.tlEakteFitToHeight.Enabled = False
                Me.tlEakteFitToWidth.Enabled = False
                Me.tlEakteRotateLeft.Enabled = False
                Me.tlEakteRotateRight.Enabled = False
                Me.tlEakteZoomIn.Enabled = False
                Me.tlEakteZoomOut.Enabled = False
                Me.tbxCurrentImageIndex.Text = ""
                Me.tbxTotalImageNum.Text = ""

                If Not twainControl Is Nothing Then

                    twainControl.Visible = False
                    twainControl.RemoveAllImages()

                End If

            Case "scannen"

                ' 'scannen' clears neither the image manager nor the page counters. It brings the
                ' TWAIN control to the front and enables the view tools and page deletion, while
                ' opening a file is locked out.
                Me.tlEakteSave.Enabled = True
                Me.tlEakteSaveRemove.Enabled = False
                Me.txtEakteDatei.Enabled = False
                Me.tlEakteScannen.Enabled = True
                Me.tlEakteAbbrechen.Enabled = True
                Me.tlEakteOpenFile.Enabled = False

                If Not twainControl Is Nothing Then

                    twainControl.Visible = True
                    twainControl.BringToFront()

                End If

                Me.tlEakteFitToHeight.Enabled = True
                Me.tlEakteFitToWidth.Enabled = True
                Me.tlEakteRotateLeft.Enabled = True
                Me.tlEakteRotateRight.Enabled = True
                Me.tlEakteZoomIn.Enabled = True
                Me.tlEakteZoomOut.Enabled = True
                Me.tlEakteSeiteLoeschen.Enabled = True

            Case "openFile" 'bei neuem Vorgang

                ' 'openFile' allows saving both with and without removal, disables scanning, and
                ' discards any scanned images before a PDF is loaded.
                Me.tlEakteSave.Enabled = True
                Me.tlEakteSaveRemove.Enabled = True
                Me.txtEakteDatei.Enabled = False
                Dim i As Integer
                For i = 5 To Me.toolBarEakte.Items.Count - 1

                    Me.toolBarEakte.Items(i).Enabled = False

                Next

                Call Eakte.imageManClear()

                Me.tlEakteScannen.Enabled = False
                Me.tlEakteAbbrechen.Enabled = True
                Me.tlEakteOpenFile.Enabled = True
                Me.tlEakteFitToHeight.Enabled = False
                Me.tlEakteFitToWidth.Enabled = False
                Me.tlEakteRotateLeft.Enabled = False
                Me.tlEakteRotateRight.Enabled = False
                Me.tlEakteZoomIn.Enabled = False
                Me.tlEakteZoomOut.Enabled = False

                If Not twainControl Is Nothing Then

                    twainControl.Visible = False
                    twainControl.RemoveAllImages()

                End If

                Me.tbxCurrentImageIndex.Text = ""
                Me.tbxTotalImageNum.Text = ""

        End Select


    End Sub

    Private Sub eakteVorgangAnzeigen()

        ' Shows the first selected list entry: its Tag holds the full path, SubItems(0) the date
        ' and SubItems(1) the content text. With no selection, Item(0) throws and the outer
        ' handler shows the message. The Finally ends the wait screen on every path, including the
        ' Exit Sub statements.
        ScreenWait(True, "")
        Try

            With Me.grdEakte.SelectedItems.Item(0)

                Dim eakteDateiname As String = .Tag
                Me.txtEakteInhalt.Text = .SubItems(1).Text

                'Datum soll in DB-Format gespeichert werden wenn String in txtEakteInhalt
                Me.txtElAkteDatum.Text = .SubItems(0).Text

                ' A missing file stops here, before the tab is switched or the view is cleared.
                If Not File.Exists(eakteDateiname) Then
                    Call PrAllg.show_msg("Die Datei '" & eakteDateiname & "' ist nicht vorhanden.", Nothing, True, 48)
                    Exit Sub
                End If

                If Not Me.tabControl1.SelectedTab.Name = Me.TabPageEAkte.Name Then

                    ' The flag is raised only around the programmatic tab switch and is cleared
                    ' right after it.
                    Me.alllowTabControlDeselect = True

                    Me.tabControl1.SelectTab(Me.TabPageEAkte)
                    Me.alllowTabControlDeselect = False

                End If

                ' The type is the text after the last dot: 'D:\Akte\v1.2.PDF' gives 'PDF', which
                ' is matched below as 'pdf'. A path without a dot yields the whole path and lands
                ' in Case Else.
                Dim typ As String = (Split(eakteDateiname, ".")(Split(eakteDateiname, ".").Length - 1))
                Call clearEakte("show")
                ' Written again because clearEakte empties txtEakteInhalt; the date box is not
                ' cleared there and keeps its value.
                Me.txtEakteInhalt.Text = .SubItems(1).Text


                Select Case typ.ToLower
                    Case "pdf"

                        ' Placed at the fixed offset 3,44 inside the tab and sized like the
                        ' placeholder label.
                        Me.WebBrowser1.SetBounds(3, 44, Me.lblImageControl.Width, Me.lblImageControl.Height)
                        Me.WebBrowser1.Navigate(eakteDateiname)
                        Me.WebBrowser1.Visible = True
                        Exit Sub

                    Case Else

                        Try
                            ' Other files are handed to Process.Start by name. A start failure is
                            ' shown as a message, and the embedded viewer stays hidden.
                            Dim beispiel As New Process()
                            beispiel.StartInfo.FileName = eakteDateiname
                            beispiel.StartInfo.CreateNoWindow = True
                            beispiel.Start()

                        Catch ex As Exception
                            PrAllg.show_msg(ex.Message, Nothing, True, 48)
                        End Try
                        Exit Sub

                End Select

            End With

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ScreenWait(False, "")
        End Try


    End Sub

    Private Sub grdEakte_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles grdEakte.ColumnClick

        ' The clicked column index is passed on to eaktenSortieren.
        eaktenSortieren(eventArgs.Column)

    End Sub

    Private Sub grdEakte_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grdEakte.DoubleClick

        ' A double-click shows an entry only after the image components are bound.
        If Not fetchImageComponents() Then Exit Sub

        eakteVorgangAnzeigen()

    End Sub

    Private Sub tlEakteFitToHeight_Click(sender As Object, e As EventArgs) Handles tlEakteFitToHeight.Click

        Eakte.eakteFitToHeight()


    End Sub

    ''' <summary>
    ''' Grid von BeamtenVektoren für Beamten anzeigen. 
    ''' Version NEU
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateBeamtenVektorOnScreen()
        ' Arrays hold 117 entries, indexes 0 to 116, one for each year counted from the birth
        ' year.
        Dim amtszeit As Boolean
        Dim anrbeg As String
        Dim startjahr As Integer
        Dim vEndgehalt(116) As Double
        Dim nachtraegliche(116) As Double
        Dim vektoren(,) As Double
        Dim zeile As Integer

        ' Returns silently for the doNothing flag, other pension types, other person groups, an
        ' invalid birth date or a zero retirement age. Only active, former active and fixed-term
        ' officials get a grid.
        If Me.doNothing = True Then Exit Sub

        If Not Me.cmbVersorgungsart.Text = "Beamtenversorgung" Then Exit Sub

        Select Case cmbPersonenGruppe.Text
            Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"
            Case Else
                Exit Sub
        End Select

        If Not IsDate(Me.txtGebDat.Text) Then Exit Sub

        If buf_Altersrente_ab = 0 Then Exit Sub

        glob_z = buf_Altersrente_ab

        Try
            grdVektoren.Visible = True

            rechengrundlagen.setBewertungsverfahren(strBewertung.Text.Replace("Verfahren: ", ""))
            ' The valuation method named in the status text, with its prefix removed, is set
            ' before any settings are read.
            amtszeit = rechengrundlagen.getSettetRG("Amtszeitregelung", "True")

            'Zuordnung der Daten für die Vektorenberechnung
            buf_gebdat = CDate(txtGebDat.Text)
            buf_zulage = cmbZulage.Text

            rgBerechnungsStichTag = rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag)
            ' Bei leerer Zusagedatum das Eintrittsdatum als Zusagedatum setzen
            If (IsDate(Me.txtDatumZusage.Text)) Then
                ' The grant date falls back to the first entry date when it is not a valid date.
                buf_sd_zusdat = Me.txtDatumZusage.Text
            Else
                buf_sd_zusdat = Me.txtDatumErstZugang.Text
            End If
            buf_sd_dv = Me.cmbPersonenGruppe.Text
            buf_sd_versregel = Me.cmbVersorgungsart.Text
            buf_sd_abgdat = Me.txtDatumAbgang.Text
            buf_BV_abg_aus_bv = False
            buf_familienzuschlag = Me.cmbFamilienZuschlag.Text
            buf_anrbeg = vma.fn_anrbeg(Me.txtDatumAnrBeg.Text, Me.txtDatumErstZugang.Text, Me.txtDatumZusage.Text)
            ' A Nothing from fn_anrbeg ends the method without touching the grid.
            If buf_anrbeg Is Nothing Then Exit Sub

            rgRenteAb = rechengrundlagen.getSettetRG("RenteAb", 65)

            buf_SterbegeldJn = True
            buf_AltersrenteJn = True
            buf_InvrenteJn = True
            buf_Invrente_bis = buf_Altersrente_ab
            buf_eintritt = Me.txtDatumErstZugang.Text
            buf_EndeAmtszeit = Me.txtEndeAmtszeit.Text

            buf_ArSterbegeldJn = False
            buf_IrSterbegeldJn = False

            ' Key dates before 16.05.1995 produce no vectors.
            If rgBerechnungsStichTag < CDate("16.05.1995") Then Exit Sub

            If Me.cmbPersonenGruppe.Text = "Beamte auf Zeit" AndAlso IsDate(Me.txtEndeAmtszeit.Text) AndAlso IsDate(Me.txtGebDat.Text) Then
                ' For fixed-term officials the retirement age becomes the age at the end of term,
                ' in days divided by 365.25 and rounded. Born 01.01.1960 with a term ending
                ' 01.01.2025 gives 23742 days, which is 65.002 and rounds to 65.
                Me.txtRenteAb.Text = General.runden(CSng(DateDiff(DateInterval.Day, CDate(Me.txtGebDat.Text), CDate(Me.txtEndeAmtszeit.Text)) / 365.25), 0)
            End If

            Call vma.getBundesland(mdsPersonen, rgBerechnungsStichTag)

        Catch ex As Exception
            ' Any error while preparing the buffers ends the method silently and leaves the grid
            ' as it was.
            Exit Sub
        End Try

        ' The plausibility check reads the buffers filled above, so it must come after them.
        If Not frmBestandFunc.plausiBVek() Then Exit Sub

        Try
            buf_Bemerk = ""

            frmBestandFunc.buildGrid(txtGebDat.Text, grdVektoren)

            ' Years without an entry from the reduction grid keep -1.
            For zeile = 0 To 116
                nachtraegliche(zeile) = -1
            Next

            startjahr = Year(CDate(txtGebDat.Text))


            'Wenn Schalter zur nachträglichen Kürzung errechnen gesetzt ist,
            'Vektoren für die einzelnen mit Kürzungsfaktor gewichteten
            'Vektoren übernehmen;
            'ein evtl eingegebener Wert wird überschrieben;
            'sonst Kürzungsfaktor commandline auslesen
            If optKuerzErrechnen.Checked Then
                ' In computed mode the single factor is zeroed, and per-year factors from the
                ' reduction grid are used instead.
                buf_kuerzungsfaktor = 0
                buf_kuerzErrechnen = True
                For Each kuerzZeile As DataGridViewRow In grdKuerzungsFaktor.Rows
                    ' Only rows whose first cell has four characters and whose second cell is
                    ' non-empty count. The year minus the birth year gives the index, accepted
                    ' from 1 to 116. For someone born in 1960, a row '2010' with 0.8 sets index
                    ' 50; the birth year itself (index 0) and years beyond index 116 are ignored.
                    If (kuerzZeile.Cells(0).Value & "").ToString.Length = 4 AndAlso (kuerzZeile.Cells(1).Value & "").ToString.Length > 0 Then

                        Dim iJahr As Int32 = CInt(kuerzZeile.Cells(0).Value & "")
                        If ((iJahr - startjahr) > 0 And (iJahr - startjahr <= UBound(nachtraegliche))) Then
                            nachtraegliche(iJahr - startjahr) = CDbl((kuerzZeile.Cells(1).Value & "").ToString)
                        End If
                    End If
                Next
            Else
                ' Prefixing '0' lets an empty box parse as 0. A 0 is then replaced by 1 and
                ' written back, so the box never shows 0.
                buf_kuerzungsfaktor = CDbl("0" & txtKuerzfaktor.Text)

                If buf_kuerzungsfaktor = 0 Then buf_kuerzungsfaktor = 1

                txtKuerzfaktor.Text = buf_kuerzungsfaktor
                buf_kuerzErrechnen = False
            End If

            If optRgfGehaltNichtErrechnen.Checked Then
                ' The base value comes from the manual entry or from the computed value, as chosen
                ' by the option buttons; an empty box gives 0.
                buf_arbasiswert = CSng("0" & txtRgfGehaltEingabe.Text)
            Else
                buf_arbasiswert = CSng("0" & txtRechnerisch.Text)
            End If

            'nur auf für Beamte auf Zeit anwendbar
            If chkIsBeamterAufZeit.Checked And amtszeit Then
                ' The fixed-term path needs both the checkbox and the Amtszeitregelung setting.
                BeamtenVektor.buf_isBeamterAufZeit = True
                'setzt Wahldatum fest; wenn kein Wahldatum gegeben, soll der neu gewählte Beamte auf Zeit
                'wie ein Beamter auf Lebenszeit behandelt werden
                If Not IsDate(txtBAZWahl.Text) Then
                    ' Without a valid election date, the entry date is used.
                    BeamtenVektor.buf_Wahldatum = CDate(buf_eintritt)
                Else
                    BeamtenVektor.buf_Wahldatum = CDate(txtBAZWahl.Text)
                End If
            Else
                BeamtenVektor.buf_isBeamterAufZeit = False
                BeamtenVektor.buf_Wahldatum = Nothing
            End If


            anrbeg = txtDatumAnrBeg.Text

            ' Without a state object, no vectors are built.
            If clsbundesland Is Nothing Then
                Exit Sub
            End If

            If chkIsBeamterAufZeit.Checked And amtszeit Then

                If IsDate(anrbeg) Then
                    ' The fixed-term builder returns a matrix, and its row 1 is copied as the 117
                    ' vector values. It is used either with the checkbox and the setting, or for
                    ' the 'Beamte auf Zeit' group without them.
                    vektoren = BeamtenVektor.build_beamtenvektorenBAZ(buf_arbasiswert, CDate(anrbeg), nachtraegliche, False, False)
                Else
                    vektoren = BeamtenVektor.build_beamtenvektorenBAZ(buf_arbasiswert, BeamtenVektor.f_anrbeg(), nachtraegliche, False, False)
                End If

                If vektoren Is Nothing Then Exit Sub

                ReDim vEndgehalt(116)
                For zeile = 0 To 116
                    vEndgehalt(zeile) = vektoren(1, zeile)
                Next

            ElseIf cmbPersonenGruppe.Text = "Beamte auf Zeit" Then

                If IsDate(anrbeg) Then
                    vektoren = BeamtenVektor.build_beamtenvektorenBAZ(buf_arbasiswert, CDate(anrbeg), nachtraegliche, False, False)
                Else
                    vektoren = BeamtenVektor.build_beamtenvektorenBAZ(buf_arbasiswert, BeamtenVektor.f_anrbeg(), nachtraegliche, False, False)
                End If

                If vektoren Is Nothing Then Exit Sub

                ReDim vEndgehalt(116)
                For zeile = 0 To 116
                    vEndgehalt(zeile) = vektoren(1, zeile)
                Next

            Else

                ' Other officials use the one-dimensional builder with the single factor or the
                ' per-year factors. ReDim Preserve then forces exactly 117 entries.
                rgRentenEinWgIR = rechengrundlagen.getDrRGa("RentenEinIR", "True")

                ' When the typed start date is invalid, BeamtenVektor.f_anrbeg supplies it.
                If IsDate(anrbeg) Then
                    vEndgehalt = BeamtenVektor.build_beamtenvektoren(CDate(anrbeg), nachtraegliche, buf_kuerzungsfaktor, buf_kuerzErrechnen, False)
                Else
                    vEndgehalt = BeamtenVektor.build_beamtenvektoren(BeamtenVektor.f_anrbeg(), nachtraegliche, buf_kuerzungsfaktor, buf_kuerzErrechnen, False)
                End If
                ReDim Preserve vEndgehalt(116)
            End If

            Try
                grdVektoren.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                grdVektoren.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                ' The header gets characters 1 to 6 of buf_vdat(0,0). Rows 1 to 71 get characters
                ' 7 to 10 of each label, the vector value, and the amount as base times value over
                ' 100: 3000 and 71.75 give 2152.5. Errors here are swallowed.
                frmBestandFunc.setTextMatrix(0, 0, Mid(buf_vdat(0, 0), 1, 6), txtGebDat.Text, grdVektoren)
                For zeile = 0 To 70
                    frmBestandFunc.setTextMatrix(zeile + 1, 0, Mid(buf_vdat(0, zeile), 7, 4), txtGebDat.Text, grdVektoren)
                    frmBestandFunc.setTextMatrix(zeile + 1, 2, PrAllg.numToText(vEndgehalt(zeile), "JJ2J", 1), txtGebDat.Text, grdVektoren)
                    frmBestandFunc.setTextMatrix(zeile + 1, 3, PrAllg.numToText(buf_arbasiswert * vEndgehalt(zeile) / 100, "JJ2J", 1), txtGebDat.Text, grdVektoren)

                Next
            Catch ex As Exception

            End Try

            ' The column for the key-date year is the age at the key date plus 5, so 2023 and 1960
            ' give 68. If that column exists, the code walks left to the nearest visible cell,
            ' stopping once below 10. It then makes that cell current, so the grid scrolls to it,
            ' and deselects it.
            Dim einmaligeZahlungCtrl As Integer = rgBerechnungsStichTag.Year - buf_gebdat.Year + 5

            If grdVektoren.Rows(0).Cells.Count > einmaligeZahlungCtrl Then

                While Not grdVektoren.Rows(0).Cells(einmaligeZahlungCtrl).Visible

                    einmaligeZahlungCtrl = einmaligeZahlungCtrl - 1

                    If einmaligeZahlungCtrl < 10 Then
                        Exit While
                    End If

                End While

                If grdVektoren.Rows(0).Cells(einmaligeZahlungCtrl).Visible Then
                    grdVektoren.CurrentCell = grdVektoren.Rows(0).Cells(einmaligeZahlungCtrl)
                    grdVektoren.CurrentCell.Selected = False

                End If

            End If

            ' Tooltips are set only for fixed-term officials, on the grid and its first child
            ' control. They show buf_Bemerk, which was emptied before the build.
            If buf_sd_dv <> "Beamte auf Zeit" Then
                Exit Sub
            End If

            ToolTip1.SetToolTip(grdVektoren.Controls(0), buf_Bemerk)
            ToolTip1.SetToolTip(grdVektoren, buf_Bemerk)

        Catch ex As Exception
            MsgBox("Fehler in Zeile 12280: " + ex.Message & vbCrLf & ex.StackTrace, 48, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub menuRichtTafelnBearbeiten_Click(sender As Object, e As EventArgs) Handles mnuRichtTafelnBearbeiten.Click

        Dim formRichtaufeln As New frmSterbetafeln

        ' Without the database connection, the dialog is not opened.
        If hpr5db2Conn Is Nothing Then
            MsgBox("Fehler: die Datei 'hpr5db2.mdb' im Verzeichnis 'Daten' ist nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End If

        Try

            ' Shown modally and disposed after it closes, including after an error.
            formRichtaufeln.ShowDialog()


        Catch ex As Exception
            MsgBox("Fehler in Zeile 12086: " + ex.Message, 64, "HPR Pensionsrückstellung")
        End Try
        formRichtaufeln.Dispose()

    End Sub

    Private Sub menuRichtTafelnSichern_Click(sender As Object, e As EventArgs) Handles mnuRichtTafelnSichern.Click

        ' The backup is delegated to frmBestandFunc.
        frmBestandFunc.backupRichttafel()

    End Sub

End Class

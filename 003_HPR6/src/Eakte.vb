' Archives documents for a client: pages are scanned into the Dynamsoft TWAIN viewer or an
' existing file is picked, and the result is written as a PDF or copied into a folder under a
' configured archive root, then recorded as a row in table elAkte. init wires the form's controls
' once, getTwain creates the viewer on first use, eakteDoScan plus the paging and zoom methods
' drive the viewer, and saveEakte chooses the scanned path or the file path depending on whether
' the visible viewer holds pages. Module fields carry state between these calls. bFirst decides
' whether the next scan starts a new document, deleteOriginal is set by the two save buttons, and
' filesToDelete queues source files that closeEA deletes after the viewer is released. The module
' also stores per-report descriptions in EAkteReports and reads and writes the archive settings as
' system parameters.
Imports Dynamsoft.DotNet.TWAIN.Enums

Module Eakte

    ''' <summary>
    ''' True until the first scan after imageManClear; eakteDoScan clears the viewer buffer only
    ''' while this is set, so later scans add pages to the same document.
    ''' </summary>
    Dim bFirst As Boolean = True
    Dim tmpFileName As String = ""
    ''' <summary>
    ''' Set by the two save buttons just before the form's save runs; saveEakte reads it to decide
    ''' whether the picked source file is queued for deletion.
    ''' </summary>
    Dim deleteOriginal As Boolean
    ''' <summary>
    ''' Counts pages removed through removePage since the last imageManClear, which resets it to
    ''' zero.
    ''' </summary>
    Dim privRemovedPages As Integer = 0

    Friend Enum eView
        fitheight = 0
        fitwidth = 1
        sizeup = 2
        sizedown = 3
        setsize = 4
    End Enum
    Private Enum eakteMode
        Removed = 0
        NextPage = 1
        PrevPage = 2
        FirstPage = 3
        LastPage = 4
    End Enum

    Private Const defMagnification As Short = 5
    Dim zoom As Short = 100
    Private lastMagnification As Short

    ''' <summary>
    ''' Created on demand by getTwain and released and set to Nothing by closeEA, so the next
    ''' getTwain call builds a fresh viewer.
    ''' </summary>
    Dim dynamicDotNetTwain As Dynamsoft.DotNet.TWAIN.DynamicDotNetTwain
    Dim currentImageIndex As Integer
    Dim tbxCurrentImageIndex As System.Windows.Forms.ToolStripLabel
    Dim tbxTotalImageNum As System.Windows.Forms.ToolStripLabel

    Friend Function getTwain() As Dynamsoft.DotNet.TWAIN.DynamicDotNetTwain
        ' Lazy creation means callers can use getTwain at any time, while the paging, zoom and
        ' scan methods use the field directly and need it to exist already.
        If dynamicDotNetTwain Is Nothing Then loadTwain()
        Return dynamicDotNetTwain
    End Function

    Public Sub loadTwain()
        dynamicDotNetTwain = New Dynamsoft.DotNet.TWAIN.DynamicDotNetTwain
        dynamicDotNetTwain.LicenseKeys = "YOUR-DYNAMSOFT-LICENSE-KEY"
        dynamicDotNetTwain.ScanInNewProcess = True
        dynamicDotNetTwain.SupportedDeviceType = CType(0, EnumSupportedDeviceType)

        dynamicDotNetTwain.IfFitWindow = True
        dynamicDotNetTwain.MouseShape = False
        dynamicDotNetTwain.SetViewMode(-1, -1)
        ' Appending keeps earlier pages in the buffer, which is why eakteDoScan empties it
        ' explicitly at the start of a new document.
        dynamicDotNetTwain.IfAppendImage = True

    End Sub
    Friend Sub closeEA()
        ' Every step of the teardown runs even if an earlier one fails, for example when the
        ' viewer was never created.
        On Error Resume Next
        If Not dynamicDotNetTwain Is Nothing Then
            dynamicDotNetTwain.RemoveAllImages()
            dynamicDotNetTwain.Dispose()
            dynamicDotNetTwain.Parent = Nothing
            dynamicDotNetTwain = Nothing
        End If
        If Not frmBestandFunc.globFrmBestand.WebBrowser1 Is Nothing Then
            frmBestandFunc.globFrmBestand.WebBrowser1.Stop()
            frmBestandFunc.globFrmBestand.WebBrowser1.Navigate("")
            frmBestandFunc.globFrmBestand.WebBrowser1 = Nothing
        End If
        ' The message loop runs twice so the viewer and browser can finish releasing before
        ' killFiles tries to delete files they may still hold open.
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        killFiles()
        tbxCurrentImageIndex = Nothing
        tbxTotalImageNum = Nothing
    End Sub
    ''' <summary>
    ''' Full paths of source files queued by saveEakte; Nothing while the queue is empty, and reset
    ''' to Nothing by killFiles.
    ''' </summary>
    Dim filesToDelete As Collection = Nothing
    Private Sub killFiles()
        If filesToDelete Is Nothing Then Exit Sub
        ' A VB Collection is indexed from 1, hence the loop from 1 to Count.
        For i As Integer = 1 To filesToDelete.Count
            Try
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Lösche " + filesToDelete.Item(i).ToString
                Kill(filesToDelete.Item(i).ToString)
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                MsgBox(filesToDelete.Item(i).ToString + " konnte nicht gelöscht werden: " + ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try
        Next
        filesToDelete = Nothing
        frmBestandFunc.globFrmBestand.StatusStripInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Client id taken from the last call to eaNeueDatei, eaNeueDateiScanned or fillGridEakte;
    ''' get_outfilename puts it in front of archived file names.
    ''' </summary>
    Dim privmid As Long
    Private lblSeiten As System.Windows.Forms.Label
    Dim txtEakteDatum As System.Windows.Forms.TextBox
    Dim txtEakteDatei As System.Windows.Forms.TextBox
    Dim txtEakteInhalt As System.Windows.Forms.TextBox
    Dim txtMpMitglied As System.Windows.Forms.TextBox
    Dim txtMpName As System.Windows.Forms.TextBox
    Dim txtMpMandantId As System.Windows.Forms.TextBox
    Private WithEvents tlEakteSave As System.Windows.Forms.ToolStripButton
    Private WithEvents tlEakteSaveRemove As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Only the first call stores the controls and checks the table schema; lblSeiten being set
    ''' marks that work as done, so every later call just resets the date field to today.
    ''' </summary>
    Friend Function init(ByVal txt_EakteDatei As System.Windows.Forms.TextBox, ByVal txt_EakteInhalt As System.Windows.Forms.TextBox, ByVal txt_mp_Mitglied As System.Windows.Forms.TextBox, ByVal txt_mp_Name As System.Windows.Forms.TextBox, ByVal txt_mp_MandantId As System.Windows.Forms.TextBox, ByVal toolEakteSave As System.Windows.Forms.ToolStripButton, ByVal toolEakteSaveRemove As System.Windows.Forms.ToolStripButton, ByRef nlblSeiten As System.Windows.Forms.Label, ByRef txt_EakteDatum As System.Windows.Forms.TextBox) As Boolean
        Try
            If Not lblSeiten Is Nothing Then
                txtEakteDatum.Text = Format(Now, "dd.MM.yyyy")
                Return True
            End If
            lblSeiten = nlblSeiten
            tlEakteSave = toolEakteSave
            tlEakteSaveRemove = toolEakteSaveRemove
            txtEakteDatei = txt_EakteDatei
            txtEakteInhalt = txt_EakteInhalt
            txtMpMitglied = txt_mp_Mitglied
            txtMpName = txt_mp_Name
            txtMpMandantId = txt_mp_MandantId
            txtEakteDatum = txt_EakteDatum

            tbxTotalImageNum = frmBestandFunc.globFrmBestand.tbxTotalImageNum
            tbxCurrentImageIndex = frmBestandFunc.globFrmBestand.tbxCurrentImageIndex

            Dim dummy_stellen As Long
            ' The condition 1=2 returns no rows; the query is run only to obtain the column schema
            ' of Inhalt.
            Dim eakte_ms As New clsMultiDS("Select Inhalt from elAkte where 1=2", "elAkte", hpr5Conn, False)
            Dim dt As DataTable = eakte_ms.DataTable("elAkte")
            dummy_stellen = GetFieldLengthFromSchema(dt, eakte_ms, "Inhalt", False)
            ' When Inhalt is shorter than 200 characters, the text columns Inhalt, Pfad and Datei
            ' are all widened to 255.
            If dummy_stellen < 200 Then
                hpr5Conn.CallSQL("alter table elAkte alter column Inhalt text(255)")
                hpr5Conn.CallSQL("alter table elAkte alter column Pfad text(255)")
                hpr5Conn.CallSQL("alter table elAkte alter column Datei text(255)")
            End If
            ' The input box is limited to the column length so an entered text fits the Inhalt
            ' field.
            txtEakteInhalt.MaxLength = GetFieldLengthFromSchema(dt, eakte_ms, "Inhalt", False)

            txtEakteDatum.Text = Format(Now, "dd.MM.yyyy")
            Return True
        Catch ex As Exception
            ' Any failure while wiring or checking the schema is reported, and init returns False.
            MsgBox("Fehler in Zeile 90: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        Return False
    End Function
    Private Sub tlEakteSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlEakteSave.Click
        ' The flag must be set before save is called, because it is read during the save that
        ' follows.
        deleteOriginal = False
        frmBestandFunc.globFrmBestand.save()
    End Sub
    Private Sub tlEakteSaveRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlEakteSaveRemove.Click
        deleteOriginal = True
        frmBestandFunc.globFrmBestand.save()
    End Sub

#Region "paging alt"

    Private Function eakteNewPageNumber(ByVal modus As eakteMode) As Integer
    End Function

#End Region

#Region "paging neu"
    ''' <summary>
    ''' Like the other move methods, this does nothing on an empty buffer and refreshes the counters
    ''' and toolbar through checkImageCount.
    ''' </summary>
    Friend Sub eakteMoveFirst()
        If dynamicDotNetTwain.HowManyImagesInBuffer > 0 Then
            dynamicDotNetTwain.CurrentImageIndexInBuffer = 0
            checkImageCount()
        End If
    End Sub
    Friend Sub eakteMoveNext()
        ' Moves only while the current page is not the last; with 3 pages this stops at index 2.
        If dynamicDotNetTwain.HowManyImagesInBuffer > 0 And dynamicDotNetTwain.CurrentImageIndexInBuffer < dynamicDotNetTwain.HowManyImagesInBuffer - 1 Then
            dynamicDotNetTwain.CurrentImageIndexInBuffer += 1
            checkImageCount()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the viewer state into the toolbar. Example: 3 pages at index 0 shows 1 of 3 with
    ''' First and Prev disabled and Next and Last enabled; at index 2 the reverse holds. With a
    ''' single page all four buttons are disabled.
    ''' </summary>
    Private Sub checkImageCount()
        currentImageIndex = dynamicDotNetTwain.CurrentImageIndexInBuffer
        Dim actualImageNum As Integer = currentImageIndex + 1
        Dim totalImageNum As Integer = dynamicDotNetTwain.HowManyImagesInBuffer
        ' An empty buffer shows 0 of 0 rather than 1 of 0.
        If totalImageNum = 0 Then actualImageNum = 0
        tbxCurrentImageIndex.Text = actualImageNum.ToString
        tbxTotalImageNum.Text = totalImageNum.ToString
        If totalImageNum > 0 Then
            tlEakteSave.Enabled = True
        Else
            tlEakteSave.Enabled = False
            ' Hiding the viewer matters to saveEakte, which takes the scanned path only while the
            ' viewer is visible and holds pages.
            dynamicDotNetTwain.Visible = False
        End If
        With frmBestandFunc.globFrmBestand
            If totalImageNum > 1 Then
                .tlEakteFirst.Enabled = True
                .tlEaktePrev.Enabled = True
                .tlEakteNext.Enabled = True
                .tlEakteLast.Enabled = True
                If actualImageNum = 1 Then
                    .tlEakteFirst.Enabled = False
                    .tlEaktePrev.Enabled = False
                End If
                If actualImageNum = totalImageNum Then
                    .tlEakteNext.Enabled = False
                    .tlEakteLast.Enabled = False
                End If
            Else
                .tlEakteFirst.Enabled = False
                .tlEaktePrev.Enabled = False
                .tlEakteNext.Enabled = False
                .tlEakteLast.Enabled = False
            End If
        End With
    End Sub

    Friend Sub eakteOpenFile()
    End Sub
    ''' <summary>
    ''' Returns False and reports a message when no archive root is configured; the result is also
    ''' False when the scan fails or throws.
    ''' </summary>
    Friend Function eakteDoScan() As Boolean
        loadEakteParams()
        If archiveWurzel = "" Then
            PrAllg.show_msg("Vor der Verwendung der el.Akte müßen Sie zuerst im Menü 'System -> Parameter el. Akte' die el.Akte einrichten.", MsgBoxStyle.Exclamation)
            Return False
        End If
        ' The wait cursor is shown only when no scanner dialog is expected, so it is not displayed
        ' while the user works in that dialog.
        If Not My.Settings.ShowScannerDialog Then Cursor.Current = Cursors.WaitCursor
        Try
            ' The first scan after imageManClear begins a new document; further scans add pages.
            If bFirst Then dynamicDotNetTwain.RemoveAllImages()
            ' Cleared before the scan runs, so even a failed scan makes the next one append rather
            ' than start over.
            bFirst = False
            If doScan(My.Settings.ShowScannerDialog) Then
                ' After a successful scan the view fits the page height and jumps to page 1, which
                ' also refreshes the counters and buttons.
                eakteFitToHeight()
                eakteMoveFirst()
                eakteDoScan = True
            Else
                eakteDoScan = False
            End If
        Catch ex As Exception
        End Try

        Cursor.Current = Cursors.Default
    End Function


    Friend Function removePage() As Boolean
        ' Removes the page shown. With no page left there is nothing to show, and the caller resets
        ' the viewer.
        If dynamicDotNetTwain Is Nothing OrElse dynamicDotNetTwain.HowManyImagesInBuffer = 0 Then Return False
        dynamicDotNetTwain.RemoveImage(dynamicDotNetTwain.CurrentImageIndexInBuffer)
        privRemovedPages += 1
        ' When the last page is removed, checkImageCount hides the viewer and disables Save, so a
        ' later saveEakte uses the file path instead.
        checkImageCount()
        Return dynamicDotNetTwain.HowManyImagesInBuffer > 0
    End Function

    Friend Sub eakteMoveLast()
        If dynamicDotNetTwain.HowManyImagesInBuffer > 0 Then
            dynamicDotNetTwain.CurrentImageIndexInBuffer = dynamicDotNetTwain.HowManyImagesInBuffer - 1
            checkImageCount()
        End If
    End Sub

    Friend Sub eakteMovePrev()
        If dynamicDotNetTwain.HowManyImagesInBuffer > 0 And dynamicDotNetTwain.CurrentImageIndexInBuffer > 0 Then
            dynamicDotNetTwain.CurrentImageIndexInBuffer -= 1
            checkImageCount()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Resets scan state so the next eakteDoScan starts a new document; the page label and
    ''' removed-page counter start over as well.
    ''' </summary>
    Friend Sub imageManClear()
        ' Errors while deleting the temporary file are ignored, so the reset always reaches the
        ' flag and counter updates.
        On Error Resume Next
        If tmpFileName.Length > 0 Then
            If Dir$(tmpFileName).Length > 0 Then Kill(tmpFileName)
        End If

        bFirst = True
        If lblSeiten IsNot Nothing Then lblSeiten.Text = ""
        privRemovedPages = 0
    End Sub

    ''' <summary>
    ''' Any existing file at outfile is deleted first, then every page in the buffer is written into
    ''' that one PDF, and the same path is returned.
    ''' </summary>
    Friend Function image_tofile(ByVal outfile As String) As String
        If Dir$(outfile).Length > 0 Then Kill(outfile)
        dynamicDotNetTwain.SaveAllAsPDF(outfile)
        Return outfile
    End Function

    ''' <summary>
    ''' Reports and returns False when no source exists or the source cannot be opened; exceptions
    ''' are shown and also yield False.
    ''' </summary>
    Friend Function doScan(ByVal showDialog As Boolean) As Boolean
        Try
            If dynamicDotNetTwain.SourceCount = 0 Then
                MsgBox("Keinen Scanner gefunden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If
            Dim selectedScanner As String = My.Settings.ScannerName
            ' Selects the source whose name equals the ScannerName setting; with no match, the
            ' selection is not changed before OpenSource.
            For i As Integer = 0 To dynamicDotNetTwain.SourceCount - 1
                If dynamicDotNetTwain.SourceNameItems(Convert.ToInt16(i)) = selectedScanner Then
                    dynamicDotNetTwain.SelectSourceByIndex(i)
                    Exit For
                End If
            Next

            If Not dynamicDotNetTwain.OpenSource() Then
                MsgBox("Keine Verbindung zum Scanner", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If


            ' The scan runs without the source's own interface, from the flatbed only without
            ' feeder or duplex, at 8-bit depth and 100 dpi.
            dynamicDotNetTwain.IfFitWindow = True
            dynamicDotNetTwain.IfShowUI = False
            dynamicDotNetTwain.IfFeederEnabled = False
            dynamicDotNetTwain.IfDuplexEnabled = False
            dynamicDotNetTwain.IfDisableSourceAfterAcquire = False
            dynamicDotNetTwain.BitDepth = 8
            dynamicDotNetTwain.Resolution = Integer.Parse("100")
            dynamicDotNetTwain.AcquireImage()

            ' True means the acquisition was started; the number of pages added is not checked
            ' here.
            Return True
        Catch ex As Exception
            MessageBox.Show("An exception occurs: " & ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If dynamicDotNetTwain.ErrorCode <> ErrorCode.Succeed Then
            End If
        End Try
    End Function

    Private Sub refreshImage()
    End Sub
    Friend Sub eakteZoomOut()

        ' Each step changes the zoom by 0.1, and fit-to-window is switched off so the manual zoom
        ' is not overridden.
        Dim perzCur As Decimal = dynamicDotNetTwain.Zoom - 0.1F
        dynamicDotNetTwain.IfFitWindow = False
        dynamicDotNetTwain.Zoom = perzCur

    End Sub

    Friend Sub eakteZoomIn()
        Dim perzCur As Decimal = dynamicDotNetTwain.Zoom + 0.1F
        dynamicDotNetTwain.IfFitWindow = False
        dynamicDotNetTwain.Zoom = perzCur
    End Sub
    Friend Sub eakteRotateRight()
        dynamicDotNetTwain.RotateRight(dynamicDotNetTwain.CurrentImageIndexInBuffer)
    End Sub
    Friend Sub eakteRotateLeft()
        dynamicDotNetTwain.RotateLeft(dynamicDotNetTwain.CurrentImageIndexInBuffer)
    End Sub
    Friend Sub eakteFitToWidth()
        ' Fitting resets the module zoom to 100 and turns fit-to-window back on through
        ' scaleImage, undoing any earlier manual zoom.
        zoom = 100
        scaleImage(eView.fitwidth, zoom)
    End Sub
    Friend Sub eakteFitToHeight()
        zoom = 100
        scaleImage(eView.fitheight, zoom)
    End Sub
    ''' <summary>
    ''' Only turns fit-to-window back on; the view kind and factor passed in are not used in the
    ''' body.
    ''' </summary>
    Private Sub scaleImage(ByVal actualViewx As eView, ByVal zoomfaktor As Short)
        dynamicDotNetTwain.IfFitWindow = True
    End Sub

    ''' <summary>
    ''' Builds privmid, an underscore, a 12-digit timestamp on a 12-hour clock, a 4-digit random
    ''' number and the original name; for client 42 and brief.pdf that is 42_, twelve digits, four
    ''' digits, then brief.pdf.
    ''' </summary>
    Private Function get_outfilename(ByVal datei As String) As String
        ' Rnd returns a value below 1, so after rounding into a Long the number lies between 0 and
        ' 9999, and the format pads it, for example 7 becomes 0007.
        Dim dummy_kopie As Long = Rnd() * 9999
        Return privmid & "_" & Format(Now(), "yyMMddhhmmss") & Format(dummy_kopie, "0000") & datei
    End Function

    ''' <summary>
    ''' Produces names like scan483921.pdf; the random number is not padded, so the name length
    ''' varies.
    ''' </summary>
    Private Function allg_build_tmpfilename(ByVal extention As String) As String
        Randomize()
        Dim dummy_kopie As Long = Rnd() * 1000000
        allg_build_tmpfilename = "scan" & dummy_kopie & "." & extention
    End Function

    ''' <summary>
    ''' Writes the whole viewer buffer as a new PDF into the client's archive folder and records it;
    ''' it returns False when no archive path can be built, when writing fails or when the database
    ''' insert fails.
    ''' </summary>
    Friend Function eaNeueDateiScanned(ByVal mandant As String, ByVal mandantenId As Long, ByVal inhalt As String, ByVal eakteDat As Date) As Boolean
        Dim neuerDateiName As String
        Dim outPfad As String
        privmid = mandantenId

        Try
            outPfad = get_archivpfad(mandant)
            If outPfad.Length = 0 Then Return False
            neuerDateiName = allg_build_tmpfilename("pdf")
            image_tofile(outPfad & neuerDateiName)
        Catch ex As Exception
            show_msg("Das Speichern der Datei ist fehlgeschlagen" & vbCrLf & ex.Message, , True, MsgBoxStyle.Exclamation)
            Return False
        End Try
        Return saveNewEntry(mandantenId, inhalt, outPfad, neuerDateiName, eakteDat)
    End Function

    Friend Function eaNeueDatei(ByVal mandant As String, ByVal mandantenId As Long, ByVal inhalt As String, ByVal dateiFullName As String, ByVal eakteDat As Date) As Boolean
        Dim dateiName As String
        Dim neuerDateiName As String
        Dim outPfad As String
        ' Sets privmid before get_outfilename runs, because that function takes the prefix from
        ' it.
        privmid = mandantenId
        Dim dateipfad As String
        Dim idx As Integer
        Try
            ' idx points just past the last separator. Backslash is used when it appears anywhere,
            ' otherwise slash. With no separator, idx is 0 and the whole string is the file name.
            If dateiFullName.IndexOf("\") > -1 Then
                idx = dateiFullName.LastIndexOf("\") + 1
            Else
                idx = dateiFullName.LastIndexOf("/") + 1
            End If
            Try
                ' Example: C:\scans\brief.pdf gives idx 9, so dateiName is brief.pdf and dateipfad
                ' is C:\scans\.
                dateiName = dateiFullName.Substring(idx)
                dateipfad = dateiFullName.Substring(0, idx)
                outPfad = get_archivpfad(mandant)
                If outPfad.Length = 0 Then Return False
            Catch ex As Exception
                show_msg("Probleme bei Verzeichniserstellung. Vorgang kann nicht angelegt werden.: " & ex.Message, , True, MsgBoxStyle.Exclamation)
                Return False
            End Try
            ' The archived copy gets a unique name built from client id, time and a random number,
            ' so files with the same original name do not collide.
            neuerDateiName = get_outfilename(dateiName)

            ' Guarantees a separator between folder and file name in the concatenations that
            ' follow.
            If Not dateipfad.EndsWith("\") AndAlso Not dateipfad.EndsWith("/") Then dateipfad = dateipfad + "\"
            Try
                'copy original; a file under the archive root keeps its path and name
                If dateipfad.IndexOf(archiveWurzel) = -1 Then
                    FileCopy(dateipfad & dateiName, outPfad & neuerDateiName)
                Else
                    outPfad = dateipfad
                    neuerDateiName = dateiName
                End If
                System.Windows.Forms.Application.DoEvents()
                ' A missing target only produces a warning; the function still goes on to insert
                ' the database row.
                If Not System.IO.File.Exists(outPfad & neuerDateiName) Then
                    MsgBox("Datei " & outPfad & neuerDateiName & " konnte nicht erstellt werden", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End If
            Catch ex As Exception
                show_msg("Probleme beim Übertragen der Datei in das Archivverzeichnis.Vorgang kann nicht angelegt werden.Err: " &
                            Err.Number & " = " & Err.Description, , True, MsgBoxStyle.Exclamation)
                Return False
            End Try
        Catch ex As Exception
            show_msg("Das Hinzufügen der Datei ist fehlgeschlagen. " & ex.Message, , True, MsgBoxStyle.Exclamation)
            Return False
        End Try
        Return saveNewEntry(mandantenId, inhalt, outPfad, neuerDateiName, eakteDat)
    End Function

    ''' <summary>
    ''' An empty query (0=1) supplies the table schema for NewRow; Update then inserts the new row,
    ''' with the current user as creator and the given folder and file name.
    ''' </summary>
    Private Function saveNewEntry(ByVal mandantenId As Long, ByVal inhalt As String, ByVal outPfad As String, ByVal neuerDateiName As String, eakteDat As Date) As Boolean
        Try
            Dim ds As New clsMultiDS("Select * from elAkte where 0=1", "elAkte", hpr5Conn, False)
            Dim dt As DataTable = ds.DataTable("elAkte")
            Dim dr As DataRow = dt.NewRow

            dr("Datum") = Today
            dr("mid") = mandantenId
            dr("datum") = eakteDat
            dr("inhalt") = inhalt
            dr("ersteller") = angemeldeterBenutzer
            dr("pfad") = outPfad
            dr("datei") = neuerDateiName
            dt.Rows.Add(dr)
            ds.Update("elAkte")

            Return True
        Catch ex As Exception
            show_msg("Speichern der Datei ist fehlgeschlagen" & ex.Message, , True, MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks in order that a content text exists, that a file is named when the file box is
    ''' enabled and that the named file exists; the first failed check shows a message and returns
    ''' False.
    ''' </summary>
    Private Function eaktePlausi(ByVal datei As TextBox, ByVal inhalt As TextBox) As Boolean
        If inhalt.TextLength = 0 Then
            show_msg("Bitte tragen Sie einen Inhalt für diese Datei ein.", inhalt, True, MsgBoxStyle.Exclamation)
            Return False
        End If
        If datei.TextLength = 0 And datei.Enabled Then
            show_msg("Bitte wählen Sie eine Datei aus.", datei, True, MsgBoxStyle.Exclamation)
            Return False
        End If
        If Not System.IO.File.Exists(datei.Text) Then
            show_msg("Die angegebene Datei ist nicht vorhanden.", datei, True, MsgBoxStyle.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lists the archive entries of one client ordered by date, one line each with date and time,
    ''' content and creator.
    ''' </summary>
    Friend Sub fillGridEakte(ByVal grid As System.Windows.Forms.ListView, ByVal mandantIdNr As Long)
        privmid = mandantIdNr
        grid.Items.Clear()
        Dim eakte_ms As New clsMultiDS("Select * from elAkte where mid=" & mandantIdNr & " order by datum", "elAkte", hpr5Conn, False)
        Dim dt As DataTable = eakte_ms.DataTable("elAkte")
        Dim dr As DataRow
        Dim lvItem As ListViewItem
        Dim lvsItem As ListViewItem.ListViewSubItem
        For Each dr In dt.Rows
            lvItem = New ListViewItem(Format(dr.Item("Datum"), "dd.MM.yyyy HH:mm:ss"))
            ' Pfad ends with a separator when written by get_archivpfad or eaNeueDatei, so the Tag
            ' holds the full path of the archived file.
            lvItem.Tag = dr.Item("Pfad").ToString & dr.Item("Datei").ToString
            lvsItem = New ListViewItem.ListViewSubItem
            lvsItem.Text = dr.Item("Inhalt").ToString
            lvItem.SubItems.Add(lvsItem)
            lvsItem = New ListViewItem.ListViewSubItem
            lvsItem.Text = dr.Item("Ersteller").ToString
            lvItem.SubItems.Add(lvsItem)
            grid.Items.Add(lvItem)
        Next
        ' The row count is shown in the form's status box after the list is filled.
        frmBestandFunc.globFrmBestand.txtListenDaten.Text = "Anzahl Zeilen: " & dt.Rows.Count()
    End Sub

    ''' <summary>
    ''' Builds the target folder from the archive root, an optional group folder from the first
    ''' eaGruppenStellen characters of the client name and an optional folder named after the whole
    ''' client, and creates the folder if it is missing. Returns an empty string when no root is
    ''' set.
    ''' </summary>
    Private Function get_archivpfad(ByVal mandant As String) As String
        Dim outPfad As String

        outPfad = archiveWurzel
        If outPfad.Length = 0 Then Return ""
        If Right(outPfad, 1) <> "\" Then outPfad = outPfad & "\"
        If eaGruppierung = "J" AndAlso eaGruppenStellen > 0 Then
            ' A client name shorter than the group length goes into folder 0. Example with root
            ' D:\Archiv, 2 characters and client Meier: D:\Archiv\Me\, plus Meier\ when subfolders
            ' are on.
            If Len(mandant) < eaGruppenStellen Then
                outPfad = outPfad & "0\"
            Else
                ' Parentheses in the client name are turned into spaces before it is used as a
                ' folder name.
                outPfad = outPfad & Left(mandant.Replace(")", " ").Replace("(", " "), eaGruppenStellen) & "\"
            End If
        End If

        outPfad = outPfad.TrimEnd()
        If Not outPfad.EndsWith("\") Then outPfad = outPfad & "\"

        If eaUnterOrdner = "J" Then outPfad = outPfad & mandant.Replace(")", " ").Replace("(", " ") & "\"
        outPfad = outPfad.TrimEnd()
        If Not outPfad.EndsWith("\") Then outPfad = outPfad & "\"

        ' The trailing separator is cut off for the existence check; when the folder is absent,
        ' the current drive is switched to the path's drive letter before MkDir.
        If Dir$(outPfad.Substring(0, outPfad.Length - 1), FileAttribute.Directory).Length = 0 Then
            If outPfad.IndexOf(":") > -1 Then ChDrive(outPfad.Substring(0, 1))
            MkDir(outPfad)
        End If
        Return outPfad
    End Function

#Region "Vorlagenbeschreibung"
    ''' <summary>
    ''' Saves each grid row that has a report title: a single stored row with that title is updated,
    ''' otherwise a new row is added; all changes are written in one Update at the end.
    ''' </summary>
    Friend Sub saveGridEakteReports(ByVal grid As System.Windows.Forms.DataGridView)
        Dim eaktereport_ms As New clsMultiDS("Select * from EAkteReports", "EAkteReports", hpr5Conn, False)
        Dim dr As DataRow
        Dim dvJob As DataView

        Try
            dvJob = eaktereport_ms.DataTable("EAkteReports").DefaultView
            For Each dgr As DataGridViewRow In grid.Rows
                If Not dgr.Cells.Item(0).Value Is Nothing AndAlso dgr.Cells.Item(0).Value.ToString.Length > 0 Then
                    dvJob.RowFilter = "ReportTitle='" & dgr.Cells.Item(0).Value.ToString & "'"
                    If dvJob.Count = 1 Then 'update
                        dr = dvJob.Item(0).Row
                    Else ' insert
                        dr = eaktereport_ms.DataTable("EAkteReports").NewRow
                        eaktereport_ms.DataTable("EAkteReports").Rows.Add(dr)
                    End If
                    ' Titles longer than the field length reported for Beschreibung are cut to
                    ' that length before storing.
                    If Len(dgr.Cells.Item(0).Value) > GetFieldLengthFromSchema(eaktereport_ms.DataTable("EAkteReports"), eaktereport_ms, "Beschreibung", False) Then
                        dr.Item("ReportTitle") = Mid(dgr.Cells.Item(0).Value, 1, GetFieldLengthFromSchema(eaktereport_ms.DataTable("EAkteReports"), eaktereport_ms, "Beschreibung", False))
                    Else
                        dr.Item("ReportTitle") = dgr.Cells.Item(0).Value
                    End If
                    dr.Item("Beschreibung") = dgr.Cells.Item(1).Value
                    ' The check cell counts as set only when its text is exactly True; empty or
                    ' Nothing values become False.
                    dr.Item("Individuell") = (("" & dgr.Cells.Item(2).Value).ToString = "True")

                End If
            Next
            eaktereport_ms.Update("EAkteReports")
        Catch ex As Exception
            show_msg("Fehler beim Speichern: " & ex.Message, , True, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Shows one row per report returned by ReportViewer.getReports, sorted by name, and fills
    ''' description and flag from the stored row when exactly one matches.
    ''' </summary>
    Friend Sub fillGridEAkteReports(ByVal grid As System.Windows.Forms.DataGridView)
        Try
            Dim ds As New clsMultiDS("SELECT Beschreibung, Individuell, ReportTitle FROM EAkteReports ORDER BY ReportTitle ASC", "ReportsElektronischeAkte", hpr5Conn, False)
            Dim dt As DataTable = ds.DataTable("ReportsElektronischeAkte")

            grid.Rows.Clear()

            Dim rptList As List(Of String) = ReportViewer.getReports()
            rptList.Sort(Function(r1, r2) r1.CompareTo(r2))
            For Each Report As String In rptList
                Dim row As Integer = grid.Rows.Add()
                Dim gridRow As DataGridViewRow = grid.Rows(row)
                Dim drl As DataRow() = dt.Select("ReportTitle = '" & Report & "'")

                gridRow.Cells(0).Value = Report

                If drl.Length = 1 Then
                    gridRow.Cells(1).Value = drl(0).Item("Beschreibung")
                    gridRow.Cells(2).Value = drl(0).Item("Individuell")
                Else
                    ' Without a stored row, the report's own name serves as its description and
                    ' the flag cell stays empty.
                    gridRow.Cells(1).Value = Report
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler in Zeile 917: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Apostrophes in the title are doubled for the SQL literal; with no matching row or any error
    ''' the given default is returned.
    ''' </summary>
    Friend Function getIndividuell(ByVal reportTitle As String, ByVal defIndividuell As Boolean) As Boolean
        Dim ds As clsMultiDS
        Dim dt As DataTable

        Try
            ds = New clsMultiDS("Select * from EAkteReports where ReportTitle='" & Replace(reportTitle, "'", "''") & "'", "EAkteReports", hpr5Conn, False)
            dt = ds.DataTable("EAkteReports")
            If dt.Rows.Count = 0 Then Return defIndividuell
            Return CBool(dt.Rows(0).Item("Individuell"))
        Catch ex As Exception
        End Try
        Return defIndividuell
    End Function

    ''' <summary>
    ''' Follows the same lookup as getIndividuell and returns the stored description, or the default
    ''' when nothing is found or the query fails.
    ''' </summary>
    Friend Function getBeschreibung(ByVal reportTitle As String, ByVal defaultBeschreibung As String) As String
        Dim ds As clsMultiDS
        Dim dt As DataTable

        Try
            ds = New clsMultiDS("Select * from EAkteReports where ReportTitle='" & Replace(reportTitle, "'", "''") & "'", "EAkteReports", hpr5Conn, False)
            dt = ds.DataTable("EAkteReports")
            If dt.Rows.Count = 0 Then Return defaultBeschreibung
            Return dt.Rows(0).Item("Beschreibung").ToString
        Catch ex As Exception
        End Try
        Return defaultBeschreibung
    End Function
#End Region

#Region "Systemparameter"
    Friend Sub loadEakteParams()
    End Sub
    ''' <summary>
    ''' Stored as J or N with J as the default; the setter writes J only when the given value equals
    ''' the text of True, and N for anything else.
    ''' </summary>
    Friend Property eaUnterOrdner() As String
        Get
            Return getSysPar("eaunterordner", "J")
        End Get
        Set(ByVal Value As String)
            If Value = CStr(True) Then setSysPar("eaunterordner", "J") Else setSysPar("eaunterordner", "N")
        End Set
    End Property

    ''' <summary>
    ''' Same J or N storage as eaUnterOrdner, but with N as the default; get_archivpfad adds group
    ''' folders only for J.
    ''' </summary>
    Friend Property eaGruppierung() As String
        Get
            Return getSysPar("eagruppierung", "N")
        End Get
        Set(ByVal Value As String)
            If Value = CStr(True) Then setSysPar("eagruppierung", "J") Else setSysPar("eagruppierung", "N")
        End Set
    End Property

    Friend Property eaGruppenStellen() As Integer
        Get
            ' Prefixing 0 lets an empty stored value convert to 0, while for example 3 becomes 03
            ' and converts to 3.
            Return "0" & getSysPar("eagruppstellen", "0")
        End Get
        Set(ByVal Value As Integer)
            setSysPar("eagruppstellen", Value)
        End Set
    End Property

    Friend Property archiveWurzel() As String
        Get
            Return getSysPar("eapfad", "")
        End Get
        Set(ByVal Value As String)
            ' A separator is appended when missing, so a root of D:\Archiv is stored as
            ' D:\Archiv\.
            If Not Value.ToString.EndsWith("\") AndAlso Not Value.ToString.EndsWith("/") Then Value = Value.ToString & "\"
            setSysPar("eapfad", Value)
        End Set
    End Property


#End Region

#Region "Bilder manipulieren"
    ''' <summary>
    ''' Archives the given file through eaNeueDatei and, when asked, deletes the source afterwards
    ''' without looking at whether archiving succeeded; the result is False on every path.
    ''' </summary>
    Friend Function vorgang_to_akte(ByVal do_cleanup As Boolean, ByVal mid As Long, ByVal mnr As String, ByVal priv_vorgangsdatei As String, ByVal inhalt As String, ByVal eakteDat As Date) As Boolean
        eaNeueDatei(mnr, mid, inhalt, priv_vorgangsdatei, eakteDat)
        If do_cleanup Then
            ' Deletion errors are ignored, so a locked or already missing file does not raise.
            On Error Resume Next
            If Dir$(priv_vorgangsdatei) <> "" Then Kill(priv_vorgangsdatei)
        End If
        Return False
    End Function
#End Region

    ''' <summary>
    ''' The wait screen is switched off in Finally, so it is reset on every return, including the
    ''' early ones.
    ''' </summary>
    Friend Function saveEakte(ByVal eakteDat As String) As Boolean
        Dim mnr As String
        frmBestandFunc.globFrmBestand.ScreenWait(True)
        Try
            ' An empty date falls back to the current time; any other text must parse as a date,
            ' or the save stops with a message.
            If eakteDat.Trim = "" Then
                eakteDat = Now.ToString
            Else
                If Not IsDate(eakteDat) Then
                    MsgBox("Datum falsch", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Return False
                End If
            End If
            ' The member number is used as the client name when present, otherwise the name field.
            If txtMpMitglied.TextLength > 0 Then mnr = txtMpMitglied.Text Else mnr = txtMpName.Text

            loadEakteParams()
            ' The scanned path is taken only when the viewer exists, holds pages and is visible;
            ' otherwise the file named in txtEakteDatei is validated and archived.
            If Not dynamicDotNetTwain Is Nothing AndAlso (dynamicDotNetTwain.HowManyImagesInBuffer > 0 And dynamicDotNetTwain.Visible) Then
                ' The client id box text is converted to a Long for the call; a non-numeric value
                ' raises an exception that the Catch below reports.
                If Not eaNeueDateiScanned(mnr, txtMpMandantId.Text, txtEakteInhalt.Text, eakteDat) Then
                    Return False
                End If
            Else
                If Not eaktePlausi(txtEakteDatei, txtEakteInhalt) Then Return False
                If Not eaNeueDatei(mnr, txtMpMandantId.Text, txtEakteInhalt.Text, txtEakteDatei.Text, eakteDat) Then
                    Return False
                End If
                ' The source file is queued only after it was archived, and never when it lies under
                ' the archive root. killFiles deletes it when closeEA runs, after the viewer and
                ' browser have been released.
                If deleteOriginal AndAlso txtEakteDatei.Text.IndexOf(archiveWurzel) = -1 Then
                    If filesToDelete Is Nothing Then filesToDelete = New Collection
                    filesToDelete.Add(txtEakteDatei.Text)
                End If
            End If
            ' After a successful save, the client's archive panel is refreshed and a confirmation
            ' is shown.
            frmBestandFunc.globFrmBestand.fillPnlEakte()
            show_msg("elektronische Akte wurde gespeichert.", , , MsgBoxStyle.Exclamation)
            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1149: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            frmBestandFunc.globFrmBestand.ScreenWait(False)
        End Try
    End Function

End Module

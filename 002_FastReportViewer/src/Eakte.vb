' Archives documents for a client. Pages scanned into a late-bound TWAIN viewer object, or a file
' the user picked, are placed in a per-client archive folder and recorded as a row in the elAkte
' table. init must run first: it binds the form's text boxes, page label and save buttons into
' module fields, which the navigation, scan and save routines then read and write along with the
' shared viewer object that getTwain creates on first use. saveEakte chooses the scan path or the
' file path, and both finish by writing the row through saveNewEntry. Originals marked for
' deletion are only queued and are removed when closeEA tears the viewer down.
Imports System.Data.Odbc

Module Eakte

    'http://www.dynamsoft.com/Documents/dotnet-twain-sdk-User-guide.aspx   --> Doku
    Dim dynamicDotNetTwain As Object
    ''' <summary>
    ''' Zero-based page index cached by checkImageCount; the toolbar shows this value plus one.
    ''' </summary>
    Dim currentImageIndex As Integer
    ''' <summary>
    ''' View modes passed to scaleImage by the fit routines.
    ''' </summary>
    Friend Enum eView
        fitheight
        fitwidth
        sizeup
        sizedown
        setsize

    End Enum
    Private Enum eakteMode
        Removed
        NextPage
        PrevPage
        FirstPage
        LastPage
    End Enum

    Dim bFirst As Boolean = True

    Dim tmpFileName As String = ""
    ''' <summary>
    ''' Percentage that the fit routines reset to 100; eakteZoomIn and eakteZoomOut work on their
    ''' own local zoom and leave this field unchanged.
    ''' </summary>
    Dim zoom As Short = 100
    Private Const defMagnification As Short = 5

    Dim lblSeiten As System.Windows.Forms.Label
    ''' <summary>
    ''' Client id of the last record saved or listed; get_outfilename puts it at the front of
    ''' archived file names.
    ''' </summary>
    Dim privmid As Long

    ''' <summary>
    ''' WithEvents lets the Click handlers below fire for whichever buttons init stored here.
    ''' </summary>
    Dim WithEvents tlEakteSave As System.Windows.Forms.ToolStripButton
    Dim WithEvents tlEakteSaveRemove As System.Windows.Forms.ToolStripButton
    Dim txtEakteDatum As System.Windows.Forms.TextBox
    Dim txtEakteDatei As System.Windows.Forms.TextBox
    Dim txtEakteInhalt As System.Windows.Forms.TextBox
    Dim txtMpMitglied As System.Windows.Forms.TextBox
    Dim txtMpName As System.Windows.Forms.TextBox
    Dim txtMpMandantId As System.Windows.Forms.TextBox
    Dim tbxCurrentImageIndex As System.Windows.Forms.ToolStripLabel
    Dim tbxTotalImageNum As System.Windows.Forms.ToolStripLabel

    ''' <summary>
    ''' Set by whichever of the two save buttons was clicked last; saveEakte reads it to decide
    ''' whether the source file is queued for deletion.
    ''' </summary>
    Dim deleteOriginal As Boolean
    Dim lastMagnification As Short
    Dim privRemovedPages As Integer = 0
    ''' <summary>
    ''' One-based Collection of full paths, Nothing until saveEakte queues the first one, and reset
    ''' to Nothing by killFiles.
    ''' </summary>
    Dim filesToDelete As Collection = Nothing
    ''' <summary>
    ''' Creates and configures the viewer on first use, so later calls share one instance until
    ''' closeEA discards it.
    ''' </summary>
    Friend Function getTwain() As Object
        If dynamicDotNetTwain Is Nothing Then loadTwain()
        Return dynamicDotNetTwain
    End Function
    ''' <summary>
    ''' Builds the viewer object and sets licence, device type, fit-to-window, mouse shape, view
    ''' mode and append mode before any scan uses it.
    ''' </summary>
    Sub loadTwain()
        dynamicDotNetTwain = New Object
        dynamicDotNetTwain.LicenseKeys = "YOUR-LICENSE-KEY"
        dynamicDotNetTwain.ScanInNewProcess = True
        dynamicDotNetTwain.SupportedDeviceType = 0 'Twain
        dynamicDotNetTwain.IfFitWindow = True
        dynamicDotNetTwain.MouseShape = False
        dynamicDotNetTwain.SetViewMode(-1, -1)
        dynamicDotNetTwain.IfAppendImage = True
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets every teardown step run even if an earlier one throws. The two
    ''' DoEvents calls let pending window messages run before queued files are deleted. A later
    ''' getTwain then builds a fresh viewer.
    ''' </summary>
    Friend Sub closeEA()
        On Error Resume Next
        If Not (dynamicDotNetTwain Is Nothing) Then
            dynamicDotNetTwain.RemoveAllImages()
            dynamicDotNetTwain.Dispose()
            dynamicDotNetTwain.Parent = Nothing
            dynamicDotNetTwain = Nothing
        End If
        Windows.Forms.Application.DoEvents()
        Windows.Forms.Application.DoEvents()
        killFiles()
        tbxCurrentImageIndex = Nothing
        tbxTotalImageNum = Nothing
    End Sub

    ''' <summary>
    ''' Deletes each queued path. A failure is reported for that file and the loop continues, and
    ''' the queue is dropped afterwards, so a file that failed is not tried again.
    ''' </summary>
    Private Sub killFiles()
        If filesToDelete Is Nothing Then Exit Sub
        For i As Integer = 1 To filesToDelete.Count
            Try
                Kill(filesToDelete(i).ToString)
                Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                MsgBox(filesToDelete(i).ToString + " konnte nicht gelöscht werden: " + ex.Message, MsgBoxStyle.Information, "")
            End Try
        Next
        filesToDelete = Nothing
    End Sub

    ''' <summary>
    ''' The first call stores the controls and may widen the elAkte text columns. Any later call
    ''' finds lblSeiten already set, only resets the date box, and ignores the controls passed in.
    ''' Returns False after showing a message if anything throws.
    ''' </summary>
    Friend Function init(ByVal txt_EakteDatei As System.Windows.Forms.TextBox, ByVal txt_EakteInhalt As System.Windows.Forms.TextBox, _
                         ByVal txt_mp_Mitglied As System.Windows.Forms.TextBox, ByVal txt_mp_Name As System.Windows.Forms.TextBox, _
                         ByVal txt_mp_MandantId As System.Windows.Forms.TextBox, ByVal toolEakteSave As System.Windows.Forms.ToolStripButton, _
                         ByVal toolEakteSaveRemove As System.Windows.Forms.ToolStripButton, ByRef nlblSeiten As System.Windows.Forms.Label, ByRef txt_EakteDatum As System.Windows.Forms.TextBox) As Boolean
        Try
            ' lblSeiten being set means an earlier form already ran init, so the stored controls
            ' stay bound to that form.
            If Not (lblSeiten Is Nothing) Then 'multiform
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

            Dim dt As DataTable
            Dim len As Long
            Dim ds As clsMultiDS
            ' The always-false condition loads no rows but still provides the table schema for the
            ' length check.
            ds = New clsMultiDS("Select Inhalt from elAkte where 1=2", "elAkte", hpr5conn, False, Nothing, False)
            dt = ds.DataTable("elAkte")
            len = GetFieldLengthFromSchema(dt, ds, "Inhalt", True)

            ' Example: if the schema reports Inhalt as 50 characters, Inhalt, Pfad and Datei are
            ' all altered to text(255) before MaxLength is set.
            If len < 200 Then
                hpr5conn.CallSQL("alter table elAkte alter column Inhalt text(255)", True, False)
                hpr5conn.CallSQL("alter table elAkte alter column Pfad text(255)", True, False)
                hpr5conn.CallSQL("alter table elAkte alter column Datei text(255)", True, False)
            End If

            txtEakteInhalt.MaxLength = GetFieldLengthFromSchema(dt, ds, "Inhalt", False)
            txtEakteDatum.Text = Format(Now, "dd.MM.yyyy")
            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 90: " + ex.Message, MsgBoxStyle.Exclamation, "")
        End Try
        Return False
    End Function
    Private Sub tlEakteSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlEakteSave.Click
        deleteOriginal = False
    End Sub
    Private Sub tlEakteSaveRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlEakteSaveRemove.Click
        deleteOriginal = True
    End Sub


    ''' <summary>
    ''' Does nothing on an empty buffer; otherwise shows page one and refreshes the counters.
    ''' </summary>
    Friend Sub eakteMoveFirst()
        If dynamicDotNetTwain.HowManyImagesInBuffer > 0 Then
            dynamicDotNetTwain.CurrentImageIndexInBuffer = 0
            checkImageCount()
        End If
    End Sub
    Friend Sub eakteMoveNext()
        ' And evaluates both conditions. The index stops at count minus one, so with 3 pages a
        ' move from index 2 does nothing.
        If dynamicDotNetTwain.HowManyImagesInBuffer > 0 And dynamicDotNetTwain.CurrentImageIndexInBuffer < dynamicDotNetTwain.HowManyImagesInBuffer - 1 Then
            dynamicDotNetTwain.CurrentImageIndexInBuffer = dynamicDotNetTwain.CurrentImageIndexInBuffer + 1
            checkImageCount()
        End If
    End Sub
    ''' <summary>
    ''' Example: index 0 of 3 pages shows "1" and "3". An empty buffer shows "0" and "0", disables
    ''' the save button and hides the viewer, which also stops saveEakte from taking the scan path.
    ''' </summary>
    Private Sub checkImageCount()

        currentImageIndex = dynamicDotNetTwain.CurrentImageIndexInBuffer
        Dim currImgIndex As Integer = currentImageIndex + 1
        Dim totalImageNum As Integer = dynamicDotNetTwain.HowManyImagesInBuffer
        If totalImageNum = 0 Then
            currImgIndex = 0
        End If
        tbxCurrentImageIndex.Text = currImgIndex.ToString
        tbxTotalImageNum.Text = totalImageNum.ToString
        If totalImageNum > 0 Then
            tlEakteSave.Enabled = True
        Else
            tlEakteSave.Enabled = False
            dynamicDotNetTwain.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Refuses to scan until an archive root is configured. After a successful acquire it fits the
    ''' page to the height and shows page one. Any exception gives False, and the Finally block
    ''' restores the cursor on every path.
    ''' </summary>
    Friend Function eakteDoScan() As Boolean

        If archiveWurzel = "" Then
            MsgBox("Vor der Verwendung der el.Akte müßen Sie zuerst im Menü 'System -> Parameter el. Akte' die el.Akte einrichten.", MsgBoxStyle.Exclamation)
            Return False
        End If

        Try
            If doScan(True) Then
                eakteFitToHeight()
                eakteMoveFirst()
                Return True
            End If
        Catch ex As Exception
        Finally
            Cursor.Current = Cursors.Default
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Jumps to the last buffered page; an empty buffer is left untouched.
    ''' </summary>
    Friend Sub eakteMoveLast()
        If dynamicDotNetTwain.HowManyImagesInBuffer > 0 Then

            dynamicDotNetTwain.CurrentImageIndexInBuffer = dynamicDotNetTwain.HowManyImagesInBuffer - 1
            checkImageCount()
        End If
    End Sub
    ''' <summary>
    ''' Steps back one page; at index 0 or with an empty buffer nothing changes.
    ''' </summary>
    Friend Sub eakteMovePrev()
        If dynamicDotNetTwain.HowManyImagesInBuffer > 0 And dynamicDotNetTwain.CurrentImageIndexInBuffer > 0 Then
            dynamicDotNetTwain.CurrentImageIndexInBuffer = dynamicDotNetTwain.CurrentImageIndexInBuffer - 1
            checkImageCount()
        End If
    End Sub
    ''' <summary>
    ''' On Error Resume Next keeps the reset going if the file is locked or already gone. It also
    ''' clears the page label and the removed-page counter.
    ''' </summary>
    Friend Sub imageManClear()
        On Error Resume Next

        If tmpFileName.Length > 0 Then
            If Dir(tmpFileName).Length > 0 Then
                Kill(tmpFileName)
            End If
        End If
        bFirst = True
        If Not (lblSeiten Is Nothing) Then lblSeiten.Text = ""
        privRemovedPages = 0

    End Sub


    ''' <summary>
    ''' Deletes any existing file at the target first, then writes every buffered page into that one
    ''' PDF and returns the same path.
    ''' </summary>
    Friend Function image_tofile(ByVal outfile As String) As String
        If Dir(outfile).Length > 0 Then Kill(outfile)

        dynamicDotNetTwain.SaveAllAsPDF(outfile)
        image_tofile = outfile
    End Function

    ''' <summary>
    ''' Returns False with a message when no scanner is present or the source cannot be opened.
    ''' Otherwise it acquires with the source's own dialog hidden, feeder and duplex off, 8-bit
    ''' depth and 100 dpi, and returns True once AcquireImage returns. Exceptions are shown and give
    ''' False.
    ''' </summary>
    Friend Function doScan(ByVal showDialog As Boolean) As Boolean
        Try
            If (dynamicDotNetTwain.SourceCount = 0) Then
                MsgBox("Keinen Scanner gefunden", MsgBoxStyle.Information, "")
                Return False
            End If

            Dim sourceName As String = ""
            For i As Integer = 0 To dynamicDotNetTwain.SourceCount - 1
                If (dynamicDotNetTwain.SourceNameItems(Convert.ToInt16(i)) = sourceName) Then
                    dynamicDotNetTwain.SelectSourceByIndex(i)
                    Exit For
                End If
            Next
            If Not (dynamicDotNetTwain.OpenSource) Then
                MsgBox("Keine Verbindung zum Scanner", MsgBoxStyle.Information, "")
                Return False
            End If
            dynamicDotNetTwain.IfFitWindow = True
            dynamicDotNetTwain.IfShowUI = False
            dynamicDotNetTwain.IfFeederEnabled = False
            dynamicDotNetTwain.IfDuplexEnabled = False
            dynamicDotNetTwain.IfDisableSourceAfterAcquire = False


            dynamicDotNetTwain.BitDepth = 8
            dynamicDotNetTwain.Resolution = Integer.Parse("100")

            dynamicDotNetTwain.AcquireImage()

            Return True

        Catch ex As Exception
            MessageBox.Show("An exception occurs: " + ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not (dynamicDotNetTwain.ErrorCode = 0) Then
            End If
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Fit-to-window is switched off so the explicit zoom sticks; each call lowers the factor by
    ''' 0.1, for example from 1.0 to 0.9.
    ''' </summary>
    Friend Sub eakteZoomOut()
        Dim zoom As Decimal = dynamicDotNetTwain.Zoom - 0.1F
        dynamicDotNetTwain.IfFitWindow = False
        dynamicDotNetTwain.Zoom = zoom
    End Sub
    ''' <summary>
    ''' Same as zooming out but raises the factor by 0.1, with fit-to-window switched off.
    ''' </summary>
    Friend Sub eakteZoomIn()
        Dim zoom As Decimal = dynamicDotNetTwain.Zoom + 0.1F
        dynamicDotNetTwain.IfFitWindow = False
        dynamicDotNetTwain.Zoom = zoom
    End Sub
    ''' <summary>
    ''' Rotates only the page currently shown, not the whole buffer.
    ''' </summary>
    Friend Sub eakteRotateRight()
        dynamicDotNetTwain.RotateRight(dynamicDotNetTwain.CurrentImageIndexInBuffer)
    End Sub
    Friend Sub eakteRotateLeft()
        dynamicDotNetTwain.RotateLeft(dynamicDotNetTwain.CurrentImageIndexInBuffer)
    End Sub
    ''' <summary>
    ''' Resets the zoom field and hands the width view to scaleImage.
    ''' </summary>
    Friend Sub eakteFitToWidth()
        zoom = 100
        scaleImage(eView.fitwidth, zoom)

    End Sub
    Friend Sub eakteFitToHeight()
        zoom = 100
        scaleImage(eView.fitheight, zoom)

    End Sub
    ''' <summary>
    ''' Sets fit-to-window on the viewer and returns; the view and factor passed in do not change
    ''' what it does.
    ''' </summary>
    Private Sub scaleImage(ByVal actualViewx As eView, ByVal zoomfaktor As Short)
        dynamicDotNetTwain.IfFitWindow = True
        Exit Sub

    End Sub
    ''' <summary>
    ''' Builds privmid, an underscore, a timestamp, four random digits and the original name.
    ''' Example: privmid 42, random 37 and source "brief.pdf" give "42_" + timestamp +
    ''' "0037brief.pdf". The hh pattern is a 12-hour clock.
    ''' </summary>
    Private Function get_outfilename(ByVal datei As String) As String
        Dim rand As Long = CSng(Rnd() * 9999)
        get_outfilename = CStr(privmid) & "_" & Format(Now, "yyMMddhhmmss") & Format(rand, "0000") & datei
    End Function
    ''' <summary>
    ''' Randomize seeds from the timer, and the number is not padded. Example: 52311 gives
    ''' "scan52311.pdf".
    ''' </summary>
    Private Function allg_build_tmpfilename(ByVal extention As String) As String
        Dim rand As Long
        Randomize()
        rand = CSng(Rnd() * 1000000)
        allg_build_tmpfilename = "scan" & rand & "." & extention
    End Function

    ''' <summary>
    ''' Resolves the client's archive folder (creating it if needed), writes the scanned buffer
    ''' there as a PDF under a random name, then records it. An empty archive path gives False
    ''' without a message.
    ''' </summary>
    Friend Function eaNeueDateiScanned(ByVal mandant As String, ByVal mandantenId As Long, ByVal inhalt As String, ByVal eakteDat As Date) As Boolean
        privmid = mandantenId
        Dim neueTmpDatei As String
        Dim tmpPath As String
        Try
            tmpPath = get_archivpfad(mandant)
            If tmpPath.Length = 0 Then Return False

            neueTmpDatei = allg_build_tmpfilename("pdf")

            image_tofile(tmpPath & neueTmpDatei)
        Catch ex As Exception
            MsgBox("Das Speichern der Datei ist fehlgeschlagen" & vbNewLine & ex.Message)
            Return False
        End Try

        Return saveNewEntry(mandantenId, inhalt, tmpPath, neueTmpDatei, eakteDat)

    End Function
    ''' <summary>
    ''' Moves a chosen file into the client's archive folder under a new name and records it. A file
    ''' already under the archive root keeps its place and name.
    ''' </summary>
    Friend Function eaNeueDatei(ByVal mandant As String, ByVal mandantenId As Long, ByVal inhalt As String, ByVal dateiFullName As String, ByVal eakteDat As Date) As Boolean
        privmid = mandantenId
        Dim datei As String, outPfad As String
        Dim neuerDateiName As String
        Dim ieaNeueDatei As Boolean = False
        Dim letzerSeparator As Integer

        Try
            ' The folder part ends at the last backslash, or at the last forward slash if there is
            ' no backslash. Example: "C:\in\brief.pdf" gives folder "C:\in\" and name "brief.pdf".
            ' A bare name gives an empty folder, which the next separator check turns into "\".
            If dateiFullName.IndexOf("\") > -1 Then
                letzerSeparator = dateiFullName.LastIndexOf("\") + 1
            Else
                letzerSeparator = dateiFullName.LastIndexOf("/") + 1
            End If

            Dim quellPfad As String
            Try
                datei = dateiFullName.Substring(letzerSeparator)
                quellPfad = dateiFullName.Substring(0, letzerSeparator)
                outPfad = get_archivpfad(mandant)
                If outPfad.Length = 0 Then Return False
            Catch ex As Exception
                MsgBox("Probleme bei Verzeichniserstellung. Vorgang kann nicht angelegt werden.: " & ex.Message)
                ' Exit Function returns the default False after the message.
                Exit Function
            End Try

            neuerDateiName = get_outfilename(datei)
            ' A trailing separator is needed so that folder and name concatenate into a path.
            If Not quellPfad.EndsWith("\") AndAlso Not quellPfad.EndsWith("/") Then quellPfad = quellPfad & "\"
            Try
                ' A file that already lies under the archive root is not moved, and its record keeps
                ' its current path and name. A failed move is reported and no record is written.
                If quellPfad.IndexOf(archiveWurzel) = -1 Then
                    System.IO.File.Move(quellPfad & datei, outPfad & neuerDateiName)
                Else
                    outPfad = quellPfad
                    neuerDateiName = datei
                End If
                ' A missing target only triggers a warning; the method still goes on and writes
                ' the record.
                Windows.Forms.Application.DoEvents()
                If Not (System.IO.File.Exists(outPfad & neuerDateiName)) Then
                    MsgBox("Datei " & outPfad & neuerDateiName & " konnte nicht erstellt werden", MsgBoxStyle.Critical, "")
                End If
            Catch ex As Exception
                ' In VB the Err object reflects the exception caught here, so its number and text
                ' appear in the message.
                MsgBox("Probleme beim Übertragen der Datei in das Archivverzeichnis." + _
                               "Vorgang kann nicht angelegt werden." + _
                               "Err: " & Err.Number & " = " & Err.Description)
                Return False
            End Try

        Catch ex As Exception
            MsgBox("Das Hinzufügen der Datei ist fehlgeschlagen. " + ex.Message)
            Return False
        End Try

        Return saveNewEntry(mandantenId, inhalt, outPfad, neuerDateiName, eakteDat)

    End Function
    ''' <summary>
    ''' Reads the user from the versioned registry key, then from the general key. The "" &amp;
    ''' prefix turns Nothing into an empty string, and "admin" is used when both keys are empty.
    ''' </summary>
    Private Function GetLizenzBenutzerName() As String

        Dim lizenz_benutzer_name As String = General.getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application", "Benutzer")

        If lizenz_benutzer_name Is Nothing OrElse lizenz_benutzer_name = "" Then
            lizenz_benutzer_name = General.getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung\Application", "Benutzer")
        End If
        If "" & lizenz_benutzer_name = "" Then
            lizenz_benutzer_name = "admin"
        End If

        Return "" & lizenz_benutzer_name
    End Function

    ''' <summary>
    ''' Adds one row to an empty schema-only load of elAkte and writes it with Update. The creator
    ''' is cut to the first 50 characters.
    ''' </summary>
    Private Function saveNewEntry(ByVal mandantenId As Long, ByVal inhalt As String, ByVal outPfad As String, ByVal neuerDateiName As String, ByVal eakteDat As Date) As Boolean
        Try
            Dim clsMulti As New clsMultiDS("Select * from elAkte where 0=1", "elAkte", hpr5conn, False, Nothing, False)
            Dim dta As DataTable = clsMulti.DataTable("elAkte")
            Dim dr As DataRow = dta.NewRow
            dr("mid") = mandantenId
            dr("datum") = eakteDat
            dr("inhalt") = inhalt
            dr("ersteller") = Mid(GetLizenzBenutzerName(), 1, 50)
            dr("pfad") = outPfad
            dr("datei") = neuerDateiName
            dta.Rows.Add(dr)
            clsMulti.Update("elAkte")

            Return True

        Catch ex As Exception
            MsgBox("Speichern der Datei ist fehlgeschlagen" + ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Requires a content text. A file name is required only while the file box is enabled, but the
    ''' existence check runs in either case.
    ''' </summary>
    Private Function eaktePlausi(ByVal datei As System.Windows.Forms.TextBox, ByVal inhalt As System.Windows.Forms.TextBox) As Boolean
        If inhalt.TextLength = 0 Then
            MsgBox("Bitte tragen Sie einen Inhalt für diese Datei ein.")
            Return False
        End If
        If datei.TextLength = 0 And datei.Enabled Then
            MsgBox("Bitte wählen Sie eine Datei aus.")
            Return False
        End If
        If Not System.IO.File.Exists(datei.Text) Then
            MsgBox("Die angegebene Datei ist nicht vorhanden.")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lists the client's records in date order with date, content and creator columns. Each item's
    ''' Tag holds the full path, folder plus file name. Also sets privmid to this client.
    ''' </summary>
    Friend Sub fillGridEakte(ByVal grid As System.Windows.Forms.ListView, ByVal mandantIdNr As Long)
        Dim item As System.Windows.Forms.ListViewItem, subitem As System.Windows.Forms.ListViewItem.ListViewSubItem
        Dim ds As clsMultiDS
        Dim dr As DataRow, dt As DataTable
        privmid = mandantIdNr
        grid.Items.Clear()

        ds = New clsMultiDS("Select * from elAkte where mid=" & mandantIdNr & " order by datum", "elAkte", hpr5conn, False, Nothing, False)
        dt = ds.DataTable("elAkte")

        For Each dr In dt.Rows
            item = New System.Windows.Forms.ListViewItem(Format(dr("Datum"), "dd.MM.yyyy HH:mm:ss"))
            item.Tag = dr("Pfad").ToString & dr("Datei").ToString

            subitem = New System.Windows.Forms.ListViewItem.ListViewSubItem
            subitem.Text = dr("Inhalt").ToString
            item.SubItems.Add(subitem)

            subitem = New System.Windows.Forms.ListViewItem.ListViewSubItem
            subitem.Text = dr("Ersteller").ToString
            item.SubItems.Add(subitem)

            grid.Items.Add(item)
        Next
    End Sub
    ''' <summary>
    ''' Builds and creates the archive folder for a client. Example: root "D:\Archiv\", grouping "J"
    ''' with 2 places, subfolders "J" and client "Meier (A)" give "D:\Archiv\Me\Meier  A\". A client
    ''' name shorter than the place count goes into group folder "0".
    ''' </summary>
    Private Function get_archivpfad(ByVal mandant As String) As String

        Dim p As String

        p = Eakte.archiveWurzel
        If p.Length = 0 Then Return ""

        If Eakte.eaGruppierung = "J" AndAlso eaGruppenStellen > 0 Then
            If Len(mandant) < eaGruppenStellen Then
                p = p & "0"
            Else
                p = p & Left(mandant.Replace(")", " ").Replace("(", " "), eaGruppenStellen)
            End If
        End If

        p = p.TrimEnd()

        If Not p.EndsWith("\") Then p = p & "\"


        If Eakte.eaUnterOrdner = "J" Then
            p = p & mandant.Replace(")", " ").Replace("(", " ")
        End If

        p = p.TrimEnd()

        If Not p.EndsWith("\") Then p = p & "\"

        If Not System.IO.Directory.Exists(p) Then

            ' Switches to the path's drive letter before creating the folder when the path
            ' contains a colon.
            If p.IndexOf(":") > -1 Then ChDrive(p.Substring(0, 1))

            System.IO.Directory.CreateDirectory(p)

        End If

        Return p

    End Function

    ''' <summary>
    ''' Upserts one EAkteReports row per grid row, keyed on the title in the first cell, and skips
    ''' rows whose first cell is empty. Exactly one match is updated; zero or several matches add a
    ''' new row. All changes are written by the single Update at the end.
    ''' </summary>
    Friend Sub saveGridEakteReports(ByVal grid As System.Windows.Forms.DataGridView)
        Dim dr As DataRow, myRow As DataView
        Dim clsMulti As New clsMultiDS("Select * from EAkteReports", "EAkteReports", hpr5conn, False, Nothing, False)
        Dim zeile As System.Windows.Forms.DataGridViewRow
        Try
            myRow = clsMulti.DataTable("EAkteReports").DefaultView
            For Each zeile In grid.Rows
                If zeile.Cells(0).Value IsNot Nothing AndAlso zeile.Cells(0).Value.ToString.Length > 0 Then
                    ' Single quotes are doubled so a title containing an apostrophe still forms a
                    ' valid filter string.
                    myRow.RowFilter = "ReportTitle='" & zeile.Cells(0).Value.ToString.Replace("'", "''") & "'"
                    If myRow.Count = 1 Then
                        dr = myRow(0).Row
                    Else
                        dr = clsMulti.DataTable("EAkteReports").NewRow()
                        clsMulti.DataTable("EAkteReports").Rows.Add(dr)
                    End If
                    dr("ReportTitle") = zeile.Cells(0).Value
                    dr("Beschreibung") = zeile.Cells(1).Value
                    ' Individuell is True only when the cell's text is exactly "True"; an empty
                    ' cell gives False.
                    dr("Individuell") = ("" & zeile.Cells(2).Value).ToString = "True"
                End If
            Next
            clsMulti.Update("EAkteReports")
        Catch ex As Exception
            MsgBox("Fehler beim Speichern: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A title with one "|" is normalised to trimmed parts joined by " | ", so "Bericht|Jahr" looks
    ''' up "Bericht | Jahr". Returns the stored flag only when exactly one row matches; otherwise,
    ''' or on any error, it returns the default.
    ''' </summary>
    Friend Function getIndividuell(ByVal reportTitle As String, ByVal defIndividuell As Boolean) As Boolean
        Dim clsMulti As clsMultiDS
        Try

            Dim dt As DataTable, key As String = ""
            Dim str() As String = reportTitle.Split("|")
            If str.Count = 2 Then
                key = str(0).Trim & " | " & str(1).Trim
            Else
                key = reportTitle
            End If
            clsMulti = New clsMultiDS("Select * from EAkteReports where ReportTitle='" & key.Replace("'", "''") & "'", "EAkteReports", hpr5conn, False, Nothing, False)
            dt = clsMulti.DataTable("EAkteReports")
            If dt.Rows.Count = 1 Then
                Return CBool(dt.Rows(0)("Individuell"))
            Else
                Return defIndividuell
            End If
        Catch ex As Exception

        End Try
        Return defIndividuell
    End Function
    ''' <summary>
    ''' Looks up the title exactly as given and returns the first row's description, or the default
    ''' when no row matches or the query throws.
    ''' </summary>
    Friend Function getBeschreibung(ByVal reportTitle As String, ByVal defaultBeschreibung As String) As String
        Dim clsMulti As clsMultiDS
        Try

            Dim dt As DataTable
            clsMulti = New clsMultiDS("Select * from EAkteReports where ReportTitle='" & reportTitle.Replace("'", "''") & "'", "EAkteReports", hpr5conn, False, Nothing, False)
            dt = clsMulti.DataTable("EAkteReports")
            If dt.Rows.Count = 0 Then
                Return defaultBeschreibung
            Else
                Return dt.Rows(0)("Beschreibung").ToString
            End If
        Catch ex As Exception

        End Try
        Return defaultBeschreibung
    End Function

    ''' <summary>
    ''' Stored as "J" or "N" with "J" as the default. The setter expects the text "True" and stores
    ''' "N" for any other value.
    ''' </summary>
    Friend Property eaUnterOrdner() As String
        Get
            Return sysparFNC.getSysPar("eaunterordner", "J")
        End Get
        Set(ByVal value As String)
            If value = "True" Then
                sysparFNC.setSysPar("eaunterordner", "J")
            Else
                sysparFNC.setSysPar("eaunterordner", "N")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same J/N storage as eaUnterOrdner, but defaults to "N".
    ''' </summary>
    Friend Property eaGruppierung() As String
        Get
            Return sysparFNC.getSysPar("eagruppierung", "N")
        End Get
        Set(ByVal value As String)
            If value = "True" Then
                sysparFNC.setSysPar("eagruppierung", "J")
            Else
                sysparFNC.setSysPar("eagruppierung", "N")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Prefixing "0" turns an empty parameter into 0; "3" becomes "03", which is 3.
    ''' </summary>
    Friend Property eaGruppenStellen() As Integer
        Get
            Return CInt("0" & sysparFNC.getSysPar("eagruppstellen", "0"))
        End Get
        Set(ByVal value As Integer)
            sysparFNC.setSysPar("eagruppstellen", CStr(value))
        End Set
    End Property
    ''' <summary>
    ''' The setter appends a backslash unless the value already ends with a slash, so get_archivpfad
    ''' can append group folders directly. An empty value is what eakteDoScan and get_archivpfad
    ''' treat as not configured.
    ''' </summary>
    Friend Property archiveWurzel() As String
        Get
            Return sysparFNC.getSysPar("eapfad", "")
        End Get
        Set(ByVal value As String)
            If Not value.ToString.EndsWith("\") AndAlso Not value.ToString.EndsWith("/") Then value = value & "\"
            sysparFNC.setSysPar("eapfad", value)
        End Set
    End Property
    ''' <summary>
    ''' Saves the current entry. A scanned document is stored when the viewer is visible and holds
    ''' at least one page. In every other case the file named in txtEakteDatei is moved into the
    ''' archive. An empty date becomes the current date and time. Returns True only after a record
    ''' was written.
    ''' </summary>
    Friend Function saveEakte(ByVal eakteDat As String) As Boolean
        Try
            Dim dateiAngelegt As Boolean

            Dim mitgliedNummer As String

            ' A blank date becomes the current date and time; any other text must parse as a date,
            ' or the save stops here.
            If eakteDat.Trim = "" Then
                eakteDat = Now.ToString
            Else
                If Not IsDate(eakteDat) Then
                    MsgBox("Datum falsch", MsgBoxStyle.Information, "")
                    Return False
                End If
            End If

            ' The member number, or the name if there is none, is the client text that
            ' get_archivpfad uses for group and subfolder names.
            If txtMpMitglied.TextLength > 0 Then
                mitgliedNummer = txtMpMitglied.Text
            Else
                mitgliedNummer = txtMpName.Text
            End If


            ' Any page in a visible viewer sends the save down the scan path.
            If Not (dynamicDotNetTwain Is Nothing) AndAlso (dynamicDotNetTwain.HowManyImagesInBuffer > 0 And dynamicDotNetTwain.Visible) Then

                ' CLng throws on a non-numeric client id, and the outer Catch then reports it and
                ' returns False.
                dateiAngelegt = eaNeueDateiScanned(mitgliedNummer, CLng(txtMpMandantId.Text), txtEakteInhalt.Text, CDate(eakteDat))
                ' A successful scan save skips the plausibility check and the deletion queue,
                ' because no source file was chosen.
                If dateiAngelegt Then GoTo goAhead
                Return False
            End If

            If eaktePlausi(txtEakteDatei, txtEakteInhalt) = False Then Return False
            dateiAngelegt = eaNeueDatei(mitgliedNummer, CLng(txtMpMandantId.Text), txtEakteInhalt.Text, txtEakteDatei.Text, CDate(eakteDat))
            If Not dateiAngelegt Then Return False
            ' deleteOriginal depends on which toolbar button was clicked last. The queued paths
            ' are deleted only in closeEA, never during the save. Moved files and files under the
            ' archive root are not queued.
            If deleteOriginal AndAlso System.IO.File.Exists(txtEakteDatei.Text) AndAlso txtEakteDatei.Text.IndexOf(archiveWurzel) = -1 Then
                If filesToDelete Is Nothing Then filesToDelete = New Collection
                filesToDelete.Add(txtEakteDatei.Text)
            End If
' Both save paths meet here, showing the confirmation and returning True.
goAhead:
            MsgBox("elektronische Akte wurde gespeichert.")
            Return True

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1149: " + ex.Message + vbNewLine + ex.StackTrace, MsgBoxStyle.Information, "")
        End Try
        Return False
    End Function

End Module

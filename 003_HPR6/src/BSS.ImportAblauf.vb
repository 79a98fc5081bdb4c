' Imports a person and Mandant data file, either an Excel workbook or a delimited text file, into
' the HPR database and handles clean-up around that import. btnBSSOK_Click picks Excel or text
' from the path and the chosen logic, sets the shared isExcel and isText flags, and calls
' do_import. open_inpdata loads worksheets into the shared dtExcel array, or checks that the text
' file is not empty. analysiereImportDatei counts the rows and collects Mandant keys into
' importierteMandanten. datenbank_loeschen deletes or marks existing records by the option in
' cmbBSSDatenBankLoeschen; loescheNichtImportiertePersonen deletes exactly the rows marked
' 'Remove', so the marking has to run first. glob_break is True while no import runs, and
' bssAbbrechen uses it to decide between cancelling and going back.
Imports System.IO
Imports System.Text
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.ComponentModel

Partial Friend Module BSS

    ''' <summary>
    ''' Selects the branch in open_inpdata that reads only the fixed sheet Tabelle1$ through the Jet
    ''' provider, with HDR=No so the first row counts as data.
    ''' </summary>
    Private Const bssAachen As String = "Aachen"


    ''' <summary>
    ''' Stores the current text of the option fields in My.Settings. The Nothing check on
    ''' txtfeu_svanr skips everything when the controls do not exist yet. On Error Resume Next lets
    ''' the remaining assignments run if one of them fails.
    ''' </summary>
    Friend Sub closeBSS()
        On Error Resume Next

        If txtfeu_svanr Is Nothing Then Exit Sub
        My.Settings.BSSAnrGRV = txtfeu_svanr.Text
        My.Settings.BSSFeuRenteAb = txtfeu_arab.Text
        My.Settings.BSSFeuZurechnung = txtfeu_zurech.Text
        My.Settings.BSSRenteAb = cmbSonst_arab.Text
        My.Settings.BSSAnzahl = cmbBSSAnzZahlungenPA.Text
        My.Settings.BSSHBLFaktor = cmbBSSHBLfaktor.Text
        My.Settings.BSSmindestAnr = txtMindestAlterAnrechnung.Text
        My.Settings.BSSmindestEintritt = txtMindestAlterEintritt.Text
        My.Settings.BSSAGEAbschlaege = txtBSSAGEAbschlaege.Text
        My.Settings.BSSAGEHR = txtBSSAGEHR.Text
        My.Settings.BSSAGEIR = txtBSSAGEIR.Text
        My.Settings.BSSAGEStg = txtBSSAGEStg.Text
    End Sub

    ''' <summary>
    ''' Drops the state shared by one import run, closes the database connection and unlocks the
    ''' buttons. Setting glob_break to True marks the import as finished, so the next bssAbbrechen
    ''' call navigates back instead of cancelling.
    ''' </summary>
    Private Sub closeImport()
        mds = Nothing
        notMandantExists = Nothing
        mids = Nothing
        importierteMandanten = Nothing
        ' The connection is closed only while it is still open, so calling closeImport twice does
        ' not close it twice.
        If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
        frmBestandFunc.globFrmBestand.ScreenWait(False, "")
        glob_break = True
        btnBSSOK.Enabled = True
        btnBSSAbbrechen.Enabled = True
        ' Cached tables held by the format-specific modules are released here as well, so they do
        ' not carry over into the next run.
        TORLALIN.dvRentenfaktor = Nothing
        HPR6.bssTORLALIN.mdsBausteine = Nothing
        bssBRIVOFEN.brivofenItem = Nothing
        bssBRIVOFEN.brivofenItemSpalten = Nothing
        ' Any error while selecting and showing the first Mandant is swallowed, so closeImport
        ' itself never throws from this step.
        Try
            Select Case umsetzungslogik
                Case bssBRIVOFENBerlin
                    ' The first Mandant is selected and shown only when the BRIVOFEN Berlin import
                    ' produced no errors.
                    If fehlertab.Length = 0 Then
                        If frmBestandFunc.globFrmBestand.lstMandanten.Items.Count > 0 Then
                            frmBestandFunc.globFrmBestand.lstMandanten.Items(0).Selected = True
                            frmBestandFunc.globFrmBestand.showMandant(True)
                        End If
                    End If
            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the input holds data. For Excel it fills dtExcel: one table per file
    ''' for TALVONIA, otherwise only dtExcel(0). For text it only opens the file and checks that it
    ''' is not empty. Every runtime error jumps to the label of its branch, which shows the message
    ''' and returns False.
    ''' </summary>
    Private Function open_inpdata() As Boolean
        Dim i As Integer
        ' Collects the sheets that might hold the data, for the case where no sheet has a
        ' preferred name. Collection is 1-based.
        Dim cTabellen As New Collection
        If isExcel = True Then
            Dim dr As System.Data.DataRow
            Dim DataSet As DataSet = New DataSet
            Dim DataSet2 As DataSet
            Dim dt As System.Data.DataTable
            Dim objXLConn As System.Data.OleDb.OleDbConnection

            On Error GoTo open_inpdata_excel_err
            Select Case cmbUmsetzungsLogik.Text
                Case bssTALVONIA
                    ' The file names from dTabelleName are appended directly to the returned path,
                    ' so that path must already end with a directory separator.
                    txtimppfad.Text = HPR6.bssTALVONIA.evtl_get_pfad(txtimppfad.Text)
                    For i = 0 To HPR6.bssTALVONIA.dtanz - 1
                        tabelle = HPR6.bssTALVONIA.dTabelleName(i)
                        ' Dir returns an empty string when the file does not exist.
                        If Dir(txtimppfad.Text & tabelle) = "" Then
                            show_msg("Die Datei " & tabelle & " wurde nicht gefunden. Import wird nicht gestartet!", Nothing, True, MsgBoxStyle.Exclamation)
                            open_inpdata = False
                        End If
                        ' TALVONIA reads several files from one folder, each with its own "Tabelle1$"
                        ' and a header row.
                        dtExcel(i) = getDataSetFromExcel(txtimppfad.Text & tabelle, "Tabelle1$", Nothing, "Yes").Tables(0)
                        If dtExcel(i) Is Nothing Then
                            show_msg("Die Datei " & tabelle & " kann nicht gelesen werden. Import wird nicht gestartet!", Nothing, True, MsgBoxStyle.Exclamation)
                            open_inpdata = False
                        End If
                    Next
                Case bssAachen
                    objXLConn = New System.Data.OleDb.OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;data source=" & txtimppfad.Text & ";Extended Properties=""Excel 8.0;HDR=No;IMEX=0;"";")
                    objXLConn.Open()
                    dt = objXLConn.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                    ' Setting dtanz to 0 makes ReDim create the single slot dtExcel(0). The
                    ' clean-up loop in the error handler then runs from 0 to -1, which means zero
                    ' times.
                    HPR6.bssTALVONIA.dtanz = 0
                    ReDim dtExcel(HPR6.bssTALVONIA.dtanz)
                    tabelle = "Tabelle1$"
                    DataSet2 = getDataSetFromExcel(txtimppfad.Text, tabelle, objXLConn, "No")
                    dtExcel(0) = DataSet2.Tables(0)
                    objXLConn.Close()
                Case Else
                    ' The file extension chooses the provider. .xlsx, .xlsb and .xlsm use ACE
                    ' 12.0, with the macro variant for .xlsm. Any other extension, such as .xls,
                    ' uses Jet 4.0 with Excel 8.0.
                    If txtimppfad.Text.EndsWith(".xlsx") Then
                        objXLConn = New System.Data.OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.12.0;data source=" & txtimppfad.Text & ";Extended Properties=""Excel 12.0;HDR=No"";")
                    ElseIf txtimppfad.Text.EndsWith(".xlsb") Then
                        objXLConn = New System.Data.OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.12.0;data source=" & txtimppfad.Text & ";Extended Properties=""Excel 12.0;HDR=No;IMEX=0;"";")
                    ElseIf txtimppfad.Text.EndsWith(".xlsm") Then
                        objXLConn = New System.Data.OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.12.0;data source=" & txtimppfad.Text & ";Extended Properties=""Excel 12.0 Macro;HDR=No;IMEX=0;"";")
                    Else
                        objXLConn = New System.Data.OleDb.OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;data source=" & txtimppfad.Text & ";Extended Properties=""Excel 8.0;HDR=No;"";")
                    End If
                    objXLConn.Open()
                    ' The schema query with restriction "TABLE" lists the worksheets and named
                    ' ranges of the workbook.
                    dt = objXLConn.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                    ReDim dtExcel(0)
                    tabelle = ""
                    ' Worksheet names end in "$", or in "$'" when quoted. A sheet named exactly
                    ' Tabelle1$ or Format$ wins at once and ends the scan. Other sheets are
                    ' skipped if they start with a quote or "__". Each remaining sheet is read and
                    ' kept as a candidate only if it has rows and more than five columns. Example:
                    ' Data$ with 10 columns is kept, and Notes$ with 2 columns is not.
                    For Each dr In dt.Rows
                        If dr("TABLE_NAME").ToString.EndsWith("$") Or dr("TABLE_NAME").ToString.EndsWith("$'") Then
                            Select Case CStr(dr("TABLE_NAME"))
                                Case "Tabelle1$"
                                    tabelle = dr("TABLE_NAME")
                                    Exit For
                                Case "Format$"
                                    tabelle = dr("TABLE_NAME")
                                    Exit For
                                Case Else
                                    If dr("TABLE_NAME").ToString.StartsWith("'") Then
                                        Continue For
                                    End If
                                    If dr("TABLE_NAME").ToString.StartsWith("__") Then
                                        Continue For
                                    End If
                                    DataSet2 = getDataSetFromExcel(txtimppfad.Text, dr("TABLE_NAME"), objXLConn, "No")
                                    If DataSet2.Tables(0).Rows.Count > 0 Then
                                        If DataSet2.Tables(0).Columns.Count > 5 Then
                                            cTabellen.Add(dr("TABLE_NAME"))
                                        End If
                                    End If
                                    DataSet2 = Nothing
                            End Select
                        End If
                    Next
                    ' A single candidate is taken without asking. Several candidates open the
                    ' choice dialog. No candidate gives a hint to rename the sheet. A preferred
                    ' name found by the scan always beats any candidates collected before it.
                    If cTabellen.Count = 1 And tabelle = "" Then
                        tabelle = cTabellen(1)
                    Else
                        If tabelle = "" Then
                            If cTabellen.Count > 1 Then
                                Dim fTW As New frmBSSTabellenWahl
                                fTW.cTabellen = cTabellen
                                fTW.ShowDialog()
                                tabelle = fTW.tabelleName
                                fTW.Dispose()
                            Else
                                MsgBox("Es wurde kein Tabellenblatt gefunden" & vbNewLine & "Benennen Sie das Tabellenblatt mit den Daten in 'Tabelle1' um", MsgBoxStyle.Information, "HPR Pensionsrückstellung")

                            End If
                        End If
                    End If
                    ' Reached when no sheet was found or the dialog returned no name. The
                    ' connection is closed and False is returned without the "file is empty"
                    ' message.
                    If tabelle = "" Then
                        objXLConn.Close()
                        Return False
                    End If
                    DataSet2 = getDataSetFromExcel(txtimppfad.Text, tabelle, objXLConn, "No")
                    dtExcel(0) = DataSet2.Tables(0)
                    DataSet2 = Nothing
                    objXLConn.Close()
            End Select
            ' Only the first table decides whether the input counts as empty. For TALVONIA the
            ' other tables are not checked here.
            If dtExcel(0).Rows.Count = 0 Then
                show_msg("Die Datei '" & txtimppfad.Text & "' ist leer!", Nothing, True, MsgBoxStyle.Exclamation)
                open_inpdata = False
            Else
                open_inpdata = True
            End If
            Exit Function

' Runs for any runtime error in the Excel branch. From here on, On Error Resume Next lets the
' clean-up finish even if Close fails.
open_inpdata_excel_err:
            show_msg("Fehler bei Tabelle " & tabelle & Err.Description, Nothing, True, MsgBoxStyle.Exclamation)
            open_inpdata = False
            On Error Resume Next
            If objXLConn IsNot Nothing Then objXLConn.Close()
            For i = 0 To HPR6.bssTALVONIA.dtanz - 1
                dtExcel(i) = Nothing
            Next
            Exit Function

        Else
            'For textdatei
            ' open input data for reading
            On Error GoTo open_inpdata_text_err

            ' The text file is read with Encoding.Default, the system ANSI code page. Here it is
            ' only opened and tested with EndOfStream; no content is parsed. Using closes the
            ' reader again.
            Using strmReader As StreamReader = New StreamReader(txtimppfad.Text, System.Text.Encoding.Default)
                If strmReader.EndOfStream Then
                    show_msg("Die Datei '" & txtimppfad.Text & "' ist leer!", Nothing, True, MsgBoxStyle.Exclamation)
                    open_inpdata = False
                Else
                    open_inpdata = True
                End If
            End Using

            Exit Function
open_inpdata_text_err:
            show_msg("Fehler beim Lesen der Datei '" & txtimppfad.Text & "'  " & Err.Description, Nothing, True, MsgBoxStyle.Exclamation)
            open_inpdata = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Deletes the rows that datenbank_loeschen marked with Status 'Remove' under the two "not
    ''' imported persons" options. Like datenbank_loeschen, it does nothing for the VKD logic.
    ''' </summary>
    Private Sub loescheNichtImportiertePersonen()
        If umsetzungslogik = bssVKD Then Exit Sub
        With cmbBSSDatenBankLoeschen
            Select Case .Text
                Case dbBSSloeNichtImportiertePersonenVonMandanten, dbBSSLoeNichtImportiertePersonenAlle
                    hpr5Conn.CallSQL("delete from Person where Status = 'Remove'", True, False)
                    schreibe_info("Lösche nicht mehr vorhandene Personen von Mandant")
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Applies the chosen delete option to the database. Only Access databases get the full set of
    ''' options here; every other server type goes to datenbank_loeschenSQLBestand and returns.
    ''' Errors are shown as a message and are not passed on.
    ''' </summary>
    Private Sub datenbank_loeschen()
        Dim i As Integer
        Dim mandantID As Long
        Try
            If umsetzungslogik = bssVKD Then Exit Sub
            If hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
                datenbank_loeschenSQLBestand()
                Exit Sub
            End If

            With cmbBSSDatenBankLoeschen
                Select Case .Text
                    Case dbBSSLoeNichts
                    Case dbBSSLoeAllePersonen
                        schreibe_info("Lösche Personen")
                        ' The dependent person tables are emptied before Person itself. The
                        ' anniversary tables are touched only when glob_Jubilaeum is set.
                        If glob_Jubilaeum Then
                            hpr5Conn.CallSQL("delete from persjub", True, False)
                            hpr5Conn.CallSQL("delete from persErgZinsen", True, False)
                        End If
                        hpr5Conn.CallSQL("delete from persErg2", True, False)
                        hpr5Conn.CallSQL("delete from persErg", True, False)
                        hpr5Conn.CallSQL("delete from persTW", True, False)
                        ' A failure on PersAnrGRV is ignored, so the remaining deletes still run.
                        Try
                            hpr5Conn.CallSQL("delete from PersAnrGRV", True, False)
                        Catch ex As Exception

                        End Try
                        hpr5Conn.CallSQL("delete from Person", True, False)
                        hpr5Conn.CallSQL("delete from Sperren", True, False)
                    Case dbBSSLoeAllePersonenImportierterMandanten
                        ' Depends on importierteMandanten having been filled by
                        ' analysiereImportDatei. If the collection is empty, nothing is deleted.
                        ' Example: keys "10" and "20" in the file lead to two deletes, one for the
                        ' ID that sucheMandantId returns for each key.
                        For i = 1 To importierteMandanten.Count
                            mandantID = sucheMandantId(importierteMandanten(i))
                            hpr5Conn.CallSQL("delete from Person where MID=" & CStr(mandantID), True, False)
                            schreibe_info("Lösche Personen von Mandant")
                        Next
                    Case dbBSSLoeAllePersonenMandanten
                        hpr5Conn.CallSQL("delete from Sperren", True, False)
                        hpr5Conn.CallSQL("delete from Mandant", True, False)
                        hpr5Conn.CallSQL("delete from Person", True, False)
                        schreibe_info("Lösche Personen")
                        schreibe_info("Lösche Mandanten")
                    Case dbBSSloeNichtImportiertePersonenVonMandanten
                        For i = 1 To importierteMandanten.Count
                            mandantID = sucheMandantId(importierteMandanten(i))
                            ' Rows are only marked here. The delete of every row still marked
                            ' 'Remove' happens in loescheNichtImportiertePersonen.
                            hpr5Conn.CallSQL("Update Person set Status='Remove' where MID=" & CStr(mandantID), True, False)
                        Next
                    Case dbBSSLoeNichtImportiertePersonenAlle
                        hpr5Conn.CallSQL("Update Person set Status='Remove'", True, False)
                End Select
            End With
        Catch ex As Exception
            show_msg("Fehler in Zeile 904: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' The delete variant for server databases. Only "delete all persons and Mandanten" acts here;
    ''' every other option does nothing. Persons are deleted before their Mandanten because the
    ''' subquery needs the Mandant rows to find them.
    ''' </summary>
    Private Sub datenbank_loeschenSQLBestand()
        Try

            With cmbBSSDatenBankLoeschen
                Select Case .Text
                    Case dbBSSLoeNichts
                    Case dbBSSLoeAllePersonenMandanten
                        hpr5Conn.CallSQL("delete from Sperren", True, False)
                        ' SQLBestand scopes the delete to one stock. Example: with SQLBestand = 3,
                        ' only persons of Mandanten with SQLBestand=3 and those Mandanten are
                        ' deleted. With -1, the rows whose SQLBestand is NULL are deleted instead.
                        If sqlServer.SQLBestand > -1 Then
                            hpr5Conn.CallSQL("delete from Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & CStr(sqlServer.SQLBestand) & ")", True, False)
                            hpr5Conn.CallSQL("delete from Mandant WHERE SQLBestand=" & CStr(sqlServer.SQLBestand), True, False)

                        Else
                            hpr5Conn.CallSQL("delete from Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand is NULL)", True, False)
                            hpr5Conn.CallSQL("delete from Mandant WHERE SQLBestand is NULL", True, False)
                        End If
                        schreibe_info("Lösche Personen")
                        schreibe_info("Lösche Mandanten")
                End Select
            End With
        Catch ex As Exception
            show_msg("Fehler in Zeile 904: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Starts an import from the selected file. It locks the panels, decides between Excel and
    ''' text, resets the current Mandant and person numbers, and runs do_import. Finally hides the
    ''' wait screen even when do_import throws. Save-as is enabled afterwards only if
    ''' lblBssFehlertext received text during the run.
    ''' </summary>
    Private Sub btnBSSOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBSSOK.Click
        lblBssFehlertext.Text = ""
        btnBSSOK.Enabled = False
        btnBssSpeichernUnter.Enabled = False
        frmBestandFunc.globFrmBestand.pnlBssKopf.Enabled = False
        frmBestandFunc.globFrmBestand.pnlBSSSontiges.Enabled = False
        frmBestandFunc.globFrmBestand.pnlBSSFeuerwehr.Enabled = False
        frmBestandFunc.globFrmBestand.ScreenWait(True, "Übernehme Daten")
        show_msg("", Nothing, True, MsgBoxStyle.Exclamation) ''Meldunsfeld leeren
        Try
            Dim pfad As String
            Dim t1 As Date

            ' False marks an import as running, so a click on the cancel button during do_import
            ' sets the flag back to True instead of navigating back.
            glob_break = False
            pfad = txtimppfad.Text
            ' TALVONIA always counts as Excel, whatever the path.
            If pfad.ToLower.EndsWith(".xls") Or cmbUmsetzungsLogik.Text = bssTALVONIA Or pfad.ToLower.EndsWith(".xlsx") Or pfad.ToLower.EndsWith(".xlsm") Or pfad.ToLower.EndsWith(".xlsb") Then
                isExcel = True
                isText = False
                Select Case cmbUmsetzungsLogik.Text
                    Case bssTALVONIA
                        ' Only the text box gets the path returned by talvoniaXLSDateienOK; the
                        ' local pfad keeps the value that was entered.
                        txtimppfad.Text = HPR6.bssTALVONIA.talvoniaXLSDateienOK(pfad)
                End Select
            Else
                isExcel = False
                isText = True
            End If
            mnr = ""
            pnr = ""
            t1 = Now
            do_import()
        Catch ex As Exception
            show_msg(ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            frmBestandFunc.globFrmBestand.ScreenWait(False, "")
        End Try
        glob_break = True
        btnBSSOK.Enabled = True
        If lblBssFehlertext.TextLength > 0 Then
            btnBssSpeichernUnter.Enabled = True
        Else
            btnBssSpeichernUnter.Enabled = False
        End If
        frmBestandFunc.globFrmBestand.pnlBSSSontiges.Enabled = True
        btnBSSAbbrechen.Enabled = True
        frmBestandFunc.globFrmBestand.pnlBssKopf.Enabled = True
        frmBestandFunc.globFrmBestand.pnlBSSFeuerwehr.Enabled = True
    End Sub


    ''' <summary>
    ''' Returns the number of input rows, or -1 when Excel is selected but dtExcel holds no tables.
    ''' </summary>
    Private Function analysiereImportDatei(trennZeichen As Char) As Integer
        Dim zeilenZahl As Integer = -1
        If isExcel Then
            If dtExcel.Length > 0 Then
                zeilenZahl = analysiereExcelDatei()
            End If
        Else
            zeilenZahl = analysiereTextDatei(trennZeichen)

        End If

        Return zeilenZahl
    End Function

    ''' <summary>
    ''' Sizes varr to the column count of the first table. For the two Mandant-based delete options,
    ''' it also collects the distinct values of the first column. The string value is the Collection
    ''' key, so Contains skips duplicates; DBNull cells are skipped too. Example: values 5, 5, 7
    ''' give the keys "5" and "7". The result counts every row of the table.
    ''' </summary>
    Private Function analysiereExcelDatei() As Integer
        ReDim varr(dtExcel(0).Columns.Count - 1)
        If cmbBSSDatenBankLoeschen.Text = dbBSSloeNichtImportiertePersonenVonMandanten Or cmbBSSDatenBankLoeschen.Text = dbBSSLoeAllePersonenImportierterMandanten Then
            Dim zeile As Integer
            For zeile = 0 To dtExcel(0).Rows.Count - 1
                If dtExcel(0).Rows(zeile)(0) IsNot Nothing AndAlso Not IsDBNull(dtExcel(0).Rows.Item(zeile)(0)) Then
                    If Not importierteMandanten.Contains(dtExcel(0).Rows.Item(zeile)(0).ToString) Then
                        importierteMandanten.Add(dtExcel(0).Rows.Item(zeile)(0), dtExcel(0).Rows.Item(zeile)(0).ToString)
                    End If
                End If
            Next
        End If

        Return dtExcel(0).Rows.Count
    End Function

    ''' <summary>
    ''' Counts the lines of the text file in one of two ways. For the Mandant-based delete options,
    ''' it reads line by line, counts every line including empty ones, and collects the distinct
    ''' first fields. Exit Try then leaves the Using block, which disposes the reader, and skips the
    ''' second count. Any error shows a message box and returns whatever zeilen holds at that
    ''' moment.
    ''' </summary>
    Private Function analysiereTextDatei(trennZeichen As Char) As Integer
        Dim zeilen As Integer
        Try
            zeilen = 0
            varr = Nothing
            Dim inpRecord As String
            Dim tabeingabe() As String

            If cmbBSSDatenBankLoeschen.Text = dbBSSloeNichtImportiertePersonenVonMandanten Or cmbBSSDatenBankLoeschen.Text = dbBSSLoeAllePersonenImportierterMandanten Then
                Using strmReader As StreamReader = New StreamReader(txtimppfad.Text, System.Text.Encoding.Default)
                    With strmReader
                        While .EndOfStream = False
                            inpRecord = .ReadLine
                            zeilen = zeilen + 1
                            If inpRecord.Length > 0 Then
                                tabeingabe = inpRecord.Split(trennZeichen)
                                If Not importierteMandanten.Contains(tabeingabe(0)) Then
                                    ' The first field is both the item and the key, so a Mandant
                                    ' number that appears on many lines is stored only once.
                                    importierteMandanten.Add(tabeingabe(0), tabeingabe(0))
                                End If
                            End If
                        End While
                    End With
                    Exit Try
                End Using
            End If

            ' Splits on carriage return and subtracts one when the file ends with a line break.
            ' Example: "a" & vbNewLine & "b" & vbNewLine splits into three parts, and the trailing
            ' vbNewLine brings the count down to 2.
            Using strmReader As StreamReader = New StreamReader(txtimppfad.Text, System.Text.Encoding.Default)
                inpRecord = strmReader.ReadToEnd
                zeilen = inpRecord.Split(Chr(13)).Length
                If inpRecord.EndsWith(vbNewLine) Then zeilen = zeilen - 1
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

        Return zeilen
    End Function

    Private Sub btnBSSAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBSSAbbrechen.Click

        bssAbbrechen()

    End Sub

    ''' <summary>
    ''' glob_break has two roles here. When no import is running (True), the button goes back to the
    ''' start page. During an import, it sets glob_break to True and disables itself; btnBSSOK_Click
    ''' re-enables it once do_import returns.
    ''' </summary>
    Friend Sub bssAbbrechen()
        If glob_break = True Then
            'Zuruück zur Startseite
            frmBestandFunc.globFrmBestand.goBack()
        Else
            'Import abbrechen
            btnBSSAbbrechen.Enabled = False
            glob_break = True
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first entry that is not an empty string, and True otherwise. An empty
    ''' array returns True. Example: {"", "x"} gives False.
    ''' </summary>
    Private Function isLeereZeile(ByVal varr() As String) As Boolean
        Dim wert As Object
        For Each wert In varr
            If wert <> "" Then isLeereZeile = False : Exit Function
        Next
        isLeereZeile = True
    End Function


End Module

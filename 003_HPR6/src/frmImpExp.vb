Imports HPR6.providerFactory
Imports System.IO
Imports System.Reflection
Imports System.Net
Imports System.ComponentModel
Imports System.Threading
Imports System.Xml
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler

''' <summary>
''' Form for defining import/export schemas and running them. The grid lists every known field, and
''' a schema records which fields are checked, together with the path, log, separator, filter lists
''' and SQL query. loadData writes a schema into the controls and getData reads the controls back
''' into the selected schema. Export, import and conversion run as BackgroundWorker processes
''' collected in workers, and the shared IS_CANCELLED flag is used to cancel them.
''' </summary>
Public Class frmImpExp
    ' Variablem
    Dim lstFelder As New List(Of ImpExpFeld)
    ''' <summary>
    ''' Schemas offered in the schema combo box. reset rebuilds this list from the stored schemas
    ''' plus those compiled from the program-data folder.
    ''' </summary>
    Dim lstSchemas As New List(Of ImpExpSchema)
    ''' <summary>
    ''' Wraps a DataTable built from lstFelder, so the search box can narrow the grid through this
    ''' source's Filter string.
    ''' </summary>
    Dim fieldsBindingSource As System.Windows.Forms.BindingSource
    ''' <summary>
    ''' Public Shared, so one flag serves every instance of the form and any code outside it. It is
    ''' reset to False before each export or import. It is set to True by the cancel button, but
    ''' only while a worker is busy, and when the form closes.
    ''' </summary>
    Public Shared IS_CANCELLED As Boolean = False
    ''' <summary>
    ''' Processes of the current run. The list is cleared at the start of each export or import, so
    ''' the cancel button only inspects the latest run.
    ''' </summary>
    Dim workers As New List(Of BackgroundWorker)

    ' MD5-Checksummen des ImportExportSchemen-Dienstes
    Dim checkSums As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Flipped with Ctrl+D in frmImpExp_KeyUp. It only decides whether the conversion-editor button
    ''' is visible.
    ''' </summary>
    Dim debugMode As Boolean = False

    ' Konstanten
    Const CONV_NO_CONVERSION = "Keine Konvertierung"
    ''' <summary>
    ''' Selecting this text makes the import pass True as the third ConvProcess argument; any other
    ''' conversion choice passes False.
    ''' </summary>
    Const CONV_BSS = "Beamtenschnittstelle in neues Format konvertieren"
    ''' <summary>
    ''' While this choice is selected, changes to the conversion combo, the path or the separator
    ''' re-read the header of the universal file into the field grid.
    ''' </summary>
    Const CONV_USS = "Universalschnittstelle in neues Format konvertieren"

#Region "Event-Handler"
    ''' <param name="conn">Datenbankverbindung</param>
    ''' <remarks>Erstellt nachträglich eine Spalte, sofern sie nicht in der Datenbank existiert</remarks>
    Public Shared Sub CreateAliasTable(conn As clsConn)
        ' The SQL Server client gets ALTER TABLE ... ADD without the COLUMN keyword, and every
        ' other provider gets ADD COLUMN. Both add Alias as VARCHAR(255) with an empty-string
        ' default.
        If conn.Provider = providerFactory.AdoNetProvider.SQLClient Then
            conn.CallSQL("ALTER TABLE schema_field ADD Alias VARCHAR(255) DEFAULT ''", False, False)
        Else
            conn.CallSQL("ALTER TABLE schema_field ADD COLUMN Alias VARCHAR(255) DEFAULT ''", False, False)
        End If
    End Sub

    ''' <summary>
    ''' The grid is bound before reset runs, because reset ends in loadData, which marks schema
    ''' fields by walking the grid rows; with no rows bound, nothing could be checked.
    ''' </summary>
    Private Sub frmImportExport_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Daten laden
        lstFelder = ImportExport.loadFields()
        grdImpExpFields.Rows.Clear()
        fieldsBindingSource = New BindingSource()
        ' A DataTable is bound rather than the list itself, because BindingSource.Filter only
        ' works on a source that supports filtering, such as a DataView. The Name and Label
        ' columns used by the search filter come from this table.
        fieldsBindingSource.DataSource = ImportExport.ToDataTable(Of ImpExpFeld)(lstFelder)
        grdImpExpFields.DataSource = fieldsBindingSource
        General.initHelp(HelpProvider1)
        reset()
        General.changeCHMPath(HelpProvider1)
    End Sub
    
    Private Sub cmdImpExpSchemaSpeichern_Click(sender As System.Object, e As System.EventArgs) Handles cmdImpExpSchemaSpeichern.Click
        ' EndEdit commits a cell that is still being edited, so getData reads its new value
        ' instead of the old one.
        grdImpExpFields.EndEdit()
        ' False means a save does not require the import/export path. An empty path passes, but a
        ' non-empty one must still name an existing file or a file in an existing folder.
        If validateFields(False) Then
            Dim Schema As ImpExpSchema = getData()
            ' reset then reloads the schema list from storage and clears the inputs, so after
            ' saving no schema is selected.
            ImportExport.insertOrUpdateSchema(Schema)
            reset()
            writeMsg("Schema wurde erfolgreich gespeichert!", ToolTipIcon.Info)
        End If
    End Sub

    Private Sub cmdImpExpSchemaLöschen_Click(sender As System.Object, e As System.EventArgs) Handles cmdImpExpSchemaLöschen.Click
        ' getData first writes the form's values into the selected schema object, so the built-in
        ' check uses the name typed into the name box, not the name the schema was loaded with.
        Dim Schema As ImpExpSchema = getData()
        If Not ImportExport.isEingebaut(Schema.Name) Then
            ImportExport.deleteSchema(Schema)
            reset()
            writeMsg("Schema wurde erfolgreich gelöscht!", ToolTipIcon.Info)
        Else
            writeMsg("Das Schema ist eingebaut und kann nicht gelöscht werden!", ToolTipIcon.Warning)
        End If
    End Sub

    Private Sub cmdImpExpPfad_Click(sender As System.Object, e As System.EventArgs) Handles cmdImpExpPfad.Click
        Dim fDialog As OpenFileDialog = New OpenFileDialog
        fDialog.Title = "Wählen Sie den Pfad zur Import- bzw. Export-Datei"
        fDialog.AddExtension = True
        ' The file does not have to exist, so a new export target can be named.
        fDialog.CheckFileExists = False
        fDialog.DefaultExt = "*.csv"
        fDialog.Filter = "Import-/Export-Datei|*.txt;*.csv;*.xlsx;*.xls|Text-Datei (*.txt)|*.txt|CSV-Datei (*.csv)|*.csv|Excel-Datei (*.xlsx;*.xls)|*.xlsx;*.xls"

        If fDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtImpExpPfad.Text = fDialog.FileName
        End If
    End Sub

    Private Sub cmdImpExpLog_Click(sender As System.Object, e As System.EventArgs) Handles cmdImpExpLog.Click
        Dim fDialog As SaveFileDialog = New SaveFileDialog
        fDialog.Title = "Wählen Sie den Pfad zur Log-Datei"
        fDialog.AddExtension = True
        fDialog.DefaultExt = "*.txt"
        fDialog.Filter = "Text-Datei (*.txt)|*.txt"

        If fDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtImpExpLog.Text = fDialog.FileName
        End If
    End Sub

    Private Sub cmbImpExpSchema_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbImpExpSchema.SelectedIndexChanged
        ' SelectedItem can be Nothing, for example when no schema is chosen. In that case the
        ' controls keep their values and only the row colours are refreshed.
        Dim Schema As ImpExpSchema = cmbImpExpSchema.SelectedItem
        If Schema IsNot Nothing Then
            loadData(Schema)
        End If
        changeColorIfDefFilledIn()
    End Sub

    Private Sub cmdImpExpExport_Click(sender As System.Object, e As System.EventArgs) Handles cmdImpExpExport.Click
        Try
            ' Processes from an earlier run are forgotten, so cancel only looks at this export.
            workers.Clear()
            Dim ziel As String = txtImpExpPfad.Text
            ' The overwrite question comes before validation. Answering No leaves every control
            ' enabled and starts nothing.
            If My.Computer.FileSystem.FileExists(ziel) Then
                Dim result As MsgBoxResult = MsgBox("Die Datei existiert bereits, wollen Sie diese wirklich überschreiben?", MsgBoxStyle.YesNo)
                If result <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
            End If
            ' The flag is reset before the worker starts, so a cancel left over from an earlier
            ' run or from closing does not stop this export.
            IS_CANCELLED = False
            grdImpExpFields.EndEdit()
            ' True makes the path mandatory. Because the export file may not exist yet, a path
            ' inside an existing folder is enough (see checkIsValidPath).
            If Me.validateFields(True) Then
                cmdImExpCancel.Visible = True

                Dim Schema As ImpExpSchema = getData()
                ' The controls stay disabled while the worker runs; this handler does not enable
                ' them again.
                enDis(False)

                Me.lblImpExpState.Text = "Exportieren..."
                Dim proc = New ExpProcess(Schema, Me)
                ' The process is registered before it starts, so the cancel button can find it
                ' busy straight away.
                workers.Add(proc)
                proc.RunWorkerAsync()
            End If
        Catch ex As Exception
            writeMsg(ex)
        End Try
    End Sub

    Private Sub cmdImpExpImport_Click(sender As System.Object, e As System.EventArgs) Handles cmdImpExpImport.Click
        Try
            workers.Clear()
            Dim ziel As String = txtImpExpPfad.Text
            ' An import needs an existing source file. This is checked before validation and
            ' reported with the Info icon.
            If Not My.Computer.FileSystem.FileExists(ziel) Then
                Me.writeMsg("Datei existiert nicht!", ToolTipIcon.Info)
                Exit Sub
            End If
            IS_CANCELLED = False
            grdImpExpFields.EndEdit()
            If Me.validateFields(True) Then
                cmdImExpCancel.Visible = True
                Dim Schema As ImpExpSchema = getData()
                enDis(False)

                ' Any non-empty choice other than the literal compared here runs ConvProcess
                ' first, and its output file is what gets imported.
                If cmbImpExpKonvertierung.Text <> "keine Konvertierung" And cmbImpExpKonvertierung.Text <> "" Then
                    ' Konvertierung
                    Me.lblImpExpState.Text = "Konvertieren..."
                    ' Handed to ConvProcess so the conversion can signal that it is done; the wait
                    ' loop below listens for it.
                    Dim convFinish As New AutoResetEvent(False)
                    ' Only the CONV_BSS choice passes True here; every other conversion choice
                    ' passes False.
                    Dim conv As ConvProcess = New ConvProcess(Schema, Me, cmbImpExpKonvertierung.Text = CONV_BSS, convFinish)
                    workers.Add(conv)
                    conv.RunWorkerAsync()

                    ' warten bis Konvertierung fertig ist
                    Do While Not convFinish.WaitOne(100) AndAlso conv.IsBusy
                        ' The UI thread polls every 100 ms and pumps messages, so the form stays
                        ' responsive and the cancel button can still be clicked. The loop also
                        ' ends once the worker is no longer busy, so a worker that finishes
                        ' without signalling does not hang the form.
                        Application.DoEvents()
                    Loop

                    ' neuen Pfad zuweisen
                    Schema.Pfad = conv.getPath()
                    ' The path is changed only on the schema object used for this run; the path
                    ' text box still shows the original file. The progress bar is then forced to
                    ' full.
                    pbImportExport.Value = 100
                End If

                ' A cancel pressed during the conversion sets IS_CANCELLED, and then the import is
                ' never started.
                If Not IS_CANCELLED Then
                    ' Import
                    Me.lblImpExpState.Text = "Importieren..."
                    ' Pumps messages once so the new status text is painted before the import
                    ' worker starts.
                    Application.DoEvents()
                    Dim proc = New ImpProcess(Schema, Me)
                    workers.Add(proc)
                    proc.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception
            writeMsg(ex)
            ' Unlike the export handler, an exception here also enables the controls again.
            enDis(True)
        End Try
    End Sub

    Private Sub txtImpExpFieldsSuche_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtImpExpFieldsSuche.TextChanged
        ' Sonderzeichen für den Filterausdruck maskieren
        Dim search As String = ""
        ' Escapes the search text for a RowFilter LIKE pattern. For example, "50%" becomes "50[%]"
        ' and "O'Neil" becomes "O''Neil", so the wildcard and bracket characters match literally
        ' and a quote cannot end the string.
        For Each ch As Char In txtImpExpFieldsSuche.Text
            If ch = "["c Or ch = "]"c Or ch = "*"c Or ch = "%"c Then
                search &= "[" & ch & "]"
            ElseIf ch = "'"c Then
                search &= "''"
            Else
                search &= ch
            End If
        Next
        ' Matches the text anywhere in Name or Label. For example, "geb" gives "Name like '%geb%'
        ' OR Label like '%geb%'".
        fieldsBindingSource.Filter = "Name like '%" & search & "%' OR Label like '%" & search & "%'"
        ' Reapplies the selected schema's checks, defaults and aliases to the rows now shown,
        ' which replaces unsaved grid edits. It then re-hides unchecked rows if only-selected is
        ' on.
        cmbImpExpSchema_SelectedIndexChanged(sender, e)
        chkImpExpFieldsOnlySelected_CheckedChanged(sender, e)
    End Sub

    Private Sub mnuImpExpFields_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles mnuImpExpFields.Opening
        ' Select-all is tied to the grid's own ReadOnly property. loadData only makes the Selected
        ' column read-only for built-in schemas.
        mnuImpExpFieldsAll.Enabled = Not grdImpExpFields.ReadOnly

        ' Vorlage erstellen als Überschrift deaktivieren
        Dim Schema As ImpExpSchema = cmbImpExpSchema.SelectedItem
        ' The overview file is an embedded resource chosen by schema name in
        ' mnuImpExpFieldsOverview_Click, so this item is offered for built-in schemas only. The
        ' minimal item shares that handler but is not toggled here.
        mnuImpExpFieldsOverview.Enabled = False
        If Not Schema Is Nothing AndAlso Schema.Eingebaut Then
            mnuImpExpFieldsOverview.Enabled = True
        End If
    End Sub

    Private Sub mnuImpExpFieldsAll_Click(sender As System.Object, e As System.EventArgs) Handles mnuImpExpFieldsAll.Click
        grdImpExpFields.EndEdit()
        If Not grdImpExpFields.ReadOnly Then
            ' Works as a toggle. If every row in Rows is checked, setVal stays True and all rows
            ' are unchecked; if even one row is unchecked, all rows are checked. Rows hidden by
            ' only-selected are still in Rows and change too, but rows removed by the search
            ' filter do not.
            Dim setVal As Boolean = True
            For Each row As DataGridViewRow In grdImpExpFields.Rows
                If Not (row.Cells(0).Value) Then
                    setVal = False
                    Exit For
                End If
            Next
            For Each row As DataGridViewRow In grdImpExpFields.Rows
                row.Cells(0).Value = Not setVal
            Next
        End If
    End Sub

    Private Sub mnuImpExpFieldsTemplate_Click(sender As System.Object, e As System.EventArgs) Handles mnuImpExpFieldsTemplate.Click
        grdImpExpFields.EndEdit()
        Dim fDialog As SaveFileDialog = New SaveFileDialog
        fDialog.Title = "Wählen Sie den Pfad zur Vorlagen-Datei aus!"
        fDialog.AddExtension = True
        fDialog.DefaultExt = "*.txt"
        fDialog.Filter = "Import-/Export-Datei|*.txt;*.csv;*.xlsx;*.xls|Text-Datei (*.txt)|*.txt|CSV-Datei (*.csv)|*.csv|Excel-Datei (*.xlsx;*.xls)|*.xlsx;*.xls"

        If fDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim pfad As String = fDialog.FileName
            ' Converted so that "<TAB>" writes a real tab between the header names.
            Dim seperator As String = convertseparator(txtImpExpSeparator.Text)
            ' This local list shadows the form's lstFelder. It holds only the checked rows, in
            ' grid order; rows removed by the search filter are not included.
            Dim lstFelder As New List(Of ImpExpFeld)
            For Each row As DataGridViewRow In grdImpExpFields.Rows
                If CType(row.Cells(Me.colImportExportSelected.Name), DataGridViewCheckBoxCell).Value = True Then
                    Dim feld As New ImpExpFeld
                    feld.Name = row.Cells(Me.colImportExportName.Name).Value
                    feld.Label = row.Cells(Me.colImportExportLabel.Name).Value
                    feld.Nummer = row.Cells(Me.colImportExportNummer.Name).Value
                    feld.Tabelle = row.Cells(Me.colImportExportTabelle.Name).Value
                    feld.AliasName = row.Cells(Me.colImportExportAlias.Name).Value
                    lstFelder.Add(feld)
                End If
            Next
            ' The Excel branch is chosen by extension and the comparison is case-sensitive, so a
            ' name ending in ".XLSX" falls through to the text branch.
            If pfad.EndsWith(".xlsx") Or pfad.EndsWith(".xls") Then
                ' Excel-Datei schreiben
                Dim xlObj As Object = Nothing
                Dim xlBook As Object = Nothing
                Try
                    ' Late-bound COM automation, so Excel must be installed for this branch to
                    ' work.
                    xlObj = CreateObject("Excel.Application")
                    xlBook = xlObj.Workbooks.Add()
                    Dim xlSheet As Object = xlBook.Worksheets(1)
                    For i As Integer = 1 To lstFelder.Count
                        ' Writes one header cell per field in row 1, in the form Tabelle.Name. The
                        ' leading apostrophe makes Excel store the cell as text, so "'Person.Name"
                        ' shows as Person.Name.
                        xlSheet.Cells(1, i) = "'" & lstFelder(i - 1).Tabelle & "." & lstFelder(i - 1).Name
                    Next
                    xlBook.SaveAs(pfad)
                Catch ex As Exception
                    writeMsg(ex)
                    ' Leaves before the success message. The Finally block still closes the
                    ' workbook and quits Excel.
                    Exit Sub
                Finally
                    If xlBook IsNot Nothing Then
                        ' The workbook is closed without saving changes, and Excel is told to quit
                        ' even after an error, so the automation instance does not stay running.
                        xlBook.close(False)
                    End If
                    If xlObj IsNot Nothing Then
                        xlObj.Quit()
                    End If
                End Try
            Else
                ' CSV, TXT
                Dim txtContent As String = ""
                For Each values As ImpExpFeld In lstFelder
                    ' Each field adds "Tabelle.Name" followed by the separator, so the text always
                    ' ends with one extra separator.
                    txtContent = txtContent & values.Tabelle & "." & values.Name & seperator
                Next
                ' A ")" is appended so the final separator can be removed by Replace. For example,
                ' with ";", "A.x;B.y;" becomes "A.x;B.y;)", and replacing ";)" leaves "A.x;B.y".
                ' With no fields the text stays empty.
                If txtContent <> "" Then txtContent = txtContent & ")"
                txtContent = txtContent.Replace(seperator & ")", "")
                ' Text ohne letzten Seperatore
                My.Computer.FileSystem.WriteAllText(pfad, txtContent, False)
            End If
            Me.writeMsg("Vorlage erfolgreich erstellt!", ToolTipIcon.Info)
        End If
    End Sub

    Private Sub mnuImpExpFieldsShowData_Click(sender As System.Object, e As System.EventArgs) Handles mnuImpExpFieldsShowData.Click
        ' Without a selected row there is no field to show, so nothing opens.
        If grdImpExpFields.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        Dim row As DataGridViewRow = grdImpExpFields.SelectedRows(0)

        ' The table and field name of the first selected row decide which data the dialog shows.
        Dim frmData As frmImpExpData = New frmImpExpData(row.Cells(colImportExportTabelle.Name).Value, row.Cells(Me.colImportExportName.Name).Value)
        frmData.ShowDialog()
    End Sub

    Private Sub chkImpExpFieldsOnlySelected_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkImpExpFieldsOnlySelected.CheckedChanged
        ' Only the rows currently in the grid are hidden. Rows removed by the search filter are
        ' outside Rows and are not touched.
        If chkImpExpFieldsOnlySelected.Checked Then
            For Each row As DataGridViewRow In grdImpExpFields.Rows
                If Not (row.Cells(Me.colImportExportSelected.Name).Value) Then
                    row.Visible = False
                End If
            Next
        Else
            ' Unchecking makes every row in Rows visible again; the search filter still applies.
            For Each row As DataGridViewRow In grdImpExpFields.Rows
                row.Visible = True
            Next
        End If
    End Sub

    Private Sub grdImpExpFields_CellBeginEdit(sender As System.Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdImpExpFields.CellBeginEdit
        Dim Row As DataGridViewRow = grdImpExpFields.Rows(e.RowIndex)
        Dim colIndexDefault As Integer = grdImpExpFields.Rows(e.RowIndex).Cells(Me.colImportExportFieldsDefault.Name).ColumnIndex
        Dim colIndexIgnorieren As Integer = grdImpExpFields.Rows(e.RowIndex).Cells(Me.colImportExportFieldsWerteIgnorieren.Name).ColumnIndex
        ' For rows whose Nummer is "1" or "2", editing the default and ignore cells is cancelled.
        ' The other cells of those rows, including the check box, stay editable.
        If (Row.Cells(Me.colImportExportNummer.Name).Value = "1" Or Row.Cells(Me.colImportExportNummer.Name).Value = "2") AndAlso (e.ColumnIndex = colIndexDefault Or e.ColumnIndex = colIndexIgnorieren) Then
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "Utility"
    ''' <summary>
    ''' Switches the schema combo and the four action buttons on or off. The cancel button is not
    ''' among them, so it stays usable during a run. DoEvents repaints the change immediately.
    ''' </summary>
    Sub enDis(ByVal enable As Boolean)
        Me.cmbImpExpSchema.Enabled = enable
        Me.cmdImpExpExport.Enabled = enable
        Me.cmdImpExpImport.Enabled = enable
        Me.cmdImpExpSchemaSpeichern.Enabled = enable
        Me.cmdImpExpSchemaLöschen.Enabled = enable
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub reset()
        Try
            lstSchemas = ImportExport.getSchemas
            ' Custom schemas are compiled again on every reset, which also happens after each save
            ' and each delete.
            lstSchemas.AddRange(getCustomSchemas())
            cmbImpExpSchema.Items.Clear()
            For Each item As ImpExpSchema In lstSchemas
                cmbImpExpSchema.Items.Add(item)
            Next

            ' Loading an empty schema clears the inputs, unchecks every row and unlocks the
            ' Selected column.
            loadData(New ImpExpSchema)
        Catch ex As Exception
            writeMsg(ex)
        End Try
    End Sub

    Private Function getCustomSchemas() As List(Of ImpExpSchema)
        ' The folder is created if it is missing, so the file search below has a directory to
        ' scan.
        Dim folder As String = My.Computer.FileSystem.CombinePath(General.getProgramData(), "Schemen")
        Dim fullname As String = My.Computer.FileSystem.CombinePath(folder, "Custom.dll")
        If Not My.Computer.FileSystem.DirectoryExists(folder) Then
            My.Computer.FileSystem.CreateDirectory(folder)
        End If

        If My.Computer.FileSystem.FileExists(fullname) Then
            ' Any earlier Custom.dll is deleted first, because params.OutputAssembly points to
            ' this same path.
            My.Computer.FileSystem.DeleteFile(fullname)
        End If

        Dim code As New VBCodeProvider
        Dim params As New CompilerParameters()
        params.GenerateInMemory = True
        params.OutputAssembly = fullname
        params.IncludeDebugInformation = True
        ' Referenz auf das eigene Programm, damit die Schemen dessen Typen nutzen können
        params.ReferencedAssemblies.Add(Assembly.GetExecutingAssembly().Location)

        Dim schemes As New List(Of ImpExpSchema)
        ' Only top-level files whose names end in "Schema.vb" are compiled, for example
        ' "XSchema.vb".
        Dim files = My.Computer.FileSystem.GetFiles(folder, FileIO.SearchOption.SearchTopLevelOnly, "*Schema.vb").ToList()

        ' All files are compiled together into one assembly, and each instance below is created
        ' from that shared result.
        Dim compiled As CompilerResults = code.CompileAssemblyFromFile(params, files.ToArray())
        For Each filePath In files
            Try
                Dim info As New FileInfo(filePath)
                ' In the development environment a checksum mismatch only shows a prompt and the
                ' schema is still loaded. Elsewhere a file whose MD5 does not match the published
                ' list is skipped.
                If GlobalVars.isEntwUmgebung Then
                    If Not CheckMD5SumFromInternet(info) Then
                        MsgBox("MD5-String aktualisieren")
                    End If
                Else
                    If Not CheckMD5SumFromInternet(info) Then
                        Continue For
                    End If
                End If

                ' The type name is taken from the file name without ".vb", so "XSchema.vb" must
                ' declare a top-level class named XSchema.
                Dim instance As CustomSchema = compiled.CompiledAssembly.CreateInstance(info.Name.Replace(".vb", ""))
                schemes.Add(instance)
            Catch ex As Exception
                ' An error in one file is reported and the loop moves on to the next file.
                writeMsg(ex)
            End Try
        Next

        Return schemes
    End Function

    Private Function CheckMD5SumFromInternet(info As FileInfo) As Boolean
        Try
            ' The checksum list is downloaded once per form instance. If the download or parsing
            ' fails, checkSums stays Nothing, this call returns False, and the next call tries
            ' again.
            If checkSums Is Nothing Then
                Dim xmlUrl As String = IO.Path.Combine(updateRootPath, "Schemen.xml")
                Dim schemeList As Schemen = Nothing
                Using webClient As New WebClient()
                    Dim serializer As New XmlSerializer(GetType(Schemen))
                    Using sr = New StreamReader(webClient.OpenRead(xmlUrl))
                        ' DTD processing is prohibited, so the downloaded XML cannot pull in a
                        ' document type definition.
                        Dim reader As XmlReader = XmlReader.Create(sr, New XmlReaderSettings() With {.DtdProcessing = DtdProcessing.Prohibit})
                        schemeList = DirectCast(serializer.Deserialize(reader), Schemen)
                        sr.Close()
                    End Using
                End Using
                If Not schemeList Is Nothing Then
                    checkSums = New Dictionary(Of String, String)
                    For Each entry As Schema In schemeList.schema
                        ' Keys are trimmed file names and values are trimmed lower-case hashes,
                        ' matching the format of hashResult below. A duplicate fileName makes Add
                        ' throw, which ends in the catch with False.
                        checkSums.Add(entry.fileName.Trim, entry.checkSum.Trim.ToLower)
                    Next
                End If
            End If
            ' MD5-Summe kalkulieren, um mit jener aus Internet zu vergleichen
            Dim filename As String = info.FullName
            Dim hashResult As String = ""
            Using hasher As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create
                Using fs As FileStream = File.OpenRead(filename)
                    ' Hex string without dashes in lower case. For example, the bytes AB 01 give
                    ' "AB-01" from BitConverter and then "ab01".
                    hashResult = BitConverter.ToString(hasher.ComputeHash(fs)).Replace("-", String.Empty).ToLower
                End Using
            End Using
            ' The lookup uses the bare file name without its folder. A file missing from the list
            ' throws KeyNotFoundException, which is reported, and False is returned.
            If checkSums(info.Name) = hashResult Then
                Return True
            End If
        Catch ex As Exception
            writeMsg(ex)
        End Try

        Return False
    End Function

    Private Sub loadData(ByVal schemaData As ImpExpSchema)
        Try
            ' Built-in schemas lock only the Selected column; the default, ignore and alias cells
            ' stay editable.
            grdImpExpFields.Columns(Me.colImportExportSelected.Name).ReadOnly = schemaData.Eingebaut
            txtImpExpName.Text = schemaData.Name
            txtImpExpPfad.Text = schemaData.Pfad
            txtImpExpLog.Text = schemaData.Log
            txtImpExpSeparator.Text = schemaData.Separator
            chkImpExpPersonenAnlegen.Checked = schemaData.PersonenAnlegen
            cmbImpExpLoeschlogik.Text = schemaData.LoeschLogik
            ' Each list item is first unchecked, then checked again only if its text equals one of
            ' the schema's stored strings.
            For i As Integer = 0 To chklsbImpExpVersorgungsart.Items.Count - 1
                chklsbImpExpVersorgungsart.SetItemChecked(i, False)
                For Each versorgungsart As String In schemaData.Versorgungsart
                    If versorgungsart = chklsbImpExpVersorgungsart.Items(i).ToString Then
                        chklsbImpExpVersorgungsart.SetItemChecked(i, True)
                        Exit For
                    End If
                Next
            Next
            For i As Integer = 0 To chklsbImpExpPersonengruppe.Items.Count - 1
                chklsbImpExpPersonengruppe.SetItemChecked(i, False)
                For Each gruppen As String In schemaData.Personengruppe
                    If gruppen = chklsbImpExpPersonengruppe.Items(i).ToString Then
                        chklsbImpExpPersonengruppe.SetItemChecked(i, True)
                        Exit For
                    End If
                Next
            Next
            txtImpExpSQLAbfrage.Text = schemaData.SQLAbfrage

            ' Every row is unchecked before the schema's fields are marked.
            For Each row As DataGridViewRow In grdImpExpFields.Rows
                CType(row.Cells(Me.colImportExportSelected.Name), DataGridViewCheckBoxCell).Value = False
            Next

            ' Fields are matched to rows by Nummer and Name together. Schema fields with no row,
            ' for example ones removed by the search filter, are skipped. Rows that do not match
            ' only lose their check; their default, ignore and alias cells keep their earlier
            ' values.
            For Each feld As ImpExpFeld In schemaData.Felder
                For Each row As DataGridViewRow In grdImpExpFields.Rows
                    If feld.Nummer = row.Cells(Me.colImportExportNummer.Name).Value And feld.Name = row.Cells(Me.colImportExportName.Name).Value Then
                        CType(row.Cells(Me.colImportExportSelected.Name), DataGridViewCheckBoxCell).Value = True
                        CType(row.Cells(Me.colImportExportFieldsDefault.Name), DataGridViewTextBoxCell).Value = feld.DefaultValue
                        CType(row.Cells(Me.colImportExportFieldsWerteIgnorieren.Name), DataGridViewCheckBoxCell).Value = feld.FeldWerteIgnorieren
                        CType(row.Cells(Me.colImportExportAlias.Index), DataGridViewTextBoxCell).Value = feld.AliasName
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
            writeMsg(ex)
        End Try
    End Sub

    Private Function getData() As ImpExpSchema
        ' Returns the selected combo item itself, changed in place, so edits show up in lstSchemas
        ' even if the schema is never saved. Without a selection, a new schema is filled.
        Dim Schema As ImpExpSchema = cmbImpExpSchema.SelectedItem
        Try
            If Schema Is Nothing Then
                Schema = New ImpExpSchema
            End If
            Schema.Name = txtImpExpName.Text.Trim
            ' The separator is stored already converted, so "<TAB>" is saved as a tab character.
            Schema.Separator = convertseparator(txtImpExpSeparator.Text)
            Schema.Pfad = txtImpExpPfad.Text.Trim
            Schema.Log = txtImpExpLog.Text.Trim
            Schema.PersonenAnlegen = chkImpExpPersonenAnlegen.Checked
            Schema.LoeschLogik = cmbImpExpLoeschlogik.Text.Trim
            Schema.Versorgungsart.Clear()
            For Each versorgungsart As String In chklsbImpExpVersorgungsart.CheckedItems
                Schema.Versorgungsart.Add(versorgungsart.Trim)
            Next
            Schema.Personengruppe.Clear()
            For Each gruppe As String In chklsbImpExpPersonengruppe.CheckedItems
                Schema.Personengruppe.Add(gruppe.Trim)
            Next
            Schema.SQLAbfrage = txtImpExpSQLAbfrage.Text.Trim

            ' Felder, die der Suchbegriff ausblendet, bleiben im Schema
            Dim ausgeblendet As List(Of ImpExpFeld) = Schema.Felder.FindAll(Function(f) Not grdImpExpFields.Rows.Cast(Of DataGridViewRow).Any(Function(row) f.Nummer = row.Cells(Me.colImportExportNummer.Name).Value And f.Name = row.Cells(Me.colImportExportName.Name).Value))
            Schema.Felder.Clear()
            For Each row As DataGridViewRow In grdImpExpFields.Rows
                ' Only checked rows become fields. Rows hidden by only-selected are still in Rows
                ' and are included.
                If CType(row.Cells(Me.colImportExportSelected.Name), DataGridViewCheckBoxCell).Value = True Then
                    Dim feld As New ImpExpFeld
                    feld.Name = row.Cells(Me.colImportExportName.Name).Value
                    feld.Label = row.Cells(Me.colImportExportLabel.Name).Value
                    feld.Nummer = row.Cells(Me.colImportExportNummer.Name).Value
                    feld.Tabelle = row.Cells(Me.colImportExportTabelle.Name).Value
                    ' Concatenating with "" turns an empty cell value (Nothing) into an empty
                    ' string.
                    feld.DefaultValue = "" & row.Cells(Me.colImportExportFieldsDefault.Name).Value
                    feld.FeldWerteIgnorieren = row.Cells(Me.colImportExportFieldsWerteIgnorieren.Name).Value
                    feld.AliasName = "" & row.Cells(Me.colImportExportAlias.Name).Value
                    Schema.Felder.Add(feld)
                End If
            Next
            For Each feld As ImpExpFeld In ausgeblendet
                ' Puts each kept field back before the first field with a larger Nummer, or at the
                ' end if there is none. For example, selected fields 1, 2 and 5 plus a kept field
                ' 3 give 1, 2, 3, 5.
                Dim i As Integer = Schema.Felder.FindIndex(Function(f) f.Nummer > feld.Nummer)
                Schema.Felder.Insert(If(i < 0, Schema.Felder.Count, i), feld)
            Next
        Catch ex As Exception
            ' After an exception the partly updated schema is still returned to the caller.
            writeMsg(ex)
        End Try

        Return Schema
    End Function

    Private Function convertseparator(ByVal insep As String) As String
        ' Only the exact text "<TAB>" is translated, to a tab character. Any other input,
        ' including an empty string, is returned unchanged.
        Select Case insep
            Case "<TAB>"
                Return vbTab
        End Select

        Return insep
    End Function

    Private Function validateFields(ByVal needed As Boolean) As Boolean
        ' needed decides whether an empty path counts as an error.
        If checkIsValidPath(txtImpExpPfad, needed) = False Then
            writeMsg("Der Pfad wurde nicht gesetzt oder ist falsch!", ToolTipIcon.Warning)
            Return False
        End If
        ' The log path is always optional, but if given it must name a file or a file in an
        ' existing folder.
        If checkIsValidPath(txtImpExpLog, False) = False Then
            writeMsg("Der Pfad zur Log-Datei ist falsch!", ToolTipIcon.Warning)
            Return False
        End If
        ' Built-in schemas are exempt. Every other schema must have the first two entries of
        ' lstFelder checked, which the message names as personal number and member.
        If Not ImportExport.isEingebaut(txtImpExpName.Text.Trim) _
            AndAlso (Not isFieldSelected(lstFelder(0)) Or Not isFieldSelected(lstFelder(1))) Then
            writeMsg("Die Personennummer und Mitglied müssen angekreutzt sein!", ToolTipIcon.Warning)
            Return False
        End If
        ' An empty separator only produces a warning; validation still returns True.
        If txtImpExpSeparator.Text.Trim = "" Then
            writeMsg("Separator ist leer!", ToolTipIcon.Warning)
        End If

        Return True
    End Function

    Private Function isFieldSelected(ByVal feld As ImpExpFeld) As Boolean
        For Each row As DataGridViewRow In grdImpExpFields.Rows
            If feld.Nummer = row.Cells(Me.colImportExportNummer.Name).Value And feld.Name = row.Cells(Me.colImportExportName.Name).Value Then
                ' Returns the check state of the row matching on Nummer and Name.
                Return row.Cells(Me.colImportExportSelected.Name).Value
            End If
        Next
        ' ein Feld, das der Suchbegriff ausblendet, gilt, wie es im Schema steht
        Dim Schema As ImpExpSchema = cmbImpExpSchema.SelectedItem
        Return Schema IsNot Nothing AndAlso Schema.Felder.Exists(Function(f) f.Nummer = feld.Nummer And f.Name = feld.Name)
    End Function

    Private Function checkIsValidPath(ByVal box As TextBox, ByVal needed As Boolean) As Boolean
        Try
            ' An empty box is valid only when the path is not required.
            If Not needed And box.Text.Trim = "" Then
                Return True
            End If
            ' An empty or malformed path makes FileInfo throw, and the catch returns False. For
            ' example, "C:\data\new.csv" passes if C:\data exists, even when the file itself does
            ' not.
            Dim info As FileInfo = New FileInfo(box.Text.Trim)
            If File.Exists(info.FullName) Then
                Return True
            ElseIf Directory.Exists(info.Directory.FullName) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function checkIsInteger(ByVal box As TextBox) As Boolean
        Try
            ' Text that passes IsNumeric but is outside the Integer range, such as "3000000000",
            ' fails the assignment below and returns False through the catch.
            If IsNumeric(box.Text.Trim) Then
                Dim int As Integer = box.Text.Trim
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows a balloon on HPRMsg with the given icon for 4000 ms.
    ''' </summary>
    Sub writeMsg(ByVal text As String, Optional ByVal icon As ToolTipIcon = ToolTipIcon.Info)
        HPRMsg.BalloonTipText = text
        HPRMsg.BalloonTipIcon = icon
        HPRMsg.ShowBalloonTip(4000)
        HPRMsg.BalloonTipTitle = "HPR Pensionsrückstellung"
    End Sub

    ''' <summary>
    ''' Adds the message of the direct inner exception only; deeper inner exceptions are not shown.
    ''' </summary>
    Sub writeMsg(ByVal ex As Exception)
        Dim msg As String = ex.Message
        If Not ex.InnerException Is Nothing Then
            msg &= vbCrLf & "Inner: " & ex.InnerException.Message
        End If
        HPRMsg.BalloonTipText = msg
        HPRMsg.BalloonTipIcon = ToolTipIcon.Error
        HPRMsg.ShowBalloonTip(4000)
        HPRMsg.BalloonTipTitle = "HPR Pensionsrückstellung"
    End Sub

    Private Sub changeColorIfDefFilledIn()
        ' Reset
        For Each Row As DataGridViewRow In grdImpExpFields.Rows
            ' Every row is reset first, so rows that no longer qualify lose their highlight.
            Row.DefaultCellStyle.BackColor = Color.White
            Row.DefaultCellStyle.ForeColor = Color.Black
        Next

        For Each Row As DataGridViewRow In grdImpExpFields.Rows
            Dim defCol As DataGridViewTextBoxCell = Row.Cells(Me.colImportExportFieldsDefault.Name)
            Dim ignCol As DataGridViewCheckBoxCell = Row.Cells(Me.colImportExportFieldsWerteIgnorieren.Name)
            ' A row is highlighted when its default value is not blank or its ignore box is
            ' checked.
            If defCol.Value.ToString.Trim <> "" Or ignCol.Value Then
                Row.DefaultCellStyle.BackColor = Color.DarkBlue
                Row.DefaultCellStyle.ForeColor = Color.White
            End If
        Next
    End Sub

    Private Sub cmdImExpCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdImExpCancel.Click
        Dim isBusy As Boolean = False
        ' The cancel flag is set only if some process of the current run is still busy.
        For Each worker As BackgroundWorker In workers
            If worker.IsBusy Then
                IS_CANCELLED = True
                isBusy = True
                Exit For
            End If
        Next
        ' If nothing is running, the click simply enables the controls again.
        If Not isBusy Then
            enDis(True)
        End If
    End Sub

    Private Sub cmbImpExpKonvertierung_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbImpExpKonvertierung.SelectedIndexChanged
        ' Overwriting an existing file only applies to a conversion, so without one the box is
        ' cleared and locked.
        If cmbImpExpKonvertierung.Text.Trim = "" Or cmbImpExpKonvertierung.Text.Trim = "keine Konvertierung" Then
            chkOverwriteExistingFile.Checked = False
            chkOverwriteExistingFile.Enabled = False
        Else
            chkOverwriteExistingFile.Enabled = True
        End If

        If cmbImpExpKonvertierung.Text = CONV_USS Then
            ConvProcess.readHeaderOfUniversal(txtImpExpPfad.Text, txtImpExpSeparator.Text, Me.grdImpExpFields)
        End If
    End Sub

    Private Sub mnuImpExpFieldsOverview_Click(sender As System.Object, e As System.EventArgs) Handles mnuImpExpFieldsOverview.Click, mnuImpExpFieldsMinOverview.Click
        grdImpExpFields.EndEdit()

        Dim poststring As String = ""
        ' The minimal variant is chosen by which of the two menu items raised the click.
        If CType(sender, ToolStripMenuItem).Name = mnuImpExpFieldsMinOverview.Name Then
            poststring = "minimal"
        End If

        Dim fDialog As SaveFileDialog = New SaveFileDialog
        fDialog.Title = "Wählen Sie den Pfad zur Übersichts-Datei aus!"
        fDialog.AddExtension = True
        fDialog.DefaultExt = "*.csv"
        fDialog.Filter = "Import-/Export-Datei|*.csv"

        If fDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim byteData As Byte() = Nothing
            ' The resource is chosen by the combo's displayed name. Any name not listed, including
            ' custom schemas, gets the dynamik template.
            Select Case cmbImpExpSchema.Text
                Case "Beamtenversorgung"
                    If poststring <> "" Then
                        byteData = My.Resources.vorlage_beamtenversorgung_minimal
                    Else
                        byteData = My.Resources.vorlage_beamtenversorgung
                    End If
                Case "ATZ Angestellte"
                    If poststring <> "" Then
                        byteData = My.Resources.vorlage_atz_minimal
                    Else
                        byteData = My.Resources.vorlage_atz
                    End If
                Case "Jubiläum"
                    If poststring <> "" Then
                        byteData = My.Resources.vorlage_jubilaeum_minimal
                    Else
                        byteData = My.Resources.vorlage_jubilaeum
                    End If
                Case Else
                    If poststring <> "" Then
                        byteData = My.Resources.vorlage_dynamik_minimal
                    Else
                        byteData = My.Resources.vorlage_dynamik
                    End If
            End Select
            ' The resource bytes are written unchanged and replace any existing file.
            System.IO.File.WriteAllBytes(fDialog.FileName, byteData)
            writeMsg("Übersicht erfolgreich erstellt!", ToolTipIcon.Info)
        End If
    End Sub

    Private Sub frmImpExp_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        IS_CANCELLED = True
    End Sub

    Private Sub txtImpExpPfad_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtImpExpPfad.TextChanged
        ' Runs on every keystroke. When this handler clears the text, it runs again with an empty
        ' string and does nothing.
        If txtImpExpPfad.Text <> "" Then
            If My.Computer.FileSystem.FileExists(txtImpExpPfad.Text) Then
                ' The editor button is enabled only for a path that currently exists.
                cmdImpExpKonvertierungsEditor.Enabled = True
            Else
                cmdImpExpKonvertierungsEditor.Enabled = False
            End If
            If isFileInUse(txtImpExpPfad.Text) Then
                MsgBox("Datei wird gerade von einem anderen Prozess benutzt." & vbCrLf & "Bitte diesen zuerst schließen!", , "HPR Pensionsrückstellung")
                txtImpExpPfad.Text = ""
            Else
                If cmbImpExpKonvertierung.Text = CONV_USS Then
                    ConvProcess.readHeaderOfUniversal(txtImpExpPfad.Text, txtImpExpSeparator.Text, Me.grdImpExpFields)
                End If
            End If
        End If
    End Sub

    Private Function isFileInUse(ByVal filePath As String) As Boolean
        ' Tries to open the file for read and write with no sharing, and closes it at once. Any
        ' exception, whatever its cause, counts as in use.
        Try
            Using fs As FileStream = New FileStream(filePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
        Catch ex As Exception
            Return True
        End Try
        Return False
    End Function

    Private Sub frmImpExp_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        ' Ctrl+D flips debug mode. Button visibility is reassigned on every key release.
        If e.Control And e.KeyCode = Keys.D Then
            debugMode = Not debugMode
        End If
        cmdImpExpKonvertierungsEditor.Visible = debugMode
    End Sub

    Private Sub cmdImpExpKonvertierungsEditor_Click(sender As System.Object, e As System.EventArgs) Handles cmdImpExpKonvertierungsEditor.Click
        ' The raw separator text is passed, so "<TAB>" is not converted here.
        Dim editor As New frmImpExpKonvEditor(txtImpExpPfad.Text, txtImpExpSeparator.Text)
        editor.ShowDialog()
    End Sub
#End Region

    Private Sub reloadConversion()
        ' Fills the conversion combo with three fixed choices: no conversion, then CONV_BSS, then
        ' CONV_USS.
        cmbImpExpKonvertierung.Items.Clear()
        cmbImpExpKonvertierung.Items.Add(CONV_NO_CONVERSION)
        cmbImpExpKonvertierung.Items.Add(CONV_BSS)
        cmbImpExpKonvertierung.Items.Add(CONV_USS)
    End Sub

    Private Sub txtImpExpSeparator_TextChanged(sender As Object, e As EventArgs) Handles txtImpExpSeparator.TextChanged
        ' The separator is part of how the universal header is read, so changing it re-reads the
        ' columns while that conversion is selected.
        If cmbImpExpKonvertierung.Text = CONV_USS Then
            ' Reload the columns
            ConvProcess.readHeaderOfUniversal(txtImpExpPfad.Text, txtImpExpSeparator.Text, Me.grdImpExpFields)
        End If
    End Sub
End Class

' Runs the import/export panel of the main form globFrmBestand: init binds that form's controls,
' fills a field grid from FldInfo and fills a combo with the schemas saved in IESchemas. Export
' goes do_export, plausi, doExport. doExport rewrites the filter with wrap, loads data through
' openMdsAndFillCollections and writes a [Metadata] header, a [Data] marker and one delimited line
' per person. Import goes do_import, plausi, doImport: ReadFileFields fixes the column layout,
' openMdsAndFillCollections rebuilds the field collections from the checked grid rows, then each
' line is checked, matched to a person and saved, with messages logged to HPRimportLog.txt. Module
' fields carry this state between the steps, and glob_break both stops the loops and marks the
' panel idle.
Option Explicit On

Imports System.IO
Imports System.Text

Module ImpExp
    ''' <summary>
    ''' Compared with the text of cmbIEUmsetzung in doImport; on a match, active and formerly active
    ''' persons born in or after the year typed in txtIeGebJahr get their imported Person and
    ''' PersDyn values adjusted.
    ''' </summary>
    Friend Const constIEUmsKVBW As String = "KVBW Amortisation"
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to whatever control init assigns; until
    ''' init has run these fields are Nothing and no handler fires.
    ''' </summary>
    Dim WithEvents toolSave As ToolStripButton
    Dim WithEvents toolDelete As ToolStripButton
    Dim WithEvents toolProtokoll As ToolStripButton
    Dim WithEvents toolExport As ToolStripButton
    Dim WithEvents toolImport As ToolStripButton
    Dim WithEvents cmbSchemaName As ComboBox
    Dim WithEvents optTAB As RadioButton
    Dim WithEvents txtTextDatei As TextBox
    Dim WithEvents txtSql As TextBox
    ''' <summary>
    ''' Mode flags set by do_export and do_import just before plausi reads them to choose between
    ''' the export and the import checks.
    ''' </summary>
    Dim optImport, optExport As Boolean
    Dim WithEvents optTrennzeichen As RadioButton
    Dim WithEvents txtTrennzeichen As TextBox
    Dim WithEvents grdFelder As DataGridView
    Dim WithEvents btnTextDatei As Button
    Dim WithEvents chkIEAlle As CheckBox
    Dim WithEvents chkIEPersonenAnlegen As CheckBox
    Dim WithEvents chkIEMandantenAnlegen As CheckBox
    Dim WithEvents progressBar As ToolStripProgressBar
    Dim WithEvents btnIEImport As Button
    Dim WithEvents btnIEExport As Button
    Dim WithEvents btnIEStop As Button
    ''' <summary>
    ''' Plain fields without events; they are only read in doImport and written back to My.Settings
    ''' by closeIE.
    ''' </summary>
    Dim cmbIEUmsetzung As ComboBox
    Dim txtIeGebJahr As TextBox

    ''' <summary>
    ''' openMdsAndFillCollections builds this as a 1-based, unkeyed list of checked field names in
    ''' grid order, which becomes the column order of an export; ReadFileFields replaces it for a
    ''' while with a keyed list of the import header and removes the names it finds in the grid.
    ''' </summary>
    Dim fieldNames As Collection
    ''' <summary>
    ''' Keyed by field name: tableName gives the table from grid cell 3 and datenTypen the data type
    ''' from cell 4; both are looked up per field during export and validation.
    ''' </summary>
    Dim tableName As Collection
    Dim datenTypen As Collection
    ''' <summary>
    ''' Field names of the import file in column order, so element z of a split data line belongs to
    ''' field metaData(z); it is also written as the header of the file that receives rejected
    ''' lines.
    ''' </summary>
    Dim metaData() As String
    ''' <summary>
    ''' Zero-based column positions of PersNr and Mitglied within a split import line, set by
    ''' ReadFileFields and used to find the person of a line or name it in the log.
    ''' </summary>
    Dim posPersNr As Int32
    Dim posMitglied As Int32
    Dim BeschriftungZusatz1 As String
    Dim BeschriftungZusatz2 As String
    ''' <summary>
    ''' Folder of HPRimportLog.txt without a trailing backslash; the file name is always appended as
    ''' "\HPRimportLog.txt".
    ''' </summary>
    Dim logLib As String
    Dim WithEvents btnLogDatei As Button
    Dim WithEvents txtLogDatei As TextBox
    ''' <summary>
    ''' Drives toolProtokoll.Enabled in berechtigung; set when init finds the log file and after
    ''' every import.
    ''' </summary>
    Dim protokollVorhanden As Boolean = False
    ''' <summary>
    ''' Set by openMdsAndFillCollections from the checked grid rows; these flags decide which tables
    ''' are queried, which views doExport filters and which tables doImport updates.
    ''' </summary>
    Dim mandantIsNeeded As Boolean = False
    Dim PersErgIsNeeded As Boolean = False
    Dim PersErg2IsNeeded As Boolean = False
    Dim PersDynIsNeeded As Boolean = False
    Dim PersTZIsNeeded As Boolean = False
    Dim PersJubIsNeeded As Boolean = False
    Dim lfdNrChanged As Boolean = False

    ''' <summary>
    ''' Called from the Finally of do_export and do_import, so after every run the field collections
    ''' are Nothing until openMdsAndFillCollections rebuilds them; it also stores the two conversion
    ''' controls in My.Settings.
    ''' </summary>
    Friend Sub closeIE()
        fieldNames = Nothing
        tableName = Nothing
        datenTypen = Nothing
        GC.Collect()
        My.Settings.IELogik = cmbIEUmsetzung.Text
        My.Settings.IEText = txtIeGebJahr.Text
    End Sub

    ''' <summary>
    ''' The log folder is recomputed on every call, while the control binding, the grid build and
    ''' the schema load below happen only on the first call.
    ''' </summary>
    Friend Sub init(z1 As String, z2 As String)
        If GlobalVars.hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
            ' GetTempPath ends with a separator, which is cut off so that appending
            ' "\HPRimportLog.txt" gives a single backslash, e.g. "C:\Temp\" becomes "C:\Temp".
            logLib = Path.GetTempPath.Substring(0, Path.GetTempPath.Length - 1)
        Else
            logLib = GlobalVars.data_lib
        End If
        ' A folder picked earlier with btnLogDatei is stored in this setting and wins over both
        ' defaults.
        If My.Settings.IELogDatei.Trim <> "" Then logLib = My.Settings.IELogDatei.Trim
        ' toolSave is assigned only below, so a value here means the controls are already bound;
        ' later calls keep the captions z1 and z2 from the first call.
        If toolSave IsNot Nothing Then Exit Sub
        BeschriftungZusatz1 = z1
        BeschriftungZusatz2 = z2
        progressBar = globFrmBestand.ToolStripProgressBar1
        toolSave = globFrmBestand.toolImpExpSave
        toolDelete = globFrmBestand.toolImpExpDelete
        toolProtokoll = globFrmBestand.toolImpProtokoll
        toolExport = globFrmBestand.toolImpExport
        toolImport = globFrmBestand.toolImpImport
        ' Controls are fetched by name from the two panels; assigning them to the WithEvents
        ' fields is what connects the handlers in this module.
        chkIEAlle = DirectCast(globFrmBestand.pnlImpExp.Controls("chkIEAlle"), CheckBox)
        chkIEPersonenAnlegen = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("chkIEPersonenAnlegen"), CheckBox)
        chkIEMandantenAnlegen = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("chkIEMandantenAnlegen"), CheckBox)
        btnTextDatei = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("btnTextDatei"), Button)
        grdFelder = DirectCast(globFrmBestand.pnlImpExp.Controls("grdIEFelder"), DataGridView)
        txtTrennzeichen = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("txtTrennzeichen"), TextBox)
        optTrennzeichen = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("optTrennzeichen"), RadioButton)
        txtSql = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("txtSql"), TextBox)
        txtTextDatei = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("txtTextDatei"), TextBox)
        optTAB = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("optTAB"), RadioButton)
        cmbSchemaName = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("cmbSchemaName"), ComboBox)
        btnIEExport = DirectCast(globFrmBestand.pnlImpExp.Controls("btnIEExport"), Button)
        btnIEImport = DirectCast(globFrmBestand.pnlImpExp.Controls("btnIEImport"), Button)
        btnIEStop = DirectCast(globFrmBestand.pnlImpExp.Controls("btnIEAbbrechen"), Button)
        btnLogDatei = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("btnLogDatei"), Button)
        txtLogDatei = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("txtLogDatei"), TextBox)
        ' Dir returns an empty string when the file does not exist, so this records whether an
        ' import log is already there.
        protokollVorhanden = Dir(logLib & "\HPRimportLog.txt") <> ""
        txtLogDatei.Text = logLib
        cmbIEUmsetzung = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("cmbIEKVBWUmsetzung"), ComboBox)
        txtIeGebJahr = DirectCast(globFrmBestand.pnlImpExpKopf.Controls("txtIEKVBWGebJahr"), TextBox)

        ' Order matters: the grid needs its rows before fillCmb, because selecting a schema during
        ' that call can run fillIESchema, which checks grid rows by field name; fillpnlIE then
        ' sets both creation checkboxes.
        buildGrdFelder()
        fillCmb()
        fillpnlIE()

        ' With no schema name shown, defaults are used: tab as the delimiter and the last file
        ' from My.Settings.fileUni, else prexp.txt in the data folder.
        If cmbSchemaName.Text = "" Then
            optTAB.Checked = True
            If My.Settings.fileUni = "" Then
                txtTextDatei.Text = GlobalVars.data_lib & "\" & "prexp.txt"
            Else
                txtTextDatei.Text = My.Settings.fileUni
            End If
        End If
        berechtigung()
    End Sub

    ''' <summary>
    ''' Applies the HPRSettings permissions to the toolbar. Delete is off when there are no schemas
    ''' and follows berIEDelete once one is selected; when schemas exist but none is selected, e.g.
    ''' while a new name is typed, it stays as it was.
    ''' </summary>
    Private Sub berechtigung()
        toolSave.Enabled = HPRSettings.berIESave
        If cmbSchemaName.Items.Count = 0 Then
            toolDelete.Enabled = False
        ElseIf cmbSchemaName.SelectedIndex > -1 Then
            toolDelete.Enabled = HPRSettings.berIEDelete
        End If
        toolProtokoll.Enabled = protokollVorhanden
        toolExport.Enabled = HPRSettings.berIEExport
        toolImport.Enabled = HPRSettings.berIEImport

    End Sub

    ''' <summary>
    ''' Lets the user pick or name the import/export file; existence is not checked because an
    ''' export creates the file.
    ''' </summary>
    Private Sub btnTextDatei_Click(sender As Object, e As EventArgs) Handles btnTextDatei.Click
        Dim NewFileName As String
        Dim Openfiledialog1 = New OpenFileDialog
        With Openfiledialog1
            .Title = "HPR Pensionsrückstellung   Textdatei für Import/Export"
            .CheckFileExists = False
            .CheckPathExists = False
            .Filter = " (*.txt)|*.txt"
            .Multiselect = False
            .FileName = "prexp.txt"
            ' The initial directory is set to the full text of the file box, which may be a file
            ' path rather than a folder.
            .InitialDirectory = txtTextDatei.Text

            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            NewFileName = .FileName
            ' The extension check ignores case, e.g. "bestand" becomes "bestand.txt" while
            ' "BESTAND.TXT" is kept.
            If Not NewFileName.ToLower.EndsWith(".txt") Then NewFileName &= ".txt"
            txtTextDatei.Text = NewFileName
        End With

    End Sub

    Private Sub btnLogDatei_Click(sender As Object, e As EventArgs) Handles btnLogDatei.Click
        Dim myBrowser As New FolderBrowserDialog
        myBrowser.Description = "Wählen Sie den Ordner für die Log Datei aus!"
        myBrowser.SelectedPath = txtLogDatei.Text
        myBrowser.ShowNewFolderButton = True
        ' The dialog result is not checked; on cancel SelectedPath keeps the preset value, so the
        ' folder stays unchanged.
        myBrowser.ShowDialog()
        txtLogDatei.Text = myBrowser.SelectedPath
        ' Stored in the setting that init reads, so the chosen folder survives later calls of init
        ' and restarts.
        My.Settings.IELogDatei = txtLogDatei.Text
        logLib = txtLogDatei.Text
    End Sub

    ''' <summary>
    ''' Reloads the schema list from IESchemas, keeps whatever name was in the box and then
    ''' refreshes the permissions.
    ''' </summary>
    Private Sub fillCmb()
        Try
            ' Hiding the combo makes fillIESchema return at once while the DataSource is rebound,
            ' so the selection changes caused by binding do not overwrite the panel controls.
            cmbSchemaName.Visible = False
            Dim sL As String = cmbSchemaName.Text
            Dim MDS As New clsMultiDS("Select id,schName from IESchemas order by schName", "IESchemas", GlobalVars.hpr5Conn, False, Nothing, False)
            Dim dtHeader As DataTable = MDS.get_DataTable("IESchemas")
            cmbSchemaName.DataSource = dtHeader
            cmbSchemaName.DisplayMember = "schName"
            cmbSchemaName.ValueMember = "id"
            cmbSchemaName.Visible = True
            ' Restores the name typed before the reload; when it matches a listed schema this can
            ' select it and, with the combo visible again, load it through fillIESchema.
            cmbSchemaName.Text = sL
            berechtigung()
        Catch ex As Exception
            show_msg("Fehler beim Lesen der vorhandenen Schemas." & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        End Try
        ' Shown again also after a failed load, since fillIESchema does nothing while the combo is
        ' hidden.
        cmbSchemaName.Visible = True
    End Sub

    ''' <summary>
    ''' Typing a name can clear the selection, so the state of the delete button is checked again on
    ''' each key.
    ''' </summary>
    Private Sub cmbSchemaName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbSchemaName.KeyPress
        berechtigung()
    End Sub
    Private Sub cmbSchemaName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSchemaName.SelectedIndexChanged
        fillIESchema()
    End Sub

    Private Sub fillpnlIE()
        chkIEPersonenAnlegen.Checked = True
        chkIEMandantenAnlegen.Checked = True
    End Sub

    ''' <summary>
    ''' Copies the selected schema's file name, filter SQL, delimiter, creation flag and checked
    ''' fields into the panel; if no row has that id, the panel is reset to defaults.
    ''' </summary>
    Friend Sub fillIESchema()
        Dim dR As DataRow
        Try
            If Not cmbSchemaName.Visible Then Exit Sub
            ' Commits a pending checkbox edit in the grid before fillGrdExpoFelder rewrites the
            ' check column.
            grdFelder.EndEdit()
            If cmbSchemaName.SelectedValue Is Nothing Then Exit Sub
            ' Nothing or -1 both mean there is no schema to load.
            If cmbSchemaName.SelectedValue = -1 Then Exit Sub
            Dim MDS As New clsMultiDS("Select * from IESchemas where id=" & cmbSchemaName.SelectedValue, "IESchemas", GlobalVars.hpr5Conn, False, Nothing, False)
            Dim dtSchema As DataTable = MDS.get_DataTable("IESchemas")
            If dtSchema.Rows.Count > 0 Then
                dR = dtSchema.Rows(0)
                txtTextDatei.Text = CStr(dR("schTextdatei"))
                txtSql.Text = CStr(dR("schSQL") & "")
                ' A tab is stored as the actual tab character, so any other stored value is taken
                ' as a custom delimiter.
                If dR("schTrenn") = vbTab Then
                    optTAB.Checked = True
                    optTrennzeichen.Checked = False
                    txtTrennzeichen.Text = ""
                Else
                    optTrennzeichen.Checked = True
                    optTAB.Checked = False
                    txtTrennzeichen.Text = CStr(dR("schTrenn"))
                End If
                ' A NULL flag counts as true; the single stored column schPersAnlegen drives both
                ' the person and the mandant checkbox.
                If dR("schPersAnlegen") Is DBNull.Value Then
                    chkIEPersonenAnlegen.Checked = True
                    chkIEMandantenAnlegen.Checked = True
                Else
                    chkIEPersonenAnlegen.Checked = CBool(dR("schPersAnlegen"))
                    chkIEMandantenAnlegen.Checked = CBool(dR("schPersAnlegen"))
                End If

                ' schFields is a comma-separated list of field names; the concatenation with ""
                ' turns NULL into an empty list.
                fillGrdExpoFelder(CStr(dR("schFields") & ""))
            Else
                cmbSchemaName.Text = ""
                fillGrdExpoFelder("")
                optTAB.Checked = True
                optTrennzeichen.Checked = False
                txtTrennzeichen.Text = ""
                chkIEPersonenAnlegen.Checked = True
                chkIEMandantenAnlegen.Checked = True
            End If
        Catch ex As Exception
            show_msg("Fehler beim Lesen des Schemas " & cmbSchemaName.Text & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the field grid with one row for each FldInfo entry (FldExcluded false, ordered by
    ''' lfdnr) whose column exists in its table. Grid cells: 0 check, 1 caption, 2 field name, 3
    ''' table, 4 data type, 5 order number. Row visibility depends on glob_atz, glob_beih,
    ''' glob_NurAtz and glob_NurJubi here, and on the Baustein column in addFieldToGrid.
    ''' </summary>
    Private Sub buildGrdFelder()
        Try
            Dim MDS As New clsMultiDS("Select * from FldInfo where FldExcluded = false order by lfdnr", "FldInfo", systemTabellen.hpr5SystemConn, False, Nothing, False)
            ' zuerst werden alle Felder aus Tabelle FldInfo in das Grid übertragen
            Dim dtFeldDef As DataTable = MDS.get_DataTable("FldInfo")
            Dim dtSchema As DataTable
            Dim mdsSchema As clsMultiDS
            grdFelder.Rows.Clear()
            ' WHERE 1=2 returns no rows but the full column list, which is all that is needed to
            ' check that a field exists; further tables are added to the same clsMultiDS on first
            ' use.
            mdsSchema = New clsMultiDS("SELECT * FROM Person WHERE 1=2", "Person", GlobalVars.hpr5Conn, False, Nothing, False)
            For Each drFeldDef As DataRow In dtFeldDef.Rows
                Try
                    ' get_DataTable gives Nothing for a table not yet loaded, so each table is
                    ' queried only once.
                    dtSchema = mdsSchema.get_DataTable(CStr(drFeldDef("TableName")))
                    If dtSchema Is Nothing Then
                        mdsSchema.Add("SELECT * FROM " & drFeldDef("TableName") & " WHERE 1=2", CStr(drFeldDef("TableName")), False, Nothing, False)
                        dtSchema = mdsSchema.get_DataTable(CStr(drFeldDef("TableName")))
                    End If
                    ' FldInfo entries whose column is missing in the database get no grid row.
                    If Not dtSchema.Columns.Contains(CStr(drFeldDef("FldName"))) Then Continue For

                    ' PersDyn fields get hidden rows when glob_NurAtz or glob_NurJubi is set;
                    ' openMdsAndFillCollections ignores hidden rows even when they are checked.
                    If drFeldDef("TableName") = "PersDyn" And (glob_NurAtz Or glob_NurJubi) Then
                        addFieldToGrid(drFeldDef, False)
                    ElseIf drFeldDef("TableName") = "PersErg" Then
                        Select Case "" & drFeldDef("FldName")
                            Case "ErgBarwertATZFJ", "ErgBarwertATZ", "ErgZinsATZ"
                                addFieldToGrid(drFeldDef, glob_atz)
                            Case "ErgKoPraemieBeihilfe", "ErgBarwertBeihilfe", "ErgTeilwertBeihilfeFJ", "ErgTeilwertBeihilfe", "ErgBeihilfePHerkunft", "ErgBeihilfePBetrag", "ErgBeihilfeVHerkunft", "ErgBeihilfeVBetrag"
                                addFieldToGrid(drFeldDef, glob_beih)
                            Case Else
                                addFieldToGrid(drFeldDef, Not glob_NurAtz)
                        End Select
                    Else
                        Select Case "" & drFeldDef("FldName")
                            ' Beihilfe fields are shown only with glob_beih, ATZ fields only with
                            ' glob_atz and the listed standard fields only without glob_NurAtz;
                            ' all other fields are shown, subject to the Baustein check in
                            ' addFieldToGrid.
                            Case "BeihilfeVJN", "BeihilfeVBetrag", "BeihilfePJN", "BeihilfePBetrag", "ErgBeihilfeVBetrag", "ErgBeihilfeVHerkunft", "ErgBeihilfePBetrag", "ErgBeihilfePHerkunft", "ErgTeilwertBeihilfe", "ErgTeilwertBeihilfeFJ", "ErgKoPraemieBeihilfe", "ErgBarwertBeihilfe", "ErgZinsBeihilfe"
                                addFieldToGrid(drFeldDef, glob_beih)
                            ' The captions of the two free fields come from the labels passed to
                            ' init; the FldInfo row is changed only in memory.
                            Case "ZusatzInfo1"
                                drFeldDef("FldDescription") = BeschriftungZusatz1
                                addFieldToGrid(drFeldDef, True)
                            Case "ZusatzInfo2"
                                drFeldDef("FldDescription") = BeschriftungZusatz2
                                addFieldToGrid(drFeldDef, True)
                            Case "ATZJN", "VertragsDatum", "BeginnArbeitsphase", "BeginnFreistellungsPhase", "BruttoTeilzeitGehalt", "EinmalAufwand", "ZusatzbeitragGRV", "SVBeitraege", "AufstockungsBetrag", "ATZBerArt", "ErgBarwertATZ", "ErgBarwertATZFJ", "ErgZinsATZ", "ATZRentenEintritt"
                                addFieldToGrid(drFeldDef, glob_atz)
                            ' An empty field name adds no grid row.
                            Case ""
                            Case "GebDatPartner", "DatumErstZugang", "DatumAnrBeg", "DatumZusage", "DatumAbgang", "AbgangAusBv", "Versorgungsart", "Personengruppe", "KuerzErrechnen", "Kuerzfaktor", "RgfGehaltErrechnen", "RgfGehaltEingabe", "Familienzuschlag", "Laufbahn", "Besoldungsgruppe", "Zulage"
                                addFieldToGrid(drFeldDef, Not glob_NurAtz)
                            Case "EndeAmtszeit", "FinBeg", "RenteBis", "AnzZahlungen", "AnrSVProzent", "AnrSVJahre"
                                addFieldToGrid(drFeldDef, Not glob_NurAtz)
                            Case Else
                                addFieldToGrid(drFeldDef, True)
                        End Select
                    End If
                Catch ex As Exception
                    ' An error on one FldInfo row is shown, and the loop continues with the next
                    ' row.
                    MessageBox.Show(ex.ToString)
                End Try
            Next
        Catch ex As Exception
            MsgBox("Die Datenbank kann nicht geöffnet werden", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Appends one grid row for a FldInfo row. visible=False hides it outright; otherwise a
    ''' Baustein value can still hide it according to its module flag, while empty or unknown values
    ''' leave it visible.
    ''' </summary>
    Private Sub addFieldToGrid(dr As DataRow, visible As Boolean)
        Dim iRowNr As Int32
        iRowNr = grdFelder.Rows.Add()
        If Not visible Then
            grdFelder.Rows(iRowNr).Visible = False
        Else
            If dr.Table.Columns.Contains("Baustein") Then
                Select Case dr("Baustein").ToString
                    Case "ATZ"
                        grdFelder.Rows(iRowNr).Visible = glob_atz
                    Case "Beih"
                        grdFelder.Rows(iRowNr).Visible = glob_beih
                    Case "Beamt"
                        grdFelder.Rows(iRowNr).Visible = glob_beamt
                    Case "modifyRT"
                        grdFelder.Rows(iRowNr).Visible = glob_RTModify
                    Case "Jubi"
                        grdFelder.Rows(iRowNr).Visible = glob_Jubilaeum
                    Case "TORLALIN"
                        grdFelder.Rows(iRowNr).Visible = PrConst.TORLALINVersion
                    Case "Vergleich"
                        grdFelder.Rows(iRowNr).Visible = glob_7jahreZins
                    Case ""
                        grdFelder.Rows(iRowNr).Visible = True
                    Case Else
                        grdFelder.Rows(iRowNr).Visible = True
                End Select
            Else
                grdFelder.Rows(iRowNr).Visible = True
            End If
        End If
        grdFelder.Rows(iRowNr).Height = 21
        If dr("FldDescription").ToString.Length = 0 Then
            grdFelder.Rows(iRowNr).Cells(1).Value = dr("FldName")
        Else
            grdFelder.Rows(iRowNr).Cells(1).Value = dr("FldDescription")
        End If
        grdFelder.Rows(iRowNr).Cells(2).Value = dr("FldName")
        grdFelder.Rows(iRowNr).Cells(3).Value = dr("TableName")
        grdFelder.Rows(iRowNr).Cells(4).Value = dr("DatenTyp")
        ' Without a stored order number the row gets the grid's current row count, which places it
        ' after the rows already added.
        If "" & dr("lfdNr") = "" Then
            grdFelder.Rows(iRowNr).Cells(5).Value = grdFelder.RowCount
        Else
            grdFelder.Rows(iRowNr).Cells(5).Value = dr("lfdNr")
        End If

        ' PersNr and Mitglied are always checked and locked because the import identifies a person
        ' by these two values.
        If dr("FldName") = "PersNr" Or dr("FldName") = "Mitglied" Then
            grdFelder.Rows(iRowNr).Cells(0).Value = True
            grdFelder.Rows(iRowNr).Cells(0).ReadOnly = True
        End If

    End Sub

    ''' <summary>
    ''' Inserts or overwrites the IESchemas row with the typed name. A new name adds a row, a typed
    ''' name that already exists needs confirmation, and a schema selected from the list is
    ''' overwritten directly.
    ''' </summary>
    Private Sub toolSave_Click(sender As Object, e As EventArgs) Handles toolSave.Click
        Dim thisSQL As String = ""
        If cmbSchemaName.Text.Length = 0 Then
            MsgBox("Bitte vergeben Sie noch einen Namen unter dem das Schema gespeichert wird", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        grdFelder.EndEdit()

        Dim dr As DataRow

        Try
            ' Quotes in the name are doubled for the SQL literal, e.g. A'B becomes A''B.
            Dim mds As New clsMultiDS("Select * from IESchemas where schName='" & cmbSchemaName.Text.Replace("'", "''") & "'", "IESchemas", GlobalVars.hpr5Conn, False, Nothing, False)
            Dim dt As DataTable = mds.get_DataTable("IESchemas")
            If dt.Rows.Count = 0 Then
                dr = dt.NewRow
                dt.Rows.Add(dr)
            Else
                If cmbSchemaName.SelectedIndex = -1 Then
                    If MsgBox("Es gibt bereits ein Schema mit diesem Namen. Soll dieses Schema überschrieben werden?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
                End If
                dr = dt.Rows(0)
            End If

            dr("schName") = cmbSchemaName.Text
            dr("schTextdatei") = txtTextDatei.Text
            dr("schSQL") = screenToDb(txtSql.Text)
            If optTAB.Checked Then
                dr("schTrenn") = vbTab
            Else
                dr("schTrenn") = txtTrennzeichen.Text
            End If

            ' Each checked field is put in front, so the stored list runs in reverse grid order:
            ' checked rows A then B give ",B,A", and cutting the first comma leaves "B,A".
            ' fillGrdExpoFelder only tests membership, so the order does not matter when loading.
            For iRow As Int32 = 0 To grdFelder.Rows.Count - 1
                If grdFelder.Rows(iRow).Cells(0).Value = True Then
                    If grdFelder.Rows(iRow).Cells(2).Value IsNot Nothing Then
                        thisSQL = "," & grdFelder.Rows(iRow).Cells(2).Value & thisSQL
                    End If
                End If
            Next
            ' When no field is checked, NULL is stored in schFields.
            If thisSQL.Length = 0 Then
                dr("schFields") = DBNull.Value
            Else
                dr("schFields") = thisSQL.Substring(1)
            End If


            ' Only the person checkbox is saved; on loading, this one value sets both checkboxes.
            If chkIEPersonenAnlegen.Checked Then
                dr("schPersAnlegen") = 1
            Else
                dr("schPersAnlegen") = 0
            End If
            mds.Update("IESchemas")
            ' After the reload the typed name is found in the list.
            fillCmb()
        Catch ex As Exception
            show_msg("Fehler beim Speichern des Schemas " & cmbSchemaName.Text & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)

        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Applies a comma-separated field list to the check column. It first clears the checks from
    ''' the third row on, so the first two rows keep theirs, then checks every row whose field name
    ''' is in the list.
    ''' </summary>
    Private Sub fillGrdExpoFelder(ByVal selectedFields As String)
        Dim col As New Collection
        Dim selFields() As String
        For iRow As Int32 = 2 To grdFelder.Rows.Count - 1
            grdFelder.Rows(iRow).Cells(0).Value = False
        Next

        ' The names go into a keyed Collection for lookup; a name listed twice makes Add throw,
        ' and the handler in fillIESchema reports it.
        selFields = selectedFields.Split(CChar(","))
        For iRow As Int32 = 0 To selFields.Length - 1
            col.Add(selFields(iRow), selFields(iRow))
        Next
        With grdFelder.Rows
            For iRow As Int32 = 0 To .Count - 1
                ' Appending "" turns a Nothing cell into an empty string for the lookup.
                If col.Contains(.Item(iRow).Cells(2).Value & "") Then
                    .Item(iRow).Cells(0).Value = True
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' Export entry point used by both the toolbar button and btnIEExport. Even an early exit runs
    ''' Finally, which re-enables the buttons and calls closeIE.
    ''' </summary>
    Private Sub do_export()
        Try
            btnIEExport.Enabled = False
            btnIEImport.Enabled = False
            optExport = True
            optImport = False
            ' plausi depends on the mode flags set just above.
            If Not plausi() Then Exit Sub
            globFrmBestand.ScreenWait(True, "")
            Dim privTablDelimiter As String
            If optTAB.Checked Then
                privTablDelimiter = vbTab
            Else
                privTablDelimiter = txtTrennzeichen.Text.Trim
            End If
            ' The tab option wins over the delimiter text box; a custom delimiter is trimmed.
            doExport(txtSql.Text, txtTextDatei.Text, privTablDelimiter)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            globFrmBestand.ScreenWait(False, "")
            berechtigung()
            btnIEExport.Enabled = True
            btnIEImport.Enabled = True
            closeIE()
        End Try
    End Sub

    Private Sub toolExport_Click(sender As Object, e As EventArgs) Handles toolExport.Click
        do_export()
    End Sub

    ''' <summary>
    ''' Checks the mode, the file name, the delimiter and the file itself; each failing branch
    ''' leaves through Exit Function, which returns the default False.
    ''' </summary>
    Private Function plausi() As Boolean
        If Not (optImport Or optExport) Then
            MsgBox("Bitte wählen Sie ob ein Import oder Export ausgeführt wird.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Exit Function
        End If

        If txtTextDatei.TextLength = 0 Then
            MsgBox("Bitte geben Sie eine Textdatei für den Export an.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            txtTextDatei.Focus()
            Exit Function
        End If
        If optTrennzeichen.Checked And txtTrennzeichen.TextLength = 0 Then
            MsgBox("Bitte tragen Sie ein Trennzeichen ein, oder wählen als Trennzeichen den Tabulator.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            txtTrennzeichen.Focus()
            Exit Function
        End If
        If optImport Then
            ' Dir gives "" for a missing file.
            If Dir(txtTextDatei.Text) = "" Then
                MsgBox("Textdatei für den Import wurde  nicht gefunden!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtTextDatei.Focus()
                Exit Function
            End If
        End If

        If optExport Then
            ' An existing export file is deleted only after confirmation; doExport opens the file
            ' in append mode, so without the delete the new export would be added to the old
            ' content.
            If Dir(txtTextDatei.Text) <> "" Then
                If MsgBox("Textdatei schon vorhanden! Soll die Datei überschrieben werden?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.No Then
                    Exit Function
                Else
                    Try
                        Kill(txtTextDatei.Text)
                    Catch ex As Exception
                        MsgBox("Textdatei kann nicht gelöscht werden. Export wird nicht durchgeführt!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Return False
                    End Try
                End If
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Builds the SELECTs for Person and the dependent tables from the checked, visible grid rows,
    ''' loads them into one clsMultiDS and fills fieldNames, tableName and datenTypen. thisSQL is
    ''' the filter: empty for an import, which loads all rows, and WHERE or ORDER text for an
    ''' export. When loading fails it shows a message and returns Nothing.
    ''' </summary>
    Private Function openMdsAndFillCollections(ByVal thisSQL As String) As clsMultiDS
        mandantIsNeeded = False
        PersDynIsNeeded = False
        PersErgIsNeeded = False
        PersErg2IsNeeded = False
        PersTZIsNeeded = False
        PersJubIsNeeded = False
        Dim sqlMandant As String = ""
        Dim sqlPersErg As String = ""
        Dim sqlPersDyn As String = ""
        Dim sqlPersJub As String = ""
        Dim sqlPersTZ As String = ""
        Dim sqlPersErg2 As String = ""
        Dim sqlPerson As String = ""
        Dim fieldsPerson As String = ""
        Dim fieldsPersErg As String = ""
        Dim fieldsPersErg2 As String = ""
        Dim fieldsPersDyn As String = ""
        Dim tableUsed As String = ""
        Dim lookup As Object

        ' Fresh collections on every call, so field lists from a previous run are not carried
        ' over.
        fieldNames = New Collection
        tableName = New Collection
        datenTypen = New Collection


        Application.DoEvents()

        grdFelder.EndEdit()
        ' The mandant flag is set unconditionally, so MID is always selected and the Mandant table
        ' is always loaded.
        mandantIsNeeded = True
        For Each myROW As DataGridViewRow In grdFelder.Rows
            If myROW.Cells(0).Value = True And myROW.Visible Then
                If myROW.Cells(2).Value IsNot Nothing Then
                    lookup = myROW.Cells(3).Value & ""
                    If lookup = "Person" Then
                        ' Person fields are wrapped as ", Name " so the IndexOf checks below match
                        ' whole names, e.g. " Status " is found in ", Status , Name " but not in
                        ' ", StatusAlt ". Putting each field in front reverses the order, which
                        ' does not matter because values are read by column name.
                        fieldsPerson = ", " & myROW.Cells(2).Value & " " & fieldsPerson
                    ElseIf lookup = "PersErg" Then
                        PersErgIsNeeded = True
                        fieldsPersErg = "," & myROW.Cells(2).Value & fieldsPersErg
                    ElseIf lookup = "PersDyn" Then
                        PersDynIsNeeded = True
                        fieldsPersDyn = "," & myROW.Cells(2).Value & fieldsPersDyn
                    ElseIf lookup = "Mandant" Then
                    ElseIf lookup = "PersTZ" Then
                        ' PersTZ and PersJub are loaded only when their module flags allow it;
                        ' their columns are fixed in the queries below rather than taken from the
                        ' grid.
                        PersTZIsNeeded = glob_beamt
                    ElseIf lookup = "PersJub" Then
                        PersJubIsNeeded = glob_Jubilaeum
                    ElseIf lookup = "PersErg2" Then
                        PersErg2IsNeeded = True
                        fieldsPersErg2 = "," & myROW.Cells(2).Value & fieldsPersErg2
                    Else
                        Stop
                    End If
                    ' Every checked field with a non-blank name is recorded, Mandant fields
                    ' included although they add no SQL column; fieldNames keeps grid order, and
                    ' the other two collections are keyed by name.
                    If myROW.Cells(2).Value.ToString.Trim.Length > 0 Then
                        fieldNames.Add(myROW.Cells(2).Value)
                        tableName.Add(myROW.Cells(3).Value, CStr(myROW.Cells(2).Value))
                        datenTypen.Add(myROW.Cells(4).Value, CStr(myROW.Cells(2).Value))
                    End If
                End If
            End If
        Next
        If fieldsPerson.Length > 0 Then
            ' MID, Status, Datum and gebdat are added when not chosen because later code relies on
            ' them: doExport filters Mandant by mid, getPersonRow writes Status and Datum, and the
            ' conversion in doImport reads gebdat.
            If mandantIsNeeded Then fieldsPerson &= ",MID" '  is das meine sache???
            If fieldsPerson.IndexOf(" Status ", StringComparison.CurrentCultureIgnoreCase) = -1 Then fieldsPerson &= ",Status" '  is das meine sache???
            If fieldsPerson.IndexOf(" Datum ", StringComparison.CurrentCultureIgnoreCase) = -1 Then fieldsPerson &= ",Datum " '  is das meine sache???
            If fieldsPerson.IndexOf(" gebdat ", StringComparison.CurrentCultureIgnoreCase) = -1 Then fieldsPerson &= ",gebdat " '  is das meine sache???
            ' id is needed for the Persid filters, and AendDatum for the import timestamp.
            sqlPerson = "Select id,AendDatum" & fieldsPerson & " from Person "
            If thisSQL.Length > 0 Then
                ' A filter starting with ORDER is appended as it is. Otherwise everything before
                ' WHERE is dropped, e.g. "select * from person where name='x'" becomes " WHERE
                ' name='x'", since IndexOf plus 6 skips "WHERE ". A filter with neither is
                ' appended unchanged.
                If thisSQL.Trim.ToUpper.StartsWith("ORDER") Then
                    ' hier muss nichts sein
                Else
                    If thisSQL.ToUpper.IndexOf("WHERE") > -1 Then thisSQL = " WHERE " & thisSQL.Substring(thisSQL.ToUpper.IndexOf("WHERE") + 6)
                End If
                sqlPerson &= thisSQL
            End If
            ' Without an ORDER BY, the sort comes from the system parameter PersSort: "N" sorts by
            ' mandant and PersNr, any other value by mandant and Name.
            If sqlPerson.IndexOf("ORDER BY", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                Dim personSort As String = getSysPar("PersSort", "A")
                Select Case personSort
                    Case "N"
                        sqlPerson &= " ORDER BY mid,PersNr"
                    Case Else
                        sqlPerson &= " ORDER BY mid,Name"
                End Select
            End If
        End If

        If PersJubIsNeeded Then
            If thisSQL.Length > 0 Then
                ' The dependent tables join Person so the same filter text selects the rows of the
                ' same persons; here the filter is appended unchanged.
                sqlPersJub = "Select persJub.id,Persid,Jahr,Betrag,zins,urlaub From persJub Left outer join Person on Person.id = persJub.Persid " & thisSQL
            Else
                sqlPersJub = "Select persJub.id,Persid,Jahr,Betrag,zins,urlaub from persJub"
            End If
        End If

        If PersTZIsNeeded Then
            If thisSQL.Length > 0 Then
                sqlPersTZ = "Select PersTZ.id,Persid,Jahr,Faktor From PersTZ Left outer join Person on Person.id = PersTZ.Persid " & thisSQL
            Else
                sqlPersTZ = "Select PersTZ.id,Persid,Jahr,Faktor from PersTZ"
            End If
        End If

        If PersErgIsNeeded Then
            If thisSQL.Length > 0 Then
                sqlPersErg = "Select PersErg.id,Persid" & fieldsPersErg & " From PersErg Left outer join Person on Person.id = PersErg.Persid " & thisSQL
            Else
                sqlPersErg = "Select PersErg.id,Persid" & fieldsPersErg & " from PersErg"
            End If
        End If

        If PersErg2IsNeeded Then
            If thisSQL.Length > 0 Then
                sqlPersErg2 = "Select PersErg2.id,Persid" & fieldsPersErg2 & " From PersErg2 Left outer join Person on Person.id = PersErg2.Persid " & thisSQL
            Else
                sqlPersErg2 = "Select PersErg2.id,Persid" & fieldsPersErg2 & " from PersErg2"
            End If
        End If

        If PersDynIsNeeded Then
            If thisSQL.Length > 0 Then
                sqlPersDyn = "Select PersDyn.id,Persid" & fieldsPersDyn & " From PersDyn Left outer join Person on Person.id = PersDyn.Persid " & thisSQL
            Else
                sqlPersDyn = "Select PersDyn.id,Persid" & fieldsPersDyn & " from PersDyn"
            End If
        End If

        If mandantIsNeeded Then
            ' All mandants are loaded, without a filter.
            sqlMandant = "Select Mandant.id, Mandant.Mitglied, Mandant.MandantName from Mandant order by Mitglied,MandantName"
        End If
        Try
            ' Person is always the first table; the others are added only when needed, under the
            ' names the callers pass to get_DataTable.
            Dim MDS As clsMultiDS = New clsMultiDS(sqlPerson, "Person", GlobalVars.hpr5Conn, False, Nothing, True)
            If PersTZIsNeeded Then MDS.Add(sqlPersTZ, "PersTZ", False, Nothing, True)
            If PersJubIsNeeded Then MDS.Add(sqlPersJub, "Persjub", False, Nothing, True)
            If PersErgIsNeeded Then MDS.Add(sqlPersErg, "PersErg", False, Nothing, True)
            If PersErg2IsNeeded Then MDS.Add(sqlPersErg2, "PersErg2", False, Nothing, True)
            If sqlPersDyn.Length > 0 Then MDS.Add(sqlPersDyn, "PersDyn", False, Nothing, True)
            If sqlMandant.Length > 0 Then MDS.Add(sqlMandant, "Mandant", False, Nothing, True)
            Return MDS
        Catch ex As Exception
            ' When the filter contains WHERE, the message points to the query; otherwise it
            ' reports a failed connection with the exception text.
            If sqlPerson.ToLower.IndexOf("where") > -1 Then
                show_msg("Fehler in der SQL-Abfrage.", Nothing, True, MsgBoxStyle.Exclamation)
            Else
                show_msg("Das Anmelden an der Datenbank ist fehlgeschlagen." & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
            End If
            Return Nothing
        Finally
            ' This also runs after Return MDS; the data are held in memory tables, so the shared
            ' connection is closed here.
            If Not GlobalVars.hpr5Conn.isClosed Then GlobalVars.hpr5Conn.CloseConn()
        End Try

    End Function


    ''' <summary>
    ''' Normalizes a user filter and rewrites conditions on mandant or mitglied into a subquery on
    ''' mid. The whole text is lowercased first, literal values included; a pure ORDER clause is
    ''' returned lowercased but otherwise unchanged.
    ''' </summary>
    Private Function wrap(sql As String) As String
        sql = sql.ToLower()
        If sql.Trim().StartsWith("order") Then
            Return sql
        End If
        ' Spaces before "=" are removed and runs of spaces reduced to one, so the patterns
        ' "mandant=" and "mitglied=" can be found.
        Do While sql.IndexOf(" =") > -1
            sql = sql.Replace(" =", "=")
        Loop
        Do While sql.IndexOf("  ") > -1
            sql = sql.Replace("  ", " ")
        Loop

        If sql.IndexOf("mid in") = -1 Then
            ' Example: "where mitglied=abc" becomes "where  mid in (select id from Mandant where
            ' Mitglied='abc')". "mandant" is renamed to "mitglied" first, so both spellings take
            ' the same path.
            If sql.IndexOf("mandant=") > -1 Or sql.IndexOf("mitglied=") > -1 Then
                ' so könnte es gehen
                ' Mitglied='abc' ->  mid in (select id from Mandant where Mitglied='abc')
                sql = sql.Replace("mandant", "mitglied")
                sql = sql.Replace("mitglied=", " mid in (select id from Mandant where Mitglied=")
                ' Since the input is all lowercase, a capitalised "Mitglied=" occurs only in the
                ' inserted subqueries, which is how this case-sensitive IndexOf finds only the
                ' rewritten conditions.
                Dim mitgliedStart As Int32 = sql.IndexOf("Mitglied=")
                Dim orderby As Int32 = sql.IndexOf("order by")
                ' 9999 replaces -1 when there is no ORDER BY, so every condition is processed;
                ' otherwise only the conditions before it.
                If orderby = -1 Then orderby = 9999
                Do While mitgliedStart > -1 And orderby > mitgliedStart
                    ' The value runs from just after "=" to the next space or to the end of the
                    ' text.
                    Dim mitgliedMid As Int32 = sql.IndexOf("=", mitgliedStart) + 1
                    Dim mitgliedEnd As Int32 = sql.IndexOf(" ", mitgliedMid + 1)
                    Dim mitglied As String
                    If mitgliedEnd = -1 Then
                        mitglied = sql.Substring(mitgliedMid).Trim
                    Else
                        mitglied = sql.Substring(mitgliedMid, mitgliedEnd - mitgliedMid).Trim
                    End If
                    ' The value is cut out and replaced by the placeholder "xxx", which is then
                    ' replaced by the quoted value plus the ")" that closes the subquery.
                    sql = sql.Remove(mitgliedMid, If(mitgliedEnd = -1, sql.Length, mitgliedEnd) - mitgliedMid).Insert(mitgliedMid, "xxx")
                    ' Unquoted values get single quotes; values already in single or double quotes
                    ' keep them.
                    If Not (mitglied.StartsWith("'") Or mitglied.StartsWith("""")) Then mitglied = "'" & mitglied
                    If Not (mitglied.EndsWith("'") Or mitglied.EndsWith("""")) Then mitglied &= "'"
                    sql = sql.Remove(mitgliedMid, 3).Insert(mitgliedMid, mitglied.Trim & ")")
                    mitgliedStart = sql.IndexOf("Mitglied=", mitgliedMid)
                Loop
                ' Any remaining lowercase "mitglied" becomes "mid"; the capitalised "Mitglied"
                ' inside the subqueries is left alone.
                sql = sql.Replace("mitglied", "mid")
            End If
        End If
        Return sql
    End Function

    ''' <summary>
    ''' Export core: adds exclusions for unchecked groups and pension types to the filter,
    ''' normalizes it with wrap, orders the grid, loads the data and writes the file. glob_break is
    ''' set on every exit so IEStop knows that no run is active.
    ''' </summary>
    Private Sub doExport(thisSQL As String, _
                         textFileName As String, _
                         privDelim As String)
        Dim MDS As clsMultiDS
        Dim perstab As DataTable = Nothing
        Dim dr As DataRow
        Dim spaltennamen As String = ""
        Dim inhalt As String = ""
        Dim inhaltA, inhaltM, inhaltE, inhaltB, inhaltT, inhaltP As DataView
        Dim ColCount, j, i As Int32
        Dim persid As Int64

        Dim datensatz As String
        inhaltA = Nothing
        inhaltM = Nothing
        inhaltE = Nothing
        inhaltB = Nothing
        inhaltT = Nothing
        inhaltP = Nothing
        glob_break = False
        Dim bestandAusgabe As Boolean = True
        Dim addSQL As String = ""
        ' Every unchecked entry of the Personengruppe list excludes that group, e.g. unchecked
        ' "Waise" adds " AND Personengruppe <> 'Waise'".
        For i = 0 To frmBestandFunc.globFrmBestand.chklbIEGruppen.Items.Count - 1
            If Not frmBestandFunc.globFrmBestand.chklbIEGruppen.GetItemChecked(i) Then
                bestandAusgabe = False
                addSQL &= " AND Personengruppe <> '" & frmBestandFunc.globFrmBestand.chklbIEGruppen.Items(i).ToString.Replace("'", "''") & "'"
            End If
        Next
        For i = 0 To frmBestandFunc.globFrmBestand.chklbIEVersorgungsart.Items.Count - 1
            If Not frmBestandFunc.globFrmBestand.chklbIEVersorgungsart.GetItemChecked(i) Then
                bestandAusgabe = False
                addSQL &= " AND Versorgungsart <> '" & frmBestandFunc.globFrmBestand.chklbIEVersorgungsart.Items(i).ToString.Replace("'", "''") & "'"
            End If
        Next
        ' With no user filter the leading AND is removed: " WHERE AND Personengruppe <> 'Waise'"
        ' becomes " WHERE Personengruppe <> 'Waise'".
        If Not bestandAusgabe Then
            If thisSQL.Trim = "" Then
                thisSQL = " WHERE" & addSQL
                thisSQL = thisSQL.Replace("WHERE AND", "WHERE")
            Else
                ' With an ORDER BY the exclusions go in front of it. If no WHERE precedes it, the
                ' first four characters " AND" become " WHERE", e.g. "ORDER BY Name" turns into "
                ' WHERE Versorgungsart <> 'Dynamik' ORDER BY Name". Without an ORDER BY they are
                ' appended.
                Dim orderPos As Int32 = thisSQL.IndexOf("ORDER BY", StringComparison.CurrentCultureIgnoreCase)
                If orderPos = -1 Then
                    thisSQL &= addSQL
                Else
                    If thisSQL.Substring(0, orderPos).IndexOf("WHERE", StringComparison.CurrentCultureIgnoreCase) = -1 Then addSQL = " WHERE" & addSQL.Substring(4)
                    thisSQL = thisSQL.Insert(orderPos, addSQL & " ")
                End If
            End If
        End If
        ' wrap runs after the exclusions are added, so they are lowercased as well; sortNr orders
        ' the grid so that fieldNames, and with it the column order, follows the Nr column.
        thisSQL = wrap(thisSQL)
        sortNr()
        MDS = openMdsAndFillCollections(thisSQL)
        If MDS Is Nothing Then
            glob_break = True
            Exit Sub
        End If
        perstab = MDS.get_DataTable("Person")
        ' An empty result ends the export with a message, and no file is written.
        If perstab.Rows.Count = 0 Then
            MsgBox("Keine Daten zum Exportieren gefunden.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            glob_break = True
            Exit Sub
        End If


        Try


            Dim fi As New System.IO.FileInfo(textFileName)
            ' This writes and deletes a temporary file with a unique name in the target folder.
            If Not canWriteDir(fi.DirectoryName) Then Exit Sub

            ' Opened in append mode; plausi has already deleted any existing file. Layout:
            ' "[Metadata]", the header line, "[Data]", then one line per person.
            Using objStreamWriter As New StreamWriter(textFileName, True, System.Text.Encoding.Default)
                objStreamWriter.WriteLine("[Metadata]")
                'hier wird die erste Zeile in die Textdatei geschrieben
                ' alle Spalten durchlaufen und in einer Zeichenkette speicher
                For ColCount = 1 To fieldNames.Count
                    ' Every name is followed by the delimiter, so the header and data lines end
                    ' with a delimiter, e.g. "PersNr<TAB>Name<TAB>".
                    spaltennamen &= fieldNames(ColCount).ToString & privDelim
                Next
                'Spaltennamen in die Datei schreiben
                objStreamWriter.WriteLine(spaltennamen)
                ' The DefaultView of each dependent table is reused for all persons, and its
                ' RowFilter is reset for each person below.
                If PersErgIsNeeded Then
                    inhaltA = MDS.get_DataTable("PersErg").DefaultView
                End If
                If PersErg2IsNeeded Then
                    inhaltM = MDS.get_DataTable("PersErg2").DefaultView
                End If
                If PersDynIsNeeded Then
                    inhaltE = MDS.get_DataTable("PersDyn").DefaultView
                End If
                If mandantIsNeeded Then
                    inhaltB = MDS.get_DataTable("Mandant").DefaultView
                End If
                If PersTZIsNeeded Then
                    inhaltP = MDS.get_DataTable("PersTZ").DefaultView
                End If
                If PersJubIsNeeded Then
                    inhaltT = MDS.get_DataTable("PersJub").DefaultView
                End If

                ' The progress bar counts persons.
                objStreamWriter.WriteLine("[Data]")
                progressBar.Maximum = perstab.Rows.Count
                progressBar.Value = 0
                progressBar.Visible = True
                For Each dr In perstab.Rows
                    progressBar.Value += 1
                    Application.DoEvents()
                    persid = CType(dr("id"), Int64)
                    ' The filters select the current person's rows; for PersErg, PersErg2 and
                    ' PersDyn only the first match is exported.
                    If PersErgIsNeeded AndAlso inhaltA IsNot Nothing Then inhaltA.RowFilter = "Persid=" & persid
                    If PersErg2IsNeeded AndAlso inhaltM IsNot Nothing Then inhaltM.RowFilter = "Persid=" & persid
                    If PersDynIsNeeded AndAlso inhaltE IsNot Nothing Then inhaltE.RowFilter = "Persid=" & persid
                    If PersJubIsNeeded AndAlso inhaltT IsNot Nothing Then inhaltT.RowFilter = "Persid=" & persid
                    ' The Mandant view is filtered by the person's mid; a NULL mid uses "id IS
                    ' NULL", which leaves the Mandant fields empty.
                    If mandantIsNeeded AndAlso inhaltB IsNot Nothing Then inhaltB.RowFilter = If(IsDBNull(dr("mid")), "id IS NULL", "id=" & dr("mid"))
                    datensatz = ""
                    For ColCount = 1 To fieldNames.Count
                        inhalt = ""
                        ' The table of each field decides where its value comes from; a field
                        ' whose table has no case stays empty.
                        Select Case tableName(CStr(fieldNames(ColCount))).ToString
                            Case "Person"
                                inhalt = dr(CStr(fieldNames(ColCount))) & ""
                            Case "PersErg"
                                If inhaltA IsNot Nothing Then
                                    If inhaltA.Count > 0 Then
                                        inhalt = inhaltA(0)(CStr(fieldNames(ColCount))) & ""
                                    End If
                                End If
                            Case "PersErg2"
                                If inhaltM IsNot Nothing Then
                                    If inhaltM.Count > 0 Then
                                        inhalt = inhaltM(0)(CStr(fieldNames(ColCount))) & ""
                                    End If
                                End If
                            Case "PersDyn"
                                If inhaltE IsNot Nothing Then
                                    If inhaltE.Count > 0 Then
                                        inhalt = inhaltE(0)(CStr(fieldNames(ColCount))) & ""
                                    End If
                                End If
                            Case "Mandant"
                                If inhaltB IsNot Nothing AndAlso inhaltB.Count > 0 Then
                                    inhalt = inhaltB(0)(CStr(fieldNames(ColCount))) & ""
                                End If
                            Case "PersTZ"
                                inhalt = ""
                                If inhaltP Is Nothing Then Exit Select
                                ' All part-time rows of the person are joined into groups
                                ' "(Jahr|Faktor)", e.g. "(2020|1)(2021|1)"; doImport splits this
                                ' back at ")" and "|".
                                inhaltP.RowFilter = "Persid=" & persid
                                For j = 0 To inhaltP.Count - 1
                                    inhalt &= "(" & inhaltP(j)("Jahr") & "|" & inhaltP(j)("Faktor") & ")"
                                Next
                            Case "PersJub"
                                inhalt = ""
                                If inhaltT Is Nothing Then Exit Select
                                ' Jubilee rows are written the same way, as "(Jahr|Betrag|Zins)"
                                ' groups.
                                inhaltT.RowFilter = "Persid=" & persid
                                For j = 0 To inhaltT.Count - 1
                                    inhalt &= "(" & inhaltT(j)("Jahr") & "|" & inhaltT(j)("Betrag") & "|" & inhaltT(j)("Zins") & ")"
                                Next
                        End Select

                        ' Zeilenumbrüchen durch Leerzeichen ersetzen -> geht sonst in der Textdatei schief
                        inhalt = Replace(inhalt, vbCrLf, " ")
                        ' A line break inside a value would split the record across lines, so it
                        ' becomes a space.
                        inhalt = Replace(inhalt, vbLf, " ")
                        inhalt = Replace(inhalt, vbCr, " ")
                        Try
                            ' The delimiter inside a value would shift all later columns, so it
                            ' also becomes a space.
                            inhalt = Replace(inhalt, privDelim, " ")
                        Catch ex As Exception
                        End Try

                        datensatz &= inhalt & privDelim
                    Next

                    objStreamWriter.WriteLine(datensatz)
                    Application.DoEvents()
                    ' glob_break, set by IEStop during the DoEvents calls above, ends the loop;
                    ' the lines written so far stay in the file.
                    If glob_break Then Exit For
                Next 'For Each
                objStreamWriter.Flush()
                objStreamWriter.Close()
            End Using
            show_msg("Export erfolgreich durchgeführt.", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox("Fehler beim Exportieren: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information)
        Finally
            ' Also set on normal completion, so a later click on Stop goes back instead of
            ' flagging a break.
            glob_break = True
            If Not GlobalVars.hpr5Conn.isClosed Then GlobalVars.hpr5Conn.CloseConn()
            progressBar.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when a test file can be written and deleted in the folder; otherwise it shows a
    ''' message and returns False, and doExport stops without writing.
    ''' </summary>
    Private Function canWriteDir(ByVal directoryName As String) As Boolean
        Try
            Dim testFile As String = Path.Combine(directoryName, Guid.NewGuid.ToString("N") & ".tmp")
            Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(testFile, "test", False)
            Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(testFile)
            Return True
        Catch ex As Exception
            MsgBox("Verzeichnis nicht schreibbar!")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Import core. It reads the file, loads all persons, and for each data line validates it,
    ''' finds or creates the person and its PersErg, PersErg2 and PersDyn rows, writes the fields
    ''' and saves per person. Messages go to the log; rejected lines are collected in
    ''' errorInProtokoll and written to a new file in the same format for a rerun.
    ''' </summary>
    Private Sub doImport(ByVal textFileName As String, ByVal privDelim As String)
        Dim ausgabeDatei As String = ""
        If MessageBox.Show("Sind Sie sicher, dass Sie importieren wollen?", "Importieren?", MessageBoxButtons.YesNo) = DialogResult.No Then
            Exit Sub
        End If
        Dim inhalt As String
        Dim fNames As Collection
        Dim strAryIn() As String
        Dim persTab As DataTable = Nothing
        Dim ersgTab As DataTable = Nothing
        Dim ersg2Tab As DataTable = Nothing
        Dim dynTab As DataTable = Nothing
        Dim tzTab As DataTable = Nothing
        Dim jubTab As DataTable = Nothing
        Dim drPerson, drJub, drTZ, drDyn, drErg, drErg2 As DataRow
        Dim i, z, c As Int32
        Dim lfdNr As Int64
        Dim persMid As Int64
        Dim errorInProtokoll As String = ""
        Dim dirTemp As String
        Dim MDS As clsMultiDS
        Dim MDSImported As Collection
        glob_break = False
        Try 'Import
            Dim arr() As String
            ' This must run before openMdsAndFillCollections: it sets metaData and the key
            ' positions and checks the grid rows that match the header, which
            ' openMdsAndFillCollections then reads; the empty filter loads all persons for
            ' matching.
            fNames = ReadFileFields(textFileName, privDelim)
            If fNames Is Nothing Then Exit Sub 'Sub Import
            MDS = openMdsAndFillCollections("")
            If MDS Is Nothing Then Exit Sub 'Sub Import
            dirTemp = System.IO.Path.GetTempPath
            ' The log is appended to, so earlier runs stay in it.
            Using objStreamWriterTest As New StreamWriter(logLib & "\HPRimportLog.txt", True, System.Text.Encoding.Default)
                objStreamWriterTest.WriteLine("*************** NEU IMPORT LOG ***************")
                objStreamWriterTest.WriteLine(Now)
                objStreamWriterTest.WriteLine("Neu Import. HPR " & PrAllg.getRelease)
                objStreamWriterTest.WriteLine("Log-Datei: " & vbTab & logLib & "\HPRimportLog.txt")
                objStreamWriterTest.WriteLine("Datenbank: " & vbTab & GlobalVars.DATA_MDB)
                objStreamWriterTest.WriteLine("Text-Datei: " & vbTab & textFileName)
                persTab = MDS.get_DataTable("Person")
                If PersDynIsNeeded Then dynTab = MDS.get_DataTable("PersDyn")
                If PersErgIsNeeded Then ersgTab = MDS.get_DataTable("PersErg")
                If PersErg2IsNeeded Then ersg2Tab = MDS.get_DataTable("PersErg2")
                If PersTZIsNeeded Then tzTab = MDS.get_DataTable("PersTZ")
                If PersJubIsNeeded Then jubTab = MDS.get_DataTable("PersJub")

                progressBar.Maximum = fNames.Count
                progressBar.Visible = True
                MDSImported = New Collection
                i = 0
                ' fNames holds the data lines returned by ReadFileFields, not field names.
                For Each Zeile In fNames
                    i += 1
                    progressBar.Value = i
                    Application.DoEvents()
                    If glob_break Then Exit For
                    inhalt = Zeile.ToString
                    If inhalt.Trim.Length = 0 Then
                        Continue For
                    End If
                    ' CChar keeps only the first character of the delimiter, so a delimiter of
                    ' several characters splits at its first character.
                    strAryIn = inhalt.Split(CChar(privDelim))
                    ' -1 marks a line without a person row; all field writing below is then
                    ' skipped.
                    lfdNr = -1
                    ' A line that fails validation is collected for the error file and not
                    ' imported; plausiDatenTypen has logged the reasons.
                    If Not plausiDatenTypen(strAryIn, objStreamWriterTest) Then
                        errorInProtokoll &= vbCrLf & inhalt
                        Continue For
                    End If

                    If tableName.Contains("PersNr") Then
                        ' A line with an empty PersNr is skipped without being collected, since
                        ' lfdNr stays -1.
                        If strAryIn(posPersNr).Length > 0 Then
                            drPerson = getPersonRow(strAryIn(posPersNr), strAryIn(posMitglied), objStreamWriterTest, MDSImported, MDS)
                            If drPerson IsNot Nothing Then
                                lfdNr = CType(drPerson("id"), Int64)
                                ' An existing PersErg, PersErg2 or PersDyn row of the person is
                                ' reused; otherwise a new one is added with Persid set, so the
                                ' fields below have a row to go to.
                                If PersErgIsNeeded Then
                                    drErg = getRow("PersErg", "PersId", lfdNr, MDS)
                                    If drErg Is Nothing Then
                                        drErg = ersgTab.NewRow
                                        drErg("Persid") = lfdNr
                                        ersgTab.Rows.Add(drErg)
                                    End If
                                End If
                                If PersErg2IsNeeded Then
                                    drErg2 = getRow("PersErg2", "PersId", lfdNr, MDS)
                                    If drErg2 Is Nothing Then
                                        drErg2 = ersg2Tab.NewRow
                                        drErg2("Persid") = lfdNr
                                        ersg2Tab.Rows.Add(drErg2)
                                    End If
                                End If
                                If PersDynIsNeeded Then
                                    drDyn = getRow("PersDyn", "PersId", lfdNr, MDS)
                                    If drDyn Is Nothing Then
                                        drDyn = dynTab.NewRow
                                        drDyn("Persid") = lfdNr
                                        dynTab.Rows.Add(drDyn)
                                    End If
                                End If
                            Else
                                ' getPersonRow rejected the line because the mandant was missing,
                                ' the key was doubled or the person was missing; the reason is in
                                ' the log.
                                errorInProtokoll &= vbCrLf & inhalt
                            End If
                        End If
                    End If
                    If lfdNr > -1 Then
                        drPerson("AendDatum") = Now
                        For z = 0 To UBound(strAryIn)
                            ' Columns beyond the header are ignored.
                            If z = metaData.Length Then Exit For
                            If metaData(z).Length > 0 Then
                                If tableName.Contains(CStr(metaData(z))) Then
                                    Select Case tableName(CStr(metaData(z)))
                                        Case "Person"
                                            Select Case metaData(z)
                                                ' Status and Datum from the file are ignored, since
                                                ' getPersonRow has already set them.
                                                Case "Status"
                                                Case "Datum"
                                                Case "Geschlecht"
                                                    ' Sex values are normalized ignoring case, and
                                                    ' unrecognised values leave the field unchanged; the
                                                    ' StartsWith/EndsWith test also maps spellings such
                                                    ' as "MAENNLICH".
                                                    Select Case strAryIn(z).ToUpper
                                                        Case "männlich".ToUpper
                                                            drPerson("Geschlecht") = "männlich"
                                                        Case "weiblich".ToUpper
                                                            drPerson("Geschlecht") = "weiblich"
                                                    End Select
                                                    If strAryIn(z).ToUpper.StartsWith("M") And strAryIn(z).ToUpper.EndsWith("NNLICH") Then
                                                        drPerson("Geschlecht") = "männlich"
                                                    End If
                                                Case Else ' alle Felder, die zur Tabelle Person gehören
                                                    drPerson(metaData(z)) = screenToDb(strAryIn(z))
                                            End Select
                                        Case "PersErg"
                                            drErg(metaData(z)) = screenToDb(strAryIn(z))
                                        Case "PersDyn"
                                            drDyn(metaData(z)) = screenToDb(strAryIn(z))
                                        ' Mandant fields are not written; the Mitglied value only
                                        ' served to find the mandant.
                                        Case "Mandant"
                                        Case "PersJub"
                                            ' The person's jubilee rows are deleted directly in
                                            ' the database and rebuilt from the groups:
                                            ' "(2020|500|3)(2025|800|)" splits at ")" into
                                            ' "(2020|500|3", "(2025|800|" and "", giving Jahr
                                            ' 2020, Betrag 500, Zins 3 and Jahr 2025, Betrag 800
                                            ' with a NULL Zins; the empty piece is skipped.
                                            hpr5Conn.CallSQL("Delete from PersJub where PersId = " & lfdNr, True, False)
                                            arr = strAryIn(z).Split(CChar(")"))
                                            For c = 0 To arr.Length - 1
                                                If arr(c).Length > 0 Then
                                                    Dim jub() = arr(c).Split(CChar("|"))
                                                    drJub = jubTab.NewRow
                                                    drJub("Persid") = lfdNr
                                                    ' Substring(1) drops the opening parenthesis.
                                                    drJub("Jahr") = jub(0).Substring(1)
                                                    drJub("Betrag") = jub(1)
                                                    If IsNumeric(jub(2)) Then
                                                        drJub("Zins") = jub(2)
                                                    Else
                                                        drJub("Zins") = DBNull.Value
                                                    End If
                                                    jubTab.Rows.Add(drJub)
                                                End If
                                            Next
                                        Case "PersTZ"
                                            ' Part-time rows are replaced the same way from
                                            ' "(Jahr|Faktor)" groups.
                                            hpr5Conn.CallSQL("Delete from PersTZ where PersId = " & lfdNr, True, False)
                                            arr = strAryIn(z).Split(CChar(")"))
                                            For c = 0 To arr.Length - 1
                                                If arr(c).Length > 0 Then
                                                    Dim TZ() = arr(c).Split(CChar("|"))
                                                    drTZ = tzTab.NewRow
                                                    drTZ("Persid") = lfdNr
                                                    drTZ("Jahr") = TZ(0).Substring(1)
                                                    drTZ("Faktor") = TZ(1)
                                                    tzTab.Rows.Add(drTZ)
                                                End If
                                            Next
                                        Case Else
                                            objStreamWriterTest.WriteLine("  Fehler: Tabelle für Feld " & CStr(metaData(z)) & " nicht gefunden.")
                                    End Select
                                End If
                            End If
                        Next

                        ' A person still without a PersNr gets a generated one.
                        If drPerson("PersNr").ToString.Length = 0 Then
                            drPerson("PersNr") = get_new_persnr(persMid, True)
                        End If

                        ' The conversion runs only when its combo is shown and set to
                        ' constIEUmsKVBW, and only when PersDyn is loaded.
                        If cmbIEUmsetzung.Visible Then
                            Select Case cmbIEUmsetzung.Text
                                Case constIEUmsKVBW
                                    If PersDynIsNeeded AndAlso IsDate(drPerson("gebdat")) Then
                                        Dim gebDat = CType(drPerson("gebdat"), Date).Year
                                        ' txtIeGebJahr holds the first birth year that is
                                        ' converted.
                                        If gebDat >= CDbl(txtIeGebJahr.Text) Then
                                            Select Case CStr(drPerson("personengruppe") & "").ToString.ToUpper
                                                ' Only active and formerly active persons are
                                                ' changed.
                                                Case "Aktive(r)".ToUpper, "ehem. Aktive(r)".ToUpper
                                                    '  Altersrente Begin löschen
                                                    drPerson("renteab") = DBNull.Value
                                                    '   IrWert=100%
                                                    drDyn("irwert") = "100"
                                                    drDyn("irwertart") = "%"
                                                    '   IrAbgekürzt= nein
                                                    drDyn("IrAbgekuerzt") = False
                                                    '   ab 1962 arwert = arwert * 0,928 u HrAlter = 60
                                                    '   ab 1953 arwert = arwert * 0,964 u HrAlter = 65
                                                    '   vor 1953 HrAlter = 60
                                                    If gebDat >= 1962 Then
                                                        ' Example: birth year 1965 and arwert 1000 give
                                                        ' arwert 1000 * 0.928 = 928 and hrwert 60; 1955
                                                        ' gives 964 and 65; earlier years only set hrwert to
                                                        ' 60.
                                                        drDyn("arwert") = runden(CSng(drDyn("arwert")), 2) * 0.928
                                                        drDyn("hrwert") = 60
                                                    ElseIf gebDat >= 1953 Then
                                                        drDyn("arwert") = runden(CSng(drDyn("arwert")), 2) * 0.964
                                                        drDyn("hrwert") = 65
                                                    Else
                                                        drDyn("hrwert") = 60
                                                    End If
                                            End Select
                                        End If
                                    End If
                            End Select
                        End If

                        Try
                            ' Person is saved first; if that fails, the line is logged and
                            ' collected, and the dependent tables are not saved for it.
                            MDS.Update("Person")
                        Catch ex As Exception
                            errorInProtokoll &= vbCrLf & inhalt
                            objStreamWriterTest.WriteLine("SATZ PK: PersNr = " & strAryIn(posPersNr) & " Mitglied = " & strAryIn(posMitglied).ToString)

                            objStreamWriterTest.WriteLine("   Fehler: Person konnte nicht gespeichert werden: " & ex.Message)
                            Continue For
                        End Try
                        Try
                            ' Errors here are logged with the note that the person itself was
                            ' stored.
                            If PersDynIsNeeded Then MDS.Update("PersDyn")
                            If PersErgIsNeeded Then MDS.Update("PersErg")
                            If PersErg2IsNeeded Then MDS.Update("PersErg2")
                            If PersTZIsNeeded Then MDS.Update("PersTZ")
                            If PersJubIsNeeded Then MDS.Update("Persjub")
                        Catch ex As Exception
                            objStreamWriterTest.WriteLine("SATZ PK: PersNr = " & strAryIn(posPersNr) & " Mitglied = " & strAryIn(posMitglied).ToString)
                            objStreamWriterTest.WriteLine("  Fehler: " & ex.Message)
                            objStreamWriterTest.WriteLine("  Person wurde angelegt!")
                        End Try
                    End If
                Next
                ' The error file name drops the extension and a trailing "_<digit>", then takes
                ' the first free suffix from "_1" to "_100", e.g. "daten_1.txt" leads to
                ' "daten_2.txt" while "daten_1.txt" still exists.
                If errorInProtokoll.Length > 0 Then
                    If textFileName.IndexOf(".") > -1 Then
                        ausgabeDatei = textFileName.Substring(0, textFileName.LastIndexOf("."))
                    Else
                        ausgabeDatei = textFileName
                    End If
                    If IsNumeric(ausgabeDatei.Substring(ausgabeDatei.Length - 1)) AndAlso ausgabeDatei.LastIndexOf("_") = ausgabeDatei.Length - 2 Then
                        ausgabeDatei = ausgabeDatei.Substring(0, ausgabeDatei.Length - 2)
                    End If
                    For i = 1 To 100
                        If Dir(ausgabeDatei & "_" & i & ".txt") = "" Then
                            ausgabeDatei &= "_" & i & ".txt"
                            Exit For
                        End If
                    Next
                    ' After the loop i is 101 when all 100 names are taken; a timestamp suffix is
                    ' used then.
                    If i > 100 Then
                        ausgabeDatei &= "_" & Now.ToString("yyyyMMddHHmmss") & ".txt"
                    End If
                    objStreamWriterTest.WriteLine("Bitte korigieren Sie die Fehler in der Datei '" & ausgabeDatei & "' und nehmen diese auch zum erneuten Importlauf")
                End If
                objStreamWriterTest.Close()
            End Using
            If errorInProtokoll.Length > 0 Then
                ' Same layout as an export, with metaData as the header, so the file can be
                ' imported directly; Substring(2) drops the leading line break.
                Using objStreamWriter As New StreamWriter(ausgabeDatei, True, System.Text.Encoding.Default)
                    objStreamWriter.WriteLine("[Metadata]")
                    objStreamWriter.WriteLine(Join(metaData, privDelim))
                    objStreamWriter.WriteLine("[Data]")
                    objStreamWriter.WriteLine(errorInProtokoll.Substring(2))
                End Using
                show_msg("Import nicht erfolgreich durchgeführt. Die Protokolldatei wird geöffnet.", MsgBoxStyle.Information)
                viewLog(logLib & "\HPRimportLog.txt")
                txtTextDatei.Text = ausgabeDatei
                ' Red is set after the text because TextChanged has just turned it black and
                ' reread the file's header into the grid.
                txtTextDatei.ForeColor = Color.Red
            Else
                If glob_break Then
                    show_msg("Abbgebrochen. Import ohne Fehler.", MsgBoxStyle.Information)
                Else
                    show_msg("Import erfolgreich durchgeführt.", MsgBoxStyle.Information)
                End If
                txtTextDatei.ForeColor = Color.Black
            End If
        Catch ex As Exception
            ' Any failure not handled inside the loop is appended to the log.
            Using objStreamWriter As New System.IO.StreamWriter(logLib & "\HPRimportLog.txt", True, System.Text.Encoding.Default)
                objStreamWriter.WriteLine("Fehler: " & ex.Message)
            End Using
        Finally
            ' glob_break True marks the run as finished for IEStop.
            glob_break = True
            If Not GlobalVars.hpr5Conn.isClosed Then GlobalVars.hpr5Conn.CloseConn()
            MDS = Nothing
        End Try
        progressBar.Visible = False
        ' After any import the log exists, which enables toolProtokoll on the next call of
        ' berechtigung.
        protokollVorhanden = True
    End Sub


    ''' <summary>
    ''' Checks or clears all visible rows; hidden rows are always cleared, and PersNr and Mitglied
    ''' are always checked.
    ''' </summary>
    Private Sub chkIEAlle_CheckedChanged(sender As Object, e As EventArgs) Handles chkIEAlle.CheckedChanged
        grdFelder.EndEdit()
        For Each mRow As DataGridViewRow In grdFelder.Rows
            If mRow.Cells(2).Value = "PersNr" Or mRow.Cells(2).Value = "Mitglied" Then
                mRow.Cells(0).Value = True
            Else
                If mRow.Visible Then
                    mRow.Cells(0).Value = chkIEAlle.Checked
                Else
                    mRow.Cells(0).Value = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Import entry point with the same structure as do_export; the mandant panel is refreshed
    ''' afterwards because the import may have created mandants.
    ''' </summary>
    Private Sub do_import()
        Dim privTablDelimiter As String
        Try
            btnIEExport.Enabled = False
            btnIEImport.Enabled = False
            optExport = False
            optImport = True
            If Not plausi() Then Exit Sub

            globFrmBestand.ScreenWait(True, "")
            If optTAB.Checked Then
                privTablDelimiter = vbTab
            Else
                privTablDelimiter = txtTrennzeichen.Text.Trim
            End If
            doImport(txtTextDatei.Text, privTablDelimiter)
            globFrmBestand.refreshPnlMandant(-1)
        Catch ex As Exception
            show_msg("Fehler beim Importieren" & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            globFrmBestand.ScreenWait(False, "")
            berechtigung()
            btnIEExport.Enabled = True
            btnIEImport.Enabled = True
            closeIE()
        End Try
    End Sub

    Private Sub toolImport_Click(sender As Object, e As EventArgs) Handles toolImport.Click
        do_import()
    End Sub

    ''' <summary>
    ''' Replaces German umlauts and ß with RTF hex escapes; ReplaceFromSpecialRTFChars is its exact
    ''' inverse and is applied to the lines read by ReadFileFields.
    ''' </summary>
    Public Function ReplaceToSpecialRTFChars(ByVal RTF As String) As String
        Dim Buffer As String = RTF
        Buffer = Replace(Buffer, "ä", "\'e4")
        Buffer = Replace(Buffer, "ö", "\'f6")
        Buffer = Replace(Buffer, "ü", "\'fc")
        Buffer = Replace(Buffer, "ß", "\'df")
        Buffer = Replace(Buffer, "Ä", "\'c4")
        Buffer = Replace(Buffer, "Ö", "\'d6")
        Buffer = Replace(Buffer, "Ü", "\'dc")
        ReplaceToSpecialRTFChars = Buffer
    End Function

    Public Function ReplaceFromSpecialRTFChars(ByVal RTF As String) As String
        Dim Buffer As String = RTF
        Buffer = Replace(Buffer, "\'e4", "ä")
        Buffer = Replace(Buffer, "\'f6", "ö")
        Buffer = Replace(Buffer, "\'fc", "ü")
        Buffer = Replace(Buffer, "\'df", "ß")
        Buffer = Replace(Buffer, "\'c4", "Ä")
        Buffer = Replace(Buffer, "\'d6", "Ö")
        Buffer = Replace(Buffer, "\'dc", "Ü")
        ReplaceFromSpecialRTFChars = Buffer
    End Function

    ''' <summary>
    ''' Reads an import file and returns its non-empty data lines. If the first line contains
    ''' "[Metadata]", the next line is the header and sets metaData, the key positions and the grid
    ''' checks. Otherwise the checked grid rows in Nr order define the columns, and the first line
    ''' is already data. After a message it returns Nothing on a read error, a doubled header field
    ''' or a missing Mitglied.
    ''' </summary>
    Private Function ReadFileFields(ByVal Source As String, ByVal privDelim As String) As Collection
        Dim i As Int64
        Dim s As String = ""
        Dim line As String = ""
        Dim lines As Collection
        Dim dataTypes As String = ""

        Try
            Using myStreamReader As New StreamReader(Source, System.Text.Encoding.Default)
                'Zeile einlesen
                While Not myStreamReader.EndOfStream And s.Length = 0
                    ' Leading empty lines are skipped, and the first non-empty line is kept in s.
                    s = ReplaceFromSpecialRTFChars(myStreamReader.ReadLine)
                End While

                ' Nach einer Kopfzeile suchen, erkennbar an "[" am Anfang der Zeile

                Dim searchMetaData As Boolean
                ' The marker is found anywhere in the line, ignoring case.
                If s.ToUpper.IndexOf("[METADATA]") > -1 Then
                    searchMetaData = True
                Else
                    searchMetaData = False
                End If

                'Wird die Kopfdaten gesucht, dann kann jetzt die Liste im Grid gefüllt werden
                If searchMetaData Then
                    ' wenn Datei mit Metadata also aus dem Programm erzeugt 
                    metaData = myStreamReader.ReadLine.Split(CChar(privDelim))
                    ' The header is split by the same single character as the data lines.
                    fieldNames = New Collection
                    For i = 0 To UBound(metaData)
                        If metaData(i).Trim.Length > 0 Then
                            ' Doubled header names are rejected because values are keyed by name.
                            If fieldNames.Contains(metaData(i)) Then
                                MsgBox("Das Feld '" & metaData(i) & "' ist zweimal in der Datei vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                                Return Nothing
                            End If
                            fieldNames.Add(metaData(i), metaData(i))
                            ' A column named Gruppe is accepted in place of Mitglied as the
                            ' mandant key.
                            If metaData(i) = "Mitglied" Or metaData(i) = "Gruppe" Then
                                posMitglied = CInt(i)
                            End If
                            If metaData(i) = "PersNr" Then
                                posPersNr = CInt(i)
                            End If
                        End If
                    Next
                    ' nun wird geprüft ob alle Felder, die in der Datei sind auch im Grid ausgewählt sind

                    If Not fieldNames.Contains("Mitglied") AndAlso Not fieldNames.Contains("Gruppe") Then
                        show_msg("Das Feld 'Mitglied' muß vorhanden sein um die Person einen Mandanten zuordnen zu können!", MsgBoxStyle.Exclamation)
                        Return Nothing
                    End If

                    ' Grid rows are checked exactly when their field is in the header, and matched
                    ' names are removed from fieldNames.
                    For i = 0 To grdFelder.Rows.Count - 1
                        If grdFelder.Rows(CInt(i)).Cells(2).Value & "" <> "" Then
                            If fieldNames.Contains(grdFelder.Rows(CInt(i)).Cells(2).Value) Then
                                grdFelder.Rows(CInt(i)).Cells(0).Value = True
                                fieldNames.Remove(grdFelder.Rows(CInt(i)).Cells(2).Value)
                            Else
                                grdFelder.Rows(CInt(i)).Cells(0).Value = False
                            End If
                        End If
                    Next
                    ' The first read consumes the line after the header, which is the "[Data]"
                    ' marker in exported files, and the second read gives the first data line.
                    s = myStreamReader.ReadLine
                    s = myStreamReader.ReadLine
                Else ' (MetaData overrules settings from table layout)
                    ' Without a header the grid defines the layout: its rows are sorted by Nr, and
                    ' the checked ones in that order give the columns and the positions of
                    ' Mitglied and PersNr.
                    sortNr()
                    Application.DoEvents()
                    Dim checkedPos As Int32 = 0
                    For i = 0 To grdFelder.Rows.Count - 1
                        If grdFelder.Rows(CInt(i)).Cells(0).Value Then
                            dataTypes = dataTypes & privDelim & grdFelder.Rows(CInt(i)).Cells(2).Value
                            If grdFelder.Rows(CInt(i)).Cells(2).Value = "Mitglied" Then posMitglied = checkedPos
                            If grdFelder.Rows(CInt(i)).Cells(2).Value = "PersNr" Then posPersNr = checkedPos
                            checkedPos += 1
                        End If
                    Next
                    ' A field list shorter than 17 characters ends the read with a message.
                    If dataTypes.Length < 17 Then
                        show_msg("Es wurde keine Metadaten in der Textdatei gefunden. Bitte wählen Sie die entsprechenden Felder in der Tabelle aus", MsgBoxStyle.Information)
                        Return Nothing
                    End If
                    ' Substring(1) removes the leading delimiter.
                    metaData = dataTypes.Substring(1).Split(CChar(privDelim))
                End If

                'Jetzt sind alle Metadaten erfasst
                lines = New Collection
                ' Each line read is added on the next pass of the loop.
                Do
                    If s.Length > 0 Then
                        lines.Add(ReplaceFromSpecialRTFChars(s))
                    End If

                    s = myStreamReader.ReadLine
                    ' Hier könnte zur Sicherheit geprüft werden, ob die
                    ' Datei nicht zu groß ist.
                    ' Größer als 1 MB sollte die Datei nicht werden
                Loop Until myStreamReader.EndOfStream
                ' The loop ends right after reading the last line, so that line is added here.
                If s IsNot Nothing AndAlso s.Length > 0 Then lines.Add(s)
            End Using
        Catch ex As Exception
            show_msg("Fehler beim Öffnen der Importdatei: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
            Return Nothing
        End Try
        Return lines
    End Function

    ''' <summary>
    ''' Creates a mandant whose name equals its Mitglied. The id is read back from the database as
    ''' the highest id with that Mitglied and put into the new row, where getMandantId finds it for
    ''' the next lines; -1 if the in-memory table does not hold exactly one such row.
    ''' </summary>
    Friend Function createMandant(ByVal mitglied As String, mds As clsMultiDS) As Int64
        Dim dr As DataRow
        dr = mds.get_DataTable("Mandant").NewRow
        dr("Mitglied") = mitglied
        dr("MandantName") = mitglied
        mds.get_DataTable("Mandant").Rows.Add(dr)
        mds.Update("Mandant")
        Dim dv As DataView = mds.get_DataTable("Mandant").DefaultView
        dv.RowFilter = "Mitglied='" & mitglied.Replace("'", "''") & "'"
        If dv.Count = 1 Then
            dr("ID") = hpr5Conn.CallSQL("SELECT top 1 id from Mandant where Mitglied='" & mitglied.Replace("'", "''") & "' order by id desc", True, False)
            Return CType(dr("ID"), Int64)
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Returns the Person row for PersNr within the mandant named by mitglied, and creates the
    ''' mandant and the person when the checkboxes allow it. When creation is not allowed or the key
    ''' is doubled, it logs the reason and returns Nothing. cImportedKeys holds the keys of persons
    ''' created during this run.
    ''' </summary>
    Private Function getPersonRow(ByVal PersNr As String, ByVal mitglied As String, ByVal streamer As StreamWriter, ByVal cImportedKeys As Collection, ByVal mds As clsMultiDS) As DataRow
        Dim dR As DataRow
        Dim dt As DataTable
        Dim MID As Int64 = getMandantId(mitglied, mds)
        Dim dv As DataView
        Dim key As String
        If MID = -1 And Not chkIEMandantenAnlegen.Checked Then
            streamer.WriteLine("Fehler: Mandant = " & mitglied & " nicht gefunden")
            Return Nothing
        End If
        If MID = -1 Then
            MID = createMandant(mitglied, mds)
        End If
        ' The key joins the mandant id and the personnel number, e.g. MID 12 and PersNr "345" give
        ' "i12|345".
        key = "i" & MID & "|" & PersNr
        ' A person created earlier in this run with the same key rejects the line; existing
        ' persons are not recorded, so several lines may update the same existing person.
        If cImportedKeys.Contains(key) Then
            streamer.WriteLine("Fehler:PersNr = " & PersNr & " für Mandant " & mitglied & " wurde doppelt vergeben")
            Return Nothing
        End If

        dv = mds.get_DataTable("Person").DefaultView
        ' The filter runs on the in-memory Person table, which doImport loaded with all persons
        ' and which also holds the persons added during this run.
        dv.RowFilter = "MID=" & MID & " And  PersNr='" & PersNr.Replace("'", "''") & "'"

        ' Exactly one match counts as found; no match or several matches lead to creation or
        ' rejection.
        If dv.Count = 1 Then
            streamer.WriteLine("SATZ Änderung: PersNr = " & PersNr & " Mitglied = " & mitglied)
            dR = dv(0).Row
            dR("Status") = "Geändert"
            dR("Datum") = Now
            Return dR
        Else
            If Not chkIEPersonenAnlegen.Checked Then
                streamer.WriteLine("SATZ FEHLT: PersNr = " & PersNr & " Mitglied = " & mitglied)
                Return Nothing
            Else
                streamer.WriteLine("SATZ Neu: PersNr = " & PersNr & " Mitglied = " & mitglied)
                key = "i" & MID & "|" & PersNr
                If cImportedKeys.Contains(key) Then
                    streamer.WriteLine("Fehler:PersNr = " & PersNr & " für Mandant " & mitglied & " wurde doppelt vergeben")
                    Return Nothing
                End If
                ' The key is recorded so that a second line for the same new person is rejected.
                cImportedKeys.Add("", key)
                cImportedKeys.Add("")
                dt = mds.get_DataTable("Person")
                dR = dt.NewRow
                dt.Rows.Add(dR)
                ' The id is set now because dependent rows use it as Persid before the person is
                ' saved.
                dR("id") = mds.GetNextSequence("Person", True)
                dR("Status") = "Importiert"
                dR("Datum") = Now
                dR("mid") = MID
            End If
        End If
        Return dR
    End Function

    ''' <summary>
    ''' Returns the single row whose key field equals the value in the in-memory table; no match or
    ''' several give Nothing, and doImport then adds a new row.
    ''' </summary>
    Private Function getRow(table As String, suchFeldName As String, suchFeldInhalt As Int64, mds As clsMultiDS) As DataRow
        Dim dv As DataView = mds.get_DataTable(table).DefaultView
        dv.RowFilter = suchFeldName & "=" & CStr(suchFeldInhalt)
        If dv.Count = 1 Then Return dv(0).Row
        Return Nothing
    End Function

    ''' <summary>
    ''' Validates one split import line against datenTypen and fixed value lists and normalizes some
    ''' values in record in place. On failure it returns False, and Finally writes the reasons to
    ''' the log together with the PersNr and Mitglied of the line. Exceptions are swallowed, and the
    ''' result reached so far is returned.
    ''' </summary>
    Private Function plausiDatenTypen(record() As String, objStreamWriter As StreamWriter) As Boolean
        Dim val As Object
        Dim success As Boolean = True
        Dim dt As String
        Dim myMsg As String = ""
        Dim i, j As Int32
        Dim fName, content As String
        Dim TZSplit(), TZ() As String
        Try
            For i = 0 To UBound(record)
                If i >= metaData.Length Then Exit For
                fName = metaData(i)
                content = record(i).Trim
                If fName.Length <= 0 Then Continue For
                Select Case fName.ToLower
                    ' PersNr and Mitglied must not be empty.
                    Case "persnr", "mitglied"
                        If content = "" Then success = False
                End Select
                If datenTypen.Contains(fName) Then
                    dt = CStr(datenTypen(fName) & "")
                    If dt.Length > 0 Then
                        ' Empty values pass the type check.
                        If content.Length = 0 Then Continue For
                        Try
                            Select Case dt
                                Case "Boolean"
                                    ' Yes/no words become true/false, e.g. "Ja" becomes "true";
                                    ' the normalized text is stored back so the import writes it.
                                    content = content.ToLower.Replace("ja", "true")
                                    content = content.ToLower.Replace("nein", "false")
                                    content = content.ToLower.Replace("wahr", "true")
                                    content = content.ToLower.Replace("falsch", "false")
                                    record(i) = content
                                    val = CBool(content)
                                Case "Integer"
                                    val = CInt(content)
                                Case "Single", "Double"
                                    val = CSng(content)
                                Case "Date"
                                    ' Dates must have exactly 10 characters, e.g. "01.02.1960";
                                    ' Exit Try skips the Continue For below and so reaches the
                                    ' error message.
                                    If content.Length <> 10 Then Exit Try
                                    val = CDate(content)
                            End Select
                            ' A value that converts moves on to the next field at once, so the
                            ' value-list checks below apply only to fields without a data type.
                            Continue For
                        Catch
                        End Try
                        Select Case dt
                            Case "Boolean"
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte 'Ja' oder 'Nein' beinhalten."
                            Case "Integer"
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur ganze Zahlenwerte beinhalten."
                            Case "Single", "Double"
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur Zahlenwerte beinhalten."
                            Case "Date"
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur Datumswerte beinhalten."
                        End Select
                        success = False
                    End If
                End If
                Select Case fName
                    Case "Teilzeit"
                        If content.Length = 0 Then Continue For
                        ' Each "(Jahr|Faktor)" group must give an integer year and a number.
                        TZSplit = content.Split(CChar(")"))
                        For j = 0 To TZSplit.Length - 1
                            If TZSplit(j).Length = 0 Then Continue For
                            TZ = TZSplit(j).Split(CChar("|"))
                            Try
                                val = CInt(TZ(0).Substring(1))
                                val = CSng(TZ(1))
                            Catch ex As Exception
                                myMsg &= vbCrLf & "  Fehler: Das Feld Teilzeit muß die Werte in der Form '(Jahr;Wert)(Jahr;Wert)...' beinhalten."
                                success = False
                                Exit For
                            End Try
                        Next
                    Case "ErgRichttafel"
                    ' Stored in upper case; only "%" and "EUR" are allowed.
                    Case "ArhWertArt", "IrWertArt", "IrhWertArt", "HrWertArt", "StgWertArt"
                        If content.Length = 0 Then Continue For
                        content = content.ToUpper
                        record(i) = content
                        Select Case content.Trim
                            Case "%"
                            Case "EUR"
                            Case Else
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte '%' oder 'EUR' beinhalten."
                                success = False
                        End Select
                    Case "ErgBilanzmonat"
                    Case "Besoldungsgruppe"
                        If content.Length = 0 Then Continue For
                        content = content.ToUpper
                        record(i) = content
                        ' "X" is accepted. Otherwise the value must equal an entry of Tab_BSG from
                        ' index 1 on, and j passes UBound only when none matched.
                        If content = "X" Then Continue For
                        For j = 1 To UBound(Tab_BSG)
                            If content = Tab_BSG(j) Then Exit For
                        Next
                        If j > UBound(Tab_BSG) Then
                            myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte 'A01' bis 'A16', 'B01' bis 'B11' oder 'C01' bis 'C04' beinhalten."
                            success = False
                        End If
                    Case "Personengruppe"
                        ' The match is exact and case-sensitive, and an empty value is rejected as
                        ' well.
                        Select Case content
                            Case "Aktive(r)", "ehem. Aktive(r)", "Rentner(in)", "Versorgungsempfänger", "Waise", "Waise (lebensl. Zahlung)", "Witwe(r)", "Invalide", "Beamte auf Zeit", "Freistellungsjahr", "Altersgeldempfänger", "Dienstunfähig"
                            Case Else
                                If glob_beamt Then
                                    myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte  'Aktive(r)','ehem. Aktive(r)','Altersgeldempfänger','Versorgungsempfänger','Waise','Waise (lebensl. Zahlung)','Witwe(r)' beinhalten."
                                Else
                                    myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte  'Aktive(r)','ehem. Aktive(r)','Altersgeldempfänger','Waise','Waise (lebensl. Zahlung)','Witwe(r)' beinhalten."
                                End If
                                success = False
                        End Select
                    Case "Versorgungsart"
                        Select Case content
                            Case "Beamtenversorgung", "Dynamik", "Kapitalzusage", "Gehaltsabhängig"
                            Case Else
                                If glob_beamt Then
                                    myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte 'Beamtenversorgung','Dynamik','Kapitalzusage' beinhalten."
                                Else
                                    myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte 'Dynamik','Kapitalzusage' beinhalten."
                                End If
                                success = False
                        End Select
                    Case "Familienzuschlag"
                        Select Case content
                            Case "ledig", "unbekannt", "verheiratet", "verh. beide im öff. Dienst"
                            ' An empty value is stored as "unbekannt".
                            Case ""
                                record(i) = "unbekannt"
                            Case Else
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte 'ledig','unbekannt','verheiratet','verh. beide im öff. Dienst' beinhalten."
                                success = False
                        End Select
                    Case "Laufbahn"
                        Select Case content
                            Case "", Tab_LBS(0), Tab_LBS(1), Tab_LBS(2), Tab_LBS(3), Tab_LBS(4), Tab_LBS(5), Tab_LBS(6), Tab_LBS(7)
                            Case Else
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte '" & Tab_LBS(0) & "','" & Tab_LBS(1) & "','" & Tab_LBS(2) & "','" & Tab_LBS(3) & "','" & Tab_LBS(4) & "','" & Tab_LBS(5) & "','" & Tab_LBS(6) & "' beinhalten."
                                success = False
                        End Select
                    Case "Geschlecht"
                        Select Case content.ToUpper
                            Case "männlich".ToUpper, "weiblich".ToUpper
                            Case Else
                                ' Only the local copy is normalized; doImport maps the same
                                ' spellings when it writes Geschlecht.
                                If content.ToUpper.StartsWith("M") And content.ToUpper.EndsWith("NNLICH") Then
                                    content = "männlich"
                                Else
                                    myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte 'männlich' oder 'weiblich' beinhalten ->'" & content & "'"
                                    success = False
                                End If
                        End Select
                    Case "Zulage"
                        Select Case content
                            Case ""
                                ' An empty value is stored as "keine".
                                record(i) = "keine"
                            Case "Feuerwehrzulage", "Feuerwehrbeamter ohne Feuerwehrzulage", "keine", "Technikerzulage"
                            Case Else
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte  'keine','Feuerwehrzulage','Feuerwehrbeamter ohne Feuerwehrzulage','Technikerzulage' beinhalten."
                                success = False
                        End Select
                    Case "Kuerzfaktor"
                        ' This check and the following ones use the untrimmed value from record.
                        If record(i).Length = 0 Then Continue For
                        If Not IsNumeric(record(i)) Then
                            myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " ist nummerisch"
                            success = False
                        End If
                    Case "ArAnwDynArt", "ArhAnwDynArt", "IrAnwDynArt", "IrhAnwDynArt", "HrAnwDynArt", "StgAnwDynArt"
                        Select Case record(i)
                            Case "", "Individuell", "Keine", "Steigerung (Betrag)", "Steigerung (Prozent)", "Zielwert", "Gehaltsabhängig (Steigerung %)", "m/n-tel ab Startdatum", "m/n-tel ab Eintritt", "m/n-tel ab Zusage", "Keine Dynamik", "m/n-tel bis 65 + Steigerung %"
                            Case Else
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte 'Individuell','Keine','Steigerung (Betrag)','Steigerung (Prozent)', 'Gehaltsabhängig (Steigerung %)' oder 'Zielwert' beinhalten."
                                success = False
                        End Select
                    Case "ArBegrArt", "ArhBegrArt", "IrBegrArt", "IrhBegrArt", "HrBegrArt", "StgBegrArt"
                        Select Case record(i)
                            Case "", "Keine Begrenzung", "(maximale) Anzahl Steigerungen", "Begrenzung auf Höchstbetrag"
                            Case Else
                                myMsg &= vbCrLf & "  Fehler: Das Feld " & fName & " darf nur die Werte 'Keine Begrenzung','(maximale) Anzahl Steigerungen','Begrenzung auf Höchstbetrag' beinhalten."
                                success = False
                        End Select
                End Select

            Next
        Catch ex As Exception
        Finally
            ' The reasons are written once per line; Substring(2) drops the leading line break.
            If success = False Then
                objStreamWriter.WriteLine("SATZ PK: PersNr = " & record(posPersNr) & " Mitglied = " & record(posMitglied).ToString)
                If myMsg.Length > 2 Then objStreamWriter.WriteLine(myMsg.Substring(2))
            End If
        End Try
        Return success
    End Function

    Private Sub toolProtokoll_Click(sender As Object, e As EventArgs) Handles toolProtokoll.Click
        viewLog(logLib & "\HPRimportLog.txt")
    End Sub

    ''' <summary>
    ''' Opens the file through Process.Start; any error jumps to L0 and is ignored.
    ''' </summary>
    Private Sub viewLog(viewFile As String)
        On Error GoTo L0
        Dim ProcessUDL As New Process
        ProcessUDL.StartInfo.FileName = viewFile
        ProcessUDL.Start()
L0:
    End Sub

    Private Sub txtTextDatei_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTextDatei.KeyPress
        txtTextDatei.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Each change to the path of an existing file rereads its header through ReadFileFields, so
    ''' the grid checks follow the chosen file.
    ''' </summary>
    Private Sub txtTextDatei_TextChanged(sender As Object, e As EventArgs) Handles txtTextDatei.TextChanged
        txtTextDatei.ForeColor = Color.Black
        Dim privTablDelimiter, txt As String
        If optTAB.Checked Then
            privTablDelimiter = vbTab
        Else
            privTablDelimiter = txtTrennzeichen.Text.Trim
        End If
        txt = txtTextDatei.Text
        If txt <> "" Then
            If My.Computer.FileSystem.FileExists(txt) Then
                ReadFileFields(txt, privTablDelimiter)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Locks the panel during an export and enables Stop; any exception is swallowed, and the
    ''' controls are unlocked afterwards.
    ''' </summary>
    Private Sub btnIEExport_Click(sender As Object, e As EventArgs) Handles btnIEExport.Click
        btnIEExport.Enabled = False
        btnIEImport.Enabled = False
        btnIEStop.Enabled = True
        globFrmBestand.pnlImpExpKopf.Enabled = False

        Try
            do_export()
        Catch ex As Exception
        End Try


        globFrmBestand.pnlImpExpKopf.Enabled = True
        btnIEExport.Enabled = True
        btnIEImport.Enabled = True
        btnIEStop.Enabled = True
    End Sub


    ''' <summary>
    ''' Same locking around an import as btnIEExport_Click does around an export.
    ''' </summary>
    Private Sub btnIEImport_Click(sender As Object, e As EventArgs) Handles btnIEImport.Click
        btnIEExport.Enabled = False
        btnIEImport.Enabled = False
        btnIEStop.Enabled = True
        globFrmBestand.pnlImpExpKopf.Enabled = False

        Try
            do_import()
        Catch ex As Exception
        End Try


        globFrmBestand.pnlImpExpKopf.Enabled = True
        btnIEExport.Enabled = True
        btnIEImport.Enabled = True
        btnIEStop.Enabled = True
    End Sub

    Private Sub btnIEStop_Click(sender As Object, e As EventArgs) Handles btnIEStop.Click
        IEStop()
    End Sub
    ''' <summary>
    ''' glob_break True means no import or export is running, since each sets it in its Finally, so
    ''' Stop navigates back; during a run it requests a break, which the loops see after their
    ''' DoEvents calls.
    ''' </summary>
    Friend Sub IEStop()
        On Error Resume Next
        If glob_break Then
            globFrmBestand.goBack()
        Else
            btnIEStop.Enabled = False
            glob_break = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes every schema with the shown name, then reloads and clears the combo.
    ''' </summary>
    Private Sub toolDelete_Click(sender As Object, e As EventArgs) Handles toolDelete.Click
        If MsgBox("Wollen Sie das Schema '" & cmbSchemaName.Text & "' wirklich löschen?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.No Then Exit Sub
        hpr5Conn.CallSQL("Delete from IESchemas where schName='" & cmbSchemaName.Text.Replace("'", "''") & "'", True, False)
        fillCmb()
        cmbSchemaName.Text = ""
    End Sub

    ''' <summary>
    ''' Only edits of the Nr column are handled. The number is stored as lfdnr in FldInfo for that
    ''' field name, so it becomes the default order next time; a value that does not convert is
    ''' replaced by "000".
    ''' </summary>
    Private Sub grdFelder_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFelder.CellEndEdit
        If e.ColumnIndex <> 5 Then Exit Sub
        Dim fieldName As String
        Dim lfdNr As Int32
        Try
            fieldName = CStr(grdFelder(2, e.RowIndex).Value)
            lfdNr = CInt(grdFelder(5, e.RowIndex).Value)
            hpr5SystemConn.CallSQL("Update fldInfo set lfdnr=" & CStr(lfdNr) & " where FldName = '" & fieldName.Replace("'", "''") & "'", True, False)
            grdFelder(5, e.RowIndex).Value = grdFelder(5, e.RowIndex).Value
        Catch ex As Exception
            grdFelder(5, e.RowIndex).Value = "000"
        End Try
    End Sub

    ''' <summary>
    ''' Numbers get three digits before sorting because the sort compares cell text: 2 and 10 become
    ''' "002" and "010" and sort correctly, whereas "10" would come before "2". They are turned back
    ''' into integers afterwards.
    ''' </summary>
    Private Sub sortNr()
        grdFelder.EndEdit()

        Dim i As Int32
        For i = 0 To grdFelder.Rows.Count - 1
            grdFelder.Rows(i).Cells(5).Value = Format(CInt(grdFelder.Rows(i).Cells(5).Value), "000")
        Next
        grdFelder.Sort(grdFelder.Columns("Nr"), System.ComponentModel.ListSortDirection.Ascending)
        For i = 0 To grdFelder.Rows.Count - 1
            grdFelder.Rows(i).Cells(5).Value = CInt(grdFelder.Rows(i).Cells(5).Value)
        Next
    End Sub

    Private Sub grdFelder_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdFelder.ColumnHeaderMouseClick
        If e.ColumnIndex <> 5 Then Exit Sub
        sortNr()
    End Sub

    ''' <summary>
    ''' Adds a FldInfo row for a database column. lfdnr is the row count after adding, so the new
    ''' field goes last. The type name maps to the DatenTyp values that plausiDatenTypen checks:
    ''' String gets "" (no type check), and unlisted types leave DatenTyp unset.
    ''' </summary>
    Private Sub insertFldInfo(dt As DataTable, col As DataColumn)
        Dim dr As DataRow = dt.NewRow
        dt.Rows.Add(dr)
        dr("FldName") = col.Caption
        dr("FldDescription") = col.Caption
        dr("TableName") = col.Table.TableName
        dr("lfdnr") = dt.Rows.Count   ' nachsortieren in der Tabelle
        Select Case col.DataType.Name
            Case "Boolean"
                dr("DatenTyp") = "Boolean"
            Case "String"
                dr("DatenTyp") = ""
            Case "Int16", "Integer"
                dr("DatenTyp") = "Integer"
            Case "Single", "Double"
                dr("DatenTyp") = "Single"
            Case "DateTime"
                dr("DatenTyp") = "Date"
        End Select

    End Sub
    ''' <summary>
    ''' soll die Felder der FldInfo ergänzen, wenn diese 
    ''' neue Felder erhält, die in der HPR-Anwendung eingeführt wurden
    ''' </summary>
    ''' <param name="ieConn"></param>
    ''' <remarks></remarks>
    Friend Sub upgradeFldInfo(ByVal ieConn As clsConn)
        ' Compares FldInfo with the columns of Person, PersDyn and PersErg2 and adds a row for
        ' each column it lacks. Only columns from the given start index on are compared, key
        ' columns are skipped, and all inserts are saved together by one Update.
        Try
            ' Zunächst wird ein Vergleich angestellt zwischen Person und FldInfo, PersDyn und FldInfo oder
            ' PersErg2 und FldInfo. Dort wird überprüft, ob die FldInfo alle Felder hat. Wenn sie neue
            ' Spalten hat, wird ein entsprechender datensatz in die Tabelle FldInfo geschrieben.
            Dim MDSFldInfo As clsMultiDS = New clsMultiDS("Select * from fldinfo", "fldinfo", ieConn, False, Nothing, False)
            Dim dvFldInfo As DataView = MDSFldInfo.get_DataTable("fldinfo").DefaultView
            Dim MDSspalten As clsMultiDS = New clsMultiDS("select * from Person where 1=2", "Person", GlobalVars.hpr5Conn, False, Nothing, False)
            Dim dtSpalten As DataTable = MDSspalten.get_DataTable("person")
            Dim dcSpalte As DataColumn
            For i As Int32 = 58 To dtSpalten.Columns.Count - 1
                dcSpalte = dtSpalten.Columns(i)
                ' FldInfo entries are matched by column caption.
                dvFldInfo.RowFilter = "FldName='" & dcSpalte.Caption & "'"
                If dvFldInfo.Count = 0 Then
                    Select Case dcSpalte.Caption.ToUpper
                        Case "ID", "AENDDATUM", "MID"
                        Case Else
                            insertFldInfo(MDSFldInfo.get_DataTable("fldinfo"), dcSpalte)
                    End Select
                End If
            Next
            MDSspalten.Add("select * from PersDyn where 1=2", "PersDyn", False, Nothing, False)
            dtSpalten = MDSspalten.get_DataTable("PersDyn")
            For i As Int32 = 69 To dtSpalten.Columns.Count - 1
                dcSpalte = dtSpalten.Columns(i)
                dvFldInfo.RowFilter = "FldName='" & dcSpalte.Caption & "'"
                If dvFldInfo.Count = 0 Then
                    Select Case dcSpalte.Caption.ToUpper
                        Case "ID", "PERSID", "MID"
                        Case Else
                            insertFldInfo(MDSFldInfo.get_DataTable("fldinfo"), dcSpalte)
                    End Select
                End If
            Next
            MDSspalten.Add("select * from PersErg2 where 1=2", "PersErg2", False, Nothing, False)
            dtSpalten = MDSspalten.get_DataTable("PersErg2")
            For i As Int32 = 17 To dtSpalten.Columns.Count - 1
                dcSpalte = dtSpalten.Columns(i)
                dvFldInfo.RowFilter = "FldName='" & dcSpalte.Caption & "'"
                If dvFldInfo.Count = 0 Then
                    Select Case dcSpalte.Caption.ToUpper
                        Case "ID", "PERSID", "MID"
                        Case Else
                            insertFldInfo(MDSFldInfo.get_DataTable("fldinfo"), dcSpalte)
                    End Select
                End If
            Next
            MDSFldInfo.Update("FldInfo")
        Catch ex As Exception
            ' Errors are shown only in the development environment; otherwise they are dropped.
            If isEntwUmgebung Then
                MsgBox(ex.Message)
            End If
        End Try
    End Sub

End Module

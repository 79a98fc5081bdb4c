' Drives the import/export panel of the stock form: it reads the panel's controls and the shared
' BackgroundWorker from the form, offers named schema objects (ImpExpBasis subclasses) for import
' or export, and hands each run to that worker. fetchControls must run first, because it fills
' every control field and builds the schema and delete-logic dictionaries; ladeDaten then fills
' the combo boxes from those dictionaries. Selection and schema handlers only toggle visibility
' and fill the schema editor grid. A click on the start button goes through startAction, which
' configures and validates the chosen schema and starts the worker. ProgressChanged and
' RunWorkerCompleted report back through the module-level basis field.
Imports System.Windows.Forms
Imports System.ComponentModel

Module API
    ''' <summary>
    ''' Maps each schema name shown in cmbImpExpSchema and cmbImpExpSchemaTitel to the object that
    ''' runs it; every lookup by combo text assumes the text is a key, otherwise the indexer throws
    ''' KeyNotFoundException.
    ''' </summary>
    Private umsetzungsLogiken As New Dictionary(Of String, ImpExpBasis)
    ''' <summary>
    ''' Set by the start click to the object startAction returned, so RunWorkerCompleted can read
    ''' that run's Ergebnis.
    ''' </summary>
    Private basis As ImpExpBasis
    ''' <summary>
    ''' Display text to enum value; ladeDaten copies exactly these keys into cmbImpExpLoeschlogik,
    ''' so a picked entry always matches a key.
    ''' </summary>
    Private loeschlogiken As New Dictionary(Of String, ImpExpBasis.enLoeschLogik)
    ''' <summary>
    ''' Handlers declared with Handles on these WithEvents fields are attached only when
    ''' fetchControls assigns the field, so no event reaches this module before that call.
    ''' </summary>
    Private WithEvents bwImpExp As BackgroundWorker
    Private WithEvents txtImpExpErgebnis As TextBox
    Private WithEvents lblResult As Label
    Private WithEvents pbProgress As ProgressBar
    Private WithEvents cmdImpExpAktionStarten As Button
    Private WithEvents flowImpExp As FlowLayoutPanel
    Private WithEvents gbImpExpGenerell As GroupBox
    Private WithEvents gbImpExpImport As GroupBox
    Private WithEvents gbImpExpAuswahl As GroupBox
    Private WithEvents gbImpExpVorgaben As GroupBox
    Private WithEvents gbImpExpFeuerwehrBeamte As GroupBox
    Private WithEvents gbImpExpAltersgeld As GroupBox
    Private WithEvents gbImpExpSchema As GroupBox
    Private WithEvents rbImpExpImportieren As RadioButton
    Private WithEvents rbImpExpExportieren As RadioButton
    Private WithEvents txtImpExpImportDaten As TextBox
    Private WithEvents cmdImpExpImportDaten As Button
    Private WithEvents cmbImpExpSchema As ComboBox
    Private WithEvents cmbImpExpLoeschlogik As ComboBox
    Private WithEvents rbImpExpBestand As RadioButton
    Private WithEvents rbImpExpMandanten As RadioButton
    Private WithEvents chkImpExpAlle As CheckBox
    Private WithEvents rbImpExpPersonen As RadioButton
    Private WithEvents lstImpExpAuswahl As ListView
    Private WithEvents cmbImpExpPersonengruppen As ComboBox
    Private WithEvents txtImpExpSQL As TextBox
    Private WithEvents cmbImpExpVorgabenAnzZahlungen As ComboBox
    Private WithEvents cmbImpExpVorgabenAktEnd As ComboBox
    Private WithEvents cmbImpExpVorgabenHinRen As ComboBox
    Private WithEvents txtImpExpVorgabenBenutzerdefiniert As TextBox
    Private WithEvents txtImpExpVorgabenMindAlterAnrechnung As TextBox
    Private WithEvents txtImpExpVorgabenMindAlterEintritt As TextBox
    Private WithEvents txtImpExpFeuerwehrBeamteGRV As TextBox
    Private WithEvents txtImpExpFeuerwehrBeamteZurechnung As TextBox
    Private WithEvents txtImpExpAltersgeldAbschlaege As TextBox
    Private WithEvents txtImpExpAltersgeldInvaliden As TextBox
    Private WithEvents txtImpExpAltersgeldHinterbliebenen As TextBox
    Private WithEvents txtImpExpAltersgeldSterbegeld As TextBox
    Private WithEvents cmbImpExpSchemaTitel As ComboBox
    Private WithEvents txtImpExpSchemaTrennzeichenSonstiges As TextBox
    Private WithEvents chkImpExpSchemaPersonen As CheckBox
    Private WithEvents grdImpExpSchemaFelder As DataGridView
    Private WithEvents chkImpExpSchemaAlle As CheckBox
    Private WithEvents cmdImpExpSchemaLoeschen As Button
    Private WithEvents cmdImpExpSchemaSpeichern As Button
    Private WithEvents cmdImpExpMusterExportieren As Button
    Private mds As clsMultiDS
    Private dtSchemas As DataTable = Nothing
    ''' <summary>
    ''' Must run before any other member, since every control field below starts as Nothing; each
    ''' lookup is by control name, and a name not present in that container leaves its field
    ''' Nothing.
    ''' </summary>
    Friend Sub fetchControls()
        bwImpExp = FrmBestand.bwImpExp
        ' Must come after bwImpExp is set, because every schema object is constructed with the
        ' worker.
        ladeUmsetzungslogiken()
        ' Clearing first lets fetchControls be called again without Add throwing on duplicate
        ' keys.
        loeschlogiken.Clear()
        loeschlogiken.Add("Alle Personen löschen", ImpExpBasis.enLoeschLogik.AllePersonenLoeschen)
        loeschlogiken.Add("Alle Personen des importierten Mandanten löschen", ImpExpBasis.enLoeschLogik.AllePersonenDesImportiertenMandantenLoeschen)
        loeschlogiken.Add("Alle Personen und alle Mandanten löschen", ImpExpBasis.enLoeschLogik.AllePersonenUndAlleMandantenLoeschen)
        loeschlogiken.Add("Nichts löschen", ImpExpBasis.enLoeschLogik.NichtsLoeschen)
        With frmBestandFunc.globFrmBestand.gbImpExpErgebnis
            txtImpExpErgebnis = .Controls.Item("txtImpExpErgebnis")
            lblResult = .Controls.Item("lblResult")
            pbProgress = .Controls.Item("pbProgress")
        End With
        With frmBestandFunc.globFrmBestand.pnlImportExport
            cmdImpExpAktionStarten = .Controls.Item("cmdImpExpAktionStarten")
            flowImpExp = .Controls.Item("flowImpExp")
            gbImpExpSchema = .Controls.Item("gbImpExpSchema")
        End With
        ' Relies on flowImpExp having just been fetched from pnlImportExport; the group boxes are
        ' looked up inside it.
        With flowImpExp
            gbImpExpVorgaben = .Controls.Item("gbImpExpVorgaben")
            gbImpExpFeuerwehrBeamte = .Controls.Item("gbImpExpFeuerwehrBeamte")
            gbImpExpAltersgeld = .Controls.Item("gbImpExpAltersgeld")
            gbImpExpGenerell = .Controls.Item("gbImpExpGenerell")
            gbImpExpImport = .Controls.Item("gbImpExpImport")
            gbImpExpAuswahl = .Controls.Item("gbImpExpAuswahl")
        End With

        ' The controls inside each group are read through the form's own group fields rather than
        ' the group boxes fetched above.
        With frmBestandFunc.globFrmBestand.gbImpExpGenerell
            rbImpExpExportieren = .Controls.Item("rbImpExpExportieren")
            rbImpExpImportieren = .Controls.Item("rbImpExpImportieren")
        End With

        With frmBestandFunc.globFrmBestand.gbImpExpImport
            txtImpExpImportDaten = .Controls.Item("txtImpExpImportDaten")
            cmdImpExpImportDaten = .Controls.Item("cmdImpExpImportDaten")
            cmbImpExpSchema = .Controls.Item("cmbImpExpSchema")
            cmbImpExpLoeschlogik = .Controls.Item("cmbImpExpLoeschlogik")
        End With

        With frmBestandFunc.globFrmBestand.gbImpExpAuswahl
            rbImpExpBestand = .Controls.Item("rbImpExpBestand")
            rbImpExpMandanten = .Controls.Item("rbImpExpMandanten")
            chkImpExpAlle = .Controls.Item("chkImpExpAlle")
            rbImpExpPersonen = .Controls.Item("rbImpExpPersonen")
            lstImpExpAuswahl = .Controls.Item("lstImpExpAuswahl")
            cmbImpExpPersonengruppen = .Controls.Item("cmpImpExpPersonengruppen")
            txtImpExpSQL = .Controls.Item("txtImpExpSQL")
        End With

        With frmBestandFunc.globFrmBestand.gbImpExpVorgaben
            cmbImpExpVorgabenAnzZahlungen = .Controls.Item("cmbImpExpVorgabenAnzZahlungen")
            cmbImpExpVorgabenAktEnd = .Controls.Item("cmbImpExpVorgabenAktEnd")
            cmbImpExpVorgabenHinRen = .Controls.Item("cmbImpExpVorgabenHinRen")
            txtImpExpVorgabenBenutzerdefiniert = .Controls.Item("txtImpExpVorgabenBenutzerdefiniert")
            txtImpExpVorgabenMindAlterAnrechnung = .Controls.Item("txtImpExpVorgabenMindAlterAnrechnung")
            txtImpExpVorgabenMindAlterEintritt = .Controls.Item("txtImpExpVorgabenMindAlterEintritt")
        End With

        With frmBestandFunc.globFrmBestand.gbImpExpFeuerwehrBeamte
            txtImpExpFeuerwehrBeamteGRV = .Controls.Item("txtImpExpFeuerwehrBeamteGRV")
            txtImpExpFeuerwehrBeamteZurechnung = .Controls.Item("txtImpExpFeuerwehrBeamteZurechnung")
        End With

        With frmBestandFunc.globFrmBestand.gbImpExpAltersgeld
            txtImpExpAltersgeldAbschlaege = .Controls.Item("txtImpExpAltersgeldAbschlaege")
            txtImpExpAltersgeldInvaliden = .Controls.Item("txtImpExpAltersgeldInvaliden")
            txtImpExpAltersgeldHinterbliebenen = .Controls.Item("txtImpExpAltersgeldHinterbliebenen")
            txtImpExpAltersgeldSterbegeld = .Controls.Item("txtImpExpAltersgeldSterbegeld")
        End With

        With frmBestandFunc.globFrmBestand.gbImpExpSchema
            cmbImpExpSchemaTitel = .Controls.Item("cmbImpExpSchemaTitel")
            txtImpExpSchemaTrennzeichenSonstiges = .Controls.Item("txtImpExpSchemaTrennzeichenSonstiges")
            chkImpExpSchemaPersonen = .Controls.Item("chkImpExpSchemaPersonen")
            grdImpExpSchemaFelder = .Controls.Item("grdImpExpSchemaFelder")
            chkImpExpSchemaAlle = .Controls.Item("chkImpExpSchemaAlle")
            cmdImpExpSchemaLoeschen = .Controls.Item("cmdImpExpSchemaLoeschen")
            cmdImpExpSchemaSpeichern = .Controls.Item("cmdImpExpSchemaSpeichern")
            cmdImpExpMusterExportieren = .Controls.Item("cmdImpExpMusterExportieren")
        End With
    End Sub
    ''' <summary>
    ''' Whole stock needs no per-item choice, so "Alle" is disabled and cleared; clearing it can
    ''' raise its own CheckedChanged, so the list may be rebuilt twice, with the same result each
    ''' time.
    ''' </summary>
    Private Sub rbImpExpBestand_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImpExpBestand.CheckedChanged
        chkImpExpAlle.Enabled = False
        chkImpExpAlle.Checked = False
        reloadAuswahl()
    End Sub
    ''' <summary>
    ''' Radio CheckedChanged fires on both the button losing and the one gaining the check;
    ''' reloadAuswahl reads the current states, so either call yields the same list.
    ''' </summary>
    Private Sub rbImpExpMandanten_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImpExpMandanten.CheckedChanged
        chkImpExpAlle.Enabled = True
        reloadAuswahl()
    End Sub
    Private Sub rbImpExpPersonen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImpExpPersonen.CheckedChanged
        chkImpExpAlle.Enabled = True
        reloadAuswahl()
    End Sub
    Private Sub chkImpExpAlle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImpExpAlle.CheckedChanged
        reloadAuswahl()
    End Sub

    ''' <summary>
    ''' One button serves both directions: an open dialog for import, a save dialog for export; a
    ''' cancelled dialog returns an empty FileName, which clears the path box.
    ''' </summary>
    Private Sub cmdImpExpImportDaten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImpExpImportDaten.Click
        Dim dateiFilter As String = "Character Separated Text (*.csv)|*.csv"
        Dim filename As String
        If rbImpExpImportieren.Checked Then
            Dim ofd As New OpenFileDialog
            ofd.Filter = dateiFilter
            ofd.Multiselect = False
            ofd.ShowDialog()
            filename = ofd.FileName
        Else
            Dim ofd As New SaveFileDialog
            ofd.Filter = dateiFilter
            ofd.ShowDialog()
            filename = ofd.FileName
        End If
        txtImpExpImportDaten.Text = filename
        ' Re-runs the schema handler so group visibility matches the current schema after a file
        ' is picked.
        cmbImpExpUmsetzungslogik_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Shows the defaults group only for schemas that are not ImpExpGenerell, and the fire-service
    ''' and Altersgeld groups only for ImpExpBeamtenrecht. The schema editor is locked for
    ''' non-ImpExpGenerell schemas: for an entry that is an ImpExpBeamtenrecht but not an
    ''' ImpExpGenerell, ohne and besonders are both True, so all three groups show and the grid is
    ''' read-only.
    ''' </summary>
    Private Sub cmbImpExpUmsetzungslogik_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbImpExpSchema.SelectedIndexChanged
        Dim schemaName As String = cmbImpExpSchema.Text
        ' The text is empty when nothing is chosen, for example after the item list was cleared or
        ' when the file button is clicked before a schema is picked.
        If schemaName = "" Then Exit Sub
        Dim ohne As Boolean = Not (TypeOf umsetzungsLogiken(schemaName) Is ImpExpGenerell)
        Dim besonders As Boolean = TypeOf umsetzungsLogiken(schemaName) Is ImpExpBeamtenrecht
        gbImpExpVorgaben.Visible = ohne
        gbImpExpFeuerwehrBeamte.Visible = besonders
        gbImpExpAltersgeld.Visible = besonders
        cmbImpExpSchemaTitel.Enabled = Not ohne
        txtImpExpSchemaTrennzeichenSonstiges.Enabled = Not ohne
        chkImpExpSchemaPersonen.Enabled = Not ohne
        cmdImpExpSchemaLoeschen.Enabled = Not ohne
        cmdImpExpSchemaSpeichern.Enabled = Not ohne
        grdImpExpSchemaFelder.ReadOnly = ohne
        grdImpExpSchemaFelder.Columns(0).Visible = Not ohne
        ' Mirrors the choice into the editor's title box; this can select the matching title item
        ' and so load its columns through cmbImpExpSchemaTitel_SelectedIndexChanged.
        cmbImpExpSchemaTitel.Text = cmbImpExpSchema.Text
        Dim i As ImpExpBasis = umsetzungsLogiken(schemaName)
        If TypeOf i Is ImpExpGenerell Then
            txtImpExpSchemaTrennzeichenSonstiges.Text = i.Separator
            chkImpExpSchemaPersonen.Checked = i.PersonenAnlegen
        End If
    End Sub
    ''' <summary>
    ''' One handler for both radio buttons: the selection group matters only for export, the delete
    ''' logic only for import.
    ''' </summary>
    Private Sub rbImpExpImportieren_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImpExpImportieren.CheckedChanged, rbImpExpExportieren.CheckedChanged
        gbImpExpAuswahl.Visible = rbImpExpExportieren.Checked
        cmbImpExpLoeschlogik.Enabled = rbImpExpImportieren.Checked
    End Sub
    ''' <summary>
    ''' Forces every row's checkbox in column 0 to the state of the "Alle" box.
    ''' </summary>
    Private Sub chkImpExpSchemaAlle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImpExpSchemaAlle.CheckedChanged
        For Each row As DataGridViewRow In grdImpExpSchemaFelder.Rows
            row.Cells(0).Value = chkImpExpSchemaAlle.Checked
        Next
    End Sub
    ''' <summary>
    ''' Loads the editor for the chosen title. An empty title falls back to the default ticks. An
    ''' ImpExpGenerell schema reloads the full field list and ticks its columns. Any other schema
    ''' replaces the grid with its own fixed columns, all ticked.
    ''' </summary>
    Private Sub cmbImpExpSchemaTitel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbImpExpSchemaTitel.SelectedIndexChanged
        Dim schemaName As String = cmbImpExpSchemaTitel.Text.Trim
        If schemaName = "" Then
            reset()
            txtImpExpSchemaTrennzeichenSonstiges.Text = ""
            chkImpExpSchemaPersonen.Checked = False
            Exit Sub
        End If
        If TypeOf umsetzungsLogiken(schemaName) Is ImpExpGenerell Then
            ' The following loop casts cell 0 to a checkbox cell and reads the field name from
            ' cell 2, so the grid filled here must use that layout, and every row needs a
            ' non-Nothing name in cell 2.
            EigeneSchemas.ladeSpaltenInGrid(grdImpExpSchemaFelder, dtSchemas)
            Dim schema As ImpExpGenerell = umsetzungsLogiken(schemaName)
            txtImpExpSchemaTrennzeichenSonstiges.Text = schema.Separator
            chkImpExpSchemaPersonen.Checked = schema.PersonenAnlegen
            ' Applied after the grid is reloaded, so the result is PersNr and Mitglied plus the
            ' schema's own columns, ticked by the loop below.
            reset()
            ' Matches each schema column to the first row whose trimmed name in cell 2 equals
            ' ColumnName; Exit For stops there, so a repeated name in the grid ticks only its
            ' first row.
            For Each c As Column In schema.Columns
                For Each r As DataGridViewRow In grdImpExpSchemaFelder.Rows
                    Dim checked As DataGridViewCheckBoxCell = r.Cells(0)
                    Dim cell As DataGridViewTextBoxCell = r.Cells(2)
                    If cell.Value.ToString.Trim = c.ColumnName Then
                        checked.Value = True
                        Exit For
                    End If
                Next
            Next
        Else
            ' This branch never touches chkImpExpSchemaPersonen, so it keeps its last state.
            Dim schema As ImpExpBasis = umsetzungsLogiken(schemaName)
            txtImpExpSchemaTrennzeichenSonstiges.Text = schema.Separator
            grdImpExpSchemaFelder.Rows.Clear()
            If Not schema.Columns Is Nothing Then
                Dim idx As Integer = 1
                For Each c As Column In schema.Columns
                    ' Row layout is checkbox, label, column name, table, blank, running index;
                    ' saving reads the name from cell 2 and the table from cell 3. A fixed schema
                    ' with three columns gives index values 1, 2, 3.
                    grdImpExpSchemaFelder.Rows.Add(New Object() {True, c.Label, c.ColumnName, c.Table, "", idx})
                    idx += 1
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ticks only rows whose field name is exactly "PersNr" or "Mitglied" and clears all others;
    ''' for rows PersNr, Name, Mitglied the checks become True, False, True.
    ''' </summary>
    Private Sub reset()
        For Each r As DataGridViewRow In grdImpExpSchemaFelder.Rows
            Dim f As String = r.Cells(2).Value
            CType(r.Cells(0), DataGridViewCheckBoxCell).Value = (f = "PersNr") Or (f = "Mitglied")
        Next
    End Sub
    ''' <summary>
    ''' Builds a new ImpExpGenerell named by the title text from the separator, the person flag and
    ''' every ticked row, saves it, then rebuilds the dictionary and both combo boxes so the list
    ''' shows the saved state. Any exception is shown in full in a message box.
    ''' </summary>
    Private Sub cmdImpExpSchemaSpeicher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImpExpSchemaSpeichern.Click
        Try
            Dim eigene As New ImpExpGenerell(bwImpExp, cmbImpExpSchemaTitel.Text)
            eigene.Separator = txtImpExpSchemaTrennzeichenSonstiges.Text
            eigene.PersonenAnlegen = chkImpExpSchemaPersonen.Checked
            Dim columns As New List(Of Column)
            For Each r As DataGridViewRow In grdImpExpSchemaFelder.Rows
                Dim cell As DataGridViewCheckBoxCell = r.Cells(0)
                ' An unset checkbox value converts to False, so rows never ticked are skipped.
                If cell.Value Then
                    ' Column takes the table from cell 3 and the field name from cell 2, matching
                    ' the layout written when a fixed schema fills the grid.
                    columns.Add(New Column(r.Cells(3).Value, r.Cells(2).Value, ""))
                End If
            Next
            eigene.Columns = columns
            EigeneSchemas.saveSchema(eigene)
            ladeUmsetzungslogiken()
            ' This ends by selecting the empty title, which runs the empty-title branch of the
            ' editor handler and clears the form.
            ladeUmsetzungslogikenInBoxen()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Only the title identifies the schema to delete, so the new object carries nothing else
    ''' before it is passed on.
    ''' </summary>
    Private Sub cmdImpExpSchemaLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImpExpSchemaLoeschen.Click
        Try
            Dim eigene As New ImpExpGenerell(bwImpExp, cmbImpExpSchemaTitel.Text)
            EigeneSchemas.loescheSchema(eigene)
            ladeUmsetzungslogiken()
            ladeUmsetzungslogikenInBoxen()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes a sample file whose single line is the ticked field names joined by the trimmed
    ''' separator; with PersNr and Mitglied ticked and separator ";" the line is "PersNr;Mitglied".
    ''' Cancelling the dialog returns an empty name and exits before writing.
    ''' </summary>
    Private Sub cmdImpExpSchemaMusterExportieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImpExpMusterExportieren.Click
        Try
            Dim dateiFilter As String = "Character Separated Text (*.csv)|*.csv"
            Dim sfd As New SaveFileDialog
            sfd.Filter = dateiFilter
            sfd.ShowDialog()
            Dim strFile As String = sfd.FileName
            If strFile Is Nothing OrElse strFile.Trim = "" Then Exit Sub
            Dim seperator As String = txtImpExpSchemaTrennzeichenSonstiges.Text.Trim
            Dim columns As New List(Of String)
            For Each dc As DataGridViewRow In grdImpExpSchemaFelder.Rows
                If CType(dc.Cells(0).Value, Boolean) Then
                    columns.Add(dc.Cells(2).Value.ToString.Trim)
                End If
            Next
            WF.open(strFile, seperator, False)
            WF.line(Join(columns.ToArray, seperator))
            WF.close()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub cmdImpExpAktionStarten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImpExpAktionStarten.Click
        ' A second click while a run is in progress is ignored, so one worker never gets a second
        ' RunWorkerAsync call.
        If bwImpExp.IsBusy Then Exit Sub
        txtImpExpErgebnis.Text = ""
        basis = startAction()
        ' startAction returns Nothing only when no schema name is chosen.
        If basis Is Nothing Then
            txtImpExpErgebnis.ForeColor = Color.Red
            txtImpExpErgebnis.Text = "Es wurde kein Schema ausgewählt!"
        ElseIf Not bwImpExp.IsBusy Then
            txtImpExpErgebnis.Text = basis.Ergebnis
        End If
    End Sub

    ''' <summary>
    ''' Raised on the UI thread, and only after the click handler has returned, so basis already
    ''' holds the object that started the run.
    ''' </summary>
    Private Sub bwImpExp_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwImpExp.RunWorkerCompleted
        txtImpExpErgebnis.Text = basis.Ergebnis
    End Sub

    ''' <summary>
    ''' Call after fetchControls. The leading empty entry in the person-group box means no group
    ''' filter, since startAction treats trimmed empty text as no filter.
    ''' </summary>
    Public Sub ladeDaten()
        ladeUmsetzungslogikenInBoxen()
        cmbImpExpLoeschlogik.Items.Clear()
        For Each k As String In loeschlogiken.Keys
            cmbImpExpLoeschlogik.Items.Add(k)
        Next
        cmbImpExpPersonengruppen.Items.Clear()
        cmbImpExpPersonengruppen.Items.Add("")
        cmbImpExpPersonengruppen.Items.Add("Aktive(r)")
        cmbImpExpPersonengruppen.Items.Add("ehem. Aktive(r)")
        cmbImpExpPersonengruppen.Items.Add("Invalide")
        cmbImpExpPersonengruppen.Items.Add("Waise")
        cmbImpExpPersonengruppen.Items.Add("Waise (lebensl. Zahlung)")
        cmbImpExpPersonengruppen.Items.Add("Witwe(r)")
        cmbImpExpPersonengruppen.Items.Add("Versorgungsempfänger")
        cmbImpExpPersonengruppen.Items.Add("Rentner(in)")
        EigeneSchemas.ladeSpaltenInGrid(grdImpExpSchemaFelder, Nothing)
    End Sub

    ''' <summary>
    ''' Fixed schemas are added first; the dictionary is then replaced by what
    ''' EigeneSchemas.ladeSchemas returns. Each call builds new instances, so an earlier run's
    ''' object stays only in basis.
    ''' </summary>
    Private Sub ladeUmsetzungslogiken()
        umsetzungsLogiken.Clear()
        umsetzungsLogiken.Add("Beamtenrecht", New ImpExpBeamtenrecht(bwImpExp))
        umsetzungsLogiken.Add("Dynamik", New ImpExpDynamik(bwImpExp))
        umsetzungsLogiken.Add("Jubiläumsrückstellung", New ImpExpJubilaeum(bwImpExp))
        umsetzungsLogiken.Add("ATZ Angestellte", New ImpExpAltersteilzeit(bwImpExp))
        umsetzungsLogiken.Add("Kapitalzusage", New ImpExpKapitalzusage(bwImpExp))
        umsetzungsLogiken.Add("Mandant", New ImpExpMandant(bwImpExp))
        umsetzungsLogiken.Add("Vektoren", New ImpExpVektoren(bwImpExp))
        umsetzungsLogiken = EigeneSchemas.ladeSchemas(umsetzungsLogiken, bwImpExp)
    End Sub
    ''' <summary>
    ''' The title box gets a leading empty item so the editor can be cleared; selecting it runs the
    ''' reset branch of the title handler.
    ''' </summary>
    Private Sub ladeUmsetzungslogikenInBoxen()
        cmbImpExpSchema.Items.Clear()
        For Each k As String In umsetzungsLogiken.Keys
            cmbImpExpSchema.Items.Add(k)
        Next
        cmbImpExpSchemaTitel.Items.Clear()
        cmbImpExpSchemaTitel.Items.Add("")
        For Each k As String In umsetzungsLogiken.Keys
            cmbImpExpSchemaTitel.Items.Add(k)
        Next
        cmbImpExpSchemaTitel.SelectedItem = ""
    End Sub

    ''' <summary>
    ''' Copies the columns and items of the form's client list or person list: all items when "Alle"
    ''' is checked, otherwise only the selected ones. For whole stock neither branch runs, so the
    ''' list stays empty.
    ''' </summary>
    Friend Sub reloadAuswahl()
        lstImpExpAuswahl.Items.Clear()
        lstImpExpAuswahl.Columns.Clear()
        If rbImpExpMandanten.Checked Then
            For Each sc As ColumnHeader In frmBestandFunc.globFrmBestand.lstMandanten.Columns
                ' Headers and items are cloned because a ListView header or item can belong to
                ' only one list at a time.
                lstImpExpAuswahl.Columns.Add(sc.Clone)
            Next
            If chkImpExpAlle.Checked Then
                For Each li As ListViewItem In frmBestandFunc.globFrmBestand.lstMandanten.Items
                    Dim liNew As ListViewItem = lstImpExpAuswahl.Items.Add(li.Clone)
                    For Each si As ListViewItem.ListViewSubItem In li.SubItems
                        liNew.SubItems.Add(si)
                    Next
                Next
            Else
                For Each li As ListViewItem In frmBestandFunc.globFrmBestand.lstMandanten.SelectedItems
                    lstImpExpAuswahl.Items.Add(li.Clone)
                Next
            End If
        End If
        If rbImpExpPersonen.Checked Then
            For Each sc As ColumnHeader In frmBestandFunc.globFrmBestand.lstPersonen.Columns
                lstImpExpAuswahl.Columns.Add(sc.Clone)
            Next
            If chkImpExpAlle.Checked Then
                For Each li As ListViewItem In frmBestandFunc.globFrmBestand.lstPersonen.Items
                    lstImpExpAuswahl.Items.Add(li.Clone)
                Next
            Else
                For Each li As ListViewItem In frmBestandFunc.globFrmBestand.lstPersonen.SelectedItems
                    lstImpExpAuswahl.Items.Add(li.Clone)
                Next
            End If
        End If
        lstImpExpAuswahl.HideSelection = True
        lstImpExpAuswahl.Refresh()
        ' Lets the rebuilt list repaint before the handler returns.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The worker must report values inside the bar's Minimum..Maximum range, or setting Value
    ''' throws.
    ''' </summary>
    Private Sub bwImpExp_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwImpExp.ProgressChanged
        pbProgress.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Fills the chosen schema object with path, filter, direction, defaults and delete logic, then
    ''' starts the worker if validate reports nothing. It returns the object even when it stops
    ''' early, so the caller can show its Ergebnis.
    ''' </summary>
    Private Function startAction() As ImpExpBasis
        Dim exp As Boolean = rbImpExpExportieren.Checked
        Dim schema As String = cmbImpExpSchema.Text.Trim
        Dim file As String = txtImpExpImportDaten.Text.Trim
        Dim auswahlFilter As Filter = Nothing
        Dim error_ As String = ""
        If schema = "" Then Return Nothing
        Dim e As ImpExpBasis = umsetzungsLogiken(schema)
        If file = "" Then
            e.Ergebnis = "Es wurde keine Datei ausgewählt!"
            Return e
        End If
        ' A filter is built unless the selection is whole stock with no group and no SQL; for
        ' example whole stock with group "Invalide" sets only Personengruppen, leaving Gruppen and
        ' Personen unset.
        If Not rbImpExpBestand.Checked Or
            Not cmbImpExpPersonengruppen.Text.Trim = "" Or
            Not txtImpExpSQL.Text.Trim = "" Then
            auswahlFilter = New Filter()
            auswahlFilter.Personengruppen = cmbImpExpPersonengruppen.Text.Trim
            auswahlFilter.Query = txtImpExpSQL.Text.Trim
            Dim list As New List(Of Integer)
            For Each i As ListViewItem In lstImpExpAuswahl.Items
                ' Each list item's Tag is converted to Integer, so every item must carry a numeric
                ' Tag.
                list.Add(i.Tag)
            Next
            If rbImpExpMandanten.Checked Then auswahlFilter.Gruppen = list
            If rbImpExpPersonen.Checked Then auswahlFilter.Personen = list
        End If
        ' Defaults are collected only for an import with a non-ImpExpGenerell schema: twelve
        ' entries, each keyed by a Column holding only a fixed name, with the raw control text as
        ' value.
        If Not exp And Not (TypeOf e Is ImpExpGenerell) Then
            Dim vorgaben As New Dictionary(Of Column, String)
            vorgaben.Add(New Column("", "anzZahlungen", ""), cmbImpExpVorgabenAnzZahlungen.Text)
            vorgaben.Add(New Column("", "renteAb", ""), cmbImpExpVorgabenAktEnd.Text)
            vorgaben.Add(New Column("", "hibli", ""), cmbImpExpVorgabenHinRen.Text)
            vorgaben.Add(New Column("", "benutzer", ""), txtImpExpVorgabenBenutzerdefiniert.Text)
            vorgaben.Add(New Column("", "minAnr", ""), txtImpExpVorgabenMindAlterAnrechnung.Text)
            vorgaben.Add(New Column("", "minEintr", ""), txtImpExpVorgabenMindAlterEintritt.Text)
            vorgaben.Add(New Column("", "fwbGRV", ""), txtImpExpFeuerwehrBeamteGRV.Text)
            vorgaben.Add(New Column("", "fwbZu", ""), txtImpExpFeuerwehrBeamteZurechnung.Text)
            vorgaben.Add(New Column("", "agAbschl", ""), txtImpExpAltersgeldAbschlaege.Text)
            vorgaben.Add(New Column("", "agInv", ""), txtImpExpAltersgeldInvaliden.Text)
            vorgaben.Add(New Column("", "agHibli", ""), txtImpExpAltersgeldHinterbliebenen.Text)
            vorgaben.Add(New Column("", "agStg", ""), txtImpExpAltersgeldSterbegeld.Text)
            e.Vorgaben = vorgaben
        End If
        ' Clears earlier results so this run's message starts fresh; the validation error is
        ' appended afterwards.
        e.clearResults()
        If Not e Is Nothing Then
            e.Pfad = file
            e.Filter = auswahlFilter
            e.Export = exp
            ' Text that is not a known key leaves LoeschLogik as it was on this object.
            If loeschlogiken.ContainsKey(cmbImpExpLoeschlogik.Text.Trim) Then e.LoeschLogik = loeschlogiken(cmbImpExpLoeschlogik.Text.Trim)
            error_ = e.validate()
            If error_ = "" Then
                ' Runs on the worker held by the schema object; completion is reported through
                ' bwImpExp_RunWorkerCompleted.
                e.BackgroundWorker.RunWorkerAsync()
            Else
                e.Ergebnis &= error_
            End If
        End If
        Return e
    End Function

    ''' <summary>
    ''' Returns "table.field" for each ticked row, read from cells 3 and 2; a ticked row with table
    ''' "Person" and field "Name" yields "Person.Name".
    ''' </summary>
    Private Function getFields() As List(Of String)
        Dim columns As New List(Of String)
        Dim tables As New List(Of String)
        For Each r As DataGridViewRow In grdImpExpSchemaFelder.Rows
            If CType(r.Cells(0).Value, Boolean) Then
                If Not tables.Contains(r.Cells(3).Value) Then tables.Add(r.Cells(3).Value)
                columns.Add(r.Cells(3).Value & "." & r.Cells(2).Value)
            End If
        Next
        Return columns
    End Function
End Module

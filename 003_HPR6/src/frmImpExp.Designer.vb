<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImpExp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImpExp))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grdImpExpLog = New System.Windows.Forms.DataGridView()
        Me.colImpExpLogZeile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpExpLogMeldung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gbImpExpErgebnis = New System.Windows.Forms.GroupBox()
        Me.txtImpExpTime = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblImpExpUngueltig = New System.Windows.Forms.Label()
        Me.lblImpExpAktualisiert = New System.Windows.Forms.Label()
        Me.lblImpExpErstellt = New System.Windows.Forms.Label()
        Me.lblImpExpFehlerhaft = New System.Windows.Forms.Label()
        Me.txtImpExpUngueltig = New System.Windows.Forms.TextBox()
        Me.txtImpExpAktualisiert = New System.Windows.Forms.TextBox()
        Me.txtImpExpErstellt = New System.Windows.Forms.TextBox()
        Me.txtImpExpFehlerhaft = New System.Windows.Forms.TextBox()
        Me.lblImpExpFehlerfrei = New System.Windows.Forms.Label()
        Me.txtImpExpFehlerfrei = New System.Windows.Forms.TextBox()
        Me.txtImpExpGelesen = New System.Windows.Forms.TextBox()
        Me.lblImpExpGelesen = New System.Windows.Forms.Label()
        Me.grbImportExport = New System.Windows.Forms.GroupBox()
        Me.cmdImExpCancel = New System.Windows.Forms.Button()
        Me.cmdImpExpExport = New System.Windows.Forms.Button()
        Me.cmdImpExpImport = New System.Windows.Forms.Button()
        Me.cmbImpExpSchema = New System.Windows.Forms.ComboBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.cmdImpExpSchemaSpeichern = New System.Windows.Forms.ToolStripButton()
        Me.cmdImpExpSchemaLöschen = New System.Windows.Forms.ToolStripButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tbImpExpGenerell = New System.Windows.Forms.TabPage()
        Me.cmdImpExpKonvertierungsEditor = New System.Windows.Forms.Button()
        Me.chkOverwriteExistingFile = New System.Windows.Forms.CheckBox()
        Me.chkImpExpVektoren = New System.Windows.Forms.CheckBox()
        Me.cmbImpExpKonvertierung = New System.Windows.Forms.ComboBox()
        Me.lblImpExpKonvertierung = New System.Windows.Forms.Label()
        Me.lblImpExpLoeschlogik = New System.Windows.Forms.Label()
        Me.cmbImpExpLoeschlogik = New System.Windows.Forms.ComboBox()
        Me.chkImpExpPersonenAnlegen = New System.Windows.Forms.CheckBox()
        Me.lblImpExpSeparator = New System.Windows.Forms.Label()
        Me.txtImpExpSeparator = New System.Windows.Forms.TextBox()
        Me.lblImpExpLog = New System.Windows.Forms.Label()
        Me.txtImpExpLog = New System.Windows.Forms.TextBox()
        Me.cmdImpExpLog = New System.Windows.Forms.Button()
        Me.cmdImpExpPfad = New System.Windows.Forms.Button()
        Me.txtImpExpPfad = New System.Windows.Forms.TextBox()
        Me.lblImpExpPfad = New System.Windows.Forms.Label()
        Me.txtImpExpName = New System.Windows.Forms.TextBox()
        Me.lblImpExpName = New System.Windows.Forms.Label()
        Me.tbImpExpWhere = New System.Windows.Forms.TabPage()
        Me.lblImpExpSQLAbfrage = New System.Windows.Forms.Label()
        Me.txtImpExpSQLAbfrage = New System.Windows.Forms.TextBox()
        Me.lblImpExpPersonengruppe = New System.Windows.Forms.Label()
        Me.chklsbImpExpPersonengruppe = New System.Windows.Forms.CheckedListBox()
        Me.lblImpExpVersorgungsart = New System.Windows.Forms.Label()
        Me.chklsbImpExpVersorgungsart = New System.Windows.Forms.CheckedListBox()
        Me.chkImpExpFieldsOnlySelected = New System.Windows.Forms.CheckBox()
        Me.txtImpExpFieldsSuche = New System.Windows.Forms.TextBox()
        Me.lblImpExpSuche = New System.Windows.Forms.Label()
        Me.grdImpExpFields = New System.Windows.Forms.DataGridView()
        Me.colImportExportSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colImportExportName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImportExportLabel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImportExportTabelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImportExportNummer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImportExportDatentyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImportExportAlias = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImportExportFieldsDefault = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImportExportFieldsWerteIgnorieren = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.mnuImpExpFields = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuImpExpFieldsAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpExpFieldsTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImpExpFieldsOverview = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpExpFieldsMinOverview = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImpExpFieldsShowData = New System.Windows.Forms.ToolStripMenuItem()
        Me.HPRMsg = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pbImportExport = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblImpExpState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdImpExpLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbImpExpErgebnis.SuspendLayout()
        Me.grbImportExport.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tbImpExpGenerell.SuspendLayout()
        Me.tbImpExpWhere.SuspendLayout()
        CType(Me.grdImpExpFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuImpExpFields.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdImpExpLog)
        Me.SplitContainer1.Panel1.Controls.Add(Me.gbImpExpErgebnis)
        Me.SplitContainer1.Panel1.Controls.Add(Me.grbImportExport)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1118, 782)
        Me.SplitContainer1.SplitterDistance = 372
        Me.SplitContainer1.TabIndex = 0
        '
        'grdImpExpLog
        '
        Me.grdImpExpLog.AllowUserToAddRows = False
        Me.grdImpExpLog.AllowUserToDeleteRows = False
        Me.grdImpExpLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdImpExpLog.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdImpExpLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdImpExpLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colImpExpLogZeile, Me.colImpExpLogMeldung})
        Me.grdImpExpLog.Location = New System.Drawing.Point(3, 366)
        Me.grdImpExpLog.Name = "grdImpExpLog"
        Me.grdImpExpLog.ReadOnly = True
        Me.grdImpExpLog.RowHeadersVisible = False
        Me.grdImpExpLog.Size = New System.Drawing.Size(366, 416)
        Me.grdImpExpLog.TabIndex = 3
        '
        'colImpExpLogZeile
        '
        Me.colImpExpLogZeile.FillWeight = 20.0!
        Me.colImpExpLogZeile.HeaderText = "Zeile"
        Me.colImpExpLogZeile.Name = "colImpExpLogZeile"
        Me.colImpExpLogZeile.ReadOnly = True
        '
        'colImpExpLogMeldung
        '
        Me.colImpExpLogMeldung.HeaderText = "Meldung"
        Me.colImpExpLogMeldung.Name = "colImpExpLogMeldung"
        Me.colImpExpLogMeldung.ReadOnly = True
        '
        'gbImpExpErgebnis
        '
        Me.gbImpExpErgebnis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbImpExpErgebnis.Controls.Add(Me.txtImpExpTime)
        Me.gbImpExpErgebnis.Controls.Add(Me.Label1)
        Me.gbImpExpErgebnis.Controls.Add(Me.lblImpExpUngueltig)
        Me.gbImpExpErgebnis.Controls.Add(Me.lblImpExpAktualisiert)
        Me.gbImpExpErgebnis.Controls.Add(Me.lblImpExpErstellt)
        Me.gbImpExpErgebnis.Controls.Add(Me.lblImpExpFehlerhaft)
        Me.gbImpExpErgebnis.Controls.Add(Me.txtImpExpUngueltig)
        Me.gbImpExpErgebnis.Controls.Add(Me.txtImpExpAktualisiert)
        Me.gbImpExpErgebnis.Controls.Add(Me.txtImpExpErstellt)
        Me.gbImpExpErgebnis.Controls.Add(Me.txtImpExpFehlerhaft)
        Me.gbImpExpErgebnis.Controls.Add(Me.lblImpExpFehlerfrei)
        Me.gbImpExpErgebnis.Controls.Add(Me.txtImpExpFehlerfrei)
        Me.gbImpExpErgebnis.Controls.Add(Me.txtImpExpGelesen)
        Me.gbImpExpErgebnis.Controls.Add(Me.lblImpExpGelesen)
        Me.gbImpExpErgebnis.Location = New System.Drawing.Point(3, 142)
        Me.gbImpExpErgebnis.Name = "gbImpExpErgebnis"
        Me.gbImpExpErgebnis.Size = New System.Drawing.Size(367, 218)
        Me.gbImpExpErgebnis.TabIndex = 2
        Me.gbImpExpErgebnis.TabStop = False
        Me.gbImpExpErgebnis.Text = "Ergebnis"
        '
        'txtImpExpTime
        '
        Me.txtImpExpTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpExpTime.Location = New System.Drawing.Point(75, 183)
        Me.txtImpExpTime.Name = "txtImpExpTime"
        Me.txtImpExpTime.ReadOnly = True
        Me.txtImpExpTime.Size = New System.Drawing.Size(285, 20)
        Me.txtImpExpTime.TabIndex = 13
        Me.txtImpExpTime.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 186)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Zeit (in s)"
        '
        'lblImpExpUngueltig
        '
        Me.lblImpExpUngueltig.AutoSize = True
        Me.lblImpExpUngueltig.Location = New System.Drawing.Point(3, 160)
        Me.lblImpExpUngueltig.Name = "lblImpExpUngueltig"
        Me.lblImpExpUngueltig.Size = New System.Drawing.Size(52, 13)
        Me.lblImpExpUngueltig.TabIndex = 11
        Me.lblImpExpUngueltig.Text = "Ungueltig"
        '
        'lblImpExpAktualisiert
        '
        Me.lblImpExpAktualisiert.AutoSize = True
        Me.lblImpExpAktualisiert.Location = New System.Drawing.Point(3, 134)
        Me.lblImpExpAktualisiert.Name = "lblImpExpAktualisiert"
        Me.lblImpExpAktualisiert.Size = New System.Drawing.Size(58, 13)
        Me.lblImpExpAktualisiert.TabIndex = 10
        Me.lblImpExpAktualisiert.Text = "Aktualisiert"
        '
        'lblImpExpErstellt
        '
        Me.lblImpExpErstellt.AutoSize = True
        Me.lblImpExpErstellt.Location = New System.Drawing.Point(3, 108)
        Me.lblImpExpErstellt.Name = "lblImpExpErstellt"
        Me.lblImpExpErstellt.Size = New System.Drawing.Size(38, 13)
        Me.lblImpExpErstellt.TabIndex = 9
        Me.lblImpExpErstellt.Text = "Erstellt"
        '
        'lblImpExpFehlerhaft
        '
        Me.lblImpExpFehlerhaft.AutoSize = True
        Me.lblImpExpFehlerhaft.Location = New System.Drawing.Point(3, 82)
        Me.lblImpExpFehlerhaft.Name = "lblImpExpFehlerhaft"
        Me.lblImpExpFehlerhaft.Size = New System.Drawing.Size(54, 13)
        Me.lblImpExpFehlerhaft.TabIndex = 8
        Me.lblImpExpFehlerhaft.Text = "Fehlerhaft"
        '
        'txtImpExpUngueltig
        '
        Me.txtImpExpUngueltig.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpExpUngueltig.Location = New System.Drawing.Point(75, 157)
        Me.txtImpExpUngueltig.Name = "txtImpExpUngueltig"
        Me.txtImpExpUngueltig.ReadOnly = True
        Me.txtImpExpUngueltig.Size = New System.Drawing.Size(285, 20)
        Me.txtImpExpUngueltig.TabIndex = 7
        Me.txtImpExpUngueltig.Text = "0"
        '
        'txtImpExpAktualisiert
        '
        Me.txtImpExpAktualisiert.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpExpAktualisiert.Location = New System.Drawing.Point(75, 131)
        Me.txtImpExpAktualisiert.Name = "txtImpExpAktualisiert"
        Me.txtImpExpAktualisiert.ReadOnly = True
        Me.txtImpExpAktualisiert.Size = New System.Drawing.Size(285, 20)
        Me.txtImpExpAktualisiert.TabIndex = 6
        Me.txtImpExpAktualisiert.Text = "0"
        '
        'txtImpExpErstellt
        '
        Me.txtImpExpErstellt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpExpErstellt.Location = New System.Drawing.Point(75, 105)
        Me.txtImpExpErstellt.Name = "txtImpExpErstellt"
        Me.txtImpExpErstellt.ReadOnly = True
        Me.txtImpExpErstellt.Size = New System.Drawing.Size(285, 20)
        Me.txtImpExpErstellt.TabIndex = 5
        Me.txtImpExpErstellt.Text = "0"
        '
        'txtImpExpFehlerhaft
        '
        Me.txtImpExpFehlerhaft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpExpFehlerhaft.Location = New System.Drawing.Point(75, 79)
        Me.txtImpExpFehlerhaft.Name = "txtImpExpFehlerhaft"
        Me.txtImpExpFehlerhaft.ReadOnly = True
        Me.txtImpExpFehlerhaft.Size = New System.Drawing.Size(285, 20)
        Me.txtImpExpFehlerhaft.TabIndex = 4
        Me.txtImpExpFehlerhaft.Text = "0"
        '
        'lblImpExpFehlerfrei
        '
        Me.lblImpExpFehlerfrei.AutoSize = True
        Me.lblImpExpFehlerfrei.Location = New System.Drawing.Point(3, 56)
        Me.lblImpExpFehlerfrei.Name = "lblImpExpFehlerfrei"
        Me.lblImpExpFehlerfrei.Size = New System.Drawing.Size(50, 13)
        Me.lblImpExpFehlerfrei.TabIndex = 3
        Me.lblImpExpFehlerfrei.Text = "Fehlerfrei"
        '
        'txtImpExpFehlerfrei
        '
        Me.txtImpExpFehlerfrei.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpExpFehlerfrei.Location = New System.Drawing.Point(75, 53)
        Me.txtImpExpFehlerfrei.Name = "txtImpExpFehlerfrei"
        Me.txtImpExpFehlerfrei.ReadOnly = True
        Me.txtImpExpFehlerfrei.Size = New System.Drawing.Size(285, 20)
        Me.txtImpExpFehlerfrei.TabIndex = 2
        Me.txtImpExpFehlerfrei.Text = "0"
        '
        'txtImpExpGelesen
        '
        Me.txtImpExpGelesen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpExpGelesen.Location = New System.Drawing.Point(75, 27)
        Me.txtImpExpGelesen.Name = "txtImpExpGelesen"
        Me.txtImpExpGelesen.ReadOnly = True
        Me.txtImpExpGelesen.Size = New System.Drawing.Size(285, 20)
        Me.txtImpExpGelesen.TabIndex = 1
        Me.txtImpExpGelesen.Text = "0"
        '
        'lblImpExpGelesen
        '
        Me.lblImpExpGelesen.AutoSize = True
        Me.lblImpExpGelesen.Location = New System.Drawing.Point(3, 30)
        Me.lblImpExpGelesen.Name = "lblImpExpGelesen"
        Me.lblImpExpGelesen.Size = New System.Drawing.Size(46, 13)
        Me.lblImpExpGelesen.TabIndex = 0
        Me.lblImpExpGelesen.Text = "Gelesen"
        '
        'grbImportExport
        '
        Me.grbImportExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbImportExport.Controls.Add(Me.cmdImExpCancel)
        Me.grbImportExport.Controls.Add(Me.cmdImpExpExport)
        Me.grbImportExport.Controls.Add(Me.cmdImpExpImport)
        Me.grbImportExport.Controls.Add(Me.cmbImpExpSchema)
        Me.grbImportExport.Location = New System.Drawing.Point(3, 3)
        Me.grbImportExport.Name = "grbImportExport"
        Me.grbImportExport.Size = New System.Drawing.Size(366, 133)
        Me.grbImportExport.TabIndex = 1
        Me.grbImportExport.TabStop = False
        Me.grbImportExport.Text = "Import / Export"
        '
        'cmdImExpCancel
        '
        Me.cmdImExpCancel.Location = New System.Drawing.Point(6, 102)
        Me.cmdImExpCancel.Name = "cmdImExpCancel"
        Me.cmdImExpCancel.Size = New System.Drawing.Size(354, 23)
        Me.cmdImExpCancel.TabIndex = 3
        Me.cmdImExpCancel.Text = "Abbrechen"
        Me.cmdImExpCancel.UseVisualStyleBackColor = True
        Me.cmdImExpCancel.Visible = False
        '
        'cmdImpExpExport
        '
        Me.cmdImpExpExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImpExpExport.Location = New System.Drawing.Point(6, 75)
        Me.cmdImpExpExport.Name = "cmdImpExpExport"
        Me.cmdImpExpExport.Size = New System.Drawing.Size(354, 23)
        Me.cmdImpExpExport.TabIndex = 2
        Me.cmdImpExpExport.Text = "Export"
        Me.cmdImpExpExport.UseVisualStyleBackColor = True
        '
        'cmdImpExpImport
        '
        Me.cmdImpExpImport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImpExpImport.Location = New System.Drawing.Point(6, 46)
        Me.cmdImpExpImport.Name = "cmdImpExpImport"
        Me.cmdImpExpImport.Size = New System.Drawing.Size(354, 23)
        Me.cmdImpExpImport.TabIndex = 1
        Me.cmdImpExpImport.Text = "Import"
        Me.cmdImpExpImport.UseVisualStyleBackColor = True
        '
        'cmbImpExpSchema
        '
        Me.cmbImpExpSchema.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbImpExpSchema.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImpExpSchema.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cmbImpExpSchema, "802")
        Me.HelpProvider1.SetHelpNavigator(Me.cmbImpExpSchema, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbImpExpSchema.Location = New System.Drawing.Point(6, 19)
        Me.cmbImpExpSchema.Name = "cmbImpExpSchema"
        Me.HelpProvider1.SetShowHelp(Me.cmbImpExpSchema, True)
        Me.cmbImpExpSchema.Size = New System.Drawing.Size(354, 21)
        Me.cmbImpExpSchema.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ToolStrip1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.TabControl1)
        Me.SplitContainer2.Panel1MinSize = 250
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.chkImpExpFieldsOnlySelected)
        Me.SplitContainer2.Panel2.Controls.Add(Me.txtImpExpFieldsSuche)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lblImpExpSuche)
        Me.SplitContainer2.Panel2.Controls.Add(Me.grdImpExpFields)
        Me.SplitContainer2.Size = New System.Drawing.Size(742, 782)
        Me.SplitContainer2.SplitterDistance = 250
        Me.SplitContainer2.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdImpExpSchemaSpeichern, Me.cmdImpExpSchemaLöschen})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(742, 25)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'cmdImpExpSchemaSpeichern
        '
        Me.cmdImpExpSchemaSpeichern.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdImpExpSchemaSpeichern.Image = CType(resources.GetObject("cmdImpExpSchemaSpeichern.Image"), System.Drawing.Image)
        Me.cmdImpExpSchemaSpeichern.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdImpExpSchemaSpeichern.Name = "cmdImpExpSchemaSpeichern"
        Me.cmdImpExpSchemaSpeichern.Size = New System.Drawing.Size(23, 22)
        Me.cmdImpExpSchemaSpeichern.Text = "ToolStripButton1"
        '
        'cmdImpExpSchemaLöschen
        '
        Me.cmdImpExpSchemaLöschen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdImpExpSchemaLöschen.Image = CType(resources.GetObject("cmdImpExpSchemaLöschen.Image"), System.Drawing.Image)
        Me.cmdImpExpSchemaLöschen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdImpExpSchemaLöschen.Name = "cmdImpExpSchemaLöschen"
        Me.cmdImpExpSchemaLöschen.Size = New System.Drawing.Size(23, 22)
        Me.cmdImpExpSchemaLöschen.Text = "ToolStripButton1"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbImpExpGenerell)
        Me.TabControl1.Controls.Add(Me.tbImpExpWhere)
        Me.TabControl1.Location = New System.Drawing.Point(0, 28)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(742, 220)
        Me.TabControl1.TabIndex = 0
        '
        'tbImpExpGenerell
        '
        Me.tbImpExpGenerell.Controls.Add(Me.cmdImpExpKonvertierungsEditor)
        Me.tbImpExpGenerell.Controls.Add(Me.chkOverwriteExistingFile)
        Me.tbImpExpGenerell.Controls.Add(Me.chkImpExpVektoren)
        Me.tbImpExpGenerell.Controls.Add(Me.cmbImpExpKonvertierung)
        Me.tbImpExpGenerell.Controls.Add(Me.lblImpExpKonvertierung)
        Me.tbImpExpGenerell.Controls.Add(Me.lblImpExpLoeschlogik)
        Me.tbImpExpGenerell.Controls.Add(Me.cmbImpExpLoeschlogik)
        Me.tbImpExpGenerell.Controls.Add(Me.chkImpExpPersonenAnlegen)
        Me.tbImpExpGenerell.Controls.Add(Me.lblImpExpSeparator)
        Me.tbImpExpGenerell.Controls.Add(Me.txtImpExpSeparator)
        Me.tbImpExpGenerell.Controls.Add(Me.lblImpExpLog)
        Me.tbImpExpGenerell.Controls.Add(Me.txtImpExpLog)
        Me.tbImpExpGenerell.Controls.Add(Me.cmdImpExpLog)
        Me.tbImpExpGenerell.Controls.Add(Me.cmdImpExpPfad)
        Me.tbImpExpGenerell.Controls.Add(Me.txtImpExpPfad)
        Me.tbImpExpGenerell.Controls.Add(Me.lblImpExpPfad)
        Me.tbImpExpGenerell.Controls.Add(Me.txtImpExpName)
        Me.tbImpExpGenerell.Controls.Add(Me.lblImpExpName)
        Me.tbImpExpGenerell.Location = New System.Drawing.Point(4, 22)
        Me.tbImpExpGenerell.Name = "tbImpExpGenerell"
        Me.tbImpExpGenerell.Padding = New System.Windows.Forms.Padding(3)
        Me.tbImpExpGenerell.Size = New System.Drawing.Size(734, 194)
        Me.tbImpExpGenerell.TabIndex = 0
        Me.tbImpExpGenerell.Text = "Generell"
        Me.tbImpExpGenerell.UseVisualStyleBackColor = True
        '
        'cmdImpExpKonvertierungsEditor
        '
        Me.cmdImpExpKonvertierungsEditor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImpExpKonvertierungsEditor.Enabled = False
        Me.cmdImpExpKonvertierungsEditor.Location = New System.Drawing.Point(606, 162)
        Me.cmdImpExpKonvertierungsEditor.Name = "cmdImpExpKonvertierungsEditor"
        Me.cmdImpExpKonvertierungsEditor.Size = New System.Drawing.Size(122, 23)
        Me.cmdImpExpKonvertierungsEditor.TabIndex = 17
        Me.cmdImpExpKonvertierungsEditor.Text = "Konvertierungs-Editor"
        Me.cmdImpExpKonvertierungsEditor.UseVisualStyleBackColor = True
        Me.cmdImpExpKonvertierungsEditor.Visible = False
        '
        'chkOverwriteExistingFile
        '
        Me.chkOverwriteExistingFile.AutoSize = True
        Me.chkOverwriteExistingFile.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOverwriteExistingFile.Enabled = False
        Me.chkOverwriteExistingFile.Location = New System.Drawing.Point(239, 166)
        Me.chkOverwriteExistingFile.Name = "chkOverwriteExistingFile"
        Me.chkOverwriteExistingFile.Size = New System.Drawing.Size(227, 17)
        Me.chkOverwriteExistingFile.TabIndex = 16
        Me.chkOverwriteExistingFile.Text = "Datei mit konvertierter Datei überschreiben"
        Me.chkOverwriteExistingFile.UseVisualStyleBackColor = True
        '
        'chkImpExpVektoren
        '
        Me.chkImpExpVektoren.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HelpProvider1.SetHelpKeyword(Me.chkImpExpVektoren, "80110")
        Me.HelpProvider1.SetHelpNavigator(Me.chkImpExpVektoren, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chkImpExpVektoren.Location = New System.Drawing.Point(6, 163)
        Me.chkImpExpVektoren.Name = "chkImpExpVektoren"
        Me.HelpProvider1.SetShowHelp(Me.chkImpExpVektoren, True)
        Me.chkImpExpVektoren.Size = New System.Drawing.Size(152, 24)
        Me.chkImpExpVektoren.TabIndex = 15
        Me.chkImpExpVektoren.Text = "Vektoren berechnen"
        Me.chkImpExpVektoren.UseVisualStyleBackColor = True
        '
        'cmbImpExpKonvertierung
        '
        Me.cmbImpExpKonvertierung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbImpExpKonvertierung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImpExpKonvertierung.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cmbImpExpKonvertierung, "8018")
        Me.HelpProvider1.SetHelpNavigator(Me.cmbImpExpKonvertierung, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbImpExpKonvertierung.Items.AddRange(New Object() {"keine Konvertierung", CONV_BSS, CONV_USS})
        Me.cmbImpExpKonvertierung.Location = New System.Drawing.Point(143, 137)
        Me.cmbImpExpKonvertierung.Name = "cmbImpExpKonvertierung"
        Me.HelpProvider1.SetShowHelp(Me.cmbImpExpKonvertierung, True)
        Me.cmbImpExpKonvertierung.Size = New System.Drawing.Size(585, 21)
        Me.cmbImpExpKonvertierung.TabIndex = 14
        '
        'lblImpExpKonvertierung
        '
        Me.lblImpExpKonvertierung.AutoSize = True
        Me.lblImpExpKonvertierung.Location = New System.Drawing.Point(6, 140)
        Me.lblImpExpKonvertierung.Name = "lblImpExpKonvertierung"
        Me.lblImpExpKonvertierung.Size = New System.Drawing.Size(73, 13)
        Me.lblImpExpKonvertierung.TabIndex = 13
        Me.lblImpExpKonvertierung.Text = "Konvertierung"
        '
        'lblImpExpLoeschlogik
        '
        Me.lblImpExpLoeschlogik.AutoSize = True
        Me.lblImpExpLoeschlogik.Location = New System.Drawing.Point(6, 113)
        Me.lblImpExpLoeschlogik.Name = "lblImpExpLoeschlogik"
        Me.lblImpExpLoeschlogik.Size = New System.Drawing.Size(58, 13)
        Me.lblImpExpLoeschlogik.TabIndex = 12
        Me.lblImpExpLoeschlogik.Text = "Löschlogik"
        '
        'cmbImpExpLoeschlogik
        '
        Me.cmbImpExpLoeschlogik.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbImpExpLoeschlogik.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImpExpLoeschlogik.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cmbImpExpLoeschlogik, "8017")
        Me.HelpProvider1.SetHelpNavigator(Me.cmbImpExpLoeschlogik, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbImpExpLoeschlogik.Items.AddRange(New Object() {"Nichts löschen", "Alle Personen des gesamten Bestandes", "Alle Personen und alle Mandanten", "Alle Personen von importierten Mandanten"})
        Me.cmbImpExpLoeschlogik.Location = New System.Drawing.Point(143, 110)
        Me.cmbImpExpLoeschlogik.Name = "cmbImpExpLoeschlogik"
        Me.HelpProvider1.SetShowHelp(Me.cmbImpExpLoeschlogik, True)
        Me.cmbImpExpLoeschlogik.Size = New System.Drawing.Size(585, 21)
        Me.cmbImpExpLoeschlogik.TabIndex = 11
        '
        'chkImpExpPersonenAnlegen
        '
        Me.chkImpExpPersonenAnlegen.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.chkImpExpPersonenAnlegen, "8016")
        Me.HelpProvider1.SetHelpNavigator(Me.chkImpExpPersonenAnlegen, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chkImpExpPersonenAnlegen.Location = New System.Drawing.Point(274, 87)
        Me.chkImpExpPersonenAnlegen.Name = "chkImpExpPersonenAnlegen"
        Me.HelpProvider1.SetShowHelp(Me.chkImpExpPersonenAnlegen, True)
        Me.chkImpExpPersonenAnlegen.Size = New System.Drawing.Size(156, 17)
        Me.chkImpExpPersonenAnlegen.TabIndex = 10
        Me.chkImpExpPersonenAnlegen.Text = "fehlende Personen anlegen"
        Me.chkImpExpPersonenAnlegen.UseVisualStyleBackColor = True
        '
        'lblImpExpSeparator
        '
        Me.lblImpExpSeparator.AutoSize = True
        Me.lblImpExpSeparator.Location = New System.Drawing.Point(6, 88)
        Me.lblImpExpSeparator.Name = "lblImpExpSeparator"
        Me.lblImpExpSeparator.Size = New System.Drawing.Size(53, 13)
        Me.lblImpExpSeparator.TabIndex = 9
        Me.lblImpExpSeparator.Text = "Separator"
        '
        'txtImpExpSeparator
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtImpExpSeparator, "8015")
        Me.HelpProvider1.SetHelpNavigator(Me.txtImpExpSeparator, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtImpExpSeparator.Location = New System.Drawing.Point(143, 84)
        Me.txtImpExpSeparator.Name = "txtImpExpSeparator"
        Me.HelpProvider1.SetShowHelp(Me.txtImpExpSeparator, True)
        Me.txtImpExpSeparator.Size = New System.Drawing.Size(100, 20)
        Me.txtImpExpSeparator.TabIndex = 8
        Me.txtImpExpSeparator.Text = ";"
        '
        'lblImpExpLog
        '
        Me.lblImpExpLog.AutoSize = True
        Me.lblImpExpLog.Location = New System.Drawing.Point(6, 61)
        Me.lblImpExpLog.Name = "lblImpExpLog"
        Me.lblImpExpLog.Size = New System.Drawing.Size(53, 13)
        Me.lblImpExpLog.TabIndex = 7
        Me.lblImpExpLog.Text = "Log-Datei"
        '
        'txtImpExpLog
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtImpExpLog, "8014")
        Me.HelpProvider1.SetHelpNavigator(Me.txtImpExpLog, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtImpExpLog.Location = New System.Drawing.Point(143, 58)
        Me.txtImpExpLog.Name = "txtImpExpLog"
        Me.HelpProvider1.SetShowHelp(Me.txtImpExpLog, True)
        Me.txtImpExpLog.Size = New System.Drawing.Size(548, 20)
        Me.txtImpExpLog.TabIndex = 6
        '
        'cmdImpExpLog
        '
        Me.cmdImpExpLog.Location = New System.Drawing.Point(697, 58)
        Me.cmdImpExpLog.Name = "cmdImpExpLog"
        Me.cmdImpExpLog.Size = New System.Drawing.Size(31, 20)
        Me.cmdImpExpLog.TabIndex = 5
        Me.cmdImpExpLog.Text = "..."
        Me.cmdImpExpLog.UseVisualStyleBackColor = True
        '
        'cmdImpExpPfad
        '
        Me.cmdImpExpPfad.Location = New System.Drawing.Point(697, 32)
        Me.cmdImpExpPfad.Name = "cmdImpExpPfad"
        Me.cmdImpExpPfad.Size = New System.Drawing.Size(31, 20)
        Me.cmdImpExpPfad.TabIndex = 4
        Me.cmdImpExpPfad.Text = "..."
        Me.cmdImpExpPfad.UseVisualStyleBackColor = True
        '
        'txtImpExpPfad
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtImpExpPfad, "8013")
        Me.HelpProvider1.SetHelpNavigator(Me.txtImpExpPfad, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtImpExpPfad.Location = New System.Drawing.Point(143, 32)
        Me.txtImpExpPfad.Name = "txtImpExpPfad"
        Me.HelpProvider1.SetShowHelp(Me.txtImpExpPfad, True)
        Me.txtImpExpPfad.Size = New System.Drawing.Size(548, 20)
        Me.txtImpExpPfad.TabIndex = 3
        '
        'lblImpExpPfad
        '
        Me.lblImpExpPfad.AutoSize = True
        Me.lblImpExpPfad.Location = New System.Drawing.Point(6, 36)
        Me.lblImpExpPfad.Name = "lblImpExpPfad"
        Me.lblImpExpPfad.Size = New System.Drawing.Size(108, 13)
        Me.lblImpExpPfad.TabIndex = 2
        Me.lblImpExpPfad.Text = "Import / Export - Pfad"
        '
        'txtImpExpName
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtImpExpName, "8012")
        Me.HelpProvider1.SetHelpNavigator(Me.txtImpExpName, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtImpExpName.Location = New System.Drawing.Point(143, 6)
        Me.txtImpExpName.Name = "txtImpExpName"
        Me.HelpProvider1.SetShowHelp(Me.txtImpExpName, True)
        Me.txtImpExpName.Size = New System.Drawing.Size(585, 20)
        Me.txtImpExpName.TabIndex = 1
        '
        'lblImpExpName
        '
        Me.lblImpExpName.AutoSize = True
        Me.lblImpExpName.Location = New System.Drawing.Point(6, 9)
        Me.lblImpExpName.Name = "lblImpExpName"
        Me.lblImpExpName.Size = New System.Drawing.Size(77, 13)
        Me.lblImpExpName.TabIndex = 0
        Me.lblImpExpName.Text = "Schema-Name"
        '
        'tbImpExpWhere
        '
        Me.tbImpExpWhere.Controls.Add(Me.lblImpExpSQLAbfrage)
        Me.tbImpExpWhere.Controls.Add(Me.txtImpExpSQLAbfrage)
        Me.tbImpExpWhere.Controls.Add(Me.lblImpExpPersonengruppe)
        Me.tbImpExpWhere.Controls.Add(Me.chklsbImpExpPersonengruppe)
        Me.tbImpExpWhere.Controls.Add(Me.lblImpExpVersorgungsart)
        Me.tbImpExpWhere.Controls.Add(Me.chklsbImpExpVersorgungsart)
        Me.tbImpExpWhere.Location = New System.Drawing.Point(4, 22)
        Me.tbImpExpWhere.Name = "tbImpExpWhere"
        Me.tbImpExpWhere.Padding = New System.Windows.Forms.Padding(3)
        Me.tbImpExpWhere.Size = New System.Drawing.Size(734, 194)
        Me.tbImpExpWhere.TabIndex = 1
        Me.tbImpExpWhere.Text = "Eingrenzung"
        Me.tbImpExpWhere.UseVisualStyleBackColor = True
        '
        'lblImpExpSQLAbfrage
        '
        Me.lblImpExpSQLAbfrage.AutoSize = True
        Me.lblImpExpSQLAbfrage.Location = New System.Drawing.Point(351, 4)
        Me.lblImpExpSQLAbfrage.Name = "lblImpExpSQLAbfrage"
        Me.lblImpExpSQLAbfrage.Size = New System.Drawing.Size(68, 13)
        Me.lblImpExpSQLAbfrage.TabIndex = 5
        Me.lblImpExpSQLAbfrage.Text = "SQL-Abfrage"
        '
        'txtImpExpSQLAbfrage
        '
        Me.txtImpExpSQLAbfrage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.txtImpExpSQLAbfrage, "801")
        Me.HelpProvider1.SetHelpNavigator(Me.txtImpExpSQLAbfrage, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtImpExpSQLAbfrage.Location = New System.Drawing.Point(351, 18)
        Me.txtImpExpSQLAbfrage.Multiline = True
        Me.txtImpExpSQLAbfrage.Name = "txtImpExpSQLAbfrage"
        Me.HelpProvider1.SetShowHelp(Me.txtImpExpSQLAbfrage, True)
        Me.txtImpExpSQLAbfrage.Size = New System.Drawing.Size(375, 170)
        Me.txtImpExpSQLAbfrage.TabIndex = 4
        '
        'lblImpExpPersonengruppe
        '
        Me.lblImpExpPersonengruppe.AutoSize = True
        Me.lblImpExpPersonengruppe.Location = New System.Drawing.Point(174, 4)
        Me.lblImpExpPersonengruppe.Name = "lblImpExpPersonengruppe"
        Me.lblImpExpPersonengruppe.Size = New System.Drawing.Size(85, 13)
        Me.lblImpExpPersonengruppe.TabIndex = 3
        Me.lblImpExpPersonengruppe.Text = "Personengruppe"
        '
        'chklsbImpExpPersonengruppe
        '
        Me.chklsbImpExpPersonengruppe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chklsbImpExpPersonengruppe.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.chklsbImpExpPersonengruppe, "801")
        Me.HelpProvider1.SetHelpNavigator(Me.chklsbImpExpPersonengruppe, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chklsbImpExpPersonengruppe.Items.AddRange(New Object() {"Aktive(r)", "ehem. Aktive(r)", "Rentner(in)", "Versorgungsempfänger", "Waise", "Waise (lebensl. Zahlung)", "Witwe(r)", "Invalide"})
        Me.chklsbImpExpPersonengruppe.Location = New System.Drawing.Point(177, 18)
        Me.chklsbImpExpPersonengruppe.Name = "chklsbImpExpPersonengruppe"
        Me.HelpProvider1.SetShowHelp(Me.chklsbImpExpPersonengruppe, True)
        Me.chklsbImpExpPersonengruppe.Size = New System.Drawing.Size(168, 154)
        Me.chklsbImpExpPersonengruppe.TabIndex = 2
        '
        'lblImpExpVersorgungsart
        '
        Me.lblImpExpVersorgungsart.AutoSize = True
        Me.lblImpExpVersorgungsart.Location = New System.Drawing.Point(0, 4)
        Me.lblImpExpVersorgungsart.Name = "lblImpExpVersorgungsart"
        Me.lblImpExpVersorgungsart.Size = New System.Drawing.Size(78, 13)
        Me.lblImpExpVersorgungsart.TabIndex = 1
        Me.lblImpExpVersorgungsart.Text = "Versorgungsart"
        '
        'chklsbImpExpVersorgungsart
        '
        Me.chklsbImpExpVersorgungsart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chklsbImpExpVersorgungsart.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.chklsbImpExpVersorgungsart, "801")
        Me.HelpProvider1.SetHelpNavigator(Me.chklsbImpExpVersorgungsart, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chklsbImpExpVersorgungsart.Items.AddRange(New Object() {"Beamtenversorgung", "Dynamik", "Kapitalzusage"})
        Me.chklsbImpExpVersorgungsart.Location = New System.Drawing.Point(3, 18)
        Me.chklsbImpExpVersorgungsart.Name = "chklsbImpExpVersorgungsart"
        Me.HelpProvider1.SetShowHelp(Me.chklsbImpExpVersorgungsart, True)
        Me.chklsbImpExpVersorgungsart.Size = New System.Drawing.Size(168, 154)
        Me.chklsbImpExpVersorgungsart.TabIndex = 0
        '
        'chkImpExpFieldsOnlySelected
        '
        Me.chkImpExpFieldsOnlySelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkImpExpFieldsOnlySelected.AutoSize = True
        Me.chkImpExpFieldsOnlySelected.Location = New System.Drawing.Point(545, 8)
        Me.chkImpExpFieldsOnlySelected.Name = "chkImpExpFieldsOnlySelected"
        Me.chkImpExpFieldsOnlySelected.Size = New System.Drawing.Size(184, 17)
        Me.chkImpExpFieldsOnlySelected.TabIndex = 14
        Me.chkImpExpFieldsOnlySelected.Text = "Nur ausgewählte Felder anzeigen"
        Me.chkImpExpFieldsOnlySelected.UseVisualStyleBackColor = True
        '
        'txtImpExpFieldsSuche
        '
        Me.txtImpExpFieldsSuche.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImpExpFieldsSuche.Location = New System.Drawing.Point(68, 6)
        Me.txtImpExpFieldsSuche.Name = "txtImpExpFieldsSuche"
        Me.txtImpExpFieldsSuche.Size = New System.Drawing.Size(471, 20)
        Me.txtImpExpFieldsSuche.TabIndex = 13
        '
        'lblImpExpSuche
        '
        Me.lblImpExpSuche.AutoSize = True
        Me.lblImpExpSuche.Location = New System.Drawing.Point(10, 9)
        Me.lblImpExpSuche.Name = "lblImpExpSuche"
        Me.lblImpExpSuche.Size = New System.Drawing.Size(38, 13)
        Me.lblImpExpSuche.TabIndex = 12
        Me.lblImpExpSuche.Text = "Suche"
        '
        'grdImpExpFields
        '
        Me.grdImpExpFields.AllowUserToAddRows = False
        Me.grdImpExpFields.AllowUserToDeleteRows = False
        Me.grdImpExpFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdImpExpFields.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdImpExpFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdImpExpFields.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colImportExportSelected, Me.colImportExportName, Me.colImportExportLabel, Me.colImportExportTabelle, Me.colImportExportNummer, Me.colImportExportDatentyp, Me.colImportExportAlias, Me.colImportExportFieldsDefault, Me.colImportExportFieldsWerteIgnorieren})
        Me.grdImpExpFields.ContextMenuStrip = Me.mnuImpExpFields
        Me.HelpProvider1.SetHelpKeyword(Me.grdImpExpFields, "802")
        Me.HelpProvider1.SetHelpNavigator(Me.grdImpExpFields, System.Windows.Forms.HelpNavigator.TopicId)
        Me.grdImpExpFields.Location = New System.Drawing.Point(0, 32)
        Me.grdImpExpFields.Name = "grdImpExpFields"
        Me.grdImpExpFields.RowHeadersVisible = False
        Me.grdImpExpFields.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.grdImpExpFields, True)
        Me.grdImpExpFields.Size = New System.Drawing.Size(742, 496)
        Me.grdImpExpFields.TabIndex = 0
        '
        'colImportExportSelected
        '
        Me.colImportExportSelected.FillWeight = 15.0!
        Me.colImportExportSelected.HeaderText = "Ausw."
        Me.colImportExportSelected.Name = "colImportExportSelected"
        '
        'colImportExportName
        '
        Me.colImportExportName.DataPropertyName = "Name"
        Me.colImportExportName.FillWeight = 50.0!
        Me.colImportExportName.HeaderText = "Name"
        Me.colImportExportName.Name = "colImportExportName"
        Me.colImportExportName.ReadOnly = True
        Me.colImportExportName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'colImportExportLabel
        '
        Me.colImportExportLabel.DataPropertyName = "Label"
        Me.colImportExportLabel.FillWeight = 90.0!
        Me.colImportExportLabel.HeaderText = "Beschreibung"
        Me.colImportExportLabel.Name = "colImportExportLabel"
        Me.colImportExportLabel.ReadOnly = True
        Me.colImportExportLabel.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'colImportExportTabelle
        '
        Me.colImportExportTabelle.DataPropertyName = "Tabelle"
        Me.colImportExportTabelle.FillWeight = 20.0!
        Me.colImportExportTabelle.HeaderText = "Tabelle"
        Me.colImportExportTabelle.Name = "colImportExportTabelle"
        '
        'colImportExportNummer
        '
        Me.colImportExportNummer.DataPropertyName = "Nummer"
        Me.colImportExportNummer.FillWeight = 15.0!
        Me.colImportExportNummer.HeaderText = "Nr"
        Me.colImportExportNummer.Name = "colImportExportNummer"
        Me.colImportExportNummer.ReadOnly = True
        '
        'colImportExportDatentyp
        '
        Me.colImportExportDatentyp.DataPropertyName = "DatenTyp"
        Me.colImportExportDatentyp.HeaderText = "Datentyp"
        Me.colImportExportDatentyp.Name = "colImportExportDatentyp"
        Me.colImportExportDatentyp.Visible = False
        '
        'colImportExportAlias
        '
        Me.colImportExportAlias.FillWeight = 25.0!
        Me.colImportExportAlias.HeaderText = "Alias"
        Me.colImportExportAlias.Name = "colImportExportAlias"
        Me.colImportExportAlias.Visible = False
        '
        'colImportExportFieldsDefault
        '
        Me.colImportExportFieldsDefault.DataPropertyName = "DefaultValue"
        Me.colImportExportFieldsDefault.FillWeight = 25.0!
        Me.colImportExportFieldsDefault.HeaderText = "Default-Wert"
        Me.colImportExportFieldsDefault.Name = "colImportExportFieldsDefault"
        Me.colImportExportFieldsDefault.Visible = False
        '
        'colImportExportFieldsWerteIgnorieren
        '
        Me.colImportExportFieldsWerteIgnorieren.DataPropertyName = "FeldWerteIgnorieren"
        Me.colImportExportFieldsWerteIgnorieren.FillWeight = 25.0!
        Me.colImportExportFieldsWerteIgnorieren.HeaderText = "Feld-Werte ignorieren"
        Me.colImportExportFieldsWerteIgnorieren.Name = "colImportExportFieldsWerteIgnorieren"
        '
        'mnuImpExpFields
        '
        Me.mnuImpExpFields.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImpExpFieldsAll, Me.mnuImpExpFieldsTemplate, Me.ToolStripSeparator2, Me.mnuImpExpFieldsOverview, Me.mnuImpExpFieldsMinOverview, Me.ToolStripSeparator1, Me.mnuImpExpFieldsShowData})
        Me.mnuImpExpFields.Name = "mnuImpExpFelder"
        Me.mnuImpExpFields.Size = New System.Drawing.Size(229, 126)
        '
        'mnuImpExpFieldsAll
        '
        Me.mnuImpExpFieldsAll.Name = "mnuImpExpFieldsAll"
        Me.mnuImpExpFieldsAll.Size = New System.Drawing.Size(228, 22)
        Me.mnuImpExpFieldsAll.Text = "Alle / Keine Felder auswählen"
        '
        'mnuImpExpFieldsTemplate
        '
        Me.mnuImpExpFieldsTemplate.Name = "mnuImpExpFieldsTemplate"
        Me.mnuImpExpFieldsTemplate.Size = New System.Drawing.Size(228, 22)
        Me.mnuImpExpFieldsTemplate.Text = "Vorlage erstellen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(225, 6)
        '
        'mnuImpExpFieldsOverview
        '
        Me.mnuImpExpFieldsOverview.Name = "mnuImpExpFieldsOverview"
        Me.mnuImpExpFieldsOverview.Size = New System.Drawing.Size(228, 22)
        Me.mnuImpExpFieldsOverview.Text = "Übersicht erstellen"
        '
        'mnuImpExpFieldsMinOverview
        '
        Me.mnuImpExpFieldsMinOverview.Name = "mnuImpExpFieldsMinOverview"
        Me.mnuImpExpFieldsMinOverview.Size = New System.Drawing.Size(228, 22)
        Me.mnuImpExpFieldsMinOverview.Text = "Minimale Übersicht erstellen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(225, 6)
        '
        'mnuImpExpFieldsShowData
        '
        Me.mnuImpExpFieldsShowData.Name = "mnuImpExpFieldsShowData"
        Me.mnuImpExpFieldsShowData.Size = New System.Drawing.Size(228, 22)
        Me.mnuImpExpFieldsShowData.Text = "Daten anzeigen"
        '
        'HPRMsg
        '
        Me.HPRMsg.Icon = CType(resources.GetObject("HPRMsg.Icon"), System.Drawing.Icon)
        Me.HPRMsg.Visible = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pbImportExport, Me.lblImpExpState})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 785)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1118, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pbImportExport
        '
        Me.pbImportExport.Name = "pbImportExport"
        Me.pbImportExport.Size = New System.Drawing.Size(100, 16)
        '
        'lblImpExpState
        '
        Me.lblImpExpState.Name = "lblImpExpState"
        Me.lblImpExpState.Size = New System.Drawing.Size(0, 17)
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'frmImpExp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1118, 807)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmImpExp"
        Me.Text = "Import / Export"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdImpExpLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbImpExpErgebnis.ResumeLayout(False)
        Me.gbImpExpErgebnis.PerformLayout()
        Me.grbImportExport.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tbImpExpGenerell.ResumeLayout(False)
        Me.tbImpExpGenerell.PerformLayout()
        Me.tbImpExpWhere.ResumeLayout(False)
        Me.tbImpExpWhere.PerformLayout()
        CType(Me.grdImpExpFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuImpExpFields.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents gbImpExpErgebnis As System.Windows.Forms.GroupBox
    Friend WithEvents lblImpExpUngueltig As System.Windows.Forms.Label
    Friend WithEvents lblImpExpAktualisiert As System.Windows.Forms.Label
    Friend WithEvents lblImpExpErstellt As System.Windows.Forms.Label
    Friend WithEvents lblImpExpFehlerhaft As System.Windows.Forms.Label
    Friend WithEvents txtImpExpUngueltig As System.Windows.Forms.TextBox
    Friend WithEvents txtImpExpAktualisiert As System.Windows.Forms.TextBox
    Friend WithEvents txtImpExpErstellt As System.Windows.Forms.TextBox
    Friend WithEvents txtImpExpFehlerhaft As System.Windows.Forms.TextBox
    Friend WithEvents lblImpExpFehlerfrei As System.Windows.Forms.Label
    Friend WithEvents txtImpExpFehlerfrei As System.Windows.Forms.TextBox
    Friend WithEvents txtImpExpGelesen As System.Windows.Forms.TextBox
    Friend WithEvents lblImpExpGelesen As System.Windows.Forms.Label
    Friend WithEvents grbImportExport As System.Windows.Forms.GroupBox
    Friend WithEvents cmdImpExpExport As System.Windows.Forms.Button
    Friend WithEvents cmdImpExpImport As System.Windows.Forms.Button
    Friend WithEvents cmbImpExpSchema As System.Windows.Forms.ComboBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbImpExpGenerell As System.Windows.Forms.TabPage
    Friend WithEvents tbImpExpWhere As System.Windows.Forms.TabPage
    Friend WithEvents grdImpExpFields As System.Windows.Forms.DataGridView
    Friend WithEvents grdImpExpLog As System.Windows.Forms.DataGridView
    Friend WithEvents colImpExpLogZeile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpExpLogMeldung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdImpExpSchemaSpeichern As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdImpExpSchemaLöschen As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblImpExpLoeschlogik As System.Windows.Forms.Label
    Friend WithEvents cmbImpExpLoeschlogik As System.Windows.Forms.ComboBox
    Friend WithEvents chkImpExpPersonenAnlegen As System.Windows.Forms.CheckBox
    Friend WithEvents lblImpExpSeparator As System.Windows.Forms.Label
    Friend WithEvents txtImpExpSeparator As System.Windows.Forms.TextBox
    Friend WithEvents lblImpExpLog As System.Windows.Forms.Label
    Friend WithEvents txtImpExpLog As System.Windows.Forms.TextBox
    Friend WithEvents cmdImpExpLog As System.Windows.Forms.Button
    Friend WithEvents cmdImpExpPfad As System.Windows.Forms.Button
    Friend WithEvents txtImpExpPfad As System.Windows.Forms.TextBox
    Friend WithEvents lblImpExpPfad As System.Windows.Forms.Label
    Friend WithEvents txtImpExpName As System.Windows.Forms.TextBox
    Friend WithEvents lblImpExpName As System.Windows.Forms.Label
    Friend WithEvents lblImpExpSQLAbfrage As System.Windows.Forms.Label
    Friend WithEvents txtImpExpSQLAbfrage As System.Windows.Forms.TextBox
    Friend WithEvents lblImpExpPersonengruppe As System.Windows.Forms.Label
    Friend WithEvents chklsbImpExpPersonengruppe As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblImpExpVersorgungsart As System.Windows.Forms.Label
    Friend WithEvents chklsbImpExpVersorgungsart As System.Windows.Forms.CheckedListBox
    Friend WithEvents HPRMsg As System.Windows.Forms.NotifyIcon
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents pbImportExport As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents txtImpExpFieldsSuche As System.Windows.Forms.TextBox
    Friend WithEvents lblImpExpSuche As System.Windows.Forms.Label
    Friend WithEvents cmbImpExpKonvertierung As System.Windows.Forms.ComboBox
    Friend WithEvents lblImpExpKonvertierung As System.Windows.Forms.Label
    Friend WithEvents lblImpExpState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuImpExpFields As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuImpExpFieldsAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpExpFieldsTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpExpFieldsShowData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkImpExpFieldsOnlySelected As System.Windows.Forms.CheckBox
    Friend WithEvents chkImpExpVektoren As System.Windows.Forms.CheckBox
    Private WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents cmdImExpCancel As System.Windows.Forms.Button
    Friend WithEvents chkOverwriteExistingFile As System.Windows.Forms.CheckBox
    Friend WithEvents mnuImpExpFieldsOverview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtImpExpTime As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdImpExpKonvertierungsEditor As System.Windows.Forms.Button
    Friend WithEvents colImportExportSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colImportExportName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImportExportLabel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImportExportTabelle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImportExportNummer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImportExportDatentyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImportExportAlias As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImportExportFieldsDefault As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImportExportFieldsWerteIgnorieren As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuImpExpFieldsMinOverview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFastReportsViewer
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFastReportsViewer))
        Me.preview = New FastReport.Preview.PreviewControl()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pbProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.gbKategorie = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdPreview = New System.Windows.Forms.Button()
        Me.cmbReports = New System.Windows.Forms.ComboBox()
        Me.cmbKategorie = New System.Windows.Forms.ComboBox()
        Me.gbBerichteSuchen = New System.Windows.Forms.GroupBox()
        Me.cmdWizard = New System.Windows.Forms.Button()
        Me.search = New FastReportViewer.MultiAutoCompleteTextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.grdOptions = New System.Windows.Forms.DataGridView()
        Me.colOptionSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colOptionLabel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblAnzahlTW = New System.Windows.Forms.Label()
        Me.txtAnzTW = New System.Windows.Forms.TextBox()
        Me.gbFont = New System.Windows.Forms.GroupBox()
        Me.cmbFont = New System.Windows.Forms.ComboBox()
        Me.cmdExportToPDF = New System.Windows.Forms.Button()
        Me.cmdArchive = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.bw = New System.ComponentModel.BackgroundWorker()
        Me.chkDruckdatum = New System.Windows.Forms.CheckBox()
        Me.chkSeitenzahl = New System.Windows.Forms.CheckBox()
        Me.chkAnonymize = New System.Windows.Forms.CheckBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.gbKategorie.SuspendLayout()
        Me.gbBerichteSuchen.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFont.SuspendLayout()
        Me.SuspendLayout()
        '
        'preview
        '
        Me.preview.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.preview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.preview.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.HelpProvider1.SetHelpKeyword(Me.preview, "4704")
        Me.HelpProvider1.SetHelpNavigator(Me.preview, System.Windows.Forms.HelpNavigator.TopicId)
        Me.preview.Location = New System.Drawing.Point(0, 0)
        Me.preview.Name = "preview"
        Me.preview.PageOffset = New System.Drawing.Point(10, 10)
        Me.preview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.preview.SaveInitialDirectory = Nothing
        Me.HelpProvider1.SetShowHelp(Me.preview, True)
        Me.preview.Size = New System.Drawing.Size(597, 711)
        Me.preview.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.StatusStrip1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FlowLayoutPanel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.preview)
        Me.SplitContainer1.Size = New System.Drawing.Size(858, 711)
        Me.SplitContainer1.SplitterDistance = 257
        Me.SplitContainer1.TabIndex = 1
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pbProgress, Me.lblState, Me.lblTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 689)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(257, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pbProgress
        '
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(100, 16)
        '
        'lblState
        '
        Me.lblState.Font = New System.Drawing.Font("Segoe UI", 7.0!)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(0, 17)
        '
        'lblTime
        '
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(0, 17)
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.gbKategorie)
        Me.FlowLayoutPanel1.Controls.Add(Me.gbBerichteSuchen)
        Me.FlowLayoutPanel1.Controls.Add(Me.GroupBox1)
        Me.FlowLayoutPanel1.Controls.Add(Me.gbFont)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdExportToPDF)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdArchive)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(257, 686)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'gbKategorie
        '
        Me.gbKategorie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbKategorie.Controls.Add(Me.Label3)
        Me.gbKategorie.Controls.Add(Me.cmdPreview)
        Me.gbKategorie.Controls.Add(Me.cmbReports)
        Me.gbKategorie.Controls.Add(Me.cmbKategorie)
        Me.gbKategorie.Location = New System.Drawing.Point(3, 3)
        Me.gbKategorie.Name = "gbKategorie"
        Me.gbKategorie.Size = New System.Drawing.Size(251, 115)
        Me.gbKategorie.TabIndex = 0
        Me.gbKategorie.TabStop = False
        Me.gbKategorie.Text = "Kategorie"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Bericht"
        '
        'cmdPreview
        '
        Me.cmdPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.cmdPreview, "4704")
        Me.HelpProvider1.SetHelpNavigator(Me.cmdPreview, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmdPreview.Location = New System.Drawing.Point(9, 86)
        Me.cmdPreview.Name = "cmdPreview"
        Me.HelpProvider1.SetShowHelp(Me.cmdPreview, True)
        Me.cmdPreview.Size = New System.Drawing.Size(236, 23)
        Me.cmdPreview.TabIndex = 3
        Me.cmdPreview.Text = "Druckvorschau"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'cmbReports
        '
        Me.cmbReports.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbReports.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cmbReports, "4704")
        Me.HelpProvider1.SetHelpNavigator(Me.cmbReports, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbReports.Location = New System.Drawing.Point(9, 59)
        Me.cmbReports.Name = "cmbReports"
        Me.HelpProvider1.SetShowHelp(Me.cmbReports, True)
        Me.cmbReports.Size = New System.Drawing.Size(236, 21)
        Me.cmbReports.Sorted = True
        Me.cmbReports.TabIndex = 2
        '
        'cmbKategorie
        '
        Me.cmbKategorie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbKategorie.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cmbKategorie, "4704")
        Me.HelpProvider1.SetHelpNavigator(Me.cmbKategorie, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbKategorie.Items.AddRange(New Object() {"Bestand", "Mandant", "Person", "Deckblatt"})
        Me.cmbKategorie.Location = New System.Drawing.Point(9, 19)
        Me.cmbKategorie.Name = "cmbKategorie"
        Me.HelpProvider1.SetShowHelp(Me.cmbKategorie, True)
        Me.cmbKategorie.Size = New System.Drawing.Size(236, 21)
        Me.cmbKategorie.TabIndex = 0
        '
        'gbBerichteSuchen
        '
        Me.gbBerichteSuchen.Controls.Add(Me.cmdWizard)
        Me.gbBerichteSuchen.Controls.Add(Me.search)
        Me.gbBerichteSuchen.Location = New System.Drawing.Point(3, 124)
        Me.gbBerichteSuchen.Name = "gbBerichteSuchen"
        Me.gbBerichteSuchen.Size = New System.Drawing.Size(247, 147)
        Me.gbBerichteSuchen.TabIndex = 3
        Me.gbBerichteSuchen.TabStop = False
        Me.gbBerichteSuchen.Text = "Suchen"
        '
        'cmdWizard
        '
        Me.cmdWizard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdWizard.Location = New System.Drawing.Point(9, 115)
        Me.cmdWizard.Name = "cmdWizard"
        Me.cmdWizard.Size = New System.Drawing.Size(232, 23)
        Me.cmdWizard.TabIndex = 1
        Me.cmdWizard.Text = "Wizard"
        Me.cmdWizard.UseVisualStyleBackColor = True
        '
        'search
        '
        Me.search.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.search.FieldText = ""
        Me.search.Location = New System.Drawing.Point(9, 14)
        Me.search.Name = "search"
        Me.search.Size = New System.Drawing.Size(232, 95)
        Me.search.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkAnonymize)
        Me.GroupBox1.Controls.Add(Me.chkSeitenzahl)
        Me.GroupBox1.Controls.Add(Me.chkDruckdatum)
        Me.GroupBox1.Controls.Add(Me.grdOptions)
        Me.GroupBox1.Controls.Add(Me.lblAnzahlTW)
        Me.GroupBox1.Controls.Add(Me.txtAnzTW)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 277)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(251, 296)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Optionen"
        '
        'grdOptions
        '
        Me.grdOptions.AllowDrop = True
        Me.grdOptions.AllowUserToAddRows = False
        Me.grdOptions.AllowUserToDeleteRows = False
        Me.grdOptions.AllowUserToResizeColumns = False
        Me.grdOptions.AllowUserToResizeRows = False
        Me.grdOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdOptions.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdOptions.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.grdOptions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdOptions.ColumnHeadersVisible = False
        Me.grdOptions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOptionSelected, Me.colOptionLabel})
        Me.grdOptions.Location = New System.Drawing.Point(3, 19)
        Me.grdOptions.MultiSelect = False
        Me.grdOptions.Name = "grdOptions"
        Me.grdOptions.RowHeadersVisible = False
        Me.grdOptions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdOptions.Size = New System.Drawing.Size(243, 195)
        Me.grdOptions.TabIndex = 3
        '
        'colOptionSelected
        '
        Me.colOptionSelected.FillWeight = 10.0!
        Me.colOptionSelected.HeaderText = "Selected"
        Me.colOptionSelected.Name = "colOptionSelected"
        Me.colOptionSelected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'colOptionLabel
        '
        Me.colOptionLabel.FillWeight = 90.0!
        Me.colOptionLabel.HeaderText = "Label"
        Me.colOptionLabel.Name = "colOptionLabel"
        Me.colOptionLabel.ReadOnly = True
        '
        'lblAnzahlTW
        '
        Me.lblAnzahlTW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAnzahlTW.Location = New System.Drawing.Point(52, 263)
        Me.lblAnzahlTW.Name = "lblAnzahlTW"
        Me.lblAnzahlTW.Size = New System.Drawing.Size(195, 20)
        Me.lblAnzahlTW.TabIndex = 2
        Me.lblAnzahlTW.Text = "Anzahl Teilwertzeilen"
        Me.lblAnzahlTW.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAnzTW
        '
        Me.txtAnzTW.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtAnzTW.Location = New System.Drawing.Point(3, 263)
        Me.txtAnzTW.Name = "txtAnzTW"
        Me.txtAnzTW.Size = New System.Drawing.Size(43, 20)
        Me.txtAnzTW.TabIndex = 1
        Me.txtAnzTW.Text = "5"
        '
        'gbFont
        '
        Me.gbFont.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFont.Controls.Add(Me.cmbFont)
        Me.gbFont.Location = New System.Drawing.Point(3, 579)
        Me.gbFont.Name = "gbFont"
        Me.gbFont.Size = New System.Drawing.Size(251, 45)
        Me.gbFont.TabIndex = 2
        Me.gbFont.TabStop = False
        Me.gbFont.Text = "Schriftart"
        '
        'cmbFont
        '
        Me.cmbFont.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFont.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cmbFont, "4704")
        Me.HelpProvider1.SetHelpNavigator(Me.cmbFont, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbFont.Location = New System.Drawing.Point(3, 19)
        Me.cmbFont.Name = "cmbFont"
        Me.HelpProvider1.SetShowHelp(Me.cmbFont, True)
        Me.cmbFont.Size = New System.Drawing.Size(240, 21)
        Me.cmbFont.TabIndex = 0
        '
        'cmdExportToPDF
        '
        Me.cmdExportToPDF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.cmdExportToPDF, "4704")
        Me.HelpProvider1.SetHelpNavigator(Me.cmdExportToPDF, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmdExportToPDF.Location = New System.Drawing.Point(3, 630)
        Me.cmdExportToPDF.Name = "cmdExportToPDF"
        Me.HelpProvider1.SetShowHelp(Me.cmdExportToPDF, True)
        Me.cmdExportToPDF.Size = New System.Drawing.Size(251, 23)
        Me.cmdExportToPDF.TabIndex = 5
        Me.cmdExportToPDF.Text = "Direkt in PDF exportieren"
        Me.cmdExportToPDF.UseVisualStyleBackColor = True
        '
        'cmdArchive
        '
        Me.cmdArchive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdArchive.Location = New System.Drawing.Point(3, 659)
        Me.cmdArchive.Name = "cmdArchive"
        Me.cmdArchive.Size = New System.Drawing.Size(251, 23)
        Me.cmdArchive.TabIndex = 6
        Me.cmdArchive.Text = "Archivieren"
        Me.cmdArchive.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'bw
        '
        Me.bw.WorkerReportsProgress = True
        '
        'chkDruckdatum
        '
        Me.chkDruckdatum.AutoSize = True
        Me.chkDruckdatum.Location = New System.Drawing.Point(3, 220)
        Me.chkDruckdatum.Name = "chkDruckdatum"
        Me.chkDruckdatum.Size = New System.Drawing.Size(89, 17)
        Me.chkDruckdatum.TabIndex = 4
        Me.chkDruckdatum.Text = "Druck-Datum"
        Me.chkDruckdatum.UseVisualStyleBackColor = True
        '
        'chkSeitenzahl
        '
        Me.chkSeitenzahl.AutoSize = True
        Me.chkSeitenzahl.Location = New System.Drawing.Point(98, 220)
        Me.chkSeitenzahl.Name = "chkSeitenzahl"
        Me.chkSeitenzahl.Size = New System.Drawing.Size(91, 17)
        Me.chkSeitenzahl.TabIndex = 5
        Me.chkSeitenzahl.Text = "Seiten-Anzahl"
        Me.chkSeitenzahl.UseVisualStyleBackColor = True
        '
        'chkAnonymize
        '
        Me.chkAnonymize.AutoSize = True
        Me.chkAnonymize.Location = New System.Drawing.Point(3, 240)
        Me.chkAnonymize.Name = "chkAnonymize"
        Me.chkAnonymize.Size = New System.Drawing.Size(94, 17)
        Me.chkAnonymize.TabIndex = 6
        Me.chkAnonymize.Text = "Anonymisieren"
        Me.chkAnonymize.UseVisualStyleBackColor = True
        '
        'frmFastReportsViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(858, 711)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmFastReportsViewer"
        Me.Text = "Berichte anzeigen"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.gbKategorie.ResumeLayout(False)
        Me.gbKategorie.PerformLayout()
        Me.gbBerichteSuchen.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.grdOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFont.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents preview As FastReport.Preview.PreviewControl
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents gbKategorie As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents cmbReports As System.Windows.Forms.ComboBox
    Friend WithEvents cmbKategorie As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAnzahlTW As System.Windows.Forms.Label
    Friend WithEvents txtAnzTW As System.Windows.Forms.TextBox
    Friend WithEvents gbFont As System.Windows.Forms.GroupBox
    Friend WithEvents cmbFont As System.Windows.Forms.ComboBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents pbProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbBerichteSuchen As System.Windows.Forms.GroupBox
    Friend WithEvents lblTime As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents cmdExportToPDF As System.Windows.Forms.Button
    Friend WithEvents cmdArchive As System.Windows.Forms.Button
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents bw As System.ComponentModel.BackgroundWorker
    Friend WithEvents grdOptions As System.Windows.Forms.DataGridView
    Friend WithEvents colOptionSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colOptionLabel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents search As FastReportViewer.MultiAutoCompleteTextBox
    Friend WithEvents cmdWizard As System.Windows.Forms.Button
    Friend WithEvents chkAnonymize As System.Windows.Forms.CheckBox
    Friend WithEvents chkSeitenzahl As System.Windows.Forms.CheckBox
    Friend WithEvents chkDruckdatum As System.Windows.Forms.CheckBox

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEvtenorAnalyse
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEvtenorAnalyse))
        Me.cmdNewPathSearch = New System.Windows.Forms.Button()
        Me.txtNewPath = New System.Windows.Forms.TextBox()
        Me.txtTemplatePath = New System.Windows.Forms.TextBox()
        Me.cmdTemplatePathSearch = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripLabel()
        Me.pbStatus = New System.Windows.Forms.ToolStripProgressBar()
        Me.rbBarwert = New System.Windows.Forms.RadioButton()
        Me.rbTeilwert = New System.Windows.Forms.RadioButton()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.bg = New System.ComponentModel.BackgroundWorker()
        Me.grdMandanten = New System.Windows.Forms.DataGridView()
        Me.colChoics = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colMitglied = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCategory = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdanalyse = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbjahr = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.grdMandanten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdNewPathSearch
        '
        Me.cmdNewPathSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewPathSearch.Location = New System.Drawing.Point(577, 12)
        Me.cmdNewPathSearch.Name = "cmdNewPathSearch"
        Me.cmdNewPathSearch.Size = New System.Drawing.Size(25, 23)
        Me.cmdNewPathSearch.TabIndex = 2
        Me.cmdNewPathSearch.Text = "..."
        Me.cmdNewPathSearch.UseVisualStyleBackColor = True
        '
        'txtNewPath
        '
        Me.txtNewPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNewPath.Location = New System.Drawing.Point(80, 14)
        Me.txtNewPath.Name = "txtNewPath"
        Me.txtNewPath.ReadOnly = True
        Me.txtNewPath.Size = New System.Drawing.Size(491, 20)
        Me.txtNewPath.TabIndex = 3
        '
        'txtTemplatePath
        '
        Me.txtTemplatePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTemplatePath.Location = New System.Drawing.Point(80, 41)
        Me.txtTemplatePath.Name = "txtTemplatePath"
        Me.txtTemplatePath.ReadOnly = True
        Me.txtTemplatePath.Size = New System.Drawing.Size(491, 20)
        Me.txtTemplatePath.TabIndex = 4
        '
        'cmdTemplatePathSearch
        '
        Me.cmdTemplatePathSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTemplatePathSearch.Location = New System.Drawing.Point(577, 39)
        Me.cmdTemplatePathSearch.Name = "cmdTemplatePathSearch"
        Me.cmdTemplatePathSearch.Size = New System.Drawing.Size(25, 23)
        Me.cmdTemplatePathSearch.TabIndex = 5
        Me.cmdTemplatePathSearch.Text = "..."
        Me.cmdTemplatePathSearch.UseVisualStyleBackColor = True
        '
        'cmdStart
        '
        Me.cmdStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStart.Location = New System.Drawing.Point(338, 335)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(129, 23)
        Me.cmdStart.TabIndex = 6
        Me.cmdStart.Text = "Übertragung starten"
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.pbStatus})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 370)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(614, 25)
        Me.ToolStrip1.TabIndex = 7
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 22)
        '
        'pbStatus
        '
        Me.pbStatus.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(100, 22)
        '
        'rbBarwert
        '
        Me.rbBarwert.AutoSize = True
        Me.rbBarwert.Location = New System.Drawing.Point(15, 93)
        Me.rbBarwert.Name = "rbBarwert"
        Me.rbBarwert.Size = New System.Drawing.Size(61, 17)
        Me.rbBarwert.TabIndex = 8
        Me.rbBarwert.Text = "Barwert"
        Me.rbBarwert.UseVisualStyleBackColor = True
        '
        'rbTeilwert
        '
        Me.rbTeilwert.AutoSize = True
        Me.rbTeilwert.Checked = True
        Me.rbTeilwert.Location = New System.Drawing.Point(15, 116)
        Me.rbTeilwert.Name = "rbTeilwert"
        Me.rbTeilwert.Size = New System.Drawing.Size(62, 17)
        Me.rbTeilwert.TabIndex = 9
        Me.rbTeilwert.TabStop = True
        Me.rbTeilwert.Text = "Teilwert"
        Me.rbTeilwert.UseVisualStyleBackColor = True
        '
        'cmdStop
        '
        Me.cmdStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStop.Enabled = False
        Me.cmdStop.Location = New System.Drawing.Point(473, 335)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(129, 23)
        Me.cmdStop.TabIndex = 11
        Me.cmdStop.Text = "Übertragung stoppen"
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'bg
        '
        Me.bg.WorkerReportsProgress = True
        '
        'grdMandanten
        '
        Me.grdMandanten.AllowUserToAddRows = False
        Me.grdMandanten.AllowUserToDeleteRows = False
        Me.grdMandanten.AllowUserToResizeRows = False
        Me.grdMandanten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMandanten.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdMandanten.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdMandanten.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colChoics, Me.colMitglied, Me.colName, Me.colCategory})
        Me.grdMandanten.Location = New System.Drawing.Point(80, 93)
        Me.grdMandanten.Name = "grdMandanten"
        Me.grdMandanten.RowHeadersVisible = False
        Me.grdMandanten.Size = New System.Drawing.Size(522, 236)
        Me.grdMandanten.TabIndex = 12
        '
        'colChoics
        '
        Me.colChoics.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colChoics.FillWeight = 1.0!
        Me.colChoics.HeaderText = "Auswahl"
        Me.colChoics.Name = "colChoics"
        Me.colChoics.Width = 70
        '
        'colMitglied
        '
        Me.colMitglied.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colMitglied.FillWeight = 5.550131!
        Me.colMitglied.HeaderText = "Mitglied"
        Me.colMitglied.Name = "colMitglied"
        Me.colMitglied.ReadOnly = True
        Me.colMitglied.Width = 70
        '
        'colName
        '
        Me.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.Width = 250
        '
        'colCategory
        '
        Me.colCategory.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colCategory.HeaderText = "Kategorie"
        Me.colCategory.Name = "colCategory"
        '
        'cmdanalyse
        '
        Me.cmdanalyse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdanalyse.Location = New System.Drawing.Point(80, 335)
        Me.cmdanalyse.Name = "cmdanalyse"
        Me.cmdanalyse.Size = New System.Drawing.Size(129, 23)
        Me.cmdanalyse.TabIndex = 13
        Me.cmdanalyse.Text = "Analyse"
        Me.cmdanalyse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Bestand"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Excel"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Jahr"
        '
        'cmbjahr
        '
        Me.cmbjahr.FormattingEnabled = True
        Me.cmbjahr.Location = New System.Drawing.Point(80, 66)
        Me.cmbjahr.Name = "cmbjahr"
        Me.cmbjahr.Size = New System.Drawing.Size(68, 21)
        Me.cmbjahr.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(154, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(358, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "(Wechseldatum wird in Excel nur eintragen falls >= hier ausgewähltes Jahr)"
        '
        'frmEvtenorAnalyse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 395)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbjahr)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdanalyse)
        Me.Controls.Add(Me.grdMandanten)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.rbTeilwert)
        Me.Controls.Add(Me.rbBarwert)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.cmdTemplatePathSearch)
        Me.Controls.Add(Me.txtTemplatePath)
        Me.Controls.Add(Me.txtNewPath)
        Me.Controls.Add(Me.cmdNewPathSearch)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEvtenorAnalyse"
        Me.Text = "EvtenorAnalyse"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.grdMandanten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdNewPathSearch As Button
    Friend WithEvents txtNewPath As TextBox
    Friend WithEvents txtTemplatePath As TextBox
    Friend WithEvents cmdTemplatePathSearch As Button
    Friend WithEvents cmdStart As Button
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents lblStatus As ToolStripLabel
    Friend WithEvents pbStatus As ToolStripProgressBar
    Friend WithEvents rbBarwert As RadioButton
    Friend WithEvents rbTeilwert As RadioButton
    Friend WithEvents cmdStop As Button
    Friend WithEvents bg As System.ComponentModel.BackgroundWorker
    Friend WithEvents grdMandanten As DataGridView
    Friend WithEvents cmdanalyse As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents colChoics As DataGridViewCheckBoxColumn
    Friend WithEvents colMitglied As DataGridViewTextBoxColumn
    Friend WithEvents colName As DataGridViewTextBoxColumn
    Friend WithEvents colCategory As DataGridViewTextBoxColumn
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbjahr As ComboBox
    Friend WithEvents Label4 As Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmHprInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmHprInfo))
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim Label4 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim PictureBox1 As System.Windows.Forms.PictureBox
        Dim pnlInfo As System.Windows.Forms.Panel
        Me.lblBerechnungOderErfassung = New System.Windows.Forms.Label()
        Me.lblAbos = New System.Windows.Forms.Label()
        Me.txtLK2 = New System.Windows.Forms.TextBox()
        Me.txtLK1 = New System.Windows.Forms.TextBox()
        Me.gridVersionen = New System.Windows.Forms.DataGridView()
        Me.Komponentenname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Versionen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdSystemInfo = New System.Windows.Forms.Button()
        Me.lblLizdaten = New System.Windows.Forms.TextBox()
        Me.lblcopyrightHeubeck = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.ApplicationTitle = New System.Windows.Forms.Label()
        Me.btnAbbrechen = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.gridLizenzierteKomp = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        PictureBox1 = New System.Windows.Forms.PictureBox()
        pnlInfo = New System.Windows.Forms.Panel()
        Label4 = New System.Windows.Forms.Label()
        Label5 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        CType(PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        pnlInfo.SuspendLayout()
        CType(Me.gridVersionen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridLizenzierteKomp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        PictureBox1.Location = New System.Drawing.Point(5, 27)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New System.Drawing.Size(150, 134)
        PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        PictureBox1.TabIndex = 29
        PictureBox1.TabStop = False
        '
        'pnlInfo
        '
        pnlInfo.BackColor = System.Drawing.SystemColors.Control
        pnlInfo.CausesValidation = False
        pnlInfo.Controls.Add(Me.lblBerechnungOderErfassung)
        pnlInfo.Controls.Add(Me.lblAbos)
        pnlInfo.Controls.Add(Me.txtLK2)
        pnlInfo.Controls.Add(Me.txtLK1)
        pnlInfo.Controls.Add(Me.gridVersionen)
        pnlInfo.Controls.Add(Me.cmdSystemInfo)
        pnlInfo.Controls.Add(Me.lblLizdaten)
        pnlInfo.Controls.Add(Label4)
        pnlInfo.Controls.Add(Me.lblcopyrightHeubeck)
        pnlInfo.Controls.Add(Me.lblCopyright)
        pnlInfo.Controls.Add(Label5)
        pnlInfo.Controls.Add(Me.lblVersion)
        pnlInfo.Controls.Add(Me.ApplicationTitle)
        pnlInfo.Controls.Add(PictureBox1)
        pnlInfo.Controls.Add(Label3)
        pnlInfo.Controls.Add(Me.btnAbbrechen)
        pnlInfo.Controls.Add(Me.TextBox1)
        pnlInfo.Controls.Add(Me.gridLizenzierteKomp)
        pnlInfo.Dock = System.Windows.Forms.DockStyle.Fill
        pnlInfo.Location = New System.Drawing.Point(0, 0)
        pnlInfo.Name = "pnlInfo"
        pnlInfo.Size = New System.Drawing.Size(555, 585)
        pnlInfo.TabIndex = 26
        '
        'lblBerechnungOderErfassung
        '
        Me.lblBerechnungOderErfassung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBerechnungOderErfassung.Location = New System.Drawing.Point(170, 408)
        Me.lblBerechnungOderErfassung.Name = "lblBerechnungOderErfassung"
        Me.lblBerechnungOderErfassung.Size = New System.Drawing.Size(312, 35)
        Me.lblBerechnungOderErfassung.TabIndex = 48
        '
        'lblAbos
        '
        Me.lblAbos.Location = New System.Drawing.Point(155, 443)
        Me.lblAbos.Name = "lblAbos"
        Me.lblAbos.Size = New System.Drawing.Size(394, 30)
        Me.lblAbos.TabIndex = 47
        '
        'txtLK2
        '
        Me.txtLK2.BackColor = System.Drawing.SystemColors.Control
        Me.txtLK2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtLK2.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtLK2.Location = New System.Drawing.Point(336, 203)
        Me.txtLK2.Multiline = True
        Me.txtLK2.Name = "txtLK2"
        Me.txtLK2.ReadOnly = True
        Me.txtLK2.Size = New System.Drawing.Size(129, 192)
        Me.txtLK2.TabIndex = 46
        Me.txtLK2.TabStop = False
        Me.txtLK2.Text = "2"
        '
        'txtLK1
        '
        Me.txtLK1.BackColor = System.Drawing.SystemColors.Control
        Me.txtLK1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtLK1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtLK1.Location = New System.Drawing.Point(177, 203)
        Me.txtLK1.Multiline = True
        Me.txtLK1.Name = "txtLK1"
        Me.txtLK1.ReadOnly = True
        Me.txtLK1.Size = New System.Drawing.Size(182, 192)
        Me.txtLK1.TabIndex = 45
        Me.txtLK1.TabStop = False
        Me.txtLK1.Text = "1"
        '
        'gridVersionen
        '
        Me.gridVersionen.AllowUserToAddRows = False
        Me.gridVersionen.AllowUserToDeleteRows = False
        Me.gridVersionen.AllowUserToOrderColumns = True
        Me.gridVersionen.AllowUserToResizeColumns = False
        Me.gridVersionen.AllowUserToResizeRows = False
        Me.gridVersionen.BackgroundColor = System.Drawing.SystemColors.Control
        Me.gridVersionen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.gridVersionen.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.gridVersionen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridVersionen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Komponentenname, Me.Versionen})
        Me.gridVersionen.Cursor = System.Windows.Forms.Cursors.Arrow
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridVersionen.DefaultCellStyle = DataGridViewCellStyle9
        Me.gridVersionen.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.gridVersionen.GridColor = System.Drawing.SystemColors.Control
        Me.gridVersionen.Location = New System.Drawing.Point(174, 88)
        Me.gridVersionen.MultiSelect = False
        Me.gridVersionen.Name = "gridVersionen"
        Me.gridVersionen.ReadOnly = True
        Me.gridVersionen.RowHeadersVisible = False
        Me.gridVersionen.RowHeadersWidth = 15
        Me.gridVersionen.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.gridVersionen.RowTemplate.Height = 15
        Me.gridVersionen.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.gridVersionen.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridVersionen.ShowCellErrors = False
        Me.gridVersionen.ShowCellToolTips = False
        Me.gridVersionen.ShowEditingIcon = False
        Me.gridVersionen.ShowRowErrors = False
        Me.gridVersionen.Size = New System.Drawing.Size(294, 85)
        Me.gridVersionen.TabIndex = 42
        Me.gridVersionen.TabStop = False
        '
        'Komponentenname
        '
        Me.Komponentenname.HeaderText = "Komponentenname"
        Me.Komponentenname.Name = "Komponentenname"
        Me.Komponentenname.ReadOnly = True
        Me.Komponentenname.Width = 150
        '
        'Versionen
        '
        Me.Versionen.HeaderText = "Versionen"
        Me.Versionen.Name = "Versionen"
        Me.Versionen.ReadOnly = True
        Me.Versionen.Width = 140
        '
        'cmdSystemInfo
        '
        Me.cmdSystemInfo.CausesValidation = False
        Me.cmdSystemInfo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdSystemInfo.Location = New System.Drawing.Point(473, 488)
        Me.cmdSystemInfo.Name = "cmdSystemInfo"
        Me.cmdSystemInfo.Size = New System.Drawing.Size(76, 24)
        Me.cmdSystemInfo.TabIndex = 39
        Me.cmdSystemInfo.Text = "System"
        Me.cmdSystemInfo.UseVisualStyleBackColor = True
        '
        'lblLizdaten
        '
        Me.lblLizdaten.BackColor = System.Drawing.SystemColors.Control
        Me.lblLizdaten.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblLizdaten.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLizdaten.Location = New System.Drawing.Point(174, 493)
        Me.lblLizdaten.Multiline = True
        Me.lblLizdaten.Name = "lblLizdaten"
        Me.lblLizdaten.ReadOnly = True
        Me.lblLizdaten.Size = New System.Drawing.Size(294, 49)
        Me.lblLizdaten.TabIndex = 38
        Me.lblLizdaten.TabStop = False
        Me.lblLizdaten.Text = "Lizenznehmer"
        '
        'Label4
        '
        Label4.BackColor = System.Drawing.Color.Transparent
        Label4.CausesValidation = False
        Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label4.Location = New System.Drawing.Point(171, 182)
        Label4.Name = "Label3"
        Label4.Size = New System.Drawing.Size(241, 17)
        Label4.TabIndex = 35
        Label4.Text = "Lizenzierte Komponenten:"
        '
        'lblcopyrightHeubeck
        '
        Me.lblcopyrightHeubeck.BackColor = System.Drawing.Color.Transparent
        Me.lblcopyrightHeubeck.CausesValidation = False
        Me.lblcopyrightHeubeck.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblcopyrightHeubeck.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcopyrightHeubeck.Location = New System.Drawing.Point(161, 545)
        Me.lblcopyrightHeubeck.Name = "lblcopyrightHeubeck"
        Me.lblcopyrightHeubeck.Size = New System.Drawing.Size(394, 40)
        Me.lblcopyrightHeubeck.TabIndex = 31
        Me.lblcopyrightHeubeck.Text = "Heubeck-Copyright"
        '
        'lblCopyright
        '
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.CausesValidation = False
        Me.lblCopyright.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyright.Location = New System.Drawing.Point(168, 70)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(375, 17)
        Me.lblCopyright.TabIndex = 30
        Me.lblCopyright.Text = "Copyright (c) 2024 QUALELIO Information GmbH, Musterstadt"
        '
        'Label5
        '
        Label5.BackColor = System.Drawing.Color.Transparent
        Label5.CausesValidation = False
        Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label5.Location = New System.Drawing.Point(171, 473)
        Label5.Name = "Label1"
        Label5.Size = New System.Drawing.Size(241, 17)
        Label5.TabIndex = 27
        Label5.Text = "Dieses Produkt ist lizenziert für:"
        '
        'lblVersion
        '
        Me.lblVersion.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.CausesValidation = False
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(166, 44)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(316, 22)
        Me.lblVersion.TabIndex = 26
        Me.lblVersion.Text = "Version {0}.{1:00}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ApplicationTitle
        '
        Me.ApplicationTitle.BackColor = System.Drawing.Color.Transparent
        Me.ApplicationTitle.CausesValidation = False
        Me.ApplicationTitle.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplicationTitle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ApplicationTitle.Location = New System.Drawing.Point(167, 16)
        Me.ApplicationTitle.Name = "ApplicationTitle"
        Me.ApplicationTitle.Size = New System.Drawing.Size(376, 28)
        Me.ApplicationTitle.TabIndex = 25
        Me.ApplicationTitle.Text = "HPR Pensionsrückstellung"
        '
        'Label3
        '
        Label3.BackColor = System.Drawing.Color.WhiteSmoke
        Label3.Dock = System.Windows.Forms.DockStyle.Left
        Label3.Location = New System.Drawing.Point(0, 0)
        Label3.Name = "Label2"
        Label3.Size = New System.Drawing.Size(161, 585)
        Label3.TabIndex = 34
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.CausesValidation = False
        Me.btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbrechen.Location = New System.Drawing.Point(473, 518)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(76, 24)
        Me.btnAbbrechen.TabIndex = 32
        Me.btnAbbrechen.Text = "Schließen"
        Me.btnAbbrechen.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.CausesValidation = False
        Me.TextBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(174, 88)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ShortcutsEnabled = False
        Me.TextBox1.Size = New System.Drawing.Size(291, 68)
        Me.TextBox1.TabIndex = 43
        Me.TextBox1.TabStop = False
        '
        'gridLizenzierteKomp
        '
        Me.gridLizenzierteKomp.AllowUserToAddRows = False
        Me.gridLizenzierteKomp.AllowUserToDeleteRows = False
        Me.gridLizenzierteKomp.AllowUserToOrderColumns = True
        Me.gridLizenzierteKomp.AllowUserToResizeColumns = False
        Me.gridLizenzierteKomp.AllowUserToResizeRows = False
        Me.gridLizenzierteKomp.BackgroundColor = System.Drawing.SystemColors.Control
        Me.gridLizenzierteKomp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.gridLizenzierteKomp.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.gridLizenzierteKomp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridLizenzierteKomp.ColumnHeadersVisible = False
        Me.gridLizenzierteKomp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.gridLizenzierteKomp.Cursor = System.Windows.Forms.Cursors.Arrow
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridLizenzierteKomp.DefaultCellStyle = DataGridViewCellStyle10
        Me.gridLizenzierteKomp.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.gridLizenzierteKomp.GridColor = System.Drawing.SystemColors.Control
        Me.gridLizenzierteKomp.Location = New System.Drawing.Point(174, 200)
        Me.gridLizenzierteKomp.MultiSelect = False
        Me.gridLizenzierteKomp.Name = "gridLizenzierteKomp"
        Me.gridLizenzierteKomp.RowHeadersVisible = False
        Me.gridLizenzierteKomp.RowHeadersWidth = 15
        Me.gridLizenzierteKomp.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.gridLizenzierteKomp.RowTemplate.Height = 15
        Me.gridLizenzierteKomp.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.gridLizenzierteKomp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridLizenzierteKomp.ShowCellErrors = False
        Me.gridLizenzierteKomp.ShowCellToolTips = False
        Me.gridLizenzierteKomp.ShowEditingIcon = False
        Me.gridLizenzierteKomp.ShowRowErrors = False
        Me.gridLizenzierteKomp.Size = New System.Drawing.Size(294, 205)
        Me.gridLizenzierteKomp.TabIndex = 44
        Me.gridLizenzierteKomp.TabStop = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Komponentenname"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 120
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Versionen"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 170
        '
        'FrmHprInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnAbbrechen
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(555, 585)
        Me.Controls.Add(pnlInfo)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmHprInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HPR Pensionsrückstellung"
        CType(PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        pnlInfo.ResumeLayout(False)
        pnlInfo.PerformLayout()
        CType(Me.gridVersionen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridLizenzierteKomp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents lblVersion As System.Windows.Forms.Label
    Private WithEvents lblcopyrightHeubeck As System.Windows.Forms.Label
    Private WithEvents lblLizdaten As System.Windows.Forms.TextBox
    Private WithEvents ApplicationTitle As System.Windows.Forms.Label
    Private WithEvents cmdSystemInfo As System.Windows.Forms.Button
    Private WithEvents gridVersionen As System.Windows.Forms.DataGridView
    Private WithEvents TextBox1 As System.Windows.Forms.TextBox
    Private WithEvents gridLizenzierteKomp As System.Windows.Forms.DataGridView
    Private WithEvents txtLK1 As System.Windows.Forms.TextBox
    Private WithEvents txtLK2 As System.Windows.Forms.TextBox
    Private WithEvents Komponentenname As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Versionen As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents btnAbbrechen As System.Windows.Forms.Button
    Friend WithEvents lblAbos As System.Windows.Forms.Label
    Friend WithEvents lblBerechnungOderErfassung As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmZinskurve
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
        Dim hlpProvider As System.Windows.Forms.HelpProvider
        Dim lbl As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmZinskurve))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.colJahr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colZins = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colZins2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSpeichern = New System.Windows.Forms.Button()
        Me.lblLicenceDescription = New System.Windows.Forms.Label()
        Me.chkAnwenden = New System.Windows.Forms.CheckBox()
        lbl = New System.Windows.Forms.Label()
        hlpProvider = New System.Windows.Forms.HelpProvider()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl
        '
        lbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        lbl.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lbl.Location = New System.Drawing.Point(12, 9)
        lbl.Name = "lblLicenceCaption"
        lbl.Size = New System.Drawing.Size(407, 35)
        lbl.TabIndex = 5
        lbl.Text = "Flexizins"
        '
        'hlpProvider
        '
        hlpProvider.HelpNamespace = "HPR 6.chm"
        '
        'DataGridView1
        '
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colJahr, Me.colZins, Me.colZins2})
        Me.DataGridView1.Location = New System.Drawing.Point(133, 92)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidth = 15
        Me.DataGridView1.Size = New System.Drawing.Size(286, 177)
        Me.DataGridView1.TabIndex = 0
        '
        'colJahr
        '
        Me.colJahr.HeaderText = "Jahr"
        Me.colJahr.MaxInputLength = 4
        Me.colJahr.Name = "colJahr"
        '
        'colZins
        '
        Me.colZins.HeaderText = "Zins 10J"
        Me.colZins.MaxInputLength = 5
        Me.colZins.Name = "colZins"
        '
        'colZins2
        '
        Me.colZins2.HeaderText = "Zins 7J"
        Me.colZins2.Name = "colZins2"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(308, 275)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(111, 27)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSpeichern
        '
        Me.cmdSpeichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSpeichern.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSpeichern.Image = CType(resources.GetObject("cmdSpeichern.Image"), System.Drawing.Image)
        Me.cmdSpeichern.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSpeichern.Location = New System.Drawing.Point(191, 275)
        Me.cmdSpeichern.Name = "cmdSpeichern"
        Me.cmdSpeichern.Size = New System.Drawing.Size(111, 27)
        Me.cmdSpeichern.TabIndex = 3
        Me.cmdSpeichern.Text = "&Speichern"
        Me.cmdSpeichern.UseVisualStyleBackColor = True
        '
        'lblLicenceDescription
        '
        Me.lblLicenceDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLicenceDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenceDescription.Location = New System.Drawing.Point(13, 32)
        Me.lblLicenceDescription.Name = "lblLicenceDescription"
        Me.lblLicenceDescription.Size = New System.Drawing.Size(406, 57)
        Me.lblLicenceDescription.TabIndex = 6
        Me.lblLicenceDescription.Text = resources.GetString("lblLicenceDescription.Text")
        '
        'chkAnwenden
        '
        Me.chkAnwenden.Location = New System.Drawing.Point(16, 92)
        Me.chkAnwenden.Name = "chkAnwenden"
        Me.chkAnwenden.Size = New System.Drawing.Size(111, 17)
        Me.chkAnwenden.TabIndex = 7
        Me.chkAnwenden.Text = "Anwenden"
        Me.chkAnwenden.UseVisualStyleBackColor = True
        '
        'frmZinskurve
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 309)
        Me.Controls.Add(Me.chkAnwenden)
        Me.Controls.Add(Me.lblLicenceDescription)
        Me.Controls.Add(lbl)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSpeichern)
        Me.Controls.Add(Me.DataGridView1)
        hlpProvider.SetHelpKeyword(Me, "")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmZinskurve"
        hlpProvider.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Flexizins"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdSpeichern As System.Windows.Forms.Button
    Private WithEvents lblLicenceDescription As System.Windows.Forms.Label
    Private WithEvents chkAnwenden As System.Windows.Forms.CheckBox
    Friend WithEvents colJahr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colZins As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colZins2 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

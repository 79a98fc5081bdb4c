<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParameter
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmParameter))
        Me.cmdCheckUrl = New System.Windows.Forms.Button()
        Me.cmdLogFile = New System.Windows.Forms.Button()
        Me.txtLogFile = New System.Windows.Forms.TextBox()
        Me.lblLogFile = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.txtToken = New System.Windows.Forms.TextBox()
        Me.lblToken = New System.Windows.Forms.Label()
        Me.txtUrl = New System.Windows.Forms.TextBox()
        Me.lblUrl = New System.Windows.Forms.Label()
        Me.txtAutomatically = New System.Windows.Forms.TextBox()
        Me.chkAutomatically = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ctxToken = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.menImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1.SuspendLayout()
        Me.ctxToken.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCheckUrl
        '
        Me.cmdCheckUrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCheckUrl.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdCheckUrl.Location = New System.Drawing.Point(471, 11)
        Me.cmdCheckUrl.Name = "cmdCheckUrl"
        Me.cmdCheckUrl.Size = New System.Drawing.Size(60, 22)
        Me.cmdCheckUrl.TabIndex = 27
        Me.cmdCheckUrl.Text = "Testen"
        Me.cmdCheckUrl.UseVisualStyleBackColor = True
        '
        'cmdLogFile
        '
        Me.cmdLogFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLogFile.Location = New System.Drawing.Point(497, 61)
        Me.cmdLogFile.Name = "cmdLogFile"
        Me.cmdLogFile.Size = New System.Drawing.Size(34, 22)
        Me.cmdLogFile.TabIndex = 26
        Me.cmdLogFile.Text = "..."
        Me.cmdLogFile.UseVisualStyleBackColor = True
        '
        'txtLogFile
        '
        Me.txtLogFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogFile.Location = New System.Drawing.Point(117, 62)
        Me.txtLogFile.Name = "txtLogFile"
        Me.txtLogFile.Size = New System.Drawing.Size(374, 20)
        Me.txtLogFile.TabIndex = 25
        '
        'lblLogFile
        '
        Me.lblLogFile.AutoSize = True
        Me.lblLogFile.Location = New System.Drawing.Point(4, 65)
        Me.lblLogFile.Name = "lblLogFile"
        Me.lblLogFile.Size = New System.Drawing.Size(53, 13)
        Me.lblLogFile.TabIndex = 24
        Me.lblLogFile.Text = "Log-Datei"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(456, 114)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 23
        Me.cmdSave.Text = "Speichern"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'txtToken
        '
        Me.txtToken.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtToken.Location = New System.Drawing.Point(117, 38)
        Me.txtToken.Name = "txtToken"
        Me.txtToken.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtToken.Size = New System.Drawing.Size(414, 20)
        Me.txtToken.TabIndex = 22
        '
        'lblToken
        '
        Me.lblToken.AutoSize = True
        Me.lblToken.Location = New System.Drawing.Point(5, 41)
        Me.lblToken.Name = "lblToken"
        Me.lblToken.Size = New System.Drawing.Size(52, 13)
        Me.lblToken.TabIndex = 21
        Me.lblToken.Text = "Schlüssel"
        '
        'txtUrl
        '
        Me.txtUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUrl.Location = New System.Drawing.Point(117, 12)
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.Size = New System.Drawing.Size(348, 20)
        Me.txtUrl.TabIndex = 20
        '
        'lblUrl
        '
        Me.lblUrl.AutoSize = True
        Me.lblUrl.Location = New System.Drawing.Point(5, 15)
        Me.lblUrl.Name = "lblUrl"
        Me.lblUrl.Size = New System.Drawing.Size(106, 13)
        Me.lblUrl.TabIndex = 19
        Me.lblUrl.Text = "URL zur Schnittstelle"
        '
        'txtAutomatically
        '
        Me.txtAutomatically.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAutomatically.Location = New System.Drawing.Point(117, 88)
        Me.txtAutomatically.Name = "txtAutomatically"
        Me.txtAutomatically.Size = New System.Drawing.Size(414, 20)
        Me.txtAutomatically.TabIndex = 29
        Me.txtAutomatically.Text = "10"
        '
        'chkAutomatically
        '
        Me.chkAutomatically.AutoSize = True
        Me.chkAutomatically.Location = New System.Drawing.Point(8, 90)
        Me.chkAutomatically.Name = "chkAutomatically"
        Me.chkAutomatically.Size = New System.Drawing.Size(92, 17)
        Me.chkAutomatically.TabIndex = 28
        Me.chkAutomatically.Text = "Alle x Minuten"
        Me.chkAutomatically.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblState})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 152)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(536, 22)
        Me.StatusStrip1.TabIndex = 30
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblState
        '
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(0, 17)
        '
        'ctxToken
        '
        Me.ctxToken.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menExport, Me.menImport})
        Me.ctxToken.Name = "ctxToken"
        Me.ctxToken.Size = New System.Drawing.Size(153, 70)
        '
        'menExport
        '
        Me.menExport.Name = "menExport"
        Me.menExport.Size = New System.Drawing.Size(152, 22)
        Me.menExport.Text = "Export"
        '
        'menImport
        '
        Me.menImport.Name = "menImport"
        Me.menImport.Size = New System.Drawing.Size(152, 22)
        Me.menImport.Text = "Import"
        '
        'frmParameter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(536, 174)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.txtAutomatically)
        Me.Controls.Add(Me.chkAutomatically)
        Me.Controls.Add(Me.cmdCheckUrl)
        Me.Controls.Add(Me.cmdLogFile)
        Me.Controls.Add(Me.txtLogFile)
        Me.Controls.Add(Me.lblLogFile)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.txtToken)
        Me.Controls.Add(Me.lblToken)
        Me.Controls.Add(Me.txtUrl)
        Me.Controls.Add(Me.lblUrl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmParameter"
        Me.Text = "Parameter"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ctxToken.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdCheckUrl As System.Windows.Forms.Button
    Friend WithEvents cmdLogFile As System.Windows.Forms.Button
    Friend WithEvents txtLogFile As System.Windows.Forms.TextBox
    Friend WithEvents lblLogFile As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents txtToken As System.Windows.Forms.TextBox
    Friend WithEvents lblToken As System.Windows.Forms.Label
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents lblUrl As System.Windows.Forms.Label
    Friend WithEvents txtAutomatically As System.Windows.Forms.TextBox
    Friend WithEvents chkAutomatically As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ctxToken As ContextMenuStrip
    Friend WithEvents menExport As ToolStripMenuItem
    Friend WithEvents menImport As ToolStripMenuItem
End Class

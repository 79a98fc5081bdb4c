<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmBenutzerverwaltung
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBenutzerverwaltung))
        Me.grdUsers = New System.Windows.Forms.DataGridView()
        Me.colUsersToken = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUsersUsername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUsersLicense = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUsersType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colInput = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOutput = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ctxUsers = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.regenerateToken = New System.Windows.Forms.ToolStripMenuItem()
        Me.copyToken = New System.Windows.Forms.ToolStripMenuItem()
        Me.EintragLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menSendData = New System.Windows.Forms.ToolStripMenuItem()
        Me.menReceiveData = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cmdSaveUsers = New System.Windows.Forms.Button()
        CType(Me.grdUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctxUsers.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdUsers
        '
        Me.grdUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdUsers.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdUsers.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.grdUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdUsers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colUsersToken, Me.colUsersUsername, Me.colEmail, Me.colUsersLicense, Me.colUsersType, Me.colInput, Me.colOutput})
        Me.grdUsers.ContextMenuStrip = Me.ctxUsers
        Me.grdUsers.Location = New System.Drawing.Point(12, 12)
        Me.grdUsers.Name = "grdUsers"
        Me.grdUsers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdUsers.Size = New System.Drawing.Size(628, 226)
        Me.grdUsers.TabIndex = 8
        '
        'colUsersToken
        '
        Me.colUsersToken.FillWeight = 10.0!
        Me.colUsersToken.HeaderText = "Schlüssel"
        Me.colUsersToken.Name = "colUsersToken"
        Me.colUsersToken.ReadOnly = True
        Me.colUsersToken.Visible = False
        '
        'colUsersUsername
        '
        Me.colUsersUsername.FillWeight = 10.0!
        Me.colUsersUsername.HeaderText = "Firma"
        Me.colUsersUsername.Name = "colUsersUsername"
        '
        'colEmail
        '
        Me.colEmail.FillWeight = 10.0!
        Me.colEmail.HeaderText = "Email"
        Me.colEmail.Name = "colEmail"
        '
        'colUsersLicense
        '
        Me.colUsersLicense.FillWeight = 10.0!
        Me.colUsersLicense.HeaderText = "Lizenz"
        Me.colUsersLicense.Name = "colUsersLicense"
        '
        'colUsersType
        '
        Me.colUsersType.FillWeight = 10.0!
        Me.colUsersType.HeaderText = "Typ"
        Me.colUsersType.Items.AddRange(New Object() {"Berechnung", "Benutzer"})
        Me.colUsersType.Name = "colUsersType"
        '
        'colInput
        '
        Me.colInput.FillWeight = 10.0!
        Me.colInput.HeaderText = "Zu berechnende Daten"
        Me.colInput.Name = "colInput"
        Me.colInput.ReadOnly = True
        '
        'colOutput
        '
        Me.colOutput.FillWeight = 10.0!
        Me.colOutput.HeaderText = "Berechnete Daten"
        Me.colOutput.Name = "colOutput"
        Me.colOutput.ReadOnly = True
        '
        'ctxUsers
        '
        Me.ctxUsers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.regenerateToken, Me.copyToken, Me.EintragLöschenToolStripMenuItem, Me.menSendData, Me.menReceiveData})
        Me.ctxUsers.Name = "ctxUsers"
        Me.ctxUsers.Size = New System.Drawing.Size(197, 114)
        '
        'regenerateToken
        '
        Me.regenerateToken.Name = "regenerateToken"
        Me.regenerateToken.Size = New System.Drawing.Size(196, 22)
        Me.regenerateToken.Text = "Schlüssel neu erzeugen"
        '
        'copyToken
        '
        Me.copyToken.Name = "copyToken"
        Me.copyToken.Size = New System.Drawing.Size(196, 22)
        Me.copyToken.Text = "Schlüssel kopieren"
        '
        'EintragLöschenToolStripMenuItem
        '
        Me.EintragLöschenToolStripMenuItem.Name = "EintragLöschenToolStripMenuItem"
        Me.EintragLöschenToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.EintragLöschenToolStripMenuItem.Text = "Eintrag Löschen"
        '
        'menSendData
        '
        Me.menSendData.Name = "menSendData"
        Me.menSendData.Size = New System.Drawing.Size(196, 22)
        Me.menSendData.Text = "Daten senden"
        '
        'menReceiveData
        '
        Me.menReceiveData.Name = "menReceiveData"
        Me.menReceiveData.Size = New System.Drawing.Size(196, 22)
        Me.menReceiveData.Text = "Daten empfangen"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblState})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 273)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(652, 22)
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblState
        '
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(0, 17)
        '
        'cmdSaveUsers
        '
        Me.cmdSaveUsers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveUsers.Location = New System.Drawing.Point(12, 244)
        Me.cmdSaveUsers.Name = "cmdSaveUsers"
        Me.cmdSaveUsers.Size = New System.Drawing.Size(628, 26)
        Me.cmdSaveUsers.TabIndex = 17
        Me.cmdSaveUsers.Text = "Speichern"
        Me.cmdSaveUsers.UseVisualStyleBackColor = True
        '
        'frmBenutzerverwaltung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(652, 295)
        Me.Controls.Add(Me.cmdSaveUsers)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grdUsers)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBenutzerverwaltung"
        Me.Text = "Nutzerkommunikationssteuerung"
        CType(Me.grdUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctxUsers.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdUsers As DataGridView
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents lblState As ToolStripStatusLabel
    Friend WithEvents cmdSaveUsers As Button
    Friend WithEvents ctxUsers As ContextMenuStrip
    Friend WithEvents copyToken As ToolStripMenuItem
    Friend WithEvents EintragLöschenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents menSendData As ToolStripMenuItem
    Friend WithEvents menReceiveData As ToolStripMenuItem
    Friend WithEvents regenerateToken As ToolStripMenuItem
    Friend WithEvents colUsersToken As DataGridViewTextBoxColumn
    Friend WithEvents colUsersUsername As DataGridViewTextBoxColumn
    Friend WithEvents colEmail As DataGridViewTextBoxColumn
    Friend WithEvents colUsersLicense As DataGridViewTextBoxColumn
    Friend WithEvents colUsersType As DataGridViewComboBoxColumn
    Friend WithEvents colInput As DataGridViewTextBoxColumn
    Friend WithEvents colOutput As DataGridViewTextBoxColumn
End Class

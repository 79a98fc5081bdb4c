<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstallationCheck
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInstallationCheck))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtProgramFilesDir = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtProgramDataDir = New System.Windows.Forms.TextBox()
        Me.grdState = New System.Windows.Forms.DataGridView()
        Me.colCheck = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHinweis = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImage = New System.Windows.Forms.DataGridViewImageColumn()
        Me.cmdToInstallationDir = New System.Windows.Forms.Button()
        Me.cmdToDataDir = New System.Windows.Forms.Button()
        Me.cmdReload = New System.Windows.Forms.Button()
        Me.cmdDownloadFile = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        CType(Me.grdState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Installations-Verzeichnis"
        '
        'txtProgramFilesDir
        '
        Me.txtProgramFilesDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.txtProgramFilesDir, "245678")
        Me.HelpProvider1.SetHelpNavigator(Me.txtProgramFilesDir, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtProgramFilesDir.Location = New System.Drawing.Point(137, 6)
        Me.txtProgramFilesDir.Name = "txtProgramFilesDir"
        Me.txtProgramFilesDir.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtProgramFilesDir, True)
        Me.txtProgramFilesDir.Size = New System.Drawing.Size(353, 20)
        Me.txtProgramFilesDir.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Daten-Verzeichnis"
        '
        'txtProgramDataDir
        '
        Me.txtProgramDataDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.txtProgramDataDir, "245678")
        Me.HelpProvider1.SetHelpNavigator(Me.txtProgramDataDir, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtProgramDataDir.Location = New System.Drawing.Point(137, 32)
        Me.txtProgramDataDir.Name = "txtProgramDataDir"
        Me.txtProgramDataDir.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtProgramDataDir, True)
        Me.txtProgramDataDir.Size = New System.Drawing.Size(353, 20)
        Me.txtProgramDataDir.TabIndex = 3
        '
        'grdState
        '
        Me.grdState.AllowUserToAddRows = False
        Me.grdState.AllowUserToDeleteRows = False
        Me.grdState.AllowUserToResizeRows = False
        Me.grdState.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdState.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdState.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.grdState.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdState.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCheck, Me.colHinweis, Me.colImage})
        Me.HelpProvider1.SetHelpKeyword(Me.grdState, "245678")
        Me.HelpProvider1.SetHelpNavigator(Me.grdState, System.Windows.Forms.HelpNavigator.TopicId)
        Me.grdState.Location = New System.Drawing.Point(15, 58)
        Me.grdState.Name = "grdState"
        Me.grdState.RowHeadersVisible = False
        Me.grdState.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.grdState, True)
        Me.grdState.Size = New System.Drawing.Size(556, 266)
        Me.grdState.TabIndex = 4
        '
        'colCheck
        '
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colCheck.DefaultCellStyle = DataGridViewCellStyle1
        Me.colCheck.FillWeight = 20.0!
        Me.colCheck.HeaderText = "Überprüfung"
        Me.colCheck.Name = "colCheck"
        Me.colCheck.ReadOnly = True
        '
        'colHinweis
        '
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colHinweis.DefaultCellStyle = DataGridViewCellStyle2
        Me.colHinweis.FillWeight = 72.0!
        Me.colHinweis.HeaderText = "Hinweis"
        Me.colHinweis.Name = "colHinweis"
        Me.colHinweis.ReadOnly = True
        '
        'colImage
        '
        Me.colImage.FillWeight = 8.0!
        Me.colImage.HeaderText = "Erfolg"
        Me.colImage.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Zoom
        Me.colImage.Name = "colImage"
        Me.colImage.ReadOnly = True
        '
        'cmdToInstallationDir
        '
        Me.cmdToInstallationDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.cmdToInstallationDir, "245678")
        Me.HelpProvider1.SetHelpNavigator(Me.cmdToInstallationDir, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmdToInstallationDir.Location = New System.Drawing.Point(496, 4)
        Me.cmdToInstallationDir.Name = "cmdToInstallationDir"
        Me.HelpProvider1.SetShowHelp(Me.cmdToInstallationDir, True)
        Me.cmdToInstallationDir.Size = New System.Drawing.Size(75, 23)
        Me.cmdToInstallationDir.TabIndex = 5
        Me.cmdToInstallationDir.Text = "Öffnen"
        Me.cmdToInstallationDir.UseVisualStyleBackColor = True
        '
        'cmdToDataDir
        '
        Me.cmdToDataDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.cmdToDataDir, "245678")
        Me.HelpProvider1.SetHelpNavigator(Me.cmdToDataDir, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmdToDataDir.Location = New System.Drawing.Point(496, 30)
        Me.cmdToDataDir.Name = "cmdToDataDir"
        Me.HelpProvider1.SetShowHelp(Me.cmdToDataDir, True)
        Me.cmdToDataDir.Size = New System.Drawing.Size(75, 23)
        Me.cmdToDataDir.TabIndex = 6
        Me.cmdToDataDir.Text = "Öffnen"
        Me.cmdToDataDir.UseVisualStyleBackColor = True
        '
        'cmdReload
        '
        Me.cmdReload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.cmdReload, "245678")
        Me.HelpProvider1.SetHelpNavigator(Me.cmdReload, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmdReload.Location = New System.Drawing.Point(15, 359)
        Me.cmdReload.Name = "cmdReload"
        Me.HelpProvider1.SetShowHelp(Me.cmdReload, True)
        Me.cmdReload.Size = New System.Drawing.Size(556, 23)
        Me.cmdReload.TabIndex = 7
        Me.cmdReload.Text = "Erneut laden"
        Me.cmdReload.UseVisualStyleBackColor = True
        '
        'cmdDownloadFile
        '
        Me.cmdDownloadFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.cmdDownloadFile, "245678")
        Me.HelpProvider1.SetHelpNavigator(Me.cmdDownloadFile, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmdDownloadFile.Location = New System.Drawing.Point(15, 330)
        Me.cmdDownloadFile.Name = "cmdDownloadFile"
        Me.HelpProvider1.SetShowHelp(Me.cmdDownloadFile, True)
        Me.cmdDownloadFile.Size = New System.Drawing.Size(556, 23)
        Me.cmdDownloadFile.TabIndex = 8
        Me.cmdDownloadFile.Text = "Datei herunterladen"
        Me.cmdDownloadFile.UseVisualStyleBackColor = True
        Me.cmdDownloadFile.Visible = False
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'frmInstallationCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(583, 394)
        Me.Controls.Add(Me.cmdDownloadFile)
        Me.Controls.Add(Me.cmdReload)
        Me.Controls.Add(Me.cmdToDataDir)
        Me.Controls.Add(Me.cmdToInstallationDir)
        Me.Controls.Add(Me.grdState)
        Me.Controls.Add(Me.txtProgramDataDir)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtProgramFilesDir)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmInstallationCheck"
        Me.Text = "Installations-Check"
        CType(Me.grdState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtProgramFilesDir As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtProgramDataDir As TextBox
    Friend WithEvents grdState As DataGridView
    Friend WithEvents colCheck As DataGridViewTextBoxColumn
    Friend WithEvents colHinweis As DataGridViewTextBoxColumn
    Friend WithEvents colImage As DataGridViewImageColumn
    Friend WithEvents cmdToInstallationDir As Button
    Friend WithEvents cmdToDataDir As Button
    Friend WithEvents cmdReload As Button
    Friend WithEvents cmdDownloadFile As Button
    Private WithEvents HelpProvider1 As HelpProvider
End Class

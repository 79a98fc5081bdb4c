<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImpExpKonvEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImpExpKonvEditor))
        Me.menKonvEditor = New System.Windows.Forms.ToolStrip()
        Me.grdKonvEditor = New System.Windows.Forms.DataGridView()
        Me.colKonvEditorID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colKonvEditorSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colKonvEditorTabelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colKonvEditorSpalte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colKonvEditorBeschreibung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colKonvEditorImport = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.cmdKonvEditorSave = New System.Windows.Forms.ToolStripButton()
        Me.cmdKonvEditorDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblKonvEditorName = New System.Windows.Forms.ToolStripLabel()
        Me.cmbKonvEditorNames = New System.Windows.Forms.ToolStripComboBox()
        Me.menKonvEditor.SuspendLayout()
        CType(Me.grdKonvEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'menKonvEditor
        '
        Me.menKonvEditor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdKonvEditorSave, Me.cmdKonvEditorDelete, Me.ToolStripSeparator1, Me.lblKonvEditorName, Me.cmbKonvEditorNames})
        Me.menKonvEditor.Location = New System.Drawing.Point(0, 0)
        Me.menKonvEditor.Name = "menKonvEditor"
        Me.menKonvEditor.Size = New System.Drawing.Size(586, 25)
        Me.menKonvEditor.TabIndex = 0
        Me.menKonvEditor.Text = "ToolStrip1"
        '
        'grdKonvEditor
        '
        Me.grdKonvEditor.AllowUserToAddRows = False
        Me.grdKonvEditor.AllowUserToDeleteRows = False
        Me.grdKonvEditor.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdKonvEditor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdKonvEditor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colKonvEditorID, Me.colKonvEditorSelected, Me.colKonvEditorTabelle, Me.colKonvEditorSpalte, Me.colKonvEditorBeschreibung, Me.colKonvEditorImport})
        Me.grdKonvEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdKonvEditor.Location = New System.Drawing.Point(0, 25)
        Me.grdKonvEditor.Name = "grdKonvEditor"
        Me.grdKonvEditor.RowHeadersVisible = False
        Me.grdKonvEditor.Size = New System.Drawing.Size(586, 236)
        Me.grdKonvEditor.TabIndex = 1
        '
        'colKonvEditorID
        '
        Me.colKonvEditorID.HeaderText = "ID"
        Me.colKonvEditorID.Name = "colKonvEditorID"
        Me.colKonvEditorID.ReadOnly = True
        Me.colKonvEditorID.Visible = False
        '
        'colKonvEditorSelected
        '
        Me.colKonvEditorSelected.FillWeight = 5.0!
        Me.colKonvEditorSelected.HeaderText = "Ausw"
        Me.colKonvEditorSelected.Name = "colKonvEditorSelected"
        '
        'colKonvEditorTabelle
        '
        Me.colKonvEditorTabelle.FillWeight = 20.0!
        Me.colKonvEditorTabelle.HeaderText = "Tabelle"
        Me.colKonvEditorTabelle.Name = "colKonvEditorTabelle"
        Me.colKonvEditorTabelle.ReadOnly = True
        '
        'colKonvEditorSpalte
        '
        Me.colKonvEditorSpalte.FillWeight = 20.0!
        Me.colKonvEditorSpalte.HeaderText = "Spalte"
        Me.colKonvEditorSpalte.Name = "colKonvEditorSpalte"
        Me.colKonvEditorSpalte.ReadOnly = True
        '
        'colKonvEditorBeschreibung
        '
        Me.colKonvEditorBeschreibung.FillWeight = 35.0!
        Me.colKonvEditorBeschreibung.HeaderText = "Beschreibung"
        Me.colKonvEditorBeschreibung.Name = "colKonvEditorBeschreibung"
        Me.colKonvEditorBeschreibung.ReadOnly = True
        '
        'colKonvEditorImport
        '
        Me.colKonvEditorImport.FillWeight = 20.0!
        Me.colKonvEditorImport.HeaderText = "Import"
        Me.colKonvEditorImport.Name = "colKonvEditorImport"
        '
        'cmdKonvEditorSave
        '
        Me.cmdKonvEditorSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdKonvEditorSave.Image = CType(resources.GetObject("cmdKonvEditorSave.Image"), System.Drawing.Image)
        Me.cmdKonvEditorSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdKonvEditorSave.Name = "cmdKonvEditorSave"
        Me.cmdKonvEditorSave.Size = New System.Drawing.Size(23, 22)
        Me.cmdKonvEditorSave.Text = "ToolStripButton1"
        '
        'cmdKonvEditorDelete
        '
        Me.cmdKonvEditorDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdKonvEditorDelete.Image = CType(resources.GetObject("cmdKonvEditorDelete.Image"), System.Drawing.Image)
        Me.cmdKonvEditorDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdKonvEditorDelete.Name = "cmdKonvEditorDelete"
        Me.cmdKonvEditorDelete.Size = New System.Drawing.Size(23, 22)
        Me.cmdKonvEditorDelete.Text = "ToolStripButton2"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'lblKonvEditorName
        '
        Me.lblKonvEditorName.Name = "lblKonvEditorName"
        Me.lblKonvEditorName.Size = New System.Drawing.Size(39, 22)
        Me.lblKonvEditorName.Text = "Name"
        '
        'cmbKonvEditorNames
        '
        Me.cmbKonvEditorNames.Name = "cmbKonvEditorNames"
        Me.cmbKonvEditorNames.Size = New System.Drawing.Size(121, 25)
        '
        'frmImpExpKonvEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(586, 261)
        Me.Controls.Add(Me.grdKonvEditor)
        Me.Controls.Add(Me.menKonvEditor)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmImpExpKonvEditor"
        Me.Text = "Konvertierungs-Editor"
        Me.menKonvEditor.ResumeLayout(False)
        Me.menKonvEditor.PerformLayout()
        CType(Me.grdKonvEditor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents menKonvEditor As System.Windows.Forms.ToolStrip
    Friend WithEvents grdKonvEditor As System.Windows.Forms.DataGridView
    Friend WithEvents colKonvEditorID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colKonvEditorSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colKonvEditorTabelle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colKonvEditorSpalte As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colKonvEditorBeschreibung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colKonvEditorImport As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents cmdKonvEditorSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdKonvEditorDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblKonvEditorName As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbKonvEditorNames As System.Windows.Forms.ToolStripComboBox
End Class

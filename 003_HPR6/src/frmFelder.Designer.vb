<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFelder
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
  'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFelder))
    Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
    Me.cmdFelderSave = New System.Windows.Forms.ToolStripButton()
    Me.grdFelder = New System.Windows.Forms.DataGridView()
    Me.ctxFelder = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.ctxSelectedLine = New System.Windows.Forms.ToolStripMenuItem()
    Me.ctxAllLines = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStrip1.SuspendLayout()
    CType(Me.grdFelder, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ctxFelder.SuspendLayout()
    Me.SuspendLayout()
    '
    'ToolStrip1
    '
    Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdFelderSave})
    Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
    Me.ToolStrip1.Name = "ToolStrip1"
    Me.ToolStrip1.Size = New System.Drawing.Size(636, 25)
    Me.ToolStrip1.TabIndex = 0
    Me.ToolStrip1.Text = "ToolStrip1"
    '
    'cmdFelderSave
    '
    Me.cmdFelderSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.cmdFelderSave.Image = CType(resources.GetObject("cmdFelderSave.Image"), System.Drawing.Image)
    Me.cmdFelderSave.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.cmdFelderSave.Name = "cmdFelderSave"
    Me.cmdFelderSave.Size = New System.Drawing.Size(23, 22)
    Me.cmdFelderSave.Text = "Speichern"
    '
    'grdFelder
    '
    Me.grdFelder.AllowUserToDeleteRows = False
    Me.grdFelder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grdFelder.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.grdFelder.ContextMenuStrip = Me.ctxFelder
    Me.grdFelder.Location = New System.Drawing.Point(12, 28)
    Me.grdFelder.Name = "grdFelder"
    Me.grdFelder.Size = New System.Drawing.Size(612, 221)
    Me.grdFelder.TabIndex = 1
    '
    'ctxFelder
    '
    Me.ctxFelder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxSelectedLine, Me.ctxAllLines})
    Me.ctxFelder.Name = "ContextMenuStrip1"
    Me.ctxFelder.Size = New System.Drawing.Size(215, 70)
    '
    'ctxSelectedLine
    '
    Me.ctxSelectedLine.Image = CType(resources.GetObject("ctxSelectedLine.Image"), System.Drawing.Image)
    Me.ctxSelectedLine.Name = "ctxSelectedLine"
    Me.ctxSelectedLine.Size = New System.Drawing.Size(214, 22)
    Me.ctxSelectedLine.Text = "Ausgewählte Zeile löschen"
    '
    'ctxAllLines
    '
    Me.ctxAllLines.Image = CType(resources.GetObject("ctxAllLines.Image"), System.Drawing.Image)
    Me.ctxAllLines.Name = "ctxAllLines"
    Me.ctxAllLines.Size = New System.Drawing.Size(214, 22)
    Me.ctxAllLines.Text = "Alle Zeilen löschen"
    '
    'frmFelder
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(636, 261)
    Me.Controls.Add(Me.grdFelder)
    Me.Controls.Add(Me.ToolStrip1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmFelder"
    Me.Text = "Eigene Felder"
    Me.ToolStrip1.ResumeLayout(False)
    Me.ToolStrip1.PerformLayout()
    CType(Me.grdFelder, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ctxFelder.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
  Friend WithEvents cmdFelderSave As System.Windows.Forms.ToolStripButton
  Friend WithEvents grdFelder As System.Windows.Forms.DataGridView
  Friend WithEvents ctxFelder As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents ctxSelectedLine As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxAllLines As System.Windows.Forms.ToolStripMenuItem
End Class

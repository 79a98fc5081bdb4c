<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHistorie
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
        Dim Label1 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHistorie))
        Me.lstStand = New System.Windows.Forms.ListBox()
        Me.grdUnterschiede = New System.Windows.Forms.DataGridView()
        Me.colFeld = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colWert = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdZurueckrollen = New System.Windows.Forms.Button()
        Me.cmdSchliessen = New System.Windows.Forms.Button()
        Label1 = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        CType(Me.grdUnterschiede, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(100, 17)
        Label1.TabIndex = 0
        Label1.Text = "Stand (1 = jüngster)"
        '
        'lstStand
        '
        Me.lstStand.FormattingEnabled = True
        Me.lstStand.Location = New System.Drawing.Point(12, 29)
        Me.lstStand.Name = "lstStand"
        Me.lstStand.Size = New System.Drawing.Size(100, 264)
        Me.lstStand.TabIndex = 1
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(125, 9)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(400, 17)
        Label2.TabIndex = 2
        Label2.Text = "Geänderte Felder mit dem Wert dieses Standes"
        '
        'grdUnterschiede
        '
        Me.grdUnterschiede.AllowUserToAddRows = False
        Me.grdUnterschiede.AllowUserToDeleteRows = False
        Me.grdUnterschiede.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdUnterschiede.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFeld, Me.colWert})
        Me.grdUnterschiede.Location = New System.Drawing.Point(125, 29)
        Me.grdUnterschiede.Name = "grdUnterschiede"
        Me.grdUnterschiede.ReadOnly = True
        Me.grdUnterschiede.RowHeadersVisible = False
        Me.grdUnterschiede.Size = New System.Drawing.Size(447, 264)
        Me.grdUnterschiede.TabIndex = 3
        '
        'colFeld
        '
        Me.colFeld.HeaderText = "Feld"
        Me.colFeld.Name = "colFeld"
        Me.colFeld.ReadOnly = True
        Me.colFeld.Width = 200
        '
        'colWert
        '
        Me.colWert.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colWert.HeaderText = "Wert"
        Me.colWert.Name = "colWert"
        Me.colWert.ReadOnly = True
        '
        'cmdZurueckrollen
        '
        Me.cmdZurueckrollen.Location = New System.Drawing.Point(322, 305)
        Me.cmdZurueckrollen.Name = "cmdZurueckrollen"
        Me.cmdZurueckrollen.Size = New System.Drawing.Size(147, 24)
        Me.cmdZurueckrollen.TabIndex = 4
        Me.cmdZurueckrollen.Text = "Stand wiederherstellen"
        Me.cmdZurueckrollen.UseVisualStyleBackColor = True
        '
        'cmdSchliessen
        '
        Me.cmdSchliessen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdSchliessen.Location = New System.Drawing.Point(475, 305)
        Me.cmdSchliessen.Name = "cmdSchliessen"
        Me.cmdSchliessen.Size = New System.Drawing.Size(97, 24)
        Me.cmdSchliessen.TabIndex = 5
        Me.cmdSchliessen.Text = "Schließen"
        Me.cmdSchliessen.UseVisualStyleBackColor = True
        '
        'frmHistorie
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdSchliessen
        Me.ClientSize = New System.Drawing.Size(584, 341)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.lstStand)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Me.grdUnterschiede)
        Me.Controls.Add(Me.cmdZurueckrollen)
        Me.Controls.Add(Me.cmdSchliessen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHistorie"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Historie der Person"
        CType(Me.grdUnterschiede, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstStand As System.Windows.Forms.ListBox
    Friend WithEvents grdUnterschiede As System.Windows.Forms.DataGridView
    Friend WithEvents colFeld As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWert As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdZurueckrollen As System.Windows.Forms.Button
    Friend WithEvents cmdSchliessen As System.Windows.Forms.Button
End Class

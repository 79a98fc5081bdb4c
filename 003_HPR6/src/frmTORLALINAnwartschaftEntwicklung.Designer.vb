<System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTORLALINAnwartschaftEntwicklung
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTORLALINAnwartschaftEntwicklung))
        Me.grd1 = New System.Windows.Forms.DataGridView()
        Me.Alter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dienstjahre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grundgehalt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Altersrente = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Invalidenrente = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Hinterbliebenenrente = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.grd1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grd1
        '
        Me.grd1.AllowUserToAddRows = False
        Me.grd1.AllowUserToDeleteRows = False
        Me.grd1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grd1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grd1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Alter, Me.Dienstjahre, Me.Grundgehalt, Me.Altersrente, Me.Invalidenrente, Me.Hinterbliebenenrente})
        Me.grd1.Location = New System.Drawing.Point(104, 12)
        Me.grd1.Name = "grd1"
        Me.grd1.RowHeadersWidth = 15
        Me.grd1.Size = New System.Drawing.Size(656, 639)
        Me.grd1.TabIndex = 0
        '
        'Alter
        '
        Me.Alter.HeaderText = "Alter"
        Me.Alter.Name = "Alter"
        Me.Alter.ReadOnly = True
        Me.Alter.Width = 70
        '
        'Dienstjahre
        '
        DataGridViewCellStyle1.Format = "d"
        DataGridViewCellStyle1.NullValue = " "
        Me.Dienstjahre.DefaultCellStyle = DataGridViewCellStyle1
        Me.Dienstjahre.HeaderText = "Stichtag"
        Me.Dienstjahre.Name = "Dienstjahre"
        Me.Dienstjahre.ReadOnly = True
        '
        'Grundgehalt
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N2"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.Grundgehalt.DefaultCellStyle = DataGridViewCellStyle2
        Me.Grundgehalt.HeaderText = "Grundgehalt"
        Me.Grundgehalt.Name = "Grundgehalt"
        Me.Grundgehalt.ReadOnly = True
        '
        'Altersrente
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.Altersrente.DefaultCellStyle = DataGridViewCellStyle3
        Me.Altersrente.HeaderText = "Altersrente"
        Me.Altersrente.Name = "Altersrente"
        Me.Altersrente.ReadOnly = True
        '
        'Invalidenrente
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.Invalidenrente.DefaultCellStyle = DataGridViewCellStyle4
        Me.Invalidenrente.HeaderText = "Invalidenrente"
        Me.Invalidenrente.Name = "Invalidenrente"
        Me.Invalidenrente.ReadOnly = True
        '
        'Hinterbliebenenrente
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N2"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.Hinterbliebenenrente.DefaultCellStyle = DataGridViewCellStyle5
        Me.Hinterbliebenenrente.HeaderText = "Hinterbliebenenrente"
        Me.Hinterbliebenenrente.Name = "Hinterbliebenenrente"
        Me.Hinterbliebenenrente.ReadOnly = True
        '
        'frmTORLALINAnwartschaftEntwicklung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(952, 671)
        Me.Controls.Add(Me.grd1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTORLALINAnwartschaftEntwicklung"
        Me.Text = "Anwartschaftsentwicklung"
        CType(Me.grd1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents grd1 As System.Windows.Forms.DataGridView
    Friend WithEvents Alter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dienstjahre As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Grundgehalt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Altersrente As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Invalidenrente As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Hinterbliebenenrente As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

<System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVerrentungsFaktoren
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim Label1 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label4 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label6 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVerrentungsFaktoren))
        Me.grdVerrentungsFaktoren = New System.Windows.Forms.DataGridView
        Me.cId = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cAge = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cFaktor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnLicenceCancel = New System.Windows.Forms.Button
        Me.btnLicenceOk = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdImport = New System.Windows.Forms.Button
        Me.txtBBG = New System.Windows.Forms.TextBox
        Me.txtEntgeltTrend = New System.Windows.Forms.TextBox
        Me.txtBBGTrend = New System.Windows.Forms.TextBox
        Label1 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        Label3 = New System.Windows.Forms.Label
        Label4 = New System.Windows.Forms.Label
        Label5 = New System.Windows.Forms.Label
        Label6 = New System.Windows.Forms.Label
        CType(Me.grdVerrentungsFaktoren, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(258, 22)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(145, 20)
        Label1.TabIndex = 8
        Label1.Text = "aktuelle BBG"
        '
        'grdVerrentungsFaktoren
        '
        Me.grdVerrentungsFaktoren.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdVerrentungsFaktoren.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.grdVerrentungsFaktoren.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdVerrentungsFaktoren.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cId, Me.cAge, Me.cFaktor})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdVerrentungsFaktoren.DefaultCellStyle = DataGridViewCellStyle2
        Me.grdVerrentungsFaktoren.Location = New System.Drawing.Point(44, 12)
        Me.grdVerrentungsFaktoren.Name = "grdVerrentungsFaktoren"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdVerrentungsFaktoren.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grdVerrentungsFaktoren.RowHeadersWidth = 15
        Me.grdVerrentungsFaktoren.Size = New System.Drawing.Size(190, 589)
        Me.grdVerrentungsFaktoren.TabIndex = 0
        '
        'cId
        '
        Me.cId.DataPropertyName = "id"
        Me.cId.HeaderText = "id"
        Me.cId.Name = "cId"
        Me.cId.Visible = False
        Me.cId.Width = 30
        '
        'cAge
        '
        Me.cAge.DataPropertyName = "age"
        Me.cAge.HeaderText = "Alter"
        Me.cAge.Name = "cAge"
        Me.cAge.Width = 40
        '
        'cFaktor
        '
        Me.cFaktor.DataPropertyName = "faktor"
        Me.cFaktor.HeaderText = "Faktor"
        Me.cFaktor.Name = "cFaktor"
        Me.cFaktor.Width = 60
        '
        'btnLicenceCancel
        '
        Me.btnLicenceCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLicenceCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLicenceCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLicenceCancel.Location = New System.Drawing.Point(103, 607)
        Me.btnLicenceCancel.Name = "btnLicenceCancel"
        Me.btnLicenceCancel.Size = New System.Drawing.Size(85, 24)
        Me.btnLicenceCancel.TabIndex = 6
        Me.btnLicenceCancel.Text = "&Abbrechen"
        Me.ToolTip1.SetToolTip(Me.btnLicenceCancel, "Änderungen verwerfen")
        Me.btnLicenceCancel.UseVisualStyleBackColor = True
        '
        'btnLicenceOk
        '
        Me.btnLicenceOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLicenceOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLicenceOk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLicenceOk.Location = New System.Drawing.Point(12, 607)
        Me.btnLicenceOk.Name = "btnLicenceOk"
        Me.btnLicenceOk.Size = New System.Drawing.Size(85, 24)
        Me.btnLicenceOk.TabIndex = 5
        Me.btnLicenceOk.Text = "&OK"
        Me.ToolTip1.SetToolTip(Me.btnLicenceOk, "Speichern und Schließen")
        Me.btnLicenceOk.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        '
        'cmdImport
        '
        Me.cmdImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdImport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImport.Location = New System.Drawing.Point(194, 607)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(85, 24)
        Me.cmdImport.TabIndex = 7
        Me.cmdImport.Text = "Import"
        Me.ToolTip1.SetToolTip(Me.cmdImport, "Änderungen verwerfen")
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'txtBBG
        '
        Me.txtBBG.Location = New System.Drawing.Point(261, 45)
        Me.txtBBG.Name = "txtBBG"
        Me.txtBBG.Size = New System.Drawing.Size(100, 20)
        Me.txtBBG.TabIndex = 9
        '
        'txtEntgeltTrend
        '
        Me.txtEntgeltTrend.Location = New System.Drawing.Point(346, 109)
        Me.txtEntgeltTrend.Name = "txtEntgeltTrend"
        Me.txtEntgeltTrend.Size = New System.Drawing.Size(40, 20)
        Me.txtEntgeltTrend.TabIndex = 11
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(258, 86)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(145, 20)
        Label2.TabIndex = 10
        Label2.Text = "Trendannahmen:"
        '
        'txtBBGTrend
        '
        Me.txtBBGTrend.Location = New System.Drawing.Point(346, 135)
        Me.txtBBGTrend.Name = "txtBBGTrend"
        Me.txtBBGTrend.Size = New System.Drawing.Size(40, 20)
        Me.txtBBGTrend.TabIndex = 13
        '
        'Label3
        '
        Label3.Location = New System.Drawing.Point(258, 138)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(145, 20)
        Label3.TabIndex = 12
        Label3.Text = "BBG"
        '
        'Label4
        '
        Label4.Location = New System.Drawing.Point(258, 112)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(145, 20)
        Label4.TabIndex = 14
        Label4.Text = "Jahresentgelt"
        '
        'Label5
        '
        Label5.Location = New System.Drawing.Point(391, 112)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(24, 20)
        Label5.TabIndex = 15
        Label5.Text = "%"
        '
        'Label6
        '
        Label6.Location = New System.Drawing.Point(392, 138)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(24, 20)
        Label6.TabIndex = 16
        Label6.Text = "%"
        '
        'frmVerrentungsFaktoren
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(548, 643)
        Me.Controls.Add(Label6)
        Me.Controls.Add(Label5)
        Me.Controls.Add(Me.txtBBGTrend)
        Me.Controls.Add(Me.txtEntgeltTrend)
        Me.Controls.Add(Label4)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Me.txtBBG)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.btnLicenceCancel)
        Me.Controls.Add(Me.btnLicenceOk)
        Me.Controls.Add(Me.grdVerrentungsFaktoren)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmVerrentungsFaktoren"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Verrentungsfaktoren"
        CType(Me.grdVerrentungsFaktoren, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents grdVerrentungsFaktoren As System.Windows.Forms.DataGridView
    Friend WithEvents cId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cAge As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cFaktor As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents btnLicenceCancel As System.Windows.Forms.Button
    Private WithEvents btnLicenceOk As System.Windows.Forms.Button
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents cmdImport As System.Windows.Forms.Button
    Private WithEvents txtBBG As System.Windows.Forms.TextBox
    Private WithEvents txtEntgeltTrend As System.Windows.Forms.TextBox
    Private WithEvents txtBBGTrend As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class frmInhalt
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
        Dim btnAbbrechen As System.Windows.Forms.Button
        Dim btnOk As System.Windows.Forms.Button
        Dim lblDrucker As System.Windows.Forms.Label
        Dim lblInhaltATZ As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInhalt))
        Me.txtInhaltEAkte = New System.Windows.Forms.TextBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        btnAbbrechen = New System.Windows.Forms.Button
        btnOk = New System.Windows.Forms.Button
        lblDrucker = New System.Windows.Forms.Label
        lblInhaltATZ = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnAbbrechen
        '
        btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.System
        btnAbbrechen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        btnAbbrechen.Location = New System.Drawing.Point(326, 93)
        btnAbbrechen.Name = "btnAbbrechen"
        btnAbbrechen.Size = New System.Drawing.Size(85, 24)
        btnAbbrechen.TabIndex = 2
        btnAbbrechen.Text = "&Abbrechen"
        btnAbbrechen.UseVisualStyleBackColor = True
        AddHandler btnAbbrechen.Click, AddressOf Me.btnAbbrechen_Click
        '
        'btnOk
        '
        btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        btnOk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(btnOk, "83")
        Me.HelpProvider1.SetHelpNavigator(btnOk, System.Windows.Forms.HelpNavigator.TopicId)
        btnOk.Location = New System.Drawing.Point(235, 93)
        btnOk.Name = "btnOk"
        Me.HelpProvider1.SetShowHelp(btnOk, True)
        btnOk.Size = New System.Drawing.Size(85, 24)
        btnOk.TabIndex = 1
        btnOk.Text = "&OK"
        btnOk.UseVisualStyleBackColor = True
        AddHandler btnOk.Click, AddressOf Me.btnOk_Click
        '
        'lblDrucker
        '
        lblDrucker.CausesValidation = False
        lblDrucker.Location = New System.Drawing.Point(4, 42)
        lblDrucker.Name = "lblDrucker"
        lblDrucker.Size = New System.Drawing.Size(407, 21)
        lblDrucker.TabIndex = 6
        lblDrucker.Text = "Individuelle Festlegung der Inhaltsbeschreibung des zu archivierenden Dokuments"
        lblDrucker.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInhaltATZ
        '
        lblInhaltATZ.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblInhaltATZ.Location = New System.Drawing.Point(3, 19)
        lblInhaltATZ.Name = "lblInhaltATZ"
        lblInhaltATZ.Size = New System.Drawing.Size(403, 23)
        lblInhaltATZ.TabIndex = 7
        lblInhaltATZ.Text = "Inhaltsbeschreibung"
        '
        'txtInhaltEAkte
        '
        Me.txtInhaltEAkte.CausesValidation = False
        Me.HelpProvider1.SetHelpKeyword(Me.txtInhaltEAkte, "83")
        Me.HelpProvider1.SetHelpNavigator(Me.txtInhaltEAkte, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtInhaltEAkte.Location = New System.Drawing.Point(7, 66)
        Me.txtInhaltEAkte.MaxLength = 50
        Me.txtInhaltEAkte.Name = "txtInhaltEAkte"
        Me.HelpProvider1.SetShowHelp(Me.txtInhaltEAkte, True)
        Me.txtInhaltEAkte.Size = New System.Drawing.Size(404, 21)
        Me.txtInhaltEAkte.TabIndex = 0
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'frmInhalt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(415, 133)
        Me.Controls.Add(lblInhaltATZ)
        Me.Controls.Add(Me.txtInhaltEAkte)
        Me.Controls.Add(btnAbbrechen)
        Me.Controls.Add(btnOk)
        Me.Controls.Add(lblDrucker)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInhalt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inhalt einer elektronischen Akte"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtInhaltEAkte As System.Windows.Forms.TextBox
    Private WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class

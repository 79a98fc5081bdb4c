<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInhaltsbeschreibung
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
        Dim lblDrucker As System.Windows.Forms.Label
        Dim lblInhaltATZ As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInhaltsbeschreibung))
        Me.btnAbbrechen = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtInhaltsbeschreibung = New System.Windows.Forms.TextBox()
        Me.HelpHPR = New System.Windows.Forms.HelpProvider()
        lblDrucker = New System.Windows.Forms.Label()
        lblInhaltATZ = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAbbrechen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAbbrechen.Location = New System.Drawing.Point(326, 93)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(85, 24)
        Me.btnAbbrechen.TabIndex = 2
        Me.btnAbbrechen.Text = "&Abbrechen"
        Me.btnAbbrechen.UseVisualStyleBackColor = True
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
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpHPR.SetHelpKeyword(Me.btnOK, "83")
        Me.HelpHPR.SetHelpNavigator(Me.btnOK, System.Windows.Forms.HelpNavigator.TopicId)
        Me.btnOK.Location = New System.Drawing.Point(235, 93)
        Me.btnOK.Name = "btnOK"
        Me.HelpHPR.SetShowHelp(Me.btnOK, True)
        Me.btnOK.Size = New System.Drawing.Size(85, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtInhaltsbeschreibung
        '
        Me.txtInhaltsbeschreibung.CausesValidation = False
        Me.HelpHPR.SetHelpKeyword(Me.txtInhaltsbeschreibung, "83")
        Me.HelpHPR.SetHelpNavigator(Me.txtInhaltsbeschreibung, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtInhaltsbeschreibung.Location = New System.Drawing.Point(7, 66)
        Me.txtInhaltsbeschreibung.MaxLength = 50
        Me.txtInhaltsbeschreibung.Name = "txtInhaltsbeschreibung"
        Me.HelpHPR.SetShowHelp(Me.txtInhaltsbeschreibung, True)
        Me.txtInhaltsbeschreibung.Size = New System.Drawing.Size(404, 21)
        Me.txtInhaltsbeschreibung.TabIndex = 0
        '
        'HelpHPR
        '
        Me.HelpHPR.HelpNamespace = "HPR 6.chm"
        '
        'frmInhaltsbeschreibung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(415, 133)
        Me.Controls.Add(lblInhaltATZ)
        Me.Controls.Add(Me.txtInhaltsbeschreibung)
        Me.Controls.Add(Me.btnAbbrechen)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(lblDrucker)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInhalt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inhaltsbeschreibung für Elektronische Akte"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents HelpHPR As System.Windows.Forms.HelpProvider
    Private WithEvents txtInhaltsbeschreibung As System.Windows.Forms.TextBox
    Private WithEvents btnAbbrechen As System.Windows.Forms.Button
    Private WithEvents btnOK As System.Windows.Forms.Button
End Class

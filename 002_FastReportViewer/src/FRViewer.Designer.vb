<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRViewer
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.Preview = New FastReport.Preview.PreviewControl()
        Me.SuspendLayout()
        '
        'Preview
        '
        Me.Preview.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Preview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Preview.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Preview.Location = New System.Drawing.Point(0, 0)
        Me.Preview.Name = "Preview"
        Me.Preview.PageOffset = New System.Drawing.Point(10, 10)
        Me.Preview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Preview.SaveInitialDirectory = Nothing
        Me.Preview.Size = New System.Drawing.Size(920, 869)
        Me.Preview.TabIndex = 0
        '
        'FRViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Preview)
        Me.Name = "FRViewer"
        Me.Size = New System.Drawing.Size(920, 869)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Preview As FastReport.Preview.PreviewControl

End Class

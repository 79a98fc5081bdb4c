<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultiAutoCompleteTextBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.txt = New System.Windows.Forms.TextBox()
        Me.lst = New System.Windows.Forms.ListBox()
        Me.splContainer = New System.Windows.Forms.SplitContainer()
        CType(Me.splContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splContainer.Panel1.SuspendLayout()
        Me.splContainer.Panel2.SuspendLayout()
        Me.splContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt
        '
        Me.txt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt.Location = New System.Drawing.Point(0, 0)
        Me.txt.Multiline = True
        Me.txt.Name = "txt"
        Me.txt.Size = New System.Drawing.Size(769, 219)
        Me.txt.TabIndex = 0
        '
        'lst
        '
        Me.lst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst.FormattingEnabled = True
        Me.lst.Location = New System.Drawing.Point(0, 0)
        Me.lst.Name = "lst"
        Me.lst.Size = New System.Drawing.Size(769, 215)
        Me.lst.TabIndex = 1
        '
        'splContainer
        '
        Me.splContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splContainer.Location = New System.Drawing.Point(0, 0)
        Me.splContainer.Name = "splContainer"
        Me.splContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splContainer.Panel1
        '
        Me.splContainer.Panel1.Controls.Add(Me.txt)
        '
        'splContainer.Panel2
        '
        Me.splContainer.Panel2.Controls.Add(Me.lst)
        Me.splContainer.Size = New System.Drawing.Size(769, 438)
        Me.splContainer.SplitterDistance = 219
        Me.splContainer.TabIndex = 2
        '
        'MultiAutoCompleteTextBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splContainer)
        Me.Name = "MultiAutoCompleteTextBox"
        Me.Size = New System.Drawing.Size(769, 438)
        Me.splContainer.Panel1.ResumeLayout(False)
        Me.splContainer.Panel1.PerformLayout()
        Me.splContainer.Panel2.ResumeLayout(False)
        CType(Me.splContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txt As System.Windows.Forms.TextBox
    Friend WithEvents lst As System.Windows.Forms.ListBox
    Friend WithEvents splContainer As System.Windows.Forms.SplitContainer

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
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
        Dim Label3 As System.Windows.Forms.Label
        Dim Label4 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogin))
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.txtDatenbank = New System.Windows.Forms.TextBox()
        Me.rbWindows = New System.Windows.Forms.RadioButton()
        Me.rbSQL = New System.Windows.Forms.RadioButton()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.txtPWD = New System.Windows.Forms.TextBox()
        Me.lblKennwort2 = New System.Windows.Forms.Label()
        Me.txtKennwort2 = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdAbbruch = New System.Windows.Forms.Button()
        Label1 = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(12, 15)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(90, 17)
        Label1.TabIndex = 0
        Label1.Text = "Server"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(108, 12)
        Me.txtServer.MaxLength = 255
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(220, 20)
        Me.txtServer.TabIndex = 1
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(12, 41)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(90, 17)
        Label2.TabIndex = 2
        Label2.Text = "Datenbank"
        '
        'txtDatenbank
        '
        Me.txtDatenbank.Location = New System.Drawing.Point(108, 38)
        Me.txtDatenbank.MaxLength = 128
        Me.txtDatenbank.Name = "txtDatenbank"
        Me.txtDatenbank.Size = New System.Drawing.Size(220, 20)
        Me.txtDatenbank.TabIndex = 3
        '
        'rbWindows
        '
        Me.rbWindows.Location = New System.Drawing.Point(108, 64)
        Me.rbWindows.Name = "rbWindows"
        Me.rbWindows.Size = New System.Drawing.Size(220, 20)
        Me.rbWindows.TabIndex = 4
        Me.rbWindows.Text = "Windows-Authentifizierung"
        Me.rbWindows.UseVisualStyleBackColor = True
        '
        'rbSQL
        '
        Me.rbSQL.Checked = True
        Me.rbSQL.Location = New System.Drawing.Point(108, 86)
        Me.rbSQL.Name = "rbSQL"
        Me.rbSQL.Size = New System.Drawing.Size(220, 20)
        Me.rbSQL.TabIndex = 5
        Me.rbSQL.TabStop = True
        Me.rbSQL.Text = "SQL Server-Authentifizierung"
        Me.rbSQL.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Label3.Location = New System.Drawing.Point(12, 115)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(90, 17)
        Label3.TabIndex = 6
        Label3.Text = "Benutzer"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(108, 112)
        Me.txtUser.MaxLength = 128
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(220, 20)
        Me.txtUser.TabIndex = 7
        '
        'Label4
        '
        Label4.Location = New System.Drawing.Point(12, 141)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(90, 17)
        Label4.TabIndex = 8
        Label4.Text = "Kennwort"
        '
        'txtPWD
        '
        Me.txtPWD.Location = New System.Drawing.Point(108, 138)
        Me.txtPWD.MaxLength = 128
        Me.txtPWD.Name = "txtPWD"
        Me.txtPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPWD.Size = New System.Drawing.Size(220, 20)
        Me.txtPWD.TabIndex = 9
        '
        'lblKennwort2
        '
        Me.lblKennwort2.Location = New System.Drawing.Point(12, 167)
        Me.lblKennwort2.Name = "lblKennwort2"
        Me.lblKennwort2.Size = New System.Drawing.Size(90, 17)
        Me.lblKennwort2.TabIndex = 10
        Me.lblKennwort2.Text = "Wiederholen"
        Me.lblKennwort2.Visible = False
        '
        'txtKennwort2
        '
        Me.txtKennwort2.Location = New System.Drawing.Point(108, 164)
        Me.txtKennwort2.MaxLength = 128
        Me.txtKennwort2.Name = "txtKennwort2"
        Me.txtKennwort2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtKennwort2.Size = New System.Drawing.Size(220, 20)
        Me.txtKennwort2.TabIndex = 11
        Me.txtKennwort2.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(108, 196)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(97, 24)
        Me.cmdOK.TabIndex = 12
        Me.cmdOK.Text = "Anmelden"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbruch.Location = New System.Drawing.Point(231, 196)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.Size = New System.Drawing.Size(97, 24)
        Me.cmdAbbruch.TabIndex = 13
        Me.cmdAbbruch.Text = "Abbruch"
        Me.cmdAbbruch.UseVisualStyleBackColor = True
        '
        'frmLogin
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdAbbruch
        Me.ClientSize = New System.Drawing.Size(344, 232)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Me.txtDatenbank)
        Me.Controls.Add(Me.rbWindows)
        Me.Controls.Add(Me.rbSQL)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Label4)
        Me.Controls.Add(Me.txtPWD)
        Me.Controls.Add(Me.lblKennwort2)
        Me.Controls.Add(Me.txtKennwort2)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HPR Pensionsrückstellung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents txtDatenbank As System.Windows.Forms.TextBox
    Friend WithEvents rbWindows As System.Windows.Forms.RadioButton
    Friend WithEvents rbSQL As System.Windows.Forms.RadioButton
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents txtPWD As System.Windows.Forms.TextBox
    Friend WithEvents lblKennwort2 As System.Windows.Forms.Label
    Friend WithEvents txtKennwort2 As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAbbruch As System.Windows.Forms.Button
End Class

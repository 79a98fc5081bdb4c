<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLBestand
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
        Dim Label5 As System.Windows.Forms.Label
        Dim Label6 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLBestand))
        Me.cmdOpen = New System.Windows.Forms.Button()
        Me.cmdcancel = New System.Windows.Forms.Button()
        Me.lstStichtag = New System.Windows.Forms.ListBox()
        Me.lstBestand = New System.Windows.Forms.ListBox()
        Me.pnlSelect = New System.Windows.Forms.Panel()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.txtTeilwert = New System.Windows.Forms.TextBox()
        Me.txtBarwert = New System.Windows.Forms.TextBox()
        Me.cmdScreenNeu = New System.Windows.Forms.Button()
        Me.txtPerson = New System.Windows.Forms.TextBox()
        Me.txtMandant = New System.Windows.Forms.TextBox()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.pnlnew = New System.Windows.Forms.Panel()
        Me.txtSichtag = New System.Windows.Forms.TextBox()
        Me.cmdNew = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmdcance = New System.Windows.Forms.Button()
        Label1 = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        Label4 = New System.Windows.Forms.Label()
        Label5 = New System.Windows.Forms.Label()
        Label6 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        Me.pnlSelect.SuspendLayout()
        Me.pnlnew.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(3, 0)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(113, 24)
        Label1.TabIndex = 1
        Label1.Text = "Vorhandene Bestände"
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(3, 0)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(56, 17)
        Label2.TabIndex = 6
        Label2.Text = "Stichtag"
        '
        'Label3
        '
        Label3.Location = New System.Drawing.Point(125, 0)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(58, 13)
        Label3.TabIndex = 8
        Label3.Text = "Bestand"
        '
        'Label4
        '
        Label4.Location = New System.Drawing.Point(13, 169)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(73, 20)
        Label4.TabIndex = 10
        Label4.Text = "Mandanten"
        '
        'Label5
        '
        Label5.Location = New System.Drawing.Point(13, 195)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(59, 17)
        Label5.TabIndex = 12
        Label5.Text = "Personen"
        '
        'Label6
        '
        Label6.Location = New System.Drawing.Point(171, 169)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(98, 20)
        Label6.TabIndex = 16
        Label6.Text = "Barwert gesamt"
        '
        'Label7
        '
        Label7.Location = New System.Drawing.Point(171, 195)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(98, 20)
        Label7.TabIndex = 18
        Label7.Text = "Teilwert gesamt"
        '
        'cmdOpen
        '
        Me.cmdOpen.Location = New System.Drawing.Point(125, 122)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(97, 24)
        Me.cmdOpen.TabIndex = 2
        Me.cmdOpen.Text = "Öffnen"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'cmdcancel
        '
        Me.cmdcancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdcancel.Location = New System.Drawing.Point(373, 122)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.Size = New System.Drawing.Size(97, 24)
        Me.cmdcancel.TabIndex = 3
        Me.cmdcancel.Text = "Abbruch"
        Me.cmdcancel.UseVisualStyleBackColor = True
        '
        'lstStichtag
        '
        Me.lstStichtag.FormattingEnabled = True
        Me.lstStichtag.Location = New System.Drawing.Point(6, 16)
        Me.lstStichtag.Name = "lstStichtag"
        Me.lstStichtag.Size = New System.Drawing.Size(95, 95)
        Me.lstStichtag.TabIndex = 4
        '
        'lstBestand
        '
        Me.lstBestand.FormattingEnabled = True
        Me.lstBestand.Location = New System.Drawing.Point(125, 16)
        Me.lstBestand.Name = "lstBestand"
        Me.lstBestand.Size = New System.Drawing.Size(345, 95)
        Me.lstBestand.TabIndex = 5
        '
        'pnlSelect
        '
        Me.pnlSelect.Controls.Add(Me.txtID)
        Me.pnlSelect.Controls.Add(Me.txtTeilwert)
        Me.pnlSelect.Controls.Add(Label7)
        Me.pnlSelect.Controls.Add(Me.txtBarwert)
        Me.pnlSelect.Controls.Add(Label6)
        Me.pnlSelect.Controls.Add(Me.cmdScreenNeu)
        Me.pnlSelect.Controls.Add(Me.txtPerson)
        Me.pnlSelect.Controls.Add(Me.lstStichtag)
        Me.pnlSelect.Controls.Add(Me.txtMandant)
        Me.pnlSelect.Controls.Add(Label1)
        Me.pnlSelect.Controls.Add(Label5)
        Me.pnlSelect.Controls.Add(Me.lstBestand)
        Me.pnlSelect.Controls.Add(Label4)
        Me.pnlSelect.Controls.Add(Me.cmdOpen)
        Me.pnlSelect.Controls.Add(Me.cmdcancel)
        Me.pnlSelect.Location = New System.Drawing.Point(11, 44)
        Me.pnlSelect.Name = "pnlSelect"
        Me.pnlSelect.Size = New System.Drawing.Size(476, 227)
        Me.pnlSelect.TabIndex = 6
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(401, 166)
        Me.txtID.MaxLength = 10
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(69, 20)
        Me.txtID.TabIndex = 19
        Me.txtID.Visible = False
        '
        'txtTeilwert
        '
        Me.txtTeilwert.Location = New System.Drawing.Point(261, 192)
        Me.txtTeilwert.MaxLength = 10
        Me.txtTeilwert.Name = "txtTeilwert"
        Me.txtTeilwert.ReadOnly = True
        Me.txtTeilwert.Size = New System.Drawing.Size(69, 20)
        Me.txtTeilwert.TabIndex = 17
        '
        'txtBarwert
        '
        Me.txtBarwert.Location = New System.Drawing.Point(261, 166)
        Me.txtBarwert.MaxLength = 10
        Me.txtBarwert.Name = "txtBarwert"
        Me.txtBarwert.ReadOnly = True
        Me.txtBarwert.Size = New System.Drawing.Size(69, 20)
        Me.txtBarwert.TabIndex = 15
        '
        'cmdScreenNeu
        '
        Me.cmdScreenNeu.Location = New System.Drawing.Point(252, 122)
        Me.cmdScreenNeu.Name = "cmdScreenNeu"
        Me.cmdScreenNeu.Size = New System.Drawing.Size(97, 24)
        Me.cmdScreenNeu.TabIndex = 14
        Me.cmdScreenNeu.Text = "Neuer Bestand"
        Me.cmdScreenNeu.UseVisualStyleBackColor = True
        '
        'txtPerson
        '
        Me.txtPerson.Location = New System.Drawing.Point(78, 192)
        Me.txtPerson.MaxLength = 10
        Me.txtPerson.Name = "txtPerson"
        Me.txtPerson.ReadOnly = True
        Me.txtPerson.Size = New System.Drawing.Size(69, 20)
        Me.txtPerson.TabIndex = 11
        '
        'txtMandant
        '
        Me.txtMandant.Location = New System.Drawing.Point(78, 166)
        Me.txtMandant.MaxLength = 10
        Me.txtMandant.Name = "txtMandant"
        Me.txtMandant.ReadOnly = True
        Me.txtMandant.Size = New System.Drawing.Size(69, 20)
        Me.txtMandant.TabIndex = 9
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(8, 9)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(113, 24)
        Me.lblServer.TabIndex = 13
        Me.lblServer.Text = "SERVER"
        '
        'pnlnew
        '
        Me.pnlnew.Controls.Add(Me.txtSichtag)
        Me.pnlnew.Controls.Add(Label3)
        Me.pnlnew.Controls.Add(Label2)
        Me.pnlnew.Controls.Add(Me.cmdNew)
        Me.pnlnew.Controls.Add(Me.txtName)
        Me.pnlnew.Controls.Add(Me.cmdcance)
        Me.pnlnew.Location = New System.Drawing.Point(493, 44)
        Me.pnlnew.Name = "pnlnew"
        Me.pnlnew.Size = New System.Drawing.Size(475, 227)
        Me.pnlnew.TabIndex = 7
        '
        'txtSichtag
        '
        Me.txtSichtag.Location = New System.Drawing.Point(6, 16)
        Me.txtSichtag.MaxLength = 10
        Me.txtSichtag.Name = "txtSichtag"
        Me.txtSichtag.Size = New System.Drawing.Size(69, 20)
        Me.txtSichtag.TabIndex = 0
        '
        'cmdNew
        '
        Me.cmdNew.Location = New System.Drawing.Point(125, 122)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(97, 24)
        Me.cmdNew.TabIndex = 6
        Me.cmdNew.Text = "Anlegen"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(125, 16)
        Me.txtName.MaxLength = 255
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(345, 20)
        Me.txtName.TabIndex = 1
        '
        'cmdcance
        '
        Me.cmdcance.Location = New System.Drawing.Point(373, 122)
        Me.cmdcance.Name = "cmdcance"
        Me.cmdcance.Size = New System.Drawing.Size(97, 24)
        Me.cmdcance.TabIndex = 7
        Me.cmdcance.Text = "Abbruch"
        Me.cmdcance.UseVisualStyleBackColor = True
        '
        'frmSQLBestand
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdcancel
        Me.ClientSize = New System.Drawing.Size(1049, 271)
        Me.Controls.Add(Me.pnlnew)
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.lblServer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSQLBestand"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HPR Pensionsrückstellung"
        Me.pnlSelect.ResumeLayout(False)
        Me.pnlSelect.PerformLayout()
        Me.pnlnew.ResumeLayout(False)
        Me.pnlnew.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents cmdOpen As System.Windows.Forms.Button
    Private WithEvents cmdcancel As System.Windows.Forms.Button
    Private WithEvents lstStichtag As System.Windows.Forms.ListBox
    Private WithEvents lstBestand As System.Windows.Forms.ListBox
    Private WithEvents pnlSelect As System.Windows.Forms.Panel
    Private WithEvents pnlnew As System.Windows.Forms.Panel
    Private WithEvents cmdNew As System.Windows.Forms.Button
    Private WithEvents cmdcance As System.Windows.Forms.Button
    Private WithEvents txtName As System.Windows.Forms.TextBox
    Private WithEvents txtSichtag As System.Windows.Forms.TextBox
    Private WithEvents txtMandant As System.Windows.Forms.TextBox
    Private WithEvents txtPerson As System.Windows.Forms.TextBox
    Private WithEvents lblServer As System.Windows.Forms.Label
    Private WithEvents cmdScreenNeu As System.Windows.Forms.Button
    Private WithEvents txtTeilwert As System.Windows.Forms.TextBox
    Private WithEvents txtBarwert As System.Windows.Forms.TextBox
    Private WithEvents txtID As System.Windows.Forms.TextBox
End Class

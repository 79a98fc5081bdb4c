<Global.System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZinsausweis
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim cmdBerechnen As System.Windows.Forms.Button
        Dim cmdCancel As System.Windows.Forms.Button
        Dim HelpProvider1 As System.Windows.Forms.HelpProvider
        Dim Label1 As System.Windows.Forms.Label
        Dim Label11 As System.Windows.Forms.Label
        Dim Label12 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label4 As System.Windows.Forms.Label
        Dim Label6 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim Label8 As System.Windows.Forms.Label
        Dim Label9 As System.Windows.Forms.Label
        Dim Label10 As System.Windows.Forms.Label
        Dim Label13 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmZinsausweis))
        Me.txtRueckstellung = New System.Windows.Forms.TextBox()
        Me.txtZins = New System.Windows.Forms.TextBox()
        Me.txtLeistungen = New System.Windows.Forms.TextBox()
        Me.txtZinsaufwand = New System.Windows.Forms.TextBox()
        Me.txtMassgeblich = New System.Windows.Forms.TextBox()
        Label1 = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        cmdBerechnen = New System.Windows.Forms.Button()
        Label4 = New System.Windows.Forms.Label()
        cmdCancel = New System.Windows.Forms.Button()
        Label6 = New System.Windows.Forms.Label()
        Label5 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        Label8 = New System.Windows.Forms.Label()
        Label9 = New System.Windows.Forms.Label()
        Label10 = New System.Windows.Forms.Label()
        Label11 = New System.Windows.Forms.Label()
        Label12 = New System.Windows.Forms.Label()
        HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Label13 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(12, 159)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(341, 24)
        Label1.TabIndex = 0
        Label1.Text = "Anteilige Sollverpflichtung Vorjahr (Zugleich Beginn Wirtschaftsjahr)"
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(12, 213)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(319, 24)
        Label2.TabIndex = 2
        Label2.Text = "Zinssatz, der zum Ende des Vorjahres publiziert wurde "
        '
        'Label3
        '
        Label3.Location = New System.Drawing.Point(12, 186)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(301, 29)
        Label3.TabIndex = 6
        Label3.Text = "Summe der im Wirtschaftsjahr bezahlten Renten"
        '
        'cmdBerechnen
        '
        cmdBerechnen.Location = New System.Drawing.Point(335, 278)
        cmdBerechnen.Name = "Button1"
        cmdBerechnen.Size = New System.Drawing.Size(85, 24)
        cmdBerechnen.TabIndex = 6
        cmdBerechnen.Text = "Berechnen"
        cmdBerechnen.UseVisualStyleBackColor = True
        AddHandler cmdBerechnen.Click, AddressOf Button1_Click
        '
        'Label4
        '
        Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label4.Location = New System.Drawing.Point(12, 240)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(319, 25)
        Label4.TabIndex = 10
        Label4.Text = "= anteiliger Zins aus der Abzinsung im Geschäftsjahr:"
        '
        'cmdCancel
        '
        cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        cmdCancel.Location = New System.Drawing.Point(244, 278)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New System.Drawing.Size(85, 24)
        cmdCancel.TabIndex = 5
        cmdCancel.Text = "Zurück"
        cmdCancel.UseVisualStyleBackColor = True
        AddHandler cmdCancel.Click, AddressOf Button2_Click
        '
        'Label6
        '
        Label6.Location = New System.Drawing.Point(12, 308)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(341, 21)
        Label6.TabIndex = 14
        Label6.Text = "= maßgebliches Kapital zu Berechnung des Zinsanteils "
        Label6.Visible = False
        '
        'Label5
        '
        Label5.Location = New System.Drawing.Point(426, 159)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(38, 24)
        Label5.TabIndex = 16
        Label5.Text = "EUR"
        '
        'Label7
        '
        Label7.Location = New System.Drawing.Point(426, 186)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(38, 24)
        Label7.TabIndex = 17
        Label7.Text = "EUR"
        '
        'Label8
        '
        Label8.Location = New System.Drawing.Point(427, 308)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(38, 24)
        Label8.TabIndex = 18
        Label8.Text = "EUR"
        Label8.Visible = False
        '
        'Label9
        '
        Label9.Location = New System.Drawing.Point(426, 240)
        Label9.Name = "Label9"
        Label9.Size = New System.Drawing.Size(38, 24)
        Label9.TabIndex = 19
        Label9.Text = "EUR"
        '
        'Label10
        '
        Label10.Location = New System.Drawing.Point(426, 213)
        Label10.Name = "Label10"
        Label10.Size = New System.Drawing.Size(38, 24)
        Label10.TabIndex = 20
        Label10.Text = "%"
        '
        'Label11
        '
        Label11.Location = New System.Drawing.Point(12, 39)
        Label11.Name = "Label11"
        Label11.Size = New System.Drawing.Size(434, 56)
        Label11.TabIndex = 21
        Label11.Text = resources.GetString("Label11.Text")
        '
        'Label12
        '
        Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label12.Location = New System.Drawing.Point(12, 9)
        Label12.Name = "Label12"
        Label12.Size = New System.Drawing.Size(387, 24)
        Label12.TabIndex = 22
        Label12.Text = "Ermittlung Zinsanteil Variante Vorjahr"
        '
        'HelpProvider1
        '
        HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'txtRueckstellung
        '
        Me.txtRueckstellung.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        HelpProvider1.SetHelpKeyword(Me.txtRueckstellung, "82")
        HelpProvider1.SetHelpNavigator(Me.txtRueckstellung, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtRueckstellung.Location = New System.Drawing.Point(335, 156)
        Me.txtRueckstellung.MaxLength = 15
        Me.txtRueckstellung.Name = "txtRueckstellung"
        HelpProvider1.SetShowHelp(Me.txtRueckstellung, True)
        Me.txtRueckstellung.Size = New System.Drawing.Size(85, 21)
        Me.txtRueckstellung.TabIndex = 0
        Me.txtRueckstellung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Label13.Location = New System.Drawing.Point(11, 95)
        Label13.Name = "Label13"
        Label13.Size = New System.Drawing.Size(435, 46)
        Label13.TabIndex = 23
        Label13.Text = resources.GetString("Label13.Text")
        '
        'txtZins
        '
        Me.txtZins.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZins.Location = New System.Drawing.Point(384, 210)
        Me.txtZins.MaxLength = 5
        Me.txtZins.Name = "txtZins"
        Me.txtZins.Size = New System.Drawing.Size(36, 21)
        Me.txtZins.TabIndex = 3
        Me.txtZins.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtZins.WordWrap = False
        '
        'txtLeistungen
        '
        Me.txtLeistungen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLeistungen.Location = New System.Drawing.Point(335, 183)
        Me.txtLeistungen.MaxLength = 15
        Me.txtLeistungen.Name = "txtLeistungen"
        Me.txtLeistungen.Size = New System.Drawing.Size(85, 21)
        Me.txtLeistungen.TabIndex = 1
        Me.txtLeistungen.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtLeistungen.WordWrap = False
        '
        'txtZinsaufwand
        '
        Me.txtZinsaufwand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZinsaufwand.Location = New System.Drawing.Point(335, 237)
        Me.txtZinsaufwand.Name = "txtZinsaufwand"
        Me.txtZinsaufwand.ReadOnly = True
        Me.txtZinsaufwand.Size = New System.Drawing.Size(85, 20)
        Me.txtZinsaufwand.TabIndex = 4
        Me.txtZinsaufwand.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtZinsaufwand.WordWrap = False
        '
        'txtMassgeblich
        '
        Me.txtMassgeblich.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMassgeblich.Location = New System.Drawing.Point(336, 308)
        Me.txtMassgeblich.MaxLength = 15
        Me.txtMassgeblich.Name = "txtMassgeblich"
        Me.txtMassgeblich.Size = New System.Drawing.Size(85, 21)
        Me.txtMassgeblich.TabIndex = 2
        Me.txtMassgeblich.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMassgeblich.Visible = False
        Me.txtMassgeblich.WordWrap = False
        '
        'frmZinsausweis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = cmdCancel
        Me.ClientSize = New System.Drawing.Size(477, 334)
        Me.Controls.Add(Label13)
        Me.Controls.Add(Label12)
        Me.Controls.Add(Label11)
        Me.Controls.Add(Label10)
        Me.Controls.Add(Label9)
        Me.Controls.Add(Label8)
        Me.Controls.Add(Label7)
        Me.Controls.Add(Label5)
        Me.Controls.Add(Me.txtMassgeblich)
        Me.Controls.Add(Label6)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(Label4)
        Me.Controls.Add(Me.txtZinsaufwand)
        Me.Controls.Add(cmdBerechnen)
        Me.Controls.Add(Me.txtLeistungen)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Me.txtZins)
        Me.Controls.Add(Me.txtRueckstellung)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        HelpProvider1.SetHelpKeyword(Me, "82")
        HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmZinsausweis"
        HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Ermittlung Zinsanteil Variante Vorjahr"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents txtRueckstellung As System.Windows.Forms.TextBox
    Private WithEvents txtZins As System.Windows.Forms.TextBox
    Private WithEvents txtLeistungen As System.Windows.Forms.TextBox
    Private WithEvents txtZinsaufwand As System.Windows.Forms.TextBox
    Private WithEvents txtMassgeblich As System.Windows.Forms.TextBox
End Class

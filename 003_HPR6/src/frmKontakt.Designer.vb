<Global.System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKontakt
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
    Dim btnEmailSenden As System.Windows.Forms.Button
    Dim btnEmailSpeichern As System.Windows.Forms.Button
    Dim Label1 As System.Windows.Forms.Label
    Dim Label2 As System.Windows.Forms.Label
    Dim Label3 As System.Windows.Forms.Label
    Dim Label4 As System.Windows.Forms.Label
    Dim Label5 As System.Windows.Forms.Label
    Dim Label6 As System.Windows.Forms.Label
    Dim Label7 As System.Windows.Forms.Label
    Dim Label8 As System.Windows.Forms.Label
    Dim lblKompatibelDescription As System.Windows.Forms.Label
    Dim lblLicenceCaption As System.Windows.Forms.Label
    Dim pnlHinweise As System.Windows.Forms.Panel
    Dim pnlKundendaten As System.Windows.Forms.Panel
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKontakt))
    Me.cmbBetreff = New System.Windows.Forms.ComboBox()
    Me.txtNameKunde = New System.Windows.Forms.TextBox()
    Me.txtBeschreibung = New System.Windows.Forms.TextBox()
    Me.cmdWerteHolen = New System.Windows.Forms.Button()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.lblVersion = New System.Windows.Forms.Label()
    Me.lblVersionDB = New System.Windows.Forms.Label()
    Me.txtDatenAktPerson = New System.Windows.Forms.TextBox()
    Me.lblLizenz = New System.Windows.Forms.Label()
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
    Label2 = New System.Windows.Forms.Label()
    lblLicenceCaption = New System.Windows.Forms.Label()
    pnlKundendaten = New System.Windows.Forms.Panel()
    Label6 = New System.Windows.Forms.Label()
    lblKompatibelDescription = New System.Windows.Forms.Label()
    Label1 = New System.Windows.Forms.Label()
    pnlHinweise = New System.Windows.Forms.Panel()
    Label5 = New System.Windows.Forms.Label()
    Label4 = New System.Windows.Forms.Label()
    Label3 = New System.Windows.Forms.Label()
    Label8 = New System.Windows.Forms.Label()
    btnEmailSenden = New System.Windows.Forms.Button()
    Label7 = New System.Windows.Forms.Label()
    btnEmailSpeichern = New System.Windows.Forms.Button()
    pnlKundendaten.SuspendLayout()
    pnlHinweise.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Label2
    '
    Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label2.Location = New System.Drawing.Point(19, 9)
    Label2.Name = "Label2"
    Label2.Size = New System.Drawing.Size(221, 20)
    Label2.TabIndex = 6
    Label2.Text = "Beschreibung Ihres Anliegens:"
    Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblLicenceCaption
    '
    lblLicenceCaption.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    lblLicenceCaption.Location = New System.Drawing.Point(33, 8)
    lblLicenceCaption.Name = "lblLicenceCaption"
    lblLicenceCaption.Size = New System.Drawing.Size(582, 43)
    lblLicenceCaption.TabIndex = 7
    lblLicenceCaption.Text = "Zur Bearbeitung Ihres Supportfalls bitten wir um Angabe nachfolgender Information" & _
    "en. Diese werden nach Bestätigung an Ihr E-Mailsystem zur Erzeugung einer Nachri" & _
    "cht übergeben."
    '
    'pnlKundendaten
    '
    pnlKundendaten.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    pnlKundendaten.Controls.Add(Label6)
    pnlKundendaten.Controls.Add(Me.cmbBetreff)
    pnlKundendaten.Controls.Add(lblKompatibelDescription)
    pnlKundendaten.Controls.Add(Me.txtNameKunde)
    pnlKundendaten.Controls.Add(Label1)
    pnlKundendaten.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.HelpProvider1.SetHelpKeyword(pnlKundendaten, "130")
    Me.HelpProvider1.SetHelpNavigator(pnlKundendaten, System.Windows.Forms.HelpNavigator.TopicId)
    pnlKundendaten.Location = New System.Drawing.Point(33, 54)
    pnlKundendaten.Name = "pnlKundendaten"
    Me.HelpProvider1.SetShowHelp(pnlKundendaten, True)
    pnlKundendaten.Size = New System.Drawing.Size(581, 93)
    pnlKundendaten.TabIndex = 0
    pnlKundendaten.Tag = "Panel"
    '
    'Label6
    '
    Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label6.Location = New System.Drawing.Point(19, 55)
    Label6.Name = "Label6"
    Label6.Size = New System.Drawing.Size(178, 20)
    Label6.TabIndex = 69
    Label6.Text = "Betreff"
    Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'cmbBetreff
    '
    Me.cmbBetreff.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
    Me.cmbBetreff.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
    Me.cmbBetreff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbBetreff.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbBetreff.FormattingEnabled = True
    Me.cmbBetreff.Location = New System.Drawing.Point(203, 56)
    Me.cmbBetreff.Name = "cmbBetreff"
    Me.cmbBetreff.Size = New System.Drawing.Size(236, 21)
    Me.cmbBetreff.TabIndex = 2
    '
    'lblKompatibelDescription
    '
    lblKompatibelDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    lblKompatibelDescription.Location = New System.Drawing.Point(19, 10)
    lblKompatibelDescription.Name = "lblKompatibelDescription"
    lblKompatibelDescription.Size = New System.Drawing.Size(543, 18)
    lblKompatibelDescription.TabIndex = 67
    lblKompatibelDescription.Text = "Geben Sie Ihre Kontaktdaten an, unter der wir Sie im Bedarfsfalle erreichen könne" & _
    "n."
    '
    'txtNameKunde
    '
    Me.txtNameKunde.CausesValidation = False
    Me.txtNameKunde.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtNameKunde.Location = New System.Drawing.Point(203, 32)
    Me.txtNameKunde.Name = "txtNameKunde"
    Me.txtNameKunde.Size = New System.Drawing.Size(236, 21)
    Me.txtNameKunde.TabIndex = 0
    Me.txtNameKunde.WordWrap = False
    '
    'Label1
    '
    Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label1.Location = New System.Drawing.Point(19, 31)
    Label1.Name = "Label1"
    Label1.Size = New System.Drawing.Size(178, 20)
    Label1.TabIndex = 6
    Label1.Text = "Name Ansprechpartner:"
    Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'pnlHinweise
    '
    pnlHinweise.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    pnlHinweise.CausesValidation = False
    pnlHinweise.Controls.Add(Label2)
    pnlHinweise.Controls.Add(Me.txtBeschreibung)
    pnlHinweise.Location = New System.Drawing.Point(33, 153)
    pnlHinweise.Name = "pnlHinweise"
    pnlHinweise.Size = New System.Drawing.Size(581, 152)
    pnlHinweise.TabIndex = 1
    pnlHinweise.Tag = "Panel"
    '
    'txtBeschreibung
    '
    Me.txtBeschreibung.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtBeschreibung.Location = New System.Drawing.Point(19, 35)
    Me.txtBeschreibung.Multiline = True
    Me.txtBeschreibung.Name = "txtBeschreibung"
    Me.txtBeschreibung.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.txtBeschreibung.Size = New System.Drawing.Size(544, 97)
    Me.txtBeschreibung.TabIndex = 0
    Me.txtBeschreibung.WordWrap = False
    '
    'Label5
    '
    Label5.CausesValidation = False
    Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label5.Location = New System.Drawing.Point(391, 136)
    Label5.Name = "Label5"
    Label5.Size = New System.Drawing.Size(61, 20)
    Label5.TabIndex = 10
    Label5.Text = "Lizenz:"
    Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label4
    '
    Label4.CausesValidation = False
    Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label4.Location = New System.Drawing.Point(391, 92)
    Label4.Name = "Label4"
    Label4.Size = New System.Drawing.Size(82, 20)
    Label4.TabIndex = 7
    Label4.Text = "Version:"
    Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label3
    '
    Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label3.Location = New System.Drawing.Point(19, 9)
    Label3.Name = "Label3"
    Label3.Size = New System.Drawing.Size(557, 43)
    Label3.TabIndex = 8
    Label3.Text = resources.GetString("Label3.Text")
    Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label8
    '
    Label8.CausesValidation = False
    Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label8.Location = New System.Drawing.Point(391, 114)
    Label8.Name = "Label8"
    Label8.Size = New System.Drawing.Size(119, 20)
    Label8.TabIndex = 14
    Label8.Text = "Datenbank:"
    Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'btnEmailSenden
    '
    btnEmailSenden.FlatStyle = System.Windows.Forms.FlatStyle.System
    btnEmailSenden.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    btnEmailSenden.Location = New System.Drawing.Point(525, 498)
    btnEmailSenden.Name = "btnEmailSenden"
    btnEmailSenden.Size = New System.Drawing.Size(90, 27)
    btnEmailSenden.TabIndex = 6
    btnEmailSenden.Text = "E-Mail erstellen"
    btnEmailSenden.UseVisualStyleBackColor = True
    AddHandler btnEmailSenden.Click, AddressOf Me.btnEmailSenden_Click
    '
    'Label7
    '
    Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label7.Location = New System.Drawing.Point(34, 498)
    Label7.Name = "Label7"
    Label7.Size = New System.Drawing.Size(485, 77)
    Label7.TabIndex = 68
    Label7.Text = resources.GetString("Label7.Text")
    '
    'btnEmailSpeichern
    '
    btnEmailSpeichern.FlatStyle = System.Windows.Forms.FlatStyle.System
    btnEmailSpeichern.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    btnEmailSpeichern.Location = New System.Drawing.Point(525, 525)
    btnEmailSpeichern.Name = "btnEmailSpeichern"
    btnEmailSpeichern.Size = New System.Drawing.Size(90, 27)
    btnEmailSpeichern.TabIndex = 7
    btnEmailSpeichern.Text = "Datei speichern"
    btnEmailSpeichern.UseVisualStyleBackColor = True
    AddHandler btnEmailSpeichern.Click, AddressOf Me.btnEmailSpeichern_Click
    '
    'cmdWerteHolen
    '
    Me.cmdWerteHolen.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdWerteHolen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdWerteHolen.Location = New System.Drawing.Point(458, 48)
    Me.cmdWerteHolen.Name = "cmdWerteHolen"
    Me.cmdWerteHolen.Size = New System.Drawing.Size(73, 29)
    Me.cmdWerteHolen.TabIndex = 1
    Me.cmdWerteHolen.Text = "&Werte holen"
    Me.cmdWerteHolen.UseVisualStyleBackColor = True
    '
    'Panel1
    '
    Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Panel1.CausesValidation = False
    Me.Panel1.Controls.Add(Me.lblVersion)
    Me.Panel1.Controls.Add(Label4)
    Me.Panel1.Controls.Add(Me.lblVersionDB)
    Me.Panel1.Controls.Add(Me.cmdWerteHolen)
    Me.Panel1.Controls.Add(Me.txtDatenAktPerson)
    Me.Panel1.Controls.Add(Me.lblLizenz)
    Me.Panel1.Controls.Add(Label5)
    Me.Panel1.Controls.Add(Label3)
    Me.Panel1.Controls.Add(Label8)
    Me.Panel1.Location = New System.Drawing.Point(33, 311)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(581, 177)
    Me.Panel1.TabIndex = 2
    Me.Panel1.Tag = "Panel"
    '
    'lblVersion
    '
    Me.lblVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblVersion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblVersion.Location = New System.Drawing.Point(458, 94)
    Me.lblVersion.Name = "lblVersion"
    Me.lblVersion.Size = New System.Drawing.Size(105, 20)
    Me.lblVersion.TabIndex = 12
    Me.lblVersion.Text = "5.55.55"
    Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblVersionDB
    '
    Me.lblVersionDB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblVersionDB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.lblVersionDB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblVersionDB.Location = New System.Drawing.Point(518, 116)
    Me.lblVersionDB.Name = "lblVersionDB"
    Me.lblVersionDB.Size = New System.Drawing.Size(45, 20)
    Me.lblVersionDB.TabIndex = 13
    Me.lblVersionDB.Text = "0"
    Me.lblVersionDB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtDatenAktPerson
    '
    Me.txtDatenAktPerson.CausesValidation = False
    Me.txtDatenAktPerson.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtDatenAktPerson.Location = New System.Drawing.Point(19, 53)
    Me.txtDatenAktPerson.Multiline = True
    Me.txtDatenAktPerson.Name = "txtDatenAktPerson"
    Me.txtDatenAktPerson.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.txtDatenAktPerson.Size = New System.Drawing.Size(366, 105)
    Me.txtDatenAktPerson.TabIndex = 0
    Me.txtDatenAktPerson.WordWrap = False
    '
    'lblLizenz
    '
    Me.lblLizenz.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblLizenz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.lblLizenz.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLizenz.Location = New System.Drawing.Point(458, 138)
    Me.lblLizenz.Name = "lblLizenz"
    Me.lblLizenz.Size = New System.Drawing.Size(104, 20)
    Me.lblLizenz.TabIndex = 11
    Me.lblLizenz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'HelpProvider1
    '
    Me.HelpProvider1.HelpNamespace = "HPR 6.chm"
    '
    'frmKontakt
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(634, 578)
    Me.Controls.Add(btnEmailSenden)
    Me.Controls.Add(btnEmailSpeichern)
    Me.Controls.Add(Label7)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(pnlHinweise)
    Me.Controls.Add(pnlKundendaten)
    Me.Controls.Add(lblLicenceCaption)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.HelpProvider1.SetHelpKeyword(Me, "130")
    Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmKontakt"
    Me.HelpProvider1.SetShowHelp(Me, True)
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Supportanfrage"
    pnlKundendaten.ResumeLayout(False)
    pnlKundendaten.PerformLayout()
    pnlHinweise.ResumeLayout(False)
    pnlHinweise.PerformLayout()
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents txtBeschreibung As System.Windows.Forms.TextBox
  Private WithEvents txtNameKunde As System.Windows.Forms.TextBox
  Private WithEvents txtDatenAktPerson As System.Windows.Forms.TextBox
  Private WithEvents lblVersionDB As System.Windows.Forms.Label
  Private WithEvents lblVersion As System.Windows.Forms.Label
  Private WithEvents lblLizenz As System.Windows.Forms.Label
  Private WithEvents cmbBetreff As System.Windows.Forms.ComboBox
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Private WithEvents cmdWerteHolen As System.Windows.Forms.Button
  Private WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class

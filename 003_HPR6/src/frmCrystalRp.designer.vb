Partial Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich. 
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim HelpProvider1 As System.Windows.Forms.HelpProvider
        Dim labanzj As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label4 As System.Windows.Forms.Label
        Dim pnlDrucken As System.Windows.Forms.Panel
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCrystalRp))
        Me.tabCrx = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.cmbFavorisiert = New System.Windows.Forms.ComboBox
        Me.chkFavorisiert = New System.Windows.Forms.CheckBox
        Me.cmdExportBaustein = New System.Windows.Forms.Button
        Me.cmdVorschau = New System.Windows.Forms.Button
        Me.cmbKategorie = New System.Windows.Forms.ComboBox
        Me.cmbReports = New System.Windows.Forms.ComboBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.cmdDeckblatt = New System.Windows.Forms.Button
        Me.cmbDeckblatt = New System.Windows.Forms.ComboBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.chkUnterschiedsbetragESTG = New System.Windows.Forms.CheckBox
        Me.chklebensErwartung = New System.Windows.Forms.CheckBox
        Me.cmbZinsanteil = New System.Windows.Forms.ComboBox
        Me.txtAnzJahre = New System.Windows.Forms.TextBox
        Me.chkBarwerte = New System.Windows.Forms.CheckBox
        Me.chkDruckDatum = New System.Windows.Forms.CheckBox
        Me.cmbCRXSeitenzahl = New System.Windows.Forms.ComboBox
        Me.chkBeihilfe = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmbArchiviert = New System.Windows.Forms.ComboBox
        Me.chkTechnrentner = New System.Windows.Forms.CheckBox
        Me.cmbGruppe = New System.Windows.Forms.ComboBox
        Me.chkJeMandant = New System.Windows.Forms.CheckBox
        Me.pnlFilter = New System.Windows.Forms.GroupBox
        Me.lblFilter1 = New System.Windows.Forms.Label
        Me.txtFilter1 = New System.Windows.Forms.TextBox
        Me.lblFilter2 = New System.Windows.Forms.Label
        Me.txtFilter2 = New System.Windows.Forms.TextBox
        Me.rptViewer = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.txtVDW1 = New System.Windows.Forms.TextBox
        Me.txtVDW2 = New System.Windows.Forms.TextBox
        Me.txtVDW3 = New System.Windows.Forms.TextBox
        Me.txtVDWGehalttrend = New System.Windows.Forms.TextBox
        Me.cmdArchive = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label
        Me.pnlVDWBayern = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.cmdDirektInPDF = New System.Windows.Forms.Button
        pnlDrucken = New System.Windows.Forms.Panel
        Label1 = New System.Windows.Forms.Label
        Label4 = New System.Windows.Forms.Label
        labanzj = New System.Windows.Forms.Label
        Label3 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        HelpProvider1 = New System.Windows.Forms.HelpProvider
        pnlDrucken.SuspendLayout()
        Me.tabCrx.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.pnlVDWBayern.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDrucken
        '
        pnlDrucken.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        pnlDrucken.CausesValidation = False
        pnlDrucken.Controls.Add(Me.tabCrx)
        pnlDrucken.Controls.Add(Me.GroupBox4)
        pnlDrucken.Controls.Add(Me.GroupBox3)
        pnlDrucken.Controls.Add(Me.pnlFilter)
        HelpProvider1.SetHelpKeyword(pnlDrucken, "79")
        HelpProvider1.SetHelpNavigator(pnlDrucken, System.Windows.Forms.HelpNavigator.TopicId)
        pnlDrucken.Location = New System.Drawing.Point(2, 1)
        pnlDrucken.Name = "pnlDrucken"
        HelpProvider1.SetShowHelp(pnlDrucken, True)
        pnlDrucken.Size = New System.Drawing.Size(218, 715)
        pnlDrucken.TabIndex = 1
        '
        'tabCrx
        '
        Me.tabCrx.Controls.Add(Me.TabPage1)
        Me.tabCrx.Controls.Add(Me.TabPage2)
        Me.tabCrx.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabCrx.Location = New System.Drawing.Point(3, 3)
        Me.tabCrx.Name = "tabCrx"
        Me.tabCrx.SelectedIndex = 0
        Me.tabCrx.Size = New System.Drawing.Size(215, 165)
        Me.tabCrx.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.cmbFavorisiert)
        Me.TabPage1.Controls.Add(Me.chkFavorisiert)
        Me.TabPage1.Controls.Add(Me.cmdExportBaustein)
        Me.TabPage1.Controls.Add(Me.cmdVorschau)
        Me.TabPage1.Controls.Add(Me.cmbKategorie)
        Me.TabPage1.Controls.Add(Label1)
        Me.TabPage1.Controls.Add(Me.cmbReports)
        Me.TabPage1.Location = New System.Drawing.Point(4, 27)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(207, 134)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Vorschau"
        '
        'cmbFavorisiert
        '
        Me.cmbFavorisiert.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFavorisiert.FormattingEnabled = True
        Me.cmbFavorisiert.Location = New System.Drawing.Point(93, 75)
        Me.cmbFavorisiert.Name = "cmbFavorisiert"
        Me.cmbFavorisiert.Size = New System.Drawing.Size(106, 26)
        Me.cmbFavorisiert.TabIndex = 6
        Me.cmbFavorisiert.Visible = False
        '
        'chkFavorisiert
        '
        Me.chkFavorisiert.AutoSize = True
        Me.chkFavorisiert.Location = New System.Drawing.Point(7, 79)
        Me.chkFavorisiert.Name = "chkFavorisiert"
        Me.chkFavorisiert.Size = New System.Drawing.Size(96, 22)
        Me.chkFavorisiert.TabIndex = 5
        Me.chkFavorisiert.Text = "Favorisiert"
        Me.chkFavorisiert.UseVisualStyleBackColor = True
        Me.chkFavorisiert.Visible = False
        '
        'cmdExportBaustein
        '
        Me.cmdExportBaustein.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportBaustein.BackColor = System.Drawing.Color.Transparent
        Me.cmdExportBaustein.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdExportBaustein.Location = New System.Drawing.Point(126, 6)
        Me.cmdExportBaustein.Name = "cmdExportBaustein"
        Me.cmdExportBaustein.Size = New System.Drawing.Size(73, 25)
        Me.cmdExportBaustein.TabIndex = 1
        Me.cmdExportBaustein.Text = "Export"
        Me.ToolTip1.SetToolTip(Me.cmdExportBaustein, "Exportbaustein starten")
        Me.cmdExportBaustein.UseVisualStyleBackColor = False
        Me.cmdExportBaustein.Visible = False
        '
        'cmdVorschau
        '
        Me.cmdVorschau.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdVorschau.Location = New System.Drawing.Point(7, 103)
        Me.cmdVorschau.Name = "cmdVorschau"
        Me.cmdVorschau.Size = New System.Drawing.Size(192, 29)
        Me.cmdVorschau.TabIndex = 4
        Me.cmdVorschau.Text = "&Druckvorschau"
        Me.cmdVorschau.UseVisualStyleBackColor = True
        '
        'cmbKategorie
        '
        Me.cmbKategorie.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbKategorie.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbKategorie.CausesValidation = False
        Me.cmbKategorie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKategorie.DropDownWidth = 71
        Me.cmbKategorie.FormattingEnabled = True
        Me.cmbKategorie.Location = New System.Drawing.Point(7, 6)
        Me.cmbKategorie.Name = "cmbKategorie"
        Me.cmbKategorie.Size = New System.Drawing.Size(91, 26)
        Me.cmbKategorie.TabIndex = 0
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(4, 31)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(125, 15)
        Label1.TabIndex = 2
        Label1.Text = "Bericht / Liste"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbReports
        '
        Me.cmbReports.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbReports.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbReports.CausesValidation = False
        Me.cmbReports.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReports.DropDownWidth = 250
        Me.cmbReports.FormattingEnabled = True
        Me.cmbReports.Location = New System.Drawing.Point(7, 49)
        Me.cmbReports.MaxDropDownItems = 50
        Me.cmbReports.Name = "cmbReports"
        Me.cmbReports.Size = New System.Drawing.Size(192, 26)
        Me.cmbReports.Sorted = True
        Me.cmbReports.TabIndex = 3
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Label4)
        Me.TabPage2.Controls.Add(Me.cmdDeckblatt)
        Me.TabPage2.Controls.Add(Me.cmbDeckblatt)
        HelpProvider1.SetHelpKeyword(Me.TabPage2, "141")
        HelpProvider1.SetHelpNavigator(Me.TabPage2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TabPage2.Location = New System.Drawing.Point(4, 27)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        HelpProvider1.SetShowHelp(Me.TabPage2, True)
        Me.TabPage2.Size = New System.Drawing.Size(207, 134)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Deckblatt"
        '
        'Label4
        '
        Label4.Location = New System.Drawing.Point(4, 40)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(125, 21)
        Label4.TabIndex = 3
        Label4.Text = "Deckblatt"
        Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdDeckblatt
        '
        Me.cmdDeckblatt.FlatStyle = System.Windows.Forms.FlatStyle.System
        HelpProvider1.SetHelpKeyword(Me.cmdDeckblatt, "141")
        HelpProvider1.SetHelpNavigator(Me.cmdDeckblatt, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmdDeckblatt.Location = New System.Drawing.Point(7, 94)
        Me.cmdDeckblatt.Name = "cmdDeckblatt"
        HelpProvider1.SetShowHelp(Me.cmdDeckblatt, True)
        Me.cmdDeckblatt.Size = New System.Drawing.Size(192, 29)
        Me.cmdDeckblatt.TabIndex = 1
        Me.cmdDeckblatt.Text = "&Druckvorschau"
        Me.cmdDeckblatt.UseVisualStyleBackColor = True
        '
        'cmbDeckblatt
        '
        Me.cmbDeckblatt.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbDeckblatt.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbDeckblatt.CausesValidation = False
        Me.cmbDeckblatt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDeckblatt.DropDownWidth = 200
        Me.cmbDeckblatt.FormattingEnabled = True
        HelpProvider1.SetHelpKeyword(Me.cmbDeckblatt, "141")
        HelpProvider1.SetHelpNavigator(Me.cmbDeckblatt, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbDeckblatt.Location = New System.Drawing.Point(7, 64)
        Me.cmbDeckblatt.MaxDropDownItems = 50
        Me.cmbDeckblatt.Name = "cmbDeckblatt"
        HelpProvider1.SetShowHelp(Me.cmbDeckblatt, True)
        Me.cmbDeckblatt.Size = New System.Drawing.Size(192, 26)
        Me.cmbDeckblatt.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkUnterschiedsbetragESTG)
        Me.GroupBox4.Controls.Add(Me.chklebensErwartung)
        Me.GroupBox4.Controls.Add(Me.cmbZinsanteil)
        Me.GroupBox4.Controls.Add(Me.txtAnzJahre)
        Me.GroupBox4.Controls.Add(labanzj)
        Me.GroupBox4.Controls.Add(Label3)
        Me.GroupBox4.Controls.Add(Me.chkBarwerte)
        Me.GroupBox4.Controls.Add(Me.chkDruckDatum)
        Me.GroupBox4.Controls.Add(Me.cmbCRXSeitenzahl)
        Me.GroupBox4.Controls.Add(Me.chkBeihilfe)
        Me.GroupBox4.Controls.Add(Label2)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 298)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(210, 277)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Weitere Angaben"
        '
        'chkUnterschiedsbetragESTG
        '
        Me.chkUnterschiedsbetragESTG.CausesValidation = False
        HelpProvider1.SetHelpKeyword(Me.chkUnterschiedsbetragESTG, "79")
        HelpProvider1.SetHelpNavigator(Me.chkUnterschiedsbetragESTG, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chkUnterschiedsbetragESTG.Location = New System.Drawing.Point(10, 253)
        Me.chkUnterschiedsbetragESTG.Name = "chkUnterschiedsbetragESTG"
        Me.chkUnterschiedsbetragESTG.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        HelpProvider1.SetShowHelp(Me.chkUnterschiedsbetragESTG, True)
        Me.chkUnterschiedsbetragESTG.Size = New System.Drawing.Size(185, 24)
        Me.chkUnterschiedsbetragESTG.TabIndex = 40
        Me.chkUnterschiedsbetragESTG.Text = "Unterschiedsbetrag EStG"
        Me.chkUnterschiedsbetragESTG.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.chkUnterschiedsbetragESTG, "Nur Teilwertzeilen anzeigen, die innerhalb der erwarteten Lebenserwartung liegen")
        Me.chkUnterschiedsbetragESTG.UseVisualStyleBackColor = True
        '
        'chklebensErwartung
        '
        Me.chklebensErwartung.CausesValidation = False
        Me.chklebensErwartung.Location = New System.Drawing.Point(6, 167)
        Me.chklebensErwartung.Name = "chklebensErwartung"
        Me.chklebensErwartung.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chklebensErwartung.Size = New System.Drawing.Size(189, 24)
        Me.chklebensErwartung.TabIndex = 5
        Me.chklebensErwartung.Text = "Lebenserwartung beachten"
        Me.chklebensErwartung.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.chklebensErwartung, "Nur Teilwertzeilen anzeigen, die innerhalb der erwarteten Lebenserwartung liegen")
        Me.chklebensErwartung.UseVisualStyleBackColor = True
        '
        'cmbZinsanteil
        '
        Me.cmbZinsanteil.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbZinsanteil.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbZinsanteil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        HelpProvider1.SetHelpKeyword(Me.cmbZinsanteil, "140")
        HelpProvider1.SetHelpNavigator(Me.cmbZinsanteil, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbZinsanteil.Location = New System.Drawing.Point(75, 226)
        Me.cmbZinsanteil.Name = "cmbZinsanteil"
        HelpProvider1.SetShowHelp(Me.cmbZinsanteil, True)
        Me.cmbZinsanteil.Size = New System.Drawing.Size(120, 25)
        Me.cmbZinsanteil.TabIndex = 7
        '
        'txtAnzJahre
        '
        HelpProvider1.SetHelpKeyword(Me.txtAnzJahre, "71")
        HelpProvider1.SetHelpNavigator(Me.txtAnzJahre, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtAnzJahre.Location = New System.Drawing.Point(162, 139)
        Me.txtAnzJahre.MaxLength = 3
        Me.txtAnzJahre.Name = "txtAnzJahre"
        HelpProvider1.SetShowHelp(Me.txtAnzJahre, True)
        Me.txtAnzJahre.Size = New System.Drawing.Size(33, 24)
        Me.txtAnzJahre.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtAnzJahre, "Anzahl der Folgejahre")
        Me.txtAnzJahre.WordWrap = False
        '
        'labanzj
        '
        labanzj.Location = New System.Drawing.Point(7, 139)
        labanzj.Name = "labanzj"
        labanzj.Size = New System.Drawing.Size(149, 21)
        labanzj.TabIndex = 5
        labanzj.Text = "Anzahl Teilwertzeilen"
        labanzj.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Label3.Location = New System.Drawing.Point(7, 202)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(188, 21)
        Label3.TabIndex = 39
        Label3.Text = "Zinsanteil für § 277 Abs. 5 HGB"
        Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkBarwerte
        '
        Me.chkBarwerte.CausesValidation = False
        Me.chkBarwerte.Location = New System.Drawing.Point(6, 110)
        Me.chkBarwerte.Name = "chkBarwerte"
        Me.chkBarwerte.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkBarwerte.Size = New System.Drawing.Size(189, 24)
        Me.chkBarwerte.TabIndex = 3
        Me.chkBarwerte.Text = "Barwerte verwenden"
        Me.chkBarwerte.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkBarwerte.UseVisualStyleBackColor = True
        '
        'chkDruckDatum
        '
        Me.chkDruckDatum.CausesValidation = False
        Me.chkDruckDatum.Location = New System.Drawing.Point(6, 23)
        Me.chkDruckDatum.Name = "chkDruckDatum"
        Me.chkDruckDatum.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDruckDatum.Size = New System.Drawing.Size(189, 24)
        Me.chkDruckDatum.TabIndex = 0
        Me.chkDruckDatum.Text = "Druckdatum"
        Me.chkDruckDatum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDruckDatum.UseVisualStyleBackColor = True
        '
        'cmbCRXSeitenzahl
        '
        Me.cmbCRXSeitenzahl.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbCRXSeitenzahl.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbCRXSeitenzahl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCRXSeitenzahl.FormattingEnabled = True
        Me.cmbCRXSeitenzahl.Items.AddRange(New Object() {"Unterdrücken", "Fortlaufend", "je Mandant"})
        Me.cmbCRXSeitenzahl.Location = New System.Drawing.Point(103, 53)
        Me.cmbCRXSeitenzahl.Name = "cmbCRXSeitenzahl"
        Me.cmbCRXSeitenzahl.Size = New System.Drawing.Size(92, 25)
        Me.cmbCRXSeitenzahl.TabIndex = 1
        '
        'chkBeihilfe
        '
        Me.chkBeihilfe.CausesValidation = False
        Me.chkBeihilfe.Location = New System.Drawing.Point(6, 80)
        Me.chkBeihilfe.Name = "chkBeihilfe"
        Me.chkBeihilfe.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkBeihilfe.Size = New System.Drawing.Size(189, 24)
        Me.chkBeihilfe.TabIndex = 2
        Me.chkBeihilfe.Text = "Beihilfe anzeigen"
        Me.chkBeihilfe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkBeihilfe.UseVisualStyleBackColor = True
        Me.chkBeihilfe.Visible = False
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(7, 53)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(96, 21)
        Label2.TabIndex = 3
        Label2.Text = "Seitenzahlen"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbArchiviert)
        Me.GroupBox3.Controls.Add(Me.chkTechnrentner)
        Me.GroupBox3.Controls.Add(Me.cmbGruppe)
        Me.GroupBox3.Controls.Add(Me.chkJeMandant)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 174)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(210, 118)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Gruppierung"
        '
        'cmbArchiviert
        '
        Me.cmbArchiviert.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbArchiviert.FormattingEnabled = True
        Me.cmbArchiviert.Items.AddRange(New Object() {"Archivierte Mandanten nicht anzeigen", "Auch Archivierte Mandanten anzeigen", "Nur Archivierte Mandanten anzeigen"})
        Me.cmbArchiviert.Location = New System.Drawing.Point(7, 91)
        Me.cmbArchiviert.Name = "cmbArchiviert"
        Me.cmbArchiviert.Size = New System.Drawing.Size(197, 25)
        Me.cmbArchiviert.TabIndex = 4
        '
        'chkTechnrentner
        '
        Me.chkTechnrentner.AutoSize = True
        Me.chkTechnrentner.CausesValidation = False
        Me.chkTechnrentner.Location = New System.Drawing.Point(7, 70)
        Me.chkTechnrentner.Name = "chkTechnrentner"
        Me.chkTechnrentner.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkTechnrentner.Size = New System.Drawing.Size(208, 21)
        Me.chkTechnrentner.TabIndex = 3
        Me.chkTechnrentner.Text = "Technische Rentner anzeigen"
        Me.chkTechnrentner.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.chkTechnrentner, "Nur Teilwertzeilen anzeigen, die innerhalb der erwarteten Lebenserwartung liegen")
        Me.chkTechnrentner.UseVisualStyleBackColor = True
        '
        'cmbGruppe
        '
        Me.cmbGruppe.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbGruppe.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbGruppe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGruppe.DropDownWidth = 225
        Me.cmbGruppe.FormattingEnabled = True
        Me.cmbGruppe.Location = New System.Drawing.Point(7, 20)
        Me.cmbGruppe.Name = "cmbGruppe"
        Me.cmbGruppe.Size = New System.Drawing.Size(197, 25)
        Me.cmbGruppe.TabIndex = 1
        '
        'chkJeMandant
        '
        Me.chkJeMandant.AutoSize = True
        Me.chkJeMandant.Checked = True
        Me.chkJeMandant.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkJeMandant.Location = New System.Drawing.Point(7, 47)
        Me.chkJeMandant.Name = "chkJeMandant"
        Me.chkJeMandant.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkJeMandant.Size = New System.Drawing.Size(155, 21)
        Me.chkJeMandant.TabIndex = 2
        Me.chkJeMandant.Text = "je Mandant getrennt"
        Me.chkJeMandant.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.chkJeMandant, "Nach Personengruppen getrennt anzeigen")
        Me.chkJeMandant.UseVisualStyleBackColor = True
        '
        'pnlFilter
        '
        Me.pnlFilter.Controls.Add(Me.lblFilter1)
        Me.pnlFilter.Controls.Add(Me.txtFilter1)
        Me.pnlFilter.Controls.Add(Me.lblFilter2)
        Me.pnlFilter.Controls.Add(Me.txtFilter2)
        Me.pnlFilter.Location = New System.Drawing.Point(4, 581)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(210, 131)
        Me.pnlFilter.TabIndex = 3
        Me.pnlFilter.TabStop = False
        Me.pnlFilter.Text = "Filter"
        '
        'lblFilter1
        '
        Me.lblFilter1.Location = New System.Drawing.Point(9, 15)
        Me.lblFilter1.Name = "lblFilter1"
        Me.lblFilter1.Size = New System.Drawing.Size(186, 21)
        Me.lblFilter1.TabIndex = 2
        Me.lblFilter1.Text = "Filter"
        Me.lblFilter1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFilter1
        '
        HelpProvider1.SetHelpKeyword(Me.txtFilter1, "79")
        HelpProvider1.SetHelpNavigator(Me.txtFilter1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtFilter1.Location = New System.Drawing.Point(12, 39)
        Me.txtFilter1.Name = "txtFilter1"
        HelpProvider1.SetShowHelp(Me.txtFilter1, True)
        Me.txtFilter1.Size = New System.Drawing.Size(163, 24)
        Me.txtFilter1.TabIndex = 0
        '
        'lblFilter2
        '
        Me.lblFilter2.Location = New System.Drawing.Point(9, 72)
        Me.lblFilter2.Name = "lblFilter2"
        Me.lblFilter2.Size = New System.Drawing.Size(186, 21)
        Me.lblFilter2.TabIndex = 6
        Me.lblFilter2.Text = "Filter"
        Me.lblFilter2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFilter2
        '
        HelpProvider1.SetHelpKeyword(Me.txtFilter2, "79")
        HelpProvider1.SetHelpNavigator(Me.txtFilter2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtFilter2.Location = New System.Drawing.Point(12, 96)
        Me.txtFilter2.Name = "txtFilter2"
        HelpProvider1.SetShowHelp(Me.txtFilter2, True)
        Me.txtFilter2.Size = New System.Drawing.Size(163, 24)
        Me.txtFilter2.TabIndex = 1
        '
        'HelpProvider1
        '
        HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'rptViewer
        '
        Me.rptViewer.ActiveViewIndex = -1
        Me.rptViewer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rptViewer.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.rptViewer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rptViewer.CachedPageNumberPerDoc = 10
        Me.rptViewer.CausesValidation = False
        Me.rptViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.rptViewer.ForeColor = System.Drawing.SystemColors.ControlText
        HelpProvider1.SetHelpKeyword(Me.rptViewer, "79")
        HelpProvider1.SetHelpNavigator(Me.rptViewer, System.Windows.Forms.HelpNavigator.TopicId)
        Me.rptViewer.Location = New System.Drawing.Point(221, 1)
        Me.rptViewer.Name = "rptViewer"
        Me.rptViewer.SelectionFormula = ""
        Me.rptViewer.ShowCloseButton = False
        Me.rptViewer.ShowGroupTreeButton = False
        HelpProvider1.SetShowHelp(Me.rptViewer, True)
        Me.rptViewer.ShowLogo = False
        Me.rptViewer.Size = New System.Drawing.Size(1052, 740)
        Me.rptViewer.TabIndex = 0
        Me.rptViewer.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        Me.rptViewer.ViewTimeSelectionFormula = ""
        '
        'txtVDW1
        '
        HelpProvider1.SetHelpKeyword(Me.txtVDW1, "79")
        HelpProvider1.SetHelpNavigator(Me.txtVDW1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtVDW1.Location = New System.Drawing.Point(103, 27)
        Me.txtVDW1.MaxLength = 2
        Me.txtVDW1.Name = "txtVDW1"
        HelpProvider1.SetShowHelp(Me.txtVDW1, True)
        Me.txtVDW1.Size = New System.Drawing.Size(49, 24)
        Me.txtVDW1.TabIndex = 0
        '
        'txtVDW2
        '
        HelpProvider1.SetHelpKeyword(Me.txtVDW2, "79")
        HelpProvider1.SetHelpNavigator(Me.txtVDW2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtVDW2.Location = New System.Drawing.Point(103, 54)
        Me.txtVDW2.MaxLength = 2
        Me.txtVDW2.Name = "txtVDW2"
        HelpProvider1.SetShowHelp(Me.txtVDW2, True)
        Me.txtVDW2.Size = New System.Drawing.Size(49, 24)
        Me.txtVDW2.TabIndex = 1
        '
        'txtVDW3
        '
        HelpProvider1.SetHelpKeyword(Me.txtVDW3, "79")
        HelpProvider1.SetHelpNavigator(Me.txtVDW3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtVDW3.Location = New System.Drawing.Point(103, 81)
        Me.txtVDW3.MaxLength = 2
        Me.txtVDW3.Name = "txtVDW3"
        HelpProvider1.SetShowHelp(Me.txtVDW3, True)
        Me.txtVDW3.Size = New System.Drawing.Size(49, 24)
        Me.txtVDW3.TabIndex = 4
        '
        'txtVDWGehalttrend
        '
        HelpProvider1.SetHelpKeyword(Me.txtVDWGehalttrend, "79")
        HelpProvider1.SetHelpNavigator(Me.txtVDWGehalttrend, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtVDWGehalttrend.Location = New System.Drawing.Point(103, 110)
        Me.txtVDWGehalttrend.MaxLength = 4
        Me.txtVDWGehalttrend.Name = "txtVDWGehalttrend"
        HelpProvider1.SetShowHelp(Me.txtVDWGehalttrend, True)
        Me.txtVDWGehalttrend.Size = New System.Drawing.Size(49, 24)
        Me.txtVDWGehalttrend.TabIndex = 6
        '
        'cmdArchive
        '
        Me.cmdArchive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdArchive.BackColor = System.Drawing.Color.Transparent
        Me.cmdArchive.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdArchive.Location = New System.Drawing.Point(1198, 2)
        Me.cmdArchive.Name = "cmdArchive"
        Me.cmdArchive.Size = New System.Drawing.Size(73, 25)
        Me.cmdArchive.TabIndex = 4
        Me.cmdArchive.Text = "&Archivieren"
        Me.ToolTip1.SetToolTip(Me.cmdArchive, "Archivieren in el. Akte")
        Me.cmdArchive.UseVisualStyleBackColor = False
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatus.Location = New System.Drawing.Point(0, 719)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(222, 22)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlVDWBayern
        '
        Me.pnlVDWBayern.Controls.Add(Me.Label8)
        Me.pnlVDWBayern.Controls.Add(Me.txtVDWGehalttrend)
        Me.pnlVDWBayern.Controls.Add(Me.Label7)
        Me.pnlVDWBayern.Controls.Add(Me.txtVDW3)
        Me.pnlVDWBayern.Controls.Add(Me.Label6)
        Me.pnlVDWBayern.Controls.Add(Me.Label5)
        Me.pnlVDWBayern.Controls.Add(Me.txtVDW1)
        Me.pnlVDWBayern.Controls.Add(Me.txtVDW2)
        Me.pnlVDWBayern.Location = New System.Drawing.Point(247, 506)
        Me.pnlVDWBayern.Name = "pnlVDWBayern"
        Me.pnlVDWBayern.Size = New System.Drawing.Size(210, 145)
        Me.pnlVDWBayern.TabIndex = 7
        Me.pnlVDWBayern.TabStop = False
        Me.pnlVDWBayern.Text = "VDW Bayern"
        Me.pnlVDWBayern.Visible = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 109)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 21)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Gehaltstrend"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(6, 80)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 21)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Endalter 3"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(6, 53)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 21)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Endalter 2"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 21)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Endalter 1"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdDirektInPDF
        '
        Me.cmdDirektInPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDirektInPDF.BackColor = System.Drawing.Color.Transparent
        Me.cmdDirektInPDF.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDirektInPDF.Location = New System.Drawing.Point(1064, 2)
        Me.cmdDirektInPDF.Name = "cmdDirektInPDF"
        Me.cmdDirektInPDF.Size = New System.Drawing.Size(128, 25)
        Me.cmdDirektInPDF.TabIndex = 8
        Me.cmdDirektInPDF.Text = "Direkt in PDF"
        Me.cmdDirektInPDF.UseVisualStyleBackColor = False
        '
        'frmCrystalRp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1273, 741)
        Me.Controls.Add(Me.cmdDirektInPDF)
        Me.Controls.Add(Me.pnlVDWBayern)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.cmdArchive)
        Me.Controls.Add(pnlDrucken)
        Me.Controls.Add(Me.rptViewer)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        HelpProvider1.SetHelpKeyword(Me, "79")
        HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCrystalRp"
        HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCrystalRp"
        pnlDrucken.ResumeLayout(False)
        Me.tabCrx.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlFilter.PerformLayout()
        Me.pnlVDWBayern.ResumeLayout(False)
        Me.pnlVDWBayern.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class

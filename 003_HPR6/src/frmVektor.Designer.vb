<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmVektor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim Label18 As System.Windows.Forms.Label
        Dim Label11 As System.Windows.Forms.Label
        Dim Label13 As System.Windows.Forms.Label
        Dim Label12 As System.Windows.Forms.Label
        Dim Label14 As System.Windows.Forms.Label
        Dim Label15 As System.Windows.Forms.Label
        Dim Label8 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVektor))
        Me.lblStartwert = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdBerechnen = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.txtStartDatum = New System.Windows.Forms.TextBox()
        Me.txtSockelbetrag = New System.Windows.Forms.TextBox()
        Me.vekGrid = New System.Windows.Forms.DataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxWertFort = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ctxKopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxEinfuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cmbBegrArt = New System.Windows.Forms.ComboBox()
        Me.txtBegrWert = New System.Windows.Forms.TextBox()
        Me.cmbDynArt = New System.Windows.Forms.ComboBox()
        Me.txtDynBetrag = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtDynWartezeit = New System.Windows.Forms.TextBox()
        Me.txtWartezeit = New System.Windows.Forms.TextBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.cmdShowAll = New System.Windows.Forms.Button()
        Me.grdKuerzungsFaktor = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Label18 = New System.Windows.Forms.Label()
        Label11 = New System.Windows.Forms.Label()
        Label13 = New System.Windows.Forms.Label()
        Label12 = New System.Windows.Forms.Label()
        Label14 = New System.Windows.Forms.Label()
        Label15 = New System.Windows.Forms.Label()
        Label8 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        Label1 = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        Me.Panel3.SuspendLayout()
        CType(Me.vekGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.grdKuerzungsFaktor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label18
        '
        Label18.AutoSize = True
        Label18.BackColor = System.Drawing.Color.Gold
        Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Label18.Location = New System.Drawing.Point(14, 46)
        Label18.Name = "Label18"
        Label18.Size = New System.Drawing.Size(69, 13)
        Label18.TabIndex = 93
        Label18.Tag = "PanelLabel"
        Label18.Text = "Startwerte"
        '
        'Label11
        '
        Label11.Location = New System.Drawing.Point(9, 35)
        Label11.Name = "Label5"
        Label11.Size = New System.Drawing.Size(83, 21)
        Label11.TabIndex = 20
        Label11.Text = "Startdatum"
        Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Label13.AutoSize = True
        Label13.BackColor = System.Drawing.Color.Gold
        Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Label13.Location = New System.Drawing.Point(450, 46)
        Label13.Name = "lblDienstverhältnis"
        Label13.Size = New System.Drawing.Size(63, 13)
        Label13.TabIndex = 91
        Label13.Tag = "PanelLabel"
        Label13.Text = "Wartezeit"
        '
        'Label12
        '
        Label12.AutoSize = True
        Label12.BackColor = System.Drawing.Color.Gold
        Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Label12.Location = New System.Drawing.Point(175, 46)
        Label12.Name = "Label4"
        Label12.Size = New System.Drawing.Size(171, 13)
        Label12.TabIndex = 92
        Label12.Tag = "PanelLabel"
        Label12.Text = "Dynamik in der Anwartschaft"
        '
        'Label14
        '
        Label14.Location = New System.Drawing.Point(5, 35)
        Label14.Name = "Label13"
        Label14.Size = New System.Drawing.Size(58, 21)
        Label14.TabIndex = 20
        Label14.Text = "Dynamik"
        Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Label15.Location = New System.Drawing.Point(5, 12)
        Label15.Name = "Label12"
        Label15.Size = New System.Drawing.Size(65, 21)
        Label15.TabIndex = 18
        Label15.Text = "Anspruch"
        Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Label8.Location = New System.Drawing.Point(88, 35)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(45, 21)
        Label8.TabIndex = 19
        Label8.Text = "Jahre"
        Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Label7.Location = New System.Drawing.Point(88, 11)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(41, 21)
        Label7.TabIndex = 18
        Label7.Text = "Jahre"
        Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(18, 9)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(530, 37)
        Label1.TabIndex = 21
        Label1.Text = "Wählen Sie die Schaltfläche 'Berechnen' an, um den Vektor zu erstellen. Danach '" & _
    "OK' um zu sichern, oder 'Abbrechen' um die Änderungen zu verwerfen."
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(14, 193)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(83, 21)
        Label2.TabIndex = 21
        Label2.Text = "Teilzeitdaten"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStartwert
        '
        Me.lblStartwert.Location = New System.Drawing.Point(9, 12)
        Me.lblStartwert.Name = "lblStartwert"
        Me.lblStartwert.Size = New System.Drawing.Size(83, 21)
        Me.lblStartwert.TabIndex = 18
        Me.lblStartwert.Text = "Grundbetrag"
        Me.lblStartwert.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(494, 282)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(85, 24)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "&Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.CausesValidation = False
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.Location = New System.Drawing.Point(403, 282)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(85, 24)
        Me.cmdOk.TabIndex = 11
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdBerechnen
        '
        Me.cmdBerechnen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdBerechnen.CausesValidation = False
        Me.cmdBerechnen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBerechnen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.cmdBerechnen, "91")
        Me.HelpProvider1.SetHelpNavigator(Me.cmdBerechnen, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmdBerechnen.Location = New System.Drawing.Point(287, 282)
        Me.cmdBerechnen.Name = "cmdBerechnen"
        Me.HelpProvider1.SetShowHelp(Me.cmdBerechnen, True)
        Me.cmdBerechnen.Size = New System.Drawing.Size(85, 24)
        Me.cmdBerechnen.TabIndex = 10
        Me.cmdBerechnen.Text = "&Berechnen"
        Me.cmdBerechnen.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.CausesValidation = False
        Me.Panel3.Controls.Add(Me.txtStartDatum)
        Me.Panel3.Controls.Add(Me.txtSockelbetrag)
        Me.Panel3.Controls.Add(Label11)
        Me.Panel3.Controls.Add(Me.lblStartwert)
        Me.Panel3.Location = New System.Drawing.Point(12, 52)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(155, 68)
        Me.Panel3.TabIndex = 97
        Me.Panel3.Tag = "Panel"
        '
        'txtStartDatum
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtStartDatum, "90")
        Me.HelpProvider1.SetHelpNavigator(Me.txtStartDatum, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtStartDatum.Location = New System.Drawing.Point(80, 35)
        Me.txtStartDatum.Name = "txtStartDatum"
        Me.HelpProvider1.SetShowHelp(Me.txtStartDatum, True)
        Me.txtStartDatum.Size = New System.Drawing.Size(68, 21)
        Me.txtStartDatum.TabIndex = 2
        '
        'txtSockelbetrag
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtSockelbetrag, "90")
        Me.HelpProvider1.SetHelpNavigator(Me.txtSockelbetrag, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtSockelbetrag.Location = New System.Drawing.Point(80, 12)
        Me.txtSockelbetrag.Name = "txtSockelbetrag"
        Me.HelpProvider1.SetShowHelp(Me.txtSockelbetrag, True)
        Me.txtSockelbetrag.Size = New System.Drawing.Size(68, 21)
        Me.txtSockelbetrag.TabIndex = 1
        '
        'vekGrid
        '
        Me.vekGrid.AllowUserToAddRows = False
        Me.vekGrid.AllowUserToDeleteRows = False
        Me.vekGrid.AllowUserToResizeColumns = False
        Me.vekGrid.AllowUserToResizeRows = False
        Me.vekGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.vekGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.vekGrid.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.vekGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.vekGrid.ColumnHeadersHeight = 20
        Me.vekGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.vekGrid.ColumnHeadersVisible = False
        Me.vekGrid.ContextMenuStrip = Me.ContextMenuStrip1
        Me.HelpProvider1.SetHelpKeyword(Me.vekGrid, "96")
        Me.HelpProvider1.SetHelpNavigator(Me.vekGrid, System.Windows.Forms.HelpNavigator.TopicId)
        Me.vekGrid.Location = New System.Drawing.Point(12, 126)
        Me.vekGrid.MultiSelect = False
        Me.vekGrid.Name = "vekGrid"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.vekGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.vekGrid.RowHeadersVisible = False
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.vekGrid.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.vekGrid.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.vekGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.HelpProvider1.SetShowHelp(Me.vekGrid, True)
        Me.vekGrid.Size = New System.Drawing.Size(567, 64)
        Me.vekGrid.TabIndex = 94
        Me.vekGrid.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxWertFort, Me.ToolStripSeparator1, Me.ctxKopieren, Me.ctxEinfuegen})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(253, 76)
        '
        'ctxWertFort
        '
        Me.ctxWertFort.Name = "ctxWertFort"
        Me.ctxWertFort.Size = New System.Drawing.Size(252, 22)
        Me.ctxWertFort.Text = "Wert fortführen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(249, 6)
        '
        'ctxKopieren
        '
        Me.ctxKopieren.AutoSize = False
        Me.ctxKopieren.Name = "ctxKopieren"
        Me.ctxKopieren.Size = New System.Drawing.Size(235, 22)
        Me.ctxKopieren.Text = "In die Zwischenablage kopieren"
        '
        'ctxEinfuegen
        '
        Me.ctxEinfuegen.AutoSize = False
        Me.ctxEinfuegen.Name = "ctxEinfuegen"
        Me.ctxEinfuegen.Size = New System.Drawing.Size(235, 22)
        Me.ctxEinfuegen.Text = "Aus der Zwischenablage einfügen"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.cmbBegrArt)
        Me.Panel2.Controls.Add(Me.txtBegrWert)
        Me.Panel2.Controls.Add(Me.cmbDynArt)
        Me.Panel2.Controls.Add(Me.txtDynBetrag)
        Me.Panel2.Location = New System.Drawing.Point(173, 52)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(270, 68)
        Me.Panel2.TabIndex = 90
        Me.Panel2.Tag = "Panel"
        '
        'cmbBegrArt
        '
        Me.cmbBegrArt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBegrArt.DropDownWidth = 200
        Me.cmbBegrArt.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cmbBegrArt, "92")
        Me.HelpProvider1.SetHelpNavigator(Me.cmbBegrArt, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbBegrArt.Items.AddRange(New Object() {"Keine Begrenzung", "Begrenzung auf Anzahl Steigerungen", "Begrenzung auf Höchstbetrag"})
        Me.cmbBegrArt.Location = New System.Drawing.Point(9, 35)
        Me.cmbBegrArt.Name = "cmbBegrArt"
        Me.HelpProvider1.SetShowHelp(Me.cmbBegrArt, True)
        Me.cmbBegrArt.Size = New System.Drawing.Size(188, 21)
        Me.cmbBegrArt.TabIndex = 5
        '
        'txtBegrWert
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtBegrWert, "92")
        Me.HelpProvider1.SetHelpNavigator(Me.txtBegrWert, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtBegrWert.Location = New System.Drawing.Point(203, 35)
        Me.txtBegrWert.Name = "txtBegrWert"
        Me.HelpProvider1.SetShowHelp(Me.txtBegrWert, True)
        Me.txtBegrWert.Size = New System.Drawing.Size(54, 21)
        Me.txtBegrWert.TabIndex = 6
        '
        'cmbDynArt
        '
        Me.cmbDynArt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDynArt.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cmbDynArt, "91")
        Me.HelpProvider1.SetHelpNavigator(Me.cmbDynArt, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbDynArt.Items.AddRange(New Object() {"Keine Dynamik", "Steigerung (Betrag)", "Steigerung (Prozent)", "Zielwert"})
        Me.cmbDynArt.Location = New System.Drawing.Point(9, 12)
        Me.cmbDynArt.Name = "cmbDynArt"
        Me.HelpProvider1.SetShowHelp(Me.cmbDynArt, True)
        Me.cmbDynArt.Size = New System.Drawing.Size(188, 21)
        Me.cmbDynArt.TabIndex = 3
        '
        'txtDynBetrag
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtDynBetrag, "91")
        Me.HelpProvider1.SetHelpNavigator(Me.txtDynBetrag, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtDynBetrag.Location = New System.Drawing.Point(203, 12)
        Me.txtDynBetrag.Name = "txtDynBetrag"
        Me.HelpProvider1.SetShowHelp(Me.txtDynBetrag, True)
        Me.txtDynBetrag.Size = New System.Drawing.Size(54, 21)
        Me.txtDynBetrag.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.txtDynWartezeit)
        Me.Panel1.Controls.Add(Me.txtWartezeit)
        Me.Panel1.Controls.Add(Label14)
        Me.Panel1.Controls.Add(Label15)
        Me.Panel1.Controls.Add(Label8)
        Me.Panel1.Controls.Add(Label7)
        Me.Panel1.Location = New System.Drawing.Point(448, 52)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(131, 68)
        Me.Panel1.TabIndex = 89
        Me.Panel1.Tag = "Panel"
        '
        'txtDynWartezeit
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtDynWartezeit, "94")
        Me.HelpProvider1.SetHelpNavigator(Me.txtDynWartezeit, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtDynWartezeit.Location = New System.Drawing.Point(61, 35)
        Me.txtDynWartezeit.MaxLength = 2
        Me.txtDynWartezeit.Name = "txtDynWartezeit"
        Me.HelpProvider1.SetShowHelp(Me.txtDynWartezeit, True)
        Me.txtDynWartezeit.Size = New System.Drawing.Size(24, 21)
        Me.txtDynWartezeit.TabIndex = 8
        '
        'txtWartezeit
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtWartezeit, "93")
        Me.HelpProvider1.SetHelpNavigator(Me.txtWartezeit, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtWartezeit.Location = New System.Drawing.Point(61, 12)
        Me.txtWartezeit.MaxLength = 2
        Me.txtWartezeit.Name = "txtWartezeit"
        Me.HelpProvider1.SetShowHelp(Me.txtWartezeit, True)
        Me.txtWartezeit.Size = New System.Drawing.Size(24, 21)
        Me.txtWartezeit.TabIndex = 7
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'cmdShowAll
        '
        Me.cmdShowAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdShowAll.CausesValidation = False
        Me.cmdShowAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdShowAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.cmdShowAll, "91")
        Me.HelpProvider1.SetHelpNavigator(Me.cmdShowAll, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmdShowAll.Location = New System.Drawing.Point(12, 282)
        Me.cmdShowAll.Name = "cmdShowAll"
        Me.HelpProvider1.SetShowHelp(Me.cmdShowAll, True)
        Me.cmdShowAll.Size = New System.Drawing.Size(85, 24)
        Me.cmdShowAll.TabIndex = 98
        Me.cmdShowAll.Text = "Alles anzeigen"
        Me.cmdShowAll.UseVisualStyleBackColor = True
        Me.cmdShowAll.Visible = False
        '
        'grdKuerzungsFaktor
        '
        Me.grdKuerzungsFaktor.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.grdKuerzungsFaktor.AllowUserToResizeColumns = False
        Me.grdKuerzungsFaktor.AllowUserToResizeRows = False
        Me.grdKuerzungsFaktor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grdKuerzungsFaktor.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdKuerzungsFaktor.CausesValidation = False
        Me.grdKuerzungsFaktor.ColumnHeadersHeight = 19
        Me.grdKuerzungsFaktor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grdKuerzungsFaktor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4})
        Me.grdKuerzungsFaktor.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.HelpProvider1.SetHelpKeyword(Me.grdKuerzungsFaktor, "17")
        Me.HelpProvider1.SetHelpNavigator(Me.grdKuerzungsFaktor, System.Windows.Forms.HelpNavigator.TopicId)
        Me.grdKuerzungsFaktor.Location = New System.Drawing.Point(103, 196)
        Me.grdKuerzungsFaktor.MultiSelect = False
        Me.grdKuerzungsFaktor.Name = "grdKuerzungsFaktor"
        Me.grdKuerzungsFaktor.RowHeadersWidth = 15
        Me.grdKuerzungsFaktor.RowTemplate.Height = 19
        Me.grdKuerzungsFaktor.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grdKuerzungsFaktor.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.grdKuerzungsFaktor, True)
        Me.grdKuerzungsFaktor.Size = New System.Drawing.Size(142, 110)
        Me.grdKuerzungsFaktor.TabIndex = 99
        Me.grdKuerzungsFaktor.Tag = ""
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.FillWeight = 50.0!
        Me.DataGridViewTextBoxColumn3.HeaderText = "Jahr"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 50
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.FillWeight = 60.0!
        Me.DataGridViewTextBoxColumn4.HeaderText = "TZ-Faktor"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 57
        '
        'frmVektor
        '
        Me.AcceptButton = Me.cmdBerechnen
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(595, 324)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label18)
        Me.Controls.Add(Me.cmdShowAll)
        Me.Controls.Add(Me.grdKuerzungsFaktor)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.cmdBerechnen)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.vekGrid)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Label13)
        Me.Controls.Add(Label12)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpProvider1.SetHelpKeyword(Me, "62")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVektor"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "Tabpage"
        Me.Text = "Vektorenermittlung"
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.vekGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.grdKuerzungsFaktor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents vekGrid As System.Windows.Forms.DataGridView
    Private WithEvents Panel3 As System.Windows.Forms.Panel
    Private WithEvents txtStartDatum As System.Windows.Forms.TextBox
    Private WithEvents txtSockelbetrag As System.Windows.Forms.TextBox
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents txtDynBetrag As System.Windows.Forms.TextBox
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents txtDynWartezeit As System.Windows.Forms.TextBox
    Private WithEvents txtWartezeit As System.Windows.Forms.TextBox
    Private WithEvents txtBegrWert As System.Windows.Forms.TextBox
    Private WithEvents cmbBegrArt As System.Windows.Forms.ComboBox
    Private WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Private WithEvents cmdBerechnen As System.Windows.Forms.Button
    Private WithEvents cmdOk As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private WithEvents ctxKopieren As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ctxEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ctxWertFort As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmdShowAll As System.Windows.Forms.Button
    Private WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents lblStartwert As System.Windows.Forms.Label
    Friend WithEvents cmbDynArt As System.Windows.Forms.ComboBox
    Private WithEvents grdKuerzungsFaktor As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

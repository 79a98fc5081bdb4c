<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Class frmATZ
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmATZ))
        Me.btnAtzAbbrechen = New System.Windows.Forms.Button
        Me.btnAtzOk = New System.Windows.Forms.Button
        Me.txtVertragsDatum = New System.Windows.Forms.TextBox
        Me.lblDatumErstZugang = New System.Windows.Forms.Label
        Me.txtBeginnArbeitsPhase = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtBeginnFreistellungsPhase = New System.Windows.Forms.TextBox
        Me.lblBeginnFrei = New System.Windows.Forms.Label
        Me.txtBruttoTz = New System.Windows.Forms.TextBox
        Me.labatzswitch = New System.Windows.Forms.Label
        Me.txtSVBeitraege = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtAufstockungsBetrag = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtZusatzBeitragGRV = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtEinmalAufwand = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.pnlATZBetrag = New System.Windows.Forms.Panel
        Me.txtAnzZahlungen = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.pnlATZDatum = New System.Windows.Forms.Panel
        Me.txtZinsHerkunft = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtZinsFuss = New System.Windows.Forms.TextBox
        Me.txtRentenEintritt = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.cmbATZArt = New System.Windows.Forms.ComboBox
        Me.lblATZ = New System.Windows.Forms.Label
        Me.btnAlleEingabenLoeschen = New System.Windows.Forms.Button
        Me.pnlATZArt = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlAtz = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlATZBetrag.SuspendLayout()
        Me.pnlATZDatum.SuspendLayout()
        Me.pnlATZArt.SuspendLayout()
        Me.pnlAtz.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAtzAbbrechen
        '
        Me.btnAtzAbbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAtzAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAtzAbbrechen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAtzAbbrechen.Location = New System.Drawing.Point(410, 242)
        Me.btnAtzAbbrechen.Name = "btnAtzAbbrechen"
        Me.btnAtzAbbrechen.Size = New System.Drawing.Size(85, 24)
        Me.btnAtzAbbrechen.TabIndex = 4
        Me.btnAtzAbbrechen.Text = "&Abbrechen"
        Me.btnAtzAbbrechen.UseVisualStyleBackColor = True
        '
        'btnAtzOk
        '
        Me.btnAtzOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAtzOk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAtzOk.Location = New System.Drawing.Point(319, 242)
        Me.btnAtzOk.Name = "btnAtzOk"
        Me.btnAtzOk.Size = New System.Drawing.Size(85, 24)
        Me.btnAtzOk.TabIndex = 3
        Me.btnAtzOk.Text = "&OK"
        Me.btnAtzOk.UseVisualStyleBackColor = True
        '
        'txtVertragsDatum
        '
        Me.txtVertragsDatum.BackColor = System.Drawing.SystemColors.Window
        Me.txtVertragsDatum.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtVertragsDatum, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtVertragsDatum, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtVertragsDatum.Location = New System.Drawing.Point(154, 13)
        Me.txtVertragsDatum.MaxLength = 12
        Me.txtVertragsDatum.Name = "txtVertragsDatum"
        Me.HelpProvider1.SetShowHelp(Me.txtVertragsDatum, True)
        Me.txtVertragsDatum.Size = New System.Drawing.Size(72, 21)
        Me.txtVertragsDatum.TabIndex = 2
        Me.txtVertragsDatum.Tag = ""
        '
        'lblDatumErstZugang
        '
        Me.lblDatumErstZugang.BackColor = System.Drawing.Color.Transparent
        Me.lblDatumErstZugang.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatumErstZugang.Location = New System.Drawing.Point(17, 13)
        Me.lblDatumErstZugang.Name = "lblDatumErstZugang"
        Me.lblDatumErstZugang.Size = New System.Drawing.Size(136, 20)
        Me.lblDatumErstZugang.TabIndex = 225
        Me.lblDatumErstZugang.Text = "Vertragsdatum    "
        Me.lblDatumErstZugang.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBeginnArbeitsPhase
        '
        Me.txtBeginnArbeitsPhase.BackColor = System.Drawing.SystemColors.Window
        Me.txtBeginnArbeitsPhase.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtBeginnArbeitsPhase, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtBeginnArbeitsPhase, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtBeginnArbeitsPhase.Location = New System.Drawing.Point(154, 35)
        Me.txtBeginnArbeitsPhase.MaxLength = 12
        Me.txtBeginnArbeitsPhase.Name = "txtBeginnArbeitsPhase"
        Me.HelpProvider1.SetShowHelp(Me.txtBeginnArbeitsPhase, True)
        Me.txtBeginnArbeitsPhase.Size = New System.Drawing.Size(72, 21)
        Me.txtBeginnArbeitsPhase.TabIndex = 3
        Me.txtBeginnArbeitsPhase.Tag = ""
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(17, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 20)
        Me.Label1.TabIndex = 227
        Me.Label1.Text = "Beginn Arbeitsphase"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBeginnFreistellungsPhase
        '
        Me.txtBeginnFreistellungsPhase.BackColor = System.Drawing.SystemColors.Window
        Me.txtBeginnFreistellungsPhase.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtBeginnFreistellungsPhase, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtBeginnFreistellungsPhase, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtBeginnFreistellungsPhase.Location = New System.Drawing.Point(154, 57)
        Me.txtBeginnFreistellungsPhase.MaxLength = 12
        Me.txtBeginnFreistellungsPhase.Name = "txtBeginnFreistellungsPhase"
        Me.HelpProvider1.SetShowHelp(Me.txtBeginnFreistellungsPhase, True)
        Me.txtBeginnFreistellungsPhase.Size = New System.Drawing.Size(72, 21)
        Me.txtBeginnFreistellungsPhase.TabIndex = 4
        Me.txtBeginnFreistellungsPhase.Tag = ""
        '
        'lblBeginnFrei
        '
        Me.lblBeginnFrei.BackColor = System.Drawing.Color.Transparent
        Me.lblBeginnFrei.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBeginnFrei.Location = New System.Drawing.Point(17, 57)
        Me.lblBeginnFrei.Name = "lblBeginnFrei"
        Me.lblBeginnFrei.Size = New System.Drawing.Size(136, 20)
        Me.lblBeginnFrei.TabIndex = 229
        Me.lblBeginnFrei.Text = "Beginn Freistellungsphase "
        Me.lblBeginnFrei.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBruttoTz
        '
        Me.txtBruttoTz.BackColor = System.Drawing.SystemColors.Window
        Me.txtBruttoTz.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtBruttoTz, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtBruttoTz, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtBruttoTz.Location = New System.Drawing.Point(162, 13)
        Me.txtBruttoTz.MaxLength = 12
        Me.txtBruttoTz.Name = "txtBruttoTz"
        Me.HelpProvider1.SetShowHelp(Me.txtBruttoTz, True)
        Me.txtBruttoTz.Size = New System.Drawing.Size(64, 21)
        Me.txtBruttoTz.TabIndex = 0
        Me.txtBruttoTz.Tag = ""
        '
        'labatzswitch
        '
        Me.labatzswitch.BackColor = System.Drawing.Color.Transparent
        Me.labatzswitch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labatzswitch.Location = New System.Drawing.Point(17, 13)
        Me.labatzswitch.Name = "labatzswitch"
        Me.labatzswitch.Size = New System.Drawing.Size(164, 20)
        Me.labatzswitch.TabIndex = 233
        Me.labatzswitch.Text = "Brutto-Teilzeitgehalt"
        Me.labatzswitch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSVBeitraege
        '
        Me.txtSVBeitraege.BackColor = System.Drawing.SystemColors.Window
        Me.txtSVBeitraege.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtSVBeitraege, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtSVBeitraege, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtSVBeitraege.Location = New System.Drawing.Point(162, 34)
        Me.txtSVBeitraege.MaxLength = 12
        Me.txtSVBeitraege.Name = "txtSVBeitraege"
        Me.HelpProvider1.SetShowHelp(Me.txtSVBeitraege, True)
        Me.txtSVBeitraege.Size = New System.Drawing.Size(64, 21)
        Me.txtSVBeitraege.TabIndex = 2
        Me.txtSVBeitraege.Tag = ""
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(17, 34)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(164, 20)
        Me.Label5.TabIndex = 235
        Me.Label5.Text = "SV-Beiträge für Teilzeitgehalt"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAufstockungsBetrag
        '
        Me.txtAufstockungsBetrag.BackColor = System.Drawing.SystemColors.Window
        Me.txtAufstockungsBetrag.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtAufstockungsBetrag, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtAufstockungsBetrag, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtAufstockungsBetrag.Location = New System.Drawing.Point(162, 55)
        Me.txtAufstockungsBetrag.MaxLength = 12
        Me.txtAufstockungsBetrag.Name = "txtAufstockungsBetrag"
        Me.HelpProvider1.SetShowHelp(Me.txtAufstockungsBetrag, True)
        Me.txtAufstockungsBetrag.Size = New System.Drawing.Size(64, 21)
        Me.txtAufstockungsBetrag.TabIndex = 3
        Me.txtAufstockungsBetrag.Tag = ""
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(17, 55)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(125, 20)
        Me.Label6.TabIndex = 237
        Me.Label6.Text = "Aufstockungsbetrag "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtZusatzBeitragGRV
        '
        Me.txtZusatzBeitragGRV.BackColor = System.Drawing.SystemColors.Window
        Me.txtZusatzBeitragGRV.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtZusatzBeitragGRV, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtZusatzBeitragGRV, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtZusatzBeitragGRV.Location = New System.Drawing.Point(162, 76)
        Me.txtZusatzBeitragGRV.MaxLength = 12
        Me.txtZusatzBeitragGRV.Name = "txtZusatzBeitragGRV"
        Me.HelpProvider1.SetShowHelp(Me.txtZusatzBeitragGRV, True)
        Me.txtZusatzBeitragGRV.Size = New System.Drawing.Size(64, 21)
        Me.txtZusatzBeitragGRV.TabIndex = 4
        Me.txtZusatzBeitragGRV.Tag = ""
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(17, 76)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(125, 20)
        Me.Label7.TabIndex = 239
        Me.Label7.Text = "Zusatzbeitrag GRV / ZV"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEinmalAufwand
        '
        Me.txtEinmalAufwand.BackColor = System.Drawing.SystemColors.Window
        Me.txtEinmalAufwand.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtEinmalAufwand, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtEinmalAufwand, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtEinmalAufwand.Location = New System.Drawing.Point(162, 97)
        Me.txtEinmalAufwand.MaxLength = 12
        Me.txtEinmalAufwand.Name = "txtEinmalAufwand"
        Me.HelpProvider1.SetShowHelp(Me.txtEinmalAufwand, True)
        Me.txtEinmalAufwand.Size = New System.Drawing.Size(64, 21)
        Me.txtEinmalAufwand.TabIndex = 5
        Me.txtEinmalAufwand.Tag = ""
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(17, 97)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(125, 20)
        Me.Label8.TabIndex = 241
        Me.Label8.Text = "Einmalaufwand "
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlATZBetrag
        '
        Me.pnlATZBetrag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlATZBetrag.Controls.Add(Me.txtAnzZahlungen)
        Me.pnlATZBetrag.Controls.Add(Me.Label9)
        Me.pnlATZBetrag.Controls.Add(Me.txtAufstockungsBetrag)
        Me.pnlATZBetrag.Controls.Add(Me.txtEinmalAufwand)
        Me.pnlATZBetrag.Controls.Add(Me.Label8)
        Me.pnlATZBetrag.Controls.Add(Me.txtZusatzBeitragGRV)
        Me.pnlATZBetrag.Controls.Add(Me.Label7)
        Me.pnlATZBetrag.Controls.Add(Me.Label6)
        Me.pnlATZBetrag.Controls.Add(Me.txtSVBeitraege)
        Me.pnlATZBetrag.Controls.Add(Me.Label5)
        Me.pnlATZBetrag.Controls.Add(Me.txtBruttoTz)
        Me.pnlATZBetrag.Controls.Add(Me.labatzswitch)
        Me.HelpProvider1.SetHelpKeyword(Me.pnlATZBetrag, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.pnlATZBetrag, System.Windows.Forms.HelpNavigator.TopicId)
        Me.pnlATZBetrag.Location = New System.Drawing.Point(255, 87)
        Me.pnlATZBetrag.Name = "pnlATZBetrag"
        Me.HelpProvider1.SetShowHelp(Me.pnlATZBetrag, True)
        Me.pnlATZBetrag.Size = New System.Drawing.Size(240, 149)
        Me.pnlATZBetrag.TabIndex = 2
        Me.pnlATZBetrag.Tag = "Panel"
        '
        'txtAnzZahlungen
        '
        Me.txtAnzZahlungen.BackColor = System.Drawing.SystemColors.Window
        Me.txtAnzZahlungen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtAnzZahlungen, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtAnzZahlungen, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtAnzZahlungen.Location = New System.Drawing.Point(162, 118)
        Me.txtAnzZahlungen.MaxLength = 5
        Me.txtAnzZahlungen.Name = "txtAnzZahlungen"
        Me.HelpProvider1.SetShowHelp(Me.txtAnzZahlungen, True)
        Me.txtAnzZahlungen.Size = New System.Drawing.Size(64, 21)
        Me.txtAnzZahlungen.TabIndex = 6
        Me.txtAnzZahlungen.Tag = ""
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(17, 118)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(125, 20)
        Me.Label9.TabIndex = 243
        Me.Label9.Text = "Anzahl Zahlungen p.a."
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlATZDatum
        '
        Me.pnlATZDatum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlATZDatum.Controls.Add(Me.txtZinsHerkunft)
        Me.pnlATZDatum.Controls.Add(Me.Label4)
        Me.pnlATZDatum.Controls.Add(Me.txtZinsFuss)
        Me.pnlATZDatum.Controls.Add(Me.txtRentenEintritt)
        Me.pnlATZDatum.Controls.Add(Me.Label3)
        Me.pnlATZDatum.Controls.Add(Me.txtBeginnFreistellungsPhase)
        Me.pnlATZDatum.Controls.Add(Me.txtBeginnArbeitsPhase)
        Me.pnlATZDatum.Controls.Add(Me.lblBeginnFrei)
        Me.pnlATZDatum.Controls.Add(Me.Label1)
        Me.pnlATZDatum.Controls.Add(Me.txtVertragsDatum)
        Me.pnlATZDatum.Controls.Add(Me.lblDatumErstZugang)
        Me.HelpProvider1.SetHelpKeyword(Me.pnlATZDatum, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.pnlATZDatum, System.Windows.Forms.HelpNavigator.TopicId)
        Me.pnlATZDatum.Location = New System.Drawing.Point(7, 87)
        Me.pnlATZDatum.Name = "pnlATZDatum"
        Me.HelpProvider1.SetShowHelp(Me.pnlATZDatum, True)
        Me.pnlATZDatum.Size = New System.Drawing.Size(240, 149)
        Me.pnlATZDatum.TabIndex = 1
        Me.pnlATZDatum.Tag = "Panel"
        '
        'txtZinsHerkunft
        '
        Me.txtZinsHerkunft.BackColor = System.Drawing.SystemColors.Window
        Me.txtZinsHerkunft.Enabled = False
        Me.txtZinsHerkunft.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtZinsHerkunft, "95")
        Me.HelpProvider1.SetHelpNavigator(Me.txtZinsHerkunft, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtZinsHerkunft.Location = New System.Drawing.Point(191, 101)
        Me.txtZinsHerkunft.MaxLength = 15
        Me.txtZinsHerkunft.Name = "txtZinsHerkunft"
        Me.HelpProvider1.SetShowHelp(Me.txtZinsHerkunft, True)
        Me.txtZinsHerkunft.Size = New System.Drawing.Size(35, 21)
        Me.txtZinsHerkunft.TabIndex = 234
        Me.txtZinsHerkunft.Tag = ""
        Me.txtZinsHerkunft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtZinsHerkunft, "Es kann ein von den Rechengrundlagen abweichender Zinsfuß für diese Person für di" & _
                "e Bewertung der Altersteilzeitzusage angegeben werden")
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(17, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 20)
        Me.Label4.TabIndex = 233
        Me.Label4.Text = "Zins in %"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtZinsFuss
        '
        Me.txtZinsFuss.BackColor = System.Drawing.SystemColors.Window
        Me.txtZinsFuss.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtZinsFuss, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtZinsFuss, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtZinsFuss.Location = New System.Drawing.Point(154, 101)
        Me.txtZinsFuss.MaxLength = 4
        Me.txtZinsFuss.Name = "txtZinsFuss"
        Me.HelpProvider1.SetShowHelp(Me.txtZinsFuss, True)
        Me.txtZinsFuss.Size = New System.Drawing.Size(35, 21)
        Me.txtZinsFuss.TabIndex = 232
        Me.txtZinsFuss.Tag = ""
        Me.ToolTip1.SetToolTip(Me.txtZinsFuss, "Es kann ein von den Rechengrundlagen abweichender Zinsfuß für diese Person für di" & _
                "e Bewertung der Altersteilzeitzusage angegeben werden")
        '
        'txtRentenEintritt
        '
        Me.txtRentenEintritt.BackColor = System.Drawing.SystemColors.Window
        Me.txtRentenEintritt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.txtRentenEintritt, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.txtRentenEintritt, System.Windows.Forms.HelpNavigator.TopicId)
        Me.txtRentenEintritt.Location = New System.Drawing.Point(154, 79)
        Me.txtRentenEintritt.MaxLength = 15
        Me.txtRentenEintritt.Name = "txtRentenEintritt"
        Me.HelpProvider1.SetShowHelp(Me.txtRentenEintritt, True)
        Me.txtRentenEintritt.Size = New System.Drawing.Size(72, 21)
        Me.txtRentenEintritt.TabIndex = 230
        Me.txtRentenEintritt.Tag = ""
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(17, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 20)
        Me.Label3.TabIndex = 231
        Me.Label3.Text = "Datum Renteneintritt"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'cmbATZArt
        '
        Me.cmbATZArt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbATZArt.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.cmbATZArt, "81")
        Me.HelpProvider1.SetHelpNavigator(Me.cmbATZArt, System.Windows.Forms.HelpNavigator.TopicId)
        Me.cmbATZArt.Location = New System.Drawing.Point(154, 11)
        Me.cmbATZArt.Name = "cmbATZArt"
        Me.HelpProvider1.SetShowHelp(Me.cmbATZArt, True)
        Me.cmbATZArt.Size = New System.Drawing.Size(320, 21)
        Me.cmbATZArt.TabIndex = 228
        '
        'lblATZ
        '
        Me.lblATZ.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblATZ.Location = New System.Drawing.Point(7, 14)
        Me.lblATZ.Name = "lblATZ"
        Me.lblATZ.Size = New System.Drawing.Size(321, 23)
        Me.lblATZ.TabIndex = 4
        Me.lblATZ.Text = "Altersteilzeitdaten"
        '
        'btnAlleEingabenLoeschen
        '
        Me.btnAlleEingabenLoeschen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAlleEingabenLoeschen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlleEingabenLoeschen.Location = New System.Drawing.Point(7, 242)
        Me.btnAlleEingabenLoeschen.Name = "btnAlleEingabenLoeschen"
        Me.btnAlleEingabenLoeschen.Size = New System.Drawing.Size(85, 24)
        Me.btnAlleEingabenLoeschen.TabIndex = 10
        Me.btnAlleEingabenLoeschen.TabStop = False
        Me.btnAlleEingabenLoeschen.Text = "ATZ &Löschen"
        Me.ToolTip1.SetToolTip(Me.btnAlleEingabenLoeschen, "Die Eingabefelder werden geleert und können neu belegt werden")
        Me.btnAlleEingabenLoeschen.UseVisualStyleBackColor = True
        '
        'pnlATZArt
        '
        Me.pnlATZArt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlATZArt.Controls.Add(Me.cmbATZArt)
        Me.pnlATZArt.Controls.Add(Me.Label2)
        Me.pnlATZArt.Location = New System.Drawing.Point(7, 40)
        Me.pnlATZArt.Name = "pnlATZArt"
        Me.pnlATZArt.Size = New System.Drawing.Size(488, 39)
        Me.pnlATZArt.TabIndex = 0
        Me.pnlATZArt.Tag = "Panel"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(17, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 20)
        Me.Label2.TabIndex = 226
        Me.Label2.Text = "Berechnungsvariante  "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlAtz
        '
        Me.pnlAtz.Controls.Add(Me.pnlATZArt)
        Me.pnlAtz.Controls.Add(Me.btnAlleEingabenLoeschen)
        Me.pnlAtz.Controls.Add(Me.lblATZ)
        Me.pnlAtz.Controls.Add(Me.pnlATZDatum)
        Me.pnlAtz.Controls.Add(Me.pnlATZBetrag)
        Me.pnlAtz.Controls.Add(Me.btnAtzAbbrechen)
        Me.pnlAtz.Controls.Add(Me.btnAtzOk)
        Me.pnlAtz.Location = New System.Drawing.Point(9, 9)
        Me.pnlAtz.Name = "pnlAtz"
        Me.pnlAtz.Size = New System.Drawing.Size(514, 272)
        Me.pnlAtz.TabIndex = 11
        Me.pnlAtz.Tag = "Panel"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlAtz)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(530, 284)
        Me.Panel1.TabIndex = 12
        Me.Panel1.Tag = "TabPage"
        '
        'frmATZ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAtzAbbrechen
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(530, 284)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmATZ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "Tabpage"
        Me.Text = "Altersteilzeit"
        Me.pnlATZBetrag.ResumeLayout(False)
        Me.pnlATZBetrag.PerformLayout()
        Me.pnlATZDatum.ResumeLayout(False)
        Me.pnlATZDatum.PerformLayout()
        Me.pnlATZArt.ResumeLayout(False)
        Me.pnlAtz.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnAtzAbbrechen As System.Windows.Forms.Button
    Private WithEvents btnAtzOk As System.Windows.Forms.Button
    Private WithEvents txtVertragsDatum As System.Windows.Forms.TextBox
    Private WithEvents lblDatumErstZugang As System.Windows.Forms.Label
    Private WithEvents txtBeginnArbeitsPhase As System.Windows.Forms.TextBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents txtBeginnFreistellungsPhase As System.Windows.Forms.TextBox
    Private WithEvents lblBeginnFrei As System.Windows.Forms.Label
    Private WithEvents txtBruttoTz As System.Windows.Forms.TextBox
    Private WithEvents labatzswitch As System.Windows.Forms.Label
    Private WithEvents txtSVBeitraege As System.Windows.Forms.TextBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents txtAufstockungsBetrag As System.Windows.Forms.TextBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents txtZusatzBeitragGRV As System.Windows.Forms.TextBox
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents txtEinmalAufwand As System.Windows.Forms.TextBox
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents pnlATZBetrag As System.Windows.Forms.Panel
    Private WithEvents pnlATZDatum As System.Windows.Forms.Panel
    Private WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Private WithEvents lblATZ As System.Windows.Forms.Label
    Private WithEvents btnAlleEingabenLoeschen As System.Windows.Forms.Button
    Private WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbATZArt As System.Windows.Forms.ComboBox
    Private WithEvents txtRentenEintritt As System.Windows.Forms.TextBox
    Private WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlAtz As System.Windows.Forms.Panel
    Private WithEvents pnlATZArt As System.Windows.Forms.Panel
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents txtZinsFuss As System.Windows.Forms.TextBox
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents txtZinsHerkunft As System.Windows.Forms.TextBox
    Private WithEvents txtAnzZahlungen As System.Windows.Forms.TextBox
    Private WithEvents Label9 As System.Windows.Forms.Label
    Private WithEvents Panel1 As System.Windows.Forms.Panel
End Class

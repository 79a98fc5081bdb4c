<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMassenAenderungen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMassenAenderungen))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.cmdAusfuehren = New System.Windows.Forms.ToolStripButton()
        Me.cmdDelete = New System.Windows.Forms.ToolStripButton()
        Me.cmdCount = New System.Windows.Forms.ToolStripButton()
        Me.grdConditions = New System.Windows.Forms.DataGridView()
        Me.colConditionField = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colConditionOperator = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colConditionValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.grdValues = New System.Windows.Forms.DataGridView()
        Me.colField = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pbMassenAenderung = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblSuccess = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.grdMandanten = New System.Windows.Forms.DataGridView()
        Me.colSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMitglied = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrgEinheit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.grdConditions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdValues, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.grdMandanten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdAusfuehren, Me.cmdDelete, Me.cmdCount})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(710, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'cmdAusfuehren
        '
        Me.cmdAusfuehren.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdAusfuehren.Image = CType(resources.GetObject("cmdAusfuehren.Image"), System.Drawing.Image)
        Me.cmdAusfuehren.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdAusfuehren.Name = "cmdAusfuehren"
        Me.cmdAusfuehren.Size = New System.Drawing.Size(23, 22)
        Me.cmdAusfuehren.Text = "Starten"
        Me.cmdAusfuehren.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.cmdAusfuehren.ToolTipText = "Massenänderung starten"
        '
        'cmdDelete
        '
        Me.cmdDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdDelete.Image = CType(resources.GetObject("cmdDelete.Image"), System.Drawing.Image)
        Me.cmdDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(23, 22)
        Me.cmdDelete.Text = "Löschen"
        Me.cmdDelete.ToolTipText = "Betroffene Datensätze löschen"
        '
        'cmdCount
        '
        Me.cmdCount.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdCount.Image = CType(resources.GetObject("cmdCount.Image"), System.Drawing.Image)
        Me.cmdCount.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCount.Name = "cmdCount"
        Me.cmdCount.Size = New System.Drawing.Size(23, 22)
        Me.cmdCount.Text = "Nur zählen"
        Me.cmdCount.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.cmdCount.ToolTipText = "Betroffene Datensätze zählen"
        '
        'grdConditions
        '
        Me.grdConditions.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdConditions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdConditions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colConditionField, Me.colConditionOperator, Me.colConditionValue})
        Me.grdConditions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.grdConditions, "156")
        Me.HelpProvider1.SetHelpNavigator(Me.grdConditions, System.Windows.Forms.HelpNavigator.TopicId)
        Me.grdConditions.Location = New System.Drawing.Point(3, 3)
        Me.grdConditions.Name = "grdConditions"
        Me.grdConditions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.grdConditions, True)
        Me.grdConditions.Size = New System.Drawing.Size(669, 95)
        Me.grdConditions.TabIndex = 3
        '
        'colConditionField
        '
        Me.colConditionField.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colConditionField.HeaderText = "Feld"
        Me.colConditionField.Name = "colConditionField"
        '
        'colConditionOperator
        '
        Me.colConditionOperator.HeaderText = "Operator"
        Me.colConditionOperator.Name = "colConditionOperator"
        '
        'colConditionValue
        '
        Me.colConditionValue.HeaderText = "Wert"
        Me.colConditionValue.Name = "colConditionValue"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 231)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Neue Werte"
        '
        'grdValues
        '
        Me.grdValues.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdValues.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdValues.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdValues.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colField, Me.colValue})
        Me.HelpProvider1.SetHelpKeyword(Me.grdValues, "156")
        Me.HelpProvider1.SetHelpNavigator(Me.grdValues, System.Windows.Forms.HelpNavigator.TopicId)
        Me.grdValues.Location = New System.Drawing.Point(17, 247)
        Me.grdValues.Name = "grdValues"
        Me.grdValues.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.grdValues, True)
        Me.grdValues.Size = New System.Drawing.Size(683, 90)
        Me.grdValues.TabIndex = 5
        '
        'colField
        '
        Me.colField.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colField.HeaderText = "Feld"
        Me.colField.Name = "colField"
        Me.colField.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colField.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colValue
        '
        Me.colValue.HeaderText = "Wert"
        Me.colValue.Name = "colValue"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pbMassenAenderung, Me.lblSuccess})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 340)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(710, 22)
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pbMassenAenderung
        '
        Me.pbMassenAenderung.Name = "pbMassenAenderung"
        Me.pbMassenAenderung.Size = New System.Drawing.Size(100, 16)
        '
        'lblSuccess
        '
        Me.lblSuccess.Name = "lblSuccess"
        Me.lblSuccess.Size = New System.Drawing.Size(0, 17)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(229, 25)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Massen-Änderungen"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(14, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(684, 37)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Hier können Sie Änderungen über komplette Mandanten oder über den kompletten Best" & _
            "and vornehmen. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sie können anhan" & _
            "d von Bedingungen auswählen, unter welchen Umständen Daten geändert werden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(17, 101)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(683, 127)
        Me.TabControl1.TabIndex = 10
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.grdConditions)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(675, 101)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Bedingungen"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.grdMandanten)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(675, 101)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Mandanten"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'grdMandanten
        '
        Me.grdMandanten.AllowUserToAddRows = False
        Me.grdMandanten.AllowUserToDeleteRows = False
        Me.grdMandanten.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdMandanten.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSelected, Me.colID, Me.colMitglied, Me.colName, Me.colOrgEinheit})
        Me.grdMandanten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.grdMandanten, "156")
        Me.HelpProvider1.SetHelpNavigator(Me.grdMandanten, System.Windows.Forms.HelpNavigator.TopicId)
        Me.grdMandanten.Location = New System.Drawing.Point(3, 3)
        Me.grdMandanten.Name = "grdMandanten"
        Me.HelpProvider1.SetShowHelp(Me.grdMandanten, True)
        Me.grdMandanten.Size = New System.Drawing.Size(669, 95)
        Me.grdMandanten.TabIndex = 0
        '
        'colSelected
        '
        Me.colSelected.HeaderText = "Auswahl"
        Me.colSelected.Name = "colSelected"
        '
        'colID
        '
        Me.colID.HeaderText = "ID"
        Me.colID.Name = "colID"
        Me.colID.ReadOnly = True
        Me.colID.Visible = False
        '
        'colMitglied
        '
        Me.colMitglied.HeaderText = "Mitglied"
        Me.colMitglied.Name = "colMitglied"
        Me.colMitglied.ReadOnly = True
        '
        'colName
        '
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        '
        'colOrgEinheit
        '
        Me.colOrgEinheit.HeaderText = "OrgEinheit"
        Me.colOrgEinheit.Name = "colOrgEinheit"
        Me.colOrgEinheit.ReadOnly = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'frmMassenAenderungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(710, 362)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grdValues)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMassenAenderungen"
        Me.Text = "Massen-Änderungen"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.grdConditions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdValues, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        CType(Me.grdMandanten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents grdConditions As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grdValues As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblSuccess As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents colConditionField As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colConditionOperator As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colConditionValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colField As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdAusfuehren As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pbMassenAenderung As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents cmdCount As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents grdMandanten As System.Windows.Forms.DataGridView
    Friend WithEvents colSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMitglied As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrgEinheit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class

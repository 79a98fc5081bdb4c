<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class frmSystemInfo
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
        Dim btnAbbrechen As System.Windows.Forms.Button
        Dim Label1 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSystemInfo))
        Me.lst1 = New System.Windows.Forms.ListBox
        Me.grdBesoldung = New System.Windows.Forms.DataGridView
        Me.Ab = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Bundesland = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cmdDBCheck = New System.Windows.Forms.Button
        btnAbbrechen = New System.Windows.Forms.Button
        Label1 = New System.Windows.Forms.Label
        CType(Me.grdBesoldung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAbbrechen
        '
        btnAbbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        btnAbbrechen.CausesValidation = False
        btnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnAbbrechen.Location = New System.Drawing.Point(393, 346)
        btnAbbrechen.Name = "btnAbbrechen"
        btnAbbrechen.Size = New System.Drawing.Size(85, 24)
        btnAbbrechen.TabIndex = 2
        btnAbbrechen.Text = "Schließen"
        btnAbbrechen.UseVisualStyleBackColor = True
        AddHandler btnAbbrechen.Click, AddressOf Me.btnAbbrechen_Click
        '
        'Label1
        '
        Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Label1.Location = New System.Drawing.Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(466, 64)
        Label1.TabIndex = 3
        Label1.Text = resources.GetString("Label1.Text")
        '
        'lst1
        '
        Me.lst1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lst1.FormattingEnabled = True
        Me.lst1.Items.AddRange(New Object() {"Aktuelle Besoldungstabellen", "Lizenzierte Bausteine", "Datenbanken", "Berechtigungen", "Verzeichnisse", "Dateien"})
        Me.lst1.Location = New System.Drawing.Point(11, 76)
        Me.lst1.Name = "lst1"
        Me.lst1.Size = New System.Drawing.Size(168, 264)
        Me.lst1.TabIndex = 0
        '
        'grdBesoldung
        '
        Me.grdBesoldung.AllowUserToAddRows = False
        Me.grdBesoldung.AllowUserToDeleteRows = False
        Me.grdBesoldung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdBesoldung.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Ab, Me.Bundesland})
        Me.grdBesoldung.Location = New System.Drawing.Point(187, 76)
        Me.grdBesoldung.MultiSelect = False
        Me.grdBesoldung.Name = "grdBesoldung"
        Me.grdBesoldung.RowHeadersWidth = 10
        Me.grdBesoldung.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdBesoldung.Size = New System.Drawing.Size(291, 264)
        Me.grdBesoldung.TabIndex = 1
        Me.grdBesoldung.TabStop = False
        '
        'Ab
        '
        Me.Ab.HeaderText = "zum"
        Me.Ab.Name = "Ab"
        Me.Ab.Width = 80
        '
        'Bundesland
        '
        Me.Bundesland.HeaderText = "Bundesland"
        Me.Bundesland.Name = "Bundesland"
        Me.Bundesland.Width = 180
        '
        'cmdDBCheck
        '
        Me.cmdDBCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDBCheck.Location = New System.Drawing.Point(11, 347)
        Me.cmdDBCheck.Name = "cmdDBCheck"
        Me.cmdDBCheck.Size = New System.Drawing.Size(113, 23)
        Me.cmdDBCheck.TabIndex = 4
        Me.cmdDBCheck.Text = "Dateien überprüfen"
        Me.cmdDBCheck.UseVisualStyleBackColor = True
        '
        'frmSystemInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = btnAbbrechen
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(495, 377)
        Me.Controls.Add(Me.cmdDBCheck)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.lst1)
        Me.Controls.Add(btnAbbrechen)
        Me.Controls.Add(Me.grdBesoldung)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmSystemInfo"
        Me.Text = "Systeminformation über HPR 6"
        CType(Me.grdBesoldung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents grdBesoldung As System.Windows.Forms.DataGridView
    Private WithEvents lst1 As System.Windows.Forms.ListBox
    Friend WithEvents Ab As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Bundesland As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdDBCheck As System.Windows.Forms.Button
End Class

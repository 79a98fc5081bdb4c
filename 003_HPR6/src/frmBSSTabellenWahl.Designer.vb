<System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBSSTabellenWahl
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
        Dim btnDatabasesResume As System.Windows.Forms.Button
        Dim btnDatabasesCancel As System.Windows.Forms.Button
        Dim lblCoutry3 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBSSTabellenWahl))
        Me.lst = New System.Windows.Forms.ListBox()
        Me.lblBSSDescription = New System.Windows.Forms.Label()
        btnDatabasesResume = New System.Windows.Forms.Button()
        btnDatabasesCancel = New System.Windows.Forms.Button()
        lblCoutry3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnDatabasesResume
        '
        btnDatabasesResume.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        btnDatabasesResume.FlatStyle = System.Windows.Forms.FlatStyle.System
        btnDatabasesResume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        btnDatabasesResume.Location = New System.Drawing.Point(39, 200)
        btnDatabasesResume.Name = "btnDatabasesResume"
        btnDatabasesResume.Size = New System.Drawing.Size(85, 24)
        btnDatabasesResume.TabIndex = 3
        btnDatabasesResume.Text = "&OK"
        btnDatabasesResume.UseVisualStyleBackColor = True
        AddHandler btnDatabasesResume.Click, AddressOf Me.btnDatabasesResume_Click
        '
        'btnDatabasesCancel
        '
        btnDatabasesCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        btnDatabasesCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        btnDatabasesCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        btnDatabasesCancel.Location = New System.Drawing.Point(130, 200)
        btnDatabasesCancel.Name = "btnDatabasesCancel"
        btnDatabasesCancel.Size = New System.Drawing.Size(85, 24)
        btnDatabasesCancel.TabIndex = 4
        btnDatabasesCancel.Text = "&Abbrechen"
        btnDatabasesCancel.UseVisualStyleBackColor = True
        AddHandler btnDatabasesCancel.Click, AddressOf Me.btnDatabasesCancel_Click
        '
        'lblCoutry3
        '
        lblCoutry3.AllowDrop = True
        lblCoutry3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblCoutry3.Location = New System.Drawing.Point(35, 21)
        lblCoutry3.Name = "lblBSSHeader"
        lblCoutry3.Size = New System.Drawing.Size(367, 23)
        lblCoutry3.TabIndex = 292
        lblCoutry3.Text = "Beamtenschnittstelle"
        '
        'lst
        '
        Me.lst.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lst.FormattingEnabled = True
        Me.lst.Location = New System.Drawing.Point(39, 112)
        Me.lst.Name = "lst"
        Me.lst.Size = New System.Drawing.Size(233, 82)
        Me.lst.TabIndex = 0
        '
        'lblBSSDescription
        '
        Me.lblBSSDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBSSDescription.Location = New System.Drawing.Point(36, 46)
        Me.lblBSSDescription.Name = "lblBSSDescription"
        Me.lblBSSDescription.Size = New System.Drawing.Size(351, 63)
        Me.lblBSSDescription.TabIndex = 293
        Me.lblBSSDescription.Text = "Das Tabellenblatt mit dem Namen ""Tabelle1"" wurde nicht gefunden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Folgende Tabellenblätter stehen zur Auswahl. Markieren Sie das betreffende T" & _
            "abellenblatt und klicken Sie auf 'OK'"
        '
        'frmBSSTabellenWahl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 244)
        Me.Controls.Add(Me.lblBSSDescription)
        Me.Controls.Add(lblCoutry3)
        Me.Controls.Add(btnDatabasesResume)
        Me.Controls.Add(btnDatabasesCancel)
        Me.Controls.Add(Me.lst)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBSSTabellenWahl"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Microsoft Excel -  Auswahl Tabellenblatt"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lst As System.Windows.Forms.ListBox
    Private WithEvents lblBSSDescription As System.Windows.Forms.Label
End Class

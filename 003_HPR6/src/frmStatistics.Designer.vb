<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatistics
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatistics))
        Me.grdStatistics = New System.Windows.Forms.DataGridView()
        Me.colStatisticsUsername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatisticsEmail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatisticsMember = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatisticsPersonNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatisticsState = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatisticsError = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatisticsInputDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatisticsOutput = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatisticsDeleted = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblState = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.grdStatistics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdStatistics
        '
        Me.grdStatistics.AllowUserToAddRows = False
        Me.grdStatistics.AllowUserToDeleteRows = False
        Me.grdStatistics.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdStatistics.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.grdStatistics.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdStatistics.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colStatisticsUsername, Me.colStatisticsEmail, Me.colStatisticsMember, Me.colStatisticsPersonNumber, Me.colStatisticsState, Me.colStatisticsError, Me.colStatisticsInputDate, Me.colStatisticsOutput, Me.colStatisticsDeleted})
        Me.grdStatistics.Location = New System.Drawing.Point(0, 0)
        Me.grdStatistics.Name = "grdStatistics"
        Me.grdStatistics.ReadOnly = True
        Me.grdStatistics.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdStatistics.Size = New System.Drawing.Size(493, 236)
        Me.grdStatistics.TabIndex = 0
        '
        'colStatisticsUsername
        '
        Me.colStatisticsUsername.HeaderText = "Username"
        Me.colStatisticsUsername.Name = "colStatisticsUsername"
        Me.colStatisticsUsername.ReadOnly = True
        '
        'colStatisticsEmail
        '
        Me.colStatisticsEmail.HeaderText = "Email"
        Me.colStatisticsEmail.Name = "colStatisticsEmail"
        Me.colStatisticsEmail.ReadOnly = True
        '
        'colStatisticsMember
        '
        Me.colStatisticsMember.HeaderText = "Mitglied"
        Me.colStatisticsMember.Name = "colStatisticsMember"
        Me.colStatisticsMember.ReadOnly = True
        '
        'colStatisticsPersonNumber
        '
        Me.colStatisticsPersonNumber.HeaderText = "PersNr"
        Me.colStatisticsPersonNumber.Name = "colStatisticsPersonNumber"
        Me.colStatisticsPersonNumber.ReadOnly = True
        '
        'colStatisticsState
        '
        Me.colStatisticsState.HeaderText = "Status"
        Me.colStatisticsState.Name = "colStatisticsState"
        Me.colStatisticsState.ReadOnly = True
        '
        'colStatisticsError
        '
        Me.colStatisticsError.HeaderText = "Meldung"
        Me.colStatisticsError.Name = "colStatisticsError"
        Me.colStatisticsError.ReadOnly = True
        '
        'colStatisticsInputDate
        '
        Me.colStatisticsInputDate.HeaderText = "Eingabe"
        Me.colStatisticsInputDate.Name = "colStatisticsInputDate"
        Me.colStatisticsInputDate.ReadOnly = True
        '
        'colStatisticsOutput
        '
        Me.colStatisticsOutput.HeaderText = "Ausgabe"
        Me.colStatisticsOutput.Name = "colStatisticsOutput"
        Me.colStatisticsOutput.ReadOnly = True
        '
        'colStatisticsDeleted
        '
        Me.colStatisticsDeleted.HeaderText = "Gelöscht Am"
        Me.colStatisticsDeleted.Name = "colStatisticsDeleted"
        Me.colStatisticsDeleted.ReadOnly = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblState})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 239)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(493, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblState
        '
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(0, 17)
        Me.lblState.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmStatistics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(493, 261)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grdStatistics)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmStatistics"
        Me.Text = "Statistiken"
        CType(Me.grdStatistics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdStatistics As System.Windows.Forms.DataGridView
    Friend WithEvents colStatisticsUsername As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatisticsEmail As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatisticsMember As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatisticsPersonNumber As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatisticsState As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatisticsError As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatisticsInputDate As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatisticsOutput As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatisticsDeleted As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusStrip1 As Windows.Forms.StatusStrip
    Friend WithEvents lblState As Windows.Forms.ToolStripStatusLabel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUebertragung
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUebertragung))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pbMain = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.periodicEvent = New System.Windows.Forms.Timer(Me.components)
        Me.bw = New System.ComponentModel.BackgroundWorker()
        Me.notifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ctxIcon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menOpenHPR = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxOpenLogFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdIntoBackground = New System.Windows.Forms.Button()
        Me.cmdStartProcess = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.StatusStrip1.SuspendLayout()
        Me.ctxIcon.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pbMain, Me.lblState})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 93)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(561, 22)
        Me.StatusStrip1.TabIndex = 8
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pbMain
        '
        Me.pbMain.Name = "pbMain"
        Me.pbMain.Size = New System.Drawing.Size(100, 16)
        '
        'lblState
        '
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(0, 17)
        '
        'periodicEvent
        '
        '
        'bw
        '
        Me.bw.WorkerReportsProgress = True
        '
        'notifyIcon
        '
        Me.notifyIcon.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.notifyIcon.BalloonTipText = "HPR arbeitet im Hintergrund"
        Me.notifyIcon.BalloonTipTitle = "HPR arbeitet im Hintergrund"
        Me.notifyIcon.ContextMenuStrip = Me.ctxIcon
        Me.notifyIcon.Icon = CType(resources.GetObject("notifyIcon.Icon"), System.Drawing.Icon)
        Me.notifyIcon.Text = "HPR im Hintergrund"
        '
        'ctxIcon
        '
        Me.ctxIcon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menOpenHPR, Me.ctxOpenLogFile, Me.ctxStop})
        Me.ctxIcon.Name = "ctxIcon"
        Me.ctxIcon.Size = New System.Drawing.Size(165, 70)
        '
        'menOpenHPR
        '
        Me.menOpenHPR.Name = "menOpenHPR"
        Me.menOpenHPR.Size = New System.Drawing.Size(164, 22)
        Me.menOpenHPR.Text = "HPR öffnen"
        '
        'ctxOpenLogFile
        '
        Me.ctxOpenLogFile.Name = "ctxOpenLogFile"
        Me.ctxOpenLogFile.Size = New System.Drawing.Size(164, 22)
        Me.ctxOpenLogFile.Text = "Log-Datei öffnen"
        '
        'ctxStop
        '
        Me.ctxStop.Name = "ctxStop"
        Me.ctxStop.Size = New System.Drawing.Size(164, 22)
        Me.ctxStop.Text = "Stoppen"
        '
        'cmdIntoBackground
        '
        Me.cmdIntoBackground.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdIntoBackground.Enabled = False
        Me.cmdIntoBackground.Location = New System.Drawing.Point(12, 38)
        Me.cmdIntoBackground.Name = "cmdIntoBackground"
        Me.cmdIntoBackground.Size = New System.Drawing.Size(526, 23)
        Me.cmdIntoBackground.TabIndex = 15
        Me.cmdIntoBackground.Text = "In den Hintergrund"
        Me.cmdIntoBackground.UseVisualStyleBackColor = True
        '
        'cmdStartProcess
        '
        Me.cmdStartProcess.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStartProcess.Location = New System.Drawing.Point(12, 67)
        Me.cmdStartProcess.Name = "cmdStartProcess"
        Me.cmdStartProcess.Size = New System.Drawing.Size(297, 23)
        Me.cmdStartProcess.TabIndex = 18
        Me.cmdStartProcess.Text = "Prozess starten"
        Me.cmdStartProcess.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(12, 9)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(526, 26)
        Me.lblTitle.TabIndex = 19
        '
        'cmdCancel
        '
        Me.cmdCancel.Enabled = False
        Me.cmdCancel.Location = New System.Drawing.Point(315, 67)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(223, 23)
        Me.cmdCancel.TabIndex = 20
        Me.cmdCancel.Text = "Prozess abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmUebertragung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(561, 115)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.cmdStartProcess)
        Me.Controls.Add(Me.cmdIntoBackground)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUebertragung"
        Me.Text = "Daten senden bzw. empfangen"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ctxIcon.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents pbMain As ToolStripProgressBar
    Friend WithEvents periodicEvent As Timer
    Friend WithEvents bw As System.ComponentModel.BackgroundWorker
    Friend WithEvents notifyIcon As NotifyIcon
    Friend WithEvents ctxIcon As ContextMenuStrip
    Friend WithEvents menOpenHPR As ToolStripMenuItem
    Friend WithEvents cmdIntoBackground As Button
    Friend WithEvents lblState As ToolStripStatusLabel
    Friend WithEvents ctxOpenLogFile As ToolStripMenuItem
    Friend WithEvents ctxStop As ToolStripMenuItem
    Friend WithEvents cmdStartProcess As Button
    Friend WithEvents lblTitle As Label
    Friend WithEvents cmdCancel As Button
End Class

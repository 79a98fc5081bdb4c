<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class frmSterbetafeln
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSterbetafeln))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.Combo_SterbeT = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.C_STNeu = New System.Windows.Forms.ToolStripButton
        Me.tlSpeichern = New System.Windows.Forms.ToolStripButton
        Me.C_STdelete = New System.Windows.Forms.ToolStripButton
        Me.DBG_RT = New System.Windows.Forms.DataGridView
        Me.Jahr = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qxaa = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ix = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qxi = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qxg = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qxr = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.yx = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.hx = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qxw = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qyaa = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.iy = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qyi = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qyg = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qyr = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.xy = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.hy = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qyw = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.qz = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxKopieren = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxEinfuegen = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ToolStrip1.SuspendLayout()
        CType(Me.DBG_RT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.Combo_SterbeT, Me.ToolStripSeparator1, Me.C_STNeu, Me.tlSpeichern, Me.C_STdelete})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(878, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(42, 22)
        Me.ToolStripLabel1.Text = "Name:"
        '
        'Combo_SterbeT
        '
        Me.Combo_SterbeT.AutoSize = False
        Me.Combo_SterbeT.Name = "Combo_SterbeT"
        Me.Combo_SterbeT.Size = New System.Drawing.Size(121, 23)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'C_STNeu
        '
        Me.C_STNeu.AutoSize = False
        Me.C_STNeu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.C_STNeu.Image = CType(resources.GetObject("C_STNeu.Image"), System.Drawing.Image)
        Me.C_STNeu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C_STNeu.Name = "C_STNeu"
        Me.C_STNeu.Size = New System.Drawing.Size(23, 22)
        Me.C_STNeu.Text = "Tabelle leeren"
        '
        'tlSpeichern
        '
        Me.tlSpeichern.AutoSize = False
        Me.tlSpeichern.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tlSpeichern.Image = CType(resources.GetObject("tlSpeichern.Image"), System.Drawing.Image)
        Me.tlSpeichern.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tlSpeichern.Name = "tlSpeichern"
        Me.tlSpeichern.Size = New System.Drawing.Size(23, 22)
        Me.tlSpeichern.Text = "Änderungen speichern"
        '
        'C_STdelete
        '
        Me.C_STdelete.AutoSize = False
        Me.C_STdelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.C_STdelete.Image = CType(resources.GetObject("C_STdelete.Image"), System.Drawing.Image)
        Me.C_STdelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C_STdelete.Name = "C_STdelete"
        Me.C_STdelete.Size = New System.Drawing.Size(23, 22)
        Me.C_STdelete.Text = "Richttafel löschen"
        '
        'DBG_RT
        '
        Me.DBG_RT.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.DBG_RT.AllowUserToAddRows = False
        Me.DBG_RT.AllowUserToDeleteRows = False
        Me.DBG_RT.BackgroundColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DBG_RT.CausesValidation = False
        Me.DBG_RT.ColumnHeadersHeight = 25
        Me.DBG_RT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DBG_RT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Jahr, Me.qxaa, Me.ix, Me.qxi, Me.qxg, Me.qxr, Me.yx, Me.hx, Me.qxw, Me.qyaa, Me.iy, Me.qyi, Me.qyg, Me.qyr, Me.xy, Me.hy, Me.qyw, Me.qz})
        Me.DBG_RT.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DBG_RT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DBG_RT.Location = New System.Drawing.Point(0, 25)
        Me.DBG_RT.MultiSelect = False
        Me.DBG_RT.Name = "DBG_RT"
        Me.DBG_RT.RowHeadersWidth = 10
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DBG_RT.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DBG_RT.RowTemplate.Height = 19
        Me.DBG_RT.ShowCellErrors = False
        Me.DBG_RT.ShowCellToolTips = False
        Me.DBG_RT.ShowRowErrors = False
        Me.DBG_RT.Size = New System.Drawing.Size(878, 477)
        Me.DBG_RT.TabIndex = 28
        Me.DBG_RT.Tag = ""
        '
        'Jahr
        '
        Me.Jahr.FillWeight = 55.0!
        Me.Jahr.HeaderText = "Alter"
        Me.Jahr.Name = "Jahr"
        Me.Jahr.ReadOnly = True
        Me.Jahr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Jahr.Width = 35
        '
        'qxaa
        '
        Me.qxaa.FillWeight = 60.0!
        Me.qxaa.HeaderText = "qxaa"
        Me.qxaa.Name = "qxaa"
        Me.qxaa.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qxaa.Width = 60
        '
        'ix
        '
        Me.ix.HeaderText = "ix"
        Me.ix.Name = "ix"
        Me.ix.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ix.Width = 60
        '
        'qxi
        '
        Me.qxi.HeaderText = "qxi"
        Me.qxi.Name = "qxi"
        Me.qxi.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qxi.Width = 60
        '
        'qxg
        '
        Me.qxg.HeaderText = "qxg"
        Me.qxg.Name = "qxg"
        Me.qxg.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qxg.Width = 60
        '
        'qxr
        '
        Me.qxr.HeaderText = "qxr"
        Me.qxr.Name = "qxr"
        Me.qxr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qxr.Width = 60
        '
        'yx
        '
        Me.yx.HeaderText = "y(x)"
        Me.yx.Name = "yx"
        Me.yx.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.yx.Width = 60
        '
        'hx
        '
        Me.hx.HeaderText = "hx"
        Me.hx.Name = "hx"
        Me.hx.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.hx.Width = 60
        '
        'qxw
        '
        Me.qxw.HeaderText = "qxw"
        Me.qxw.Name = "qxw"
        Me.qxw.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qxw.Width = 60
        '
        'qyaa
        '
        Me.qyaa.HeaderText = "qyaa"
        Me.qyaa.Name = "qyaa"
        Me.qyaa.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qyaa.Width = 60
        '
        'iy
        '
        Me.iy.HeaderText = "iy"
        Me.iy.Name = "iy"
        Me.iy.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.iy.Width = 60
        '
        'qyi
        '
        Me.qyi.HeaderText = "qyi"
        Me.qyi.Name = "qyi"
        Me.qyi.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qyi.Width = 60
        '
        'qyg
        '
        Me.qyg.HeaderText = "qyg"
        Me.qyg.Name = "qyg"
        Me.qyg.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qyg.Width = 60
        '
        'qyr
        '
        Me.qyr.HeaderText = "qyr"
        Me.qyr.Name = "qyr"
        Me.qyr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qyr.Width = 60
        '
        'xy
        '
        Me.xy.HeaderText = "x(y)"
        Me.xy.Name = "xy"
        Me.xy.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.xy.Width = 60
        '
        'hy
        '
        Me.hy.HeaderText = "hy"
        Me.hy.Name = "hy"
        Me.hy.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.hy.Width = 60
        '
        'qyw
        '
        Me.qyw.HeaderText = "qyw"
        Me.qyw.Name = "qyw"
        Me.qyw.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qyw.Width = 60
        '
        'qz
        '
        Me.qz.HeaderText = "qz"
        Me.qz.Name = "qz"
        Me.qz.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.qz.Width = 60
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxKopieren, Me.ctxEinfuegen})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(241, 48)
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
        Me.ctxEinfuegen.Text = "Aus Zwischenablage einfügen"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "HPR 6.chm"
        '
        'frmSterbetafeln
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(878, 502)
        Me.Controls.Add(Me.DBG_RT)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me, "40")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSterbetafeln"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Richttafeln bearbeiten"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.DBG_RT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents Combo_SterbeT As System.Windows.Forms.ToolStripComboBox
    Private WithEvents C_STNeu As System.Windows.Forms.ToolStripButton
    Private WithEvents tlSpeichern As System.Windows.Forms.ToolStripButton
    Private WithEvents C_STdelete As System.Windows.Forms.ToolStripButton
    Private WithEvents DBG_RT As System.Windows.Forms.DataGridView
    Friend WithEvents Jahr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qxaa As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ix As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qxi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qxg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qxr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents yx As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents hx As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qxw As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qyaa As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents iy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qyi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qyg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qyr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents xy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents hy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qyw As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qz As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Private WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Private WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private WithEvents ctxKopieren As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ctxEinfuegen As System.Windows.Forms.ToolStripMenuItem

End Class

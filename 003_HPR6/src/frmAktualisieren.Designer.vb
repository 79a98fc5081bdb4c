<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAktualisieren
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim btnClose As System.Windows.Forms.Button
        Dim lblHeading As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAktualisieren))
        Me.lblDescription1 = New System.Windows.Forms.Label()
        Me.llblOnlineUpdateFile = New System.Windows.Forms.LinkLabel()
        Me.lblDescription2 = New System.Windows.Forms.Label()
        Me.btnInstallationsverzeichnis = New System.Windows.Forms.Button()
        Me.lblDescription3 = New System.Windows.Forms.Label()
        btnClose = New System.Windows.Forms.Button()
        lblHeading = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnClose
        '
        btnClose.Location = New System.Drawing.Point(350, 248)
        btnClose.Name = "btnClose"
        btnClose.Size = New System.Drawing.Size(99, 31)
        btnClose.TabIndex = 4
        btnClose.Text = "Schließen"
        btnClose.UseVisualStyleBackColor = True
        AddHandler btnClose.Click, AddressOf Me.btnClose_Click
        '
        'lblHeading
        '
        lblHeading.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblHeading.Location = New System.Drawing.Point(16, 9)
        lblHeading.Name = "lblHeading"
        lblHeading.Size = New System.Drawing.Size(409, 18)
        lblHeading.TabIndex = 5
        lblHeading.Text = "Der Zugriff ins Internet wurde verweigert!"
        '
        'lblDescription1
        '
        Me.lblDescription1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription1.Location = New System.Drawing.Point(17, 36)
        Me.lblDescription1.Name = "lblDescription1"
        Me.lblDescription1.Size = New System.Drawing.Size(432, 21)
        Me.lblDescription1.TabIndex = 6
        Me.lblDescription1.Text = "Laden Sie über unten stehenden Link eine selbstentpackende Datei:"
        '
        'llblOnlineUpdateFile
        '
        Me.llblOnlineUpdateFile.CausesValidation = False
        Me.llblOnlineUpdateFile.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llblOnlineUpdateFile.Location = New System.Drawing.Point(17, 57)
        Me.llblOnlineUpdateFile.Name = "llblOnlineUpdateFile"
        Me.llblOnlineUpdateFile.Size = New System.Drawing.Size(432, 23)
        Me.llblOnlineUpdateFile.TabIndex = 1
        Me.llblOnlineUpdateFile.TabStop = True
        Me.llblOnlineUpdateFile.Text = "http://updates.example/download/updates/[UPDFILE]"
        '
        'lblDescription2
        '
        Me.lblDescription2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription2.Location = New System.Drawing.Point(17, 80)
        Me.lblDescription2.Name = "lblDescription2"
        Me.lblDescription2.Size = New System.Drawing.Size(432, 21)
        Me.lblDescription2.TabIndex = 7
        Me.lblDescription2.Text = "Kopieren Sie diese Datei in das Installationsverzeichnis von [HPRV]"
        '
        'btnInstallationsverzeichnis
        '
        Me.btnInstallationsverzeichnis.Location = New System.Drawing.Point(20, 104)
        Me.btnInstallationsverzeichnis.Name = "btnInstallationsverzeichnis"
        Me.btnInstallationsverzeichnis.Size = New System.Drawing.Size(189, 31)
        Me.btnInstallationsverzeichnis.TabIndex = 8
        Me.btnInstallationsverzeichnis.Text = "Installationsverzeichnis öffnen"
        Me.btnInstallationsverzeichnis.UseVisualStyleBackColor = True
        '
        'lblDescription3
        '
        Me.lblDescription3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription3.Location = New System.Drawing.Point(17, 144)
        Me.lblDescription3.Name = "lblDescription3"
        Me.lblDescription3.Size = New System.Drawing.Size(432, 101)
        Me.lblDescription3.TabIndex = 9
        Me.lblDescription3.Text = resources.GetString("lblDescription3.Text")
        '
        'frmAktualisieren
        '
        Me.AcceptButton = btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(461, 291)
        Me.Controls.Add(Me.lblDescription3)
        Me.Controls.Add(Me.btnInstallationsverzeichnis)
        Me.Controls.Add(Me.lblDescription2)
        Me.Controls.Add(btnClose)
        Me.Controls.Add(Me.lblDescription1)
        Me.Controls.Add(lblHeading)
        Me.Controls.Add(Me.llblOnlineUpdateFile)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAktualisieren"
        Me.Text = "Hilfe zur Aktualisierung"
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents llblOnlineUpdateFile As System.Windows.Forms.LinkLabel
    Private WithEvents lblDescription2 As System.Windows.Forms.Label
    Friend WithEvents btnInstallationsverzeichnis As System.Windows.Forms.Button
    Private WithEvents lblDescription3 As System.Windows.Forms.Label
    Friend WithEvents lblDescription1 As System.Windows.Forms.Label

End Class

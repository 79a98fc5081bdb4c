''' <summary>
''' Shows the update instructions for one product version. The constructor resolves the download
''' path under OnlineUpdateFolder, puts it into the link label and fills three description labels
''' from the text constants. Clicking the link opens that path with its default handler, and a
''' button opens the installation folder in Explorer.
''' </summary>
Friend Class frmAktualisieren

#Region "Const"

    ''' <summary>
    ''' [HPRV] and [UPDFILE] are placeholders that SetText replaces; the two Self texts contain
    ''' neither, so their Replace calls change nothing.
    ''' </summary>
    Private Const hpr6Self = "Laden Sie über unten stehenden Link eine selbstentpackende Datei:"
    Private Const hpr65Self = "Laden Sie über unten stehenden Link eine Archiv-Datei:"
    Private Const hpr6Text As String = "Beenden Sie [HPRV] und entpacken Sie die Datei [UPDFILE] mit einem Doppelklick. Danach werden Sie gefragt ob bestehende Dateien überschrieben werden sollen. Antworten Sie darauf mit 'Ja'." & vbNewLine & vbNewLine & _
                                       "Sie können jederzeit für [HPRV] mit der oben beschriebenen Weise auf die neueste Version aktualisieren."
    Private Const hpr65Text As String = "Beenden Sie [HPRV] und starten Sie das Update, indem Sie HPRUpdate.exe mit einem Doppelklick starten." & vbNewLine & vbNewLine & _
                                       "Sie können jederzeit für [HPRV] mit der oben beschriebenen Weise auf die neueste Version aktualisieren."

#End Region 'Const

#Region "Ctor"

    ''' <summary>
    ''' SetLink and SetText must run after InitializeComponent, since they write to the labels it
    ''' creates.
    ''' </summary>
    Public Sub New(version As General.Produktversion)

        ' This call is required by the designer.
        InitializeComponent()

        SetLink(version)
        SetText(version)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Methods (private)"

    Private Sub SetLink(version As General.Produktversion)

        Dim updateFile As String = GetSelfExtractingUpdate(version)

        llblOnlineUpdateFile.Text = updateFile
        ' The link spans the whole text and carries the path as LinkData, which the LinkClicked
        ' handler starts.
        llblOnlineUpdateFile.Links.Add(0, updateFile.Length, updateFile)

    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Object. Versions other than the three listed
    ''' yield an empty string and thus an empty link.
    ''' </summary>
    Public Function GetSelfExtractingUpdate(version As General.Produktversion)

        Select Case version
            Case General.Produktversion.HPR_60
                Return IO.Path.Combine(OnlineUpdateFolder, "update60.exe")

            Case General.Produktversion.HPR_65
                Return IO.Path.Combine(OnlineUpdateFolder, "Update65.zip")

            Case General.Produktversion.HPR_BW
                Return IO.Path.Combine(OnlineUpdateFolder, "updateBW.exe")

            Case Else
                Return String.Empty
        End Select

    End Function

    Private Sub SetText(version As General.Produktversion)

        ' Any version other than HPR_60 and HPR_BW gets the HPR 6.5 texts.
        Select Case version
            Case General.Produktversion.HPR_60

                lblDescription1.Text = hpr6Self.Replace("[HPRV]", "HPR 6.0").Replace("[UPDFILE]", "update60.exe")
                ' Replaces the placeholders in the label's designer text in place, so after a
                ' first call there is nothing left to replace.
                lblDescription2.Text = lblDescription2.Text.Replace("[HPRV]", "HPR 6.0").Replace("[UPDFILE]", "update60.exe")
                lblDescription3.Text = hpr6Text.Replace("[HPRV]", "HPR 6.0").Replace("[UPDFILE]", "update60.exe")

            Case General.Produktversion.HPR_BW
                lblDescription1.Text = hpr6Self.Replace("[HPRV]", "HPR BW").Replace("[UPDFILE]", "updateBW.exe")
                lblDescription2.Text = lblDescription2.Text.Replace("[HPRV]", "HPR BW").Replace("[UPDFILE]", "updateBW.exe")
                lblDescription3.Text = hpr6Text.Replace("[HPRV]", "HPR BW").Replace("[UPDFILE]", "updateBW.exe")

            Case Else
                lblDescription1.Text = hpr65Self.Replace("[HPRV]", "HPR 6.5").Replace("[UPDFILE]", "Update65.zip")
                lblDescription2.Text = lblDescription2.Text.Replace("[HPRV]", "HPR 6.5").Replace("[UPDFILE]", "Update65.zip")
                lblDescription3.Text = hpr65Text.Replace("[HPRV]", "HPR 6.5").Replace("[UPDFILE]", "Update65.zip")

        End Select

    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Carries no Handles clause, unlike the two handlers below it.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub llblOnlineUpdateFile_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblOnlineUpdateFile.LinkClicked
        Dim link As LinkLabel.Link = e.Link
        ' Process.Start hands the path to the shell, which opens it with the program registered
        ' for its type.
        System.Diagnostics.Process.Start(link.LinkData)
    End Sub

    Private Sub btnInstallationsverzeichnis_Click(sender As Object, e As EventArgs) Handles btnInstallationsverzeichnis.Click
        ' Opens the folder that holds the running executable.
        System.Diagnostics.Process.Start("explorer.exe", My.Application.Info.DirectoryPath)
    End Sub

#End Region

End Class

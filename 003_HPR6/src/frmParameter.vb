' Edits the API connection settings (URL, token, automatic run flag and interval, log file path)
' held as system parameters through sysparFNC. Loading reads the stored values and shows the
' automation controls only when the automation flags allow them. Saving first checks the typed
' token by fetching its user through UserApi, which may offer to switch the AUTOVersion mode, and
' then writes every parameter and closes. Other handlers probe the URL and export or import the
' token as an encrypted .key file, and every error is reported in lblState through
' frmUebertragung.printMessage.
Imports System.Net

Public Class frmParameter

    ''' <summary>
    ''' Set once in Load; it decides which controls are visible and whether the token gets its
    ''' export/import menu.
    ''' </summary>
    Private automatisierung As Boolean


    Private Sub frmParameter_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            frmUebertragung.extendDatabase()
            txtUrl.Text = sysparFNC.getSysPar("url_to_api", "")
            txtToken.Text = sysparFNC.getSysPar("api_token", "")
            ' The default is the text of False; a stored value that CBool cannot convert throws
            ' here, so the fields below it keep their designer values.
            chkAutomatically.Checked = CBool(sysparFNC.getSysPar("api_automatically", CStr(False)))
            txtAutomatically.Text = sysparFNC.getSysPar("api_automatically_time", "10")
            txtLogFile.Text = sysparFNC.getSysPar("api_log", "")
            ' True when calculation automation is on and either this is not a capture client, or
            ' it is one whose AUTOVersion is "Berechnungs-Automatisierung". Example: both flags on
            ' with AUTOVersion "Erfassungs-Client" gives False.
            automatisierung = (GlobalVars.glob_BerechnungsAutomatisierung And GlobalVars.glob_ErfassungsClient And sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung") Or (GlobalVars.glob_BerechnungsAutomatisierung And Not GlobalVars.glob_ErfassungsClient)
            chkAutomatically.Visible = automatisierung
            txtAutomatically.Visible = automatisierung
            lblLogFile.Visible = automatisierung
            txtLogFile.Visible = automatisierung
            cmdLogFile.Visible = automatisierung
            ' Moves Save up to y 66 and shrinks the form to 170 high when the automation rows are
            ' hidden; otherwise 118 and 210.
            cmdSave.Location = New Point(cmdSave.Location.X, If(automatisierung, 118, 66))
            Size = New Size(Size.Width, If(automatisierung, 210, 170))
            If automatisierung Then
                ' Without automation the token box gets no export/import context menu.
                txtToken.ContextMenuStrip = ctxToken
            End If
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub


    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try
            ' validateSave reports its own errors and returns False, so nothing is stored and the
            ' form stays open.
            If validateSave() Then
                sysparFNC.setSysPar("url_to_api", txtUrl.Text)
                sysparFNC.setSysPar("api_token", txtToken.Text)
                sysparFNC.setSysPar("api_automatically", CStr(chkAutomatically.Checked))
                sysparFNC.setSysPar("api_automatically_time", txtAutomatically.Text)
                sysparFNC.setSysPar("api_log", txtLogFile.Text)
                ' The setSysPar calls above only stage values; this call persists them together.
                sysparFNC.saveSysPar()
                frmUebertragung.printMessage("Information", "Daten wurden erfolgreich gespeichert!", Nothing, lblState)
                Close()
            End If
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub

    Private Function validateSave() As Boolean
        Try
            Dim decStr As String = txtToken.Text
            Dim api As UserApi = New UserApi(txtUrl.Text)
            ' Checks the token and URL as typed, not the stored ones; a Nothing result becomes an
            ' exception and fails validation.
            Dim user As UserApi.User = api.getUser(Nothing, lblState, decStr)
            If user Is Nothing Then
                Throw New Exception("Benutzer existiert nicht!")
            End If
            ' With both flags on, a token whose type does not fit AUTOVersion offers a switch, and
            ' a Yes is saved at once, even if the settings below are never saved; either answer
            ' still lets validation pass.
            If GlobalVars.glob_ErfassungsClient And GlobalVars.glob_BerechnungsAutomatisierung Then
                If user.type = "user" And sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung" Then
                    Dim mb As MsgBoxResult = MsgBox("Der Token hat die Berechtigung 'Benutzer' es wurde aber in den Einstellungen Berechnungs-Automatisierung angegeben. Soll umgeschaltet werden?", MsgBoxStyle.YesNo)
                    If mb = MsgBoxResult.Yes Then
                        sysparFNC.setSysPar("AUTOVersion", "Erfassungs-Client")
                        sysparFNC.saveSysPar()
                    End If
                End If
                If user.type = "calculation" And sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client" Then
                    Dim mb As MsgBoxResult = MsgBox("Der Token hat die Berechtigung 'Berechnung' es wurde aber in den Einstellungen Erfassungsclient angegeben. Soll umgeschaltet werden?", MsgBoxStyle.YesNo)
                    If mb = MsgBoxResult.Yes Then
                        sysparFNC.setSysPar("AUTOVersion", "Berechnungs-Automatisierung")
                        sysparFNC.saveSysPar()
                    End If
                End If
            Else
                ' With only one flag on, a mismatched token type only shows a warning and never
                ' blocks the save.
                If GlobalVars.glob_ErfassungsClient Then
                    If user.type = "calculation" Then
                        MsgBox("Sie haben eine höhere Berechtigung als Sie eigentlich haben sollten!")
                    End If
                End If
                If GlobalVars.glob_BerechnungsAutomatisierung Then
                    If user.type = "user" Then
                        MsgBox("Sie haben einen Benutzer, welcher die Berechtigung 'Benutzer' hat, haben aber 'Berechnungsautomatisierung' aktiviert! Es wird die Berechnungsautomatisierung nur mit der Berechtigung 'Benutzer' ausgeführt!")
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
            Return False
        End Try
    End Function

    Private Sub cmdLogFile_Click(sender As Object, e As EventArgs) Handles cmdLogFile.Click
        Dim sfd As SaveFileDialog = New SaveFileDialog
        sfd.Title = "Pfad zur Log-Datei"
        sfd.DefaultExt = ".log"
        sfd.Filter = "Log-Datei|*.log"
        ' Cancelling leaves the previous path in place.
        If sfd.ShowDialog() = DialogResult.OK Then
            txtLogFile.Text = sfd.FileName
        End If
    End Sub

    Private Sub cmdCheckUrl_Click(sender As Object, e As EventArgs) Handles cmdCheckUrl.Click
        Dim sUrlValue As String = txtUrl.Text
        Try
            Dim wResponse As Object
            ' Sends an unauthenticated GET to URL + "/user/get" and waits up to 300000 ms (5
            ' minutes); any exception, including an HTTP error status, turns the box red.
            Dim wRequest As WebRequest = WebRequest.Create(sUrlValue + "/user/get")
            wRequest.Timeout = 300000
            wRequest.Method = "GET"
            wResponse = wRequest.GetResponse
            CType(wResponse, WebResponse).Close()
            txtUrl.BackColor = Color.Green
        Catch ex As Exception
            ' An error response is still closed so its connection is released.
            If TypeOf ex Is WebException AndAlso DirectCast(ex, WebException).Response IsNot Nothing Then
                DirectCast(ex, WebException).Response.Close()
            End If
            txtUrl.BackColor = Color.Red
        End Try
    End Sub

    Private Sub menExport_Click(sender As Object, e As EventArgs) Handles menExport.Click
        Try
            ' A blank or whitespace-only token is rejected before the dialog opens.
            If txtToken.Text.Trim = "" Then Throw New Exception("Schlüssel darf nicht leer sein!")
            Dim sfd As SaveFileDialog = New SaveFileDialog
            sfd.Title = "Wählen Sie die Datei in welchen Sie den Schlüssel importieren möchten..."
            sfd.Filter = "Schlüssel-Datei|*.key"
            sfd.DefaultExt = "*.key"
            If sfd.ShowDialog() = DialogResult.OK Then
                Dim securekey As String
                Dim filename As String = sfd.FileName
                ' The trimmed token is encrypted, and the chosen file is overwritten rather than
                ' appended to.
                securekey = codedecode.Encrypt(txtToken.Text.Trim())
                My.Computer.FileSystem.WriteAllText(filename, securekey, False)
            End If
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub

    Private Sub menImport_Click(sender As Object, e As EventArgs) Handles menImport.Click
        Try
            Dim ofd As OpenFileDialog = New OpenFileDialog
            ofd.Title = "Wählen Sie die Datei aus welcher Sie den Schlüssel importieren möchten..."
            ofd.Filter = "Schlüssel-Datei|*.key"
            ofd.DefaultExt = "*.key"
            If ofd.ShowDialog() = DialogResult.OK Then
                Dim securekey As String
                Dim filename As String = ofd.FileName
                ' The whole file text is decrypted into the token box; it is stored only when Save
                ' succeeds.
                securekey = codedecode.Decrypt(My.Computer.FileSystem.ReadAllText(filename))
                txtToken.Text = securekey
            End If
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub
End Class

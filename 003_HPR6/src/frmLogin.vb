''' <summary>
''' Anmeldung an einem SQL Server. Im Modus "Anmelden" prüft do_login die Anmeldung, indem es die
''' Verbindung öffnet; "Anlegen" nimmt Server, Datenbank und Konto für eine Datenbank auf, die es
''' noch nicht gibt, und "Account" erfasst Benutzer und Kennwort mit Wiederholung für ein neues
''' Konto. Der Dialog schließt nur mit OK, wenn die Angaben angenommen sind; jeder andere Weg gilt
''' als Abbruch.
''' </summary>
Friend Class frmLogin

    Private modus As String = "Anmelden"
    Private authMode As String = "S"
    Private loginSuccess As Boolean
    Private conn As clsConn

    Friend Sub init(ByVal serverName As String, ByVal db As String, ByVal authMode As String, ByVal userId As String, ByVal modus As String)
        Me.modus = modus
        Me.authMode = If(UCase(authMode) = "W", "W", "S")
        txtServer.Text = serverName
        txtDatenbank.Text = db
        txtUser.Text = userId
        txtPWD.Text = ""
        txtKennwort2.Text = ""
        rbWindows.Checked = (Me.authMode = "W")
        rbSQL.Checked = Not rbWindows.Checked

        ' Für ein neues Konto stehen Server und Datenbank fest; es braucht Kennwort und Wiederholung.
        Dim isAccount As Boolean = (modus = "Account")
        txtServer.ReadOnly = isAccount
        txtDatenbank.ReadOnly = isAccount
        rbWindows.Visible = Not isAccount
        rbSQL.Visible = Not isAccount
        lblKennwort2.Visible = isAccount
        txtKennwort2.Visible = isAccount
        If isAccount Then
            txtUser.Enabled = True
            txtPWD.Enabled = True
        End If
        cmdOK.Text = If(isAccount, "OK", modus)
        Me.Text = "SQL Server - " & modus
    End Sub

    ''' <summary>
    ''' Baut die SQLClient-Verbindung. Nur im Modus "Anmelden" wird sie zur Probe geöffnet; eine
    ''' fehlgeschlagene Anmeldung wird gemeldet und getLoginSuccess bleibt False.
    ''' </summary>
    Friend Sub do_login(ByVal user As String, ByVal pwd As String, ByVal serverName As String, ByVal db As String, ByVal modus As String, ByVal authMode As String, Optional ByVal encrypted As Boolean = False, Optional ByVal trustServerCertificate As Boolean = False)
        Me.authMode = If(authMode.ToUpper = "W", "W", "S")
        Dim login As New clsLogin(user, pwd, serverName, db, providerFactory.AdoNetProvider.SQLClient, Me.authMode, encrypted, trustServerCertificate)
        conn = login.GetConn
        conn.Provider = providerFactory.AdoNetProvider.SQLClient
        conn.SetConn(login.GetConnStr)
        loginSuccess = True
        If modus = "Anmelden" Then
            Try
                conn.Conn.Open()
                conn.Conn.Close()
            Catch ex As Exception
                loginSuccess = False
                MsgBox("Die Anmeldung an '" & serverName & "/" & db & "' ist fehlgeschlagen:" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try
        End If
    End Sub

    Friend ReadOnly Property cancelAction() As Boolean
        Get
            Return Me.DialogResult <> System.Windows.Forms.DialogResult.OK
        End Get
    End Property

    Friend ReadOnly Property getLoginSuccess() As Boolean
        Get
            Return loginSuccess
        End Get
    End Property

    Friend ReadOnly Property getConn() As clsConn
        Get
            Return conn
        End Get
    End Property

    Friend Function getAuthMode() As String
        Return authMode
    End Function

    Private Sub rbWindows_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbWindows.CheckedChanged
        If modus = "Account" Then Exit Sub
        ' Die Windows-Anmeldung braucht weder Benutzer noch Kennwort.
        txtUser.Enabled = Not rbWindows.Checked
        txtPWD.Enabled = Not rbWindows.Checked
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If modus <> "Account" Then
            If txtServer.Text.Trim = "" OrElse txtDatenbank.Text.Trim = "" Then
                MsgBox("Bitte geben Sie Server und Datenbank an.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Exit Sub
            End If
            Dim mode As String = If(rbWindows.Checked, "W", "S")
            If mode = "W" Then
                do_login("", "", txtServer.Text.Trim, txtDatenbank.Text.Trim, modus, mode)
            Else
                do_login(txtUser.Text.Trim, txtPWD.Text, txtServer.Text.Trim, txtDatenbank.Text.Trim, modus, mode)
            End If
            If Not loginSuccess Then Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class

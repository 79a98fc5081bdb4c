''' <summary>
''' Manages user accounts held behind a web API for the calculation automation, in a grid that is
''' shown only when automation applies to this client. Loading first extends the local database,
''' then decides visibility and fills the grid through reloadUsers, which also creates the UserApi
''' client that the save, delete and regenerate handlers rely on, so those handlers need a prior
''' load with a configured API URL. Grid cells map to API users by position: token, username, email,
''' license, type, input, output. The type is converted between display and stored form by dbToConv
''' and convToDb. Send and receive pass the selected rows' tokens to the transfer dialog.
''' </summary>
Public Class frmBenutzerverwaltung

    'Ob die Oberfläche für die Automatisierung gezeigt werden soll abhänig von AutoVersion und von Admin Klienten
    Dim automatisierung As Boolean

    'User Api
    Dim userApiClient As UserApi

    Private Sub frmBenutzerverwaltung_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            'Neue Einträge einfügen
            frmUebertragung.extendDatabase()

            ' True when automation is enabled and either this is not an entry client, or it is one
            ' whose AUTOVersion parameter equals "Berechnungs-Automatisierung". VB's And and Or do
            ' not short-circuit, so getSysPar is always called.
            automatisierung = (glob_BerechnungsAutomatisierung And glob_ErfassungsClient And sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung") Or (glob_BerechnungsAutomatisierung And Not glob_ErfassungsClient)
            grdUsers.Visible = automatisierung
            cmdSaveUsers.Visible = automatisierung

            'Anzeigen aller Benutzer
            reloadUsers()
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub

    'Ladet die Benutzer neu
    Private Sub reloadUsers()
        Dim urlApi As String = sysparFNC.getSysPar("url_to_api", "")
        ' Without a URL or without automation the grid is left untouched and the client field
        ' keeps its previous value.
        If urlApi <> "" And automatisierung Then
            userApiClient = New UserApi(urlApi)

            ' Clearing before refilling keeps repeated reloads from duplicating rows.
            grdUsers.Rows.Clear()

            For Each apiUser As UserApi.User In userApiClient.getUsers(Nothing, lblState)
                ' The cell order must match the column order, because later handlers read cell 0
                ' as the token and cell 1 as the username.
                grdUsers.Rows.Add(apiUser.token, apiUser.username, apiUser.email, apiUser.license, dbToConv(apiUser.type), apiUser.input, apiUser.output)
            Next
        End If
    End Sub

    'Konvertiert Typ zu Datenbank geeigneter Format
    Private Function convToDb(ByVal [type] As String) As String
        ' Only "berechnung", in any case, maps to "calculation"; every other value, including
        ' "Benutzer" or an empty string, becomes "user".
        Select Case [type].ToLower()
            Case "berechnung" : Return "calculation"
            Case Else : Return "user"
        End Select
    End Function

    'Konvertiert Datenbank zu Anzeigeformat
    Private Function dbToConv(ByVal [type] As String) As String
        ' This is the inverse of convToDb, so "calculation" shows as "Berechnung" and anything
        ' else as "Benutzer", and a save round trip keeps both types.
        Select Case [type].ToLower()
            Case "calculation" : Return "Berechnung"
            Case Else : Return "Benutzer"
        End Select
    End Function

    'Kopiert Schlüssel
    Private Sub copyToken_Click(sender As Object, e As EventArgs) Handles copyToken.Click
        If grdUsers.SelectedRows.Count > 0 Then
            ' Prefixing "" turns an empty cell into an empty string, so rows without a token skip
            ' the clipboard.
            Dim token As String = "" & grdUsers.SelectedRows(0).Cells(0).Value
            If token <> "" Then
                Clipboard.SetText(token)
            End If
        End If
    End Sub

    'Löscht Eintrag
    Private Sub EintragLöschenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EintragLöschenToolStripMenuItem.Click
        Try
            If grdUsers.SelectedRows.Count > 0 Then
                For Each row As DataGridViewRow In grdUsers.SelectedRows
                    ' Deletion identifies the user by username alone, read from cell 1.
                    Dim username As String = row.Cells(1).Value
                    Dim usr As New UserApi.User With {
                        .username = username
                    }
                    Dim message As String = userApiClient.deleteUser(Nothing, lblState, usr)
                    ' A non-empty answer reloads the grid and is shown to the user, once for each
                    ' deleted row.
                    If message <> "" Then
                        reloadUsers()
                        MsgBox(message)
                    End If
                Next
            End If
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub

    'Speichert Benutzerdaten
    Private Sub cmdSaveUsers_Click(sender As Object, e As EventArgs) Handles cmdSaveUsers.Click
        Try
            'Datensatz updaten, falls existing, hinzufügen, falls new
            Dim message As String = ""
            For Each row As DataGridViewRow In grdUsers.Rows
                If Not row.IsNewRow Then
                    Dim usr As New UserApi.User With {
                        .token = "" & row.Cells(0).Value,
                        .username = "" & row.Cells(1).Value,
                        .email = "" & row.Cells(2).Value,
                        .license = "" & row.Cells(3).Value,
                        .type = convToDb("" & row.Cells(4).Value)
                    }

                    ' An empty token marks a row that is new to the API, so it is inserted;
                    ' otherwise it is updated by its token. Input and output are not sent.
                    If usr.token = "" Then
                        message = userApiClient.insertUser(Nothing, lblState, usr)
                    Else
                        message = userApiClient.updateUser(Nothing, lblState, usr)
                    End If
                End If
            Next

            ' The message is overwritten on every row, so only the answer for the last row decides
            ' whether the grid is reloaded.
            If message <> "" Then
                reloadUsers()
            End If
            ' This appears once the loop has finished without an exception, whatever the
            ' individual answers were.
            frmUebertragung.printMessage("Information", "Benutzerdaten wurden erfolgreich aktualisiert!", Nothing, lblState)
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub

    'Sendet Daten für Benutzer
    Private Sub menSendData_Click(sender As Object, e As EventArgs) Handles menSendData.Click
        Try
            If grdUsers.SelectedRows.Count() = 0 Then
                Throw New Exception("Es wurde kein Benutzer ausgewählt!")
            End If

            'Übertragungsdialog öffnen mit Token
            Dim token = ""
            For Each row As DataGridViewRow In grdUsers.SelectedRows
                ' Tokens are joined with a trailing comma, so the rows "a" and "b" give "a,b,".
                token &= row.Cells(colUsersToken.Name).Value & ","
            Next

            Dim tDlg As New frmUebertragung(frmUebertragung.Modus.Send, token, -1, -1)
            tDlg.ShowDialog()
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub

    Private Sub menReceiveData_Click(sender As Object, e As EventArgs) Handles menReceiveData.Click
        Try
            If grdUsers.SelectedRows.Count() = 0 Then
                Throw New Exception("Es wurde kein Benutzer ausgewählt!")
            End If

            'Übertragungsdialog öffnen mit Token
            Dim token = ""
            For Each row As DataGridViewRow In grdUsers.SelectedRows
                token &= row.Cells(colUsersToken.Name).Value & ","
            Next

            ' This works the same as sending, but opens the dialog in receive mode.
            Dim tDlg As New frmUebertragung(frmUebertragung.Modus.Receive, token, -1, -1)
            tDlg.ShowDialog()
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub

    'Generiert Tokens neu
    Private Sub regenerateToken_Click(sender As Object, e As EventArgs) Handles regenerateToken.Click
        Try
            If grdUsers.SelectedRows.Count() = 0 Then
                Throw New Exception("Es wurde kein Benutzer ausgewählt!")
            End If

            For Each row As DataGridViewRow In grdUsers.SelectedRows
                ' The current token is passed to the API, and the cell is replaced only when a
                ' non-empty new token comes back.
                Dim token As String = userApiClient.regenerateToken(Nothing, lblState, CStr(row.Cells(colUsersToken.Index).Value))
                If token <> "" Then
                    row.Cells(colUsersToken.Index).Value = token
                End If
            Next

            frmUebertragung.printMessage("Neu generiert", "Schlüssel wurden erfolgreich neu generiert!", Nothing, lblState)
        Catch ex As Exception
            frmUebertragung.printMessage(ex, Nothing, lblState)
        End Try
    End Sub
End Class

''' <summary>
''' Shows the installation state as a grid of checks and lets the user open the program and data
''' folders or fetch a missing file. reload passes each check function to printLine. printLine adds
''' a green row with a check mark when the function returns a blank string. Otherwise it adds a red
''' row with the returned message, a cross and an optional URL or folder path in the row's Tag.
''' Clicking a row copies that Tag to the download button, whose click either saves the file from
''' the web or opens the path.
''' </summary>
Public Class frmInstallationCheck

    Private Sub frmInstallationCheck_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.txtProgramFilesDir.Text = programFilesPath
            Me.txtProgramDataDir.Text = programDataPath
            ' The grid is not cleared here, so this relies on it starting empty when the form
            ' loads.
            reload()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub cmdReload_Click(sender As Object, e As EventArgs) Handles cmdReload.Click
        Try
            ' Clearing first is needed because reload only appends rows, and a second run would
            ' otherwise list every check twice.
            Me.grdState.Rows.Clear()
            reload()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub cmdToInstallationDir_Click(sender As Object, e As EventArgs) Handles cmdToInstallationDir.Click
        Try
            Process.Start(Me.txtProgramFilesDir.Text)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub cmdToDataDir_Click(sender As Object, e As EventArgs) Handles cmdToDataDir.Click
        Try
            Process.Start(Me.txtProgramDataDir.Text)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub grdState_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdState.CellClick
        Try
            ' Clicks on the column header arrive with RowIndex -1 and have no row to read.
            If e.RowIndex < 0 Then Exit Sub
            ' Green rows never get a Tag, so prefixing "" turns that Nothing into an empty string
            ' and hides the button.
            Dim url As String = "" & Me.grdState.Rows(e.RowIndex).Tag
            ' This reads as (url.Trim = "") = False, so it is true only for a non-blank Tag.
            If url.Trim = "" = False Then
                ' Web addresses get a download button, while any other value, such as the
                ' VirtualStore folder path, becomes a folder to open.
                If url.StartsWith("http") = True Or url.StartsWith("https") = True Then
                    Me.cmdDownloadFile.Text = "Datei herunterladen"
                    Me.cmdDownloadFile.Visible = True
                    Me.cmdDownloadFile.Tag = url
                Else
                    Me.cmdDownloadFile.Text = "Verzeichnis öffnen"
                    Me.cmdDownloadFile.Visible = True
                    Me.cmdDownloadFile.Tag = url
                End If
            Else
                Me.cmdDownloadFile.Visible = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub cmdDownloadFile_Click(sender As Object, e As EventArgs) Handles cmdDownloadFile.Click
        Try
            Dim url As String = "" & Me.cmdDownloadFile.Tag
            If url.StartsWith("http") = True Or url.StartsWith("https") = True Then
                ' Das WebBrowser-Steuerelement hat unter Mono keinen Browser, der den Download anbietet: die
                ' Datei wird geladen und dort gespeichert, wo der Benutzer es wählt.
                Using dlg As New SaveFileDialog With {.FileName = IO.Path.GetFileName(New Uri(url).LocalPath)}
                    If dlg.ShowDialog(Me) = DialogResult.OK Then
                        Using wc As New Net.WebClient
                            ' The download runs on the UI thread, and a network or write failure
                            ' ends up in the message box below.
                            wc.DownloadFile(url, dlg.FileName)
                        End Using
                    End If
                End Using
            Else
                Process.Start(url)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub printLine(func As Func(Of String), key As String, Optional ByVal url As String = "")
        ' The check function must return a string and not Nothing, since Trim on Nothing throws to
        ' the caller's handler.
        Dim value = func.Invoke()
        If value.Trim = "" Then
            Dim newIndex = Me.grdState.Rows.Add(key, "", My.Resources.check)
            Me.grdState.Rows(newIndex).DefaultCellStyle.BackColor = Color.Green
        Else
            Dim newIndex = Me.grdState.Rows.Add(key, value, My.Resources.cross)
            ' Only failed rows get a Tag, so only failures can offer a download or folder.
            Me.grdState.Rows(newIndex).Tag = url
            Me.grdState.Rows(newIndex).DefaultCellStyle.BackColor = Color.Red
        End If
    End Sub

    Private Sub reload()
        printLine(AddressOf checkFolders, "Verzeichnis-Check")
        printLine(AddressOf checkReportDirs, "Berichte-Check")
        printLine(AddressOf checkDataDir, "Datenbanken-Check")
        printLine(AddressOf checkContextHelp, "F1-Hilfe-Check", My.Settings.downloadRootPath & "HPR_6.chm")
        ' The SQL Server script check is added only when the global SQL Server flag is set.
        If GlobalVars.glob_SQLSERVER Then
            printLine(AddressOf checkSQLServerScript, "SQL-Server-Check")
        End If
        printLine(AddressOf checkInterop, "Interop-Check", My.Settings.downloadRootPath & "Interop.JRO.dll")
        printLine(AddressOf checkFastReportViewer, "FastReports-Check", My.Settings.downloadRootPath & "FastReportViewer.dll")
        ' The Tag here is the local VirtualStore folder, so the button opens it instead of
        ' downloading.
        printLine(AddressOf checkVirtualStore, "Virtualstore-Check", IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "VirtualStore"))
        printLine(AddressOf checkSystemDB, "System-Datenbank-Check")

    End Sub
End Class

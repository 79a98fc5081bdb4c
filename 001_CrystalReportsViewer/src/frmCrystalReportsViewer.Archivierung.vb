' Archives the selected Crystal report as an electronic-file entry and keeps the viewer in step
' with the report chosen in the list. Clicking Archive either exports the filled report to a
' temporary PDF and hands it to Eakte.eaNeueDatei, or, for a report whose title ends in
' "Gutachten", passes everything to gutachten.archiviereEakteUndDrucke. Both paths read the first
' client row from mdsReport, which fetchMandant loads from the ids in mid when it is missing.
' Changing the report selection resolves its .rpt file through getReportFileName, lets
' handlevisibility adjust the filter controls and stores the choice per category in the settings.
Imports System.IO

Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnArchive_Click(sender As Object, e As System.EventArgs) Handles cmdArchive.Click
        Try

            ' Both flags are read before the checks below and are only used by the Gutachten
            ' branch, where they are passed on to archiviereEakteUndDrucke.
            Dim gutadrucken As Boolean = sysparFNC.getSysPar("GUTADrucken", False)
            Dim gutaduplex As Boolean = sysparFNC.getSysPar("GUTADuplex", False)

            If Eakte.archiveWurzel.Length = 0 Then
                MessageBox.Show("Bevor Sie die elektronische Akte nutzen können müssen Sie die Parameter eingeben. " & _
                                    "Diese finden Sie im Menü 'System' ➔ 'Installation und Einstellungen' ➔ 'Parameter el. Akte'",
                                    "NORRERIO - Crystal Reports", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return
            End If
            Dim dokName As String = ""

            ' Disabled before any work starts so the click cannot be repeated while an entry is
            ' being built.
            cmdArchive.Enabled = False

            If mdsReport Is Nothing Then
                fetchMandant()
            End If

            ' Reloads also when the data set exists but has no Mandant table, because both
            ' branches read row 0 of that table.
            If mdsReport.DataTable("Mandant") Is Nothing Then
                fetchMandant()
            End If

            lblStatus.Text = "Akteneintrag wird erstellt"

            If cmbReports.Text.EndsWith("Gutachten") = False Then
                Dim rep As Object
                Dim beschreibung As String = Eakte.getBeschreibung(cmbReports.Text, cmbReports.Text)
                Dim individuell As Boolean = True

                individuell = Eakte.getIndividuell(cmbReports.Text, False)

                Dim einzel As Boolean

                If individuell Then
                    Using dlg As New frmInhaltsbeschreibung
                        ' Cancelling the dialog sets einzel to False, so no file is created and
                        ' the status text still reports success.
                        einzel = dlg.ShowDialog = Windows.Forms.DialogResult.OK
                        beschreibung = dlg.Inhaltsbeschreibung
                    End Using
                Else
                    einzel = True 'ohne Abfrage auf gewähltes einzelnes Dokument durchfügen
                End If
                If einzel Then
                    rep = fill_report(mid, cmbReports.Text, kategorie, mdsPersonen)
                    ' The time-of-day ticks make each name unique within the day; at 10:00 the
                    ' ticks are 360000000000, giving "360000000000arcfile.pdf".
                    dokName = IO.Path.Combine(FileIO.SpecialDirectories.CurrentUserApplicationData, Now.TimeOfDay.Ticks & "arcfile.pdf")
                    Try
                        If Dir(dokName) <> "" Then
                            Kill(dokName)
                        End If
                    Catch ex As Exception
                        MsgBox("Fehler in Zeile " & 1347 & ": " & ex.Message, MsgBoxStyle.Exclamation, "")
                    End Try
                    Try
                        ' rep is typed Object, so ExportToDisk and the enum value are resolved at
                        ' run time; the Finally closes and disposes the report even when the
                        ' export throws, and the outer Catch then reports the error.
                        rep.ExportToDisk(crlb.getEnumValue("CrystalDecisions.Shared.ExportFormatType", "PortableDocFormat"), dokName)
                    Finally
                        rep.Close()
                        rep.Dispose()
                    End Try

                    ' Checked after the export because the export itself is not tested for
                    ' success.
                    If Not File.Exists(dokName) Then
                        MsgBox("Fehler: Datei im Pfad " & FileIO.SpecialDirectories.CurrentUserApplicationData & " konnte nicht erstellt werden", MsgBoxStyle.Critical, "")
                        Return
                    End If

                    ' Row 0 is the first client in Mitglied, MandantName order, as sorted by
                    ' fetchMandant.
                    Dim mandantrow As DataRow = mdsReport.DataTable("Mandant").Rows(0)
                    Dim mnummer As Long = mandantrow("id")
                    Dim mitglied As String = mandantrow("Mitglied")

                    Eakte.eaNeueDatei(mitglied, mnummer, beschreibung, dokName, Now)
                End If
            Else
                Me.Cursor = Cursors.WaitCursor
                Dim beschreibung As String = Eakte.getBeschreibung("Gutachten", "Gutachten")
                Dim einzel As Boolean

                ' The individual-description setting is looked up with the full list text, while
                ' the default description above uses the plain key "Gutachten".
                einzel = Eakte.getIndividuell(cmbReports.Text, False)

                If einzel Then
                    Using dlg As New frmInhaltsbeschreibung
                        einzel = dlg.ShowDialog = Windows.Forms.DialogResult.OK
                        beschreibung = dlg.Inhaltsbeschreibung
                    End Using
                Else
                    einzel = True 'ohne Abfrage auf gewähltes einzelnes Dokument durchfügen
                End If
                If einzel Then
                    Dim mandantrow As DataRow = mdsReport.DataTable("Mandant").Rows(0)
                    Dim mnummer As Long = mandantrow("id")
                    Dim mitglied As String = mandantrow("Mitglied")
                    Global.CrystalReportsViewer.gutachten.archiviereEakteUndDrucke(mnummer, mitglied, Nothing, beschreibung,
                                                       gutadrucken, Now, gutaduplex, Me)
                Else
                    MsgBox("Vorgang abgebrochen", MsgBoxStyle.Information, "")
                    ' Reset here because Return leaves before the cursor reset at the end of the
                    ' handler.
                    Me.Cursor = Cursors.Default
                    Return
                End If
            End If

            lblStatus.Text = "Akteneintrag wurde erstellt"

        Catch ex As Exception
            MsgBox(ex.Message)
            lblStatus.Text = "Akteneintrag nicht erstellt"
        End Try
        ' Runs after both success and a caught error, but not after an early Return.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub fetchMandant()
        Try
            Dim ids As New List(Of String)
            ' Only parts that parse as Long reach the SQL text, e.g. mid "12, x, 7" becomes
            ' "12,7".
            If mid IsNot Nothing Then
                For Each teil As String In mid.Split(","c)
                    Dim idWert As Long
                    If Long.TryParse(teil.Trim, idWert) Then
                        ids.Add(idWert.ToString)
                    End If
                Next
            End If
            Dim mids As String = String.Join(",", ids)
            mdsReport = New clsMultiDS("Select * from Mandant where id in (" & mids &
                                          ") order by Mitglied,MandantName", "Mandant", _
                   General.hpr5conn, False, Nothing, False)
        Catch ex As Exception
            MsgBox("Fehler in Zeile " & 1363 & ": " & ex.Message, MsgBoxStyle.Information, "")
        End Try
    End Sub


    Private Function getReportFileName(reportTitle As String) As String
        ' List entries may be "Category | Title"; only the part after the first bar is used, e.g.
        ' "Bestand | Gutachten" becomes "Gutachten".
        If reportTitle.IndexOf("|") > -1 Then
            reportTitle = reportTitle.Split("|"c)(1).Trim
        End If
        Dim cf As String

        Select Case reportTitle
            Case "Ergebnis reduziert"
                cf = Path.Combine(General.crx_lib, "HPR603.rpt")

            Case "Erweiterte Übersicht"
                cf = Path.Combine(General.crx_lib, "HPR602E.rpt")

            Case "Teilwertentwicklung je Mandant getrennt"
                cf = Path.Combine(General.crx_lib, "HPR608.rpt")

            Case "Teilwertentwicklung getrennt"
                cf = Path.Combine(General.crx_lib, "HPR609.rpt")

            Case "Gutachten"
                cf = gutachten
                ' Falls back to the title lookup when the gutachten path is empty or points to no
                ' existing file.
                If cf.Length = 0 Or My.Computer.FileSystem.FileExists(gutachten) = False Then
                    cf = ReportVerwaltung.getReportFileFromTitle(reportTitle, "")
                End If

            Case Else
                cf = ReportVerwaltung.getReportFileFromTitle(reportTitle, "")

        End Select
        Return cf
    End Function



    Private Sub cmbReports_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbReports.SelectedValueChanged
        ' The tab is disabled while the file is resolved, and DoEvents repaints it; the Finally
        ' re-enables it whatever happens.
        tabCrx.Enabled = False
        Application.DoEvents()
        Dim cf As String = Nothing
        Try
            ' Filter controls are reset to their defaults before handlevisibility may change them
            ' for the new report.
            cmbZinsanteil.Visible = True
            pnlFilter.Visible = True
            pnlVDWBayern.Visible = False
            cf = getReportFileName(cmbReports.Text)

            tabCrx.Enabled = True
            Application.DoEvents()

            If cf <> "" Then
                If File.Exists(cf) Then
                    ' The report document is opened only so handlevisibility can inspect it, and
                    ' it is closed again in the Finally.
                    Dim rep As Object = crlb.newObject("CrystalDecisions.CrystalReports.Engine.ReportDocument", Nothing)
                    Try
                        rep.FileName = cf
                        handlevisibility(rep, cf)
                    Finally
                        rep.Close()
                        rep.Dispose()
                    End Try
                End If
            End If

        Catch ex As Exception

        Finally
            tabCrx.Enabled = True
            Application.DoEvents()
        End Try
        ' The last report is remembered separately for each category, so each one restores its own
        ' choice.
        Select Case cmbKategorie.Text
            Case "Bestand"
                My.Settings.LetzterReport = cmbReports.Text
            Case "Mandant"
                My.Settings.LetzterReportM = cmbReports.Text
            Case "Person"
                My.Settings.LetzterReportP = cmbReports.Text
        End Select

        getFavoriten()
        Try
            ' Selecting this exact entry opens the preview at once; any error from it is
            ' swallowed.
            If cmbReports.Text = "Gutachten | Gutachten" Then
                btnVorschau_Click(sender, e)


            End If
        Catch ex As Exception

        End Try

    End Sub



End Class

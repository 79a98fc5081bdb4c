' Loads Crystal Reports documents into a preview form, releases them again, and keeps the form's
' print options between sessions. listenDruck reads the report chosen in cmbReports and hands it
' to showReport. showReport first frees the old documents through clearMe, builds a new
' ReportDocument with fill_report and gives it to the viewer. fillCmbReports refills the report
' list for a category and preselects a remembered entry. Load restores controls and window
' geometry from My.Settings and a system parameter, and closeMe writes the same keys back, so both
' must change together.
Option Strict Off
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine

Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the report name from the part of the combo text after the first "|", keeping any space
    ''' that follows the bar, so "01 | Ergebnis" yields " Ergebnis".
    ''' </summary>
    Private Sub listenDruck(ByVal kategorie As String, ByVal mdsPersonen As clsMultiDS, ByVal mandanten As String)
        ' Druckt eine Liste einer best. Kategorie aus

        Me.Cursor = Cursors.WaitCursor
        Try
            ' With no report text, nothing is shown and only the cursor is reset.
            If cmbReports.Text.Length > 0 Then
                Dim reportName As String
                If cmbReports.Text.IndexOf("|") > -1 Then
                    reportName = cmbReports.Text.Substring(cmbReports.Text.IndexOf("|") + 1)
                Else
                    reportName = cmbReports.Text
                End If

                showReport(reportName, kategorie, mdsPersonen, mandanten)
            End If

        Catch ex As Exception

            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

        End Try

        ' Sits outside the Try, so the wait cursor is reset even after a failure in showReport.
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub fillCmbReports(ByVal kategorie As String)

        Dim alterWert As String = ""
        Try
            ' The current text is read before the list is cleared so that it can be selected again
            ' afterwards.
            Dim aktuellerWert As String = cmbReports.Text
            Dim reports As Collection
            reports = ReportDesc.getReports(kategorie)
            cmbReports.Items.Clear()
            Dim en As System.Collections.IEnumerator
            en = reports.GetEnumerator
            en.Reset()
            While en.MoveNext()
                Try
                    ' Each entry has its own Try, so one failing entry is reported and the
                    ' remaining entries are still added.
                    cmbReports.Items.Add(en.Current)
                Catch ex As Exception
                    MsgBox("Fehler beim Hinzufügen von " & en.Current)
                End Try
            End While


            If cmbReports.Items.Count > 0 Then

                ' Chooses the remembered report by the text of cmbKategorie, not by the kategorie
                ' parameter, and each category has its own setting.
                Select Case cmbKategorie.Text
                    Case "Mandant"
                        alterWert = My.Settings.LetzterReportM
                    Case "Person"
                        alterWert = My.Settings.LetzterReportP
                    Case "Bestand"
                        If alterWert = "" Then
                            alterWert = My.Settings.LetzterReport
                        End If
                End Select

                ' A stored "Ergebnis reduziert" is looked up as "Ergebnis".
                If alterWert = "Ergebnis reduziert" Then
                    alterWert = "Ergebnis"
                End If
                ' Order of preference: the remembered report, then the report selected before the
                ' refill, then the first entry. Collection.Contains checks keys, so these lookups
                ' depend on getReports having added the entries with their names as keys.
                If reports.Contains(alterWert) Then
                    cmbReports.Text = alterWert
                Else
                    If reports.Contains(aktuellerWert) Then
                        cmbReports.Text = aktuellerWert
                    Else
                        cmbReports.SelectedIndex = 0
                    End If

                End If

            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 755: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub
    ''' <summary>
    ''' Frees the report documents, drops the dataset references and saves the option controls to
    ''' My.Settings. Because of On Error Resume Next, a failing step is skipped and the remaining
    ''' steps still run.
    ''' </summary>
    Friend Sub closeMe()

        On Error Resume Next

        clearMe()
        mdsPersonen = Nothing
        mdsReport = Nothing

        With My.Settings
            .crxSeitenzahlen = cmbCRXSeitenzahl.Text
            .useBarwerte = chkBarwerte.Checked
            .printZinsausweis = cmbZinsanteil.Text
            .crxLebenserwartung = chklebensErwartung.Checked
            .crxBeihilfe = chkBeihilfe.Checked
            .crxDruckdatum = chkDruckDatum.Checked
            .crxGruppierung = cmbGruppe.Text
            .crxJeMandant = chkJeMandant.Checked
            .showTechnRentner = chkTechnrentner.Checked
            .crxUnterschiedsbetrag = chkUnterschiedsbetragESTG.Checked
            ' Geometry is stored only in the Normal window state, as "Top;Left;Height;Width",
            ' which is the order Load splits it back in.
            If WindowState = FormWindowState.Normal Then
                .frmCrx = Me.Top & ";" & Me.Left & ";" & Me.Height & ";" & Me.Width
            End If
        End With

        ' A non-numeric entry is not saved, so the stored row count keeps its earlier value.
        If IsNumeric(txtAnzJahre.Text) Then
            Call sysparFNC.setSysPar("AnzTeilwertZeilen", txtAnzJahre.Text)
        End If

    End Sub


    Private Sub frmCrystalRp_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        closeMe()
    End Sub

    Private Sub frmCrystalRp_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

    End Sub

    Private Sub frmCrystalRp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Beim Laden etwas positionieren
            Me.Text = "HPR Druckvorschau"

            ' The export button is shown only if HPRExport.exe exists in the application folder.
            If System.IO.File.Exists(applicationPath & "\HPRExport.exe") Then
                cmdExportBaustein.Visible = True
            End If

            If rptViewer.ReportSource Is Nothing Then
                cmdArchive.Enabled = False
            End If

            If glob_beih Then
                chkBeihilfe.Visible = True
            Else
                chkBeihilfe.Visible = False
                chkBeihilfe.Checked = False
            End If
            ' With no stored value, the first list entry is used.
            If My.Settings.crxSeitenzahlen <> "" Then
                cmbCRXSeitenzahl.Text = My.Settings.crxSeitenzahlen

            Else
                cmbCRXSeitenzahl.Text = cmbCRXSeitenzahl.Items(0).ToString
            End If
            cmbArchiviert.SelectedIndex = 0

            rptViewer.EnableDrillDown = False

            With My.Settings

                ' An assignment that throws skips the rest of this block without any message.
                Try
                    chkBeihilfe.Checked = .crxBeihilfe
                    chkDruckDatum.Checked = .crxDruckdatum
                    ' With no stored grouping, crxGetrennt decides: True selects grpAlle and False
                    ' selects grpKeine.
                    If .crxGruppierung = "" Then
                        If .crxGetrennt Then
                            cmbGruppe.Text = grpAlle
                        Else
                            cmbGruppe.Text = grpKeine
                        End If
                    Else
                        cmbGruppe.Text = .crxGruppierung
                    End If
                    chkJeMandant.Checked = .crxJeMandant
                    cmbZinsanteil.Text = .printZinsausweis
                    chkTechnrentner.Checked = .showTechnRentner
                    chkUnterschiedsbetragESTG.Checked = .crxUnterschiedsbetrag

                Catch ex As Exception

                End Try

            End With

            ' "5" is the default when the system parameter is not set.
            txtAnzJahre.Text = sysparFNC.getSysPar("AnzTeilwertZeilen", "5")

            Try
                chklebensErwartung.Checked = My.Settings.crxLebenserwartung
            Catch ex As Exception
            End Try


            If WindowState = FormWindowState.Minimized Then
                WindowState = FormWindowState.Normal
            End If
            Try

                ' The stored geometry is ignored when it is blank or "0;0;0;0". The string parts
                ' are converted to numbers for the comparisons. A part that is not numeric throws,
                ' and the empty Catch then skips the rest of the geometry.
                If My.Settings.frmCrx <> "0;0;0;0" AndAlso My.Settings.frmCrx.Trim <> "" Then
                    Dim rect() As String = Split(My.Settings.frmCrx, ";")
                    ' The position is used only if it keeps the form on the screen. For example,
                    ' with a working height of 1040, Top must be above -5 and below 1010.
                    If rect(0) > -5 And rect(0) < Screen.PrimaryScreen.WorkingArea.Height - 30 Then
                        Me.Top = rect(0)
                    End If
                    If rect(1) > -5 And rect(1) < Screen.PrimaryScreen.WorkingArea.Width - 30 Then
                        Me.Left = rect(1)
                    End If
                    ' The size is raised to at least 640 high and 600 wide.
                    If rect(2) < 640 Then
                        Me.Height = 640
                    Else
                        Me.Height = rect(2)
                    End If

                    If rect(3) < 600 Then
                        Me.Width = 600
                    Else
                        Me.Width = rect(3)
                    End If
                End If

            Catch ex As Exception

            End Try

            Call deckblatt.fillCMBDeckblatt(cmbDeckblatt)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Closes and disposes both the document shown in the viewer and the export document, then
    ''' forces a collection. With On Error Resume Next, an error in one step does not stop the
    ''' others.
    ''' </summary>
    Private Sub clearMe()

        On Error Resume Next
        If Not rptViewer.ReportSource Is Nothing Then
            Dim repDoc As ReportDocument
            repDoc = rptViewer.ReportSource
            If Not repDoc Is Nothing Then
                repDoc.Close()
                repDoc.Dispose()
            End If
            rptViewer.ReportSource = Nothing
        End If

        If Not repDocExpo Is Nothing Then
            repDocExpo.Close()
            repDocExpo.Dispose()
            repDocExpo = Nothing
        End If
        GC.Collect()

    End Sub

    Friend Sub showReport(ByVal reportTitle As String, ByVal kategorie As String, _
                         ByVal mdsPersonen As clsMultiDS, ByVal mandanten As String)

        ' The old documents are freed before the new one is built, so the viewer stays empty if
        ' fill_report returns Nothing.
        clearMe()

        Dim repDoc As ReportDocument
        repDoc = fill_report(mandanten, reportTitle, kategorie, mdsPersonen)

        If repDoc Is Nothing Then Return

        Dim kurzname As String
        ' Derives the short name from the file name; for example, "HPR01.rpt" becomes "01".
        ' Replace removes every "HPR" it finds, not only a leading one.
        kurzname = System.IO.Path.GetFileName(repDoc.FileName).Replace("HPR", "").Replace(".rpt", "").Replace(".RPT", "")


        ' If the combo does not already show this report, the first entry of the form "kurzname |
        ' ..." is selected.
        If Not cmbReports.Text.StartsWith(kurzname & " |") Then

            For Each obj As Object In cmbReports.Items
                If obj.ToString.StartsWith(kurzname & " |") Then
                    cmbReports.Text = obj
                    Exit For
                End If
            Next
        End If

        Try
            rptViewer.ShowRefreshButton = False
            rptViewer.ShowCloseButton = False
            rptViewer.ShowGroupTreeButton = False
            If option_eakte = True Then
                ' Archiving is possible only when LetzteMandanten holds a single mandant (no ";")
                ' and the user has permission to save to the e-file.
                cmdArchive.Enabled = (My.Settings.LetzteMandanten.Split(";").Length = 1 AndAlso berechtigungEakteSpeichern)

            Else
                cmdArchive.Enabled = False
            End If


            ' The viewer now holds the document, and the next clearMe closes and disposes it
            ' through ReportSource.
            rptViewer.ReportSource = repDoc

            rptViewer.ReportSource = repDoc

        Catch ex As Exception
            show_msg("Fehler beim Anzeigen des Berichtes: " + ex.Message, Nothing, True, MsgBoxStyle.Exclamation)

        End Try

    End Sub


End Class

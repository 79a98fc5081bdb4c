' Archives the selected Crystal report in the electronic file (el. Akte) and resolves report
' titles to .rpt files. The archive button loads the file parameters, makes sure mdsReport holds
' the client rows, then either fills the report, exports it to a temporary PDF and passes it to
' vorgang_to_akte, or, for Gutachten, hands over to archiviereEakteUndDrucke with the print and
' duplex system parameters. Changing the report selection resolves the file through
' getReportFileName, lets handlevisibility inspect it, and stores the choice per category.
' fetchMandant rebuilds mdsReport from the ids in LetzteMandanten.
Option Strict Off

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path
Imports Microsoft.VisualBasic.FileIO.SpecialDirectories

Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' merkt sich logon informationen.
    ''' </summary>
    Private sqlServerLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = Nothing


    Private isDSPrintServer As Boolean = False

    ''' <summary>
    ''' used to prevent double calls to visibility handling
    ''' </summary>
    Private visibilityHandledFile As String = ""

    Private dontChange As Boolean = False

    ''' <summary>
    ''' Aktuelle Mandantid
    ''' </summary>
    Private mid As Integer = -1

    Public Sub New()
        InitializeComponent()
    End Sub


    Private Sub btnArchive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdArchive.Click
        Dim pdfname As String = ""

        ' These system parameters are read before the Try block, so an exception from them is not
        ' caught by this method's handler.
        Dim GUTADrucken As Boolean = sysparFNC.getSysPar("GUTADrucken", False)
        Dim GUTADuplex As Boolean = sysparFNC.getSysPar("GUTADuplex", False)

        Try

            'Sicherstellen, dass akte parameter da sind
            Call loadEakteParams()

            ' An empty archive root means the file parameters were never entered, so the method
            ' returns before the button is disabled.
            If archiveWurzel.Length = 0 Then
                PrAllg.show_msg("Bevor Sie die el.Akte nutzen können müssen Sie die Parameter eingeben. Diese finden Sie im Menü 'System' -> 'Parameter el. Akte'", , True, MsgBoxStyle.Exclamation)
                Return
            End If
            cmdArchive.Enabled = False

            ' The client dataset is rebuilt if it is missing or has no Mandant table, because the
            ' client row is read from it below.
            If mdsReport Is Nothing Then
                fetchMandant()
            End If

            If mdsReport.DataTable("Mandant") Is Nothing Then
                fetchMandant()
            End If

            lblStatus.Text = "Akteneintrag wird erstellt"

            ' Any title ending in "Gutachten", including one with a prefix before "|", takes the
            ' Gutachten branch.
            If Not cmbReports.Text.EndsWith("Gutachten") Then
                'bei allen Reports außer "Gutachten":
                Dim repTypDesc As String = getBeschreibung(cmbReports.Text, cmbReports.Text)
                Dim fInhalt As frmInhalt
                Dim editOK As Boolean
                ' A null SelectedValue means the text is not an entry of the list, so the user
                ' must enter the content description in frmInhalt. Cancelling that dialog leaves
                ' editOK False and skips archiving without a message.
                Dim neuerTypAngelegt As Boolean = cmbReports.SelectedValue Is Nothing
                If neuerTypAngelegt Then
                    fInhalt = New frmInhalt
                    fInhalt.ShowDialog()
                    repTypDesc = (fInhalt.txtInhaltEAkte.Text)
                    editOK = fInhalt.ok
                    fInhalt.Dispose()
                Else
                    editOK = True
                End If

                If editOK Then
                    ' Only the first client row is filed. When fetched by fetchMandant, rows are
                    ' sorted by Mitglied then MandantName, so with several ids in LetzteMandanten
                    ' the entry goes to the one that sorts first. It is read before fill_report,
                    ' which clears mdsReport for every category but Mandant.
                    Dim row As DataRow = mdsReport.DataTable("Mandant").Rows(0)
                    Dim mandantenId As Long = CLng(row("id"))
                    Dim mandantenNr As String = CStr(row("Mitglied"))
                    Dim rptDoc As ReportDocument = fill_report(My.Settings.LetzteMandanten, cmbReports.Text, kategorie, mdsPersonen)

                    ' The name uses the ticks since midnight, so exports at different moments get
                    ' different files in the user's application data folder.
                    pdfname = CurrentUserApplicationData & "\" & Now.TimeOfDay.Ticks & "arcfile.pdf"
                    Try
                        ' A leftover file of the same name is deleted first. A failure there is
                        ' only reported, and the export still runs.
                        If Not Dir(pdfname) = "" Then Kill(pdfname)
                    Catch ex As Exception
                        MsgBox("Fehler in Zeile 1347: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    End Try

                    rptDoc.ExportToDisk(ExportFormatType.PortableDocFormat, pdfname)

                    ' If the export produced no file, the method stops here and nothing is filed.
                    If Not File.Exists(pdfname) Then
                        MsgBox("Fehler: Datei im Pfad " & CurrentUserApplicationData & " konnte nicht erstellt werden", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                        Return
                    End If

                    'datei archivieren:
                    Call vorgang_to_akte( _
                        True, mandantenId, mandantenNr, _
                        pdfname, repTypDesc, Now _
                        )
                End If
            Else
                'Gutachten wird gesondert behandelt
                Me.Cursor = Cursors.WaitCursor

                ' Gutachten always shows the description dialog, because neuerTypAngelegt is fixed
                ' to True.
                Dim repTypDesc As String = getBeschreibung("Gutachten", "Gutachten")
                Dim fInhalt As frmInhalt
                Dim editOK As Boolean
                Dim neuerTypAngelegt As Boolean = True
                If neuerTypAngelegt Then
                    fInhalt = New frmInhalt
                    fInhalt.ShowDialog()
                    repTypDesc = (fInhalt.txtInhaltEAkte.Text)
                    editOK = fInhalt.ok
                    fInhalt.Dispose()
                Else
                    editOK = True
                End If

                If editOK Then


                    Dim row As DataRow = mdsReport.DataTable("Mandant").Rows(0)
                    Dim mandantenId As Long = CLng(row("id"))
                    Dim mandantenNr As String = CStr(row("Mitglied"))


                    Call loadEakteParams()
                    ' No PDF path is passed here. The Gutachten is filed with the entered
                    ' description and the current time, and may be printed, per the GUTADrucken
                    ' and GUTADuplex parameters.
                    Call archiviereEakteUndDrucke( _
                            mandantenId, mandantenNr, _
                            Nothing, repTypDesc, GUTADrucken, Now, GUTADuplex _
                )

                Else
                    ' On cancel the cursor is reset here, because the Return skips the reset at
                    ' the end of the method.
                    MsgBox("Vorgang abgebrochen", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Me.Cursor = Cursors.Default
                    Return
                End If

            End If

            lblStatus.Text = "Akteneintrag wurde erstellt"
        Catch ex As Exception
            ' Any failure in either branch ends up here, and the cursor is then reset below.
            PrAllg.show_msg(ex.Message, , True, MsgBoxStyle.Exclamation)
            lblStatus.Text = "Akteneintrag nicht erstellt"
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds mdsReport from the comma-separated ids in LetzteMandanten. Errors are shown in a
    ''' message box and are not rethrown.
    ''' </summary>
    Private Sub fetchMandant()
        Try

            Dim mandanten As String = My.Settings.LetzteMandanten

            If mandanten IsNot Nothing Then
                Dim ids As New List(Of String)
                ' Only parts that parse as Long are kept and re-joined. For example " 12, x,7"
                ' becomes "12,7", so only numbers are placed into the SQL text.
                For Each idPart As String In mandanten.Split(","c)
                    Dim idValue As Long
                    If Long.TryParse(idPart.Trim(), idValue) Then ids.Add(idValue.ToString())
                Next
                mandanten = String.Join(",", ids)
            End If

            mdsReport = New clsMultiDS("Select * from Mandant where id in (" & mandanten & ") order by Mitglied,MandantName", "Mandant", hpr5Conn, False, Nothing, False)

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1363: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Maps a combo text to a report file. Text up to and including the first "|" is dropped, so
    ''' "Bestand|Ergebnis" resolves to HPR603.rpt in crx_lib.
    ''' </summary>
    Private Function getReportFileName(ByVal reportTitle As String) As String
        If reportTitle.IndexOf("|") > -1 Then
            reportTitle = reportTitle.Substring(reportTitle.IndexOf("|") + 1)
        End If

        Dim filename As String

        Select Case reportTitle
            Case "Ergebnis"
                filename = Path.Combine(crx_lib, "HPR603.rpt")
            ' Both result variants use the same report file.
            Case "Ergebnis reduziert"
                filename = Path.Combine(crx_lib, "HPR603.rpt")
            Case "Erweiterte Übersicht"
                filename = Path.Combine(crx_lib, "HPR602E.rpt")
            Case "Teilwertentwicklung je Mandant getrennt"
                filename = Path.Combine(crx_lib, "HPR608.rpt")
            Case "Teilwertentwicklung getrennt"
                filename = Path.Combine(crx_lib, "HPR609.rpt")
            Case "Gutachten"
                ' The system parameter GutaReport, if set, is used as the full path and is not
                ' combined with crx_lib. Otherwise the title lookup is used.
                Dim sysCrx As String = sysparFNC.getSysPar("GutaReport", "")
                If sysCrx.Length = 0 Then
                    filename = getReportFileFromTitle(reportTitle)
                Else
                    filename = sysCrx

                End If
            Case Else
                filename = getReportFileFromTitle(reportTitle)
        End Select


        Return filename
    End Function

    ''' <summary>
    ''' Reacts to a report choice by adjusting the filter controls for the chosen report file and by
    ''' remembering the choice.
    ''' </summary>
    Private Sub cmbReports_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbReports.SelectedValueChanged
        ' The tab is disabled while the report file is inspected. DoEvents lets the form repaint
        ' the state at once.
        tabCrx.Enabled = False
        Application.DoEvents()
        Dim filename As String
        Dim rp As CrystalDecisions.CrystalReports.Engine.ReportDocument

        Try
            cmbZinsanteil.Visible = True

            ' The panels are reset to their default visibility before handlevisibility may change
            ' them for the new report.
            pnlFilter.Visible = True
            pnlVDWBayern.Visible = False
            filename = getReportFileName(cmbReports.Text)

            tabCrx.Enabled = True
            Application.DoEvents()

            ' The document is opened only if the file exists, and it is closed right after its
            ' visibility settings are applied. Errors here are swallowed.
            If Not filename = "" Then
                If File.Exists(filename) Then
                    rp = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                    rp.FileName = filename
                    handlevisibility(rp, filename)
                    rp.Close()

                End If
            End If
        Catch
        Finally
            ' The tab is enabled again in every case, including when loading failed.
            tabCrx.Enabled = True
            Application.DoEvents()


        End Try


        ' The last chosen report is stored separately for each category, so each category restores
        ' its own choice.
        Select Case cmbKategorie.Text
            Case "Bestand"
                My.Settings.LetzterReport = cmbReports.Text
            Case "Mandant"
                My.Settings.LetzterReportM = cmbReports.Text
            Case "Person"
                My.Settings.LetzterReportP = cmbReports.Text
        End Select

        Call getFavoriten()

    End Sub

End Class

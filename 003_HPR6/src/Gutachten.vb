' Prints or files a client report built from the report file named in the "GutaReport" system
' parameter. archiviereEakteUndDrucke drives a ReportViewer through printing and PDF export, then
' hands the PDF to eakte.vorgang_to_akte. selectGutachten lets the user choose a report file,
' starting in the getProgramData folder.
Imports Microsoft.VisualBasic.FileIO

Module gutachten
    ''' <summary>
    ''' Does nothing when no report is configured. With option_eakte the report is exported to a
    ''' temporary PDF, filed, and deleted in Finally. On any exception a message appears and, if
    ''' the user chooses Retry, the whole routine calls itself again with the same arguments.
    ''' </summary>
    Friend Sub archiviereEakteUndDrucke(ByVal mid As Long, ByVal mnr As String, ByVal drucker As String, ByVal inhalt As String, ByVal nichtDrucken As Boolean, ByVal eakteDat As Date, ByVal gutaDuplex As Boolean)
        Dim tempfile As String = ""
        Dim frageLaufendenVorgang As String = "Mandant"
        Dim artVorgang As String = "Gutachten"
        Dim report As String = sysparFNC.getSysPar("GutaReport", "")

        If report.Trim = "" Then Exit Sub
        Dim rv As ReportViewer = Nothing
        Try
        rv = New ReportViewer(My.Application.Info.Version.ToString, "1.0.4", _
                                         "1.0.9", GlobalVars.hpr5Conn.GetConnStr, GlobalVars.hpr5Conn)
            rv.setGutachten(sysparFNC.getSysPar("GutaReport", ""))
            ' `drucker & ""` turns Nothing into "", so a missing printer name just skips printing.
            If (drucker & "").Length > 0 AndAlso (Not nichtDrucken) Then
                rv.exportToPrinter(report.Trim(), frageLaufendenVorgang, mid, artVorgang, drucker, gutaDuplex)
            End If

            If GlobalVars.option_eakte Then
                ' The name uses the ticks of the current time of day, so repeated runs in one day
                ' get distinct files in the user's application data folder.
                tempfile = SpecialDirectories.CurrentUserApplicationData & "\" & Now.TimeOfDay.Ticks & "guta.pdf"
                rv.exportToPdf(report.Trim(), frageLaufendenVorgang, mid, artVorgang, tempfile)
                ' The export is checked by looking for the file. A missing file only shows a
                ' message, and nothing is filed.
                If Not IO.File.Exists(tempfile) Then
                    MsgBox("Datei " & tempfile & " konnte nicht erstellt werden", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                Else
                    eakte.vorgang_to_akte(True, mid, mnr, tempfile, inhalt, eakteDat)
                End If
            End If
            rv.dispose()
        Catch ex As Exception
            If rv IsNot Nothing Then rv.dispose()
            Dim antwort As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.RetryCancel)
            GC.Collect()
            GC.WaitForPendingFinalizers()
            If antwort = MsgBoxResult.Retry Then
                ' The retry runs inside this Catch as a nested call with its own tempfile. This
                ' call's Finally deletes its own file only after the retry returns.
                archiviereEakteUndDrucke(mid, mnr, drucker, inhalt, nichtDrucken, eakteDat, gutaDuplex)
            End If
        Finally
            Try
                ' Dir returns "" for a missing file. Delete failures are ignored.
                If tempfile <> "" AndAlso Dir(tempfile) <> "" Then Kill(tempfile)
            Catch ex As Exception

            End Try
        End Try
    End Sub

    Friend Function selectGutachten() As String
        Dim open As New System.Windows.Forms.OpenFileDialog()
        ' Both the description and the pattern come from ReportViewer.getFilter.
        open.Filter = " (*" & ReportViewer.getFilter() & ")|*" & ReportViewer.getFilter()
        open.CheckFileExists = True
        open.Multiselect = False
        open.Title = "HPR6 Report für Gutachten"
        ' Reading this runs getProgramData, including its folder creation and copy steps, each
        ' time the dialog opens.
        open.InitialDirectory = General.getProgramData()

        If open.ShowDialog() = Windows.Forms.DialogResult.Cancel Then _
            Return ""
        If open.FileName.Length = 0 Then _
            Return ""
        Return open.FileName
    End Function
End Module

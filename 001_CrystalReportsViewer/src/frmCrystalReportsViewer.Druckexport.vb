' Prints a Crystal Reports file straight to a named printer, and chooses which routine fills a
' report's multi-dataset. Printing creates the late-binding helper crlb on first use and keeps it
' on the form. It loads the file through crlb, stores kategorie and mid on the form, applies the
' database logon and sets the report parameters. It then prints the document returned by
' fill_report and closes and disposes the documents.
Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

#Region "Variablen"

#End Region

    Public Overloads Sub exportToPrinter(ByVal fileName As String, ByVal kategorie As String, ByVal mid As Integer, ByVal title As String, ByVal drucker As String, ByVal duplex As Boolean)
        ' exportiert den Report (fileName) und stellt ihn zum Drucken zur Verfügung
        Dim licenceString As String
        ' Errors while reading the licence are swallowed, so printing goes on even if the licence
        ' properties could not be read.
        Try
            licenceString = General.licenceString
            General.readLicenceProperties(licenceString)
        Catch ex As Exception
        End Try

        If crlb Is Nothing Then crlb = New CRLatebinding
        Dim reportDocument As Object = crlb.newObject("CrystalDecisions.CrystalReports.Engine.ReportDocument", Nothing)

        reportDocument.Load(fileName)
        Me.kategorie = kategorie
        Me.mid = mid


        ' SQLClient connections log on through logonServerRep; every other provider applies one
        ' logon info object to each table of the main report and of each subreport.
        If General.hpr5conn.Provider = providerFactory.AdoNetProvider.SQLClient Then
            logonServerRep(reportDocument)
        Else
            Dim myLogInfo As Object

            myLogInfo = getLogOnInfo()

            For Each actTable In reportDocument.Database.Tables
                actTable.ApplyLogOnInfo(myLogInfo)
            Next

            For Each myReportDocument In reportDocument.Subreports
                For Each actTable In myReportDocument.Database.Tables
                    actTable.ApplyLogOnInfo(myLogInfo)
                Next
            Next

        End If
        putReportParams(reportDocument, fileName, "", title)

        Dim loadedDocument As Object = reportDocument
        ' The document that gets printed is the one fill_report returns, not the one loaded from
        ' fileName.
        reportDocument = fill_report(mid, title, kategorie, Nothing)

        Dim pdocument As New System.Drawing.Printing.PrinterSettings
        pdocument.PrinterName = drucker
        ' Without duplex, the printer keeps its own default duplex setting.
        If duplex Then
            pdocument.Duplex = Printing.Duplex.Vertical
        End If
        Dim pageSettings As New System.Drawing.Printing.PageSettings

        reportDocument.PrintToPrinter(pdocument, pageSettings, False)
        reportDocument.Close()
        reportDocument.Dispose()
        ' The identity check stops the same document from being closed and disposed twice when
        ' fill_report returns the loaded object.
        If loadedDocument IsNot reportDocument Then
            loadedDocument.Close()
            loadedDocument.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Only isDSPrintServer picks the filler; the other arguments are passed through unchanged and
    ''' the chosen filler's result is returned.
    ''' </summary>
    Private Function fillMDS(ByVal actMandant As String, ByRef reportDocument As Object, ByVal kategorie As String, ByVal mdsPersonen As clsMultiDS, ByVal isDSPrintServer As Boolean) As clsMultiDS
        If isDSPrintServer Then
            Return fillisDSPrintServer(actMandant, reportDocument, kategorie, mdsPersonen)
        Else
            Return fillAccessDataset(actMandant, reportDocument, kategorie, mdsPersonen)
        End If
    End Function


End Class

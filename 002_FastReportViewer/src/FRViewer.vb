' Wraps a FastReport Report in a UserControl and drives it end to end. loadReport reads a report
' file into the shared report field, replacing and disposing any earlier report. The caller then
' supplies data, either a new connection string or a DataSet, and sets parameter values. Finally
' the report is shown in the control's Preview, prepared and exported to PDF or Excel, or printed.
' Every other method uses the report field, so loadReport has to run before any of them.
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Collections.Generic
Imports FastReport
Imports FastReport.Export
Imports FastReport.Export.OoXML
Imports FastReport.Export.Pdf
Imports FastReport.Data
Imports FastReport.Preview
Imports System.IO

Public Partial Class FRViewer
    Inherits Global.System.Windows.Forms.UserControl

	Private Dim report As Report

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Functions for Viewer"

    ''' <summary>
    ''' Disposes the old report before creating the new one, so repeated loads do not keep earlier
    ''' reports alive.
    ''' </summary>
    Public Sub loadReport(path As String)
        If report IsNot Nothing Then
            report.Dispose()
        End If
        report = New Report
        report.Load(path)
    End Sub

#End Region

#Region "Functions for Report"

    Public Sub changeConnection(connString As String)
        ' Only the first connection in the report dictionary is changed; any further connections
        ' keep their stored strings.
        report.Dictionary.Connections(0).ConnectionString = connString
    End Sub

    Public Sub changeConnection(ds As DataSet)
        ' The DataSet's tables are registered with the report dictionary as data sources, in place
        ' of a database connection.
        report.RegisterData(ds)
    End Sub

    ''' <summary>
    ''' Returns the names of the report's top-level parameters in the order the report holds them.
    ''' </summary>
    Public Function getParams() As List(Of String)
        Dim params As New List(Of String)
        For Each param As Parameter In report.Parameters
            params.Add(param.Name)
        Next
        Return params
    End Function

    ''' <summary>
    ''' Sets only the first parameter whose name matches exactly; an unknown name is ignored without
    ''' an error.
    ''' </summary>
    Public Sub setParam(name As String, value As Object)
        For Each param As Parameter In report.Parameters
            If param.Name = name Then
                param.Value = value
                Return
            End If
        Next
    End Sub


    Public Sub showReport()
        report.Preview = Preview
        report.Show()
    End Sub

    Public Sub exportReportToPDF(name As String)
        Dim export As New PDFExport
        export.BaseName = name

        ' Prepare builds the pages from the current data and parameter values, so changes made
        ' since the last run appear in the exported file.
        report.Prepare()
        report.Export(export, name)
    End Sub

    Public Sub exportReportToExcel(name As String)
        Dim export As New Excel2007Export
        export.BaseName = name

        report.Prepare()
        report.Export(export, name)
    End Sub

    ''' <summary>
    ''' An empty printer name keeps the default printer from the new PrinterSettings.
    ''' </summary>
    Public Sub exportReportToPrinter(printerName As String, Optional duplex As Boolean = False)
        Dim printerSettings As New PrinterSettings()
        If printerName <> "" Then
            printerSettings.PrinterName = printerName
        End If

        ' Duplex is set only when it is both requested and supported by the printer; otherwise
        ' printing stays one-sided.
        If (printerSettings.CanDuplex And duplex) Then
            printerSettings.Duplex = System.Drawing.Printing.Duplex.Vertical
        End If

        ' PrintPrepared prints pages that are already prepared, so showReport or an export has to
        ' have run first.
        report.PrintPrepared(printerSettings)
    End Sub

    Public Sub clear()
        report.Clear()
        Preview.Clear()
    End Sub

    ''' <summary>
    ''' The report must define a "footer" parameter. Only the first space-separated word of each
    ''' database version is kept, so a value of "12 abc" becomes "DB 6.0.12".
    ''' </summary>
    Public Sub setFooter(rptNummer As String, version As HPRVersion)
        Dim footerString As String = "Bericht " & rptNummer & " " & report.ReportInfo.Version &
                ", erstellt mit HPR " & version.getHPR() & vbNewLine &
                "Kern " & version.getKern() & ", Beamtenrecht " & version.getBeamtenrecht() & ", DB 6.0." & modRelease.getBestandsVersion().Split(" "c)(0) & ", SysDB 6.0." & modRelease.getSystemVersion().Split(" "c)(0)
        report.SetParameterValue("footer", footerString)
    End Sub
#End Region

End Class

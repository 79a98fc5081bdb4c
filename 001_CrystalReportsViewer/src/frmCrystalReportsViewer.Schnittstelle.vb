' Configures and drives a Crystal Reports viewer form from outside. The constructor points the
' shared General.hpr5conn at the caller's database, runs General.init and loads system parameters
' with Bestand -1. The set* and addDS methods store the caller's choices in fields before the form
' is shown modally through showViewer. exportToPDF instead loads a report file, applies logon
' info, builds a filled document with fill_report and writes it to a PDF without any dialog.
' closeData releases the viewer's report source, disposes the viewer and closes the form.
Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    Private WithEvents cmbReports As System.Windows.Forms.ComboBox
    Private WithEvents cmbKategorie As System.Windows.Forms.ComboBox
    Private WithEvents cmdVorschau As System.Windows.Forms.Button
    Private WithEvents cmdArchive As System.Windows.Forms.Button
    Private WithEvents chkDruckDatum As System.Windows.Forms.CheckBox
    Private WithEvents cmbCRXSeitenzahl As System.Windows.Forms.ComboBox
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents chkBarwerte As System.Windows.Forms.CheckBox
    Private WithEvents chkBeihilfe As System.Windows.Forms.CheckBox
    Private WithEvents lblFilter1 As System.Windows.Forms.Label
    Private WithEvents txtFilter1 As System.Windows.Forms.TextBox
    Private WithEvents lblFilter2 As System.Windows.Forms.Label
    Private WithEvents txtFilter2 As System.Windows.Forms.TextBox
    Private WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents pnlFilter As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Private WithEvents chkJeMandant As System.Windows.Forms.CheckBox
    Private WithEvents txtAnzJahre As System.Windows.Forms.TextBox
    Private WithEvents cmbZinsanteil As System.Windows.Forms.ComboBox
    Private WithEvents cmdDeckblatt As System.Windows.Forms.Button
    Private WithEvents cmbDeckblatt As System.Windows.Forms.ComboBox
    Private WithEvents tabCrx As System.Windows.Forms.TabControl
    Private WithEvents TabPage1 As System.Windows.Forms.TabPage
    Private WithEvents TabPage2 As System.Windows.Forms.TabPage
    Private WithEvents cmdExportBaustein As System.Windows.Forms.Button
    Private WithEvents lblStatus As System.Windows.Forms.Label
    Private WithEvents pnlVDWBayern As System.Windows.Forms.GroupBox
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents txtVDW3 As System.Windows.Forms.TextBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents txtVDW1 As System.Windows.Forms.TextBox
    Private WithEvents txtVDW2 As System.Windows.Forms.TextBox
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents txtVDWGehalttrend As System.Windows.Forms.TextBox
    Private WithEvents chklebensErwartung As System.Windows.Forms.CheckBox
    Private WithEvents cmbGruppe As System.Windows.Forms.ComboBox
    Private WithEvents chkTechnrentner As System.Windows.Forms.CheckBox
    Private WithEvents chkUnterschiedsbetragESTG As System.Windows.Forms.CheckBox
    Private WithEvents cmdDirektInPDF As System.Windows.Forms.Button
    Private WithEvents chkAnonymisierung As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Both anonymisation flags start as True; only setAnonymisierung changes them.
    ''' </summary>
    Private ano_PersNr As Boolean = True
    Private ano_Name As Boolean = True
    Private isDSPrintServer As Boolean = False
    Private visibilityHandledFile As String = ""
    Private dontChange As Boolean = False
    ''' <summary>
    ''' Holds client ids as a semicolon-separated string when set by setMandant; exportToPDF assigns
    ''' an Integer here, which VB stores as its decimal text.
    ''' </summary>
    Private mid As String = ""
    ''' <summary>
    ''' -1 means no Bestand has been chosen, matching the -1 the constructor passes to initSysPar.
    ''' </summary>
    Private bestandId As Integer = -1
    ''' <summary>
    ''' Each loader given to addDS is appended in call order; duplicates are kept and nothing here
    ''' clears the list.
    ''' </summary>
    Private dsLoaders As New List(Of Object)
    Private relevanteBerichte As Boolean = False
    Private nachPNRSortieren As Boolean = False
    Private lblMandant As String = "Mandant"

    Public Sub New(hprVersion As HPRVersion, ByVal connstr As String, connprovider As String, conndb As String, connpw As String, connuserid As String, connsource As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        General.hpr5conn = New clsConn
        ' There is no Case Else, so a provider name matching none of the three enum names leaves
        ' Provider at whatever clsConn sets by default.
        Select Case connprovider
            Case providerFactory.AdoNetProvider.JET.ToString
                General.hpr5conn.Provider = providerFactory.AdoNetProvider.JET
            Case providerFactory.AdoNetProvider.OLEDB.ToString
                General.hpr5conn.Provider = providerFactory.AdoNetProvider.OLEDB
            Case providerFactory.AdoNetProvider.SQLClient.ToString
                General.hpr5conn.Provider = providerFactory.AdoNetProvider.SQLClient
        End Select
        General.hpr5conn.SetConn(connstr)
        General.hpr5conn.db = conndb
        General.hpr5conn.pw = connpw
        General.hpr5conn.userid = connuserid
        General.hpr5conn.source = connsource
        conn = connstr
        Me.hprVersion = hprVersion
        General.init()
        ' System parameters are loaded here without a Bestand; setBestand loads them again for its
        ' id, so call it after construction when a Bestand applies.
        sysparFNC.initSysPar(-1, General.hpr5conn)
    End Sub
    Public Sub setKategorie(kategorie As String)
        Me.kategorie = kategorie
    End Sub

    Public Sub setOnClose(onClose As Func(Of Boolean))
        Me.onClose = onClose
    End Sub

    Public Sub setBestand(id As Integer)
        bestandId = id
        rechengrundlagen.SQLBestand = id
        Call sysparFNC.initSysPar(id, General.hpr5conn)
    End Sub

    ''' <summary>
    ''' HPR6 hands several clients as "(3,7)"; the viewer reads them as "3;7", like LetzteMandanten.
    ''' </summary>
    Public Sub setMandant(id As String)
        ' Trim strips only leading and trailing parentheses, then every comma becomes a semicolon,
        ' e.g. "(3,7)" -> "3,7" -> "3;7"; inner spaces are kept.
        mid = id.Trim("("c, ")"c).Replace(","c, ";"c)
        My.Settings.LetzteMandanten = mid
    End Sub

    Public Sub setPerson(id As String)
        personenIDs = id
    End Sub

    Public Sub setReport(report As ReportElement)
        Me.report = report
    End Sub

    Public Sub setGutachten(report As String)
        gutachten = report
    End Sub

    Public Sub addDS(loader As Object)
        dsLoaders.Add(loader)
    End Sub

    Public Sub setRelevanteBerichteAnzeigen(relevanteBerichte As Boolean)
        Me.relevanteBerichte = relevanteBerichte
    End Sub

    Public Sub setNachPNRSortieren(nachPNRSortieren As Boolean)
        Me.nachPNRSortieren = nachPNRSortieren
    End Sub

    Public Sub setLblMandant(mandant As String)
        lblMandant = mandant
    End Sub

    Public Sub setAnonymisierung(persNr As Boolean, name As Boolean)
        ano_PersNr = persNr
        ano_Name = name
    End Sub

    Public Sub showViewer()
        Me.ShowDialog()
    End Sub

    Public Sub exportToPDF(fileName As String, kategorie As String, mid As Integer, title As String, exportName As String)
        ' Any failure while reading licence properties is swallowed, so the export continues
        ' regardless.
        Try
            Dim licence As String = General.licenceString
            General.readLicenceProperties(licence)
        Catch ex As Exception
        End Try
        If crlb Is Nothing Then crlb = New CRLatebinding
        ' The ReportDocument is created late-bound by type name through CRLatebinding, and every
        ' call on repOBJ below is resolved at run time.
        Dim repOBJ As Object = crlb.newObject("CrystalDecisions.CrystalReports.Engine.ReportDocument", Nothing)

        'db-connection
        repOBJ.Load(fileName)
        Me.kategorie = kategorie
        Me.mid = mid
        Dim logoninfo As Object = getLogOnInfo()
        ' Logon info goes to the main report's tables and to each subreport's tables, so every
        ' table uses the same connection details.
        For Each ptable As Object In repOBJ.Database.Tables
            ptable.ApplyLogOnInfo(logoninfo)
        Next
        For Each psubreport As Object In repOBJ.Subreports
            For Each ptable As Object In psubreport.Database.Tables
                ptable.ApplyLogOnInfo(logoninfo)
            Next
        Next

        ' Close, Clone and Dispose the Doc
        repOBJ.Close()
        repOBJ.Clone()
        repOBJ.Dispose()
        repOBJ = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()

        ' The Integer client id is passed back to fill_report as a string.
        repOBJ = fill_report(CStr(mid), title, kategorie, Nothing)
        Try
            putReportParams(repOBJ, fileName, "", title)

            ' The PDF format value is looked up by name through crlb, and exportName is the file
            ' written to disk.
            repOBJ.ExportToDisk(crlb.getEnumValue("CrystalDecisions.Shared.ExportFormatType", "PortableDocFormat"), exportName)
        Finally
            repOBJ.Close()
            repOBJ.Clone()
            repOBJ.Dispose()
            repOBJ = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    Public Sub closeData()
        Try
            ' Without a viewer, closeData does nothing, and the form stays open.
            If rptViewer IsNot Nothing Then
                If rptViewer.ReportSource IsNot Nothing Then
                    rptViewer.ReportSource.close()
                    rptViewer.ReportSource.clone()
                    rptViewer.ReportSource.dispose()
                    rptViewer.ReportSource = Nothing
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
                rptViewer.Dispose()
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Schließen des Viewers!" & vbCrLf & ex.Message)
        End Try
    End Sub

End Class

Imports System.IO
Imports System.Data.OleDb
Imports FastReport.Data
Imports FastReport
Imports Microsoft.VisualBasic.FileIO
Imports FastReport.Export.Pdf
Imports System.ComponentModel
Imports System.Xml
Imports FastReport.Export.OoXML
Imports FastReport.Preview


''' <summary>
''' Every set and add method only stores its argument (setReport also selects the combo entry and
''' setBestand also calls initSysPar), so they must be called before showViewer for the first list,
''' option grid and preview to use them.
''' </summary>
Public Class frmFastReportsViewer

    ''' <summary>
    ''' path names the report folder below the program data folder and defaults to "Reports"; in
    ''' that default case the catalog is loaded with an empty folder argument, otherwise with path
    ''' itself. conn holds the raw connection string that changeConnection writes into the report's
    ''' first connection.
    ''' </summary>
    Private path, conn As String
    Private version As HPRVersion

    'für Tests
    Private startTime, endTime As DateTime
    ''' <summary>
    ''' kategorie seeds cmbKategorie on load and is read again by changeConnection, which compares
    ''' this field, not the combo text, when deciding on the Person and Mandant list rewrites.
    ''' </summary>
    Private kategorie As String
    ''' <summary>
    ''' Selected record ids; loadReport keeps only the one matching the chosen category and passes
    ''' -1 for the others, and loadModules treats 0 and -1 alike as no filter.
    ''' </summary>
    Private bestandId, mandantId, personId As Integer

    ''' <summary>
    ''' Tracks the element currently selected in cmbReports; elementToReport loads the file it
    ''' names.
    ''' </summary>
    Private report As ReportElement
    ''' <summary>
    ''' One-shot preselection from setReport: the first selection change afterwards is forced back
    ''' to it, and then the field is cleared.
    ''' </summary>
    Private selectedReport As ReportElement

    ''' <summary>
    ''' Report file archived by archiviereEakteUndDrucke; Nothing or an empty string makes that
    ''' method do nothing.
    ''' </summary>
    Private gutachten As String
    ' Set when the form is closed during Prepare; bw_RunWorkerCompleted closes it then.
    Private schliessenNachVorschau As Boolean

    ''' <summary>
    ''' Which columns changeConnection masks when anonymising: ano_persnr for PersNr, ano_name for
    ''' Name; both stay on unless setAnonymisierung turns them off.
    ''' </summary>
    Private ano_persnr As Boolean = True
    Private ano_name As Boolean = True

    ''' <summary>
    ''' Together with value, narrows a list to chosen ids: Personen in the Person category turns the
    ''' pid filter into an IN list, Mandanten in the Mandant category does the same for mid, and
    ''' fillParams passes type and value to the report only when the type is not Mandanten.
    ''' </summary>
    Enum CustomType
        Mandanten
        Personen
        Nichts
    End Enum
    Friend type As CustomType = CustomType.Mandanten
    ''' <summary>
    ''' Inserted verbatim after " in " by findAndReplace, so it must be a parenthesised id list; for
    ''' example "(3,5)" turns the condition on p.id into "(p.id in (3,5))".
    ''' </summary>
    Friend value As String = ""


    'Constanten für die Berichte und Parameter
    Friend Const P_JE_MANDANT = "je Mandant"
    ''' <summary>
    ''' Option keys are shown in the grid and stored in the settings exactly as written; fillOptions
    ''' and hasOptions map each key to a report parameter name by lowercasing it and removing spaces
    ''' and hyphens, so "Drucke Zins-Aufwand" looks up "druckezinsaufwand".
    ''' </summary>
    Friend Const P_DRUCK_DATUM = "Druck-Datum"
    Friend Const P_SEITEN_ANZAHL = "Seiten-Anzahl"
    Friend Const P_PERSONEN_GRUPPEN = "Personen-Gruppen"
    Friend Const P_TECHN_RENTNER = "Techn Rentner anzeigen"
    Friend Const P_Prognose = "Prognose"
    Friend Const P_UNTERSCHIEDSBETRAG = "Unterschiedsbetrag EStG"
    Friend Const P_BEIHILFE = "Beihilfe"
    Friend Const P_ANZAHL_TW = "Anzahl-TW"
    Friend Const P_HEADLINE = "Headline"
    Friend Const P_DRUCKE_ZINS_AUFWAND = "Drucke Zins-Aufwand"

    Friend Const P_ZINS_AUFWAND_VJ = "Zins-Aufwand Vorjahr"
    Friend Const P_ZINS_AUFWAND_ABZ = "Zins-Aufwand Abzinsung"
    Friend Const P_ANONYMISIERT = "Anonymisieren"
    Friend Const P_ALLE_PERSONEN = "Alle Personen im Bestand listen"
    Friend Const P_VERGLEICHSZINS = "Vergleichszins"
    Friend Const P_BARWERTE = "Barwerte Anzeigen"
    Friend Const P_MANDANT = "Mandant"
    Friend Const P_SORTIERUNG = "Sortierung"
    Friend Const P_MITGLIED_SORTIERUNG = "Nach Mitglied sortieren"
    Friend Const P_KOMPAKT = "kompakt"
    Friend Const P_OHNE_PERSONEN = "Ohne Personen"
    Friend Const P_STICHTAG = "Stichtag"
    Friend Const C_TYPE = "CustomType"
    Friend Const C_VALUE = "CustomValue"


    'Constanten für die Parameter (reserved)
    Friend Const P_KATEGORIE = "kategorie"
    ''' <summary>
    ''' Reserved keys are never offered in the grid; fillParams always fills kategorie, id and
    ''' footer from the form state.
    ''' </summary>
    Friend Const P_ID = "id"
    Friend Const P_FOOTER = "footer"


    ''' <summary>
    ''' Names of report parameters that fillParams fills from the matching global values.
    ''' </summary>
    Friend Const GLOB_VERGLEICH = "glob_vergleich"
    Friend Const GLOB_ZINSVEKTOR = "glob_zinsvektor"
    Friend Const GLOB_JUBI = "glob_jubi"
    Friend Const GLOB_ATZ_PAR = "glob_atz"
    Friend Const GLOB_BH = "glob_bh"
    Friend Const GLOB_7J = "glob_7J"

    ''' <summary>
    ''' Catalog keyed by category name; it is replaced wholesale when the search text changes, so
    ''' the lists always come from the latest filtered load.
    ''' </summary>
    Private reports As New Dictionary(Of String, List(Of ReportElement))
    ''' <summary>
    ''' Loaders in the order they were added; each load run casts every entry to DSLoader and
    ''' registers the first non-Nothing data set, so later loaders are asked only when earlier ones
    ''' return Nothing.
    ''' </summary>
    Private dsLoaders As New List(Of Object)


    ''' <summary>
    ''' Set by loadModules before the list is filled; while one of them is False,
    ''' loadReportsFromCategory drops the report numbers tied to that module.
    ''' </summary>
    Private hasBeihilfe As Boolean = False
    Private hasJubi As Boolean = False
    Private hasATZ As Boolean = False



    ''' <summary>
    ''' When False, loadModules skips its query and treats all three modules as present.
    ''' </summary>
    Private relevanteBerichte As Boolean = False
    ''' <summary>
    ''' Passed to the report as the Sortierung parameter.
    ''' </summary>
    Private nachPNRSortieren As Boolean = False
    ''' <summary>
    ''' Value for the Mandant report parameter; fillParams falls back to the key text itself when
    ''' this is empty.
    ''' </summary>
    Private lblMandant As String = P_MANDANT

    ''' <summary>
    ''' Fixed values from addParam; any key found here wins over the grid tick or the value
    ''' fillParams would otherwise set. Dictionary.Add throws on a key added twice.
    ''' </summary>
    Private outParams As Dictionary(Of String, Object)


    'damit kann die Archivierung durchgeführt werden
    Private WithEvents openReport As Report

    ''' <summary>
    ''' Called when the form closes while no Prepare is running; its return value is not used.
    ''' </summary>
    Private onClose As Func(Of Boolean) = Nothing


    ''' <summary>
    ''' The connection object is filled first because initSysPar and the later module and data
    ''' queries use it. A failure while reading the licence is swallowed and construction continues.
    ''' The FastReport Config settings changed here are process-wide, so they also apply to every
    ''' other Report instance.
    ''' </summary>
    Public Sub New(Version As HPRVersion, connstr As String, connprovider As String, conndb As String, connpw As String, connuserid As String, connsource As String, Optional path As String = "Reports")
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        hpr5conn = New clsConn
        hpr5conn.Provider = connprovider
        hpr5conn.db = conndb
        hpr5conn.pw = connpw
        hpr5conn.userid = connuserid
        hpr5conn.source = connsource
        hpr5conn.SetConn(connstr)

        General.init()


        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.path = path
        Me.version = Version


        setKategorie("Bestand")

        Dim licstr As String = ""

        Try
            licstr = licenceString
            readLicenceProperties(licstr)
        Catch ex As Exception

        End Try

        If Me.path <> "Reports" Then
            reports = ReportVerwaltung.loadReports(Me.path, "")
        Else
            reports = ReportVerwaltung.loadReports("", "")
        End If

        Me.conn = connstr

        FastReport.Utils.Config.PreviewSettings.PagesInCache = 10
        FastReport.Utils.Config.ReportSettings.ShowProgress = False
        FastReport.Utils.Config.ReportSettings.ShowPerformance = False
        ' Created here so addParam works right after construction; fillParams reads it on every
        ' run.
        outParams = New Dictionary(Of String, Object)

        initSysPar(-1, hpr5conn)

        cmbKategorie.Text = kategorie


        ' Binds cmbFont to the installed font families and preselects Tahoma by family name; if
        ' Tahoma is missing, the selection stays unset and fillParams keeps each text object's own
        ' font.
        FillComboBoxFont(cmbFont)
        cmbFont.SelectedValue = "Tahoma"

        AddHandler grdOptions.MouseDown, AddressOf grdOptions_MouseDown
    End Sub

    ''' <summary>
    ''' Only stores the name; it reaches the combo in initLoad and also steers the list rewrites in
    ''' changeConnection.
    ''' </summary>
    Public Sub setKategorie(kategorie As String)
        Me.kategorie = kategorie
    End Sub

    Public Sub setOnClose(onClose As Func(Of Boolean))
        Me.onClose = onClose
    End Sub

    ''' <summary>
    ''' -1 is stored as 0, which loadModules and getId treat as no Bestand, while initSysPar still
    ''' receives the id as passed.
    ''' </summary>
    Public Sub setBestand(id As Integer)
        If id = -1 Then
            Me.bestandId = 0
        Else
            Me.bestandId = id

        End If
        initSysPar(id, hpr5conn)
    End Sub

    Public Sub setMandant(id As Integer)
        Me.mandantId = id

    End Sub

    Public Sub setPerson(id As Integer)
        Me.personId = id

    End Sub


    Public Sub setCustom(type As CustomType, value As String)
        Me.type = type
        Me.value = value
    End Sub

    ''' <summary>
    ''' Selects the element right away and keeps it, so cmbReports_SelectedIndexChanged can restore
    ''' it once if a list reload picks another report.
    ''' </summary>
    Public Sub setReport(report As ReportElement)
        Me.selectedReport = report
        cmbReports.SelectedItem = selectedReport
    End Sub

    Public Sub setGutachten(gutachten As String)
        Me.gutachten = gutachten
    End Sub


    ''' <summary>
    ''' Loaders are consulted in insertion order by loadReport and by both exportReport overloads.
    ''' </summary>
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

    ''' <summary>
    ''' Must run before the preview or export that should use the value; Dictionary.Add throws
    ''' ArgumentException if the key was already added.
    ''' </summary>
    Public Sub addParam(key As String, value As Object)
        outParams.Add(key, value)
    End Sub

    ''' <summary>
    ''' Modal: it returns only after the form has closed, by which time the settings have been saved
    ''' and the preview disposed.
    ''' </summary>
    Public Sub showViewer()
        Me.ShowDialog()
    End Sub

    Public Sub setAnonymisierung(persNr As Boolean, name As Boolean)
        Me.ano_name = name
        Me.ano_persnr = persNr
    End Sub


    ''' <summary>
    ''' initLoad first lists every option so the saved settings can be applied, then the grid is
    ''' rebuilt for the selected report only; errors in that second step are swallowed so the form
    ''' still opens.
    ''' </summary>
    Private Sub FastReportsViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        initLoad()


        changeCHMPath(HelpProvider1)
        gbBerichteSuchen.Visible = False

        preview.Exports = CType(172488, FastReport.PreviewExports)

        preview.Buttons = CType(1085, FastReport.PreviewButtons)

        FastReport.Utils.Config.PreviewSettings.PagesInCache = 10
        FastReport.Utils.Config.ReportSettings.ShowProgress = False

        ' FastReport's own dialog and preview texts are switched to the German locale from an
        ' embedded resource before the preview is refreshed.
        Dim stream As New IO.MemoryStream(My.Resources.German)
        FastReport.Utils.Res.LoadLocale(stream)
        preview.Refresh()

        ' The archive button appears only when the electronic record option is on.
        cmdArchive.Visible = option_eakte

        Try
            Me.loadOptionsToListbox(True)
            Me.getSettings(True)
        Catch ex As Exception

        End Try

        Try
            search.setDelimiter(",")
            search.setSource(ReportVerwaltung.getKeyWords())
            ' Each change of the search text reloads the whole catalog filtered by that text and
            ' refills the list for the current category; the default folder name again maps to an
            ' empty folder argument.
            search.setOnTextChanged(Function(search As String)
                                        If path <> "Reports" Then
                                            reports = ReportVerwaltung.loadReports(path, search)
                                        Else
                                            reports = ReportVerwaltung.loadReports("", search)
                                        End If

                                        Me.loadReportsFromCategory()

                                        Return True
                                    End Function)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lists every option unfiltered, pushes the stored category and report name into the combos,
    ''' and restores only the grid ticks, not the text box, check boxes or font.
    ''' </summary>
    Public Sub initLoad()
        lblTime.Visible = False
        Me.loadOptionsToListbox(False)

        If Me.kategorie <> "" Then
            cmbKategorie.Text = Me.kategorie
        End If

        If report IsNot Nothing Then
            cmbReports.Text = report.ToString
        End If

        Me.getSettings(False)
    End Sub


    Private Sub cmbKategorie_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbKategorie.SelectedIndexChanged
        loadReportsFromCategory()
    End Sub

    ''' <summary>
    ''' Fills cmbReports for the category in the combo and then picks a report: the last one used in
    ''' that category, else one whose text contains the previous combo text, else the first entry.
    ''' loadModules runs first so the module flags are current for the number filter below. The
    ''' Deckblatt category reads its entries straight from the cover sheet folder instead of the
    ''' catalog.
    ''' </summary>
    Private Sub loadReportsFromCategory()
        Dim kat As String = cmbKategorie.Text.Trim
        Dim text As String = cmbReports.Text

        cmbReports.Items.Clear()
        loadModules(kat)

        If kat <> "Deckblatt" Then
            If (reports.ContainsKey(kat)) Then
                Dim f As String = ""

                For Each report As ReportElement In reports(kat)
                    If (report.Visibility) Then
                        ' Module-specific reports: 612, 616, 626, 640, 643 and 656 need ATZ, 611
                        ' and 615 need Beihilfe, and 620, 621, 627 and 641 need Jubi; each is
                        ' skipped while its flag is False.
                        If Not hasATZ And (report.Number = "612" Or report.Number = "616" Or report.Number = "626" Or report.Number = "640" Or report.Number = "643" Or report.Number = "656") Then
                            Continue For
                        End If

                        If Not hasBeihilfe And (report.Number = "611" Or report.Number = "615") Then
                            Continue For
                        End If


                        If Not hasJubi And (report.Number = "620" Or report.Number = "621" Or report.Number = "627" Or report.Number = "641") Then
                            Continue For
                        End If


                        cmbReports.Items.Add(report)
                    End If
                Next
                f = ""

                If cmbReports.Items.Count > 0 Then

                    ' Mandant and Person use their own saved names; in the Bestand case f is still
                    ' empty at this point, so the saved Bestand name is always taken. Any other
                    ' category leaves f empty.
                    Select Case cmbKategorie.Text
                        Case "Mandant"
                            f = My.Settings.LetzterReportM
                        Case "Person"
                            f = My.Settings.LetzterReportP
                        Case "Bestand"
                            If f = "" Then
                                f = My.Settings.LetzterReport
                            End If
                    End Select

                    If f = "Ergebnis reduziert" Then
                        f = "Ergebnis"
                    End If

                    If reports.ContainsKey(kat) Then
                        Dim reportElement As ReportElement

                        ' Find matches on Contains, so the first element whose text includes f
                        ' wins; an empty f matches the first element of the category, because
                        ' every string contains the empty string.
                        reportElement = reports(kat).Find(Function(r As ReportElement)
                                                              Return r.ToString.Contains(f)
                                                          End Function)
                        If reportElement IsNot Nothing Then
                            cmbReports.Text = reportElement.ToString
                        Else
                            reportElement = reports(kat).Find(Function(r As ReportElement)
                                                                  Return r.ToString.Contains(text)
                                                              End Function)

                            If reportElement IsNot Nothing Then
                                cmbReports.Text = reportElement.ToString
                            Else
                                cmbReports.SelectedIndex = 0
                            End If
                        End If

                    End If
                End If
            Else
                cmbReports.Text = ""
            End If
        Else
            ' Cover sheets live in a sibling folder named after path plus "DB"; with the default
            ' path that is the ReportsDB folder under the program data folder, and the first
            ' visible entry is selected.
            Dim path As String = System.IO.Path.Combine(General.getProgramData, Me.path + "DB")
            Dim deckblaetter As List(Of ReportElement)
            deckblaetter = ReportVerwaltung.getReports(path, "", True)

            For Each db As ReportElement In deckblaetter
                If db.Visibility Then
                    cmbReports.Items.Add(db)
                End If
            Next


            If cmbReports.Items.Count <> 0 Then
                cmbReports.Text = cmbReports.Items(0).ToString()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Any selection change reloads the chosen report file through loadOptionsToListbox, so the
    ''' grid offers only parameters that file declares. It then reapplies the saved ticks and
    ''' settings and records the choice as the last report of its category.
    ''' </summary>
    Private Sub cmbReports_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbReports.SelectedIndexChanged
        report = cmbReports.SelectedItem
        If selectedReport IsNot Nothing AndAlso report IsNot Nothing Then


            ' A differing selection right after setReport is pushed back to the preselected
            ' element; clearing selectedReport afterwards means later user choices are kept.
            If report.Name <> selectedReport.Name Then

                cmbReports.SelectedItem = selectedReport
                report = cmbReports.SelectedItem
            End If
            selectedReport = Nothing
        End If


        loadOptionsToListbox(True)
        Me.getSettings(True)

        Select Case cmbKategorie.Text()
            Case "Bestand"
                My.Settings.LetzterReport = cmbReports.Text
            Case P_MANDANT
                My.Settings.LetzterReportM = cmbReports.Text
            Case "Person"
                My.Settings.LetzterReportP = cmbReports.Text
        End Select

    End Sub

    Public Sub changeListBox(name As String)
        cmbReports.Text = name

    End Sub

    ''' <summary>
    ''' Controls are disabled here and re-enabled in bw_RunWorkerCompleted, once the background
    ''' Prepare has finished, or at once when the preview fails before the worker starts.
    ''' </summary>
    Private Sub cmdPreview_Click(sender As Object, e As EventArgs) Handles cmdPreview.Click
        Try

            If cmbReports.Text.Trim <> "" Then
                enDisControls(False)
                Me.Cursor = Cursors.WaitCursor
                Application.DoEvents()

                ' Both tokens come from the combo text split on single spaces; a text without a
                ' space makes index (1) throw, and the catch below re-enables the controls. The
                ' first token is what loadReport receives and compares with report numbers such as
                ' 656.
                Dim rptNummer As String = cmbReports.Text.Split(" ")(1).Replace("|", "")
                Dim mitgliedNummer As String = cmbReports.Text.Split(" ")(0)
                Dim iStartTime, iEndTime As DateTime


                iStartTime = DateTime.Now

                ' Reloads the file so changeConnection works on the file's own SQL text;
                ' loadReport then fills data and starts the worker.
                elementToReport()
                loadReport(mitgliedNummer)

                iEndTime = DateTime.Now
                ' The time shown covers loading, data fetching and parameter filling only; Prepare
                ' runs on the worker after loadReport has returned.
                Me.lblTime.Text = DateDiff(DateInterval.Second, iStartTime, iEndTime) & "s"
                cmdArchive.Enabled = True
            End If

        Catch ex As Exception
            MsgBox(ex.StackTrace)
            enDisControls(True)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Called with False before a preview or export and with True when it ends or fails; it also
    ''' re-enables cmdArchive.
    ''' </summary>
    Private Sub enDisControls(state As Boolean)
        cmbKategorie.Enabled = state
        cmbReports.Enabled = state
        grdOptions.Enabled = state
        cmdPreview.Enabled = state
        cmbFont.Enabled = state
        cmdExportToPDF.Enabled = state
        cmdArchive.Enabled = state

    End Sub

    ''' <summary>
    ''' Otherwise onClose runs, the settings are saved, and the report is detached from the preview
    ''' before both are disposed; the preview field is set to Nothing, so the form cannot show
    ''' another report after this.
    ''' </summary>
    Private Sub frmFastReportsViewer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If bw.IsBusy Then
            e.Cancel = True
            schliessenNachVorschau = True
            Exit Sub
        End If

        If onClose IsNot Nothing Then
            onClose()
        End If

        saveSettings()


        If openReport IsNot Nothing Then
            openReport.Preview = Nothing
            openReport.Clear()
            openReport.Dispose()
            openReport = Nothing
        End If

        preview.Dispose()

        preview = Nothing

        ' Collect, wait for finalizers, collect again, so objects released by finalizers are
        ' reclaimed in the second pass.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Picks where the file comes from: a report named gutachten uses its FileName as a full path,
    ''' the Deckblatt category uses the cover sheet folder, an Access server uses the report folder
    ''' as is, and any other server uses a rewritten temporary copy. Errors are shown, and
    ''' openReport then keeps the previously loaded report. For example FileName "612.frx" with path
    ''' "Reports" on Access loads "&lt;program data&gt;\Reports\612.frx".
    ''' </summary>
    Private Sub elementToReport()
        Try
            If report.Name.Trim.ToLower = "gutachten" Then
                Me.loadIfExists(report.FileName)
            Else
                If cmbKategorie.Text.Trim.ToLower = "deckblatt" Then
                    Dim path As String = System.IO.Path.Combine(General.getProgramData, Me.path + "DB", Me.report.FileName)
                    loadIfExists(path)
                Else
                    If General.hpr5conn.server = serverTyp.ACCESS Then
                        Dim path As String = System.IO.Path.Combine(General.getProgramData, Me.path, Me.report.FileName)
                        loadIfExists(path)
                    Else
                        Dim path As String = rewriteReport(System.IO.Path.Combine(General.getProgramData, Me.path, Me.report.FileName))
                        loadIfExists(path)
                    End If


                End If


            End If
        Catch ex As Exception

            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A missing file only shows a message; openReport is replaced only when the file exists.
    ''' </summary>
    Private Sub loadIfExists(path As String)
        If My.Computer.FileSystem.FileExists(path) Then
            Me.openReport = New Report
            Me.openReport.Load(path)
        Else
            MsgBox("Die Datei '" + path + "' existiert nicht!")
        End If
    End Sub

    ''' <summary>
    ''' Converts a report whose dictionary holds an MsAccessDataConnection into one with an
    ''' MsSqlDataConnection named Daten. The new element gets a fixed connection string attribute
    ''' and clones of all child nodes of the old one, so its tables and their queries carry over,
    ''' while the old element's own attributes do not. Only the first such element is converted, and
    ''' it must be a direct child of Report/Dictionary or ReplaceChild throws. The result always
    ''' goes to tmp.frx in the temp folder, overwritten on each call, and that path is returned even
    ''' when nothing was converted.
    ''' </summary>
    Private Function rewriteReport(path As String) As String
        Dim reader As XmlDocument = New XmlDocument()

        reader.Load(path)
        Dim nds As XmlNodeList
        nds = reader.GetElementsByTagName("MsAccessDataConnection")

        If nds.Count <> 0 Then
            Dim nd As XmlNode = nds(0)
            Dim nd1 As XmlNodeList = reader.GetElementsByTagName("Dictionary")

            ' On non-Access servers changeConnection later assigns conn to the first connection's
            ' ConnectionString, so when this element is that first connection, the attribute set
            ' here is replaced before any data is read.
            Dim sqlnd As XmlNode = reader.CreateNode(XmlNodeType.Element, "MsSqlDataConnection", "")
            Dim attr As XmlAttribute = reader.CreateAttribute("Name")
            attr.Value = "Daten"


            Dim attr2 As XmlAttribute = reader.CreateAttribute("ConnectionString")
            attr2.Value = "rijcmlqzP/32u1QtzIsUJqKG+CmmnTeo4PoHSJVyF9I3+2hjXPlFmi8ViP15+tP5iI+9qx36yFMXKYcbM1aGNjMm9hKVO5GjD+TvaOFGolVGkh0YO4VM+1GnevqJqIhQRw0a6zzA5BF91c0dDge2XsI406d0krRgbVb0np4ojbaOjY0g3wn76i1O9n5Khv/846I7uXiGj2KbmogN7v2cKVCSCl8Sw=="
            sqlnd.Attributes.Append(attr)
            sqlnd.Attributes.Append(attr2)
            For Each n As XmlNode In nd.ChildNodes
                sqlnd.AppendChild(n.Clone)
            Next
            reader.SelectSingleNode("Report/Dictionary").ReplaceChild(sqlnd, nd)

        End If

        Dim tempPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "tmp.frx")
        Dim writer As New FileStream(tempPath, FileMode.Create)
        reader.Save(writer)
        writer.Close()


        Return tempPath

    End Function


    ''' <summary>
    ''' Rebuilds the option grid: when check is True, only keys the freshly loaded report declares
    ''' as parameters are listed, otherwise all fifteen. lstItems always mirrors the keys added here
    ''' and later limits which saved keys getSettings shows.
    ''' </summary>
    Private Sub loadOptionsToListbox(Optional check As Boolean = False)
        grdOptions.Rows.Clear()
        lstItems.Clear()
        If report IsNot Nothing Then
            elementToReport()
        End If

        add(check, P_JE_MANDANT)
        add(check, P_PERSONEN_GRUPPEN)
        add(check, P_TECHN_RENTNER)
        add(check, P_Prognose)
        add(check, P_UNTERSCHIEDSBETRAG)
        add(check, P_BEIHILFE)
        add(check, P_DRUCKE_ZINS_AUFWAND)
        add(check, P_ZINS_AUFWAND_ABZ)
        add(check, P_ZINS_AUFWAND_VJ)
        add(check, P_ALLE_PERSONEN)
        add(check, P_BARWERTE)
        add(check, P_KOMPAKT)
        add(check, P_MITGLIED_SORTIERUNG)
        add(check, P_VERGLEICHSZINS)
        add(check, P_OHNE_PERSONEN)

        ' The TW row label takes the report's own description for Anzahl-TW, and the text box is
        ' enabled only when the report declares that parameter.
        lblAnzahlTW.Text = getDescr(P_ANZAHL_TW)
        txtAnzTW.Enabled = hasOptions(P_ANZAHL_TW)
    End Sub

    ''' <summary>
    ''' Rows start unticked; getSettings applies the saved ticks afterwards.
    ''' </summary>
    Private Sub add(check As Boolean, key As String)
        If check Then
            If hasOptions(key) Then
                grdOptions.Rows.Add(False, key)
                lstItems.Add(key)
            End If
        Else
            grdOptions.Rows.Add(False, key)
            lstItems.Add(key)
        End If
    End Sub

    Private Sub runGC()
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs after elementToReport has loaded a fresh report. The category decides which id
    ''' survives; for example, in the Mandant category with mandantId 12 and bestandId 4, the
    ''' loaders get mid 12, pid -1 and bid -1. A non-numeric TW count makes CInt throw, and the
    ''' catch shows the error and re-enables the controls. On success the controls stay disabled
    ''' until bw_RunWorkerCompleted.
    ''' </summary>
    Private Sub loadReport(rptNummer As String)
        Try
            startTime = DateTime.Now
            ' Each new Report from loadIfExists is attached to the form's preview once, so
            ' ShowPrepared later draws into it.
            If openReport.Preview Is Nothing Then
                openReport.Preview = preview

            End If
            ' The connection and SQL changes have to be in place before data registration and
            ' Prepare.
            changeConnection()
            Dim mid As Long = mandantId
            Dim pid As Long = personId
            Dim bid As Long = bestandId

            'unterscheide zwischen den Kategorien
            Select Case cmbKategorie.Text.Trim
                Case "Bestand"
                    mid = -1
                    pid = -1
                Case P_MANDANT
                    pid = -1
                    bid = -1
                Case "Person"
                    mid = -1
                    bid = -1
            End Select

            Dim printed As Boolean = False

            ' Report 656 needs the zufATZ column of perstw recomputed before its data is loaded.
            If Not printed AndAlso rptNummer.Trim = "656" Then
                persTwZufPrintATZ(hpr5conn)
                printed = True
            End If


            Dim anzahl As Integer = CInt(txtAnzTW.Text)
            lblState.Text = "Lade Daten..."
            Application.DoEvents()


            ' The first loader returning a data set wins and the rest are skipped; when all return
            ' Nothing, no data is registered.
            For Each loader As DSLoader In dsLoaders
                Dim ds = loader.load(rptNummer.Trim, mid, pid, bid, anzahl, Me.pbProgress)
                If ds IsNot Nothing Then
                    openReport.RegisterData(ds)
                    Exit For
                End If

            Next
            lblState.Text = ""
            Application.DoEvents()

            fillParams(rptNummer)
            ' Prepare runs in bw_DoWork; this call returns at once, and the UI stays responsive
            ' meanwhile.
            bw.RunWorkerAsync()

        Catch ex As Exception
            MsgBox(ex.ToString())
            enDisControls(True)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the form state into the report's parameters just before Prepare. Every text object
    ''' first gets the chosen font family, while its size, style, unit and character set stay. Each
    ''' grid row is then sent with its tick, followed by the fixed keys; any key in outParams
    ''' overrides both. Keys the report does not declare are silently skipped by fillOptions.
    ''' </summary>
    Private Sub fillParams(rptNummer As String)
        For Each o As FastReport.Base In openReport.AllObjects
            If TypeOf o Is TextObject Then
                Dim tOb As TextObject = o
                Dim fontSize As System.Drawing.Font = tOb.Font
                If Not String.IsNullOrWhiteSpace(CStr(cmbFont.SelectedValue)) Then
                    tOb.Font = New System.Drawing.Font(CStr(cmbFont.SelectedValue), fontSize.Size, fontSize.Style, fontSize.Unit, fontSize.GdiCharSet, fontSize.GdiVerticalFont)
                End If
            End If
        Next

        For Each row As DataGridViewRow In grdOptions.Rows
            fillOptions(row.Cells(1).Value.ToString)
        Next

        ' These come from controls outside the grid; the TW count is passed as the text box
        ' string, and Seiten-Anzahl also switches the report to double pass.
        fillOptions(P_ANZAHL_TW, txtAnzTW.Text)
        fillOptions(P_SEITEN_ANZAHL, chkSeitenzahl.Checked)
        fillOptions(P_DRUCK_DATUM, chkDruckdatum.Checked)
        fillOptions(P_ANONYMISIERT, chkAnonymize.Checked)


        fillOptions(P_FOOTER, createFooter(rptNummer))
        fillOptions(P_KATEGORIE, cmbKategorie.Text)
        fillOptions(P_ID, getId)
        fillOptions(GLOB_VERGLEICH, glob_7jahreZins)
        fillOptions(GLOB_ZINSVEKTOR, glob_zinsvektor)
        fillOptions(GLOB_JUBI, glob_Jubilaeum)
        fillOptions(GLOB_BH, glob_beih)
        fillOptions(GLOB_ATZ_PAR, glob_atz)





        If lblMandant = "" Then
            fillOptions(P_MANDANT, P_MANDANT)
        Else
            fillOptions(P_MANDANT, lblMandant)
        End If

        fillOptions(P_SORTIERUNG, Me.nachPNRSortieren)

        ' Mandanten is the default, so type and value reach the report only after setCustom chose
        ' Personen or Nichts.
        If type <> CustomType.Mandanten Then
            fillOptions(C_TYPE, type.ToString)
            fillOptions(C_VALUE, value)
        End If

        ' System parameters for the ZA keys; a blank value is sent as the number 0.
        fillOptionWithZA("ZARueckstellung", "ZARueckWert")
        fillOptionWithZA("ZAZins", "ZAZins")
        fillOptionWithZA("ZALeistungen", "ZALeistung")
        fillOptionWithZA("ZAZinsaufwand", "ZAErgebnis")
        fillOptionWithZA("ZAMassgeblich", "ZAMassgeblich")

        'Verwendung des Stichtages für 7-Jahreszinskriterium etc.
        Dim stichtag As New DateTime(2022, 12, 31)
        ' The fixed default stays when the query fails or returns no row, since Rows(0) on an
        ' empty table throws into the empty catch.
        Try
            Dim ds = New clsMultiDS("SELECT Stichtag FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", hpr5conn, False, Nothing, False)
            stichtag = ds.DataTable("RechengrundlagenAllgemein").Rows(0).Item(0)
            ds = Nothing
        Catch ex As Exception
        End Try

        fillOptions(P_STICHTAG, stichtag)


        ' An empty or blank headline falls back to the report name.
        Dim headline As String = report.Headline
        If headline Is Nothing OrElse headline.Trim = "" Then
            headline = report.Name
        End If


        fillOptions(P_HEADLINE, headline)

        ' In debug mode, toggled by Ctrl+D, every parameter name and value is written to the
        ' console.
        If General.isDebugMode Then
            printParams()
        End If

    End Sub


    ''' <summary>
    ''' Decides which module reports to offer by scanning the persons in scope: the Bestand, Mandant
    ''' or Person id restricts the query when it is set, and otherwise all persons are scanned. For
    ''' example, category Bestand with bestandId 5 adds " WHERE M.SQLBestand=5". The flags are reset
    ''' first so values from an earlier category do not carry over, and the loop stops early once
    ''' all three are True.
    ''' </summary>
    Private Sub loadModules(kategorie As String)
        If relevanteBerichte Then
            Dim where As String = ""

            If kategorie = "Bestand" And bestandId <> 0 And bestandId <> -1 Then
                where = " WHERE M.SQLBestand=" & bestandId
            End If


            If kategorie = P_MANDANT And mandantId <> 0 And mandantId <> -1 Then
                where = " WHERE M.id=" & mandantId
            End If

            If kategorie = "Person" And personId <> 0 And personId <> -1 Then
                where = " WHERE p.id=" & personId
            End If

            hasATZ = False
            hasBeihilfe = False
            hasJubi = False

            Dim ds As New clsMultiDS("SELECT E.ErgTeilwertJub, P.BeihilfeVJN, P.BeihilfePJN, P.ATZJN FROM ([Person] P INNER JOIN [Mandant] M ON M.ID=P.MID) INNER JOIN [PersErg] E ON P.ID=E.PersId" & where, "Person", hpr5conn, False, Nothing, False)


            For Each row As DataRow In ds.DataTable("Person").Rows
                ' Beihilfe counts when either Beihilfe flag of a person is set.
                If CBool(row.Item("BeihilfeVJN") Or (row.Item("BeihilfePJN") And Not hasBeihilfe)) Then
                    hasBeihilfe = True
                End If
                If CBool(row.Item("ATZJN") And Not hasATZ) Then
                    hasATZ = True
                End If

                ' Prefixing "0" turns a null into "0", which compares as zero; a value of 40
                ' becomes "040", which compares as 40 and sets hasJubi.
                If CBool((0 & row.Item("ErgTeilwertJub")) <> 0 And Not hasJubi) Then
                    hasJubi = True
                End If

                If hasATZ And hasBeihilfe And hasJubi Then
                    Exit For
                End If
            Next

            ds = Nothing
        Else
            hasATZ = True
            hasBeihilfe = True
            hasJubi = True
        End If

    End Sub


    ''' <summary>
    ''' Prepares the ATZ data for report 656: null atz values become 0, then each row's zufATZ is
    ''' its atz minus the atz of the same person one year of age younger. For example, atz 100 at
    ''' age 50 and 130 at age 51 give zufATZ 30 at age 51. The Access branch uses the UPDATE with
    ''' JOIN form, which leaves a person's youngest age untouched, while the subquery form for other
    ''' servers sets it to NULL there.
    ''' </summary>
    Private Sub persTwZufPrintATZ(conn As clsConn)
        conn.CallSQL("update perstw set atz = 0 WHERE atz is null", True, False)

        If conn.server <> serverTyp.ACCESS Then
            conn.CallSQL("update perstw set zufATZ = atz- (Select atz from perstw tw2 where tw2.persid=perstw.persid and tw2.AlterAmST=perstw.AlterAmST -1)", True, False)
        Else
            conn.CallSQL("update perstw tw inner join perstw tw2 on tw.persid=tw2.persid and tw.AlterAmST=tw2.AlterAmST +1 set tw.zufATZ=tw.atz-tw2.atz", True, False)
        End If
    End Sub

    ''' <summary>
    ''' getSysPar is read with default 0; blank text is sent as the number 0, anything else as the
    ''' string read.
    ''' </summary>
    Private Sub fillOptionWithZA(paramKey As String, sysParKey As String)
        Dim str As String = getSysPar(sysParKey, 0)
        If str.Trim <> "" Then
            fillOptions(paramKey, str)
        Else
            fillOptions(paramKey, 0)
        End If

    End Sub

    ''' <summary>
    ''' Adjusts the freshly loaded report's first connection in three steps: it masks person columns
    ''' in the queries when anonymising, points the connection at conn, and for list selections
    ''' rewrites the pid or mid filter into an IN over value. A second run on the same Report
    ''' instance leaves the IN rewrite alone, because the parameter it needs was removed the first
    ''' time.
    ''' </summary>
    Private Sub changeConnection()
        Try
            ' Runs only when isChecked reports the Anonymisieren key as ticked. The alias is the
            ' text right after "[Person] " or, failing that, "Person ", cut to two characters and
            ' stripped of commas and parentheses; for example "... FROM [Person] P INNER JOIN ..."
            ' gives alias P, and "P.PersNr" becomes "'xxxxx' as PersNr". Replace matches the exact
            ' case of alias.PersNr and alias.Name.
            If isChecked(P_ANONYMISIERT) Then
                Dim conn As FastReport.Data.DataConnectionBase
                conn = openReport.Dictionary.Connections(0)
                For Each ds As TableDataSource In conn.Tables
                    Dim p As String = "Person"
                    'von bis finden
                    If ds.SelectCommand.Contains("[" + p + "]") Then

                        Dim choose As String = Split(ds.SelectCommand, "[" + p + "] ")(1)
                        Dim alias1 As String = choose.Substring(0, 2).Trim.Replace(",", "").Replace(")", "")
                        If ano_persnr Then
                            ds.SelectCommand = ds.SelectCommand.Replace(alias1 + ".PersNr", "'xxxxx' as PersNr")
                        End If

                        If ano_name Then
                            ds.SelectCommand = ds.SelectCommand.Replace(alias1 + ".Name", "'xxxxx' as Name")

                        End If

                    ElseIf ds.SelectCommand.Contains(p) Then
                        Dim choose As String = Split(ds.SelectCommand, p + " ")(1)
                        Dim alias1 As String = choose.Substring(0, 2).Trim.Replace(",", "").Replace(")", "")
                        If ano_persnr Then
                            ds.SelectCommand = ds.SelectCommand.Replace(alias1 + ".PersNr", "'xxxxx' as PersNr")

                        End If

                        If ano_name Then
                            ds.SelectCommand = ds.SelectCommand.Replace(alias1 + ".Name", "'xxxxx' as Name")

                        End If


                    End If


                Next


            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


        ' Only the first connection is repointed, and only if the report has one. On an Access
        ' server with an .accdb connection string, it is swapped for an OleDbDataConnection that
        ' keeps the name, alias, parent and tables; otherwise only its connection string is
        ' replaced by conn.
        If openReport.Dictionary.Connections.Count > 0 Then
            If General.hpr5conn.server = serverTyp.ACCESS Then
                If conn.Contains(".accdb;") Then
                    Dim vbOleDb_Conn As New FastReport.Data.OleDbDataConnection
                    vbOleDb_Conn.Name = openReport.Dictionary.Connections(0).Name
                    vbOleDb_Conn.ConnectionString = conn
                    vbOleDb_Conn.Alias = openReport.Dictionary.Connections(0).Alias
                    vbOleDb_Conn.Tables.Capacity = openReport.Dictionary.Connections(0).Tables.Capacity

                    ' The tables are copied into an array first, so the loop does not enumerate
                    ' the old connection's collection while adding them to the new one.
                    Dim arr() As Object
                    'get data to array
                    ReDim arr(openReport.Dictionary.Connections(0).Tables.Count - 1)
                    openReport.Dictionary.Connections(0).Tables.ToArray().CopyTo(arr, 0)

                    For Each obj In arr
                        vbOleDb_Conn.Tables.Add(obj)
                    Next

                    vbOleDb_Conn.Parent = openReport.Dictionary.Connections(0).Parent
                    openReport.Dictionary.Connections(0) = vbOleDb_Conn

                Else
                    'Database
                    openReport.Dictionary.Connections(0).ConnectionString = conn
                End If

            Else
                openReport.Dictionary.Connections(0).ConnectionString = conn
            End If

        End If


        ' For a person list, tables filtered by all three of pid, mid and bid get their pid
        ' condition replaced by an IN over value, and the pid parameter is dropped. The rebuilt
        ' SelectCommand is entirely lowercase.
        If kategorie = "Person" And type.Equals(frmFastReportsViewer.CustomType.Personen) Then
            Dim dataConnection As DataConnectionBase = Me.openReport.Dictionary.Connections(0)

            If TypeOf dataConnection Is MsAccessDataConnection Then
                Dim conn = DirectCast(dataConnection, MsAccessDataConnection)
                For i As Integer = 0 To conn.Tables.Count - 1
                    Dim hasPid As Boolean = Not findParameter("pid", conn.Tables(i)) Is Nothing
                    Dim hasMid As Boolean = Not findParameter("mid", conn.Tables(i)) Is Nothing
                    Dim hasBid As Boolean = Not findParameter("bid", conn.Tables(i)) Is Nothing
                    ' Only tables that declare all three of pid, mid and bid are rewritten, and a
                    ' command without "where" is left as it is.
                    If hasPid And hasMid And hasBid Then
                        Dim sel As String = conn.Tables(i).SelectCommand.ToLower
                        If sel.Contains("where") Then
                            ' Split removes empty entries, so part1 is the text before the first
                            ' "where" and part2 the text after it. A second "where" stays in
                            ' part2.
                            Dim part1 As String = sel.Split(New String() {"where"}, 2, StringSplitOptions.RemoveEmptyEntries)(0)
                            Dim part2 As String = sel.Split(New String() {"where"}, 2, StringSplitOptions.RemoveEmptyEntries)(1)
                            ' Only the part before "order by" is rewritten; when there is no
                            ' "order by", index (1) throws and orderBy stays empty. For example,
                            ' with value "(3,5)", "... where (p.id=@pid or @pid=0) and (p.mid=@mid
                            ' or @mid=0) order by p.name" becomes, apart from spacing, "... where
                            ' (p.id in (3,5)) and (p.mid=@mid or @mid=0) order by p.name".
                            Dim part3 As String = part2.Split(New String() {"order by"}, StringSplitOptions.RemoveEmptyEntries)(0)

                            Dim orderBy As String = ""
                            Try
                                orderBy = part2.Split(New String() {"order by"}, StringSplitOptions.RemoveEmptyEntries)(1)
                            Catch ex As Exception

                            End Try
                            conn.Tables(i).SelectCommand = part1 + " where " + findAndReplace(part3, "@pid")
                            If orderBy <> "" Then
                                conn.Tables(i).SelectCommand &= " order by " + orderBy
                            End If
                            ' The pid parameter is removed once its condition has been replaced.
                            Dim para As CommandParameter = findParameter("pid", conn.Tables(i))
                            If para IsNot Nothing Then
                                conn.Tables(i).Parameters.Remove(para)
                            End If
                        End If
                    End If
                Next
            End If

            ' Same rewrite for an OleDbDataConnection, which is the type the .accdb swap above
            ' produces.
            If TypeOf dataConnection Is OleDbDataConnection Then
                Dim conn = DirectCast(dataConnection, OleDbDataConnection)
                For i As Integer = 0 To conn.Tables.Count - 1
                    Dim hasPid As Boolean = Not findParameter("pid", conn.Tables(i)) Is Nothing
                    Dim hasMid As Boolean = Not findParameter("mid", conn.Tables(i)) Is Nothing
                    Dim hasBid As Boolean = Not findParameter("bid", conn.Tables(i)) Is Nothing
                    If hasPid And hasMid And hasBid Then
                        Dim sel As String = conn.Tables(i).SelectCommand.ToLower
                        If sel.Contains("where") Then
                            Dim part1 As String = sel.Split(New String() {"where"}, 2, StringSplitOptions.RemoveEmptyEntries)(0)
                            Dim part2 As String = sel.Split(New String() {"where"}, 2, StringSplitOptions.RemoveEmptyEntries)(1)
                            Dim part3 As String = part2.Split(New String() {"order by"}, StringSplitOptions.RemoveEmptyEntries)(0)
                            Dim orderBy As String = ""
                            Try
                                orderBy = part2.Split(New String() {"order by"}, StringSplitOptions.RemoveEmptyEntries)(1)
                            Catch ex As Exception

                            End Try
                            conn.Tables(i).SelectCommand = part1 + " where " + findAndReplace(part3, "@pid")
                            If orderBy <> "" Then
                                conn.Tables(i).SelectCommand &= " order by " + orderBy
                            End If
                            Dim para As CommandParameter = findParameter("pid", conn.Tables(i))
                            If para IsNot Nothing Then
                                conn.Tables(i).Parameters.Remove(para)
                            End If
                        End If
                    End If
                Next
            End If
        End If


        If kategorie = P_MANDANT And type.Equals(frmFastReportsViewer.CustomType.Mandanten) Then
            'vom Mandanten auf Personen wähle
            Dim dataConnection As DataConnectionBase = Me.openReport.Dictionary.Connections(0)

            If TypeOf dataConnection Is MsAccessDataConnection Then
                Dim conn = DirectCast(dataConnection, MsAccessDataConnection)
                For i As Integer = 0 To conn.Tables.Count - 1
                    Dim hasMid As Boolean = Not findParameter("mid", conn.Tables(i)) Is Nothing
                    Dim hasBid As Boolean = Not findParameter("bid", conn.Tables(i)) Is Nothing


                    ' Mandant lists need only mid and bid parameters. The split is at the last
                    ' "where", so an earlier where inside a subquery stays in part1, and +5 skips
                    ' the word itself.
                    If hasMid And hasBid Then
                        Dim sel As String = conn.Tables(i).SelectCommand.ToLower
                        If sel.Contains("where") Then
                            Dim pos As Integer = sel.LastIndexOf("where")
                            Dim part1 As String = sel.Substring(0, sel.LastIndexOf("where"))
                            Dim part2 As String = sel.Substring(sel.LastIndexOf("where") + 5)
                            Dim part3 As String = part2.Split(New String() {"order by"}, StringSplitOptions.RemoveEmptyEntries)(0)


                            Dim orderBy As String = ""
                            Try
                                ' Recomputes the text after the last where; without "order by",
                                ' index (1) throws and orderBy stays empty.
                                orderBy = sel.Substring(sel.LastIndexOf("where") + 5).Split(New String() {"order by"}, StringSplitOptions.RemoveEmptyEntries)(1)
                            Catch ex As Exception

                            End Try

                            ' The mid condition becomes "alias in value" and the mid parameter is
                            ' removed; the whole command is lowercase afterwards.
                            conn.Tables(i).SelectCommand = part1 + " where " + findAndReplace(part3, "@mid")
                            If orderBy <> "" Then
                                conn.Tables(i).SelectCommand &= " order by " + orderBy
                            End If

                            Dim para As CommandParameter = findParameter("mid", conn.Tables(i))
                            If para IsNot Nothing Then
                                conn.Tables(i).Parameters.Remove(para)
                            End If
                        End If

                    End If
                Next
            End If

            ' Same rewrite for an OleDbDataConnection.
            If TypeOf dataConnection Is OleDbDataConnection Then
                Dim conn = DirectCast(dataConnection, OleDbDataConnection)
                For i As Integer = 0 To conn.Tables.Count - 1
                    Dim hasMid As Boolean = Not findParameter("mid", conn.Tables(i)) Is Nothing
                    Dim hasBid As Boolean = Not findParameter("bid", conn.Tables(i)) Is Nothing

                    If hasMid And hasBid Then
                        Dim sel As String = conn.Tables(i).SelectCommand.ToLower
                        If sel.Contains("where") Then
                            Dim pos As Integer = sel.LastIndexOf("where")
                            Dim part1 As String = sel.Substring(0, sel.LastIndexOf("where"))
                            Dim part2 As String = sel.Substring(sel.LastIndexOf("where") + 5)
                            Dim part3 As String = part2.Split(New String() {"order by"}, StringSplitOptions.RemoveEmptyEntries)(0)


                            Dim orderBy As String = ""
                            Try
                                orderBy = sel.Substring(sel.LastIndexOf("where") + 5).Split(New String() {"order by"}, StringSplitOptions.RemoveEmptyEntries)(1)
                            Catch ex As Exception

                            End Try

                            conn.Tables(i).SelectCommand = part1 + " where " + findAndReplace(part3, "@mid")
                            If orderBy <> "" Then
                                conn.Tables(i).SelectCommand &= " order by " + orderBy
                            End If

                            Dim para As CommandParameter = findParameter("mid", conn.Tables(i))
                            If para IsNot Nothing Then
                                conn.Tables(i).Parameters.Remove(para)
                            End If

                        End If
                    End If
                Next
            End If

        End If
    End Sub


    Private Function updateOrder(order As String, sel As String) As String
        Try
            Dim pos As Integer = sel.ToLower.IndexOf("[person]")
            If pos <> -1 Then
                Dim part2 As String = sel.ToLower.Split(New String() {"[person]"}, StringSplitOptions.RemoveEmptyEntries)(1)
                Dim alias1 As String = part2.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)(0)
                If nachPNRSortieren Then
                    order += ", " + alias1 + ".persnr"
                Else
                    order += ", " + alias1 + ".name"
                End If

            End If
        Catch ex As Exception

        End Try

        Return order

    End Function


    ''' <summary>
    ''' Rewrites each parenthesised condition that mentions col into an IN over value and keeps all
    ''' other conditions. The text is cut at every ")", so each piece is one condition up to its
    ''' closing parenthesis. A piece containing col keeps a leading or/and, loses its opening
    ''' parentheses, and takes as its column the last operand that is not 0, col, or, or and. Each
    ''' piece gets its ")" back and the surplus one after the last piece is removed, so an empty
    ''' line comes back empty.
    ''' </summary>
    Private Function findAndReplace(ByRef line As String, col As String) As String
        Dim data() As String = line.Split(")")
        Dim out As String = ""
        For Each entry As String In data
            If entry.Contains(col.ToLower) Then
                Dim predecessor As String = ""
                If entry.Trim.ToLower.StartsWith("or") Then
                    predecessor = " or "
                End If

                If entry.Trim.ToLower.StartsWith("and") Then
                    predecessor = " and "
                End If

                entry = entry.Replace("(", "").Trim
                Dim row() As String = entry.Split(" ")

                Dim alias1 As String = ""
                For Each part As String In row
                    For Each r As String In part.Split("=")
                        ' For "p.id=@pid or @pid=0" the operands are p.id, @pid, or, @pid and 0,
                        ' so alias ends as p.id.
                        If r.Trim <> "0" And r.ToLower.Trim <> col.ToLower And r.Trim <> "or" And r.Trim <> "and" Then
                            alias1 = r.Trim
                        End If
                    Next
                Next
                ' With alias p.id and value "(3,5)" the piece becomes "(p.id in (3,5)", and the
                ' ")" appended below closes it.
                entry = predecessor + "(" + alias1 + " in " + value
            End If

            out += entry + ")"
        Next
        out = out.Substring(0, out.Length - 1)
        Return out

    End Function

    ''' <summary>
    ''' Tries the name in lower case, in upper case and with only its first letter capitalised, for
    ''' example pid, PID and Pid, and returns the first hit or Nothing.
    ''' </summary>
    Private Function findParameter(name As String, table As TableDataSource) As CommandParameter
        Dim para As CommandParameter = table.Parameters.FindByName(name.ToLower)
        If para Is Nothing Then
            para = table.Parameters.FindByName(name.ToUpper)

            If para Is Nothing Then
                para = table.Parameters.FindByName(name.Substring(0, 1).ToUpper + name.Substring(1).ToLower)
            End If
        End If
        Return para
    End Function

    ''' <summary>
    ''' Sets the report parameter for key from the grid tick unless outParams holds a fixed value
    ''' for it; keys the report does not declare are ignored. For Seiten-Anzahl the value also
    ''' switches DoublePass, which FastReport needs to know the total page count.
    ''' </summary>
    Private Sub fillOptions(key As String)
        If openReport IsNot Nothing Then
            Dim findByName = openReport.Parameters.FindByName(key.ToLower.Replace(" ", "").Replace("-", ""))

            If findByName IsNot Nothing Then
                If outParams.ContainsKey(key) Then
                    findByName.Value = outParams(key)
                Else
                    findByName.Value = isChecked(key)

                    If key = P_SEITEN_ANZAHL Then
                        openReport.DoublePass = findByName.Value
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Compares the trimmed row text exactly and case-sensitively and returns the tick cell value
    ''' of the first match; returns False when no row has that key, as for keys that are not grid
    ''' options.
    ''' </summary>
    Private Function isChecked(key As String) As Object
        For Each row As DataGridViewRow In grdOptions.Rows
            If row.Cells(1).Value.ToString.Trim.Equals(key) Then
                Return row.Cells(0).Value
            End If
        Next

        Return False
    End Function


    ''' <summary>
    ''' zum setzen eigener Parameter
    ''' </summary>
    ''' <param name="key">der Schlüssel soll bspw. sein je Mandant oder Unterschiedsbetrag EStG</param>
    ''' <param name="value">true oder false und abhängig vom Bericht wird hier aus HPR zugewiesen</param>
    Private Sub fillOptions(key As String, value As Object)
        If openReport IsNot Nothing Then


            Dim findByName = openReport.Parameters.FindByName(key.ToLower.Replace(" ", "").Replace("-", ""))

            If findByName IsNot Nothing Then
                If outParams.ContainsKey(key) Then
                    findByName.Value = outParams(key)
                Else
                    findByName.Value = value

                    If key = P_SEITEN_ANZAHL Then
                        openReport.DoublePass = findByName.Value
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True when the loaded report declares a parameter for the normalised key, e.g. "Anzahl-TW"
    ''' looks up "anzahltw"; False while no report is loaded.
    ''' </summary>
    Private Function hasOptions(key As String) As Boolean
        If openReport Is Nothing Then
            Return False
        End If

        Dim findByName = openReport.Parameters.FindByName(key.ToLower.Replace(" ", "").Replace("-", ""))

        If findByName IsNot Nothing Then
            Return True

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the parameter's description, or the fixed German label when no report is loaded, the
    ''' parameter is missing or its description is empty.
    ''' </summary>
    Private Function getDescr(key As String) As String
        If openReport Is Nothing Then
            Return "Anzahl Teilwertzeilen"
        End If

        If hasOptions(key) Then
            Dim findByName = openReport.Parameters.FindByName(key.ToLower.Replace(" ", "").Replace("-", ""))

            If findByName IsNot Nothing AndAlso findByName.Description <> "" Then
                Return findByName.Description
            Else
                Return "Anzahl Teilwertzeilen"

            End If
        Else
            Return "Anzahl Teilwertzeilen"
        End If
    End Function

    ''' <summary>
    ''' Two-line footer from the report number, the report file's own version and the version
    ''' strings; only the first space-separated word of each database version text is used, so a
    ''' text "12 beta" yields "DB 6.0.12".
    ''' </summary>
    Private Function createFooter(rptNummer As String) As String

        Return "Bericht " + rptNummer & " " & openReport.ReportInfo.Version & ", erstellt mit HPR " & version.getHPR & vbNewLine & "Kern " & version.getKern & ", Beamtenrecht " & version.getBeamtenrecht & ", DB 6.0." & getBestandsVersion.Split(" ")(0) + ", SysDB 6.0." + getSystemVersion.Split(" ")(0)

    End Function

    ''' <summary>
    ''' The value of the id parameter: 0 for a Mandant list of type Mandanten or a Person list of
    ''' type Personen, where changeConnection filters by value instead; otherwise the stored id of
    ''' the category, and 0 for any other category.
    ''' </summary>
    Private Function getId() As Integer
        Select Case cmbKategorie.Text
            Case "Bestand"
                Return bestandId
            Case P_MANDANT
                If type = CustomType.Mandanten Then
                    Return 0
                Else
                    Return mandantId
                End If
            Case "Person"
                If type = CustomType.Personen Then
                    Return 0
                Else
                    Return personId
                End If
            Case Else
                Return 0

        End Select
    End Function


    ''' <summary>
    ''' Clears the passed combo but binds cmbFont itself to the installed families, using the family
    ''' Name both as display text and as SelectedValue.
    ''' </summary>
    Private Sub FillComboBoxFont(cmb As ComboBox)
        If cmb Is Nothing Then
            Exit Sub
        End If
        cmb.Items.Clear()
        cmb.DataSource = Nothing
        cmbFont.DataSource = FontFamily.Families
        cmbFont.DisplayMember = "Name"
        cmbFont.ValueMember = "Name"

    End Sub

    ''' <summary>
    ''' Writes one "key;value|" entry per grid row in the grid's current order, so ticks and the
    ''' dragged order survive, followed by the TW count, the three check boxes and the font, e.g.
    ''' "Prognose;True|Anzahl-TW;5|Druck-Datum;False|...|Font;Tahoma". My.Settings.Save also
    ''' persists the last-report names set elsewhere.
    ''' </summary>
    Private Sub saveSettings()
        Dim out As String = ""
        For i As Integer = 0 To grdOptions.Rows.Count - 1
            Dim row As DataGridViewRow = grdOptions.Rows(i)
            out &= row.Cells(1).Value & ";" & row.Cells(0).Value & "|"
        Next

        out += "Anzahl-TW;" & txtAnzTW.Text & "|"
        out += "Druck-Datum;" & chkDruckdatum.Checked & "|"
        out += "Seiten-Anzahl;" & chkSeitenzahl.Checked & "|"
        out += "Anonymisieren;" & chkAnonymize.Checked & "|"

        If Not String.IsNullOrWhiteSpace(CStr(cmbFont.SelectedValue)) Then
            out += "Font;" & CStr(cmbFont.SelectedValue)
        End If

        My.Settings.Settings = out
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Parses the string written by saveSettings; entries with an empty key or value are skipped,
    ''' and the first entry for a key wins. The grid is rebuilt in the saved order for keys in
    ''' lstItems, then every remaining lstItems key is appended unticked. lsbOnly also restores the
    ''' TW count, check boxes and font.
    ''' </summary>
    Private Sub getSettings(lsbOnly As Boolean)
        Dim sett = My.Settings.Settings
        Dim dict As New Dictionary(Of String, String)

        For Each val As String In sett.Split("|")
            If val.Trim <> "" Then
                If val.Contains(";") Then
                    Dim pair() As String = val.Split(";")
                    If pair(0).Trim <> "" And pair(1).Trim <> "" Then
                        If Not dict.ContainsKey(pair(0).Trim) Then
                            dict.Add(pair(0).Trim, pair(1).Trim)
                        End If
                    End If
                End If
            End If
        Next

        If dict.Count <> 0 Then
            grdOptions.Rows.Clear()
            For Each key As String In dict.Keys

                If lstItems.Contains(key) Then
                    Try
                        ' The text "True" or "False" converts to Boolean; any other text throws,
                        ' and the row is added unticked.
                        Dim c As Boolean = dict(key)
                        grdOptions.Rows.Add(c, key)
                    Catch ex As Exception
                        grdOptions.Rows.Add(False, key)
                    End Try
                End If

            Next
            For Each item As String In lstItems
                If Not dict.ContainsKey(item) Then
                    grdOptions.Rows.Add(False, item)
                End If
            Next

        Else
            grdOptions.Rows.Clear()
            For Each item As String In lstItems
                grdOptions.Rows.Add(False, item)
            Next
        End If

        If lsbOnly Then
            If dict.ContainsKey(P_ANZAHL_TW) Then
                txtAnzTW.Text = dict(P_ANZAHL_TW)
            End If

            If dict.ContainsKey(P_DRUCK_DATUM) Then
                chkDruckdatum.Checked = dict(P_DRUCK_DATUM)
            End If

            If dict.ContainsKey(P_SEITEN_ANZAHL) Then
                chkSeitenzahl.Checked = dict(P_SEITEN_ANZAHL)
            End If

            If dict.ContainsKey(P_ANONYMISIERT) Then
                chkAnonymize.Checked = dict(P_ANONYMISIERT)
            End If


            If dict.ContainsKey("Font") Then
                cmbFont.SelectedValue = dict("Font")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Arbeitet mit eigener Librar für Daten aberExportiert den Bericht und bei Excel
    ''' wird eine im Bericht befindliche Anonymisierung nicht durchgeführt
    ''' </summary>
    ''' <param name="path">Dateipfad mit Dateiname ohne Extension</param>
    ''' <remarks>Dateityp wird aus path entnommen</remarks>
    Public Sub exportReport(path As String)
        ' Runs the same data and parameter steps as loadReport on the current report, but prepares
        ' synchronously on the UI thread and takes the number from the report element. An empty
        ' path opens the print dialog; otherwise the extension picks PDF or xlsx output. The
        ' comparison is case-sensitive, so any other extension, ".PDF" included, prepares but
        ' writes nothing. Errors are shown and not rethrown, so callers check for the file, as
        ' cmdArchive_Click does.
        Dim rptNummer As String = report.Number

        Try
            If openReport.Preview Is Nothing Then
                openReport.Preview = preview
            End If
            changeConnection()
            Dim mid As Long = mandantId
            Dim pid As Long = personId
            Dim bid As Long = bestandId

            'unterscheide zwischen den Kategorien
            Select Case cmbKategorie.Text.Trim
                Case "Bestand"
                    mid = -1
                    pid = -1
                Case P_MANDANT
                    pid = -1
                    bid = -1
                Case "Person"
                    mid = -1
                    bid = -1
            End Select

            Dim printed As Boolean = False

            If Not printed AndAlso rptNummer.Trim = "656" Then
                persTwZufPrintATZ(General.hpr5conn)
                printed = True
            End If


            Dim anzahl As Integer = CInt(txtAnzTW.Text)
            lblState.Text = "Lade Daten..."
            Application.DoEvents()


            For Each loader As DSLoader In dsLoaders
                Dim ds = loader.load(rptNummer.Trim, mid, pid, bid, anzahl, Me.pbProgress)
                If ds IsNot Nothing Then
                    openReport.RegisterData(ds)
                    Exit For
                End If

            Next
            lblState.Text = ""
            Application.DoEvents()

            fillParams(rptNummer)

            openReport.Prepare()
            If path = "" Then
                Dim settings As New System.Drawing.Printing.PrinterSettings()
                openReport.ShowPrintDialog(settings)
            Else

                Dim fi As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(path)
                If fi.Extension = ".pdf" Then
                    Dim pdfExport As New PDFExport
                    pdfExport.ShowProgress = True
                    pdfExport.EmbeddingFonts = True
                    pdfExport.BaseName = rptNummer
                    openReport.Export(pdfExport, path)
                ElseIf fi.Extension = ".xlsx" Then
                    Dim xlsExport As New Excel2007Export()
                    xlsExport.Wysiwyg = False
                    xlsExport.PrintOptimized = True
                    xlsExport.ShowProgress = True
                    xlsExport.BaseName = rptNummer

                    openReport.Export(xlsExport, path)
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try

    End Sub


    Private Sub printParams()
        For Each para As FastReport.Data.Parameter In openReport.Parameters
            System.Console.WriteLine(para.Name & ": " & para.Value)
        Next
    End Sub


    ''' <summary>
    ''' Always writes PDF: a path ending in ".pdf" is used as is, and any other path is treated as a
    ''' folder that receives a file named from the fixed prefix, the given number and ".pdf". The
    ''' number given here is also what the loaders receive; unlike the public overload, report 656
    ''' gets no zufATZ update.
    ''' </summary>
    Private Sub exportReport(rptNummer As String, path As String)
        Try
            If openReport.Preview Is Nothing Then
                openReport.Preview = preview
            End If
            changeConnection()
            Dim mid As Long = mandantId
            Dim pid As Long = personId
            Dim bid As Long = bestandId

            'unterscheide zwischen den Kategorien
            Select Case cmbKategorie.Text.Trim
                Case "Bestand"
                    mid = -1
                    pid = -1
                Case P_MANDANT
                    pid = -1
                    bid = -1
                Case "Person"
                    mid = -1
                    bid = -1
            End Select

            Dim anzahl As Integer = CInt(txtAnzTW.Text)
            lblState.Text = "Lade Daten..."

            For Each loader As DSLoader In dsLoaders
                Dim ds = loader.load(rptNummer.Trim, mid, pid, bid, anzahl, Me.pbProgress)
                If ds IsNot Nothing Then
                    openReport.RegisterData(ds)
                    Exit For
                End If

            Next
            lblState.Text = ""

            fillParams(rptNummer)

            openReport.Prepare()
            Dim pdfExport As New PDFExport
            pdfExport.ShowProgress = True
            pdfExport.EmbeddingFonts = True
            pdfExport.BaseName = rptNummer

            If path.EndsWith(".pdf") Then
                openReport.Export(pdfExport, path)
            Else
                openReport.Export(pdfExport, path + "\HPR" & rptNummer & ".pdf")
            End If


        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Ctrl+D toggles the timing label and debug mode, which adds the console parameter dump and
    ''' the elapsed-seconds box after each preview.
    ''' </summary>
    Private Sub frmFastReportsViewer_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        If e.Control And e.KeyCode = Keys.D Then
            lblTime.Visible = Not lblTime.Visible
            isDebugMode = Not isDebugMode
        End If
    End Sub


    ''' <summary>
    ''' The controls are re-enabled in Finally; exportReport shows its own errors, so this catch
    ''' only sees failures around the dialog.
    ''' </summary>
    Private Sub cmdExportToPDF_Click(sender As Object, e As EventArgs) Handles cmdExportToPDF.Click
        Try
            enDisControls(False)
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            Dim saveFileDialog As New SaveFileDialog()
            saveFileDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            saveFileDialog.Filter = "PDF-Dokument (*.pdf)|*.pdf"
            saveFileDialog.Title = "Als PDF-Datei speichern"

            If saveFileDialog.ShowDialog() = DialogResult.OK Then
                Dim path = saveFileDialog.FileName
                exportReport(path)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            enDisControls(True)
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End Try

    End Sub

    ''' <summary>
    ''' Reads the Mandant row for mandantId; cmdArchive_Click needs at least one row, since it reads
    ''' Rows(0). On failure a message is shown and Nothing is returned.
    ''' </summary>
    Private Function fetchMandant() As clsMultiDS
        Try
            Dim mandanten As String = mandantId & ""

            Return New clsMultiDS("Select * from Mandant where id in (" & mandanten & ") order by Mitglied,MandantName", P_MANDANT, hpr5conn, False, Nothing, False)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1363: " + ex.Message, MsgBoxStyle.Information, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Files the current report into the electronic record of the Mandant in mandantId. Without a
    ''' configured archive root, it only tells the user where to set it. Reports other than
    ''' Gutachten are exported to a temporary PDF and passed to eaNeueDatei; Gutachten goes through
    ''' archiviereEakteUndDrucke.
    ''' </summary>
    Private Sub cmdArchive_Click(sender As Object, e As EventArgs) Handles cmdArchive.Click

        Dim ds As clsMultiDS

        Dim hasToDuplex, hasToPrint As Boolean
        Dim eakteInhalt As String = ""

        Dim res As MsgBoxResult
        Dim gutadrucken As Boolean

        Dim mnr As String = ""
        Dim mid As Long


        ' Both system parameters default to False; GUTADrucken is passed on as the nichtDrucken
        ' argument.
        gutadrucken = getSysPar("GUTADrucken", False)

        hasToDuplex = getSysPar("GUTADuplex", False)


        Try

            If archiveWurzel.Length = 0 Then
                MessageBox.Show("Bevor Sie die elektronische Akte nutzen können müssen Sie die Parameter eingeben. Diese finden Sie im Menü 'System' ➔ 'Installation und Einstellungen' ➔ 'Parameter el. Akte'",
                                "HPR - FastReports", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            Else


                cmdArchive.Enabled = False
                ds = fetchMandant()

                lblState.Text = "Akteneintrag wird erstellt..."
                Me.Update()
                Application.DoEvents()

                If Not cmbReports.Text.EndsWith("Gutachten") Then


                    With cmbReports

                        'nachfragen, ob Inhalt individuell geändert werden soll
                        eakteInhalt = getBeschreibung(Me.cmbReports.Text, Me.cmbReports.Text)
                        ' When the report is marked individual, the user edits the description in
                        ' a dialog and may cancel; otherwise the stored description is used
                        ' without asking.
                        hasToPrint = getIndividuell(Me.cmbReports.Text, False)

                        If hasToPrint Then
                            Using frm = New frmInhaltsbeschreibung
                                res = frm.ShowDialog
                                eakteInhalt = frm.Inhaltsbeschreibung
                            End Using

                        Else
                            res = MsgBoxResult.Ok
                        End If

                        If res = MsgBoxResult.Ok Then
                            ' The name uses the ticks of the current time of day; a leftover file
                            ' of that name is deleted before exporting.
                            Dim dateiname As String = Microsoft.VisualBasic.FileIO.SpecialDirectories.CurrentUserApplicationData + "\" & Now.TimeOfDay.Ticks & "arcfile.pdf"
                            Dim found As String = ""

                            Try
                                found = Dir$(dateiname)
                                If found <> "" Then Kill(dateiname)
                            Catch ex As Exception
                                MsgBox("Fehler in Zeile 1347: " + ex.Message, MsgBoxStyle.Exclamation, "")
                            End Try

                            exportReport(dateiname)


                            ' exportReport reports its own errors without throwing, so the file's
                            ' existence is the success check.
                            If Not File.Exists(dateiname) Then
                                MsgBox("Fehler: Datei im Pfad " & Microsoft.VisualBasic.FileIO.SpecialDirectories.CurrentUserApplicationData & " konnte nicht erstellt werden", MsgBoxStyle.Critical, "")
                                Exit Sub
                            End If


                            ' mid and mnr come from the first Mandant row fetched above.
                            Dim row As DataRow = ds.DataTable(P_MANDANT).Rows(0)
                            mid = row(P_ID)
                            mnr = row("Mitglied")


                            'hier muss nach dem Tablecontrol gefragt werden
                            eaNeueDatei(mnr, mid, eakteInhalt, dateiname, Now())
                            lblState.Text = "Akteneintrag wurde erstellt!"
                            Application.DoEvents()

                        End If
                    End With
                Else
                    ' Gutachten always asks for a description, and cancelling stops the archiving.
                    Me.Cursor = Cursors.WaitCursor
                    eakteInhalt = getBeschreibung("Gutachten", "Gutachten")
                    hasToPrint = True

                    If hasToPrint Then
                        Using frm = New frmInhaltsbeschreibung
                            res = frm.ShowDialog
                            eakteInhalt = frm.Inhaltsbeschreibung
                        End Using


                    Else
                        res = MsgBoxResult.Ok
                    End If
                    If res = MsgBoxResult.Ok Then
                        Dim row As DataRow = ds.DataTable(P_MANDANT).Rows(0)
                        mid = row(P_ID)
                        mnr = row("Mitglied")


                        ' drucker is Nothing here, so archiviereEakteUndDrucke never prints from
                        ' this path.
                        archiviereEakteUndDrucke(mid, mnr, Nothing, eakteInhalt, gutadrucken, DateTime.Now, hasToDuplex)


                        lblState.Text = "Akteneintrag wurde erstellt!"
                        Application.DoEvents()

                    Else
                        MsgBox("Vorgang abgebrochen", MsgBoxStyle.Information, "")
                        Exit Sub
                    End If

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Archives the report file in gutachten; Nothing or an empty string ends the method at once.
    ''' It prints through the print dialog only when drucker is non-empty and nichtDrucken is False.
    ''' When the electronic record option is on, it exports a PDF into the user's application data
    ''' folder and hands it to eaNeueDatei, and Finally deletes that PDF whether archiving succeeded
    ''' or not.
    ''' </summary>
    Friend Sub archiviereEakteUndDrucke(mid As Long, mnr As String, drucker As String, inhalt As String, nichtDrucken As Boolean, eakteDat As Date, gutaDuplex As Boolean)
        Dim filename As String = ""
        Dim bericht As String = "Gutachten"
        Dim typ As String = P_MANDANT
        Dim path As String = ""


        If gutachten IsNot Nothing Then
            If gutachten = "" Then
                Exit Sub
            End If

            path = gutachten

            Try
                'eigentlich nur Mandantengutachten hier
                If ("" & drucker).Length > 0 AndAlso nichtDrucken = False Then
                    exportReport("")
                End If

                If option_eakte Then
                    Dim wurzel As String

                    wurzel = Microsoft.VisualBasic.FileIO.SpecialDirectories.CurrentUserApplicationData + "\"
                    ' Ticks of the time of day keep the temporary name distinct from earlier runs;
                    ' the name ends in .pdf, so the private exportReport writes to it directly.
                    filename = Microsoft.VisualBasic.FileIO.SpecialDirectories.CurrentUserApplicationData + "\" & Now.TimeOfDay.Ticks & "guta.pdf"

                    My.Computer.FileSystem.CreateDirectory(wurzel)

                    If gutachten IsNot Nothing Then

                        Dim r As New Report
                        r.Load(gutachten)

                        exportReport(bericht, filename)
                    End If

                    If Not File.Exists(filename) Then
                        MsgBox("Datei " & filename & " konnte nicht erstellt werden", MsgBoxStyle.Critical, "")
                        Exit Sub
                    End If

                    'hier muss nach dem Tablecontrol gefragt werden

                    eaNeueDatei(mnr, mid, inhalt, filename, eakteDat)
                End If


            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)

            Finally
                Try
                    If filename <> "" Then
                        If Dir$(filename) <> "" Then Kill(filename)
                    End If
                Catch ex As Exception

                End Try
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Prepare runs on the worker thread; an exception is handed through ReportProgress with -1 so
    ''' bw_ProgressChanged shows it on the UI thread, after which the completed handler still runs.
    ''' </summary>
    Private Sub bw_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bw.DoWork
        Try
            openReport.Prepare()

        Catch ex As Exception
            bw.ReportProgress(-1, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after Prepare, whether it succeeded or not. The controls are
    ''' re-enabled and the cursor reset in every case, and a close requested during Prepare is
    ''' carried out last.
    ''' </summary>
    Private Sub bw_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw.RunWorkerCompleted
        Try
            ' Nothing is shown when no report is loaded.
            If openReport Is Nothing Then
                Exit Sub
            End If

            ' Shows the pages prepared by the worker in the preview attached in loadReport.
            openReport.ShowPrepared()
            endTime = DateTime.Now
            ' In debug mode, shows the seconds since loadReport started, which include data
            ' loading and Prepare.
            If isDebugMode Then
                Dim t As Long = DateDiff(DateInterval.Second, startTime, endTime)
                MsgBox(t)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            enDisControls(True)
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End Try
        If schliessenNachVorschau Then Me.Close()

    End Sub

    ''' <summary>
    ''' Shows a passed exception or status text and advances the progress bar by one, wrapping to 0
    ''' when it reaches its maximum.
    ''' </summary>
    Private Sub bw_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bw.ProgressChanged
        If openReport Is Nothing Then
            Exit Sub
        End If

        If TypeOf (e.UserState) Is Exception Then
            MsgBox(DirectCast(e.UserState, Exception).Message)
        Else
            If ("" & e.UserState <> "") Then
                Me.lblState.Text = "" & e.UserState
            End If
        End If

        If Me.pbProgress.Maximum <> Me.pbProgress.Value Then
            Me.pbProgress.Value += 1
        Else
            Me.pbProgress.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' A click on any cell content of a row flips that row's tick in column 0; EndEdit commits it
    ''' at once so isChecked reads the new value.
    ''' </summary>
    Private Sub grdOptions_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdOptions.CellContentClick
        grdOptions.Rows(e.RowIndex).Cells(0).Value = Not grdOptions.Rows(e.RowIndex).Cells(0).Value
        grdOptions.EndEdit()
    End Sub

    ''' <summary>
    ''' Drops the dragged row at the row under the pointer, or, when the drop misses every row, at
    ''' the end or the start depending on whether it lies below the last row. The row is removed
    ''' before it is inserted, so dragging down lands after the target: rows A B C D E with B
    ''' dropped on D give A C D B E. The new order reaches the settings through saveSettings.
    ''' </summary>
    Private Sub grdOptions_DragDrop(sender As Object, e As DragEventArgs) Handles grdOptions.DragDrop


        Dim point As Point = grdOptions.PointToClient(New Point(e.X, e.Y))
        dragIndex = grdOptions.HitTest(point.X, point.Y).RowIndex

        If e.Effect = DragDropEffects.Move Then
            If (dragIndex <> -1) Then
                ' change the index if you drag to an earlier position
                Dim rowToMove As DataGridViewRow = e.Data.GetData(GetType(DataGridViewRow))
                grdOptions.Rows.RemoveAt(fromIndex)
                grdOptions.Rows.Insert(dragIndex, rowToMove)
            Else
                Dim screenPoint As Point = grdOptions.PointToScreen(grdOptions.GetCellDisplayRectangle(0, grdOptions.Rows.Count - 1, False).Location)
                If (screenPoint.Y < e.Y) Then
                    ' move to last row
                    Dim rowToMove As DataGridViewRow = e.Data.GetData(GetType(DataGridViewRow))
                    grdOptions.Rows.RemoveAt(fromIndex)
                    grdOptions.Rows.Insert(grdOptions.Rows.Count, rowToMove)
                Else
                    ' move to first row
                    Dim rowToMove As DataGridViewRow = e.Data.GetData(GetType(DataGridViewRow))
                    grdOptions.Rows.RemoveAt(fromIndex)
                    grdOptions.Rows.Insert(0, rowToMove)
                End If
            End If
        End If

    End Sub

    Private Sub grdOptions_DragOver(sender As Object, e As DragEventArgs) Handles grdOptions.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Drag state: fromIndex comes from grdOptions_MouseDown, dragIndex from the drop, and dragRect
    ''' is the area the pointer must leave before a drag starts.
    ''' </summary>
    Private fromIndex As Integer
    Private dragIndex As Integer
    Private dragRect As Rectangle

    ''' <summary>
    ''' Wired in the constructor. A press on a row remembers it and the drag-size area around the
    ''' point; elsewhere the area stays empty, so no drag starts.
    ''' </summary>
    Private Sub grdOptions_MouseDown(sender As Object, e As MouseEventArgs)
        fromIndex = grdOptions.HitTest(e.X, e.Y).RowIndex
        If fromIndex <> -1 Then
            Dim dragSize As Size = SystemInformation.DragSize
            dragRect = New Rectangle(New Point(e.X - dragSize.Width \ 2, e.Y - dragSize.Height \ 2), dragSize)
        Else
            dragRect = Rectangle.Empty
        End If
    End Sub

    ''' <summary>
    ''' Starts dragging the pressed row once the left button is held and the pointer has left
    ''' dragRect.
    ''' </summary>
    Private Sub grdOptions_MouseMove(sender As Object, e As MouseEventArgs) Handles grdOptions.MouseMove
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            If dragRect <> Rectangle.Empty AndAlso Not dragRect.Contains(e.X, e.Y) Then
                grdOptions.DoDragDrop(grdOptions.Rows(fromIndex), DragDropEffects.Move)
            End If
        End If
    End Sub

    Private Sub cmdWizard_Click(sender As Object, e As EventArgs) Handles cmdWizard.Click
        Dim rw As New ReportWizard(search.txt)
    End Sub

    ''' <summary>
    ''' Keys currently offered in the option grid, kept in step with it by add and used by
    ''' getSettings to drop saved keys the report does not declare.
    ''' </summary>
    Private lstItems As New List(Of String)
    Private personenWechsel As Boolean
End Class

' Puts two report engines behind one set of calls. When My.Settings.fr is set, calls go to the
' FastReportViewer types. Otherwise they go to CrystalReportsViewer.dll, reached through
' LateBinding by type name and member name strings. Shared methods load the report catalogue and
' turn it into menu items, grouped by category and keyword and filtered by check; each item
' carries its report in Tag and leads to click. click reads the client and person selection from
' frmBestandFunc.globFrmBestand, builds a ReportViewer, feeds it settings in a fixed order and
' shows it. Every branch reads the same setting again, so it has to keep the value it had at
' construction.
Imports QUALELIO.Utils
Public Class ReportViewer
    ''' <summary>
    ''' The constructor fills exactly one side: frmFastReport on the FastReport path, or latebinding
    ''' and frmCrystalReport otherwise. Instance methods choose the side by reading My.Settings.fr
    ''' again.
    ''' </summary>
    Private frmFastReport As FastReportViewer.frmFastReportsViewer
    Private latebinding As LateBinding
    ''' <summary>
    ''' Declared Object, so calls such as exportToPDF and exportToPrinter in the export methods are
    ''' resolved by VB late binding at run time.
    ''' </summary>
    Private frmCrystalReport As Object

    ' Controls based on which grids will be filtered
    Public Const MANDANT_TAB As String = "tabMandant"               ' RT
    Public Const MANDANT_PANEL4 As String = "Panel4"                ' RT: Detail Tab
    Public Const MANDANT_PANEL5 As String = "Panel5"                ' RT: Person Tab
    Public Const JUBI_PANEL22 As String = "Panel22"                 ' Jubilaeen
    Public Const BH_PANEL23 As String = "Panel23"                   ' BH
    Public Const ATZ_PANEL As String = "pnlATZ"                     ' Flow-Tab-Modul: Übersicht1
    Public Const FLOW_PANEL As String = "flwPnl"                    ' Flow-Tab-Modul: Übersicht2

    ''' <summary>
    ''' The version strings go into the chosen engine's HPRVersion object. That object is passed to
    ''' the viewer form with the connection string and the clsConn members. The Crystal path
    ''' converts Provider to a string and leaves out the trailing "Reports" argument that the
    ''' FastReport form gets.
    ''' </summary>
    Sub New(version As String, rechenkern As String, beamtenrecht As String, connstring As String, conn As clsConn)
        If My.Settings.fr Then
            Dim fver As New FastReportViewer.HPRVersion(version, rechenkern, beamtenrecht)
            frmFastReport = New FastReportViewer.frmFastReportsViewer(fver, connstring, conn.Provider, conn.db, conn.pw, conn.userid, conn.source, "Reports")
        Else
            latebinding = New LateBinding("CrystalReportsViewer.dll")
            Dim fver As Object = latebinding.LoadClass("CrystalReportsViewer.HPRVersion", version, rechenkern, beamtenrecht)
            frmCrystalReport = latebinding.LoadClass("CrystalReportsViewer.frmCrystalReportsViewer", fver, connstring, conn.Provider.ToString, conn.db, conn.pw, conn.userid, conn.source)
        End If
    End Sub

    Public Sub setKategorie(kategorie As String)
        If My.Settings.fr Then
            frmFastReport.setKategorie(kategorie)
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setKategorie", kategorie)
        End If
    End Sub

    ''' <summary>
    ''' Returns True on the FastReport path and whenever anything in the Try throws. So False can
    ''' only come from the late-bound General.hasCurrentVersionCR result.
    ''' </summary>
    Public Shared Function hasCurrentCRVersion() As Boolean
        Try
            If My.Settings.fr Then
                Return True
            Else
                Dim latebinding As New LateBinding("CrystalReportsViewer.dll")
                Return latebinding.LoadMethod("CrystalReportsViewer.General", Nothing, "hasCurrentVersionCR", Nothing)
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Passes the callback on to the active engine. click uses it to refill grdEakte once the
    ''' viewer closes.
    ''' </summary>
    Public Sub setOnClose(onClose As Func(Of Boolean))
        If My.Settings.fr Then
            frmFastReport.setOnClose(onClose)
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setOnClose", onClose)
        End If
    End Sub

    ''' <summary>
    ''' On FastReport an id of -1 only sets the Bestand and skips setCustom. Any other id is also
    ''' passed as a CustomType.Nichts custom selection. The Crystal path forwards the id alone.
    ''' </summary>
    Public Sub setBestand(id As Integer)
        If My.Settings.fr Then
            frmFastReport.setBestand(id)
            If id <> -1 Then
                frmFastReport.setCustom(FastReportViewer.frmFastReportsViewer.CustomType.Nichts, id)
            End If
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setBestand", id)
        End If
    End Sub

    ''' <summary>
    ''' The parentheses are stripped before Converter.ToInteger, which gets -1 as its second
    ''' argument. A value like "(3,5)" starts and ends with a bracket and holds a comma, so it goes
    ''' to setCustom as CustomType.Mandanten unchanged. "7" goes as CustomType.Nichts, and "0" skips
    ''' setCustom.
    ''' </summary>
    Public Sub setMandant(id As String)
        If My.Settings.fr Then
            frmFastReport.setMandant(QUALELIO.Utils.Converter.ToInteger(id.Replace("(", "").Replace(")", ""), -1))
            If id <> "0" Then
                If id.StartsWith("(") And id.EndsWith(")") And id.Contains(",") Then
                    frmFastReport.setCustom(FastReportViewer.frmFastReportsViewer.CustomType.Mandanten, id)
                Else
                    frmFastReport.setCustom(FastReportViewer.frmFastReportsViewer.CustomType.Nichts, id)
                End If
            End If
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setMandant", id)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as setMandant, with CustomType.Personen for a bracketed list, but the stripped
    ''' string is converted with CInt. click passes the Integer ip here, which VB turns into its
    ''' string form, so no selected person gives "0" and no setCustom call.
    ''' </summary>
    Public Sub setPerson(id As String)
        If My.Settings.fr Then
            frmFastReport.setPerson(CInt(id.Replace("(", "").Replace(")", "")))
            If id <> "0" Then
                If id.StartsWith("(") And id.EndsWith(")") And id.Contains(",") Then
                    frmFastReport.setCustom(FastReportViewer.frmFastReportsViewer.CustomType.Personen, id)
                Else
                    frmFastReport.setCustom(FastReportViewer.frmFastReportsViewer.CustomType.Nichts, id)
                End If
            End If
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setPerson", id)
        End If
    End Sub

    ''' <summary>
    ''' Takes a ready report element, as click passes from a menu item's Tag; the overload below
    ''' builds one from text, name and type.
    ''' </summary>
    Public Sub setReport(report As Object)
        If My.Settings.fr Then
            frmFastReport.setReport(report)
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setReport", report)
        End If
    End Sub

    Public Sub setGutachten(report As String)
        If My.Settings.fr Then
            frmFastReport.setGutachten(report)
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setGutachten", report)
        End If
    End Sub

    Public Sub setAnonymisieren(persNr As Boolean, name As Boolean)
        If My.Settings.fr Then
            frmFastReport.setAnonymisierung(persNr, name)
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setAnonymisierung", persNr, name)
        End If
    End Sub

    ''' <summary>
    ''' Builds a ReportElement from text and name, sets Name again and sets Type, then hands it to
    ''' setReport. On the Crystal path the element is created and its properties are set through
    ''' LateBinding by type name.
    ''' </summary>
    Public Sub setReport(text As String, name As String, type As String)
        If My.Settings.fr Then
            Dim report As New FastReportViewer.ReportElement(text, name)
            report.Name = name
            report.Type = type
            frmFastReport.setReport(report)
        Else
            Dim report As Object = latebinding.LoadClass("CrystalReportsViewer.ReportElement", text, name)
            latebinding.LoadProperty("CrystalReportsViewer.ReportElement", report, "Name", name)
            latebinding.LoadProperty("CrystalReportsViewer.ReportElement", report, "Type", type)
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setReport", report)
        End If
    End Sub

    ''' <summary>
    ''' The loader has the FastReportViewer type even on the Crystal path, where it is passed
    ''' through to the late-bound addDS unchanged.
    ''' </summary>
    Public Sub addDS(loader As FastReportViewer.DSLoader)
        If My.Settings.fr Then
            frmFastReport.addDS(loader)
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "addDS", loader)
        End If
    End Sub

    Public Sub setRelevanteBerichteAnzeigen(relevanteBerichte As Boolean)
        If My.Settings.fr Then
            frmFastReport.setRelevanteBerichteAnzeigen(relevanteBerichte)
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setRelevanteBerichteAnzeigen", relevanteBerichte)
        End If
    End Sub

    Public Sub setNachPNRSortieren(nachPNRSortieren As Boolean)
        If My.Settings.fr Then
            frmFastReport.setNachPNRSortieren(nachPNRSortieren)
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setNachPNRSortieren", nachPNRSortieren)
        End If
    End Sub

    Public Sub setLblMandant(mandant As String)
        If My.Settings.fr Then
            frmFastReport.setLblMandant(mandant)
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "setLblMandant", mandant)
        End If
    End Sub

    ''' <summary>
    ''' Saves the system parameters through sysparFNC.saveSysPar before the viewer opens, on both
    ''' engines.
    ''' </summary>
    Public Sub showDialog()
        sysparFNC.saveSysPar()
        If My.Settings.fr Then
            frmFastReport.showViewer()
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "showViewer", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' On FastReport the form is disposed and the field cleared, so later instance calls on this
    ''' object would meet Nothing. The Crystal path only calls closeData and keeps its references.
    ''' </summary>
    Public Sub dispose()
        If My.Settings.fr Then
            frmFastReport.Dispose()
            frmFastReport = Nothing
        Else
            latebinding.LoadMethod("CrystalReportsViewer.frmCrystalReportsViewer", frmCrystalReport, "closeData", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Shared methods have no instance fields, so each Crystal call builds its own LateBinding for
    ''' the DLL; the same holds for loadSettingsToGridView.
    ''' </summary>
    Public Shared Sub saveSettingsFromGridView(grd As DataGridView)
        If My.Settings.fr Then
            FastReportViewer.ReportVerwaltung.saveSettingsFromGridView(grd)
        Else
            Dim latebinding As New LateBinding("CrystalReportsViewer.dll")
            latebinding.LoadMethod("CrystalReportsViewer.ReportVerwaltung", Nothing, "saveSettingsFromGridView", grd)
        End If
    End Sub

    Public Shared Sub loadSettingsToGridView(grd As DataGridView)
        If My.Settings.fr Then
            FastReportViewer.ReportVerwaltung.loadSettingsToGridView(grd)
        Else
            Dim latebinding As New LateBinding("CrystalReportsViewer.dll")
            latebinding.LoadMethod("CrystalReportsViewer.ReportVerwaltung", Nothing, "loadSettingsToGridView", grd)
        End If
    End Sub

    ''' <summary>
    ''' Returns a list of reports (formatted: Number | Name)
    ''' </summary>
    Public Shared Function getReports() As List(Of String)
        ' Entries are written as "Number | Name" and deduplicated across categories, so a report
        ' listed under both Bestand and Person appears once. The order follows the dictionary keys
        ' and each list.
        If My.Settings.fr Then
            Dim reports As Dictionary(Of String, List(Of FastReportViewer.ReportElement)) = FastReportViewer.ReportVerwaltung.loadReports("", "")
            Dim lstMenueReportTitles As New List(Of String)
            For Each kategorie As String In reports.Keys
                For Each rpt As FastReportViewer.ReportElement In reports(kategorie)
                    Dim text As String = rpt.Number & " | " & rpt.Name
                    If Not lstMenueReportTitles.Contains(text) Then lstMenueReportTitles.Add(text)
                Next
            Next
            Return lstMenueReportTitles
        Else
            Dim latebinding As New LateBinding("CrystalReportsViewer.dll")
            Dim dict = latebinding.LoadMethod("CrystalReportsViewer.ReportVerwaltung", Nothing, "loadReports", "", "")
            Dim reports As New List(Of String)
            For Each key As String In dict.Keys
                For Each rpt In dict(key)
                    Dim text As String = rpt.Number & " | " & rpt.Name
                    If Not reports.Contains(text) Then reports.Add(text)
                Next
            Next
            ' Only the Crystal path adds the Gutachten entry. Its number is the file name from the
            ' GutaReport parameter with every "HPR" and the ".rpt" extension removed;
            ' "…\HPR42.rpt" yields "42 | Gutachten". Nothing is added when the parameter is empty
            ' or the entry already exists.
            Dim gutaName As String = sysparFNC.getSysPar("GutaReport", "")
            Dim gutaRpt As String = My.Computer.FileSystem.GetName(gutaName).Replace("HPR", "").Replace(getFilter(), "")
            If Not gutaName = "" And Not reports.Contains(gutaRpt & " | Gutachten") Then reports.Add(gutaRpt & " | Gutachten")
            Return reports
        End If
    End Function

    Public Shared Sub InitializeReports()
        ' The loaded collections stay in locals. The FastReport side calls getReports with "", "H"
        ' and True, while the Crystal side uses the same loadReports call as the other methods.
        If My.Settings.fr Then
            Dim reports = FastReportViewer.ReportVerwaltung.getReports("", "H", True)
        Else
            Dim latebinding As New LateBinding("CrystalReportsViewer.dll")
            Dim reports = latebinding.LoadMethod("CrystalReportsViewer.ReportVerwaltung", Nothing, "loadReports", "", "")
        End If
    End Sub

    Public Shared Sub buildMnuDrucken(mnuDrucken As ToolStripMenuItem, beforeOpen As Func(Of Boolean), Optional kategorie As String = "")
        ' With an empty kategorie the Bestand, Mandant and Person submenus are rebuilt in turn;
        ' otherwise only the named one is. On FastReport, General.init runs before the catalogue
        ' is loaded, as in buildContextMenu.
        If My.Settings.fr Then
            FastReportViewer.General.init()
            Dim dict As Dictionary(Of String, List(Of FastReportViewer.ReportElement)) = FastReportViewer.ReportVerwaltung.loadReports("", "")
            If kategorie = "" Then
                addToKategorieFastReports(mnuDrucken, beforeOpen, dict, "Bestand")
                addToKategorieFastReports(mnuDrucken, beforeOpen, dict, "Mandant")
                addToKategorieFastReports(mnuDrucken, beforeOpen, dict, "Person")
            Else
                addToKategorieFastReports(mnuDrucken, beforeOpen, dict, kategorie)
            End If
        Else
            Dim latebinding As New LateBinding("CrystalReportsViewer.dll")
            Dim dict = latebinding.LoadMethod("CrystalReportsViewer.ReportVerwaltung", Nothing, "loadReports", "", "")
            If kategorie = "" Then
                addToKategorieCrystalReports(mnuDrucken, beforeOpen, dict, "Bestand")
                addToKategorieCrystalReports(mnuDrucken, beforeOpen, dict, "Mandant")
                addToKategorieCrystalReports(mnuDrucken, beforeOpen, dict, "Person")
            Else
                addToKategorieCrystalReports(mnuDrucken, beforeOpen, dict, kategorie)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the drop-down entry whose text matches kategorie, ignoring case and outer spaces, and
    ''' clears it so a rebuild adds nothing twice. Each visible report is then filed under one
    ''' submenu per keyword that check accepts, and that submenu is created on first use. Keywords
    ''' "Prognose, Beihilfe" put the report into both submenus; a report without keywords adds
    ''' nothing. Leaf items carry kategorie as Name and {report, beforeOpen} as Tag, which click
    ''' reads back.
    ''' </summary>
    Private Shared Sub addToKategorieFastReports(mnuDrucken As ToolStripMenuItem, beforeOpen As Func(Of Boolean),
                                          dict As Dictionary(Of String, List(Of FastReportViewer.ReportElement)), kategorie As String)
        If dict.ContainsKey(kategorie) Then
            For Each item As ToolStripMenuItem In mnuDrucken.DropDownItems
                If item.Text.ToLower.Trim = kategorie.ToLower.Trim Then
                    item.DropDownItems.Clear()
                    For Each rpt As FastReportViewer.ReportElement In dict(kategorie)
                        If rpt.Visibility Then
                            ' Prefixing "" turns a Nothing Keywords value into an empty string,
                            ' for which Split returns no entries.
                            Dim keywords As String = "" & rpt.Keywords
                            For Each keyword As String In keywords.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                                Try
                                    ' " beihilfe" becomes "Beihilfe", and a one-letter keyword
                                    ' keeps an empty tail. A keyword of only spaces trims to "",
                                    ' so Substring throws and the Catch below handles it.
                                    keyword = keyword.Trim.Substring(0, 1).ToUpper & keyword.Trim.Substring(1)
                                    ' No flags are passed, so the optional defaults of True apply
                                    ' and only the global module switches decide here.
                                    If Not check(keyword) Then Continue For
                                    Dim found As Boolean = False
                                    For Each menu As ToolStripMenuItem In item.DropDownItems
                                        If menu.Name = keyword Then
                                            Dim reportName As String = rpt.ToString
                                            Dim mnu As New ToolStripMenuItem
                                            mnu.Name = kategorie
                                            mnu.Text = reportName
                                            mnu.Tag = New Object() {rpt, beforeOpen}
                                            AddHandler mnu.Click, AddressOf click
                                            menu.DropDownItems.Add(mnu)
                                            found = True
                                            Exit For
                                        End If
                                    Next
                                    If Not found Then
                                        Dim mnuKeyword As New ToolStripMenuItem
                                        mnuKeyword.Name = keyword
                                        mnuKeyword.Text = keyword
                                        mnuKeyword.Tag = keyword
                                        item.DropDownItems.Add(mnuKeyword)
                                        Dim reportName As String = rpt.ToString
                                        Dim mnu As New ToolStripMenuItem
                                        mnu.Name = kategorie
                                        mnu.Text = reportName
                                        mnu.Tag = New Object() {rpt, beforeOpen}
                                        AddHandler mnu.Click, AddressOf click
                                        mnuKeyword.DropDownItems.Add(mnu)
                                    End If
                                Catch ex As Exception
                                    ' A failure on one keyword is shown together with the report
                                    ' name, and the loop goes on with the next keyword.
                                    MsgBox(ex.Message & ":" & rpt.Name)
                                End Try
                            Next
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a right-click menu for one client or person, showing only keyword groups that the
    ''' loaded data makes relevant. It uses the same grouping as addToKategorieFastReports but adds
    ''' groups directly to ctx.Items.
    ''' </summary>
    Public Shared Sub buildContextMenu(id As Long, ctx As ContextMenuStrip)
        FastReportViewer.General.init()
        Dim loads As New Dictionary(Of String, List(Of FastReportViewer.ReportElement))
        Dim ctl As Control = ctx.SourceControl
        Dim kategorie As String

        ' Any source control other than the Mandant tab and panels gives Person, including the
        ' ATZ, BH and Jubi panels.
        Select Case ctl.Name
            Case MANDANT_TAB, MANDANT_PANEL4, MANDANT_PANEL5
                kategorie = "Mandant"
            Case Else
                kategorie = "Person"
        End Select
        Dim beihilfen As Boolean = False
        Dim ATZ As Boolean = False
        Dim jubis As Boolean = False
        Dim value As String
        If kategorie = "Mandant" Then
            ' For Mandant the query covers every person whose mid equals id, one row per person;
            ' for Person it returns only the row with that id. Jub2 counts all rows of
            ' PersJubAllgemein, so it has the same value on every row.
            value = "SELECT Person.ID, ATZJN, BeihilfeVJN, BeihilfePJN, count(PersJUB.Jahr) as Jub1, (SELECT count(Jahr) FROM PersJubAllgemein) as Jub2 FROM (Person LEFT JOIN PersJUB ON PersJUB.PersId=Person.ID) WHERE mid=" & id & " GROUP BY ATZJN, BeihilfeVJN, BeihilfePJN, Person.ID"
        Else
            value = "SELECT Person.ID, ATZJN, BeihilfeVJN, BeihilfePJN, count(PersJUB.Jahr) as Jub1, (SELECT count(Jahr) FROM PersJubAllgemein) as Jub2 FROM (Person LEFT JOIN PersJUB ON PersJUB.PersId=Person.ID) WHERE id = " & id & " GROUP BY ATZJN, BeihilfeVJN, BeihilfePJN, Person.ID"
        End If
        Dim ds As clsMultiDS = New clsMultiDS(value, "Person", hpr5Conn, False, Nothing, False)
        For Each dr As DataRow In ds.DataTable("Person").Rows
            ' The flags only ever turn on: one person with ATZ, a Beihilfe mark or any anniversary
            ' row is enough. The panel names force the matching flag even when no row comes back.
            If dr.Item("ATZJN") Or ctl.Name = ATZ_PANEL Then ATZ = True
            If dr.Item("BeihilfeVJN") Or dr.Item("BeihilfePJN") Or ctl.Name = BH_PANEL23 Then beihilfen = True
            If dr.Item("Jub1") <> 0 Or dr.Item("Jub2") <> 0 Or ctl.Name = JUBI_PANEL22 Then jubis = True
        Next
        Dim reports As Dictionary(Of String, List(Of FastReportViewer.ReportElement)) = FastReportViewer.ReportVerwaltung.loadReports("", "")
        ' A category missing from the catalogue leaves the menu empty, as in buildMnuDrucken.
        If Not reports.ContainsKey(kategorie) Then Exit Sub
        For Each rpt As FastReportViewer.ReportElement In reports(kategorie)
            If rpt.Visibility Then
                Dim keywords As String = "" & rpt.Keywords
                For Each keyword As String In keywords.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                    Try
                        keyword = keyword.Trim.Substring(0, 1).ToUpper & keyword.Trim.Substring(1)
                        ' Here the data flags are passed, so the Beihilfe, Altersteilzeit and
                        ' Jubiläum groups also need matching records, not just the module switch.
                        If Not check(keyword, beihilfen, ATZ, jubis) Then Continue For
                        Dim found As Boolean = False
                        ' ctx is not cleared in this method, so a keyword group already present by
                        ' Name takes further reports instead of getting a twin.
                        For Each mnuItem As ToolStripMenuItem In ctx.Items
                            If mnuItem.Name = keyword Then
                                Dim reportName As String = rpt.ToString
                                Dim mnu As New ToolStripMenuItem
                                mnu.Name = kategorie
                                mnu.Text = reportName
                                ' The Tag holds only the report, so click finds no beforeOpen for
                                ' context-menu items.
                                mnu.Tag = New FastReportViewer.ReportElement() {rpt}
                                AddHandler mnu.Click, AddressOf click
                                mnuItem.DropDownItems.Add(mnu)
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            Dim mnuKeyword As New ToolStripMenuItem
                            mnuKeyword.Name = keyword
                            mnuKeyword.Text = keyword
                            mnuKeyword.Tag = keyword
                            ctx.Items.Add(mnuKeyword)
                            Dim reportName As String = rpt.ToString
                            Dim mnu As New ToolStripMenuItem
                            mnu.Name = kategorie
                            mnu.Text = reportName
                            mnu.Tag = New FastReportViewer.ReportElement() {rpt}
                            AddHandler mnu.Click, AddressOf click
                            mnuKeyword.DropDownItems.Add(mnu)
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message & ":" & rpt.Name)
                    End Try
                Next
            End If
        Next
    End Sub

    Public Shared Sub updateCrystalReports(assVersion As String, file32 As String, file64 As String)
        If Not My.Settings.fr Then
            Dim latebinding As New LateBinding("CrystalReportsViewer.dll")
            latebinding.LoadMethod("CrystalReportsViewer.General", Nothing, "updateCrystalReports", assVersion, file32, file64)
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when a known keyword's module switch is off, or for Beihilfe,
    ''' Altersteilzeit and Jubiläum when the matching flag is False; unknown keywords pass. Example:
    ''' "Beihilfe" with glob_beih on and beihilfe False gives False, while "Prognose" with
    ''' glob_prognose on falls through to True.
    ''' </summary>
    Private Shared Function check(keyword As String, Optional beihilfe As Boolean = True, Optional ATZ As Boolean = True,
                          Optional jubilaeum As Boolean = True) As Boolean
        ' The keyword is lowercased and trimmed first, so "Jubiläum" from a keyword list matches
        ' the literal with the umlaut.
        Select Case keyword.ToLower.Trim
            Case "vergleichszins"
                If Not glob_7jahreZins Then Return False
            Case "beihilfe"
                If Not glob_beih Then Return False
                Return beihilfe
            Case "altersteilzeit"
                If Not glob_atz Then Return False
                Return ATZ
            Case "jubiläum"
                If Not glob_Jubilaeum Then Return False
                Return jubilaeum
            Case "modifikation"
                If Not glob_RTModify Then Return False
            Case "prognose"
                If Not glob_prognose Then Return False
            Case "liquidität"
                If Not glob_liquiditaet Then Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Unlike the FastReport variant there is no keyword grouping and no check filter: every
    ''' visible report goes straight into the category submenu. dict is Object, so ContainsKey, Item
    ''' and the report members are resolved at run time.
    ''' </summary>
    Private Shared Sub addToKategorieCrystalReports(mnuDrucken As ToolStripMenuItem, beforeOpen As Func(Of Boolean), dict As Object, kategorie As String)
        If dict.ContainsKey(kategorie) Then
            For Each item As ToolStripMenuItem In mnuDrucken.DropDownItems
                If item.Text.ToLower.Trim = kategorie.ToLower.Trim Then
                    item.DropDownItems.Clear()
                    For Each rpt In dict.Item(kategorie)
                        If Not rpt.Visibility Then
                        Else
                            Dim reportName As String = rpt.ToString
                            Dim mnu As New ToolStripMenuItem
                            mnu.Name = kategorie
                            mnu.Text = reportName
                            mnu.Tag = New Object() {rpt, beforeOpen}
                            AddHandler mnu.Click, AddressOf click
                            item.DropDownItems.Add(mnu)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the report behind a menu item. It gathers the selection, builds a fresh viewer,
    ''' configures it and shows it.
    ''' </summary>
    Private Shared Sub click(sender As Object, e As EventArgs)
        Dim ts As ToolStripMenuItem = sender
        Dim tsReport As Object = ts.Tag(0)
        Dim beforeOpen As Func(Of Boolean) = Nothing
        ' Drucken menu items carry {report, beforeOpen}. Context-menu items carry a one-element
        ' array, so beforeOpen stays Nothing for them.
        If ts.Tag.Length > 1 Then beforeOpen = ts.Tag(1)
        Dim kategorie As String = ts.Name
        Dim gd As String = "0"
        Dim ip As Integer = 0
        Dim beil As String = frmBestandFunc.globFrmBestand.buildCustom
        ' gd stays "0" when no client is selected. With a selection, a Mandant report uses the
        ' buildCustom string when it is not empty, otherwise the first selected client's Tag;
        ' other categories always take the Tag.
        If frmBestandFunc.globFrmBestand.lstMandanten.SelectedItems.Count Then
            If beil <> "" And kategorie = "Mandant" Then
                gd = beil
            Else
                gd = frmBestandFunc.globFrmBestand.lstMandanten.SelectedItems.Item(0).Tag
            End If
        End If
        If frmBestandFunc.globFrmBestand.lstPersonen.SelectedItems.Count Then
            ip = CInt(frmBestandFunc.globFrmBestand.lstPersonen.SelectedItems.Item(0).Tag)
        End If
        ' When gd is a bracketed custom selection, the first selected client's Tag is used
        ' instead, since the close callback converts this value with CLng as a single id.
        Dim eakteId As String = If(gd.StartsWith("("), CStr(frmBestandFunc.globFrmBestand.lstMandanten.SelectedItems.Item(0).Tag), gd)
        Dim connstring As String = hpr5Conn.ConnStr
        ' The password is appended to the connection string only for servers other than Access.
        If hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then connstring &= ";password=" & hpr5Conn.pw
        ' beforeOpen runs before the viewer is built, and its Boolean result is not checked.
        If beforeOpen IsNot Nothing Then beforeOpen()
        Dim reporter As New HPR6.ReportViewer(My.Application.Info.Version.ToString, "1.0.4", "1.0.9", connstring, hpr5Conn)
        ' When the viewer closes, grdEakte is refilled through Eakte.fillGridEakte for the
        ' selected client.
        reporter.setOnClose(Function()
                                Eakte.fillGridEakte(frmBestandFunc.globFrmBestand.grdEakte, CLng(eakteId))
                            End Function)
        reporter.setNachPNRSortieren(sysparFNC.getSysPar("PersSort", "") = "N")
        reporter.setLblMandant(sysparFNC.getSysPar("BeschriftungMandant", ""))
        reporter.setRelevanteBerichteAnzeigen(My.Settings.relevanteBerichte)
        ' All settings come before DSToFRX.loadAll, which receives the configured viewer, and
        ' showDialog runs last.
        reporter.setKategorie(kategorie)
        reporter.setReport(tsReport)
        reporter.setGutachten(sysparFNC.getSysPar("GutaReport", ""))
        ' setPerson receives the Integer ip in its string form; 0 stands for no selected person.
        reporter.setMandant(gd)
        reporter.setPerson(ip)
        reporter.setBestand(sqlServer.SQLBestand)
        reporter.setAnonymisieren(CBool(sysparFNC.getSysPar("OPT_ANO_PERSNR", True)),
                                     CBool(sysparFNC.getSysPar("OPT_ANO_NAME", True)))
        DSToFRX.loadAll(reporter)
        reporter.showDialog()
    End Sub

    ''' <summary>
    ''' Extension of report files for the active engine; getReports strips it from the Gutachten
    ''' file name.
    ''' </summary>
    Public Shared Function getFilter() As String
        If My.Settings.fr Then
            Return ".frx"
        Else
            Return ".rpt"
        End If
    End Function

    ''' <summary>
    ''' Modullos export für druckläufe/fachverfahren...
    ''' </summary>
    ''' <param name="report">Report Number</param>
    ''' <param name="kategorie">Kategorie</param>
    ''' <param name="mid">ID des zu exportierenden Elements (Mandantenname im Drucklauf, PNR im Fachverfahren)</param>
    ''' <param name="reportTitle">Die Headline des Reports</param>
    ''' <param name="fileName">Der Ziel-FileName</param>
    Public Sub exportToPdf(report As String, kategorie As String, mid As Integer, reportTitle As String, fileName As String)
        ' The FastReport path uses a new FRViewer of its own rather than frmFastReport. It loads
        ' the report, sets Kategorie, ID and Headline, and calls showReport before the PDF export.
        ' The Crystal path depends on the frmCrystalReport created by the constructor.
        If My.Settings.fr Then
            Dim fr As New FastReportViewer.FRViewer
            fr.loadReport(report)
            fr.setParam("Kategorie", kategorie)
            fr.setParam("ID", mid)
            fr.setParam("Headline", reportTitle)
            fr.showReport()
            fr.exportReportToPDF(fileName)
        Else
            frmCrystalReport.exportToPDF(report, kategorie, mid, reportTitle, fileName)
        End If
    End Sub

    ''' <summary>
    ''' Modullos export für druckläufe/fachverfahren...
    ''' </summary>
    ''' <param name="report">Report Number</param>
    ''' <param name="kategorie">Kategorie</param>
    ''' <param name="mid">ID des zu exportierenden Elements (Mandantenname im Drucklauf, PNR im Fachverfahren)</param>
    ''' <param name="reportTitle">Die Headline des Reports</param>
    ''' <param name="drucker">Name des Ziel-Druckers</param>
    ''' <param name="duplex">duplex drucken?</param>
    Public Sub exportToPrinter(report As String, kategorie As String, mid As Integer, reportTitle As String, drucker As String, duplex As Boolean)
        ' Same sequence as exportToPdf, ending with output to the named printer and the duplex
        ' choice instead of a file.
        If My.Settings.fr Then
            Dim fr As New FastReportViewer.FRViewer
            fr.loadReport(report)
            fr.setParam("Kategorie", kategorie)
            fr.setParam("ID", mid)
            fr.setParam("Headline", reportTitle)
            fr.showReport()
            fr.exportReportToPrinter(drucker, duplex)
        Else
            frmCrystalReport.exportToPrinter(report, kategorie, mid, reportTitle, drucker, duplex)
        End If
    End Sub

End Class

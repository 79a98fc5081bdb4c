' Reads FastReport .frx files from a report folder and builds ReportElement headers from each
' report's description, name and version. It then groups the headers for display by report level.
' getReports is the core path: it keeps a header cache per file name, stored in
' My.Settings.ReportsCache, and reloads a file only when its write time no longer matches.
' Visibility and headline are always laid over the headers from the ReportsDesc setting via
' loadFromSettings. loadReports filters the headers by search text and sorts them into the
' Bestand, Mandant and Person lists. The grid methods write ReportsDesc, clear its cache and
' reload the grid.
Imports System.IO

'''<summary>
''' Zentrale Klasse für das Laden und Anzeigen von Reports
'''</summary>
Public Module ReportVerwaltung

#Region " Publics/Constants "

    ''' <summary>
    ''' Report types as read from the first description line; loadReports also uses them as group
    ''' keys.
    ''' </summary>
    Public Const BESTAND = "Bestand"
    Public Const MANDANT = "Mandant"
    Public Const PERSON = "Person"

#End Region

#Region " Privates "


#End Region

#Region " Suchworte "

    ''' <summary>
    ''' Maps each main search term to its synonyms, and getAcronym folds a synonym back to its main
    ''' term. A new dictionary is built on every call.
    ''' </summary>
    Public Function getKeyWords() As Dictionary(Of String, String())
        Dim keywords As New Dictionary(Of String, String())
        keywords.Add("mandanten", {"mitglieder", "gruppen"})
        keywords.Add("personen", {"zusagen", "aktive(r)", "renter", "versorgungsempfaenger"})
        keywords.Add("versorgung", {"barwerte", "teilwerte"})
        keywords.Add("vergleichszins", {"zins2", "7-jahres-zins", "10-jahres-zins"})
        keywords.Add("beihilfe", {"bh"})
        keywords.Add("altersteilzeit", {"atz"})
        keywords.Add("jubiläum", {"jubilaeum", "jubi"})
        keywords.Add("zinsaufwand", {"zinsanteil"})
        keywords.Add("unterschiedsbetrag", {"übergang2018"})
        keywords.Add("unvervallbar", {"unverfallen"})
        keywords.Add("modifikation", {"biometrische-wahrscheinlichkeiten"})
        keywords.Add("prognose", {"hochrechnung"})
        keywords.Add("vektoren", {"vektor"})
        keywords.Add("liquidität", {"wahrscheinliche-verpflichtungen"})
        Return keywords
    End Function

    ''' <summary>
    ''' Flattens the dictionary so that each main term is followed by its synonyms, e.g. mandanten,
    ''' mitglieder, gruppen, personen, zusagen, and so on, in the order the dictionary yields its
    ''' keys.
    ''' </summary>
    Public Function getList(keywords As Dictionary(Of String, String())) As List(Of String)
        Dim lstKeywords As New List(Of String)
        For Each key In keywords.Keys
            lstKeywords.Add(key)
            For Each sw In keywords(key)
                lstKeywords.Add(sw)
            Next
        Next
        Return lstKeywords
    End Function

    ''' <summary>
    ''' The input is lower-cased and trimmed before matching. A main term returns itself, a synonym
    ''' returns its key (e.g. " ATZ " gives "altersteilzeit") and an unknown word returns an empty
    ''' string.
    ''' </summary>
    Public Function getAcronym(keywords As Dictionary(Of String, String()), keyword As String) As String
        If keywords.ContainsKey(keyword.ToLower.Trim) Then
            Return keyword.ToLower.Trim
        End If
        For Each key In keywords.Keys
            For Each sw In keywords(key)
                If sw = keyword.ToLower.Trim Then Return key
            Next
        Next
        Return ""
    End Function

#End Region

#Region " Reports verwalten "

    ''' <summary>
    ''' Builds the header for one .frx file. It returns Nothing when the file is missing or loading
    ''' fails, and a load failure is shown in a message box.
    ''' </summary>
    Private Function GetReportElement(ByVal path As String) As ReportElement
        Try
            If Not File.Exists(path) Then Return Nothing
            Using report As New FastReport.Report
                report.Load(path)
                Dim rp As New ReportElement(path, "")

                Dim desc As String = report.ReportInfo.Description
                Try
                    ' The description is expected as three lines: type, category, and a line whose
                    ' text after the first colon is the keyword list, e.g. "Person", "Zusagen",
                    ' "Stichworte: bh, atz". If a part is missing, the catch stores the whole
                    ' description as Type, so loadReports groups the report only if that text
                    ' equals a type constant.
                    Dim parts = desc.Split(Constants.vbCrLf)
                    rp.Type = parts(0).Trim
                    rp.Category = parts(1).Trim
                    rp.Keywords = parts(2).Split(":")(1).Trim
                Catch ex As Exception
                    rp.Type = desc
                End Try

                rp.Name = report.ReportInfo.Name
                rp.Version = report.ReportInfo.Version

                'Die Oeffentlichkeit wird aus den Settings geladen
                Dim dict = ReportVerwaltung.loadFromSettings(True)
                ' Settings entries are Datei|Aktiv|Headline, matched by file name, so index 1 is
                ' the visibility and index 2 the headline.
                If dict.ContainsKey(rp.FileName) Then
                    rp.Headline = dict(rp.FileName)(2)
                    rp.Visibility = dict(rp.FileName)(1)
                End If

                Return rp
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lays the current settings over a header taken from the cache, so that grid changes show even
    ''' when the file itself is not read again.
    ''' </summary>
    Private Function RefreshSettings(report As ReportElement) As ReportElement
        If report Is Nothing Then Return Nothing
        Dim dict = ReportVerwaltung.loadFromSettings(True)
        If dict.ContainsKey(report.FileName) Then
            report.Headline = dict(report.FileName)(2)
            report.Visibility = dict(report.FileName)(1)
        End If
        Return report
    End Function

    ''' <summary>
    ''' The standard folder is Reports below the directory returned by General.getProgramData.
    ''' </summary>
    Private Function GetDefaultReportsFolder() As String
        Return Path.Combine(General.getProgramData(), "Reports")
    End Function

    ''' <summary>
    ''' Cache der Berichtsköpfe je Dateiname, in My.Settings.ReportsCache eine SerializeData-Zeile je Datei
    ''' </summary>
    Dim dictCache As Dictionary(Of String, ReportElement) = Nothing

    ''' <summary>
    ''' Liefert die Berichte filter*.frx eines Ordners ("" ist der Standardordner). Mit useCache wird eine
    ''' Datei nur neu gelesen, wenn ihre Änderungszeit (LastChangeTimeUTC) nicht mehr stimmt; Sichtbarkeit
    ''' und Überschrift kommen immer frisch aus den Settings. Neu gelesene Köpfe gehen in den Cache.
    ''' </summary>
    Public Function getReports(path As String, filter As String, useCache As Boolean) As List(Of ReportElement)
        Dim lst As New List(Of ReportElement)
        If String.IsNullOrWhiteSpace(path) Then path = GetDefaultReportsFolder()
        If Not Directory.Exists(path) Then Return lst

        ' The cache is built from the setting once per process run. Lines without a file name
        ' after deserialising are dropped, and a later line for the same file replaces an earlier
        ' one.
        If dictCache Is Nothing Then
            dictCache = New Dictionary(Of String, ReportElement)
            For Each line In ("" & My.Settings.ReportsCache).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim rp As New ReportElement()
                rp.DeserializeData(line)
                If rp.FileName IsNot Nothing Then dictCache(rp.FileName) = rp
            Next
        End If

        Dim changed As Boolean = False
        ' filter is a file name prefix, so "H" matches H*.frx.
        For Each datei In Directory.GetFiles(path, filter & "*.frx")
            Dim rp As ReportElement = Nothing
            ' A cached header is reused only when caching is requested and its stored UTC write
            ' time equals the file's current one. Otherwise the file is read again and its header
            ' replaces the cache entry.
            If useCache AndAlso dictCache.TryGetValue(IO.Path.GetFileName(datei), rp) AndAlso rp.LastChangeTimeUTC.HasValue AndAlso
                    DateTimeEquals(rp.LastChangeTimeUTC.Value, IO.File.GetLastWriteTimeUtc(datei)) Then
                rp = RefreshSettings(rp)
            Else
                rp = GetReportElement(datei)
                ' Unreadable files are left out of both the result and the cache.
                If rp Is Nothing Then Continue For
                dictCache(rp.FileName) = rp
                changed = True
            End If
            lst.Add(rp)
        Next

        ' The whole cache, including entries from other folders, is written back only when at
        ' least one header was read again.
        If changed Then
            My.Settings.ReportsCache = String.Join(vbLf, dictCache.Values.Select(Function(r) r.SerializeData()))
            My.Settings.Save()
        End If
        Return lst
    End Function

    ''' <summary>
    ''' Returns up to three groups keyed by the type constants. A key exists only when its group
    ''' holds at least one report.
    ''' </summary>
    Public Function loadReports(Optional path As String = "", Optional keywords As String = "") As Dictionary(Of String, List(Of ReportElement))
        Dim dictOut As New Dictionary(Of String, List(Of ReportElement))
        Try
            If String.IsNullOrWhiteSpace(path) Then path = GetDefaultReportsFolder()
            Dim reports = ReportVerwaltung.getReports(path, "H", True)
            For Each report In reports
                ' A non-empty search text must match the report. An empty one keeps every report.
                If keywords <> "" AndAlso Not fitsKeywords(report, keywords) Then Continue For
                If report Is Nothing Then Continue For
                ' Groups are cumulative: a Person report goes into all three lists, a Mandant
                ' report into Bestand and Mandant, and a Bestand report only into Bestand.
                If report.Type = BESTAND Or report.Type = MANDANT Or report.Type = PERSON Then
                    If dictOut.ContainsKey(BESTAND) Then
                        dictOut(BESTAND).Add(report)
                    Else
                        Dim lst As New List(Of ReportElement)
                        lst.Add(report)
                        dictOut.Add(BESTAND, lst)
                    End If
                End If
                If report.Type = MANDANT Or report.Type = PERSON Then
                    If dictOut.ContainsKey(MANDANT) Then
                        dictOut(MANDANT).Add(report)
                    Else
                        Dim lst As New List(Of ReportElement)
                        lst.Add(report)
                        dictOut.Add(MANDANT, lst)
                    End If
                End If
                If report.Type = PERSON Then
                    If dictOut.ContainsKey(PERSON) Then
                        dictOut(PERSON).Add(report)
                    Else
                        Dim lst As New List(Of ReportElement)
                        lst.Add(report)
                        dictOut.Add(PERSON, lst)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        ' An exception ends the loop silently, so the caller gets the groups filled so far. Each
        ' list is sorted by comparing Number as a string, so "10" comes before "9".
        If dictOut.ContainsKey(PERSON) Then dictOut(PERSON).Sort(Function(r1, r2) r1.Number.CompareTo(r2.Number))
        If dictOut.ContainsKey(MANDANT) Then dictOut(MANDANT).Sort(Function(r1, r2) r1.Number.CompareTo(r2.Number))
        If dictOut.ContainsKey(BESTAND) Then dictOut(BESTAND).Sort(Function(r1, r2) r1.Number.CompareTo(r2.Number))
        Return dictOut
    End Function

    ''' <summary>
    ''' First the whole search text is tried: a name or headline that starts with it, or a Number
    ''' equal to it, accepts the report at once. Otherwise each comma-separated term must occur in
    ''' the keywords or equal the category, so "bh,zins" needs both terms. Matching ignores case and
    ''' looks for substrings, so "zins" also matches "zins2".
    ''' </summary>
    Private Function fitsKeywords(report As ReportElement, keywords As String) As Boolean
        keywords = keywords.ToLower.Trim
        Dim search = keywords.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
        If keywords = "" Then Return True
        If report.Name.ToLower.Trim.StartsWith(keywords) Then Return True
        If report.Headline.ToLower.Trim.StartsWith(keywords) Then Return True
        If report.Number.Trim = keywords Then Return True
        For Each kw In search
            kw = kw.Trim
            If Not ("" & report.Keywords).Trim.ToLower.Contains(kw) AndAlso ("" & report.Category).ToLower.Trim <> kw Then Return False
        Next
        Return True
    End Function

#End Region

#Region " Report Settings "

    ''' <summary>
    ''' Dictionary um die Settings zu cachen
    ''' </summary>
    Dim dictFromSettings As Dictionary(Of String, String()) = Nothing

    ''' <summary>
    ''' Lade die Reports mit Beschreibungen aus den Settings
    ''' </summary>
    Public Function loadFromSettings(useCache As Boolean) As Dictionary(Of String, String())
        ' ReportsDesc is parsed once and reused unless useCache is False. Entries are split on ';'
        ' and fields on '|'. Entries with fewer than three fields are skipped, and the first entry
        ' for a file name wins. Callers get the shared cached instance.
        If dictFromSettings Is Nothing Or Not useCache Then
            Dim dict As New Dictionary(Of String, String())
            Dim settings As String = My.Settings.ReportsDesc
            For Each kv In settings.Split(";")
                If kv.Trim <> "" Then
                    Dim parts = kv.Split("|")
                    If parts.Length >= 3 Then
                        If Not dict.ContainsKey(parts(0)) Then dict.Add(parts(0), parts)
                    End If
                End If
            Next
            dictFromSettings = dict
        End If
        Return dictFromSettings
    End Function

    ''' <summary>
    ''' Speichere die Reportliste aus dem Grid in die Settings
    ''' </summary>
    Public Sub saveSettingsFromGridView(grd As DataGridView)
        ' Writes one Datei|Aktiv|Headline; entry per grid row, the format that loadFromSettings
        ' parses.
        Dim settings As String = ""
        ' EndEdit commits a cell still being edited, so its value is included in the saved string.
        grd.EndEdit()
        For Each row As DataGridViewRow In grd.Rows
            settings = settings & (row.Cells("Datei").Value & "|" & row.Cells("Aktiv").Value & "|" & row.Cells("Headline").Value & ";")
        Next
        My.Settings.ReportsDesc = settings
        My.Settings.Save()
        ' Clearing the settings cache makes the next loadFromSettings read the new string, so the
        ' reload below shows the saved state.
        dictFromSettings = Nothing
        loadSettingsToGridView(grd)
    End Sub

    ''' <summary>
    ''' Lade die Reportliste in das Grid
    ''' </summary>
    Public Sub loadSettingsToGridView(grd As DataGridView)
        ' Bypasses the cache, so each file is read afresh and the stored cache is written again.
        ' Rows are filled in Number order.
        Dim lst = ReportVerwaltung.getReports("", "H", False)
        lst.Sort(Function(r1, r2) r1.Number.CompareTo(r2.Number))
        grd.Rows.Clear()
        For Each report In lst
            If report Is Nothing Then Continue For
            Dim row = grd.Rows(grd.Rows.Add())
            row.Cells("Aktiv").Value = report.Visibility
            row.Cells("HeadLine").Value = report.Headline
            row.Cells("Beschreibung").Value = report.ToString
            row.Cells("Datei").Value = report.FileName
            row.Cells("Version").Value = report.Version
        Next
    End Sub

#End Region

End Module

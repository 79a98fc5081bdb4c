' Keeps a cached list of Crystal Reports descriptions and turns it into the report choices the
' program offers. readReportDesc builds the list from a settings string that saveReportDesc writes
' back. It drops entries whose file is gone, sets each entry's visibility from feature flags, and
' adds titled .rpt files in crx_lib that are not yet listed. The list lives in colReports; while
' that is Nothing, the public getters load it first, and reloadReports clears the setting to force
' a full rescan. getReports filters the list by a requested level into sorted "file |title"
' strings, and getReportFileFromTitle and getHeadline map a title or file name back to a path or
' headline.
Option Strict Off
Option Explicit On
Imports CrystalDecisions.CrystalReports.Engine
Module ReportDesc

    Friend repName As String

    ''' <summary>
    ''' One report entry as kept in colReports and as one ";"-separated record of
    ''' My.Settings.ReportsDesc. fileName holds the bare file name without a directory, and the path
    ''' is rebuilt with crx_lib wherever it is needed.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> Friend Class reportsDesc
        Friend fileName As String
        ''' <summary>
        ''' Title text shown to the user and used by getReportFileFromTitle as the lookup key.
        ''' </summary>
        Friend Beschreibung As String
        Friend aktiv As Boolean
        ''' <summary>
        ''' Report level, read from the report's KeywordsInReport. getReports compares it with the
        ''' requested level, by equality on the server path and by string order on the Access path.
        ''' </summary>
        Friend ebene As String
        ''' <summary>
        ''' Headline text, read only from the fifth settings field; entries found by scanning files
        ''' keep the empty default.
        ''' </summary>
        Friend headLine As String = ""
        ''' <summary>
        ''' Whether getReports and the non-"gutachten" branch of getReportFileFromTitle consider
        ''' this entry.
        ''' </summary>
        Friend visible As Boolean
        ''' <summary>
        ''' Taken from ReportComments. During the file scan this value is the category that decides
        ''' visibility, and it is saved but not read back from the settings.
        ''' </summary>
        Friend subject As String
        ''' <summary>
        ''' Taken from ReportSubject; saveReportDesc does not write it, so it is lost after a reload
        ''' from settings.
        ''' </summary>
        Friend version As String
    End Class

    ''' <summary>
    ''' Nothing means not loaded yet: getReports, getReportFileFromTitle, getColReports and
    ''' getHeadline call readReportDesc in that case. Once loaded, an empty collection stays as it
    ''' is and is not reloaded.
    ''' </summary>
    Friend colReports As Collection = Nothing
    ''' <summary>
    ''' Replaces the cache and persists it at once. The argument must not be Nothing, because
    ''' saveReportDesc reads its Count.
    ''' </summary>
    Friend Sub setColReports(ByVal newColReports As Collection)
        colReports = newColReports
        saveReportDesc()
    End Sub

    ''' <summary>
    ''' Loads one report file and builds an entry from its summary info, or returns Nothing when the
    ''' title is empty or any exception occurs. Exit Function inside Try still runs the Finally
    ''' block, so the document is closed and disposed on every path.
    ''' </summary>
    Private Function fillReport(ByVal path As String) As reportsDesc
        Dim rpt As New ReportDocument
        Try
            rpt.Load(path)
            Dim summaryInfo As CrystalDecisions.CrystalReports.Engine.SummaryInfo
            summaryInfo = rpt.SummaryInfo
            If Not summaryInfo.ReportTitle Is Nothing Then
                If summaryInfo.ReportTitle.Length > 0 Then
                    Dim desc As New reportsDesc
                    ' Keeps only the part after the last backslash, e.g. "D:\rep\HPR514.rpt" gives
                    ' "HPR514.rpt"; a name without a backslash is kept whole.
                    Dim iPos As Integer = path.LastIndexOf("\")
                    If iPos > -1 Then
                        desc.fileName = path.Substring(iPos + 1)
                    Else
                        desc.fileName = path
                    End If
                    desc.aktiv = True
                    desc.ebene = summaryInfo.KeywordsInReport
                    desc.Beschreibung = summaryInfo.ReportTitle
                    ' The description that callers compare on ends up as the fixed text
                    ' "Gutachten". The report title only decides whether an entry is returned at
                    ' all.
                    desc.Beschreibung = "Gutachten"
                    desc.visible = True
                    desc.subject = summaryInfo.ReportComments
                    desc.version = summaryInfo.ReportSubject

                    fillReport = desc
                    Exit Function
                End If
            End If
            summaryInfo = Nothing
        Catch ex As Exception
        Finally
            rpt.Close()
            rpt.Dispose()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a new Collection of "file |title" strings for the requested level, sorted by title
    ''' through addColSortet, with the configured Gutachten report appended last. colReports itself
    ''' is not filtered; only the returned copy is.
    ''' </summary>
    Friend Function getReports(ByVal ebene As String) As Collection
        Dim col As New Collection
        If colReports Is Nothing Then
            readReportDesc()
        End If

        ' Please leave the following lines in here in order to alwayse
        ' take into account possible new reports or new descriptions

        Dim gutachtenReport As String = getSysPar("GutaReport", "")
        ' Reread on every call, so a report set in the system parameter "GutaReport" is picked up
        ' without reloading the cache. It is added to colReports in memory only, without saving.
        If gutachtenReport <> "" Then
            Dim newReportDesc As reportsDesc = fillReport(gutachtenReport)
            If Not newReportDesc Is Nothing Then
                Dim alreadyListed As Boolean = False
                For Each known As reportsDesc In colReports
                    ' An entry counts as already listed when the file names match ignoring case
                    ' and the descriptions match exactly, so repeated calls do not add the report
                    ' twice.
                    If String.Compare(known.fileName, newReportDesc.fileName, ignoreCase:=True) = 0 AndAlso known.Beschreibung = newReportDesc.Beschreibung Then
                        alreadyListed = True
                        Exit For
                    End If
                Next
                If Not alreadyListed Then
                    colReports.Add(newReportDesc)
                End If
            End If
        End If

        ' The two person variants share the "Person" reports, and an empty level means the
        ' "Bestand" level.
        If ebene = "DirtyPerson" Or ebene = "NewPerson" Then
            ebene = "Person"
        End If
        If ebene = "" Then
            ebene = "Bestand"
        End If

        ' The server path keeps an entry when its level equals the request, or keeps all levels
        ' for "Bestand"/"Mandant". The Access path, and the case where hpr5Conn is Nothing, uses a
        ' string-order comparison instead.
        If hpr5Conn IsNot Nothing AndAlso hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
            For x As Integer = 1 To colReports.Count
                Dim desc As reportsDesc = colReports(x)
                ' Files starting with "RALDATOR-" are listed only when PrConst.customer equals the
                ' one value tested here, ignoring case.
                If Not desc.fileName.ToUpper.StartsWith("RALDATOR-") OrElse PrConst.customer.ToUpper = "BELVETEC" Then
                    If desc.aktiv Then
                        Select Case ebene
                            ' At these two levels every active, visible entry is listed regardless
                            ' of its own level.
                            Case "Bestand", "Mandant"
                                If Not col.Contains(desc.Beschreibung) Then
                                    If desc.visible Then
                                        ' Builds the short key part, e.g. "HPR603.rpt" gives "603"
                                        ' and "HPR602E Kopie.rpt" gives "602E". With title
                                        ' "Ergebnis" the item becomes "603 |Ergebnis".
                                        Dim fileName As String = desc.fileName.Replace("HPR", "").Replace(".rpt", "").Replace(".RPT", "")
                                        If fileName.IndexOf(" ") > -1 Then
                                            fileName = fileName.Substring(0, fileName.IndexOf(" "))
                                        End If
                                        ' A second entry with the same key gets an extra space
                                        ' after the bar, "603 | Ergebnis". A third one would
                                        ' collide again, and the swallowed exception simply drops
                                        ' it.
                                        If col.Contains(fileName + " |" + desc.Beschreibung) Then
                                            Try
                                                addColSortet(col, fileName + " | " + desc.Beschreibung)
                                            Catch ex As Exception
                                            End Try
                                        Else
                                            addColSortet(col, fileName + " |" + desc.Beschreibung)
                                        End If
                                    End If
                                End If
                            Case Else
                                ' Outside "Bestand"/"Mandant" only entries whose stored level
                                ' equals the normalised request are listed.
                                If desc.ebene = ebene Then
                                    If Not col.Contains(desc.Beschreibung) Then
                                        If desc.visible Then
                                            Dim fileName As String = desc.fileName.Replace("HPR", "").Replace(".rpt", "").Replace(".RPT", "")
                                            If fileName.IndexOf(" ") > -1 Then
                                                fileName = fileName.Substring(0, fileName.IndexOf(" "))
                                            End If
                                            If col.Contains(fileName + " |" + desc.Beschreibung) Then
                                                Try
                                                    addColSortet(col, fileName + " | " + desc.Beschreibung)
                                                Catch ex As Exception
                                                End Try
                                            Else
                                                addColSortet(col, fileName + " |" + desc.Beschreibung)
                                            End If
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                End If
            Next
            ' This branch returns here, so the getGutachten call after the If is reached only from
            ' the Access branch.
            col = getGutachten(gutachtenReport, col)
            Return col
        Else
            For x As Integer = 1 To colReports.Count
                Dim desc As reportsDesc = colReports(x)
                If Not desc.fileName.ToUpper.StartsWith("RALDATOR-") OrElse PrConst.customer.ToUpper = "BELVETEC" Then
                    ' Levels are compared as strings. For a "Bestand" request, "Person" and
                    ' "Mandant" both qualify because they sort after "Bestand"; for a "Person"
                    ' request, "Bestand" does not. "Server" entries are always excluded here.
                    If desc.aktiv AndAlso desc.ebene <> "Server" AndAlso desc.ebene >= ebene AndAlso (Not col.Contains(desc.Beschreibung)) AndAlso desc.visible Then
                        Dim fileName As String = desc.fileName.Replace("HPR", "").Replace(".rpt", "").Replace(".RPT", "")
                        If fileName.IndexOf(" ") > -1 Then
                            fileName = fileName.Substring(0, fileName.IndexOf(" "))
                        End If
                        If col.Contains(fileName + " |" + desc.Beschreibung) Then
                            Try
                                addColSortet(col, fileName + " | " + desc.Beschreibung)
                            Catch ex As Exception
                            End Try
                        Else
                            addColSortet(col, fileName + " |" + desc.Beschreibung)
                        End If
                    End If
                End If
            Next
            ' Makes sure the result entry is offered unless glob_NurAtz is set. It is appended at
            ' the end and is not placed in title order.
            If Not glob_NurAtz Then
                If Not col.Contains("603 |Ergebnis") Then
                    col.Add("603 |Ergebnis", "603 |Ergebnis")
                End If
            End If
        End If
        col = getGutachten(gutachtenReport, col)
        Return col
    End Function

    ''' <summary>
    ''' Loads the configured report again through fillReport and appends its "file |title" item
    ''' without a key, after any sorted items. When getReports already listed the report under the
    ''' same key, it is not added twice.
    ''' </summary>
    Private Function getGutachten(ByVal gutachtenReport As String, ByVal col As Collection) As Collection
        If gutachtenReport <> "" Then
            Dim newReportDesc As reportsDesc = fillReport(gutachtenReport)
            If Not newReportDesc Is Nothing Then
                ' Unlike getReports, the name is not cut at the first space, so a file name
                ' containing a space yields a key that does not match the item listed earlier.
                Dim fileName As String = newReportDesc.fileName.Replace("HPR", "").Replace(".rpt", "").Replace(".RPT", "")
                If Not col.Contains(fileName + " |" + newReportDesc.Beschreibung) Then
                    col.Add(fileName + " |" + newReportDesc.Beschreibung)
                End If
            End If
        End If
        Return col
    End Function

    ''' <summary>
    ''' Inserts text into col ordered by the part after the first "|", using the item itself as key.
    ''' A duplicate key throws, and the callers either catch this or have checked Contains first.
    ''' </summary>
    Private Sub addColSortet(ByVal col As Collection, ByVal text As String)
        If col.Count = 0 Then
            col.Add(text, text)
        Else
            Dim x As Integer
            For x = 1 To col.Count
                ' Stops at the first item whose title part is greater than or equal to the new
                ' one. E.g. with "601 |Bestand" and "603 |Ergebnis" present, "604 |Anwartschaft"
                ' stops at x=1 and goes first. The leading space of a " | " item also takes part
                ' in the comparison.
                If col(x).ToString.Substring(col(x).ToString.IndexOf("|") + 1).CompareTo(text.Substring(text.ToString.IndexOf("|") + 1)) > -1 Then
                    Exit For
                End If
            Next
            ' x is Count+1 after a full loop, meaning no larger title was found, so the item is
            ' appended.
            If x > col.Count Then
                col.Add(text, text)
            Else
                ' The third argument of Add inserts the item before the given existing item.
                col.Add(text, text, col(x))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes an inventory text file listing each report file with its title, level and parameter
    ''' names. Every exception is swallowed, so a failure just leaves a partial or missing file.
    ''' </summary>
    Private Sub readReportDesc4Doku()
        Try
            Dim rpt As New ReportDocument
            Dim fn As String
            ' Any existing inventory is deleted first, so the appending writer below starts on an
            ' empty file.
            If Dir("C:\HPRReportsInventar.txt") <> "" Then
                Kill("C:\HPRReportsInventar.txt")
            End If
            Using outFile As New IO.StreamWriter("C:\HPRReportsInventar.txt", True, System.Text.Encoding.Default)
                ' Dir with a pattern starts the listing, and Dir() without arguments at the end of
                ' the loop returns the next match.
                fn = Dir(crx_lib + "\*.rpt")
                Do Until fn Is Nothing
                    ' One line per file: name, colon, tab, then title and level, another tab, and
                    ' the parameter names each followed by ";". Files without a title get only the
                    ' name.
                    outFile.Write(fn + ": ")
                    rpt.Load(My.Application.Info.DirectoryPath + "\reports\" + fn)
                    outFile.Write(vbTab)
                    Dim summaryInfo As CrystalDecisions.CrystalReports.Engine.SummaryInfo
                    summaryInfo = rpt.SummaryInfo
                    If Not summaryInfo.ReportTitle Is Nothing Then
                        If summaryInfo.ReportTitle.Length > 0 Then
                            Dim desc As New reportsDesc
                            Dim iPos As Integer = fn.LastIndexOf("\")
                            If iPos > -1 Then
                                desc.fileName = fn.Substring(iPos + 1)
                            Else
                                desc.fileName = fn
                            End If
                            desc.aktiv = True
                            desc.ebene = summaryInfo.KeywordsInReport
                            desc.Beschreibung = summaryInfo.ReportTitle
                            outFile.Write(desc.Beschreibung + " - ")
                            outFile.Write(desc.ebene + " - ")
                            outFile.Write(vbTab)
                            If rpt.ParameterFields.Count > 0 Then
                                For Each pf As CrystalDecisions.Shared.ParameterField In rpt.ParameterFields
                                    outFile.Write(pf.ParameterFieldName + ";")
                                Next
                            End If
                        End If
                    End If
                    summaryInfo = Nothing
                    outFile.WriteLine("")
                    fn = Dir()
                Loop
                outFile.Close()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The empty setting gives readReportDesc nothing to restore. Every entry is then rebuilt from
    ''' the report files, plus the default "Ergebnis" entry, and the result is saved again.
    ''' </summary>
    Friend Sub reloadReports()
        My.Settings.ReportsDesc = ""
        readReportDesc()
    End Sub

    ''' <summary>
    ''' Rebuilds colReports in three steps. First it restores entries from the settings whose files
    ''' still exist in crx_lib, then it adds the default "Ergebnis" entry if hpr603.rpt was not
    ''' among them, then it scans crx_lib for titled reports not yet listed. Finally it saves the
    ''' result.
    ''' </summary>
    Private Sub readReportDesc()
        Dim rpt As New ReportDocument
        ' Files the scan below never loads, compared as lower-case names followed by ";".
        Dim vorgabe As String = "hpr603.rpt;gutatext0.rpt;gutatext1.rpt;"
        ' Set when the settings contain hpr603.rpt, in which case no default "Ergebnis" entry is
        ' added after the loop.
        Dim infoALV As Boolean = False

        ' Replaced before the directory check, so a missing crx_lib leaves an empty collection
        ' that the getters will not reload.
        colReports = New Collection

        If Not System.IO.Directory.Exists(crx_lib) Then
            Exit Sub
        End If
        globFrmBestand.StatusStripInfo.Text = "Lade Drucklisten..."
        Dim allDefFiles() As String = System.IO.Directory.GetFiles(crx_lib, "*.rpt")
        ' Number of characters to cut from each path returned by GetFiles to get the bare file
        ' name.
        Dim cutCharFromFileName As Integer = (crx_lib + "\").Length

        Dim desc As reportsDesc
        Try
            For Each rptSingle As String In My.Settings.ReportsDesc.Split(";")
                Application.DoEvents()
                desc = New reportsDesc
                Dim arr() As String
                ' Skips short pieces such as the empty one after the final ";". A longer piece
                ' with fewer than four "|" fields raises an index error, and the Catch below ends
                ' the whole load.
                If rptSingle.Length > 5 Then
                    arr = rptSingle.Split("|")
                    If arr(0).ToLower = "hpr603.rpt" Then
                        infoALV = True
                    End If

                    ' Entries with this description are dropped when read, and
                    ' getReportFileFromTitle maps that title to HPR603.rpt through its fixed
                    ' table.
                    If arr(1).Equals("ergebnis reduziert", StringComparison.CurrentCultureIgnoreCase) Then
                        GoTo Label_NextReportFromSettings
                    End If
                    desc.fileName = arr(0)
                    ' An entry survives only if its file is still in crx_lib, compared on the full
                    ' path ignoring case.
                    Dim verifyFileFoundInDefreports As Boolean = False
                    For Each rptInDefName As String In allDefFiles
                        Dim resultComp As Integer = String.Compare(IO.Path.Combine(crx_lib, desc.fileName), rptInDefName, ignoreCase:=True)
                        If resultComp = 0 Then
                            verifyFileFoundInDefreports = True
                            Exit For
                        End If
                    Next
                    If verifyFileFoundInDefreports Then
                        desc.Beschreibung = arr(1)
                        ' saveReportDesc writes Booleans as "True"/"False", which CBool reads
                        ' back.
                        desc.aktiv = CBool(arr(2))
                        desc.ebene = arr(3)
                        If arr.Length > 4 Then
                            Try
                                desc.headLine = arr(4)
                            Catch ex As Exception
                            End Try
                        End If
                        ' The key is upper case except for a lower-case "hpr" prefix, e.g.
                        ' "HPR603.rpt" gives "hpr603.RPT" and "torlalin1.rpt" gives
                        ' "TORLALIN1.RPT". For each listed file, the stored visible flag is
                        ' ignored and the value comes from the feature flags.
                        Select Case If(desc.fileName.ToUpper.StartsWith("HPR"), "hpr" & desc.fileName.ToUpper.Substring(3), desc.fileName.ToUpper)
                            Case "hpr603BW2.RPT"
                                desc.visible = False
                            Case "hpr601.RPT"
                                desc.visible = True
                            Case "hpr602.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr602E.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr603.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr604.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr605.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr606.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr608.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr609.RPT"
                                desc.visible = False
                            Case "hpr610.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr611.RPT"
                                desc.visible = glob_beih
                            Case "hpr612.RPT"
                                desc.visible = glob_atz
                            Case "hpr613.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr614.RPT"
                                desc.visible = option_gutachten
                            Case "hpr615.RPT"
                                desc.visible = glob_beih
                            Case "hpr616.RPT"
                                desc.visible = glob_atz
                            Case "hpr617.RPT"
                                desc.visible = Not (glob_NurAtz Or glob_NurJubi)
                            Case "hpr618.RPT"
                                desc.visible = False
                            Case "hpr619.RPT"
                                desc.visible = glob_beih
                            Case "hpr620.RPT"
                                desc.visible = glob_Jubilaeum
                            Case "hpr621.RPT"
                                desc.visible = glob_Jubilaeum
                            Case "hpr6K02.RPT"
                                desc.visible = False
                            Case "hpr6K03.RPT"
                                desc.visible = False
                            Case "hpr602B.RPT"
                                desc.visible = False
                            Case "hpr602EB.RPT"
                                desc.visible = False
                            Case "hpr603B.RPT"
                                desc.visible = False
                            Case "hpr604B.RPT"
                                desc.visible = False
                            Case "hpr605B.RPT"
                                desc.visible = False
                            Case "hpr606B.RPT"
                                desc.visible = False
                            Case "hpr608B.RPT"
                                desc.visible = False
                            Case "hpr609B.RPT"
                                desc.visible = False
                            Case "hpr610B.RPT"
                                desc.visible = False
                            Case "hpr611B.RPT"
                                desc.visible = False
                            Case "hpr612B.RPT"
                                desc.visible = False
                            Case "hpr613B.RPT"
                                desc.visible = False
                            Case "hpr614B.RPT"
                                desc.visible = False
                            Case "hpr615B.RPT"
                                desc.visible = False
                            Case "hpr616B.RPT"
                                desc.visible = False
                            Case "hpr617B.RPT"
                                desc.visible = False
                            Case "hpr618B.RPT"
                                desc.visible = False
                            Case "hpr619B.RPT"
                                desc.visible = False
                            Case "hpr620B.RPT"
                                desc.visible = False
                            Case "hpr621B.RPT"
                                desc.visible = False
                            Case "hpr6K02B.RPT"
                                desc.visible = False
                            Case "hpr6K03B.RPT"
                                desc.visible = False
                            Case "hpr622.RPT"
                                desc.visible = glob_prognose
                            Case "hpr623.RPT"
                                desc.visible = glob_prognose
                            Case "hpr626.RPT", "hpr627.RPT"
                                desc.visible = False
                            Case "hpr6K11.RPT"
                                ' HPR6K11 can be shown under option_gutachten only when HPR614.rpt
                                ' is absent from crx_lib.
                                If Dir(IO.Path.Combine(crx_lib, "HPR614.rpt")) = "" Then
                                    desc.visible = option_gutachten
                                Else
                                    desc.visible = False
                                End If
                            Case "hpr625.RPT"
                                desc.visible = False
                            ' Shown only with PrConst.TORLALINVersion or isEntwUmgebung, and one
                            ' marker in the title text is replaced.
                            Case "TORLALIN1.RPT", "TORLALIN2.RPT", "TORLALIN3.RPT"
                                desc.visible = PrConst.TORLALINVersion Or isEntwUmgebung
                                desc.Beschreibung = desc.Beschreibung.Replace("DHIK", "TORLALIN")
                            Case "hpr634.RPT", "hpr636.RPT"
                                desc.visible = False
                            Case "hpr639.RPT"
                                ' The stored description is replaced on every load, depending on
                                ' glob_beih.
                                If Not glob_beih Then
                                    desc.Beschreibung = "Übersicht mit Zinsanteil PR"
                                Else
                                    desc.Beschreibung = "Übersicht mit Zinsanteil PR/Beihilfe"
                                End If
                                desc.visible = True
                            Case "hpr648.RPT"
                                ' For this file and all unlisted files the sixth stored field
                                ' decides visibility. Without that field the default is glob_beamt
                                ' here and True below.
                                If arr.Length > 5 Then
                                    desc.visible = CBool(arr(5))
                                Else
                                    desc.visible = glob_beamt
                                End If
                            Case Else
                                If arr.Length > 5 Then
                                    desc.visible = CBool(arr(5))
                                Else
                                    desc.visible = True
                                End If
                        End Select
                        colReports.Add(desc)
                    End If
                End If
' Target of the GoTo above, so dropped entries are not added to colReports.
Label_NextReportFromSettings:
            Next
            'Damit im Formular Gutachten - Einstellungen (btnSuchen) in cmbRep auch immer Eintrag "Ergebnis" landet
            If Not infoALV Then
                ' The default entry points to HPR603.rpt even when that file is missing from
                ' crx_lib.
                desc = New reportsDesc
                desc.Beschreibung = "Ergebnis"
                desc.aktiv = True
                desc.ebene = "Person"
                desc.fileName = "HPR603.rpt"
                desc.headLine = ""
                desc.visible = True

                colReports.Add(desc)
            End If

            'An dieser Stelle alle zur Verfügung stehenden Datei durchlaufen, 
            'um jene Reports hinzuzufügen, die noch nicht in Settings Object gespeichert worden sind
            For Each reportFileFullPath As String In allDefFiles
                ' Strips the crx_lib prefix, e.g. for crx_lib "D:\rep", "D:\rep\HPR601.rpt" gives
                ' "HPR601.rpt".
                Dim justFileName As String = reportFileFullPath.Substring(cutCharFromFileName)
                Dim infoInSettings As Boolean = False
                Application.DoEvents()
                For Each desc In colReports
                    ' Matching is by suffix ignoring case, so an entry named "HPR601.rpt" also
                    ' counts for a file named "XHPR601.rpt".
                    If justFileName.ToLower.EndsWith(desc.fileName.ToLower) Then
                        infoInSettings = True
                        Exit For
                    End If
                Next
                ' Files ending in "b.rpt", names containing "HPRSUB" and the files in vorgabe are
                ' never added by the scan.
                If Not infoInSettings AndAlso Not justFileName.ToLower.EndsWith("b.rpt") Then
                    Application.DoEvents()
                    If justFileName.ToUpper.IndexOf("HPRSUB") <= -1 Then
                        If vorgabe.IndexOf(justFileName.ToLower + ";") = -1 Then
                            globFrmBestand.StatusStripInfo.Text = "Prüfe " + justFileName
                            rpt.Load(IO.Path.Combine(crx_lib, justFileName))
                            Dim summaryInfo As CrystalDecisions.CrystalReports.Engine.SummaryInfo
                            summaryInfo = rpt.SummaryInfo
                            If Not summaryInfo.ReportTitle Is Nothing Then
                                If summaryInfo.ReportTitle.Length > 0 Then
                                    Dim visible As Boolean = True
                                    ' The report's comment field acts as a category: each category
                                    ' is hidden unless its feature flag is set,
                                    ' "Produktaufteilung" is always hidden, and other values are
                                    ' hidden when glob_NurAtz or glob_NurJubi is set.
                                    Select Case summaryInfo.ReportComments
                                        Case "Produktaufteilung"
                                            visible = False
                                        Case "Gutachten"
                                            If Not option_gutachten Then
                                                visible = False
                                            End If
                                        Case "ATZ"
                                            If Not glob_atz Then
                                                visible = False
                                            End If
                                        Case "Jubi"
                                            If Not glob_Jubilaeum Then
                                                visible = False
                                            End If
                                        Case "Beihilfe"
                                            If Not glob_beih Then
                                                visible = False
                                            End If
                                        Case Else
                                            If (glob_NurAtz Or glob_NurJubi) Then
                                                visible = False
                                            End If
                                    End Select
                                    desc = New reportsDesc
                                    Dim iPos As Integer = justFileName.LastIndexOf("\")
                                    If iPos > -1 Then
                                        desc.fileName = justFileName.Substring(iPos + 1)
                                    Else
                                        desc.fileName = justFileName
                                    End If
                                    desc.aktiv = True
                                    desc.ebene = summaryInfo.KeywordsInReport
                                    desc.Beschreibung = summaryInfo.ReportTitle
                                    desc.visible = visible
                                    desc.subject = summaryInfo.ReportComments
                                    desc.version = summaryInfo.ReportSubject

                                    ' Newly found reports get no headline and are saved with the
                                    ' rest below, so the next load restores them from the
                                    ' settings.
                                    colReports.Add(desc)
                                End If
                            End If
                            summaryInfo = Nothing
                            rpt.Close()
                        End If
                    End If
                End If
            Next
            ' Reached only when no exception occurred, so a failed load keeps the partial list in
            ' memory without saving it.
            saveReportDesc()
        Catch ex As Exception
            ' Without the main form the error is not shown. In that case the method leaves before
            ' the status text reset at its end.
            If globFrmBestand Is Nothing Then
                Exit Sub
            Else
                MsgBox("Fehler in Zeile 401: " + ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End If
        End Try
        globFrmBestand.StatusStripInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Maps a display title to a full path in crx_lib, or returns "" when nothing matches. The
    ''' returned path is not checked for existence.
    ''' </summary>
    Friend Function getReportFileFromTitle(ByVal title As String) As String
        If colReports Is Nothing Then readReportDesc()
        Dim desc As reportsDesc
        Dim i As Integer
        ' For "gutachten" in any case, hpr514.rpt is preferred if listed, then the first entry
        ' with that description. Visibility is not checked in this branch.
        If title.ToLower = "gutachten" Then
            For i = 1 To colReports.Count
                desc = colReports(i)
                If desc.fileName.ToLower = "hpr514.rpt" Then
                    Return IO.Path.Combine(crx_lib, desc.fileName)
                End If
            Next
            For i = 1 To colReports.Count
                desc = colReports(i)
                If desc.Beschreibung.ToLower = title.ToLower Then
                    Return IO.Path.Combine(crx_lib, desc.fileName)
                End If
            Next
        Else
            ' Other titles match only visible entries, ignoring case, and the first match in list
            ' order wins.
            For Each desc In colReports
                If desc.visible AndAlso String.Compare(desc.Beschreibung, title, ignoreCase:=True) = 0 Then
                    Return IO.Path.Combine(crx_lib, desc.fileName)
                End If
            Next
        End If
        ' Fallback for titles not found above, compared case-sensitively. "Ergebnis reduziert"
        ' lands here because readReportDesc drops that entry.
        Select Case title
            Case "Ergebnis"
                Return IO.Path.Combine(crx_lib, "HPR603.rpt")
            Case "Ergebnis reduziert"
                Return IO.Path.Combine(crx_lib, "HPR603.rpt")
            Case "Erweiterte Übersicht"
                Return IO.Path.Combine(crx_lib, "HPR602E.rpt")
            Case "Teilwertentwicklung je Mandant getrennt"
                Return IO.Path.Combine(crx_lib, "HPR608.rpt")
            Case "Teilwertentwicklung getrennt"
                Return IO.Path.Combine(crx_lib, "HPR609.rpt")
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Serialises colReports as "file|title|aktiv|ebene|headLine|visible|subject;" per entry, the
    ''' layout readReportDesc parses.
    ''' </summary>
    Private Sub saveReportDesc()
        Dim save As New System.Text.StringBuilder
        Dim desc As reportsDesc
        For i As Integer = 1 To colReports.Count
            desc = colReports(i)
            ' A "|" or ";" inside any field would shift or split the fields when the string is
            ' read back.
            save.Append(desc.fileName).Append("|").Append(desc.Beschreibung).Append("|").Append(desc.aktiv).Append("|").Append(desc.ebene).Append("|").Append(desc.headLine).Append("|").Append(desc.visible).Append("|").Append(desc.subject).Append(";")
        Next
        My.Settings.ReportsDesc = save.ToString()
    End Sub

    ''' <summary>
    ''' Returns the shared collection itself, so changes made by a caller affect every function in
    ''' this module.
    ''' </summary>
    Friend Function getColReports() As Collection
        If colReports Is Nothing Then
            readReportDesc()
        End If
        Return colReports
    End Function

    ''' <summary>
    ''' Returns the trimmed headline of the first entry matching reportName, or "" if none matches.
    ''' </summary>
    Friend Function getHeadline(ByVal reportName As String) As String
        If colReports Is Nothing Then
            readReportDesc()
        End If
        For i As Integer = 1 To colReports.Count
            Dim desc As reportsDesc = colReports(i)
            ' Matches either the exact file name, ignoring case, or any reportName that contains
            ' it, so a full path such as "D:\rep\HPR603.rpt" finds "HPR603.rpt".
            If String.Compare(desc.fileName, reportName, ignoreCase:=True) = 0 Or reportName.IndexOf(desc.fileName, StringComparison.CurrentCultureIgnoreCase) > -1 Then
                ' Concatenating with "" turns a Nothing headline into an empty string before Trim.
                Return ("" & desc.headLine).Trim()
            End If
        Next
        Return ""
    End Function
End Module

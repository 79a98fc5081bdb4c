' Reads Crystal Reports summary data from report files into ReportElement objects and merges
' per-file settings kept in My.Settings.ReportsDesc. The settings string is parsed into a shared
' cache keyed by file name. saveSettingsFromGridView writes the grid back to that string, clears
' the cache and reloads the grid, so later reads see the new values. loadReports groups reports by
' their Type keyword into Bestand, Mandant and Person lists.
Partial Public Module ReportVerwaltung

   Public Const BESTAND As String = "Bestand"
   Public Const MANDANT As String = "Mandant"
   Public Const PERSON As String = "Person"

   ''' <summary>
   ''' Parsed settings mapping a file name to its fields (file, active flag, headline). Nothing
   ''' means not yet parsed or cleared by a save.
   ''' </summary>
   Private dictFromSettings As Dictionary(Of String, String()) = Nothing

   Private Function GetReportElement(path As String) As ReportElement
      Try
         If Not IO.File.Exists(path) Then
            Return Nothing
         End If
         Dim lb As New CRLatebinding
         ' The report document is created by late binding and disposed by Using once its keywords,
         ' title and subject are copied.
         Using report = lb.newObject("CrystalDecisions.CrystalReports.Engine.ReportDocument", Nothing)
            report.Load(path)
            Dim rE = New ReportElement(path) With {
               .Type = report.SummaryInfo.KeywordsInReport,
               .Name = report.SummaryInfo.ReportTitle,
               .Version = report.SummaryInfo.ReportSubject
            }
            ' Settings fields 1 and 2 override the constructor defaults. A flag text that is not a
            ' Boolean throws and ends in the message box below.
            Dim dict = loadFromSettings(True)
            If dict.ContainsKey(rE.FileName) Then
               rE.Headline = dict(rE.FileName)(2)
               rE.Visibility = CType(dict(rE.FileName)(1), Boolean)
            End If
            Return rE
         End Using
      Catch ex As Exception
         MsgBox(ex.Message)
         Return Nothing
      End Try
   End Function

   Private Function RefreshSettings(report As ReportElement) As ReportElement
      ' Reapplies the cached flag and headline to an existing element; Nothing passes through.
      If report Is Nothing Then Return Nothing
      Dim dict = loadFromSettings(True)
      If dict.ContainsKey(report.FileName) Then
         report.Headline = dict(report.FileName)(2)
         report.Visibility = CType(dict(report.FileName)(1), Boolean)
      End If
      Return report
   End Function

   Private Function GetDefaultReportsFolder() As String
      Return IO.Path.Combine(General.getProgramData, "Reports")
   End Function

   Public Function getReportFileFromTitle(title As String, Optional path As String = "") As String

      If String.IsNullOrWhiteSpace(path) Then
         path = GetDefaultReportsFolder()
      End If

      For Each r In getReports(path, "HPR", True)
         ' Only the report's title is trimmed, not the given one. The first match wins, and no
         ' match returns an empty string.
         If r IsNot Nothing AndAlso
            r.Name.Trim = title Then
            Return IO.Path.Combine(path, r.FileName)
         End If
      Next

      Return ""

   End Function

   Public Function getHeadline(title As String, Optional path As String = "", Optional filter As String = "HPR") As String

      If String.IsNullOrWhiteSpace(path) Then
         path = GetDefaultReportsFolder()
      End If

      For Each r In getReports(path, filter, True)
         ' Concatenating with "" turns a Nothing headline into an empty string.
         If r.Name.Trim = title.Trim Then Return "" & r.Headline
      Next

      Return ""

   End Function

   Public Function loadReports(Optional path As String = "", Optional gutachten As String = "") As Dictionary(Of String, List(Of ReportElement))
      Dim retVal As New Dictionary(Of String, List(Of ReportElement))
      Try
         If String.IsNullOrWhiteSpace(path) Then
            path = GetDefaultReportsFolder()
         End If
         Dim rpts = getReports(path, "HPR", True)

         Try
            ' The extra file is added only when no listed report has the same file name. Errors
            ' here are swallowed, so the other reports still load.
            If Not gutachten = "" Then
               Dim exists = False
               For Each r In rpts
                  If My.Computer.FileSystem.GetName(gutachten) = r.FileName Then
                     exists = True
                  End If
               Next
               If Not exists Then
                  ' GetReportElement may add Nothing here; the grouping loop skips such entries.
                  rpts.Add(GetReportElement(gutachten))
               End If
            End If
         Catch ex As Exception
         End Try

         For Each report In rpts
            If report IsNot Nothing Then
               ' Groups are cumulative: Bestand takes all three types, Mandant takes Mandant and
               ' Person, and Person takes only Person. A Person report therefore appears in all
               ' three lists, and any other type appears in none.
               If report.Type = BESTAND Or report.Type = MANDANT Or report.Type = PERSON Then
                  If retVal.ContainsKey(BESTAND) Then
                     retVal(BESTAND).Add(report)
                  Else
                     Dim lst As New List(Of ReportElement)
                     lst.Add(report)
                     retVal.Add(BESTAND, lst)
                  End If
               End If
               If report.Type = MANDANT Or report.Type = PERSON Then
                  If retVal.ContainsKey(MANDANT) Then
                     retVal(MANDANT).Add(report)
                  Else
                     Dim lst As New List(Of ReportElement)
                     lst.Add(report)
                     retVal.Add(MANDANT, lst)
                  End If
               End If
               If report.Type = PERSON Then
                  If retVal.ContainsKey(PERSON) Then
                     retVal(PERSON).Add(report)
                  Else
                     Dim lst As New List(Of ReportElement)
                     lst.Add(report)
                     retVal.Add(PERSON, lst)
                  End If
               End If
            End If
         Next

      Catch ex As Exception
      End Try
      ' Numbers compare as strings, so "10" sorts before "9". A key exists only if some report
      ' fell into it.
      If retVal.ContainsKey(PERSON) Then
         retVal(PERSON).Sort(Function(r1 As ReportElement, r2 As ReportElement) r1.Number.CompareTo(r2.Number))
      End If
      If retVal.ContainsKey(MANDANT) Then
         retVal(MANDANT).Sort(Function(r1 As ReportElement, r2 As ReportElement) r1.Number.CompareTo(r2.Number))
      End If
      If retVal.ContainsKey(BESTAND) Then
         retVal(BESTAND).Sort(Function(r1 As ReportElement, r2 As ReportElement) r1.Number.CompareTo(r2.Number))
      End If
      Return retVal
   End Function

   Public Function loadFromSettings(useCache As Boolean) As Dictionary(Of String, String())

      ' Parses only when nothing is cached or useCache is False. For example, the row
      ' "a.rpt|True|Kopf" becomes key "a.rpt" with all three fields. Rows with fewer than three
      ' fields are skipped, and for a repeated file name the first row wins.
      If dictFromSettings Is Nothing Or Not useCache Then
         Dim retVal As New Dictionary(Of String, String())
         Dim fromSettings = My.Settings.ReportsDesc
         For Each row In fromSettings.Split(";"c)
            If Not row.Trim = "" Then
               Dim words = row.Split("|"c)
               If words.Length >= 3 AndAlso
               Not retVal.ContainsKey(words(0)) Then
                  retVal.Add(words(0), words)
               End If
            End If
         Next
         dictFromSettings = retVal
      End If

      Return dictFromSettings

   End Function

   Public Sub saveSettingsFromGridView(grd As DataGridView)
      Dim toSave = ""
      ' EndEdit commits a cell still being edited, so its value is saved too.
      grd.EndEdit()
      For Each r As DataGridViewRow In grd.Rows
         toSave &= r.Cells("Datei").Value & "|" & r.Cells("Aktiv").Value & "|" & r.Cells("Headline").Value & ";"
      Next
      My.Settings.ReportsDesc = toSave
      My.Settings.Save()
      ' Clearing the cache makes the reload below parse the newly saved string.
      dictFromSettings = Nothing
      loadSettingsToGridView(grd)
   End Sub

   Public Sub loadSettingsToGridView(grd As DataGridView)
      Dim reports = getReports("", "HPR", False)
      ' Sorted by Number as strings; then the grid is refilled with one row per non-Nothing
      ' report.
      reports.Sort(Function(r1 As ReportElement, r2 As ReportElement) r1.Number.CompareTo(r2.Number))
      grd.Rows.Clear()
      For Each r In reports
         If r IsNot Nothing Then
            Dim row = grd.Rows(grd.Rows.Add())
            row.Cells("Aktiv").Value = r.Visibility
            row.Cells("HeadLine").Value = r.Headline
            row.Cells("Beschreibung").Value = r.ToString
            row.Cells("Datei").Value = r.FileName
            row.Cells("Version").Value = r.Version
         End If
      Next
   End Sub
End Module

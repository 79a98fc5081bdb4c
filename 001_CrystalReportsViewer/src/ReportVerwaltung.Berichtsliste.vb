Partial Public Module ReportVerwaltung

   ''' <summary>
   ''' Lists the report templates in path ("" = the default folder) whose file names start with
   ''' filter, e.g. "HPR605.rpt" for "HPR". The summary info of a template is read once and kept in
   ''' My.Settings.ReportsCache, keyed by file name and LastChangeTimeUTC; a changed or new file is
   ''' read again. Headline and visibility come from the stored settings.
   ''' </summary>
   Public Function getReports(path As String, filter As String, useCache As Boolean) As List(Of ReportElement)
      If String.IsNullOrWhiteSpace(path) Then
         path = GetDefaultReportsFolder()
      End If
      Dim retVal As New List(Of ReportElement)
      If Not IO.Directory.Exists(path) Then Return retVal

      Dim cache As New Dictionary(Of String, ReportElement)(StringComparer.OrdinalIgnoreCase)
      If useCache Then
         For Each line In ("" & My.Settings.ReportsCache).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim cached As New ReportElement
            cached.DeserializeData(line)
            If cached.FileName IsNot Nothing AndAlso Not cache.ContainsKey(cached.FileName) Then cache.Add(cached.FileName, cached)
         Next
      End If

      Dim newCache As New Text.StringBuilder
      For Each file In IO.Directory.GetFiles(path)
         Dim fileName = IO.Path.GetFileName(file)
         If Not fileName.StartsWith(filter, StringComparison.OrdinalIgnoreCase) OrElse
            Not IO.Path.GetExtension(file).Equals(".rpt", StringComparison.OrdinalIgnoreCase) Then Continue For
         Dim rE As ReportElement
         If cache.ContainsKey(fileName) AndAlso cache(fileName).LastChangeTimeUTC.HasValue AndAlso
            DateTimeEquals(cache(fileName).LastChangeTimeUTC.Value, IO.File.GetLastWriteTimeUtc(file)) Then
            rE = RefreshSettings(cache(fileName))
         Else
            rE = GetReportElement(file)
         End If
         If rE IsNot Nothing Then
            retVal.Add(rE)
            newCache.Append(rE.SerializeData).Append(vbLf)
         End If
      Next
      If newCache.ToString <> My.Settings.ReportsCache Then
         My.Settings.ReportsCache = newCache.ToString
         My.Settings.Save()
      End If
      Return retVal
   End Function

End Module

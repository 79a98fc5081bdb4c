' Checks an installation for expected folders, data files, libraries, help and script files,
' leftover VirtualStore copies and newer copies of the system database. Each public check builds
' German messages, one line per problem, and returns them trimmed, so an empty string means
' nothing was found. An exception inside a check is appended as its message rather than thrown.
' The two module fields hold the program-data and startup folders; they are set when the module is
' first used, and every check resolves its paths against them.
Imports System.IO

Module modInstallationCheck

    Friend programDataPath As String = General.getProgramData
    Friend programFilesPath As String = Application.StartupPath


    ''' <summary>
    ''' AReports and ReportsPB are required only when their GlobalVars flag is set; Dokumentation
    ''' and Import are looked for under the startup folder, the rest under program data.
    ''' </summary>
    Public Function checkFolders() As String
        Dim res As String = ""
        Try
            res &= checkFolderProgramData("Daten")
            If GlobalVars.glob_bestandsHochrechnung Then
                res &= checkFolderProgramData("AReports")
            End If
            res &= checkFolderProgramData("Reports")
            res &= checkFolderProgramData("ReportsDB")
            res &= checkFolderProgramData("ReportsDBV")
            If GlobalVars.glob_Planungsbaustein Then
                res &= checkFolderProgramData("ReportsPB")
            End If
            res &= checkFolderProgramFiles("Dokumentation")
            res &= checkFolderProgramFiles("Import")
        Catch ex As Exception
            res &= ex.Message & vbNewLine
        End Try
        Return res.Trim
    End Function

    Private Function checkFolderProgramData(dirName As String) As String
        Dim fullPath As String = Path.Combine(programDataPath, dirName)
        If My.Computer.FileSystem.DirectoryExists(fullPath) Then
            Return ""
        Else
            Return "Verzeichnis '" & dirName & "' exisitiert im Ordner '" & programDataPath & "' nicht!" & vbNewLine
        End If
    End Function

    Private Function checkFolderProgramFiles(dirName As String) As String
        Dim fullPath As String = Path.Combine(programFilesPath, dirName)
        If My.Computer.FileSystem.DirectoryExists(fullPath) Then
            Return ""
        Else
            Return "Verzeichnis '" & dirName & "' exisitiert im Ordner '" & programFilesPath & "' nicht!" & vbNewLine
        End If
    End Function

    ''' <summary>
    ''' Unlike checkFolders, this scans all five report folders regardless of the GlobalVars flags;
    ''' a missing folder adds nothing, because checkReportDir returns an empty string for it.
    ''' </summary>
    Public Function checkReportDirs() As String
        Dim res As String = ""
        Try
            res &= checkReportDir("AReports")
            res &= checkReportDir("Reports")
            res &= checkReportDir("ReportsDB")
            res &= checkReportDir("ReportsDBV")
            res &= checkReportDir("ReportsPB")
        Catch ex As Exception
            res &= ex.Message & vbNewLine
        End Try
        Return res.Trim
    End Function

    ''' <summary>
    ''' Stops at the first file whose extension does not end in rpt or frx and reports the folder
    ''' once; subfolders are not scanned. Because the test looks only at the end of the extension,
    ''' ".rpt" and ".frx" pass, as does any longer extension ending in those letters.
    ''' </summary>
    Private Function checkReportDir(dirName As String) As String
        Dim fullPath As String = Path.Combine(programDataPath, dirName)
        If Not My.Computer.FileSystem.DirectoryExists(fullPath) Then
            Return ""
        End If

        For Each file As String In My.Computer.FileSystem.GetFiles(fullPath)
            Dim fi As New FileInfo(file)
            If Not (fi.Extension.ToLower.EndsWith("rpt") Or fi.Extension.ToLower.EndsWith("frx")) Then
                Return "Im Ordner '" & dirName & "' sollten nur Dateien mit der Endung 'rpt' oder 'frx' existieren!" & vbNewLine
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Looks for six fixed files in the Daten folder under program data; each missing file adds its
    ''' own line.
    ''' </summary>
    Public Function checkDataDir() As String
        Dim res As String = ""
        Try
            res &= checkDataFile(programDataPath, "Daten", "hpr5db2.accdb")
            res &= checkDataFile(programDataPath, "Daten", "hpr6.accdb")
            res &= checkDataFile(programDataPath, "Daten", "hprhn.accdb")
            res &= checkDataFile(programDataPath, "Daten", "bestand.hpr")
            res &= checkDataFile(programDataPath, "Daten", "hpr5planung.mdb")
            res &= checkDataFile(programDataPath, "Daten", "hpr5system.mdb")
        Catch ex As Exception
            res &= ex.Message & vbNewLine
        End Try
        Return res.Trim
    End Function

    Private Function checkDataFile(programPath As String, dir As String, name As String) As String
        Dim fullPath As String = Path.Combine(programPath, dir, name)
        If My.Computer.FileSystem.FileExists(fullPath) Then
            Return ""
        Else
            Return "Im Ordner '" & dir & "' existiert die Datei '" & name & "' nicht!" & vbNewLine
        End If
    End Function

    ''' <summary>
    ''' Both outcomes return from inside the Try, so res is only used if building the path or the
    ''' existence check throws.
    ''' </summary>
    Public Function checkContextHelp() As String
        Dim res As String = ""
        Try
            Dim fullPath As String = Path.Combine(programDataPath, "HPR 6.chm")
            If My.Computer.FileSystem.FileExists(fullPath) Then
                Return ""
            Else
                Return "Die F1-Hilfe im Ordner '" & programDataPath & "' existiert nicht!"
            End If
        Catch ex As Exception
            res &= ex.Message & vbNewLine
        End Try
        Return res.Trim
    End Function

    Public Function checkSQLServerScript() As String
        Dim res As String = ""
        Try
            Dim fullPath As String = Path.Combine(programDataPath, "HPRSQLServer.sql")
            If My.Computer.FileSystem.FileExists(fullPath) Then
                Return ""
            Else
                Return "Das SQL-Server-Skript im Ordner '" & programDataPath & "' existiert nicht!"
            End If
        Catch ex As Exception
            res &= ex.Message & vbNewLine
        End Try
        Return res.Trim
    End Function

    Public Function checkInterop() As String
        Dim res As String = ""
        Try
            Dim fullPath As String = Path.Combine(programFilesPath, "Interop.JRO.dll")
            If My.Computer.FileSystem.FileExists(fullPath) Then
                Return ""
            Else
                Return "Die Interop-Bibliothek im Ordner '" & programFilesPath & "' existiert nicht!"
            End If
        Catch ex As Exception
            res &= ex.Message & vbNewLine
        End Try
        Return res.Trim
    End Function

    ''' <summary>
    ''' Checks six FastReport assemblies in the startup folder; checkLibrary adds one line for each
    ''' missing assembly.
    ''' </summary>
    Public Function checkFastReportViewer() As String
        Dim res As String = ""
        Try
            res &= checkLibrary(programFilesPath, "FastReport.dll")
            res &= checkLibrary(programFilesPath, "FastReport.Bars.dll")
            res &= checkLibrary(programFilesPath, "FastReport.Compat.dll")
            res &= checkLibrary(programFilesPath, "FastReport.DataVisualization.dll")
            res &= checkLibrary(programFilesPath, "FastReport.Editor.dll")
            res &= checkLibrary(programFilesPath, "FastReportViewer.dll")
        Catch ex As Exception
            res &= ex.Message & vbNewLine
        End Try
        Return res.Trim
    End Function

    Private Function checkLibrary(programPath As String, name As String) As String
        Dim fullPath As String = Path.Combine(programPath, name)
        If My.Computer.FileSystem.FileExists(fullPath) Then
            Return ""
        Else
            Return "Im Ordner '" & programPath & "' existiert die Bibliothek '" & name & "' nicht!" & vbNewLine
        End If
    End Function

    ''' <summary>
    ''' Lists the files left in the per-user VirtualStore mirror of the startup and program-data
    ''' folders, at the top level only.
    ''' </summary>
    Public Function checkVirtualStore() As String
        Dim result As String = ""
        Try
            Dim fullPathProgramFiles As String = programFilesPath
            ' Drops the drive letter and the backslash after the colon: "C:\Programme\HPR" gives
            ' "Programme\HPR", which is then placed under LocalApplicationData\VirtualStore. A
            ' path with no colon makes the index 1 lookup throw, and that exception's message is
            ' returned.
            Dim subDirProgramFiles As String = fullPathProgramFiles.Split(":"c)(1).Substring(1)
            Dim fullPathProgramData As String = programDataPath
            Dim subDirProgramData As String = fullPathProgramData.Split(":"c)(1).Substring(1)
            Dim vsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim vsProgramFiles As String = Path.Combine(vsPath, "VirtualStore", subDirProgramFiles)
            Dim vsProgramData As String = Path.Combine(vsPath, "VirtualStore", subDirProgramData)
            If My.Computer.FileSystem.DirectoryExists(vsProgramFiles) Then
                Dim roc As ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(vsProgramFiles)
                ' The heading is added only when files exist, so an empty mirror folder adds
                ' nothing.
                If roc.Count <> 0 Then
                    result &= "Im Schattenkopie-Verzeichnis '" & vsProgramFiles & "' existieren folgende Dateien:" & vbNewLine
                End If
                For Each file As String In roc
                    result &= file & vbNewLine
                Next
            End If
            If My.Computer.FileSystem.DirectoryExists(vsProgramData) Then
                Dim roc As ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(vsProgramData)
                If roc.Count <> 0 Then
                    result &= "Im Schattenkopie-Verzeichnis '" & vsProgramData & "' existieren folgende Dateien:" & vbNewLine
                End If
                For Each file As String In roc
                    result &= file & vbNewLine
                Next
            End If
        Catch ex As Exception
            result &= ex.Message & vbNewLine
        End Try

        Return result.Trim
    End Function

    ''' <summary>
    ''' Compares the release of the system database under Daten with every other hpr5system.mdb
    ''' found below the startup and program-data folders, and reports each copy with a higher
    ''' release; if the system database is missing, it returns no message.
    ''' </summary>
    Public Function checkSystemDB() As String
        Dim res As String = ""
        Try
            Dim sysPath As String = Path.Combine(programDataPath, "Daten", "hpr5system.mdb")
            If Not My.Computer.FileSystem.FileExists(sysPath) Then
                Return ""
            End If
            Dim release As Long = getVersion(sysPath)
            Dim list As List(Of String) = getSystemDBRecursive(programFilesPath)
            list.AddRange(getSystemDBRecursive(programDataPath))
            For Each dbPath As String In list
                ' The program-data search also finds the active database itself, and this exact
                ' path comparison skips it; a path that differs only in case carries the same
                ' release and so is not reported either.
                If Not dbPath.Trim = sysPath.Trim Then
                    Dim curRel As Long = getVersion(dbPath)
                    ' getVersion returns 0 on failure, so an unreadable copy is never reported. An
                    ' unreadable active database gives release 0, which makes any readable copy
                    ' with a positive release count as newer.
                    If curRel > release Then
                        res &= "Die System-Datenbank '" & dbPath & "' ist neuer, als die aktuelle System-Datenbank!" & vbNewLine
                    End If
                End If
            Next
        Catch ex As Exception
            res &= ex.Message & vbNewLine
        End Try
        Return res.Trim
    End Function

    ''' <summary>
    ''' Opens the file through the JET provider with the same login arguments as modGekuendigteAbos
    ''' and reads Release from Properties; any failure, such as a locked or damaged file, yields 0.
    ''' </summary>
    Private Function getVersion(path As String) As Long
        Try
            Dim login As New clsLogin("admin", HPRDB.hppw, "", path, providerFactory.AdoNetProvider.JET, "", False, False)
            Dim conn As New clsConn
            conn.Provider = providerFactory.AdoNetProvider.JET
            conn.SetConn(login.GetConnStr)
            conn.OpenConn()
            Dim version As Long = CLng(conn.CallSQL("SELECT Release from Properties", True, False))
            conn.CloseConn()
            conn = Nothing
            Return version
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Errors are swallowed and whatever was gathered is returned. GetFiles builds its whole
    ''' collection before the loop, so an exception while searching leaves the list empty for that
    ''' root.
    ''' </summary>
    Private Function getSystemDBRecursive(path As String) As List(Of String)
        Dim list As New List(Of String)
        Try
            For Each file In My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchAllSubDirectories, "hpr5system.mdb")
                list.Add(file)
            Next
        Catch ex As Exception
        End Try
        Return list
    End Function

End Module

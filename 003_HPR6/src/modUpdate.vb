' Checks a remote update.xml for newer program, database and report versions and for a new notice,
' and downloads database files. download fetches the XML and deserializes it into Update.
' getVersion and getMessage each call download afresh and return the first entry whose name
' matches the key, or Nothing. checkUpdate compares each remote entry with the local version or a
' stored setting and records the outcomes as flags in an OnlineUpdate, whose dictionary starts
' with every flag False. loadDB replaces a file under Daten in the program data folder with a
' downloaded copy.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Xml.Serialization

Module modUpdate

#Region "Functions"
    Function getVersion(ByVal key As UpdateName, ByVal path As String) As Version
        Try
            Dim up As Update = download(path)
            If up IsNot Nothing Then
                Dim found As Boolean = False
                ' The first matching entry wins, and later entries with the same name are ignored;
                ' any exception is shown in a message box and yields Nothing.
                For i As Integer = 0 To up.versions.Length - 1
                    If up.versions(i).name = key Then
                        Return up.versions(i)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return Nothing
    End Function

    Function checkUpdate() As OnlineUpdate
        Dim result As New OnlineUpdate
        Try

            Dim wc As New WebClient
            ' Each check below passes this URL to getVersion or getMessage, so the file is
            ' downloaded once per check.
            Dim url = updateRootPath & updateInfoFile


            Try
                Dim internetVersion = My.Application.Info.Version.ToString
                Dim frVersion = getVersion(UpdateName.fr, url)
                If frVersion IsNot Nothing Then
                    ' Prefixing "0" turns an empty id into 0, and an id of "6.5" becomes "06.5",
                    ' i.e. 6.5; text that CSng cannot parse throws and leaves the flag False.
                    If CSng("0" & frVersion.id) > CSng("0" & internetVersion) Then
                        result.result(OnlineUpdate.FULL_UPDATE) = True
                        My.Settings.InternetVersion = frVersion.id
                        ' A newer full version ends the check here: the database, report and
                        ' message flags stay False, and the new id is kept in InternetVersion.
                        Return result
                    End If
                Else
                    result.result(OnlineUpdate.FULL_UPDATE) = False
                End If
            Catch ex As Exception
                result.result(OnlineUpdate.FULL_UPDATE) = False
            End Try


            'check System Version----------------------------------------------------
            Try
                ' Only the part before the first space of the local version text is compared. Each
                ' check has its own Try, so a failure here leaves only this flag False.
                Dim localSystemVersion = getSystemVersion.Split(" ")(0).Trim
                Dim systemVersion = getVersion(UpdateName.systemDB, url)
                If systemVersion IsNot Nothing Then
                    If CSng("0" & systemVersion.id) > CSng("0" & localSystemVersion) Then
                        result.result(OnlineUpdate.SYSTEM_DB_UPDATE) = True
                    End If
                Else
                    result.result(OnlineUpdate.SYSTEM_DB_UPDATE) = False
                End If
            Catch ex As Exception
                result.result(OnlineUpdate.SYSTEM_DB_UPDATE) = False
            End Try


            'check HN Version--------------------------------------------------------
            Try
                Dim localHNVersion = getHNVersion.Split(" ")(0).Trim
                Dim hnVersion = getVersion(UpdateName.hnDB, url)
                If hnVersion IsNot Nothing Then
                    If CSng("0" & hnVersion.id) > CSng("0" & localHNVersion) Then
                        result.result(OnlineUpdate.HN_DB_UPDATE) = True
                    End If
                Else
                    result.result(OnlineUpdate.HN_DB_UPDATE) = False
                End If
            Catch ex As Exception
                result.result(OnlineUpdate.HN_DB_UPDATE) = False
            End Try


            'check DB2 Version-------------------------------------------------------
            Try
                Dim localDB2Version = getDB2Version.Split(" ")(0).Trim
                Dim db2Version = getVersion(UpdateName.db2, url)
                If db2Version IsNot Nothing Then
                    If CSng("0" & db2Version.id) > CSng("0" & localDB2Version) Then
                        result.result(OnlineUpdate.DB2_UPDATE) = True
                    End If
                Else
                    result.result(OnlineUpdate.DB2_UPDATE) = False
                End If
            Catch ex As Exception
                result.result(OnlineUpdate.DB2_UPDATE) = False
            End Try


            'check Reports-----------------------------------------------------------
            Try
                Dim localReportsID = My.Settings.LastReportsUpdate
                Dim reportsVersion = getVersion(UpdateName.reports, url)
                If reportsVersion IsNot Nothing Then
                    ' Reports use plain inequality, so any id other than the stored
                    ' LastReportsUpdate, older or newer, raises the flag.
                    If reportsVersion.id <> localReportsID Then
                        result.result(OnlineUpdate.REPORTS) = True
                    End If
                Else
                    result.result(OnlineUpdate.REPORTS) = False
                End If
            Catch ex As Exception
                result.result(OnlineUpdate.REPORTS) = False
            End Try


            'message-----------------------------------------------------------------
            Try
                Dim localMsgTitle = My.Settings.LastMessage
                Dim message = getMessage(UpdateName.fr, url)
                If message IsNot Nothing Then
                    ' A message counts as new when its title differs from the stored LastMessage;
                    ' only the first message named fr is checked.
                    If message.title <> localMsgTitle Then
                        result.result(OnlineUpdate.MESSAGE) = True
                    End If
                Else
                    result.result(OnlineUpdate.MESSAGE) = False
                End If
            Catch ex As Exception
                result.result(OnlineUpdate.MESSAGE) = False
            End Try


        Catch ex As Exception
            ' Errors outside the individual checks end up in msg, and flags already set are kept.
            result.msg = ex.Message
        End Try

        Return result
    End Function


    Function getMessage(ByVal key As UpdateName, ByVal path As String) As Message
        Try

            Dim up As Update = download(path)
            If up IsNot Nothing Then
                Dim found As Boolean = False
                ' Unlike getVersion, an update file without messages returns Nothing without
                ' raising.
                If up.messages IsNot Nothing Then
                    For i As Integer = 0 To up.messages.Length - 1
                        If up.messages(i).name = key Then
                            Return up.messages(i)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return Nothing
    End Function

    Private Function download(ByVal path As String) As Update
        Try
            Dim xs = New XmlSerializer(GetType(Update))
            Dim wc As New WebClient
            Dim sr As TextReader = New StringReader(wc.DownloadString(path))
            ' DTDs are rejected and no external resources are resolved while parsing.
            Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}
            Dim ud As Update = xs.Deserialize(XmlReader.Create(sr, settings))
            sr.Close()
            Return ud
        Catch ex As Exception
            ' Network, parse and deserialization errors all return Nothing, which callers treat as
            ' no entry found.
            Return Nothing
        End Try
    End Function

#End Region

#Region "Datenbanken"
    ''' <summary>
    ''' Downloads the database file dateiName from the update folder into Daten of the program data.
    ''' The old file is replaced only after the download has succeeded.
    ''' </summary>
    Friend Sub loadDB(ByVal dateiName As String)
        Dim ziel As String = Path.Combine(General.getProgramData(), "Daten", dateiName)
        ' The download goes to a ".neu" file beside the target; if DownloadFile throws, the
        ' existing database is untouched and the exception reaches the caller.
        Dim neu As String = ziel & ".neu"
        Using wc As New WebClient
            wc.DownloadFile(General.OnlineUpdateFolder & dateiName, neu)
        End Using
        ' File.Move does not overwrite, so an existing target is deleted first; between these two
        ' calls no file exists under the target name.
        If File.Exists(ziel) Then File.Delete(ziel)
        File.Move(neu, ziel)
    End Sub

    ''' <summary>
    ''' Updates replace the program and its databases, so they need the right to maintain databases.
    ''' </summary>
    Friend Function checkBerechtigungen() As Boolean
        Return HPRSettings.berechtigungDBPflege
    End Function
#End Region

#Region "Class OnlineUpdate"
    Class OnlineUpdate
        Public result As Dictionary(Of String, Boolean)
        Public msg As String

        ''' <summary>
        ''' All six keys are added up front, so readers can index any flag without checking for the
        ''' key.
        ''' </summary>
        Public Sub New()
            result = New Dictionary(Of String, Boolean)
            result.Add(FULL_UPDATE, False)
            result.Add(SYSTEM_DB_UPDATE, False)
            result.Add(HN_DB_UPDATE, False)
            result.Add(DB2_UPDATE, False)
            result.Add(REPORTS, False)
            result.Add(MESSAGE, False)
        End Sub

        Public Const FULL_UPDATE As String = "Version"
        Public Const SYSTEM_DB_UPDATE As String = "SystemDB"
        Public Const HN_DB_UPDATE As String = "hnDB"
        Public Const DB2_UPDATE As String = "DB2"
        Public Const REPORTS As String = "Reports"
        Public Const MESSAGE As String = "Message"

    End Class
#End Region

End Module

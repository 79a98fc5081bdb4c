' Builds a Windows taskbar jump list by loading the Windows API Code Pack shell assembly at run
' time and driving it through reflection and late binding. doJumpListLateBinding checks platform
' support, clears the user tasks and creates one custom category. It then adds a link for the open
' database, if a connection exists, and one link for each non-empty entry of the pipe-separated
' recent list setting. Each link starts HPR6.exe with the full database path as its argument,
' while getText shortens that path into the visible title. Any exception is caught and ignored.
Imports System.IO
Module modjumpList
    ''' <summary>
    ''' Longest title getText returns before cutting it and prefixing "..".
    ''' </summary>
    Private maxLen As Integer = 30
    Friend Function doJumpList() As Boolean
        Return True
    End Function
    Private Function getText(ByVal dbpath As String) As String
        ' Paths without any dot come back unchanged, e.g. "C:\data\proj\shop.db" becomes
        ' "data\proj\shop".
        If dbpath.IndexOf(".") > -1 Then
            dbpath = dbpath.Substring(0, dbpath.LastIndexOf("."))
            Dim x As String() = dbpath.Split(Path.DirectorySeparatorChar)
            dbpath = ""
            ' Walks back over at most the last three segments, prepending each with a separator so
            ' they keep their order; the i = 0 exit stops before a negative index when there are
            ' fewer segments.
            For i As Integer = x.Length - 1 To x.Length - 3 Step -1
                dbpath = x(i) & Path.DirectorySeparatorChar & dbpath
                If i = 0 Then
                    Exit For
                End If
            Next
            If dbpath.Length > 0 Then
                ' Drops the trailing separator left by the loop.
                dbpath = dbpath.Substring(0, dbpath.Length - 1)
            End If
            If dbpath.Length > maxLen Then
                ' Keeps only the last maxLen characters, so a 40-character result keeps its final
                ' 30.
                dbpath = ".." & dbpath.Substring(dbpath.Length - maxLen)
            End If
        End If
        Return dbpath
    End Function
    Friend Sub doJumpListLateBinding()
        Try
            Dim cWindowsAPICodePack As Reflection.Assembly = Reflection.Assembly.LoadFile(My.Application.Info.DirectoryPath & "/Microsoft.WindowsAPICodePack.Shell.dll")

            '***********************************************************************
            'Jumpliste nur unter Windows 7 oder neuer
            '***********************************************************************

            Dim cTaskManager As Object = cWindowsAPICodePack.GetType("Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager")
            ' IsPlatformSupported is a shared property, so no target instance is passed.
            Dim b As Boolean = cTaskManager.InvokeMember("IsPlatformSupported", Reflection.BindingFlags.GetProperty, Nothing, Nothing, Nothing)
            If b = True Then

                Dim cJumpListLateBinding As Object = cWindowsAPICodePack.GetType("Microsoft.WindowsAPICodePack.Taskbar.JumpList")
                Dim cJumpListL As Object = cJumpListLateBinding.InvokeMember("CreateJumpList", Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, Nothing)
                cJumpListL.ClearAllUserTasks()

                Dim strJumpListItemName As String() = {"Zuletzt verwendet"}
                Dim cJumpListCateg As Type = cWindowsAPICodePack.GetType("Microsoft.WindowsAPICodePack.Taskbar.JumpListCustomCategory")
                Dim ctransKonstr As Reflection.ConstructorInfo() = cJumpListCateg.GetConstructors()
                ' Calls the first constructor with the category title as its only argument.
                Dim jumpListCat As Object = ctransKonstr(0).Invoke(strJumpListItemName)
                cJumpListL.AddCustomCategories(jumpListCat)
                Dim cRecent As String() = My.Settings.RecentList.Split("|"c)

                Dim dbpath As String
                ' Inner Try, so a failure on the open database still lets the recent entries be
                ' added.
                Try
                    If GlobalVars.hpr5Conn IsNot Nothing Then
                        dbpath = GlobalVars.hpr5Conn.db
                        dbpath = getText(dbpath)
                        ' Constructor arguments are the executable path and the shortened title.
                        Dim para As String() = New String() {General.hpr6ApplicationPath & "\HPR6.exe", dbpath}

                        Dim cJumpListItem As Type = cWindowsAPICodePack.GetType("Microsoft.WindowsAPICodePack.Taskbar.JumpListLink")
                        Dim ctrans As Reflection.ConstructorInfo() = cJumpListItem.GetConstructors()
                        Dim jumplistItem As Object = ctrans(0).Invoke(para)

                        ' The link argument is the full path, not the shortened title.
                        jumplistItem.Arguments = GlobalVars.hpr5Conn.db
                        jumpListCat.AddJumpListItems(jumplistItem)

                    End If
                Catch ex As Exception

                End Try

                For i As Integer = 0 To cRecent.Length - 1
                    ' Skips empty entries, such as the single one produced when the setting is
                    ' empty.
                    If cRecent(i) <> "" Then
                        dbpath = cRecent(i)
                        dbpath = getText(dbpath)
                        Dim para As String() = New String() {General.hpr6ApplicationPath & "\HPR6.exe", dbpath}

                        Dim cJumpListItem As Type = cWindowsAPICodePack.GetType("Microsoft.WindowsAPICodePack.Taskbar.JumpListLink")
                        Dim ctrans As Reflection.ConstructorInfo() = cJumpListItem.GetConstructors()
                        Dim jumplistItem As Object = ctrans(0).Invoke(para)

                        jumplistItem.Arguments = cRecent(i)
                        jumpListCat.AddJumpListItems(jumplistItem)
                    End If
                Next
                ' Commits the category and its links to the taskbar.
                cJumpListL.refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Module

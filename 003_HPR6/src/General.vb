' Helpers for the desktop app: reading keys from semicolon-separated settings strings, preparing a
' shared data folder under the all-users application data parent, reading and writing registry
' values for the application path and licence strings, reading XML config entries, choosing field
' widths from a schema table, and SQL updates that store year-to-year increments in the perstw
' table. getProgramData is the hub. changeCHMPath, initHelp and selectGutachten call it, and every
' call re-runs its folder creation, attribute reset and copy steps. The registry properties go
' through getRegValue and setRegValue, which act only on a fixed set of subkey strings and return
' "" or do nothing for any other.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Xml

Friend Module General
    Friend noLic4Landesbesoldung As String = ""
    ''' <summary>
    ''' Read-only wrapper over updateRootPath. GetSelfExtractingUpdate joins it with an exe name.
    ''' </summary>
    Public ReadOnly Property OnlineUpdateFolder As String
        Get
            Return updateRootPath
        End Get
    End Property
    ''' <summary>
    ''' Splits on ";" and takes the first segment that starts with key, ignoring case. Because this
    ''' is a prefix match, key "Pfad" also matches "Pfad2=x". With "=" all the text after the first
    ''' "=" is returned, so "a=1;b=2" with key "b" gives "2". Without "=" the whole
    ''' segment is returned, key included. With no match, defaultStr is returned.
    ''' </summary>
    Friend Function getIniStrKey(ByVal iniStr As String, ByVal key As String, Optional ByVal defaultStr As String = "") As String

        Dim ss As String = iniStr
        ' A null iniStr throws here. A string with no ";" yields a single segment that is checked
        ' alone.
        Dim s() As String = ss.Split(New Char() {";"c})
        For i As Integer = 0 To s.Length - 1
            ' The comparison follows the current thread culture, so results can differ between
            ' cultures with special casing rules.
            If s(i).StartsWith(key, StringComparison.CurrentCultureIgnoreCase) Then
                If s(i).IndexOf("=") > -1 Then
                    ' IndexOf finds the first "=", so "k=a=b" yields "a=b" for key "k".
                    Return (s(i).Substring(s(i).IndexOf("=") + 1))
                End If
                Return (s(i))
            End If
        Next
        Return (defaultStr)
    End Function
    Friend Function getProgramData() As String
        ' In the development environment the current directory is used as is, and none of the
        ' folder creation or copying below runs.
        If GlobalVars.isEntwUmgebung Then
            Return My.Computer.FileSystem.CurrentDirectory
        End If
        Dim version As String = "6.5"
        Dim allUser = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData
        If Not My.Computer.FileSystem.DirectoryExists(allUser) Then
            My.Computer.FileSystem.CreateDirectory(allUser)
        End If

        Dim benutzerdaten As String = New System.IO.FileInfo(allUser & "/..").FullName & IO.Path.DirectorySeparatorChar & version

        If Not My.Computer.FileSystem.DirectoryExists(benutzerdaten) Then
            My.Computer.FileSystem.CreateDirectory(benutzerdaten)
        End If

        ' The first pass clears attributes on what is already in the target. The second pass,
        ' after the copies, covers the files just copied in.
        unlockFiles(benutzerdaten)

        ' Source names are relative, so they resolve against the current directory. A folder is
        ' copied only when its target is missing, so later changes in the source never reach an
        ' existing target.
        copyIfNotExists("Daten", benutzerdaten)
        copyIfNotExists("Reports", benutzerdaten)
        copyIfNotExists("AReports", benutzerdaten)
        copyIfNotExists("ReportsDB", benutzerdaten)
        copyIfNotExists("ReportsPB", benutzerdaten)
        copyIfNotExists("ReportsDBV", benutzerdaten)
        ' The data definition for new SQL Server databases (sqlServer.doNewDatabase) lies in the folder itself.
        If Not IO.File.Exists(benutzerdaten & "/HPRSQLServer.sql") AndAlso IO.File.Exists("HPRSQLServer.sql") Then IO.File.Copy("HPRSQLServer.sql", benutzerdaten & "/HPRSQLServer.sql")
        ' Ebenso die F1-Hilfe, die changeCHMPath und initHelp dort erwarten.
        If Not IO.File.Exists(benutzerdaten & "/HPR 6.chm") AndAlso IO.File.Exists("HPR 6.chm") Then IO.File.Copy("HPR 6.chm", benutzerdaten & "/HPR 6.chm")

        unlockFiles(benutzerdaten)

        Return benutzerdaten
    End Function

    ''' <summary>
    ''' Unlike initHelp, this shows the full exception text to the user instead of ignoring it.
    ''' </summary>
    Friend Sub changeCHMPath(ByVal frm As Windows.Forms.HelpProvider)
        Try
            frm.HelpNamespace = IO.Path.Combine(General.getProgramData(), "HPR 6.chm")
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Recursively sets every file to Normal, which clears read-only, hidden and similar flags. Any
    ''' exception ends the whole walk silently, so files after the failing one keep their
    ''' attributes.
    ''' </summary>
    Private Sub unlockFiles(ByVal dir As String)
        Try
            If My.Computer.FileSystem.DirectoryExists(dir) Then
                For Each f As String In My.Computer.FileSystem.GetFiles(dir)
                    IO.File.SetAttributes(f, IO.FileAttributes.Normal)
                Next
                For Each s As String In My.Computer.FileSystem.GetDirectories(dir)
                    unlockFiles(s)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub copyIfNotExists(ByVal name As String, ByVal path As String)
        ' Clears attributes on the source folder first, so the copied files do not carry a
        ' read-only flag over.
        unlockFiles(name)
        ' Both conditions must hold: the target is missing and the source exists. An earlier
        ' partial copy is therefore never completed or refreshed.
        If (Not My.Computer.FileSystem.DirectoryExists(path & "/" & name)) AndAlso My.Computer.FileSystem.DirectoryExists(name) Then
            My.Computer.FileSystem.CreateDirectory(path & "/" & name)
            My.Computer.FileSystem.CopyDirectory(name, path & "/" & name, True)
        End If
    End Sub
    ''' <summary>
    ''' Same target as changeCHMPath, but errors are ignored and the path is joined with "/".
    ''' </summary>
    Friend Sub initHelp(ByVal helpProvider As Windows.Forms.HelpProvider)
        Try
            helpProvider.HelpNamespace = getProgramData() & "/HPR 6.chm"
        Catch ex As Exception
        End Try
    End Sub
    Friend Function fld2str(wert As Object) As String
        ' DBNull and Nothing both give "". Any other value goes through ToString and Trim, so "
        ' abc " gives "abc".
        If IsDBNull(wert) OrElse wert Is Nothing Then
            Return ("")
        Else
            Return (wert.ToString.Trim)
        End If
    End Function
    Friend Function runden(zahl As Single, dezimal As Integer) As Single
        ' The Double product is converted implicitly to Long, which rounds to the nearest integer
        ' with halves going to the even neighbour. Example: 1.236 with dezimal 2 gives 123.6, then
        ' 124, then 1.24.
        Dim zw As Long = ((zahl + 0.0000000000001) * (10 ^ dezimal))
        runden = zw / (10 ^ dezimal)

    End Function
    ''' <summary>
    ''' Maps platform and major/minor version to a display name. Any combination not listed, such as
    ''' major version 10, returns "".
    ''' </summary>
    Friend Function getOS() As String
        Dim OS As System.OperatingSystem = System.Environment.OSVersion
        getOS = ""

        Select Case OS.Platform
            Case PlatformID.Win32Windows
                getOS = "Windows 9x"
            Case PlatformID.Win32NT
                Select Case OS.Version.Major
                    Case 4
                        getOS = "Windows NT 4.0"
                    Case 5
                        Select Case OS.Version.Minor
                            Case 0
                                getOS = "Windows 2000"
                            Case 1
                                ' Major 5, minor 1 covers both XP editions, so Home is told apart
                                ' only by the text of OSFullName.
                                If My.Computer.Info.OSFullName.Contains("Home") Then
                                    getOS = "Windows XP Home"
                                Else
                                    getOS = "Windows XP Professional"
                                End If
                            Case 2
                                getOS = "Windows Server 2003"
                        End Select
                    Case 6
                        Select Case System.Environment.OSVersion.Version.Minor
                            Case 0
                                getOS = "Windows Vista"
                            Case 1
                                getOS = "Windows 7"
                            Case 2
                                getOS = "Windows 8"
                        End Select

                End Select
            Case PlatformID.WinCE
                getOS = "Win CE"
        End Select
    End Function
    ''' <summary>
    ''' Returns 0 for no table. It returns 15 for the listed numeric types and 10 for date and
    ''' boolean. Other types use the schema's ColumnSize, so a string column with ColumnSize 50
    ''' gives 50. Any failure, such as no matching row or a non-numeric ColumnSize, ends in the
    ''' fallback of 200.
    ''' </summary>
    Friend Function GetFieldLengthFromSchema(ByVal dt As DataTable, ByVal mds As clsMultiDS,
                                             ByVal fName As String, ByVal leaveOpen As Boolean) As Integer
        Dim dr As DataRow
        Dim tabname As String

        Try
            If dt Is Nothing Then
                Return (0)

            Else
                tabname = dt.TableName
                ' Rows.Find needs a primary key on the schema table. Here it is searched with the
                ' field name.
                dr = mds(tabname, leaveOpen).Rows.Find(fName)
                Select Case dr("datatype").ToString
                    Case "System.Double", "System.Single", "System.Int32", "System.Int64"
                        Return 15
                    Case "System.DateTime", "System.Boolean"
                        Return 10
                    Case Else
                        Return CInt(dr("ColumnSize").ToString)
                End Select
            End If

        Catch ex As Exception
        End Try
        Return 200
    End Function

    Friend Property hpr6ApplicationPath() As String
        Get
            ' VB's "=" treats Nothing as equal to "", so a missing value also takes the fallback.
            ' The fallback writes applicationPath back, which means the first read seeds the
            ' registry.
            Dim v As String = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application",
         "hprApplicPath")
            If v = "" Then
                v = GlobalVars.applicationPath
                setRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application",
            "hprApplicPath", GlobalVars.applicationPath)
            End If
            Return v
        End Get
        Set(ByVal value As String)
            setRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application",
                "hprApplicPath", value)
        End Set
    End Property

    Friend Function getRegValue(ByVal subKey As String, ByVal key As String) As String
        getRegValue = ""
        Try
            Dim sKEY_SOFTWARE_BASE_PATH As Microsoft.Win32.RegistryKey
            ' Only these three exact subkey strings are accepted, each tied to one hive: current
            ' user, HKEY_USERS, and local machine. Any other string returns "" without touching
            ' the registry.
            If subKey = "Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application" Then
                sKEY_SOFTWARE_BASE_PATH =
                    My.Computer.Registry.CurrentUser.OpenSubKey(subKey, True)
            ElseIf subKey = ".DEFAULT\Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application" Then
                sKEY_SOFTWARE_BASE_PATH =
                    My.Computer.Registry.Users.OpenSubKey(subKey, True)
            ElseIf subKey = "Software\Qualelio Information GmbH\Pensionsrückstellung\Application" Then
                sKEY_SOFTWARE_BASE_PATH =
                    My.Computer.Registry.LocalMachine.OpenSubKey(subKey, True)
            Else
                Return ""
            End If
            ' A missing key gives "". A key that exists but lacks the value gives Nothing from
            ' GetValue below. licenceString tells these two cases apart.
            If sKEY_SOFTWARE_BASE_PATH Is Nothing Then
                Return ""
            End If
            getRegValue = sKEY_SOFTWARE_BASE_PATH.GetValue(key)
            sKEY_SOFTWARE_BASE_PATH.Close()
        Catch ex As Exception
            ' On any exception the user sees a message and the function returns whatever was
            ' assigned before, normally "".
            MsgBox("Der Eintrag " & key & " kann nicht aus der Windows Registry gelesen werden", MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Try
        Return (getRegValue)
    End Function
    Friend Sub setRegValue(ByVal subKey As String, ByVal key As String, ByVal value As String)
        Try
            Dim skey As Microsoft.Win32.RegistryKey
            Dim wert As Object

            ' A missing key is created and then reopened writable. Only the current-user and
            ' HKEY_USERS subkeys can be written. Every other subkey, including the local-machine
            ' one, is ignored.
            If subKey = "Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application" Then
                skey = My.Computer.Registry.CurrentUser.OpenSubKey(subKey, True)
                If skey Is Nothing Then
                    My.Computer.Registry.CurrentUser.CreateSubKey(subKey)

                    skey = My.Computer.Registry.CurrentUser.OpenSubKey(subKey, True)
                End If
            ElseIf subKey = ".DEFAULT\Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application" Then
                skey = My.Computer.Registry.Users.OpenSubKey(subKey, True)
                If skey Is Nothing Then
                    My.Computer.Registry.Users.CreateSubKey(subKey)

                    skey = My.Computer.Registry.Users.OpenSubKey(subKey, True)
                End If
            Else
                Return
            End If

            wert = skey.GetValue(key)
            ' A String value is stored as a registry string value. Errors are swallowed, so the
            ' caller gets no sign of a failed write.
            skey.SetValue(key, value)
            skey.Close()
        Catch ex As Exception

        End Try
    End Sub
    Friend Property licenceStringPL() As String
        Get
            ' Lookup order is current user, then the .DEFAULT user, then local machine. The first
            ' non-empty value wins. The setter writes only to the current-user key.
            Dim sl As String = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application", "plLicence")
            If sl Is Nothing OrElse sl = "" Then
                sl = getRegValue(".DEFAULT\Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application",
                                          "plLicence")
                If sl Is Nothing OrElse sl = "" Then
                    sl = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung\Application", "plLicence")
                End If
            End If
            Return sl
        End Get
        Set(ByVal value As String)
            setRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application",
                "plLicence", value)
        End Set
    End Property

    Friend Property licenceString() As String
        Get
            ' The value name comes from hprregkey, with the same three-step lookup as
            ' licenceStringPL.
            Dim sl As String = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application", GlobalVars.hprregkey)
            If sl Is Nothing OrElse sl = "" Then
                sl = getRegValue(".DEFAULT\Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application",
                                          GlobalVars.hprregkey)
                If sl Is Nothing OrElse sl = "" Then
                    sl = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung\Application", GlobalVars.hprregkey)
                End If
            End If
            ' The fixed fallback applies only when the last lookup returns Nothing, which happens
            ' when the key opens but the value is absent. A missing key or an error gives "", and
            ' that is returned unchanged.
            If sl Is Nothing Then Return "demoppluf9n6pgwmzrgmk"

            Return sl
        End Get
        Set(ByVal value As String)
            setRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application",
                GlobalVars.hprregkey, value)
        End Set
    End Property

    Friend Property licenceStringbaustein() As String
        Get
            ' Empty or missing results move on to the next lookup. A final Nothing becomes "".
            Dim sl As String = getRegValue("Software\Qualelio Information GmbH\HPR5Export\Application", "Licence")

            If sl Is Nothing OrElse sl = "" Then
                sl = getRegValue(".DEFAULT\Software\Qualelio Information GmbH\HPR5Export\Application",
                                          "Licence")
                If sl Is Nothing OrElse sl = "" Then
                    sl = getRegValue("Software\Qualelio Information GmbH\HPR5Export\Application", "Licence")
                End If
            End If
            If sl Is Nothing Then Return ""

            Return sl
        End Get
        Set(ByVal value As String)
            setRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application",
                GlobalVars.hprregkey, value)
        End Set
    End Property

    Friend Function readConfigFile(ByVal file As String, ByVal key As String) As String
        Dim xNode As XmlNode
        Dim elmRoot As XmlNodeList
        Dim xdoc As XmlDocument = New XmlDocument()
        ' Load sits outside the Try, so a missing or malformed file throws to the caller. Only
        ' lookup errors are turned into "".
        xdoc.Load(file)
        Try
            ' "//" + key matches elements with that name at any depth. Only the first is used, and
            ' InnerText joins all its descendant text. Example: key "Pfad" on
            ' <a><Pfad>x</Pfad></a> gives "x".
            elmRoot = xdoc.SelectNodes("//" & key)
            If elmRoot.Count > 0 Then
                xNode = elmRoot.Item(0)
                Return xNode.InnerText
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Enum Produktversion
        None = 0
        HPR_60
        HPR_65
        HPR_BW
    End Enum
    Public Class ComboBoxItemStr
        Public Property textValue As String
        Public Property dataValue As String
    End Class

    Public Function GetSelfExtractingUpdate(version As General.Produktversion)
        Select Case version
            Case General.Produktversion.HPR_60
                Return IO.Path.Combine(OnlineUpdateFolder, General.UpdateSelfExtracting.HPR_60)
            Case General.Produktversion.HPR_65
                Return IO.Path.Combine(OnlineUpdateFolder, General.UpdateSelfExtracting.HPR_65)
            Case General.Produktversion.HPR_BW
                Return IO.Path.Combine(OnlineUpdateFolder, General.UpdateSelfExtracting.HPR_BW)
            Case Else
                Return String.Empty
        End Select
    End Function

    Friend Sub debugMsgBox(ByVal text As String)
        ' Shows a message only in the development environment and does nothing otherwise.
        If GlobalVars.isEntwUmgebung Then MsgBox(text, MsgBoxStyle.Exclamation, "DEBUG Meldung")
    End Sub

    ''' <summary>
    ''' Holds file-name constants for each version. The structure is never instantiated.
    ''' </summary>
    Public Structure UpdateSelfExtracting
        Public Const HPR_60 As String = "update60.exe"
        Public Const HPR_65 As String = "update65.exe"
        Public Const HPR_BW As String = "updateBW.exe"
    End Structure

    ''' <summary>
    ''' Holds the archive names for the same three versions.
    ''' </summary>
    Public Structure UpdateArchive
        Public Const HPR_60 As String = "Update60.zip"
        Public Const HPR_65 As String = "Update65.zip"
        Public Const HPR_BW As String = "UpdateBW.zip"
    End Structure

    ''' <summary>
    ''' Stores each person's increase of twg and Bwg over the row one age step earlier. For example,
    ''' twg 1000 at age 40 and 1200 at age 41 give zuftw 200 at age 41.
    ''' </summary>
    Friend Sub persTwZufPrintPR()
        If GlobalVars.hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
            ' On non-Access servers a person's first age row has no predecessor, so the subquery
            ' yields NULL and the increment becomes NULL.
            GlobalVars.hpr5Conn.CallSQL("update perstw set zuftw = twg- (Select twg from perstw tw2 where tw2.persid=perstw.persid and tw2.AlterAmST=perstw.AlterAmST -1)", True, False)
            GlobalVars.hpr5Conn.CallSQL("update perstw set zufBw = Bwg- (Select Bwg from perstw tw2 where tw2.persid=perstw.persid and tw2.AlterAmST=perstw.AlterAmST -1)", True, False)
        Else
            ' Access gets a single UPDATE with INNER JOIN that sets both increments. Rows without
            ' a predecessor do not join and keep their old values.
            GlobalVars.hpr5Conn.CallSQL("update perstw tw inner join perstw tw2 on tw.persid=tw2.persid and tw.AlterAmST=tw2.AlterAmST +1 set tw.zuftw=tw.twg-tw2.twg,tw.zufBw=tw.Bwg-tw2.Bwg", True, False)

        End If

    End Sub
    Friend Sub persTwZufPrintATZ()
        ' Turning NULL atz into 0 first keeps the subtraction below from producing NULL wherever a
        ' value is missing.
        GlobalVars.hpr5Conn.CallSQL("update perstw set atz = 0 WHERE atz is null", True, False)
        If GlobalVars.hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
            GlobalVars.hpr5Conn.CallSQL("update perstw set zufATZ = atz- (Select atz from perstw tw2 where tw2.persid=perstw.persid and tw2.AlterAmST=perstw.AlterAmST -1)", True, False)
        Else
            ' On Access the ATZ increment runs only when glob_atz is set. The non-Access branch
            ' runs regardless of the flag.
            If GlobalVars.glob_atz Then
                GlobalVars.hpr5Conn.CallSQL("update perstw tw inner join perstw tw2 on tw.persid=tw2.persid and tw.AlterAmST=tw2.AlterAmST +1 set tw.zufATZ=tw.atz-tw2.atz", True, False)
            End If
        End If
    End Sub

End Module

' Keeps a shared, encrypted "sessions" file listing which Windows sessions currently hold a
' licence, so concurrent use on a terminal server can be counted. getSessions reads the live
' session list from the WTS API, and getUser picks out the caller's own session name from it.
' addSession, deleteSession and validateLicense all go through getDataFromFile and
' writeDataToFile, which only touch the file when isTerminalServer is true. addSession and
' deleteSession call checkActiveSessions first, so rows for sessions that are no longer active are
' pruned before each change.
Imports System.Runtime.InteropServices, System.IO
Module modTerminalServer
    Private Declare Function WTSEnumerateSessions Lib "wtsapi32.dll" Alias "WTSEnumerateSessions" (ByVal pServer As IntPtr, <MarshalAs(UnmanagedType.U4)> ByVal iReserved As Integer, <MarshalAs(UnmanagedType.U4)> ByVal iVersion As Integer, ByRef pSessionInfo As IntPtr, <MarshalAs(UnmanagedType.U4)> ByRef iCount As Integer) As Integer
    Declare Function WTSQuerySessionInformation Lib "wtsapi32.dll" (ByVal pServer As IntPtr, ByVal iSessionID As Integer, ByVal oInfoClass As WTS_INFO_CLASS, ByRef pBuffer As IntPtr, ByRef iBytesReturned As UInteger) As Boolean
    Private Declare Sub WTSFreeMemory Lib "wtsapi32.dll" (ByVal pMemory As IntPtr)
    ''' <summary>
    ''' Members are numbered from 0 by position and must match the native connect-state values, so
    ''' their order must not change; getActiveSessions compares against the name text "WTSActive".
    ''' </summary>
    Enum WTS_CONNECTSTATE_CLASS
        WTSActive
        WTSConnected
        WTSConnectQuery
        WTSShadow
        WTSDisconnected
        WTSIdle
        WTSListen
        WTSReset
        WTSDown
        WTSInit
    End Enum
    ''' <summary>
    ''' Position gives the native info-class number passed to WTSQuerySessionInformation; inserting
    ''' or reordering members would query the wrong information.
    ''' </summary>
    Enum WTS_INFO_CLASS
        WTSInitialProgram
        WTSApplicationName
        WTSWorkingDirectory
        WTSOEMId
        WTSSessionId
        WTSUserName
        WTSWinStationName
        WTSDomainName
        WTSConnectState
        WTSClientBuildNumber
        WTSClientName
        WTSClientDirectory
        WTSClientProductId
        WTSClientHardwareId
        WTSClientAddress
        WTSClientDisplay
        WTSClientProtocolType
        WTSIdleTime
        WTSLogonTime
        WTSIncomingBytes
        WTSOutgoingBytes
        WTSIncomingFrames
        WTSOutgoingFrames
        WTSClientInfo
        WTSSessionInfo
        WTSConfigInfo
        WTSValidationInfo
        WTSSessionAddressV4
        WTSIsRemoteSession
    End Enum
    ''' <summary>
    ''' Decides by session name alone: "RDP-Tcp#3" contains "RDP" and does not end in "#0", so it
    ''' gives True, while "Console" gives False. When this is False, the file helpers read an empty
    ''' list and write nothing.
    ''' </summary>
    Function isTerminalServer() As Boolean
        Dim userName As String
        userName = getUser()
        ' `And` evaluates both sides; getUser never returns Nothing, thanks to the `& ""`
        ' fallback, so Contains cannot fail here.
        If userName.Contains("RDP") And Not userName.EndsWith("#0") Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Structure WTS_CLIENT_ADDRESS
        Public iAddressFamily As Integer
        ''' <summary>
        ''' The fixed size of 20 bytes lets PtrToStructure copy the inline address array out of the
        ''' native buffer.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)>
        Public bAddress() As Byte
    End Structure
    Private Structure WTS_CLIENT_DISPLAY
        Public iHorizontalResolution As Integer
        Public iVerticalResolution As Integer
        Public iColorDepth As Integer
    End Structure
    Private Structure WTS_SESSION_INFO
        Public iSessionID As Integer
        <MarshalAs(UnmanagedType.LPStr)>
        Public sWinsWorkstationName As String 'wenn session name = console dann not remote lokal
        Public oState As WTS_CONNECTSTATE_CLASS
    End Structure
    ''' <summary>
    ''' Plain holder filled by getSessions; state holds the enum member name as text, and user or
    ''' address stay Nothing when their query fails.
    ''' </summary>
    Public Class Session
        Public Property state As String
        Public Property id As Integer
        Public Property ws_name As String
        Public Property address As String
        Public Property user As String
    End Class
    ''' <summary>
    ''' Returns the workstation name of the session that owns the current process, not the logon
    ''' name; this name is the key column in the sessions file.
    ''' </summary>
    Function getUser() As String
        Dim sessions As List(Of Session)
        sessions = getSessions()
        For Each sess In sessions
            If sess.id = Process.GetCurrentProcess.SessionId Then
                Return sess.ws_name
            End If
        Next
        ' Fallback when no enumerated session matches; appending "" turns a missing variable into
        ' an empty string.
        Return Environment.GetEnvironmentVariable("SESSIONNAME") & ""
    End Function
    Public Sub addSession()
        Dim user As String
        Dim sess As Session
        Dim scurrent As Session
        Dim sessions As List(Of Session)
        Dim data, o_data As List(Of String())
        Dim timeString As String
        Dim replaced As Boolean
        Try
            user = getUser()
            sess = Nothing
            sessions = getSessions()
            For Each scurrent In sessions
                If scurrent.ws_name = user Then
                    sess = scurrent
                    Exit For
                End If
            Next
            ' Pruning runs before the file is read below, so the read sees only rows of sessions
            ' that are still active.
            checkActiveSessions()
            If sess Is Nothing Then
                Exit Sub
            End If
            ' Every row is stamped with the time this call runs.
            timeString = Format(DateTime.Now, "yyyy-MM-dd HH:mm:ss")
            data = getDataFromFile()
            o_data = New List(Of String())
            replaced = False
            ' First pass only checks whether a row for this session exists; the second pass then
            ' updates it in place, keeping the row order.
            For Each line In data
                If line(1) = sess.ws_name Then
                    replaced = True
                    Exit For
                End If
            Next
            If replaced Then
                For Each line In data
                    If line(1) = sess.ws_name Then
                        line(0) = sess.user
                        line(1) = sess.ws_name
                        line(2) = licenceString
                        line(3) = timeString
                    End If
                    o_data.Add(line)
                Next
            Else
                For Each line In data
                    o_data.Add(line)
                Next
                ' New sessions are appended with columns: user, session name, licence string,
                ' timestamp.
                o_data.Add({sess.user, sess.ws_name, licenceString, timeString})
            End If
            writeDataToFile(o_data)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Counts rows in the file after decryption; off a terminal server the list is empty, so the
    ''' count is 0.
    ''' </summary>
    Public Function getActiveUsers() As Long
        Dim sessions As List(Of String())
        sessions = getDataFromFile()
        Return sessions.Count
    End Function
    ''' <summary>
    ''' Counts rows whose licence column equals licenceString and allows up to the licensed number.
    ''' With 5 licences, 5 matching rows return True and 6 return False.
    ''' </summary>
    Public Function validateLicense() As Boolean
        Dim lz As New lizenz
        Dim noOfLicences As Long
        Dim sessions As List(Of String())
        Dim occ As Integer
        lz.extract_lizinfo(licenceString)
        noOfLicences = lz.GetNoOfLicences
        sessions = getDataFromFile()
        occ = 0
        For Each s As String() In sessions
            If s(2) = licenceString Then
                occ += 1
            End If
        Next
        If occ <= noOfLicences Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Drops every row keyed by the current session name. If no live session matches, the file is
    ''' left as checkActiveSessions wrote it.
    ''' </summary>
    Public Sub deleteSession()
        Try
            Dim user As String
            Dim sess As Session
            Dim scurrent As Session
            Dim sessions As List(Of Session)
            Dim data, o_data As List(Of String())
            user = getUser()
            sess = Nothing
            sessions = getSessions()
            For Each scurrent In sessions
                If scurrent.ws_name = user Then
                    sess = scurrent
                    Exit For
                End If
            Next
            checkActiveSessions()
            o_data = New List(Of String())
            data = getDataFromFile()
            If sess IsNot Nothing Then
                For Each line In data
                    If line(1) = sess.ws_name Then
                    Else
                        o_data.Add(line)
                    End If
                Next
                writeDataToFile(o_data)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Rows survive only when column 1 equals the name of a session in the WTSActive state, so rows
    ''' of disconnected or closed sessions are removed and the file is rewritten.
    ''' </summary>
    Public Sub checkActiveSessions()
        Dim activeSessions As List(Of Session)
        Dim newData, data As List(Of String())
        Dim active As Boolean
        Try
            activeSessions = getActiveSessions()
            newData = New List(Of String())
            data = getDataFromFile()
            For Each l In data
                active = False
                For Each s As Session In activeSessions
                    If l(1) = s.ws_name Then
                        active = True
                        Exit For
                    End If
                Next
                If active Then
                    newData.Add(l)
                End If
            Next
            writeDataToFile(newData)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Public Function getActiveSessions() As List(Of Session)
        Dim actives As New List(Of Session)
        Dim sessions As List(Of Session)
        sessions = getSessions()
        For Each sess In sessions
            If sess.state = "WTSActive" Then
                actives.Add(sess)
            End If
        Next
        Return actives
    End Function
    ''' <summary>
    ''' Enumerates sessions on the local server (handle zero), then queries each one for its client
    ''' address and user name.
    ''' </summary>
    Public Function getSessions() As List(Of Session)
        Dim count, actual, returnVal As Integer
        Dim uIntReturn As UInteger
        Dim iCount, totalSize As Long
        Dim oStructure As WTS_SESSION_INFO
        Dim mem, ppBuffer, pSessionInfo As IntPtr
        Dim oClientAddress As WTS_CLIENT_ADDRESS 'ip adresse
        Dim oClientDisplay As WTS_CLIENT_DISPLAY
        Dim sessions As New List(Of Session)
        Dim sess As Session
        Dim session_name, user, domain, address, state As String
        mem = IntPtr.Zero
        session_name = String.Empty
        user = String.Empty
        domain = String.Empty
        address = String.Empty

        oClientAddress = Nothing
        oClientDisplay = Nothing
        ppBuffer = IntPtr.Zero
        count = 0
        returnVal = WTSEnumerateSessions(mem, 0, 1, ppBuffer, count)
        actual = Marshal.SizeOf(GetType(WTS_SESSION_INFO))
        pSessionInfo = ppBuffer
        ' The buffer address is kept as a Long so it can be advanced by the structure size for
        ' each entry; pSessionInfo keeps the start address for the final free.
        iCount = ppBuffer

        ' A zero return means enumeration failed, and an empty list is returned.
        If returnVal <> 0 Then
            For i = 0 To count - 1
                sess = New Session
                oStructure = Marshal.PtrToStructure(New IntPtr(iCount), GetType(WTS_SESSION_INFO))
                iCount += +actual
                ' Reset before each query because the byte count is passed ByRef and overwritten.
                uIntReturn = 0
                sess.state = oStructure.oState.ToString
                sess.id = oStructure.iSessionID
                sess.ws_name = oStructure.sWinsWorkstationName
                ppBuffer = IntPtr.Zero
                'ip-adresse(nicht NAT)
                If WTSQuerySessionInformation(mem, oStructure.iSessionID, WTS_INFO_CLASS.WTSClientAddress, ppBuffer, uIntReturn) Then
                    oClientAddress = Marshal.PtrToStructure(ppBuffer, oClientAddress.GetType)
                    ' Bytes 2 to 5 of the address array are joined with dots into a four-part
                    ' address string.
                    sess.address = oClientAddress.bAddress(2) & "." & oClientAddress.bAddress(3) & "." & oClientAddress.bAddress(4) & "." & oClientAddress.bAddress(5)
                    ' Each query buffer is freed as soon as it has been read; the enumeration
                    ' buffer is freed once after the loop.
                    WTSFreeMemory(ppBuffer)
                    ppBuffer = IntPtr.Zero
                End If
                If WTSQuerySessionInformation(mem, oStructure.iSessionID, WTS_INFO_CLASS.WTSUserName, ppBuffer, uIntReturn) Then
                    user = Marshal.PtrToStringAnsi(ppBuffer)
                    WTSFreeMemory(ppBuffer)
                    ppBuffer = IntPtr.Zero
                    sess.user = user
                End If
                sessions.Add(sess)
            Next
            WTSFreeMemory(pSessionInfo)
        End If
        Return sessions
    End Function
    ''' <summary>
    ''' File format: one row per line separated by CRLF, columns separated by "|". Callers index
    ''' columns 1 to 3, so each row is expected to carry four fields.
    ''' </summary>
    Private Function getDataFromFile() As List(Of String())
        Dim c_file, clear, zeile As String
        Dim data As List(Of String())
        Try
            If isTerminalServer() Then
                c_file = My.Computer.FileSystem.ReadAllText(Path.Combine(getAllUsersFolder(), "sessions"))
                clear = codedecode.Decrypt(c_file)
                data = New List(Of String())
                ' A blank decrypted file yields an empty list instead of one empty row.
                If clear.Trim = "" Then
                Else
                    For Each zeile In clear.Split({vbCrLf}, StringSplitOptions.None)
                        data.Add(zeile.Split("|"))
                    Next
                End If
                Return data
            Else
                Return New List(Of String())
            End If
        Catch ex As Exception
            Return New List(Of String())
        End Try
    End Function
    ''' <summary>
    ''' Serialises rows back into the same format, encrypts the text and overwrites the file.
    ''' </summary>
    Private Sub writeDataToFile(content As List(Of String()))
        Dim c_file, decoded As String
        Try
            If isTerminalServer() Then
                decoded = ""
                For Each line In content
                    decoded &= Join(line, "|") & vbCrLf
                Next
                ' The "))" marker lets the trailing CRLF be cut off: two rows give "r1" CRLF "r2"
                ' CRLF "))", which becomes "r1" CRLF "r2". With no rows only "))" is left, and the
                ' second Replace turns that into an empty string.
                decoded &= "))"
                decoded = decoded.Replace(vbCrLf & "))", "").Replace("))", "")
                c_file = codedecode.Encrypt(decoded)
                My.Computer.FileSystem.WriteAllText(Path.Combine(getAllUsersFolder(), "sessions"), c_file, False)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The file lives in a fixed subfolder of the shared public documents folder, so every user
    ''' session on the machine reads and writes the same file; the folder is created on demand.
    ''' </summary>
    Public Function getAllUsersFolder() As String
        Dim r, a As String
        r = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
        a = Path.Combine(r, "QUALELIO Information GmbH", "HPR Pensionsrückstellung", "6.5")
        If Not My.Computer.FileSystem.DirectoryExists(a) Then
            My.Computer.FileSystem.CreateDirectory(a)
        End If
        Return a
    End Function

End Module

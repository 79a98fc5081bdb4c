' Two classes provide database access. clsConn owns an IDbConnection that providerFactory creates
' for the chosen provider. It stores login fields and runs SQL text and stored procedures, opening
' the connection when it is closed and closing it afterwards unless leaveConnOpen is passed.
' clsLogin either parses an existing connection string or builds one from server, database,
' account and provider, and it copies the login fields into a new clsConn. Most query methods
' report failure as a value (the Exception object, False or 0) rather than throwing, so callers
' must check the result type.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
'*****************************************************
<ComVisibleAttribute(False)> _
Public Class clsConn

#Region "Private Class-Members"

    Private privUser As String
    Private privPW As String
    Private privSource As String
    Private privDB As String
    ''' <summary>
    ''' Stays Nothing until SetConn runs, so Conn, ConnStr, isClosed, OpenConn and every query
    ''' method require SetConn first.
    ''' </summary>
    Private privCN As IDbConnection
    Private privConnStr As String
    Private privProvider As providerFactory.AdoNetProvider
    ''' <summary>
    ''' Set by SetConn: SQLClient asks the server for its version, and every other provider maps to
    ''' ACCESS.
    ''' </summary>
    Friend server As serverTyp

#End Region

#Region "Constructors"
    Public Sub New()
    End Sub

    Public Property Provider() As providerFactory.AdoNetProvider
        Get
            Return privProvider
        End Get
        Set(ByVal value As providerFactory.AdoNetProvider)
            privProvider = value
        End Set
    End Property

#End Region

#Region "Public-Properties"
    Public ReadOnly Property isClosed() As Boolean
        Get
            ' Reads privCN directly, so this only works after SetConn.
            Return privCN.State = ConnectionState.Closed
        End Get
    End Property

    Public ReadOnly Property Conn() As IDbConnection
        Get
            Return privCN
        End Get
    End Property

    Public ReadOnly Property ConnStr() As String
        Get
            ' Taken from the live connection object, unlike GetConnStr, which returns the string
            ' as passed to SetConn.
            Return privCN.ConnectionString
        End Get
    End Property

    Friend Property userid() As String
        Get
            Return privUser
        End Get
        Set(ByVal value As String)
            privUser = value
        End Set
    End Property

    Friend Property pw() As String
        Get
            Return privPW
        End Get
        Set(ByVal value As String)
            privPW = value
        End Set
    End Property

    Friend Property source() As String
        Get
            Return privSource
        End Get
        Set(ByVal value As String)
            privSource = value
        End Set
    End Property

    Friend Property db() As String
        Get
            Return privDB
        End Get
        Set(ByVal value As String)
            privDB = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The connection string must be assigned before getSQLServer runs, because that method queries
    ''' the server through this same instance. The Boolean result comes from Err.Number, not from
    ''' any check of the connection itself. Exceptions from the calls above are not caught here.
    ''' </summary>
    Public Function SetConn(ByVal connString As String) As Boolean
        privCN = providerFactory.GetConnection(privProvider)
        privCN.ConnectionString = connString
        privConnStr = connString
        Select Case privProvider
            Case providerFactory.AdoNetProvider.SQLClient
                server = getSQLServer(Me)
            Case providerFactory.AdoNetProvider.JET
                server = serverTyp.ACCESS
            Case providerFactory.AdoNetProvider.OLEDB
                server = serverTyp.ACCESS
            Case Else
                server = serverTyp.ACCESS
        End Select
        Return Err.Number = 0
    End Function

    ''' <summary>
    ''' Reads SERVERPROPERTY through clsMultiDS and uses the major version, which is the text before
    ''' the first dot. For example, "10.50.1600.1" gives 10, which maps to SQLServer10, and
    ''' "9.00.5000" maps to SQLServer9. An empty result, a version with no dot (Substring then
    ''' throws), or any other exception falls back to SQLServer9.
    ''' </summary>
    Friend Function getSQLServer(ByVal conn As clsConn) As serverTyp
        Try
            Dim proVersion As DataTable
            Dim ds As New clsMultiDS("SELECT SERVERPROPERTY('productversion') as productversion, SERVERPROPERTY ('productlevel') as productlevel, SERVERPROPERTY ('edition') as edition", "X", conn, False, Nothing, False)
            proVersion = ds.DataTable("X")
            If proVersion.Rows.Count > 0 Then
                Dim version As String = proVersion.Rows(0)("productversion").ToString
                Select Case CInt(version.Substring(0, version.IndexOf(".")))
                    Case Is <= 9
                        Return serverTyp.SQLServer9
                    Case Is < 10
                        Exit Select
                    Case Else
                        Return serverTyp.SQLServer10
                End Select
            Else 'kann nicht sein. habe es für 2000 gelöst
                Return serverTyp.SQLServer9
            End If
        Catch ex As Exception
        End Try
        Return serverTyp.SQLServer9

    End Function

#Region "Methods"

    ''' <summary>
    ''' Führt ein SQL-Statement aus und gibt das Ergebnis zurück;
    ''' bei einer Abfrage kann das die erste Spalte
    ''' der ersten Zeile sein;
    ''' bei einer Aktion wird die Anzahl der affected rows zurück-
    ''' gegeben;
    ''' </summary>
    ''' <param name="SQL"></param>
    ''' <param name="isQuery"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Friend Function CallSQL(ByVal SQL As String, Optional ByVal isQuery As Boolean = False, Optional ByVal leaveConnOpen As Boolean = False) As Object
        ' Returns the first column of the first row when isQuery is set, otherwise the
        ' affected-row count from ExecuteNonQuery. On a general exception it returns the Exception
        ' object itself, so callers test TypeOf result Is Exception, as getAnmeldeName does. An
        ' AccessViolationException is only written to the console, and the function then returns
        ' Nothing.
        Dim cmd As IDbCommand
        Dim aobjResult As Object

        cmd = providerFactory.GetCommand(privProvider, SQL, privCN)
        Try
            With cmd
                If .Connection.State = ConnectionState.Closed Then
                    .Connection.Open()
                End If
                .CommandType = CommandType.Text
                ' CommandTimeout is in seconds, so statements may run up to ten minutes.
                .CommandTimeout = 600
                If isQuery Then
                    aobjResult = .ExecuteScalar()
                Else
                    aobjResult = .ExecuteNonQuery()
                End If
            End With
            Return aobjResult
        Catch ex As AccessViolationException
            Console.WriteLine(ex.Message)
        Catch ex As Exception
            Return ex
        Finally
            ' Without leaveConnOpen the connection is closed even if it was already open before
            ' the call. Callers chaining several statements on one open connection must pass True.
            If Not leaveConnOpen Then
                If cmd.Connection.State = ConnectionState.Open Then cmd.Connection.Close()
            End If
        End Try
        Return Nothing

    End Function

    Friend Sub OpenConn()
        privCN.Open()
    End Sub

    Friend Sub CloseConn()
        privCN.Close()
    End Sub

    Friend Function AlreadyLocked(ByVal tableName As String, ByVal rowID As Long) As Boolean
        Dim cmd As IDbCommand
        Dim count As Long

        cmd = providerFactory.GetCommand(privProvider, "x_getLocks", privCN)
        Dim pNameP As IDataParameter = providerFactory.GetParameter(privProvider, "@table", SqlDbType.NVarChar, tableName)
        Dim pWertP As IDataParameter = providerFactory.GetParameter(privProvider, "@row", SqlDbType.BigInt, rowID)
        cmd.Parameters.Add(pNameP)
        cmd.Parameters.Add(pWertP)
        Try
            With cmd
                If .Connection.State = ConnectionState.Closed Then
                    .Connection.Open()
                End If
                .CommandType = CommandType.StoredProcedure
                count = CLng(.ExecuteScalar())
            End With
            Return count > 0
        Catch ex As Exception
            Return False
        Finally
            If cmd.Connection.State = ConnectionState.Open Then cmd.Connection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as AlreadyLocked, but calls x_removeLock and returns True only when the
    ''' procedure's scalar result is above zero.
    ''' </summary>
    Friend Function RemoveLock(ByVal tableName As String, ByVal rowID As Long) As Boolean
        Dim cmd As IDbCommand
        Dim count As Long

        cmd = providerFactory.GetCommand(privProvider, "x_removeLock", privCN)
        Dim pNameP As IDataParameter = providerFactory.GetParameter(privProvider, "@table", SqlDbType.NVarChar, tableName)
        Dim pWertP As IDataParameter = providerFactory.GetParameter(privProvider, "@row", SqlDbType.BigInt, rowID)
        cmd.Parameters.Add(pNameP)
        cmd.Parameters.Add(pWertP)
        Try
            With cmd
                If .Connection.State = ConnectionState.Closed Then
                    .Connection.Open()
                End If
                .CommandType = CommandType.StoredProcedure
                count = CLng(.ExecuteScalar())
            End With
            Return count > 0
        Catch ex As Exception
            Return False
        Finally
            If cmd.Connection.State = ConnectionState.Open Then cmd.Connection.Close()
        End Try
    End Function
    ''' <summary>
    ''' die nachfolgende Sequenz-Nummer für die uebertragene
    ''' Tabelle
    ''' </summary>
    ''' <param name="tName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetNextSeq(ByVal tName As String, Optional ByVal leaveConnOpen As Boolean = False) As Long
        Dim cmd As IDbCommand
        Dim rowsAffected As Long

        ' The next value comes back through the output parameter @sequence_id rather than as a
        ' result set, so it is read from pWertP after ExecuteNonQuery. Any failure returns 0.
        cmd = providerFactory.GetCommand(privProvider, "x_nextval", privCN)
        Dim pNameP As IDataParameter = providerFactory.GetParameter(privProvider, "@sequence", SqlDbType.NVarChar, tName)
        Dim pWertP As IDataParameter = providerFactory.GetParameter(privProvider, "@sequence_id", SqlDbType.BigInt)
        pWertP.Direction = ParameterDirection.Output
        cmd.Parameters.Add(pNameP)
        cmd.Parameters.Add(pWertP)
        Try
            With cmd
                If cmd.Connection.State = ConnectionState.Closed Then
                    .Connection.Open()
                End If
                .CommandType = CommandType.StoredProcedure
                rowsAffected = .ExecuteNonQuery()
            End With
            Return CLng(pWertP.Value)
        Catch ex As Exception
            Return 0
        Finally
            If Not leaveConnOpen Then
                If cmd.Connection.State = ConnectionState.Open Then cmd.Connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Führt eine Stored Procedure aus und gibt je nach
    ''' Datenlieferung Datareader, einen Wert, die Anzahl der
    ''' betroffenen Records oder nichts (ex!=nothing) zurück
    ''' </summary>
    ''' <param name="SPName"></param>
    ''' <param name="pArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CallSP(ByVal SPName As String, Optional ByVal pArr As Array = Nothing, _
                           Optional ByVal leaveConnOpen As Boolean = False) As Object
        Dim cmd As IDbCommand
        Dim aobjResult As Object
        Dim activePara As IDbDataParameter
        Dim i As Integer

        ' pArr is a two-dimensional array with one row per parameter. Column 0 holds the name,
        ' column 1 the value, column 2 the type (passed through CInt) and column 3 the direction.
        ' Rows whose name is Nothing are skipped. Parameters are added in row order.
        cmd = providerFactory.GetCommand(privProvider, SPName, privCN)
        If pArr IsNot Nothing Then
            For i = 0 To UBound(pArr, 1)
                If pArr(i, 0) IsNot Nothing Then
                    activePara = CType(providerFactory.GetParameter(privProvider, CStr(pArr(i, 0)), CInt(pArr(i, 2)), pArr(i, 1)), IDbDataParameter)
                    activePara.Direction = pArr(i, 3)
                    cmd.Parameters.Add(activePara)
                End If
            Next
        End If
        Try

            With cmd
                If .Connection.State = ConnectionState.Closed Then
                    .Connection.Open()
                End If
                .CommandType = CommandType.StoredProcedure
                .CommandTimeout = 300
                ' The scalar result, or Nothing when the procedure returns no rows, is handed back
                ' as is. Output parameter values stay on the local command and are not returned.
                aobjResult = .ExecuteScalar()
            End With
            Return aobjResult
        Catch ex As Exception
            Return ex
        Finally
            If Not leaveConnOpen Then
                If cmd.Connection.State = ConnectionState.Open Then cmd.Connection.Close()
            End If
        End Try
    End Function
    Friend Function GetConnStr() As String
        Return privConnStr
    End Function
    ''' <summary>
    ''' For ACCESS the stored user id is the login name. For any other server, Current_User is
    ''' queried through hpr5Conn rather than this instance, and a failed query falls back to the
    ''' stored user id.
    ''' </summary>
    Friend Function getAnmeldeName() As String
        If server = serverTyp.ACCESS Then
            Return userid
        Else
            Dim aName As Object = hpr5Conn.CallSQL("SELECT Current_User", True, False)
            If TypeOf aName Is Exception Then Return userid
            Return CStr(aName)
        End If
    End Function

#End Region

End Class
'***********************************************
<ComVisibleAttribute(False)> _
Public Class clsLogin

#Region "Private Class-Members"
    ''' <summary>
    ''' Created by both parameterised constructors and filled with login fields only. Its connection
    ''' is not created until something calls SetConn on it.
    ''' </summary>
    Private privConn As clsConn
    Private privConnStr As String
#End Region

#Region "Constructors"
    ''' <summary>
    ''' gesetzt, wenn keine Datenbank- oder evtl.Systemdatei angegeben wurde
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New(ByVal pConnStr As String)
        ' Splits the string with getIniStrKey. For the Jet 4.0 provider the password comes from
        ' hppw, and both source and db take the Data Source value. For any other provider the
        ' fields come from the User Id, pwd, Data Source and Initial Catalog keys, and sqlAuthMode
        ' is derived from Integrated Security.
        privConn = New clsConn
        privConnStr = pConnStr
        Dim prov, Auth As String
        prov = getIniStrKey(pConnStr, "Provider", "")
        ' Case-sensitive comparison: a differently capitalised Jet provider name takes the SQL
        ' branch.
        If prov = "Microsoft.Jet.Oledb.4.0" Then
            privConn.userid = getIniStrKey(pConnStr, "User Id", "")
            privConn.pw = hppw()
            privConn.source = getIniStrKey(pConnStr, "Data Source", "")
            privConn.db = getIniStrKey(pConnStr, "Data Source", "")
        Else
            privConn.userid = getIniStrKey(pConnStr, "User Id", "")
            privConn.pw = getIniStrKey(pConnStr, "pwd", "")
            privConn.source = getIniStrKey(pConnStr, "Data Source", "")
            privConn.db = getIniStrKey(pConnStr, "Initial Catalog", "")
            Auth = LCase(Trim(getIniStrKey(pConnStr, "Integrated Security", "")))
            ' An empty Integrated Security value or one meaning false gives SQL mode "S"; any
            ' other value selects Windows mode "W".
            If Auth = "" OrElse Auth = "false" OrElse Auth = "no" Then sqlAuthMode = "S" Else sqlAuthMode = "W"
        End If

    End Sub

    ''' <summary>Erstellt ein SQLClient bzw. OLEDB-Connection-Objekt
    ''' für einen bestimmten Server, eine bestimmte Datenbank
    ''' unter einem bestimmten Account</summary>
    ''' <param name="sUser"></param>
    ''' <param name="sPwd"></param>
    ''' <param name="sSvr"></param>
    ''' <param name="sDB"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sUser As String, ByVal sPwd As String,
                   ByVal sSvr As String, ByVal sDB As String,
                   ByVal prov As providerFactory.AdoNetProvider,
                   Optional privauthmode As String = "",
                   Optional encrypted As Boolean = False,
                   Optional trustServerCertificate As Boolean = False)
        ' Every name/value pair is separated by a semicolon. The last mandatory value gets no
        ' trailing semicolon, so optional flags are appended with a leading one.
        Dim buildConnStr As StringBuilder = New StringBuilder

        Me.privConn = New clsConn
        ' When is64Bit is set and the provider is not SQLClient, an ACE string with only the
        ' file and password is built. Server, user, auth mode and encryption flags do not reach
        ' it.
        If is64Bit AndAlso prov <> providerFactory.AdoNetProvider.SQLClient Then
            With buildConnStr
                .Append("Provider=Microsoft.Ace.Oledb.12.0;Data Source=")
                .Append(sDB)
                .Append(";Jet OLEDB:Engine Type=5")
                .Append(";Jet OLEDB:Database Password=")
                .Append(sPwd + "")
            End With
        Else
            Select Case prov
                Case providerFactory.AdoNetProvider.JET
                    ' ToUpper makes the extension test case-insensitive. For example, a file
                    ' ending in ".accdb" or ".ACCDB" selects ACE 12.0 with Engine Type 5, while
                    ' any other file uses Jet 4.0.
                    If sDB.ToUpper.EndsWith("ACCDB") Then
                        With buildConnStr
                            .Append("Provider=Microsoft.Ace.Oledb.12.0;Data Source=")
                            .Append(sDB)
                            .Append(";Jet OLEDB:Engine Type=5") 'note semicolon as terminator for each name/value pair
                            .Append(";Jet OLEDB:Database Password=")
                            .Append(sPwd + "")
                        End With
                    Else
                        With buildConnStr
                            .Append("Provider=Microsoft.Jet.Oledb.4.0;Data Source=")
                            .Append(sDB)
                            .Append(";Jet OLEDB:Database Password=")
                            .Append(sPwd + "")
                        End With
                    End If

                Case providerFactory.AdoNetProvider.OLEDB
                    ' With the OLEDB provider a non-ACCDB database name is treated as a SQL Server
                    ' catalog on sSvr, not as a file.
                    If sDB.ToUpper.EndsWith("ACCDB") Then
                        With buildConnStr
                            .Append("Provider=Microsoft.ACE.OLEDB.12.0;") 'note semicolon as terminator for each name/value pair
                            .Append("Jet OLEDB:Engine Type=5;") 'note semicolon as terminator for each name/value pair
                            .Append("Data Source=")
                            .Append(sDB + ";")
                            .Append("User Id=")
                            .Append(sUser + ";")
                            .Append("Jet OLEDB:Database Password=")
                            .Append(sPwd + "")
                        End With
                    Else
                        With buildConnStr
                            .Append("Provider=SQLOLEDB;")
                            .Append("Data Source=")
                            .Append(sSvr + ";")
                            .Append("Initial Catalog=")
                            .Append(sDB + ";")
                            .Append("User Id=")
                            .Append(sUser + ";")
                            .Append("pwd=")
                            .Append(sPwd + "")
                        End With
                    End If
                Case providerFactory.AdoNetProvider.SQLClient
                    ' Only "W" selects integrated security; any other value, including the empty
                    ' default, sends sUser and sPwd. For example, server "srv", database "db",
                    ' mode "W" and encrypted True give "Integrated Security=SSPI;Data
                    ' Source=srv;Initial Catalog=db;Encrypt=True".
                    If privauthmode = "W" Then
                        With buildConnStr
                            .Append("Integrated Security=SSPI;")
                            .Append("Data Source=")
                            .Append(sSvr + ";")
                            .Append("Initial Catalog=")
                            .Append(sDB + "")
                            If encrypted Then
                                .Append(";Encrypt=True")
                            End If
                            If trustServerCertificate Then
                                .Append(";TrustServerCertificate=True")
                            End If
                        End With
                    Else
                        With buildConnStr
                            .Append("Data Source=")
                            .Append(sSvr + ";")
                            .Append("Initial Catalog=")
                            .Append(sDB + ";")
                            .Append("User Id=")
                            .Append(sUser + ";")
                            .Append("pwd=")
                            .Append(sPwd + "")
                            If encrypted Then
                                .Append(";Encrypt=True")
                            End If
                            If trustServerCertificate Then
                                .Append(";TrustServerCertificate=True")
                            End If
                        End With
                    End If
            End Select
        End If
        ' The login fields are copied whatever provider was chosen. A provider matching no Case
        ' leaves privConnStr empty but still fills these fields.
        With Me.privConn
            .userid = sUser
            .pw = sPwd
            .source = sSvr
            .db = sDB
        End With
        privConnStr = buildConnStr.ToString
    End Sub

    ''' <summary>
    ''' Leaves both privConn and privConnStr as Nothing.
    ''' </summary>
    Friend Sub New()
    End Sub

#End Region

#Region "Public-Properties"
    Public ReadOnly Property GetConn() As clsConn
        Get
            Return privConn
        End Get
    End Property

    Public ReadOnly Property GetConnStr() As String
        Get
            Return privConnStr
        End Get
    End Property

#End Region

End Class

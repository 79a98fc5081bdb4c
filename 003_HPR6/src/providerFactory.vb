' Creates ADO.NET connections, commands, command builders, data adapters and parameters for either
' the SqlClient or the OleDb provider, chosen by an AdoNetProvider value, and hands them back as
' System.Data interfaces or base classes. OLEDB and JET both lead to the OleDb classes. Parameter
' types arrive as SqlDbType numbers and are mapped to an OleDbType by GetOleDbTypeFromSqlDbType
' when OleDb is chosen. Objects must be combined only with objects of the same provider, because
' the command overload that takes a connection casts it to that provider's class.
Option Strict Off
Option Explicit On
Public Module providerFactory
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Enum AdoNetProvider As Integer
        SQLClient = 0
        OLEDB = 1
        JET = 2
    End Enum


    ''' <summary>
    ''' Returns a new, closed connection with no connection string, which the caller must set before
    ''' opening it; values outside the enum give an OleDb connection.
    ''' </summary>
    Friend Function GetConnection(ByVal prov As AdoNetProvider) As System.Data.IDbConnection
        Select Case prov
            Case providerFactory.AdoNetProvider.OLEDB, providerFactory.AdoNetProvider.JET
                Return (New System.Data.OleDb.OleDbConnection())
            Case providerFactory.AdoNetProvider.SQLClient
                Return (New System.Data.SqlClient.SqlConnection())
            Case Else
                Return (New System.Data.OleDb.OleDbConnection())
        End Select
    End Function

    ''' <summary>
    ''' Returns a command with no text and no connection; values outside the enum give a SqlClient
    ''' command.
    ''' </summary>
    Friend Function GetCommand(ByVal prov As AdoNetProvider) As System.Data.IDbCommand
        Select Case prov
            Case providerFactory.AdoNetProvider.OLEDB, providerFactory.AdoNetProvider.JET
                Return (New System.Data.OleDb.OleDbCommand())
            Case providerFactory.AdoNetProvider.SQLClient
                Return (New System.Data.SqlClient.SqlCommand())
            Case Else
                Return (New System.Data.SqlClient.SqlCommand())
        End Select
    End Function

    ''' <summary>
    ''' iConn must be an instance of the provider's own connection class, or the CType cast throws
    ''' an InvalidCastException; a Nothing connection passes the cast and leaves the command
    ''' unbound.
    ''' </summary>
    Friend Function GetCommand(ByVal prov As AdoNetProvider, ByVal sql As String, ByVal iConn As System.Data.IDbConnection) As System.Data.IDbCommand
        Select Case prov
            Case providerFactory.AdoNetProvider.OLEDB, providerFactory.AdoNetProvider.JET
                Return (New System.Data.OleDb.OleDbCommand(sql, CType(iConn, System.Data.OleDb.OleDbConnection)))
            Case providerFactory.AdoNetProvider.SQLClient
                Return (New System.Data.SqlClient.SqlCommand(sql, CType(iConn, System.Data.SqlClient.SqlConnection)))
            Case Else
                Return (New System.Data.SqlClient.SqlCommand(sql, CType(iConn, System.Data.SqlClient.SqlConnection)))
        End Select
    End Function
    ''' <summary>
    ''' The builder has no adapter attached; the caller must assign its DataAdapter before it can
    ''' generate insert, update or delete commands.
    ''' </summary>
    Friend Function GetCommandBuilder(ByVal prov As AdoNetProvider) As System.Data.Common.DbCommandBuilder
        Select Case prov
            Case providerFactory.AdoNetProvider.OLEDB, providerFactory.AdoNetProvider.JET
                Return (New System.Data.OleDb.OleDbCommandBuilder())
            Case providerFactory.AdoNetProvider.SQLClient
                Return (New System.Data.SqlClient.SqlCommandBuilder())
            Case Else
                Return (New System.Data.SqlClient.SqlCommandBuilder())
        End Select
    End Function

    Friend Function GetDataAdapter(ByVal prov As AdoNetProvider) As System.Data.Common.DbDataAdapter
        Select Case prov
            Case providerFactory.AdoNetProvider.OLEDB, providerFactory.AdoNetProvider.JET
                Return (New System.Data.OleDb.OleDbDataAdapter())
            Case providerFactory.AdoNetProvider.SQLClient
                Return (New System.Data.SqlClient.SqlDataAdapter())
            Case Else
                Return (New System.Data.SqlClient.SqlDataAdapter())
        End Select
    End Function

    ''' <summary>
    ''' The type argument is read as a SqlDbType number; for OleDb it is first mapped to the
    ''' matching OleDbType.
    ''' </summary>
    Friend Function GetParameter(ByVal prov As AdoNetProvider, ByVal iName As String, ByVal type As Integer, ByVal val As Object) As System.Data.IDataParameter


        ' Parameter size is 0 for DBNull, else whatever Len returns, which for a string is its
        ' character count, e.g. "Köln" gives 4.
        Dim parLen As Int32

        If IsDBNull(val) Then
            parLen = 0
        Else
            parLen = Len(val)
        End If

        Dim d As System.Data.IDataParameter
        Select Case prov
            Case providerFactory.AdoNetProvider.OLEDB, providerFactory.AdoNetProvider.JET

                ' The OLEDB mapping is requested for JET as well, since both share this branch.
                d = New System.Data.OleDb.OleDbParameter(iName, CType(GetOleDbTypeFromSqlDbType(CType(type, SqlDbType), providerFactory.AdoNetProvider.OLEDB), System.Data.OleDb.OleDbType), parLen)

            Case providerFactory.AdoNetProvider.SQLClient

                d = New System.Data.SqlClient.SqlParameter(iName, CType(type, System.Data.SqlDbType), parLen)

            Case Else

                d = New System.Data.SqlClient.SqlParameter(iName, CType(type, System.Data.SqlDbType), parLen)

        End Select

        d.Value = val
        Return (d)
    End Function

    Friend Function GetParameter(ByVal prov As AdoNetProvider, ByVal iName As String, ByVal type As Integer) As System.Data.IDataParameter
        Select Case prov
            Case providerFactory.AdoNetProvider.OLEDB, providerFactory.AdoNetProvider.JET
                Return (New System.Data.OleDb.OleDbParameter(iName, CType(GetOleDbTypeFromSqlDbType(CType(type, SqlDbType), prov), System.Data.OleDb.OleDbType)))
            Case providerFactory.AdoNetProvider.SQLClient
                Return (New System.Data.SqlClient.SqlParameter(iName, CType(type, System.Data.SqlDbType)))
            Case Else
                Return (New System.Data.SqlClient.SqlParameter(iName, CType(type, System.Data.SqlDbType)))
        End Select
    End Function
    ''' <summary>
    ''' Returns the OleDbType nearest to a SqlDbType as an Integer, e.g. Int gives OleDbType.Integer
    ''' and Text gives LongVarWChar; any type not listed becomes VarWChar. Provider values outside
    ''' the enum get the SqlDbType number back unchanged.
    ''' </summary>
    Friend Function GetOleDbTypeFromSqlDbType(ByVal iType As System.Data.SqlDbType, ByVal prov As AdoNetProvider) As Integer
        Select Case prov
            Case providerFactory.AdoNetProvider.OLEDB, providerFactory.AdoNetProvider.JET
                Select Case iType
                    Case System.Data.SqlDbType.VarChar : Return CInt(OleDb.OleDbType.VarChar)
                    Case System.Data.SqlDbType.BigInt : Return CInt(OleDb.OleDbType.BigInt)
                    Case System.Data.SqlDbType.Int : Return CInt(OleDb.OleDbType.[Integer])
                    Case System.Data.SqlDbType.NVarChar : Return CInt(OleDb.OleDbType.VarWChar)
                    Case System.Data.SqlDbType.Bit : Return CInt(OleDb.OleDbType.[Boolean])
                    Case System.Data.SqlDbType.Char : Return CInt(OleDb.OleDbType.[Char])
                    Case System.Data.SqlDbType.DateTime : Return CInt(OleDb.OleDbType.DBTimeStamp)
                    Case System.Data.SqlDbType.Decimal : Return CInt(OleDb.OleDbType.[Decimal])
                    Case System.Data.SqlDbType.SmallDateTime : Return CInt(OleDb.OleDbType.[Date])
                    Case System.Data.SqlDbType.SmallInt : Return CInt(OleDb.OleDbType.SmallInt)
                    Case System.Data.SqlDbType.Text : Return CInt(OleDb.OleDbType.LongVarWChar)
                    Case System.Data.SqlDbType.Variant : Return CInt(OleDb.OleDbType.[Variant])
                    ' These types have no mapping of their own and get VarWChar, the same result
                    ' as the fallback below.
                    Case System.Data.SqlDbType.Binary, System.Data.SqlDbType.Float, System.Data.SqlDbType.Image, System.Data.SqlDbType.Money, System.Data.SqlDbType.NText, System.Data.SqlDbType.Real, System.Data.SqlDbType.UniqueIdentifier, System.Data.SqlDbType.SmallMoney, System.Data.SqlDbType.Timestamp, System.Data.SqlDbType.VarBinary : Return CInt(OleDb.OleDbType.VarWChar)
                    Case Else : Return CInt(OleDb.OleDbType.VarWChar)
                End Select
            Case providerFactory.AdoNetProvider.SQLClient
            Case Else
                Return CInt(iType)
        End Select
    End Function
End Module

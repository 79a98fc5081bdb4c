Option Strict Off
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

''' <summary>
''' Maps AdoNetProvider to matching ADO.NET classes. JET and OLEDB share the OleDb classes; only
''' SQLClient uses SqlClient.
''' </summary>
Public Module providerFactory

#Region "Enumerations"

    ''' <summary>
    ''' enumeration for provider name
    ''' </summary>
    <ComVisible(False)> _
    Public Enum AdoNetProvider
        SQLClient
        OLEDB
        JET
    End Enum

#End Region

#Region "Factory Methods"

    ''' <summary>
    ''' GetConnection - factory method returns proper connection class
    ''' </summary>
    ''' <param name="prov">connection type</param>
    ''' <returns>Returns System.Data.IDbConnection</returns>
    Friend Function GetConnection(ByVal prov As AdoNetProvider) As System.Data.IDbConnection

        Select Case prov

            Case AdoNetProvider.JET, AdoNetProvider.OLEDB
                Return New OleDbConnection

            Case AdoNetProvider.SQLClient
                Return New SqlConnection

            ' An unlisted value gets an OleDbConnection here, while GetCommand, GetCommandBuilder,
            ' GetDataAdapter and GetParameter fall back to SqlClient classes.
            Case Else
                Return New OleDbConnection

        End Select

    End Function


    ''' <summary>
    ''' GetCommand - factory method returns proper command class
    ''' </summary>
    ''' <param name="prov">command type</param>
    ''' <returns>Returns System.Data.IDbCommand</returns>
    Friend Function GetCommand(ByVal prov As AdoNetProvider) As System.Data.IDbCommand

        Select Case prov

            Case AdoNetProvider.JET, AdoNetProvider.OLEDB
                Return New OleDbCommand

            Case AdoNetProvider.SQLClient
                Return New SqlCommand

            Case Else
                Return New SqlCommand

        End Select

    End Function

    ''' <summary>
    ''' GetCommand - factory method returns proper command class
    ''' </summary>
    ''' <param name="prov">Command type</param>
    ''' <param name="sql">SQL</param>
    ''' <param name="iConn">IDbConnection</param>
    ''' <returns>Returns System.Data.IDbCommand</returns>
    Friend Function GetCommand( _
        ByVal prov As AdoNetProvider, _
        ByVal sql As String, ByVal iConn As System.Data.IDbConnection) _
        As System.Data.IDbCommand

        Select Case prov

            Case AdoNetProvider.JET, AdoNetProvider.OLEDB
                ' CType throws InvalidCastException when iConn belongs to the other provider. A
                ' Nothing connection passes through unchanged.
                Return New OleDbCommand(sql, CType(iConn, OleDbConnection))

            Case AdoNetProvider.SQLClient

                Return New SqlCommand(sql, CType(iConn, SqlConnection))

            Case Else
                Return New SqlCommand(sql, CType(iConn, SqlConnection))

        End Select

    End Function


    ''' <summary>
    ''' GetCommandBuilder - factory method returns proper command builder class
    ''' </summary>
    ''' <param name="prov">Command Builder type</param>
    ''' <returns>Returns System.Data.Common.DbCommandBuilder</returns>
    Friend Function GetCommandBuilder(ByVal prov As AdoNetProvider) _
        As System.Data.Common.DbCommandBuilder

        Select Case prov

            Case AdoNetProvider.JET, AdoNetProvider.OLEDB
                Return New OleDbCommandBuilder


            Case AdoNetProvider.SQLClient
                Return New SqlCommandBuilder

            Case Else
                Return New SqlCommandBuilder

        End Select

    End Function

    ''' <summary>
    ''' GetDataAdapter - factory method returns proper data adapter class
    ''' </summary>
    ''' <param name="prov">Data Adapter type</param>
    ''' <returns>Returns System.Data.Common.DbDataAdapter</returns>
    Friend Function GetDataAdapter(ByVal prov As AdoNetProvider) _
        As System.Data.Common.DbDataAdapter

        Select Case prov

            Case AdoNetProvider.JET, AdoNetProvider.OLEDB
                Return New OleDbDataAdapter


            Case AdoNetProvider.SQLClient
                Return New SqlDataAdapter

            Case Else
                Return New SqlDataAdapter

        End Select

    End Function

    ''' <summary>
    ''' GetParameter - factory method returns proper parameter for given provider
    ''' </summary>
    ''' <param name="prov">connection type</param>
    ''' <param name="iName">parameter name</param>
    ''' <param name="type">parameter type</param>
    ''' <param name="val">parameter value</param>
    ''' <returns>System.Data.IDataParameter</returns>
    Friend Function GetParameter(ByVal prov As AdoNetProvider, _
                                  ByVal iName As String, _
                                  ByVal type As Int32, _
                                  ByVal val As Object) As System.Data.IDataParameter

        ' The size comes from the value. For a string, Len gives its character count, e.g.
        ' "Müller" gives 6. DBNull gives 0 explicitly, and so does Nothing.
        Dim size As Integer
        ' Feldlaenge ermitteln
        If IsDBNull(val) Then
            size = 0
        Else
            size = Len(val)
        End If
        ' String-Feld = Feldlaenge zuordnen

        Dim dataParameter As System.Data.IDataParameter

        Select Case prov

            Case AdoNetProvider.JET, AdoNetProvider.OLEDB
                ' The SqlDbType code is translated, because OleDbParameter expects an OleDbType.
                ' Passing OLEDB instead of prov gives the same mapping for JET.
                dataParameter = New OleDbParameter(iName, CType(GetOleDbTypeFromSqlDbType(CType(type, SqlDbType), AdoNetProvider.OLEDB), OleDbType), size)

            Case AdoNetProvider.SQLClient

                dataParameter = New SqlParameter(iName, CType(type, SqlDbType), size)

            Case Else
                dataParameter = New SqlParameter(iName, CType(type, SqlDbType), size)

        End Select
        ' The value is assigned after construction, so the size computed above stays in place.
        dataParameter.Value = val
        Return dataParameter

    End Function

    ''' <summary>
    ''' GetParameter - factory method returns proper parameter for given provider
    ''' </summary>
    ''' <param name="prov">connection type</param>
    ''' <param name="iName">parameter name</param>
    ''' <param name="type">parameter type</param>
    ''' <returns>System.Data.IDataParameter</returns>
    Friend Function GetParameter(ByVal prov As AdoNetProvider, _
                                             ByVal iName As String, _
                                             ByVal type As Int32) _
                                             As System.Data.IDataParameter


        Select Case prov

            Case AdoNetProvider.JET, AdoNetProvider.OLEDB

                Return New OleDbParameter(iName, CType( _
                    GetOleDbTypeFromSqlDbType( _
                                CType(type, SqlDbType), prov), OleDbType))

            Case AdoNetProvider.SQLClient
                Return New SqlParameter(iName, CType(type, SqlDbType))

            Case Else
                Return New SqlParameter(iName, CType(type, SqlDbType))

        End Select

    End Function

    ''' <summary>
    ''' GetOleDbTypeFromSqlDbType - converts SqlType to OleDbType,
    ''' assumes providerFactory.AdoNetProvider is SQL and gets only OleDb types.
    ''' </summary>
    ''' <param name="iType">Type</param>
    ''' <returns>System.Data.OleDb.OleDbType as Integer</returns>
    Friend Function GetOleDbTypeFromSqlDbType _
        (ByVal iType As SqlDbType, ByVal prov As AdoNetProvider) _
        As Integer

        ' Returns an Integer so that callers can cast it to OleDbType. For SQLClient, Exit
        ' Function returns 0.
        Select Case prov

            Case AdoNetProvider.JET, AdoNetProvider.OLEDB

                Select Case iType

                    Case SqlDbType.BigInt
                        Return OleDbType.BigInt
                    Case SqlDbType.Bit
                        Return OleDbType.Boolean
                    Case SqlDbType.Char
                        Return OleDbType.Char
                    Case SqlDbType.DateTime
                        ' DateTime maps to DBTimeStamp, while SmallDateTime maps to Date. Keep
                        ' both when adding types.
                        Return OleDbType.DBTimeStamp
                    Case SqlDbType.Decimal
                        Return OleDbType.Decimal
                    Case SqlDbType.Int
                        Return OleDbType.Integer
                    Case SqlDbType.NVarChar
                        Return OleDbType.VarWChar
                    Case SqlDbType.SmallDateTime
                        Return OleDbType.Date
                    Case SqlDbType.SmallInt
                        Return OleDbType.SmallInt
                    Case SqlDbType.Text
                        Return OleDbType.LongVarWChar
                    Case SqlDbType.VarChar
                        Return OleDbType.VarChar
                    Case SqlDbType.Variant
                        Return OleDbType.Variant

                    ' Any SqlDbType not listed, such as Float or UniqueIdentifier, is sent as
                    ' VarWChar.
                    Case Else
                        Return OleDbType.VarWChar

                End Select

            Case AdoNetProvider.SQLClient
                Exit Function

            Case Else
                ' Outside the listed providers, the SqlDbType number is passed through unchanged
                ' as an OleDbType number.
                Return CType(iType, OleDbType)

        End Select

    End Function

#End Region

End Module

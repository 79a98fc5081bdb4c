Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.OleDb

''' <summary>
''' Every factory maps OLEDB and JET to the OleDb classes and SQLClient to the SqlClient classes.
''' Objects that are used together must come from the same provider.
''' </summary>
Public Module providerFactory


    ''' <summary>
	''' Erstellt neues Connection-Objekt
	''' </summary>
	''' <param name="prov">Provider vom Type AdoNetProvider</param>
	''' <returns>IDbConnection</returns>
	''' <remarks></remarks>
	Friend Function GetConnection(prov As AdoNetProvider) As IDbConnection
		Select Case prov
            Case AdoNetProvider.OLEDB, AdoNetProvider.JET
                Return New OleDbConnection
            Case AdoNetProvider.SQLClient
                Return New SqlConnection
            ' An unknown provider value yields an OleDbConnection here.
            Case Else
                Return New OleDbConnection
		End Select
	End Function

	''' <summary>
	''' Erstellt neues Command-Objekt
	''' </summary>
	''' <param name="prov">Provider vom Type AdoNetProvider</param>
	''' <returns>IDbCommand</returns>
	''' <remarks></remarks>
	Friend Function GetCommand(prov As AdoNetProvider) As IDbCommand
		Select Case prov
            Case AdoNetProvider.OLEDB, AdoNetProvider.JET
                Return New OleDbCommand()
            Case AdoNetProvider.SQLClient
                Return New SqlCommand()
            ' An unknown provider value yields a SqlCommand here.
            Case Else
                Return New SqlCommand()
		End Select
	End Function

	''' <summary>
	''' Erstellt neues Command-Objekt
	''' </summary>
	''' <param name="prov">Provider vom Type AdoNetProvider</param>
	''' <param name="sql">Befehlstext als String</param>
	''' <param name="iConn">Verbindung als IDbConnection</param>
	''' <returns>IDbCommand</returns>
	''' <remarks></remarks>
	Friend Function GetCommand(prov As AdoNetProvider, sql As String, iConn As IDbConnection) As IDbCommand
		Select Case prov
            Case AdoNetProvider.OLEDB, AdoNetProvider.JET
                ' DirectCast throws InvalidCastException if iConn was created for the other
                ' provider.
                Return New OleDbCommand(sql, DirectCast(iConn, OleDbConnection))
            Case AdoNetProvider.SQLClient
                Return New SqlCommand(sql, DirectCast(iConn, SqlConnection))
            Case Else
                Return New SqlCommand(sql, DirectCast(iConn, SqlConnection))
		End Select
	End Function


    ''' <summary>
    ''' Erstellt neues CommandBuilder-Objekt
    ''' </summary>
    ''' <param name="prov">Provider vom Type AdoNetProvider</param>
    ''' <returns>DbCommandBuilder</returns>
    ''' <remarks></remarks>
    Friend Function GetCommandBuilder(prov As AdoNetProvider) As DbCommandBuilder
        Select Case prov
            Case AdoNetProvider.OLEDB, AdoNetProvider.JET
                Return New OleDbCommandBuilder()
            Case AdoNetProvider.SQLClient
                Return New SqlCommandBuilder()
            Case Else
                Return New SqlCommandBuilder()
        End Select
    End Function

    ''' <summary>
	''' Erstellt neues DataAdapter-Objekt
	''' </summary>
	''' <param name="prov">Provider vom Type AdoNetProvider</param>
	''' <returns>DbDataAdapter</returns>
	''' <remarks></remarks>
	Friend Function GetDataAdapter(prov As AdoNetProvider) As DbDataAdapter
		Select Case prov
            Case AdoNetProvider.OLEDB, AdoNetProvider.JET
                Return New OleDbDataAdapter()
            Case AdoNetProvider.SQLClient
                Return New SqlDataAdapter()
            Case Else
                Return New SqlDataAdapter()
		End Select
	End Function

	''' <summary>
	''' Erstellt neues DataParameter-Objekt
	''' </summary>
	''' <param name="prov">Provider vom Type AdoNetProvider</param>
	''' <param name="iName">Name des Parameters als String</param>
	''' <param name="type">Parametertyp als Integer</param>
	''' <param name="val">Wert als Integer</param>
	''' <returns>IDataParameter</returns>
	''' <remarks>Neue 6.1.4</remarks>
	Friend Function GetParameter(prov As AdoNetProvider, iName As String, type As Integer, val As Object) As IDataParameter
		' Parameter size is 0 for DBNull, otherwise Len(val); a string value "abcde" gives size 5.
		Dim size As Integer
		If IsDBNull(val) Then
			size = 0
		Else
			size = Len(val)
		End If
		Dim ret As IDataParameter
		Select Case prov
            Case AdoNetProvider.OLEDB, AdoNetProvider.JET
                ' type holds a SqlDbType number. For OleDb it is translated first and then cast to
                ' OleDbType, because the two enums number their types differently.
                ret = New OleDbParameter(iName, CType(GetOleDbTypeFromSqlDbType(CType(type, SqlDbType), AdoNetProvider.OLEDB), OleDbType), size)
            Case AdoNetProvider.SQLClient
                ret = New SqlParameter(iName, CType(type, SqlDbType), size)
            Case Else
                ret = New SqlClient.SqlParameter(iName, CType(type, SqlDbType), size)
		End Select
		' Value is set after construction, so DBNull is passed through unchanged.
		ret.Value = val
		Return ret
	End Function

	''' <summary>
	''' Erstellt neues DataParameter-Objekt
	''' </summary>
	''' <param name="prov">Provider vom Type AdoNetProvider</param>
	''' <param name="iName">Name des Parameters als String</param>
	''' <param name="type">Parametertyp als Integer</param>
	''' <returns>IDataParameter</returns>
	''' <remarks>Neue</remarks>
	Friend Function GetParameter(prov As AdoNetProvider, iName As String, type As Integer) As IDataParameter
		' No size is given here, unlike the overload that also takes a value.
		Select Case prov
            Case AdoNetProvider.OLEDB, AdoNetProvider.JET
                Return New OleDbParameter(iName, CType(GetOleDbTypeFromSqlDbType(CType(type, SqlDbType), prov), OleDbType))
            Case AdoNetProvider.SQLClient
                Return New SqlClient.SqlParameter(iName, CType(type, SqlDbType))
            Case Else
                Return New SqlClient.SqlParameter(iName, CType(type, SqlDbType))
		End Select
	End Function

	''' <summary>
	''' For OLEDB and JET this translates a SqlDbType into the integer of the matching OleDbType.
	''' The callers cast the result to OleDbType.
	''' </summary>
	Friend Function GetOleDbTypeFromSqlDbType(iType As SqlDbType, prov As AdoNetProvider) As Integer
		Select Case prov
            Case AdoNetProvider.OLEDB, AdoNetProvider.JET
                Select Case iType
                    Case SqlDbType.BigInt
                        Return OleDbType.BigInt
                    Case SqlDbType.Bit
                        Return OleDbType.Boolean
                    Case SqlDbType.Char
                        Return OleDbType.Char
                    Case SqlDbType.DateTime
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
                    ' Unlisted SqlDbType values get the same result as NVarChar.
                    Case Else
                        Return OleDbType.VarWChar
                End Select
            Case AdoNetProvider.SQLClient
            Case Else
                ' Any other provider value gets the SqlDbType number unchanged.
                Return CInt(iType)
		End Select
	End Function

	''' <summary>
	''' Typen von Adonet-Providern
	''' </summary>
	''' <remarks></remarks>
	<System.Runtime.InteropServices.ComVisible(False)>
	Public Enum AdoNetProvider
		''' <summary>
		''' dotNet SQLClient
		''' </summary>
		SQLClient
		''' <summary>
		''' oleDB
		''' </summary>
		OLEDB
		''' <summary>
		''' Jet4
		''' </summary>
		JET
	End Enum
End Module

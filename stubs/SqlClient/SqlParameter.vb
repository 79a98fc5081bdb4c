' Ersatz für Microsoft SQL Server (System.Data.SqlClient) über SQLite: der Parameter mit seinem
' SqlDbType. Sammlung und übrige Eigenschaften teilt er mit dem Jet-Ersatz (stubs/Jet); anders als
' dort bindet SqlCommand ihn nach seinem Namen.

Namespace Global.System.Data.SqlClient

    Friend NotInheritable Class SqlParameter
        Inherits OleDb.OleDbParameter

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal value As Object)
            MyBase.New(name, value)
        End Sub

        Public Sub New(ByVal name As String, ByVal dataType As SqlDbType)
            ParameterName = name
            SqlDbType = dataType
        End Sub

        Public Sub New(ByVal name As String, ByVal dataType As SqlDbType, ByVal size As Integer)
            ParameterName = name
            SqlDbType = dataType
            Me.Size = size
        End Sub

        Public Property SqlDbType As SqlDbType = SqlDbType.NVarChar
    End Class

End Namespace

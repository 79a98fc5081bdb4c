''' <summary>
''' Returns the release text of four databases, each read from the first row of its Properties table
''' as the Release value, then "vom", then the Datum value. The first two getters open a new admin
''' connection to a database; the other two pass existing connections. Any failure gives an empty
''' string.
''' </summary>
Module modRelease
    Public Function getBestandsVersion() As String
        Return getVersion(getConn(getProgramData() & "\Daten\bestand.hpr", hppw))
    End Function
    Public Function getHNVersion() As String
        Return getVersion(getConn(DATA_MDB_RTN, rtpw))
    End Function
    Public Function getDB2Version() As String
        Return getVersion(hpr5db2conn)
    End Function
    Public Function getSystemVersion() As String
        Return getVersion(hpr5SystemConn)
    End Function
    ''' <summary>
    ''' For example, Release 5.2 gives "5.2 vom " followed by the Datum value. A missing or empty
    ''' Properties table throws at Rows(0) and returns an empty string.
    ''' </summary>
    Private Function getVersion(ByVal conn As clsConn) As String
        Try
            If conn Is Nothing Then Return ""
            Dim ds As clsMultiDS = New clsMultiDS("SELECT * FROM Properties", "Properties", conn)
            Dim row As DataRow = ds.DataTable("Properties").Rows(0)
            Dim output As String = row("Release").ToString() & " vom " & row("Datum")
            ds = Nothing
            Return output
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns an open connection, or Nothing if building or opening it fails; getVersion turns
    ''' Nothing into an empty string.
    ''' </summary>
    Private Function getConn(ByVal db As String, ByVal pwd As String) As clsConn
        Try
            Dim loginData As clsLogin = New clsLogin("admin", pwd, "", db, getProvider(db), "", False, False)
            Dim newConn As New clsConn
            newConn.Provider = getProvider(db)
            newConn.SetConn(loginData.GetConnStr)
            newConn.OpenConn()
            Return newConn
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module

''' <summary>
''' Builds a version text for four databases from the first Properties row, as Release plus " vom "
''' plus Datum. Two callers open a new admin connection via getConn, and two reuse shared ones; any
''' failure gives an empty string.
''' </summary>
Module modRelease
    Public Function getBestandsVersion() As String
        Return getVersion(getConn(General.getProgramData() & "\Daten\bestand.hpr", HPRDB.hppw()))
    End Function
    Public Function getHNVersion() As String
        Return getVersion(getConn(GlobalVars.DATA_MDB_RTN, HPRDB.rtpw()))
    End Function
    Public Function getDB2Version() As String
        Return getVersion(GlobalVars.hpr5db2Conn)
    End Function
    Public Function getSystemVersion() As String
        Return getVersion(systemTabellen.hpr5SystemConn)
    End Function
    Private Function getVersion(conn As clsConn) As String
        Try
            If (conn Is Nothing) Then Return ""

            Dim ds As New clsMultiDS("SELECT * FROM Properties", "Properties", conn)
            ' Rows(0) throws on an empty table, and the Catch turns that into an empty string.
            Dim row As DataRow = ds.DataTable("Properties").Rows(0)

            Dim returnstr As String = row("Release").ToString & " vom " & row("Datum")
            ds = Nothing
            Return returnstr

        Catch ex As Exception
            Return ""
        End Try
    End Function
    Private Function getConn(db As String, pwd As String) As clsConn
        Try
            Dim login As New clsLogin("admin", pwd, "", db, HPRDB.getProvider(db), "", False)
            Dim conn As New clsConn()
            conn.Provider = HPRDB.getProvider(db)
            ' The provider comes from the file path, matching the login built above; an opening
            ' failure returns Nothing, which getVersion treats as no version.
            conn.SetConn(login.GetConnStr())
            conn.OpenConn()
            Return conn
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Module

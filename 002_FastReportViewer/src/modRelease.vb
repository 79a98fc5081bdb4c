''' <summary>
''' Reads a release text from the Properties table of one of four databases. Two of them are file
''' databases that getConn opens with a password taken from General, and two use connections General
''' already holds. getVersion takes the first Properties row and joins Release and Datum with " vom
''' ", for example Release 5 becomes "5 vom " followed by the date. A missing connection, an empty
''' table or any error gives "".
''' </summary>
Module modRelease
    Public Function getBestandsVersion() As String
        Return getVersion(getConn(General.getProgramData & "\Daten\bestand.hpr", General.hppw))
    End Function
    Public Function getHNVersion() As String
        Return getVersion(getConn(General.DATA_MDB_RTN, General.rtpw))
    End Function
    Public Function getDB2Version() As String
        Return getVersion(General.hpr5db2conn)
    End Function
    Public Function getSystemVersion() As String
        Return getVersion(General.hpr5SystemConn)
    End Function
    Private Function getVersion(conn As clsConn) As String
        Try
            If conn Is Nothing Then
                Return ""
            End If
            Dim mds As New clsMultiDS("SELECT * FROM Properties", "Properties", conn)
            Dim dr As DataRow = mds.DataTable("Properties").Rows(0)
            Dim ret As String = dr("Release").ToString & " vom " & dr("Datum")
            mds = Nothing
            Return ret
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Logs in as "admin" with the provider General derives from the file path and opens the
    ''' connection. Any exception gives Nothing, which getVersion turns into "".
    ''' </summary>
    Private Function getConn(db As String, pwd As String) As clsConn
        Try
            Dim login As New clsLogin("admin", pwd, "", db, General.getProvider(db), "", False, False)
            Dim retConn As New clsConn
            retConn.Provider = General.getProvider(db)
            retConn.SetConn(login.GetConnStr)
            retConn.OpenConn()
            Return retConn
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module

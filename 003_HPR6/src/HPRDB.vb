' Opens Access databases through clsLogin and clsConn, choosing an ADO.NET provider by file
' extension from the module-level provider collection. It also checks whether a file is a usable
' HPR6 database. isHPR6ValidDB opens the file with getAccessConn, probes the syspar and vektoren
' tables and write access, then reads the release number. It reports the outcome as a Collection
' with a "ret" code and a "message" text. The provider collection must be filled, keyed by
' extension, before any connection is built.
Imports System.Data.OleDb

Module HPRDB
    Friend provider As New Collection

    Friend Enum serverTyp
        ACCESS
        SQLServer9
        SQLServer10
    End Enum

    Friend Function getAccessConn(ByVal pMdb As String) As clsConn
        Dim datenbank As String
        ' A semicolon marks pMdb as a connection string, and the Data Source entry is read out of
        ' it; otherwise pMdb is taken as the file path itself.
        If pMdb.IndexOf(";") > -1 Then
            datenbank = General.getIniStrKey(pMdb, "DATA Source", "")
        Else
            datenbank = pMdb
        End If
        Dim aLogin As New clsLogin("admin", hppw, "", datenbank, getProvider(datenbank), "", False, False)
        Dim retVal As clsConn = aLogin.GetConn
        retVal.Provider = getProvider(datenbank)
        retVal.SetConn(aLogin.GetConnStr)
        Return retVal
    End Function



    ''' <summary>
    ''' Returns "ret" 0 for a current release, 1 for an older release and 2 for an unusable file,
    ''' plus a "message" text that may be empty.
    ''' </summary>
    Friend Function isHPR6ValidDB(ByVal filePath As String) As Collection
        Dim retColl As Collection
        Dim aConn As clsConn = Nothing
        Dim ds As clsMultiDS = Nothing
        Dim aDT As DataTable
        Dim aRelease As Integer

        retColl = New Collection

        Try
            aConn = getAccessConn(filePath)

            Try
                ds = New clsMultiDS("Select * from syspar where Code='Release'", "Syspar", aConn, False, Nothing, True)
            Catch ex As Exception
                ' A failure mentioning syspar means the file lacks that table, so no text is
                ' reported; any other error passes its message on.
                If ex.Message.ToLower.IndexOf("syspar") > -1 Then
                    retColl.Add("", "message")
                Else
                    retColl.Add(ex.Message, "message")
                End If
                retColl.Add(2, "ret")
                Return retColl
            End Try
            Try
                ' The condition 1=2 returns no rows, so this only checks that the vektoren table
                ' exists.
                ds.Add("Select * from vektoren where 1=2", "vektoren", False, Nothing, True)
            Catch ex As Exception
                retColl.Add("Es handelt sich ggf. um eine HPR5Auswertung.mdb", "message")
                retColl.Add(2, "ret")
                Return retColl
            End Try
            Try
                ' CallSQL hands back the exception instead of throwing. A read-only file only
                ' triggers the warning and is still accepted, while a thrown error yields ret 2.
                Dim retVal = aConn.CallSQL("UPDATE syspar SET wert='' WHERE code='X'", True, False)
                If TypeOf (retVal) Is System.Data.OleDb.OleDbException Then
                    MsgBox("Sie haben keine Schreibrechte auf die Datenbank '" & filePath & "'" & vbCrLf & vbCrLf & "Legen Sie eine neue Datenbank über den Menüpunkt 'Bestand > Neuen Bestand anlegen' an", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End If
            Catch ex As Exception
                retColl.Add("Es handelt sich ggf. um eine HPR5Auswertung.mdb", "message")
                retColl.Add(2, "ret")
                Return retColl
            End Try

            aDT = ds.DataTable("Syspar")
            ' Takes the first syspar row. A missing row or a non-numeric Wert ends in the outer
            ' Catch with ret 2.
            aRelease = aDT.Rows(0).Item("Wert")
            ' Example: release 140 gives 0 here, 100 gives 0 below, and 49 gives 1.
            If aRelease > 139 Then
                retColl.Add(0, "ret")
                retColl.Add("", "message")
                Return retColl
            ElseIf aRelease > 49 Then
                retColl.Add(0, "ret")
            Else
                retColl.Add(1, "ret")
            End If
            retColl.Add("", "message")
        Catch ex As Exception
            retColl.Add(ex.Message, "message")
            retColl.Add(2, "ret")
        Finally
            ' Runs on the early returns too, so every path closes the connection.
            If Not aConn Is Nothing AndAlso Not aConn.isClosed Then
                aConn.CloseConn()
            End If
        End Try
        Return retColl
    End Function

    Friend Function hppw() As String
        ' Static keeps the value between calls, so it is filled only on the first call.
        Static value As String = String.Empty
        If value.Length = 0 Then
            value = "<DB_PASSWORD>"
            value = value.Trim()
        End If
        Return value
    End Function

    Friend Function rtpw() As String
        Static value As String = String.Empty

        If value.Length = 0 Then
            value = "<RT_PASSWORD>"
        End If
        Return value
    End Function

    Friend Function getProvider(ByVal datenBankName As String) As providerFactory.AdoNetProvider
        ' If there is no dot, -1 + 1 = 0 and the whole name becomes the key. For "bestand.mdb" the
        ' key is "mdb". Collection keys ignore case, and an unknown extension throws.
        Dim pointPos As Integer = datenBankName.LastIndexOf(".") + 1
        Dim dateiTyp As String = datenBankName.Substring(pointPos)
        Return provider(dateiTyp)
    End Function


End Module

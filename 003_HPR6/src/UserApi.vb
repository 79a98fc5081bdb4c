''' <summary>
''' Wraps the user endpoints of a remote API. Each public method reads the stored API token through
''' sysparFNC, sends it as the "token" parameter with a GET or POST through the inherited request
''' helpers, and reads fields from the late-bound response. The read methods turn response entries
''' into the nested User class. Insert, update and delete send or name one user and return the
''' second element of the response. Every method catches its own exceptions, passes them with the
''' caller's tray icon and status label to frmUebertragung.printMessage, and then returns an empty
''' list, Nothing or an empty string instead of throwing.
''' </summary>
Public Class UserApi
    Inherits BaseAPI

    Public Sub New(ByVal baseUrl As String)
        MyBase.New(baseUrl)
        ' The inherited part field is set once here, and no method below changes it.
        part = "user"
    End Sub

    Public Function getUsers(icon As Windows.Forms.NotifyIcon, lblState As Windows.Forms.ToolStripLabel) As List(Of User)
        Dim result As New List(Of User)
        Try
            Dim token As String = sysparFNC.getSysPar("api_token", "")

            Dim params As New Dictionary(Of String, String)
            params.Add("token", token)

            Dim erg As Object = executeGetRequest("list", params)
            ' TypeOf erg Is Object is False only when erg is Nothing, so an empty response skips
            ' the loop and an empty list is returned.
            If TypeOf erg Is Object Then
                Dim arr As Object = erg

                ' Count and the indexers are resolved at run time, so the response must be an
                ' indexable collection whose items can be read by field name. If a later entry has
                ' the wrong shape, the Catch runs and the users already added are still returned.
                For i As Int32 = 0 To arr.Count - 1
                    Dim objUser As Object = arr(i)
                    Dim xuser = New User
                    xuser.username = objUser("username")
                    xuser.token = objUser("token")
                    xuser.license = objUser("license")
                    xuser.email = objUser("email")
                    xuser.type = objUser("type")

                    ' input and output are Integer properties, so these values are converted on
                    ' assignment, and a value that cannot be converted throws.
                    xuser.input = objUser("input")
                    xuser.output = objUser("output")

                    result.Add(xuser)
                Next

            End If
        Catch ex As Exception
            ' The error is only reported and not rethrown, so callers cannot tell a failed request
            ' from an empty result.
            Call frmUebertragung.printMessage(ex, icon, lblState)
        End Try

        Return result
    End Function

    Public Function getUser(icon As Windows.Forms.NotifyIcon, lblState As Windows.Forms.ToolStripLabel, Optional token As String = "") As User
        Dim result As User = Nothing
        Try
            Dim params As New Dictionary(Of String, String)
            ' An empty or omitted token falls back to the stored api_token. Any other value looks
            ' up the user who owns the supplied token.
            If token = "" Then token = sysparFNC.getSysPar("api_token", "")

            params.Add("token", token)

            Dim erg As Object = executeGetRequest("get", params)
            If TypeOf erg Is Object Then
                Dim arr As Object = erg

                ' Each entry replaces result, so with two entries the second is returned, and with
                ' none the result stays Nothing.
                For i As Int32 = 0 To arr.Count - 1
                    Dim objUser As Object = arr(i)

                    result = New User
                    result.username = objUser("username")
                    result.token = objUser("token")
                    result.license = objUser("license")
                    result.email = objUser("email")
                    result.type = objUser("type")

                    result.input = objUser("input")
                    result.output = objUser("output")
                Next

            End If
        Catch ex As Exception
            Call frmUebertragung.printMessage(ex, icon, lblState)
        End Try

        Return result
    End Function

    Public Function getUsernameByToken(icon As Windows.Forms.NotifyIcon, lblState As Windows.Forms.ToolStripLabel, userToken As String) As String
        Try
            Dim token As String = sysparFNC.getSysPar("api_token", "")

            Dim params As New Dictionary(Of String, String)
            params.Add("token", token)
            params.Add("usertoken", userToken)

            Dim erg As Object = executeGetRequest("token", params)
            If TypeOf erg Is Object Then
                Dim arr As Object = erg
                ' An empty response makes arr(0) throw, which ends in the Catch and returns an
                ' empty string.
                Return arr(0)("username")
            End If
        Catch ex As Exception
            Call frmUebertragung.printMessage(ex, icon, lblState)
        End Try

        Return ""
    End Function

    Public Function getTokenByUserName(icon As Windows.Forms.NotifyIcon, lblState As Windows.Forms.ToolStripLabel, userName As String) As String
        Try
            Dim token As String = sysparFNC.getSysPar("api_token", "")

            Dim params As New Dictionary(Of String, String)
            params.Add("token", token)
            params.Add("username", userName)

            Dim erg As Object = executeGetRequest("username", params)
            If TypeOf erg Is Object Then
                Dim arr As Object = erg

                ' The thrown error is caught by the outer Catch, so the user-not-found message is
                ' reported and an empty string is returned.
                If arr.Count() = 0 Then Throw New Exception("Benutzer existiert nicht!")

                ' Any failure reading the token field is turned into a permission-denied message
                ' for printMessage.
                Try
                    Return arr(0)("token")
                Catch ex As Exception
                    Throw New Exception("Keine Berechtigung!")
                End Try
            End If
        Catch ex As Exception
            Call frmUebertragung.printMessage(ex, icon, lblState)
        End Try

        Return ""
    End Function

    Public Function insertUser(icon As Windows.Forms.NotifyIcon, lblState As Windows.Forms.ToolStripLabel, user As User) As String
        Try
            Dim token As String = sysparFNC.getSysPar("api_token", "")

            Dim params As New Dictionary(Of String, String)
            params.Add("token", token)

            ' A JObject is created by type name through lb.LoadClass and filled through its
            ' late-bound indexer. Only license, username, email and type are sent, so token, input
            ' and output never reach the server.
            Dim body As Object = lb.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
            body("license") = user.license
            body("username") = user.username
            body("email") = user.email
            body("type") = user.type

            Dim erg As Object = executePostRequest("insert", body, params)

            If TypeOf erg Is Object Then
                Dim arr As Object = erg
                ' The result is the second element of the response, at index 1, not a named field.
                Return arr(1)
            End If
        Catch ex As Exception
            Call frmUebertragung.printMessage(ex, icon, lblState)
        End Try

        Return ""
    End Function

    Public Function updateUser(icon As Windows.Forms.NotifyIcon, lblState As Windows.Forms.ToolStripLabel, user As User) As String
        Try
            Dim token As String = sysparFNC.getSysPar("api_token", "")

            Dim params As New Dictionary(Of String, String)
            params.Add("token", token)

            ' The body is the same as in insertUser, and only the endpoint name differs.
            Dim body As Object = lb.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
            body("license") = user.license
            body("username") = user.username
            body("email") = user.email
            body("type") = user.type

            Dim erg As Object = executePostRequest("update", body, params)

            If TypeOf erg Is Object Then
                Dim arr As Object = erg
                Return arr(1)
            End If
        Catch ex As Exception
            Call frmUebertragung.printMessage(ex, icon, lblState)
        End Try

        Return ""
    End Function

    Public Function deleteUser(icon As Windows.Forms.NotifyIcon, lblState As Windows.Forms.ToolStripLabel, user As User) As String
        Try
            Dim token As String = sysparFNC.getSysPar("api_token", "")

            Dim params As New Dictionary(Of String, String)
            params.Add("token", token)
            params.Add("username", user.username)

            ' Delete is sent as a GET with the username in the query and has no body.
            Dim erg As Object = executeGetRequest("delete", params)
            If TypeOf erg Is Object Then
                Dim arr As Object = erg
                Return arr(1)
            End If
        Catch ex As Exception
            Call frmUebertragung.printMessage(ex, icon, lblState)
        End Try

        Return ""
    End Function

    Public Function regenerateToken(icon As Windows.Forms.NotifyIcon, lblState As Windows.Forms.ToolStripLabel, oldToken As String) As String
        Try
            Dim token As String = sysparFNC.getSysPar("api_token", "")

            Dim params As New Dictionary(Of String, String)
            params.Add("token", token)
            ' The user's old token is sent next to the API token that authorises the call.
            params.Add("oldToken", oldToken)


            Dim erg As Object = executeGetRequest("regenerate", params)
            If TypeOf erg Is Object Then
                Dim arr As Object = erg
                ' Unlike the other methods, this response is read by the key "token" instead of by
                ' position.
                Return arr("token")
            End If
        Catch ex As Exception
            Call frmUebertragung.printMessage(ex, icon, lblState)
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Holds one user's fields. Only getUsers and getUser fill input and output.
    ''' </summary>
    Public Class User
        Public Property token As String
        Public Property license As String
        Public Property username As String
        Public Property email As String
        Public Property type As String
        Public Property input As Integer
        Public Property output As Integer
    End Class

End Class

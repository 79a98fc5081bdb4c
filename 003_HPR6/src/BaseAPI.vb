' Sends GET and POST requests to a JSON web service and returns the parsed reply as a late-bound
' object. Each request URL is baseUrl, part and action joined by slashes, followed by a query
' string built from the parameter dictionary. Newtonsoft.Json is reached only through lb, by type
' and method name, both to serialize the POST body and to parse every reply. Both methods turn an
' HTTP error status into an Exception whose message is the reply's "error" field, and rethrow
' other failures unchanged.
Imports System.IO
Imports System.Net
Imports System.Text

Public Class BaseAPI
    Private ASSEMBLY As String = "Newtonsoft.Json.dll"
    ''' <summary>
    ''' Not assigned in this class; it is read on every request as the path segment between baseUrl
    ''' and action.
    ''' </summary>
    Protected part As String
    Private baseUrl As String
    Protected lb As LateBinding = New LateBinding(ASSEMBLY)

    Sub New(baseUrl As String)
        Me.baseUrl = baseUrl
        ' Assigning ServicePointManager.SecurityProtocol changes the protocol for the whole
        ' process, not just this instance, and the assignment is repeated on every construction.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
    End Sub

    Protected Function executeGetRequest(action As String, parameters As Dictionary(Of String, String))
        ' With baseUrl "base", part "p" and action "list", the path becomes "base/p/list".
        Dim url As String = String.Concat(Me.baseUrl, "/", Me.part, "/", action)
        Dim params As String = ""

        ' Each pair is appended as name=value& with the value as it stands, so {a:1, b:2} gives
        ' "?a=1&b=2&", trailing ampersand included, and an empty dictionary leaves a bare "?".
        For Each name As String In parameters.Keys
            params = String.Concat(params, name, "=", parameters(name), "&")
        Next

        url = url + "?" + params

        Dim request As WebRequest = WebRequest.Create(url)
        ' Timeout is in milliseconds, so 300000 allows five minutes for the response.
        request.Timeout = 300000

        request.Method = "GET"
        request.ContentType = "application/json"

        Try
            Dim response As HttpWebResponse = request.GetResponse
            Using reader As StreamReader = New StreamReader(response.GetResponseStream)
                Dim responseJSON As String = reader.ReadToEnd
                ' The body is parsed before the status is checked, so its "error" field is already
                ' available for the non-OK branch.
                Dim responseObject As Object = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", New Object(0) {responseJSON.ToString})
                If response.StatusCode = HttpStatusCode.OK Then
                    Return responseObject
                Else
                    ' GetResponse throws a WebException for error statuses, so only success
                    ' statuses other than 200 reach this line; the exception is caught below and
                    ' leaves through the final Throw.
                    Throw New Exception(responseObject("error"))
                End If
            End Using
        Catch ex As Exception
            ' HTTP error statuses leave as an exception carrying the JSON "error" field;
            ' timeouts, connection failures and the exception thrown above are rethrown.
            If (TypeOf ex Is WebException) AndAlso DirectCast(ex, WebException).Status = WebExceptionStatus.ProtocolError Then
                ' The server's error body is in the WebException's Response, and its "error" field
                ' becomes the message of the new exception that replaces the WebException.
                Dim webResponse As WebResponse = CType(ex, WebException).Response
                Using reader As StreamReader = New StreamReader(webResponse.GetResponseStream)
                    Dim errorJSON As String = reader.ReadToEnd
                    Dim responseObject As Object = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", New Object(0) {errorJSON})
                    Throw New Exception(responseObject("error"))
                End Using
            End If
            ' Throw without an argument keeps the original exception and its stack trace.
            Throw
        End Try

        Return Nothing
    End Function

    Protected Function executePostRequest(ByVal action As String, ByVal obj As Object, parameters As Dictionary(Of String, String))
        Dim url As String = String.Concat(Me.baseUrl, "/", Me.part, "/", action)
        Dim params As String = ""

        For Each name As String In parameters.Keys
            params = params + name + "=" + parameters(name) + "&"
        Next

        url = url + "?" + params

        Dim request As WebRequest = WebRequest.Create(url)
        request.Timeout = 300000

        request.Method = "POST"
        request.ContentType = "application/json"

        ' The body is encoded as UTF-8, so non-ASCII characters such as ä are kept.
        Dim encoding As UTF8Encoding = New UTF8Encoding(False)
        ' Passing False omits a byte order mark, so data holds only the JSON bytes. ContentLength
        ' must be this byte count, not the character count: the JSON string "ä" is 3 characters
        ' but 4 bytes.
        Dim data As Byte() = encoding.GetBytes(lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "SerializeObject", New Object(0) {obj}))
        request.ContentLength = data.Length
        ' The body is written before the Try, so a failure while sending it propagates directly,
        ' without the error-field handling below.
        Using requestStream As Stream = request.GetRequestStream()
            requestStream.Write(data, 0, data.Length)
        End Using

        Try
            Dim response As Object = request.GetResponse
            Dim httpResponse As HttpWebResponse = response
            Using reader As StreamReader = New StreamReader(httpResponse.GetResponseStream)
                Dim responseJSON As String = reader.ReadToEnd
                Dim responseObject As Object = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", New Object(0) {responseJSON.ToString})
                If httpResponse.StatusCode = HttpStatusCode.OK Then
                    Return responseObject
                Else
                    Throw New Exception(responseObject("error"))
                End If
            End Using
        Catch ex As Exception
            ' This is the same mapping as in executeGetRequest: a ProtocolError carries the server
            ' reply, whose "error" field becomes the message, and every other failure is rethrown.
            If (TypeOf ex Is WebException) AndAlso DirectCast(ex, WebException).Status = WebExceptionStatus.ProtocolError Then
                Dim webResponse As WebResponse = CType(ex, WebException).Response
                Using reader As StreamReader = New StreamReader(webResponse.GetResponseStream)
                    Dim errorJSON As String = reader.ReadToEnd
                    Dim responseObject As Object = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", New Object(0) {errorJSON})
                    Throw New Exception(responseObject("error"))
                End Using
            End If
            Throw
        End Try

        Return Nothing
    End Function
End Class

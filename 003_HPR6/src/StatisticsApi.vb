''' <summary>
''' Fetches statistics rows from the service and turns them into Statistics objects. Each public
''' method sends a GET request with an API token in a "token" header. It decrypts the response body
''' with a key made by encrypting that token with KEY, deserializes the JSON through Newtonsoft.Json
''' loaded by name via lb.LoadMethod, and then decrypts the person fields of each item with KEY
''' itself. getAllStatistics calls "list" and both getStatistics overloads call "get"; one overload
''' reads the token from the api_token system parameter and the other takes it from the caller.
''' Exceptions are caught and passed to frmUebertragung.printMessage, and each method returns the
''' list built so far.
''' </summary>
Public Class StatisticsApi
    Inherits BaseAPI
    ''' <summary>
    ''' Serves twice: directly as the key for the per-item person fields, and as the key used to
    ''' encrypt the token into the key for the whole response body, so changing it changes every
    ''' decryption in this class.
    ''' </summary>
    Private Const KEY As String = "YOUR-32-CHARACTER-STATISTICS-KEY"
    ''' <summary>
    ''' One decoded row; output_date and deleted_date stay at the Date default (01/01/0001) when the
    ''' response leaves them empty, so callers test for that value rather than Nothing.
    ''' </summary>
    Public Class Statistics
        Property username As String
        Property email As String
        Property person_number As String
        Property member As String
        Property person_state As String
        Property person_error As String
        Property input_date As Date
        Property output_date As Date
        Property deleted_date As Date

    End Class
    Sub New(baseUrl As String)

        MyBase.New(baseUrl)
        ' Sets the inherited part field after the base constructor has taken baseUrl, so it is
        ' already set when executeGetRequest runs on this instance.
        part = "statistics"
    End Sub
    Public Function getAllStatistics(icon As NotifyIcon, lblState As ToolStripLabel) As List(Of Statistics)
        Dim myStatistics As New List(Of Statistics)
        Try
            Dim hpr6ApiTokenCrypt As String
            Dim hpr6ApiToken As String = sysparFNC.getSysPar("api_token", "")
            Dim headers As New Dictionary(Of String, String)
            headers.Add("token", hpr6ApiToken)
            ' Element 1 of the result is taken as the encrypted response body.
            Dim result As Object = executeGetRequest("list", headers)
            ' The body key is EncryptString(token, KEY), not KEY, so the token sent and the token
            ' used here must match; if decryption or parsing fails, the outer Catch reports it and
            ' an empty list is returned.
            hpr6ApiTokenCrypt = Encryption.DecryptString(result(1), Encryption.EncryptString(hpr6ApiToken, KEY))

            ' Late-bound: the result is only used through Count and indexing, and each item
            ' through string keys.
            Dim responseObject As Object = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", hpr6ApiTokenCrypt)


            For i As Integer = 0 To responseObject.Count - 1
                ' Each row has its own Try, so a row with a missing key, a failed decryption or a
                ' bad date is reported and skipped while later rows are still read.
                Try
                    Dim vItem As Object = responseObject(i)
                    Dim myNewStatistics As New Statistics
                    myNewStatistics.username = "" & vItem("username").ToString
                    myNewStatistics.email = "" & vItem("email").ToString
                    myNewStatistics.person_number = Encryption.DecryptString("" & vItem("person_number").ToString, KEY)
                    myNewStatistics.member = Encryption.DecryptString("" & vItem("member").ToString, KEY)
                    myNewStatistics.person_state = Encryption.DecryptString("" & vItem("person_state").ToString, KEY)
                    myNewStatistics.person_error = Encryption.DecryptString("" & vItem("person_error").ToString, KEY)
                    ' Unlike the other two dates, input_date is required: an empty or unparseable
                    ' value throws in the implicit String-to-Date conversion and drops the row.
                    myNewStatistics.input_date = "" & vItem("input_date").ToString
                    Dim output_date As String = "" & vItem("output_date").ToString
                    ' An empty value skips the assignment, leaving the Date default instead of
                    ' throwing.
                    If output_date <> "" Then myNewStatistics.output_date = output_date
                    Dim deleted_date As String = "" & vItem("deleted_date").ToString
                    If deleted_date <> "" Then myNewStatistics.deleted_date = deleted_date

                    myStatistics.Add(myNewStatistics)


                Catch ex As Exception
                    frmUebertragung.printMessage(ex, icon, lblState)
                End Try
            Next
        Catch ex As Exception
            ' Reached when the request, body decryption or deserialization fails; rows added
            ' before the failure are kept.
            frmUebertragung.printMessage(ex, icon, lblState)

        End Try
        Return myStatistics
    End Function

    Public Function getStatistics(icon As NotifyIcon, lblState As ToolStripLabel) As List(Of Statistics)
        Dim myMember As String = ""
        Dim myPersonnumber As String = ""
        Dim myStatistics As New List(Of Statistics)
        Try
            Dim hpr6ApiTokenCrypt As String
            Dim hpr6ApiToken As String = sysparFNC.getSysPar("api_token", "")
            Dim headers As New Dictionary(Of String, String)
            headers.Add("token", hpr6ApiToken)
            ' Uses the "get" action with the token from the api_token system parameter, unlike
            ' getAllStatistics, which uses "list".
            Dim result As Object = executeGetRequest("get", headers)
            hpr6ApiTokenCrypt = Encryption.DecryptString(result(1), Encryption.EncryptString(hpr6ApiToken, KEY))

            Dim responseObject As Object = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", hpr6ApiTokenCrypt)


            For i As Integer = 0 To responseObject.Count - 1
                Try
                    Dim vItem As Object = responseObject(i)
                    Dim myNewStatistics As New Statistics
                    myNewStatistics.username = "" & vItem("username").ToString
                    myNewStatistics.email = "" & vItem("email").ToString
                    myNewStatistics.person_number = Encryption.DecryptString("" & vItem("person_number").ToString, KEY)
                    myNewStatistics.member = Encryption.DecryptString("" & vItem("member").ToString, KEY)
                    ' Here empty state and error fields stay "" without calling DecryptString; the
                    ' other two methods pass even empty strings to DecryptString.
                    myNewStatistics.person_state = decryptIfNotEmpty("" & vItem("person_state").ToString)
                    myNewStatistics.person_error = decryptIfNotEmpty("" & vItem("person_error").ToString)
                    myNewStatistics.input_date = "" & vItem("input_date").ToString
                    Dim output_date As String = "" & vItem("output_date").ToString
                    If output_date <> "" Then myNewStatistics.output_date = output_date
                    Dim deleted_date As String = "" & vItem("deleted_date").ToString
                    If deleted_date <> "" Then myNewStatistics.deleted_date = deleted_date

                    myStatistics.Add(myNewStatistics)
                    myMember = myNewStatistics.member
                    myPersonnumber = myNewStatistics.person_number


                Catch ex As Exception
                    frmUebertragung.printMessage(ex, icon, lblState)
                End Try
            Next
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
        End Try
        Return myStatistics
    End Function
    ''' <summary>
    ''' Returns "" for an empty input and otherwise decrypts with KEY.
    ''' </summary>
    Private Function decryptIfNotEmpty(decrypt As String) As String

        If decrypt = "" Then
            Return ""
        Else
            Return Encryption.DecryptString(decrypt, KEY)

        End If

    End Function


    ''' <summary>
    ''' Same "get" request as the overload above, but with a caller-supplied token instead of the
    ''' system parameter, and person_state and person_error are decrypted unconditionally, as in
    ''' getAllStatistics.
    ''' </summary>
    Public Function getStatistics(token As String, icon As NotifyIcon, lblState As ToolStripLabel) As List(Of Statistics)
        Dim myStatistics As New List(Of Statistics)
        Try
            Dim hpr6ApiTokenCrypt As String
            Dim headers As New Dictionary(Of String, String)
            headers.Add("token", token)
            Dim result As Object = executeGetRequest("get", headers)
            ' The body key is derived from the caller's token, so a token other than the one the
            ' response was encrypted for makes this decryption fail and yields an empty list.
            hpr6ApiTokenCrypt = Encryption.DecryptString(result(1), Encryption.EncryptString(token, KEY))

            Dim responseObject As Object = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", hpr6ApiTokenCrypt)


            For i As Integer = 0 To responseObject.Count - 1
                Try
                    Dim vItem As Object = responseObject(i)
                    Dim myNewStatistics As New Statistics
                    myNewStatistics.username = "" & vItem("username").ToString
                    myNewStatistics.email = "" & vItem("email").ToString
                    myNewStatistics.person_number = Encryption.DecryptString("" & vItem("person_number").ToString, KEY)
                    myNewStatistics.member = Encryption.DecryptString("" & vItem("member").ToString, KEY)
                    myNewStatistics.person_state = Encryption.DecryptString("" & vItem("person_state").ToString, KEY)
                    myNewStatistics.person_error = Encryption.DecryptString("" & vItem("person_error").ToString, KEY)
                    myNewStatistics.input_date = "" & vItem("input_date").ToString
                    Dim output_date As String = "" & vItem("output_date").ToString
                    If output_date <> "" Then myNewStatistics.output_date = output_date
                    Dim deleted_date As String = "" & vItem("deleted_date").ToString
                    If deleted_date <> "" Then myNewStatistics.deleted_date = deleted_date

                    myStatistics.Add(myNewStatistics)


                Catch ex As Exception
                    frmUebertragung.printMessage(ex, icon, lblState)
                End Try
            Next
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)

        End Try
        ' Never Nothing: the list is created before the Try and only added to.
        Return myStatistics
    End Function

End Class

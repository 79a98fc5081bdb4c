' Exchanges person records with a remote service through BaseAPI's executeGetRequest and
' executePostRequest, using the api_token system parameter for authentication and key derivation.
' Each sensitive field is encrypted on its own with ENCRYPTION_KEY. On top of that, whole payloads
' use a key derived from the token: GET responses are decrypted with the token encrypted under
' ENCRYPTION_KEY, and POST bodies are encrypted with Encryption.getEncryptedToken(TOKEN).
' Newtonsoft.Json types are reached late-bound through lb, so JSON objects are plain Object values
' resolved at run time. Failures are caught and reported, so callers get a partial or empty list
' or no post instead of an exception.
Imports HPR6
Public Class HprApi
    Inherits BaseAPI
    Public Const KEY = "<api-key-placeholder>"
    Private Const ENCRYPTION_KEY As String = "YOUR-32-CHARACTER-API-FIELDS-KEY"
    Sub New(baseUrl As String)
        MyBase.New(baseUrl)
        ' Sets the inherited part value when the object is built, before any request method can
        ' run.
        part = "norrerio"
    End Sub


    ''' <summary>
    ''' Fetches the "list" endpoint with the token and the optional tokens filter, decrypts the
    ''' response and turns each array element into an Input. On any exception it reports through
    ''' frmUebertragung.printMessage and returns the items collected so far, which may be none.
    ''' </summary>
    Function getInputs(icon As NotifyIcon, lblState As ToolStripLabel, Optional tokens As String = "") As List(Of Input)
        Dim lst As New List(Of Input)
        Try
            Dim TOKEN As String = sysparFNC.getSysPar("api_token", "")
            Dim dic As New Dictionary(Of String, String)
            dic.Add("token", TOKEN)
            dic.Add("tokens", tokens)
            ' Only element 1 of the returned value is used as the encrypted payload.
            Dim ds = executeGetRequest("list", dic)
            ' The decryption key is the stored token encrypted with ENCRYPTION_KEY. A different
            ' api_token yields a different key, so decryption fails and the Catch returns an empty
            ' list.
            Dim strRet As String = Encryption.DecryptString(ds(1), Encryption.EncryptString(TOKEN, ENCRYPTION_KEY))
            ' Untyped deserialization of a JSON array gives a JArray. Count and ret(i) below are
            ' therefore resolved late-bound.
            Dim ret = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", New Object() {strRet})
            For i As Integer = 0 To ret.Count - 1

                Dim obj = ret(i)
                Dim NorrerioDetail As New Input
                ' If a property is absent, the JObject indexer yields Nothing and ToString throws.
                ' The loop then stops, but items already added stay in lst.
                NorrerioDetail.input_id = "" & obj("input_id").ToString
                NorrerioDetail.person_number = Encryption.DecryptString("" & obj("person_number").ToString, ENCRYPTION_KEY)
                NorrerioDetail.member = Encryption.DecryptString("" & obj("member").ToString, ENCRYPTION_KEY)
                ' input_id and token travel unencrypted, while the person fields are decrypted one
                ' by one.
                NorrerioDetail.token = "" & obj("token").ToString
                NorrerioDetail.person = Encryption.DecryptString("" & obj("person").ToString, ENCRYPTION_KEY)
                NorrerioDetail.person_rg = Encryption.DecryptString("" & obj("person_rg").ToString, ENCRYPTION_KEY)
                NorrerioDetail.person_dyn = Encryption.DecryptString("" & obj("person_dyn").ToString, ENCRYPTION_KEY)
                NorrerioDetail.person_jub = Encryption.DecryptString("" & obj("person_jub").ToString, ENCRYPTION_KEY)
                NorrerioDetail.person_tz = Encryption.DecryptString("" & obj("person_tz").ToString, ENCRYPTION_KEY)
                NorrerioDetail.person_vectors = Encryption.DecryptString("" & obj("person_vectors").ToString, ENCRYPTION_KEY)
                lst.Add(NorrerioDetail)
            Next
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
        End Try
        Return lst
    End Function

    ''' <summary>
    ''' Serializes the inputs into a JArray of per-field encrypted objects, encrypts the whole JSON
    ''' string again and posts it to "insert" with the token as a header. Errors only show a message
    ''' box, and the caller gets no status.
    ''' </summary>
    Public Sub putInputs(lst As List(Of Input))
        Dim dicData As Object
        Dim dicHeaders As Dictionary(Of String, String)
        Dim strSerial As String
        Dim TOKEN As String
        Try
            TOKEN = sysparFNC.getSysPar("api_token", "")
            dicHeaders = New Dictionary(Of String, String)
            dicHeaders.Add("token", TOKEN)
            Dim jdata = lb.LoadClass("Newtonsoft.Json.Linq.JArray", Nothing)
            For Each o In lst
                Dim jo = lb.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
                jo("input_id") = "" & o.input_id
                jo("person_number") = Encryption.EncryptString("" & o.person_number, ENCRYPTION_KEY)
                jo("member") = Encryption.EncryptString("" & o.member, ENCRYPTION_KEY)
                ' Each record is stamped with the current api_token; the token stored on the Input
                ' item is ignored here.
                jo("token") = TOKEN
                jo("person") = Encryption.EncryptString("" & o.person, ENCRYPTION_KEY)
                jo("person_rg") = Encryption.EncryptString("" & o.person_rg, ENCRYPTION_KEY)
                jo("person_dyn") = Encryption.EncryptString("" & o.person_dyn, ENCRYPTION_KEY)
                jo("person_jub") = Encryption.EncryptString("" & o.person_jub, ENCRYPTION_KEY)
                jo("person_tz") = Encryption.EncryptString("" & o.person_tz, ENCRYPTION_KEY)
                jo("person_vectors") = Encryption.EncryptString("" & o.person_vectors, ENCRYPTION_KEY)
                jdata.Add(jo)
            Next
            strSerial = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "SerializeObject", New Object() {jdata})
            dicData = lb.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
            ' This is the second encryption layer: the already field-encrypted array is encrypted
            ' as one string with the token-derived key and sent as the single "data" property.
            dicData("data") = Encryption.EncryptString(strSerial, Encryption.getEncryptedToken(TOKEN))
            Me.executePostRequest("insert", dicData, dicHeaders)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "NORRERIO Pensionsrückstellung", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors getInputs without the tokens filter and reports errors in a message box. It returns
    ''' whatever Output items were built before a failure.
    ''' </summary>
    Function getOutputs() As List(Of Output)
        Dim lst As New List(Of Output)
        Try
            Dim TOKEN As String = sysparFNC.getSysPar("api_token", "")
            Dim dic As New Dictionary(Of String, String)
            dic.Add("token", TOKEN)
            Dim ds = executeGetRequest("list", dic)
            Dim strRet As String = Encryption.DecryptString(ds(1), Encryption.EncryptString(TOKEN, ENCRYPTION_KEY))
            Dim ret = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", New Object() {strRet})
            For i As Integer = 0 To ret.Count - 1

                Dim obj = ret(i)
                Dim NorrerioDetail As New Output
                NorrerioDetail.person_number = Encryption.DecryptString("" & obj("person_number").ToString, ENCRYPTION_KEY)
                NorrerioDetail.member = Encryption.DecryptString("" & obj("member").ToString, ENCRYPTION_KEY)
                ' token and person_change_date are read as plain text; the other fields are
                ' decrypted with ENCRYPTION_KEY.
                NorrerioDetail.token = "" & obj("token").ToString
                NorrerioDetail.person_state = Encryption.DecryptString("" & obj("person_state").ToString, ENCRYPTION_KEY)
                NorrerioDetail.person_error = Encryption.DecryptString("" & obj("person_error").ToString, ENCRYPTION_KEY)
                NorrerioDetail.person_change_date = "" & obj("person_change_date").ToString
                NorrerioDetail.person_erg = Encryption.DecryptString("" & obj("person_erg").ToString, ENCRYPTION_KEY)
                NorrerioDetail.person_erg2 = Encryption.DecryptString("" & obj("person_erg2").ToString, ENCRYPTION_KEY)
                NorrerioDetail.person_tw = Encryption.DecryptString("" & obj("person_tw").ToString, ENCRYPTION_KEY)
                lst.Add(NorrerioDetail)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "NORRERIO Pensionsrückstellung", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return lst
    End Function


    ''' <summary>
    ''' Mirrors putInputs for Output records, reporting errors through frmUebertragung.printMessage
    ''' with the given tray icon and status label.
    ''' </summary>
    Public Sub putOutputs(lst As List(Of Output), icon As NotifyIcon, lblState As ToolStripLabel)
        Dim dicData As Object
        Dim dicHeaders As Dictionary(Of String, String)
        Dim strSerial As String
        Dim TOKEN As String
        Try
            TOKEN = sysparFNC.getSysPar("api_token", "")
            dicHeaders = New Dictionary(Of String, String)
            dicHeaders.Add("token", TOKEN)
            Dim jdata = lb.LoadClass("Newtonsoft.Json.Linq.JArray", Nothing)
            For Each o In lst
                Dim jo = lb.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
                jo("person_number") = Encryption.EncryptString("" & o.person_number, ENCRYPTION_KEY)
                jo("member") = Encryption.EncryptString("" & o.member, ENCRYPTION_KEY)
                ' Unlike putInputs, the token comes from each item rather than from the system
                ' parameter. The header still carries the system parameter token.
                jo("token") = o.token
                jo("person_state") = Encryption.EncryptString("" & o.person_state, ENCRYPTION_KEY)
                jo("person_error") = Encryption.EncryptString("" & o.person_error, ENCRYPTION_KEY)
                ' The change date is sent unencrypted, matching how getOutputs reads it.
                jo("person_change_date") = "" & o.person_change_date
                jo("person_erg") = Encryption.EncryptString("" & o.person_erg, ENCRYPTION_KEY)
                jo("person_erg2") = Encryption.EncryptString("" & o.person_erg2, ENCRYPTION_KEY)
                jo("person_tw") = Encryption.EncryptString("" & o.person_tw, ENCRYPTION_KEY)
                jdata.Add(jo)
            Next
            strSerial = lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "SerializeObject", New Object() {jdata})
            dicData = lb.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
            dicData("data") = Encryption.EncryptString(strSerial, Encryption.getEncryptedToken(TOKEN))
            Me.executePostRequest("insert", dicData, dicHeaders)
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a JArray with one JObject per DataRow, keyed by column name. With no declared return
    ''' type it returns Object.
    ''' </summary>
    Private Function datatableToJson(dt As DataTable)
        Dim jarray = lb.LoadClass("Newtonsoft.Json.Linq.JArray", Nothing)
        Dim jobj
        Try
            For Each row As DataRow In dt.Rows
                jobj = lb.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
                For Each column As DataColumn In dt.Columns
                    ' DBNull becomes a JSON null. Every other value is stringified through "" &,
                    ' so an integer 42 is stored as the string "42".
                    If IsDBNull(row(column.ColumnName)) Then
                        jobj(column.ColumnName) = Nothing
                    Else
                        jobj(column.ColumnName) = "" & row(column.ColumnName)
                    End If
                Next
                jarray.Add(jobj)
            Next

        Catch ex As Exception
            ' On error the partially filled array is still returned after the message.
            MsgBox(ex.Message)
        End Try
        Return jarray
    End Function

    ''' <summary>
    ''' Plain carrier for one input record. Every property is a string, and decryption or encryption
    ''' happens only in getInputs and putInputs.
    ''' </summary>
    Public Class Input

        Public Property input_id As String
        Public Property person_number As String
        Public Property member As String
        Public Property token As String
        Public Property person As String
        Public Property person_rg As String
        Public Property person_dyn As String
        Public Property person_jub As String
        Public Property person_tz As String
        Public Property person_vectors As String
    End Class

    ''' <summary>
    ''' Plain carrier for one result record, filled by getOutputs and read by putOutputs, both of
    ''' which leave output_id untouched.
    ''' </summary>
    Public Class Output

        Public Property output_id As String
        Public Property person_number As String
        Public Property member As String
        Public Property token As String
        Public Property person_state As String
        Public Property person_error As String
        Public Property person_change_date As String
        Public Property person_erg As String
        Public Property person_erg2 As String
        Public Property person_tw As String
    End Class
End Class

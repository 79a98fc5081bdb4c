''' <summary>
''' Moves pension-calculation data between the local database (through hpr5Conn) and a remote API,
''' and builds calculation settings from data received that way. Input records come down through
''' insertInputData, which clears old data and rebuilds Mandant, Person and child rows from JSON,
''' and go up through sendInputData, which serializes Person rows, child rows and calculation bases
''' with Newtonsoft.Json reached by late binding. Results take the same two routes through
''' insertOutputData and sendOutputData. Every transfer resets CANCEL and IS_CANCELLED, uploads in
''' batches of 250, and stamps lastSent or lastReceived before recomputing apiStatus with ApiStatus.
''' The fields id, mandantenDictionary, rgObject and rgaObject carry state between calls, so a
''' person row must be built before its child rows, and initRechengrundlagen must run before
''' getSettetJSON returns anything but defaults.
''' </summary>
Module BerechnungsAutomatisierung

    ''' <summary>
    ''' Assembly file handed to every LateBinding created in this module; every JSON type is reached
    ''' through it by its full name given as a string.
    ''' </summary>
    Private ASSEMBLY As String = "Newtonsoft.Json.dll"
    ''' <summary>
    ''' Cache from member &amp; userName to Mandant id, filled by createMandantIfNotExists so that
    ''' each Mandant is inserted once per download. The key is a plain concatenation, e.g. member
    ''' "B1" with user "alpha" gives "B1alpha".
    ''' </summary>
    Private mandantenDictionary As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Id of the Person row last created by jsonToDataRow with a mid. createPersonIfNotExists reads
    ''' it straight after importing the person to link the PersDyn, PersJub, PersTZ and PersVek
    ''' rows, so the person must be imported first.
    ''' </summary>
    Private id As Integer = 0
    ''' <summary>
    ''' General calculation bases (rga) parsed by initRechengrundlagen; getSettetJSON reads them
    ''' first, and rgObject can override them.
    ''' </summary>
    Private rgaObject As Object
    ''' <summary>
    ''' Calculation bases (rg) parsed by initRechengrundlagen; a value found here replaces the
    ''' rgaObject value in getSettetJSON.
    ''' </summary>
    Private rgObject As Object
    Private hasPersVek As Boolean = False
    ''' <summary>
    ''' Public stop request. Transfers check it only at batch boundaries: after each downloaded
    ''' batch, or right after each 250-row upload flush. Every transfer sets it back to False when
    ''' it starts.
    ''' </summary>
    Public CANCEL As Boolean = False
    ''' <summary>
    ''' Set to True when a transfer stopped early because of CANCEL; both upload methods also use it
    ''' to limit how many Person rows are stamped.
    ''' </summary>
    Public IS_CANCELLED As Boolean = False

    ''' <summary>
    ''' Downloads input records and rebuilds local Mandant and Person data from them. Empty tokens
    ''' clear every person table and Mandant first; otherwise only the Mandanten of the
    ''' comma-separated tokens are removed. Batches are fetched until the API returns an empty list,
    ''' and each batch is written before the next is requested. An exception anywhere ends the run
    ''' and is shown through frmUebertragung.printMessage.
    ''' </summary>
    Public Sub insertInputData(pb As ToolStripProgressBar, icon As NotifyIcon, lblState As ToolStripLabel, Optional tokens As String = "")
        Try
            CANCEL = False
            IS_CANCELLED = False
            frmUebertragung.printMessage("Information", "", icon, lblState)
            ' Cleared before deleteAll so that no cached id can point to a Mandant row that is
            ' about to be deleted and inserted again with a new id.
            mandantenDictionary.Clear()
            deleteAll(icon, lblState, tokens)
            Dim api As HprApi = New HprApi(getSysPar("url_to_api", ""))
            ' Only this first request passes the tokens; every later batch is fetched with an
            ' empty token string.
            Dim inputs As List(Of HprApi.Input) = api.getInputs(icon, lblState, tokens)
            ' Size of the first batch, used only after the loop: if the first request returned 0
            ' records the loop never runs and the "no new records" message is printed once.
            Dim loopInt As Integer = inputs.Count
            While inputs.Count <> 0
                Dim timestamp1 As DateTime = Date.Now
                Dim br As Integer = inputs.Count
                pb.Maximum = br
                pb.Value = 0
                ' Lets pending window messages run, so the progress bar repaints and the Public
                ' CANCEL flag can change while this method is busy.
                Application.DoEvents()
                ' The WHERE 1=2 queries return no rows but give each table its schema, so each
                ' batch starts with empty tables and Update writes only the rows appended for this
                ' batch.
                Dim personData As clsMultiDS = New clsMultiDS("SELECT * FROM Person WHERE 1=2", "Person", hpr5Conn, False, Nothing, False)
                personData.Add("SELECT * FROM PersDyn WHERE 1=2", "PersDyn", False, Nothing, False)
                personData.Add("SELECT * FROM PersJub WHERE 1=2", "PersJub", False, Nothing, False)
                personData.Add("SELECT * FROM PersTZ WHERE 1=2", "PersTZ", False, Nothing, False)
                personData.Add("SELECT * FROM PersVek WHERE 1=2", "PersVek", False, Nothing, False)
                ' Mandantendaten aufbauen
                Dim userClient = New UserApi(getSysPar("url_to_api", ""))
                For Each input As HprApi.Input In inputs
                    ' Creates or reuses the Mandant and appends the Person row and its child rows
                    ' to personData; a failing input is reported inside the call and the loop
                    ' moves on to the next one.
                    createPersonIfNotExists(personData, input, icon, lblState, userClient)
                    pb.Value += 1
                Next
                ' Person is written before its child tables, in the same order in which the rows
                ' and their PersId links were built.
                personData.Update("Person")
                personData.Update("PersDyn")
                personData.Update("PersJub")
                personData.Update("PersTZ")
                personData.Update("PersVek")

                Dim timestamp2 As DateTime = Date.Now
                Dim diff As Double = DateDiff(DateInterval.Second, timestamp1, timestamp2)
                If br <> 0 Then
                    frmUebertragung.printMessage("Information", "Es wurden " & br & " Datensätze heruntergeladen in " & diff & "s!", icon, lblState)
                Else
                    frmUebertragung.printMessage("Information", "Es existieren keine neuen Datensätze!", icon, lblState)
                End If

                ' Cancellation is honoured only after the whole batch has been passed to Update,
                ' so the saved data always consists of complete batches.
                If CANCEL = True Then
                    IS_CANCELLED = True
                    Exit While
                End If

                ' The loop ends when the API returns an empty list.
                inputs = api.getInputs(icon, lblState, "")
            End While

            If loopInt = 0 Then
                frmUebertragung.printMessage("Information", "Es existieren keine neuen Datensätze!", icon, lblState)
            End If
            ' Progress is reset after the last batch or after a cancel.
            pb.Value = 0
            Application.DoEvents()
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
        End Try
    End Sub

    ''' <summary>
    ''' Uploads Person rows with their child rows and calculation bases. mid and pid set the scope
    ''' as in loadPersonData: both set sends one person, mid alone sends one Mandant, anything else
    ''' sends everything. Records go out in batches of 250, and afterwards the sent Person rows get
    ''' lastSent and a fresh apiStatus.
    ''' </summary>
    Public Sub sendInputData(pb As ToolStripProgressBar, icon As NotifyIcon, lblState As ToolStripLabel, Optional mid As Integer = -1, Optional pid As Integer = -1)
        Try
            CANCEL = False
            IS_CANCELLED = False
            frmUebertragung.printMessage("Information", "", icon, lblState)
            ' Taken before loadPersonData, so the duration in the final message includes loading
            ' time.
            Dim nowTime As DateTime = Date.Now
            Dim api As HprApi = New HprApi(getSysPar("url_to_api", ""))
            Dim mds As clsMultiDS = loadPersonData(icon, lblState, mid, pid)
            ' loadPersonData returns Nothing after reporting its own error; the exception thrown
            ' here adds a second message through the catch below.
            If mds Is Nothing Then
                Throw New Exception("Fehler beim Laden der Daten!")
            Else
                ' The child tables hold all rows; the DataViews are refiltered for each person
                ' instead of querying the database for each person.
                Dim dvDyn As DataView = mds.DataTable("PersDyn").DefaultView
                Dim dvJub As DataView = mds.DataTable("PersJub").DefaultView
                Dim dvTZ As DataView = mds.DataTable("PersTZ").DefaultView
                Dim dvVek As DataView = mds.DataTable("PersVek").DefaultView
                Dim dvMandant As DataView = mds.DataTable("Mandant").DefaultView
                Dim br As Integer = mds.DataTable("Person").Rows.Count

                pb.Maximum = br
                pb.Value = 0
                Application.DoEvents()

                ' One LateBinding instance serves every serialization in this upload.
                Dim loadLib As LateBinding = New LateBinding(ASSEMBLY)
                Dim inputs As List(Of HprApi.Input) = New List(Of HprApi.Input)
                ' 1-based position of the current person, so the Mod 250 test flushes after the
                ' 250th, 500th and so on.
                Dim prPos As Integer = 1
                For Each rowPerson As DataRow In mds.DataTable("Person").Rows
                    ' Each filter is rebuilt from the person's id, e.g. id 17 gives "PersId=17",
                    ' so each view shows only that person's child rows.
                    dvDyn.RowFilter = "PersId=" & rowPerson("id")
                    dvJub.RowFilter = "PersId=" & rowPerson("id")
                    dvTZ.RowFilter = "PersId=" & rowPerson("id")
                    dvVek.RowFilter = "PersId=" & rowPerson("id")
                    ' The Mandant view is narrowed to the person's own Mandant, which becomes the
                    ' mandant member of person_rg.
                    dvMandant.RowFilter = "id=" & rowPerson("mid")

                    Dim inputEntity As HprApi.Input = New HprApi.Input
                    inputEntity.person_number = rowPerson("PersNr")
                    ' Sends the full Mitglied text of the Mandant, which createMandantIfNotExists
                    ' stores as user name, " - ", member; sendOutputData strips the prefix, this
                    ' method does not.
                    inputEntity.member = getMember(rowPerson("mid"))
                    ' Every record carries the same token from the api_token system parameter.
                    inputEntity.token = getSysPar("api_token", "")
                    ' The person goes out as a one-element JSON array, with any column named name
                    ' replaced by fixed text in DataRowToJsonString.
                    inputEntity.person = DataRowToJsonString(rowPerson, loadLib)
                    inputEntity.person_dyn = DataViewToJsonString(dvDyn, loadLib)
                    inputEntity.person_jub = DataViewToJsonString(dvJub, loadLib)
                    inputEntity.person_tz = DataViewToJsonString(dvTZ, loadLib)
                    inputEntity.person_vectors = DataViewToJsonString(dvVek, loadLib)
                    ' person_rg bundles three JSON strings in one object: rg and rga are
                    ' one-element array strings from DataRowToJsonString, and mandant is the
                    ' filtered Mandant view. initRechengrundlagen and createMandantIfNotExists
                    ' parse these nested strings again on the receiving side.
                    Dim obj As Object = loadLib.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
                    ' Row 0 of Rechengrundlagen is the set picked in loadPersonData by the
                    ' aktVorlage60 system parameter; if either calculation-bases table is empty,
                    ' Rows(0) throws and the catch ends the whole upload.
                    obj("rg") = DataRowToJsonString(mds.DataTable("Rechengrundlagen").Rows(0), loadLib)
                    obj("rga") = DataRowToJsonString(mds.DataTable("RechengrundlagenAllgemein").Rows(0), loadLib)
                    obj("mandant") = DataViewToJsonString(dvMandant, loadLib)
                    inputEntity.person_rg = loadLib.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "SerializeObject", obj)
                    inputs.Add(inputEntity)
                    pb.Value += 1
                    Application.DoEvents()

                    ' Example with 600 persons: flushes after rows 250 and 500, and the remaining
                    ' 100 are sent after the loop.
                    If prPos Mod 250 = 0 Then
                        api.putInputs(inputs)
                        inputs.Clear()
                        ' CANCEL is checked only right after a flush, so up to 250 more rows can
                        ' be processed after the request. prPos then still holds the position of
                        ' the last flushed row, because Exit For comes before prPos += 1.
                        If CANCEL = True Then
                            IS_CANCELLED = True
                            Exit For
                        End If
                    End If

                    prPos += 1
                Next

                ' Sends the remainder. After a cancel, or when the row count is an exact multiple
                ' of 250, the list is empty here because it was cleared after the last flush.
                api.putInputs(inputs)

                ' Every Person row that was sent gets the same lastSent, taken at the start of the
                ' upload. ApiStatus then compares later receipts against that moment.
                Dim sentCount As Integer = If(IS_CANCELLED, prPos, br)
                ' sentCount is prPos after a cancel, e.g. an exit at prPos 500 stamps the 500 rows
                ' already flushed, and br otherwise; stampPos counts the rows stamped so far.
                Dim stampPos As Integer = 0
                For Each rowPerson As DataRow In mds.DataTable("Person").Rows
                    ' Relies on the rows being enumerated in the same order as in the sending
                    ' loop, since the table is not changed between the two loops.
                    If stampPos >= sentCount Then Exit For
                    stampPos += 1
                    rowPerson("lastSent") = nowTime
                    ' ApiStatus reads the lastSent just assigned, so it must come after that
                    ' assignment.
                    rowPerson("apiStatus") = ApiStatus(rowPerson)
                Next

                ' Only Person is written back; the child tables and calculation bases were only
                ' read.
                mds.Update("Person")

                Dim timestamp2 As DateTime = Date.Now
                ' br in the message is the number of loaded Person rows, even when a cancel
                ' stopped the upload earlier.
                Dim diff As Double = DateDiff(DateInterval.Second, nowTime, timestamp2)
                If br <> 0 Then
                    frmUebertragung.printMessage("Information", "Es wurden " & br & " Datensätze hochgeladen in " & diff & "s!", icon, lblState)
                Else
                    frmUebertragung.printMessage("Information", "Es wurden keine Datensätze hochgeladen!", icon, lblState)
                End If
                pb.Value = 0
                Application.DoEvents()
            End If
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads calculation results in batches until the API returns an empty list, and stores
    ''' each one through getPersonIfExists, which only updates persons that already exist. Unlike
    ''' insertInputData, nothing is deleted first and no tokens are passed.
    ''' </summary>
    Public Sub insertOutputData(pb As ToolStripProgressBar, icon As NotifyIcon, lblState As ToolStripLabel)
        Try
            CANCEL = False
            IS_CANCELLED = False
            frmUebertragung.printMessage("Information", "", icon, lblState)
            Dim api As HprApi = New HprApi(getSysPar("url_to_api", ""))
            Dim outputs As List(Of HprApi.Output) = api.getOutputs()
            While outputs.Count <> 0
                Dim timestamp1 As DateTime = Date.Now
                Dim br As Integer = outputs.Count
                pb.Maximum = br
                pb.Value = 0
                Application.DoEvents()
                For Each output As HprApi.Output In outputs
                    ' Writes this result to the database at once; a person that is not found, or
                    ' an error, is reported and the loop continues.
                    getPersonIfExists(output, icon, lblState)
                    pb.Value += 1
                    Application.DoEvents()
                Next

                Dim timestamp2 As DateTime = Date.Now
                Dim diff As Double = DateDiff(DateInterval.Second, timestamp1, timestamp2)
                If br <> 0 Then
                    frmUebertragung.printMessage("Information", "Es wurden " & br & " Datensätze heruntergeladen in " & diff & "s!", icon, lblState)
                Else
                    frmUebertragung.printMessage("Information", "Es existieren keine neuen Datensätze!", icon, lblState)
                End If

                ' Checked only after a whole batch has been stored.
                If CANCEL = True Then
                    IS_CANCELLED = True
                    Exit While
                End If

                outputs = api.getOutputs()
            End While
            pb.Value = 0
            Application.DoEvents()
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
        End Try
    End Sub

    ''' <summary>
    ''' Uploads results (Status, Fehlertext, datum and the PersErg, PersErg2 and PersTW rows) for
    ''' the Person rows that loadResultData selects from the comma-separated users tokens. It uses
    ''' the same batches of 250 and the same cancel and stamping rules as sendInputData.
    ''' </summary>
    Public Sub sendOutputData(pb As ToolStripProgressBar, icon As NotifyIcon, lblState As ToolStripLabel, Optional users As String = "")
        Try
            CANCEL = False
            IS_CANCELLED = False
            frmUebertragung.printMessage("Information", "", icon, lblState)
            Dim api As HprApi = New HprApi(getSysPar("url_to_api", ""))

            ' Start time of the upload, used for the duration message and as lastSent.
            Dim timestamp1 As DateTime = Date.Now
            Dim mds As clsMultiDS = loadResultData(icon, lblState, users)
            If mds Is Nothing Then
                Throw New Exception("Fehler beim Laden der Daten!")
            Else
                Dim dvPersErg As DataView = mds.DataTable("PersErg").DefaultView
                Dim dvPersErg2 As DataView = mds.DataTable("PersErg2").DefaultView
                Dim dvPersTW As DataView = mds.DataTable("PersTW").DefaultView
                Dim loadLib As LateBinding = New LateBinding(ASSEMBLY)
                Dim br As Integer = mds.DataTable("Person").Rows.Count
                pb.Maximum = br
                pb.Value = 0
                Application.DoEvents()
                Dim outputs As List(Of HprApi.Output) = New List(Of HprApi.Output)
                Dim prPos As Integer = 1
                ' One UserApi instance serves the token lookups for all persons.
                Dim userClient As UserApi = New UserApi(getSysPar("url_to_api", ""))
                For Each rowPerson As DataRow In mds.DataTable("Person").Rows
                    dvPersErg.RowFilter = "PersId=" & rowPerson("id")
                    dvPersErg2.RowFilter = "PersId=" & rowPerson("id")
                    dvPersTW.RowFilter = "PersId=" & rowPerson("id")

                    ' token here holds MandantName of the person's Mandant, read by getToken,
                    ' which createMandantIfNotExists fills with the API user name.
                    Dim token As String = getToken(rowPerson("mid"))
                    ' Turns that user name back into the user's token through the API, once per
                    ' person with no caching.
                    Dim uToken As String = userClient.getTokenByUserName(icon, lblState, token)
                    ' Strips the user-name prefix from Mitglied, e.g. Mitglied "alpha - B1" with
                    ' MandantName "alpha" gives "B1", the member form received in insertInputData.
                    Dim member As String = getMember(rowPerson("mid")).Replace(token & " - ", "")

                    Dim output As HprApi.Output = New HprApi.Output
                    output.person_number = rowPerson("PersNr")
                    output.member = member
                    output.token = uToken
                    ' Concatenating with an empty string turns DBNull into "", so null columns are
                    ' sent as empty text instead of throwing.
                    output.person_state = "" & rowPerson("Status")
                    output.person_error = "" & rowPerson("Fehlertext")
                    ' datum is sent as the text form of the stored value; getPersonIfExists writes
                    ' that text back into Datum on the receiving side.
                    output.person_change_date = "" & rowPerson("datum")
                    output.person_erg = DataViewToJsonString(dvPersErg, loadLib)
                    output.person_erg2 = DataViewToJsonString(dvPersErg2, loadLib)
                    output.person_tw = DataViewToJsonString(dvPersTW, loadLib)
                    outputs.Add(output)
                    pb.Value += 1
                    Application.DoEvents()

                    ' Flushes every 250 outputs; unlike putInputs, putOutputs also receives icon
                    ' and lblState.
                    If prPos Mod 250 = 0 Then
                        api.putOutputs(outputs, icon, lblState)
                        outputs.Clear()
                        If CANCEL = True Then
                            IS_CANCELLED = True
                            Exit For
                        End If
                    End If

                    prPos += 1
                Next

                api.putOutputs(outputs, icon, lblState)
                ' As in sendInputData, a cancel limits stamping to the first prPos rows, those
                ' already flushed.
                Dim sentCount As Integer = If(IS_CANCELLED, prPos, br)
                Dim stampPos As Integer = 0
                For Each rowPerson As DataRow In mds.DataTable("Person").Rows
                    ' As in sendInputData, every sent Person row is stamped with the start time
                    ' of this upload.
                    If stampPos >= sentCount Then Exit For
                    stampPos += 1
                    rowPerson("lastSent") = timestamp1
                    rowPerson("apiStatus") = ApiStatus(rowPerson)
                Next
                ' Only Person is written back; the result tables were only read.
                mds.Update("Person")
                Dim timestamp2 As DateTime = Date.Now
                Dim diff As Double = DateDiff(DateInterval.Second, timestamp1, timestamp2)
                If br <> 0 Then
                    frmUebertragung.printMessage("Information", "Es wurden " & br & " Datensätze hochgeladen in " & diff & "s!", icon, lblState)
                Else
                    frmUebertragung.printMessage("Information", "Es wurden keine Datensätze hochgeladen!", icon, lblState)
                End If
                pb.Value = 0
                Application.DoEvents()
            End If
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
        End Try
    End Sub

    ''' <summary>
    ''' Derives the code stored in apiStatus from lastSent, lastReceived and Status; the rules
    ''' depend on the active mode, and -1 is returned when neither mode applies. A DBNull date
    ''' becomes Nothing, which for Date is its minimum value, so "= Nothing" tests for a missing
    ''' date.
    ''' </summary>
    Public Function ApiStatus(pRow As DataRow) As Integer
        ' Erfassungs-Client: nothing sent or received gives 1; sent but nothing received gives 0;
        ' received at or after the last send gives 2 for Status "OK" and 3 otherwise; received
        ' before the last send gives 0; received but never sent gives 4. Example: lastSent 10:00,
        ' lastReceived 10:05, Status "OK" returns 2.
        If isErfassungsClient() Then
            Dim lastSent As Date = If(pRow.Item("lastSent") Is DBNull.Value, Nothing, pRow.Item("lastSent"))
            Dim lastReceived As Date = If(pRow.Item("lastReceived") Is DBNull.Value, Nothing, pRow.Item("lastReceived"))
            Dim status As String = "" & pRow.Item("Status")
            ' 0 - Grau
            ' 1 - Weiß
            ' 2 - Grün OK
            ' 3 - Orange Error
            ' 4 - Rot (nicht hochgeladen)
            If lastSent = Nothing And lastReceived = Nothing Then
                Return 1
            ElseIf lastReceived = Nothing Then
                Return 0
            ElseIf Not lastReceived = Nothing And Not lastSent = Nothing Then
                If lastReceived < lastSent Then
                    Return 0
                Else
                    If status = "OK" Then
                        Return 2
                    Else
                        Return 3
                    End If
                End If
            Else
                Return 4
            End If
        ElseIf isBerechnungsAutomatisierung() Then
            Dim lastSent As Date = If(pRow.Item("lastSent") Is DBNull.Value, Nothing, pRow.Item("lastSent"))
            Dim lastReceived As Date = If(pRow.Item("lastReceived") Is DBNull.Value, Nothing, pRow.Item("lastReceived"))
            Dim status As String = "" & pRow.Item("Status")
            ' 0 - Grau
            ' 1 - Weiß
            ' 2 - Grün OK
            ' 3 - Orange Error
            ' 4 - Rot (nicht hochgeladen)
            If Not lastReceived = Nothing And lastSent = Nothing Then
                Return 1
            ElseIf Not lastSent = Nothing Then
                Return 0
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' At most one of this and isErfassungsClient is ever true: with both global flags set, the
    ''' AUTOVersion system parameter can match only one of the two texts; otherwise each function
    ''' simply returns its own flag.
    ''' </summary>
    Public Function isBerechnungsAutomatisierung() As Boolean
        If glob_ErfassungsClient And glob_BerechnungsAutomatisierung Then
            Return getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung"
        Else
            Return glob_BerechnungsAutomatisierung
        End If
    End Function

    ''' <summary>
    ''' Counterpart of isBerechnungsAutomatisierung for the AUTOVersion value "Erfassungs-Client".
    ''' </summary>
    Public Function isErfassungsClient() As Boolean
        If glob_ErfassungsClient And glob_BerechnungsAutomatisierung Then
            Return getSysPar("AUTOVersion", "") = "Erfassungs-Client"
        Else
            Return glob_ErfassungsClient
        End If
    End Function

    ''' <summary>
    ''' Builds the count text for pending downloads: a user of type "calculation" gets the sum of
    ''' input over all users, any other user its own output count. 0 gives "", 1 gives "1
    ''' Datensatz", 3 gives "3 Datensätze". An empty API url or any exception also gives "", which
    ''' hasNewData reads as no new data.
    ''' </summary>
    Public Function printFetchDataMessage(icon As NotifyIcon, lblState As ToolStripStatusLabel) As String
        Dim message As String = ""
        Try
            Dim url = getSysPar("url_to_api", "")
            If Not url = "" Then
                Dim userClient As UserApi = New UserApi(url)
                Dim user = userClient.getUser(icon, lblState, "")
                If user.type = "calculation" Then
                    Dim users As List(Of UserApi.User) = userClient.getUsers(icon, lblState)
                    Dim count As Integer = 0
                    For Each tmpUser As UserApi.User In users
                        count += tmpUser.input
                    Next
                    If Not count = 0 Then
                        If count = 1 Then
                            message = count & " Datensatz"
                        Else
                            message = count & " Datensätze"
                        End If
                    End If
                Else
                    If Not user.output = 0 Then
                        If user.output = 1 Then
                            message = user.output & " Datensatz"
                        Else
                            message = user.output & " Datensätze"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return message
    End Function

    ''' <summary>
    ''' Looks up a setting by name in rgaObject and then in rgObject, so a value present in rg
    ''' replaces the rga value. If the final text is empty, or anything throws (for example before
    ''' initRechengrundlagen has set the objects), defaultWert is returned. Example: rga Rententrend
    ''' 1.5 and rg Rententrend 2 gives "2"; in neither gives the default.
    ''' </summary>
    Public Function getSettetJSON(name As String, defaultWert As String) As String
        Try
            Dim rgString As String = ""

            If Not rgaObject(name) Is Nothing Then
                rgString = "" & rgaObject(name).ToString()
            End If

            If Not rgObject(name) Is Nothing Then
                rgString = "" & rgObject(name).ToString()
            End If

            If rgString = "" Then
                Return defaultWert
            Else
                Return rgString
            End If
        Catch ex As Exception
            Return defaultWert
        End Try
    End Function


    ''' <summary>
    ''' Asks for confirmation only when Mandant or Person has rows; with both tables empty the
    ''' download may start without a question.
    ''' </summary>
    Public Function shouldDeleteData() As Boolean
        Dim countMandant As Integer = hpr5Conn.CallSQL("SELECT count(id) FROM Mandant", True, True)
        Dim countPerson As Integer = hpr5Conn.CallSQL("SELECT count(id) FROM Person", True, False)
        If countMandant <> 0 Or countPerson <> 0 Then
            Dim result As MsgBoxResult = MessageBox.Show("Sind Sie sicher, dass Sie das Empfangen der Daten starten wollen?" & vbNewLine &
                                                             "Es existieren Personen und Mandanten, welche durch diese Aktion gelöscht werden!",
                                                             "Personen und Mandanten wirklich löschen?",
                                                             MessageBoxButtons.YesNo,
                                                             MessageBoxIcon.Question)
            ' MessageBox.Show returns a DialogResult, compared here with MsgBoxResult.Yes; both
            ' enums use the same value for Yes.
            Return result = MsgBoxResult.Yes
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads item(name) as text holding a JSON array, as written by DataRowToJsonString, and
    ''' converts its first element to a JObject, e.g. [{"Rententrend":1.5}] gives an object with the
    ''' member Rententrend.
    ''' </summary>
    Private Function stringToObject(item As Object, name As String, lb As LateBinding) As Object
        Dim arrayText As String = item(name).ToString()
        Dim ele = lb.LoadMethod("Newtonsoft.Json.Linq.JArray", Nothing, "Parse", arrayText)(0)
        Return lb.LoadGenericMethod("Newtonsoft.Json.Linq.JArray", ele, "ToObject", "Newtonsoft.Json.Linq.JObject", Nothing)
    End Function

    ''' <summary>
    ''' Parses a Person row's apiRG into rgObject and rgaObject and then fills the global rg
    ''' settings the calculation reads. Returns False outside Berechnungs-Automatisierung mode, when
    ''' apiRG is empty or cannot be parsed, or after a message about invalid settings, and True when
    ''' the end is reached.
    ''' </summary>
    Public Function initRechengrundlagen(row As DataRow) As Boolean
        If isBerechnungsAutomatisierung() = False Then
            Return False
        End If
        Dim rgString As String = "" & row.Item("apiRG")
        If rgString = "" Then
            Return False
        End If
        Try
            Dim loadLib = New LateBinding(ASSEMBLY)
            ' apiRG holds the person_rg object built in sendInputData; its rg and rga members are
            ' JSON array strings themselves, so stringToObject parses each a second time.
            Dim obj = loadLib.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", rgString)
            rgObject = stringToObject(obj, "rg", loadLib)
            rgaObject = stringToObject(obj, "rga", loadLib)
        Catch ex As Exception
            Return False
        End Try
        Try

            ' Bewertungsverfahren is read directly from rgObject, without getSettetJSON and
            ' without a default value.
            rechengrundlagen.setBewertungsverfahren(rgObject("Bewertungsverfahren"))

            ' The three listed procedures count as present-value (Barwert) methods; every other
            ' name, unknown ones included, counts as Teilwert.
            Select Case rechengrundlagen.getBewertungsverfahren
                Case "HGB Anwartschaftsbarwertverfahren", "HGB Anwartschaftsbarwertverfahren (PUC)", "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                    isBarwertVerfahren = True
                    isTeilwertVerfahren = False
                Case Else
                    isBarwertVerfahren = False
                    isTeilwertVerfahren = True
            End Select

            Select Case rechengrundlagen.getBewertungsverfahren
                ' HGB and IFRS procedures read interest, trends and fluctuation from the settings;
                ' the Case Else branch (EStG) uses a fixed interest of 6, no fluctuation and no
                ' second interest rate.
                Case "HGB Anwartschaftsbarwertverfahren", "HGB Teilwertverfahren", "HGB modifiziertes Teilwertverfahren nach Engbroks", "HGB Anwartschaftsbarwertverfahren (PUC)", "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                    Try
                        isRechtEStG = False
                        rgRentenTrend = getSettetJSON("Rententrend", "0")
                        rgGehaltsTrend = getSettetJSON("Gehaltstrend", "0")
                        ' Boolean defaults reach the String parameter as "True" or "False"; the
                        ' returned text is converted again when assigned to the global.
                        rgGhJubi = getSettetJSON("ghTrendJubi", False)
                        rgGhKap = getSettetJSON("ghTrendKap", False)
                        rgGhEhAktive = getSettetJSON("ghTrendEhAktive", True)
                        rgGehaltTrendATZ = getSettetJSON("ghTrendATZ", False)
                        rgGhBeih = getSettetJSON("ghTrendBeih", False)
                        rgGhTechnRentner = getSettetJSON("ghTrendTechnRentner", False)
                        rgZinsVersorgung = getSettetJSON("RechnungsZinsVers", "6")
                        buf_VorsorgeZinsFuss = rgZinsVersorgung
                        rgMitFluktuation = getSettetJSON("FluktuationVariante", "Keine")

                        ' RechnungsZins2 is read only when glob_7jahreZins is set; otherwise
                        ' buf_Zins2 is cleared so that no value from an earlier call remains.
                        If glob_7jahreZins Then
                            buf_Zins2 = getSettetJSON("RechnungsZins2", "")
                        Else
                            buf_Zins2 = ""
                        End If

                    Catch ex As Exception
                        MsgBox("Fehler in den Rechengrundlagen. Bitte speichern Sie die Rechengrundlagen neu", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Return False
                    End Try

                Case Else
                    isRechtEStG = True
                    rgRentenTrend = getSettetJSON("Rententrend", "0")
                    rgGehaltsTrend = getSettetJSON("Gehaltstrend", "0")
                    rgGhJubi = getSettetJSON("ghTrendJubi", False)
                    rgGhKap = getSettetJSON("ghTrendKap", False)
                    rgGhEhAktive = getSettetJSON("ghTrendEhAktive", True)
                    rgGehaltTrendATZ = getSettetJSON("ghTrendATZ", False)
                    rgGhBeih = getSettetJSON("ghTrendBeih", False)
                    rgGhTechnRentner = getSettetJSON("ghTrendTechnRentner", False)
                    rgMitFluktuation = "Keine"
                    rgZinsVersorgung = 6
                    buf_Zins2 = ""

            End Select

            ' Teilwert methods take AnspGewErstJ from the settings; Barwert methods always use
            ' "anteilig".
            If Not isBarwertVerfahren Then
                rgAnspGewErstJ = getSettetJSON("AnspGewErstJ", "anteilig")
            Else
                rgAnspGewErstJ = "anteilig"
            End If

            If glob_atz Then
                ' rgAtzBerechnung Einlesen
                Dim bufATZVariante = getSettetJSON("ATZVariante", "EStG Pauschalwertverfahren")
                Select Case bufATZVariante
                    Case "EStG Pauschalwertverfahren"
                        rgATZBerechnung = "P"
                    Case "Versicherungsmathematisch", "EStG versicherungsmathematisch"
                        rgATZBerechnung = "V"
                    Case "Doppik Rheinland-Pfalz"
                        rgATZBerechnung = "DRP"
                    Case "IDW mit Entlohungscharakter"
                        rgATZBerechnung = "IEntl"
                    Case "IDW mit Abfindungscharakter", "IDW"
                        rgATZBerechnung = "IAbf"
                End Select
            End If

            If glob_beih AndAlso ((rgPUCBewertung = PUC.CSCEintritt) Or (rgPUCBewertung = PUC.CSCZusage)) Then   ' Vorsorgeverfahren
                rgMntelBeih = True
            End If

            If glob_Jubilaeum Then
                rgJubiVariante = getSettetJSON("VarianteJubi", "Teilwertverfahren")
                rgJubiAllg = getSysPar("JubiAllg", "N")

                ' The ratable jubilee calculation can come from the settings only with the HGB
                ' Teilwert procedure and the Teilwert or versicherungsmathematisch variant, and it
                ' is always off under EStG.
                If (rgJubiVariante = "Teilwertverfahren" Or rgJubiVariante = "Versicherungsmathematisch") And
                    rechengrundlagen.getBewertungsverfahren() = "HGB Teilwertverfahren" Then
                    rgJubiRatierlich = getSettetJSON("JubiRatierlich", "False")
                Else
                    rgJubiRatierlich = False
                End If
                If isRechtEStG Then  ' Pensionswert gesamt berechnen
                    rgJubiRatierlich = False
                End If
            End If
            rgDominanzAnrechnung = getSettetJSON("DomiAnr", "False")
            ' A PUC variant is chosen only for Barwert methods and only when bilmogRatierlich is
            ' "False"; otherwise PUC.keine applies.
            If isBarwertVerfahren Then
                If getSettetJSON("bilmogRatierlich", "False") = "False" Then
                    Select Case getSettetJSON("mntelVerfahren", "")
                        Case ""
                            '   Altfälle auffangen: Buch.Degressives m/n-tel, auf nein gesetzt --> Bewertung erfolgt mit m/n-tel
                            '                                                            auf ja gesetzt   --> Bewertung erfolgt mit degressivem m/n-tel
                            If getSettetJSON("degressivesmntel", "True") = "True" Then
                                rgPUCBewertung = PUC.degressiv
                            Else
                                rgPUCBewertung = PUC.m_n_tel
                            End If
                        Case "Kürzung nach m/n-tel ab Zusage"
                            rgPUCBewertung = PUC.m_n_telAbZusage
                        Case "degressives m/n-tel TORLALIN"
                            rgPUCBewertung = PUC.TORLALIN
                        Case "progressives m/n-tel", "progressives m/n-tel ab Eintritt"
                            rgPUCBewertung = PUC.progressiv
                        Case "Kürzung nach degressivem m/n-tel ab Zusage"
                            rgPUCBewertung = PUC.degressivAbZusage
                        Case "Keine m/n-tel Kürzung (progressiv)"
                            rgPUCBewertung = PUC.keinAberProgressiv
                        Case "Dienstzeitaufwand (CSC) ab Eintritt"
                            rgPUCBewertung = PUC.CSCEintritt
                        Case "Dienstzeitaufwand (CSC) ab Zusage"
                            rgPUCBewertung = PUC.CSCZusage
                        ' An unknown mntelVerfahren stops initialisation with False after the
                        ' message.
                        Case Else
                            MsgBox("Fehler: unbekanntes m/n-tel Verfahren", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                            Return False
                    End Select
                Else
                    rgPUCBewertung = PUC.keine
                End If
                ' glob_beih serves as the default for mntelBeih.
                rgMntelBeih = getSettetJSON("mntelBeih", glob_beih)
            Else
                rgPUCBewertung = PUC.keine
                rgMntelBeih = False
                rgDegressiv = False
            End If

            ' rgDegressiv follows from the chosen variant, e.g. CSCZusage sets it True and
            ' progressiv sets it False.
            Select Case rgPUCBewertung
                Case PUC.degressiv, PUC.TORLALIN, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                    rgDegressiv = True
                Case Else
                    rgDegressiv = False
            End Select

            ' A Stichtag that is not a date falls back to defStichtag, so CDate receives either
            ' the setting or that default.
            Dim bufStichtag As String = getSettetJSON("Stichtag", defStichtag)
            If Not IsDate(bufStichtag) Then bufStichtag = defStichtag

            rgBerechnungsStichTag = CDate(bufStichtag)
            rgRenDynZeitPunkt = getSettetJSON("RDynZeitpunkt", "gleichmäßig")
            ' A demo licence always uses the demo table; otherwise a stored demo table name is
            ' replaced by the default table.
            If isDemoLizenz Then
                rgRichtTafel = "Demorichttafel"
            Else
                rgRichtTafel = getSettetJSON("Richttafel", defaultRichttafel)
                If rgRichtTafel = "Demorichttafel" Then rgRichtTafel = defaultRichttafel
            End If
            ' End age 115 applies to every table except DAV 2004 R, which sets 120 before its
            ' table is loaded; initVMBWhileStarting then takes the final value.
            rgEndRentner = 115
            Select Case rgRichtTafel
                Case "Heubeck2018G"
                    ' Licence checks are skipped when isRemote is set; in this Select only the
                    ' 1998, demo, DAV and other tables are loaded, the 2018 G and 2005 G branches
                    ' only check the licence.
                    If Not isRemote Then
                        If Not globRT2018G Then
                            MsgBox("Sie haben keine Lizenz für die Nutzung Richttafeln 2018 G von Klaus Heubeck!", MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If

                Case "Heubeck2005G"
                    If Not isRemote Then
                        If Not globRT2005G Then
                            MsgBox("Sie haben keine Lizenz für die Nutzung Richttafeln 2005 G von Klaus Heubeck!", MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If

                Case "Heubeck1998"
                    If Not isRemote Then
                        If Not globRT98Tafel Then
                            MsgBox("Sie haben keine Lizenz für die Nutzung der Richttafel 1998 von Klaus Heubeck!", MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If
                    lade_heubecktafeln1998("Heubeck1998")
                Case "Demorichttafel"
                    lade_heubecktafeln1998("Demorichttafel")
                Case "DAV 2004 R"
                    rgEndRentner = 120
                    ladeDAV2004()
                Case Else
                    lade_othertafeln(rgRichtTafel)
            End Select
            ' Must follow the table selection, because it needs the final rgEndRentner and the
            ' fluctuation choice.
            initVMBWhileStarting(rgEndRentner, rgMitFluktuation)
            rgRenteAb = getSettetJSON("RenteAb", 65)
            rgAltersGenauigkeit = getSettetJSON("AltersGenauigkeit", "vt")


            If glob_beamt Then
                Try
                    rgSvAnrechEUR = CSng(getSettetJSON("SVAnrechEUR", 9999))
                    rgMindestVersorgungBeachten = getSettetJSON("MindestVersbeachten", True)
                    rgErmittlungGRV = getSettetJSON("ErmittlungGRV", "bis 2007:BMF IV A 6 - S 2176-1/03")
                Catch ex As Exception
                    MsgBox("Fehler in den Rechengrundlagen, bitte speichern Sie die Rechengrundlagen neu", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    Return False
                End Try
            End If

            ' Fluctuation start basis: Barwert forces "Zusage", Teilwert reads FBegGrundlage and
            ' FBeginn, and EStG forces "EStG". The "0" prefix lets CDbl accept an empty setting:
            ' "" becomes "0" and "3" becomes "03", which is 3.
            If Not isRechtEStG Then
                If isBarwertVerfahren Then
                    rgFBeginnGrundlage = "Zusage"
                Else
                    rgFBeginnGrundlage = getSettetJSON("FBegGrundlage", "EStG")
                    rgFBeginn = CDbl("0" & getSettetJSON("FBeginn", "0"))
                End If
            Else
                rgFBeginnGrundlage = "EStG"
            End If
            ' Exact-age mode is on only for the value "vt".
            If rgAltersGenauigkeit <> "vt" Then
                opt_vtalter = False
            Else
                opt_vtalter = True
            End If
            rgEhemAktSchonRatierlich = getSettetJSON("ratierlich", False)

            kuerzSV.glob_VM_DatenGelesen = False

            ' HrWert and RUFaktor are given in percent, e.g. HrWert 55 becomes 0.55 and RUFaktor
            ' 10 becomes 1.1; a failed conversion ends initialisation with False.
            If TORLALINVersion Then    ' Versorgungswerk-Version
                Try
                    glob_BBG = getSettetJSON("BBG", 0)
                    glob_TORLALIN_EntgeltTrend = CSng("0" & getSettetJSON("EntgeltTrend", 0))
                    glob_TORLALIN_BBGTrend = CSng("0" & getSettetJSON("BBGTrend", 0))
                    bufHRWertNvo = getSettetJSON("HrWert", 55) / 100
                    bufAnhebungLebenserwartung = getSettetJSON("RUFaktor", 10) / 100 + 1
                Catch ex As Exception
                    MsgBox("Fehler in den TORLALIN-Rechengrundlagen. Bitte speichern Sie die Rechengrundlagen neu", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    Return False
                End Try
            End If

            ' "Keine" clears all fluctuation data, "nach Heubeck" loads the Heubeck values, and
            ' "Linear" builds a vector from end age and value (defaults 40 and 5); any other text
            ' matches no case and leaves these globals unchanged.
            Select Case rgMitFluktuation
                Case "Keine"
                    useLinearFluktuation = False
                    rgFlukEndalter = 0
                    rgFlukWert = 0
                    vektorFluktutation = Nothing

                Case "nach Heubeck"
                    If Not loadFluktuation() Then
                        Return False
                    End If
                    vektorFluktutation = Nothing
                    useLinearFluktuation = False

                Case "Linear"
                    useLinearFluktuation = True
                    Try
                        rgFlukEndalter = CInt(getSettetJSON("flEndAlter", "40"))
                        rgFlukWert = CSng(getSettetJSON("flWert", "5"))
                        buildFlukVektor(rgFlukEndalter, rgFlukWert)
                    Catch ex As Exception
                        MsgBox("Fehler in den Rechengrundlagen bei den Fluktuationsangaben. Bitte speichern Sie die Rechengrundlagen neu", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Return False
                    End Try

            End Select

            rgATZAbfindungInRente = getSettetJSON("ATZAbfindung", False)

            ' invalwert is "DEG" for degressive variants, "CSC" for the CSC variants, "" for
            ' progressive ones and "Stichtag" for the rest; Teilwert methods always get "".
            If isBarwertVerfahren Then
                Select Case rgPUCBewertung
                    Case PUC.degressiv, PUC.TORLALIN, PUC.degressivAbZusage
                        invalwert = "DEG"
                    Case PUC.progressiv, PUC.keinAberProgressiv
                        invalwert = ""
                    Case PUC.CSCEintritt, PUC.CSCZusage
                        invalwert = "CSC"
                    Case Else
                        invalwert = "Stichtag"
                End Select
            Else
                invalwert = ""
            End If

            ' Without fluctuation every fluctuation flag is off; otherwise pension fluctuation is
            ' on unless only ATZ or only jubilee is licensed, and the Beihilfe and jubilee flags
            ' come from the settings when those modules are active.
            Select Case rgMitFluktuation
                Case "Keine"
                    rgFlukPension = False
                    rgFlukBeih = False
                    rgFlukJubi = False
                Case Else
                    If glob_NurAtz Or glob_NurJubi Then
                        rgFlukPension = False
                    Else
                        rgFlukPension = True
                    End If
                    If glob_beih Then
                        rgFlukBeih = getSettetJSON("flukBeih", "True")
                    Else
                        rgFlukBeih = False
                    End If
                    If glob_Jubilaeum Then
                        rgFlukJubi = getSettetJSON("flukJubi", "True")
                    Else
                        rgFlukJubi = False
                    End If
            End Select

            ' Reset to 0 on every call; it changes only for Heubeck 2005 G or 2018 G outside the
            ' EStG Teilwert procedure, and only if the altersVerschiebung system parameter is
            ' numeric and not zero.
            rgAltersVerschiebung = 0

            If rechengrundlagen.getBewertungsverfahren <> "EStG Teilwertverfahren" Then
                If rgRichtTafel = "Heubeck2005G" Or rgRichtTafel = "Heubeck2018G" AndAlso glob_AltersVerschiebung Then
                    Dim bufStr As String = getSysPar("altersVerschiebung", "0")
                    If IsNumeric(bufStr) Then
                        If CDbl(bufStr) <> 0 Then
                            rgAltersVerschiebung = bufStr
                        End If
                    End If
                End If
            End If

            ' All modifiers start neutral, factor 1 for the probabilities and 0 for yx, and change
            ' only through the system parameters read below.
            rgRTmodqxaa = 1
            rgRTmodIX = 1
            rgRTmodqxi = 1
            rgRTmodqxr = 1
            rgRTmodqxw = 1
            rgRTmodsx = 1
            rgRTmodhx = 1
            rgRTmodyx = 0

            ' The Heubeck arrays are sized here only if they still hold a single element; the
            ' projection end and start year take the table's own limits.
            Select Case rgRichtTafel
                Case "Heubeck2005G"
                    If heub2005G.heubtab2005.Length = 1 Then ReDim heub2005G.heubtab2005(2, heub2005G.maxGebJahrHPRHN - 1887, 96, 7)
                    rgRTEndeProjektion = heub2005G.maxGebJahrHPRHN
                    rgRTStartJahr = heub2005G.startJahr
                Case "Heubeck2018G"
                    rgRTEndeProjektion = heub2018G.maxGebJahrHPRHN
                    rgRTStartJahr = heub2018G.startJahr
                    If heub2018G.heubtab2018.Length = 1 Then ReDim heub2018G.heubtab2018(2, heub2018G.maxGebJahrHPRHN - 1900, 96, 8)
            End Select

            If rechengrundlagen.getBewertungsverfahren <> "EStG Teilwertverfahren" Then
                If rgRichtTafel = "Heubeck2005G" Or rgRichtTafel = "Heubeck2018G" AndAlso glob_RTModify Then
                    rgRTmodqxaa = getSysPar("RTmodqxaa", "1")
                    rgRTmodIX = getSysPar("RTmodIX", "1")
                    rgRTmodsx = getSysPar("RTmodsx", "1")
                    rgRTmodhx = getSysPar("RTmodhx", "1")
                    rgRTmodqxr = getSysPar("RTmodqxr", "1")
                    rgRTmodqxw = getSysPar("RTmodqxw", "1")
                    rgRTmodqxi = getSysPar("RTmodqxi", "1")
                    rgRTmodyx = getSysPar("RTmodyx", "0")

                    ' A positive RTEndeProjektion system parameter replaces the table limit; an
                    ' end before rgRTStartJahr, e.g. 1890 with a start of 1900, aborts with False.
                    If CDbl("0" & getSysPar("RTEndeProjektion", rgRTEndeProjektion)) > 0 Then
                        rgRTEndeProjektion = CInt("0" & getSysPar("RTEndeProjektion", rgRTEndeProjektion))
                    End If
                    If rgRTEndeProjektion < rgRTStartJahr Then
                        MsgBox("Geburtsjahr Projektionsende kann nicht kleiner als " & rgRTStartJahr & " sein. Korrigieren Sie es im Menüpunkt System>Modifikation biometrischer Wahrscheinlichkeiten", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Return False
                    End If
                End If
            End If
            rgRentenEinWgIR = getSettetJSON("RentenEinIR", False)

            ' Errors while filling the ATZ matrix are shown but do not stop initialisation.
            If glob_atz Then  ' ATZ-Matrix einlesen
                Try
                    fill_bwfak()
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 825 : " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try
            End If
            rgVerteilung = getSettetJSON("Verteilung", True)
            Return True
        Catch ex As Exception
            show_msg("Fehler beim Initialisieren der Berechnung: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Any non-empty text from printFetchDataMessage counts as new data.
    ''' </summary>
    Public Function hasNewData(msg As String) As Boolean
        Return Not msg = ""
    End Function

    ''' <summary>
    ''' Returns MandantName for the Mandant id; createMandantIfNotExists stores the API user name
    ''' there.
    ''' </summary>
    Private Function getToken(mid As Integer) As String
        Return hpr5Conn.CallSQL("SELECT MandantName FROM Mandant where id=" & mid, True, False)
    End Function

    ''' <summary>
    ''' Blank tokens delete every row of the person tables and Mandant, child tables first, then
    ''' Person, then Mandant. Otherwise each comma-separated token is resolved to a user name, the
    ''' Mandanten with that MandantName and their persons are collected, and only their rows are
    ''' deleted in the same order. Errors are reported and insertInputData continues with the
    ''' download.
    ''' </summary>
    Private Sub deleteAll(icon As NotifyIcon, lblState As ToolStripLabel, tokens As String)
        Try
            If tokens.Trim() = "" Then
                hpr5Conn.CallSQL("DELETE FROM PersAnrGRV", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersDyn", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersErg", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersErg2", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersErgLiq", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersErgZinsen", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersJub", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersLiq", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersTW", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersTZ", False, False)
                hpr5Conn.CallSQL("DELETE FROM PersVek", False, False)
                hpr5Conn.CallSQL("DELETE FROM Person", False, False)
                hpr5Conn.CallSQL("DELETE FROM Mandant", False, False)
                Return
            End If

            ' Empty entries are dropped, so "t1,,t2" yields two tokens.
            Dim tokenArray As String() = tokens.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)

            Dim userClient As UserApi = New UserApi(getSysPar("url_to_api", ""))
            Dim midList As List(Of Integer) = New List(Of Integer)
            For Each token In tokenArray
                Dim member As String = userClient.getUsernameByToken(icon, lblState, token)
                ' Single quotes in the user name are doubled for the SQL string literal.
                Dim dsMand = New clsMultiDS("SELECT id from Mandant where MandantName='" & Replace(member, "'", "''") & "'", "Mandant", hpr5Conn, False, Nothing, False)
                For Each mandRow As DataRow In dsMand.DataTable("Mandant").Rows
                    midList.Add(mandRow("id"))
                Next
            Next

            ' With no matching Mandant nothing is deleted; a matching Mandant without persons is
            ' still removed.
            If Not midList.Count = 0 Then
                ' Builds the IN list, e.g. ids 3 and 7 give "(3,7)".
                Dim mandantInList As String = "(" & String.Join(",", midList) & ")"
                Dim personList As List(Of Integer) = New List(Of Integer)
                Dim dsPerson = New clsMultiDS("SELECT id from Person where mid in (" & String.Join(",", midList) & ")", "Person", hpr5Conn, False, Nothing, False)
                For Each personRow As DataRow In dsPerson.DataTable("Person").Rows
                    personList.Add(personRow("id"))
                Next
                If Not personList.Count = 0 Then
                    Dim personInList As String = "(" & String.Join(",", personList) & ")"
                    hpr5Conn.CallSQL("DELETE FROM PersAnrGRV where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersDyn where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersErg where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersErg2 where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersErgLiq where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersErgZinsen where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersJub where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersLiq where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersTW where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersTZ where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersVek where persid in " & personInList, False, False)
                    hpr5Conn.CallSQL("DELETE FROM Person where id in " & personInList, False, False)
                End If
                hpr5Conn.CallSQL("DELETE FROM Mandant where id in " & mandantInList, False, False)
            End If
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Mandant id for a member and user name, inserting the row once per download.
    ''' Mitglied is stored as user name, " - ", member and MandantName as the user name, e.g. "alpha
    ''' - B1" and "alpha", and the id is read back by those two values. The other columns come from
    ''' the first entry of the mandant array inside rg. If the outer block throws, the message is
    ''' shown and the Function ends without Return, which gives 0.
    ''' </summary>
    Private Function createMandantIfNotExists(userName As String, member As String, rg As String, icon As NotifyIcon, lbl As ToolStripLabel) As Integer
        Try
            If Not mandantenDictionary.ContainsKey(member & userName) Then
                Dim sqlUserName As String = Replace(userName, "'", "''")
                Dim sqlMember As String = Replace(member, "'", "''")
                Dim result As Object = hpr5Conn.CallSQL("INSERT INTO Mandant(Mitglied, MandantName) values('" & sqlUserName & " - " & sqlMember & "', '" & sqlUserName & "')", False, True)

                ' A non-Integer result is shown as an error text; the id lookup below still runs.
                If Not TypeOf result Is Integer Then
                    frmUebertragung.printMessage("Error", result.ToString(), icon, lbl)
                End If

                result = hpr5Conn.CallSQL("SELECT id FROM Mandant WHERE Mitglied='" & sqlUserName & " - " & sqlMember & "' and MandantName='" & sqlUserName & "'", True, True)
                ' Cached before the columns are copied, so a failed copy still leaves this Mandant
                ' id in use for later persons of the same download.
                mandantenDictionary.Add(member & userName, result)
                Try
                    Dim loadLib As LateBinding = New LateBinding(ASSEMBLY)
                    Dim tmpRg As Object = loadLib.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", rg)
                    ' mandant inside rg is a JSON string itself (from DataViewToJsonString in
                    ' sendInputData), so it is parsed again; element 0 is the sender's Mandant
                    ' row.
                    Dim tmpMandanten As Object = loadLib.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", tmpRg("mandant").ToString())
                    Dim tmpMandantObject As Object = tmpMandanten(0)
                    Dim mData As clsMultiDS = New clsMultiDS("SELECT * FROM Mandant where id=" & result, "Mandant", hpr5Conn, False, Nothing, False)
                    Dim row As DataRow = mData.DataTable("Mandant").Rows(0)
                    For Each column As DataColumn In row.Table.Columns
                        Dim name As String = column.ColumnName
                        ' The id and the two name columns set by the insert are kept; every other
                        ' column is taken from the JSON by the same column name through jsonToDB.
                        If Not name.ToLower() = "mitglied" And Not name.ToLower() = "mandantname" And Not name.ToLower() = "id" And Not name.ToLower() = "sqlbestand" Then
                            row(column.ColumnName) = jsonToDB(tmpMandantObject(column.ColumnName), column)
                        End If
                    Next
                    row = Nothing
                    mData.Update("Mandant")
                Catch ex As Exception
                    frmUebertragung.printMessage(ex, icon, lbl)
                End Try
            End If

            Return mandantenDictionary(member & userName)
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lbl)
        End Try
    End Function

    ''' <summary>
    ''' Returns Mitglied for a Mandant id, or "" if the query throws.
    ''' </summary>
    Private Function getMember(mid As Integer) As String
        Try
            Return hpr5Conn.CallSQL("SELECT Mitglied FROM Mandant WHERE id=" & mid, True, False)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Stores one downloaded record in the in-memory tables: resolves the token to a user name,
    ''' gets the Mandant id, appends the Person row with apiRG, lastReceived and apiStatus, then
    ''' appends the child rows linked to the new person. Nothing reaches the database here;
    ''' insertInputData calls Update after the batch, and no existing person is looked up.
    ''' </summary>
    Private Sub createPersonIfNotExists(mds As clsMultiDS, input As HprApi.Input, icon As NotifyIcon, lblState As ToolStripLabel, api As UserApi)
        Try
            Dim mid As Integer = createMandantIfNotExists(api.getUsernameByToken(icon, lblState, input.token), input.member, input.person_rg, icon, lblState)
            Dim loadLib As LateBinding = New LateBinding(ASSEMBLY)
            Dim table As DataTable = jsonToDataRow(input.person, mds, mds.DataTable("Person"), loadLib, -1, mid)
            ' The last row of Person is the one just imported, because rows are only appended
            ' during a batch.
            table.Rows(table.Rows.Count - 1).Item("apiRG") = "" & input.person_rg
            ' lastReceived must be set before ApiStatus, which reads it.
            table.Rows(table.Rows.Count - 1).Item("lastReceived") = Date.Now
            table.Rows(table.Rows.Count - 1).Item("apiStatus") = ApiStatus(table.Rows(table.Rows.Count - 1))
            ' id was set by the Person import above, so these rows take that person's new id as
            ' PersId.
            jsonToDataRow(input.person_dyn, mds, mds.DataTable("PersDyn"), loadLib, id)
            jsonToDataRow(input.person_jub, mds, mds.DataTable("PersJub"), loadLib, id)
            jsonToDataRow(input.person_tz, mds, mds.DataTable("PersTZ"), loadLib, id)
            jsonToDataRow(input.person_vectors, mds, mds.DataTable("PersVek"), loadLib, id)
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
        End Try
    End Sub

    ''' <summary>
    ''' Stores one downloaded result on the matching local person, found by the Mandant's Mitglied
    ''' and PersNr. Status, Fehlertext, lastReceived, apiStatus and Datum are updated, and the
    ''' person's PersErg, PersErg2 and PersTW rows are replaced by those in the JSON. A person that
    ''' is not found is reported and skipped.
    ''' </summary>
    Private Sub getPersonIfExists(output As HprApi.Output, icon As NotifyIcon, lbl As ToolStripLabel)
        Try
            ' output.member must match the full Mitglied text.
            Dim mid As Integer = hpr5Conn.CallSQL("SELECT id FROM Mandant WHERE Mitglied='" & Replace(output.member, "'", "''") & "'", True, False)

            Dim loadLib As LateBinding = New LateBinding(ASSEMBLY)
            Dim personData As clsMultiDS = New clsMultiDS("SELECT * FROM Person WHERE PersNr='" & Replace(output.person_number, "'", "''") & "' and mid=" & mid, "Person", hpr5Conn, False, Nothing, False)
            personData.Add("SELECT * FROM PersErg WHERE 1=2", "PersErg", False, Nothing, False)
            personData.Add("SELECT * FROM PersErg2 WHERE 1=2", "PersErg2", False, Nothing, False)
            personData.Add("SELECT * FROM PersTW WHERE 1=2", "PersTW", False, Nothing, False)

            If personData.DataTable("Person").Rows.Count = 0 Then
                frmUebertragung.printMessage("Person existiert nicht!", "Person mit der Nummer '" & output.person_number & "' existiert nicht!", icon, lbl)
                Return
            Else
                For Each row As DataRow In personData.DataTable("Person").Rows
                    Dim id As Integer = row.Item("id")
                    row.Item("Status") = "" & output.person_state
                    row.Item("Fehlertext") = "" & output.person_error
                    row.Item("lastReceived") = Date.Now
                    row.Item("apiStatus") = ApiStatus(row)
                    ' If the received date text cannot be stored in Datum, the current time is
                    ' used instead.
                    Try
                        row.Item("Datum") = "" & output.person_change_date
                    Catch ex As Exception
                        row.Item("Datum") = Date.Now
                    End Try

                    ' These deletes hit the database at once, while the new rows are written only
                    ' by Update after the loop.
                    hpr5Conn.CallSQL("DELETE FROM PersErg WHERE PersId=" & id, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersErg2 WHERE PersId=" & id, False, False)
                    hpr5Conn.CallSQL("DELETE FROM PersTW WHERE PersId=" & id, False, False)

                    jsonToDataRow(output.person_erg, personData, personData.DataTable("PersErg"), loadLib, id)
                    jsonToDataRow(output.person_erg2, personData, personData.DataTable("PersErg2"), loadLib, id)
                    jsonToDataRow(output.person_tw, personData, personData.DataTable("PersTW"), loadLib, id)
                Next

                personData.Update("Person")
                personData.Update("PersErg")
                personData.Update("PersErg2")
                personData.Update("PersTW")
            End If
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lbl)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the tables for an upload. mid and pid together select one person and its Mandant; mid
    ''' alone selects that Mandant and all its persons; pid alone or no arguments select everything.
    ''' The child tables are loaded whole and filtered later through DataViews. Errors are reported
    ''' and Nothing is returned.
    ''' </summary>
    Private Function loadPersonData(icon As NotifyIcon, lbl As ToolStripLabel, Optional mid As Integer = -1, Optional pid As Integer = -1) As clsMultiDS
        Try
            Dim persWhere As String = ""
            Dim midWhere As String = ""
            If Not mid = -1 And Not pid = -1 Then
                persWhere = " WHERE id=" & pid
                midWhere = " WHERE id=" & mid
            ElseIf Not mid = -1 Then
                persWhere = " WHERE mid=" & mid
                midWhere = " WHERE id=" & mid
            End If

            Dim mds As clsMultiDS = New clsMultiDS("SELECT * FROM Person" & persWhere, "Person", hpr5Conn, False, Nothing, False)
            mds.Add("SELECT * FROM PersDyn", "PersDyn", False, Nothing, False)
            mds.Add("SELECT * FROM PersJub", "PersJub", False, Nothing, False)
            mds.Add("SELECT * FROM PersTZ", "PersTZ", False, Nothing, False)
            mds.Add("SELECT * FROM PersVek", "PersVek", False, Nothing, False)
            mds.Add("SELECT * FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", False, Nothing, False)
            mds.Add("SELECT * FROM syspar where code='aktVorlage60'", "syspar", False, Nothing, False)
            ' The Rechengrundlagen set is picked by the second column of the aktVorlage60 system
            ' parameter row; without that row, Rows(0) throws and Nothing is returned.
            mds.Add("SELECT * FROM Rechengrundlagen WHERE Bewertungsverfahren='" & Replace("" & mds.DataTable("syspar").Rows(0)(1), "'", "''") & "'", "Rechengrundlagen", False, Nothing, False)
            mds.Add("SELECT * FROM Mandant" & midWhere, "Mandant", False, Nothing, False)
            Return mds
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lbl)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the tables for a result upload. Empty users selects all persons; otherwise each token
    ''' is resolved to a user name, then to Mandant ids by MandantName, and only persons of those
    ''' Mandanten are selected. The result tables are loaded whole and filtered later.
    ''' </summary>
    Private Function loadResultData(icon As NotifyIcon, lblState As ToolStripLabel, users As String) As clsMultiDS
        Try
            Dim midWhere As String = ""
            If Not users.Trim() = "" Then
                Dim tokenArray As String() = users.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
                Dim userClient As UserApi = New UserApi(getSysPar("url_to_api", ""))
                Dim midList As List(Of Integer) = New List(Of Integer)
                For Each token In tokenArray
                    Dim member As String = userClient.getUsernameByToken(icon, lblState, token)
                    Dim dsMand = New clsMultiDS("SELECT id FROM Mandant where MandantName='" & Replace(member, "'", "''") & "'", "Mandant", hpr5Conn, False, Nothing, False)
                    Dim dtMand As DataTable = dsMand.DataTable("Mandant")
                    If dtMand.Rows.Count <> 0 Then
                        For Each row As DataRow In dtMand.Rows
                            midList.Add(row(0))
                        Next

                    End If
                    dtMand = Nothing
                Next
                ' If no token matches a Mandant, the list falls back to (0) so the IN clause stays
                ' well-formed.
                If midList.Count = 0 Then
                    midWhere = " where mid in (0)"
                Else
                    midWhere = " where mid in (" & String.Join(",", midList) & ")"
                End If
            End If

            Dim mds As clsMultiDS = New clsMultiDS("SELECT * FROM Person" & midWhere, "Person", hpr5Conn, False, Nothing, False)
            mds.Add("SELECT * FROM PersErg", "PersErg", False, Nothing, False)
            mds.Add("SELECT * FROM PersErg2", "PersErg2", False, Nothing, False)
            mds.Add("SELECT * FROM PersTW", "PersTW", False, Nothing, False)
            Return mds
        Catch ex As Exception
            frmUebertragung.printMessage(ex, icon, lblState)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Deserializes content into a DataTable and appends each row to dt with a new id from
    ''' GetNextSeqAccess. persId, when given, links child rows; mid, when given, marks a Person
    ''' import: mid is set and the module field id takes the new id for the child imports that
    ''' follow. Returns dt itself, so callers see every row of the target table, not just the new
    ''' ones.
    ''' </summary>
    Private Function jsonToDataRow(content As String, mds As clsMultiDS, dt As DataTable, lb As LateBinding, Optional persId As Integer = -1, Optional mid As Integer = -1) As DataTable
        Dim table As DataTable = dt.Clone
        table = lb.LoadMethod(Of DataTable)("Newtonsoft.Json.JsonConvert", Nothing, "DeserializeObject", content)
        For Each row As DataRow In table.Rows
            Dim newId As Integer = mds.GetNextSeqAccess(dt.TableName, True)
            row("id") = newId
            If Not persId = -1 Then
                row("persId") = persId
            End If
            If Not mid = -1 Then
                id = newId
                row("mid") = mid
            End If
            dt.ImportRow(row)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Serializes the rows visible under the view's current RowFilter as a JSON array of objects
    ''' keyed by column name; an empty view gives "[]".
    ''' </summary>
    Private Function DataViewToJsonString(dv As DataView, lb As LateBinding) As String
        Dim jsonArray As Object = lb.LoadClass("Newtonsoft.Json.Linq.JArray", Nothing)
        For Each rowView As DataRowView In dv
            Dim obj As Object = lb.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
            For Each column As DataColumn In rowView.Row.Table.Columns
                obj.Add(column.ColumnName, lb.LoadMethod("Newtonsoft.Json.Linq.JToken", Nothing, "FromObject", rowView(column.ColumnName)))
            Next
            jsonArray.Add(obj)
        Next
        Return lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "SerializeObject", jsonArray)
    End Function

    ''' <summary>
    ''' Serializes one row as a one-element array, the form stringToObject expects. A column named
    ''' name, in any case, is sent as the fixed text "xxx" instead of its value.
    ''' </summary>
    Private Function DataRowToJsonString(row As DataRow, lb As LateBinding) As String
        Dim jsonArray As Object = lb.LoadClass("Newtonsoft.Json.Linq.JArray", Nothing)
        Dim obj As Object = lb.LoadClass("Newtonsoft.Json.Linq.JObject", Nothing)
        For Each column As DataColumn In row.Table.Columns
            If column.ColumnName.ToLower() = "name" Then
                obj(column.ColumnName) = "xxx"
            Else
                obj.Add(column.ColumnName, lb.LoadMethod("Newtonsoft.Json.Linq.JToken", Nothing, "FromObject", row(column.ColumnName)))
            End If
        Next
        jsonArray.Add(obj)
        Return lb.LoadMethod("Newtonsoft.Json.JsonConvert", Nothing, "SerializeObject", jsonArray)
    End Function

    ''' <summary>
    ''' Converts a JSON value for a Mandant column: Nothing, or blank text in a date or numeric
    ''' column, gives the column's DefaultValue; dates go through CDate, numbers through CDbl, and
    ''' every other type becomes text.
    ''' </summary>
    Private Function jsonToDB(token As Object, column As DataColumn) As Object
        If Not token Is Nothing Then
            Select Case column.DataType.FullName
                Case "System.DateTime"
                    If token.ToString().Trim() = "" Then
                        Return column.DefaultValue
                    Else
                        Return CDate(token.ToString())
                    End If
                Case "System.Double", "System.Single", "System.Int16", "System.Int32", "System.Int64", "System.Byte"
                    If token.ToString().Trim() = "" Then
                        Return column.DefaultValue
                    Else
                        ' The text is converted as received, so signed values such as "-12" work.
                        Return CDbl(token.ToString())
                    End If
                Case Else
                    Return token.ToString()
            End Select
        End If
        Return column.DefaultValue
    End Function

End Module

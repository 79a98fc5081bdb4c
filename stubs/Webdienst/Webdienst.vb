' Stand-in für den Berechnungs-Webdienst des Herstellers (Übertragung: Senden, Empfangen, Berechnungs-Automatisierung,
' Benutzerverwaltung, Statistik), so wie HPR6 ihn über BaseAPI ruft (UserApi, StatisticsApi, HprApi in HprApi.vb):
' basisUrl/teil/aktion?name=wert&, Antwort JSON mit Status 200, Fehler mit HTTP-Fehlerstatus und {"error": "..."}.
' - user: Benutzer mit Schlüssel (token), Lizenz, E-Mail und Art ("calculation" verwaltet die Benutzer seiner Lizenz, "user"
'   erfasst); input/output zählen, was für ihn in den Warteschlangen liegt.
' - norrerio: insert nimmt {"data": Sätze, verschlüsselt mit Encryption.getEncryptedToken(token)}; von einem "user" sind es
'   Eingaben, von "calculation" Ergebnisse für den Benutzer des Schlüssels im Satz. list gibt einmalig ab: "calculation" die
'   Eingaben der Benutzer seiner Lizenz (tokens: nur diese), "user" seine Ergebnisse; Element [1] ist die Liste, verschlüsselt
'   mit EncryptString(token, Feldschlüssel). Die Felder der Sätze bleiben, wie sie kamen (Feldschlüssel von HprApi).
' - statistics: je durchgegangener Person Eingang, Ergebnis und Abholung (deleted_date: Ergebnis abgeholt und hier gelöscht);
'   list alle der Lizenz (bzw. die eigenen), get die des Schlüssels; Element [1] mit EncryptString(token, Statistikschlüssel).
' Jeder andere GET-Pfad liefert die Datei gleichen relativen Pfads aus dem Ordner Dateien neben der exe (sonst 404).
' Start: mono Webdienst.exe Port [Zustandsdatei]. Der Zustand liegt als JSON in der Zustandsdatei (Vorgabe Webdienst.json im
' aktuellen Ordner); beim ersten Start legt er den Benutzer "Berechnung" (calculation, Lizenz 1) an. Die Schlüssel der
' Berechnungsbenutzer stehen nach dem Start in der Ausgabe.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module Webdienst

    ' dieselben Schlüssel wie HprApi und StatisticsApi
    Private Const FELDSCHLUESSEL As String = "YOUR-32-CHARACTER-API-FIELDS-KEY"
    Private Const STATISTIKSCHLUESSEL As String = "YOUR-32-CHARACTER-STATISTICS-KEY"

    Private zustandsdatei As String
    Private zustand As JObject

    Private Class DienstFehler
        Inherits Exception
        Public ReadOnly Status As Integer
        Public Sub New(status As Integer, meldung As String)
            MyBase.New(meldung)
            Me.Status = status
        End Sub
    End Class

    Sub Main(args As String())
        zustandsdatei = If(args.Length > 1, args(1), "Webdienst.json")
        If File.Exists(zustandsdatei) Then
            zustand = JObject.Parse(File.ReadAllText(zustandsdatei))
        Else
            zustand = New JObject From {{"benutzer", New JArray}, {"eingaben", New JArray}, {"ergebnisse", New JArray}, {"statistik", New JArray}}
            liste("benutzer").Add(New JObject From {{"username", "Berechnung"}, {"token", neuerSchluessel()}, {"license", "1"}, {"email", ""}, {"type", "calculation"}})
            speichern()
        End If
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & CInt(args(0)) & "/")
        listener.Start()
        For Each b As JObject In liste("benutzer").Where(Function(x) CStr(x("type")) = "calculation")
            Console.WriteLine("Benutzer " & CStr(b("username")) & " (calculation, Lizenz " & CStr(b("license")) & "): " & CStr(b("token")))
        Next
        Console.Out.Flush()
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                bearbeiten(ctx)
            Catch ex As Exception
                Dim status As Integer = If(TypeOf ex Is DienstFehler, DirectCast(ex, DienstFehler).Status, 500)
                If status = 500 Then Console.WriteLine(ex.ToString)
                antworten(ctx, status, New JObject From {{"error", ex.Message}})
            End Try
        Loop
    End Sub

    Private Sub bearbeiten(ctx As HttpListenerContext)
        Dim teile As String() = ctx.Request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        If teile.Length <> 2 OrElse Not {"user", "norrerio", "statistics"}.Contains(teile(0)) Then
            datei(ctx)
            Return
        End If
        Dim q As Specialized.NameValueCollection = ctx.Request.QueryString
        Dim aufrufer As JObject = benutzer("token", q("token"))
        Dim antwort As JToken
        Select Case teile(0) & "/" & teile(1)
            Case "user/get"
                antwort = New JArray(If(aufrufer Is Nothing, New JObject() {}, {mitZaehlern(aufrufer)}))
            Case "user/list"
                antwort = New JArray(benutzerDerLizenz(berechnung(aufrufer)).Select(AddressOf mitZaehlern))
            Case "user/token"
                Dim b As JObject = benutzer("token", q("usertoken"), berechnung(aufrufer))
                antwort = New JArray(If(b Is Nothing, New JObject() {}, {New JObject From {{"username", b("username")}}}))
            Case "user/username"
                Dim b As JObject = benutzer("username", q("username"), berechnung(aufrufer))
                antwort = New JArray(If(b Is Nothing, New JObject() {}, {New JObject From {{"username", b("username")}, {"token", b("token")}}}))
            Case "user/insert", "user/update"
                Dim daten As JObject = JObject.Parse(koerper(ctx))
                Dim name As String = CStr(daten("username")).Trim
                Dim b As JObject = benutzer("username", name, berechnung(aufrufer))
                If teile(1) = "insert" Then
                    If name = "" Then Throw New DienstFehler(400, "Der Benutzername fehlt!")
                    If benutzer("username", name) IsNot Nothing Then Throw New DienstFehler(400, "Benutzer '" & name & "' existiert bereits!")
                    b = New JObject From {{"username", name}, {"token", neuerSchluessel()}}
                    liste("benutzer").Add(b)
                ElseIf b Is Nothing Then
                    Throw New DienstFehler(404, "Benutzer '" & name & "' existiert nicht!")
                End If
                ' ohne Lizenz die des Berechnungsbenutzers
                b("license") = If(CStr(daten("license")) = "", aufrufer("license"), daten("license"))
                b("email") = If(CStr(daten("email")), "")
                b("type") = If(CStr(daten("type")) = "calculation", "calculation", "user")
                speichern()
                antwort = New JArray("OK", "Benutzer '" & name & "' wurde " & If(teile(1) = "insert", "angelegt!", "gespeichert!"))
            Case "user/delete"
                Dim b As JObject = benutzer("username", q("username"), berechnung(aufrufer))
                If b Is Nothing Then Throw New DienstFehler(404, "Benutzer '" & q("username") & "' existiert nicht!")
                b.Remove()
                For Each art As String In {"eingaben", "ergebnisse"}
                    For Each satz As JToken In liste(art).Where(Function(s) CStr(s("username")) = CStr(b("username"))).ToList
                        satz.Remove()
                    Next
                Next
                speichern()
                antwort = New JArray("OK", "Benutzer '" & CStr(b("username")) & "' wurde gelöscht!")
            Case "user/regenerate"
                ' den eigenen Schlüssel oder als Berechnungsbenutzer den eines Benutzers der Lizenz
                Dim b As JObject = benutzer("token", q("oldToken"), angemeldet(aufrufer))
                If b Is Nothing OrElse (b IsNot aufrufer AndAlso CStr(aufrufer("type")) <> "calculation") Then Throw New DienstFehler(403, "Keine Berechtigung!")
                b("token") = neuerSchluessel()
                speichern()
                antwort = New JObject From {{"token", b("token")}}
            Case "norrerio/insert"
                Dim daten As String = Encryption.DecryptString(CStr(JObject.Parse(koerper(ctx))("data")), Encryption.getEncryptedToken(CStr(angemeldet(aufrufer)("token"))))
                Dim anzahl As Integer = 0
                For Each satz As JObject In JArray.Parse(daten)
                    If CStr(aufrufer("type")) = "calculation" Then
                        Dim ziel As JObject = benutzer("token", CStr(satz("token")), aufrufer)
                        If ziel Is Nothing Then Continue For
                        einreihen("ergebnisse", ziel, satz)
                        Dim zeile As JObject = statistikzeile(ziel, satz, Function(z) CStr(z("output_date")) = "")
                        zeile("person_state") = feld(satz, "person_state")
                        zeile("person_error") = feld(satz, "person_error")
                        zeile("output_date") = jetzt()
                    Else
                        einreihen("eingaben", aufrufer, satz)
                        statistikzeile(aufrufer, satz, Function(z) False)
                    End If
                    anzahl += 1
                Next
                speichern()
                antwort = New JArray("OK", anzahl & " Datensätze gespeichert")
            Case "norrerio/list"
                Dim saetze As New JArray
                If CStr(angemeldet(aufrufer)("type")) = "calculation" Then
                    Dim nur As String() = (q("tokens") & "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    For Each b As JObject In benutzerDerLizenz(aufrufer).Where(Function(x) nur.Length = 0 OrElse nur.Contains(CStr(x("token"))))
                        abgeben("eingaben", b, saetze)
                    Next
                Else
                    For Each satz As JObject In abgeben("ergebnisse", aufrufer, saetze)
                        Dim zeile As JObject = statistikzeile(aufrufer, satz, Function(z) CStr(z("output_date")) <> "" AndAlso CStr(z("deleted_date")) = "")
                        zeile("deleted_date") = jetzt()
                    Next
                End If
                speichern()
                antwort = New JArray("OK", Encryption.EncryptString(saetze.ToString(Formatting.None), Encryption.EncryptString(CStr(aufrufer("token")), FELDSCHLUESSEL)))
            Case "statistics/list", "statistics/get"
                Dim wer As IEnumerable(Of JObject) = {angemeldet(aufrufer)}
                If teile(1) = "list" AndAlso CStr(aufrufer("type")) = "calculation" Then wer = benutzerDerLizenz(aufrufer)
                Dim zeilen As New JArray
                For Each b As JObject In wer
                    For Each z As JObject In liste("statistik").Where(Function(s) CStr(s("username")) = CStr(b("username")))
                        Dim eintrag As JObject = DirectCast(z.DeepClone, JObject)
                        eintrag("email") = b("email")
                        For Each name As String In {"person_number", "member", "person_state", "person_error"}
                            If CStr(z(name)) <> "" Then eintrag(name) = Encryption.EncryptString(CStr(z(name)), STATISTIKSCHLUESSEL)
                        Next
                        zeilen.Add(eintrag)
                    Next
                Next
                antwort = New JArray("OK", Encryption.EncryptString(zeilen.ToString(Formatting.None), Encryption.EncryptString(CStr(aufrufer("token")), STATISTIKSCHLUESSEL)))
            Case Else
                Throw New DienstFehler(404, "Unbekannte Aktion '" & teile(1) & "'!")
        End Select
        antworten(ctx, 200, antwort)
    End Sub

    Private Function liste(name As String) As JArray
        Return DirectCast(zustand(name), JArray)
    End Function

    ''' <summary>Der Benutzer mit diesem Wert im Feld; mit lizenzVon nur einer derselben Lizenz.</summary>
    Private Function benutzer(feldname As String, wert As String, Optional lizenzVon As JObject = Nothing) As JObject
        If String.IsNullOrEmpty(wert) Then Return Nothing
        Return liste("benutzer").Cast(Of JObject).FirstOrDefault(Function(b) CStr(b(feldname)) = wert AndAlso
            (lizenzVon Is Nothing OrElse CStr(b("license")) = CStr(lizenzVon("license"))))
    End Function

    Private Function benutzerDerLizenz(b As JObject) As IEnumerable(Of JObject)
        Return liste("benutzer").Cast(Of JObject).Where(Function(x) CStr(x("license")) = CStr(b("license"))).ToList
    End Function

    Private Function angemeldet(b As JObject) As JObject
        If b Is Nothing Then Throw New DienstFehler(401, "Ungültiger Schlüssel!")
        Return b
    End Function

    Private Function berechnung(b As JObject) As JObject
        If CStr(angemeldet(b)("type")) <> "calculation" Then Throw New DienstFehler(403, "Keine Berechtigung!")
        Return b
    End Function

    Private Function mitZaehlern(b As JObject) As JObject
        Dim eintrag As JObject = DirectCast(b.DeepClone, JObject)
        eintrag("input") = liste("eingaben").Where(Function(s) CStr(s("username")) = CStr(b("username"))).Count
        eintrag("output") = liste("ergebnisse").Where(Function(s) CStr(s("username")) = CStr(b("username"))).Count
        Return eintrag
    End Function

    Private Function feld(satz As JObject, name As String) As String
        Return Encryption.DecryptString(CStr(satz(name)) & "", FELDSCHLUESSEL)
    End Function

    ''' <summary>Reiht den Satz für den Benutzer ein; ein noch wartender Satz derselben Person wird ersetzt.</summary>
    Private Sub einreihen(art As String, b As JObject, satz As JObject)
        For Each alt As JToken In liste(art).Where(Function(s) CStr(s("username")) = CStr(b("username")) AndAlso
                CStr(s("satz")("member")) = CStr(satz("member")) AndAlso CStr(s("satz")("person_number")) = CStr(satz("person_number"))).ToList
            alt.Remove()
        Next
        liste(art).Add(New JObject From {{"username", b("username")}, {"datum", jetzt()}, {"satz", satz}})
    End Sub

    ''' <summary>Gibt die wartenden Sätze des Benutzers mit seinem jetzigen Schlüssel in die Liste ab und löscht sie hier.</summary>
    Private Function abgeben(art As String, b As JObject, saetze As JArray) As List(Of JObject)
        Dim abgegeben As New List(Of JObject)
        For Each eintrag As JToken In liste(art).Where(Function(s) CStr(s("username")) = CStr(b("username"))).ToList
            Dim satz As JObject = DirectCast(eintrag("satz"), JObject)
            satz("token") = b("token")
            saetze.Add(satz.DeepClone)
            abgegeben.Add(satz)
            eintrag.Remove()
        Next
        Return abgegeben
    End Function

    ''' <summary>Die letzte Statistikzeile der Person des Satzes, die passt; sonst eine neue mit Eingang jetzt.</summary>
    Private Function statistikzeile(b As JObject, satz As JObject, passt As Func(Of JObject, Boolean)) As JObject
        Dim nummer As String = feld(satz, "person_number"), mitglied As String = feld(satz, "member")
        Dim zeile As JObject = liste("statistik").Cast(Of JObject).LastOrDefault(Function(z) CStr(z("username")) = CStr(b("username")) AndAlso
            CStr(z("person_number")) = nummer AndAlso CStr(z("member")) = mitglied AndAlso passt(z))
        If zeile Is Nothing Then
            zeile = New JObject From {{"username", b("username")}, {"person_number", nummer}, {"member", mitglied}, {"person_state", ""},
                {"person_error", ""}, {"input_date", jetzt()}, {"output_date", ""}, {"deleted_date", ""}}
            liste("statistik").Add(zeile)
        End If
        Return zeile
    End Function

    Private Function neuerSchluessel() As String
        Return Guid.NewGuid.ToString("N")
    End Function

    Private Function jetzt() As String
        Return Date.Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    Private Sub speichern()
        File.WriteAllText(zustandsdatei, zustand.ToString)
    End Sub

    Private Function koerper(ctx As HttpListenerContext) As String
        Using leser As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
            Return leser.ReadToEnd
        End Using
    End Function

    Private Sub datei(ctx As HttpListenerContext)
        Dim pfad As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dateien",
            Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath.TrimStart("/"c)).Replace("/"c, Path.DirectorySeparatorChar))
        If ctx.Request.HttpMethod <> "GET" OrElse Not File.Exists(pfad) Then Throw New DienstFehler(404, "Datei nicht gefunden!")
        senden(ctx, 200, File.ReadAllBytes(pfad), "application/octet-stream")
    End Sub

    Private Sub antworten(ctx As HttpListenerContext, status As Integer, antwort As JToken)
        senden(ctx, status, Encoding.UTF8.GetBytes(antwort.ToString(Formatting.None)), "application/json; charset=utf-8")
    End Sub

    Private Sub senden(ctx As HttpListenerContext, status As Integer, inhalt As Byte(), art As String)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = art
        ctx.Response.ContentLength64 = inhalt.Length
        ctx.Response.OutputStream.Write(inhalt, 0, inhalt.Length)
        ctx.Response.Close()
    End Sub

End Module

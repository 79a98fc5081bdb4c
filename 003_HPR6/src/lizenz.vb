Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Lizenzschlüssel der HPR-Programme (in 001 und 002 als Link eingebunden).
''' Ein Schlüssel besteht aus Feldern, durch "-" getrennt, Groß-/Kleinschreibung egal:
'''   produkt-kunde-anzahl-ablauf-demo-eigenschaften-signatur
''' produkt: PR65, PR50, PR55 oder HPRB; kunde: Kundenkürzel; anzahl: Anzahl der Benutzer;
''' ablauf: JJJJMMTT oder 0 (unbefristet); demo: 1 oder 0; eigenschaften: 32 Zeichen 0/1, das
''' n-te Zeichen ist Eigenschaft n; signatur: RSA-SHA256 (PKCS#1, 2048 Bit) des Texts vor dem letzten "-"
''' in Kleinbuchstaben, hexadezimal. Gültig ist nur, was mit dem öffentlichen Schlüssel des
''' Herstellers unten prüft. Der Rückfallschlüssel aus General.licenceString ist eine Demolizenz
''' ohne Eigenschaften.
''' </summary>
Friend Class lizenz

    Private Const herstellerSchluessel As String =
        "<RSAKeyValue><Modulus>4nng3sv3lkFhTZqXYrhdxv43JIgVpoLwLQSRTlWUoLTIrScic0gqA8RMrFmG7AUPBSPcvHR8GOPu54pbPinDvFhlEs9h0gCh06yjJAIqdZTQ978aDtrB6/3ViIR0TaVyFu/0MarQX7mGVSqo1TrG9zDUrdsMdiQxyBEce9I1So/cbchefoYvv8E8vkWzxsY5y26KlV+Pf/jmrJJ7AykLlu+Y5zxQ6GHFU4l2gY2VvqX48UuXIYNQgXDLy5hcrafU5uTz+O2yvPn3+KQnoFm/MZFpRrlaCzOp9reJUNrAdeoUxM43WwcS0BIATpQGNqvYN9/uIc3LwQLsiHYzXx9CfQ==</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    ' Rückfallschlüssel von General.licenceString (003 und 001, 002)
    Private Shared ReadOnly demoSchluessel() As String = {"demoppluf9n6pgwmzrgmk", "<demo-licence-key>"}

    Friend Licencestring As String
    Friend ProductID As String = ""
    Friend customer As String = ""
    Friend NoOfLicences As Integer
    Private ablauf As Date = Date.MinValue
    Private demo As Boolean
    Private eigenschaften As String = ""
    Private gueltig As Boolean

    ''' <summary>
    ''' Zerlegt und prüft den Schlüssel. Was nicht zerlegt oder nicht geprüft werden kann, lässt
    ''' eine ungültige Lizenz zurück: kein Produkt, kein Kunde, keine Eigenschaft, abgelaufen.
    ''' </summary>
    Friend Sub extract_lizinfo(ByVal key As String)
        Licencestring = key
        ProductID = ""
        customer = ""
        NoOfLicences = 0
        ablauf = Date.MinValue
        demo = False
        eigenschaften = ""
        gueltig = False

        Dim s As String = (key & "").Trim.ToLower
        If Array.IndexOf(demoSchluessel, s) >= 0 Then
            ProductID = "PR65"
            NoOfLicences = 1
            ablauf = Date.MaxValue
            demo = True
            gueltig = True
            Exit Sub
        End If

        Dim teile() As String = s.Split("-"c)
        If teile.Length <> 7 OrElse teile(5).Length <> 32 OrElse teile(5).Trim("01".ToCharArray).Length > 0 _
            OrElse teile(6).Length <> 512 OrElse teile(1).Length = 0 Then Exit Sub
        Dim anzahl As Integer
        If Not Integer.TryParse(teile(2), anzahl) Then Exit Sub
        Dim bis As Date = Date.MaxValue
        If teile(3) <> "0" AndAlso Not Date.TryParseExact(teile(3), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, bis) Then Exit Sub
        If teile(4) <> "0" AndAlso teile(4) <> "1" Then Exit Sub

        Dim signatur(teile(6).Length \ 2 - 1) As Byte
        For i As Integer = 0 To signatur.Length - 1
            If Not Byte.TryParse(teile(6).Substring(2 * i, 2), Globalization.NumberStyles.HexNumber, Nothing, signatur(i)) Then Exit Sub
        Next
        Using rsa As New RSACryptoServiceProvider()
            rsa.FromXmlString(herstellerSchluessel)
            If Not rsa.VerifyData(Encoding.UTF8.GetBytes(s.Substring(0, s.LastIndexOf("-"c))), "SHA256", signatur) Then Exit Sub
        End Using

        ProductID = teile(0).ToUpper
        customer = teile(1)
        NoOfLicences = anzahl
        ablauf = bis
        demo = (teile(4) = "1")
        eigenschaften = teile(5)
        gueltig = True
    End Sub

    ''' <summary>
    ''' True, wenn der Schlüssel gültig ist und zum Produkt gehört. Ablauf prüft Expired.
    ''' Mit lizinfoUebernehmen bleiben die Angaben des Schlüssels in diesem Objekt.
    ''' </summary>
    Friend Function CheckLicence(ByVal key As String, ByVal productId As String, ByVal lizinfoUebernehmen As Boolean) As Boolean
        Dim l As lizenz = If(lizinfoUebernehmen, Me, New lizenz)
        l.extract_lizinfo(key)
        Return l.gueltig AndAlso String.Equals(l.ProductID, productId, StringComparison.OrdinalIgnoreCase)
    End Function

    Friend ReadOnly Property Expired As Boolean
        Get
            Return Not gueltig OrElse ablauf < Date.Today
        End Get
    End Property

    Friend Function isDemo() As Boolean
        Return gueltig AndAlso demo
    End Function

    Friend ReadOnly Property GetNoOfLicences As Integer
        Get
            Return NoOfLicences
        End Get
    End Property

    ''' <summary>Eigenschaft n (1 bis 32) der Lizenz.</summary>
    Friend Function PropertiesAsBool(ByVal n As Integer) As Boolean
        Return n >= 1 AndAlso n <= eigenschaften.Length AndAlso eigenschaften(n - 1) = "1"c
    End Function

End Class

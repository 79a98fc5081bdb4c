
''' <summary>
''' Loads subscription rows from the JET system database into a module-level list once, then answers
''' lookups by license string and AboType. getAbo calls loadTable, normalizes the license, returns a
''' made-up record for demo licenses and otherwise scans the cache. loadTable and getDate treat
''' values as either clear text or codedecode-encoded. init holds a one-time conversion that encodes
''' the license and type columns and raises the stored release to 93.
''' </summary>
Module modGekuendigteAbos
    ''' <summary>
    ''' Filled by loadTable on first use and never reset, so Abos rows written later in the session
    ''' are not seen by getAbo.
    ''' </summary>
    Private abos As List(Of Abo) = Nothing

    Private Sub init()
        Try
            Dim file As String = General.getProgramData & "\Daten\hpr5system.mdb"
            Dim provider As providerFactory.AdoNetProvider = providerFactory.AdoNetProvider.JET
            Dim login As New clsLogin("admin", HPRDB.hppw, "", file, provider, "", False, False)
            Dim conn As New clsConn
            conn.Provider = provider
            conn.SetConn(login.GetConnStr)
            conn.OpenConn()
            Dim ds As New clsMultiDS("SELECT * FROM Properties", "Properties", conn, False, Nothing, False)
            ' The conversion runs only while Release is 92 or lower; raising it to 93 keeps a
            ' second run from encoding the encoded values again.
            If ds.DataTable("Properties").Rows(0)("Release") <= 92 Then
                ds.Add("SELECT * FROM Abos", "Abos", False, Nothing, False)
                With ds.DataTable("Abos")
                    For i As Integer = 0 To .Rows.Count - 1
                        .Rows(i)("Lizenz") = codedecode.Encrypt("" & .Rows(i)("Lizenz"))
                        .Rows(i)("Typ") = codedecode.Encrypt("" & .Rows(i)("Typ"))
                    Next
                End With
                ds.DataTable("Properties").Rows(0)("Release") = 93
                ds.DataTable("Properties").Rows(0)("Bemerkung") = "Interna aktualisieren"
                ' Abos is saved before Properties, so if saving the rows throws, the release
                ' number stays unchanged.
                ds.Update("Abos")
                ds.Update("Properties")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function getAbo(ByVal type As AboType, Optional ByVal lizenz As String = "") As Abo
        loadTable()
        ' An omitted license falls back to the program's own license string; both branches trim
        ' and lowercase it, which makes the match below case-insensitive.
        If lizenz = "" Then
            lizenz = General.licenceString.Trim.ToLower
        Else
            lizenz = lizenz.Trim.ToLower
        End If
        Dim licC As New lizenz
        licC.Licencestring = lizenz
        licC.CheckLicence(lizenz, "PR65", True)
        ' Prüfung auf Demolizenz. Hier soll es immer ein Abo geben!
        If licC.isDemo Or lizenz.ToLower.Trim.StartsWith("hi") Then
            Dim demoAbo As New Abo
            demoAbo.Lizenz = lizenz
            demoAbo.Typ = type
            demoAbo.Beginn = DateTime.MinValue
            Return demoAbo
        End If
        ' Abo suchen
        For Each a As Abo In abos
            ' Abo.ToString returns the license, so a row matches when its trimmed lowercase
            ' license equals the argument and its Typ equals the requested type; the first match
            ' wins.
            If a.ToString.Trim.ToLower = lizenz And a.Typ = type Then
                Return a
            End If
        Next
        ' Falls kein Abo vorhanden ist nothing zurückgeben
        Return Nothing
    End Function

    Private Sub loadTable()
        If (abos Is Nothing And abos Is Nothing) Then
            Dim file As String = General.getProgramData & "\Daten\hpr5system.mdb"
            Dim provider As providerFactory.AdoNetProvider = providerFactory.AdoNetProvider.JET
            Dim login As New clsLogin("admin", HPRDB.hppw, "", file, provider, "", False, False)
            Dim conn As New clsConn
            conn.Provider = provider
            conn.SetConn(login.GetConnStr)
            conn.OpenConn()
            Dim ds As New clsMultiDS("SELECT * FROM Abos", "Abos", conn, False, Nothing, False)

            abos = New List(Of Abo)
            ' Tabelle durchlaufen und dann selektieren
            For Each dr As DataRow In ds.DataTable("Abos").Rows
                Dim tmp As New Abo
                Dim xTyp As String = "" & dr("Typ")
                ' A Typ that reads plainly "Bund" or "Land" marks a clear-text row; any other
                ' value is taken as encoded, and both license and Typ are decoded.
                If xTyp.Trim = "Bund" Or xTyp.Trim = "Land" Then
                    tmp.Lizenz = "" & dr("Lizenz")
                Else
                    tmp.Lizenz = codedecode.Decrypt("" & dr("Lizenz"))
                    xTyp = codedecode.Decrypt("" & xTyp.Trim)
                End If
                tmp.Beginn = getDate("" & dr("BeginnAm"))
                tmp.Ende = getDate("" & dr("EndeAm"))
                ' Every decoded Typ other than "Bund" after trimming becomes Land, including empty
                ' ones.
                If xTyp.Trim = "Bund" Then
                    tmp.Typ = AboType.Bund
                Else
                    tmp.Typ = AboType.Land
                End If
                abos.Add(tmp)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns DateTime.MinValue for empty input, for any exception, and for text that cannot be
    ''' read as dd.MM.yyyy even after decoding.
    ''' </summary>
    Private Function getDate(ByVal dt As String) As Date
        Try
            dt = "" & dt
            If dt = "" Then
                Return DateTime.MinValue
            End If
            Dim d As Date = QUALELIO.Utils.Converter.ToDate(dt, "dd.MM.yyyy", Nothing).GetValueOrDefault(Date.MinValue)
            ' A MinValue result means the clear-text parse failed, so the string is decoded and
            ' parsed a second time.
            If d = DateTime.MinValue Then
                dt = codedecode.Decrypt(dt)
                Return QUALELIO.Utils.Converter.ToDate(dt, "dd.MM.yyyy", Nothing).GetValueOrDefault(Date.MinValue)
            End If
            Return d
        Catch ex As Exception
            Return DateTime.MinValue
        End Try
    End Function

  
    Public Enum AboType
        Bund
        Land
    End Enum

    Public Class Abo
        Private strLizenz As String
        Private beginnAm As DateTime
        Private endeAm As DateTime
        Private enTyp As AboType
        Public Property Typ() As AboType
            Get
                Return enTyp
            End Get
            Set(value As AboType)
                enTyp = value
            End Set
        End Property
        Public Property Lizenz() As String
            Get
                Return strLizenz
            End Get
            Set(value As String)
                strLizenz = value
            End Set
        End Property
        Public Property Beginn() As DateTime
            Get
                Return beginnAm
            End Get
            Set(value As DateTime)
                beginnAm = value
            End Set
        End Property
        Public Property Ende() As DateTime
            Get
                Return endeAm
            End Get
            Set(value As DateTime)
                endeAm = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return strLizenz
        End Function

    End Class

End Module

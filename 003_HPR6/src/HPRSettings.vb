Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

''' <summary>
''' HPRSettings
''' </summary>
Friend Module HPRSettings

    ''' <summary>
    ''' Cache behind datenBankKennWort. Nothing means the value has not been loaded yet. After the
    ''' first read it holds the stored value, or an empty string if the read found none or failed.
    ''' </summary>
    Friend privDatenBankKennWort As String
    ''' <summary>
    ''' The getter looks under the versioned registry key first, then under the unversioned key, and
    ''' finally falls back to a fixed default name. The setter writes only the versioned key, so a
    ''' value stored there hides the unversioned one from then on.
    ''' </summary>
    Friend Property registrierterBenutzerName() As String
        Get
            Dim rn As String = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application", "Benutzer")

            ' An empty value is treated like a missing value, so the older unversioned key is
            ' consulted.
            If rn Is Nothing OrElse rn = "" Then
                rn = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung\Application", "Benutzer")
            End If

            ' Appending "" turns Nothing into an empty string, so both a missing value and an
            ' empty value lead to the default.
            If rn & "" = "" Then
                Return "QUALELIO Information GmbH"
            Else
                Return rn & ""
            End If
        End Get
        Set(value As String)
            setRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application", "Benutzer", value)
        End Set


    End Property
    ''' <summary>
    ''' Uses the same versioned-then-unversioned lookup as registrierterBenutzerName but has no
    ''' default. It returns "" when neither key holds a value.
    ''' </summary>
    Friend Property firma() As String
        Get
            Dim rn As String = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application", "Firma")

            If rn Is Nothing OrElse rn = "" Then
                rn = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung\Application", "Firma")
            End If
            Return rn & ""
        End Get
        Set(value As String)
            setRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application", "Firma", value)
        End Set
    End Property
    ''' <summary>
    ''' Changes the password of the user from angemeldeterBenutzer, but only if the old password
    ''' matches a ktab row for that user. Returns True after the row is written back. Returns False
    ''' on empty input, on no match, or on any exception, which is also shown in a message box.
    ''' </summary>
    Friend Function setBenutzerKennwort(ByVal neuesKennWort As String, ByVal altesKennWort As String) As Boolean
        Dim dr As DataRow
        Dim dt As DataTable
        Dim ds As clsMultiDS

        Try
            ' Or does not short-circuit. A Nothing argument throws on .Length and ends up in the
            ' Catch branch, which still returns False.
            If neuesKennWort.Length = 0 Or altesKennWort.Length = 0 Then
                Return False
            End If
            ' Single quotes in the name and password are doubled so they stay inside the SQL
            ' string literals.
            ds = New clsMultiDS("Select * from ktab where kn='" & Replace(angemeldeterBenutzer, "'", "''") & "' and kk='" & Replace(altesKennWort, "'", "''") & "'", "ktab", GlobalVars.hpr5Conn, False, Nothing, False)
            dt = ds.DataTable("ktab")
            If dt.Rows.Count = 0 Then
                Return False
            Else
                dr = dt.Rows(0)
                ' Only the first matching row is changed. ds.Update then writes that change back
                ' to ktab.
                dr("kk") = neuesKennWort
                ds.Update("ktab")
                Return True
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 164: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' A name stored in My.Settings wins. When it is empty, the registered user name is used, so
    ''' this never returns Nothing.
    ''' </summary>
    Friend Property angemeldeterBenutzer() As String
        Get
            Dim myUsername As String = My.Settings.AngemeldeterBenutzer & ""
            If myUsername.Length = 0 Then
                myUsername = registrierterBenutzerName
            End If
            Return myUsername
        End Get

        Set(value As String)
            My.Settings.AngemeldeterBenutzer = value
        End Set
    End Property

    ''' <summary>
    ''' True when at least one ktab row has exactly this name and password. Empty input, no match or
    ''' an exception (shown in a message box) all give False.
    ''' </summary>
    Friend Function isBenutzerKennwortOK(ByVal benutzerName As String, ByVal kennWort As String) As Boolean
        Dim dt As DataTable
        Dim ds As clsMultiDS
        Try
            If benutzerName.Length = 0 Or kennWort.Length = 0 Then
                Return False
            End If
            ds = New clsMultiDS("Select * from ktab where kn='" & Replace(benutzerName, "'", "''") & "' and kk='" & Replace(kennWort, "'", "''") & "'", "ktab", GlobalVars.hpr5Conn, False, Nothing, False)
            dt = ds.DataTable("ktab")
            If dt.Rows.Count > 0 Then
                Return True
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 188: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        Return False

    End Function


    Friend Sub setAktVorlage(ByVal vorlage As String)
        setSysPar(codeAktVorlage60, vorlage)
    End Sub

    ''' <summary>
    ''' Falls back to "HGB Teilwertverfahren" when no system parameter is stored under
    ''' codeAktVorlage60.
    ''' </summary>
    Friend Function getAktVorlage() As String
        Return getSysPar(codeAktVorlage60, "HGB Teilwertverfahren")
    End Function

    ''' <summary>
    ''' Each of these flags starts as True, and no method in this module assigns any of them.
    ''' </summary>
    Friend berechtigungSpeichern As Boolean = True _
        , berechtigungEakteSpeichern As Boolean = True _
        , berechtigungPersonenMove As Boolean = True _
        , berechtigungDelete As Boolean = True _
        , berechtigungNeu As Boolean = True _
        , berechtigungBerechnung As Boolean = True _
        , berechtigungSperrungDelete As Boolean = True _
        , berechtigungEigenesKWaendern As Boolean = True _
        , berechtigungDatenbankKW As Boolean = True _
        , berechtigungBV As Boolean = True _
        , berechtigungBHTAendern As Boolean = True _
        , berechtigungParamEakte As Boolean = True _
        , berechtigungEakteSehen As Boolean = True _
        , berechtigungLizenz As Boolean = True _
        , berechtigungDBPflege As Boolean = True _
        , berechtigungRG As Boolean = True _
        , berechtigungGuta As Boolean = True _
        , berechtigungImpExp As Boolean = True _
        , berechtigungUniSS As Boolean = True

    Friend berIESave As Boolean = True _
        , berIEDelete As Boolean = True _
        , berIEImport As Boolean = True _
        , berIEExport As Boolean = True

    Friend berechtigungBestandOpen As Boolean = True _
        , berechtigungRichttafeln As Boolean = True _
        , berechtigungDrucken As Boolean = True _
        , berechtigungBestandsEntwicklung As Boolean = True _
        , berechtigungOptionen As Boolean = True _
        , berechtigungBestandBerechnen As Boolean = True _
        , berechtigungMandantBerechnen As Boolean = True

    ''' <summary>
    ''' Set by readBenutzerBerechtigungen and read by setBerechtigung to choose a single role. They
    ''' start as True, so setBerechtigung picks the highest role available under the client flags
    ''' until a read narrows them.
    ''' </summary>
    Private berechtigungAdmin As Boolean = True _
        , berechtigungVerwalten As Boolean = True _
        , berechtigungRechnen As Boolean = True

    ''' <summary>
    ''' Assigned only on the non-Access path of readBenutzerBerechtigungen.
    ''' </summary>
    Friend berechtigungSQLServerDBCreator As Boolean = False
    Friend Const openSystemMDB As Boolean = True
    Friend Const codeAktVorlage60 = "aktVorlage60"

    ''' <summary>
    ''' Fills the three private flags from the database and then calls setBerechtigung. On Access it
    ''' reads the columns of the user's ktab row. On any other server it takes rights from SQL
    ''' Server role membership instead, ignoring both arguments. It returns True on success and
    ''' False otherwise. In every case the Finally block closes the shared connection if it is open.
    ''' </summary>
    Friend Function readBenutzerBerechtigungen(ByVal benutzerName As String, ByVal kennWort As String) As Boolean
        Dim dt As DataTable
        Dim dr As DataRow

        readBenutzerBerechtigungen = False
        Try
            ' On this path the flags are first reset to True. An early return for empty input or
            ' no matching row therefore leaves them True and skips setBerechtigung.
            If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                berechtigungAdmin = True
                berechtigungRechnen = True
                berechtigungVerwalten = True
                If benutzerName.Length = 0 Or kennWort.Length = 0 Then
                    Return False
                End If
                Dim ds As clsMultiDS = New clsMultiDS("Select * from ktab where kn='" & Replace(benutzerName, "'", "''") & "' and kk='" & Replace(kennWort, "'", "''") & "'", "ktab", GlobalVars.hpr5Conn, False, Nothing, False)
                dt = ds.DataTable("ktab")
                If dt.Rows.Count > 0 Then

                    dr = dt.Rows(0)
                    ' Admin needs the row's admin column. When glob_ErfassungsClient is set, it
                    ' additionally needs glob_BerechnungsAutomatisierung and an AUTOVersion system
                    ' parameter other than "Erfassungs-Client". For example, an admin row on such
                    ' a client without automation yields False.
                    berechtigungAdmin = dr("admin") And (Not GlobalVars.glob_ErfassungsClient Or (GlobalVars.glob_ErfassungsClient And glob_BerechnungsAutomatisierung And Not sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client"))
                    berechtigungRechnen = dr("rechnen") And (Not GlobalVars.glob_ErfassungsClient Or (GlobalVars.glob_ErfassungsClient And glob_BerechnungsAutomatisierung And Not sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client"))
                    ' Any of the three columns grants administering, except when glob_Revision is
                    ' set.
                    berechtigungVerwalten = (dr("verwaltung") Or dr("rechnen") Or dr("admin")) And Not GlobalVars.glob_Revision
                Else
                    Return False
                End If
            Else
                ' Everything starts as False here, so only a matching role grants rights.
                berechtigungAdmin = False
                berechtigungRechnen = False
                berechtigungVerwalten = False
                berechtigungSQLServerDBCreator = False

                Dim li As Object

                ' The roles are checked from strongest to weakest, and the first one the login
                ' holds decides. sysadmin and db_owner grant everything, db_datawriter grants
                ' administering and calculating, and db_datareader grants nothing.
                li = GlobalVars.hpr5Conn.CallSQL("select IS_SRVROLEMEMBER ('sysadmin')", True, True)
                If li = 1 Then
                    berechtigungAdmin = True
                    berechtigungSQLServerDBCreator = True
                    berechtigungVerwalten = True
                    berechtigungRechnen = True
                Else
                    li = GlobalVars.hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_owner')", True, True)
                    If li = 1 Then
                        berechtigungAdmin = True
                        berechtigungSQLServerDBCreator = True
                        berechtigungVerwalten = True
                        berechtigungRechnen = True
                    Else
                        li = GlobalVars.hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datawriter')", True, True)
                        If li = 1 Then
                            berechtigungVerwalten = True
                            berechtigungRechnen = True
                        Else
                            li = GlobalVars.hpr5Conn.CallSQL("select IS_ROLEMEMBER ('db_datareader')", True, True)
                            If li = 1 Then
                                ' A pure reader keeps all three flags False. It still continues to
                                ' setBerechtigung and returns True.
                                readBenutzerBerechtigungen = True
                            Else
                                ' With no role at all, the role is still applied, which yields
                                ' revision unless glob_ErfassungsClient selects verwalter, and the
                                ' method reports failure.
                                setBerechtigung()
                                Return False
                            End If
                        End If
                    End If
                End If

                ' The dbcreator server role is checked only for logins that may administer but did
                ' not already get creator rights from sysadmin or db_owner.
                If Not berechtigungSQLServerDBCreator And berechtigungVerwalten Then
                    li = GlobalVars.hpr5Conn.CallSQL("select IS_SRVROLEMEMBER ('dbcreator')", True, True)
                    If li = 0 Then
                        berechtigungSQLServerDBCreator = False
                    Else
                        berechtigungSQLServerDBCreator = berechtigungVerwalten
                    End If
                End If
            End If
            setBerechtigung()
            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 330: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        Finally
            ' This runs after every return inside the Try as well, so the connection is closed
            ' even on the early exits.
            If GlobalVars.hpr5Conn.isClosed = False Then
                GlobalVars.hpr5Conn.CloseConn()
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Maps the flags to exactly one role, in the order admin, berechner, verwalter, revision.
    ''' glob_Revision forces revision. For example, with glob_ErfassungsClient set and no
    ''' automation, the first two branches fail and verwalter is chosen even when all flags are
    ''' False.
    ''' </summary>
    Friend Sub setBerechtigung()
        If berechtigungAdmin And (Not GlobalVars.glob_ErfassungsClient Or (GlobalVars.glob_ErfassungsClient And glob_BerechnungsAutomatisierung And Not sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client")) And Not GlobalVars.glob_Revision Then
            bausteinBerechtigung("admin")
        ElseIf berechtigungRechnen And (Not GlobalVars.glob_ErfassungsClient Or (GlobalVars.glob_ErfassungsClient And glob_BerechnungsAutomatisierung And Not sysparFNC.getSysPar("AUTOVersion", "") = "Erfassungs-Client")) And Not GlobalVars.glob_Revision Then
            bausteinBerechtigung("berechner")
        ElseIf (berechtigungVerwalten Or GlobalVars.glob_ErfassungsClient) And Not GlobalVars.glob_Revision Then
            bausteinBerechtigung("verwalter")
        Else
            bausteinBerechtigung("revision")
        End If

    End Sub

    ''' <summary>
    ''' Only meaningful for Access databases; a missing connection or any other server type gives
    ''' False. With no rows it returns False, with more than one row True. A single row counts as
    ''' active unless its kn is null or "hpruniv". An exception is shown and answered with True.
    ''' </summary>
    Friend Function isBenutzerKennwortAktiv() As Boolean
        Static kennwortAktivGeprueft As Boolean = False
        Static kennwortAktiv As Boolean
        Dim dr As DataRow
        Dim dt As DataTable
        Dim ds As clsMultiDS

        If GlobalVars.hpr5Conn Is Nothing Then Return False
        If GlobalVars.hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then Return False
        Try
            ds = New clsMultiDS("Select * from ktab ", "ktab", GlobalVars.hpr5Conn, False, Nothing, True)
            dt = ds.DataTable("ktab")
            If dt.Rows.Count = 0 Then
                kennwortAktiv = False
                Return False
            End If
            If dt.Rows.Count > 1 Then
                kennwortAktiv = True
                Return True
            End If
            dr = dt.Rows(0)
            If IsDBNull(dr("kn")) Then
                kennwortAktiv = False
                Return False
            End If
            If dr("kn").ToString = "hpruniv" Then
                kennwortAktiv = False
                Return False
            End If
            kennwortAktiv = True
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, 48, "HPR Pensionsrückstellung")
            Return True
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The getter loads kk from the single "hpruniv" row of ktab once and then serves it from
    ''' privDatenBankKennWort. It returns Nothing only when there is no connection.
    ''' </summary>
    Friend Property datenBankKennWort() As String
        Get
            If GlobalVars.hpr5Conn Is Nothing Then Return Nothing
            If privDatenBankKennWort Is Nothing Then
                Dim ds As clsMultiDS
                ' The cache is set to "" before the query, so a failed read or a missing row is
                ' also cached and not retried on later calls.
                privDatenBankKennWort = ""
                Try
                    ds = New clsMultiDS("Select * from ktab where kn='hpruniv'", "ktab", GlobalVars.hpr5Conn, False, Nothing, True)

                    Dim dt As DataTable = ds.DataTable("ktab")

                    ' Zero rows or more than one "hpruniv" row leave the empty string in place.
                    If dt.Rows.Count = 1 Then
                        Dim dr As DataRow = dt.Rows(0)
                        privDatenBankKennWort = dr("kk")
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, 48, "HPR Pensionsrückstellung")
                End Try
            End If
            Return privDatenBankKennWort
        End Get
        Set(value As String)
            If GlobalVars.hpr5Conn Is Nothing Then Return
            Try
                Dim dr As DataRow
                Dim dt As DataTable
                Dim ds As clsMultiDS

                ' Updates the kk of the existing "hpruniv" row, or inserts that row when it is
                ' missing. The cache is refreshed only after ds.Update succeeds, so a failure
                ' shown in the message box leaves the old cached value.
                ds = New clsMultiDS("Select * from ktab where kn='hpruniv'", "ktab", GlobalVars.hpr5Conn, False, Nothing, False)
                dt = ds.DataTable("ktab")

                If dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    dr("kk") = value
                Else
                    dr = dt.NewRow
                    dr("kn") = "hpruniv"
                    dr("kk") = value
                    dt.Rows.Add(dr)
                End If
                ds.Update("ktab")
                privDatenBankKennWort = value
            Catch ex As Exception
                MsgBox(ex.Message, 48, "HPR Pensionsrückstellung")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Adds the character codes of licenceString at positions 1, 3, …, 17 into h and at positions
    ''' 2, 4, …, 18 into hl. Positions past the end count as 0, and characters after the 18th are
    ''' ignored. It then swaps the two digit pairs of h*8+hl.
    ''' </summary>
    Friend Function pin() As Integer
        Dim h As Integer = 0
        Dim hl As Integer = 0

        For hk = 1 To 9
            Dim intVer As Integer
            intVer = hk * 2 - 1
            If intVer > General.licenceString.Length Then
                h = h + 0
            Else
                h = h + Asc(Mid(General.licenceString, intVer, 1))
            End If
            intVer = intVer + 1
            If intVer > General.licenceString.Length Then
                hl = hl + 0
            Else
                hl = hl + Asc(Mid(General.licenceString, intVer, 1))
            End If
        Next
        Dim hs As String, stm As String
        ' For example, h=500 and hl=520 give 4520, which is formatted as "4520". The swap yields
        ' "20"+"45", so the result is 2045. A five-digit value such as 12345 becomes "34"+"12",
        ' giving 3412, and its fifth digit is dropped.
        hs = Format((h * 8 + hl), "0000")
        stm = Mid(hs, 3, 2) + Mid(hs, 1, 2)
        Return CInt(stm)
    End Function

    ''' <summary>
    ''' Builds "name,width" entries ordered by display position and joins them with ";". For
    ''' example, a column A (width 100, display index 1) and a column B (width 50, display index 0)
    ''' give "B,50;A,100".
    ''' </summary>
    Friend Function getListViewCols(ByVal lst As ListView) As String

        If lst.Columns.Count = 0 Then Return ""
        Dim ch As ColumnHeader
        Dim lsl(lst.Columns.Count - 1) As String
        For Each ch In lst.Columns
            lsl(ch.DisplayIndex) = lsl(ch.DisplayIndex) & ch.Name
            lsl(ch.DisplayIndex) = lsl(ch.DisplayIndex) & "," & ch.Width
        Next
        Return Join(lsl, ";")
    End Function
    ''' <summary>
    ''' Drops one leading ";" and replaces each non-overlapping ";;" pair with ";". Results of at
    ''' most one character are not saved. Only the three listed ListView names are stored, and
    ''' "grdEakte" goes into lstEakte.
    ''' </summary>
    Friend Sub saveListViewsSettings(ByVal lst As ListView, ByVal settingString As String)
        If settingString.StartsWith(";") Then settingString = settingString.Substring(1)
        settingString = settingString.Replace(";;", ";").Trim

        If settingString.Length <= 1 Then Return
        Select Case lst.Name
            Case "lstMandanten"
                My.Settings.lstMandanten = settingString
            Case "lstPersonen"
                My.Settings.lstPersonen = settingString
            Case "grdEakte"
                My.Settings.lstEakte = settingString
        End Select

    End Sub
    ''' <summary>
    ''' Returns the stored layout for lstMandanten or lstPersonen, or a built-in "name,width;…"
    ''' default when that setting is blank. Any other name returns an empty string.
    ''' </summary>
    Friend Function getListViewSetting(ByVal listView As String) As String
        getListViewSetting = ""
        Select Case listView
            Case "lstMandanten"
                getListViewSetting = My.Settings.lstMandanten
                If getListViewSetting.Trim = "" Then getListViewSetting = "Mitglied,134;MandantName,138;MandantStraße,141;MandantPLZ,135;MandantOrt,220"
            Case "lstPersonen"
                getListViewSetting = My.Settings.lstPersonen
                If getListViewSetting.Trim = "" Then getListViewSetting = "PersNr,86;Name,170;Personengruppe,145;Bemerkungen,145;Status,46;Datum,130;Fehlertext,62"
            Case Else
                getListViewSetting = ""
        End Select

    End Function

    ''' <summary>
    ''' Returns "Bund" whenever glob_beamt is False. Otherwise a name that begins with
    ''' PrConst.bundesLand(13) followed by a space is cut down to PrConst.bundesLand(13), and any
    ''' other name is returned unchanged.
    ''' </summary>
    Friend Function korrigiereSachsen(ByVal locbundesland As String) As String
        If glob_beamt = False Then Return "Bund"

        If locbundesland.StartsWith(PrConst.bundesLand(13) & " ") Then Return PrConst.bundesLand(13)

        Return locbundesland
    End Function

End Module

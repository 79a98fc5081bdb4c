' Holds the application's process-wide state (database connections, licence feature flags,
' registry key names) in one shared module. init registers a file-extension-to-provider map,
' locates the program data folder, opens two Access connections through clsLogin with hppw, and
' probes for the 32-bit Jet OLE DB driver to set is64Bit. The licence text comes from the registry
' through licenceString, and readLicenceProperties decodes it through lizenz into the glob_ flags.
' ausbauStufe runs first inside it because several later flags depend on glob_beamt and
' glob_standard. getProvider only works after init has filled the provider collection.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports FastReport
Imports FastReportViewer.providerFactory
Imports Microsoft.Win32
Imports System.IO
Public Module General
#Region "Globale Variable"
    Friend sqlAuthMode As String
    Friend is64Bit As Boolean
    ''' <summary>
    ''' Full path of the hprhn database, set by init; typed Object and initialised to an empty
    ''' string until then.
    ''' </summary>
    Friend DATA_MDB_RTN As Object = ""
    ''' <summary>
    ''' Full path of the hpr5db2 database, set by init and used both for the clsLogin call and for
    ''' provider lookup.
    ''' </summary>
    Friend DATA_MDB_RT As Object = ""
    ''' <summary>
    ''' Connection to the hpr5db2 database; it is Nothing until init has run without failing before
    ''' this assignment.
    ''' </summary>
    Friend hpr5db2conn As clsConn
    Friend hpr5SystemConn As clsConn
    Friend hpr5conn As clsConn

    Friend Const ZV As Boolean = False

    Friend crx_lib As String
    Friend globRT2005G As Boolean
    Friend globRT2018G As Boolean
    Friend globRT98Tafel As Boolean
    Friend quotBarwertverfahren As Boolean
    Friend customer As String
    Friend tzvariante As Integer = 2
    Friend glob_BV As Boolean

    ''' <summary>
    ''' VB Collection whose keys are file extensions without the dot and whose items are
    ''' AdoNetProvider values; getProvider reads it, and VB Collection keys compare
    ''' case-insensitively.
    ''' </summary>
    Friend provider As New Collection
    Friend isDemoLizenz As Boolean = False
    Friend stufe As String = ""
    Friend licensString As String = ""
    Friend noOfLicences As Integer = 0
    Friend glob_beih As Boolean = False
    Friend glob_atz As Boolean = False
    Friend glob_Kostenaufteilung As Boolean = False
    Friend glob_bestandsHochrechnung As Boolean = False
    Friend glob_haslandesabo As Boolean = False
    Friend glob_Jubilaeum As Boolean = False
    Friend glob_JubilaeumAb As Boolean = False
    Friend glob_KEINE_Besoldung As Boolean = False
    Friend glob_ErfassungsClient As Boolean = False 'Nur Daten erfassen
    Friend glob_NurAtz As Boolean = False
    Friend interimNurATZ As Boolean = False
    Friend glob_NurJubi As Boolean = False
    Friend glob_7jahreZins As Boolean = False
    Friend glob_Revision As Boolean = False
    Friend glob_prognose As Boolean = False
    Friend glob_Planungsbaustein As Boolean = False
    Friend glob_AltersVerschiebung As Boolean = False
    Friend glob_RTModify As Boolean = False
    Friend glob_SQLSERVER As Boolean = False
    Friend glob_zinsvektor As Boolean = False
    Friend glob_DAV2004R As Boolean = False
    Friend glob_ZeitRente As Boolean = False
    Friend TORLALINVersion As Boolean = False
    Friend LANNERENVersion As Boolean = False

    ''' <summary>
    ''' Numbering of storage back ends: 0 for Access and 1 or 2 for the two SQL Server variants.
    ''' </summary>
    Friend Enum serverTyp
        ACCESS = 0
        SQLServer9 = 1
        SQLServer10 = 2
    End Enum

    ''' <summary>
    ''' Registry value name under which the licence text is stored in each of the subkeys below.
    ''' </summary>
    Friend hprregkey As String = "Lizenz"
    Friend isDebugMode As Boolean = False
    ' Konstanten für die Registry
    Friend Const currentUserSubKey As String = "Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application"
    ''' <summary>
    ''' Relative to HKEY_USERS, so this points at the default profile rather than at the current
    ''' user.
    ''' </summary>
    Friend Const allUserSubKey As String = ".DEFAULT\Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application"
    Friend Const allLocalMachineKey As String = "Software\Qualelio Information GmbH\Pensionsrückstellung\Application"
    Friend Const currentUserSubKeyBaustein As String = "Software\Qualelio Information GmbH\HPR5Export\Application"
    Friend Const allUserSubKeyBaustein As String = ".DEFAULT\Software\Qualelio Information GmbH\HPR5Export\Application"
    Friend Const allLocalMachineKeyBaustein As String = "Software\Qualelio Information GmbH\HPR5Export\Application"
    Friend option_gutachten As Boolean
    Friend option_eakte As Boolean

    ' Konstanten für die Registry
    Friend Const OPT_ANZ_TEILWERTZAHLEN As String = "AnzTeilwertZeilen"
    Friend Const OPT_BESCHRIFTUNG_ZUSATZ_1 As String = "BeschriftungZusatz1"
    Friend Const OPT_BESCHRIFTUNG_ZUSATZ_2 As String = "BeschriftungZusatz2"
    Friend Const OPT_PERS_SORT As String = "PersSort"
    Friend Const OPT_BESCHRIFTUNG_MANDANT As String = "BeschriftungMandant"
    Friend Const OPT_UPDATE_ON_START As String = "searchUpdatesOnStart"
    Friend Const OPT_SQL_SERVER_DATASET As String = "SQLServerDataset"
    Friend Const OPT_ANSICHT_JE_DB As String = "AnsichtJeDB"
    Friend Const OPT_GUTA_DRUCKER As String = "GutaDrucker"
    Friend Const OPT_GUTA_REPORT As String = "GutaReport"
    Friend Const OPT_GUTA_DRUCKEN As String = "GUTADrucken"
    Friend Const OPT_GUTA_DUPLEX As String = "GUTADuplex"

    Friend glob_beamt As Boolean
    Friend glob_standard As Boolean
    Friend glob_break As Boolean = True
    Friend isEntwUmgebung As Boolean = False

    'HPR 5.2.913 Abo gekündigt
    Friend glob_abogekuendigt As Boolean = False
    'HPR 5.2.909 aktueller Berechnungsstichtag bei Änderung 31.12.
    'evtl. Änderung des Berechnungsstichtag aus TELVONIX wird festgehalten
    Friend rgBerechnungsstichtag As DateTime = Nothing
    Friend header As String = "FastReportViewer"
    Friend BVKVersion As Boolean = False

    ''' <summary>
    ''' Compares two dates field by field down to whole seconds; milliseconds, ticks and
    ''' DateTimeKind are ignored, so 10:00:05.100 and 10:00:05.900 on the same day count as equal.
    ''' </summary>
    Public Function DateTimeEquals(ByVal source As Date, ByVal target As Date) As Boolean
        If source.Year = target.Year AndAlso
            source.Month = target.Month AndAlso
            source.Day = target.Day AndAlso
            source.Hour = target.Hour AndAlso
            source.Minute = target.Minute AndAlso
            source.Second = target.Second Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Must run before getProvider or the connection fields are used. Any exception anywhere in the
    ''' outer Try, not only from the Jet probe, ends the method and sets is64Bit to True.
    ''' </summary>
    Public Sub init()
        'Neue Initalisierung
        Try
            ' Collection.Add throws on a duplicate key, so the three mappings are registered only
            ' once even if init runs again.
            If Not provider.Contains("mdb") Then
                provider.Add(providerFactory.AdoNetProvider.JET, "mdb", Nothing, Nothing)
                provider.Add(providerFactory.AdoNetProvider.JET, "hpr", Nothing, Nothing)
                provider.Add(providerFactory.AdoNetProvider.OLEDB, "accdb", Nothing, Nothing)
            End If
            ' getProgramData runs here before isEntwUmgebung is assigned further down, so this
            ' call uses whatever value that flag already had.
            Dim progData As String = General.getProgramData()
            'in den folgenden Dateipfaden stecken die Daten der Datenbanken
            Dim dataBaseNameN As String = "hprhn"
            Dim dataBaseNameRT As String = "hpr5db2"
            ' Example: with a data folder of C:\Data\6.5 this gives C:\Data\6.5\Daten\hprhn.accdb.
            DATA_MDB_RTN = progData & "\Daten\" & dataBaseNameN & ".accdb"
            DATA_MDB_RT = progData & "\Daten\" & dataBaseNameRT & ".accdb"
            Dim systemDBName As String
            ' The .accdb system database is preferred; the .mdb name is used without checking that
            ' it exists, and getProvider then maps it to JET.
            If System.IO.File.Exists(progData & "\Daten\" & "hpr5System" & ".accdb") Then
                systemDBName = progData & "\Daten\hpr5System.accdb"
            Else
                systemDBName = progData & "\Daten\hpr5System.mdb"
            End If
            'Connection zu hprRT initialisieren
            Dim hprdblogin As New clsLogin("admin", hppw, "", DATA_MDB_RT, getProvider(DATA_MDB_RT), "", False, False)
            ' Each connection takes its provider from the file extension and its connection string
            ' from the same clsLogin object that created it.
            hpr5db2conn = hprdblogin.GetConn
            hpr5db2conn.Provider = getProvider(DATA_MDB_RT)
            hpr5db2conn.SetConn(hprdblogin.GetConnStr)
            'Connection zu hpr5System initialisieren
            hprdblogin = New clsLogin("admin", hppw, "", systemDBName, getProvider(systemDBName), "", False, False)
            hpr5SystemConn = hprdblogin.GetConn
            hpr5SystemConn.Provider = getProvider(systemDBName)
            hpr5SystemConn.SetConn(hprdblogin.GetConnStr)
            ' Holds the COM object created only to test whether the Jet provider can be
            ' instantiated; the object itself is not used afterwards.
            Dim jetProbe As Object

            ' an dieser Stelle wird ein Fehler geworfen, wenn man nicht das JET 4.0 verwendet, sondern eine 64 Bit Umgebung
            ' nutzt
            Try
                ' Any failure while checking for the hosting-process file is swallowed locally, so
                ' it cannot reach the outer handler and flip is64Bit.
                isEntwUmgebung = File.Exists(My.Computer.FileSystem.CurrentDirectory & "\" & "HPR6.vshost.application")
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                isEntwUmgebung = False
            End Try
            ' CreateObject with an empty server name creates the object locally; if the ProgID
            ' cannot be created, the exception jumps to the outer Catch and is64Bit becomes True.
            jetProbe = CreateObject("Microsoft.Jet.Oledb.4.0", "")
            is64Bit = False
        Catch ex As Exception
            is64Bit = True
        End Try
    End Sub

    ''' <summary>
    ''' returns the folder which contains the program data for this application
    ''' </summary>
    ''' <returns></returns>
    Friend Function getProgramData() As String
        ' In the development environment the working directory itself is the data folder, and no
        ' copying or unlocking takes place.
        If isEntwUmgebung Then
            Return My.Computer.FileSystem.CurrentDirectory
        End If
        'The next line has to be updated whenever a new version is being deployed
        Dim version As String = "6.5"
        ' The path returned here ends in a version folder taken from the assembly; the parent of
        ' that folder is used as the base below.
        Dim allUsersAppDataDir As String = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData
        If Not My.Computer.FileSystem.DirectoryExists(allUsersAppDataDir) Then
            My.Computer.FileSystem.CreateDirectory(allUsersAppDataDir)
        End If
        Dim HPRProgDataDir As FileInfo = New FileInfo(allUsersAppDataDir & "/..")
        Dim newProgDataDir As String = HPRProgDataDir.FullName & Path.DirectorySeparatorChar & version
        If Not My.Computer.FileSystem.DirectoryExists(newProgDataDir) Then
            My.Computer.FileSystem.CreateDirectory(newProgDataDir)
        End If
        'unlock files in order to copy them
        unlockFiles(newProgDataDir)
        ' Both names are relative, so the source folders are looked up under the current working
        ' directory.
        copyIfNotExists("Daten", newProgDataDir)
        copyIfNotExists("Reports", newProgDataDir)
        unlockFiles(newProgDataDir)
        Return newProgDataDir
    End Function

    ''' <summary>
    ''' Read order is current user, then the default profile, then local machine; the first
    ''' non-empty value wins.
    ''' </summary>
    Friend Property licenceString As String
        Get

            Dim retVal As String = getRegValue(currentUserSubKey, hprregkey)
            ' wenn im CurrentUser zuerst den Key berücksichtigen
            If retVal Is Nothing OrElse retVal = "" Then
                retVal = getRegValue(allUserSubKey, hprregkey)
                If retVal Is Nothing OrElse retVal = "" Then
                    retVal = getRegValue(allLocalMachineKey, hprregkey)
                End If
            End If
            ' Only Nothing triggers the fallback key. getRegValue gives Nothing when the subkey
            ' exists but has no such value, and "" when the subkey is absent, so an empty string
            ' falls through and is returned as is.
            If retVal Is Nothing Then
                Return "<demo-licence-key>"
            End If
            Return retVal
        End Get
        Set(value As String)
            ' Writes only to the current-user subkey, which is also the first place the getter
            ' reads.
            setRegValue(currentUserSubKey, hprregkey, value)
        End Set
    End Property

    ''' <summary>
    ''' Only the three licence subkey constants are recognised, and any other subkey returns "".
    ''' Keys are opened writable, so a missing write permission raises an exception, which shows a
    ''' message box and returns "".
    ''' </summary>
    Friend Function getRegValue(ByVal subKey As String, ByVal key As String) As String
        Dim Buffer As String = ""
        Dim regKey As RegistryKey
        Try
            If subKey = currentUserSubKey Then
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(subKey, True)
            ElseIf subKey = allUserSubKey Then
                regKey = My.Computer.Registry.Users.OpenSubKey(subKey, True)
            ElseIf subKey = allLocalMachineKey Then
                regKey = My.Computer.Registry.LocalMachine.OpenSubKey(subKey, True)
            Else
                'in allen anderen Fällen
                Return ""
            End If
            If regKey Is Nothing Then
                Return ""
            End If
            ' GetValue returns Nothing for a missing value, and with late binding Buffer then
            ' becomes Nothing rather than "".
            Buffer = regKey.GetValue(key)
            regKey.Close()
        Catch ex As Exception
            MsgBox("Der Eintrag " & key & " kann nicht aus der Windows Registry gelesen werden", , "Fehler")
        End Try
        Return Buffer
    End Function

    ''' <summary>
    ''' Handles only the current-user and default-profile subkeys; for any other subkey it returns
    ''' without writing. All errors are swallowed, so a failed write gives no feedback.
    ''' </summary>
    Friend Sub setRegValue(ByVal subKey As String, ByVal key As String, ByVal value As String)
        Dim regKey As RegistryKey
        Dim oldValue As Object
        Try
            If subKey = currentUserSubKey Then
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(subKey, True)
                If regKey Is Nothing Then
                    ' Einen neuen Schlüssel anlegen
                    My.Computer.Registry.CurrentUser.CreateSubKey(subKey)
                    regKey = My.Computer.Registry.CurrentUser.OpenSubKey(subKey, True)
                End If
            ElseIf subKey = allUserSubKey Then
                regKey = My.Computer.Registry.Users.OpenSubKey(subKey, True)
                If regKey Is Nothing Then
                    ' Einen neuen Schlüssel anlegen
                    My.Computer.Registry.Users.CreateSubKey(subKey)
                    regKey = My.Computer.Registry.Users.OpenSubKey(subKey, True)
                End If
            Else
                'für alle anderen Fälle
                Return
            End If
            oldValue = regKey.GetValue(key)
            regKey.SetValue(key, value)
            regKey.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Points the help provider at the help file in the program data folder, which runs
    ''' getProgramData's folder setup again.
    ''' </summary>
    Friend Sub changeCHMPath(ByVal frm As System.Windows.Forms.HelpProvider)
        Try
            frm.HelpNamespace = System.IO.Path.Combine(getProgramData(), "HPR 6.chm")
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Function readLicence"
    ''' <summary>
    ''' Walks the folder tree depth-first and sets every file's attributes to Normal, which clears
    ''' read-only. The first exception stops the whole walk without any message.
    ''' </summary>
    Private Sub unlockFiles(ByVal dir As String)
        Try
            If My.Computer.FileSystem.DirectoryExists(dir) Then
                For Each filePath As String In My.Computer.FileSystem.GetFiles(dir)
                    File.SetAttributes(filePath, FileAttributes.Normal)
                Next
                For Each subDir As String In My.Computer.FileSystem.GetDirectories(dir)
                    unlockFiles(subDir)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies a folder from the working directory into the data folder only when the target is
    ''' missing and the source exists. An existing target is never refreshed, so newer files are not
    ''' copied over it.
    ''' </summary>
    Private Sub copyIfNotExists(ByVal name As String, ByVal path As String)
        unlockFiles(name)
        If Not My.Computer.FileSystem.DirectoryExists(path & "/" & name) AndAlso My.Computer.FileSystem.DirectoryExists(name) Then
            My.Computer.FileSystem.CreateDirectory(path & "/" & name)
            My.Computer.FileSystem.CopyDirectory(name, path & "/" & name, True)
        End If
    End Sub

    ''' <summary>
    ''' Splits a semicolon-separated string such as a connection string and returns the first entry
    ''' whose start matches key, ignoring case. Example: "Data Source=x;Pwd=y" with key "pwd" gives
    ''' "y". The match is by prefix, so "Pw" would also match, and an entry preceded by a space does
    ''' not match.
    ''' </summary>
    Friend Function getIniStrKey(ByVal iniStr As String, ByVal key As String, Optional ByVal defaultStr As String = "") As String
        Dim Keywords() As String = iniStr.Split(";"c)
        For zvs = 0 To Keywords.Length - 1
            If Keywords(zvs).StartsWith(key, StringComparison.CurrentCultureIgnoreCase) Then
                If Keywords(zvs).IndexOf("=") > -1 Then
                    ' The value is all the text after the first "=". For example,
                    ' "Pwd=a=b" gives "a=b", and an entry without "=" is returned whole.
                    Return Keywords(zvs).Substring(Keywords(zvs).IndexOf("=") + 1)
                End If
                Return Keywords(zvs)
            End If
        Next
        Return defaultStr
    End Function

    ''' <summary>
    ''' The Static buffer keeps the value between calls, so it is assigned only on the first call.
    ''' init passes it to clsLogin for both databases.
    ''' </summary>
    Friend Function hppw() As String
        Static Buffer As String = ""

        If Buffer.Length = 0 Then
            Buffer = "<database-password>"
        End If
        hppw = Buffer
    End Function

    ''' <summary>
    ''' Same caching pattern as hppw, for a separate value.
    ''' </summary>
    Friend Function rtpw() As String
        Static Buffer As String = ""

        If Buffer.Length = 0 Then
            Buffer = "<rt-database-password>"
        End If
        rtpw = Buffer
    End Function

    ''' <summary>
    ''' Uses the text after the last dot as the key. Example: "...\hpr5System.mdb" gives "mdb" and
    ''' then JET. A name without a dot uses the whole name as the key, and an unregistered key makes
    ''' Collection.Item throw.
    ''' </summary>
    Friend Function getProvider(ByVal datenBankName As String) As providerFactory.AdoNetProvider
        Dim index As Integer = datenBankName.LastIndexOf(".") + 1
        Dim fileEnding As String = datenBankName.Substring(index)
        Return provider.Item(fileEnding)
    End Function

    ''' <summary>
    ''' Property 2 takes precedence over property 1: 2 gives Kommunal with glob_beamt True; 1 alone
    ''' gives Professional; neither gives Standard with glob_standard True.
    ''' </summary>
    Friend Sub ausbauStufe(ByVal LicenceClass As lizenz)
        If LicenceClass.PropertiesAsBool(2) Then
            'kommune
            stufe = "Kommunal"
        Else
            If LicenceClass.PropertiesAsBool(1) Then
                'professional
                stufe = "Professional"
            Else
                'standard
                stufe = "Standard"
            End If
        End If

        If LicenceClass.PropertiesAsBool(2) Then
            glob_standard = False
            glob_beamt = True
        Else
            If LicenceClass.PropertiesAsBool(1) Then
                'professional
                glob_standard = False
                glob_beamt = False
            Else
                'standard
                glob_standard = True
                glob_beamt = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Alles was stufenabhängig ist hier bestücken
    ''' </summary>
    ''' <remarks></remarks>
    ''' <remarks>    ***** verwendet in  *****
    ''' frmLogin.vb                 frmLogin.login_Click()
    '''                             frmLogin.login_KeyDown()
    ''' General.vb                  General.init()</remarks>
    Friend Sub readLicenceProperties(ByVal licence As String)
        'Lizenzobjekt erzeugen
        Dim lizenz1 As New lizenz()
        ' Every exception is swallowed, so flags assigned before a failure keep their new values
        ' and later flags keep their previous ones.
        Try
            ' A missing or empty licence leaves every flag as it was.
            If licence Is Nothing Then Exit Sub
            If licence.Length = 0 Then Exit Sub

            lizenz1.extract_lizinfo(licence.Trim)

            ' Must come first, because glob_beamt and glob_standard feed the landesabo, SQL
            ' Server, prognose and seven-year-interest decisions below.
            ausbauStufe(lizenz1)
            customer = lizenz1.customer
            noOfLicences = lizenz1.NoOfLicences
            licensString = licence.Trim
            If lizenz1.isDemo() Then
                isDemoLizenz = True
            Else
                isDemoLizenz = False
            End If
            TORLALINVersion = False
            ' The comparison is case-insensitive and sets only TORLALINVersion.
            Select Case lizenz1.customer.ToLower()
                Case "torlalin"
                    TORLALINVersion = True
                    customer = "TORLALIN"
            End Select
            customer = lizenz1.customer
            'Lizenzstufen überprüfen
            '2 Generationstafel von 1998 EInfügen Generation.mdb
            If lizenz1.PropertiesAsBool(8) Then
                globRT98Tafel = True
            Else
                globRT98Tafel = False
            End If
            '3 RT2005G
            If lizenz1.PropertiesAsBool(7) Then
                globRT2005G = True
            Else
                globRT2005G = False
            End If
            '29 RT2018G
            If lizenz1.PropertiesAsBool(29) Then
                globRT2018G = True
            Else
                globRT2018G = False
            End If
            '6 und 30 quotBarwertverfahren
            If lizenz1.PropertiesAsBool(30) Or lizenz1.PropertiesAsBool(6) Then
                quotBarwertverfahren = True
            Else
                quotBarwertverfahren = False
            End If

            If lizenz1.PropertiesAsBool(3) Then
                glob_KEINE_Besoldung = True
            Else
                glob_KEINE_Besoldung = False
            End If

            If lizenz1.PropertiesAsBool(17) Then
                glob_ErfassungsClient = True
            Else
                glob_ErfassungsClient = False
            End If

            ' The subscription flag is honoured only for the Kommunal tier; other tiers always get
            ' False.
            If glob_beamt Then
                If lizenz1.PropertiesAsBool(14) Then
                    glob_haslandesabo = True
                Else
                    glob_haslandesabo = False
                End If
            Else
                glob_haslandesabo = False
            End If

            If lizenz1.PropertiesAsBool(5) Then
                glob_beih = True
            Else
                glob_beih = False
            End If

            If lizenz1.PropertiesAsBool(13) Then
                glob_atz = True
            Else
                glob_atz = False
            End If

            'Kostenaufteilung
            Dim blub = lizenz1.PropertiesAsBool(15)


            If lizenz1.PropertiesAsBool(16) Then
                glob_Jubilaeum = True
            Else
                glob_Jubilaeum = False
            End If
            ' These specific licence strings override the decoded properties, disabling Jubiläum
            ' and ATZ and forcing the standard tier flag.
            If licence = "<licence-key-1>" Or licence = "<licence-key-2>" Then
                glob_Jubilaeum = False
                glob_atz = False
                glob_standard = True
            End If
            If lizenz1.PropertiesAsBool(9) Then
                option_eakte = True
            Else
                option_eakte = False
            End If
            If lizenz1.PropertiesAsBool(10) Then
                option_gutachten = True
            Else
                option_gutachten = False
            End If
            If lizenz1.PropertiesAsBool(11) Then
                glob_BV = True
            Else
                glob_BV = False
            End If

            If lizenz1.PropertiesAsBool(4) Then
                glob_bestandsHochrechnung = True
            Else
                glob_bestandsHochrechnung = False
            End If

            If lizenz1.PropertiesAsBool(12) Then
                glob_Kostenaufteilung = True
            Else
                glob_Kostenaufteilung = False
            End If

            'erst einmal alles auf default
            glob_AltersVerschiebung = False
            'Sondereigenschaften
            If licence.Trim.Length > 18 Then
                If lizenz1.PropertiesAsBool(18) Then
                Else
                    glob_NurAtz = False
                End If

                ' The revision licence clears the two mortality-table flags set earlier, so this
                ' block must stay after them.
                If lizenz1.PropertiesAsBool(19) Then
                    glob_Revision = True
                    globRT98Tafel = False
                    globRT2005G = False
                Else
                    glob_Revision = False
                End If
                If lizenz1.PropertiesAsBool(20) Then
                    glob_AltersVerschiebung = True
                End If
            End If
            ' SQL Server needs property 21, a licence longer than 18 characters and a non-standard
            ' tier.
            glob_SQLSERVER = False
            If licence.Trim.Length > 18 Then
                If lizenz1.PropertiesAsBool(21) Then
                    If Not glob_standard Then
                        glob_SQLSERVER = True
                    End If
                End If
            End If

            ' Prognose needs the Kommunal tier, a licence longer than 19 characters and property
            ' 22; every other path sets False.
            If glob_beamt Then
                If licence.Trim.Length > 19 Then
                    If lizenz1.PropertiesAsBool(22) Then
                        glob_prognose = True
                    Else
                        glob_prognose = False
                    End If
                Else
                    glob_prognose = False
                End If
            Else
                glob_prognose = False
            End If
            ' This block can only clear glob_NurJubi, never set it.
            If licence.Trim.Length > 19 AndAlso lizenz1.PropertiesAsBool(23) Then
            Else
                glob_NurJubi = False
            End If

            If licence.Trim.Length > 19 Then
                If lizenz1.PropertiesAsBool(25) Then
                    ' The customer check is case-insensitive. For customer TELVONIX with property
                    ' 25 set, glob_RTModify keeps its previous value.
                    If lizenz1.customer.ToUpper() <> "TELVONIX" Then
                        glob_RTModify = True
                    End If
                Else
                    glob_RTModify = False
                End If
            Else
                glob_RTModify = False
            End If
            ' Reset first so that a failing property read in the inner Try leaves the flag False.
            glob_zinsvektor = False
            Try
                If lizenz1.PropertiesAsBool(26) Then
                    glob_zinsvektor = True
                Else
                End If
            Catch ex As Exception
            End Try
            ' glob_DAV2004R is not reset, so when property 27 is unset or the read fails it keeps
            ' its previous value.
            Try
                If lizenz1.PropertiesAsBool(27) Then
                    glob_DAV2004R = True
                Else
                End If
            Catch ex As Exception
            End Try
            glob_ZeitRente = False
            glob_7jahreZins = False
            Try
                ' And evaluates all three operands. A Kommunal licence with an active,
                ' non-cancelled subscription gets the seven-year interest without property 28;
                ' otherwise property 28 decides.
                If glob_beamt And Not glob_abogekuendigt And glob_haslandesabo Then
                    glob_7jahreZins = True
                Else
                    If lizenz1.PropertiesAsBool(28) Then
                        glob_7jahreZins = True
                    Else
                    End If
                End If
            Catch ex As Exception
            End Try

            If licence = "<licence-key-3>" Then
                glob_NurAtz = True
            End If

            ' True only when ATZ is licensed and the licence is not the ATZ-only one. Example:
            ' glob_atz True and glob_NurAtz False give True.
            If Not glob_NurAtz And glob_atz Then
                interimNurATZ = True
            Else
                interimNurATZ = False
            End If
            ' Reads the same property index as glob_RT2018G, so both flags depend on property 29.
            If lizenz1.PropertiesAsBool(29) Then
                glob_JubilaeumAb = glob_NurJubi Or glob_Jubilaeum
            Else
                glob_JubilaeumAb = False
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Function fld2str"
    ''' <summary>
    ''' Turns a database field into trimmed text, mapping DBNull and Nothing to "". Example: " 42 "
    ''' gives "42".
    ''' </summary>
    Friend Function fld2str(ByVal wert As Object) As String
        If IsDBNull(wert) OrElse wert Is Nothing Then
            fld2str = ""
        Else
            fld2str = wert.ToString.Trim
        End If
    End Function
#End Region

End Module

' Holds the program's global state and start-up helpers: database paths and connections,
' licence-driven feature flags, registry access and a check of the installed Crystal Reports
' runtime. init must run first, because it fills the extension-to-provider table that getProvider
' reads and opens the two connections the rest of the program uses. getProgramData works out the
' per-machine data folder and, on every call, also unlocks it and copies the local Daten and
' Reports folders into it if they are absent. licenceString reads the licence from the registry,
' and readLicenceProperties turns it into the glob_* flags. persTwZufPrintPR and persTwZufPrintATZ
' run update SQL through hpr5conn, which this module never assigns.
Imports System.IO
Imports Microsoft.Win32

Public Module General

    ''' <summary>
    ''' Declared As Object; init stores full .accdb paths under the data folder in DATA_MDB_RTN and
    ''' DATA_MDB_RT, while DATA_MDB is not assigned in this module.
    ''' </summary>
    Friend DATA_MDB_RTN As Object = ""
    Friend DATA_MDB_RT As Object = ""
    Friend DATA_MDB As Object = "" 'standardmäßig eingelegte DB

    ''' <summary>
    ''' Maps a file extension (the Collection key) to an ADO.NET provider; init fills it once and
    ''' getProvider looks it up, and VB Collection keys compare case-insensitively, so "ACCDB" finds
    ''' the same entry.
    ''' </summary>
    Friend provider As New Microsoft.VisualBasic.Collection
    Friend sqlAuthMode As String
    ''' <summary>
    ''' Set by init: False when the Jet OLE DB object can be created, True when init's outer Try
    ''' throws. updateCrystalReports uses it to choose which installer to offer.
    ''' </summary>
    Friend is64Bit As Boolean 'Wurde die 32 oder 64 bit Version gestartet

    ''' <summary>
    ''' Both connections are created in init; hpr5conn is not assigned here but is used by the
    ''' persTwZuf* routines, so it must be set before they run.
    ''' </summary>
    Friend hpr5db2conn As clsConn
    Friend hpr5SystemConn As clsConn
    Friend hpr5conn As clsConn  'For backward compatibility

    Friend Const ZV = False

    Friend tzvariante As Integer = 2
    ''' <summary>
    ''' Evaluated on first access to the module, before init sets isEntwUmgebung, so this always
    ''' uses the all-users data folder and triggers getProgramData's folder copying at that moment.
    ''' </summary>
    Friend crx_lib As String = Path.Combine(getProgramData(), "Reports")

    Friend isDemoLizenz As Boolean = False
    Friend stufe As String = ""

    Friend globRT2005G As Boolean

    Friend globRT2018G As Boolean

    Friend globRT98Tafel As Boolean

    Friend quotBarwertverfahren As Boolean

    Friend Const OPT_ANZ_TEILWERTZAHLEN = "AnzTeilwertZeilen"
    Friend Const OPT_BESCHRIFTUNG_ZUSATZ_1 = "BeschriftungZusatz1"
    Friend Const OPT_BESCHRIFTUNG_ZUSATZ_2 = "BeschriftungZusatz2"
    Friend Const OPT_PERS_SORT = "PersSort"
    Friend Const OPT_BESCHRIFTUNG_MANDANT = "BeschriftungMandant"
    Friend Const OPT_UPDATE_ON_START = "searchUpdatesOnStart"
    Friend Const OPT_SQL_SERVER_DATASET = "SQLServerDataset"
    Friend Const OPT_ANSICHT_JE_DB = "AnsichtJeDB"
    Friend Const OPT_GUTA_DRUCKER = "GutaDrucker"
    Friend Const OPT_GUTA_REPORT = "GutaReport"
    Friend Const OPT_GUTA_DRUCKEN = "GUTADrucken"
    Friend Const OPT_GUTA_DUPLEX = "GUTADuplex"

    Friend licensString As String = ""
    Friend customer As String
    Friend noOfLicences As Integer = 0

    Friend glob_beih As Boolean = False
    Friend glob_atz As Boolean = False
    Friend glob_Kostenaufteilung As Boolean = False
    Friend glob_BV As Boolean

    Friend glob_bestandsHochrechnung As Boolean = False
    Friend glob_haslandesabo As Boolean = False
    Friend glob_Jubilaeum As Boolean = False
    Friend glob_JubilaeumAb As Boolean = False
    Friend glob_KEINE_Besoldung As Boolean = False
    Friend glob_ErfassungsClient As Boolean = False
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
    Friend option_gutachten As Boolean
    Friend option_eakte As Boolean
    Friend glob_standard As Boolean
    Friend glob_beamt As Boolean
    Friend isDebugMode As Boolean = False
    Friend glob_break As Boolean = True
    Friend isEntwUmgebung As Boolean = False
    Friend glob_abogekuendigt As Boolean = False

    Friend Enum serverTyp
        ACCESS
        SQLServer9
        SQLServer10
    End Enum
    Friend Const RT2018G = "Heubeck2018G"
    Friend Const RT2005G = "Heubeck2005G"
    Friend Const RT1998 = "Heubeck1998"
    Friend Const dav2004R = "DAV 2004 R"
    Friend Const RTDemo = "Demorichttafel"
    ''' <summary>
    ''' Computed once, on first module access, as the last day of the year before the current one.
    ''' </summary>
    Friend defStichtag As Date = DateSerial(Now.Year - 1, 12, 31)

    Friend Const prGeschlM = "männlich"
    Friend Const prGeschlW = "weiblich"

    Friend Const prDvFSJ = "Freistellungsjahr"
    Friend Const prDvAkt = "Aktive(r)"
    Friend Const prDvEAkt = "ehem. Aktive(r)"
    Friend Const prDvRent = "Rentner(in)"
    Friend Const prdvAG = "Altersgeldempfänger"
    Friend Const prDvVersorgEmpf = "Versorgungsempfänger"
    Friend Const prDvDiensunf = "Dienstunfähig"
    Friend Const prDvWi = "Witwe(r)"
    Friend Const prDvWa = "Waise"
    Friend Const prDvWaiseLebenslang = "Waise (lebensl. Zahlung)"
    Friend Const prDvInvalide = "Invalide"
    Friend Const prDvBAZSachsen = "Beamte auf Zeit"
    Friend Const prDvEvtenorEhrensold = "Ehrensold"
    Friend Const prdvEvtenorOrtsvorsteher = "Ortsvorsteher"
    Friend Const prDvAltersgeldEmpf = "Altersgeldempfänger"
    Friend Const prDvRAG = "ruhender Altersgeldempfänger"
    Friend Const prVrBea = "Beamtenversorgung"
    Friend Const prDvAW = "Witwenaltersgeld"
    Friend Const prDvAWA = "Waisenaltersgeld"
    Friend Const prDvAWB = "Waisenaltersgeld (lebensl.)"
    Friend Const prDvAI = "Invalidenaltersgeld"
    Friend Const prVrDyn = "Dynamik"
    Friend Const prVrKap = "Kapitalzusage"
    Friend Const prVrGehalt = "Gehaltsabhängig"

    Friend Const numericKeys = "1234567890" & Chr(8) & Chr(22) & Chr(3) & "vcx"      'Rücktaste, Einfügen, Kopieren und Strg-V, X, C sind zulässig
    ''' <summary>
    ''' getRegValue and setRegValue pick the registry hive by comparing the subKey argument with
    ''' these exact strings: HKEY_CURRENT_USER, HKEY_USERS (.DEFAULT) and HKEY_LOCAL_MACHINE.
    ''' </summary>
    Friend Const currentUserSubKey = "Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application"
    Friend Const allUserSubKey = ".DEFAULT\Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application"
    Friend Const allLocalMachineKey = "Software\Qualelio Information GmbH\Pensionsrückstellung\Application"

    'RegistryKeys for HPR 5
    Friend Const currentUserSubKeyBaustein = "Software\Qualelio Information GmbH\HPR5Export\Application"
    ''' <summary>
    ''' These Baustein paths match none of the comparisons in getRegValue or setRegValue, so reading
    ''' them returns "" and writing them does nothing.
    ''' </summary>
    Friend Const allUserSubKeyBaustein = ".DEFAULT\Software\Qualelio Information GmbH\HPR5Export\Application"
    Friend Const allLocalMachineKeyBaustein = "Software\Qualelio Information GmbH\HPR5Export\Application"


    ''' <summary>
    ''' Registry value name that licenceString reads and writes.
    ''' </summary>
    Friend hprregkey As String = "Lizenz"
    ''' <summary>
    ''' Nothing assigned to a Date gives Date.MinValue, not a null date.
    ''' </summary>
    Friend rgBerechnungsstichtag As Date = Nothing

    Friend header As String = "CrystalReportsViewer"
    Friend LANNERENVersion As Boolean = False

    ''' <summary>
    ''' Compares down to whole seconds only, ignoring milliseconds and DateTimeKind, e.g.
    ''' 10:00:00.100 and 10:00:00.900 on the same day count as equal.
    ''' </summary>
    Function DateTimeEquals(source As Date, target As Date) As Boolean
        If source.Year = target.Year AndAlso source.Month = target.Month AndAlso source.Day = target.Day AndAlso
           source.Hour = target.Hour AndAlso source.Minute = target.Minute AndAlso source.Second = target.Second Then Return True

        Return False
    End Function

    Friend Sub init()
        Try
            ' Collection.Add throws on a duplicate key, so the guard lets init run more than once.
            If provider.Count = 0 Then


                ' .mdb and .hpr files use the JET provider, .accdb files use OLEDB.
                provider.Add(providerFactory.AdoNetProvider.JET, "mdb")
                provider.Add(providerFactory.AdoNetProvider.JET, "hpr")
                provider.Add(providerFactory.AdoNetProvider.OLEDB, "accdb")
            End If

            Dim hprn As String = "hprhn"
            Dim hprn_rt As String = "hpr5db2"

            ' Each getProgramData call repeats its unlock and copy work, so these calls touch the
            ' file system each time.
            DATA_MDB_RTN = getProgramData() & "\Daten\" & hprn & ".accdb"
            DATA_MDB_RT = getProgramData() & "\Daten\" & hprn_rt & ".accdb"

            Dim lgn As clsLogin
            Dim databaseName$


            ' The .accdb system database wins when both exist; the .mdb name is used otherwise
            ' even if that file is absent.
            If IO.File.Exists(getProgramData() & "\Daten\hpr5System.accdb") Then
                databaseName = getProgramData() & "\Daten\hpr5System.accdb"
            Else
                databaseName = getProgramData() & "\Daten\hpr5System.mdb"
            End If
            ' The hpr5db2 database and the system database are opened with the same user and the
            ' password from hppw; the provider is set again on the returned connection before
            ' SetConn.
            lgn = New clsLogin("admin", hppw(), "", DATA_MDB_RT, getProvider(DATA_MDB_RT), "", False, False)

            hpr5db2conn = lgn.GetConn()
            hpr5db2conn.Provider = getProvider(DATA_MDB_RT)
            hpr5db2conn.SetConn(lgn.GetConnStr)

            lgn = New clsLogin("admin", hppw(), "", databaseName, getProvider(databaseName), "", False, False)

            hpr5SystemConn = lgn.GetConn()
            hpr5SystemConn.Provider = getProvider(databaseName)
            hpr5SystemConn.SetConn(lgn.GetConnStr)


            ' The Jet 4.0 OLE DB provider exists only for 32-bit processes, so if this creation
            ' fails control jumps to the outer Catch and is64Bit becomes True.
            Dim xl = CreateObject("Microsoft.Jet.Oledb.4.0")
            is64Bit = False

            ' isEntwUmgebung is set only after the paths above were built, so they use the
            ' all-users folder, while later getProgramData calls return the current directory when
            ' the marker file exists.
            Try
                'Überprüfung ob man sich in der Entwicklerumgebung befindet

                isEntwUmgebung = IO.File.Exists(My.Computer.FileSystem.CurrentDirectory & "\HPR6.vshost.application")
                Application.DoEvents()
            Catch ex As Exception
                isEntwUmgebung = False
            End Try

        Catch ex As Exception
            ' Any exception in the outer Try ends up here, including one from the connection setup
            ' above, and also sets is64Bit.
            is64Bit = True
        End Try

    End Sub

    Public Function hasCurrentVersionCR() As Boolean
        Return CRLatebinding.hasCurrentVersion
    End Function

    Friend Function getProgramData() As String
        If isEntwUmgebung Then Return My.Computer.FileSystem.CurrentDirectory
        Dim vers = "6.5"

        Dim appData As String = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData

        If Not My.Computer.FileSystem.DirectoryExists(appData) Then
            Call My.Computer.FileSystem.CreateDirectory(appData)
        End If
        Dim fi As New IO.FileInfo(appData & "/..")

        getProgramData = fi.FullName & Path.DirectorySeparatorChar & vers

        If Not My.Computer.FileSystem.DirectoryExists(getProgramData) Then
            Call My.Computer.FileSystem.CreateDirectory(getProgramData)
        End If
        ' File attributes are reset before the copy, so overwriting read-only files works, and
        ' again after it, so the copied files are writable too.
        unlockFiles(getProgramData)
        copyIfNotExists("Daten", getProgramData)
        copyIfNotExists("Reports", getProgramData)
        unlockFiles(getProgramData)

        Return getProgramData

    End Function

    ''' <summary>
    ''' Points the help provider at "HPR 6.chm" in the data folder; a failure is shown as a message
    ''' box rather than thrown.
    ''' </summary>
    Friend Sub changeCHMPath(ByVal frm As HelpProvider)
        Try

            frm.HelpNamespace = Path.Combine(getProgramData, "HPR 6.chm")


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every file in dir and its subfolders to Normal attributes, recursively; the first
    ''' exception ends the whole walk silently.
    ''' </summary>
    Private Sub unlockFiles(ByVal dir As String)
        Try
            If My.Computer.FileSystem.DirectoryExists(dir) Then
                For Each f As String In My.Computer.FileSystem.GetFiles(dir)
                    File.SetAttributes(f, FileAttributes.Normal)
                Next
                For Each d As String In My.Computer.FileSystem.GetDirectories(dir)
                    unlockFiles(d)
                Next
            End If
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    ''' <summary>
    ''' name is taken relative to the current directory. The copy happens only when the target
    ''' folder does not exist and the source does, so a target that already exists is never topped
    ''' up with new source files.
    ''' </summary>
    Private Sub copyIfNotExists(ByVal name As String, ByVal path As String)
        unlockFiles(name)
        If Not My.Computer.FileSystem.DirectoryExists(path & "/" & name) Then
            If My.Computer.FileSystem.DirectoryExists(name) Then
                Call My.Computer.FileSystem.CreateDirectory(path & "/" & name)
                Call My.Computer.FileSystem.CopyDirectory(name, path & "/" & name, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entries are separated by ";" and matched by case-insensitive prefix, so key "Pers" also
    ''' matches "PersSort=...". A leading blank after ";" prevents a match. All the text after the
    ''' first "=" is returned, untrimmed. Example: ("PersSort=Name;AnzTeilwertZeilen=5",
    ''' "AnzTeilwertZeilen") gives "5". An entry without "=" is returned whole.
    ''' </summary>
    Friend Function getIniStrKey(ByVal iniStr$, ByVal key$, Optional ByVal defaultStr$ = "") As String
        Dim lines() As String = iniStr$.Split(CType(";", Char))

        Dim i As Integer
        For i = 0 To lines.Length - 1      'max. last object
            If lines(i).StartsWith(key, StringComparison.CurrentCultureIgnoreCase) Then
                If lines(i).IndexOf("=") > -1 Then
                    Return lines(i).Substring(lines(i).IndexOf("=") + 1)
                Else
                    Return lines(i)
                End If

            End If
        Next
        Return defaultStr
    End Function

    ''' <summary>
    ''' Builds its value once into the Static variable through overlapping Mid writes, each
    ''' overwriting part of the previous one, trims it, and returns the cached value on later calls.
    ''' </summary>
    Friend Function hppw() As String
        Static z_p_w As String = ""
        If z_p_w.Length = 0 Then
            z_p_w = "         " '9 Leerzeichen
            Mid(z_p_w, 1, 2) = "kl"
            Mid(z_p_w, 2, 2) = "ab"
            Mid(z_p_w, 3, 2) = "ll"
            Mid(z_p_w, 4, 2) = "md"
            Mid(z_p_w, 5, 2) = "ak"
            Mid(z_p_w, 6, 2) = "rs"
            Mid(z_p_w, 7, 1) = " "
            z_p_w = z_p_w.Trim
        End If
        hppw = z_p_w
    End Function

    ''' <summary>
    ''' Fills each of the 10 positions one by one, out of order, without trimming, and caches the
    ''' result in the Static variable.
    ''' </summary>
    Friend Function rtpw() As String
        Static z_r_t As String = ""
        If z_r_t.Length = 0 Then
            z_r_t = "          " '10 Leerzeichen
            Mid(z_r_t, 9, 1) = "N"
            Mid(z_r_t, 2, 1) = "A"
            Mid(z_r_t, 4, 1) = "L"
            Mid(z_r_t, 7, 1) = "R"
            Mid(z_r_t, 5, 1) = "S"
            Mid(z_r_t, 8, 1) = "O"
            Mid(z_r_t, 10, 1) = "A"
            Mid(z_r_t, 1, 1) = "K"
            Mid(z_r_t, 6, 1) = "K"
            Mid(z_r_t, 3, 1) = "R"
        End If
        rtpw = z_r_t
    End Function

    ''' <summary>
    ''' Uses the text after the last dot as the key, e.g. "...\hpr5db2.accdb" gives "accdb" and so
    ''' OLEDB. A name without a dot uses the whole name as the key, and an unknown key makes
    ''' Collection.Item throw.
    ''' </summary>
    Friend Function getProvider(ByVal datenBankName As String) As providerFactory.AdoNetProvider
        Dim provIndex As Integer = datenBankName.LastIndexOf(".") + 1

        Dim provStr = datenBankName.Substring(provIndex)
        Return provider.Item(provStr)
    End Function

    ''' <summary>
    ''' Tries the current user first, then HKEY_USERS\.DEFAULT, then the local machine, and treats
    ''' "" as not found at each step. The fallback literal is returned only when the last lookup
    ''' yields Nothing (key present, value absent); a missing key yields "" instead. The setter
    ''' writes to the current user only.
    ''' </summary>
    Friend Property licenceString() As String
        Get
            Dim lstr As String = getRegValue(currentUserSubKey, hprregkey)
            If lstr Is Nothing OrElse lstr = "" Then
                lstr = getRegValue(allUserSubKey, hprregkey)
                If lstr Is Nothing OrElse lstr = "" Then
                    lstr = getRegValue(allLocalMachineKey, hprregkey)
                End If
            End If
            If lstr Is Nothing Then Return "demoppluf9n6pgwmzrgmk"
            Return lstr
        End Get
        Set(ByVal value As String)
            setRegValue(currentUserSubKey, hprregkey, value)
        End Set
    End Property


    ''' <summary>
    ''' Opens the key read-only in the hive matched by subKey. It returns "" for an unknown subKey
    ''' or a missing key, and Nothing when the key exists but has no such value; a read error shows
    ''' a message box and returns what was read so far.
    ''' </summary>
    Friend Function getRegValue(ByVal subKey As String, ByVal key As String) As String
        Dim value As String = ""
        Dim rk As RegistryKey
        Try
            If subKey = currentUserSubKey Then
                rk = My.Computer.Registry.CurrentUser.OpenSubKey(subKey, False)
            ElseIf subKey = allUserSubKey Then
                rk = My.Computer.Registry.Users.OpenSubKey(subKey, False)
            ElseIf subKey = allLocalMachineKey Then
                rk = My.Computer.Registry.LocalMachine.OpenSubKey(subKey, False)
            Else
                Return ""
            End If
            If rk Is Nothing Then Return ""

            value = rk.GetValue(key)
            rk.Close()
        Catch ex As Exception

            MsgBox("Der Eintrag " & key & " kann nicht aus der Windows Registry gelesen werden", vbOKOnly, "Fehler")
        End Try
        Return value
    End Function

    ''' <summary>
    ''' Creates the key when it is missing, in the current user or HKEY_USERS only; other subKeys
    ''' are ignored and any error is swallowed.
    ''' </summary>
    Friend Sub setRegValue(ByVal subKey As String, key As String, value As String)
        Try
            Dim rk As RegistryKey
            If subKey = currentUserSubKey Then
                rk = My.Computer.Registry.CurrentUser.OpenSubKey(subKey, True)
                If rk Is Nothing Then
                    My.Computer.Registry.CurrentUser.CreateSubKey(subKey)
                    rk = My.Computer.Registry.CurrentUser.OpenSubKey(subKey, True)
                End If
            ElseIf subKey = allUserSubKey Then
                rk = My.Computer.Registry.Users.OpenSubKey(subKey, True)
                If rk Is Nothing Then
                    My.Computer.Registry.Users.CreateSubKey(subKey)
                    rk = My.Computer.Registry.Users.OpenSubKey(subKey, True)
                End If
            Else
                Return
            End If

            Dim oldValue = rk.GetValue(key)
            rk.SetValue(key, value)
            rk.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' glob_abogekuendigt must be set before calling, because several flags depend on it; glob_beamt
    ''' comes from licence property 2 (Kommunal). A null or empty licence leaves all globals
    ''' untouched. An exception part-way through leaves a mix of new and previous flags.
    ''' </summary>
    Friend Sub readLicenceProperties(ByVal licence As String)

        ' Each flag below comes from a numbered licence property through lizenz.PropertiesAsBool;
        ' the numbers are fixed positions in the licence.
        Dim lizenz As New lizenz()
        Try
            If licence Is Nothing Then Exit Sub
            If licence.Length = 0 Then Exit Sub
            lizenz.extract_lizinfo(licence.Trim)
            glob_beamt = lizenz.PropertiesAsBool(2)
            customer = lizenz.customer
            noOfLicences = lizenz.NoOfLicences
            licensString = licence.Trim
            If lizenz.isDemo Then
                isDemoLizenz = True
            Else
                isDemoLizenz = False
            End If
            TORLALINVersion = False
            ' One specific customer name sets TORLALINVersion; every other name leaves it False.
            Select Case lizenz.customer.ToLower
                Case "torlalin"
                    TORLALINVersion = True
                    customer = "TORLALIN"
            End Select

            customer = lizenz.customer

            If lizenz.PropertiesAsBool(8) Then globRT98Tafel = True Else globRT98Tafel = False
            If lizenz.PropertiesAsBool(7) Then globRT2005G = True Else globRT2005G = False
            If lizenz.PropertiesAsBool(29) Then globRT2018G = True Else globRT2018G = False
            ' quotBarwertverfahren is on when either property 30 or property 6 is set.
            If lizenz.PropertiesAsBool(30) Or lizenz.PropertiesAsBool(6) Then quotBarwertverfahren = True Else quotBarwertverfahren = False
            If lizenz.PropertiesAsBool(3) Then glob_KEINE_Besoldung = True Else glob_KEINE_Besoldung = False
            If lizenz.PropertiesAsBool(17) Then glob_ErfassungsClient = True Else glob_ErfassungsClient = False

            ' The Landesabo flag is taken from property 14 only for Kommunal licences (glob_beamt)
            ' and is cleared otherwise.
            If glob_beamt Then
                If lizenz.PropertiesAsBool(14) Then glob_haslandesabo = True Else glob_haslandesabo = False
            Else
                glob_haslandesabo = False
            End If

            If lizenz.PropertiesAsBool(5) Then glob_beih = True Else glob_beih = False
            If lizenz.PropertiesAsBool(13) Then glob_atz = True Else glob_atz = False
            Call lizenz.PropertiesAsBool(15)
            If lizenz.PropertiesAsBool(16) Then glob_Jubilaeum = True Else glob_Jubilaeum = False
            ' Two specific licence strings switch off Jubilaeum and ATZ and set glob_standard;
            ' glob_standard is only ever set to True here, and it later keeps glob_SQLSERVER off.
            If licence = "ipvfkabni9mkmhkzkwg7e" Or licence = "ipvf9r0ezkkkgnbh3k" Then
                glob_Jubilaeum = False
                glob_atz = False
                glob_standard = True
            End If
            If lizenz.PropertiesAsBool(9) Then option_eakte = True Else option_eakte = False
            If lizenz.PropertiesAsBool(10) Then option_gutachten = True Else option_gutachten = False
            If lizenz.PropertiesAsBool(11) Then glob_BV = True Else glob_BV = False
            If lizenz.PropertiesAsBool(4) Then glob_bestandsHochrechnung = True Else glob_bestandsHochrechnung = False
            If lizenz.PropertiesAsBool(12) Then glob_Kostenaufteilung = True Else glob_Kostenaufteilung = False
            glob_AltersVerschiebung = False

            ' Properties 18 to 21 are read only for licences longer than 18 characters; for
            ' shorter ones glob_NurAtz and glob_Revision keep their previous values.
            If licence.Trim.Length > 18 Then
                ' A set property 18 leaves glob_NurAtz unchanged; only a cleared one resets it.
                If lizenz.PropertiesAsBool(18) Then
                Else
                    glob_NurAtz = False
                End If
                ' Revision licences turn off the 1998 and 2005G tables but leave globRT2018G as
                ' property 29 set it.
                If lizenz.PropertiesAsBool(19) Then
                    glob_Revision = True
                    globRT98Tafel = False
                    globRT2005G = False
                Else
                    glob_Revision = False

                End If
                If lizenz.PropertiesAsBool(20) Then glob_AltersVerschiebung = True
            End If
            glob_SQLSERVER = False
            If (licence.Trim.Length > 18) AndAlso lizenz.PropertiesAsBool(21) AndAlso Not glob_standard Then glob_SQLSERVER = True

            If glob_beamt Then
                ' Prognose needs a Kommunal licence longer than 19 characters with property 22.
                If licence.Trim.Length > 19 AndAlso lizenz.PropertiesAsBool(22) Then
                    glob_prognose = True
                Else
                    glob_prognose = False
                End If
            Else
                glob_prognose = False
            End If

            If licence.Trim.Length > 19 AndAlso lizenz.PropertiesAsBool(23) Then
            Else
                glob_NurJubi = False
            End If
            ' When property 25 is set but the customer matches the excluded name, glob_RTModify
            ' keeps its previous value.
            If licence.Trim.Length > 19 AndAlso lizenz.PropertiesAsBool(25) Then
                If lizenz.customer.ToUpper <> "TELVONIX" Then glob_RTModify = True
            Else : glob_RTModify = False
            End If


            glob_zinsvektor = False
            ' Properties 26 to 28 sit in their own Try blocks, so a failure reading one of them
            ' does not skip the flags after it; glob_DAV2004R is only set here, never cleared.
            Try
                If lizenz.PropertiesAsBool(26) Then glob_zinsvektor = True
            Catch ex As Exception

            End Try
            Try
                If lizenz.PropertiesAsBool(27) Then glob_DAV2004R = True
            Catch ex As Exception

            End Try
            glob_ZeitRente = False
            glob_7jahreZins = False
            'Rückstellungsmodell: 7-Jahres-Zins wird im Rückstellungsmodell standardmäßig ausgewiesen
            Try
                ' Depends on glob_abogekuendigt set by the caller: an active Kommunal Landesabo
                ' always shows the 7-year rate, otherwise property 28 decides.
                If glob_beamt And Not glob_abogekuendigt And glob_haslandesabo Then
                    glob_7jahreZins = True
                Else
                    If lizenz.PropertiesAsBool(28) Then glob_7jahreZins = True
                End If
            Catch ex As Exception

            End Try
            ' One specific licence string forces glob_NurAtz on.
            If licence = "langm1s60tqgnssthn" Then glob_NurAtz = True
            If Not glob_NurAtz And glob_atz Then interimNurATZ = True Else interimNurATZ = False
            ' Property 29, which also enables globRT2018G above, makes glob_JubilaeumAb follow
            ' glob_NurJubi or glob_Jubilaeum.
            If lizenz.PropertiesAsBool(29) Then glob_JubilaeumAb = glob_NurJubi Or glob_Jubilaeum Else glob_JubilaeumAb = False

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' DBNull and Nothing become "", anything else is converted with ToString and trimmed, e.g. "
    ''' 42 " gives "42".
    ''' </summary>
    Friend Function fld2str(ByVal wert As Object) As String
        If IsDBNull(wert) OrElse wert Is Nothing _
        Then
            fld2str = ""
        Else
            fld2str = wert.ToString.Trim()
        End If

    End Function

    ''' <summary>
    ''' Stores each person's year-on-year increase: the row for age n gets twg and Bwg minus those
    ''' of the same persid at age n-1, e.g. 1200 at 41 and 1000 at 40 give zuftw 200 at 41. On SQL
    ''' Server the correlated subquery sets rows without a predecessor to NULL and fails if a
    ''' (persid, AlterAmST) pair occurs twice; the Access join leaves such rows unchanged.
    ''' </summary>
    Friend Sub persTwZufPrintPR()
        If hpr5conn.server <> serverTyp.ACCESS Then
            hpr5conn.CallSQL("update perstw set zuftw = twg- (Select twg from perstw tw2 where tw2.persid=perstw.persid and tw2.AlterAmST=perstw.AlterAmST -1)", True, False)
            hpr5conn.CallSQL("update perstw set zufBw = Bwg- (Select Bwg from perstw tw2 where tw2.persid=perstw.persid and tw2.AlterAmST=perstw.AlterAmST -1)", True, False)
        Else
            hpr5conn.CallSQL("update perstw tw inner join perstw tw2 on tw.persid=tw2.persid and tw.AlterAmST=tw2.AlterAmST +1 set tw.zuftw=tw.twg-tw2.twg,tw.zufBw=tw.Bwg-tw2.Bwg", True, False)

        End If

    End Sub

    Friend Sub persTwZufPrintATZ()
        ' NULL atz values become 0 first, so the differences below are numeric rather than NULL.
        hpr5conn.CallSQL("update perstw set atz = 0 WHERE atz is null", True, False)
        ' On SQL Server zufATZ is always recomputed; on Access only when glob_atz is set.
        If hpr5conn.server <> serverTyp.ACCESS Then
            hpr5conn.CallSQL("update perstw set zufATZ = atz- (Select atz from perstw tw2 where tw2.persid=perstw.persid and tw2.AlterAmST=perstw.AlterAmST -1)", True, False)
        Else
            If glob_atz Then hpr5conn.CallSQL("update perstw tw inner join perstw tw2 on tw.persid=tw2.persid and tw.AlterAmST=tw2.AlterAmST +1 set tw.zufATZ=tw.atz-tw2.atz", True, False)
        End If


    End Sub

    ''' <summary>
    ''' Prompts only when a Crystal Reports runtime is installed and its version differs from
    ''' assemblyVersion; with no runtime found getVersionOfCR returns "" and nothing happens.
    ''' </summary>
    Public Sub updateCrystalReports(ByVal assemblyVersion As String, ByVal file32 As String, ByVal file64 As String)
        Try
            Dim versionCR As String = getVersionOfCR()
            If versionCR <> "" And versionCR <> assemblyVersion Then
                Dim url = "https://origin-az.softwaredownloads.sap.com/public/file/"
                ' The 64-bit or 32-bit installer file name is appended to the download base,
                ' chosen by is64Bit from init.
                If is64Bit Then
                    url = url & file64
                Else
                    url = url & file32
                End If
                Dim msgRet = MsgBox("Die Crystal Reports Laufzeit-Umgebung ist nicht mehr auf dem neuesten Stand." &
                                    vbNewLine & "Bitte installieren Sie die neue Laufzeitumgebung und deinstallieren Sie davor die alte Crystal Reports Laufzeitumgebung." &
                                    vbNewLine & "Sie benötigen dazu Administrator-Berechtigungen. Jetzt herunterladen?", MsgBoxStyle.YesNo)

                If msgRet = MsgBoxResult.Yes Then
                    ' The chosen file is deleted first; TLS 1.2 is then forced for the download,
                    ' which the browser control saves through its own Save As dialog, and
                    ' afterwards the path chosen here is started with its associated program.
                    Dim sfdFileDialog As New SaveFileDialog()
                    sfdFileDialog.Filter = "MSI-Datei|*.MSI"
                    If sfdFileDialog.ShowDialog() = DialogResult.OK Then
                        If My.Computer.FileSystem.FileExists(sfdFileDialog.FileName) Then My.Computer.FileSystem.DeleteFile(sfdFileDialog.FileName)
                        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                        Dim wb As System.Windows.Forms.WebBrowser = New WebBrowser()
                        wb.Navigate(url)

                        wb.ShowSaveAsDialog()
                        wb.Show()


                        System.Diagnostics.Process.Start(sfdFileDialog.FileName)

                    End If

                End If

            End If
        Catch ex As Exception
            ' Every error in the check or the download is shown as a message, not thrown.
            MsgBox(ex.Message)
        End Try

    End Sub

    Public Function getVersionOfCR() As String
        ' Scans the uninstall entries in the registry view of the current process and returns the
        ' DisplayVersion of the first entry whose DisplayName contains the runtime name, or ""
        ' when none matches. Each entry is also written to the console.
        Using installedSoftware As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall")
            For Each softwareName As String In installedSoftware.GetSubKeyNames()
                Dim key As RegistryKey = installedSoftware.OpenSubKey(softwareName)
                Console.WriteLine(key.Name & ": " & key.GetValue("DisplayName"))
                If key.GetValue("DisplayName") <> Nothing AndAlso
                    key.GetValue("DisplayName").ToString.Contains("SAP Crystal Reports runtime engine") Then
                    Return key.GetValue("DisplayVersion")
                End If
            Next
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' Each entry joins an assembly version and a second value with "|"; neither is read in this
    ''' module.
    ''' </summary>
    Friend CRVersions() As String = {"13.0.4000.0|692fbea5521e1304", "13.0.2000.0|692fbea5521e1304"}

End Module

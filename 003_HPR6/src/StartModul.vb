Option Explicit On
Imports System.Runtime.InteropServices
Imports System.IO


''' <summary>
''' Prepares the application at startup and keeps its data database at the current schema release.
''' readLicenceProperties turns the licence into module-wide feature flags and builds the
''' lizenzierteKomponenten summary that other code reads. setDatabasesPath has to run before
''' checkDatabases, because it sets DATA_MDB and DATA_MDB_RTN, which checkDatabases tests.
''' checkDatabases walks a numbered chain of convertDBtoNNN steps. Each step is guarded by the
''' release stored in the sysPar row with Code 'Release' and is recorded through
''' updateSysparRelease. Smaller helpers save the grid layout, close the shared connections, clean
''' up the user tables and handle the online updater.
''' </summary>
Module StartModul
    ''' <summary>
    ''' Holds the last database problem found by checkDatabases, as German text for display. Each
    ''' error branch there writes it, and nothing in this module clears it when a check succeeds, so
    ''' an old message can remain after a later successful run.
    ''' </summary>
    Friend dataBaseErrorText As String

    ''' <summary>
    ''' Windows API query that reports whether the machine considers itself connected; a nonzero
    ''' return means connected. Only checkForUpdate uses it, and only its return value is evaluated,
    ''' not the connection-type flags.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef dwflags As Long, ByVal dwReserved As Long) As Long

    ''' <summary>
    ''' Shows a hint when an update is available, under three conditions: the runtime's major
    ''' version is 2, the machine reports a connection, and the sysPar setting searchUpdatesOnStart
    ''' reads exactly 'True'. Any exception, including one from the update check itself, is caught
    ''' and ignored, so this method cannot interrupt startup.
    ''' </summary>
    Friend Sub checkForUpdate()
        Try
            If Not System.Environment.Version.Major = 2 Then Exit Sub
            Dim bln As Long
            Dim lngFlags As Long
            ' lngFlags receives connection-type bits that are never inspected. A nonzero return is
            ' treated as True by the If below.
            bln = InternetGetConnectedState(lngFlags, 0)

            If bln Then
                ' The setting is compared with the literal 'True' by String.Equals, which is
                ' case-sensitive, so a stored 'true' does not enable the check. 'False' is passed
                ' as the default value for the lookup.
                bln = sysparFNC.getSysPar("searchUpdatesOnStart", "False").Equals("True")

                If bln Then

                    Dim isUpdate As OnlineUpdate

                    isUpdate = checkUpdate()
                    ' The result collection of checkUpdate is indexed by 'Version'. A truthy entry
                    ' there triggers the hint that directs the user to the help menu.
                    If isUpdate.result("Version") Then
                        MsgBox("Es ist ein Update vorhanden. Installieren Sie es über 'Hilfe->Nach Aktualisierungen suchen'.")
                    End If

                End If

            End If
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Turns a licence string into the global feature flags and the multi-line
    ''' lizenzierteKomponenten summary shown to the user. Order matters here. The basic flags and
    ''' summary lines are built first. Then the ATZ-only and jubilee-only modes (prepareNurATZ,
    ''' prepareNurJubi) overwrite parts of both. Later steps then prepend or append further lines.
    ''' Flags from index 18 on are read only when the trimmed licence is long enough. An exception
    ''' stops evaluation silently and leaves the flags as far as they were set. Finally always
    ''' restores the cursor.
    ''' </summary>
    Friend Sub readLicenceProperties(ByVal licence As String)
        Dim myLizenz As New lizenz

        ' The wait cursor is set before the Try, so Finally resets it even when the empty-licence
        ' check below exits early.
        Cursor.Current = Cursors.WaitCursor
        Try

            ' A Nothing or empty licence exits without touching any flag, so values from a
            ' previous call stay in force.
            If licence Is Nothing OrElse licence.Length = 0 Then
                Exit Sub
            End If
            ' extract_lizinfo parses the trimmed string. Every later myLizenz property and
            ' PropertiesAsBool(n) lookup in this method reads from this parse, so it must come
            ' first.
            myLizenz.extract_lizinfo(licence.Trim())

            PrConst.customer = myLizenz.customer
            noOfLicences = myLizenz.NoOfLicences
            ' The trimmed licence text is kept in the global licensString; PrConst.customer is
            ' assigned again further down after the version flags are reset.
            licensString = licence.Trim

            ' Computed before the component list is built, because the Landesbesoldung line below
            ' compares buf_maxBekanntAB with the current time.
            buf_maxBekanntAB = handleDownGradesLandesbesoldung()

            ' The demo state comes only from the parsed licence. It is set on every non-empty
            ' call, so switching from a demo to a full licence clears it.
            If myLizenz.isDemo Then
                isDemoLizenz = True

            Else
                isDemoLizenz = False
            End If

            Produkt.ausbauStufe(myLizenz)


            ' Most customer-specific flags are cleared before the Select Case below, so evaluating
            ' another licence in the same session does not keep the previous customer's settings.
            ' The Select Case then turns on the flags of at most one case.
            PrConst.showRentnerEndalter = False

            PrConst.customer = myLizenz.customer
            PrConst.EVTAVIKVersion = False
            PrConst.BRIVOFENVersion = False
            PrConst.LANNERENVersion = False
            PrConst.TORLALINVersion = False
            PrConst.lanlalixVersion = False
            PrConst.ZENLEZOVersion = False
            PrConst.SelreLorVersion = False
            PrConst.IxvizaVersion = False
            glob_DAV2004R = False
            PrConst.BSSleereUmsetzungslogik = False

            ' The menu entry and its separator default to the development-environment setting. One
            ' customer case below forces them visible regardless.
            FrmBestand.mnuEvtenor.Visible = isEntwUmgebung
            FrmBestand.sepEvtenor.Visible = isEntwUmgebung

            ' Lower-casing the customer code makes the match independent of case. Several codes
            ' share one case. Some cases also replace PrConst.customer with a different upper-case
            ' name, which is what later code sees instead of the licence code.
            Select Case myLizenz.customer.ToLower()
                Case "kdzw", "zvkf", "veda"
                    PrConst.BSSleereUmsetzungslogik = True
                Case "scrf"
                    PrConst.ValdaroVersion = True

                Case "brpg"
                    PrConst.IxvizaVersion = True
                    glob_DAV2004R = True
                Case "koag"
                    PrConst.SelreLorVersion = True
                    glob_DAV2004R = True
                Case "bvkm"
                    PrConst.LANNERENVersion = True
                    PrConst.showRentnerEndalter = True
                    PrConst.customer = "LANNEREN"
                    glob_DAV2004R = True
                Case "torlalin"
                    PrConst.TORLALINVersion = True
                    PrConst.customer = "TORLALIN"

                Case "imfb"
                    PrConst.BRIVOFENVersion = True
                    PrConst.customer = "BRIVOFEN"
                Case "gfsm"
                    PrConst.lanlalixVersion = True

                Case "zenlezo"
                    PrConst.ZENLEZOVersion = True
                Case "evtavik", "kzvn"
                    PrConst.EVTAVIKVersion = True

                Case "bcgk"
                    PrConst.ZALTETIXVersion = True


                Case "stmw"
                    PrConst.TRIERVERSION = True
                    FrmBestand.mnuEvtenor.Visible = True
                    FrmBestand.sepEvtenor.Visible = True

            End Select

            ' In the development environment two of the customer flags are switched off again
            ' after the Select Case.
            If isEntwUmgebung Then
                PrConst.TORLALINVersion = False
                PrConst.BRIVOFENVersion = False
                If PrConst.TORLALINVersion Then
                    frmBestandFunc.globFrmBestand.lblDebug.Text = "TORLALIN Debug Modus"
                    frmBestandFunc.globFrmBestand.lblDebug.Visible = True
                End If
                If BRIVOFENVersion Then
                    frmBestandFunc.globFrmBestand.lblDebug.Text = "BRIVOFEN Debug Modus"
                    frmBestandFunc.globFrmBestand.lblDebug.Visible = True

                End If
            End If


            ' The default table name starts as the demo value and is overwritten by each licensed
            ' table in turn, so the last matching flag wins. With flags 8 and 29 both set, the
            ' name assigned under flag 29 remains. Each table also gets its own global flag, which
            ' is set or cleared on every call.
            PrConst.defaultRichttafel = "Demorichttafel"
            If myLizenz.PropertiesAsBool(8) Then
                GlobalVars.globRT98Tafel = True
                PrConst.defaultRichttafel = "Heubeck1998"
            Else
                GlobalVars.globRT98Tafel = False
            End If
            ' Flag 7 is checked after flag 8 and before flag 29, so its table name only survives
            ' when flag 29 is off.
            If myLizenz.PropertiesAsBool(7) Then
                GlobalVars.globRT2005G = True
                PrConst.defaultRichttafel = "Heubeck2005G"
            Else
                GlobalVars.globRT2005G = False
            End If
            If myLizenz.PropertiesAsBool(29) Then
                GlobalVars.globRT2018G = True
                PrConst.defaultRichttafel = "Heubeck2018G"
            Else
                GlobalVars.globRT2018G = False
            End If

            ' The present-value method is enabled by either flag 30 or flag 6. Flag 30 also
            ' decides glob_JubilaeumAb at the end of this method.
            If myLizenz.PropertiesAsBool(30) Or myLizenz.PropertiesAsBool(6) Then
                GlobalVars.quotBarwertverfahren = True
            Else
                GlobalVars.quotBarwertverfahren = False
            End If

            ' Without licence flag 3, automation is still available in the development
            ' environment, because the flag falls back to isEntwUmgebung. The capture client under
            ' flag 17 works the same way.
            If myLizenz.PropertiesAsBool(3) = True Then

                glob_BerechnungsAutomatisierung = True
            Else
                glob_BerechnungsAutomatisierung = isEntwUmgebung
            End If

            ' The summary is rebuilt from scratch on every call. Each module below appends a line
            ' that ends in vbNewLine, and the clean-up near the end removes doubled and trailing
            ' breaks.
            PrAllg.lizenzierteKomponenten = ""

            If myLizenz.PropertiesAsBool(17) = True Then
                glob_ErfassungsClient = True
            Else
                glob_ErfassungsClient = isEntwUmgebung
            End If
            ' The Landesbesoldung line appears only when glob_beamt is set. Otherwise the
            ' subscription flag is forced off and no line is written, so non-civil-service
            ' installations never show this entry.
            If glob_beamt = True Then
                If myLizenz.PropertiesAsBool(14) = True Then
                    GlobalVars.glob_haslandesabo = True
                    ' If buf_maxBekanntAB is at or before the current moment, the line reads 'ohne
                    ' Aktualisierung'. Otherwise it reads 'Ja'. The subscription flag itself is
                    ' set in both cases.
                    If buf_maxBekanntAB <= Now Then
                        PrAllg.lizenzierteKomponenten += "Landesbesoldung: ohne Aktualisierung " + vbNewLine
                    Else
                        PrAllg.lizenzierteKomponenten += "Landesbesoldung: Ja" + vbNewLine

                    End If

                Else
                    GlobalVars.glob_haslandesabo = False
                    PrAllg.lizenzierteKomponenten += "Landesbesoldung: Nein" + vbNewLine
                End If
            Else
                GlobalVars.glob_haslandesabo = False

            End If

            ' Flags 5, 13 and 16 each set their module flag and write a Ja or Nein line.
            ' prepareNurATZ and prepareNurJubi below may later overwrite both the flag and the
            ' summary.
            If myLizenz.PropertiesAsBool(5) = True Then
                GlobalVars.glob_beih = True
                PrAllg.lizenzierteKomponenten += "Beihilfe: Ja" + vbNewLine
            Else
                GlobalVars.glob_beih = False
                PrAllg.lizenzierteKomponenten += "Beihilfe: Nein" + vbNewLine
            End If
            If myLizenz.PropertiesAsBool(13) = True Then
                GlobalVars.glob_atz = True
                PrAllg.lizenzierteKomponenten += "Altersteilzeit: Ja" + vbNewLine
            Else
                GlobalVars.glob_atz = False
                PrAllg.lizenzierteKomponenten += "Altersteilzeit: Nein" + vbNewLine
            End If
            If myLizenz.PropertiesAsBool(15) = True Then
            End If

            If myLizenz.PropertiesAsBool(16) Then
                glob_Jubilaeum = True
                PrAllg.lizenzierteKomponenten += "Jubiläumsrückstellung: Ja" + vbNewLine

            Else
                glob_Jubilaeum = False
                PrAllg.lizenzierteKomponenten += "Jubiläumsrückstellung: Nein" + vbNewLine

            End If

            ' Two specific licence strings switch jubilee and ATZ off and set glob_standard. Their
            ' summary lines were already written above, so those lines stay as they were. The
            ' comparison uses the untrimmed licence. Nothing in this method sets glob_standard to
            ' False.
            If licence = "ipvfkabni9mkmhkzkwg7e" Or licence = "ipvf9r0ezkkkgnbh3k" Then
                glob_Jubilaeum = False
                glob_atz = False
                glob_standard = True
            End If

            ' option_eakte has to be set before prepareNurATZ and prepareNurJubi run, because both
            ' read it when they rewrite the summary.
            If myLizenz.PropertiesAsBool(9) = True Then
                option_eakte = True
                PrAllg.lizenzierteKomponenten += "el. Akte: Ja" + vbNewLine

            Else
                option_eakte = False
                PrAllg.lizenzierteKomponenten += "el. Akte: Nein" + vbNewLine

            End If
            ' Flag 10 sets option_gutachten without adding a summary line.
            If myLizenz.PropertiesAsBool(10) = True Then
                option_gutachten = True
            Else
                option_gutachten = False
            End If
            ' Only the positive case adds a line for the user administration. Without the flag the
            ' summary says nothing about it.
            If myLizenz.PropertiesAsBool(11) = True Then
                glob_BV = True
                PrAllg.lizenzierteKomponenten += "Benutzerverwaltung: Ja" + vbNewLine

            Else
                glob_BV = False

            End If
            ' Flags 4 and 12 each write a Ja or Nein line. prepareNurATZ and prepareNurJubi clear
            ' both module flags again if one of those modes is active.
            If myLizenz.PropertiesAsBool(4) Then
                glob_bestandsHochrechnung = True
                PrAllg.lizenzierteKomponenten += "Bestandshochrechnung: Ja" + vbNewLine
            Else
                PrAllg.lizenzierteKomponenten += "Bestandshochrechnung: Nein" + vbNewLine
                glob_bestandsHochrechnung = False
            End If

            If myLizenz.PropertiesAsBool(12) Then
                glob_Kostenaufteilung = True

                PrAllg.lizenzierteKomponenten += "Produktaufteilung: Ja" + vbNewLine
            Else
                PrAllg.lizenzierteKomponenten += "Produktaufteilung: Nein" + vbNewLine
                glob_Kostenaufteilung = False
            End If
            ' Reset before the length-gated block, so a short licence does not keep a previous
            ' value. Flag 20 below, or the customer-specific version flag, can turn it on.
            glob_AltersVerschiebung = False

            'Nur ATZ
            If licence.Trim.Length > 18 Then
                ' Flags 18 to 20 are read only when the trimmed licence has more than 18
                ' characters. With a shorter licence, glob_NurAtz and glob_Revision keep whatever
                ' value they had before this call.
                If myLizenz.PropertiesAsBool(18) Then
                    ' prepareNurATZ replaces the summary built so far with an ATZ-only list and
                    ' switches the other modules off. It reads option_eakte and glob_Jubilaeum,
                    ' which is why it runs only after flags 9 and 16 have set them.
                    prepareNurATZ()
                Else
                    glob_NurAtz = False
                End If

                If myLizenz.PropertiesAsBool(19) = True Then

                    ' Revision mode clears the default table name and the globRT98Tafel and
                    ' globRT2005G flags that were set above. It can only do so because it runs
                    ' after them.
                    glob_Revision = True
                    PrConst.defaultRichttafel = ""
                    globRT98Tafel = False
                    globRT2005G = False

                Else
                    glob_Revision = False
                End If
                If myLizenz.PropertiesAsBool(20) Then
                    glob_AltersVerschiebung = True
                End If

            End If
            ' The customer-specific version flag forces glob_AltersVerschiebung on regardless of
            ' licence length or flag 20.
            If PrConst.LANNERENVersion Then glob_AltersVerschiebung = True
            ' SQL Server use is decided again on every call. It is off by default, forced on by
            ' the customer-specific version flag, or turned on by licence flag 21 when standard
            ' mode is not active.
            glob_SQLSERVER = False

            If PrConst.LANNERENVersion Then
                glob_SQLSERVER = True

            End If

            If licence.Trim.Length > 18 Then

                If myLizenz.PropertiesAsBool(21) AndAlso glob_standard = False Then
                    glob_SQLSERVER = True
                    ' This line and the Prognose and Planungsbaustein lines below are prepended,
                    ' not appended, so the later ones end up at the top. With flags 21 and 22 set,
                    ' the summary starts with 'Prognose: Ja' followed by 'MS SQL Server: Ja'.
                    PrAllg.lizenzierteKomponenten = "MS SQL Server: Ja" + vbNewLine + PrAllg.lizenzierteKomponenten

                End If
            End If

            ' Flags 22 to 25 require more than 19 characters. The AndAlso skips PropertiesAsBool
            ' for shorter licences, and the Else branches then clear the related flags.
            If licence.Trim.Length > 19 AndAlso myLizenz.PropertiesAsBool(22) Then
                glob_prognose = True
                PrAllg.lizenzierteKomponenten = "Prognose: Ja" + vbNewLine + PrAllg.lizenzierteKomponenten
            Else
                PrAllg.lizenzierteKomponenten = "Prognose: Nein" + vbNewLine + PrAllg.lizenzierteKomponenten
                glob_prognose = False
            End If

            If licence.Trim.Length > 19 AndAlso myLizenz.PropertiesAsBool(23) Then
                ' prepareNurJubi empties the summary and writes only the electronic-file and
                ' jubilee lines. Everything added so far is dropped, including the Prognose line
                ' just above.
                prepareNurJubi()
            Else
                glob_NurJubi = False
            End If
            If licence.Trim.Length > 19 AndAlso myLizenz.PropertiesAsBool(24) Then
                ' The planning module implies forecasting, so glob_prognose is forced on even when
                ' flag 22 was off. The Prognose: Nein line written above stays in the summary.
                glob_Planungsbaustein = True
                glob_prognose = True
                PrAllg.lizenzierteKomponenten = "Planungsbaustein: Ja" + vbNewLine + PrAllg.lizenzierteKomponenten
            Else
                glob_Planungsbaustein = False
            End If
            ' With flag 25 set and customer code 'STKO', glob_RTModify keeps its previous value
            ' instead of being set. Without the flag it is cleared.
            If licence.Trim.Length > 19 AndAlso myLizenz.PropertiesAsBool(25) Then
                If myLizenz.customer.ToUpper <> "STKO" Then
                    glob_RTModify = True
                End If
            Else
                glob_RTModify = False
            End If

            ' Each of the following lookups sits in its own Try. A failing flag read therefore
            ' leaves the default assigned just before it, and evaluation continues with the next
            ' flag.
            glob_zinsvektor = False
            Try

                If myLizenz.PropertiesAsBool(26) Then
                    glob_zinsvektor = True
                    ' These lines begin with vbNewLine, while earlier lines end with one. Where
                    ' the two meet, a blank line appears, and the Replace below collapses it.
                    PrAllg.lizenzierteKomponenten += vbNewLine + "Zinskurve Folgejahre: Ja"
                Else
                    PrAllg.lizenzierteKomponenten += vbNewLine + "Zinskurve Folgejahre: Nein"

                End If
            Catch ex As Exception

            End Try

            ' The customer-specific version flag forces the interest-curve flag on after the
            ' licence lookup. No summary line reflects this override.
            If PrConst.LANNERENVersion Then
                glob_zinsvektor = True
            End If
            Try

                ' Flag 27 can only turn glob_DAV2004R on. The value set by the customer Select
                ' Case above is never cleared here.
                If myLizenz.PropertiesAsBool(27) Then
                    glob_DAV2004R = True


                End If
            Catch ex As Exception

            End Try
            glob_ZeitRente = False

            glob_7jahreZins = False
            Try
                ' Civil-service installations with an active, uncancelled state subscription get
                ' the comparison calculation automatically and add no summary line. Only in the
                ' other case does flag 28 decide, and then it also reports the result.
                If glob_beamt And Not glob_abogekuendigt And GlobalVars.glob_haslandesabo Then
                    GlobalVars.glob_7jahreZins = True
                Else
                    If myLizenz.PropertiesAsBool(28) Then
                        glob_7jahreZins = True
                        PrAllg.lizenzierteKomponenten += vbNewLine + "Vergleichsberechnung: Ja"

                    Else
                        PrAllg.lizenzierteKomponenten += vbNewLine + "Vergleichsberechnung: Nein"
                    End If
                End If

            Catch ex As Exception

            End Try
            ' Flag 32 is read outside any inner Try, so a failing lookup here ends the whole
            ' evaluation through the outer Catch.
            If myLizenz.PropertiesAsBool(32) Then
                glob_liquiditaet = True
                PrAllg.lizenzierteKomponenten += vbNewLine + "Wahrscheinliche Verpflichtungen: Ja"

            Else
                glob_liquiditaet = False
                PrAllg.lizenzierteKomponenten += vbNewLine + "Wahrscheinliche Verpflichtungen: Nein"

            End If
            ' The customer-specific version flag forces the comparison calculation on, whatever
            ' the branch above decided.
            If PrConst.LANNERENVersion Then
                glob_7jahreZins = True
            End If

            ' Collapses the doubled line break where a line ending in vbNewLine meets one starting
            ' with vbNewLine. For example, 'A: Ja' + CRLF + CRLF + 'B: Nein' becomes 'A: Ja' +
            ' CRLF + 'B: Nein'.
            PrAllg.lizenzierteKomponenten = PrAllg.lizenzierteKomponenten.Replace(vbNewLine + vbNewLine, vbNewLine)
            ' vbNewLine is CR followed by LF, which is why exactly two characters are cut from the
            ' end.
            If PrAllg.lizenzierteKomponenten.EndsWith(vbNewLine) Then
                PrAllg.lizenzierteKomponenten = PrAllg.lizenzierteKomponenten.Substring(0, PrAllg.lizenzierteKomponenten.Length - 2)
            End If
            ' One specific licence string forces ATZ-only mode even when flag 18 did not call
            ' prepareNurATZ. The summary and the other module flags are not rewritten for it.
            If licence = "langm1s60tqgnssthn" Then
                GlobalVars.glob_NurAtz = True
            End If
            ' interimNurATZ marks ATZ licensed alongside other modules, that is, ATZ without the
            ' ATZ-only mode. It is computed after the forced ATZ-only case above, so that case is
            ' included.
            If Not GlobalVars.glob_NurAtz And GlobalVars.glob_atz Then
                interimNurATZ = True
            Else
                interimNurATZ = False
            End If

            ' Flag 30 enables glob_JubilaeumAb only when a jubilee mode is active. It is evaluated
            ' last so that a glob_NurJubi set by prepareNurJubi counts as well.
            If myLizenz.PropertiesAsBool(30) Then
                glob_JubilaeumAb = (GlobalVars.glob_NurJubi Or GlobalVars.glob_Jubilaeum)
            Else
                glob_JubilaeumAb = False
            End If

        Catch ex As Exception

        Finally
            ' Runs on every exit path, including the early Exit Sub and a swallowed exception, so
            ' the wait cursor never stays visible.
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Switches to ATZ-only mode. The summary is replaced by an ATZ line plus electronic-file and
    ''' jubilee lines taken from the current option_eakte and glob_Jubilaeum, and every other module
    ''' flag is switched off. Callers must have set those two flags first; readLicenceProperties
    ''' does so before it calls here.
    ''' </summary>
    Friend Sub prepareNurATZ()
        PrAllg.lizenzierteKomponenten = "Altersteilzeit: Ja" + vbNewLine

        If option_eakte Then
            PrAllg.lizenzierteKomponenten += "elektronische Akte: Ja" + vbNewLine
        Else
            PrAllg.lizenzierteKomponenten += "elektronische Akte: Nein" + vbNewLine

        End If
        If glob_Jubilaeum Then
            PrAllg.lizenzierteKomponenten += "Jubiläumsrückstellung: Ja" + vbNewLine

        Else
            PrAllg.lizenzierteKomponenten += "Jubiläumsrückstellung: Nein" + vbNewLine
        End If
        glob_NurAtz = True
        glob_atz = True
        glob_Kostenaufteilung = False
        glob_bestandsHochrechnung = False
        option_gutachten = False
        glob_haslandesabo = False
        glob_beih = False
        glob_NurJubi = False

    End Sub

    ''' <summary>
    ''' Undoes prepareNurATZ by evaluating the licence held in licenceString again from the start.
    ''' This rebuilds every flag and the summary instead of restoring individual values.
    ''' </summary>
    Friend Sub prepareNurATZRollBack()
        readLicenceProperties(licenceString)
    End Sub

    ''' <summary>
    ''' Switches to jubilee-only mode. ATZ and the other modules are turned off, glob_NurJubi and
    ''' glob_Jubilaeum are turned on, and the summary contains only the electronic-file and jubilee
    ''' lines. The summary is cleared first, so no line from readLicenceProperties survives.
    ''' </summary>
    Friend Sub prepareNurJubi()
        PrAllg.lizenzierteKomponenten = ""

        glob_NurAtz = False
        glob_atz = False
        glob_Kostenaufteilung = False
        glob_bestandsHochrechnung = False
        option_gutachten = False
        glob_haslandesabo = False
        glob_beih = False
        glob_NurJubi = True
        glob_Jubilaeum = True
        If option_eakte Then
            PrAllg.lizenzierteKomponenten += "elektronische Akte: Ja" + vbNewLine
        Else
            PrAllg.lizenzierteKomponenten += "elektronische Akte: Nein" + vbNewLine

        End If
        If glob_Jubilaeum Then
            PrAllg.lizenzierteKomponenten += "Jubiläumsrückstellung: Ja" + vbNewLine

        Else
            PrAllg.lizenzierteKomponenten += "Jubiläumsrückstellung: Nein" + vbNewLine
        End If

    End Sub

    ''' <summary>
    ''' Result of checkLicence: ungültig when neither product code accepts the licence or an
    ''' exception occurs, abgelaufen when a code accepts it but it is expired, ok otherwise.
    ''' </summary>
    <ComVisible(False)>
    Friend Enum licenceState
        abgelaufen
        demo
        ok
        ungültig
    End Enum

    ''' <summary>
    ''' Validates a licence against product code 'PR65' first and falls back to 'PR50'. Expiry is
    ''' checked on the same lizenz object only after one code has accepted the string. Concatenating
    ''' with an empty string turns a Nothing licence into an empty one before each call.
    ''' </summary>
    Friend Function checkLicence(ByVal licence As String) As licenceState
        Try

            Dim res As Boolean = False
            Dim myLizenz As New lizenz()

            res = myLizenz.CheckLicence(licence & "", "PR65", True)


            If Not res Then
                res = myLizenz.CheckLicence(licence & "", "PR50", True)
                If Not res Then

                    Return licenceState.ungültig
                End If
            End If


            ' Expired is read from the lizenz instance filled by the last CheckLicence call, so it
            ' reflects whichever product code matched.
            If myLizenz.Expired Then
                Return licenceState.abgelaufen
            Else
                If res Then Return licenceState.ok
            End If
        Catch ex As Exception

        End Try
        ' Reached after any exception. A failure inside the check is reported as an invalid
        ' licence rather than thrown to the caller.
        Return licenceState.ungültig
    End Function


    ''' <summary>
    ''' Checks the data database and upgrades its schema step by step. Returns True when the chain
    ''' completes and the reference database file exists. The release stored in sysPar (Code
    ''' 'Release', column Wert) decides which convertDBtoNNN steps run. Each step is followed by
    ''' updateSysparRelease, so an interrupted run resumes at the first unrecorded step. A repairVN
    ''' above -1 overrides the starting release in memory only. Most of the body runs under On Error
    ''' Resume Next, so a failing step is skipped and the chain continues.
    ''' </summary>
    Friend Function checkDatabases(ByVal hpr5Conn As clsConn, ByVal repairVN As Integer) As Boolean
        ' errH only covers the Access file test below. From the next On Error statement on, errors
        ' are resumed instead of jumping to errH.
        On Error GoTo errH
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            ' A missing Access file records a message but does not stop the method. The sysPar
            ' read below then fails, and the method returns False.
            If Not System.IO.File.Exists(DATA_MDB) Then
                dataBaseErrorText = "Die Datei '" & DATA_MDB & "' wurde nicht gefunden!"
            End If

        End If
        ' From here to the reference-file test, every error is resumed at the next statement. A
        ' failing conversion or ALTER therefore does not abort the chain, and the release after it
        ' is still recorded.
        On Error Resume Next
        Dim rowSystem As DataRow

        ' The sysPar data set created here is also used to load the schema-only tables below. Its
        ' 'Release' row is the in-memory release that all guards compare against.
        Dim multiFunc As New clsMultiDS("Select * from sysPar where Code='Release'", "sysPar", hpr5Conn, False, Nothing, True)


        ' Rows(0) raises when sysPar has no 'Release' row. Under Resume Next, rowSystem stays
        ' Nothing, and the method returns False with that error's description.
        rowSystem = multiFunc.DataTable("sysPar").Rows(0)
        If rowSystem Is Nothing Then
            dataBaseErrorText = Err.Description
            Return False
        End If

        ' WHERE 1=2 returns no rows, so these tables carry only column lists. They are read once
        ' and passed to many steps, so they show the schema as it was before this run. A column
        ' added by an earlier step is still reported missing to a later step, which then sends its
        ' ALTER again.
        multiFunc.Add("SELECT * FROM Person WHERE 1=2", "Person", False, Nothing, True)
        Dim dtPerson As DataTable
        dtPerson = multiFunc.DataTable("Person")

        multiFunc.Add("SELECT * FROM PersErg WHERE 1=2", "PersErg", False, Nothing, True)
        Dim dtPersErg As DataTable
        dtPersErg = multiFunc.DataTable("PersErg")


        multiFunc.Add("SELECT * FROM PersTw WHERE 1=2", "persTW", False, Nothing, True)
        Dim dtPersTw As DataTable
        dtPersTw = multiFunc.DataTable("PersTw")


        multiFunc.Add("SELECT * FROM PersDyn WHERE 1=2", "PersDyn", False, Nothing, True)

        Dim dtPersDyn As DataTable
        dtPersDyn = multiFunc.DataTable("PersDyn")

        multiFunc.Add("SELECT * FROM PersJub WHERE 1=2", "PersJub", False, Nothing, True)
        Dim dtPersJub As DataTable
        dtPersJub = multiFunc.DataTable("PersJub")

        multiFunc.Add("SELECT * FROM Mandant WHERE 1=2", "Mandant", False, Nothing, True)
        Dim dtMandant As DataTable
        dtMandant = multiFunc.DataTable("Mandant")

        ' The override is not saved; it only lowers the in-memory release. Each
        ' updateSysparRelease call returns the stored value, so only the first step above repairVN
        ' runs again. With repairVN 100 and a stored 158, convertDBto101 runs, the call returns
        ' 158, and every later guard is skipped.
        If repairVN > -1 Then
            rowSystem("Wert") = repairVN
        End If

        ' Each block runs its conversion only while the release is below its number, then records
        ' that number. updateSysparRelease never lowers the stored value, so repeating a block
        ' cannot move the release backwards.
        If rowSystem("Wert") < 50 Then
            convertDBto51(hpr5Conn)
            multiFunc.DataTable("perstw").Select("1=2")

            rowSystem("Wert") = updateSysparRelease(50, hpr5Conn)
        End If

        If rowSystem("Wert") < 52 Then
            convertDBto52(hpr5Conn)


            rowSystem("Wert") = updateSysparRelease(52, hpr5Conn)
        End If

        If rowSystem("Wert") < 53 Then
            convertDBto53(hpr5Conn)


            rowSystem("Wert") = updateSysparRelease(53, hpr5Conn)
        End If

        If rowSystem("Wert") < 54 Then
            convertDBto54(hpr5Conn)


            rowSystem("Wert") = updateSysparRelease(54, hpr5Conn)
        End If
        If rowSystem("Wert") < 55 Then
            convertDBto55(hpr5Conn)


            rowSystem("Wert") = updateSysparRelease(55, hpr5Conn)
        End If
        If rowSystem("Wert") < 56 Then
            convertDBto56(hpr5Conn)


            rowSystem("Wert") = updateSysparRelease(56, hpr5Conn)
        End If

        If rowSystem("Wert") < 57 Then
            convertDBto57(hpr5Conn)


            rowSystem("Wert") = updateSysparRelease(57, hpr5Conn)
        End If

        If rowSystem("Wert") < 58 Then
            convertDBto58(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(58, hpr5Conn)
        End If

        If rowSystem("Wert") < 59 Then
            convertDBto59(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(59, hpr5Conn)
        End If

        If rowSystem("Wert") < 60 Then
            convertDBto60(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(60, hpr5Conn)
        End If

        If rowSystem("Wert") < 61 Then
            convertDBto62(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(61, hpr5Conn)
        End If

        If rowSystem("Wert") < 62 Then
            convertDBto61(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(62, hpr5Conn)
        End If
        If rowSystem("Wert") < 63 Then
            convertDBto63(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(63, hpr5Conn)
        End If
        If rowSystem("Wert") < 64 Then
            convertDBto64(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(64, hpr5Conn)
        End If

        If rowSystem("Wert") < 65 Then
            convertDBto65(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(65, hpr5Conn)
        End If

        If rowSystem("Wert") < 66 Then
            convertDBto66(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(66, hpr5Conn)
        End If

        If rowSystem("Wert") < 67 Then
            convertDBto67(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(67, hpr5Conn)
        End If

        If rowSystem("Wert") < 68 Then
            convertDBto68(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(68, hpr5Conn)
        End If

        If rowSystem("Wert") < 69 Then
            convertDBto69(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(69, hpr5Conn)
        End If

        If rowSystem("Wert") < 70 Then
            convertDBto70(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(70, hpr5Conn)
        End If
        If rowSystem("Wert") < 71 Then
            convertDBto71(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(71, hpr5Conn)
        End If

        If rowSystem("Wert") < 72 Then
            convertDBto72(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(72, hpr5Conn)
        End If

        If rowSystem("Wert") < 73 Then
            convertDBto73(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(73, hpr5Conn)
        End If
        If rowSystem("Wert") < 74 Then
            convertDBto74(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(74, hpr5Conn)
        End If

        If rowSystem("Wert") < 75 Then

            convertDBto75(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(75, hpr5Conn)
        End If
        ' From release 76 on, most steps receive the preloaded schema tables instead of querying
        ' their table themselves. Their column tests therefore see the schema from before this
        ' run.
        If rowSystem("Wert") < 76 Then
            convertDBto76(hpr5Conn, dtPersErg)
            rowSystem("Wert") = updateSysparRelease(76, hpr5Conn)
        End If
        If rowSystem("Wert") < 77 Then
            convertDBto77(hpr5Conn, dtPersTw)

            rowSystem("Wert") = updateSysparRelease(77, hpr5Conn)
        End If
        If rowSystem("Wert") < 78 Then
            convertDBto78(hpr5Conn, dtMandant)
            rowSystem("Wert") = updateSysparRelease(78, hpr5Conn)
        End If

        If rowSystem("Wert") < 79 Then
            convertDBto79(hpr5Conn, dtPersErg)
            rowSystem("Wert") = updateSysparRelease(79, hpr5Conn)
        End If

        If rowSystem("Wert") < 81 Then
            convertDBto81(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(81, hpr5Conn)
        End If

        If rowSystem("Wert") < 82 Then
            convertDBto82(hpr5Conn, dtPerson, dtPersJub)
            rowSystem("Wert") = updateSysparRelease(82, hpr5Conn)
        End If
        ' dtErgZinsen must be set on both paths, because steps 86, 113, 135 and 136 use it. Either
        ' convertDBto83 creates or reads the table, or it is loaded here as an empty schema.
        Dim dtErgZinsen As DataTable
        If rowSystem("Wert") < 83 Then
            dtErgZinsen = convertDBto83(hpr5Conn)
            rowSystem("Wert") = updateSysparRelease(83, hpr5Conn)
        Else

            multiFunc.Add("Select * from persErgZinsen where 1=2", "persErgZinsen", False, Nothing, True)
            dtErgZinsen = multiFunc.DataTable("persErgZinsen")

        End If
        If rowSystem("Wert") < 84 Then
            convertDBto84(hpr5Conn, dtPersErg)
            rowSystem("Wert") = updateSysparRelease(84, hpr5Conn)
        End If
        If rowSystem("Wert") < 85 Then
            convertDBto85(hpr5Conn, dtPerson, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(85, hpr5Conn)
        End If
        If rowSystem("Wert") < 86 Then
            convertDBto86(hpr5Conn, dtErgZinsen)

            rowSystem("Wert") = updateSysparRelease(86, hpr5Conn)
        End If

        If rowSystem("Wert") < 88 Then
            convertDBto88(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(88, hpr5Conn)
        End If

        ' Runs on every start for the customer-specific version, outside the release chain. Its
        ' own column tests decide what it still has to add.
        If PrConst.TORLALINVersion Then
            convertDBtoTORLALIN()
        End If
        If rowSystem("Wert") < 89 Then
            convertDBto89(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(89, hpr5Conn)
        End If
        If rowSystem("Wert") < 90 Then
            convertDBto90(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(90, hpr5Conn)
        End If
        If rowSystem("Wert") < 91 Then
            convertDBto91(hpr5Conn)

            rowSystem("Wert") = updateSysparRelease(91, hpr5Conn)
        End If
        If rowSystem("Wert") < 92 Then
            convertDBto92(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(92, hpr5Conn)
        End If
        If rowSystem("Wert") < 93 Then
            convertDBto93(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(93, hpr5Conn)
        End If
        If rowSystem("Wert") < 94 Then
            convertDBto94(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(94, hpr5Conn)
        End If
        If rowSystem("Wert") < 95 Then
            convertDBto95(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(95, hpr5Conn)
        End If
        If rowSystem("Wert") < 96 Then
            convertDBto96(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(96, hpr5Conn)
        End If

        If rowSystem("Wert") < 97 Then
            convertDBto97(hpr5Conn, dtPersTw)

            rowSystem("Wert") = updateSysparRelease(97, hpr5Conn)
        End If

        If rowSystem("Wert") < 98 Then
            convertDBto98(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(98, hpr5Conn)
        End If

        If rowSystem("Wert") < 99 Then
            convertDBto99(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(99, hpr5Conn)
        End If
        If rowSystem("Wert") < 100 Then
            convertDBto100(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(100, hpr5Conn)
        End If
        If rowSystem("Wert") < 101 Then
            convertDBto101(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(101, hpr5Conn)
        End If
        If rowSystem("Wert") < 102 Then
            convertDBto102(hpr5Conn, dtPersErg)

            rowSystem("Wert") = updateSysparRelease(102, hpr5Conn)
        End If
        If rowSystem("Wert") < 103 Then
            convertDBto103(hpr5Conn, dtPersTw)

            rowSystem("Wert") = updateSysparRelease(103, hpr5Conn)
        End If
        If rowSystem("Wert") < 104 Then
            convertDBto104(hpr5Conn)


            rowSystem("Wert") = updateSysparRelease(104, hpr5Conn)
        End If
        If rowSystem("Wert") < 105 Then
            convertDBto105(hpr5Conn, dtPersErg)


            rowSystem("Wert") = updateSysparRelease(105, hpr5Conn)
        End If
        If rowSystem("Wert") < 106 Then
            convertDBto106(hpr5Conn)


            rowSystem("Wert") = updateSysparRelease(106, hpr5Conn)
        End If
        If rowSystem("Wert") < 107 Then
            convertDBto107(hpr5Conn, dtPersErg)


            rowSystem("Wert") = updateSysparRelease(107, hpr5Conn)
        End If

        ' The absence of PersErg2 is handled inline. Err is cleared so that a failure of the Add
        ' below can be detected, and on error the table is created and the data set rebuilt.
        Dim dtPersErg2 As DataTable
        Err.Clear()
        multiFunc.Add("SELECT * FROM PersErg2 WHERE 1=2", "PersErg2", False, Nothing, True)
        If Err.Number Then


            hpr5Conn.CallSQL("Create Table PersErg2 (id counter primary key not null,persid long,ergProjektHead varchar(255), ergProjektText varchar(255),ergFlukPension bit, ergFlukBeih bit,ergFlukJubi bit)", True, False)

            ' Rebuilding multiFunc discards the tables loaded into the old data set. rowSystem is
            ' read again from sysPar, which also drops any repairVN override for the remaining
            ' steps.
            multiFunc = New clsMultiDS("Select * from sysPar where Code='Release'", "sysPar", hpr5Conn, False, Nothing, True)


            rowSystem = multiFunc.DataTable("sysPar").Rows(0)


            multiFunc.Add("SELECT * FROM PersErg2 WHERE 1=2", "PersErg2", False, Nothing, True)

        End If
        ' dtPersErg2 is loaded after the possible creation, so steps 108 to 138 see the PersErg2
        ' columns as they are at this point.
        dtPersErg2 = multiFunc.DataTable("PersErg2")
        If rowSystem("Wert") < 108 Then
            convertDBto108(dtPersErg2)

            rowSystem("Wert") = updateSysparRelease(108, hpr5Conn)
        End If
        If rowSystem("Wert") < 109 Then
            convertDBto109()

            rowSystem("Wert") = updateSysparRelease(109, hpr5Conn)
        End If
        If rowSystem("Wert") < 110 Then

            convertDBto110(dtPersErg2)

            rowSystem("Wert") = updateSysparRelease(110, hpr5Conn)
        End If
        If rowSystem("Wert") < 111 Then

            convertDBto111(dtPersErg2)

            rowSystem("Wert") = updateSysparRelease(111, hpr5Conn)
        End If
        If rowSystem("Wert") < 112 Then

            convertDBto112(dtPersErg2)

            rowSystem("Wert") = updateSysparRelease(112, hpr5Conn)
        End If

        ' For release 113 the number is recorded before convertDBto113 runs, the reverse of the
        ' order used by the other steps.
        If rowSystem("Wert") < 113 Then
            rowSystem("Wert") = updateSysparRelease(113, hpr5Conn)
            convertDBto113(dtPerson, dtPersErg2, dtErgZinsen)


        End If

        If rowSystem("Wert") < 114 Then
            convertDBto114()


            rowSystem("Wert") = updateSysparRelease(114, hpr5Conn)
        End If

        If rowSystem("Wert") < 115 Then
            convertDBto115(dtPersDyn, dtPersErg2)

            rowSystem("Wert") = updateSysparRelease(115, hpr5Conn)
        End If
        ' Releases 116 to 122 apply only to Access databases. On other servers these numbers are
        ' never recorded, but step 123 below moves the release past them, so they are never
        ' applied there later.
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            If rowSystem("Wert") < 116 Then
                convertDBto116(dtPersErg)

                rowSystem("Wert") = updateSysparRelease(116, hpr5Conn)
            End If
            If rowSystem("Wert") < 117 Then
                convertDBto117(dtPersDyn)

                rowSystem("Wert") = updateSysparRelease(117, hpr5Conn)
            End If
            If rowSystem("Wert") < 118 Then
                convertDBto118(dtPersErg2)
                rowSystem("Wert") = updateSysparRelease(118, hpr5Conn)
            End If
            If rowSystem("Wert") < 119 Then
                convertDBto119(dtPersErg2)


                rowSystem("Wert") = updateSysparRelease(119, hpr5Conn)
            End If
            If rowSystem("Wert") < 120 Then
                convertDBto120(dtPersErg2)


                rowSystem("Wert") = updateSysparRelease(120, hpr5Conn)
            End If
            If rowSystem("Wert") < 121 Then
                convertDBto121()
                rowSystem("Wert") = updateSysparRelease(121, hpr5Conn)
            End If
            If rowSystem("Wert") < 122 Then
                convertDBto122()
                rowSystem("Wert") = updateSysparRelease(122, hpr5Conn)

            End If

        End If

        If rowSystem("Wert") < 123 Then
            convertDBto123(hpr5Conn, dtPersErg2)
            rowSystem("Wert") = updateSysparRelease(123, hpr5Conn)

        End If
        ' Release 124 has no conversion; only the number is recorded.
        If rowSystem("Wert") < 124 Then
            rowSystem("Wert") = updateSysparRelease(124, hpr5Conn)

        End If
        If rowSystem("Wert") < 125 Then
            convertDBto125(hpr5Conn, dtPersDyn)
            rowSystem("Wert") = updateSysparRelease(125, hpr5Conn)

        End If

        ' PersJubAllgemein is loaded after step 125, which creates it on its first run. Steps 135
        ' and 136 receive this schema-only table.
        Dim dtPersJubAllgemein As DataTable
        multiFunc.Add("SELECT * FROM PersjubAllgemein WHERE 1=2", "PersJubAllgemein", False, Nothing, True)
        dtPersJubAllgemein = multiFunc.DataTable("PersJubAllgemein")

        If rowSystem("Wert") < 126 Then
            convertDBto126(hpr5Conn, dtPersDyn)
            rowSystem("Wert") = updateSysparRelease(126, hpr5Conn)

        End If

        If rowSystem("Wert") < 127 Then
            convertDBto127(hpr5Conn, dtPersErg2)
            rowSystem("Wert") = updateSysparRelease(127, hpr5Conn)

        End If
        If rowSystem("Wert") < 128 Then
            convertDBto128(hpr5Conn, dtPersTw)
            rowSystem("Wert") = updateSysparRelease(128, hpr5Conn)
        End If
        If rowSystem("Wert") < 129 Then
            convertDBto129(hpr5Conn, dtPerson)
            rowSystem("Wert") = updateSysparRelease(129, hpr5Conn)
        End If
        If rowSystem("Wert") < 130 Then
            convertDBto130(hpr5Conn, dtPersErg2, dtPersTw)
            rowSystem("Wert") = updateSysparRelease(130, hpr5Conn)
        End If

        If rowSystem("Wert") < 131 Then
            convertDBto131(hpr5Conn, dtPersErg2)
            rowSystem("Wert") = updateSysparRelease(131, hpr5Conn)
        End If
        If rowSystem("Wert") < 132 Then
            convertDBto132(hpr5Conn, dtPersErg2)
            rowSystem("Wert") = updateSysparRelease(132, hpr5Conn)
        End If
        If rowSystem("Wert") < 133 Then
            convertDBto133(hpr5Conn, dtPersTw)
            rowSystem("Wert") = updateSysparRelease(133, hpr5Conn)
        End If
        If rowSystem("Wert") < 134 Then
            convertDBto134(hpr5Conn, dtPersErg2)
            rowSystem("Wert") = updateSysparRelease(134, hpr5Conn)
        End If
        If rowSystem("Wert") < 135 Then
            convertDBto135(hpr5Conn, dtPersJub, dtPersJubAllgemein, dtErgZinsen, dtPerson)
            rowSystem("Wert") = updateSysparRelease(135, hpr5Conn)
        End If
        If rowSystem("Wert") < 136 Then
            convertDBto136(hpr5Conn, dtMandant, dtPersJub, dtPersJubAllgemein, dtErgZinsen, dtPerson)

            rowSystem("Wert") = updateSysparRelease(136, hpr5Conn)
        End If
        If rowSystem("Wert") < 137 Then
            convertDBto137(hpr5Conn, dtPersErg2, dtPerson)

            rowSystem("Wert") = updateSysparRelease(137, hpr5Conn)
        End If
        If rowSystem("Wert") < 138 Then
            convertDBto138(hpr5Conn, dtPerson, dtPersErg2)

            rowSystem("Wert") = updateSysparRelease(138, hpr5Conn)
        End If
        ' Releases below 140 go through the structural conversion convertHPR5ToHPR6. On success, a
        ' message asks the user to check the calculation bases, and the release is set to 140. On
        ' failure, an error message is shown and the method returns False before any later step
        ' runs.
        If rowSystem("Wert") < 140 Then

            If convertHPR5ToHPR6(hpr5Conn, dtPerson, dtPersErg2, dtPersErg) Then
                Dim meldung As String = "Die Datenbank wurde auf die Version HPR6 aktualisiert. Bitte prüfen Sie die Rechengrundlagen"
                ' glob_prognose comes from readLicenceProperties. The licence must therefore be
                ' evaluated before this check, or the message will not mention the forecast
                ' entries.
                If glob_prognose Then
                    meldung += " und die Prognoseeinträge"
                End If

                MsgBox(meldung, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Else
                Dim meldung As String = "Die Datenbank konnte nicht auf die Version HPR6 aktualisiert werden. Bitte wenden Sie sich an den Support"

                If glob_prognose Then
                    meldung += " und die Prognoseeinträge"
                End If
                MsgBox(meldung, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                ' On failure the stored release is raised to 138 if it is lower, and saved. Steps
                ' up to 138 are not repeated, but the conversion guarded by 140 is attempted again
                ' on the next start.
                If rowSystem("wert") < 138 Then
                    rowSystem("wert") = "138"
                    multiFunc.Update("sysPar")
                End If
                Return False
            End If

            rowSystem("Wert") = updateSysparRelease(140, hpr5Conn)
        End If

        ' From release 141 on, the guards read the column as 'wert' in lower case. DataRow access
        ' by name ignores case, so this is the same Wert column.
        If rowSystem("wert") < 141 Then

            convertDBTo141(hpr5Conn, dtPerson)

            rowSystem("wert") = updateSysparRelease(141, hpr5Conn)
        End If

        If rowSystem("wert") < 142 Then

            convertDBTo142(hpr5Conn)

            rowSystem("wert") = updateSysparRelease(142, hpr5Conn)
        End If

        If rowSystem("wert") < 143 Then
            convertDBTo143(hpr5Conn)

            rowSystem("wert") = updateSysparRelease(143, hpr5Conn)
        End If

        If rowSystem("wert") < 144 Then
            convertDBTo144(hpr5Conn, dtMandant)

            rowSystem("wert") = updateSysparRelease(144, hpr5Conn)
        End If
        If rowSystem("wert") < 145 Then
            convertDBTo145(hpr5Conn)
            rowSystem("wert") = updateSysparRelease(145, hpr5Conn)
        End If
        If rowSystem("wert") < 146 Then
            convertDBTo146(hpr5Conn, dtPersTw)
            rowSystem("wert") = updateSysparRelease(146, hpr5Conn)
        End If
        If rowSystem("wert") < 147 Then
            convertDBTo147(hpr5Conn)
            rowSystem("wert") = updateSysparRelease(147, hpr5Conn)
        End If
        If rowSystem("wert") < 148 Then
            convertDBTo148(hpr5Conn)


            rowSystem("wert") = updateSysparRelease(148, hpr5Conn)
        End If
        If rowSystem("wert") < 149 Then
            convertDBTo149(hpr5Conn, dtMandant)
            rowSystem("wert") = updateSysparRelease(149, hpr5Conn)
        End If
        If rowSystem("wert") < 150 Then
            convertDBTo150(hpr5Conn)
            rowSystem("wert") = updateSysparRelease(150, hpr5Conn)
        End If
        If rowSystem("wert") < 151 Then
            convertDBTo151(hpr5Conn, dtPerson)
            rowSystem("wert") = updateSysparRelease(151, hpr5Conn)
        End If
        If rowSystem("wert") < 152 Then
            convertDBTo152(hpr5Conn)

            rowSystem("wert") = updateSysparRelease(152, hpr5Conn)
        End If
        If rowSystem("wert") < 153 Then
            convertDBTo153(hpr5Conn)

            rowSystem("wert") = updateSysparRelease(153, hpr5Conn)
        End If

        If rowSystem("wert") < 154 Then
            convertDBTo154(hpr5Conn)
            rowSystem("wert") = updateSysparRelease(154, hpr5Conn)
        End If
        If rowSystem("wert") < 155 Then
            convertDBTo155(hpr5Conn)
            rowSystem("wert") = updateSysparRelease(155, hpr5Conn)
        End If
        If rowSystem("wert") < 156 Then
            convertDBTo156(hpr5Conn)
            rowSystem("wert") = updateSysparRelease(156, hpr5Conn)
        End If
        If rowSystem("wert") < 157 Then
            convertDBTo157(hpr5Conn)
            rowSystem("wert") = updateSysparRelease(157, hpr5Conn)
        End If
        If rowSystem("wert") < 158 Then
            convertDBTo158(hpr5Conn)
            rowSystem("wert") = updateSysparRelease(158, hpr5Conn)
        End If

        ' From here on the checks run on every start, whatever the release, and each is keyed on a
        ' column being present or absent. They repair databases whose release number is already
        ' current.
        frmUebertragung.extendDatabase()
        ' The trend columns belong to perserg2. They are added there when absent and dropped from
        ' perserg when still present. Both tests use the schema read at the start of this method.
        If dtPersErg2.Columns.Contains("Rententrend") = False Then
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD Rententrend varchar(10)", True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD Gehaltstrend varchar(10)", True, True)

        End If

        If dtPersErg.Columns.Contains("Rententrend") Then
            hpr5Conn.CallSQL("ALTER TABLE perserg DROP Column Rententrend  ", True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg DROP Column Gehaltstrend  ", True, True)

        End If
        ' The integer type name differs by server: 'long' for Access, 'int' for other servers.
        Dim minTyp As String
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            minTyp = "long"
        Else
            minTyp = "int"
        End If

        ' Keyed on one marker column per group. If erg2005 exists, erg2018 and ergStichtag18 are
        ' assumed to exist as well, and the same holds for the two groups below.
        If dtPersErg2.Columns.Contains("erg2005") = False Then

            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD erg2005 " & minTyp, True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD erg2018 " & minTyp, True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD ergStichtag18 date", True, True)

        End If
        If PrConst.LANNERENVersion Then
            If dtPersErg2.Columns.Contains("erg2005BW") = False Then
                hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD erg2005BW " & minTyp, True, True)
                hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD erg2018BW " & minTyp, True, True)
                hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD ergBH2005BW " & minTyp, True, True)
                hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD ergBH2018BW " & minTyp, True, True)

            End If
        End If
        If dtPersErg2.Columns.Contains("ergJUB2005") = False Then


            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD ergJUB2005 " & minTyp, True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD ergJUB2018 " & minTyp, True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD ergBH2005 " & minTyp, True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD ergBH2018 " & minTyp, True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD ergATZ2005 " & minTyp, True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD ergATZ2018 " & minTyp, True, True)
        End If

        multiFunc.Add("SELECT * FROM Rechengrundlagen WHERE 1=2", "Rechengrundlagen", False, Nothing, True)

        Dim dtRechengrundlagen As DataTable
        dtRechengrundlagen = multiFunc.DataTable("Rechengrundlagen")

        multiFunc.Add("SELECT * FROM RechengrundlagenAllgemein WHERE 1=2", "RechengrundlagenAllgemein", False, Nothing, True)
        Dim dtRGAllg As DataTable
        dtRGAllg = multiFunc.DataTable("RechengrundlagenAllgemein")

        ' If either table comes back as Nothing, the HPR6 conversion is run once more. Both tables
        ' are then read through a new data set, because the Adds above did not yield them.
        If dtRGAllg Is Nothing Or dtRechengrundlagen Is Nothing Then
            convertHPR5ToHPR6(hpr5Conn, dtPerson, dtPersErg2, dtPersErg)
            Dim multiFunc6 As New clsMultiDS("SELECT * FROM Rechengrundlagen WHERE 1=2", "Rechengrundlagen", hpr5Conn, False, Nothing, False)
            multiFunc6.Add("SELECT * FROM RechengrundlagenAllgemein WHERE 1=2", "RechengrundlagenAllgemein", False, Nothing, False)

            dtRechengrundlagen = multiFunc6.DataTable("Rechengrundlagen")
            dtRGAllg = multiFunc6.DataTable("RechengrundlagenAllgemein")


        End If

        ' Executed on every start, so the column type of Altersgenauigkeit is reset to varchar(5)
        ' each time.
        hpr5Conn.CallSQL("ALTER table Rechengrundlagenallgemein ALTER COLUMN Altersgenauigkeit varchar(5)", True, True)

        If dtRGAllg.Columns.Contains("Amtszeitregelung") = False Then
            hpr5Conn.CallSQL("ALTER TABLE RechengrundlagenAllgemein ADD Amtszeitregelung bit", True, True)
        End If

        multiFunc.Add("SELECT * FROM Prognose WHERE 1=2", "Prognose", False, Nothing, True)
        Dim dtPrognose As DataTable
        dtPrognose = multiFunc.DataTable("Prognose")

        If dtPrognose.Columns.Contains("beihilfe") = False Then

            hpr5Conn.CallSQL("ALTER TABLE prognose ADD beihilfe bit", True, True)

        End If

        If dtRGAllg.Columns.Contains("Verteilung") = False Then
            hpr5Conn.CallSQL("ALTER TABLE RechengrundlagenAllgemein ADD Verteilung bit", True, True)
        End If

        If dtRGAllg.Columns.Contains("ghTrendKap") = False Then
            hpr5Conn.CallSQL("ALTER TABLE RechengrundlagenAllgemein ADD ghTrendKap bit", True, True)

        End If
        ' rente45DJneu replaces the boolean rente45DJ with a one-letter code: False becomes 'N',
        ' True becomes 'E'. The old value is taken from the first row only. With no rows, DJ45
        ' stays False and the update changes nothing.
        If dtRGAllg.Columns.Contains("rente45DJneu") = False Then
            hpr5Conn.CallSQL("ALTER TABLE RechengrundlagenAllgemein ADD rente45DJneu varchar(1)", True, True)

            Dim multiFunc6 As New clsMultiDS("SELECT top 1 * FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", hpr5Conn, False, Nothing, False)
            Dim DJ45 As Boolean = False
            If multiFunc6.DataTable("RechengrundlagenAllgemein").Rows.Count = 1 Then
                DJ45 = multiFunc6.DataTable("RechengrundlagenAllgemein").Rows(0)("rente45DJ")

            End If

            If DJ45 = False Then
                hpr5Conn.CallSQL("update RechengrundlagenAllgemein set rente45DJneu = 'N'", True, True)
            Else
                hpr5Conn.CallSQL("update RechengrundlagenAllgemein set rente45DJneu = 'E'", True, True)
            End If


        End If
        ' The completeness of the reference data is checked only in the development environment.
        If isEntwUmgebung Then
            chekAktualitat()

        End If
        ' Extra Person columns for the customer-specific version are ensured on every start, keyed
        ' inside checkDBVDW on a marker column.
        If PrConst.ZALTETIXVersion Then
            checkDBVDW(dtPerson)

        End If
        multiFunc = Nothing

        ' Errors while testing the reference database file go to L2. Afterwards L3 is armed for
        ' the final return.
        On Error GoTo L2
        ' The reference database must exist even when the data database was upgraded without
        ' problems. If it is absent, the result is False and the message is left in
        ' dataBaseErrorText.
        If System.IO.File.Exists(DATA_MDB_RTN) = False Then
            dataBaseErrorText = DATA_MDB_RTN & " nicht vorhanden"
            Return False
        End If
        On Error GoTo L3


        Return True

' Reached only from the Access file test at the top. It builds a German message from the file name
' and the program data folder, shows it, and returns False.
errH:
        ' Takes the substring after the last backslash, so 'D:\Daten\HPR6.accdb' gives
        ' 'HPR6.accdb'. A path without a backslash yields the whole string, because LastIndexOf
        ' returns -1.
        Dim dbShort As String = DATA_MDB.Substring(DATA_MDB.LastIndexOf("\") + 1)
        dataBaseErrorText = "Die Anwendungsdatenbank '" & dbShort & "' ist im Verzeichnis" + vbNewLine + vbNewLine + _
            getProgramData()
        dataBaseErrorText = dataBaseErrorText + vbNewLine + vbNewLine + "nicht vorhanden. Bitte in das Verzeichnis einkopieren"
        dataBaseErrorText = dataBaseErrorText + vbNewLine + "bzw. im Aufrufparameter (ANWDB=) richtig eingeben."
        show_msg(dataBaseErrorText, , True, MsgBoxStyle.Exclamation)
        Return False
        dbShort = DATA_MDB.Substring(DATA_MDB.LastIndexOf("\") + 1)
        dataBaseErrorText = "Die Anwendungsdatenbank '" & dbShort & "' im Verzeichnis" + vbNewLine + vbNewLine + getProgramData()

        dataBaseErrorText = dataBaseErrorText + vbNewLine + vbNewLine + "ist ungültig oder beschädigt. Bitte aus Sicherungs-"
        dataBaseErrorText = dataBaseErrorText + vbNewLine + "Kopie wiederherstellen oder im Aufrufparameter"
        dataBaseErrorText = dataBaseErrorText + vbNewLine + "(ANWDB=) richtig eingeben."

        show_msg(dataBaseErrorText, , True, MsgBoxStyle.Exclamation)
        Return False

' Reached when File.Exists on the reference database raises. The message names the full path, is
' shown to the user, and the method returns False.
L2:
        dbShort = DATA_MDB_RTN.Substring(DATA_MDB_RTN.LastIndexOf("\") + 1)
        dataBaseErrorText = "Die Datenbank '" & DATA_MDB_RTN & "' "
        dataBaseErrorText = dataBaseErrorText + vbNewLine + vbNewLine + "nicht vorhanden. Bitte in das Verzeichnis einkopieren"
        dataBaseErrorText = dataBaseErrorText + vbNewLine + "bzw. im Aufrufparameter (ANWDB=) richtig eingeben."
        show_msg(dataBaseErrorText, , True, MsgBoxStyle.Exclamation)
        Return False
' Handler armed just before the final return. It reports the reference database as invalid or
' damaged and returns False.
L3:
        dbShort = DATA_MDB_RTN.Substring(DATA_MDB_RTN.LastIndexOf("\") + 1)
        dataBaseErrorText = "Die Datenbank '" & DATA_MDB_RTN & "' "

        dataBaseErrorText = dataBaseErrorText + vbNewLine + vbNewLine + "ist ungültig oder beschädigt. Bitte aus Sicherungs-"
        dataBaseErrorText = dataBaseErrorText + vbNewLine + "Kopie wiederherstellen oder im Aufrufparameter"
        dataBaseErrorText = dataBaseErrorText + vbNewLine + "(ANWDB=) richtig eingeben."

        show_msg(dataBaseErrorText, , True, MsgBoxStyle.Exclamation)
        Return False
        dataBaseErrorText = Err.Description
        Return False
    End Function
    ''' <summary>
    ''' Records a schema release in sysPar and returns the release now stored. The row is read
    ''' through the shared hpr5Conn connection. If no 'Release' row exists, one starting at 0 is
    ''' added. The stored value is only ever raised: stored 57 with release 58 writes and returns
    ''' 58, while stored 60 with release 58 writes nothing and returns 60.
    ''' </summary>
    Private Function updateSysparRelease(release As Integer, conn As clsConn) As Integer
        Dim rowSystem As DataRow

        Dim multiFunc As New clsMultiDS("Select * from sysPar where Code='Release'", "sysPar", hpr5Conn, False, Nothing, True)
        Dim dtsysPar As Data.DataTable

        dtsysPar = multiFunc.DataTable("sysPar")
        ' A new row is created in memory only. It reaches the database together with the raise
        ' below, which happens for any release above 0.
        If dtsysPar.Rows.Count = 0 Then
            rowSystem = dtsysPar.NewRow
            rowSystem("code") = "Release"
            rowSystem("wert") = 0
            dtsysPar.Rows.Add(rowSystem)
        Else
            rowSystem = dtsysPar.Rows(0)
        End If


        If rowSystem("wert") < release Then
            rowSystem("wert") = release
            multiFunc.Update("sysPar")
        End If
        ' Returning the stored value rather than the requested release is what lets checkDatabases
        ' skip every step at or below the database's real release after an override.
        Return rowSystem("wert")
    End Function

    ''' <summary>
    ''' Decides from the command line which data database, report folder and reference databases the
    ''' session uses. A bare path ending in .MDB, .ACCDB or .HPR is opened directly; otherwise the
    ''' ANWDB= and APPATH= parameters are parsed. Without a database path, the choice falls back in
    ''' this order: the last used database, the configuration file, a shared all-users copy, and
    ''' finally a copy in the program data folder. Sets DATA_MDB, data_lib, crx_lib, DATA_MDB_RTN
    ''' and DATA_MDB_RT.
    ''' </summary>
    Friend Function setDatabasesPath(ByVal commandString As String) As Boolean
        Dim retDict As Collection
        Dim dBpath As String = ""
        Dim appPath As String = ""
        Dim dbFilename As String
        Dim rtFileName As String
        Dim rtCalcFileName As String
        Dim dbRt As String
        Dim dbRtCalc As String
        Dim ae As String


        Dim isdb_dateiname_mit_pfad As Boolean
        ' Base names of the two reference databases. The extension is chosen further down by which
        ' file exists.
        rtFileName = "hprhn"
        rtCalcFileName = "hpr5db2"
        Cursor.Current = Cursors.WaitCursor
        ' Surrounding double quotes are stripped, so a quoted path with spaces still yields a
        ' usable extension and directory.
        If commandString.StartsWith("""") Then
            commandString = Mid(commandString, 2)
        End If

        If commandString.EndsWith("""") Then
            commandString = Mid(commandString, 1, commandString.Length - 1)
        End If
        If commandString.Length > 0 Then

            Select Case Path.GetExtension(commandString).ToUpper
                Case ".MDB", ".ACCDB", ".HPR"

                    ' Errors while validating the given file are resumed through L4. An unreadable
                    ' file therefore still leads on to the path assignments below.
                    On Error GoTo L4
                    isdb_dateiname_mit_pfad = True
                    ' A relative file name is made absolute against the current directory before
                    ' it is validated and stored.
                    If Not Path.IsPathRooted(commandString) Then
                        commandString = My.Computer.FileSystem.CurrentDirectory & "\" & commandString
                    End If
                    dBpath = Path.GetDirectoryName(commandString)

                    ' isHPR6ValidDB returns a collection whose 'ret' entry classifies the file.
                    ' Value 1 is reported as a version 4 database. Value 2 is reported as not a
                    ' version 6 database, with the reason from 'message'. Values 0 and 3 to 5 pass
                    ' without a message.
                    retDict = HPRDB.isHPR6ValidDB(commandString)

                    Select Case CShort(retDict("ret"))
                        Case 0
                        Case 1
                            MsgBox("Die Datei '" & commandString & "' ist eine HPR 4 Datenbank! Sie kann nur mit HPR Version 4 geöffnet werden." & vbNewLine & _
                                   "Benutzen Sie ggf. das Menü 'Bestand->Import/Export->Daten aus HPR4 importieren' um die Daten zu übernehmen.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                            dBpath = ""

                        Case 2
                            MsgBox("Die Datei '" & commandString & "' ist KEINE HPR 6 Datenbank!" & vbNewLine & vbNewLine & retDict("message") _
                                    , MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                            dBpath = ""

                        Case 3
                        Case 4
                        Case 5
                    End Select
                    On Error GoTo 0


                Case Else
                    ' If the argument is not a database file, it is treated as a parameter list.
                    ' For example, 'ANWDB=D:\Daten  APPATH=D:\Reports' gives dBpath 'D:\Daten '
                    ' and appPath 'D:\Reports'.
                    dBpath = parsecommand(commandString, "ANWDB")
                    appPath = parsecommand(commandString, "APPATH")
            End Select

        End If


        ' Report folder: the APPATH value with one trailing slash or backslash removed, otherwise
        ' the Reports folder under the program data directory.
        If appPath.Length Then
            If appPath.EndsWith("\") Or appPath.EndsWith("/") Then
                crx_lib = appPath.Substring(0, appPath.Length - 1)
            Else
                crx_lib = appPath
            End If
        Else
            crx_lib = Path.Combine(getProgramData(), "Reports")
        End If

        If dBpath.Length > 0 Then
            ' The value is trimmed into data_lib, so the dBpath 'D:\Daten ' from parsecommand
            ' becomes 'D:\Daten'. Without ANWDB, data_lib is the Daten folder under the program
            ' data directory.
            If dBpath.Trim.EndsWith("\") Then dBpath = Left(dBpath, dBpath.Length - 1)

            data_lib = dBpath.Trim
        Else
            data_lib = getProgramData() & "\Daten"

        End If

        ' File-name preference inside data_lib: HPR6.accdb, then HPR6.mdb, otherwise HPR5.mdb,
        ' even if that file does not exist either.
        If IO.File.Exists(data_lib & "\HPR6.accdb") Then
            dbFilename = "HPR6.accdb"

        Else
            If IO.File.Exists(data_lib & "\HPR6.mdb") Then
                dbFilename = "HPR6.mdb"
            Else
                dbFilename = "HPR5.mdb"
            End If
        End If

        ' DATA_MDB is chosen in this order: an explicit database file, which is also remembered as
        ' the last database; then data_lib plus the chosen file name when ANWDB was given; then
        ' the remembered last database; the 'database' entry of HPRConfig.xml; an hpr6.accdb in
        ' the all-users folder; and finally a copy in the program data folder.
        If isdb_dateiname_mit_pfad Then
            DATA_MDB = commandString
            My.Settings.LetzteDatenbank = DATA_MDB
        ElseIf dBpath.Length > 0 Then

            DATA_MDB = data_lib & "\" & dbFilename

        Else
            If My.Settings.LetzteDatenbank.Length > 0 Then
                DATA_MDB = My.Settings.LetzteDatenbank
                ' With a remembered database, data_lib still points to the default Daten folder,
                ' independent of where that database lies.
                data_lib = getProgramData() & "\Daten"
            Else
                If System.IO.File.Exists(hpr6ApplicationPath & "\HPRConfig.xml") Then

                    DATA_MDB = readConfigFile(hpr6ApplicationPath & "\HPRConfig.xml", "database").Trim
                End If
                If DATA_MDB = "" Then
                    Dim allUsersPath As String = modTerminalServer.getAllUsersFolder
                    Dim allUsersMDB As String = System.IO.Path.Combine(allUsersPath, "hpr6.accdb")
                    If My.Computer.FileSystem.FileExists(allUsersMDB) Then
                        DATA_MDB = allUsersMDB
                    End If
                    If DATA_MDB = "" Then

                        ae = getProgramData() & System.IO.Path.DirectorySeparatorChar

                        ' The template from data_lib is copied only when no copy exists yet, so
                        ' data in an existing copy is not overwritten.
                        If System.IO.File.Exists(ae & dbFilename) = False Then
                            FileCopy(data_lib & System.IO.Path.DirectorySeparatorChar & dbFilename, ae & dbFilename)

                        End If
                        On Error GoTo L3
                        ' Grants the local group named 'Benutzer' full control of the file, so
                        ' other accounts on the machine can open it. If this fails, execution
                        ' continues at L3 with the assignment below.
                        Dim ds As System.Security.AccessControl.FileSecurity = IO.File.GetAccessControl(ae + dbFilename)
                        Dim acl = New System.Security.AccessControl.FileSystemAccessRule("Benutzer", System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow)
                        ds.AddAccessRule(acl)
                        System.IO.File.SetAccessControl(ae + dbFilename, ds)
' The success path and an access-rule failure both arrive here. From this label on, later errors
' in this function are resumed.
L3:
                        On Error Resume Next
                        DATA_MDB = ae & dbFilename
                    End If

                End If
            End If

        End If

        ' Reference databases are always taken from the Daten folder under the program data
        ' directory. The .accdb file is preferred, with .mdb as fallback. Only a missing hprhn
        ' file in both formats is reported; a missing hpr5db2 file is not reported here.
        dbRt = getProgramData() & "\Daten\" & rtFileName & ".accdb"
        dbRtCalc = getProgramData() & "\Daten\" & rtCalcFileName & ".accdb"
        DATA_MDB_RTN = dbRt
        DATA_MDB_RT = dbRtCalc
        If System.IO.File.Exists(DATA_MDB_RTN) = False Then

            dbRt = getProgramData() & "\Daten\" & rtFileName & ".mdb"
            DATA_MDB_RTN = dbRt
            If System.IO.File.Exists(DATA_MDB_RTN) = False Then
                MsgBox("Die Datei /Daten/hprhn.accdb fehlt." & vbNewLine & "Es können keine Berechnungen durchgeführt werden." & vbNewLine &
                       vbNewLine & "Bitte wenden Sie sich an unseren Support  support@hersteller.example", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")

            End If
        End If
        If System.IO.File.Exists(DATA_MDB_RT) = False Then
            dbRtCalc = getProgramData() & "\Daten\" & rtCalcFileName & ".mdb"
            DATA_MDB_RT = dbRtCalc
        End If
        ' The status bar shows the chosen data database path.
        globFrmBestand.StatusStripDatenbank.Text = DATA_MDB
        Cursor.Current = Cursors.Default
        Return True
' L4 resumes at the statement after the one that failed during file validation.
L4:
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the text after the key and one separator character, up to the first double space, or
    ''' an empty string when the key is absent. Left(srchstr, Len(srchstr)) is the whole key. The
    ''' first space of the double space is kept. In 'ANWDB=D:\Daten  APPATH=x', i is 1, the text
    ''' from position 7 is taken, the double space starts at 9, and 'D:\Daten ' is returned.
    ''' </summary>
    Private Function parsecommand(ByVal cmdstr As String, ByVal srchstr As String) As String
        Dim i As Integer
        Dim j As Integer
        i = InStr(cmdstr, Left(srchstr, Len(srchstr)))
        If i > 0 Then
            parsecommand = Mid(cmdstr, i + Len(srchstr) + 1)
            j = InStr(parsecommand, "  ")
            If j > 0 Then parsecommand = Left(parsecommand, j)
        Else
            parsecommand = ""
        End If
    End Function

    ''' <summary>
    ''' Stores the column layout of the result grid. When the AnsichtJeDB setting (default True) is
    ''' on, it goes into sysPar entries; otherwise into the Ansicht field of the given Mandant row.
    ''' Each column becomes 'header,width,visible', placed by DisplayIndex and joined with ';'. For
    ''' example, PersNr (display 0, width 80) and Name (display 1, width 120, hidden) give
    ''' 'PersNr,80,True;Name,120,False'.
    ''' </summary>
    Friend Sub saveAnsicht(ByVal mandantID As String, ByVal grdErgebnis As DataGridView)
        Dim gespeichern As Boolean
        Dim ansicht As String
        Dim ansichtTrenn() As String

        Dim rowMandant As DataRow = Nothing
        ansicht = ""


        Try

            ' Without loaded sysPar data, nothing is saved at all.
            If dtSysPar Is Nothing Then
                Exit Sub
            Else

                gespeichern = getSysPar("AnsichtJeDB", True)
            End If

            Dim index As Integer
            If grdErgebnis.Columns.Count > 0 Then
                ReDim ansichtTrenn(grdErgebnis.Columns.Count - 1)
                For index = 0 To grdErgebnis.Columns.Count - 1

                    ' Indexing by DisplayIndex stores the columns in on-screen order, not
                    ' collection order. DisplayIndex values run from 0 to Count-1, so every slot
                    ' of the array is filled.
                    ansichtTrenn(grdErgebnis.Columns(index).DisplayIndex) = grdErgebnis.Columns(index).HeaderText & "," & grdErgebnis.Columns(index).Width & _
                            "," & grdErgebnis.Columns(index).Visible
                Next

                ansicht = Join(ansichtTrenn, ";")

                If Err.Number = 0 Then
                    If gespeichern Then

                        ' Each column gets its own key in display order: grdErg0, grdErg1 and so
                        ' on. A layout with fewer columns than before leaves the higher keys as
                        ' they were.
                        Dim parameters As New Generic.Dictionary(Of String, Object)
                        For index = 0 To ansichtTrenn.Length - 1
                            parameters.Add("grdErg" & index, ansichtTrenn(index))
                        Next
                        setSysPar(parameters)

                    End If
                End If


            End If


            ' When the layout went to sysPar, the Mandant record is left alone.
            If gespeichern Then Exit Sub

            ' mandantID is placed into the SQL text, so it must be numeric. The record is written
            ' only when its stored layout differs from the new one.
            If IsNumeric(mandantID) And Not ansicht = "" Then
                Dim query As String = "select id, Ansicht from Mandant where id = " & mandantID
                Dim multiFunc As New clsMultiDS(query, "Mandant", hpr5Conn, False, Nothing, False)
                Dim dt As DataTable = multiFunc.DataTable("Mandant")
                If dt.Rows.Count = 1 Then

                    rowMandant = dt.Rows(0)
                    If rowMandant("Ansicht") & "" <> ansicht Then
                        rowMandant("Ansicht") = ansicht
                        multiFunc.Update("Mandant")

                    End If
                End If

            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1117: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try

    End Sub
    ''' <summary>
    ''' Closes and releases the three shared connections. Errors are resumed, so a failing close
    ''' still lets the others run and the references be cleared.
    ''' </summary>
    Friend Sub closeDatabases()

        On Error Resume Next
        If hpr5Conn IsNot Nothing Then
            If hpr5Conn.isClosed = False Then
                hpr5Conn.CloseConn()

            End If
            hpr5Conn = Nothing

        End If

        If hprhnConn IsNot Nothing Then
            If hprhnConn.isClosed = False Then
                hprhnConn.CloseConn()
            End If
            hprhnConn = Nothing

        End If
        If hpr5db2Conn IsNot Nothing Then

            If hpr5db2Conn.isClosed = False Then
                hpr5db2Conn.CloseConn()
            End If

            hpr5db2Conn = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Deletes rows from Benutzer and Sperren whose Datum falls on a different day of the month
    ''' than today. Does nothing without a connection or when berechtigungSpeichern is off. Only the
    ''' day number is compared: on the 15th, a row dated the 15th of an earlier month stays, while
    ''' yesterday's is removed. Errors are swallowed, and the result is True on every path.
    ''' </summary>
    Friend Function addMyDbAccount() As Boolean

        Try

            If hpr5Conn Is Nothing Then Return True
            If berechtigungSpeichern = False Then
                Return True
            End If

            hpr5Conn.CallSQL("Delete from Benutzer where Day(Datum ) <>  " & Date.Today.Day & " ", True, True)
            hpr5Conn.CallSQL("Delete from Sperren where Day(Datum ) <>  " & Date.Today.Day & " ", True, True)

        Catch ex As Exception

        Finally

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns at once when no connection exists. Any exception is shown as a message rather than
    ''' thrown.
    ''' </summary>
    Friend Sub removeMyDbAccount()
        Try


            If hpr5Conn Is Nothing Then Exit Sub


        Catch ex As Exception
            show_msg(ex.Message, , False, MsgBoxStyle.Exclamation)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' First step of the release chain: widens three Mandant text columns to 50 characters. It has
    ''' no error handler, so an error ends it early, and checkDatabases resumes after the call.
    ''' </summary>
    Friend Sub convertDBto51(ByVal hpr5Conn As clsConn)
        hpr5Conn.CallSQL("ALTER table Mandant ALTER COLUMN MandantStrasse nvarchar(50)", True, True)

        hpr5Conn.CallSQL("ALTER table Mandant ALTER COLUMN MandantOrt nvarchar(50)", True, True)
        hpr5Conn.CallSQL("ALTER table Mandant ALTER COLUMN Orgeinheit nvarchar(50)", True, True)
    End Sub

    ''' <summary>
    ''' Adds ATZBerArt to Person. This step and most following convertDBtoNNN methods start with On
    ''' Error Resume Next, so a statement that fails, for instance because the column already
    ''' exists, is skipped.
    ''' </summary>
    Friend Sub convertDBto52(ByVal hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("ALTER table Person ADD COLUMN ATZBerArt nvarchar(1)", True, True)

    End Sub
    ''' <summary>
    ''' Adds ErgBundesland to PersErg and widens three elakte text columns to 200 characters.
    ''' </summary>
    Friend Sub convertDBto53(hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("ALTER table PersErg ADD COLUMN ErgBundesland nvarchar(50)", True, True)

        hpr5Conn.CallSQL("ALTER TABLE elakte ALTER COLUMN Pfad TEXT(200)", True, True)

        hpr5Conn.CallSQL("ALTER TABLE elakte ALTER COLUMN Inhalt TEXT(200)", True, True)

        hpr5Conn.CallSQL("ALTER TABLE elakte ALTER COLUMN Datei TEXT(200)", True, True)
    End Sub
    ''' <summary>
    ''' Adds the Lizenz column to Benutzer.
    ''' </summary>
    Friend Sub convertDBto54(hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("ALTER TABLE Benutzer ADD COLUMN Lizenz nvarchar(200)", True, True)
    End Sub
    ''' <summary>
    ''' The new lfdnr column is seeded from id, so existing field entries keep their order.
    ''' </summary>
    Friend Sub convertDBto55(hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("ALTER TABLE FldInfo ADD COLUMN lfdnr integer", True, True)
        hpr5Conn.CallSQL("Update FldInfo set lfdnr =id ", True, True)
    End Sub
    ''' <summary>
    ''' Adds a unique constraint on (mid, persnr) in person and widens two IESchemas columns to
    ''' memo. It also splits the single interest rate: the current RechnungsZins of the active
    ''' template is copied to the Vers, ATZ and BH settings, and Mandant gets ATZ and BH columns
    ''' filled from its RechnungsZins.
    ''' </summary>
    Friend Sub convertDBto56(hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("alter table person add constraint conuni unique (mid, persnr)", True, True)
        hpr5Conn.CallSQL("ALTER TABLE IESchemas ALTER COLUMN schSQL Memo", True, True)
        hpr5Conn.CallSQL("ALTER TABLE IESchemas ALTER COLUMN schTextdatei Memo", True, True)
        hpr5Conn.CallSQL("update FldInfo set FldExcluded= false where Fldname='RenteAb'", True, True)

        Dim rechZins As String = getSysPar("RechnungsZins", getAktVorlage)
        setSysPar("RechnungsZinsVers", rechZins)
        setSysPar("RechnungsZinsATZ", rechZins)
        setSysPar("RechnungsZinsBH", rechZins)

        hpr5Conn.CallSQL("alter table mandant alter column RechnungsZins single", True, True)
        hpr5Conn.CallSQL("alter table mandant add column RechnungsZinsATZ single", True, True)
        hpr5Conn.CallSQL("alter table mandant add column RechnungsZinsBH single", True, True)

        hpr5Conn.CallSQL("update mandant set RechnungszinsATZ=rechnungszins", True, True)
        hpr5Conn.CallSQL("update mandant set RechnungszinsBH=rechnungszins", True, True)

        Dim anzatz As Integer
        ' The count query decides whether the ATZBerArt field description exists. An error there
        ' jumps to L0 and skips the insert.
        On Error GoTo L0
        anzatz = hpr5Conn.CallSQL("Select count(*) from fldinfo where fldName='ATZBerArt'", True, True)
        If anzatz = 0 Then
            ' The field is registered for table Person at sort position 159.
            hpr5Conn.CallSQL("insert into fldInfo (FldName,FldDescription,TableName,lfdnr) values('ATZBerArt','ATZ Berechnungsvariante','Person',159)", True, True)

        End If
L0:

    End Sub

    ''' <summary>
    ''' Adds a Datum column to persvek.
    ''' </summary>
    Friend Sub convertDBto57(hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("alter table persvek add column Datum date", True, True)
    End Sub

    ''' <summary>
    ''' Widens Zulage to 40 characters and adds EndeAmtszeit to Person.
    ''' </summary>
    Friend Sub convertDBto58(hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("alter table Person Alter Column Zulage Text(40)", True, True)
        hpr5Conn.CallSQL("alter table Person Add Column EndeAmtszeit Date", True, True)
    End Sub

    ''' <summary>
    ''' Adds six start-date columns to PersDyn, one per dynamic component.
    ''' </summary>
    Friend Sub convertDBto59(hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("alter table PersDyn Add Column ArStartDatum Date", True, True)
        hpr5Conn.CallSQL("alter table PersDyn Add Column ArhStartDatum Date", True, True)
        hpr5Conn.CallSQL("alter table PersDyn Add Column IrStartDatum Date", True, True)
        hpr5Conn.CallSQL("alter table PersDyn Add Column IrhStartDatum Date", True, True)
        hpr5Conn.CallSQL("alter table PersDyn Add Column HrStartDatum Date", True, True)
        hpr5Conn.CallSQL("alter table PersDyn Add Column StgStartDatum Date", True, True)

    End Sub

    ''' <summary>
    ''' From here, steps read a fresh empty schema of their own table and make changes only when a
    ''' marker column is absent. For release 60 the marker is twj in PersTw. Its absence creates
    ''' PersJub and the two jubilee result columns in the same run.
    ''' </summary>
    Friend Sub convertDBto60(hpr5Conn As clsConn)
        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from PersTw where 1=2", "PersTw", hpr5Conn, False, Nothing, False)
        dt = multiFunc.DataTable("PersTw")
        If dt.Columns.Contains("twj") = False Then
            hpr5Conn.CallSQL("CREATE table PersJub (id counter primary key not null,PersId long not null,Jahr integer,Betrag single)", True, True)
            hpr5Conn.CallSQL("alter table PersErg Add Column ErgTeilwertJub Single", True, True)
            hpr5Conn.CallSQL("alter table PersErg Add Column ErgTeilwertJubFJ Single", True, True)
            hpr5Conn.CallSQL("alter table PersTw Add Column twj Single", True, True)
        End If
    End Sub

    ''' <summary>
    ''' Marker ATZRentenEintritt in Person. The date column is added to both PersErg and Person.
    ''' </summary>
    Friend Sub convertDBto61(hpr5Conn As clsConn)
        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from Person where 1=2", "Person", hpr5Conn, False, Nothing, False)

        dt = multiFunc.DataTable("Person")
        If dt.Columns.Contains("ATZRentenEintritt") = False Then
            hpr5Conn.CallSQL("alter table PersErg Add Column ErgATZRentenEintritt Date", True, True)
            hpr5Conn.CallSQL("alter table Person Add Column ATZRentenEintritt Date", True, True)
        End If
    End Sub
    ''' <summary>
    ''' Marker ErgBarwertATZEinmalAufw in PersErg. Widens ATZBerArt to 5 characters and adds three
    ''' ATZ value columns each to PersTw and PersErg.
    ''' </summary>
    Friend Sub convertDBto62(hpr5Conn As clsConn)
        On Error Resume Next

        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from PersErg where 1=2", "PersErg", hpr5Conn, False, Nothing, False)

        dt = multiFunc.DataTable("PersErg")
        If dt.Columns.Contains("ErgBarwertATZEinmalAufw") = False Then

            hpr5Conn.CallSQL("Alter Table Person Alter Column ATZBerArt Text(5)", True, True)
            hpr5Conn.CallSQL("alter table PersTw Add Column atzerfrckstd Single", True, True)
            hpr5Conn.CallSQL("alter table PersTw Add Column atzaufstck Single", True, True)
            hpr5Conn.CallSQL("alter table PersTw Add Column atzeinmalaufw Single", True, True)

            hpr5Conn.CallSQL("alter table PersErg Add Column ErgBarwertATZErfRckStd Single", True, True)
            hpr5Conn.CallSQL("alter table PersErg Add Column ErgBarwertATZAufStck Single", True, True)
            hpr5Conn.CallSQL("alter table PersErg Add Column ErgBarwertATZEinmalAufw Single", True, True)

        End If
    End Sub
    ''' <summary>
    ''' Marker ErgJubBerArt: adds it as a 100-character text column to PersErg.
    ''' </summary>
    Friend Sub convertDBto63(hpr5Conn As clsConn)

        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from PersErg where 1=2", "PersErg", hpr5Conn, False, Nothing, False)
        dt = multiFunc.DataTable("PersErg")
        If dt.Columns.Contains("ErgJubBerArt") = False Then

            hpr5Conn.CallSQL("alter table PersErg Add Column ErgJubBerArt text(100)", True, True)


        End If
    End Sub

    ''' <summary>
    ''' Adds Beteiligung to Person when absent.
    ''' </summary>
    Friend Sub convertDBto64(hpr5Conn As clsConn)

        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from Person where 1=2", "Person", hpr5Conn, False, Nothing, False)
        dt = multiFunc.DataTable("Person")
        If dt.Columns.Contains("Beteiligung") = False Then
            hpr5Conn.CallSQL("alter table Person Add Column Beteiligung Single", True, True)
        End If
    End Sub
    ''' <summary>
    ''' Adds ErgATZBerArt to PersErg when absent.
    ''' </summary>
    Friend Sub convertDBto65(hpr5Conn As clsConn)

        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from PersErg where 1=2", "PersErg", hpr5Conn, False, Nothing, False)
        dt = multiFunc.DataTable("PersErg")


        If dt.Columns.Contains("ErgATZBerArt") = False Then
            hpr5Conn.CallSQL("alter table PersErg Add Column ErgATZBerArt text(5)", True, True)
        End If

    End Sub

    ''' <summary>
    ''' Widens sysPar.Wert to 100 characters. Adds the Personengruppe list-view entry with width 100
    ''' when none exists.
    ''' </summary>
    Friend Sub convertDBto66(hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("alter table SysPar Alter Column Wert Text(100)", True, True)
        Dim rowLVP As Data.DataRow
        Dim multiFunc As New clsMultiDS("Select * from ListViewProperties where Feld='Personengruppe'", "ListViewProperties", hpr5Conn, False, Nothing, False)
        Dim dtLVP As Data.DataTable = multiFunc.DataTable("ListViewProperties")
        If dtLVP.Rows.Count = 0 Then
            rowLVP = dtLVP.NewRow
            rowLVP("Tabelle") = "Person"
            rowLVP("Feld") = "Personengruppe"
            rowLVP("Beschriftung") = "Personengruppe"
            rowLVP("Breite") = 100
            dtLVP.Rows.Add(rowLVP)
            multiFunc.Update("ListViewProperties")
        End If
    End Sub
    ''' <summary>
    ''' The guard tests RenteAb in mandant. When it is absent, RenteAb is changed to a 10-character
    ''' text column in both Person and Mandant.
    ''' </summary>
    Friend Sub convertDBto67(hpr5Conn As clsConn)
        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from mandant where 1=2", "mandant", hpr5Conn, False, Nothing, False)

        dt = multiFunc.DataTable("mandant")
        If dt.Columns.Contains("RenteAb") = False Then
            hpr5Conn.CallSQL("alter table Person Alter Column RenteAb Text(10)", True, True)
            hpr5Conn.CallSQL("alter table Mandant Alter Column RenteAb Text(10)", True, True)
        End If

    End Sub

    ''' <summary>
    ''' Adds the memo column Hinweis to Mandant when absent.
    ''' </summary>
    Friend Sub convertDBto68(hpr5Conn As clsConn)

        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from mandant where 1=2", "mandant", hpr5Conn, False, Nothing, False)
        dt = multiFunc.DataTable("mandant")
        If dt.Columns.Contains("Hinweis") = False Then
            hpr5Conn.CallSQL("alter table Mandant add Column Hinweis Memo", True, True)

        End If

    End Sub
    Friend Sub convertDBto70(hpr5Conn As clsConn)
        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Keyed on Gehaltstrend in perserg. Creates the RGVorlagen template table and adds
    ''' berechnungsvariante and the two trend text columns. DoEvents lets the window process pending
    ''' messages after the schema changes.
    ''' </summary>
    Friend Sub convertDBto71(hpr5Conn As clsConn)
        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from perserg where 1=2", "perserg", hpr5Conn, False, Nothing, False)
        dt = multiFunc.DataTable("perserg")
        If dt.Columns.Contains("Gehaltstrend") = False Then

            hpr5Conn.CallSQL("CREATE table RGVorlagen (id counter primary key not null,Code Text(50) not null,Wert Text(100),Vorlage Text(20))", True, True)
            hpr5Conn.CallSQL("alter table perserg add berechnungsvariante text(20)", True, True)

            hpr5Conn.CallSQL("alter table perserg add Rententrend text(10)", True, True)
            hpr5Conn.CallSQL("alter table perserg add Gehaltstrend text(10)", True, True)
            System.Windows.Forms.Application.DoEvents()

        End If

    End Sub

    ''' <summary>
    ''' Adds ErgZinsJub to perserg when absent.
    ''' </summary>
    Friend Sub convertDBto72(hpr5Conn As clsConn)
        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from perserg where 1=2", "perserg", hpr5Conn, False, Nothing, False)
        dt = multiFunc.DataTable("perserg")
        If dt.Columns.Contains("ErgZinsJub") = False Then
            hpr5Conn.CallSQL("alter table perserg add ErgZinsJub single", True, True)

        End If
    End Sub

    ''' <summary>
    ''' Adds ErgTZfaktor to PersErg when absent.
    ''' </summary>
    Friend Sub convertDBto69(hpr5Conn As clsConn)
        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from PersErg where 1=2", "PersErg", hpr5Conn, False, Nothing, False)

        dt = multiFunc.DataTable("PersErg")

        If dt.Columns.Contains("ErgTZfaktor") = False Then
            hpr5Conn.CallSQL("alter table PersErg add Column ErgTZfaktor single", True, True)
        End If

    End Sub

    ''' <summary>
    ''' Creates the Prognose table. On a repeat run the CREATE fails and is skipped.
    ''' </summary>
    Friend Sub convertDBto73(hpr5Conn As clsConn)
        On Error Resume Next
        hpr5Conn.CallSQL("CREATE table Prognose (id counter primary key not null,Stichtag smalldatetime not null,Wert double)", True, True)

    End Sub
    ''' <summary>
    ''' When the fetched schema lacks berechnungsvariante, an ALTER widening it to 40 characters is
    ''' sent.
    ''' </summary>
    Friend Sub convertDBto74(hpr5Conn As clsConn)
        On Error Resume Next
        Dim dt As DataTable
        Dim multiFunc As New clsMultiDS("select * from PersErg where 1=2", "PersErg", hpr5Conn, False, Nothing, False)

        dt = multiFunc.DataTable("PersErg")

        If dt.Columns.Contains("berechnungsvariante") = False Then

            hpr5Conn.CallSQL("alter table PersErg alter Column berechnungsvariante Text(40)", True, True)

        End If
    End Sub


    ''' <summary>
    ''' Carries the old 'RGVorlage' sysPar value over to the 'aktVorlage' setting, renaming two old
    ''' template codes. Other values are copied unchanged, and an empty or absent value copies
    ''' nothing. Also widens RGVorlagen.vorlage to 50 characters.
    ''' </summary>
    Friend Sub convertDBto75(hpr5Conn As clsConn)
        On Error Resume Next
        Dim rowSysPar As Data.DataRow
        Dim multiFunc As New clsMultiDS("select * from syspar where code='RGVorlage'", "syspar", hpr5Conn, False, Nothing, False)
        Dim dth As Data.DataTable = multiFunc.DataTable("syspar")

        hpr5Conn.CallSQL("alter table RGVorlagen alter column vorlage text(50)", True, False)
        Dim orgVorlage As String
        If dth.Rows.Count > 0 Then
            rowSysPar = dth.Rows(0)

            orgVorlage = rowSysPar("wert")

        Else
            orgVorlage = ""

        End If
        If orgVorlage <> "" Then

            ' Matches on the lower-cased value, so for example 'BilMoG' also becomes 'HGB
            ' Anwartschaftsbarwertverfahren'.
            Select Case orgVorlage.ToLower

                Case "bilmog"
                    orgVorlage = "HGB Anwartschaftsbarwertverfahren"

                Case "teilwertverfahren"
                    orgVorlage = "EStG Teilwertverfahren"
            End Select


            setSysPar("aktVorlage", orgVorlage)

        End If

    End Sub
    ''' <summary>
    ''' Before ErgArNurAktiver is added, persons whose Versorgungsart is 'Kapitalzusage' get
    ''' arnuraktiver set in persdyn. The update therefore runs only in the run that adds the marker
    ''' column.
    ''' </summary>
    Friend Sub convertDBto76(hpr5Conn As clsConn, ByVal dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("ErgArNurAktiver") Then
            hpr5Conn.CallSQL("update persdyn set arnuraktiver=1 where persid in(select id from person where versorgungsart='Kapitalzusage')", True, False)
            hpr5Conn.CallSQL("alter table perserg add Column ErgArNurAktiver bit", True, False)
        End If

    End Sub
    ''' <summary>
    ''' Adds pfaktor to perstw when the preloaded schema lacks it.
    ''' </summary>
    Friend Sub convertDBto77(hpr5Conn As clsConn, ByVal dtPersTw As Data.DataTable)
        On Error Resume Next
        If Not dtPersTw.Columns.Contains("pfaktor") Then
            hpr5Conn.CallSQL("alter table perstw add Column pfaktor single", True, False)
        End If

    End Sub
    ''' <summary>
    ''' Adds the memo column Ansicht to mandant. saveAnsicht later writes the per-client grid layout
    ''' into it.
    ''' </summary>
    Friend Sub convertDBto78(hpr5Conn As clsConn, dtMandant As Data.DataTable)
        On Error Resume Next
        If Not dtMandant.Columns.Contains("Ansicht") Then
            hpr5Conn.CallSQL("alter table mandant add Column Ansicht memo", True, False)

        End If

    End Sub

    Friend Sub convertDBto79(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("mitprognose") Then
            hpr5Conn.CallSQL("alter table perserg add Column mitprognose bit", True, False)

        End If

    End Sub

    Friend Sub convertDBto81(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("jubiMitGD") Then
            hpr5Conn.CallSQL("alter table perserg add Column jubiMitGD bit", True, False)

        End If

    End Sub
    ''' <summary>
    ''' Adds Zins to PersJub and ZinsVorsorge and ZinsATZ to Person, each behind its own test.
    ''' </summary>
    Friend Sub convertDBto82(hpr5Conn As clsConn, dtPerson As Data.DataTable, dtpersJub As Data.DataTable)
        On Error Resume Next
        If Not dtpersJub.Columns.Contains("Zins") Then
            hpr5Conn.CallSQL("alter table PersJub add Column Zins single", True, False)
        End If
        If Not dtPerson.Columns.Contains("ZinsVorsorge") Then
            hpr5Conn.CallSQL("alter table Person add Column ZinsVorsorge single", True, False)
        End If
        If Not dtPerson.Columns.Contains("ZinsATZ") Then
            hpr5Conn.CallSQL("alter table Person add Column ZinsATZ single", True, False)
        End If
    End Sub
    ''' <summary>
    ''' Returns the persErgZinsen table for later steps and creates it when its query fails. Err is
    ''' cleared first so that only a failure of this query is seen. The recreated data set selects
    ''' without WHERE 1=2, so it also holds rows, but callers only read its columns.
    ''' </summary>
    Friend Function convertDBto83(hpr5Conn As clsConn) As DataTable
        On Error Resume Next
        Err.Clear()
        Dim dtErgZinsen As DataTable
        Dim multiFunc As New clsMultiDS("Select * from persErgZinsen where 1=2", "persErgZinsen", hpr5Conn, False, Nothing, True)

        If Err.Number Then
            hpr5Conn.CallSQL("Create Table persErgZinsen (id counter primary key not null,persId long, restlaufzeit int,zins double,jahr int,twJub double)", True, True)
            System.Windows.Forms.Application.DoEvents()
            multiFunc = New clsMultiDS("Select * from persErgZinsen", "persErgZinsen", hpr5Conn, False, Nothing, True)

        End If
        dtErgZinsen = multiFunc.DataTable("persErgZinsen")
        ' The returned table was read before zusage is added, so its column list does not include
        ' zusage.
        If Not dtErgZinsen.Columns.Contains("zusage") Then
            hpr5Conn.CallSQL("Alter Table persErgZinsen add column zusage double", True, True)

        End If


        Return dtErgZinsen
    End Function
    ''' <summary>
    ''' Creates the zinsen table when its query fails and adds ErgIsEStG in the same step. dtErg
    ''' shows the schema from before this run, so the separate test below sends that ALTER a second
    ''' time, and the duplicate is passed over under Resume Next.
    ''' </summary>
    Friend Sub convertDBto84(hpr5Conn As clsConn, dtErg As Data.DataTable)
        On Error Resume Next
        Err.Clear()
        Dim multiFunc As New clsMultiDS("Select * from zinsen where 1=2", "zinsen", hpr5Conn, False, Nothing, True)
        If Err.Number Then
            hpr5Conn.CallSQL("Create Table zinsen (id counter primary key not null, restlaufzeit int,zins double)", True, True)
            hpr5Conn.CallSQL("Alter Table persErg add column ErgIsEStG bit", True, True)
        End If
        If Not dtErg.Columns.Contains("ErgIsEStG") Then
            hpr5Conn.CallSQL("Alter Table persErg add column ErgIsEStG bit", True, True)

        End If

    End Sub
    ''' <summary>
    ''' Adds four flag columns to persErg and zinsVorsLeistung to person, each behind its own test.
    ''' </summary>
    Friend Sub convertDBto85(hpr5Conn As clsConn, dtPerson As Data.DataTable, dtpersErg As Data.DataTable)
        On Error Resume Next
        If Not dtpersErg.Columns.Contains("ErgBilMoGRatierlich") Then
            hpr5Conn.CallSQL("Alter Table persErg add column ErgBilMoGRatierlich bit", True, False)


        End If
        If Not dtpersErg.Columns.Contains("ErgDegrMntel") Then
            hpr5Conn.CallSQL("Alter Table persErg add column ErgDegrMntel bit", True, False)
        End If
        If Not dtpersErg.Columns.Contains("ATZPrognose") Then
            hpr5Conn.CallSQL("Alter Table persErg add column ATZPrognose bit", True, False)
        End If
        If Not dtpersErg.Columns.Contains("JubiPrognose") Then
            hpr5Conn.CallSQL("Alter Table persErg add column JubiPrognose bit", True, False)
        End If

        If Not dtPerson.Columns.Contains("zinsVorsLeistung") Then
            hpr5Conn.CallSQL("Alter Table person add column zinsVorsLeistung single", True, False)
        End If
    End Sub

    ''' <summary>
    ''' Adds tw92 to persergzinsen when absent.
    ''' </summary>
    Friend Sub convertDBto86(hpr5Conn As clsConn, dtErgZinsen As Data.DataTable)
        On Error Resume Next
        If Not dtErgZinsen.Columns.Contains("tw92") Then
            hpr5Conn.CallSQL("alter table persergzinsen add tw92 single", True, False)
        End If
    End Sub

    ''' <summary>
    ''' Keyed on betrag in prognose. Adds two flags to perserg and the betrag column to prognose.
    ''' </summary>
    Friend Sub convertDBto88(hpr5Conn As clsConn)
        On Error Resume Next
        Dim dtpr As Data.DataTable
        Dim multiFunc As New clsMultiDS("select * from prognose where 1=2", "prognose", hpr5Conn, False, Nothing, True)
        dtpr = multiFunc.DataTable("prognose")
        If Not dtpr.Columns.Contains("betrag") Then
            hpr5Conn.CallSQL("alter table perserg add ATZMitGD bit", True, False)
            hpr5Conn.CallSQL("alter table perserg add beihMitGD bit", True, False)
            hpr5Conn.CallSQL("alter table prognose add betrag single", True, False)

        End If
    End Sub

    ''' <summary>
    ''' Adds the fluctuation flag and deviation to perserg.
    ''' </summary>
    Friend Sub convertDBto89(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("ergFluktuation") Then
            hpr5Conn.CallSQL("alter table perserg add ergFluktuation bit", True, False)
        End If
        If Not dtPersErg.Columns.Contains("ergFluktAbweichung") Then
            hpr5Conn.CallSQL("alter table perserg add ergFluktAbweichung single", True, False)
        End If
    End Sub

    Friend Sub convertDBto90(hpr5Conn As clsConn)
        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Has no error handler, so an error ends the step and checkDatabases continues by recording
    ''' the release. For the customer-specific version, the planning flag is also added to that
    ''' version's component table.
    ''' </summary>
    Friend Sub convertDBto91(hpr5Conn As clsConn)

        Dim dtMandant As Data.DataTable
        Dim multiFunc As New clsMultiDS("select * from mandant where 1=2", "mandant", hpr5Conn, False, Nothing, True)
        dtMandant = multiFunc.DataTable("mandant")
        If Not dtMandant.Columns.Contains("isPlanungsMandant") Then

            hpr5Conn.CallSQL("alter table mandant add isPlanungsMandant bit", True, False)

            If PrConst.TORLALINVersion Then


                hpr5Conn.CallSQL("alter table bausteineTORLALIN add isPlanung bit", True, False)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds mntelBH and trendMitDynamik to perserg.
    ''' </summary>
    Friend Sub convertDBto92(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("mntelBH") Then
            hpr5Conn.CallSQL("alter table perserg add mntelBH bit", True, False)
        End If
        If Not dtPersErg.Columns.Contains("trendMitDynamik") Then
            hpr5Conn.CallSQL("alter table perserg add trendMitDynamik bit", True, False)
        End If
    End Sub

    ''' <summary>
    ''' Adds jubiRatierlich to perserg.
    ''' </summary>
    Friend Sub convertDBto93(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("jubiRatierlich") Then
            hpr5Conn.CallSQL("alter table perserg add jubiRatierlich bit", True, False)

        End If
    End Sub
    ''' <summary>
    ''' Adds ErgAnrGRVVerfahren as a 36-character fixed column.
    ''' </summary>
    Friend Sub convertDBto94(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("ErgAnrGRVVerfahren") Then
            hpr5Conn.CallSQL("alter table perserg add ErgAnrGRVVerfahren char(36)", True, False)

        End If
    End Sub
    ''' <summary>
    ''' Keyed on ATZAbfindungInRente, which is added last. An interrupted earlier run therefore also
    ''' repeats the three date additions.
    ''' </summary>
    Friend Sub convertDBto95(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("ATZAbfindungInRente") Then
            hpr5Conn.CallSQL("alter table perserg add mitPrognoseAbFJ smalldatetime", True, False)
            hpr5Conn.CallSQL("alter table perserg add ATZPrognoseAbFJ smalldatetime", True, False)
            hpr5Conn.CallSQL("alter table perserg add JubiPrognoseAbFJ smalldatetime", True, False)

            hpr5Conn.CallSQL("alter table perserg add ATZAbfindungInRente bit", True, False)

        End If
    End Sub

    ''' <summary>
    ''' Adds ghTrendKap to perserg.
    ''' </summary>
    Friend Sub convertDBto96(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("ghTrendKap") Then
            hpr5Conn.CallSQL("alter table perserg add ghTrendKap bit", True, False)
        End If
    End Sub
    ''' <summary>
    ''' No On Error statement here. A failing ALTER ends the method, and checkDatabases resumes
    ''' after the call.
    ''' </summary>
    Friend Sub convertDBto97(hpr5Conn As clsConn, dtPersTw As Data.DataTable)
        If Not dtPersTw.Columns.Contains("zufTw") Then
            hpr5Conn.CallSQL("alter table perstw add zufTw integer", True, False)
            hpr5Conn.CallSQL("alter table perstw add zufBw integer", True, False)
        End If

    End Sub

    ''' <summary>
    ''' Keyed on ergFlukEndalter. Adds both age limits for fluctuation.
    ''' </summary>
    Friend Sub convertDBto98(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("ergFlukEndalter") Then
            hpr5Conn.CallSQL("alter table perserg add ergFlukBegAlter integer", True, False)

            hpr5Conn.CallSQL("alter table perserg add ergFlukEndAlter integer", True, False)

        End If
    End Sub
    Friend Sub convertDBto99(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("ergbundesland") Then

            hpr5Conn.CallSQL("alter table perserg alter Column ergbundesland varchar(255)", True, False)

        End If
    End Sub
    ''' <summary>
    ''' Adds ErgAnspGewErstJ as a 10-character column.
    ''' </summary>
    Friend Sub convertDBto100(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next

        If Not dtPersErg.Columns.Contains("ErgAnspGewErstJ") Then
            hpr5Conn.CallSQL("alter table perserg add Column ErgAnspGewErstJ varchar(10)", True, False)
        End If

    End Sub

    Friend Sub convertDBto101(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Adds the modifiziert flag to perserg.
    ''' </summary>
    Friend Sub convertDBto102(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("modifiziert") Then

            hpr5Conn.CallSQL("alter table perserg add modifiziert bit", True, False)
        End If
    End Sub
    ''' <summary>
    ''' Adds isANW to perstw.
    ''' </summary>
    Friend Sub convertDBto103(hpr5Conn As clsConn, dtPersTw As Data.DataTable)
        On Error Resume Next
        If Not dtPersTw.Columns.Contains("isANW") Then
            hpr5Conn.CallSQL("alter table perstw add isANW bit", True, False)
        End If
    End Sub

    ''' <summary>
    ''' Widens ErgATZBerArt to 50 characters on every run that reaches this release.
    ''' </summary>
    Friend Sub convertDBto104(hpr5Conn As clsConn)
        On Error Resume Next

        hpr5Conn.CallSQL("alter table perserg alter Column ErgATZBerArt varchar(50)", True, False)

    End Sub

    ''' <summary>
    ''' Repeats the fluctuation additions of releases 89 and 98, each behind its own test, and adds
    ''' ergPrognoseText. dtPersErg predates this run, so columns added earlier in the same run are
    ''' tried again.
    ''' </summary>
    Friend Sub convertDBto105(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg.Columns.Contains("ergFluktuation") Then
            hpr5Conn.CallSQL("alter table perserg add ergFluktuation bit", True, False)
        End If
        If Not dtPersErg.Columns.Contains("ergFluktAbweichung") Then
            hpr5Conn.CallSQL("alter table perserg add ergFluktAbweichung single", True, False)
        End If
        If Not dtPersErg.Columns.Contains("ergFlukBegAlter") Then
            hpr5Conn.CallSQL("alter table perserg add ergFlukBegAlter integer", True, False)

        End If
        If Not dtPersErg.Columns.Contains("ergFlukEndalter") Then
            hpr5Conn.CallSQL("alter table perserg add ergFlukEndalter integer", True, False)

        End If

        If Not dtPersErg.Columns.Contains("ergPrognoseText") Then
            hpr5Conn.CallSQL("alter table perserg add ergPrognoseText varchar(255)", True, False)
        End If

    End Sub

    Friend Sub convertDBto106(hpr5Conn As clsConn)
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Drops from perserg each listed column that dtPersErg still shows. Five of these names are
    ''' the columns of PersErg2, which checkDatabases creates right after this step;
    ''' VersionGerechnet is added to perserg2 by the next step.
    ''' </summary>
    Friend Sub convertDBto107(hpr5Conn As clsConn, dtPersErg As Data.DataTable)
        On Error Resume Next

        If dtPersErg.Columns.Contains("ergProjektText") Then
            hpr5Conn.CallSQL("alter table perserg drop column ergProjektText ", True, False)
        End If
        If dtPersErg.Columns.Contains("ergProjektHead") Then
            hpr5Conn.CallSQL("alter table perserg drop column ergProjektHead", True, False)
        End If
        If dtPersErg.Columns.Contains("ergFlukPension") Then
            hpr5Conn.CallSQL("alter table perserg drop column ergFlukPension", True, False)
        End If
        If dtPersErg.Columns.Contains("ergFlukBeih") Then
            hpr5Conn.CallSQL("alter table perserg drop column ergFlukBeih", True, False)
        End If
        If dtPersErg.Columns.Contains("ergFlukJubi") Then
            hpr5Conn.CallSQL("alter table perserg drop column ergFlukJubi", True, False)
        End If
        If dtPersErg.Columns.Contains("restlaufzeit") Then
            hpr5Conn.CallSQL("alter table perserg drop column restlaufzeit", True, False)
        End If
        If dtPersErg.Columns.Contains("berechnetMit") Then
            hpr5Conn.CallSQL("alter table perserg drop column berechnetMit", True, False)
        End If
        If dtPersErg.Columns.Contains("VersionGerechnet") Then
            hpr5Conn.CallSQL("alter table perserg drop column VersionGerechnet", True, False)
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Works on the shared hpr5Conn connection. If altersVerschiebung already exists, the method
    ''' exits before it checks VersionGerechnet.
    ''' </summary>
    Friend Sub convertDBto108(dtPersErg2 As Data.DataTable)
        On Error Resume Next

        If Not dtPersErg2.Columns.Contains("altersVerschiebung") Then

            hpr5Conn.CallSQL("alter table perserg2 add altersVerschiebung integer", True, False)
        Else
            Exit Sub

        End If
        If Not dtPersErg2.Columns.Contains("VersionGerechnet") Then
            hpr5Conn.CallSQL("alter table perserg2 add VersionGerechnet varchar(30)", True, False)

        End If
    End Sub


    ''' <summary>
    ''' Adds forecast counters to prognose, four rate columns to BhTarif and schPersAnlegen to
    ''' IESchemas. Then it assigns the VersionGerechnet field description to table PersErg2 and
    ''' excludes it.
    ''' </summary>
    Friend Sub convertDBto109()
        On Error Resume Next
        Dim dtPrognose As Data.DataTable
        Dim rowFldInfo As Data.DataRow
        Dim dtFldInfo As Data.DataTable
        Dim multiFunc As New clsMultiDS("Select * from prognose where 1=2", "prognose", hpr5Conn, False, Nothing, True)


        dtPrognose = multiFunc.DataTable("prognose")
        If Not dtPrognose.Columns.Contains("aktive") Then
            hpr5Conn.CallSQL("alter table prognose add aktive byte", True, True)
            hpr5Conn.CallSQL("alter table prognose add la byte", True, True)
        End If

        multiFunc.Add("Select * from BhTarif WHERE 1=2", "BhTarif", False, Nothing, True)
        If Not multiFunc.DataTable("BhTarif").Columns.Contains("wam") Then
            hpr5Conn.CallSQL("alter table BhTarif add WaM single", True, False)
            hpr5Conn.CallSQL("alter table BhTarif add WaW single", True, True)
            hpr5Conn.CallSQL("alter table BhTarif add IrM single", True, True)
            hpr5Conn.CallSQL("alter table BhTarif add IrW single", True, True)

        End If

        multiFunc.Add("Select * from IESchemas where 1=2", "IESchemas", False, Nothing, True)
        If multiFunc.DataTable("IESchemas").Columns.Contains("schPersAnlegen") = False Then
            hpr5Conn.CallSQL("alter table IESchemas add schPersAnlegen bit", True, True)

        End If

        multiFunc.Add("Select * from FldInfo where FldNAme='VersionGerechnet'", "FldInfo", False, Nothing, True)
        dtFldInfo = multiFunc.DataTable("FldInfo")
        ' Only a single matching field entry is changed. None or several leave FldInfo untouched.
        If dtFldInfo.Rows.Count = 1 Then

            rowFldInfo = dtFldInfo.Rows(0)
            rowFldInfo("tablename") = "PersErg2"
            rowFldInfo("FldExcluded") = True
            multiFunc.Update("FldInfo")
        End If
    End Sub

    ''' <summary>
    ''' Adds finBeg to mandant and ergMNTELText to perserg2.
    ''' </summary>
    Friend Sub convertDBto110(dtPersErg2 As Data.DataTable)
        On Error Resume Next

        Dim dtMandant As Data.DataTable

        Dim multiFunc As New clsMultiDS("Select * from mandant where 1=2", "mandant", hpr5Conn, False, Nothing, True)


        dtMandant = multiFunc.DataTable("mandant")


        If Not dtMandant.Columns.Contains("finBeg") Then

            hpr5Conn.CallSQL("alter table mandant add finBeg varchar(20)", True, True)

        End If
        If Not dtPersErg2.Columns.Contains("ergMNTELText") Then
            hpr5Conn.CallSQL("alter table perserg2 add ergMNTELText varchar(50)", True, False)
        End If
    End Sub

    ''' <summary>
    ''' Keyed on ergGRVRentenwert, which is added last after the two other statutory-pension
    ''' columns.
    ''' </summary>
    Friend Sub convertDBto111(dtPersErg2 As Data.DataTable)
        On Error Resume Next

        If Not dtPersErg2.Columns.Contains("ergGRVRentenwert") Then
            hpr5Conn.CallSQL("alter table perserg2 add ergGRVBBG single", True, True)
            hpr5Conn.CallSQL("alter table perserg2 add ergGRVGD single", True, True)
            hpr5Conn.CallSQL("alter table perserg2 add ergGRVRentenwert single", True, False)
        End If
    End Sub
    ''' <summary>
    ''' Adds mindesVersorgung to perserg2.
    ''' </summary>
    Friend Sub convertDBto112(dtPersErg2 As Data.DataTable)
        On Error Resume Next

        If Not dtPersErg2.Columns.Contains("mindesVersorgung") Then
            hpr5Conn.CallSQL("alter table perserg2 add mindesVersorgung varchar(250)", True, False)
        End If
    End Sub

    ''' <summary>
    ''' Several independent additions, each behind its own marker. When atzAnzZahlungen is added,
    ''' the bruttoGehaltEinmal field description is also excluded.
    ''' </summary>
    Friend Sub convertDBto113(dtPerson As Data.DataTable, dtPersErg2 As Data.DataTable, dtErgZinsen As Data.DataTable)
        On Error Resume Next

        If Not dtPerson.Columns.Contains("bruttoGehaltEinmal") Then

            hpr5Conn.CallSQL("alter table person add bruttoGehaltEinmal single", True, False)
        End If

        If Not dtPersErg2.Columns.Contains("ergAtzBwf_E") Then
            hpr5Conn.CallSQL("alter table perserg2 add ergAtzBwf_L byte", True, False)
            hpr5Conn.CallSQL("alter table perserg2 add ergAtzBwf_E byte", True, False)
        End If

        If Not dtErgZinsen.Columns.Contains("dienstJahr") Then
            hpr5Conn.CallSQL("alter table persErgZinsen add faktor integer", True, False)
            hpr5Conn.CallSQL("alter table persErgZinsen add dienstJahr byte", True, False)

        End If

        If Not dtPerson.Columns.Contains("atzAnzZahlungen") Then
            hpr5Conn.CallSQL("alter table person add atzAnzZahlungen single", True, False)
            hpr5Conn.CallSQL("update fldinfo set FldExcluded=1 where fldName='bruttoGehaltEinmal'", True, True)

        End If
        If Not dtPersErg2.Columns.Contains("ergAtzAnzZahlungen") Then
            hpr5Conn.CallSQL("alter table perserg2 add ergAtzAnzZahlungen single", True, False)
        End If


    End Sub


    ''' <summary>
    ''' Widens ergMNTELText to 100 characters.
    ''' </summary>
    Friend Sub convertDBto114()
        On Error Resume Next
        hpr5Conn.CallSQL("alter table perserg2 alter Column ergMNTELText varchar(100)", True, False)

    End Sub

    ''' <summary>
    ''' Adds the two Vw columns to both persDyn and persErg2, each behind its own test.
    ''' </summary>
    Friend Sub convertDBto115(dtPersDyn As Data.DataTable, dtpersErg2 As Data.DataTable)

        On Error Resume Next


        If Not dtPersDyn.Columns.Contains("VwJN") Then
            hpr5Conn.CallSQL("alter table persDyn add VwJN bit", True, False)

        End If

        If Not dtPersDyn.Columns.Contains("VwWert") Then
            hpr5Conn.CallSQL("alter table persDyn add VwWert single", True, False)

        End If
        If Not dtpersErg2.Columns.Contains("ergVwJN") Then
            hpr5Conn.CallSQL("alter table persErg2 add ergVwJN bit", True, False)

        End If

        If Not dtpersErg2.Columns.Contains("ergVwWert") Then
            hpr5Conn.CallSQL("alter table persErg2 add ergVwWert single", True, False)

        End If

    End Sub
    ''' <summary>
    ''' Makes ergPrognoseText a memo column: added if absent, otherwise converted while its type
    ''' still maps to String. In the development environment the conversion is skipped.
    ''' </summary>
    Friend Sub convertDBto116(ByVal dtPersErg As Data.DataTable)
        On Error Resume Next

        If Not dtPersErg.Columns.Contains("ergPrognoseText") Then
            hpr5Conn.CallSQL("alter table perserg add Column ergPrognoseText memo", True, True)
        Else
            If dtPersErg.Columns("ergPrognoseText").DataType.ToString = "System.String" Then
                If isEntwUmgebung = False Then
                    hpr5Conn.CallSQL("ALTER Table persErg alter column ergPrognoseText memo", True, True)
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Adds SockelBetragPROZ to persdyn.
    ''' </summary>
    Friend Sub convertDBto117(ByVal dtPersDyn As Data.DataTable)
        On Error Resume Next

        If Not dtPersDyn.Columns.Contains("SockelBetragPROZ") Then
            hpr5Conn.CallSQL("alter table persdyn add SockelBetragPROZ Single", True, True)
        End If

    End Sub

    ''' <summary>
    ''' Keyed on ehemAktKZ. The run that adds it also adds bewertungsverfahren to mandant.
    ''' </summary>
    Friend Sub convertDBto118(ByVal dtPersErg2 As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg2.Columns.Contains("ehemAktSchonRatierlich") Then
            hpr5Conn.CallSQL("alter table persErg2 add ehemAktSchonRatierlich varchar(120)", True, True)

        End If

        If Not dtPersErg2.Columns.Contains("ehemAktKZ") Then
            hpr5Conn.CallSQL("alter table persErg2 add ehemAktKZ single", True, True)
            System.Windows.Forms.Application.DoEvents()

            hpr5Conn.CallSQL("alter table mandant add bewertungsverfahren varchar(100)", True, True)

        End If
    End Sub

    ''' <summary>
    ''' Keyed on RTanzJahrTrend, added last after the eight table-modification factors.
    ''' </summary>
    Friend Sub convertDBto119(dtPersErg2 As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg2.Columns.Contains("RTanzJahrTrend") Then
            hpr5Conn.CallSQL("alter table persErg2 add RTmodqxaa single", True, True)
            hpr5Conn.CallSQL("alter table persErg2 add RTmodIX single", True, True)

            hpr5Conn.CallSQL("alter table persErg2 add RTmodqxi single", True, True)
            hpr5Conn.CallSQL("alter table persErg2 add RTmodqxr single", True, True)
            hpr5Conn.CallSQL("alter table persErg2 add RTmodqxw single", True, True)
            hpr5Conn.CallSQL("alter table persErg2 add RTmodsx single", True, True)
            hpr5Conn.CallSQL("alter table persErg2 add RTmodhx single", True, True)
            hpr5Conn.CallSQL("alter table persErg2 add RTmodyx single", True, True)
            hpr5Conn.CallSQL("alter table persErg2 add RTanzJahrTrend smallint", True, True)

        End If

    End Sub
    ''' <summary>
    ''' Adds three projection columns to persErg2, each behind its own test.
    ''' </summary>
    Friend Sub convertDBto120(dtPersErg2 As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg2.Columns.Contains("RTProjektionsEnde") Then
            hpr5Conn.CallSQL("alter table persErg2 add RTProjektionsEnde smallint", True, True)

        End If
        If Not dtPersErg2.Columns.Contains("RTisModified") Then
            hpr5Conn.CallSQL("alter table persErg2 add RTisModified bit", True, True)

        End If
        If Not dtPersErg2.Columns.Contains("ProjektionsEnde") Then
            hpr5Conn.CallSQL("alter table persErg2 add ProjektionsEnde bit", True, True)

        End If

    End Sub

    ''' <summary>
    ''' Creates PersAnrGRV only for Access. checkDatabases already calls this step only for Access
    ''' databases.
    ''' </summary>
    Friend Sub convertDBto121()
        On Error Resume Next
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then

            hpr5Conn.CallSQL("CREATE table PersAnrGRV (id counter primary key not null,PersId long not null,EPx single,ZFx single,monGRV single,Gehalt single,Vektor single, bt single," &
                         "ergGRVRentenwert single,ergGRVBBG single,ergGRVGD single, x smallint,meldung varchar(250), zusagewert single)", True, True)
        End If

    End Sub

    ''' <summary>
    ''' Adds PersId indexes, unique for PersErg and PersErg2 and plain for the other four tables.
    ''' Runs only for Access, and any exception is swallowed.
    ''' </summary>
    Friend Sub convertDBto122()
        Try


            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                createUniqueIndex("PersErg")
                createUniqueIndex("PersErg2")
                createIndex("PersJub")
                createIndex("persErgZinsen")
                createIndex("PersAnrGRV")
                createIndex("PersTW")

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds rente45DJ to perserg2. The unconditional block in checkDatabases later derives
    ''' rente45DJneu from RechengrundlagenAllgemein.rente45DJ.
    ''' </summary>
    Friend Sub convertDBto123(hpr5Conn As clsConn, dtPersErg2 As Data.DataTable)
        On Error Resume Next

        If Not dtPersErg2.Columns.Contains("rente45DJ") Then
            hpr5Conn.CallSQL("alter table perserg2 Add rente45DJ bit", True, True)
        End If
    End Sub

    Friend Sub convertDBto124()
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Adds the Ar and Ir increase columns to PersDYN with server-specific types and creates
    ''' PersjubAllgemein. If IrStgWertArt already exists, the method exits before the CREATE, so the
    ''' table is created only in the run that adds the Ir columns.
    ''' </summary>
    Friend Sub convertDBto125(hpr5Conn As clsConn, dtPersDyn As Data.DataTable)
        On Error Resume Next
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            If Not dtPersDyn.Columns.Contains("ArStgWertArt") Then
                ' single on Access and real on other servers are both 4-byte floating-point types.
                Dim InsertCmd As String = "ALTER TABLE PersDYN ADD ArStg single,ArStgJN bit, ArStgWertArt varchar(3)"
                hpr5Conn.CallSQL(InsertCmd, True, True)

            End If
            If Not dtPersDyn.Columns.Contains("IrStgWertArt") Then
                Dim InsertCmd As String = "ALTER TABLE PersDYN ADD IrStg single,IrStgJN bit, IrStgWertArt varchar(3)"
                hpr5Conn.CallSQL(InsertCmd, True, True)

            Else
                Exit Sub
            End If
            Dim tableCmd As String


            tableCmd = "CREATE TABLE PersjubAllgemein ([id] counter primary key NOT NULL,[Jahr] smallint NULL,[Betrag] single NULL," &
                    "[Zins] single NULL )"


            hpr5Conn.CallSQL(tableCmd, True, True)
        Else
            If Not dtPersDyn.Columns.Contains("ArStgWertArt") Then
                Dim InsertCmd As String = "ALTER TABLE PersDYN ADD ArStg real,ArStgJN bit, ArStgWertArt varchar(3)"
                hpr5Conn.CallSQL(InsertCmd, True, True)

            End If
            If Not dtPersDyn.Columns.Contains("IrStgWertArt") Then
                Dim InsertCmd As String = "ALTER TABLE PersDYN ADD IrStg real,IrStgJN bit, IrStgWertArt varchar(3)"
                hpr5Conn.CallSQL(InsertCmd, True, True)

            Else
                Exit Sub
            End If
            Dim tableCmd As String = "CREATE TABLE [dbo].[PersjubAllgemein]([id] [bigint] IDENTITY(1,1) NOT NULL," &
             "[Jahr] [tinyint] NULL,[Betrag] [real] NULL,[Zins] [real] NULL,CONSTRAINT [PK_PersjubAllgemein] PRIMARY KEY CLUSTERED   " &
             " (        [id] Asc   )) ON [PRIMARY]"

            hpr5Conn.CallSQL(tableCmd, True, True)

        End If
    End Sub

    ''' <summary>
    ''' Adds the Ar and Ir increase-detail columns, each group keyed on its start-date column.
    ''' Access gets single where other servers get smallmoney.
    ''' </summary>
    Friend Sub convertDBto126(hpr5Conn As clsConn, dtpersDyn As Data.DataTable)
        Dim sqlcommand As String
        On Error Resume Next

        If Not dtpersDyn.Columns.Contains("ArStgStartDatum") Then
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then

                Dim sqlstgDaten As String = "ALTER TABLE PersDYN ADD ArStgAnwDynArt varchar(30),ArStgAnwDynBetrag single," &
                    " ArStgBegrArt varchar(30),ArStgBegrWert single,ArStgWartezeit smallint, ArStgStartDatum smalldatetime"
                hpr5Conn.CallSQL(sqlstgDaten, True, True)
                System.Windows.Forms.Application.DoEvents()
            Else
                sqlcommand = "ALTER TABLE PersDYN ADD ArStgAnwDynArt varchar(30),ArStgAnwDynBetrag smallmoney," &
                    " ArStgBegrArt varchar(30),ArStgBegrWert smallmoney,ArStgWartezeit smallint, ArStgStartDatum smalldatetime"
                hpr5Conn.CallSQL(sqlcommand, True, True)
                System.Windows.Forms.Application.DoEvents()
            End If

        End If


        If Not dtpersDyn.Columns.Contains("IrStgStartDatum") Then
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then

                Dim sqlstgDaten As String = "ALTER TABLE PersDYN ADD IrStgAnwDynArt varchar(30),IrStgAnwDynBetrag single," &
                " IrStgBegrArt varchar(30),IrStgBegrWert single,IrStgWartezeit smallint, IrStgStartDatum smalldatetime"
                hpr5Conn.CallSQL(sqlstgDaten, True, True)
            Else
                sqlcommand = "ALTER TABLE PersDYN ADD IrStgAnwDynArt varchar(30),IrStgAnwDynBetrag smallmoney," &
              " IrStgBegrArt varchar(30),IrStgBegrWert smallmoney,IrStgWartezeit smallint, IrStgStartDatum smalldatetime"
                hpr5Conn.CallSQL(sqlcommand, True, True)

            End If

        End If
    End Sub


    ''' <summary>
    ''' Adds ergPrognoseVorStichtag to PersErg2.
    ''' </summary>
    Friend Sub convertDBto127(hpr5Conn As clsConn, ByVal dtPersErg2 As Data.DataTable)

        On Error Resume Next
        If Not dtPersErg2.Columns.Contains("ergPrognoseVorStichtag") Then
            Dim sqlcommand As String = "Alter table PersErg2 ADD ergPrognoseVorStichtag bit"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

    End Sub

    ''' <summary>
    ''' On Access, adds Rechenzins; then, if besfaktor still exists, drops it and creates zinsVektor
    ''' with a unique index on jahr. Without besfaktor the method exits before creating zinsVektor.
    ''' On other servers, Rechenzins and zinsvektor are created only when Rechenzins is absent. If
    ''' that CREATE returns Nothing, the primary key is added separately.
    ''' </summary>
    Friend Sub convertDBto128(hpr5Conn As clsConn, dtPersTw As Data.DataTable)
        On Error Resume Next
        Dim sqlcommand As String

        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            If Not dtPersTw.Columns.Contains("Rechenzins") Then
                hpr5Conn.CallSQL("ALTER TABLE persTW ADD Rechenzins single", True, True)
            End If

            If dtPersTw.Columns.Contains("besfaktor") Then
                hpr5Conn.CallSQL("alter table perstw drop Column besfaktor", True, True)
            Else
                Exit Sub
            End If
            hpr5Conn.CallSQL("CREATE table zinsVektor (id counter primary key not null,jahr smallint not null, wert single)", True, True)
            System.Windows.Forms.Application.DoEvents()
            sqlcommand = "CREATE UNIQUE INDEX [IX_zinsVektor] ON zinsVektor([jahr] Asc)WITH DISALLOW NULL"
            hpr5Conn.CallSQL(sqlcommand, True, True)
        Else

            Dim dbtWert As Object
            If Not dtPersTw.Columns.Contains("Rechenzins") Then

                hpr5Conn.CallSQL("ALTER TABLE persTW add Rechenzins real", True, True)
            Else
                Exit Sub
            End If
            sqlcommand = "CREATE TABLE [dbo].[zinsvektor]([id] [bigint] IDENTITY(1,1) NOT NULL,[jahr] [smallint] NOT NULL,[wert] [float] NULL,CONSTRAINT [PK_Zinsvektor] PRIMARY KEY NONCLUSTERED" &
                " (   [id] Asc) ) ON [PRIMARY]"

            dbtWert = hpr5Conn.CallSQL(sqlcommand, True, True)
            System.Windows.Forms.Application.DoEvents()
            If dbtWert Is Nothing Then
                sqlcommand = "ALTER TABLE [dbo].[zinsvektor] ADD CONSTRAINT [PK_Zinsvektor] PRIMARY KEY NONCLUSTERED  ( [id] Asc)"
                hpr5Conn.CallSQL(sqlcommand, True, True)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Adds altersgeld to Person.
    ''' </summary>
    Friend Sub convertDBto129(hpr5Conn As clsConn, dtPerson As Data.DataTable)
        On Error Resume Next

        If Not dtPerson.Columns.Contains("altersgeld") Then
            Dim sqlcommand As String = "ALTER TABLE Person ADD altersgeld bit"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

    End Sub

    ''' <summary>
    ''' Adds ErgZins2 and the twg2 and bwg2 value columns to both perstw and perserg2, each behind
    ''' its own test.
    ''' </summary>
    Friend Sub convertDBto130(hpr5Conn As clsConn, dtPersErg2 As Data.DataTable, dtPersTw As Data.DataTable)
        On Error Resume Next
        Dim sqlcommand As String
        If Not dtPersErg2.Columns.Contains("ErgZins2") Then
            sqlcommand = "ALTER TABLE persErg2 ADD ErgZins2 varchar(5)"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

        If Not dtPersTw.Columns.Contains("twg2") Then
            sqlcommand = "ALTER TABLE perstw ADD twg2 integer"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

        If Not dtPersTw.Columns.Contains("bwg2") Then
            sqlcommand = "ALTER TABLE perstw ADD bwg2 integer"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

        If Not dtPersErg2.Columns.Contains("twg2") Then
            sqlcommand = "ALTER TABLE perserg2 ADD twg2 integer"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If
        If Not dtPersErg2.Columns.Contains("bwg2") Then
            sqlcommand = "ALTER TABLE perserg2 ADD bwg2 integer"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If
    End Sub

    ''' <summary>
    ''' Keyed on ergPrognoseTextBeih. The run that adds it also adds the beihilfe flag to prognose.
    ''' </summary>
    Friend Sub convertDBto131(hpr5Conn As clsConn, dtPersErg2 As Data.DataTable)
        On Error Resume Next
        Dim sqlcommand As String

        If Not dtPersErg2.Columns.Contains("beihPrognose") Then

            sqlcommand = "ALTER TABLE perserg2 ADD beihPrognose bit"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

        If Not dtPersErg2.Columns.Contains("ergPrognoseTextBeih") Then

            sqlcommand = "ALTER TABLE perserg2 ADD ergPrognoseTextBeih varchar(250)"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            System.Windows.Forms.Application.DoEvents()
            hpr5Conn.CallSQL("alter table prognose add beihilfe bit", True, True)
        End If

    End Sub

    ''' <summary>
    ''' Type names differ by server: single or real for the two factors, smallint on Access and
    ''' tinyint elsewhere for the start value.
    ''' </summary>
    Friend Sub convertDBto132(hpr5Conn As clsConn, dtPersErg2 As Data.DataTable)
        On Error Resume Next

        Dim sqlcommand As String
        If Not dtPersErg2.Columns.Contains("GehaltsTrendFaktor") Then
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                sqlcommand = "ALTER TABLE perserg2 ADD GehaltsTrendFaktor single"


            Else
                sqlcommand = "ALTER TABLE perserg2 ADD GehaltsTrendFaktor real"
            End If
            hpr5Conn.CallSQL(sqlcommand, True, True)
        End If

        If Not dtPersErg2.Columns.Contains("GehaltsTrendStart") Then
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                sqlcommand = "ALTER TABLE perserg2 ADD GehaltsTrendStart smallint"
            Else
                sqlcommand = "ALTER TABLE perserg2 ADD GehaltsTrendStart tinyint"

            End If
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If


        If Not dtPersErg2.Columns.Contains("PrognoseFaktor65") Then
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                sqlcommand = "ALTER TABLE perserg2 ADD PrognoseFaktor65 single"
            Else
                sqlcommand = "ALTER TABLE perserg2 ADD PrognoseFaktor65 real"
            End If
            hpr5Conn.CallSQL(sqlcommand, True, True)


        End If

    End Sub

    ''' <summary>
    ''' Adds three supplementary value columns to perstw, each behind its own test.
    ''' </summary>
    Friend Sub convertDBto133(hpr5Conn As clsConn, dtPersTw As Data.DataTable)
        On Error Resume Next

        Dim sqlcommand As String
        If Not dtPersTw.Columns.Contains("zufATZ") Then
            sqlcommand = "ALTER TABLE perstw ADD zufATZ integer"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            System.Windows.Forms.Application.DoEvents()
        End If

        If Not dtPersTw.Columns.Contains("zufJub") Then

            sqlcommand = "ALTER TABLE perstw ADD zufJub integer"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            System.Windows.Forms.Application.DoEvents()

        End If

        If Not dtPersTw.Columns.Contains("zufBeih") Then
            sqlcommand = "ALTER TABLE perstw ADD zufBeih integer"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

    End Sub

    ''' <summary>
    ''' Adds ergAlterVT to perserg2.
    ''' </summary>
    Friend Sub convertDBto134(hpr5Conn As clsConn, dtPersErg2 As Data.DataTable)
        On Error Resume Next
        If Not dtPersErg2.Columns.Contains("ergAlterVT") Then
            Dim sqlcommand As String = "ALTER TABLE perserg2 ADD ergAlterVT bit"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

    End Sub
    ''' <summary>
    ''' Adds vacation columns to the jubilee tables and persergzinsen, drops Wahlbeamter from Person
    ''' and adds BeamterAufZeit.
    ''' </summary>
    Friend Sub convertDBto135(hpr5Conn As clsConn, dtPersJub As Data.DataTable, dtPersJubAllgemein As Data.DataTable, persErgzinsen As Data.DataTable, dtPerson As Data.DataTable)
        On Error Resume Next
        Dim sqlcommand As String

        If Not dtPersJub.Columns.Contains("Urlaub") Then
            sqlcommand = "ALTER TABLE PersJub ADD Urlaub integer"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

        If Not dtPersJubAllgemein.Columns.Contains("Urlaub") Then
            sqlcommand = "ALTER TABLE PersjubAllgemein ADD Urlaub integer"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

        If Not persErgzinsen.Columns.Contains("Urlaub") Then
            hpr5Conn.CallSQL("ALTER TABLE persergzinsen ADD Urlaub integer", True, True)
        End If
        If Not persErgzinsen.Columns.Contains("UrlaubBetrag") Then
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                sqlcommand = "ALTER TABLE persergzinsen ADD UrlaubBetrag Single"
            Else
                sqlcommand = "ALTER TABLE persergzinsen ADD UrlaubBetrag real"
            End If

            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If


        If dtPerson.Columns.Contains("Wahlbeamter") Then
            sqlcommand = "ALTER TABLE Person drop column Wahlbeamter  "
            hpr5Conn.CallSQL(sqlcommand, True, True)


        End If

        If Not dtPerson.Columns.Contains("BeamterAufZeit") Then
            sqlcommand = "ALTER TABLE Person ADD BeamterAufZeit bit"
            hpr5Conn.CallSQL(sqlcommand, True, True)


        End If

    End Sub

    ''' <summary>
    ''' Only for servers other than Access, keyed on SQLBestand in Mandant. Creates the SQLBestand
    ''' table with a unique Bestand column. Then adds a bigint SQLBestand column and an index on it
    ''' to Mandant, syspar, RGVorlagen, prognose, bhTarif, Zinsvektor, PersjubAllgemein and elAkte.
    ''' There is no error handler, so the first failing statement ends the step, and checkDatabases
    ''' resumes after the call.
    ''' </summary>
    Friend Sub convertDBto136(hpr5Conn As clsConn, dtMandant As Data.DataTable, dtPersJub As Data.DataTable, dtPersJubAllgemein As Data.DataTable, persErgzinsen As Data.DataTable, dtPerson As Data.DataTable)
        Dim sqlcommand As String

        If hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then

            If Not dtMandant.Columns.Contains("SQLBestand") Then
                sqlcommand = "CREATE TABLE [dbo].[SQLBestand](" & vbTab &
                    "[id] [bigint] IDENTITY(1,1) NOT NULL," & vbTab &
                    "[Description] [varchar](255) NULL," & vbTab &
                    "[Stichtag] [date]  NULL," & vbTab &
                    "[StichtagText] [varchar](10)  NULL," & vbTab &
                    "[Bestand] [varchar](255) NOT NULL," &
                    "CONSTRAINT [PK_SQLBestand] PRIMARY KEY CLUSTERED " &
                    "([id]Asc)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]," &
                    "CONSTRAINT [IX_SQLBestand] UNIQUE NONCLUSTERED " &
                    "([Bestand]Asc" &
                    ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]"
                hpr5Conn.CallSQL(sqlcommand, True, True)
                sqlcommand = "ALTER TABLE Mandant ADD SQLBestand Bigint"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "CREATE NONCLUSTERED INDEX [IX_Mandant_SQLBestand] ON [Mandant]" &
                    " ([SQLBestand] Asc" &
                    ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "ALTER TABLE syspar ADD SQLBestand Bigint"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "CREATE NONCLUSTERED INDEX [IX_syspar_SQLBestand] ON [syspar]" &
                    " ([SQLBestand] Asc" &
                    ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "ALTER TABLE RGVorlagen ADD SQLBestand Bigint"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "CREATE NONCLUSTERED INDEX [IX_RGVorlagen_SQLBestand] ON [RGVorlagen]" &
                    " ([SQLBestand] Asc" &
                    ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "ALTER TABLE prognose ADD SQLBestand Bigint"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "CREATE NONCLUSTERED INDEX [IX_prognose_SQLBestand] ON [prognose]" &
                    " ([SQLBestand] Asc" &
                    ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "ALTER TABLE [bhTarif] ADD SQLBestand Bigint"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "CREATE NONCLUSTERED INDEX [IX_bhTarif_SQLBestand] ON [bhTarif]" &
                    " ([SQLBestand] Asc" &
                    ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
                hpr5Conn.CallSQL(sqlcommand, True, True)


                sqlcommand = "ALTER TABLE [Zinsvektor] ADD SQLBestand Bigint"
                hpr5Conn.CallSQL(sqlcommand, True, True)


                sqlcommand = "CREATE NONCLUSTERED INDEX [IX_Zinsvektor_SQLBestand] ON [Zinsvektor]" &
                    " ([SQLBestand] Asc" &
                    ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
                hpr5Conn.CallSQL(sqlcommand, True, True)


                sqlcommand = "ALTER TABLE [PersjubAllgemein] ADD SQLBestand Bigint"
                hpr5Conn.CallSQL(sqlcommand, True, True)


                sqlcommand = "CREATE NONCLUSTERED INDEX [IX_PersjubAllgemein_SQLBestand] ON [PersjubAllgemein]" &
                    " ([SQLBestand] Asc" &
                    ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
                hpr5Conn.CallSQL(sqlcommand, True, True)

                sqlcommand = "ALTER TABLE [elAkte] ADD SQLBestand Bigint"
                hpr5Conn.CallSQL(sqlcommand, True, True)


                sqlcommand = "CREATE NONCLUSTERED INDEX [IX_elAkte_SQLBestand] ON [elAkte]" &
                    " ([SQLBestand] Asc" &
                    ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
                hpr5Conn.CallSQL(sqlcommand, True, True)

            End If


        End If


    End Sub
    ''' <summary>
    ''' Adds the jubilee start date to persErg2 and Person.
    ''' </summary>
    Friend Sub convertDBto137(hpr5Conn As clsConn, dtPersErg2 As Data.DataTable, dtPerson As Data.DataTable)
        On Error Resume Next
        Dim sqlcommand As String
        If Not dtPersErg2.Columns.Contains("ergJubiStart") Then
            sqlcommand = "ALTER TABLE persErg2 ADD ergJubiStart smalldatetime"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

        If Not dtPerson.Columns.Contains("JubiStart") Then
            sqlcommand = "ALTER TABLE person ADD JubiStart smalldatetime"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If
    End Sub


    ''' <summary>
    ''' Adds Wahldatum to person and ergWahldatum to persErg2. Both server branches build the same
    ''' statement.
    ''' </summary>
    Friend Sub convertDBto138(hpr5Conn As clsConn, dtPerson As Data.DataTable, dtPersErg2 As Data.DataTable)
        On Error Resume Next
        Dim sqlcommand As String
        If Not dtPerson.Columns.Contains("Wahldatum") Then

            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                sqlcommand = "ALTER TABLE person ADD Wahldatum smalldatetime"
            Else
                sqlcommand = "ALTER TABLE person ADD Wahldatum smalldatetime"
            End If
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

        If Not dtPersErg2.Columns.Contains("ergWahldatum") Then
            sqlcommand = "ALTER TABLE persErg2 ADD ergWahldatum smalldatetime"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If

    End Sub
    ''' <summary>
    ''' GGF is added as NOT NULL with default 0, so existing person rows get a defined value.
    ''' </summary>
    Friend Sub convertDBTo141(hpr5conn As clsConn, dtPerson As Data.DataTable)
        On Error Resume Next
        If Not dtPerson.Columns.Contains("GGF") Then
            Dim sqlcommand As String
            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                sqlcommand = "ALTER TABLE person ADD GGF BIT DEFAULT 0 NOT NULL"
            Else
                sqlcommand = "ALTER TABLE person ADD GGF BIT DEFAULT 0 NOT NULL"

            End If
            hpr5conn.CallSQL(sqlcommand, True, True)

        End If
    End Sub
    ''' <summary>
    ''' Creates BhtAlternativ with server-specific identity syntax. Exceptions are swallowed, so an
    ''' existing table does not stop the step.
    ''' </summary>
    Friend Sub convertDBTo142(hpr5conn As clsConn)
        Try
            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then

                hpr5conn.CallSQL("CREATE TABLE BhtAlternativ([ID] AUTOINCREMENT CONSTRAINT PK_bhtID PRIMARY KEY,[Jahr] NUMBER,[Anzahl] NUMBER,[Zahlungen] DOUBLE)", False, False)
            Else
                Dim res = hpr5conn.CallSQL("CREATE TABLE [dbo].[BhtAlternativ]([ID] BIGINT IDENTITY(1,1) PRIMARY KEY,[Jahr] int,[Anzahl] int,[Zahlungen] REAL)", False, False)

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Creates the tables felder and felder_person. Rows in felder_person reference felder and are
    ''' deleted together with their Person row through ON DELETE CASCADE. Errors are shown in a
    ''' message box rather than ignored.
    ''' </summary>
    Friend Sub convertDBTo143(hpr5conn As clsConn)
        Try
            Dim SqlFelder As String
            Dim sqlFelderPerson As String

            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then

                SqlFelder = "CREATE TABLE felder([ID] AUTOINCREMENT CONSTRAINT PK_bhtID PRIMARY KEY," &
        "[name] VARCHAR(255) NOT NULL," &
        "[typ] VARCHAR(50) NOT NULL," &
        "[moeglicheWerte] TEXT," &
        "[nullWert] BIT)"

                sqlFelderPerson = "CREATE TABLE felder_person([ID] AUTOINCREMENT CONSTRAINT PK_bhtID PRIMARY KEY," &
                "[persId] INTEGER NOT NULL," &
                "[feldId] INTEGER NOT NULL," &
                "[wert] TEXT," &
                    "FOREIGN KEY (persId) REFERENCES Person(id) on delete cascade, FOREIGN KEY (feldId) REFERENCES felder(id))"


                hpr5conn.CallSQL(SqlFelder, False, False)
                hpr5conn.CallSQL(sqlFelderPerson, False, False)
            Else
                Dim res = hpr5conn.CallSQL("CREATE TABLE [dbo].[felder]([ID] BIGINT IDENTITY(1,1) PRIMARY KEY," &
        "[name] VARCHAR(255) NOT NULL," &
        "[typ] VARCHAR(50) NOT NULL," &
        "[moeglicheWerte] TEXT," &
        "[nullWert] BIT)", False, False)

                sqlFelderPerson = "CREATE TABLE [dbo].[felder_person]([ID] BIGINT IDENTITY(1,1)  PRIMARY KEY," &
                "[persId] BIGINT NOT NULL," &
                "[feldId] BIGINT NOT NULL," &
                "[wert] TEXT," &
                    "FOREIGN KEY (persId) REFERENCES Person(id) on delete cascade, FOREIGN KEY (feldId) REFERENCES felder(id))"


                Dim res2 = hpr5conn.CallSQL(sqlFelderPerson, False, False)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Adds archiviert, versorgungsart and personengruppe to Mandant with defaults, so existing
    ''' clients get defined values.
    ''' </summary>
    Friend Sub convertDBTo144(hpr5conn As clsConn, dtMandant As Data.DataTable)
        Try
            If Not dtMandant.Columns.Contains("archiviert") Then
                Dim sqlcommand As String
                If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                    sqlcommand = "ALTER TABLE Mandant ADD archiviert BIT DEFAULT 0 NOT NULL"
                Else
                    sqlcommand = "ALTER TABLE Mandant ADD archiviert BIT DEFAULT 0 NOT NULL"

                End If
                hpr5conn.CallSQL(sqlcommand, True, True)

            End If
            If Not dtMandant.Columns.Contains("versorgungsart") Then
                Dim sqlcommand As String
                If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                    sqlcommand = "ALTER TABLE Mandant ADD versorgungsart VARCHAR(50) DEFAULT ''"
                Else
                    sqlcommand = "ALTER TABLE Mandant ADD versorgungsart VARCHAR(50) DEFAULT ''"

                End If
                hpr5conn.CallSQL(sqlcommand, True, True)

            End If
            If Not dtMandant.Columns.Contains("personengruppe") Then
                Dim sqlcommand As String
                If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                    sqlcommand = "ALTER TABLE Mandant ADD personengruppe VARCHAR(50) DEFAULT ''"
                Else
                    sqlcommand = "ALTER TABLE Mandant ADD personengruppe VARCHAR(50) DEFAULT ''"

                End If
                hpr5conn.CallSQL(sqlcommand, True, True)

            End If
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Adds Typ to BhtAlternativ with default 'Versicherter'.
    ''' </summary>
    Friend Sub convertDBTo145(hpr5conn As clsConn)
        Try
            Dim multiFunc = New clsMultiDS("SELECT * FROM BhtAlternativ WHERE 1=2", "BhtAlternativ", hpr5conn, False, Nothing, False)
            Dim dt As DataTable

            dt = multiFunc.DataTable("BhtAlternativ")
            If dt.Columns.Contains("Typ") = False Then
                hpr5conn.CallSQL("ALTER TABLE BhtAlternativ ADD Typ VARCHAR(50) DEFAULT 'Versicherter'", False, False)

            End If
            dt = Nothing
            multiFunc = Nothing
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Adds a Bemerkungen entry labelled 'Hinweis' to the person list view and clears the saved
    ''' My.Settings.lstPersonen value when it does. Then, each in its own Try, it adds wert2 to
    ''' zinsVektor, Rechenzins2 to persTW, a trend flag to RechengrundlagenAllgemein and the
    ''' historie table.
    ''' </summary>
    Friend Sub convertDBTo146(hpr5conn As clsConn, dtPersTW As Data.DataTable)

        Dim multiFunc = New clsMultiDS("SELECT * FROM ListViewProperties where Tabelle='Person' and feld='Bemerkungen'", "ListViewProperties", hpr5conn, False, Nothing, False)
        Dim rowLVP As DataRow
        Dim dt As DataTable = multiFunc.DataTable("ListViewProperties")

        If dt.Rows.Count = 0 Then
            rowLVP = dt.NewRow
            rowLVP("Tabelle") = "Person"
            rowLVP("Feld") = "Bemerkungen"
            rowLVP("Beschriftung") = "Hinweis"
            rowLVP("Breite") = 200
            dt.Rows.Add(rowLVP)
            multiFunc.Update("ListViewProperties")
            My.Settings.lstPersonen = ""
        End If
        dt = Nothing
        Try

            multiFunc.Add("SELECT * FROM zinsVektor", "zinsVektor", False, Nothing, False)
            If multiFunc.DataTable("zinsVektor").Columns.Contains("wert2") = False Then
                If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                    hpr5conn.CallSQL("ALTER TABLE zinsVektor ADD wert2 Single", False, False)
                Else
                    hpr5conn.CallSQL("ALTER TABLE zinsVektor ADD wert2 real", False, False)

                End If

            End If
        Catch ex As Exception

        End Try


        Try
            If dtPersTW.Columns.Contains("Rechenzins2") = False Then
                If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                    hpr5conn.CallSQL("ALTER TABLE persTW ADD Rechenzins2 single", True, True)
                Else
                    hpr5conn.CallSQL("ALTER TABLE persTW ADD Rechenzins2 real", True, True)

                End If

            End If
        Catch ex As Exception

        End Try
        Try
            multiFunc.Add("SELECT * FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", False, Nothing, False)
            Dim dtAllg As DataTable = multiFunc.DataTable("RechengrundlagenAllgemein")
            If dtAllg.Columns.Contains("ghTrendTechRentner") = False Then
                hpr5conn.CallSQL("ALTER TABLE RechengrundlagenAllgemein ADD ghTrendTechnRentner BIT DEFAULT 0", True, False)

            End If
        Catch ex As Exception

        End Try

        Try
            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then

                Dim SqlFelder As String = "CREATE TABLE historie([ID] AUTOINCREMENT CONSTRAINT PK_history PRIMARY KEY," &
        "[persId] INTEGER NOT NULL," &
        "[pos] INTEGER NOT NULL," &
        "[inhalt] TEXT," &
        "FOREIGN KEY (persId) REFERENCES Person(id) on delete cascade )"
                hpr5conn.CallSQL(SqlFelder, False, False)
            Else

                Dim sqlFelderPerson As String = "CREATE TABLE [dbo].[historie]([ID] BIGINT IDENTITY(1,1) PRIMARY KEY," &
        "[persId] BIGINT NOT NULL," &
        "[pos] BIGINT NOT NULL," &
        "[inhalt] TEXT," &
        "FOREIGN KEY (persId) REFERENCES Person(id) on delete cascade )"
                Dim test = hpr5conn.CallSQL(sqlFelderPerson, False, False)
            End If
        Catch ex As Exception
        End Try

        multiFunc = Nothing
    End Sub


    ''' <summary>
    ''' Reads the foreign keys through the OleDb schema and looks for relations named 'Rel_' from
    ''' historie or felder_person to Person whose delete rule is NO ACTION. Each match is replaced
    ''' by a cascading constraint, so deleting a person also removes those rows. Only the last
    ''' matching name per table is kept. The connection is cast to OleDbConnection; for another
    ''' provider the cast throws and the outer Catch ends the step.
    ''' </summary>
    Friend Sub convertDBTo147(hpr5conn As clsConn)
        Dim sqlDelHist As String
        Dim sqlDelBh As String

        sqlDelHist = ""
        sqlDelBh = ""
        Try
            If hpr5conn.isClosed Then hpr5conn.OpenConn()

            Dim myConnection = CType(hpr5conn.Conn, OleDb.OleDbConnection)

            ' A three-element restriction array of Nothing returns every foreign key in the
            ' database.
            Dim myTab = myConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Foreign_Keys,
                New Object(2) {Nothing, Nothing, Nothing})

            For Each row As DataRow In myTab.Rows
                Dim fkName As String = row.Item("FK_NAME").ToString

                If fkName.StartsWith("Rel_") Then
                    Select Case row.Item("FK_TABLE_NAME")
                        Case "historie"
                            If row.Item("PK_TABLE_NAME") = "Person" Then
                                If row.Item("DELETE_RULE") = "NO ACTION" Then
                                    sqlDelHist = row.Item("FK_NAME")

                                End If

                            End If


                        Case "felder_person"
                            If row.Item("PK_TABLE_NAME") = "Person" Then
                                If row.Item("DELETE_RULE") = "NO ACTION" Then
                                    sqlDelBh = row.Item("FK_NAME")

                                End If

                            End If


                    End Select

                End If

            Next
            Dim sqlAlter As String
            If sqlDelHist <> "" Then
                Try

                    sqlAlter = "alter TABLE historie  drop constraint " & sqlDelHist
                    If hpr5conn.isClosed Then hpr5conn.OpenConn()

                    Dim res2 = hpr5conn.CallSQL(sqlAlter, False, False)


                    sqlAlter = "alter TABLE historie  add constraint Person_historie FOREIGN KEY (persId) REFERENCES Person(id)  on delete cascade "
                    res2 = hpr5conn.CallSQL(sqlAlter, False, False)

                Catch ex As Exception

                End Try
            End If
            If sqlDelBh <> "" Then

                Try
                    sqlAlter = "alter TABLE felder_person  drop constraint " & sqlDelBh
                    If hpr5conn.isClosed Then hpr5conn.OpenConn()

                    Dim res2 = hpr5conn.CallSQL(sqlAlter, False, False)

                    sqlAlter = "alter TABLE felder_person  add constraint Personfelder_person FOREIGN KEY (persId) REFERENCES Person(id)  on delete cascade "
                    res2 = hpr5conn.CallSQL(sqlAlter, False, False)
                Catch ex As Exception

                End Try


            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' For providers other than SQLClient, the column becomes LONGTEXT.
    ''' </summary>
    Friend Sub convertDBTo148(hpr5conn As clsConn)
        If hpr5conn.Provider <> providerFactory.AdoNetProvider.SQLClient Then
            hpr5conn.CallSQL("ALTER TABLE PersErg2 ALTER COLUMN ergPrognoseTextBeih LONGTEXT", False, False)

        End If

    End Sub

    ''' <summary>
    ''' Adds SQLBestand with default 0 to Mandant for providers other than SQLClient. Other servers
    ''' get the column from convertDBto136.
    ''' </summary>
    Friend Sub convertDBTo149(hpr5conn As clsConn, dtMandant As Data.DataTable)
        If hpr5conn.Provider <> providerFactory.AdoNetProvider.SQLClient Then
            If Not dtMandant.Columns.Contains("SQLBestand") Then

                hpr5conn.CallSQL("ALTER TABLE Mandant ADD SQLBestand INTEGER DEFAULT 0", True, True)
            End If

        End If
    End Sub


    Friend Sub convertDBTo150(hpr5conn As clsConn)

        ImportExport.updateDatabase(hpr5conn)
    End Sub

    Friend Sub convertDBTo151(hpr5conn As clsConn, dtPerson As Data.DataTable)
    End Sub

    ''' <summary>
    ''' Converts the two trend columns from text to numbers. Null or empty values are set to '0'
    ''' first, so every row has a value the type change can convert. Non-SQLClient providers get
    ''' double with default 0; SQL Server gets real plus named default constraints.
    ''' </summary>
    Friend Sub convertDBTo152(hpr5conn As clsConn)
        If hpr5conn.Provider <> providerFactory.AdoNetProvider.SQLClient Then
            hpr5conn.CallSQL("UPDATE PersErg2 SET Rententrend='0' WHERE Rententrend is null or Rententrend=''", True, False)
            hpr5conn.CallSQL("UPDATE PersErg2 SET Gehaltstrend='0' WHERE Gehaltstrend is null or Gehaltstrend=''", True, False)
            hpr5conn.CallSQL("ALTER TABLE PersErg2 ALTER COLUMN Rententrend double default 0", True, False)
            hpr5conn.CallSQL("ALTER TABLE PersErg2 ALTER COLUMN Gehaltstrend double default 0", True, False)
        Else
            hpr5conn.CallSQL("UPDATE PersErg2 SET Rententrend='0' WHERE Rententrend is null or Rententrend=''", True, False)
            hpr5conn.CallSQL("UPDATE PersErg2 SET Gehaltstrend='0' WHERE Gehaltstrend is null or Gehaltstrend=''", True, False)
            hpr5conn.CallSQL("ALTER TABLE PersErg2 ALTER COLUMN Rententrend real;", True, False)
            hpr5conn.CallSQL("ALTER TABLE PersErg2 ALTER COLUMN Gehaltstrend real;", True, False)
            hpr5conn.CallSQL("ALTER TABLE PersErg2 ADD CONSTRAINT perserg2_rt_def DEFAULT 0 FOR Rententrend;", True, False)
            hpr5conn.CallSQL("ALTER TABLE PersErg2 ADD CONSTRAINT perserg2_gh_def DEFAULT 0 FOR Gehaltstrend;", True, False)

        End If

    End Sub

    ''' <summary>
    ''' The schema work for this release is delegated to the import/export converter editor.
    ''' </summary>
    Friend Sub convertDBTo153(hpr5conn As clsConn)
        frmImpExpKonvEditor.initDatabase(hpr5conn)

    End Sub

    Friend Sub convertDBTo154(hpr5conn As clsConn)
        ImportExport.updateSchemas1(hpr5conn)


    End Sub

    ''' <summary>
    ''' Creates PersLiq and PersErgLiq with identical columns, each row tied to a person by a
    ''' cascading foreign key. The Access branch returns after creating PersErgLiq, so only other
    ''' servers reach the final CREATE.
    ''' </summary>
    Friend Sub convertDBTo155(hpr5conn As clsConn)
        Try

            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then

                Dim strSQL = "CREATE TABLE PersLiq([ID] AUTOINCREMENT CONSTRAINT PK_PersLiq PRIMARY KEY," &
                            "[PersId] INTEGER NOT NULL," &
                            "[Stichtag] DATE NOT NULL," &
                            "[AlterAmSt] DOUBLE NOT NULL, " &
                            "[LiqAR] DOUBLE DEFAULT 0," &
                            "[LiqIR] DOUBLE DEFAULT 0," &
                            "[LiqHR] DOUBLE DEFAULT 0," &
                            "FOREIGN KEY (PersId) REFERENCES Person(id) ON DELETE CASCADE ON UPDATE CASCADE)"
                Dim Result = hpr5conn.CallSQL(strSQL, False, False)
                Console.WriteLine(Result)
            Else

                Dim sqlcommand = "CREATE TABLE [dbo].[PersLiq]([ID] BIGINT IDENTITY(1,1) PRIMARY KEY," &
                            "[PersId] BIGINT NOT NULL," &
                            "[Stichtag] DATE NOT NULL," &
                            "[AlterAmSt] REAL NOT NULL," &
                            "[LiqAR] REAL DEFAULT 0," &
                            "[LiqIR] REAL DEFAULT 0," &
                            "[LiqHR] REAL DEFAULT 0," &
                            "FOREIGN KEY (PersId) REFERENCES Person(id) ON DELETE CASCADE ON UPDATE CASCADE)"
                Dim Result = hpr5conn.CallSQL(sqlcommand, False, False)
                Console.WriteLine(Result)
            End If


            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then

                Dim strSQL = "CREATE TABLE PersErgLiq([ID] AUTOINCREMENT CONSTRAINT PK_PersLiq PRIMARY KEY," &
                            "[PersId] INTEGER NOT NULL," &
                            "[Stichtag] DATE NOT NULL," &
                            "[AlterAmSt] DOUBLE NOT NULL, " &
                            "[LiqAR] DOUBLE DEFAULT 0," &
                            "[LiqIR] DOUBLE DEFAULT 0," &
                            "[LiqHR] DOUBLE DEFAULT 0," &
                            "FOREIGN KEY (PersId) REFERENCES Person(id) ON DELETE CASCADE ON UPDATE CASCADE)"
                Dim Result = hpr5conn.CallSQL(strSQL, False, False)
                Console.WriteLine(Result)
                Return
            End If


            Dim sqlcommand2 = "CREATE TABLE [dbo].[PersErgLiq]([ID] BIGINT IDENTITY(1,1) PRIMARY KEY," &
                    "[PersId] BIGINT NOT NULL," &
                    "[Stichtag] DATE NOT NULL," &
                    "[AlterAmSt] REAL NOT NULL," &
                    "[LiqAR] REAL DEFAULT 0," &
                    "[LiqIR] REAL DEFAULT 0," &
                    "[LiqHR] REAL DEFAULT 0," &
                    "FOREIGN KEY (PersId) REFERENCES Person(id) ON DELETE CASCADE ON UPDATE CASCADE)"
            Dim Ergebnis = hpr5conn.CallSQL(sqlcommand2, False, False)
            Console.WriteLine(Ergebnis)

        Catch ex As Exception
        End Try

    End Sub 'convertDBTo155

    ''' <summary>
    ''' Adds versorgungsart to Prognose and marks every existing entry as 'Beamtenversorgung'. The
    ''' UPDATE runs unless the ALTER threw.
    ''' </summary>
    Friend Sub convertDBTo156(hpr5conn As clsConn)
        Try
            Dim strSQL As String = ""

            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                strSQL = "ALTER TABLE Prognose ADD versorgungsart VARCHAR(50) DEFAULT ''"
            Else
                strSQL = "ALTER TABLE Prognose ADD versorgungsart VARCHAR(50) DEFAULT ''"
            End If

            hpr5conn.CallSQL(strSQL, False, False)

            hpr5conn.CallSQL("UPDATE Prognose SET versorgungsart='Beamtenversorgung'", False, False)
        Catch ex As Exception

        End Try
    End Sub 'convertDBTo156

    ''' <summary>
    ''' Adds art to Prognose and sets it to '%' for all existing rows.
    ''' </summary>
    Friend Sub convertDBTo157(hpr5conn As clsConn)
        Try
            Dim strSQL As String = ""

            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                strSQL = "ALTER TABLE Prognose ADD art VARCHAR(3) DEFAULT '%'"
            Else
                strSQL = "ALTER TABLE Prognose ADD art VARCHAR(3) DEFAULT '%'"
            End If

            hpr5conn.CallSQL(strSQL, False, False)

            hpr5conn.CallSQL("UPDATE Prognose SET art='%'", False, False)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds LiqJub and LiqATZ to both liquidity tables. Each ALTER sits in its own Try, so one
    ''' existing column does not block the others.
    ''' </summary>
    Friend Sub convertDBTo158(hpr5conn As clsConn)
        Try
            Dim strSQL As String = ""

            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                strSQL = "ALTER TABLE PersLiq ADD [LiqJub] DOUBLE DEFAULT 0"
            Else
                strSQL = "ALTER TABLE PersLiq ADD [LiqJub] FLOAT DEFAULT 0"
            End If

            hpr5conn.CallSQL(strSQL, False, False)
        Catch ex As Exception
        End Try
        Try
            Dim strSQL As String = ""

            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                strSQL = "ALTER TABLE PersLiq ADD [LiqATZ] DOUBLE DEFAULT 0"
            Else
                strSQL = "ALTER TABLE PersLiq ADD [LiqATZ] FLOAT DEFAULT 0"
            End If

            hpr5conn.CallSQL(strSQL, False, False)
        Catch ex As Exception
        End Try
        Try
            Dim strSQL As String = ""

            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                strSQL = "ALTER TABLE PersErgLiq ADD [LiqJub] DOUBLE DEFAULT 0"
            Else
                strSQL = "ALTER TABLE PersErgLiq ADD [LiqJub] FLOAT DEFAULT 0"
            End If

            hpr5conn.CallSQL(strSQL, False, False)
        Catch ex As Exception
        End Try
        'Altersteilzeit
        Try
            Dim strSQL As String = ""

            If hpr5conn.server = HPRDB.serverTyp.ACCESS Then
                strSQL = "ALTER TABLE PersErgLiq ADD [LiqATZ] DOUBLE DEFAULT 0"
            Else
                strSQL = "ALTER TABLE PersErgLiq ADD [LiqATZ] FLOAT DEFAULT 0"
            End If

            hpr5conn.CallSQL(strSQL, False, False)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Converts to the HPR6 calculation bases in a fixed order: system parameters are initialised,
    ''' the forecast table is updated, the calculation-basis tables are created for the server type,
    ''' then general data are converted. The first step that reports False ends the method with
    ''' False. closeRG and closeSysPar run only on success. Exceptions are shown to the user and
    ''' returned as False.
    ''' </summary>
    Friend Function convertHPR5ToHPR6(hpr5Conn As clsConn, dtPerson As DataTable, dtPersErg2 As Data.DataTable, dtPersErg As DataTable) As Boolean
        globFrmBestand.ScreenWait(True, "Konvertiere Rechengrundlagen")

        Try

            initSysPar(SQLBestand, hpr5Conn)
            convertToHPR6.init(hpr5Conn)
            If Not convertToHPR6.updatePrognose(hpr5Conn) Then
                Return False
            End If
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                If Not convertToHPR6.createRechengrundlagenAccess(hpr5Conn) Then
                    Return False
                End If
            Else
                If Not convertToHPR6.createRechengrundlagenSQL(hpr5Conn) Then
                    Return False
                End If

            End If
            If Not convertToHPR6.allgemein(hpr5Conn, dtPersErg2) Then
                Return False
            End If
            closeRG()
            closeSysPar()

            Return True

        Catch ex As Exception
            MsgBox("Fehler beim Konvertieren: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Builds an Access DDL statement for a unique index named IX_ plus the table name, on PersId.
    ''' WITH DISALLOW NULL rejects rows without a PersId. Errors, for example an existing index, are
    ''' resumed.
    ''' </summary>
    Private Sub createUniqueIndex(ByVal tableName As String)

        Dim sqlcommand As String
        On Error Resume Next

        sqlcommand = "CREATE UNIQUE INDEX [IX_" & tableName & "] ON " & tableName & "" &
            "([PersId] Asc)WITH DISALLOW NULL"

        hpr5Conn.CallSQL(sqlcommand, True, False)
    End Sub

    ''' <summary>
    ''' Same as createUniqueIndex but without uniqueness, for tables that allow several rows per
    ''' person.
    ''' </summary>
    Private Sub createIndex(ByVal tableName As String)

        Dim sqlcommand As String
        On Error Resume Next
        sqlcommand = "CREATE INDEX [IX_" & tableName & "] ON " & tableName & "" &
            "([PersId] Asc)WITH DISALLOW NULL"


        hpr5Conn.CallSQL(sqlcommand, True, False)
    End Sub

    ''' <summary>
    ''' Makes sure the component table of the customer-specific version exists with its flag
    ''' columns, creating it when the probe query fails, and adds gehalt to Person. checkDatabases
    ''' calls it on every start for that version.
    ''' </summary>
    Friend Sub convertDBtoTORLALIN()
        On Error Resume Next
        Err.Clear()
        Dim multifunc As New clsMultiDS("Select * from bausteineTORLALIN where 1=2", "bausteineTORLALIN", hpr5Conn, False, Nothing, False)
        If Err.Number Then

            hpr5Conn.CallSQL("Create Table bausteineTORLALIN (id counter primary key not null,persid long, datum varchar(10),baustein single,isMon bit)", True, False)
            multifunc = New clsMultiDS("select * from bausteineTORLALIN", "bausteineTORLALIN", hpr5Conn, False, Nothing, False)

        End If
        If multifunc.DataTable("bausteineTORLALIN").Columns.Contains("isMatching") = False Then
            hpr5Conn.CallSQL("alter table bausteineTORLALIN add isMatching bit", True, False)
            hpr5Conn.CallSQL("alter table bausteineTORLALIN add isEntgelt bit", True, False)


        End If
        If multifunc.DataTable("bausteineTORLALIN").Columns.Contains("isPlanung") = False Then

            hpr5Conn.CallSQL("alter table bausteineTORLALIN add isPlanung bit", True, False)
        End If

        multifunc.Add("select * from person where 1=2", "Person", False, Nothing, False)
        If multifunc.DataTable("Person").Columns.Contains("gehalt") = False Then
            hpr5Conn.CallSQL("alter table Person add gehalt single", True, False)
        End If

    End Sub

    ''' <summary>
    ''' Adds any of the forecast-related columns that the given row's table lacks. The row is used
    ''' only to reach its table's schema.
    ''' </summary>
    Friend Sub repairERGPrognose(ByVal dr As DataRow)
        Dim dt As Data.DataTable

        dt = dr.Table

        On Error Resume Next
        If Not dt.Columns.Contains("ErgBundesland") Then
            hpr5Conn.CallSQL("ALTER table PersErg ADD COLUMN ErgBundesland nvarchar(50)", True, True)
        End If
        If Not dt.Columns.Contains("mitPrognose") Then
            hpr5Conn.CallSQL("alter table perserg add Column mitprognose bit", True, False)

        End If
        If Not dt.Columns.Contains("ATZPrognose") Then
            hpr5Conn.CallSQL("Alter Table persErg add column ATZPrognose bit", True, False)
        End If
        If Not dt.Columns.Contains("JubiPrognose") Then
            hpr5Conn.CallSQL("Alter Table persErg add column JubiPrognose bit", True, False)
        End If
        If Not dt.Columns.Contains("mitPrognoseAbFJ") Then
            hpr5Conn.CallSQL("alter table perserg add mitPrognoseAbFJ smalldatetime", True, False)
        End If
        If Not dt.Columns.Contains("ATZPrognoseAbFJ") Then
            hpr5Conn.CallSQL("alter table perserg add ATZPrognoseAbFJ smalldatetime", True, False)
        End If
        If Not dt.Columns.Contains("JubiPrognoseAbFJ") Then
            hpr5Conn.CallSQL("alter table perserg add JubiPrognoseAbFJ smalldatetime", True, False)
        End If
        If Not dt.Columns.Contains("ATZAbfindungInRente") Then
            hpr5Conn.CallSQL("alter table perserg add ATZAbfindungInRente bit", True, False)
        End If
    End Sub
    ''' <summary>
    ''' Development check of the reference tables reached through hpr5SystemConn. Shows a message
    ''' when the current year has no Durchschnittsentgelt or no Bemessungsgrenze row. The year goes
    ''' into the SQL text as a number.
    ''' </summary>
    Friend Sub chekAktualitat()

        Err.Clear()
        Dim dt As DataTable
        Dim multifunc As clsMultiDS
        If Now.Month > 6 Then
            multifunc = New clsMultiDS("Select * from Rentenwert where stichtag=" & Format(Now, "yyyyMMdd"), "Rentenwert", hpr5SystemConn, False, Nothing, True)

            dt = multifunc.DataTable("Rentenwert")
            If dt.Rows.Count = 0 Then
            End If
        End If

        multifunc = New clsMultiDS("Select * from Durchschnittsentgelt where Jahr=" & Now.Year, "Durchschnittsentgelt", hpr5SystemConn, False, Nothing, True)

        dt = multifunc.DataTable("Durchschnittsentgelt")
        If dt.Rows.Count = 0 Then
            MsgBox("Durchschnittsentgelt für " & Now.Year & " fehlt", MsgBoxStyle.Information)
        End If

        multifunc = New clsMultiDS("Select * from Bemessungsgrenze where Jahr=" & Now.Year, "Bemessungsgrenze", hpr5SystemConn, False, Nothing, True)

        dt = multifunc.DataTable("Bemessungsgrenze")
        If dt.Rows.Count = 0 Then
            MsgBox("Bemessungsgrenze für " & Now.Year & " fehlt", MsgBoxStyle.Information)
        End If


    End Sub

    ''' <summary>
    ''' Adds eight Person columns for the customer-specific version, keyed on unverfallbar, which is
    ''' added third. There is no error handler, so a failing ALTER ends the method at that
    ''' statement.
    ''' </summary>
    Sub checkDBVDW(dtPerson As Data.DataTable)
        If Not dtPerson.Columns.Contains("unverfallbar") Then
            Dim sqlcommand As String
            sqlcommand = "ALTER TABLE Person ADD BeginnRente smalldatetime"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            sqlcommand = "ALTER TABLE Person ADD VODAT smalldatetime"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            sqlcommand = "ALTER TABLE Person ADD unverfallbar smalldatetime"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            sqlcommand = "ALTER TABLE Person ADD Nachtrag1 varchar(200)"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            sqlcommand = "ALTER TABLE Person ADD Nachtrag2 varchar(200)"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            sqlcommand = "ALTER TABLE Person ADD Nachtrag3 varchar(200)"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            sqlcommand = "ALTER TABLE Person ADD Altersgrenze smalldatetime"
            hpr5Conn.CallSQL(sqlcommand, True, True)
            sqlcommand = "ALTER TABLE Person ADD Zinsaufwand single"
            hpr5Conn.CallSQL(sqlcommand, True, True)

        End If


    End Sub

    ''' <summary>
    ''' Compares the version of the downloaded updater with the local HPRUpdate.exe and offers to
    ''' replace it. With administrator rights the file is copied over. Otherwise the application is
    ''' started again through the 'runas' verb, which requests elevation, and this process exits.
    ''' Any exception is only written to the console.
    ''' </summary>
    Public Sub checkUpdater()
        Try


            If CheckForInternetConnection() Then

                ' GetTempFileName creates an empty file. It is deleted so that the download can
                ' create the file under that name.
                Dim onlineUpdater As String = My.Computer.FileSystem.GetTempFileName()
                My.Computer.FileSystem.DeleteFile(onlineUpdater)

                My.Computer.Network.DownloadFile(updateRootPath & "HPRUpdate.exe", onlineUpdater)

                Dim onlineUpdaterFileInfo As New FileInfo(onlineUpdater)

                Dim onlineUpdaterFileVersion As LateBinding.FileData

                onlineUpdaterFileVersion = LateBinding.getFileData(onlineUpdaterFileInfo.Name, onlineUpdaterFileInfo.Directory.FullName)

                Dim localUpdaterFileVersion As LateBinding.FileData

                localUpdaterFileVersion = LateBinding.getFileData("HPRUpdate.exe", "")

                ' Any difference in version, higher or lower, triggers the offer.
                If Not onlineUpdaterFileVersion.version = localUpdaterFileVersion.version Then

                    Dim MsgResult As MsgBoxResult = MsgBox("Es steht ein neuer Updater zur Verfügung." & vbCrLf &
                                                               "Soll dieser nun heruntergeladen werden? (Admin-Rechte werden benötigt)", MsgBoxStyle.YesNo)

                    If MsgResult = MsgBoxResult.Yes Then

                        If CheckAdministrator() Then

                            My.Computer.FileSystem.CopyFile(onlineUpdater, "HPRUpdate.exe", True)

                        Else

                            Dim proc As New ProcessStartInfo
                            proc.Verb = "runas"
                            ' The relaunched program is looked up in the current directory, not in
                            ' the directory of the running executable.
                            proc.FileName = Path.Combine(My.Computer.FileSystem.CurrentDirectory, "HPR6.exe")
                            proc.UseShellExecute = True
                            Process.Start(proc)

                            System.Environment.Exit(0)

                        End If


                    End If

                End If

            End If

        Catch ex As Exception

            Console.WriteLine(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' True when the current Windows identity is in the built-in Administrators role. The identity
    ''' is disposed by the Using block.
    ''' </summary>
    Public Function CheckAdministrator() As Boolean

        Using id As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()

            Dim principal As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(id)

            Return principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)

        End Using

    End Function

    ''' <summary>
    ''' Tests connectivity by opening a fixed public web address. Any exception, such as a timeout
    ''' or a refused proxy, yields False. The stream only proves reachability and is disposed at
    ''' once.
    ''' </summary>
    Public Function CheckForInternetConnection() As Boolean

        Try

            Using client = New System.Net.WebClient()

                Using stream = client.OpenRead("http://www.google.com")

                    Return True

                End Using

            End Using

        Catch

            Return False

        End Try

    End Function


End Module

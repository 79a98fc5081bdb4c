' Imports an older database file into the current one, and copies individual Richttafeln tables
' from a second file, driving the cancel button, message list and progress bar of the shared form.
' importV4toV5 first checks that the target has no clients and that the source is new enough. It
' then copies settings, clients, persons with their dependent rows and allowance tariffs, and
' finally calls importEAkte for the file records. Each stage reads through clsMultiDS sets on the
' source connection and on the global target connection, and writes through Update.
' importV4Richttafeln builds one target table per source table from the Muster layout. Both loops
' call Application.DoEvents so a click on the cancel button can set GlobalVars.glob_break, which
' each loop checks before its next row.
Imports System.Data.OleDb
Imports System.IO

Module Konvert
    ''' <summary>
    ''' Bound to the form's cancel button by fetchControls, and WithEvents routes its clicks to
    ''' btnAbbruch_Click. It stays Nothing until the first import binds the controls, and both
    ''' importers test exactly that to decide whether fetchControls still has to run.
    ''' </summary>
    Private WithEvents btnAbbruch As Button = Nothing
    Private WithEvents lstKonvert As ListBox
    Private pgKonvert As ToolStripProgressBar
    ''' <summary>
    ''' Release number of the source read by importV4toV5. Only values above 8 make the client step
    ''' copy textnr and make step 3 read twbhfolgejahr. Step 3 may lower it to 8 during a run.
    ''' </summary>
    Private alteDbVersion As Integer

    ''' <summary>
    ''' Takes the cancel button, message list and progress bar from frmBestandFunc.globFrmBestand
    ''' into the module fields. Every member that touches those fields needs this to have run;
    ''' importEAkte does not call it and relies on its caller having done so.
    ''' </summary>
    Private Sub fetchControls()
        btnAbbruch = frmBestandFunc.globFrmBestand.btnKonvertAbbrechen
        btnAbbruch.Cursor = Cursors.Arrow
        lstKonvert = frmBestandFunc.globFrmBestand.lstKonvert
        pgKonvert = frmBestandFunc.globFrmBestand.ToolStripProgressBar1
    End Sub

    ''' <summary>
    ''' Copies an older source database into the current, empty one in this order: settings,
    ''' clients, persons with their dynamics, part-time factors, valuation results and vectors, then
    ''' allowance tariffs and file records. It returns "KeineAktion" when nothing was changed,
    ''' "Abbruch" when the user cancelled, "Fehler" when the import failed with an error, and "OK"
    ''' otherwise. Data written before a cancel or error stays in the target.
    ''' </summary>
    Friend Function importV4toV5(data1FileName As String) As String
        Dim drMandant As DataRow
        Dim dr1Conn As clsConn = Nothing
        Dim drHPRMandant As DataRow = Nothing
        Dim drHPRbestand As DataRow = Nothing
        Dim drSyspar As DataRow = Nothing
        Dim x As Integer
        ' u1, u2 and u3 start True. Each one turns False for the rest of the run the first time
        ' reading RDynZeitpunkt, twfolgejahr or BhtKoPraemie from a source person throws, so later
        ' persons no longer try that column.
        Dim u1, u2, u3 As Boolean
        ' The log file sits beside the source file: the path is lowercased and '.mdb' is replaced,
        ' so 'Alt.MDB' gives 'alt.log'. A name without '.mdb' passes through unchanged.
        Dim logFileName As String = data1FileName.ToLower.Replace(".mdb", ".log")
        Dim loginV4 As New clsLogin
        Dim dtMandant As DataTable
        Dim dtHPRMandant As DataTable
        Dim dtHPRbestand As DataTable
        Dim dtV4bestand As DataTable
        Dim drV4bestand As DataRow = Nothing
        Dim drV5Person As DataRow
        Dim drV5Erg As DataRow
        Dim dtV5Person As DataTable
        Dim dtV5Erg As DataTable
        Dim dtV5dyn As DataTable
        Dim dtV4Teilwert As DataTable
        Dim dtV4Kuerzung As DataTable
        Dim dtV4Vektor As DataTable
        Dim dtv5VekTz As DataTable
        Dim dtv5VekTw As DataTable
        Dim dtv5Vek As DataTable
        Dim drV4TW As DataRow
        Dim drV4KZ As DataRow
        Dim drV4Vek As DataRow
        Dim drv5VekNew As DataRow
        Dim berComment As String
        Dim gebYear As Integer
        Dim vektorYear As String
        Dim hTmp As String
        Dim isMit As Boolean
        Dim isInv As Boolean
        Dim isIr As Boolean
        Dim isIrh As Boolean
        Dim isHr As Boolean
        Dim isSg As Boolean
        Dim tdb As String
        Dim persGruppe As String
        Dim msdn As clsMultiDS
        Dim mdsV5 As clsMultiDS
        Dim msdnPers As clsMultiDS
        Dim vekMax As Int32
        Dim hSysPar As Dictionary(Of String, Object)
        ' Counts persons in step 3 and doubles as the new Person id and as PersId of every
        ' dynamics, result, value, part-time and vector row of that person. It starts at 1 and is
        ' raised before use, so the first person gets id 2 and the nth gets n+1.
        Dim logcount As Long = 1
        Dim drv5PersDynNew As DataRow

        vekMax = 0
        isMit = False
        isInv = False
        isIr = False
        isIrh = False
        isHr = False
        isSg = False

        hSysPar = New Dictionary(Of String, Object)

        u1 = True
        u2 = True
        u3 = True

        ' The controls are bound once; later runs reuse the same fields.
        If btnAbbruch Is Nothing Then fetchControls()
        ' Enabled so the run can be cancelled; the Finally at the end disables it again on every
        ' exit.
        btnAbbruch.Enabled = True
        Try
            Dim newdr As DataRow

            lstKonvert.Items.Clear()
            lstKonvert.Items.Add("Start Importlauf am " & Now)

            Try
                ' Opens the source with a fixed account and the password from HPRDB.hppw, using
                ' the provider that HPRDB.getProvider picks for the file. Any failure here returns
                ' 'KeineAktion' before anything is written.
                loginV4 = New clsLogin("admin", HPRDB.hppw(), "", data1FileName,
                                                HPRDB.getProvider(data1FileName), "", False, False)
                dr1Conn = loginV4.GetConn
                dr1Conn.Provider = HPRDB.getProvider(data1FileName)

                dr1Conn.SetConn(loginV4.GetConnStr)
            Catch exc As Exception
                PrAllg.show_msg("Fehler beim Öffnen der Datenbank '" & data1FileName &
                                          "'. Das Importieren konnte nicht durchgeführt werden!", Nothing, True, MsgBoxStyle.Exclamation)
                Return "KeineAktion"
            End Try

            ' This is the only log call of the run that passes a file name. log keeps that name,
            ' so every later call with an empty name appends to the same file.
            log("---------Start Import von " & data1FileName, logFileName)

            ' prüfen ob db leer ist !!!!
            If GlobalVars.isDebugMode Then
                ' In debug mode the target's clients and file records are deleted first, which
                ' lets the emptiness check below pass on repeated runs.
                GlobalVars.hpr5Conn.CallSQL("Delete from Mandant", True, False)
                GlobalVars.hpr5Conn.CallSQL("Delete from elakte", True, False)
            End If
            ' mdsV5 is reused for each stage. Here it holds only the target clients, for the
            ' emptiness check and then as the table step 2 adds rows to.
            mdsV5 = New clsMultiDS("Select * from mandant", "Mandant", GlobalVars.hpr5Conn, False, Nothing, True)
            dtHPRMandant = mdsV5.get_DataTable("Mandant")
            ' Any existing client row stops the run with 'KeineAktion' before anything is copied.
            ' Users and passwords in the target are not part of this check.
            If dtHPRMandant.Rows.Count > 0 Then
                PrAllg.show_msg("Es kann nur in eine leere Datenbank importiert werden. Löschen Sie zuerst alle vorhandenen Mandanten." & vbNewLine &
                     "Vorhandene Benutzer und Kennwörter werden nicht geändert und müssen nicht gelöscht werden!", Nothing, True, MsgBoxStyle.Exclamation)
                Return "KeineAktion" 'Versatz - deshalb nicht abort
            End If
            ' Reads the source's Release row. Unless there is exactly one, drSyspar stays Nothing,
            ' the version check is skipped and the source is treated as version 8.
            msdn = New clsMultiDS("Select * from Syspar where Code='Release'", "Syspar", dr1Conn, False, Nothing, True)
            If msdn.get_DataTable("Syspar").Rows.Count = 1 Then
                drSyspar = msdn.get_DataTable("Syspar").Rows(0)
                ' Example: a Release value of 7 stops the run here, while 8 passes and sets
                ' alteDbVersion to 8.
                If CInt(drSyspar("Wert")) < 8 Then
                    PrAllg.show_msg("Es kann nur eine Datenbank der Version 4.5.8 oder höher importiert werden." & vbNewLine &
                        "Benutzen Sie dazu das Programm 'DBAktualisierung.exe' das sich auf dem Installations-Stick befindet.", Nothing, True, MsgBoxStyle.Exclamation)
                    Return "KeineAktion" 'Versatz - deshalb nicht abort
                End If
            End If
            ' This is set again on every run because a failed read at the end of step 3 can lower
            ' it to 8. A source without a Release row counts as 8.
            alteDbVersion = If(drSyspar Is Nothing, 8, CInt(drSyspar("Wert")))
            ' The progress bar is reset and shown here; each step sets its own Maximum before
            ' counting.
            pgKonvert.Value = 0
            pgKonvert.Visible = True


            'START SCHRITT 1 -----------------------------------------------------------------------------------------------------
            'Versionsabfrage
            If Not drSyspar Is Nothing Then sysparFNC.setSysPar("ImportData1Version", CStr(drSyspar("Wert")))
            ' The imported release is recorded as a setting, or as 'Unbekannt' when the source had
            ' no single Release row.
            If drSyspar Is Nothing Then sysparFNC.setSysPar("ImportData1Version", "Unbekannt")

            ' hSysPar collects every setting and is written in one setSysPar call after the loop.
            ' Dictionary.Add throws on a key already present. A source with both 'Zins' and
            ' 'RechnungsZinsVers', or any other code that also comes out of one of the mappings,
            ' therefore ends this step in its Catch, and none of the collected settings are saved.
            hSysPar.Add("ImportAm", Now)
            hSysPar.Add("ImportExeVersion", My.Application.Info.Version.ToString)

            Try
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere Rechengrundlagen"
                Application.DoEvents()

                ' All source settings are read in code order, and the progress bar counts one step
                ' per row.
                msdn = New clsMultiDS("Select * from Syspar order by code", "Syspar", dr1Conn, False, Nothing, True)
                x = msdn.get_DataTable("Syspar").Rows.Count

                lstKonvert.Items.Add("Importiere Rechengrundlagen")

                pgKonvert.Maximum = x


                ' drSyspar is reused as the loop variable, so after this loop it holds the last
                ' settings row instead of the Release row.
                For Each drSyspar In msdn.get_DataTable("Syspar").Rows
                    pgKonvert.Value += 1

                    ' Rows with a null value are skipped, so no entry is added for that code.
                    If Not IsDBNull(drSyspar("Wert")) Then
                        ' Old codes are mapped to new keys. The Release row was already handled
                        ' above and adds nothing here.
                        Select Case drSyspar("Code")
                            Case "Release"
                                'ist schon oben passiert!

                            Case "Sterbetafel"
                                hSysPar.Add("Richttafel", drSyspar("Wert"))

                            Case "Aktend" 'OK
                                hSysPar.Add("RenteAb", drSyspar("Wert"))

                            Case "Waiend" 'OK
                                hSysPar.Add("WaisenEndAlter", drSyspar("Wert"))

                            ' One source interest rate feeds three target keys: Vers, BH and ATZ
                            ' all start from the same value.
                            Case "Zins" 'OK
                                hSysPar.Add("RechnungsZinsVers", drSyspar("Wert"))

                                hSysPar.Add("RechnungsZinsBH", drSyspar("Wert")) ' -> update1

                                hSysPar.Add("RechnungsZinsATZ", drSyspar("Wert")) ' -> update1

                            Case "BVAnzRen" 'OK
                                hSysPar.Add("AnzZahlungen", drSyspar("Wert"))

                            Case "SVAnrechProz" 'OK
                                hSysPar.Add("AnrSVProzent", drSyspar("Wert"))

                            Case "BVHblProz" 'OK
                                hSysPar.Add("HrWert", drSyspar("Wert"))

                            ' The two Domi flags are stored as Boolean through CBool; any other
                            ' code below is copied unchanged under its own name.
                            Case "DomiAnr", "DomiZus" 'OK -> update1
                                hSysPar.Add(drSyspar("Code").ToString, CBool(drSyspar("Wert")))

                            Case Else
                                hSysPar.Add(drSyspar("Code").ToString, drSyspar("Wert"))
                        End Select
                    End If
                Next
                ' Writes all collected settings at once. Nothing is written if the loop threw
                ' earlier.
                sysparFNC.setSysPar(hSysPar)
            Catch ex As Exception
                ' A failure in the settings step is only shown; the run goes on with the clients.
                PrAllg.show_msg("Fehler beim übernehmen der SYSPAR Tabelle: " & ex.Message, Nothing, False, MsgBoxStyle.Exclamation)
            End Try

            ' Anything other than '1' counts as off. anzRenImmer controls whether
            ' Beamtenversorgung persons get a payment count in step 3, and hblprozimmer forces
            ' rgHrWert as their Hr percentage.
            Dim anzRenImmer As Boolean = sysparFNC.getSysPar("AnzRenImmer", "1") = "1"
            Dim hblprozimmer As Boolean = sysparFNC.getSysPar("BVHblProzImmer", 1) = "1"

            ' Hr percentage used in step 3 for every Beamtenversorgung person when hblprozimmer is
            ' set, and for anyone else whose source row has no individual Hr value and no
            ' HrProzent.
            Dim rgHrWert As Integer = rechengrundlagen.getDrRGa("HrWert", 60)

            ' Locks and sequence counters in the target are cleared before any rows are added.
            GlobalVars.hpr5Conn.CallSQL("Delete from Sperren", True, True)
            GlobalVars.hpr5Conn.CallSQL("Delete from Sequences", True, True)

            'Schritt2-----------------------------------------------------------------------------------------------------------
            Try
                'ImportMandant
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Lese Mandanten in '" & data1FileName & "'. Bitte warten..."
                ' DoEvents lets the status text paint and lets a pending cancel click run before
                ' the long read.
                Application.DoEvents()

                ' Clients are read ordered by name and then member number, and they are added to
                ' the target in that order.
                msdn = New clsMultiDS("Select * from mandant order by MandantName,Mitglied", "Mandant", dr1Conn, False, Nothing, True)

                dtMandant = msdn.get_DataTable("Mandant")
                x = dtMandant.Rows.Count
                log("Anzahl Mandanten: " & CStr(x), "")
                lstKonvert.Items.Add("Importiere " & x & " Mandanten")
                ' The Maximum is one above the client count, so the increments, which reach the
                ' count, stay inside the range.
                pgKonvert.Maximum = x + 1
                pgKonvert.Value = 0

                For Each drMandant In dtMandant.Rows
                    ' The flag is set by konvertAbbrechen, which can run because of the DoEvents
                    ' calls in this loop. Returning here still runs the Finally, and clients
                    ' already saved stay in the target.
                    If GlobalVars.glob_break Then
                        log("Vom Benutzer abgebrochen", "")
                        lstKonvert.Items.Add("Vom Benutzer abgebrochen")
                        lstKonvert.TopIndex = lstKonvert.Items.Count - 1
                        Return "Abbruch"
                    End If

                    pgKonvert.Value += 1
                    drHPRMandant = dtHPRMandant.NewRow
                    log("Mandant " & drMandant("Mitglied"))
                    ' The target table started empty, so its row count plus one is the number of
                    ' the client being built, for example '3 von 10' for the third.
                    frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Mandant " & dtHPRMandant.Rows.Count + 1 & " von " & x
                    Application.DoEvents()
                    drHPRMandant("MandantName") = drMandant("MandantName")
                    drHPRMandant("Mitglied") = drMandant("Mitglied")
                    drHPRMandant("MandantPLZ") = drMandant("MandantPLZ")
                    ' The source column is spelled with ß and the target column with ss.
                    drHPRMandant("MandantStrasse") = drMandant("MandantStraße")
                    drHPRMandant("MandantOrt") = drMandant("MandantOrt")
                    ' Prefixing '0' turns a null into '0', which is skipped. For example 7 becomes
                    ' '07' and is copied, while 13 is logged and BilMon is left unset.
                    If CInt("0" & drMandant("BilMon")) > 0 Then
                        If drMandant("BilMon") > 12 Then
                            log("Bilanzmonat Mandant " & drHPRMandant("Mitglied") & " nicht übernommen")
                        Else
                            drHPRMandant("BilMon") = drMandant("BilMon")
                        End If
                    End If
                    drHPRMandant("Orgeinheit") = drMandant("Orgeinheit")
                    ' textnr exists only in sources above version 8; older ones get 0.
                    If alteDbVersion > 8 Then
                        drHPRMandant("textnr") = drMandant("textnr")
                    Else
                        drHPRMandant("textnr") = 0
                    End If
                    dtHPRMandant.Rows.Add(drHPRMandant)

                    ' Each client is written as soon as it is added, so a cancel or error keeps
                    ' those already done. No id is set here; step 3 reloads the clients to read
                    ' the id each one got in the target.
                    mdsV5.Update("Mandant")

                Next
                drMandant = Nothing
                dtMandant = Nothing

            Catch exc As Exception
                ' Any client failure ends the run with 'Fehler'. Clients written so far stay in
                ' the target.
                PrAllg.show_msg("Fehler beim Importieren der Mandanten. Das Importieren konnte nicht durchgeführt werden!" & exc.Message, Nothing, True, MsgBoxStyle.Exclamation)
                Return "Fehler"
            End Try


            'ENDE SCHRITT 2 -----------------------------------------------------------------------------------------------------



            'START SCHRITT 3 -----------------------------------------------------------------------------------------------------
            'Import Bestandsdaten
            vekMax = 1
            ' Step 3 copies each source person into Person, PersDyn and PersErg, plus its values,
            ' part-time factors and vectors. The rows of one person are written together before
            ' the next person starts.
            Try
                ' One clsMultiDS holds the reloaded clients and the six person tables. The Update
                ' calls below write through this one set, and RejectChanges covers all of them.
                mdsV5 = New clsMultiDS("Select id,mitglied from mandant", "Mandant", GlobalVars.hpr5Conn, False, Nothing, True)
                mdsV5.Add("Select * from PersTW", "PersTW", False, Nothing, True)
                mdsV5.Add("Select * from PersTZ", "PersTZ", False, Nothing, True)
                mdsV5.Add("Select * from Person", "Person", False, Nothing, True)
                mdsV5.Add("Select * from PersDyn", "PersDyn", False, Nothing, True)
                mdsV5.Add("Select * from PersErg", "PersErg", False, Nothing, True)
                mdsV5.Add("Select * from PersVek", "PersVek", False, Nothing, True)
                pgKonvert.Visible = False
                pgKonvert.Value = 0
                Application.DoEvents()
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Lese Personen in '" & data1FileName & "'. Bitte warten..."
                pgKonvert.Visible = True
                Application.DoEvents()

                ' Persons are read per client and then by number and name. The order fixes which
                ' logcount, and so which id, each one gets.
                msdn = New clsMultiDS("Select * from bestand order by Mitglied,PersNr,fm,vn", "bestand", dr1Conn, False, Nothing, True)
                dtV4bestand = msdn.get_DataTable("bestand")

                dtHPRMandant = mdsV5.get_DataTable("Mandant")
                dtV5Person = mdsV5.get_DataTable("Person")
                dtV5dyn = mdsV5.get_DataTable("PersDyn")

                x = dtV4bestand.Rows.Count
                log("Anzahl Personen: " & CStr(x), "")
                lstKonvert.Items.Add("Importiere " & x & " Personen ")
                lstKonvert.TopIndex = lstKonvert.Items.Count - 1

                ' The progress value is taken from logcount before its increment, so it runs from
                ' 1 to the person count. The two extra steps keep it below Maximum.
                pgKonvert.Maximum = x + 2
                pgKonvert.Value = 0

                For Each drV4bestand In dtV4bestand.Rows
                    ' Returning here keeps every earlier person, because each one was already
                    ' written at the end of its iteration.
                    If GlobalVars.glob_break Then
                        log("Vom Benutzer abgebrochen", "")
                        lstKonvert.Items.Add("Vom Benutzer abgebrochen")
                        lstKonvert.TopIndex = lstKonvert.Items.Count - 1
                        Return "Abbruch"
                    End If

                    ' Any error from the progress bar or the status text is swallowed, so it
                    ' cannot stop the person.
                    Try
                        pgKonvert.Value = CInt(logcount)
                        frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Person " & logcount & " von " & x
                    Catch ex As Exception
                    End Try

                    ' Datenbanken kreieren
                    drHPRMandant = dtHPRMandant.Select("Mitglied='" & drV4bestand("Mitglied") & "'")(0)
                    ' Raised before any row is built, so the Person row and all its child rows
                    ' share the new value.
                    logcount += 1
                    drV5Person = dtV5Person.NewRow
                    drv5PersDynNew = dtV5dyn.NewRow

                    'Daten übernehmen

                    log("Person: " & drV4bestand("PersNr") & " von Mandant=" & drV4bestand("Mitglied"))
                    Application.DoEvents()
                    ' The Person id is set explicitly from logcount instead of being left to the
                    ' database, so that child rows can point at it before anything is written.
                    drV5Person("id") = logcount
                    ' MID is the target id of the client whose Mitglied matches the person. When
                    ' no client matches, the Select(...)(0) lookup above has already thrown, and
                    ' step 3 ends in its outer Catch with 'Fehler'.
                    drV5Person("MID") = drHPRMandant("id")
                    drV5Person("PersNr") = drV4bestand("PersNr")

                    ' A non-empty first name gives 'fm, vn' with both parts trimmed, so ' A ' and
                    ' 'B ' become 'A, B'. Otherwise Name is only the trimmed fm.
                    If ("" & drV4bestand("vn")).ToString.Length > 0 Then
                        drV5Person("Name") = drV4bestand("fm").ToString.Trim & ", " & drV4bestand("vn").ToString.Trim
                    Else
                        drV5Person("Name") = drV4bestand("fm").ToString.Trim
                    End If

                    drV5Person("AendDatum") = Date.Now
                    If IsDate(drV4bestand("GebDat") & "") Then
                        drV5Person("GebDat") = drV4bestand("GebDat")
                    End If

                    ' Only codes '1' and '2' set a gender; any other value, including null, leaves
                    ' Geschlecht unset.
                    Select Case drV4bestand("Geschl") & ""
                        Case "1"
                            drV5Person("Geschlecht") = "männlich"
                        Case "2"
                            drV5Person("Geschlecht") = "weiblich"
                    End Select

                    ' persGruppe keeps the source group for the rest of this person, even when the
                    ' stored group is changed to 'Invalide' below.
                    persGruppe = drV4bestand("Anspruchsgrundlage") & ""
                    drV5Person("Personengruppe") = persGruppe
                    ' Persons with pension payment keep their source rule text as Versorgungsart,
                    ' and everyone else becomes 'Kapitalzusage'. This tdb then drives the partner
                    ' date, the Hr value and the payment count below.
                    If CBool(drV4bestand("Rentenzahlung")) Then
                        tdb = drV4bestand("VersregelText")
                    Else
                        tdb = "Kapitalzusage"
                    End If
                    drV5Person("Versorgungsart") = tdb

                    berComment = drV4bestand("text") & ""

                    ' A valid partner birth date is kept only for the combinations below. Any
                    ' other combination logs the value and notes it in the remarks instead.
                    If IsDate(drV4bestand("ehegattegebdat") & "") Then

                        ' Dynamik pensioners keep the partner date. Active and former active
                        ' persons keep it under Dynamik or Kapitalzusage.
                        If tdb = "Dynamik" AndAlso persGruppe = "Rentner(in)" Then
                            drV5Person("GebDatPartner") = drV4bestand("ehegattegebdat")
                        ElseIf (tdb = "Dynamik" Or tdb = "Kapitalzusage") AndAlso (persGruppe = "Aktive(r)" Or
                                                    persGruppe = "ehem. Aktive(r)") Then

                            drV5Person("GebDatPartner") = drV4bestand("ehegattegebdat")
                        Else
                            log(" Geburtsdatum Ehepartner wird nicht übernommen", "")
                            berComment = berComment & vbCrLf & "Geburtsdatum Ehepartner wird nicht übernommen"
                        End If
                    End If

                    ' The source address of the insured person goes into the two free info fields:
                    ' street, then postcode and town joined by a space.
                    drV5Person("ZusatzInfo1") = drV4bestand("versStraße")
                    drV5Person("ZusatzInfo2") = drV4bestand("VersPLZ") & " " & drV4bestand("versOrt")

                    If IsDate(drV4bestand("Zugang") & "") Then
                        drV5Person("DatumErstZugang") = drV4bestand("Zugang")
                    End If

                    If IsDate(drV4bestand("rgfdzbegin") & "") Then drV5Person("DatumAnrBeg") = drV4bestand("rgfdzbegin")

                    ' IsDate receives the raw value here; a null Beaanw is not a date, so no
                    ' Zusage date is set and the start-date checks below are skipped.
                    If IsDate(drV4bestand("Beaanw")) Then
                        drV5Person("DatumZusage") = drV4bestand("Beaanw")

                        If (persGruppe = "Aktive(r)" Or persGruppe = "ehem. Aktive(r)") AndAlso
                            tdb <> "Beamtenversorgung" Then

                            ' For active and former active persons outside Beamtenversorgung, the
                            ' six vector start dates have no target field. Any start date that is
                            ' set and differs from the Zusage date, compared as text, is only
                            ' logged and noted in the remarks.
                            hTmp = CStr(drV5Person("DatumZusage"))

                            'Dürfen auch nicht übernommen werden
                            'arstart
                            'arhstart
                            'irstart
                            'irhstart
                            'hrstart
                            'sgstart

                            If Not IsDBNull(drV4bestand("ArStartDat")) AndAlso drV4bestand("ArStartDat") <> hTmp Then
                                log(" Startdatum für Vektor Ar wird nicht übernommen", "")
                                berComment = berComment & vbCrLf & "Startdatum für Vektor Ar wurde nicht übernommen."
                            End If
                            If Not IsDBNull(drV4bestand("ArhStartDat")) AndAlso drV4bestand("ArhStartDat") <> hTmp Then
                                log(" Startdatum für Vektor Arh wird nicht übernommen", "")
                                berComment = berComment & vbCrLf & " Startdatum für Vektor Arh wurde nicht übernommen."

                            End If
                            If Not IsDBNull(drV4bestand("IrStartDat")) AndAlso drV4bestand("IrStartDat") <> hTmp Then
                                log(" Startdatum für Vektor Ir wird nicht übernommen", "")
                                berComment = berComment & vbCrLf & " Startdatum für Vektor Ir wurde nicht übernommen."
                            End If
                            If Not IsDBNull(drV4bestand("IrhStartDat")) AndAlso drV4bestand("IrhStartDat") <> hTmp Then
                                log(" Startdatum für Vektor Irh wird nicht übernommen", "")
                                berComment = berComment & vbCrLf & " Startdatum für Vektor Irh wurde nicht übernommen."
                            End If

                            If Not IsDBNull(drV4bestand("HrStartDat")) AndAlso drV4bestand("HrStartDat") <> hTmp Then
                                log(" Startdatum für Vektor Hr wird nicht übernommen", "")
                                berComment = berComment & vbCrLf & " Startdatum für Vektor Hr wurde nicht übernommen."
                            End If

                            If Not IsDBNull(drV4bestand("SgStartDat")) AndAlso drV4bestand("SgStartDat") <> hTmp Then
                                log(" Startdatum für Vektor Sg wird nicht übernommen", "")
                                berComment = berComment & vbCrLf & " Startdatum für Vektor Sg wurde nicht übernommen."
                            End If
                        End If
                    End If

                    ' The leaving date is taken only when it is a valid date. The status, error
                    ' text and calculation date are copied as they are.
                    If IsDate(drV4bestand("ausdat") & "") Then drV5Person("DatumAbgang") = drV4bestand("ausdat")
                    drV5Person("AbgangAusBv") = drV4bestand("abg_aus_bv")
                    drV5Person("Status") = drV4bestand("Status")
                    drV5Person("Fehlertext") = drV4bestand("fehler")
                    drV5Person("Datum") = drV4bestand("Rechendat")

                    'check mit geransberechnung bzw schutzbestimmung
                    If "0" & drV4bestand("kuerzfak") = 0 Then
                        ' Prefixing '0' turns a null into '0', which equals 0, so a missing or
                        ' zero factor sets KuerzErrechnen. A factor of 0.5 becomes the text '00.5'
                        ' (with the culture's decimal sign), converts back to 0.5 and is not
                        ' recalculated.
                        drV5Person("KuerzErrechnen") = True
                    Else
                        drV5Person("KuerzErrechnen") = False
                    End If

                    ' The factor itself is copied as it is, even when KuerzErrechnen is set.
                    drV5Person("Kuerzfaktor") = drV4bestand("kuerzfak")
                    drV5Person("RgfGehaltErrechnen") = drV4bestand("BesoldAusLaufbahn")
                    drV5Person("RgfGehaltEingabe") = drV4bestand("Gehalt")

                    ' Codes 1 to 3 map to the three family surcharge texts, and null or any other
                    ' code becomes 'unbekannt'.
                    Select Case drV4bestand("Fam") & ""
                        Case "1"
                            drV5Person("Familienzuschlag") = "ledig"
                        Case "2"
                            drV5Person("Familienzuschlag") = "verheiratet"
                        Case "3"
                            drV5Person("Familienzuschlag") = "verh. beide im öff. Dienst"
                        Case Else
                            drV5Person("Familienzuschlag") = "unbekannt"
                    End Select


                    ' Numeric codes below 7 index PrConst.Tab_LBS directly, and 7 or more fall
                    ' back to entry 0. A null or non-numeric code leaves Laufbahn unset.
                    If IsNumeric(drV4bestand("lbs") & "") Then
                        If CInt(drV4bestand("lbs")) < 7 Then
                            drV5Person("Laufbahn") = PrConst.Tab_LBS(CInt(drV4bestand("lbs")))
                        Else
                            drV5Person("Laufbahn") = PrConst.Tab_LBS(0)
                        End If
                    End If
                    drV5Person("Besoldungsgruppe") = drV4bestand("bsg")

                    'Version 7
                    Select Case drV4bestand("zulage") & ""
                        Case "1"
                            drV5Person("Zulage") = "Technikerzulage"
                        Case "2"
                            drV5Person("Zulage") = "Feuerwehrzulage"
                        ' Null and any code other than 1 or 2 become 'keine' rather than staying
                        ' empty.
                        Case Else
                            'keine soll nicht in menge null sein
                            drV5Person("Zulage") = "keine"
                    End Select
                    '----- Fine version7


                    drv5PersDynNew("PersId") = logcount
                    ' The dynamics row holds the yes/no flag, value, value type and dynamics of
                    ' each of the six benefits, with PersId equal to logcount.
                    drv5PersDynNew("ArJN") = drV4bestand("AltersrenteJN")
                    drv5PersDynNew("ArWert") = drV4bestand("ArStartWert")
                    drv5PersDynNew("ArNurAktiver") = drV4bestand("ArAlsAktiver")

                    ' The same rule runs for all six benefits. An amount above 0 sets 'Steigerung
                    ' (Betrag)'. A percentage above 0 is used only when no amount was set;
                    ' otherwise it is logged and noted. For example, amount 20 with 2 % keeps 20,
                    ' and amount 0 with 2 % gives 'Steigerung (Prozent)' with 2.
                    If "0" & drV4bestand("ArDynBetrag") > 0 Then
                        drv5PersDynNew("ArAnwDynArt") = "Steigerung (Betrag)"
                        drv5PersDynNew("ArAnwDynbetrag") = drV4bestand("ArDynBetrag")
                    End If

                    If "0" & drV4bestand("ArDynProz") > 0 Then
                        ' The type is read back from the new row, and appending '' turns its
                        ' initial null into an empty string for the comparison.
                        If drv5PersDynNew("ArAnwDynArt") & "" = "Steigerung (Betrag)" Then

                            log(" Vektor Altersleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("ArDynProz") & " %) wird nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde")
                            berComment = berComment & vbCrLf & "Vektor Altersleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("ArDynProz") & " %) wurde nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde."
                        Else
                            drv5PersDynNew("ArAnwDynArt") = "Steigerung (Prozent)"
                            drv5PersDynNew("ArAnwDynbetrag") = drV4bestand("ArDynProz")
                        End If
                    End If

                    ' Two waiting times are taken from two different source columns, Wait and
                    ' Wartezeit.
                    drv5PersDynNew("ArWartezeit") = drV4bestand("Wait")
                    drv5PersDynNew("ArDynWartezeit") = drV4bestand("Wartezeit")
                    drv5PersDynNew("ArhJN") = drV4bestand("ArHrenteJN")
                    ' With the individual flag set, the start amount is stored with type 'EUR';
                    ' otherwise the percentage is stored with type '%'. Ir, Irh and Sg follow the
                    ' same pattern, and Hr adds a fallback.
                    If drV4bestand("ArHIndiv") Then
                        drv5PersDynNew("ArhWert") = drV4bestand("ArHStartWert")
                        drv5PersDynNew("ArhWertArt") = "EUR"
                    Else
                        drv5PersDynNew("ArhWert") = drV4bestand("ArHProzent")
                        drv5PersDynNew("ArhWertArt") = "%"
                    End If

                    If "0" & drV4bestand("ArhDynBetrag") > 0 Then
                        drv5PersDynNew("ArhAnwDynArt") = "Steigerung (Betrag)"
                        drv5PersDynNew("ArhAnwDynbetrag") = drV4bestand("ArhDynBetrag")
                    End If

                    If "0" & drV4bestand("ArhDynProz") > 0 Then
                        If drv5PersDynNew("ArhAnwDynArt") & "" = "Steigerung (Betrag)" Then

                            log(" Vektor Hinterbliebenenleistung aus Altersleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("ArhDynProz") & " %) wird nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde")
                            berComment = berComment & vbCrLf & "Vektor Hinterbliebenenleistung aus Altersleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("ArhDynProz") & " %) wurde nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde."
                        Else
                            drv5PersDynNew("ArhAnwDynArt") = "Steigerung (Prozent)"
                            drv5PersDynNew("ArhAnwDynbetrag") = drV4bestand("ArhDynProz")
                        End If
                    End If

                    drv5PersDynNew("IrJN") = drV4bestand("InvrenteJN")

                    If drV4bestand("IrIndiv") Then
                        drv5PersDynNew("IrWert") = drV4bestand("IrStartWert")
                        drv5PersDynNew("IrWertArt") = "EUR"
                    Else
                        drv5PersDynNew("IrWert") = drV4bestand("IrProzent")
                        drv5PersDynNew("IrWertArt") = "%"
                    End If

                    ' Any InvRenteBis above 0 marks the disability pension as shortened; null or 0
                    ' leaves it unshortened.
                    If CInt("0" & drV4bestand("InvRenteBis")) > 0 Then
                        drv5PersDynNew("IrAbgekuerzt") = True
                    Else
                        drv5PersDynNew("IrAbgekuerzt") = False
                    End If

                    'Fix Händisch Invalide setzen für Anzahl Zahlungen
                    If persGruppe = "Rentner(in)" And drv5PersDynNew("IrJN") Then
                        ' Only the stored group changes. persGruppe keeps 'Rentner(in)', which the
                        ' RenteAb check below also accepts.
                        drV5Person("Personengruppe") = "Invalide"
                    End If


                    If "0" & drV4bestand("IrDynBetrag") > 0 Then
                        drv5PersDynNew("IrAnwDynArt") = "Steigerung (Betrag)"
                        drv5PersDynNew("IrAnwDynbetrag") = drV4bestand("IrDynBetrag")
                    End If
                    If "0" & drV4bestand("IrDynProz") > 0 Then
                        If drv5PersDynNew("IrAnwDynArt") & "" = "Steigerung (Betrag)" Then

                            log(" Vektor Invalidenleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("IrDynProz") & " %) wird nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde")
                            berComment = berComment & vbCrLf & "Vektor Invalidenleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("IrDynProz") & " %) wurde nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde."
                        Else
                            drv5PersDynNew("IrAnwDynArt") = "Steigerung (Prozent)"
                            drv5PersDynNew("IrAnwDynbetrag") = drV4bestand("IrDynProz")
                        End If
                    End If


                    drv5PersDynNew("IrhJN") = drV4bestand("IrHrenteJN")
                    If drV4bestand("IrHIndiv") Then
                        drv5PersDynNew("IrhWert") = drV4bestand("IrHStartWert")
                        drv5PersDynNew("IrhWertArt") = "EUR"
                    Else
                        drv5PersDynNew("IrhWert") = drV4bestand("IrHProzent")
                        drv5PersDynNew("IrhWertArt") = "%"
                    End If
                    If "0" & drV4bestand("IrhDynBetrag") > 0 Then
                        drv5PersDynNew("IrhAnwDynArt") = "Steigerung (Betrag)"
                        drv5PersDynNew("IrhAnwDynbetrag") = drV4bestand("IrhDynBetrag")
                    End If

                    If "0" & drV4bestand("IrhDynProz") > 0 Then
                        If drv5PersDynNew("IrhAnwDynArt") & "" = "Steigerung (Betrag)" Then

                            log(" Vektor Hinterbliebenenleistung aus Invalidenleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("IrhDynProz") & " %) wird nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde")
                            berComment = berComment & vbCrLf & "Vektor Hinterbliebenenleistung aus Invalidenleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("IrhDynProz") & " %) wurde nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde."
                        Else
                            drv5PersDynNew("IrhAnwDynArt") = "Steigerung (Prozent)"
                            drv5PersDynNew("IrhAnwDynbetrag") = drV4bestand("IrhDynProz")
                        End If
                    End If
                    drv5PersDynNew("HrJN") = drV4bestand("HblrenteJN")

                    ' There are three cases. Beamtenversorgung with hblprozimmer always gets
                    ' rgHrWert as a percentage. Otherwise the individual flag takes the start
                    ' amount in EUR. Otherwise the stored percentage is used, or rgHrWert when
                    ' HrProzent is null.
                    If tdb = "Beamtenversorgung" AndAlso hblprozimmer Then
                        drv5PersDynNew("HrWert") = rgHrWert
                        drv5PersDynNew("HrWertArt") = "%"
                    ElseIf drV4bestand("hrIndiv") Then
                        drv5PersDynNew("HrWert") = drV4bestand("HrStartWert")
                        drv5PersDynNew("HrWertArt") = "EUR"
                    Else
                        If Not IsDBNull(drV4bestand("HrProzent")) Then
                            drv5PersDynNew("HrWert") = drV4bestand("HrProzent")
                            drv5PersDynNew("HrWertArt") = "%"
                        Else
                            drv5PersDynNew("HrWert") = rgHrWert
                            drv5PersDynNew("HrWertArt") = "%"
                        End If
                    End If

                    If "0" & drV4bestand("HrDynBetrag") > 0 Then
                        drv5PersDynNew("HrAnwDynArt") = "Steigerung (Betrag)"
                        drv5PersDynNew("HrAnwDynbetrag") = drV4bestand("HrDynBetrag")
                    End If
                    If "0" & drV4bestand("HrDynProz") > 0 Then
                        If drv5PersDynNew("HrAnwDynArt") & "" = "Steigerung (Betrag)" Then

                            log(" Vektor Hinterbliebenenleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("HrDynProz") & " %) wird nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde")
                            berComment = berComment & vbCrLf & "Vektor Hinterbliebenenleistung: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("HrDynProz") & " %) wurde nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde."
                        Else
                            drv5PersDynNew("HrAnwDynArt") = "Steigerung (Prozent)"
                            drv5PersDynNew("HrAnwDynbetrag") = drV4bestand("HrDynProz")
                        End If
                    End If

                    ' The source Sg fields become the target's Stg fields.
                    drv5PersDynNew("StgJN") = drV4bestand("SterbegeldJN")
                    If drV4bestand("SgIndiv") Then
                        drv5PersDynNew("StgWert") = drV4bestand("SgStartWert")
                        drv5PersDynNew("StgWertArt") = "EUR"
                    Else
                        drv5PersDynNew("StgWert") = drV4bestand("SgProzent")
                        drv5PersDynNew("StgWertArt") = "%"
                    End If

                    If "0" & drV4bestand("SgDynBetrag") > 0 Then
                        drv5PersDynNew("StgAnwDynArt") = "Steigerung (Betrag)"
                        drv5PersDynNew("StgAnwDynbetrag") = drV4bestand("SgDynBetrag")
                    End If
                    If "0" & drV4bestand("SgDynProz") > 0 Then
                        If drv5PersDynNew("StgAnwDynArt") & "" = "Steigerung (Betrag)" Then

                            log(" Vektor Sterbegeld: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("SgDynProz") & " %) wird nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde")
                            berComment = berComment & vbCrLf & "Vektor Sterbegeld: Das Feld 'Anw.Steigerung (%)' (" & drV4bestand("SgDynProz") & " %) wurde nicht übernommen da ein Wert für 'A.Steigerung(Betr.)' gefunden wurde."
                        Else
                            drv5PersDynNew("StgAnwDynArt") = "Steigerung (Prozent)"
                            drv5PersDynNew("StgAnwDynbetrag") = drV4bestand("SgDynProz")
                        End If
                    End If
                    ' The two Beihilfe flags are copied as they are.
                    drV5Person("BeihilfeVJN") = drV4bestand("Beih_v_jn")
                    drV5Person("BeihilfePJN") = drV4bestand("Beih_h_jn")


                    ' For Beamtenversorgung with AnzRenImmer set, or without a count, the number of
                    ' payments is left unset. Other types turn a null count into 0 through the "0" prefix.
                    If tdb = "Beamtenversorgung" Then

                        If Not anzRenImmer AndAlso Not IsDBNull(drV4bestand("zpj")) Then drV5Person("AnzZahlungen") = CSng(drV4bestand("zpj"))
                    Else
                        drV5Person("AnzZahlungen") = CSng("0" & drV4bestand("zpj"))
                    End If
                    ' RenteAb is taken only when it is above 0 and the source group is one of the
                    ' four listed. Any other group leaves it unset.
                    If "0" & drV4bestand("AltersrenteAb") > 0 Then
                        If (persGruppe = "Aktive(r)" OrElse
                            persGruppe = "ehem. Aktive(r)" OrElse
                            persGruppe = "Rentner(in)" OrElse
                            persGruppe = "Invalide") Then
                            drV5Person("RenteAb") = drV4bestand("AltersrenteAb")
                        End If
                    End If

                    drV5Person("AnrSVJahre") = drV4bestand("sv")
                    ' The source has one pension dynamics rate, from the Ar column, and it is
                    ' copied to all six benefits.
                    drv5PersDynNew("ArRenDynProz") = drV4bestand("ArRenDynProz")
                    drv5PersDynNew("ArhRenDynProz") = drV4bestand("ArRenDynProz")
                    drv5PersDynNew("IrRenDynProz") = drV4bestand("ArRenDynProz")
                    drv5PersDynNew("IrhRenDynProz") = drV4bestand("ArRenDynProz")
                    drv5PersDynNew("HrRenDynProz") = drV4bestand("ArRenDynProz")
                    drv5PersDynNew("StgRenDynProz") = drV4bestand("ArRenDynProz")

                    ' The Person and dynamics rows join their tables before the child rows, and
                    ' all of them go out in the same Update block at the end of the iteration.
                    dtV5Person.Rows.Add(drV5Person)
                    dtV5dyn.Rows.Add(drv5PersDynNew)

                    ' Child data has no target field. A birth date for any of the four children is
                    ' only logged and noted in the remarks.
                    If IsDate(drV4bestand("Kind1Gebdat")) Then
                        log(" Waise 1 Geburtsdatum kann nicht übernommen werden", "")
                        berComment = berComment & vbCrLf & "Waise 1 Geburtsdatum kann nicht übernommen werden."
                    End If
                    If IsDate(drV4bestand("Kind2Gebdat")) Then
                        log(" Waise 2 Geburtsdatum kann nicht übernommen werden", "")
                        berComment = berComment & vbCrLf & "Waise 2 Geburtsdatum kann nicht übernommen werden."
                    End If
                    If IsDate(drV4bestand("Kind3Gebdat")) Then
                        log(" Waise 3 Geburtsdatum kann nicht übernommen werden", "")
                        berComment = berComment & vbCrLf & "Waise 3 Geburtsdatum kann nicht übernommen werden."
                    End If
                    If IsDate(drV4bestand("Kind4Gebdat")) Then
                        log(" Waise 4 Geburtsdatum kann nicht übernommen werden", "")
                        berComment = berComment & vbCrLf & "Waise 4 Geburtsdatum kann nicht übernommen werden."
                    End If

                    ' The same holds for any child's percentage above 0; a null counts as 0
                    ' through the '0' prefix.
                    If "0" & drV4bestand("Kind1Prozent") > 0 Then
                        log(" Hinterblibenenleistung Waise 1 kann nicht übernommen werden", "")
                        berComment = berComment & vbCrLf & "Hinterblibenenleistung Waise 1 kann nicht übernommen werden."
                    End If
                    If "0" & drV4bestand("Kind2Prozent") > 0 Then
                        log(" Hinterblibenenleistung Waise 2 kann nicht übernommen werden", "")
                        berComment = berComment & vbCrLf & "Hinterblibenenleistung Waise 2 kann nicht übernommen werden."
                    End If
                    If "0" & drV4bestand("Kind3Prozent") > 0 Then
                        log(" Hinterblibenenleistung Waise 3 kann nicht übernommen werden", "")
                        berComment = berComment & vbCrLf & "Hinterblibenenleistung Waise 3 kann nicht übernommen werden."
                    End If
                    If "0" & drV4bestand("Kind4Prozent") > 0 Then
                        log(" Hinterblibenenleistung Waise 4 kann nicht übernommen werden", "")
                        berComment = berComment & vbCrLf & "Hinterblibenenleistung Waise 4 kann nicht übernommen werden."
                    End If

                    ' Source rows are found by Mitglied and PersNr, inserted into the SQL as plain
                    ' values. The part-time and vector queries below are added to the same
                    ' msdnPers set.
                    msdnPers = New clsMultiDS("Select * from teilwerte where Mitglied=" & drV4bestand("Mitglied") & " AND persnr=" & drV4bestand("PersNr") &
                                               " order by Mitglied,stichtag", "teilwerte", dr1Conn, False, Nothing, True)
                    dtV4Teilwert = msdnPers.get_DataTable("teilwerte")

                    ' Each value row is linked to the new person through logcount. The original
                    ' Mitglied is kept alongside it.
                    If dtV4Teilwert.Rows.Count > 0 Then
                        dtv5VekTw = mdsV5.get_DataTable("PersTW")
                        For Each drV4TW In dtV4Teilwert.Rows
                            ' Value rows without a valid stichtag are skipped without a note.
                            If IsDate(drV4TW("stichtag")) Then
                                newdr = dtv5VekTw.NewRow
                                newdr("PersId") = logcount
                                newdr("Mitglied") = drV4TW("Mitglied")
                                newdr("AlterAmST") = drV4TW("Alter")
                                newdr("stichtag") = drV4TW("stichtag")
                                newdr("dezalter") = drV4TW("dezalter")
                                newdr("twg") = drV4TW("twg")
                                newdr("bwg") = drV4TW("bwg")
                                newdr("bwa") = drV4TW("bwa")
                                newdr("bwah") = drV4TW("bwah")
                                newdr("bwi") = drV4TW("bwi")
                                newdr("bwih") = drV4TW("bwih")
                                newdr("bwh") = drV4TW("bwh")
                                newdr("bwsg") = drV4TW("bwsg")
                                newdr("bhv") = drV4TW("bhv")
                                newdr("bhh") = drV4TW("bhh")
                                newdr("bht") = drV4TW("bht")
                                dtv5VekTw.Rows.Add(newdr)
                            End If
                        Next
                    End If
                    ' Part-time factors are read per year.
                    msdnPers.Add("Select * from kuerz where Mitglied=" & drV4bestand("Mitglied") & " AND persnr=" & drV4bestand("PersNr") &
                                   " order by Jahr", "kuerz", False, Nothing, True)

                    dtV4Kuerzung = msdnPers.get_DataTable("kuerz")
                    If dtV4Kuerzung.Rows.Count > 0 Then
                        dtv5VekTz = mdsV5.get_DataTable("PersTZ")
                        For Each drV4KZ In dtV4Kuerzung.Rows
                            ' Rows without Prozentsatz are skipped. A Jahr that cannot become an
                            ' Integer is logged and noted, and the row is still added without a
                            ' year.
                            If Not IsDBNull(drV4KZ("Prozentsatz")) Then
                                newdr = dtv5VekTz.NewRow
                                newdr("PersId") = logcount
                                Try
                                    newdr("Jahr") = CInt(drV4KZ("Jahr"))
                                Catch ex As Exception
                                    log(" Jahr der Teilzeit für Person " & drV4bestand("PersNr") & " für das Jahr '" & drV4KZ("Jahr") & "' konnte nicht übernommen werden")
                                    berComment = berComment & vbCrLf & "Jahreszahl der Teilzeit für das Jahr '" & drV4KZ("Jahr") & "' konnte nicht übernommen werden."
                                End Try
                                newdr("Faktor") = drV4KZ("Prozentsatz")
                                dtv5VekTz.Rows.Add(newdr)
                            End If
                        Next
                    End If

                    ' The remarks are stored before the vector rows; a vector failure below writes
                    ' them again with its extra note.
                    drV5Person("Bemerkungen") = berComment
                    msdnPers.Add("Select * from vektoren where Mitglied=" & drV4bestand("Mitglied") & " AND persnr=" & drV4bestand("PersNr") &
                                   " order by Alter", "vektoren", False, Nothing, True)
                    dtV4Vektor = msdnPers.get_DataTable("vektoren")

                    If dtV4Vektor.Rows.Count > 0 Then


                        ' Vector rows are built in two passes over the same source rows, ordered
                        ' by age.
                        dtv5Vek = mdsV5.get_DataTable("PersVek")
                        isMit = False
                        isInv = False
                        isIr = False
                        isIrh = False
                        isHr = False
                        isSg = False

                        'prüfen ob es alle vektoren gibt!
                        For Each drV4Vek In dtV4Vektor.Rows
                            ' In the first pass a vector type is taken if any age row has a value
                            ' above 0, with null counting as 0; Not ... <= 0 is that test. A taken
                            ' type then gets a row for every age, including ages whose value is 0
                            ' or null.
                            If Not CSng("0" & drV4Vek("VAr")) <= 0 Then isMit = True
                            If Not CSng("0" & drV4Vek("VArH")) <= 0 Then isInv = True
                            If Not CSng("0" & drV4Vek("VIr")) <= 0 Then isIr = True
                            If Not CSng("0" & drV4Vek("VIrH")) <= 0 Then isIrh = True
                            If Not CSng("0" & drV4Vek("VHr")) <= 0 Then isHr = True
                            If Not CSng("0" & drV4Vek("VSg")) <= 0 Then isSg = True
                        Next
                        ' CDate sits outside the per-row Try, so a person with vector rows but no
                        ' valid birth date throws into the outer Catch and ends step 3 with
                        ' 'Fehler'.
                        gebYear = Year(CDate(drV4bestand("GebDat")))
                        For Each drV4Vek In dtV4Vektor.Rows
                            Try
                                ' The year is the birth year plus the age. For example, born 1960
                                ' with Alter 65 gives 2025, which is held as text in vektorYear.
                                vektorYear = gebYear + drV4Vek("Alter")
                                ' Up to six rows are added per age, one per taken type, all with
                                ' the same year. Datum and Wert come from that type's D and V
                                ' columns.
                                If isMit Then
                                    drv5VekNew = dtv5Vek.NewRow
                                    drv5VekNew("PersId") = logcount

                                    drv5VekNew("VektorArt") = "Ar"
                                    drv5VekNew("Jahr") = vektorYear
                                    drv5VekNew("Datum") = drV4Vek("DAr")
                                    drv5VekNew("Wert") = drV4Vek("VAr")
                                    drv5VekNew.EndEdit()
                                    dtv5Vek.Rows.Add(drv5VekNew)
                                End If
                                '****************************************************
                                If isInv Then
                                    drv5VekNew = dtv5Vek.NewRow
                                    drv5VekNew("PersId") = logcount
                                    drv5VekNew("VektorArt") = "Arh"
                                    drv5VekNew("Jahr") = vektorYear
                                    drv5VekNew("Datum") = drV4Vek("DArh")
                                    drv5VekNew("Wert") = drV4Vek("VArh")
                                    drv5VekNew.EndEdit()
                                    dtv5Vek.Rows.Add(drv5VekNew)
                                End If
                                '****************************************************
                                If isIr Then
                                    drv5VekNew = dtv5Vek.NewRow
                                    drv5VekNew("PersId") = logcount
                                    drv5VekNew("VektorArt") = "Ir"
                                    drv5VekNew("Jahr") = vektorYear
                                    drv5VekNew("Datum") = drV4Vek("DIr")
                                    drv5VekNew("Wert") = drV4Vek("VIr")
                                    drv5VekNew.EndEdit()
                                    dtv5Vek.Rows.Add(drv5VekNew)
                                End If
                                '*********************************************************
                                If isIrh Then
                                    drv5VekNew = dtv5Vek.NewRow
                                    drv5VekNew("PersId") = logcount
                                    drv5VekNew("VektorArt") = "Irh"
                                    drv5VekNew("Jahr") = vektorYear
                                    drv5VekNew("Datum") = drV4Vek("DIrh")
                                    drv5VekNew("Wert") = drV4Vek("VIrh")
                                    drv5VekNew.EndEdit()
                                    dtv5Vek.Rows.Add(drv5VekNew)
                                End If
                                '**********************************************************
                                If isHr Then
                                    drv5VekNew = dtv5Vek.NewRow
                                    drv5VekNew("PersId") = logcount
                                    drv5VekNew("VektorArt") = "Hr"
                                    drv5VekNew("Jahr") = vektorYear
                                    drv5VekNew("Datum") = drV4Vek("DHr")
                                    drv5VekNew("Wert") = drV4Vek("Vhr")
                                    drv5VekNew.EndEdit()
                                    dtv5Vek.Rows.Add(drv5VekNew)
                                End If
                                '*************************************************************
                                If isSg Then
                                    drv5VekNew = dtv5Vek.NewRow
                                    drv5VekNew("PersId") = logcount
                                    drv5VekNew("VektorArt") = "Sg"
                                    drv5VekNew("Jahr") = vektorYear
                                    drv5VekNew("Datum") = drV4Vek("DSg")
                                    drv5VekNew("Wert") = drV4Vek("Vsg")
                                    drv5VekNew.EndEdit()
                                    dtv5Vek.Rows.Add(drv5VekNew)
                                End If
                            Catch ex As Exception
                                ' Rows already added for this age stay, and the remark is written
                                ' to the person row again. The loop goes on with the next age.
                                log("Vektor von " & drV4bestand("PersNr") & " konnte nicht vollständig übernommen werden")
                                berComment = berComment & vbCrLf & "Vektor konnte nicht vollständig übernommen werden"
                                drV5Person("Bemerkungen") = berComment

                            End Try
                        Next

                    End If

                    msdnPers = Nothing
                    ' One result row per person carries the source's last calculation results
                    ' under the new field names.
                    dtV5Erg = mdsV5.get_DataTable("PersErg")
                    drV5Erg = dtV5Erg.NewRow
                    drV5Erg("PersId") = logcount
                    drV5Erg("ErgStichtag") = drV4bestand("Stichtag")
                    drV5Erg("ErgBilanzmonat") = drV4bestand("BilMonat")

                    drV5Erg("ErgRichttafel") = drV4bestand("RT")
                    drV5Erg("ErgZinsGrundlage") = drV4bestand("ZinsGrundlage")
                    drV5Erg("ErgAlterFinBeg") = drV4bestand("x0")
                    drV5Erg("ErgAlterStichtag") = drV4bestand("altxm")
                    drV5Erg("ErgZinsVorsorge") = drV4bestand("Zins")
                    drV5Erg("ErgFinBeg") = drV4bestand("FBegGrundlage")

                    'Version 7.04 RDynZeitpunkt aufgenommen
                    Try
                        ' Sources without this column throw on the first person, and from then on
                        ' u1 skips the read for everyone.
                        If u1 Then drV5Erg("ErgDynZeitpunkt") = drV4bestand("RDynZeitpunkt")
                    Catch ' Old Versions don't have the Field
                        u1 = False
                    End Try

                    drV5Erg("ErgJahresgehalt") = drV4bestand("jgehalt")
                    drV5Erg("ErgUnverfallbar") = drV4bestand("Unverfallbar")
                    drV5Erg("ErgUnverfallbarGrund") = drV4bestand("Unverfallbargrund")
                    drV5Erg("ErgKuerzfaktor") = drV4bestand("KFaktor1")
                    drV5Erg("ErgBeihilfeVBetrag") = drV4bestand("BhtWert_v")

                    drV5Erg("ErgBeihilfePBetrag") = drV4bestand("BhtWert_h")

                    drV5Erg("ErgTeilwertVorsorge") = drV4bestand("Gesamt")
                    drV5Erg("ErgTeilwertBeihilfe") = drV4bestand("BhtTW")

                    Try
                        If u2 Then drV5Erg("ErgTeilwertVorsorgeFJ") = drV4bestand("twfolgejahr")
                    Catch
                        u2 = False
                    End Try
                    ' Only sources above version 8 carry twbhfolgejahr. If the read fails once,
                    ' alteDbVersion drops to 8 and later persons do not try it again.
                    If alteDbVersion > 8 Then
                        Try
                            drV5Erg("ErgTeilwertBeihilfeFJ") = drV4bestand("twbhfolgejahr")
                        Catch
                            alteDbVersion = 8
                        End Try
                    End If

                    drV5Erg("ErgBarwertVorsorge") = drV4bestand("BW65")

                    drV5Erg("ErgBarwertBeihilfe") = drV4bestand("BhtTW")
                    drV5Erg("ErgKoPraemieVorsorge") = drV4bestand("KoPrämie")

                    Try
                        If u3 Then drV5Erg("ErgKoPraemieBeihilfe") = drV4bestand("BhtKoPraemie")
                    Catch ex As Exception
                        u3 = False
                    End Try
                    ' The result row is added last, so it joins the same Update block as the
                    ' person's other rows.
                    dtV5Erg.Rows.Add(drV5Erg)
                    Try
                        ' vekMax is 1 before the loop and is set back to 1 here, so every person
                        ' and its child rows are written right after being built. A failed write
                        ' is logged, its unwritten rows are dropped, and the loop goes on with the
                        ' next person.
                        If vekMax > 0 Then
                            mdsV5.Update("Person")
                            mdsV5.Update("PersDyn")
                            mdsV5.Update("PersErg")
                            mdsV5.Update("PersTW")
                            mdsV5.Update("PersTZ")
                            mdsV5.Update("PersVek")
                            vekMax = 1
                        Else
                            vekMax += 1
                        End If
                        dtV4Teilwert = Nothing
                        dtV4Kuerzung = Nothing
                        dtV4Vektor = Nothing
                    Catch ex As Exception
                        log(" Fehler beim Speichern der Person: " & ex.Message, "")
                        mdsV5.DataSet.RejectChanges()
                    Finally
                    End Try
                Next

                ' Closing writes of all six tables after the last person, before the set is
                ' released.
                mdsV5.Update("Person")
                mdsV5.Update("PersDyn")
                mdsV5.Update("PersErg")
                mdsV5.Update("PersTW")
                mdsV5.Update("PersTZ")
                mdsV5.Update("PersVek")
                mdsV5 = Nothing
            Catch ex As Exception
                ' Once the loop has started, drV4bestand holds the current or last person, whose
                ' PersNr is added to the message.
                If drV4bestand Is Nothing Then
                    PrAllg.show_msg("Fehler beim Importieren der Personen: " & ex.Message, Nothing, False, MsgBoxStyle.Exclamation)
                Else
                    PrAllg.show_msg("Fehler beim Importieren der Person: " & drV4bestand("PersNr") & ex.Message, Nothing, False, MsgBoxStyle.Exclamation)
                End If

                ' A failure outside the per-person save ends the run here. Persons written earlier
                ' stay in the target.
                Return "Fehler"
            End Try

            ' The allowance step rebuilds the tariffs with new ids and relinks their value rows
            ' through the source lfdnr.
            Try


                ' Target tariffs are deleted before the source ones are added.
                GlobalVars.hpr5Conn.CallSQL("Delete from BhTarif", True, False)

                ' Target tariff and value tables are loaded into one set for the inserts.
                mdsV5 = New clsMultiDS("Select * from BhTarif", "BhTarif", GlobalVars.hpr5Conn, False, Nothing, True)
                mdsV5.Add("Select * from BhtWerte", "BhtWerte", False, Nothing, True)
                ' Source tariffs are read by name, and their values by lfdnr and then age.
                msdn = New clsMultiDS("Select * from Bhtarif order by name", "Bhtarif", dr1Conn, False, Nothing, True)
                msdn.Add("Select * from BhtWerte order by lfdnr,alter", "BhtWerte", False, Nothing, True)

                'Bhtarif eintragen

                'Beihilfe Tabellen eintragen
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere Beihilfe Tabellen"
                lstKonvert.Items.Add("Beihilfetarife werden gespeichert.")
                pgKonvert.Maximum = msdn.get_DataTable("Bhtarif").Rows.Count
                pgKonvert.Value = 0
                Application.DoEvents()

                ' ddyn maps each source lfdnr, as a text key, to the new tariff id.
                Dim ddyn = New Collection
                Dim bhtwerteid As Integer
                Dim drBhtarif As DataRow

                dtHPRbestand = mdsV5.get_DataTable("BhTarif")
                For Each drBhtarif In msdn.get_DataTable("Bhtarif").Rows
                    If GlobalVars.glob_break Then
                        log("Vom Benutzer abgebrochen", "")
                        lstKonvert.Items.Add("Vom Benutzer abgebrochen")
                        Return "Abbruch"
                    End If
                    pgKonvert.Value += 1

                    drHPRbestand = dtHPRbestand.NewRow
                    ' Each tariff gets a new id from the target's BhTarif sequence instead of
                    ' keeping its source number.
                    bhtwerteid = CInt(mdsV5.GetNextSequence("BhTarif", True))
                    drHPRbestand("id") = bhtwerteid
                    drHPRbestand("Name") = drBhtarif("Name").ToString.Trim
                    ' A repeated lfdnr makes Collection.Add throw, which ends this step in its
                    ' Catch before any tariff is saved.
                    ddyn.Add(bhtwerteid, CStr(drBhtarif("lfdnr")))
                    dtHPRbestand.Rows.Add(drHPRbestand)
                Next

                ' The tariffs are written before the value rows that refer to their ids.
                mdsV5.Update("BhTarif")

                dtHPRbestand = mdsV5.get_DataTable("BhtWerte")
                lstKonvert.Items.Add("Beihilfetarife werden gespeichert.")
                pgKonvert.Maximum = msdn.get_DataTable("BhtWerte").Rows.Count
                pgKonvert.Value = 0

                For Each drBhtarif In msdn.get_DataTable("BhtWerte").Rows

                    If GlobalVars.glob_break Then
                        log("Vom Benutzer abgebrochen", "")
                        lstKonvert.Items.Add("Vom Benutzer abgebrochen")
                        Return "Abbruch"
                    End If

                    pgKonvert.Value += 1

                    ' BhtId is looked up in ddyn by the source lfdnr. A value row whose lfdnr had
                    ' no tariff makes Item throw, and the Catch skips all remaining values; none
                    ' of the values are saved, because Update comes after the loop.
                    drHPRbestand = dtHPRbestand.NewRow
                    ' Alle Datensäzte eintragen
                    drHPRbestand("BhtId") = ddyn.Item(CStr(drBhtarif("lfdnr"))).ToString
                    drHPRbestand("RentenEintrittsAlter") = drBhtarif("alter")
                    drHPRbestand("tarif_m") = drBhtarif("tarif_m")
                    drHPRbestand("tarif_w") = drBhtarif("tarif_w")
                    dtHPRbestand.Rows.Add(drHPRbestand)
                Next

                ' All value rows are written in one Update.
                mdsV5.Update("BhtWerte")

                'V4 wirde kein tarif_p gespeichert 

            Catch ex As Exception
                ' Failures in the allowance step are only shown. The run still imports the file
                ' records and returns 'OK'.
                PrAllg.show_msg("Fehler beim Übernehmen der Beihilfe Tabellen" & ex.Message, Nothing, False, MsgBoxStyle.Exclamation)
            End Try

            ' The end marker is written before the file records, so importEAkte's own log lines
            ' come after it.
            log("---------Ende Import von " & data1FileName, "")


            ' Runs while the source connection is still open, and the Finally closes it
            ' afterwards.
            importEAkte(dr1Conn)

        Catch ex As Exception
            ' Errors that no inner Catch handles are only logged, and the caller gets 'Fehler'.
            log("Fehler beim Importieren: " & ex.Message, "")
            Return "Fehler"
        Finally
            ' Runs on every exit, including the early 'KeineAktion', 'Abbruch' and 'Fehler'
            ' returns. It closes both connections, the global target connection included, and
            ' hides the progress bar and disables the button.
            If Not GlobalVars.hpr5Conn.isClosed Then GlobalVars.hpr5Conn.CloseConn()
            If Not dr1Conn Is Nothing AndAlso Not dr1Conn.isClosed Then dr1Conn.CloseConn()
            pgKonvert.Visible = False
            btnAbbruch.Enabled = False

        End Try

        ' Reached when no step returned early; failures in the settings or allowance steps still
        ' end here with 'OK'.
        Return "OK"

    End Function
    ''' <summary>
    ''' Copies file records from the given source connection to the target and attaches each one to
    ''' the target client with the same Mitglied. It expects the form controls to be bound and the
    ''' source connection open, and closes neither connection.
    ''' </summary>
    Friend Sub importEAkte(dr1Conn As clsConn)
        Dim drEAkte1 As DataRow
        Dim drEAkte2 As DataRow
        Dim dtEAkte1 As DataTable
        Dim dtEAkte2 As DataTable
        Dim dtHPRMandant As DataTable
        Dim dtHPRMandantView As DataView
        Dim mds As clsMultiDS
        Try
            ' A source without an elAkte table fails here; that is only logged as having no
            ' records, and the sub returns.
            mds = New clsMultiDS("Select * from elAkte", "elAkte", dr1Conn, False, Nothing, True)
            dtEAkte1 = mds.get_DataTable("elAkte")
        Catch ex As Exception
            log("Keine El.Akte vorhanden.", "")
            Return
        End Try

        ' An empty source table leaves the target untouched.
        If dtEAkte1.Rows.Count = 0 Then Exit Sub

        Try
            ' The target records and the target clients, with their new ids, are loaded into one
            ' set.
            mds = New clsMultiDS("Select * from elAkte", "elAkte", GlobalVars.hpr5Conn, False, Nothing, True)
            mds.Add("Select mitglied,id from Mandant", "Mandant", False, Nothing, True)
            dtEAkte2 = mds.get_DataTable("elAkte")
            dtHPRMandant = mds.get_DataTable("Mandant")
            ' A DataView on the clients lets each record be matched by changing RowFilter instead
            ' of querying again.
            dtHPRMandantView = dtHPRMandant.DefaultView
        Catch exc As Exception
            log("Fehler beim Importieren der el.Akte: " & exc.Message, "")
            Return
        End Try

        lstKonvert.Items.Add("El.Akte wird importiert.")
        pgKonvert.Maximum = dtEAkte1.Rows.Count
        pgKonvert.Value = 0


        For Each drEAkte1 In dtEAkte1.Rows
            pgKonvert.Value += 1
            drEAkte2 = dtEAkte2.NewRow
            Try
                ' Single quotes in Mitglied are doubled for the filter, so a'b becomes 'a''b'.
                dtHPRMandantView.RowFilter = "Mitglied='" & Replace("" & drEAkte1("mitglied"), "'", "''") & "'"
                ' Only exactly one match is used; zero or several matches are logged and the
                ' record is skipped.
                If dtHPRMandantView.Count = 1 Then
                    drEAkte2("mid") = dtHPRMandantView(0)("id")
                    drEAkte2("Datum") = drEAkte1("datum")
                    drEAkte2("Inhalt") = drEAkte1("inhalt")
                    drEAkte2("Ersteller") = drEAkte1("ersteller")
                    drEAkte2("Pfad") = drEAkte1("pfad")
                    drEAkte2("Datei") = drEAkte1("datei")
                    dtEAkte2.Rows.Add(drEAkte2)
                Else
                    log("Mitglied " & drEAkte1("mitglied") & " nicht gefunden")
                End If
            Catch exc As Exception
                ' A failing record is logged with its position taken from the progress value, and
                ' the loop continues.
                log("Fehler beim Importieren der el.Akte(" & pgKonvert.Value & "): " & exc.Message, "")
            End Try
        Next
        Try
            ' All records are written in one Update; a failure is only logged.
            mds.Update("elAkte")
        Catch exc As Exception
            log("Fehler beim Speichern der el.Akte: " & exc.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Copies each user table of a second source file into its own new table behind
    ''' GlobalVars.hpr5db2Conn and registers its name in Richttafeln. Muster, names with brackets
    ''' and names already registered are skipped. On cancel or error the sub returns early, and
    ''' tables finished before that stay imported.
    ''' </summary>
    Friend Sub importV4Richttafeln(data2FileName As String)
        ' Binds the form controls on the first call, as importV4toV5 does.
        If btnAbbruch Is Nothing Then fetchControls()
        btnAbbruch.Enabled = True

        Dim Richtconn As clsConn = Nothing
        Dim Richtdbconn As OleDbConnection = Nothing
        Dim drR As DataRow
        Dim loginV4 As New clsLogin

        Dim dtRichtafelView As DataTable
        Dim drRichtafeln As DataRow
        Dim pname As String
        Dim drR1 As DataRow
        Dim hprRichttafeln As DataTable
        Dim mds_new As clsMultiDS
        Dim mds_src As clsMultiDS
        Dim logFileName As String = data2FileName.ToLower.Replace(".mdb", ".log")
        Try
            Try
                ' An opening failure shows a message and returns before any log file is set.
                loginV4 = New clsLogin("administrator", HPRDB.hppw(), "", data2FileName,
                                          HPRDB.getProvider(data2FileName), "", False, False)
                Richtconn = loginV4.GetConn
                Richtconn.Provider = HPRDB.getProvider(data2FileName)

                Richtconn.SetConn(loginV4.GetConnStr)
            Catch exc As Exception
                PrAllg.show_msg("Fehler beim Öffnen der Datenbank '" & data2FileName &
                                          "'. Das Importieren der Richttafeln konnte nicht durchgeführt werden!", Nothing, True, MsgBoxStyle.Exclamation)
                Return
            End Try

            ' This second connection is used only to list the tables through the OLE DB schema,
            ' and is closed once they are read.
            Richtdbconn = New OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;data source=" & data2FileName &
                                ";Jet OLEDB:Database Password=" & HPRDB.hppw())
            ' This connection uses the Jet OLE DB provider with the same password, and serves only
            ' the schema query below.
            Richtdbconn.Open()

            ' Restricting the schema query to type 'TABLE' lists user tables and leaves out system
            ' tables and views.
            dtRichtafelView = Richtdbconn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            Richtdbconn.Close()
            'ImportRichttafeln
            log("---------Start Import von Individuellen Richttafeln von " & data2FileName, logFileName)
            ' One progress step per listed table, skipped ones included.
            pgKonvert.Maximum = dtRichtafelView.Rows.Count
            pgKonvert.Value = 0

            ' For Each takes the schema table's Rows once, when the loop starts, so reassigning
            ' dtRichtafelView inside the body does not change which tables are visited.
            For Each drR In dtRichtafelView.Rows

                If GlobalVars.glob_break Then
                    log("Vom Benutzer abgebrochen", "")
                    lstKonvert.Items.Add("Vom Benutzer abgebrochen")
                    lstKonvert.TopIndex = lstKonvert.Items.Count - 1
                    Return
                End If

                ' The table name is used for the Richttafeln entry, for the new table and as the
                ' clsMultiDS table key.
                pname = CStr(drR("TABLE_NAME"))

                pgKonvert.Value += 1
                Application.DoEvents()
                Select Case pname
                    ' Muster is the template for new tables and is never copied as a table of its
                    ' own.
                    Case "Muster"
                        ' Nix machen!

                    Case Else
                        ' The name is later wrapped in [ ] inside SQL, so a name containing a
                        ' bracket is refused rather than built into the statements.
                        If pname.IndexOfAny(New Char() {"["c, "]"c}) >= 0 Then
                            log("Der Tabellenname '" & pname & "' ist ungültig. Tabelle wurde nicht importiert!", "")
                            lstKonvert.Items.Add(pname & " ist ungültig. Tabelle wurde nicht importiert!")
                            lstKonvert.TopIndex = lstKonvert.Items.Count - 1
                            Continue For
                        End If
                        'Wir prüfen ob es schon Richttafel gibt
                        mds_new = New clsMultiDS("Select * from Richttafeln where Name='" & pname.Replace("'", "''") & "'", "Richttafeln", GlobalVars.hpr5db2Conn, False, Nothing, False)
                        ' The name is looked up with single quotes doubled. An existing entry
                        ' means the table is skipped, so running the import again does not
                        ' overwrite earlier imports.
                        dtRichtafelView = mds_new.get_DataTable("Richttafeln")
                        If dtRichtafelView.Rows.Count = 0 Then
                            drR1 = dtRichtafelView.NewRow
                            drR1("Name") = pname
                            drR1.EndEdit()
                            dtRichtafelView.Rows.Add(drR1)
                            ' The name row is saved before the table is created. If creation then
                            ' fails, the outer Catch ends the whole import with the entry already
                            ' registered.
                            mds_new.Update("Richttafeln")

                            ' SELECT INTO creates the new table with Muster's columns. Muster's rows
                            ' (one per age, which the editor shows when no table exists) are
                            ' deleted, as the editor does before saving, so the imported rows stand alone.
                            GlobalVars.hpr5db2Conn.CallSQL("SELECT Muster.* INTO [" & pname & "] FROM Muster;", True, False)
                            GlobalVars.hpr5db2Conn.CallSQL("Delete from [" & pname & "]", True, False)


                            log("Importiere Tabelle '" & pname, "")
                            frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere " & pname
                            lstKonvert.Items.Add("importiere " & pname)
                            lstKonvert.TopIndex = lstKonvert.Items.Count - 1
                        Else
                            ' An existing name is reported in the log, the status bar and the
                            ' list, and no rows are copied.
                            log("Eine Tabelle mit dem Namen '" & pname & "' ist bereits vorhanden. Tabelle wurde nicht importiert!", "")
                            frmBestandFunc.globFrmBestand.StatusStripInfo.Text = pname & " ist bereits vorhanden. Tabelle wurde nicht importiert!"
                            lstKonvert.Items.Add(pname & " ist bereits vorhanden. Tabelle wurde nicht importiert!")
                            lstKonvert.TopIndex = lstKonvert.Items.Count - 1
                            Continue For
                        End If

                        ' The source table and the new target table are loaded under the same
                        ' table name, each in its own set.
                        mds_src = New clsMultiDS("Select * from [" & pname & "]", pname, Richtconn, False, Nothing, False)
                        mds_new.Add("Select * from [" & pname & "]", pname, False, Nothing, False)
                        hprRichttafeln = mds_new.get_DataTable(pname)

                        For Each drRichtafeln In mds_src.get_DataTable(pname).Rows

                            ' The row is added first and then filled from ItemArray, which copies
                            ' values by column position, so the source columns must follow
                            ' Muster's column order.
                            drR1 = hprRichttafeln.NewRow()
                            hprRichttafeln.Rows.Add(drR1)
                            drR1.ItemArray = drRichtafeln.ItemArray

                        Next
                        ' Each table is written with one Update once all its rows are added.
                        mds_new.Update(pname)
                End Select
            Next

        Catch ex As Exception
            ' Any error stops the whole loop. Tables and names written before it stay in the
            ' target.
            PrAllg.show_msg("Fehler beim Importieren der Richttafeln: " & ex.Message, Nothing, False, MsgBoxStyle.Exclamation)
            Return
        End Try

        Try
            ' Errors while closing the source connection are ignored.
            If Not Richtconn Is Nothing AndAlso Not Richtconn.isClosed Then Richtconn.CloseConn()
        Catch ex As Exception
        End Try
        ' Shown only when the loop finished without a cancel or an error.
        PrAllg.show_msg("Individuelle Richttafeln wurde importiert.")
        btnAbbruch.Enabled = True
        log("---------Ende Import von Individuellen Richttafeln von " & data2FileName, logFileName)
    End Sub


    ''' <summary>
    ''' Appends one line of text to the log, using the system's default ANSI code page.
    ''' </summary>
    Private Sub log(text As String, Optional ByVal logFileName As String = "")
        ' Static keeps the last non-empty file name across calls, so callers name the file once
        ' and pass '' afterwards.
        Static currentLogFile As String
        If logFileName.Length > 0 Then currentLogFile = logFileName
        Try
            ' The file is opened in append mode and closed again for each line. Before any name is
            ' set, or when the file cannot be opened, the line is dropped because every exception
            ' is swallowed.
            Using sw As StreamWriter = New StreamWriter(currentLogFile, True, System.Text.Encoding.Default)

                sw.WriteLine(text)
                sw.Close()
            End Using
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clicks reach this handler only after fetchControls has assigned the WithEvents field.
    ''' </summary>
    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click
        konvertAbbrechen()

    End Sub

    ''' <summary>
    ''' Used by the button and by other callers. The first call stops the running import, and a call
    ''' while the flag is still set sends the form back instead.
    ''' </summary>
    Friend Sub konvertAbbrechen()
        ' glob_break is never cleared anywhere in this module.
        If GlobalVars.glob_break Then
            frmBestandFunc.globFrmBestand.goBack()
        Else
            ' Disabling the button keeps a second click from reaching the goBack branch while the
            ' running loop reaches its next cancel check.
            btnAbbruch.Enabled = False
            GlobalVars.glob_break = True
        End If

    End Sub


End Module

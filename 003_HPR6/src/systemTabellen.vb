' Reads reference data from the hpr5System Access database over one shared connection and hands
' it, memoised, to the calculation: Bemessungsgrenze, Rentenwert, Durchschnittsentgelt, pay-table
' amounts, allowances and SV figures. SetBesoldungsTab must run first. It picks the adjustment
' record that applies, by Bund or by Land and by the configured setting, stores it in rgBesTab and
' sets sFeld, which isAbgekoppelt reads. The chosen BesTab's id selects rows by secid in the value
' tables, and its datum, bundesLand and besTab form the cache keys of the getters. Each getter
' keeps a Static Collection keyed by a string and queries only on a miss; most amounts pass
' through handleEinbauFaktoren, and rows marked DM are divided by 1.95583. On a missing row or an
' error most getters show a message and return 0 without caching, so the next call queries again.
Imports System.IO

Module systemTabellen

    ''' <summary>
    ''' Shared connection to the system database. openConn creates it once, and every query in this
    ''' module passes it to clsMultiDS or CallSQL.
    ''' </summary>
    Friend hpr5SystemConn As clsConn
    Friend bufMaxErhDat As Date
    ''' <summary>
    ''' Date column, "ab" or "zum", that SetBesoldungsTab assigns before fetching a table and that
    ''' isAbgekoppelt puts into its SQL; it is Nothing until SetBesoldungsTab has run once.
    ''' </summary>
    Private sFeld As String

    <Runtime.InteropServices.ComVisible(False)>
    Friend Class BesTab
        Friend bundesLand As String
        ''' <summary>
        ''' Table date: the row's ab date when chosen as highest known, otherwise its zum date.
        ''' </summary>
        Friend datum As Date
        Friend info As String
        Friend id As Integer
        ''' <summary>
        ''' Stays the default Date when the row's zum is DBNull in the branches that test for it.
        ''' </summary>
        Friend zum As Date
        Friend ab As Date
        ''' <summary>
        ''' Setting text from setRgBesTab, either a mode text or a concrete "Land date" text,
        ''' written here by SetBesoldungsTab.
        ''' </summary>
        Friend besTab As String
        ''' <summary>
        ''' Reference date of the request that produced this record; SetBesoldungsTab compares it to
        ''' decide whether a reload is needed.
        ''' </summary>
        Friend berechnungsStichtag As Date
    End Class

    <Runtime.InteropServices.ComVisible(False)>
    Friend Class besTabVerlauf
        Friend datum As Date
        Friend faktor As Decimal
    End Class

    ''' <summary>
    ''' Active table record, Nothing until SetBesoldungsTab finds one. getFamilienZuschlagA/B, getSV
    ''' and handleBesTabVerlauf read its fields directly, so calling them while it is Nothing throws
    ''' a NullReferenceException.
    ''' </summary>
    Friend rgBesTab As BesTab = Nothing
    ''' <summary>
    ''' Module-wide cache of isAbgekoppelt results, keyed by Land, date text and setting; unlike the
    ''' Static caches inside the functions it is visible to other code in the project.
    ''' </summary>
    Friend colIsAbgekoppeltBLand As New Collection
    ''' <summary>
    ''' Release number read from the Properties table on the first open; stays 0 when that table has
    ''' no rows.
    ''' </summary>
    Friend versNrSystemDB As Integer = 0

    ''' <summary>
    ''' Opens the shared connection once per run and returns True when it exists afterwards. On
    ''' failure it shows a message, puts the tried file path into the given label and returns False.
    ''' The .accdb file is preferred when present; otherwise the .mdb path is used without checking,
    ''' and a missing file then surfaces as the open error.
    ''' </summary>
    Friend Function openConn(ByRef lblDatabaseErrorMessage As Windows.Forms.Label) As Boolean
        Dim hpr5SystemFileName As String
        If File.Exists(General.getProgramData() & "\Daten\hpr5System.accdb") Then
            hpr5SystemFileName = General.getProgramData() & "\Daten\hpr5System.accdb"
        Else
            hpr5SystemFileName = General.getProgramData() & "\Daten\hpr5System.mdb"
        End If
        Try
            ' Makes the call idempotent: a second call skips the login and the release read and
            ' just returns True.
            If hpr5SystemConn Is Nothing Then
                Dim login As New clsLogin("admin", HPRDB.hppw, "", hpr5SystemFileName,
                                          HPRDB.getProvider(hpr5SystemFileName), "", False, False)
                hpr5SystemConn = login.GetConn
                hpr5SystemConn.Provider = HPRDB.getProvider(hpr5SystemFileName)
                hpr5SystemConn.SetConn(login.GetConnStr)
                ' datatable muss mit opend = true aufgerufen werden
                ' solange die Versionsnummer hier verarbeitet wird!
                Dim hmultDS As New clsMultiDS("Select release from Properties", "Properties", hpr5SystemConn, False, Nothing, True)
                ' Only the first Properties row counts; CInt throws on a DBNull release, which
                ' ends in the Catch and returns False.
                Dim hprdt As DataTable = hmultDS.DataTable("Properties")
                If hprdt.Rows.Count > 0 Then
                    Dim habonnementRow As DataRow
                    habonnementRow = hprdt.Rows(0)
                    versNrSystemDB = CInt(habonnementRow("release"))
                End If
            End If
            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 54: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            ' The label names the exact path that was tried, so the user sees whether the .accdb
            ' or the .mdb file failed.
            lblDatabaseErrorMessage.Text = "Die Datei '" & hpr5SystemFileName & "' kann nicht geöffnet werden: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes the shared connection when it exists and is open. The field keeps its object, so
    ''' openConn's Nothing check does not build a new one later. Errors only produce an information
    ''' box that includes the stack trace.
    ''' </summary>
    Friend Sub closeConn()
        Try
            If Not hpr5SystemConn Is Nothing Then
                If Not hpr5SystemConn.isClosed Then
                    hpr5SystemConn.CloseConn()
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 64: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Bemessungsgrenze for a year from the Ost or West column, memoised per column and
    ''' year, and copies it into vmb.labGRVBBG. The row taken is the newest year not later than
    ''' Jahr, so a year missing from the table reuses the value of the last earlier year.
    ''' </summary>
    Friend Function getBBG(Jahr As Integer, Bundesland As String) As Single
        Dim tab As DataTable
        Dim row As DataRow
        Dim selectOstWest As String
        Dim wmultiDS As clsMultiDS

        ' Lands listed in bundesLandOst read the Ost column; every other value, "Bund" included,
        ' reads West. The word serves as SQL column name and as cache-key prefix.
        If bundesLandOst.Contains(Bundesland) Then
            selectOstWest = "Ost"
        Else
            selectOstWest = "West"
        End If

        ' Static, so the cache lives for the whole process and is never cleared; for example West
        ' and 1995 give the key "West1995".
        Static bbg As New Collection
        ' Earlier years are clamped, so a request for 1950 is looked up and cached as 1967.
        If Jahr < 1967 Then
            ' eine Vereinfachung mit dem Risiko, daß sich außerordentlich hohe Rentner selbst helfen!
            Jahr = 1967
        End If
        If bbg.Contains(selectOstWest & CStr(Jahr)) = False Then
            Try
                wmultiDS = New clsMultiDS("SELECT " & selectOstWest & " from bemessungsgrenze where jahr <= " & Jahr & " order by jahr desc", "Bemessungsgrenze",
                                          hpr5SystemConn, False, Nothing, False)
                tab = wmultiDS.DataTable("Bemessungsgrenze")
                ' Rows(0) throws when no year at or before Jahr exists; the Catch then reports an
                ' outdated database and returns 0 without caching, so every later call queries
                ' again.
                row = tab.Rows(0)
                ' Values before 2002 are divided by 1.95583, the same factor the other getters
                ' apply to rows marked DM; the year decides here, not a currency column. A stored
                ' 100000 becomes about 51129.19.
                If Jahr < 2002 Then
                    bbg.Add(row(selectOstWest) / 1.95583, selectOstWest & CStr(Jahr))
                Else
                    bbg.Add(row(selectOstWest), selectOstWest & CStr(Jahr))
                End If
            Catch ex As Exception
                PrAllg.show_msg("Die System Datenbank ist nicht aktuell", Nothing, True, MsgBoxStyle.Exclamation)
                Return 0 'Ende wenn dies passiert
            End Try
        End If
        ' vmb.labGRVBBG is set on every successful call, cache hit or not, but not on the error
        ' path.
        vmb.labGRVBBG = bbg(selectOstWest & CStr(Jahr))
        Return bbg(selectOstWest & CStr(Jahr))
    End Function   'getBBG

    ''' <summary>
    ''' Returns the Rentenwert valid at Stichtag for Ost or West: the newest row whose Stichtag is
    ''' on or before the given date. Memoised per column and date text and mirrored into
    ''' vmb.labGRVRentenwert.
    ''' </summary>
    Friend Function getRentenwert(Stichtag As Date, Bundesland As String) As Single
        Dim selectOstWest As String
        Static rentenw As New Collection

        If bundesLandOst.Contains(Bundesland) Then
            selectOstWest = "Ost"
        Else
            selectOstWest = "West"
        End If
        If rentenw.Contains(selectOstWest & CStr(Stichtag)) = False Then
            Try
                ' The WHERE clause rebuilds each stored Stichtag as an eight-digit yyyyMMdd value,
                ' padding month and day with right('00' & …, 2), so it orders like the date; 5
                ' March 2021 becomes 20210305 and is compared with the formatted argument. Other
                ' queries in this module use the same pattern.
                Dim sSQL As String = "SELECT top 1 " & selectOstWest & " FROM Rentenwert " &
                                     "WHERE year(Rentenwert.Stichtag) & right('00' & month(Rentenwert.Stichtag), 2) & right('00' & day(Rentenwert.Stichtag), 2) <=" & Format(Stichtag, "yyyyMMdd") &
                                     " order by Stichtag desc;"
                Dim pmultiDS As New clsMultiDS(sSQL, "Rentenwert", hpr5SystemConn, False, Nothing, False)
                Dim prenTab As DataTable = pmultiDS.DataTable("Rentenwert")
                ' No row means no value on or before Stichtag; the function returns 0 without
                ' caching and without touching vmb.labGRVRentenwert.
                If prenTab.Rows.Count = 0 Then
                    MsgBox("Fehler Rentenwert")
                    Return 0
                Else
                    rentenw.Add(prenTab.Rows(0).Item(selectOstWest),
                                selectOstWest & CStr(Stichtag))
                End If
            Catch ex As Exception
                PrAllg.show_msg("Die System Datenbank ist nicht aktuell", Nothing, True, MsgBoxStyle.Exclamation)
                Return 0 'Ende wenn dies passiert
            Finally
            End Try
        End If
        vmb.labGRVRentenwert = rentenw(selectOstWest & CStr(Stichtag))
        Return rentenw(selectOstWest & CStr(Stichtag))
    End Function

    ''' <summary>
    ''' Same lookup as getBBG on the Durchschnittsentgelt table: newest year at or before Jahr, Ost
    ''' or West column, values before 2002 divided by 1.95583, cached per column and year and copied
    ''' to vmb.labGRVGD. There is no lower clamp on Jahr, so a year before the first table row fails
    ''' in Rows(0) and returns 0.
    ''' </summary>
    Friend Function getGD(Jahr As Integer, Bundesland As String) As Single
        Dim tab As DataTable
        Dim row As DataRow
        Dim selectOstWest As String
        Dim wmultiDS As clsMultiDS

        Static gd As New Collection

        'Ostwest unterscheiden
        If bundesLandOst.Contains(Bundesland) Then
            selectOstWest = "Ost"
        Else
            selectOstWest = "West"
        End If

        ' Cache:
        If gd.Contains(selectOstWest & CStr(Jahr)) = False Then
            Try
                wmultiDS = New clsMultiDS("select " & selectOstWest & " from Durchschnittsentgelt Where Jahr<=" & Jahr &
                                          " order by jahr desc", "Durchschnittsentgelt", hpr5SystemConn, False, Nothing, False)
                tab = wmultiDS.DataTable("Durchschnittsentgelt")
                row = tab.Rows(0)
                If Jahr < 2002 Then
                    gd.Add(row(selectOstWest) / 1.95583, selectOstWest & CStr(Jahr))
                Else
                    gd.Add(row(selectOstWest), selectOstWest & CStr(Jahr))
                End If
            Catch ex As Exception
                PrAllg.show_msg("Die System Datenbank ist nicht aktuell", Nothing, True, MsgBoxStyle.Exclamation)
                Return 0 'Ende wenn dies passiert
            End Try
        End If
        vmb.labGRVGD = gd(selectOstWest & CStr(Jahr))
        Return gd(selectOstWest & CStr(Jahr))
    End Function

    ''' <summary>
    ''' Returns the AmtZu amount of record bTab for a career. Only PrConst.Tab_LBS(5) and (7) read
    ''' Zulageart21 and Tab_LBS(6) reads Zulageart31; every other career returns 0 without a query.
    ''' Results are cached per career, table date, Land and setting.
    ''' </summary>
    Friend Function getAmtZu(laufBahn As String, bTab As BesTab, leaveOpen As Boolean) As Single
        Static zageNach4 As New Collection
        Dim amtTab As DataTable
        Dim bufAmtz As Single
        Dim betrag As String
        Dim keyAmtz As String
        Dim sSQL As String
        Dim wmultiDS As clsMultiDS = Nothing

        ' The key parts are joined without separators, for example the career text, the date text
        ' of bTab.datum, "Bund" and "zum Stichtag gültige".
        keyAmtz = laufBahn & CStr(bTab.datum) & bTab.bundesLand & bTab.besTab
        Select Case laufBahn
            Case PrConst.Tab_LBS(5)
                betrag = "Zulageart21"
            Case PrConst.Tab_LBS(6)
                betrag = "Zulageart31"
            Case PrConst.Tab_LBS(7)
                betrag = "Zulageart21"
            Case Else
                Return 0
        End Select
        If Not zageNach4.Contains(keyAmtz) Then
            Dim tableName As String = "AmtZu"
            Try
                ' Land records read AmtZuBundesland by secId; Bund records read the Amtzu table,
                ' which also has a Waehrung column.
                If bTab.bundesLand <> "Bund" Then
                    sSQL = "SELECT " & betrag & " FROM AmtZuBundesland WHERE secId=" & bTab.id
                    tableName = "AmtZuBundesland"
                    wmultiDS = New clsMultiDS(sSQL, tableName, hpr5SystemConn, False, Nothing, leaveOpen)
                    amtTab = wmultiDS.DataTable(tableName)
                    If amtTab.Rows.Count = 0 Then
                        MsgBox("Fehler Amtzu.")
                        ' Exit Try leaves without caching; the Contains check after the block then
                        ' returns 0.
                        Exit Try
                    End If
                    bufAmtz = CSng(amtTab.Rows.Item(0)(betrag))
                    ' For PrConst.bundesLand(1) (Berlin per the comment below) the Einbau factors
                    ' apply only when the record's zum is after 01.11.2016; every other Land
                    ' always gets them.
                    Select Case bTab.bundesLand
                        Case PrConst.bundesLand(1)
                            ' Berlin
                            If bTab.zum > CDate("01.11.2016") Then
                                bufAmtz = _modBundesland.clsbundesland.handleEinbauFaktoren(bufAmtz, bTab)
                            End If
                        Case Else
                            bufAmtz = _modBundesland.clsbundesland.handleEinbauFaktoren(bufAmtz, bTab)
                    End Select
                    zageNach4.Add(bufAmtz, keyAmtz)
                Else

                    sSQL = "SELECT * FROM Amtzu WHERE secID=" & bTab.id
                    wmultiDS = New clsMultiDS(sSQL, tableName, hpr5SystemConn, False, Nothing, leaveOpen)
                    amtTab = wmultiDS.DataTable(tableName)
                    If amtTab.Rows.Count = 0 Then
                        MsgBox("Fehler Amtzu")
                    Else
                        ' Rows marked DM are divided by 1.95583, rounded with runden to two places
                        ' and get no Einbau factors; euro rows get the factors only when the
                        ' record's zum is after 01.02.2017.
                        If amtTab.Rows(0).Item("Waehrung").ToString.ToUpper = "DM" Then
                            zageNach4.Add(runden(CSng(amtTab.Rows.Item(0)(betrag) / 1.95583), 2), keyAmtz)
                        Else
                            bufAmtz = CSng(amtTab.Rows.Item(0)(betrag))
                            If bTab.zum > CDate("01.02.2017") Then
                                bufAmtz = _modBundesland.clsbundesland.handleEinbauFaktoren(bufAmtz, bTab)
                            End If
                            zageNach4.Add(bufAmtz, keyAmtz)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any exception, such as a column missing from the table, is reported and nothing
                ' is cached, so 0 is returned and the next call retries.
                MsgBox("Fehler in Zeile 64: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try
        End If
        If Not zageNach4.Contains(keyAmtz) Then Return 0
        Return zageNach4(keyAmtz)
    End Function

    ''' <summary>
    ''' Reads the "bestab" setting from rechengrundlagen, defaulting to "höchste bekannte
    ''' Besoldungstabelle", and normalises it. Both highest-known texts become "höchste bekannte
    ''' Besoldungstabelle", or "zum Stichtag gültige" when isRemote is set, and an empty value
    ''' becomes the highest-known text. Any other value, a concrete table text, is returned
    ''' unchanged.
    ''' </summary>
    Friend Function setRgBesTab() As String
        Dim bestab As String = rechengrundlagen.getDrRGa("bestab", "höchste bekannte Besoldungstabelle")
        Select Case bestab
            Case "höchste bekannte Besoldungstabelle", "höchste bekannte Erhöhung"
                ' In remote mode the highest-known choice is replaced by the table valid at the
                ' reference date.
                If isRemote Then
                    Return "zum Stichtag gültige"
                Else
                    Return ("höchste bekannte Besoldungstabelle")
                End If
            Case "zum Stichtag gültige"
                Return bestab
            Case ""
                Return "höchste bekannte Besoldungstabelle"
            Case Else
                Return bestab
        End Select
    End Function

    ''' <summary>
    ''' Chooses the active table record for a Land and reference date and stores it in rgBesTab; it
    ''' must run before the getters that read rgBesTab or receive it as bTab. It also sets sFeld, so
    ''' the reference-date mode tests decoupling by zum and the other modes by ab, and it shows the
    ''' table's zum date in the status bar.
    ''' </summary>
    Friend Sub SetBesoldungsTab(bundesland As String, BerechnungsStichttag As Date, leaveOpen As Boolean)
        Dim rgBesSetting As String = setRgBesTab()
        ' Skips all work when Land, reference date and setting equal those of the stored record,
        ' so repeated calls for the same request only re-read the setting.
        If Not rgBesTab Is Nothing Then
            If rgBesTab.bundesLand = bundesland And
               rgBesTab.berechnungsStichtag = BerechnungsStichttag And
               rgBesTab.besTab = rgBesSetting Then
                Return
            End If
        End If
        ' Cleared first, so a getter that returns Nothing leaves no table active instead of the
        ' previous one.
        rgBesTab = Nothing


        Select Case rgBesSetting
            Case "höchste bekannte Besoldungstabelle", "höchste bekannte Erhöhung"
                ' sFeld must be assigned before the getter runs because isAbgekoppelt, called
                ' inside it, builds its SQL from sFeld.
                sFeld = "ab"
                rgBesTab = getBesoldungsTabHoechstBekannte(bundesland, BerechnungsStichttag, rgBesSetting)

            Case "zum Stichtag gültige"
                sFeld = "zum"
                rgBesTab = getBesoldungsTabAktuelle(bundesland, BerechnungsStichttag, leaveOpen, rgBesSetting)
            Case Else
                sFeld = "ab"
                If rgBesSetting = "" Then
                    rgBesTab = getBesoldungsTabHoechstBekannte(bundesland, BerechnungsStichttag, rgBesSetting)
                End If
                ' A concrete text such as "Bayern 01.03.2023" is resolved by its date in
                ' getBesoldungsTabKonkret.
                rgBesTab = getBesoldungsTabKonkret(rgBesSetting, leaveOpen) 'Konkretes Datum eintragen Tabdatum
        End Select
        If Not rgBesTab Is Nothing Then
            ' These fields are written onto the object held in the getter's cache, so the cached
            ' record always carries the values of the latest request.
            rgBesTab.besTab = rgBesSetting
            rgBesTab.berechnungsStichtag = BerechnungsStichttag
            ' When the record comes from the Bund fallback although a Land was asked for, the
            ' status text shows "Bund/" before the zum date.
            If bundesland = rgBesTab.bundesLand Then
                frmBestandFunc.globFrmBestand.statusBesTab.Text = CStr(rgBesTab.zum)
            Else
                frmBestandFunc.globFrmBestand.statusBesTab.Text = rgBesTab.bundesLand & "/" & CStr(rgBesTab.zum)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Resolves a concrete table text of the form "&lt;Land&gt; &lt;date&gt;" to the newest
    ''' available adjustment row whose zum is on or before that date, memoised per Land and date.
    ''' PrConst.bundesLand(0) reads anpassungenBund and stores "Bund" as the Land; any other name
    ''' reads AnpassungenLand for that Land.
    ''' </summary>
    Private Function getBesoldungsTabKonkret(besoldungsTabelle As String, leaveOpen As Boolean) As BesTab
        Static datatabs As New Collection
        Dim row As DataRow

        ' Example: "Bayern 01.03.2023" gives tabDatum "01.03.2023" (last 10 characters) and
        ' bundesLand "Bayern" (everything before the separator character); a text shorter than 11
        ' characters makes Substring throw.
        Dim tabDatum As String = besoldungsTabelle.Substring((besoldungsTabelle.Length - 10))
        Dim bundesLand As String = besoldungsTabelle.Substring(0, besoldungsTabelle.Length - 11)
        Dim tagPurged As String = bundesLand & tabDatum

        ' aboLand holds the Bund-type subscription and aboBund the Land-type one; accordingly
        ' aboLand's end limits the Bund query and aboBund's end limits the Land query.
        Dim aboLand As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Bund, "")
        Dim aboBund As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Land, "")
        Dim zusatzWHBund As String = ""
        Dim zusatzWHlaender As String = ""
        ' Filters are added only when a subscription is missing or has an end date: an ended one
        ' limits ab to its end date, a missing one limits ab to 01/01/1970 or earlier. Ende <>
        ' Nothing compares against the default Date, 01.01.0001.
        If (aboLand Is Nothing OrElse aboLand.Ende <> Nothing) Or (aboBund Is Nothing OrElse aboBund.Ende <> Nothing) Then
            If Not aboLand Is Nothing AndAlso aboLand.Ende <> Nothing Then
                ' The end date's ToString with dots replaced by slashes is placed between # marks
                ' as an Access date literal.
                zusatzWHBund = " AND ab <= #" & aboLand.Ende.ToString.Replace(".", "/") & "#"
            ElseIf aboLand Is Nothing Then
                zusatzWHBund = " AND ab <= #01/01/1970#"
            End If
            If Not aboBund Is Nothing AndAlso aboBund.Ende <> Nothing Then
                zusatzWHlaender = " AND ab <= #" & aboBund.Ende.ToString.Replace(".", "/") & "#"
            ElseIf aboBund Is Nothing Then
                zusatzWHlaender = " AND ab <= #01/01/1970#"
            End If
        End If

        ' The subscription filters are built on every call but used only on a cache miss; a cached
        ' record is returned even if a subscription changed afterwards.
        If Not datatabs.Contains(tagPurged) Then
            Dim bTab As New BesTab
            Dim wmultiDS As clsMultiDS
            Dim daTab As DataTable
            If bundesLand <> PrConst.bundesLand(0) Then
                wmultiDS = New clsMultiDS("SELECT top 1 id,zum,ab,Kommentar " &
                                           "FROM AnpassungenLand " &
                                           "WHERE year(zum) & right('00' & month(zum), 2) & right('00' & day(zum), 2) <=" & Format(CDate(tabDatum), "yyyyMMdd") & " and Bundesland='" &
                                           Replace(bundesLand, "'", "''") & "' AND vorhanden=-1 " & zusatzWHlaender &
                                           " order by zum desc;",
                                           "AnpassungenLand", hpr5SystemConn, False, Nothing, leaveOpen)
                daTab = wmultiDS.DataTable("AnpassungenLand")
                bTab.bundesLand = bundesLand
            Else

                wmultiDS = New clsMultiDS("SELECT top 1 id,ab,zum,Kommentar " &
                                      "FROM anpassungenBund " &
                                      "WHERE year(zum) & right('00' & month(zum), 2) & right('00' & day(zum), 2) <=" & Format(CDate(tabDatum), "yyyyMMdd") & " AND vorhanden=-1 " & zusatzWHBund &
                                     " order by ab DESC,zum desc;",
                                      "anpassungenBund", hpr5SystemConn, False, Nothing, leaveOpen)
                daTab = wmultiDS.DataTable("anpassungenBund")
                bTab.bundesLand = "Bund"
            End If
            ' Rows(0) throws when nothing matches; there is no handler here, so the exception
            ' reaches the caller and nothing is cached.
            row = daTab.Rows(0)
            bTab.datum = CDate(row("zum"))
            bTab.info = "zum " & row("zum")
            ' The Try only guards the Kommentar read; info becomes "zum <date>" followed by the
            ' comment when that is neither null nor empty.
            Try
                If Not row("Kommentar") Is DBNull.Value Then
                    If row("Kommentar") <> "" Then
                        bTab.info &= " " & row("Kommentar")
                    End If
                End If
            Catch ex As Exception
                ' kein Kommentarfeld
            End Try
            bTab.id = row("id")
            If Not IsDBNull(row("zum")) Then
                bTab.zum = row("zum")
            End If
            bTab.ab = row("ab")
            datatabs.Add(bTab, tagPurged)
        End If
        Return datatabs(tagPurged)
    End Function

    ''' <summary>
    ''' Returns the record valid at the reference date, the newest row whose zum is on or before it,
    ''' from the Land table when the Land counts as decoupled and from the Bund table otherwise.
    ''' Results are cached per Land and capped date, but they are only returned when glob_beamt is
    ''' set; otherwise the function returns Nothing even after caching.
    ''' </summary>
    Friend Function getBesoldungsTabAktuelle(bundesland As String, BerechnungsStichtag As Date, leaveOpen As Boolean, besoldungsTab As String) As BesTab
        Static datatabs As New Collection
        Dim row As DataRow

        Dim aboLand As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Bund, "")
        Dim aboBund As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Land, "")
        Dim zusatzWHBund As String = ""
        Dim zusatzWHlaender As String = ""
        If (aboLand Is Nothing OrElse aboLand.Ende <> Nothing) Or (aboBund Is Nothing OrElse aboBund.Ende <> Nothing) Then
            If Not aboLand Is Nothing AndAlso aboLand.Ende <> Nothing Then
                zusatzWHBund = " AND ab <= #" & aboLand.Ende.ToString.Replace(".", "/") & "#"
            ElseIf aboLand Is Nothing Then
                zusatzWHBund = " AND ab <= #01/01/1970#"
            End If
            If Not aboBund Is Nothing AndAlso aboBund.Ende <> Nothing Then
                zusatzWHlaender = " AND ab <= #" & aboBund.Ende.ToString.Replace(".", "/") & "#"
            ElseIf aboBund Is Nothing Then
                zusatzWHlaender = " AND ab <= #01/01/1970#"
            End If
        End If

        ' Dates after buf_maxBekanntAB are capped first, so all later reference dates share one
        ' cache entry and one query.
        If BerechnungsStichtag > buf_maxBekanntAB Then
            BerechnungsStichtag = buf_maxBekanntAB
        End If
        Dim tagPurged As String = bundesland & CStr(BerechnungsStichtag)

        If Not datatabs.Contains(tagPurged) Then
            Dim btab As New BesTab
            Dim sSQL As String
            Dim tableName As String

            ' Called with the capped date; it relies on sFeld, which SetBesoldungsTab sets to
            ' "zum" for this mode.
            If isAbgekoppelt(bundesland, BerechnungsStichtag, besoldungsTab) Then
                sSQL = "SELECT top 1 id,zum,ab,Kommentar " &
                       "FROM AnpassungenLand " &
                       "WHERE year(zum) & right('00' & month(zum), 2) & right('00' & day(zum), 2) <=" & Format(BerechnungsStichtag, "yyyyMMdd") & " and Bundesland='" &
                       Replace(bundesland, "'", "''") & "' AND vorhanden=-1 " & zusatzWHlaender &
                       " order by zum desc;"
                tableName = "AnpassungenLand"
                btab.bundesLand = bundesland
            Else
                sSQL = "SELECT top 1 id,ab,zum,Kommentar " &
                       "FROM anpassungenBund " &
                       "WHERE year(zum) & right('00' & month(zum), 2) & right('00' & day(zum), 2) <=" & Format(BerechnungsStichtag, "yyyyMMdd") & " AND vorhanden=-1 " & zusatzWHBund &
                       " order by ab DESC,zum desc;"
                tableName = "anpassungenBund"
                btab.bundesLand = "Bund"
            End If
            Dim wmultiDS As New clsMultiDS(sSQL, tableName, hpr5SystemConn, False, Nothing, False)
            Dim daTab As DataTable = wmultiDS.DataTable(tableName)
            ' Fallback: when the first query found nothing, the Bund table is queried with the
            ' Bund filter and the record is labelled "Bund"; this leads to the "Bund/" status text
            ' in SetBesoldungsTab.
            If daTab.Rows.Count = 0 Then
                sSQL = "SELECT top 1 id,ab,zum,Kommentar " &
                       "FROM AnpassungenBund " &
                       "WHERE year(zum) & right('00' & month(zum), 2) & right('00' & day(zum), 2) <=" & Format(BerechnungsStichtag, "yyyyMMdd") & " AND vorhanden=-1 " & zusatzWHBund &
                       " order by ab DESC,zum desc;"
                tableName = "anpassungenBund"
                btab.bundesLand = "Bund"
                wmultiDS = New clsMultiDS(sSQL, tableName, hpr5SystemConn, False, Nothing, leaveOpen)
                daTab = wmultiDS.DataTable(tableName)
                If daTab.Rows.Count = 0 Then
                    ' If the Bund query is empty as well, glob_beamt callers get Nothing and
                    ' nothing is cached, so the next call queries again.
                    If glob_beamt Then
                        Return Nothing
                    End If
                End If
            End If
            If daTab.Rows.Count > 0 Then
                row = daTab.Rows(0)
                btab.datum = CDate(row("zum"))
                btab.info = "zum " & row("zum")
                Try
                    If Not row("Kommentar") Is DBNull.Value Then
                        If row("Kommentar") <> "" Then
                            btab.info &= " " & row("Kommentar")
                        End If
                    End If
                Catch ex As Exception
                    ' kein Kommentarfeld
                End Try
                btab.id = row("id")
                btab.zum = row("zum")
                btab.ab = row("ab")
                datatabs.Add(btab, tagPurged)
            End If

        End If
        ' Callers without glob_beamt always get Nothing, even on a cache hit.
        If glob_beamt Then
            Return datatabs(tagPurged)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the highest known record: the newest row whose ab is on or before the capped
    ''' reference date, ordered by ab and then zum. Here BesTab.datum takes the ab date, while the
    ''' other lookups use zum, so the value-cache keys differ between modes even for the same row.
    ''' </summary>
    Private Function getBesoldungsTabHoechstBekannte(bundesland As String, pBerechnungsStichttag As Date, besoldungsTab As String) As BesTab

        Static datatabs As New Collection

        Dim berechnungStichtag As Date = pBerechnungsStichttag
        If berechnungStichtag > buf_maxBekanntAB Then
            berechnungStichtag = buf_maxBekanntAB
        End If
        Dim tagPurged As String = bundesland & CStr(berechnungStichtag)

        If Not datatabs.Contains(tagPurged) Then
            Dim btab As New BesTab
            Dim row As DataRow
            Dim daTab As DataTable
            Dim sSQL As String
            Dim tableName As String
            Dim wmultiDS As clsMultiDS
            ' Decoupled Lands use their own table without the subscription filters; an empty
            ' result falls through to the Bund query below, reusing the same btab object.
            If isAbgekoppelt(bundesland, berechnungStichtag, besoldungsTab) Then
                ' Rückrechnungsstichtag länderdaten als Basis
                sSQL = "SELECT top 1 id,ab,zum,Kommentar " &
                       "FROM AnpassungenLand " &
                       "WHERE year(ab) & right('00' & month(ab), 2) & right('00' & day(ab), 2) <=" & Format(berechnungStichtag, "yyyyMMdd") & " and Bundesland='" &
                       Replace(bundesland, "'", "''") & "' AND vorhanden=-1 order by ab desc,zum desc;"

                tableName = "AnpassungenLand"
                btab.bundesLand = bundesland
                wmultiDS = New clsMultiDS(sSQL, tableName, hpr5SystemConn, False, Nothing, False)

                daTab = wmultiDS.DataTable(tableName)
                If daTab.Rows.Count <> 0 Then
                    row = daTab.Rows(0)
                    btab.datum = CDate(row("ab"))
                    btab.info = "zum " & row("zum")
                    Try
                        If Not row("Kommentar") Is DBNull.Value Then
                            If row("Kommentar") <> "" Then
                                btab.info &= " " & row("Kommentar")
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    btab.id = row("id")
                    If Not IsDBNull(row("zum")) Then
                        btab.zum = row("zum")
                    End If

                    btab.ab = row("ab")
                    datatabs.Add(btab, tagPurged)
                    ' Returns at once, so the Bund block below runs only for a non-decoupled Land
                    ' or an empty Land result.
                    Return datatabs(tagPurged)
                End If
            End If

            ' Rückrechnungsstichtag bundesdaten als Basis
            Dim endAbo As System.DateTime = getEnde(bundesland)
            If endAbo <> Nothing AndAlso endAbo < berechnungStichtag Then
                berechnungStichtag = endAbo
            End If
            sSQL = "SELECT top 1 id,ab,zum,Kommentar FROM AnpassungenBund WHERE year(ab) & right('00' & month(ab), 2) & right('00' & day(ab), 2) <=" & Format(berechnungStichtag, "yyyyMMdd") & " AND vorhanden=-1 order by ab desc,zum desc;"
            tableName = "AnpassungenBund"
            btab.bundesLand = "Bund"
            wmultiDS = New clsMultiDS(sSQL, tableName, hpr5SystemConn, False, Nothing, False)
            daTab = wmultiDS.DataTable(tableName)
            If daTab.Rows.Count = 0 Then
                ' No Bund row at all: a message, Nothing returned, nothing cached.
                MsgBox("Fehler H")
                Return Nothing
            Else
                row = daTab.Rows(0)
                btab.datum = CDate(row("ab"))
                btab.info = "zum " & row("zum")
                Try
                    If Not row("Kommentar") Is DBNull.Value Then
                        If row("Kommentar") <> "" Then
                            btab.info &= " " & row("Kommentar")
                        End If
                    End If
                Catch ex As Exception

                End Try

                btab.id = row("id")
                If Not IsDBNull(row("zum")) Then
                    btab.zum = row("zum")
                End If

                btab.ab = row("ab")
                datatabs.Add(btab, tagPurged)
            End If
        End If
        Return datatabs(tagPurged)
    End Function

    ''' <summary>
    ''' Returns the end date of the Bund subscription for "Bund" and of the Land subscription for
    ''' any other name. It returns the default Date (Nothing) when there is no subscription, the end
    ''' has year 1, or an error occurs, and callers test for that with &lt;&gt; Nothing.
    ''' </summary>
    Private Function getEnde(bundesland As String) As Date
        Try
            Dim bufEndAbo As Date
            bufEndAbo = Nothing
            If bundesland = "Bund" Then
                Dim aboBund As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Bund, "")
                If Not aboBund Is Nothing Then
                    If aboBund.Ende.Year <> 1 Then
                        bufEndAbo = aboBund.Ende
                    End If
                End If
            Else
                Dim aboLand As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Land, "")
                If Not aboLand Is Nothing Then
                    If aboLand.Ende.Year <> 1 Then
                        bufEndAbo = aboLand.Ende
                    End If
                End If
            End If
            Return bufEndAbo
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decides whether a Land uses its own tables at a date. The result is True only if some
    ''' AnpassungenLand row of that Land has a sFeld date on or before the date, the Land
    ''' subscription has not ended before the date, and glob_haslandesabo is set. "Bund" is never
    ''' decoupled, and results are cached in colIsAbgekoppeltBLand.
    ''' </summary>
    Private Function isAbgekoppelt(bundesland As String, BerechnungsStichttag As Date, besoldungsTab As String) As Boolean
        If bundesland = "Bund" Then
            Return False
        Else
            Dim rowAbgekoppelt As DataRow
            Dim tabAbgekoppelt As DataTable
            ' The setting is part of the key because the calling mode decides sFeld ("ab" or
            ' "zum") and so which dates are tested.
            Dim tagPurged As String = bundesland & CStr(BerechnungsStichttag) & besoldungsTab
            If Not colIsAbgekoppeltBLand.Contains(tagPurged) Then
                ' The query has no ORDER BY. The outcome does not depend on row order, because the
                ' first qualifying row decides and the decision uses only values that are the same
                ' for every row.
                Dim wmultiDS As New clsMultiDS("Select " & sFeld & " from AnpassungenLand where Bundesland='" & Replace(bundesland, "'", "''") & "' AND not " & sFeld & " is null",
                    "AnpassungenLand", hpr5SystemConn, False, Nothing, False)
                tabAbgekoppelt = wmultiDS.DataTable("AnpassungenLand")
                For Each rowAbgekoppelt In tabAbgekoppelt.Rows
                    If BerechnungsStichttag >= CDate(rowAbgekoppelt(sFeld)) Then
                        ' Spezialfall wenn der Aboende datum vorhanden ist, müssen diese weiter benutzt werden !
                        Dim aboEnde As Date = getEnde(bundesland)
                        If aboEnde <> Nothing AndAlso aboEnde < BerechnungsStichttag Then
                            colIsAbgekoppeltBLand.Add(False, tagPurged)
                            Exit For
                        Else
                            ' Without a Land licence the Land name is stored in
                            ' noLic4Landesbesoldung for other code to read, and the Land counts as
                            ' not decoupled.
                            If Not glob_haslandesabo Then
                                noLic4Landesbesoldung = bundesland
                                colIsAbgekoppeltBLand.Add(False, tagPurged)
                                Exit For
                            Else
                                colIsAbgekoppeltBLand.Add(True, tagPurged)
                                Exit For
                            End If

                        End If
                    End If
                Next
                ' No qualifying row or an empty table means not decoupled, and that result is
                ' cached too.
                If Not colIsAbgekoppeltBLand.Contains(tagPurged) Then
                    colIsAbgekoppeltBLand.Add(False, tagPurged)
                End If
            End If
            Return colIsAbgekoppeltBLand(tagPurged)
        End If
    End Function

    ''' <summary>
    ''' Returns A04RP from besoldungRP for the record's secid, cached per table date, Land and
    ''' setting. Exactly one row is required; otherwise records dated before 01.11.2024 raise error
    ''' 102 to the caller, and later records return 0 without caching.
    ''' </summary>
    Friend Function getA4S7RP(bTab As BesTab, _
                              leaveOpen As Boolean) As Single

        Static Tab_A4RP As New Collection
        Dim rowRP As DataRow
        Dim a4rpTab As DataTable
        Dim key As String = CStr(bTab.datum) & bTab.bundesLand & bTab.besTab
        If Not Tab_A4RP.Contains(key) Then
            Dim sSQL As String = "Select A04RP from besoldungRP where secid=" & bTab.id
            Dim wmultiDS As New clsMultiDS(sSQL, "besoldungRP", hpr5SystemConn, False, Nothing, leaveOpen)
            a4rpTab = wmultiDS.DataTable("besoldungRP")
            If a4rpTab.Rows.Count = 1 Then
                rowRP = a4rpTab.Rows(0)
                Tab_A4RP.Add(rowRP("A04RP"), key)
            Else
                If bTab.datum < CDate("01.11.2024") Then
                    Err.Raise(102, , "Mindestversorgung für RP nicht vorhanden")
                Else
                    Return 0
                End If
            End If
        End If

        Return Tab_A4RP.Item(key)
    End Function

    ''' <summary>
    ''' Returns the amount of pay group besoldungsGruppe from BsgcBundesland for Land records or
    ''' from BsgC for Bund records. The group name is used directly as the column name, so it must
    ''' match a column of that table. Every amount passes through handleEinbauFaktoren and is cached
    ''' per group, table date, Land and setting.
    ''' </summary>
    Friend Function getBsgC(besoldungsGruppe As String, _
                            bTab As BesTab, _
                            leaveOpen As Boolean) As Single
        Static Tab_C As New Collection
        Dim cTab As DataTable
        Dim sSQL As String
        Dim key As String = besoldungsGruppe & CStr(bTab.datum) & bTab.bundesLand & bTab.besTab
        If Not Tab_C.Contains(key) Then
            Dim tname As String
            If bTab.bundesLand <> "Bund" Then
                sSQL = "SELECT " & besoldungsGruppe & " FROM BsgcBundesland WHERE secid=" & bTab.id
                tname = "BsgCBundesland"
            Else
                ' For global reference dates before 1 August 2008 the Bund value is not read by
                ' secid. It comes from the newest bsgc row whose ab is strictly before
                ' vmb.rgBerechnungsStichTag, the global date rather than bTab's.
                If vmb.rgBerechnungsStichTag < DateSerial(2008, 8, 1) Then
                    sSQL = "SELECT top 1 " & besoldungsGruppe & " FROM bsgc WHERE year(ab) & right('00' & month(ab), 2) & right('00' & day(ab), 2) <" & Format(vmb.rgBerechnungsStichTag,
                                                                                                                          "yyyyMMdd") &
                           " order by ab desc,zum DESC"
                Else

                    sSQL = "SELECT " & besoldungsGruppe & " FROM BsgC WHERE secid=" & bTab.id
                End If

                tname = "BsgC"
            End If
            Try
                Dim wmultiDS As New clsMultiDS(sSQL, tname, hpr5SystemConn, False, Nothing, leaveOpen)
                cTab = wmultiDS.DataTable(tname)

                If cTab.Rows.Count = 0 Then
                    ' Missing row: a message and Exit Try, so nothing is cached and 0 is returned.
                    MsgBox("Fehler C")
                    Exit Try
                Else
                    Dim bufBSG As Single = CSng(cTab.Rows.Item(0)(besoldungsGruppe))
                    bufBSG = _modBundesland.clsbundesland.handleEinbauFaktoren(bufBSG, bTab)
                    Tab_C.Add(bufBSG, key)
                End If

            Catch ex As Exception
                MsgBox("Fehler in Zeile 110: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

        End If
        If Not Tab_C.Contains(key) Then Return 0
        Return Tab_C(key)
    End Function

    ''' <summary>
    ''' Same pattern as getBsgC for BsgBBundesland or BsgB, always by secid and without the pre-2008
    ''' branch. Errors are reported by two nested handlers and leave the cache empty, so 0 is
    ''' returned.
    ''' </summary>
    Friend Function getBsgB(besoldungsGruppe As String, _
                            btab As BesTab, _
                            leaveOpen As Boolean) As Single

        Static Tab_B As New Collection
        Dim betab As DataTable
        Dim sSQL As String
        Dim key As String = besoldungsGruppe & CStr(btab.datum) & btab.bundesLand & btab.besTab
        If Not Tab_B.Contains(key) Then
            Try
                Dim tname As String
                If btab.bundesLand <> "Bund" Then
                    sSQL = "SELECT " & besoldungsGruppe & " FROM BsgBBundesland WHERE secid=" & btab.id
                    tname = "BsgBBundesland"
                Else
                    tname = "BsgB"
                    sSQL = "SELECT " & besoldungsGruppe & " FROM BsgB WHERE secid=" & btab.id
                End If
                Try
                    Dim wmultiDS As New clsMultiDS(sSQL, tname, hpr5SystemConn, False, Nothing, leaveOpen)
                    betab = wmultiDS.DataTable(tname)
                    If betab.Rows.Count = 0 Then
                        MsgBox("Fehler B")
                        Exit Try
                    Else
                        Dim bufBSG As Single = CSng(betab.Rows.Item(0)(besoldungsGruppe))
                        bufBSG = _modBundesland.clsbundesland.handleEinbauFaktoren(bufBSG, btab)
                        Tab_B.Add(bufBSG, key)
                    End If

                Catch ex As Exception
                    MsgBox("Fehler in Zeile 544: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

            Catch ex As Exception
                MsgBox("Fehler in Zeile 158: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Finally

            End Try

        End If
        If Not Tab_B.Contains(key) Then Return 0
        Return Tab_B(key)
    End Function

    ''' <summary>
    ''' Reads BsgRBundesland or BsgR like getBsgB, but exceptions show no message: they set
    ''' buf_sd_status to "Fehler" and buf_sd_fehler to the exception text for the caller, and 0 is
    ''' returned. A missing row still shows a message box.
    ''' </summary>
    Friend Function getBsgR(besoldungsGruppe As String, _
                            btab As BesTab, _
                            leaveOpen As Boolean) As Single

        Static Tab_R As New Collection
        Dim retab As DataTable
        Dim sSQL As String
        Dim key As String = besoldungsGruppe & CStr(btab.datum) & btab.bundesLand & btab.besTab
        If Not Tab_R.Contains(key) Then
            Try
                Dim tname As String
                If btab.bundesLand <> "Bund" Then
                    sSQL = "SELECT " & besoldungsGruppe & " FROM BsgRBundesland WHERE secid=" & btab.id
                    tname = "BsgRBundesland"
                Else
                    tname = "BsgR"
                    sSQL = "SELECT " & besoldungsGruppe & " FROM BsgR WHERE secid=" & btab.id
                End If
                Try
                    Dim wmultiDS As New clsMultiDS(sSQL, tname, hpr5SystemConn, False, Nothing, leaveOpen)
                    retab = wmultiDS.DataTable(tname)
                    If retab.Rows.Count = 0 Then
                        MsgBox("Fehler R")
                        Exit Try
                    Else
                        Dim bufBSG As Single = CSng(retab.Rows.Item(0)(besoldungsGruppe))
                        bufBSG = _modBundesland.clsbundesland.handleEinbauFaktoren(bufBSG, btab)
                        Tab_R.Add(bufBSG, key)
                    End If

                Catch ex As Exception
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = ex.Message
                End Try

            Catch ex As Exception
                buf_sd_status = "Fehler"
                buf_sd_fehler = ex.Message
            Finally
            End Try

        End If

        If Not Tab_R.Contains(key) Then Return 0
        Return Tab_R(key)
    End Function

    ''' <summary>
    ''' Reads BsgWBundesland or BsgW with the same lookup, Einbau factors and caching as getBsgB, in
    ''' its own cache.
    ''' </summary>
    Friend Function getBsgW(besoldungsGruppe As String, _
                            btab As BesTab, _
                            leaveOpen As Boolean) As Single

        Static Tab_W As New Collection
        Dim wetab As DataTable
        Dim sSQL As String
        Dim key As String = besoldungsGruppe & CStr(btab.datum) & btab.bundesLand & btab.besTab
        If Not Tab_W.Contains(key) Then
            Try
                Dim tname As String
                If btab.bundesLand <> "Bund" Then
                    sSQL = "SELECT " & besoldungsGruppe & " FROM BsgWBundesland WHERE secid=" & btab.id
                    tname = "BsgWBundesland"
                Else
                    tname = "BsgW"
                    sSQL = "SELECT " & besoldungsGruppe & " FROM BsgW WHERE secid=" & btab.id
                End If
                Try
                    Dim wmultiDS As New clsMultiDS(sSQL, tname, hpr5SystemConn, False, Nothing, leaveOpen)
                    wetab = wmultiDS.DataTable(tname)
                    If wetab.Rows.Count = 0 Then
                        MsgBox("Fehler W")
                        Exit Try
                    Else
                        Dim bufBSG As Single = CSng(wetab.Rows.Item(0)(besoldungsGruppe))
                        bufBSG = _modBundesland.clsbundesland.handleEinbauFaktoren(bufBSG, btab)
                        Tab_W.Add(bufBSG, key)
                    End If

                Catch ex As Exception
                    MsgBox("Fehler in Zeile 544: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

            Catch ex As Exception
                MsgBox("Fehler in Zeile 918: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Finally
            End Try

        End If

        If Not Tab_W.Contains(key) Then Return 0
        Return Tab_W(key)
    End Function

    ''' <summary>
    ''' Reads BsgVBundesland or BsgV with the same lookup, factors and caching as getBsgB; the
    ''' separate cache means a group found in several tables is stored once per table.
    ''' </summary>
    Friend Function getBsgV(besoldungsGruppe As String, _
                            btab As BesTab, _
                            leaveOpen As Boolean) As Single

        Static Tab_V As New Collection
        Dim wetab As DataTable
        Dim sSQL As String
        Dim key As String = besoldungsGruppe & CStr(btab.datum) & btab.bundesLand & btab.besTab
        If Not Tab_V.Contains(key) Then
            Try
                Dim tname As String
                If btab.bundesLand <> "Bund" Then
                    sSQL = "SELECT " & besoldungsGruppe & " FROM BsgVBundesland WHERE secid=" & btab.id
                    tname = "BsgVBundesland"
                Else
                    tname = "BsgV"
                    sSQL = "SELECT " & besoldungsGruppe & " FROM BsgV WHERE secid=" & btab.id
                End If
                Try
                    Dim wmultiDS As New clsMultiDS(sSQL, tname, hpr5SystemConn, False, Nothing, leaveOpen)
                    wetab = wmultiDS.DataTable(tname)
                    If wetab.Rows.Count = 0 Then
                        MsgBox("Fehler V")
                        Exit Try
                    Else
                        Dim bufBSG As Single = CSng(wetab.Rows.Item(0)(besoldungsGruppe))
                        bufBSG = _modBundesland.clsbundesland.handleEinbauFaktoren(bufBSG, btab)
                        Tab_V.Add(bufBSG, key)
                    End If

                Catch ex As Exception
                    MsgBox("Fehler in Zeile 544: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                End Try

            Catch ex As Exception
                MsgBox("Fehler in Zeile 918: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Finally
            End Try

        End If

        If Not Tab_V.Contains(key) Then Return 0
        Return Tab_V(key)
    End Function

    ''' <summary>
    ''' Returns the zum date that serves as the latest increase for the given setting. "zum Stichtag
    ''' gültige" gives the global reference date and a concrete table text gives its date part. The
    ''' highest-known modes give the zum of the newest row with ab on or before the reference date,
    ''' cached per date and Land, or Nothing for reference years before 2008.
    ''' </summary>
    Friend Function getMaxERHDat(ByVal Bundesland As String, BerechnungsStichttag As Date, rgBesTab As String) As Date
        Static maxErhDatumBund As New Collection
        Dim rowBES As DataRow
        Dim Tab_Besold As DataTable
        Dim wmultiDS As clsMultiDS = Nothing
        Dim zSuffix As String
        zSuffix = CStr(BerechnungsStichttag) & Bundesland & rgBesTab
        Select Case rgBesTab
            Case "zum Stichtag gültige"
                ' Returns vmb.rgBerechnungsStichTag, not the argument, so the two can differ.
                Return (vmb.rgBerechnungsStichTag)

            Case "höchste bekannte Besoldungstabelle", "höchste bekannte Erhöhung"
                Try
                    If BerechnungsStichttag.Year < 2008 Then
                        Return Nothing
                    Else
                        ' The key holds only date text and Land, because only the highest-known
                        ' modes reach this branch.
                        If Not maxErhDatumBund.Contains(CStr(BerechnungsStichttag) & Bundesland) Then
                            If Bundesland = "Bund" Then
                                ' Here the yyyyMMdd value is quoted, so both sides of <= are
                                ' eight-digit texts, which order the same way as the dates.
                                wmultiDS = New clsMultiDS("Select zum from anpassungenBund where year(ab) & right('00' & month(ab), 2) & right('00' & day(ab), 2) <='" & Format(BerechnungsStichttag, "yyyyMMdd") & "' order by ab desc, zum desc",
                                                          "anpassungenBund", hpr5SystemConn, False, Nothing, False)

                                Tab_Besold = wmultiDS.DataTable("anpassungenBund")
                                If Tab_Besold.Rows.Count > 0 Then
                                    rowBES = Tab_Besold.Rows(0)
                                    ' A zum that is not a date caches nothing; the function then
                                    ' returns Nothing and queries again on the next call.
                                    If IsDate(rowBES("zum")) Then
                                        maxErhDatumBund.Add(rowBES("zum"), CStr(BerechnungsStichttag) & Bundesland)
                                    End If
                                Else
                                    ' An empty Bund result caches Nothing, which CDate turns into
                                    ' the default Date on return.
                                    maxErhDatumBund.Add(Nothing, CStr(BerechnungsStichttag) & Bundesland)
                                End If

                            Else
                                wmultiDS = New clsMultiDS("Select zum from AnpassungenLand where Bundesland='" & Replace(Bundesland, "'", "''") & "' and year(ab) & right('00' & month(ab), 2) & right('00' & day(ab), 2) <='" & Format(BerechnungsStichttag, "yyyyMMdd") & "' order by ab desc,zum DESC",
                                                          "AnpassungenLand", hpr5SystemConn, False, Nothing, False)

                                Tab_Besold = wmultiDS.DataTable("AnpassungenLand")
                                If Tab_Besold.Rows.Count > 0 Then
                                    rowBES = Tab_Besold.Rows(0)
                                    If IsDate(rowBES("zum")) Then
                                        maxErhDatumBund.Add(rowBES("zum"), CStr(BerechnungsStichttag) & Bundesland)
                                    End If
                                Else
                                    ' With no Land row, the Bund query is added to the same
                                    ' clsMultiDS and read as a second table; if that is empty too,
                                    ' 1 January 1900 is cached.
                                    wmultiDS.Add("Select zum from anpassungenBund where year(ab) & right('00' & month(ab), 2) & right('00' & day(ab), 2) <='" & Format(BerechnungsStichttag, "yyyyMMdd") & "' order by ab desc",
                                                 "anpassungenBund", False, Nothing, True)

                                    Tab_Besold = wmultiDS.DataTable("anpassungenBund")
                                    If Tab_Besold.Rows.Count > 0 Then
                                        rowBES = Tab_Besold.Rows(0)
                                        If IsDate(rowBES("zum")) Then
                                            maxErhDatumBund.Add(rowBES("zum"), CStr(BerechnungsStichttag) & Bundesland)
                                        End If
                                    Else
                                        maxErhDatumBund.Add(DateSerial(1900, 1, 1), CStr(BerechnungsStichttag) & Bundesland)
                                    End If
                                End If
                            End If
                        End If
                        If Not maxErhDatumBund.Contains(CStr(BerechnungsStichttag) & Bundesland) Then
                            Return Nothing
                        Else
                            Return CDate(maxErhDatumBund(CStr(BerechnungsStichttag) & Bundesland))
                        End If
                    End If
                Catch ex As Exception
                    ' Any exception becomes error 911 raised to the caller.
                    Err.Raise(911, , "hpr5System.mdb ist nicht aktuell")
                End Try
            Case Else
                ' A concrete text such as "Bayern 01.03.2023" returns its last 10 characters
                ' converted to a date.
                Dim dummy = rgBesTab.Substring(rgBesTab.Length - 10)
                Return CDate(dummy)
        End Select
    End Function

    ''' <summary>
    ''' Returns an Access SQL expression that formats a date column as dd.mm.yyyy text with padded
    ''' day and month; for column ab holding 5 March 2021 it yields "05.03.2021". The field name
    ''' goes in unquoted, so it must be a valid column expression.
    ''' </summary>
    Friend Function dateToString(feldName As String) As String
        Return ("right('00' & day(" & feldName & "), 2) & '.' & " &
                "right('00' & month(" & feldName & "), 2) &  '.' & " &
                 "year(" & feldName & ")")
    End Function

    ''' <summary>
    ''' Returns the A-table amount of a pay group for record bTab, from BsgABundesland for Land
    ''' records or from BsgA with its Waehrung column for Bund records. Some group/career pairs are
    ''' first mapped to other columns. DM rows are converted and rounded without Einbau factors, and
    ''' every other row gets them; results are cached per mapped group, table date, Land and
    ''' setting.
    ''' </summary>
    Friend Function getBsgA(besoldungsGruppe As String, _
                            laufBahn As String, _
                            bTab As BesTab, _
                            leaveOpen As Boolean) As Single

        Static Tab_A As New Collection
        Dim ratab As DataTable
        Dim multibsgDS As clsMultiDS = Nothing

        ' Group PrConst.Tab_BSG(9) with career Tab_LBS(5) or (2) reads column A09m, and
        ' Tab_BSG(13) with Tab_LBS(3) or (6) reads A13g. The key is built after this mapping, so
        ' mapped and unmapped lookups are cached apart.
        If besoldungsGruppe = PrConst.Tab_BSG(9) AndAlso (laufBahn = PrConst.Tab_LBS(5) Or laufBahn = PrConst.Tab_LBS(2)) Then
            besoldungsGruppe = "A09m"
        End If

        If besoldungsGruppe = PrConst.Tab_BSG(13) AndAlso (laufBahn = PrConst.Tab_LBS(3) Or laufBahn = PrConst.Tab_LBS(6)) Then
            besoldungsGruppe = "A13g"
        End If

        Dim key As String = besoldungsGruppe & CStr(bTab.datum) & bTab.bundesLand & bTab.besTab
        Dim sSQL As String
        If Not Tab_A.Contains(key) Then
            Dim tableName As String
            If bTab.bundesLand <> "Bund" Then
                sSQL = "SELECT " & besoldungsGruppe & " FROM BsgABundesland WHERE secid=" & bTab.id
                tableName = "BsgABundesland"
            Else
                sSQL = "SELECT " & besoldungsGruppe & ",Waehrung FROM BsgA WHERE secid=" & bTab.id
                tableName = "BsgA"
            End If
            Try
                multibsgDS = New clsMultiDS(sSQL, tableName, hpr5SystemConn, False, Nothing, leaveOpen)
                ratab = multibsgDS.DataTable(tableName)
                If ratab.Rows.Count = 0 Then
                    MsgBox("Fehler A")
                    Exit Try
                Else
                    Dim bufBSG As Single = CSng(ratab.Rows.Item(0)(besoldungsGruppe))
                    If tableName = "BsgA" Then
                        If ratab.Rows(0)("Waehrung").ToString.ToUpper = "DM" Then
                            ' A DM amount of 5000 is divided by 1.95583 (2556.459…) and passed to
                            ' runden with two places.
                            Tab_A.Add(runden(CSng(bufBSG / 1.95583), 2), key)
                        Else
                            bufBSG = _modBundesland.clsbundesland.handleEinbauFaktoren(bufBSG, bTab)
                            Tab_A.Add(bufBSG, key)
                        End If
                    Else
                        bufBSG = _modBundesland.clsbundesland.handleEinbauFaktoren(bufBSG, bTab)
                        Tab_A.Add(bufBSG, key)
                    End If

                End If

            Catch ex As Exception
                ' Errors are reported, and the function returns 0 at once when nothing was cached
                ' for the key.
                MsgBox("Fehler in Zeile 198: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                If Not Tab_A.Contains(key) Then
                    Return 0
                End If
            Finally
            End Try
        End If

        If Not Tab_A.Contains(key) Then Return 0
        Return (Tab_A(key))

    End Function

    ''' <summary>
    ''' Returns the C family allowance for a pay group and record. Bavarian records with zum in 2023
    ''' or later are read per person from FamilienZuschlagBayern, using two characters of famzu as
    ''' the column, and are not cached. All other cases read by secid, or for Bund before August
    ''' 2008 by the newest row with ab before the global reference date, and are cached per group,
    ''' table date, Land and setting.
    ''' </summary>
    Friend Function getFamilienZuschlagC(ByVal besoldungsGruppe As String, bTab As BesTab, leaveOpen As Boolean,
                                         Optional famzu As String = "") As Single
        Static Tab_FAMzC As New Collection
        Dim amtTab As DataTable
        Dim keyBsgFamzc As String
        Dim sSQL As String
        Dim wmultiDS As clsMultiDS = Nothing

        keyBsgFamzc = besoldungsGruppe & CStr(bTab.datum) & bTab.bundesLand & bTab.besTab
        If Not Tab_FAMzC.Contains(keyBsgFamzc) Then
            Dim tablename As String
            Try
                If bTab.bundesLand <> "Bund" Then
                    ' Bavaria from 2023: famzu must be known and at least 17 characters long. The
                    ' characters at zero-based positions 6 and 16 form the column name, so a famzu
                    ' whose seventh character is x and seventeenth is y reads column xy.
                    If bTab.bundesLand = "Bayern" And bTab.zum.Year >= 2023 Then
                        ' Der familienzuschlag muss im bestand hinterlegt sein!
                        If famzu = "" OrElse famzu = "unbekannt" OrElse famzu.Length < 17 Then
                            Return 0
                        Else
                            Dim rFeldBayern = famzu.Substring(6, 1) & famzu.Substring(16, 1)
                            sSQL = "SELECT " & rFeldBayern & " FROM FamilienZuschlagBayern WHERE secid=" & bTab.id
                            Dim bFam As Object = hpr5SystemConn.CallSQL(sSQL, True, False)
                            ' CallSQL returns one object; only a Single or Double counts as a
                            ' value, and any other type shows an error and returns 0.
                            If TypeOf bFam Is Single Or TypeOf bFam Is Double Then
                                Return CSng(bFam)
                            Else
                                MsgBox("Fehler FamC. SID=" & bTab.id)
                                Return 0
                            End If
                        End If
                    End If
                    sSQL = "SELECT " & besoldungsGruppe & " FROM FamilienZuschlagcBundesland WHERE secid=" & bTab.id
                    tablename = "FamilienZuschlagcBundesland"
                    wmultiDS = New clsMultiDS(sSQL, tablename, hpr5SystemConn, False, Nothing, leaveOpen)
                    amtTab = wmultiDS.DataTable(tablename)
                    If amtTab.Rows.Count = 0 Then
                        MsgBox("Fehler FamC. SID=" & bTab.id)
                    Else
                        ' Berlin, PrConst.bundesLand(1), stores the amount as read; other Lands
                        ' get the Einbau factors.
                        Select Case bTab.bundesLand
                            Case PrConst.bundesLand(1) ' Berlin
                                Tab_FAMzC.Add(amtTab.Rows.Item(0)(besoldungsGruppe),
                                              keyBsgFamzc)
                            Case Else
                                Tab_FAMzC.Add(_modBundesland.clsbundesland.handleEinbauFaktoren(CSng(amtTab.Rows.Item(0)(besoldungsGruppe)), bTab),
                                              keyBsgFamzc)
                        End Select
                    End If

                Else
                    If vmb.rgBerechnungsStichTag < DateSerial(2008, 8, 1) Then
                        sSQL = "SELECT top 1 " & besoldungsGruppe & " FROM FamilienZuschlagc WHERE year(ab) & right('00' & month(ab), 2) & right('00' & day(ab), 2) <" & Format(vmb.rgBerechnungsStichTag,
                                                                                                                                        "yyyyMMdd") &
                               " order by ab desc"
                    Else
                        sSQL = "SELECT " & besoldungsGruppe & " FROM FamilienZuschlagc WHERE secid=" & bTab.id
                    End If

                    tablename = "FamilienZuschlagc"
                    wmultiDS = New clsMultiDS(sSQL, tablename, hpr5SystemConn, False, Nothing, leaveOpen)
                    amtTab = wmultiDS.DataTable(tablename)
                    If amtTab.Rows.Count = 0 Then
                        MsgBox("Fehler FamC. SID=" & bTab.id)
                    Else
                        ' Bund amounts get the Einbau factors only when the record's zum is after
                        ' 01.02.2017; this branch has no DM handling.
                        If bTab.zum > CDate("01.02.2017") Then
                            Tab_FAMzC.Add(_modBundesland.clsbundesland.handleEinbauFaktoren(CSng(amtTab.Rows.Item(0)(besoldungsGruppe)), bTab),
                                           keyBsgFamzc)
                        Else
                            Tab_FAMzC.Add(amtTab.Rows.Item(0)(besoldungsGruppe),
                                               keyBsgFamzc)
                        End If
                    End If

                End If

            Catch ex As Exception
                MsgBox("Fehler in Zeile 266: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try
        End If

        If Not Tab_FAMzC.Contains(keyBsgFamzc) Then Return 0
        Return Tab_FAMzC(keyBsgFamzc)


    End Function

    ''' <summary>
    ''' Returns the A family allowance by the rules of getFamilienZuschlagC, with these differences.
    ''' The cache key uses the module's rgBesTab.besTab instead of bTab.besTab, the cache is emptied
    ''' on each call when isEntwUmgebung is set, and Bund rows marked DM are converted and rounded.
    ''' Bavarian records from 2023 need a famzu of at least 18 characters.
    ''' </summary>
    Friend Function getFamilienZuschlagA(ByVal besoldungsGruppe As String, bTab As BesTab, leaveOpen As Boolean,
                                         Optional famzu As String = "") As Single
        Static Tab_FAMzA As New Collection
        Dim amtTab As DataTable

        Dim keyBsgFamza As String
        Dim sSQL As String
        Dim wmultiDS As clsMultiDS = Nothing

        ' rgBesTab must be set by SetBesoldungsTab beforehand; this line is outside the Try, so a
        ' missing record throws to the caller.
        keyBsgFamza = besoldungsGruppe & CStr(bTab.datum) & bTab.bundesLand & rgBesTab.besTab
        ' In the development environment a fresh Collection replaces the cache, so each call reads
        ' the database.
        If isEntwUmgebung Then
            Tab_FAMzA = New Collection
        End If
        If Not Tab_FAMzA.Contains(keyBsgFamza) Then
            Dim tablename As String

            Try
                If bTab.bundesLand <> "Bund" Then
                    If bTab.bundesLand = "Bayern" And bTab.zum.Year >= 2023 Then
                        ' Der familienzuschlag muss im bestand hinterlegt sein!
                        If famzu = "" OrElse famzu = "unbekannt" Then
                            Return 0
                        End If
                        If famzu.Length < 18 Then
                            Return 0
                        Else
                            Dim rFeldBayern = famzu.Substring(6, 1) & famzu.Substring(16, 1)
                            sSQL = "SELECT " & rFeldBayern & " FROM FamilienZuschlagBayern WHERE secid=" & bTab.id
                            Dim bFam As Object = hpr5SystemConn.CallSQL(sSQL, True, False)
                            If TypeOf bFam Is Single Or TypeOf bFam Is Double Then
                                Return CSng(bFam)
                            Else
                                MsgBox("Fehler FamA. SID=" & bTab.id)
                                Return 0
                            End If
                        End If
                    End If

                    sSQL = "SELECT " & besoldungsGruppe & " FROM FamilienZuschlagaBundesland WHERE secid=" & bTab.id
                    tablename = "FamilienZuschlagaBundesland"
                    wmultiDS = New clsMultiDS(sSQL, tablename, hpr5SystemConn, False, Nothing, leaveOpen)
                    amtTab = wmultiDS.DataTable(tablename)
                    If amtTab.Rows.Count = 0 Then
                        MsgBox("Fehler FA.")
                    Else
                        Select Case bTab.bundesLand
                            Case PrConst.bundesLand(1)

                                Tab_FAMzA.Add(amtTab.Rows.Item(0)(besoldungsGruppe), keyBsgFamza)
                            Case Else
                                Tab_FAMzA.Add(_modBundesland.clsbundesland.handleEinbauFaktoren(CSng(amtTab.Rows.Item(0)(besoldungsGruppe)), bTab), keyBsgFamza)
                        End Select
                    End If

                Else
                    sSQL = "SELECT " & besoldungsGruppe & ",Waehrung FROM FamilienZuschlaga WHERE secid=" & bTab.id
                    tablename = "FamilienZuschlagA"
                    wmultiDS = New clsMultiDS(sSQL, tablename, hpr5SystemConn, False, Nothing, leaveOpen)
                    amtTab = wmultiDS.DataTable(tablename)
                    If amtTab.Rows.Count = 0 Then
                        MsgBox("Fehler FamA. SID=" & bTab.id)
                    Else
                        ' DM rows are divided by 1.95583 and rounded without Einbau factors; euro
                        ' rows get the factors only when zum is after 01.02.2017.
                        If amtTab.Rows(0)("Waehrung").ToString.ToUpper = "DM" Then
                            Tab_FAMzA.Add(runden(CSng(amtTab.Rows.Item(0)(besoldungsGruppe) / 1.95583), 2),
                                          keyBsgFamza)
                        Else
                            If bTab.zum > CDate("01.02.2017") Then

                                Tab_FAMzA.Add(_modBundesland.clsbundesland.handleEinbauFaktoren(CSng(amtTab.Rows.Item(0)(besoldungsGruppe)), bTab), keyBsgFamza)
                            Else
                                Tab_FAMzA.Add(amtTab.Rows.Item(0)(besoldungsGruppe), keyBsgFamza)
                            End If
                        End If


                    End If


                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 266: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

        End If
        If Not Tab_FAMzA.Contains(keyBsgFamza) Then Return 0
        Return Tab_FAMzA(keyBsgFamza)
    End Function

    ''' <summary>
    ''' Returns the B family allowance with the rules of getFamilienZuschlagC: Bavaria from 2023
    ''' read per famzu, Berlin unfactored, other Lands factored, and Bund rows converted when marked
    ''' DM. Tab_FAMzB is a new local Collection on each call, so the Contains test always misses and
    ''' every call queries the database. The key reads rgBesTab.besTab, so rgBesTab must be set.
    ''' </summary>
    Friend Function getFamilienZuschlagB(ByVal besoldungsGruppe As String, bTab As BesTab, leaveOpen As Boolean,
                                         Optional famzu As String = "") As Single
        Dim FaMTab As DataTable
        Dim keyBsgFamzb As String
        Dim sSQL As String
        Dim Tab_FAMzB As Collection

        Dim wmultiDS As clsMultiDS = Nothing

        Tab_FAMzB = New Collection
        keyBsgFamzb = besoldungsGruppe & CStr(bTab.datum) & bTab.bundesLand & rgBesTab.besTab
        If Not Tab_FAMzB.Contains(keyBsgFamzb) Then
            Dim tablename As String
            Try
                If bTab.bundesLand <> "Bund" Then
                    ' Bavarian records from 2023 return inside this branch in every case, so they
                    ' never reach FamilienZuschlagBBundesland; famzu needs at least 17 characters,
                    ' with positions 6 and 16 forming the column.
                    If bTab.bundesLand = "Bayern" And bTab.zum.Year >= 2023 Then
                        ' Der familienzuschlag muss im bestand hinterlegt sein!
                        If famzu = "" OrElse famzu = "unbekannt" OrElse famzu.Length < 17 Then
                            Return 0
                        Else
                            Dim rFeldBayern = famzu.Substring(6, 1) & famzu.Substring(16, 1)
                            sSQL = "SELECT " & rFeldBayern & " FROM FamilienZuschlagBayern WHERE secid=" & bTab.id
                            Dim bFam As Object = hpr5SystemConn.CallSQL(sSQL, True, False)
                            If TypeOf bFam Is Single Or TypeOf bFam Is Double Then
                                Return CSng(bFam)
                            Else
                                MsgBox("Fehler FamB. SID=" & bTab.id)
                                Return 0
                            End If
                        End If

                    Else
                        sSQL = "SELECT " & besoldungsGruppe & " FROM FamilienZuschlagBBundesland WHERE secid=" & bTab.id
                        tablename = "FamilienZuschlagBBundesland"
                        wmultiDS = New clsMultiDS(sSQL, tablename, hpr5SystemConn, False, Nothing, leaveOpen)
                        FaMTab = wmultiDS.DataTable(tablename)
                        If FaMTab.Rows.Count = 0 Then
                            MsgBox("Fehler FamC. SID=" & bTab.id)
                        Else
                            Select Case bTab.bundesLand
                                Case PrConst.bundesLand(1)

                                    Tab_FAMzB.Add(FaMTab.Rows.Item(0)(besoldungsGruppe), keyBsgFamzb)
                                Case Else
                                    Tab_FAMzB.Add(_modBundesland.clsbundesland.handleEinbauFaktoren(CSng(FaMTab.Rows.Item(0)(besoldungsGruppe)), bTab), keyBsgFamzb)
                            End Select
                        End If
                    End If
                Else
                    sSQL = "SELECT " & besoldungsGruppe & ",Waehrung FROM FamilienZuschlagB WHERE secid=" & bTab.id
                    tablename = "FamilienZuschlagB"
                    wmultiDS = New clsMultiDS(sSQL, tablename, hpr5SystemConn, False, Nothing, leaveOpen)
                    FaMTab = wmultiDS.DataTable(tablename)
                    If FaMTab.Rows.Count = 0 Then
                        MsgBox("Fehler FB")
                    Else
                        ' DM rows are divided by 1.95583 and rounded; euro rows get the Einbau
                        ' factors only when zum is after 01.02.2017.
                        If FaMTab.Rows(0).Item("Waehrung").ToString.ToUpper = "DM" Then
                            Tab_FAMzB.Add(runden(CSng(FaMTab.Rows.Item(0)(besoldungsGruppe) / 1.95583), 2),
                                          keyBsgFamzb)
                        Else

                            If bTab.zum > CDate("01.02.2017") Then

                                Tab_FAMzB.Add(_modBundesland.clsbundesland.handleEinbauFaktoren(CSng(FaMTab.Rows.Item(0)(besoldungsGruppe)), bTab),
                                          keyBsgFamzb)
                            Else
                                Tab_FAMzB.Add(FaMTab.Rows.Item(0)(besoldungsGruppe),
                                          keyBsgFamzb)
                            End If
                        End If


                    End If
                End If

            Catch ex As Exception
                MsgBox("Fehler in Zeile 266: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try
        End If

        If Not Tab_FAMzB.Contains(keyBsgFamzb) Then Return 0
        Return Tab_FAMzB(keyBsgFamzb)

    End Function

    Friend Function getTechnikerZuschlag(ByVal besoldungsGruppe As String, bTab As BesTab) As Single

        Return 0

    End Function

    ''' <summary>
    ''' Returns a new two-element array for the newest SV row with Ab on or before Datum: element 0
    ''' is Kuerzungsfaktor (held in Tab_SV) and element 1 is Bemessungsgrundlage (held in
    ''' Tab_svFaktor). Both are converted and rounded when the row is in DM. The caches share the
    ''' key "d" + date text + rgBesTab.besTab, so rgBesTab must be set.
    ''' </summary>
    Friend Function getSV(Datum As Date, leaveOpen As Boolean) As Single()
        Static Tab_SV As New Collection
        Static Tab_svFaktor As New Collection
        Dim amtTab As DataTable
        Dim keyAmtz As String
        Dim sSQL As String

        ' A fresh array on each call, so callers can change it without touching the caches; it
        ' stays {0, 0} on any failure.
        Dim bufSV(1) As Single
        Dim wmultiDS As clsMultiDS

        keyAmtz = "d" & CStr(Datum) & rgBesTab.besTab
        bufSV.Initialize()
        If Not Tab_SV.Contains(keyAmtz) Then
            Try
                sSQL = "SELECT top 1 Bemessungsgrundlage,Kuerzungsfaktor,Ab,Waehrung " &
                           "FROM SV " &
                           "WHERE year(Ab) & right('00' & month(Ab), 2) & right('00' & day(Ab), 2) <=" & Format(Datum, "yyyyMMdd") &
                           " order by Ab desc"
                wmultiDS = New clsMultiDS(sSQL, "SV", hpr5SystemConn, False, Nothing, leaveOpen)
                amtTab = wmultiDS.DataTable("SV")
                If amtTab.Rows.Count = 0 Then
                    MsgBox("Fehler in Zeile 994: SV Daten nicht gefunden", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    Exit Try
                End If
                ' In DM a Kuerzungsfaktor of 100 is stored as runden(100 / 1.95583, 2), from
                ' 51.129….
                If amtTab.Rows(0).Item("Waehrung").ToString.ToUpper = "DM" Then
                    Tab_SV.Add(runden(CSng(amtTab.Rows.Item(0)("Kuerzungsfaktor") / 1.95583), 2), keyAmtz)
                Else
                    Tab_SV.Add(amtTab.Rows.Item(0)("Kuerzungsfaktor"), keyAmtz)
                End If
                If amtTab.Rows(0).Item("Waehrung").ToString.ToUpper = "DM" Then
                    Tab_svFaktor.Add(runden(CSng(amtTab.Rows.Item(0)("Bemessungsgrundlage") / 1.95583), 2), keyAmtz)
                Else
                    Tab_svFaktor.Add(amtTab.Rows.Item(0)("Bemessungsgrundlage"), keyAmtz)
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 406: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                bufSV(0) = 0
                bufSV(1) = 0
            End Try
        End If
        ' Returns the zero array unless both caches hold the key.
        If Not (Tab_SV.Contains(keyAmtz) AndAlso Tab_svFaktor.Contains(keyAmtz)) Then Return bufSV
        bufSV(0) = Tab_SV(keyAmtz)
        bufSV(1) = Tab_svFaktor.Item(keyAmtz)
        getSV = bufSV

    End Function

    Friend Function handleDownGradesLandesbesoldung() As Date

        Dim bdlnd As String = customer.ToUpper
        Return CDate("01.01.9999")

    End Function

    ''' <summary>
    ''' For the "zum Stichtag gültige" setting, raises the values in buf_tw by each later pay
    ''' increase from getBesTabVerlauf and, when a salary trend is set, divides the trend back out
    ''' once per applied increase. buf_tw is changed in place and also returned. In every other case
    ''' (glob_beamt or buf_besold_aus_laufbahn off, other settings, no increases) it is returned
    ''' unchanged.
    ''' </summary>
    Friend Function handleBesTabVerlauf(buf_tw As Double(,), leaveOpen As Boolean) As Double(,)
        ' 20210201 – Festbeträge/Instanz-ZV erhöhen sich erstmals nach der Rückrechnung einer Erhöhung auf den BerechnungsStichtag bzw. die Jahresultimo-Werte als höchste bekannte Besoldungs- oder Versorgungserhöhung,
        ' wenn bei der Berechnung eine Berücksichtigung von Gehaltstrends erfolgt
        If Not glob_beamt Then
            Return buf_tw
        End If
        If Not buf_besold_aus_laufbahn Then
            Return buf_tw
        End If
        If rgBesTab.besTab = "höchste bekannte Besoldungstabelle" Or rgBesTab.besTab = "höchste bekannte Erhöhung" Then
            ' es wird bereits höchste bekannte angewandt 
            Return buf_tw
        End If
        If rgBesTab.besTab = "zum Stichtag gültige" Then
            Dim c As Collection = _modBundesland.clsbundesland.getBesTabVerlauf(rgBesTab, leaveOpen)
            Dim bt As besTabVerlauf
            If c.Count = 0 Then
                Return buf_tw
            End If
            Dim zz As Integer
            Dim steigerung As Single
            ' Columns 0 to 115 are processed, each with its date buf_tws(zz); row 17 is reset to 1
            ' and then holds the product of the increase factors applied to that column.
            For zz = 0 To 115
                buf_tw(17, zz) = 1
                ' Only columns dated after the table date and in a later calendar year than
                ' rgBerechnungsStichTag are adjusted.
                If buf_tws(zz) > rgBesTab.datum And buf_tws(zz).Year > rgBerechnungsStichTag.Year Then
                    Dim anz As Integer = 0
                    For si As Integer = 1 To c.Count
                        bt = c(si)
                        ' An increase counts for a column when it is dated after the table date
                        ' and before the column's date; each one multiplies the six tariff rows
                        ' and row 17 by its factor and raises anz.
                        If bt.datum > rgBesTab.datum AndAlso buf_tws(zz) > bt.datum Then
                            anz += 1
                            steigerung = CSng(1 + bt.faktor / 100)
                            buf_tw(tariftypes.AR, zz) = buf_tw(tariftypes.AR, zz) * steigerung
                            buf_tw(tariftypes.ARH, zz) = buf_tw(tariftypes.ARH, zz) * steigerung
                            buf_tw(tariftypes.ARHNV, zz) = buf_tw(tariftypes.ARHNV, zz) * steigerung
                            buf_tw(tariftypes.ARHTOD, zz) = buf_tw(tariftypes.ARHTOD, zz) * steigerung
                            buf_tw(tariftypes.ARHZV_TOD, zz) = buf_tw(tariftypes.ARHZV_TOD, zz) * steigerung
                            buf_tw(tariftypes.ARBUV, zz) = buf_tw(tariftypes.ARBUV, zz) * steigerung
                            buf_tw(17, zz) = buf_tw(17, zz) * steigerung
                        End If
                    Next
                    ' Example: increases of 2 % and 3 % give 1.02 × 1.03 = 1.0506; with
                    ' rgGehaltsTrend 2.5 and anz 2 the rows are then divided by 1.025² = 1.050625,
                    ' a net factor of about 0.99998. Row 17 keeps 1.0506 because this step does
                    ' not touch it.
                    If rgGehaltsTrend > 0 And anz > 0 Then
                        steigerung = CSng(1 / ((1 + rgGehaltsTrend / 100) ^ anz))
                        buf_tw(tariftypes.AR, zz) = buf_tw(tariftypes.AR, zz) * steigerung
                        buf_tw(tariftypes.ARH, zz) = buf_tw(tariftypes.ARH, zz) * steigerung
                        buf_tw(tariftypes.ARHNV, zz) = buf_tw(tariftypes.ARHNV, zz) * steigerung
                        buf_tw(tariftypes.ARHTOD, zz) = buf_tw(tariftypes.ARHTOD, zz) * steigerung
                        buf_tw(tariftypes.ARHZV_TOD, zz) = buf_tw(tariftypes.ARHZV_TOD, zz) * steigerung
                        buf_tw(tariftypes.ARBUV, zz) = buf_tw(tariftypes.ARBUV, zz) * steigerung
                    End If
                End If
            Next
        End If
        Return buf_tw
    End Function

    ''' <summary>
    ''' Returns the available adjustment dates (ab, zum) for the Bund, PrConst.bundesLand(0), or one
    ''' Land: rows with a zum, vorhanden = -1 and within the subscription limits. Returns Nothing
    ''' when glob_beamt is off, when neither subscription exists, or after an error. Each DataTable
    ''' is cached per name, and the same instance goes to every caller, so one caller's changes are
    ''' seen by the next.
    ''' </summary>
    Friend Function getVorhandeneBesoldung(pBundesland As String) As DataTable
        Static datatables As New Collection
        Dim Tabellendaten As clsMultiDS
        Dim bundesland As String = pBundesland

        Try
            If Not glob_beamt Then
                Return Nothing
            Else

                Dim aboBund As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Bund, "")
                Dim aboLand As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Land, "")

                ' Here aboBund limits the Bund query and aboLand the Land query; a missing
                ' subscription limits ab to 01/01/1970 or earlier, and an ended one limits it to
                ' its end date.
                If aboBund Is Nothing And aboLand Is Nothing Then
                    Return Nothing
                End If
                Dim zusatzWHBund As String = ""
                Dim zusatzWHlaender As String = ""
                If (aboBund Is Nothing OrElse aboBund.Ende <> Nothing) Or (aboLand Is Nothing OrElse aboLand.Ende <> Nothing) Then
                    If Not aboBund Is Nothing AndAlso aboBund.Ende <> Nothing Then
                        zusatzWHBund = " AND ab <= #" & aboBund.Ende.ToString.Replace(".", "/") & "#"
                    ElseIf aboBund Is Nothing Then
                        zusatzWHBund = " AND ab <= #01/01/1970#"
                    End If
                    If Not aboLand Is Nothing AndAlso aboLand.Ende <> Nothing Then
                        zusatzWHlaender = " AND ab <= #" & aboLand.Ende.ToString.Replace(".", "/") & "#"
                    ElseIf aboLand Is Nothing Then
                        zusatzWHlaender = " AND ab <= #01/01/1970#"
                    End If
                End If

                ' The filters are rebuilt on every call, but only the first call per name uses
                ' them; later calls return the cached table.
                If Not datatables.Contains(bundesland) Then
                    If pBundesland = PrConst.bundesLand(0) Then
                        Tabellendaten = New clsMultiDS("select ab,zum from anpassungenBund " &
                                                       "where not zum is null AND vorhanden=-1 " & zusatzWHBund & " order by zum DESC",
                                                       "AnpassungenBund", hpr5SystemConn, False, Nothing, False)
                        datatables.Add(Tabellendaten.DataTable("AnpassungenBund"), bundesland)

                    Else
                        ' Land rows are ordered by ab, then zum, both descending; Bund rows are
                        ' ordered by zum only.
                        Tabellendaten = New clsMultiDS("select ab,zum from AnpassungenLand where not zum is null AND Bundesland='" & Replace(pBundesland, "'", "''") & "' AND vorhanden=-1 " & zusatzWHlaender & " order by ab DESC,zum DESC",
                                                       "AnpassungenLand", hpr5SystemConn, False, Nothing, False)
                        datatables.Add(Tabellendaten.DataTable("AnpassungenLand"), bundesland)
                    End If
                End If
            End If


            Return datatables(bundesland)

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1726: " & ex.Message & vbNewLine &
                           "Bundesland: " & pBundesland,
                          MsgBoxStyle.Information, "HPR Pensionsrückstellung")

        End Try
        Return Nothing
    End Function

End Module

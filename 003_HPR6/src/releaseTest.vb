''' <summary>
''' Runs a regression check for the pension calculation. It loads the same result tables from
''' hpr5Conn and from a duplicate Access database and compares them field by field, then calls the
''' age and vesting routines with fixed inputs and expected outputs. Every failed check ends in
''' Stop, which breaks into the debugger. The vesting cases feed get_Unverfallbarkeit only through
''' shared globals (buf_*, rgBerechnungsStichTag, isBeamtenVersorgung), so each case inherits
''' whatever the cases above it left set. The tariff checks query the system connection one table
''' per adjustment period.
''' </summary>
Module releaseTest
    ''' <summary>
    ''' mds holds the tables read through hpr5Conn and serves as the reference; vergleiche looks
    ''' each of its rows up in mdsDup, which runs the same queries against the duplicate file.
    ''' </summary>
    Dim mds As clsMultiDS
    ' für Test analog zu releaseTest
    Dim mdsDup As clsMultiDS

    Friend Sub doReleaseTest()
        Dim newLogin As clsLogin

        ' The login points at the duplicate .mdb file. Its connection is then given the .mdb
        ' provider and the login's connection string before mdsDup uses it, so mdsDup reads from
        ' that file and not from hpr5Conn.
        newLogin = New clsLogin("admin", hppw(), "", "C:\Eigene Dateien\HPR\HPR5_ReleaseTestDuplikat.mdb", getProvider("x.mdb"), "", False, False)

        Dim xMyConn As clsConn = newLogin.GetConn
        xMyConn.Provider = getProvider("x.mdb")
        xMyConn.SetConn(newLogin.GetConnStr)
        ' erste instanz
        mds = New clsMultiDS("Select * from Person", "Person", hpr5Conn, False, Nothing, False)
        ' Both instances run identical queries so vergleiche can match rows by key. The persTW
        ' query sorts by persid and alteramst on both sides.
        mdsDup = New clsMultiDS("Select * from Person", "Person", xMyConn, False, Nothing, False)
        ' weitere instanzen
        mds.Add("Select * from persErg", "PersErg", False, Nothing, False)
        mdsDup.Add("Select * from persErg", "PersErg", False, Nothing, False)

        mds.Add("Select * from persTW order by persid,alteramst", "persTW", False, Nothing, False)
        mdsDup.Add("Select * from persTW order by persid,alteramst", "persTW", False, Nothing, False)

        mds.Add("Select * from persErg2", "PersErg2", False, Nothing, False)
        mdsDup.Add("Select * from persErg2", "PersErg2", False, Nothing, False)


        ' persErg vergleichen
        vergleiche("persErg")
        ' vergleiche needs every table already added to both instances, so the Add calls must come
        ' before these calls.
        vergleiche("persErg2")
        ' The spelling "PersTW" matches the Case in vergleiche that adds AlterAmSt to the row
        ' filter.
        vergleiche("PersTW")

        ' checkUnverfallbarkeit overwrites the buf_* and rgBerechnungsStichTag globals, so
        ' anything that relies on their earlier values must run before it.
        checkF_XMin()

        checkUnverfallbarkeit()
    End Sub
    ''' <summary>
    ''' Walks the adjustment periods in AnpassungenLand. For each period with id 38 or higher it
    ''' requires ab and zum to be set and checks the per-state tables when vorhanden is true. It
    ''' then adds state-specific checks, chosen by comparing bundesland with entries of bundesLand.
    ''' Each checkBesoldung call opens its own clsMultiDS query, so one period with vorhanden set
    ''' costs nine queries before any state-specific ones.
    ''' </summary>
    Private Sub checkBesoldungstabellen()
        Dim BSGTable As clsMultiDS
        Dim drow As DataRow
        Dim itable As DataTable

        BSGTable = New clsMultiDS("SELECT * FROM AnpassungenLand", "AnpassungenLand", hpr5SystemConn, False, Nothing, False)
        For Each drow In BSGTable.DataTable("AnpassungenLand").Rows
            Dim secId As Integer = CInt(drow("id"))
            If secId >= 38 Then 'erst ab 1995 hat die Tabelle Länder-Informationen

                If IsDBNull(drow("ab")) Then Stop
                If IsDBNull(drow("zum")) Then Stop

                If CBool(drow("vorhanden")) Then
                    checkBesoldung(secId, "BSGABundesland")
                    checkBesoldung(secId, "BSGBBundesland")
                    checkBesoldung(secId, "BSGCBundesland")

                    checkBesoldung(secId, "FamilienZuschlagABundesland")
                    checkBesoldung(secId, "FamilienZuschlagBBundesland")
                    checkBesoldung(secId, "FamilienZuschlagCBundesland")
                    checkBesoldung(secId, "AmtZuBundesland")
                    checkBesoldung(secId, "TechnikerZuschlagABundesland")
                    checkBesoldung(secId, "FeuerwehrZulageBundesland")
                End If

                If drow("bundesland") = bundesLand(10) Then 'Saarland
                    checkFeuerwehrzulage(secId)
                End If

                If drow("bundesland") = bundesLand(1) Then 'Schleswig-Holstein
                    ' The outer filter admits ids from 38, but this branch and the Thüringen one
                    ' need more than 130. Periods 38 to 130 for these two states therefore get
                    ' only the common checks.
                    If secId > 130 Then 'ab 1.1.95 hat SH Versorgungsbezüge differenziert (Grundgehalt + Ruhegehaltssatz)
                        checkBesoldung(secId, "BSGRBundesland")
                        checkBesoldung(secId, "BSGWBundesland")
                    End If
                End If

                If drow("bundesland") = bundesLand(3) Then 'Thüringen
                    If secId > 130 Then 'ab 1.1.95 hat TH ein höheres Grundgehalt (BSGV) als flächendeckend
                        checkBesoldung(secId, "BSGVBundesland")
                    End If
                End If

                If drow("bundesland") = bundesLand(11) Then 'RP
                    ' The RP garage check runs for secId 66 and above, a lower threshold than the
                    ' other two states.
                    If secId > 65 Then 'ab 1.1.2004 hat RP abgesenkte Garagen-Zulage (A04RP)
                        checkBesoldungRP(secId)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Queries FeuerwehrZulageBundesland for the given secid through hpr5SystemConn into itable.
    ''' </summary>
    Private Sub checkFeuerwehrzulage(ByVal secID As Integer)
        Dim BSGTable As clsMultiDS
        Dim itable As DataTable
        Dim fehler As Single = 0

        BSGTable = New clsMultiDS("SELECT * FROM FeuerwehrZulageBundesland WHERE secid=" & secID, "FeuerwehrZulageBundesland", hpr5SystemConn, False, Nothing, False)
        itable = BSGTable.DataTable("FeuerwehrZulageBundesland")

    End Sub
    ''' <summary>
    ''' Reads only the A04RP column for one period. If no row comes back, it hits Stop and leaves.
    ''' Otherwise only Rows(0) is examined, even when several rows share the secid.
    ''' </summary>
    Private Sub checkBesoldungRP(ByVal secID As Integer)
        Dim BSGTable As clsMultiDS
        Dim idataRow As DataRow
        Dim itable As DataTable
        Dim fehler As Single = 0

        BSGTable = New clsMultiDS("SELECT A04RP FROM besoldungRP WHERE secid=" & secID, "besoldungRP", hpr5SystemConn, False, Nothing, False)
        itable = BSGTable.DataTable("besoldungRP")
        If itable.Rows.Count = 0 Then
            Stop
            Exit Sub
        End If

        idataRow = itable.Rows(0)

        'keine 0-Werte zulässig
        If idataRow("A04RP") = 0 Then Stop
    End Sub
    ''' <summary>
    ''' Loads one per-state table for a period and requires at least one row. For every table except
    ''' FeuerwehrZulageBundesland, it scans the first row's columns in table order and expects the
    ''' non-zero numeric values never to decrease. fehler keeps the last non-zero value seen.
    ''' Non-numeric cells, including DBNull, are passed over because IsNumeric is false for them.
    ''' For BSGABundesland, the ab and zum columns of that row must also be non-null.
    ''' </summary>
    Private Sub checkBesoldung(ByVal secID As Integer, ByVal table As String)
        Dim BSGTable As clsMultiDS
        Dim idataRow As DataRow
        Dim itable As DataTable
        Dim fehler As Double = 0

        BSGTable = New clsMultiDS("SELECT * FROM " & table & " WHERE secid=" & secID, table, hpr5SystemConn, False, Nothing, False)
        itable = BSGTable.DataTable(table)
        If itable.Rows.Count = 0 Then
            Stop
            Exit Sub
        End If

        If table.ToLower = "FeuerwehrZulageBundesland".ToLower Then
            Exit Sub 'fehlerprüfung nur für A3-A13
        End If
        idataRow = itable.Rows(0)
        For Each Column As DataColumn In itable.Columns
            ' Caption is lower-cased before matching, so the Case labels must be written in lower
            ' case or they never match. The empty Case bodies exclude those columns from the
            ' ordering check.
            Select Case Column.Caption.ToLower
                Case "id"
                Case "secid"
                Case "zulageart41"
                Case "mindestversorgung"
                Case "1aaaa" 'max 2012
                Case "1abb" 'max 2012
                Case "1b"
                    'spezialfall BE, BB, NI, ST, TH, only for -baby

                Case Else
                    If IsNumeric(idataRow(Column.Caption)) Then
                        ' Zero cells are skipped without updating fehler. For example, 1800, 0,
                        ' 1900 passes, and a following 1850 hits Stop because fehler then holds
                        ' 1900.
                        If idataRow(Column.Caption) = 0 Then
                            'nix
                        Else
                            'solange % wachsen gibts keine Probleme
                            If fehler > idataRow(Column.Caption) Then
                                Stop
                            End If
                            ' fehler is a Double, so the remembered value keeps double
                            ' precision.
                            fehler = idataRow(Column.Caption)
                        End If
                    End If
            End Select
        Next

        If table.ToLower = "BSGABundesland".ToLower Then
            If IsDBNull(idataRow("ab")) Then Stop
            If IsDBNull(idataRow("zum")) Then Stop
        End If
    End Sub

    ''' <summary>
    ''' Asserts get_Unverfallbarkeit verdicts for a fixed list of dates, reading "J" or "N" from its
    ''' first ByRef argument. Each case assigns only the inputs it changes and inherits the rest
    ''' from the cases above, so moving or removing a block changes the inputs of the blocks after
    ''' it. Most groups move one date by a single day to pin a boundary from both sides. The CDate
    ''' strings are day.month.year and parse correctly only under a culture with that date order.
    ''' </summary>
    Friend Sub checkUnverfallbarkeit()
        Dim version As String = ""
        Dim protokoll As String = ""
        isBeamtenVersorgung = False
        buf_sd_versregel = "Dynamik"
        buf_sd_dv = "Aktive(r)"
        ' buf_eintritt keeps 31.12.1998 for the first three cases and is first replaced in the
        ' fourth.
        buf_eintritt = CDate("31.12.1998")
        rgBerechnungsStichTag = CDate("31.12.2000")
        buf_sd_zusdat = CDate("31.12.1990")
        buf_gebdat = CDate("31.12.1965")
        ' erster Tag des Jahres
        get_Unverfallbarkeit(version, protokoll)
        If version <> "J" Then Stop

        ' Compared with the first case, only buf_sd_zusdat moves one day later, from 31.12.1990 to
        ' 01.01.1991, and the expected verdict flips from J to N.
        buf_sd_zusdat = CDate("01.01.1991")
        buf_gebdat = CDate("31.12.1965")
        ' letzter Tag des Vorjahres
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop

        ' erster Tag des Jahres
        buf_sd_zusdat = CDate("31.12.1990")
        ' This time the birth date moves one day later while buf_sd_zusdat is back at 31.12.1990.
        buf_gebdat = CDate("01.01.1966")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop

        rgBerechnungsStichTag = CDate("31.12.2000")
        buf_gebdat = CDate("31.12.1965")
        ' mindestens fünf Jahre nach Vollendung des ... Lebensjahres
        buf_sd_zusdat = CDate("31.12.1997")
        ' This is the J reference for the next three cases. Each of them moves exactly one of
        ' birth date, buf_sd_zusdat or buf_eintritt one day later and expects N.
        buf_eintritt = CDate("31.12.1988")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "J" Then Stop

        buf_gebdat = CDate("01.01.1966")
        buf_sd_zusdat = CDate("31.12.1997")
        buf_eintritt = CDate("31.12.1988")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop

        buf_gebdat = CDate("31.12.1965")
        buf_sd_zusdat = CDate("01.01.1998")
        buf_eintritt = CDate("31.12.1988")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop

        buf_gebdat = CDate("31.12.1965")
        buf_sd_zusdat = CDate("31.12.1997")
        buf_eintritt = CDate("01.01.1989")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop

        rgBerechnungsStichTag = CDate("31.12.2013")
        buf_sd_zusdat = CDate("31.12.2012")
        buf_gebdat = CDate("31.12.1975")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop

        ' drei Jahre nach vollendung des 30... lj
        rgBerechnungsStichTag = CDate("01.01.2014")
        ' Worked case: buf_sd_zusdat 01.01.2009 is exactly five years before the reference date
        ' 01.01.2014, and the birth date 01.01.1989 gives age 25 on that date; expected J.
        buf_sd_zusdat = CDate("01.01.2009")
        buf_gebdat = CDate("01.01.1989")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "J" Then Stop
        ' The same birth and buf_sd_zusdat are tested on 31.12.2008 and then on 01.01.2009, so a
        ' one-day change of the reference date must turn N into J.
        rgBerechnungsStichTag = CDate("31.12.2008")
        buf_gebdat = CDate("01.01.1984")
        buf_sd_zusdat = CDate("01.01.2004")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop
        rgBerechnungsStichTag = CDate("01.01.2009")
        buf_gebdat = CDate("01.01.1984")
        buf_sd_zusdat = CDate("01.01.2004")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "J" Then Stop
        ' Keeps the reference date 01.01.2009 from the case above. Only buf_sd_zusdat changes, to
        ' the day after birth, and the expected verdict is N.
        buf_gebdat = CDate("01.01.1984")
        buf_sd_zusdat = CDate("02.01.1984")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop

        rgBerechnungsStichTag = CDate("31.12.2017")
        buf_gebdat = CDate("01.01.1997")
        buf_sd_zusdat = CDate("01.01.2005")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop
        ' Birth 01.01.1997 gives age 21 on 01.01.2018, with buf_sd_zusdat three years earlier;
        ' expected J. The next two cases move the birth date, then buf_sd_zusdat, one day later
        ' and each expects N.
        rgBerechnungsStichTag = CDate("01.01.2018")
        buf_gebdat = CDate("01.01.1997")
        buf_sd_zusdat = CDate("01.01.2015")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "J" Then Stop
        buf_gebdat = CDate("02.01.1997")
        buf_sd_zusdat = CDate("01.01.2015")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop
        buf_gebdat = CDate("01.01.1997")
        buf_sd_zusdat = CDate("02.01.2015")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop

        ' Erweiterung zeitlich eingegrenzt für 30 Jahre
        rgBerechnungsStichTag = CDate("01.01.2019")
        buf_gebdat = CDate("01.01.1998")
        buf_sd_zusdat = CDate("01.01.2016")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "J" Then Stop
        ' keine Ende-Regelung, aber logisch: wieso sollte Verfallbarkeit alle 30 Jahre nach Vollendung eintreten. Bsp: AnD, wird mit 90 Jahren plötzlich Verfallbar ???
        rgBerechnungsStichTag = CDate("01.01.2021")
        ' Same pattern shifted: birth 01.01.2000 gives age 21 on 01.01.2021, with buf_sd_zusdat
        ' three years before; J. The reference date one day earlier, the birth date one day later
        ' and buf_sd_zusdat one day later each expect N.
        buf_gebdat = CDate("01.01.2000")
        buf_sd_zusdat = CDate("01.01.2018")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "J" Then Stop
        rgBerechnungsStichTag = CDate("31.12.2020")
        buf_gebdat = CDate("01.01.2000")
        buf_sd_zusdat = CDate("01.01.2018")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop
        rgBerechnungsStichTag = CDate("01.01.2021")
        buf_gebdat = CDate("02.01.2000")
        buf_sd_zusdat = CDate("01.01.2018")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop
        rgBerechnungsStichTag = CDate("01.01.2021")
        buf_gebdat = CDate("01.01.2000")
        buf_sd_zusdat = CDate("02.01.2018")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop

        ' 30 Jahre rückwirkend
        rgBerechnungsStichTag = CDate("01.01.2024")
        ' Birth 01.01.2003 gives age 21 on 01.01.2024, with buf_sd_zusdat 01.01.2021; expected J.
        ' Moving either date one day later expects N.
        buf_gebdat = CDate("01.01.2003")
        buf_sd_zusdat = CDate("01.01.2021")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "J" Then Stop
        rgBerechnungsStichTag = CDate("01.01.2024")
        buf_gebdat = CDate("02.01.2003")
        buf_sd_zusdat = CDate("01.01.2021")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop
        rgBerechnungsStichTag = CDate("01.01.2024")
        buf_gebdat = CDate("01.01.2003")
        buf_sd_zusdat = CDate("02.01.2021")
        get_Unverfallbarkeit(version, protokoll)
        If version <> "N" Then Stop
    End Sub
    ''' <summary>
    ''' Checks F_XMin on both sides of each change in its result. It expects 30 up to 31.12.2000, 28
    ''' from 01.01.2001, 27 from 01.01.2009 and 23 from 01.01.2018, plus one date inside each range.
    ''' </summary>
    Friend Sub checkF_XMin()
        If F_XMin("03.03.1999") <> 30 Then Stop


        If F_XMin("31.12.2000") <> 30 Then Stop
        If F_XMin("01.01.2001") <> 28 Then Stop
        If F_XMin("03.03.2005") <> 28 Then Stop
        If F_XMin("31.12.2008") <> 28 Then Stop
        If F_XMin("01.01.2009") <> 27 Then Stop
        If F_XMin("03.03.2012") <> 27 Then Stop
        If F_XMin("31.12.2017") <> 27 Then Stop
        If F_XMin("01.01.2018") <> 23 Then Stop
        If F_XMin("01.03.2022") <> 23 Then Stop

    End Sub
    ''' <summary>
    ''' For each row of the table in mds, finds the counterpart in mdsDup by setting the RowFilter
    ''' of the duplicate table's DefaultView and taking the first visible row. It then compares the
    ''' columns as the Select directs. Most columns are compared as text after prefixing "", which
    ''' turns DBNull into an empty string, so a null on one side and a value on the other shows up
    ''' as a difference instead of an exception. Setting RowFilter changes the DefaultView for every
    ''' other user of that table.
    ''' </summary>
    Private Sub vergleiche(ByVal TableName As String)
        Dim diffRow As DataRow
        Dim drow As DataRow
        Dim dTable As DataTable
        Dim dView As DataView
        Dim fieldName As String

        dTable = mds.DataTable(TableName)
        dView = mdsDup.DataTable(TableName).DefaultView
        ' keine Einträge vorhanden --> TableSchema ist OK, ist ja immer

        'alle einträge miteinander vergleichen
        For Each drow In dTable.Rows
            Select Case TableName
                Case "PersTW"
                    ' PersTW holds several rows per person, so AlterAmSt narrows the match to one
                    ' age. The other tables are matched by Persid alone.
                    dView.RowFilter = "Persid=" & drow("persid") & " AND AlterAmSt=" & drow("AlterAmSt")
                Case Else
                    dView.RowFilter = "Persid=" & drow("persid")
            End Select
            ' Only the first row passing the filter is compared.
            diffRow = dView(0).Row

            ' durch alle felder der tabelle durchgehen
            For Each dcol As DataColumn In dTable.Columns
                fieldName = dcol.Caption
                ' Case labels with an empty body leave that column out of the comparison.
                Select Case fieldName
                        ' nicht vergleichen
                    Case "id"
                    Case "altersVerschiebung"
                    Case "zufTw"
                    Case "zufBw"
                    Case "zufATZ"
                    Case "ErgZinsGrundlage" ' letzten FJ werden Zinssteigerungen eingerechnet (Berufsbezogener Abschlag)
                    Case "ergPrognoseText"
                    Case "ATZPrognoseAbFJ", "JubiPrognoseAbFJ", "mitPrognoseAbFJ"
                    Case "VersionGerechnet"
                    Case "ergbundesland"
                        ' VGMeth
                    Case "ErgJahresgehalt"
                    Case "ErgKoPraemieVorsorge"
                    Case "ergAlterVT"
                    Case "ergPrognoseTextBeih"
                    Case "ErgTZfaktor", "ErgKuerzfaktor"
                        ' The person's group and versorgungsart are looked up in mds by persid.
                        ' The factor columns are compared only for the four listed groups and only
                        ' when versorgungsart is not "Dynamik". A DBNull on either side is written
                        ' back into the row as 1 before comparing, so a null and a 1 count as
                        ' equal.
                        If {"Aktive(r)", "Beamte auf Zeit", "ehem. Aktive(r)", "Invalide"}.Contains(mds.DataTable("person").Select("id=" & drow("persid"))(0)("personengruppe")) Then
                            If mds.DataTable("person").Select("id=" & drow("persid"))(0)("versorgungsart") = "Dynamik" Then
                            Else
                                If IsDBNull(drow(fieldName)) Then drow(fieldName) = 1
                                If IsDBNull(diffRow(fieldName)) Then diffRow(fieldName) = 1
                                If "0" & drow(fieldName) <> "0" & diffRow(fieldName) Then
                                    Stop
                                End If
                            End If
                        End If
                    Case "ErgKoPraemieVorsorge"
                        drow(fieldName) = CInt(drow(fieldName))
                        diffRow(fieldName) = CInt(diffRow(fieldName))
                        If "0" & drow(fieldName) <> "0" & diffRow(fieldName) Then
                            Stop
                        End If

                        ' Aktive konstanter VSatz als später
                    Case "ErgVersorgungssatz"
                    Case "ErgUnverfallbarGrund"
                        ' kfz aus Gründen der Unverfallbarkeit, zum Test Ausblenden
                    Case "ErgBilanzmonat"
                    Case "pfaktor" : Case "bwg2" : Case "twg2" : Case "zufBw" : Case "zufTw" : Case "zufATZ"
                        ' Endalter
                    Case "ErgEndalter", "ErgRenteAb"
                        ' For the four listed groups, only a difference between values that read
                        ' as numbers once "0" is prefixed hits Stop. For all other groups, only a
                        ' difference between non-numeric values does. Example: an empty end age on
                        ' one side and 67 on the other compares "0" with "067" and stops for an
                        ' active person.
                        If {"Aktive(r)", "Beamte auf Zeit", "ehem. Aktive(r)", "Invalide"}.Contains(mds.DataTable("person").Select("id=" & drow("persid"))(0)("personengruppe")) Then
                            'aktive
                            If IsNumeric("0" & diffRow(fieldName)) AndAlso IsNumeric("0" & drow(fieldName)) Then
                                If "0" & drow(fieldName) <> "0" & diffRow(fieldName) Then
                                    Stop
                                End If
                            Else
                                If "" & drow(fieldName) <> "" & diffRow(fieldName) Then

                                End If
                            End If
                        Else
                            ' Versorgungsempfänger
                            If IsNumeric("0" & diffRow(fieldName)) AndAlso IsNumeric("0" & drow(fieldName)) Then
                                If "0" & drow(fieldName) <> "0" & diffRow(fieldName) Then

                                End If
                            Else
                                If "" & diffRow(fieldName) <> "" & drow(fieldName) Then Stop
                            End If
                        End If
                    ' Every column not named above must match exactly as text.
                    Case Else
                        If "" & diffRow(fieldName) <> "" & drow(fieldName) Then
                            Stop 'Abweichung
                        End If
                End Select
            Next dcol
        Next
    End Sub
    ''' <summary>
    ''' Runs get_Unverfallbarkeit for several date sets and writes the verdict and reason into
    ''' lab_Unverfallbar and lab_Unverfallbargrund without comparing them. It then asserts
    ''' fn_KurzSVR_neu results rounded to five decimals. Inputs are shared globals, so each case
    ''' inherits what it does not reassign. buf_eintritt is not set before the sea-service block, so
    ''' the earlier cases use whatever value it already holds.
    ''' </summary>
    Friend Sub testUnverfallbarkeit()
        Dim lcache As New cache

        ' Abfindung Dynamik-Änderung möglich bis zum Ruhestand. 
        ' dh. Antrag auch bei Reduzierung des Ruhegehalts möglich
        buf_sd_dv = "Aktive(r)"
        rgBerechnungsStichTag = CDate("31.12.2015")
        isBeamtenVersorgung = False

        ' 31-- 31
        buf_sd_zusdat = CDate("31.12.2010")
        buf_gebdat = CDate("31.12.1990")
        ' The first three cases use the reference date 31.12.2015 and move buf_sd_zusdat or the
        ' birth date across a year end by one day.
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)

        ' 1- 31
        buf_sd_zusdat = CDate("1.1.2011")
        buf_gebdat = CDate("31.12.1985")
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)

        ' 31- 1
        buf_sd_zusdat = CDate("31.12.2010")
        buf_gebdat = CDate("1.1.1991")
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)

        ' Binnenschifffahrtsversorgung
        rgBerechnungsStichTag = CDate("31.12.2008")
        buf_sd_zusdat = CDate("31.12.2003")
        buf_gebdat = CDate("31.12.1978")
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)
        buf_sd_zusdat = CDate("1.1.2004")
        buf_gebdat = CDate("31.12.1978")
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)
        buf_sd_zusdat = CDate("31.12.2003")
        buf_gebdat = CDate("1.1.1979")
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)


        ' Seebetriebsversorgung 3 Jahre vor Vollendung
        ' ab 1.1.1990
        rgBerechnungsStichTag = CDate("31.12.2010")
        buf_sd_zusdat = CDate("31.12.2000")
        buf_gebdat = CDate("31.12.1975")
        buf_eintritt = CDate("31.12.2000")
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)

        buf_sd_zusdat = CDate("31.12.2000")
        buf_gebdat = CDate("31.12.1980")
        buf_eintritt = CDate("31.12.1998")
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)

        ' These are the first sea-service inputs with the reference date one day earlier. The case
        ' after this one repeats the second set with buf_eintritt one day earlier.
        rgBerechnungsStichTag = CDate("30.12.2010")
        buf_sd_zusdat = CDate("31.12.2000")
        buf_gebdat = CDate("31.12.1975")
        buf_eintritt = CDate("31.12.2000")
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)
        rgBerechnungsStichTag = CDate("31.12.2010")
        buf_sd_zusdat = CDate("31.12.2000")
        buf_gebdat = CDate("31.12.1980")
        buf_eintritt = CDate("30.12.1998")
        get_Unverfallbarkeit(lab_Unverfallbar, lab_Unverfallbargrund)

        ' These globals feed fn_KurzSVR_neu, and the same lcache instance is passed to every call
        ' below.
        rgSvAnrechEUR = 80
        anrSVProzent = 80
        buf_zulage = ""
        buf_gebdat = CDate("31.12.1980")
        buf_sd_dv = "Aktive(r)"
        buf_kuerzErrechnen = False
        buf_laufbahn = ""

        ' Rounding to five places means only a difference of at least about 0.000005 from 0.79197
        ' triggers Stop.
        If Math.Round(fn_KurzSVR_neu(1000, 65, False, 100, lcache), 5) <> 0.79197 Then Stop
        ' letzter Tag des Vorjahres
        buf_gebdat = CDate("31.12.1950")
        If Math.Round(fn_KurzSVR_neu(1000, 65, False, 100, lcache), 5) <> 0.77583 Then Stop
        If Math.Round(fn_KurzSVR_neu(1000, 66, False, 100, lcache), 5) <> 0.76776 Then Stop
        ' Age argument 60 with birth 1950 is expected to give the same 0.79197 as the first call
        ' with birth 1980.
        If Math.Round(fn_KurzSVR_neu(1000, 60, False, 100, lcache), 5) <> 0.79197 Then Stop

        ' +Feuerwehrzulage
        buf_zulage = "Feuerwehrzulage"
        ' Setting buf_zulage lowers the expected value for the same inputs from 0.77583 to
        ' 0.75969.
        If Math.Round(fn_KurzSVR_neu(1000, 65, False, 100, lcache), 5) <> 0.75969 Then Stop
        ' Setting buf_Altersrente_ab to 66 is expected to leave the result unchanged at 0.75969.
        buf_Altersrente_ab = 66
        If Math.Round(fn_KurzSVR_neu(1000, 65, False, 100, lcache), 5) <> 0.75969 Then Stop

    End Sub
End Module

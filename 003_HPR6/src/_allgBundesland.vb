' Holds the per-state pension calculation rules. The abstract base keeps shared state (the state
' index, minimum service and age limits, allowance constants, adjustment factors and six
' adjustment dates) and supplies cached database lookups that subclasses may override. A subclass
' constructor sets index first and then calls initParent, because initParent reads index both for
' the status text and for the factor table. The lookups fill module-level caches keyed by date,
' state and table id, so each distinct query runs at most once per key. _Bund sets the federal
' values and reads the federal tables.
Imports HPR6.PrConst

Public MustInherit Class _allgBundesland

    'modul für die Unterscheidung der Berechnungsarten
    'von den Bundesländer hier initialisieren
    Protected index As Integer = -1
    ''' <summary>
    ''' Minimum service years and ages returned by the four mindest…45 accessors; 45 and 65 apply
    ''' unless a subclass assigns other values.
    ''' </summary>
    Protected privANTrDienstjahre As Integer = 45
    Protected privANTrAlter As Integer = 65
    Protected privANTfDienstjahre As Integer = 45
    Protected privANTfAlter As Integer = 65
    ''' <summary>
    ''' Allowance constants; the base class never assigns them, and _Bund fills them in initBAZ.
    ''' </summary>
    Friend basisWert8BAZ As Single
    Friend steigerungBAZ As Single
    Friend maxWertBAZ As Single

    ''' <summary>
    ''' Ten factors built by initBeamtenvektoren and handed out as the same array by getAnpFaktoren,
    ''' so a caller that changes an element changes it for every later caller.
    ''' </summary>
    Private anpFaktor() As Single

    ''' <summary>
    ''' Minimum pension settings: pay group, factor, fixed amount and optional minimum amount, which
    ''' getA4Betrag combines into one figure.
    ''' </summary>
    Friend mb As New MindestVersorgungAusEndstufe.Mindestversorgung

    Friend privStichtag As Date
    Friend besTabID As Integer
    ''' <summary>
    ''' Adjustment dates assigned by the subclass constructor after initParent; getAnpassungen
    ''' compares the calculation date against them.
    ''' </summary>
    Protected d1 As Date
    Protected d2 As Date
    Protected d3 As Date
    Protected d4 As Date
    Protected d5 As Date
    Protected d6 As Date

    Friend MustOverride Function getRenteAbFeuerwehr(laufbahn As String, gebdat As String) As Integer
    Friend MustOverride Function getAbschlagsAlterDienstunfähigkeit(jahr As Integer) As Integer
    Friend MustOverride Function handleEinbauFaktoren(betrag As Single, bTab As systemTabellen.BesTab) As Single

    ''' <summary>
    ''' index must already be set, since the status label and the index 11 branch in
    ''' initBeamtenvektoren both use it; besTabID is taken from the current systemTabellen.rgBesTab,
    ''' not from stichtag.
    ''' </summary>
    Protected Sub initParent(stichtag As Date)
        frmBestandFunc.globFrmBestand.statusBundesland.Text = PrConst.bundesLand(index)
        initBeamtenvektoren()
        privStichtag = stichtag
        besTabID = systemTabellen.rgBesTab.id
    End Sub

    ''' <summary>
    ''' The four texts must match the cases tested in getA4Betrag exactly, or a selection falls
    ''' through to the unmarried branch.
    ''' </summary>
    Friend Overridable Function getFamZuComboBoxItems(bTab As systemTabellen.BesTab) As String()
        Dim er(3) As String
        er(0) = "unbekannt"
        er(1) = "ledig"
        er(2) = "verheiratet"
        er(3) = "verh. beide im öff. Dienst"
        Return er
    End Function

    ''' <summary>
    ''' Caches per id under the key "i" &amp; id; exactly one row stores the text "0" followed by
    ''' the column value, so a null column becomes "0" and the Single return converts it. Zero rows,
    ''' several rows or an exception all store 0, and that result stays cached, so the query is not
    ''' repeated.
    ''' </summary>
    Friend Function getGehaltFMindestbetrag(bestabid As Integer) As Single
        If Not cacheMindestbetrag.Contains("i" & bestabid) Then
            Try
                Dim r As System.Data.DataRow
                Dim ds As New clsMultiDS("Select mindestversorgung From bsgAbundesland WHERE secid= " & bestabid, "bsgABundesland", hpr5SystemConn, False)
                Dim tab As System.Data.DataTable = ds.DataTable("bsgaBundesland")
                If tab.Rows.Count = 1 Then
                    r = tab.Rows(0)
                    cacheMindestbetrag.Add("0" & r.Item("mindestversorgung"), "i" & bestabid)
                Else
                    cacheMindestbetrag.Add(0, "i" & bestabid)
                End If

            Catch ex As Exception
                cacheMindestbetrag.Add(0, "i" & bestabid)
            End Try
        End If
        Return cacheMindestbetrag.Item("i" & bestabid)
    End Function

    Friend Function mindestDienstjahre45() As Integer
        Return privANTrDienstjahre
    End Function

    Friend Function mindestAlter45() As Integer
        Return privANTrAlter
    End Function
    Friend Function mindestDienstjahreFWB45() As Integer
        Return privANTfDienstjahre
    End Function

    Friend Function mindestAlterFWB45() As Integer
        Return privANTfAlter
    End Function

    Friend Function name() As String
        Return PrConst.bundesLand(index)
    End Function

    Friend Function getAnpFaktoren() As Single()
        Return anpFaktor
    End Function

    Private Sub initBeamtenvektoren()

        ' Index 0 is the neutral factor 1.0; only entries 4 and 5 differ between index 11 and all
        ' other states, and entries 8 and 9 are equal.
        ReDim anpFaktor(9)
        anpFaktor(0) = 1.0
        anpFaktor(1) = 0.99458
        anpFaktor(2) = 0.98917
        anpFaktor(3) = 0.98375
        If index = 11 Then
            anpFaktor(4) = 0.97883
            anpFaktor(5) = 0.97393
        Else
            anpFaktor(4) = 0.97833
            anpFaktor(5) = 0.97292
        End If
        anpFaktor(6) = 0.9675
        anpFaktor(7) = 0.96208
        anpFaktor(8) = 0.95667
        anpFaktor(9) = 0.95667
    End Sub

    ''' <summary>
    ''' Returns a Collection of besTabVerlauf entries keyed "i" &amp; date, built from the table
    ''' rows dated on or after bTab.datum. Each entry's faktor is the percent change of A09 against
    ''' the previous row. The whole collection is cached per date and state; on an error a message
    ''' appears, nothing is cached and the result is Nothing.
    ''' </summary>
    Friend Overridable Function getBesTabVerlauf(bTab As systemTabellen.BesTab, leaveopen As Boolean) As Collection
        Const cacheprefix = "BTV"
        Dim s As String = cacheprefix & bTab.datum & bTab.bundesLand & "A" 'A Bestand B aktiv

        Dim x As New Collection
        Dim z As systemTabellen.besTabVerlauf = Nothing
        Dim sta, t As String
        sta = ""
        Dim f As Single = 0
        t = ""
        Try
            If Not cacheBesTabVerlauf.Contains(s) Then
                ' Dates are compared as yyyyMMdd text built from year, month and day, so the text
                ' order matches the date order; sorting by ab and then zum fixes which row counts
                ' as the previous one.
                sta = "Select A09,zum,ab from bsgaBundesland WHERE" &
                    " year(zum) & right('00' & month(zum), 2) & right('00' & day(zum), 2) >='" & Format(bTab.datum, "yyyyMMdd") &
                    "' AND Bundesland='" & Replace(bTab.bundesLand, "'", "''") & "' order by ab, zum"
                t = "bsgaBundesland"
                Dim ds As New clsMultiDS(sta, t, hpr5SystemConn, False, , leaveopen)
                Dim r As System.Data.DataRow
                Dim tab As System.Data.DataTable = ds.DataTable(t)


                Dim tabv As New Collection
                For Each r In tab.Rows()
                    z = New systemTabellen.besTabVerlauf()
                    z.datum = r.Item("zum")
                    ' A row dated exactly at bTab.datum, the first row (f is still 0) and any row
                    ' with A09 = 0 get faktor 0. Otherwise previous 2000 and current 2050 give
                    ' (2050/2000 − 1) × 100 = 2.5.
                    If z.datum = bTab.datum Then
                        z.faktor = 0

                    ElseIf r.Item("A09") = 0 Or f = 0 Then
                        z.faktor = 0
                    Else
                        z.faktor = (r.Item("A09") / f - 1) * 100   'in % !!!!
                    End If
                    ' f moves on for every row, including rows given faktor 0, so the next row is
                    ' always compared with the one directly before it.
                    f = r.Item("A09")
                    ' When several rows share a date, only the first is kept, but its A09 value
                    ' has already been replaced in f by each later duplicate.
                    If Not tabv.Contains("i" & z.datum) Then
                        tabv.Add(z, "i" & z.datum)
                    End If

                Next

                cacheBesTabVerlauf.Add(tabv, s)
            End If

            Return cacheBesTabVerlauf(s)

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1411: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' The cache key combines date, state and table name, while the query uses bTab.id. No row
    ''' caches 0; an exception shows a message and returns 0 without caching, so the query is tried
    ''' again on the next call.
    ''' </summary>
    Friend Overridable Function getFeuerWehrZulage(bTab As systemTabellen.BesTab, leaveOpen As Boolean) As Single

        Dim s As String = "FWZ" & bTab.datum & bTab.bundesLand & bTab.besTab
        If Not cacheFeuerwehrZulage.Contains(s) Then
            Try
                Dim ds As New clsMultiDS("SELECT Zulage FROM FeuerWehrZulageBundesland WHERE secid=" & bTab.id, "FeuerWehrZulageBundesland", hpr5SystemConn, False,, leaveOpen)
                Dim tab As System.Data.DataTable = ds.DataTable("FeuerWehrZulageBundesland")
                Dim f As Single
                If tab.Rows.Count = 0 Then
                    cacheFeuerwehrZulage.Add(0, s)
                    Return 0
                End If
                f = tab.Rows(0).Item("Zulage")
                cacheFeuerwehrZulage.Add(f, s)
            Catch ex As Exception
                MsgBox("Fehler in Zeile 88: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                Return 0
            End Try
        End If
        Return cacheFeuerwehrZulage(s)
    End Function

    ''' <summary>
    ''' Result = round((base + family supplement) × mb.faktor + mb.betrag, 2). The base is
    ''' mb.mindestBetrag when it is positive, otherwise the pay amount for mb.besoldungsgruppe. For
    ''' example, with base 3000, no supplement, faktor 0.65 and betrag 30.68, the result is 1950 +
    ''' 30.68 = 1980.68.
    ''' </summary>
    Friend Overridable Function getA4Betrag(btab As systemTabellen.BesTab, leaveOpen As Boolean) As Single
        Dim ergebnis As Single
        Dim zk As Single
        Select Case vmb.buf_familienzuschlag
            Case "verheiratet"
                'volle fam zulage für verh.
                zk = systemTabellen.getFamilienZuschlagA(mb.besoldungsgruppe, btab, leaveOpen)
            ' Both spouses in public service gives half of the married supplement.
            Case "verh. beide im öff. Dienst"
                'halbe fam zulage für verh.
                zk = systemTabellen.getFamilienZuschlagA(mb.besoldungsgruppe, btab, leaveOpen) / 2
            Case Else
                Select Case True
                    ' Only for Bayern from 2023 do other statuses get a supplement, and then the
                    ' status text itself is passed to the lookup; every other case gets 0.
                    Case btab.bundesLand = "Bayern" And btab.zum.Year >= 2023
                        'hier <>Lebensalter abhängig!
                        zk = systemTabellen.getFamilienZuschlagA(mb.besoldungsgruppe, btab, leaveOpen, vmb.buf_familienzuschlag)
                    Case Else
                        zk = 0
                End Select
        End Select
        If mb.mindestBetrag > 0 Then
            ergebnis = (mb.mindestBetrag + zk) * mb.faktor
        Else
            ergebnis = (systemTabellen.getBsgA(mb.besoldungsgruppe, "", btab, leaveOpen) + zk) * mb.faktor
        End If
        ergebnis = General.runden(ergebnis + mb.betrag, 2)
        Return ergebnis
    End Function
    ''' <summary>
    ''' Adds the retirement years and then the extra months to the birth date; any date not on the
    ''' 1st moves to the 1st of the following month. For example, born 15.03.1960 (not FWB): 66
    ''' years 4 months gives 15.07.2026, which becomes 01.08.2026. For FWB, a birth in 1952 also
    ''' uses the birth month.
    ''' </summary>
    Friend Overridable Function getRentenEintrittsDatumEcht(gebDat As Date, isFWB As Boolean, n45Dj As Boolean) As Date
        Dim j, m As Single
        If isFWB Then
            j = getJahreEAFWB(gebDat.Year)
            m = getMonateEAFWB(gebDat)
        Else
            j = getJahreEA(gebDat.Year)
            m = getMonateEA(gebDat.Year)
        End If
        Dim ergebnis As Date = DateAdd(DateInterval.Year, j, gebDat)
        If m > 0 Then
            ergebnis = DateAdd(DateInterval.Month, m, ergebnis)
        End If
        If gebDat.Day <> 1 Then
            ergebnis = DateAdd(DateInterval.Month, 1, ergebnis)
            ergebnis = DateSerial(ergebnis.Year, ergebnis.Month, 1)
        End If
        Return ergebnis
    End Function

    Public Overridable Function mindestVersorgungFuerTeilzeitBeachten() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The three ranges cover every year: up to 1957 gives 65, 1958–1963 gives 66 and from 1964 on
    ''' gives 67.
    ''' </summary>
    Protected Overridable Function getJahreEA(gebjahr As Integer) As Integer
        If gebjahr < 1958 Then
            Return 65
        End If
        If gebjahr > 1957 And gebjahr < 1964 Then
            Return 66
        End If
        If gebjahr > 1963 Then
            Return 67
        End If
    End Function
    ''' <summary>
    ''' Adds months on top of getJahreEA; 1958 and 1964 on get 0 extra months because the year count
    ''' has already risen.
    ''' </summary>
    Protected Overridable Function getMonateEA(gebjahr As Integer) As Integer
        Select Case gebjahr
            Case Is < 1947 : Return 0
            Case 1947 : Return 1
            Case 1948 : Return 2
            Case 1949 : Return 3
            Case 1950 : Return 4
            Case 1951 : Return 5
            Case 1952 : Return 6
            Case 1953 : Return 7
            Case 1954 : Return 8
            Case 1955 : Return 9
            Case 1956 : Return 10
            Case 1957 : Return 11
            Case 1959 : Return 2
            Case 1960 : Return 4
            Case 1961 : Return 6
            Case 1962 : Return 8
            Case 1963 : Return 10
            Case Else : Return 0
        End Select
    End Function

    Protected Overridable Function getJahreEAFWB(gebjahr As Integer) As Integer
        If gebjahr < 1958 Then
            Return 60
        End If
        If gebjahr > 1963 Then Return 62
        Return 61
    End Function

    Protected Overridable Function getMonateEAFWB(gebdat As Date) As Integer
        Select Case gebdat.Year
            ' Together with getJahreEAFWB: 1952 depends on the birth month, from June on 6 months.
            ' 1957 gives 60 years 11 months, 1958 gives 61 years 0 months, and 1964 on gives 62
            ' years with no months.
            Case Is < 1952 : Return 0
            Case 1952
                Select Case gebdat.Month
                    Case 1 : Return 1
                    Case 2 : Return 2
                    Case 3 : Return 3
                    Case 4 : Return 4
                    Case 5 : Return 5
                    Case Else : Return 6
                End Select
            Case 1953 : Return 7
            Case 1954 : Return 8
            Case 1955 : Return 9
            Case 1956 : Return 10
            Case 1957 : Return 11
            Case 1959 : Return 2
            Case 1960 : Return 4
            Case 1961 : Return 6
            Case 1962 : Return 8
            Case 1963 : Return 10
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Returns a whole retirement age from the birth year alone, not a date, using limits that
    ''' differ from getJahreEA: before 1953 gives 65, before 1962 gives 66, otherwise 67.
    ''' </summary>
    Friend Overridable Function getRentenEintrittsDatumGerundet(gebdat As Date) As Integer
        Dim j As Integer
        j = gebdat.Year
        If j < 1953 Then Return 65
        If j < 1962 Then Return 66
        Return 67
    End Function

    'All:
    Public Function getAnpassungen(berStichtag As Date) As Date()
        ' Each of the six slots takes the matching date d1…d6 only when berStichtag is strictly
        ' later; otherwise it keeps 10.08.2100. A calculation date equal to an adjustment date
        ' therefore does not take that date.
        Dim ergebnis(5) As Date

        ergebnis(0) = DateSerial(2100, 8, 10)
        ergebnis(1) = DateSerial(2100, 8, 10)
        ergebnis(2) = DateSerial(2100, 8, 10)
        ergebnis(3) = DateSerial(2100, 8, 10)
        ergebnis(4) = DateSerial(2100, 8, 10)
        ergebnis(5) = DateSerial(2100, 8, 10)

        If berStichtag > d1 Then ergebnis(0) = d1
        If berStichtag > d2 Then ergebnis(1) = d2
        If berStichtag > d3 Then ergebnis(2) = d3
        If berStichtag > d4 Then ergebnis(3) = d4
        If berStichtag > d5 Then ergebnis(4) = d5
        If berStichtag > d6 Then ergebnis(5) = d6

        Return ergebnis
    End Function

End Class

''' <summary>
''' Federal variant with index 0: fixed allowance constants, minimum pension from the federal table,
''' a deduction factor chosen by the calculation year, and federal lookups that ignore the state
''' column.
''' </summary>
Public Class _Bund
    Inherits _allgBundesland

    Private Const faktorBund2009 As Single = 0.9951
    Private Const faktorBund2011 As Single = 0.9905
    Private Const faktorBund2015 As Single = 0.9901
    ''' <summary>
    ''' The order matters: index comes before initParent, and initMindestversorung needs rgBesTab to
    ''' be loaded. The date strings are converted with the current culture, so they read correctly
    ''' only where dd.MM.yyyy is the date format.
    ''' </summary>
    Public Sub New(stichtag As Date)
        index = 0
        initParent(stichtag)
        initBAZ()
        initMindestversorung()
        d1 = "01.01.2008"   '01.01.2008 NEUE Berechnung Vom 01.08.08 -> nur Formel geändert
        d2 = "01.08.2008"  '01.08.2008 nur Formel
        d3 = "11.02.2009"
        d4 = "24.11.2010"
        d5 = "24.11.2010"
        d6 = "24.11.2010"
    End Sub

    ''' <summary>
    ''' Both branches set the same group, factor, amount and label. Only from 01.02.2017 is
    ''' mb.mindestBetrag loaded, so earlier tables make getA4Betrag fall back to the pay group
    ''' amount.
    ''' </summary>
    Friend Sub initMindestversorung()
        If rgBesTab.zum < "01.02.2017" Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(4)
            mb.faktor = 0.65
            mb.betrag = 30.68
            mb.label = "Mindestversorgung gemäß § 14 BeamtVG Abs.4 beachtet"
        Else
            mb.besoldungsgruppe = PrConst.Tab_BSG(4)
            mb.faktor = 0.65
            mb.betrag = 30.68
            mb.label = "Mindestversorgung gemäß § 14 BeamtVG Abs.4 beachtet"
            mb.mindestBetrag = getGehaltFMindestbetragBUND(rgBesTab)


        End If

    End Sub

    ''' <summary>
    ''' Works like getGehaltFMindestbetrag but reads bsgA. It uses the same cache and the same "i"
    ''' &amp; id key, so whichever of the two methods runs first for an id decides the cached value
    ''' for both.
    ''' </summary>
    Private Function getGehaltFMindestbetragBUND(bestab As systemTabellen.BesTab) As Single
        If Not cacheMindestbetrag.Contains("i" & bestab.id) Then
            Try
                Dim r As System.Data.DataRow
                Dim ds As New clsMultiDS("Select mindestversorgung From bsgA WHERE secid= " & bestab.id, "bsgA", hpr5SystemConn, False)
                Dim tab As System.Data.DataTable = ds.DataTable("bsga")
                If tab.Rows.Count = 1 Then
                    r = tab.Rows(0)
                    cacheMindestbetrag.Add("0" & r.Item("mindestversorgung"), "i" & bestab.id)
                Else
                    cacheMindestbetrag.Add(0, "i" & bestab.id)
                End If

            Catch ex As Exception
                cacheMindestbetrag.Add(0, "i" & bestab.id)
            End Try
        End If
        Return cacheMindestbetrag.Item("i" & bestab.id)
    End Function


    Private Sub initBAZ()
        basisWert8BAZ = 35
        steigerungBAZ = 1.91333!
        maxWertBAZ = 71.75
    End Sub

    ''' <summary>
    ''' Reloads the calculation date from rechengrundlagen into vmb.rgBerechnungsStichTag as a side
    ''' effect. Years up to 2010 use the 2009 factor, 2011–2014 the 2011 factor, and from 2015 the
    ''' 2015 factor. Only tables dated from 01.07.2009 are reduced, so with a 2016 calculation date
    ''' 1000 becomes 990.1.
    ''' </summary>
    Friend Overrides Function handleEinbauFaktoren(betrag As Single, bTab As systemTabellen.BesTab) As Single

        vmb.rgBerechnungsStichTag = rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag)
        Dim f As Single
        If vmb.rgBerechnungsStichTag.Year > 2010 Then
            If vmb.rgBerechnungsStichTag.Year > 2014 Then
                f = faktorBund2015
            Else
                f = faktorBund2011
            End If
        Else
            f = faktorBund2009
        End If
        If bTab.datum >= "01.07.2009" Then
            betrag *= f
        End If
        Return betrag
    End Function

    Friend Overrides Function getRenteAbFeuerwehr(laufbahn As String, gebdat As String) As Integer
        ' Any text that is not a date gives 0. Otherwise the result is 60 up to 1952, 61 up to
        ' 1961 and 62 after that.
        If Not IsDate(gebdat) Then Return 0
        Dim j As Integer
        j = CDate(gebdat).Year
        If j <= 1952 Then
            Return 60
        ElseIf j <= 1961 Then
            Return 61
        Else
            Return 62
        End If
    End Function

    ''' <summary>
    ''' The age rises with the year: 63 before 2014, 64 for 2014–2022 and 65 from 2023.
    ''' </summary>
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(jahr As Integer) As Integer
        If jahr < 2014 Then Return 63   'bislang „auf 62 Jahre“, aber nach https://www.gesetze-im-internet.de/beamtvg/__45.html Absatz (2) immer auf das Mindestalter
        If jahr < 2023 Then Return 64
        Return 65
    End Function

    ''' <summary>
    ''' Same percent-change build and caching as the base version, but it reads bsga with no state
    ''' filter. The cache key still contains bTab.bundesLand, so each state value gets its own
    ''' cached copy.
    ''' </summary>
    Friend Overrides Function getBesTabVerlauf(bTab As systemTabellen.BesTab, leaveopen As Boolean) As Collection
        Const cacheprefix = "BTV"
        Dim s As String = cacheprefix & bTab.datum & bTab.bundesLand & "A" 'A Bestand B aktiv

        Dim x As New Collection
        Dim z As systemTabellen.besTabVerlauf = Nothing
        Dim sta, t As String
        sta = ""
        Dim f As Single = 0
        t = ""
        Try


            If Not cacheBesTabVerlauf.Contains(s) Then
                sta = "Select A09,zum,ab from bsga WHERE" &
                        " year(zum) & right('00' & month(zum), 2) & right('00' & day(zum), 2) >='" & Format(bTab.datum, "yyyyMMdd") &
                        "' order by ab, zum"
                t = "bsga"
                Dim ds As New clsMultiDS(sta, t, hpr5SystemConn, False, , leaveopen)
                Dim r As System.Data.DataRow
                Dim tab As System.Data.DataTable = ds.DataTable(t)


                Dim tabv As New Collection
                For Each r In tab.Rows()
                    z = New systemTabellen.besTabVerlauf()
                    z.datum = r.Item("zum")
                    If z.datum = bTab.datum Then
                        z.faktor = 0

                    ElseIf r.Item("A09") = 0 Or f = 0 Then
                        z.faktor = 0
                    Else
                        z.faktor = (r.Item("A09") / f - 1) * 100   'in % !!!!
                    End If
                    f = r.Item("A09")
                    If Not tabv.Contains("i" & z.datum) Then
                        tabv.Add(z, "i" & z.datum)
                    End If
                Next
                cacheBesTabVerlauf.Add(tabv, s)
            End If

            Return cacheBesTabVerlauf(s)

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1411: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The key leaves out the state, so federal amounts are shared by every state value. A row
    ''' marked DM is divided by 1.95583 and rounded to two places before caching; other rows are
    ''' cached as stored.
    ''' </summary>
    Friend Overrides Function getFeuerWehrZulage(bTab As systemTabellen.BesTab, leaveOpen As Boolean) As Single
        Dim cacheprefix = "FWZBund"
        Dim s As String = cacheprefix & bTab.datum & bTab.besTab
        If Not cacheFeuerwehrZulage.Contains(s) Then
            Try
                Dim ds As New clsMultiDS("SELECT Zulage,Waehrung FROM FeuerWehrZulage WHERE secid=" & bTab.id, "FeuerWehrZulage", hpr5SystemConn, False)
                Dim tab As System.Data.DataTable = ds.DataTable("FeuerWehrZulage")
                Dim f As Single
                If tab.Rows.Count = 0 Then
                    cacheFeuerwehrZulage.Add(0, s)
                    Return 0
                End If
                If tab.Rows(0).Item("Waehrung").ToString.ToUpper = "DM" Then
                    cacheFeuerwehrZulage.Add(runden(tab.Rows(0).Item("Zulage") / 1.95583, 2), s)
                Else
                    f = tab.Rows(0).Item("Zulage")
                    cacheFeuerwehrZulage.Add(f, s)

                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 88: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                Return 0
            End Try
        End If
        Return cacheFeuerwehrZulage(s)
    End Function


End Class

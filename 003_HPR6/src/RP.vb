''' <summary>
''' Supplies the RP settings for the shared _allgBundesland calculations, built in the constructor
''' in the same order as the other states: index, initParent, BAZ values, the minimum-pension record
''' mb, then the table dates d1 to d6. Beyond the simple overrides, it builds the salary-table
''' history from bsgaBundesland. It computes the minimum-pension amount in getA4Betrag from the mb
''' values set by initMindestversorung. It also gives retirement ages in years and months by birth
''' year.
''' </summary>
Public Class RP
    Inherits _allgBundesland

    Sub New(ByVal stichtag As Date)
        index = 11
        Me.initParent(stichtag)
        initBAZ()
        initMindestversorung()
        d1 = "28.12.2007" 'Überleitungstabelle A6-A9
        d2 = "28.12.2007" 'Überleitungstabelle B
        d3 = "23.04.2009" 'Überleitungstabelle A
        d4 = "23.04.2009" 'Überleitungstabelle C
        d5 = "31.08.2011" 'Überleitungstabelle A1
        d6 = "30.12.2011" 'Überleitungstabelle A
    End Sub

    ''' <summary>
    ''' Tables dated after 01.11.2024 use Tab_BSG(5) at 60.6 % plus 31.96. Earlier tables use
    ''' Tab_BSG(4) at 65 % plus 31.96, and from 01.01.2017 mindestBetrag is loaded from the table.
    ''' </summary>
    Friend Sub initMindestversorung()
        If rgBesTab.datum > "01.11.2024" Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(5) : mb.faktor = 0.606 : mb.betrag = 31.96 : mb.label = "Mindestversorgung gemäß § 24 Abs. 3 LBeamtVG beachtet"
        ElseIf rgBesTab.datum < "01.01.2017" Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(4) : mb.faktor = 0.65 : mb.betrag = 31.96 : mb.label = "Mindestversorgung gemäß § 24 Abs. 3 LBeamtVG beachtet"
        Else
            mb.besoldungsgruppe = PrConst.Tab_BSG(4) : mb.faktor = 0.65 : mb.betrag = 31.96 : mb.label = "Mindestversorgung gemäß § 24 Abs. 3 LBeamtVG beachtet"
            mb.mindestBetrag = getGehaltFMindestbetrag(rgBesTab.id)
        End If
    End Sub

    Private Sub initBAZ()
        Me.basisWert8BAZ = 33.48345
        Me.steigerungBAZ = 1.91333
        Me.maxWertBAZ = 71.75
    End Sub

    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As BesTab) As Single
        Return betrag
    End Function


    Friend Overrides Function getRenteAbFeuerwehr(laufbahn As String, gebdat As String) As Integer
        Return 60
    End Function

    ''' <summary>
    ''' Before 2020 gives 63, 2020 to 2023 gives 64, and from 2024 on gives 65.
    ''' </summary>
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(jahr As Integer) As Integer
        If jahr < 2020 Then
            Return 63
        ElseIf jahr < 2024 Then
            Return 64
        Else
            Return 65
        End If
    End Function
    ''' <summary>
    ''' Lists, for each effective date from bTab.datum on, the percentage change of A09 against the
    ''' previous row, keyed "i" plus the date. The list is cached per date and state; on any error a
    ''' message is shown and Nothing is returned without caching.
    ''' </summary>
    Friend Overrides Function getBesTabVerlauf(ByVal bTab As systemTabellen.BesTab, ByVal leaveopen As Boolean) As Collection
        Dim caption As String = "BTV" & CStr(bTab.datum) & bTab.bundesLand & "A"
        Dim col As New Collection
        Dim item As systemTabellen.besTabVerlauf = Nothing
        Dim vonAlt As Date, zumAlt As Date
        Dim row As DataRow
        Dim dt As DataTable
        Dim strSQL As String = ""
        Dim a09Alt As Single = 0
        Dim ds As clsMultiDS
        Dim caption_1 As String = ""
        Try
            '255 Anfang
            If Not cacheBesTabVerlauf.Contains(caption) Then
                ' zum is turned into yyyyMMdd text so it compares with the formatted table date;
                ' single quotes in the state name are doubled.
                strSQL = "Select A09,zum,ab from bsgaBundesland WHERE year(zum) & right('00' & month(zum), 2) & right('00' & day(zum), 2) >='" & Format(bTab.datum, "yyyyMMdd") & "' AND Bundesland='" & Replace(bTab.bundesLand, "'", "''") & "' order by ab, zum"
                caption_1 = "bsgaBundesland"
                ds = New clsMultiDS(strSQL, caption_1, hpr5SystemConn, False, , leaveopen)
                dt = ds.DataTable(caption_1)
                Dim col1 As New Collection
                For Each row In dt.Rows
                    ' A row repeating the previous zum reuses the current item rather than
                    ' creating one, and is skipped if its ab is earlier than the previous row's.
                    ' zumAlt starts at the default Date, so the first row creates an item.
                    If zumAlt = row!zum Then
                        If vonAlt > row!ab Then
                            GoTo lNext
                        End If
                    Else
                        item = New systemTabellen.besTabVerlauf
            '255 Ende
                    End If
                    item.datum = row!zum
                    ' The starting table's own date gets 0, as does a row where this or the
                    ' previous A09 is 0; this includes the first row, since a09Alt starts at 0.
                    ' Otherwise, 3000 followed by 3060 gives (3060/3000 - 1) * 100 = 2.
                    If item.datum = bTab.datum Then
                        item.faktor = 0
                    ElseIf row!A09 = 0 Or a09Alt = 0 Then
                        item.faktor = 0
                    Else
                        item.faktor = (CSng(row!A09) / a09Alt - 1) * 100
                    End If
                    a09Alt = row!A09
                    ' A date already in col1 is not added a second time.
                    If Not col1.Contains("i" & CStr(item.datum)) Then
                        col1.Add(item, "i" & CStr(item.datum))
                    End If
                    vonAlt = row!ab
                    zumAlt = row!zum
lNext:
                Next
                cacheBesTabVerlauf.Add(col1, caption,,)
            End If

            '258
            col = cacheBesTabVerlauf(caption)
            '258
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1411: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return Nothing
        End Try
        Return col
    End Function


    ''' <summary>
    ''' Table ids from 266 use the base calculation. For ids 63 to 265, mindestBetrag (or getA4S7RP
    ''' when it is 0) plus the family supplement is multiplied by faktor and rounded before betrag
    ''' is added. Below 63, getBsgA replaces a mindestBetrag that is not above 0, and the sum
    ''' including betrag is rounded once.
    ''' </summary>
    Friend Overrides Function getA4Betrag(ByVal btab As systemTabellen.BesTab, ByVal leaveOpen As Boolean) As Single
        Dim a4Betrag As Single
        Dim famZ As Single
        If btab.id >= 266 Then
            Return MyBase.getA4Betrag(btab, leaveOpen)
        End If
        If btab.id >= 63 Then
            '40.86              'BG 3
            '28.98              'Freibetrag
            Select Case vmb.buf_familienzuschlag
                Case "verheiratet"
                    famZ = getFamilienZuschlagA(mb.besoldungsgruppe, btab, leaveOpen, "")
                    '2.92          'BG 3
                Case "verh. beide im öff. Dienst"
                    famZ = getFamilienZuschlagA(mb.besoldungsgruppe, btab, leaveOpen, "") / 2
                Case Else
                    famZ = 0
            End Select
            If clsbundesland.mb.mindestBetrag = 0 Then
                a4Betrag = runden((getA4S7RP(btab, leaveOpen) + famZ) * clsbundesland.mb.faktor, 2)
            Else
                ' For example, mindestBetrag 2000, supplement 100 and faktor 0.65 give (2000 +
                ' 100) * 0.65 = 1365, plus betrag 31.96 = 1396.96.
                a4Betrag = runden((clsbundesland.mb.mindestBetrag + famZ) * clsbundesland.mb.faktor, 2)
            End If
            a4Betrag = a4Betrag + clsbundesland.mb.betrag
        Else
            Select Case vmb.buf_familienzuschlag
                Case "verheiratet"
                    famZ = getFamilienZuschlagA(clsbundesland.mb.besoldungsgruppe, btab, leaveOpen, "")
                Case "verh. beide im öff. Dienst"
                    famZ = getFamilienZuschlagA(clsbundesland.mb.besoldungsgruppe, btab, leaveOpen, "") / 2
                Case Else
                    famZ = 0
            End Select
            If clsbundesland.mb.mindestBetrag > 0 Then
                a4Betrag = (clsbundesland.mb.mindestBetrag + famZ) * clsbundesland.mb.faktor
            Else
                a4Betrag = (getBsgA(clsbundesland.mb.besoldungsgruppe, "", btab, leaveOpen) + famZ) * clsbundesland.mb.faktor
            End If
            a4Betrag = runden(a4Betrag + clsbundesland.mb.betrag, 2)
        End If
        Return a4Betrag
    End Function
    ''' <summary>
    ''' Birth year before 1956 gives 65, 1956 to 1961 gives 66, and 1962 on gives 67; e.g. 1960
    ''' returns 66.
    ''' </summary>
    Friend Overrides Function getRentenEintrittsDatumGerundet(gebDat As Date) As Integer
        Dim gebjahr As Integer = gebDat.Year
        If gebjahr < 1956 Then
            Return 65
        ElseIf gebjahr < 1962 Then
            Return 66
        Else
            Return 67
        End If
    End Function
    ''' <summary>
    ''' The two conditions cover every year exactly once: up to 1957 gives 65, from 1958 on gives
    ''' 66.
    ''' </summary>
    Protected Overrides Function getJahreEA(gebjahr As Integer) As Integer
        If gebjahr < 1958 Then getJahreEA = 65
        If gebjahr > 1957 Then getJahreEA = 66
    End Function
    ''' <summary>
    ''' 1958 and years after 1963 fall to Case Else and give 0, matching the step in getJahreEA:
    ''' 1957 yields 65 and 10, 1958 yields 66 and 0, and 1959 yields 66 and 2.
    ''' </summary>
    Protected Overrides Function getMonateEA(gebjahr As Integer) As Integer
        If gebjahr < 1951 Then Return 0
        Select Case gebjahr
            Case 1951
                Return 1
            Case 1952
                Return 2
            Case 1953
                Return 3
            Case 1954
                Return 4
            Case 1955
                Return 6
            Case 1956
                Return 8
            Case 1957
                Return 10
            Case 1959
                Return 2
            Case 1960
                Return 4
            Case 1961
                Return 6
            Case 1962
                Return 8
            Case 1963
                Return 10
            Case Else
                Return 0
        End Select
    End Function

End Class

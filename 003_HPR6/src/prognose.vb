Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Data.SqlClient

Module prognose
    Private rxiOriginal(115) As Double
    Dim prognoseCounter As Integer
    Friend rgDVPrognose As DataView
    Friend rgDtPrognoseBeih As DataTable

    Friend aktFaktor As Integer

    'in datei versObjektbestand, beim prtToolstrip war in der Anweisd das Wort je gestrichen worden
    Friend Function switchPrognoseStTagHandling(text As String) As String
        ' Maps display texts to "1"/"2" and "1" back to its text. Every other input, including
        ' "2", yields the mode-2 text.
        Select Case text
            Case "jede angegebene Erhöhung wird erst ab dem jeweiligen 'bekannt ab' verwendet",
                 "jede angegebene Erhöhung wird erst ab dem angegebenen Stichtag verwendet" '->Rückgabewert = 1
                Return "1"
            Case "alle angegebenen Erhöhungen werden ab dem Berechnungsstichtag verwendet"    '->Rückgabe=2
                Return "2"
            Case "1"
                Return "jede angegebene Erhöhung wird erst ab dem angegebenen Stichtag verwendet"
            Case Else
                Return "alle angegebenen Erhöhungen werden ab dem Berechnungsstichtag verwendet"
        End Select
    End Function


    Friend Function editProgByBesTab(Optional dvprognose As DataView = Nothing) As Dictionary(Of Integer, String)
        'die prognose ist unter Berücksichtigung des Berechnungsstichtages für die Aktivenbesoldung unerheblich 
        'weil die aktuelle Besoldungstabelle verwendet wird
        Dim ret As New Dictionary(Of Integer, String)
        ' For non-civil-servants no prognosis is ignored.
        If glob_beamt = False Then Return ret

        Dim dv As DataView
        Dim bestb As BesTab = getBesoldungsTabAktuelle(rgBesTab.bundesLand, CDate(getDrRGa("Stichtag", defStichtag)), False, "zum Stichtag gültige")
        If dvprognose Is Nothing Then
            Dim cmd As String
            If SQLBestand > -1 Then
                cmd = "Select * from prognose WHERE SQLBestand=" & SQLBestand & " order by gueltig,id"
            Else
                cmd = "Select * from prognose order by gueltig,id"
            End If

            Dim rgMDS As New clsMultiDS(cmd, "prognose", hpr5Conn, False, Nothing, True)
            Dim rgDttab As DataTable = rgMDS.get_DataTable("prognose")
            dv = rgDttab.DefaultView
        Else
            dv = dvprognose
        End If
        Dim dr As DataRow
        For ix As Integer = 0 To dv.Count - 1
            dr = dv(ix).Row
            ' Active increases dated on or before the current pay table are superseded by that
            ' table.
            If CBool(dr("aktive")) AndAlso bestb.datum >= dr("Stichtag") Then
                ret.Add(ix, "Prognose der Aktiven wird in der Beamtenbesoldung durch aktuellere Besoldungstabelle ersetzt!")
            End If
        Next
        Return ret
    End Function

    Friend Function doPrognose(ByRef dtTw As DataTable, ByVal drErg As DataRow, drErg2 As DataRow) As String

        Dim drPrognose As DataRow
        Dim stichDatum As Date
        Dim pFaktor As Single = 1
        Dim aktPrognose As String = ""
        labPrognose65 = 1
        Dim ignoredProgsIndex As Integer
        Dim ignoredProgs As Dictionary(Of Integer, String)

        Dim rgMDSVek As New clsMultiDS("SELECT * FROM PersVek where PersId=" & bufPersId & " AND VektorArt='Ar'",
                                       "PersVek", hpr5Conn, False, Nothing, False)
        Dim rgDVVek As DataView = rgMDSVek.get_DataTable("PersVek").DefaultView

        'nur die Prognosen verwenden, die für den Zustand gelten
        If buf_sd_dv = "Aktive(r)" OrElse buf_sd_dv = "ehem. Aktive(r)" Then
            ' A blank versorgungsart matches every rule. The filter stays on the shared view after
            ' return.
            rgDVPrognose.RowFilter = String.Format("aktive=1 and (versorgungsart='{0}' or versorgungsart='')", buf_sd_versregel)
        Else
            rgDVPrognose.RowFilter = String.Format("la=1 and (versorgungsart='{0}' or versorgungsart='')", buf_sd_versregel)
        End If
        'subsort nach Art
        rgDVPrognose.Sort = "Art"
        ignoredProgs = editProgByBesTab(rgDVPrognose)
        aktPrognose = ""
        ignoredProgsIndex = 0
        For Each drvLfdPrognose As DataRowView In rgDVPrognose
            drPrognose = drvLfdPrognose.Row
            'für eine ehemaligen aktiven: wenn als Anwärter eine prognose vor rybs je eingetragen war
            If CBool(drPrognose("abstichtag")) = True Then  'eine Prognose ab Berechnungsstichtag wird automatisch ergänzt
                ' Rows flagged abstichtag take effect at the calculation date whatever their
                ' gueltig.
                stichDatum = rgBerechnungsStichTag
            ElseIf drPrognose("gueltig") Is DBNull.Value Then
                ignoredProgsIndex += 1
                Continue For 'gültig ist keine prognose ohne stichtag und kein acthtag
            Else
                stichDatum = drPrognose("gueltig")
            End If

            ' Keys in ignoredProgs are positions in rgDVPrognose after the filter and sort above.
            ' ignoredProgsIndex counts rows in the current loop order.
            If ignoredProgs.ContainsKey(ignoredProgsIndex) AndAlso (buf_sd_dv = "Aktive(r)" And buf_sd_versregel = "Beamtenversorgung") Then
                'prognosen der Aktiven nicht in die Überleitungsversorgung übernehmen
                ignoredProgsIndex += 1
                Continue For
            End If

            ' A percentage gives the direct factor: wert 2.5 gives 1.025.
            pFaktor = 1 + drPrognose("wert") / 100
            aktPrognose = aktPrognose & stichDatum & Chr(9) & drPrognose("wert") & " " & drPrognose("art") & Chr(9) & Chr(9) &
                          drPrognose("versorgungsart") & vbNewLine

            ' Every period on or after the effective date is scaled. Later prognoses multiply
            ' values that earlier ones already raised, so increases compound.
            For Each drTw As DataRow In dtTw.Rows
                'alle Prognosen werden grundsätzlich erst ab dem jeweiligen BekanntAbStichTag des Erhöhungsbetrages verwendet.

                If drTw("Stichtag") >= stichDatum Then
                    'prognoseFaktor ist der Faktor für den letzten jeweiligen Stichtag
                    pFaktor = getFaktor(pFaktor, drPrognose, drTw, rgDVVek)
                    'Den tagesw/stichtagsw 'lohngrp ausinem besTab, wenn im Zeitpkt gültig.
                    drTw("twg2") = CLng(("0" & drTw("twg2")) * pFaktor)
                    drTw("bwg2") = CLng(("0" & drTw("bwg2")) * pFaktor)
                    ' Prefixing "0" makes a null field count as 0 under late-bound conversion. A
                    ' stored 123 becomes "0123" and then 123.
                    If "0" & drTw("bwg") > 0 Then
                        If "0" & drTw("pfaktor") > 0 Then
                            ' pfaktor compounds across prognoses. Two 2% increases give 1.02 *
                            ' 1.02 = 1.0404. It is set only when bwg is positive.
                            drTw("pfaktor") = drTw("pfaktor") * pFaktor
                        Else
                            drTw("pfaktor") = pFaktor
                        End If
                        drTw("twg") = CLng(("0" & drTw("twg")) * pFaktor)
                        drTw("bwg") = CLng(("0" & drTw("bwg")) * pFaktor)
                        drTw("bwa") = CLng(("0" & drTw("bwa")) * pFaktor)
                        drTw("bwi") = CLng(("0" & drTw("bwi")) * pFaktor)
                        drTw("bwh") = CLng(("0" & drTw("bwh")) * pFaktor)
                        drTw("bwsg") = CLng(("0" & drTw("bwsg")) * pFaktor)
                    End If
                    If bufPrognoseBeiATZ Then
                        If "0" & drTw("atz") > 0 Then
                            'hier NICHT pfaktor, da dies für die Besoldungsgruppe vorgesehen war. Dafür pFaktor
                            drTw("atz") = CLng(("0" & drTw("atz")) * pFaktor)
                            drTw("atzerfrckstd") = CLng(("0" & drTw("atzerfrckstd")) * pFaktor)
                            drTw("atzaufstck") = CLng(("0" & drTw("atzaufstck")) * pFaktor)
                            drTw("atzeinmalaufw") = CLng(("0" & drTw("atzeinmalaufw")) * pFaktor)
                        End If
                    End If
                End If

            Next
            'prognoseWert
            If rgBerechnungsStichTag >= stichDatum Then
                'ab stichtag =>kompletter PW mit pfaktor
                'PW volle Leistung    bwg2
                drErg("ErgBarwertVorsorge") = CLng(("0" & drErg("ErgBarwertVorsorge")) * pFaktor)
                ' Results are scaled only by increases effective on or before the calculation
                ' date. CLng rounds halves to even.
                drErg("ErgKoPraemieVorsorge") = CLng(("0" & drErg("ErgKoPraemieVorsorge")) * pFaktor)
                drErg("ErgTeilwertVorsorge") = CLng(("0" & drErg("ErgTeilwertVorsorge")) * pFaktor) 'darf im Moment in mods nicht benutzt werden, weil einige Prognosen bereits einen alten TW angegeben haben, der hiermit erh wird.
                drErg("ErgTeilwertVorsorgeFJ") = CLng(("0" & drErg("ErgTeilwertVorsorgeFJ")) * pFaktor)
                If bufPrognoseBeiATZ Then
                    drErg("ErgBarwertATZ") = CLng(("0" & drErg("ErgBarwertATZ")) * pFaktor)
                    drErg("ErgBarwertATZFJ") = CLng(("0" & drErg("ErgBarwertATZFJ")) * pFaktor)
                    drErg("ErgBarwertATZErfRckStd") = CLng(("0" & drErg("ErgBarwertATZErfRckStd")) * pFaktor)
                    drErg("ErgBarwertATZAufStck") = CLng(("0" & drErg("ErgBarwertATZAufStck")) * pFaktor)
                    drErg("ErgBarwertATZEinmalAufw") = CLng(("0" & drErg("ErgBarwertATZEinmalAufw")) * pFaktor)
                End If
                ' labPrognose65 holds the product of all factors applied to the results in this
                ' call.
                labPrognose65 = pFaktor * labPrognose65
            End If
            ignoredProgsIndex += 1
        Next

        If aktPrognose.Length > 0 Then
            ' The header is added only when at least one prognosis was listed. Otherwise an empty
            ' string is returned.
            aktPrognose = vbNewLine & "Zum " & Chr(9) & Chr(9) & "Steigerung" & Chr(9) & "Versorgungsart" & vbNewLine & aktPrognose
        End If
        Return aktPrognose
    End Function

    Private Function getFaktor(ByVal pFaktor As Double,
                               drPrognose As DataRow,
                               drTw As DataRow, vekView As DataView) As Double
        'GetFaktor sorgt dafür, dass die Prognosewerte,die ab einer bestimmten Zeit gelten,
        'ab dem Berechnungszeitpkt mitverwendet werden/Werden auch niedrigere Einkünfte gefunden(selten) werden
        'ebenfalls übernommen

        'pfaktor errechnen aus Prognose%/tablelohn oder prognoseabsbetrag/tablelohn, grundsätzlich > 1
        If drPrognose("art") = "%" Then
            Return pFaktor
        End If
        ' The vector percentage for the year of this row scales the base. When the row already has
        ' a pfaktor, the base is also multiplied by it, so the amount is measured against the
        ' already raised wage.
        Dim vekfaktor As Double
        If drPrognose("versorgungsart") = "Beamtenrecht" Then
            vekfaktor = 1
        Else
            ' The filter is replaced for each period. A vector wert of 100 means factor 1.0, and a
            ' missing year means 1.
            vekView.RowFilter = "Jahr=" & CDate(drTw("Stichtag")).Year
            If vekView.Count > 0 Then
                vekfaktor = vekView(0)("wert") / 100.0
            Else
                vekfaktor = 1
            End If
        End If

        ' The base depends on the status. An unlisted status gives 0.
        Dim Basiswert As Double
        If buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)" Or
           buf_sd_dv = "Rentner(in)" Or buf_sd_dv = "Versorgungsempfänger" Then
            Basiswert = buf_arbasiswert
        ElseIf buf_sd_dv = "Witwe(r)" Or buf_sd_dv = "Waise" Or
               buf_sd_dv = "Waise (lebensl. Zahlung)" Then
            Basiswert = buf_hrbasiswert
        ElseIf buf_sd_dv = "Invalide" Then
            Basiswert = buf_irbasiswert
        Else
            Basiswert = 0
        End If
        'Wenn das bestbegzuschnittyp zum 'bekannt ab' ein p war,das heißt: ein Prozentzuschl, dann pFaktor danach:
        If "0" & drTw("pfaktor") > 0 AndAlso Basiswert * vekfaktor <> 0 Then
            'neuer Tabellenlohn
            Dim neuerTlohn As Double = Basiswert * vekfaktor * drTw("pfaktor")
            'neuer Prozentsatz
            pFaktor = 1 + drPrognose("wert") / (neuerTlohn / 100) / 100
        ElseIf Basiswert * vekfaktor = 0 Then 'Vergl-Prog nur Zuschl>0, 'pfaktor'
            ' With no base, an absolute amount cannot be converted and adds nothing.
            pFaktor = 1
        Else
            ' An absolute amount becomes a percentage of the base: wert 100, Basiswert 2000 and
            ' vekfaktor 1 give 1 + 100 / 20 / 100 = 1.05.
            pFaktor = 1 + drPrognose("wert") / (Basiswert * vekfaktor / 100) / 100
        End If

        Return pFaktor
    End Function

    Private Function getBHFaktor(ByVal drPrognose As DataRow) As Double
        If drPrognose("art") = "%" Then
            Return 1 + drPrognose("wert") / 100
        End If

        Dim Basiswert As Double = 0
        If buf_bhlf_versjn Then
            Basiswert = buf_bhlf_tarif_Vers
        ElseIf buf_bhlf_epjn Then
            Basiswert = buf_bhlf_tarif_EP
        End If
        ' Any nonzero base counts as True. wert 50 on base 1000 gives 1.05.
        If Basiswert Then
            Return 1 + drPrognose("wert") / (Basiswert / 100) / 100
        End If
        ' Without a tariff base, an absolute amount is read as a percentage.
        Return 1 + drPrognose("wert") / 100
    End Function

    Friend Function doPrognoseBeihilfe(ByRef dtTw As DataTable,
                                    ByVal drErg As DataRow) As String

        Dim drPrognose As DataRow

        Dim stichDatum As Date
        Dim pFaktor As Single = 1
        Dim aktPrognose As String = ""
        labPrognose65 = 1
        aktPrognose = ""
        ' All beihilfe prognoses apply, with no status filter and no ignore list.
        For Each drPrognose In rgDtPrognoseBeih.Rows
            'für eine ehemaligen aktiven: wenn als Anwärter eine prognose vor rybs je eingetragen war
            If CBool(drPrognose("abstichtag")) = True Then    'eine Prognose(also 'gueltig') ab Berechnungsstichtag wird automatisch ergänzt
                stichDatum = rgBerechnungsStichTag
            ElseIf drPrognose("gueltig") Is DBNull.Value Then
                Continue For 'gültig ist keine prognose ohne stichtag und kein acthtag
            Else
                stichDatum = drPrognose("gueltig")
            End If

            pFaktor = getBHFaktor(drPrognose)
            aktPrognose = aktPrognose & stichDatum & Chr(9) & drPrognose("wert") & " " & drPrognose("art") & Chr(9) & Chr(9) &
                          drPrognose("versorgungsart") & vbNewLine

            For Each drTw As DataRow In dtTw.Rows
                'alle Prognosen werden grundsätzlich erst ab dem jeweiligen BekanntAbStichTag des Erhöhungsbetrages verwendet.
                If drTw("Stichtag") >= stichDatum Then
                    '-------------die Erhöhung muss mit allen Progs mulipliziert w
                    drTw("bhv") = CLng(("0" & drTw("bhv")) * pFaktor)
                    drTw("bhh") = CLng(("0" & drTw("bhh")) * pFaktor)
                    drTw("bht") = CLng(("0" & drTw("bht")) * pFaktor)
                End If
            Next
            ' Here pFaktor is fixed per prognosis, so the results get the same factor as the
            ' periods.
            If rgBerechnungsStichTag >= stichDatum Then
                drErg("ErgBarwertBeihilfe") = CLng(("0" & drErg("ErgBarwertBeihilfe")) * pFaktor)
                drErg("ErgTeilwertBeihilfe") = CLng(("0" & drErg("ErgTeilwertBeihilfe")) * pFaktor)
                drErg("ErgTeilwertBeihilfeFJ") = CLng(("0" & drErg("ErgTeilwertBeihilfeFJ")) * pFaktor)
            End If
        Next
        If aktPrognose.Length > 0 Then
            aktPrognose = vbNewLine & "Zum " & Chr(9) & Chr(9) & "Steigerung" & Chr(9) & "Versorgungsart" & vbNewLine &
                          aktPrognose
        End If
        Return aktPrognose
    End Function
End Module

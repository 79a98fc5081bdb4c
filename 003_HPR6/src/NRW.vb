''' <summary>
''' Supplies the NRW settings for the shared _allgBundesland calculations. The constructor sets
''' index, calls initParent with the reference date, then fills the BAZ values, the minimum-pension
''' record mb and the table dates d1 to d6. The overrides then adjust salary amounts, age thresholds
''' and the fire-brigade allowance, choosing by table date and by the grade in
''' vmb.buf_besoldungsgruppe. Each fire-brigade allowance is read from FeuerWehrZulageBundesland
''' once per cache key and served from cacheFeuerwehrZulage afterwards.
''' </summary>
Public Class NRW
    Inherits _allgBundesland

    ''' <summary>
    ''' Multipliers that handleEinbauFaktoren applies for tables after 31.12.2016: the first to A07
    ''' and A08, the second to every other grade except A05 and A06.
    ''' </summary>
    Const faktorNRWbisA8 As Single = 0.99518
    Const faktorNRWabA9 As Single = 0.99349

    Public Sub New(ByVal stichtag As Date)
        index = 10
        ' initMindestversorung reads rgBesTab and mb, so it is called after initParent here.
        Me.initParent(stichtag)
        initBAZ()
        initMindestversorung()
        d1 = "20.12.2007" 'Überleitungstabelle A6-A9
        d2 = "04.11.2009" 'Überleitungstabelle B
        d3 = "04.11.2009" 'Überleitungstabelle A
        d4 = "31.03.2011" 'Überleitungstabelle C
        d5 = "31.03.2011" 'Überleitungstabelle A
        d6 = "09.08.2013" 'A3
    End Sub

    Private Sub initMindestversorung()
        ' If rgBesTab or mb is Nothing, a message is shown and mb is left as it was; the date
        ' check is not reached.
        If rgBesTab Is Nothing Then
            MsgBox("Ungültige Besoldungstabelle!")
        ElseIf mb Is Nothing Then
            MsgBox("Ihre Lizenz reicht für die gewünschte Funktion nicht aus!")
        ElseIf rgBesTab.datum <= "01.07.2016" Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(4) : mb.faktor = 0.65 : mb.betrag = 30.68 : mb.label = "Mindestversorgung gemäß § 14 Abs. 4 LBeamtVG NRW beachtet"
        Else
            mb.besoldungsgruppe = PrConst.Tab_BSG(5) : mb.faktor = 0.616 : mb.betrag = 0 : mb.label = "Mindestversorgung gemäß § 16 Abs. 3 DRModG NRW beachtet"
            mb.mindestBetrag = getGehaltFMindestbetrag(rgBesTab.id)
        End If
        'Versorgungsbezüge in Nordrhein-Westfalen dürfen bei Versorgungsempfängern, die vor dem 1. Juli 2016 Anspruch auf Versorgung hatten, die Mindestversorgung nach § 14 Absatz 4 LBeamtVG NRW nicht unterschreiten. § 14 Absatz 4 besagt, dass die Mindestversorgung 65 Prozent des Ruhegehaltssatzes beträgt, der sich aus der obersten Stufe der Besoldungsgruppe A 3 ergibt (aktuell 30,68 Euro).
        'Versorgungsbezüge in Nordrhein-Westfalen dürfen bei Versorgungsempfängern, die nach dem 30. Juni 2016 Anspruch auf Versorgung hatten, die Mindestversorgung nach § 16 Absatz 3 DRModG NRW nicht unterschreiten. § 16 Absatz 3 besagt, dass die Mindestversorgung 61,6 Prozent des Ruhegehaltssatzes beträgt, der sich aus der obersten Stufe der Besoldungsgruppe A 4 ergibt.
    End Sub

    Private Sub initBAZ()
        Me.basisWert8BAZ = 33.48345
        Me.steigerungBAZ = 1.91333
        Me.maxWertBAZ = 71.75
    End Sub
    Friend Overrides Function getRenteAbFeuerwehr(laufbahn As String, gebdat As String) As Integer
        Return 60
    End Function
    ''' <summary>
    ''' Tables up to 31.12.2016 return betrag unchanged. For later tables, A05 and A06 stay as they
    ''' are, A07 and A08 are multiplied by faktorNRWbisA8, and any other grade, including B and C
    ''' grades, by faktorNRWabA9. For example, 3000 in A08 gives about 2985.54 and 3000 in A09 about
    ''' 2980.47.
    ''' </summary>
    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As BesTab) As Single
        If bTab.datum > "31.12.2016" Then
            Select Case vmb.buf_besoldungsgruppe
                Case "A05", "A06"
                Case "A07", "A08"
                    betrag = betrag * faktorNRWbisA8
                Case Else
                    betrag = betrag * faktorNRWabA9
                    If vmb.buf_besoldungsgruppe.StartsWith("B") Or vmb.buf_besoldungsgruppe.StartsWith("C") Or vmb.buf_besoldungsgruppe = "A09" Or vmb.buf_besoldungsgruppe = "A10" Then 'Zulage §85 LbesG/NRW
                        '36.1/387  'Besoldungsordnung B
                        '29.48     'Besoldungsordnung C
                        '34.59     'Besoldungsordnung A9/A10 LbesG/NRW 
                    End If
            End Select
        End If
        Return betrag
    End Function
    ''' <summary>
    ''' Before 2016 gives 63, 2016 to 2023 gives 64, and from 2024 on gives 65; e.g. 2020 returns
    ''' 64.
    ''' </summary>
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(jahr As Integer) As Integer
        If jahr < 2016 Then
            Return 63
        ElseIf jahr < 2024 Then
            Return 64
        Else
            Return 65
        End If
    End Function

    Friend Overrides Function getFeuerWehrZulage(ByVal bTab As systemTabellen.BesTab, ByVal leaveOpen As Boolean) As Single
        Dim strSQL As String = ""
        Dim dt As DataTable
        Dim caption As String
        Dim ds As clsMultiDS

        ' Before 2017 there is one value per table, so the key leaves out the grade. From 2017 the
        ' column read depends on the grade, so the grade joins the key and each grade is cached
        ' separately.
        If bTab.datum < "01.01.2017" Then
            caption = "FWZ" & bTab.datum & bTab.bundesLand & bTab.besTab
        Else
            caption = "FWZ" & bTab.datum & vmb.buf_besoldungsgruppe & bTab.besTab & bTab.bundesLand
        End If

        ' An empty result is cached as 0. An exception shows a message and returns 0 without
        ' caching, so the next call queries again.
        If Not cacheFeuerwehrZulage.Contains(caption) Then
            Try
                Dim tn As String = "FeuerWehrZulageBundesland"
                If bTab.datum < "01.01.2017" Then
                    strSQL = "SELECT Zulage FROM FeuerWehrZulageBundesland WHERE secid=" & bTab.id
                    ds = New clsMultiDS(strSQL, tn, hpr5SystemConn, False, , leaveOpen)
                    dt = ds.DataTable(tn)
                    If dt.Rows.Count = 0 Then
                        cacheFeuerwehrZulage.Add(0, caption)
                    Else
                        Dim feuerWehrZulage As Single = dt.Rows(0).Item("Zulage")
                        cacheFeuerwehrZulage.Add(feuerWehrZulage, caption)
                    End If
                Else
                    If vmb.buf_besoldungsgruppe.ToUpper.StartsWith("A") Then
                        ' Characters two and three of the grade, e.g. "07" from A07, convert
                        ' implicitly to 7. Below 7 reads column A6, 7 and 8 read A7A8, above 8
                        ' reads A9, and non-A grades also read A9.
                        Dim grp As Integer = vmb.buf_besoldungsgruppe.Substring(1, 2)
                        If grp < 7 Then
                            strSQL = "SELECT A6 FROM FeuerWehrZulageBundesland WHERE secid=" & bTab.id
                        ElseIf grp = 7 OrElse grp = 8 Then
                            strSQL = "SELECT A7A8 FROM FeuerWehrZulageBundesland WHERE secid=" & bTab.id
                        Else
                            If grp > 8 Then
                                strSQL = "SELECT A9 FROM FeuerWehrZulageBundesland WHERE secid=" & bTab.id
                            End If
                        End If
                    Else
                        strSQL = "SELECT A9 FROM FeuerWehrZulageBundesland WHERE secid=" & bTab.id
                    End If
                    ds = New clsMultiDS(strSQL, tn, hpr5SystemConn, False, , leaveOpen)
                    dt = ds.DataTable(tn)
                    If dt.Rows.Count = 0 Then
                        cacheFeuerwehrZulage.Add(0, caption)
                    Else
                        Dim feuerWehrZulage As Single = dt.Rows(0).Item(0)
                        cacheFeuerwehrZulage.Add(feuerWehrZulage, caption)
                    End If
                End If

            Catch ex As Exception
                MsgBox("Fehler in Zeile 88: " & ex.Message, vbCritical, "HPR Pensionsrückstellung")
                Return 0
            End Try
        End If

        Return cacheFeuerwehrZulage(caption)
    End Function

End Class

' Builds a report dataset that projects pension provision amounts year by year from a reference
' date, for every client or for a chosen list of client ids. It loads person, perstw, perserg,
' persdyn and mandant rows through a clsMultiDS and walks each person's perstw rows inside an age
' window and a date window. It sums bwg or twg amounts and head counts by person group into one
' row per year, or per year and mid, of the first table of a dsTORLALIN. It then copies the
' mandant rows and the Prognose rows into that dataset's "mandant" and "prognose" tables. The
' connection is closed in Finally, and errors are shown in message boxes rather than thrown.
Imports CrystalDecisions.CrystalReports.Engine


Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' mid "-1" means all clients, otherwise a list separated by commas or semicolons; jeMandant
    ''' keeps separate year rows per mid; useBarwerte forces bwg over twg. The dataset is returned
    ''' even after an error, possibly only partly filled.
    ''' </summary>
    Private Function getTeilwertEntwicklungMDS(ByVal mid As String, ByVal jeMandant As Boolean, ByVal useBarwerte As Boolean) As DataSet
        Dim dsRc As New dsTORLALIN
        Dim prjahre As Integer
        ' Number of projection years comes from the text box when it is numeric, else from the
        ' system parameter with fallback "5". With prjahre 5 and a stichtag in year Y, maxStichtag
        ' falls in year Y+5.
        If IsNumeric(txtAnzJahre.Text) Then
            prjahre = CInt(txtAnzJahre.Text)
        Else
            prjahre = CInt(getSysPar("AnzTeilwertZeilen", "5"))
        End If

        Dim stichtag As Date
        stichtag = getDrRGa("Stichtag", PrConst.defStichtag)
        Dim maxStichtag As Date
        maxStichtag = DateAdd(DateInterval.Year, prjahre, stichtag)
        Try
            Dim tawDt, JTDt, PersTWDt, MandantDt, PersDatenDt, PersDatFzDT, _
            PrognoseDt, ZisetDt As DataTable
            Dim newJTRw, persRw, twRw, MandantRw, PrognoseRw, ZiseRw As DataRow
            Dim JahresZeilen() As DataRow
            Dim SatzZeilen() As DataRow
            tawDt = dsRc.Tables(0)
            Dim multDS As clsMultiDS
            Dim lautMandant As Long
            Dim barwert As Double
            Dim az As Integer
            Dim persEnd As Date
            ' The "-1" case loads every person, every perstw, perserg and persdyn row, and every
            ' mandant.
            If mid = "-1" Then 'Mandant's adabied
                multDS = New clsMultiDS _
                ("Select persnr,id,personengruppe,versorgungsart,gebdat,renteab,mid from person", "person", GlobalVars.hpr5Conn, False, Nothing, True)
                multDS.Add("Select id,persid,bwg,twg,stichtag,alteramst from perstw", "perstw", False, Nothing, True)
                multDS.Add("Select persid,ergstichtag, ergrenteab,ergRichttafel,berechnungsvariante,ErgAlterStichtag from perserg", "perserg", False, Nothing, True)
                multDS.Add("Select * from persdyn", "persdyn", False, Nothing, True)
                multDS.Add("Select * from mandant", "mandant", False, Nothing, False)
            Else
                ' Each piece must parse as a Long and is written back in its parsed form, so only
                ' digits and commas are concatenated into the IN lists. Pieces that do not parse
                ' are dropped, e.g. "3; 7;x" becomes "3,7".
                mid = mid.Replace(";", ",")
                Dim midTeile As New List(Of String)
                For Each midTeil As String In mid.Split(","c)
                    Dim midWert As Long
                    If Long.TryParse(midTeil.Trim, midWert) Then midTeile.Add(midWert.ToString)
                Next
                mid = String.Join(",", midTeile)
                multDS = New clsMultiDS _
                ("Select id,persnr,personengruppe,versorgungsart,gebdat,renteab,mid from person where mid in (" & mid & ")", "person", GlobalVars.hpr5Conn, False, Nothing, True)
                multDS.Add("Select id,persid,bwg,twg,stichtag,alteramst from perstw where persid in (select id from person where mid in (" & mid & "))", "perstw", False, Nothing, True)
                multDS.Add("Select persid,ergstichtag,ergrenteab,ergRichttafel,berechnungsvariante,ErgAlterStichtag from perserg where persid in (select id from person where mid in (" & mid & "))", "perserg", False, Nothing, True)
                multDS.Add("Select * from persdyn where persid in (select id from person where mid in (" & mid & "))", "persdyn", False, Nothing, True)
                multDS.Add("Select * from mandant where id in (" & mid & ")", "mandant", False, Nothing, False)
            End If

            ' Both views are refiltered per person via RowFilter, while perstw is queried with
            ' Select, so all lookups work on the in-memory tables.
            Dim persDyndv As DataView = multDS.DataTable("persdyn").DefaultView
            PersTWDt = multDS.DataTable("perstw")
            Dim persErgdv As DataView = multDS.DataTable("perserg").DefaultView

            For Each persRw In multDS.DataTable("person").Rows
                Try
                    ' Only the first perserg row of a person is used. Persons with no perserg row
                    ' or a null ergstichtag contribute nothing.
                    persErgdv.RowFilter = "persid=" & persRw("id")
                    If persErgdv.Count = 0 Then
                        Continue For
                    End If
                    If IsDBNull(persErgdv.Item(0).Item("ergstichtag")) Then
                        Continue For
                    End If
                    ' persEnd separates the active phase from the pension phase. Without
                    ' ErgRenteAb it falls back to ergstichtag.
                    If persErgdv.Item(0).Item("ErgRenteAb") Is DBNull.Value Then
                        persEnd = persErgdv.Item(0).Item("ergstichtag")
                    Else
                        persEnd = getRentenEintrittsDatum(persErgdv.Item(0).Item("ErgRenteAb"), persRw("gebdat"))
                    End If
                    ' Age at the report stichtag: the age at ergstichtag plus the count of year
                    ' boundaries between the two dates. The "0" prefix turns a null age into 0,
                    ' e.g. 45 with ergstichtag two calendar years earlier gives az 47.
                    az = CInt("0" & persErgdv.Item(0).Item("ErgAlterStichtag")) + _
                    DateDiff(DateInterval.Year, persErgdv.Item(0).Item("ergstichtag"), stichtag)
                    Dim BerechnungVariante As String
                    BerechnungVariante = persErgdv.Item(0).Item("berechnungsvariante") & ""
                    ' The age window starts one year below az. With life expectancy checked it
                    ' ends at az plus the expected remaining years, and the decimal comma is
                    ' swapped for a point because Select expressions need an invariant decimal
                    ' point.
                    If chklebensErwartung.Checked Then
                        Dim maxAlterStichtag As Double = _
                        mittlLebensErwartungOhneBerechnung(az, "0", persRw("gebdat")) + _
                        az
                        JahresZeilen = PersTWDt.Select("persid=" & persRw("id") & " AND alteramst >=" & _
                                                       az - 1 & " AND alteramst <" & maxAlterStichtag.ToString.Replace(",", "."))
                    Else
                        ' Example without life expectancy: az 47 and prjahre 5 select alteramst
                        ' from 46 up to but excluding 53.
                        JahresZeilen = PersTWDt.Select("persid=" & persRw("id") & " AND alteramst >=" & _
                                                       az - 1 & " AND alteramst <" & az + prjahre + 1)
                    End If
                    For Each twRw In JahresZeilen
                        ' The age filter alone can still admit rows outside the projection period,
                        ' so rows are also limited to stichtag up to but excluding maxStichtag.
                        If twRw("stichtag") >= stichtag AndAlso twRw("stichtag") < maxStichtag Then
                            lautMandant = persRw("mid")
                            ' Year rows are keyed by calendar year and, with jeMandant, by mid.
                            ' Otherwise all clients share one row per year, and its mid holds the
                            ' value from the last person written.
                            If jeMandant Then
                                SatzZeilen = tawDt.Select("Jahr=" & CDate(twRw("stichtag")).Year _
                                                & " AND mid=" & lautMandant)
                            Else
                                SatzZeilen = tawDt.Select("Jahr=" & CDate(twRw("stichtag")).Year)
                            End If
                            If SatzZeilen.Length = 0 Then
                                ' The row is added to the table before filling so that a later
                                ' Select for the same year finds it. The three table flags start
                                ' at 0.
                                newJTRw = tawDt.NewRow
                                tawDt.Rows.Add(newJTRw)
                                newJTRw.Item("jahr") = CDate(twRw("stichtag")).Year
                                newJTRw.Item("2005G") = 0
                                newJTRw.Item("1998") = 0
                                newJTRw.Item("2018G") = 0
                            Else
                                newJTRw = SatzZeilen(0)
                            End If
                            newJTRw.Item("mid") = lautMandant
                            ' A flag becomes 1 once any person reaching this year row uses that
                            ' mortality table, and nothing resets it.
                            If persErgdv.Item(0).Item("ergRichttafel") & "" = "Heubeck2018G" Then
                                newJTRw.Item("2018G") = 1
                            ElseIf persErgdv.Item(0).Item("ergRichttafel") & "" = "Heubeck2005G" Then
                                newJTRw.Item("2005G") = 1
                            ElseIf persErgdv.Item(0).Item("ergRichttafel") & "" = "Heubeck1998" Then
                                newJTRw.Item("1998") = 1
                            End If

                            Select Case persRw("personengruppe").ToString
                                Case "Aktive(r)", "Beamte auf Zeit"
                                    If twRw("Stichtag") < persEnd Then
                                        ' Not binds to the comparison only, so bwg is used unless
                                        ' the variant is Teilwertverfahren and useBarwerte is off,
                                        ' in which case twg is used.
                                        If Not BerechnungVariante = "Teilwertverfahren" Or useBarwerte Then
                                            ' A zero amount skips to the next perstw row, so
                                            ' neither sum nor count changes, although mid and the
                                            ' table flag were already set. The "0" prefix makes a
                                            ' null amount read as zero.
                                            If "0" & twRw("bwg") = 0 Then Continue For
                                            newJTRw.Item("aktive") = CDbl("0" & newJTRw.Item("aktive")) + ("0" & twRw("bwg"))
                                        Else
                                            If "0" & twRw("twg") = 0 Then Continue For
                                            newJTRw.Item("aktive") = CDbl("0" & newJTRw.Item("aktive")) + ("0" & twRw("twg"))
                                        End If
                                        newJTRw.Item("anzaktive") = CSng("0" & newJTRw.Item("anzaktive")) + 1
                                    Else ' Rentempfang
                                        newJTRw.Item("rentnerNeu") = CDbl("0" & newJTRw.Item("rentnerNEu")) + ("0" & twRw("bwg"))
                                        newJTRw.Item("anzrentnerNEu") = CSng("0" & newJTRw.Item("anzrentnerNEu")) + 1
                                    End If
                                Case "ehem. Aktive(r)"
                                    If twRw("Stichtag") < persEnd Then
                                        ' Unlike the active branch, zero amounts here are still
                                        ' summed and counted.
                                        If Not BerechnungVariante = "Teilwertverfahren" Or useBarwerte Then
                                            newJTRw.Item("unverfallbar") = CDbl("0" & newJTRw.Item("unverfallbar")) + ("0" & twRw("bwg"))
                                        Else
                                            newJTRw.Item("unverfallbar") = CDbl("0" & newJTRw.Item("unverfallbar")) + ("0" & twRw("twg"))
                                        End If
                                        newJTRw.Item("anzunverfallbar") = CSng("0" & newJTRw.Item("anzunverfallbar")) + 1
                                    Else  'Rentenempfang
                                        newJTRw.Item("rentnerNEu") = CDbl("0" & newJTRw.Item("rentnerNEu")) + ("0" & twRw("bwg"))
                                        newJTRw.Item("anzrentnerNEu") = CSng("0" & newJTRw.Item("anzrentnerNEu")) + 1
                                    End If
                                Case "Rentner(in)", "Versorgungsempfänger"
                                    newJTRw.Item("rentner") = CDbl("0" & newJTRw.Item("rentner")) + ("0" & twRw("bwg"))
                                    newJTRw.Item("anzrentner") = CSng("0" & newJTRw.Item("anzrentner")) + 1
                                Case "Witwe(r)"
                                    newJTRw.Item("witwen") = CDbl("0" & newJTRw.Item("witwen")) + ("0" & twRw("bwg"))
                                    newJTRw.Item("anzwitwen") = CSng("0" & newJTRw.Item("anzwitwen")) + 1
                                Case "Invalide"
                                    ' Invalids with Dynamik are split at persEnd into IR and
                                    ' rentner only when exactly one persdyn row exists and its
                                    ' arjn is true. Every other case adds the amount to IR.
                                    If persRw("versorgungsart") = "Dynamik" Then
                                        persDyndv.RowFilter = "persid=" & persRw("id")
                                        If persDyndv.Count = 1 Then
                                            If persDyndv.Item(0).Item("arjn") Then
                                                If twRw("Stichtag") < persEnd Then
                                                    newJTRw.Item("IR") = CDbl("0" & newJTRw.Item("IR")) + ("0" & twRw("bwg"))
                                                    newJTRw.Item("anzIR") = CSng("0" & newJTRw.Item("anzIR")) + 1
                                                Else
                                                    newJTRw.Item("rentner") = CDbl("0" & newJTRw.Item("rentner")) + ("0" & twRw("bwg"))
                                                    newJTRw.Item("anzrentner") = CSng("0" & newJTRw.Item("anzrentner")) + 1
                                                End If
                                            Else
                                                newJTRw.Item("IR") = CDbl("0" & newJTRw.Item("IR")) + ("0" & twRw("bwg"))
                                                newJTRw.Item("anzIR") = CSng("0" & newJTRw.Item("anzIR")) + 1
                                            End If
                                        Else
                                            newJTRw.Item("IR") = CDbl("0" & newJTRw.Item("IR")) + ("0" & twRw("bwg"))
                                            newJTRw.Item("anzIR") = CSng("0" & newJTRw.Item("anzIR")) + 1
                                        End If
                                    Else
                                        newJTRw.Item("IR") = CDbl("0" & newJTRw.Item("IR")) + ("0" & twRw("bwg"))
                                        newJTRw.Item("anzIR") = CSng("0" & newJTRw.Item("anzIR")) + 1
                                    End If
                                ' Groups not matched by any case add no amount or count, but can
                                ' still create the year row and set mid and flags.
                                Case "Waise", "Waise (lebensl. Zahlung)"
                                    newJTRw.Item("WA") = CDbl("0" & newJTRw.Item("WA")) + ("0" & twRw("bwg"))
                                    newJTRw.Item("anzwa") = CSng("0" & newJTRw.Item("anzwa")) + 1
                            End Select
                        End If
                    Next twRw
                Catch ex As Exception
                    ' Exit For leaves the person loop after the first failing person, so later
                    ' persons are not summed. The mandant and prognose copying below still runs.
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    Exit For
                End Try

            Next persRw
            MandantDt = multDS.DataTable("mandant")
            For Each MandantRw In MandantDt.Rows
                ' Values are copied by column caption, so each column of the target mandant table
                ' must exist in the loaded mandant table, or the outer Catch is reached.
                PrognoseRw = dsRc.Tables("mandant").NewRow
                For Each cl As DataColumn In _
                    dsRc.Tables("mandant").Columns
                    PrognoseRw.Item(cl.Caption) = MandantRw.Item(cl.Caption)
                Next
                dsRc.Tables("mandant").Rows.Add(PrognoseRw)
            Next

            ' A SQLBestand above -1 limits Prognose to that value, otherwise all Prognose rows are
            ' loaded.
            If sqlServer.SQLBestand > -1 Then
                multDS.Add("Select * from Prognose WHERE SQLBestand=" & sqlServer.SQLBestand, "Prognose", False, Nothing, True)
            Else
                multDS.Add("Select * from Prognose", "Prognose", False, Nothing, True)
            End If
            PrognoseDt = multDS.DataTable("prognose")
            For Each PrognoseRw In PrognoseDt.Rows
                ZiseRw = dsRc.Tables("prognose").NewRow
                For Each cl As DataColumn In _
                    dsRc.Tables("prognose").Columns
                    ' Unlike the mandant copy, target columns missing in the loaded Prognose table
                    ' are skipped and stay empty.
                    If PrognoseDt.Columns.Contains(cl.Caption) Then
                        ZiseRw.Item(cl.Caption) = PrognoseRw.Item(cl.Caption)
                    End If
                Next
                dsRc.Tables("prognose").Rows.Add(ZiseRw)
            Next
        Catch ex As Exception
            ' Any error outside the per-person loop lands here. The dataset is still returned in
            ' its current state after Finally closes an open connection.
            MsgBox("Fehler in Zeile 1590: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            If Not GlobalVars.hpr5Conn.isClosed Then GlobalVars.hpr5Conn.CloseConn()
        End Try
        Return dsRc
    End Function


End Class

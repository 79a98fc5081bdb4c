' Builds a per-year summary of the valuation amounts bht, bhv and bhh. Person, perstw, perserg,
' persdyn and mandant rows are loaded from hpr5conn, either for all clients or for one mid. Only
' valuation rows in a window of years after each person's result date are kept, and they are
' summed by person group into one row per year, or per year and client. The first table of a
' dsTORLALIN set receives these sums and its mandant table receives copies of the client rows.
' setMDStoSubreport then passes such a dataset to the report's subreports.
Option Explicit On
Imports System.Math

Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the filled dsTORLALIN set. On an outer error it still returns, holding whatever was
    ''' added before the error. With jeMandant, year rows are keyed by year and mid. Without it, all
    ''' clients share one row per year.
    ''' </summary>
    Private Function getTeilwertEntwicklungBeihMDS(ByVal mid As Long, ByVal jeMandant As Boolean) As DataSet
        Dim i As Integer
        Dim dsTeilwert As New dsTORLALIN
        Dim rm As DataRow
        Dim r As DataRow
        Dim TWFs As DataRow()
        Dim SWFs As DataRow()
        Dim bere As DataRow
        ' i sets the width of the date window in years. It is read from the system parameter
        ' AnzTeilwertZeilen, with 5 passed as the second argument.
        i = sysparFNC.getSysPar("AnzTeilwertZeilen", 5)
        Try
            With dsTeilwert.Tables(0)
                Dim MTabelle As DataTable
                Dim ba As clsMultiDS
                ' A mid of -1 loads every person and every client; person is then also read with
                ' persnr. Any other value limits all five queries to persons of that client and to
                ' the matching mandant row.
                If mid = -1 Then
                    ba = New clsMultiDS("Select persnr,id,personengruppe,gebdat,renteab,mid,versorgungsart from person", "person",
             hpr5conn, False, Nothing, True)
                    ba.Add("Select id,persid,bht,bhv,bhh,stichtag,alteramst from perstw", "perstw", False, Nothing, True)
                    ba.Add("Select persid,ergstichtag, ergrenteab,ergRichttafel,berechnungsvariante from perserg", "perserg", False, Nothing, True)
                    ba.Add("Select * from persdyn", "persdyn", False, Nothing, True)
                    ba.Add("Select * from mandant", "mandant", False, Nothing, False)
                Else
                    ba = New clsMultiDS("Select id,personengruppe,gebdat,renteab,mid,versorgungsart from person where mid=" & mid, "person",
                   hpr5conn, False, Nothing, True)
                    ba.Add("Select id,persid,bht,bhv,bhh,stichtag,alteramst from perstw where persid in (select id from person where mid=" & mid & ")", "perstw", False, Nothing, True)
                    ba.Add("Select persid,ergstichtag,ergrenteab,ergRichttafel,berechnungsvariante from perserg where persid in (select id from person where mid=" & mid & ")", "perserg", False, Nothing, True)
                    ba.Add("Select * from persdyn where persid in (select id from person where mid=" & mid & ")", "persdyn", False, Nothing, True)
                    ba.Add("Select * from mandant where id=" & mid, "mandant", False, Nothing, False)
                End If
                ' This view of persdyn is filtered again for each invalid person further down. dv1
                ' below does the same for perserg.
                Dim dv As DataView = ba.DataTable("persdyn").DefaultView
                Dim pe As DataRow
                Dim DatumErgStTo As Date

                Dim hs As Long
                Dim perstw As DataTable = ba.DataTable("perstw")
                Dim dv1 As DataView = ba.DataTable("perserg").DefaultView
                For Each pe In ba.DataTable("person").Rows
                    ' An error on one person stops that person's remaining rows with a message. Sums
                    ' already added stay, and the loop moves on to the next person.
                    Try
                        ' TWFs holds all valuation rows of the current person. They are checked
                        ' one at a time against the window below.
                        TWFs = perstw.Select("persid=" & pe("id"))

                        ' Only the first perserg row of a person is used. A person without
                        ' perserg, or whose ergstichtag is empty, is skipped entirely.
                        dv1.RowFilter = "persid=" & pe("id")
                        If dv1.Count = 0 Then Continue For
                        If IsDBNull(dv1(0)("ergstichtag")) Then Continue For
                        Dim RentenEintritt As Date
                        ' With no ErgRenteAb, the birth date counts as the retirement start. Every
                        ' valuation date then falls on or after it, so active and former active
                        ' persons count as retirees in the branches below.
                        If dv1(0)("ErgRenteAb") Is DBNull.Value Then
                            RentenEintritt = pe("gebdat")
                        Else
                            RentenEintritt = TechnRentnerZuVersorgungsempfaenger.getRentenEintrittsDatum(dv1(0)("ErgRenteAb"), pe("gebdat"))
                        End If
                        DatumErgStTo = dv1(0)("ergstichtag")
                        For Each twf In TWFs
                            ' A valuation row is kept only if its date lies strictly between
                            ' ergstichtag and ergstichtag plus i years, and bhv plus bhh is above
                            ' zero. Example: ergstichtag 31.12.2020 and i = 5 accept 31.12.2021 to
                            ' 31.12.2024 and reject both 31.12.2020 and 31.12.2025. The bhv+bhh
                            ' test applies even where bht is summed later.
                            If twf("stichtag") > DatumErgStTo AndAlso
                           twf("stichtag") < DateAdd(DateInterval.Year, i, DatumErgStTo) AndAlso
                           CSng("0" & twf("bhv")) + CSng("0" & twf("bhh")) > 0 Then
                            Else
                                Continue For
                            End If
                            hs = pe("mid")
                            ' Finds the summary row for the valuation year, matched on mid as well
                            ' when jeMandant is set.
                            If jeMandant Then SWFs = .Select("Jahr=" & CDate(twf("stichtag")).Year & " AND mid=" & hs) _
                            Else SWFs = .Select("Jahr=" & CDate(twf("stichtag")).Year)
                            ' A new year row starts with all three table flags at 0. The sum and
                            ' count columns are left empty; the "0" & prefix in the additions
                            ' treats them as zero.
                            If SWFs.Length = 0 Then
                                bere = .NewRow : .Rows.Add(bere)
                                bere("jahr") = CDate(twf("stichtag")).Year
                                bere("2005G") = 0
                                bere("1998") = 0
                                bere("2018G") = 0
                            Else
                                bere = SWFs(0)
                            End If
                            ' mid is overwritten on every hit. Without jeMandant, a year row
                            ' therefore keeps the mid of the last person who added to it.
                            bere("mid") = hs
                            ' The flags only ever go from 0 to 1. A year row where persons use
                            ' different tables ends up with several flags set.
                            If dv1(0)("ergRichttafel") & "" = "Heubeck2005G" Then
                                bere("2005G") = 1
                            End If
                            If dv1(0)("ergRichttafel") & "" = "Heubeck1998" Then
                                bere("1998") = 1
                            End If
                            If dv1(0)("ergRichttafel") & "" = "Heubeck2018G" Then
                                bere("2018G") = 1
                            End If
                            ' The group decides which sum and count columns grow. A group not
                            ' listed here still creates or flags the year row but adds no amounts.
                            Select Case pe("personengruppe").ToString
                                Case "Aktive(r)", "Beamte auf Zeit"
                                    If twf("Stichtag") < RentenEintritt Then
                                        ' If berechnungsvariante differs from
                                        ' lblBerechnungsVariante, bhv plus bhh is summed,
                                        ' otherwise bht. The "0" & prefix turns a null into "0"
                                        ' and leaves a number with a leading zero. Example: bhv
                                        ' "1200" and bhh null give 1200 + 0 = 1200.
                                        If dv1(0)("berechnungsvariante") <> lblBerechnungsVariante Then
                                            bere("aktive") = CDbl("0" & bere("aktive")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                        Else
                                            bere("aktive") = CDbl("0" & bere("aktive")) + CSng("0" & twf("bht"))
                                        End If
                                        bere("anzaktive") = CSng("0" & bere("anzaktive")) + 1
                                    Else
                                        If dv1(0)("berechnungsvariante") <> lblBerechnungsVariante Then
                                            bere("rentnerNEu") = CDbl("0" & bere("rentnerNEu")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                        Else
                                            bere("rentnerNEu") = CDbl("0" & bere("rentnerNEu")) + CSng("0" & twf("bht"))
                                        End If
                                        bere("anzrentnerNEu") = CSng("0" & bere("anzrentnerNEu")) + 1
                                    End If
                                ' Former active persons go to unverfallbar before the retirement
                                ' start and to rentnerNEu from then on, like active persons.
                                Case "ehem. Aktive(r)"
                                    If twf("Stichtag") < RentenEintritt Then
                                        If dv1(0)("berechnungsvariante") <> lblBerechnungsVariante Then
                                            bere("unverfallbar") = CDbl("0" & bere("unverfallbar")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                        Else
                                            bere("unverfallbar") = CDbl("0" & bere("unverfallbar")) + CSng("0" & twf("bht"))
                                        End If
                                        bere("anzunverfallbar") = CSng("0" & bere("anzunverfallbar")) + 1
                                    Else
                                        If dv1(0)("berechnungsvariante") <> lblBerechnungsVariante Then
                                            bere("rentnerNEu") = CDbl("0" & bere("rentnerNEu")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                        Else
                                            bere("rentnerNEu") = CDbl("0" & bere("rentnerNEu")) + CSng("0" & twf("bht"))
                                        End If
                                        bere("anzrentnerNEu") = CSng("0" & bere("anzrentnerNEu")) + 1
                                    End If

                                ' Retirees are counted regardless of the retirement start date.
                                Case "Rentner(in)", "Versorgungsempfänger"
                                    If dv1(0)("berechnungsvariante") <> lblBerechnungsVariante Then
                                        bere("rentner") = CDbl("0" & bere("rentner")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                    Else
                                        bere("rentner") = CDbl("0" & bere("rentner")) + CSng("0" & twf("bht"))
                                    End If
                                    bere("anzrentner") = CSng("0" & bere("anzrentner")) + 1
                                Case "Witwe(r)"
                                    If dv1(0)("berechnungsvariante") <> lblBerechnungsVariante Then
                                        ' When bhh is null only bhv is added. Otherwise bhh is
                                        ' added to the sum unconverted.
                                        If twf("bhh") Is DBNull.Value Then
                                            bere("witwen") = CDbl("0" & bere("witwen")) + CSng("0" & twf("bhv"))
                                        Else
                                            bere("witwen") = CDbl("0" & bere("witwen")) + CSng("0" & twf("bhv")) + twf("bhh")
                                        End If
                                    Else
                                        bere("witwen") = CDbl("0" & bere("witwen")) + CSng("0" & twf("bht"))
                                    End If
                                    bere("anzwitwen") = CSng("0" & bere("anzwitwen")) + 1
                                ' For invalid persons the choice between bht and bhv+bhh ignores
                                ' berechnungsvariante. bht is used whenever it is non-zero.
                                Case "Invalide"
                                    If pe("versorgungsart") = "Dynamik" Then
                                        dv.RowFilter = "persid=" & pe("id")
                                        ' Only a Dynamik person with exactly one persdyn row and
                                        ' arjn set is split by retirement start into IR and
                                        ' rentner. All other invalid persons always add to IR.
                                        If dv.Count = 1 Then
                                            If CBool(dv(0)("arjn")) Then
                                                If twf("Stichtag") < RentenEintritt Then
                                                    If CSng("0" & twf("bht")) = 0 Then
                                                        bere("IR") = CDbl("0" & bere("IR")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                                    Else
                                                        bere("IR") = CDbl("0" & bere("IR")) + CSng("0" & twf("bht"))
                                                    End If
                                                    bere("anzIR") = CSng("0" & bere("anzIR")) + 1
                                                Else
                                                    If CSng("0" & twf("bht")) = 0 Then
                                                        bere("rentner") = CDbl("0" & bere("rentner")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                                    Else
                                                        bere("rentner") = CDbl("0" & bere("rentner")) + CSng("0" & twf("bht"))
                                                    End If
                                                    bere("anzrentner") = CSng("0" & bere("anzrentner")) + 1
                                                End If
                                            Else
                                                If CSng("0" & twf("bht")) = 0 Then
                                                    bere("IR") = CDbl("0" & bere("IR")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                                Else
                                                    bere("IR") = CDbl("0" & bere("IR")) + CSng("0" & twf("bht"))
                                                End If
                                                bere("anzIR") = CSng("0" & bere("anzIR")) + 1
                                            End If
                                        Else
                                            If CSng("0" & twf("bht")) = 0 Then
                                                bere("IR") = CDbl("0" & bere("IR")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                            Else
                                                bere("IR") = CDbl("0" & bere("IR")) + CSng("0" & twf("bht"))
                                            End If
                                            bere("anzIR") = CSng("0" & bere("anzIR")) + 1
                                        End If
                                    Else
                                        If CSng("0" & twf("bht")) = 0 Then
                                            bere("IR") = CDbl("0" & bere("IR")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                        Else
                                            bere("IR") = CDbl("0" & bere("IR")) + CSng("0" & twf("bht"))
                                        End If
                                        bere("anzIR") = CSng("0" & bere("anzIR")) + 1
                                    End If
                                ' Both orphan groups share the WA and anzwa columns.
                                Case "Waise", "Waise (lebensl. Zahlung)"
                                    If dv1(0)("berechnungsvariante") <> lblBerechnungsVariante Then
                                        If twf("bhh") Is DBNull.Value Then
                                            bere("WA") = CDbl("0" & bere("WA")) + CSng("0" & twf("bhv")) + 0
                                        Else
                                            bere("WA") = CDbl("0" & bere("WA")) + CSng("0" & twf("bhv")) + CSng("0" & twf("bhh"))
                                        End If
                                    Else
                                        bere("WA") = CDbl("0" & bere("WA")) + CSng("0" & twf("bht"))
                                    End If
                                    bere("anzwa") = CSng("0" & bere("anzwa")) + 1
                            End Select

                        Next
                    Catch ex As Exception
                        ' An error ends this person's remaining valuation rows after a message.
                        ' Sums already added stay, and the loop moves on to the next person.
                        MsgBox("Fehler bei Person " & pe("id").ToString & ": " & ex.Message, MsgBoxStyle.Information, "")
                    End Try

                Next
                ' Client rows are copied column by column, using the target table's captions as
                ' source column names. Each caption of the dsTORLALIN mandant table must therefore
                ' exist in the loaded mandant query.
                MTabelle = ba.DataTable("mandant")
                For Each r In MTabelle.Rows
                    rm = dsTeilwert.Tables("mandant").NewRow
                    For Each col As DataColumn In dsTeilwert.Tables("mandant").Columns
                        rm(col.Caption) = r(col.Caption)
                    Next
                    dsTeilwert.Tables("mandant").Rows.Add(rm)
                Next
            End With
        Catch ex As Exception
            ' Any error outside the per-person handler stops the rest of the build, including the
            ' client copy, and shows only a message.
            MsgBox("Fehler in Zeile 1821: " & ex.Message, MsgBoxStyle.Information, "")
        Finally
            ' The connection is closed here whether the build succeeded or not.
            If Not hpr5conn.isClosed Then hpr5conn.CloseConn()
        End Try
        Return dsTeilwert
    End Function

    ''' <summary>
    ''' Late-bound. Reportdocument needs a Subreports collection whose items expose Database.Tables
    ''' and SetDataSource, or the call fails at run time.
    ''' </summary>
    Private Sub setMDStoSubreport(ByRef reportdocument As Object, ByRef ds As DataSet)
        Dim obj As Object

        For Each obj In reportdocument.Subreports
            ' Subreports without tables are left alone. Every other subreport receives the same
            ' whole dataset.
            If obj.Database.Tables.Count > 0 Then
                obj.SetDataSource(ds)
            End If
        Next

    End Sub


End Class

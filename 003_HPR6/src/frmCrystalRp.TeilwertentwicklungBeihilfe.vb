' Builds and outputs pension-obligation reports for the report form. getTeilwertEntwicklungBeihMDS
' loads persons, their yearly values (perstw), result data (perserg), dynamics rows (persdyn) and
' clients from the database. It adds those values per future year and beneficiary group into the
' first table of a dsTORLALIN dataset, then copies the client rows beside them. setMDStoSubreport
' hands such a dataset to every subreport that has tables. toPrinter fills a report through
' fill_report and prints it, and prepare selects a report in cmbReports and opens the preview
' through showVorschau.
Imports System.Data.odbc
Imports CrystalDecisions.CrystalReports.Engine
Imports System.io


Partial Friend Class frmCrystalRp
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Builds the yearly projection in dsTORLALIN, one row per year, or per year and client when
	''' jeMandant is set. It sums obligations and head counts per beneficiary group and marks which
	''' mortality tables occur. The client rows are copied alongside.
	''' </summary>
	Private Function getTeilwertEntwicklungBeihMDS(ByVal mid As Long, ByVal jeMandant As Boolean) As DataSet
		
        Dim PerstwRows() As DataRow
        Dim dsNEU As New dsTORLALIN
        Dim ds93() As DataRow
        Dim drTeilW As DataRow
        Dim perstwdv As DataTable
        Dim persdynDV As DataView
        Dim perggrDv As DataView
        Dim zielMDT As DataTable
        Dim rowRohmdt As DataRow
        Dim routDR As DataRow
        Dim uebMDS As clsMultiDS
        Dim AnzTeilwertZeilen As Integer
        Dim drMandant As DataRow
        Dim datRentenEintritt As Date
        Dim stichtagDate As Date
        Dim var_mid As Long
		
        ' The system parameter sets the horizon in years after each person's valuation date. With
        ' ergstichtag 31.12.2020 and the default 5, only stichtag values after 31.12.2020 and
        ' before 31.12.2025 pass, so yearly rows for 2021 to 2024 are counted.
        AnzTeilwertZeilen = sysparFNC.getSysPar("AnzTeilwertZeilen", "5")
		
		Try
			' All yearly sums are written into this first table of the typed dataset. The
			' "mandant" table of the same dataset receives the client copies at the end.
			zielMDT = dsNEU.Tables(0)
			
            ' A mid of -1 loads every client's data, and only this query also reads persnr. Any
            ' other value restricts each query to persons whose mid matches and to the client with
            ' that id.
            If mid = -1 Then
                uebMDS = New clsMultiDS("Select persnr,id,personengruppe,gebdat,renteab,mid,versorgungsart from person", "person", hpr5Conn, False, Nothing, True)
                uebMDS.Add("Select id,persid,bht,bhv,bhh,stichtag,alteramst from perstw", "perstw", False, Nothing, True)
                uebMDS.Add("Select persid,ergstichtag, ergrenteab,ergRichttafel,berechnungsvariante from perserg", "perserg", False, Nothing, True)
                uebMDS.Add("Select * from persdyn", "persdyn", False, Nothing, True)
                uebMDS.Add("Select * from mandant", "mandant", False, Nothing, False)
            Else
                uebMDS = New clsMultiDS("Select id,personengruppe,gebdat,renteab,mid,versorgungsart from person where mid=" & mid, "person", hpr5Conn, False, Nothing, True)
                uebMDS.Add("Select id,persid,bht,bhv,bhh,stichtag,alteramst from perstw where persid in (select id from person where mid=" & mid & ")", "perstw", False, Nothing, True)
                uebMDS.Add("Select persid,ergstichtag,ergrenteab,ergRichttafel,berechnungsvariante from perserg where persid in (select id from person where mid=" & mid & ")", "perserg", False, Nothing, True)
                uebMDS.Add("Select * from persdyn where persid in (select id from person where mid=" & mid & ")", "persdyn", False, Nothing, True)
                uebMDS.Add("Select * from mandant where id=" & mid, "mandant", False, Nothing, False)
            End If
			
            ' Both views are shared across the whole person loop, and their RowFilter is reset for
            ' each person before use.
            persdynDV = uebMDS.DataTable("persdyn").DefaultView
            perstwdv = uebMDS.DataTable("perstw")
			
            perggrDv = uebMDS.DataTable("perserg").DefaultView
			
			
			For Each rowRohmdt In uebMDS.DataTable("person").Rows
                Try
					
                    ' These are all yearly value rows of the current person. The horizon and
                    ' amount checks further down decide which of them count.
                    PerstwRows = perstwdv.Select("persid=" & rowRohmdt("id"))
                    perggrDv.RowFilter = "persid=" & rowRohmdt("id")
                    ' A person without a perserg row is skipped. When there are several rows, only
                    ' the first one in view order is used for every decision below.
                    If perggrDv.Count = 0 Then
                        Continue For
                    End If

                    ' Without a valuation date there is no horizon to measure against, so the
                    ' person adds nothing.
                    If IsDBNull(perggrDv(0)("ergstichtag")) = True Then
                        Continue For
                    End If

                    ' Without ErgRenteAb the retirement date falls back to the birth date. Every
                    ' stichtag then counts as on or after retirement, so active and former active
                    ' persons land in the new-pensioner sums.
                    If perggrDv(0)("ErgRenteAb") Is System.DBNull.Value Then
                        datRentenEintritt = rowRohmdt("gebdat")
                    Else
                        datRentenEintritt = getRentenEintrittsDatum(perggrDv(0)("ErgRenteAb"), rowRohmdt("gebdat"))
                    End If

                    stichtagDate = perggrDv(0)("ergstichtag")
					
                    For Each drTeilW In PerstwRows
						
                        ' A row counts only if it lies strictly inside the horizon and bhv plus
                        ' bhh, with DBNull taken as 0, is above 0. A row that carries only bht is
                        ' therefore skipped, even for Teilwertverfahren.
                        If drTeilW("stichtag") > stichtagDate AndAlso _
                        drTeilW("stichtag") < DateAdd(DateInterval.Year, AnzTeilwertZeilen, stichtagDate) AndAlso _
                        If(IsDBNull(drTeilW("bhv")), 0, CSng(drTeilW("bhv"))) + If(IsDBNull(drTeilW("bhh")), 0, CSng(drTeilW("bhh"))) > 0 Then
                            var_mid = rowRohmdt("mid")
									
                            ' With jeMandant the target row is keyed by year and client; otherwise
                            ' all clients share one row per year.
                            If jeMandant Then
                                ds93 = zielMDT.Select("Jahr=" & CDate(drTeilW("stichtag")).Year & " AND mid=" & var_mid)
                            Else
                                ds93 = zielMDT.Select("Jahr=" & CDate(drTeilW("stichtag")).Year)
                            End If
							
                            ' A new row is added to the table before its fields are set. Only the
                            ' three table flags start at 0, and the amount and count columns stay
                            ' empty until the "0" & conversion below reads them as 0.
                            If ds93.Length = 0 Then
                                routDR = zielMDT.NewRow
                                zielMDT.Rows.Add(routDR)
                                routDR("jahr") = CDate(drTeilW("stichtag")).Year
                                routDR("2005G") = 0
                                routDR("1998") = 0
                                routDR("2018G") = 0
                            Else
                                routDR = ds93(0)
                            End If
                            ' mid is written on every hit. When jeMandant is off, the year row
                            ' keeps the mid of the last person added to it.
                            routDR("mid") = var_mid
                            ' A flag is set to 1 as soon as any counted person in that year uses
                            ' the table, and nothing resets it. Any other table name leaves all
                            ' three flags as they are.
                            If perggrDv(0)("ergRichttafel") & "" = "Heubeck2005G" Then
                                routDR("2005G") = 1
                            End If
							
                            If perggrDv(0)("ergRichttafel") & "" = "Heubeck1998" Then
                                routDR("1998") = 1
                            End If
							
                            If perggrDv(0)("ergRichttafel") & "" = "Heubeck2018G" Then
                                routDR("2018G") = 1
                            End If
									
                            ' The group decides which sum column gets the amount. A group not
                            ' listed here still creates the year row and sets its flags, but adds
                            ' no amount or count.
                            Select Case rowRohmdt("personengruppe").ToString
                                Case "Aktive(r)", "Beamte auf Zeit"
                                    ' Before the retirement date the amount counts as active. On
                                    ' or after it, it counts as a new pensioner.
                                    If drTeilW("Stichtag") < datRentenEintritt Then
                                        ' Any variant other than Teilwertverfahren adds bhv plus
                                        ' bhh; Teilwertverfahren adds bht instead.
                                        If perggrDv(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                            ' "0" & x turns a DBNull or empty column into 0, so the
                                            ' first addition to a fresh row works and a missing
                                            ' amount counts as 0. A value of 12.5 becomes "012.5",
                                            ' which is still 12.5.
                                            routDR("aktive") = CDbl("0" & routDR("aktive")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                        Else
                                            routDR("aktive") = CDbl("0" & routDR("aktive")) + CSng("0" & drTeilW("bht"))
                                        End If
                                        ' The count grows by one for each qualifying yearly row. A
                                        ' person therefore counts once in every year row they
                                        ' reach, not once overall.
                                        routDR("anzaktive") = CSng("0" & routDR("anzaktive")) + 1
                                    Else
                                        If perggrDv(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                            routDR("rentnerNEu") = CDbl("0" & routDR("rentnerNEu")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                        Else
                                            routDR("rentnerNEu") = CDbl("0" & routDR("rentnerNEu")) + CSng("0" & drTeilW("bht"))
                                        End If
                                        routDR("anzrentnerNEu") = CSng("0" & routDR("anzrentnerNEu")) + 1
                                    End If
                                Case "ehem. Aktive(r)" 'Unverfallbare Anfänger:
                                    ' Former actives before retirement go to the vested-leaver
                                    ' sum, and after it to the new-pensioner sum, using the same
                                    ' amount rule as actives.
                                    If drTeilW("Stichtag") < datRentenEintritt Then
                                        If perggrDv(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                            routDR("unverfallbar") = CDbl("0" & routDR("unverfallbar")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                        Else
                                            routDR("unverfallbar") = CDbl("0" & routDR("unverfallbar")) + CSng("0" & drTeilW("bht"))
                                        End If
                                        routDR("anzunverfallbar") = CSng("0" & routDR("anzunverfallbar")) + 1
                                    Else
                                        If perggrDv(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                            routDR("rentnerNEu") = CDbl("0" & routDR("rentnerNEu")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                        Else
                                            routDR("rentnerNEu") = CDbl("0" & routDR("rentnerNEu")) + CSng("0" & drTeilW("bht"))
                                        End If
                                        routDR("anzrentnerNEu") = CSng("0" & routDR("anzrentnerNEu")) + 1
                                    End If
                                ' Pensioners are not checked against the retirement date; each
                                ' qualifying row goes to the pensioner sum.
                                Case "Rentner(in)", "Versorgungsempfänger"
                                    If perggrDv(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                        routDR("rentner") = CDbl("0" & routDR("rentner")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                    Else
                                        routDR("rentner") = CDbl("0" & routDR("rentner")) + CSng("0" & drTeilW("bht"))
                                    End If
                                    routDR("anzrentner") = CSng("0" & routDR("anzrentner")) + 1
                                Case "Witwe(r)"
                                    If perggrDv(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                        ' The DBNull check only guards bhh, so a missing bhh adds
                                        ' nothing while bhv is still added.
                                        If Not drTeilW("bhh") Is System.DBNull.Value Then
                                            routDR("witwen") = CDbl("0" & routDR("witwen")) + CSng("0" & drTeilW("bhv")) + drTeilW("bhh")
                                        Else
                                            routDR("witwen") = CDbl("0" & routDR("witwen")) + CSng("0" & drTeilW("bhv"))
                                        End If
                                    Else
                                        routDR("witwen") = CDbl("0" & routDR("witwen")) + CSng("0" & drTeilW("bht"))
                                    End If
                                    routDR("anzwitwen") = CSng("0" & routDR("anzwitwen")) + 1
                                ' For invalids the amount does not depend on the calculation
                                ' variant: a bht of 0 means bhv plus bhh is added, otherwise bht
                                ' alone.
                                Case "Invalide"
                                    ' Only with versorgungsart "Dynamik", exactly one persdyn row
                                    ' and arjn true is the amount split by retirement date.
                                    ' Example: retirement on 01.07.2023 sends stichtag 31.12.2022
                                    ' to IR and 31.12.2023 to rentner. In every other case the
                                    ' amount always goes to IR.
                                    If rowRohmdt("versorgungsart") = "Dynamik" Then
                                        persdynDV.RowFilter = "persid=" & rowRohmdt("id")
                                        If persdynDV.Count = 1 AndAlso persdynDV(0)("arjn") Then
                                            If drTeilW("Stichtag") < datRentenEintritt Then
                                                If CSng("0" & drTeilW("bht")) = 0 Then
                                                    routDR("IR") = CDbl("0" & routDR("IR")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                                Else
                                                    routDR("IR") = CDbl("0" & routDR("IR")) + CSng("0" & drTeilW("bht"))
                                                End If
                                                routDR("anzIR") = CSng("0" & routDR("anzIR")) + 1
                                            Else
                                                If CSng("0" & drTeilW("bht")) = 0 Then
                                                    routDR("rentner") = CDbl("0" & routDR("rentner")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                                Else
                                                    routDR("rentner") = CDbl("0" & routDR("rentner")) + CSng("0" & drTeilW("bht"))
                                                End If
                                                routDR("anzrentner") = CSng("0" & routDR("anzrentner")) + 1
                                            End If
                                        Else
                                            If CSng("0" & drTeilW("bht")) = 0 Then
                                                routDR("IR") = CDbl("0" & routDR("IR")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                            Else
                                                routDR("IR") = CDbl("0" & routDR("IR")) + CSng("0" & drTeilW("bht"))
                                            End If
                                            routDR("anzIR") = CSng("0" & routDR("anzIR")) + 1
                                        End If
                                    Else
                                        If CSng("0" & drTeilW("bht")) = 0 Then
                                            routDR("IR") = CDbl("0" & routDR("IR")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                        Else
                                            routDR("IR") = CDbl("0" & routDR("IR")) + CSng("0" & drTeilW("bht"))
                                        End If
                                        routDR("anzIR") = CSng("0" & routDR("anzIR")) + 1
                                    End If
                                ' Both orphan groups share the WA sum and count.
                                Case "Waise", "Waise (lebensl. Zahlung)"
                                    If perggrDv(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                        If Not drTeilW("bhh") Is System.DBNull.Value Then
                                            routDR("WA") = CDbl("0" & routDR("WA")) + CSng("0" & drTeilW("bhv")) + CSng("0" & drTeilW("bhh"))
                                        Else
                                            routDR("WA") = CDbl("0" & routDR("WA")) + CSng("0" & drTeilW("bhv")) + 0
                                        End If
                                    Else
                                        routDR("WA") = CDbl("0" & routDR("WA")) + CSng("0" & drTeilW("bht"))
                                    End If
                                    routDR("anzwa") = CSng("0" & routDR("anzwa")) + 1
                            End Select
                        End If
                    Next
                Catch ex As Exception
                    ' An error stops only the current person, and the loop goes on with the next
                    ' one. Amounts that person already added to year rows stay in the result.
                    MsgBox("Fehler bei Person " & rowRohmdt("id").ToString & ": " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                End Try
            Next
			
            ' The client rows are copied into the dataset's own mandant table. Each column is
            ' looked up by its caption in the source row, so every caption must exist as a column
            ' in the loaded mandant table.
            Dim dv As DataTable = uebMDS.DataTable("mandant")
			
            For Each rowRohmdt In dv.Rows
                drMandant = dsNEU.Tables("mandant").NewRow
                For Each dc As DataColumn In dsNEU.Tables("mandant").Columns
                    drMandant(dc.Caption) = rowRohmdt(dc.Caption)
                Next
                dsNEU.Tables("mandant").Rows.Add(drMandant)
            Next

		Catch ex As Exception
            ' On any other error the message is shown and the dataset is still returned, possibly
            ' only partly filled.
            MsgBox("Fehler in Zeile 1821: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            ' The connection is closed on success and on error whenever it is still open.
            If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
        End Try
		Return dsNEU
		
	End Function
	
	''' <summary>
	''' The same dataset is bound to every subreport. Subreports with no database tables are
	''' skipped, so SetDataSource is never called on them.
	''' </summary>
	Private Sub setMDStoSubreport(ByRef reportdocument As ReportDocument, ByRef ds As DataSet)
		
		Dim docRep As ReportDocument
		
		For Each docRep In reportdocument.Subreports
			If docRep.Database.Tables.Count > 0 Then
				docRep.SetDataSource(ds)
			End If
		Next 
	End Sub
	
    Friend Sub toPrinter(ByVal reportName As String, ByVal mandant As String)

        Try
            ' kategorie is a form field, so the change from DirtyPerson to Person stays in effect
            ' after printing.
            If kategorie = "DirtyPerson" Then kategorie = "Person"
            ' The filled report is kept in repDocExpo and printed right after.
            repDocExpo = fill_report(mandant, reportName, kategorie, mdsPersonen)

            ' Any error while filling or printing is shown in a message, and nothing is
            ' printed.
            repDocExpo.PrintToPrinter(0, False, 0, 0)

        Catch e As Exception
            MsgBox("Fehler beim Drucken: " & e.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub
	
	
    ''' <summary>
    ''' The report name is placed in the combo box before showVorschau is called, so the preview
    ''' works from that selection.
    ''' </summary>
    Friend Sub prepare(ByVal reportName As String, ByVal mandanten As String)
        cmbReports.Text = reportName
        showVorschau(mandanten)
    End Sub
	
End Class

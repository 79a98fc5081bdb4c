' Builds a DataSet that projects each person's stored yearly values over a number of years from
' the valuation date, summing them into one row per year (or per year and client) with a sum and
' headcount per person group. Persons, their yearly values, result records, dynamics settings and
' clients are loaded first through one clsMultiDS instance; the per-person loop then fills the
' first table of the returned set. Client rows and forecast rows are copied in afterwards, and the
' shared database connection is closed in every outcome. On an error a message box is shown and
' the partly filled set is still returned.
Partial Public Class frmCrystalReportsViewer
    Inherits Form

#Region " Deklarationen "
    ''' <summary>
    ''' Compared with each person's stored calculation variant. Only when it matches, and present
    ''' values were not requested, does the part value (twg) replace the present value (bwg) for
    ''' active and vested persons.
    ''' </summary>
    Friend Const lblBerechnungsVariante As String = "Teilwertverfahren"

#End Region

    ''' <summary>
    ''' mid is "-1" for all clients or a list of client ids separated by commas or semicolons.
    ''' jeMandant keeps separate year rows per client, and useBarwerte forces present values for
    ''' every person group.
    ''' </summary>
    Private Function getTeilwertEntwicklungMDS(ByVal mid As String, ByVal jeMandant As Boolean, ByVal useBarwerte As Boolean) As DataSet
        Dim um As clsMultiDS

        Dim ds As New dsTORLALIN
        Dim mandantrow As DataRow = Nothing
        Dim personrow As DataRow
        Dim perstwrow As DataRow
        Dim perstwrows() As DataRow
        Dim perserg As DataView
        Dim persdyn As DataView
        Dim dtPerstw As DataTable
        Dim mandantdt As DataTable
        Dim gewinnzerlegungdt As DataTable
        Dim gewinnzerlegungrow As DataRow
        Dim alterStichtag As Integer
        Dim rentenEintrittsdatum As Date
        Dim volljahre As Integer = 5
        Dim berechnungsvariante As String
        ' The year count comes from the text box when it is numeric; otherwise it comes from the
        ' system parameter, with 5 as its default.
        If IsNumeric(Me.txtAnzJahre.Text) Then
            volljahre = CInt(Me.txtAnzJahre.Text)
        Else
            volljahre = CInt(sysparFNC.getSysPar("AnzTeilwertZeilen", 5))
        End If
        Dim stichtag As Date = rechengrundlagen.getDrRGa("Stichtag", General.defStichtag)
        ' This is the exclusive upper bound of the projection window, volljahre years after the
        ' valuation date. For example, 31.12.2024 with 5 years gives 31.12.2029.
        Dim stichtagplusfuenfjahre As Date = DateAdd(DateInterval.Year, volljahre, stichtag)

        Try
            ' Every yearly sum row is written into the dataset's first table.
            gewinnzerlegungdt = ds.Tables(0)

            If mid = "-1" Then
                'alle Personen (aktive+nichtaktive) laden
                um = New clsMultiDS("Select persnr,id,personengruppe,versorgungsart,gebdat,renteab,mid from person", "person", General.hpr5conn, False, Nothing, True)
                um.Add("Select id,persid,bwg,twg,stichtag,alteramst from perstw", "perstw", False, Nothing, True)
                um.Add("Select persid,ergstichtag, ergrenteab,ergRichttafel,berechnungsvariante,ErgAlterStichtag from perserg", "perserg", False, Nothing, True)
                um.Add("Select * from persdyn", "persdyn", False, Nothing, True)
                um.Add("Select * from mandant", "mandant", False, Nothing, False)
            Else
                ' Only parts that parse as whole numbers are kept, so "3; 7;x" becomes "3,7"
                ' before it goes into the IN clauses below.
                mid = mid.Replace(";", ",")
                Dim ids As New List(Of String)
                For Each part As String In mid.Split(","c)
                    Dim id As Long
                    If Long.TryParse(part.Trim(), id) Then ids.Add(id.ToString())
                Next
                mid = String.Join(",", ids)
                'alle Personen laden: id,persnr,personengruppe,versorgungsart,gebdat,renteab,mid
                um = New clsMultiDS("Select id,persnr,personengruppe,versorgungsart,gebdat,renteab,mid from person where mid in (" & mid & ")", "person", General.hpr5conn, False, Nothing, True)
                um.Add("Select id,persid,bwg,twg,stichtag,alteramst from perstw where persid in (select id from person where mid in (" & mid & "))", "perstw", False, Nothing, True)
                um.Add("Select persid,ergstichtag,ergrenteab,ergRichttafel,berechnungsvariante,ErgAlterStichtag from perserg where persid in (select id from person where mid in (" & mid & "))", "perserg", False, Nothing, True)
                um.Add("Select * from persdyn where persid in (select id from person where mid in (" & mid & "))", "persdyn", False, Nothing, True)
                um.Add("Select * from mandant where id in (" & mid & ")", "mandant", False, Nothing, False)
            End If
            ' The DefaultView filters below are applied per person on these views. Each RowFilter
            ' assignment replaces the previous one.
            persdyn = um.DataTable("persdyn").DefaultView

            perstwrows = Nothing
            dtPerstw = um.DataTable("perstw")
            perserg = um.DataTable("perserg").DefaultView

            'Hier beginnt die Schleife über alle Personen in dt 'person'
            For Each personrow In um.DataTable("person").Rows
                Try
                    ' Only the first matching result record is used. Persons with no result
                    ' record, or with no result date, are skipped.
                    perserg.RowFilter = "persid=" & personrow("id")

                    If perserg.Count = 0 Then Continue For

                    If IsDBNull(perserg.Item(0).Item("ergstichtag")) Then Continue For
                    ' Without a stored pension start, the result date itself counts as the
                    ' retirement date. Persons at or after that date are then treated as
                    ' pensioners.
                    If perserg.Item(0).Item("ErgRenteAb") Is DBNull.Value Then
                        rentenEintrittsdatum = perserg.Item(0).Item("ergstichtag")
                    Else
                        rentenEintrittsdatum = TechnRentnerZuVersorgungsempfaenger.getRentenEintrittsDatum(perserg.Item(0).Item("ErgRenteAb"), personrow("gebdat"))
                    End If

                    ' The age at the result date is moved forward by the DateDiff year count to
                    ' the valuation date. Prefixing "0" turns a null age into 0. For example, age
                    ' 60 on 31.12.2022 with a valuation date of 31.12.2024 gives 62.
                    alterStichtag = CInt("0" & perserg.Item(0).Item("ErgAlterStichtag")) + DateDiff(DateInterval.Year, perserg.Item(0).Item("ergstichtag"), stichtag)
                    ' Appending "" turns a null variant into an empty string, so the comparison
                    ' with the constant simply fails.
                    berechnungsvariante = perserg.Item(0).Item("berechnungsvariante") & ""

                    'alle Zeilen der temp. Zuführungsberechnung abrufen...
                    perstwrows = dtPerstw.Select("persid=" & personrow("id") & " AND alteramst >=" & (alterStichtag - 1) & " AND alteramst <" & (alterStichtag + volljahre + 1))

                    For Each perstwrow In perstwrows
                        'Schleifenschritte (0 bis volljahre Jahre vorwärts ab Stichtag)
                        If perstwrow("stichtag") >= stichtag AndAlso perstwrow("stichtag") < stichtagplusfuenfjahre Then

                            Dim mid2 As Long = personrow("mid")
                            'Passende Zeile der Gewinnzerlegung zum Jahr suchen

                            If jeMandant Then
                                ' Because the row array is re-evaluated as the year lookup, its
                                ' earlier contents are no longer needed here. Without jeMandant,
                                ' all clients share one row per year.
                                perstwrows = gewinnzerlegungdt.Select("Jahr=" & CDate(perstwrow("stichtag")).Year & " AND mid=" & mid2)
                            Else
                                perstwrows = gewinnzerlegungdt.Select("Jahr=" & CDate(perstwrow("stichtag")).Year)
                            End If
                            If perstwrows.Length = 0 Then
                                'Neue Zeile für das Jahr anlegen
                                gewinnzerlegungrow = gewinnzerlegungdt.NewRow
                                gewinnzerlegungdt.Rows.Add(gewinnzerlegungrow)
                                gewinnzerlegungrow("jahr") = CDate(perstwrow("stichtag")).Year

                                gewinnzerlegungrow("2005G") = 0
                                gewinnzerlegungrow("1998") = 0
                                gewinnzerlegungrow("2018G") = 0
                            Else
                                gewinnzerlegungrow = perstwrows(0)
                            End If

                            ' In the combined mode, mid ends up holding the client of the last
                            ' person who added to that year's row.
                            gewinnzerlegungrow("mid") = mid2
                            ' A flag is set to 1 as soon as any contributing person in that year
                            ' used the matching mortality table. Other table names leave all flags
                            ' unchanged.
                            If perserg.Item(0).Item("ergRichttafel") & "" = "Heubeck2018G" Then
                                gewinnzerlegungrow("2018G") = 1
                            ElseIf perserg.Item(0).Item("ergRichttafel") & "" = "Heubeck2005G" Then
                                gewinnzerlegungrow("2005G") = 1
                            ElseIf perserg.Item(0).Item("ergRichttafel") & "" = "Heubeck1998" Then
                                gewinnzerlegungrow("1998") = 1
                            End If

                            Select Case personrow("personengruppe").ToString
                                Case "Aktive(r)", "Beamte auf Zeit"
                                    'vor Renteneintritt als Aktive zählen, danach als neue Rentner
                                    If perstwrow("Stichtag") < rentenEintrittsdatum Then
                                        ' Not applies only to the comparison. The present value is
                                        ' used unless the variant is the part-value method and
                                        ' useBarwerte is false.
                                        If Not berechnungsvariante = lblBerechnungsVariante Or useBarwerte Then
                                            ' A zero or null value skips the row entirely, so it
                                            ' is not counted either. The other groups count zero
                                            ' values.
                                            If "0" & perstwrow("bwg") = 0 Then Continue For
                                            ' Prefixing "0" turns a null cell into "0" before the
                                            ' numeric addition. For example, a bwg of 1500.5
                                            ' becomes "01500.5", which adds 1500.5.
                                            gewinnzerlegungrow("aktive") = CDbl("0" & gewinnzerlegungrow("aktive")) + ("0" & perstwrow("bwg"))
                                        Else
                                            If "0" & perstwrow("twg") = 0 Then Continue For
                                            gewinnzerlegungrow("aktive") = CDbl("0" & gewinnzerlegungrow("aktive")) + ("0" & perstwrow("twg"))
                                        End If
                                        gewinnzerlegungrow("anzaktive") = CSng("0" & gewinnzerlegungrow("anzaktive")) + 1
                                    Else
                                        ' After retirement, the present value is always used,
                                        ' whatever the calculation variant.
                                        gewinnzerlegungrow("rentnerNeu") = CDbl("0" & gewinnzerlegungrow("rentnerNEu")) + ("0" & perstwrow("bwg"))
                                        gewinnzerlegungrow("anzrentnerNEu") = CSng("0" & gewinnzerlegungrow("anzrentnerNEu")) + 1
                                    End If
                                Case "ehem. Aktive(r)"
                                    If perstwrow("Stichtag") < rentenEintrittsdatum Then
                                        If Not berechnungsvariante = lblBerechnungsVariante Or useBarwerte Then
                                            gewinnzerlegungrow("unverfallbar") = CDbl("0" & gewinnzerlegungrow("unverfallbar")) + ("0" & perstwrow("bwg"))
                                        Else
                                            gewinnzerlegungrow("unverfallbar") = CDbl("0" & gewinnzerlegungrow("unverfallbar")) + ("0" & perstwrow("twg"))
                                        End If
                                        gewinnzerlegungrow("anzunverfallbar") = CSng("0" & gewinnzerlegungrow("anzunverfallbar")) + 1
                                    Else
                                        gewinnzerlegungrow("rentnerNEu") = CDbl("0" & gewinnzerlegungrow("rentnerNEu")) + ("0" & perstwrow("bwg"))
                                        gewinnzerlegungrow("anzrentnerNEu") = CSng("0" & gewinnzerlegungrow("anzrentnerNEu")) + 1
                                    End If
                                Case "Rentner(in)", "Versorgungsempfänger"
                                    gewinnzerlegungrow("rentner") = CDbl("0" & gewinnzerlegungrow("rentner")) + ("0" & perstwrow("bwg"))
                                    gewinnzerlegungrow("anzrentner") = CSng("0" & gewinnzerlegungrow("anzrentner")) + 1

                                Case "Witwe(r)"
                                    gewinnzerlegungrow("witwen") = CDbl("0" & gewinnzerlegungrow("witwen")) + ("0" & perstwrow("bwg"))
                                    gewinnzerlegungrow("anzwitwen") = CSng("0" & gewinnzerlegungrow("anzwitwen")) + 1

                                Case "Invalide"
                                    ' Disabled persons on a dynamic pension are split by the
                                    ' dynamics flag when exactly one dynamics record exists. With
                                    ' the flag set, rows before retirement count as disabled and
                                    ' rows after as pensioners. Every other case counts as
                                    ' disabled.
                                    If personrow("versorgungsart") = "Dynamik" Then
                                        persdyn.RowFilter = "persid=" & personrow("id")
                                        If persdyn.Count = 1 Then
                                            If CBool(persdyn(0)("arjn")) Then
                                                If perstwrow("Stichtag") < rentenEintrittsdatum Then
                                                    gewinnzerlegungrow("IR") = CDbl("0" & gewinnzerlegungrow("IR")) + ("0" & perstwrow("bwg"))
                                                    gewinnzerlegungrow("anzIR") = CSng("0" & gewinnzerlegungrow("anzIR")) + 1
                                                Else
                                                    gewinnzerlegungrow("rentner") = CDbl("0" & gewinnzerlegungrow("rentner")) + ("0" & perstwrow("bwg"))
                                                    gewinnzerlegungrow("anzrentner") = CSng("0" & gewinnzerlegungrow("anzrentner")) + 1
                                                End If
                                            Else
                                                gewinnzerlegungrow("IR") = CDbl("0" & gewinnzerlegungrow("IR")) + ("0" & perstwrow("bwg"))
                                                gewinnzerlegungrow("anzIR") = CSng("0" & gewinnzerlegungrow("anzIR")) + 1
                                            End If
                                        Else
                                            gewinnzerlegungrow("IR") = CDbl("0" & gewinnzerlegungrow("IR")) + ("0" & perstwrow("bwg"))
                                            gewinnzerlegungrow("anzIR") = CSng("0" & gewinnzerlegungrow("anzIR")) + 1
                                        End If
                                    Else
                                        gewinnzerlegungrow("IR") = CDbl("0" & gewinnzerlegungrow("IR")) + ("0" & perstwrow("bwg"))
                                        gewinnzerlegungrow("anzIR") = CSng("0" & gewinnzerlegungrow("anzIR")) + 1
                                    End If

                                Case "Waise", "Waise (lebensl. Zahlung)"
                                    gewinnzerlegungrow("WA") = CDbl("0" & gewinnzerlegungrow("WA")) + ("0" & perstwrow("bwg"))
                                    gewinnzerlegungrow("anzwa") = CSng("0" & gewinnzerlegungrow("anzwa")) + 1
                            End Select

                        End If
                    Next
                Catch ex As Exception
                    ' An error stops the loop over the remaining persons. Processing still
                    ' continues with the client and forecast rows.
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "")
                    Exit For
                End Try
            Next

            'Zum Schluß noch die Mandantendaten zuordnen
            mandantdt = um.DataTable("mandant")
            For Each mandantrow In mandantdt.Rows
                Dim newmandantrow = ds.Tables("mandant").NewRow

                'Alle Spalten der Zieltabelle übernehmen
                For Each col As DataColumn In ds.Tables("mandant").Columns
                    ' Each target column must exist in the loaded client table. Otherwise the
                    ' exception reaches the outer handler, and the forecast rows are not added.
                    newmandantrow(col.Caption) = mandantrow(col.Caption)
                Next

                ds.Tables("mandant").Rows.Add(newmandantrow)
            Next
            'Prognose anfügen
            If rechengrundlagen.SQLBestand > -1 Then
                ' The forecast query is restricted to the selected portfolio only when a value
                ' above -1 is set.
                um.Add("Select * from Prognose WHERE SQLBestand=" & rechengrundlagen.SQLBestand, "Prognose", False, Nothing, True)
            Else
                um.Add("Select * from Prognose", "Prognose", False, Nothing, True)
            End If

            mandantdt = um.DataTable("prognose")
            For Each mandantrow In mandantdt.Rows
                Dim newmandantrow = ds.Tables("prognose").NewRow

                'Alle vorhandenen Spalten der Zieltabelle übernehmen
                For Each col As DataColumn In ds.Tables("prognose").Columns
                    ' Unlike the client copy, target columns missing from the forecast query are
                    ' skipped, so those fields keep their defaults.
                    If mandantdt.Columns.Contains(col.Caption) Then
                        newmandantrow(col.Caption) = mandantrow(col.Caption)
                    End If
                Next

                ds.Tables("prognose").Rows.Add(newmandantrow)
            Next

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1590: " & ex.Message, MsgBoxStyle.Information, "")
        Finally
            ' The shared connection is closed after both success and failure, and only when it is
            ' still open.
            If Not General.hpr5conn.isClosed Then
                General.hpr5conn.CloseConn()
            End If
        End Try

        Return ds
    End Function

End Class

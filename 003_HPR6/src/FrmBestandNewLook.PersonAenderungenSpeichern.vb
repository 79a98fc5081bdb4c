' Saves the edited person back to its table, fills the Beihilfe amount boxes, writes the part-time
' grid into a table and recomputes the retirement start. A value shown in parentheses marks a
' figure the form derived itself rather than one the user entered. fetchBeihilfe blanks such
' values before calling fillPnlPersonBeih, and berechneRenteAbMitAnhebung only overwrites a
' parenthesized start date. fetchBeihilfe does nothing while buf_Altersrente_ab is zero, and
' berechneRenteAbMitAnhebung is the one method here that sets that field.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Convert
Imports System.Math
Imports System.Text.StringBuilder
Imports CrystalDecisions.CrystalReports.Engine

Partial Friend Class FrmBestandNewLook
	Inherits System.Windows.Forms.Form

#Region " person_detail_data "
#Region " innit form "
#End Region

#Region " person detail "
#End Region

#Region " Kuerzungsberechnung "
#End Region
#End Region

#Region " helperfunctions "
#End Region
	''' <summary>
	''' Returns an empty string on success and an error message otherwise. Lookup failures are also
	''' shown in a message box, but save failures are only returned.
	''' </summary>
	Private Function personSaveChanges() As String


		'****
		'** Update Person
		'****
		Dim dr As DataRow
		Dim dt As DataTable
		Try
			dt = mdsPersonen.get_DataTable("Person")
		Catch ex As Exception
			MsgBox("Fehler bei Suchen nach Person " & txtPersonId.Text & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
			Return "Fehler bei Suchen nach Person"
		End Try
		' Exactly one loaded row is required. Any other count aborts before anything is written.
		If dt.Rows.Count > 1 Then
			MsgBox("Fehler: Es wurden mehrere Personen mit der Nummer " & txtPersonId.Text & "gefunden", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
			Return "Fehler: Es wurden mehrere Personen mit der Nummer " & txtPersonId.Text & "gefunden"
		ElseIf dt.Rows.Count = 0 Then
			MsgBox("Fehler: Es wurde keine Person mit der Nummer " & txtPersonId.Text & "gefunden", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
			Return "Es wurde keine Person mit der Nummer " & txtPersonId.Text & "gefunden"
		Else
			Try
				dr = dt.Rows(0)
				Dim strError As String
				' If PersDyn has no rows, Rows(0) throws and lands in the Catch below. A non-empty
				' result from personToDataRow aborts before the change date is set, so nothing is
				' saved.
				strError = personToDataRow(dr, mdsPersonen.get_DataTable("PersDyn").Rows(0))
				If strError.Length > 0 Then
					Return strError
				End If

				' The timestamp is set only after the copy succeeded, just before Update writes
				' the Person table.
				dr.Item("AendDatum") = Now
				mdsPersonen.Update("Person")
			Catch ex As Exception
				' For error number 5, an OleDbException gets the duplicate-number hint and any
				' other exception gets the write-rights hint plus its own message.
				If Err.Number = 5 Then
					If TypeOf ex Is OleDb.OleDbException Then
						Return "Person konnte nicht gespeichert werden. Möglicherweise wurde die Personennummer für diesen Mandant schon verwendet."
					Else
						Return "Person konnte nicht gespeichert werden. Möglicherweise haben Sie keine Schreibrechte." & Chr(13) & Chr(10) & ex.Message
					End If
				Else
					Return "Person konnte nicht gespeichert werden: " & ex.Message
				End If
			End Try
			Return ""
		End If

	End Function

#Region " BEIHILFE "
	Private Sub fetchBeihilfe()
		Dim geschl As String
		Dim BeihilfeVBetrag As String
		Dim BeihilfeWBetrag As String
		Dim BeihilfeTarifNr As String
		Dim HilfsCollection As New Collection

		' Any error in the body moves on to the next statement instead of leaving the sub.
		On Error Resume Next
		If Not glob_beih Then
			Exit Sub
		End If

		If doNothing Then
			Exit Sub
		End If

		If cmbGeschlecht.CanSelect = False Then
			Exit Sub
		End If

		If buf_Altersrente_ab = 0 Then
			Exit Sub
		End If


		geschl = cmbGeschlecht.Text

		If geschl = "" Then
			Exit Sub
		End If

		BeihilfeTarifNr = rechengrundlagen.getDrRGa("BeihTarif", "Beispieltarif")

		' A parenthesized amount was derived by the form, so it is passed as empty and
		' fillPnlPersonBeih recomputes it instead of keeping it as an entry.
		If txtBeihilfeVBetrag.Text.StartsWith("(") Then
			BeihilfeVBetrag = ""
		Else
			BeihilfeVBetrag = txtBeihilfeVBetrag.Text
		End If


		If txtBeihilfePBetrag.Text.StartsWith("(") Then
			BeihilfeWBetrag = ""
		Else
			BeihilfeWBetrag = txtBeihilfePBetrag.Text
		End If


		fillPnlPersonBeih(geschl, BeihilfeVBetrag, BeihilfeWBetrag, New cache)
	End Sub

	Private Sub fillPnlPersonBeih(ByVal geschl As String,
								  ByVal BeihilfeVBetrag As String,
								  ByVal BeihilfePBetrag As String,
								  ByVal cache As cache)
		Dim BeihilfeTarifNr As String
		Dim tarif As beihilfe.beihilfeTarif = Nothing

		If Not glob_beih Then
			Exit Sub
		End If

		' For a new person both boxes are cleared and no tariff is read.
		If isPersonNew Then
			txtBeihilfeVBetrag.Text = ""
			txtBeihilfePBetrag.Text = ""
			Exit Sub
		End If


		BeihilfeTarifNr = rechengrundlagen.getDrRGa("BeihTarif", "Beispieltarif")

		' Prefixing "0" makes an empty string "0", so the implicit numeric comparison is False
		' rather than an error. For example, "" gives 0 (recompute), while "25" gives "025", which
		' is 25 and is kept as an entry.
		If "0" + BeihilfeVBetrag > 0 Then
			txtBeihilfeVBetrag.Text = numToText(BeihilfeVBetrag, "JN2J", 1)
		Else
			' The tariff is looked up only when no positive amount was entered. If none is found,
			' both boxes are cleared.
			tarif = beihilfe.getBeihilfeTarif(-1, BeihilfeTarifNr, sysparFNC.getSysPar("BeihAllgemein", "False"), sysparFNC.getSysPar("BeihAlternativ", "False"))
			If tarif Is Nothing Then
				txtBeihilfeVBetrag.Text = ""
				txtBeihilfePBetrag.Text = ""
				Exit Sub
			End If

			If cmbPersonenGruppe.Text = "Waise" Or cmbPersonenGruppe.Text = "Waise (lebensl. Zahlung)" Then
				'***** WAISEN-Buffer
				If geschl = "männlich" Then
					txtBeihilfeVBetrag.Text = "(" & tarif.WaM & ")"
				Else
					txtBeihilfeVBetrag.Text = "(" & tarif.WaW & ")"
				End If
			ElseIf cmbPersonenGruppe.Text = "Invalide" Then
				'***** INVALIDEN-Buffer
				If geschl = "männlich" Then
					txtBeihilfeVBetrag.Text = "(" & tarif.IrM & ")"
				Else
					txtBeihilfeVBetrag.Text = "(" & tarif.IrW & ")"
				End If
			Else
				' fillBeihilfeWerteBuffer must run first because it supplies buf_bhlf_tarif_Vers,
				' which is formatted next.
				cache.fillBeihilfeWerteBuffer(BeihilfeTarifNr, buf_Altersrente_ab, geschl, tarif)
				txtBeihilfeVBetrag.Text = "(" & numToText(buf_bhlf_tarif_Vers, "JN2J", 1) & ")"
			End If
		End If

		If "0" + BeihilfePBetrag > 0 Then
			txtBeihilfePBetrag.Text = numToText(BeihilfePBetrag, "JN2J", 1)
		Else
			' Orphans get no pensioner amount, so the box keeps whatever text it already had.
			If cmbPersonenGruppe.Text = "Waise" Or cmbPersonenGruppe.Text = "Waise (lebensl. Zahlung)" Then
				'**** keine Ausgabe des Pensionaeren-Betrags 
			Else
				' tarif is still Nothing when the first amount was an entered value, so it is
				' fetched here.
				If tarif Is Nothing Then
					tarif = beihilfe.getBeihilfeTarif(-1, BeihilfeTarifNr, sysparFNC.getSysPar("BeihAllgemein", "False"), sysparFNC.getSysPar("BeihAlternativ", "False"))
					If tarif Is Nothing Then
						txtBeihilfeVBetrag.Text = ""
						txtBeihilfePBetrag.Text = ""
						Exit Sub
					End If
				End If

				If cmbPersonenGruppe.Text = "Invalide" Then
					'***** INVALIDEN-Buffer
					If geschl = "männlich" Then
						txtBeihilfePBetrag.Text = "(" & tarif.IrW & ")"
					Else
						txtBeihilfePBetrag.Text = "(" & tarif.IrM & ")"
					End If
				Else
					cache.fillBeihilfeWerteBuffer(BeihilfeTarifNr, buf_Altersrente_ab, geschl, tarif)
					txtBeihilfePBetrag.Text = "(" & numToText(buf_bhlf_tarif_EP, "JN2J", 1) & ")"
				End If
			End If
		End If

		' With the alternative flag set, both boxes are overwritten, including entered amounts.
		' The value is an Integer, so the format always ends in ".00".
		If sysparFNC.getSysPar("BeihAlternativ", "False") Then
			Dim BhlfeAlternativ As Integer
			BhlfeAlternativ = getBhtAlternativ()
			txtBeihilfePBetrag.Text = "(" & BhlfeAlternativ.ToString("0.00") & ")"
			txtBeihilfeVBetrag.Text = "(" & BhlfeAlternativ.ToString("0.00") & ")"
		End If
	End Sub

	Friend Function getBhtAlternativ() As Integer
		Dim mdsbhtAlternativ As clsMultiDS
		Dim dtbhtAlternativ As DataTable
		Dim drbhtAlternativ As DataRow

		Dim BhtTotalAnzahMA As Integer
		Dim BhtTotalBetrag As Double
		mdsbhtAlternativ = New clsMultiDS _
				("SELECT * FROM BhtAlternativ", "BhtAlternativ", hpr5Conn, False, Nothing, False)

		dtbhtAlternativ = mdsbhtAlternativ.get_DataTable("BhtAlternativ")

		BhtTotalAnzahMA = 0
		BhtTotalBetrag = 0
		' The count converts implicitly to Boolean, so any non-zero count is True.
		If dtbhtAlternativ.Rows.Count Then
			For Each drbhtAlternativ In dtbhtAlternativ.Rows
				' Prefixing 0 turns a DBNull field into "0", and a value 12 becomes "012", which
				' is 12.
				BhtTotalAnzahMA += CInt(0 & drbhtAlternativ.Item("Anzahl"))
				BhtTotalBetrag += CDbl(0 & drbhtAlternativ.Item("Zahlungen"))
			Next
			If Not (BhtTotalAnzahMA = 0) And Not (BhtTotalBetrag = 0) Then
				' The two divisions by 3 cancel out, giving payments per person per month. For
				' example, 36000 over 10 people gives 12000 / 3.333 / 12 = 300, which is then
				' rounded to Integer on return.
				Return BhtTotalBetrag / 3 / (BhtTotalAnzahMA / 3) / 12
			Else
				Return 0
			End If
		Else
			Return 0 'kein eintrag
		End If
	End Function
#End Region

#Region " teilzeit "

	Friend Sub persTZtoDataRow(ByRef dtTeilzeit As DataTable)
		Dim rowGrid As DataGridViewRow
		Dim ir As Integer
		Dim drTZ As DataRow
		Dim PersID As Long = CLng(txtPersonId.Text)
		Dim lrowUseTZold As Integer
		Try
			If dtTeilzeit Is Nothing Then
				Return
			End If

			' Existing rows are reused from the last index backwards. Afterwards, the counter
			' holds the highest index not reused.
			lrowUseTZold = dtTeilzeit.Rows.Count - 1

			For Each rowGrid In grdKuerzungsFaktor.Rows
				' Only grid lines whose first cell is non-blank are written.
				If ("" & rowGrid.Cells(0).Value).ToString.Trim.Length > 0 Then
					'* neue Zeile
					If lrowUseTZold < 0 Then
						drTZ = dtTeilzeit.NewRow
						dtTeilzeit.Rows.Add(drTZ)
					Else
						'* vorhandene Zeile
						drTZ = dtTeilzeit.Rows(lrowUseTZold)
						' A row already marked deleted is replaced by a newly appended row, and
						' the counter still moves past it.
						If drTZ.RowState = DataRowState.Deleted Then
							drTZ = dtTeilzeit.NewRow
							dtTeilzeit.Rows.Add(drTZ)
						End If
						lrowUseTZold -= 1
					End If

					drTZ("PersId") = PersID
					If IsNumeric(rowGrid.Cells(0).Value) Then
						' Conversion errors are swallowed, so the column keeps its previous value,
						' or stays empty on a new row.
						Try
							drTZ("Jahr") = screenToDb(CStr(rowGrid.Cells(0).Value))
						Catch ex As Exception
						End Try
					End If
					If IsNumeric(rowGrid.Cells(1).Value) Then
						Try
							drTZ("Faktor") = screenToDb(CStr(rowGrid.Cells(1).Value))
						Catch ex As Exception
						End Try
					End If
				End If
			Next

			'* die alten nicht gebrauchten TZ loeschen
			For ir = 0 To lrowUseTZold
				' Deletes rows 0 through the counter, which were not reused. For example, 3 rows
				' and 2 filled grid lines reuse rows 2 and 1 and delete row 0. Appended rows sit
				' above these indices, so they are untouched.
				dtTeilzeit.Rows(ir).Delete()
			Next

		Catch ex As Exception
			' The error is only shown, so the caller cannot tell that saving failed.
			show_msg("Fehler beim Speichern der Teilzeitdaten: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
		End Try
	End Sub
#End Region

#Region "-----von BestandALL übernommen ------------------------------------ "

	Private Sub berechneRenteAbMitAnhebung(ByVal dr As DataRow)

		' Only a parenthesized, i.e. derived, start date is recalculated. An entered date is left
		' as it is.
		If txtRenteAb.Text.Trim.StartsWith("(") And txtRenteAb.Text.Trim.EndsWith(")") Then
			' Appending "" turns DBNull fields into empty strings before the call. The result is
			' kept in buf_Altersrente_ab for the Beihilfe calculation.
			buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung(dr.Item("RenteAb") & "",
				dr.Item("MID") & "",
				dr.Item("gebdat") & "",
				dr.Item("Personengruppe") & "",
				dr.Item("zulage") & "",
				dr.Item("DatumErstZugang") & "",
				dr.Item("laufbahn") & "",
				buf_ktab,
				CBool(dr.Item("KuerzErrechnen")),
				New cache, isBeamtenVersorgung)
			txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
		End If

	End Sub

#End Region

#Region "autom. Designer-Code"

#End Region
End Class

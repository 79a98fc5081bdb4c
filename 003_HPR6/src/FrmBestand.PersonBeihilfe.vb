' Fills the insured-person and partner Beihilfe text boxes, copies the Teilzeit grid into a
' DataTable, and recomputes the retirement start shown on screen. Stored amounts that are positive
' are shown as they are, while values derived from a tariff or an average are wrapped in
' parentheses. fillPnlPersonBeih passes the form-level buf_Altersrente_ab into the cache buffer,
' and berechneRenteAbMitAnhebung overwrites that same field, so Beihilfe defaults depend on what
' it last held. getBhtAlternativ supplies monthly averages from the BhtAlternativ table when the
' BeihAlternativ system parameter is set.
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns without touching any text box when glob_beih is off, and clears both boxes when
    ''' isPersonNew is set.
    ''' </summary>
    Private Sub fillPnlPersonBeih(ByVal geschl As String, ByVal BeihilfeVBetrag As String, ByVal BeihilfePBetrag As String, ByVal cache As cache)
        Dim Ret As String
        Dim bht As beihilfe.beihilfeTarif = Nothing
        If Not glob_beih Then
            Exit Sub
        End If

        If Not isPersonNew Then
            Ret = rechengrundlagen.getDrRGa("BeihTarif", "Beispieltarif")


            ' Prepending "0" lets a blank stored amount parse as 0 and fall through to the tariff
            ' branch; for example "12.5" becomes "012.5".
            If CDbl("0" + BeihilfeVBetrag) > 0 Then
                txtBeihilfeVBetrag.Text = numToText(BeihilfeVBetrag, "JN2J", 1)
            Else
                ' A missing tariff clears both boxes and ends the sub, so the partner amount is
                ' left empty too.
                bht = beihilfe.getBeihilfeTarif(-1, Ret, sysparFNC.getSysPar("BeihAllgemein", "False"), sysparFNC.getSysPar("BeihAlternativ", "False"))
                If bht Is Nothing Then
                    txtBeihilfeVBetrag.Text = ""
                    txtBeihilfePBetrag.Text = ""
                    Exit Sub
                End If
                ' An alternative tariff puts WaM and WaW in the two boxes and exits, which also
                ' skips the BeihAlternativ override at the end.
                If bht.isAlternativ Then
                    txtBeihilfeVBetrag.Text = "(" & bht.WaM & ")"
                    txtBeihilfePBetrag.Text = "(" & bht.WaW & ")"
                    Exit Sub
                End If

                ' Orphans and invalids take a gender-specific value straight from the tariff;
                ' every other group gets its value from the cache buffer filled for
                ' buf_Altersrente_ab.
                If cmbPersonenGruppe.Text = "Waise" Or cmbPersonenGruppe.Text = "Waise (lebensl. Zahlung)" Then
                    If geschl = "männlich" Then
                        txtBeihilfeVBetrag.Text = "(" & bht.WaM & ")"
                    Else
                        txtBeihilfeVBetrag.Text = "(" & bht.WaW & ")"
                    End If
                ElseIf cmbPersonenGruppe.Text = "Invalide" Then
                    If geschl = "männlich" Then
                        txtBeihilfeVBetrag.Text = "(" & bht.IrM & ")"
                    Else
                        txtBeihilfeVBetrag.Text = "(" & bht.IrW & ")"
                    End If
                Else
                    Call cache.fillBeihilfeWerteBuffer(Ret, buf_Altersrente_ab, geschl, bht)
                    txtBeihilfeVBetrag.Text = "(" & numToText(beihilfe.buf_bhlf_tarif_Vers, "JN2J", 1) & ")"
                End If
            End If

            If CDbl("0" + BeihilfePBetrag) > 0 Then
                txtBeihilfePBetrag.Text = numToText(BeihilfePBetrag, "JN2J", 1)
            Else
                'Keine Beihilfe für Witwe(r)
                If Not (cmbPersonenGruppe.Text = "Waise" Or cmbPersonenGruppe.Text = "Waise (lebensl. Zahlung)") Then
                    ' bht is still Nothing here only when the insured amount was stored, because
                    ' the branch above fetched it otherwise.
                    If bht Is Nothing Then
                        bht = beihilfe.getBeihilfeTarif(-1, Ret, sysparFNC.getSysPar("BeihAllgemein", "False"), sysparFNC.getSysPar("BeihAlternativ", "False"))
                        If bht Is Nothing Then
                            txtBeihilfeVBetrag.Text = ""
                            txtBeihilfePBetrag.Text = ""
                            Exit Sub
                        End If
                        ' Unlike the insured branch, this does not exit, so the code below then
                        ' sets the partner box again.
                        If bht.isAlternativ Then
                            txtBeihilfePBetrag.Text = "(" & bht.IrW & ")"
                            txtBeihilfeVBetrag.Text = "(" & bht.IrM & ")"
                        End If
                    End If
                    ' An invalid's partner takes the value for the opposite gender: a male insured
                    ' person gets IrW.
                    If cmbPersonenGruppe.Text = "Invalide" Then
                        If geschl = "männlich" Then
                            txtBeihilfePBetrag.Text = "(" & bht.IrW & ")"
                        Else
                            txtBeihilfePBetrag.Text = "(" & bht.IrM & ")"
                        End If
                    Else
                        Call cache.fillBeihilfeWerteBuffer(Ret, buf_Altersrente_ab, geschl, bht)
                        txtBeihilfePBetrag.Text = "(" & numToText(beihilfe.buf_bhlf_tarif_EP, "JN2J", 1) & ")"
                    End If
                End If
            End If

            ' When this parameter is on, both boxes are replaced with two-decimal averages, even
            ' if stored amounts were shown.
            If sysparFNC.getSysPar("BeihAlternativ", "False") Then
                txtBeihilfePBetrag.Text = "(" & getBhtAlternativ("Partner").ToString("0.00") & ")"
                txtBeihilfeVBetrag.Text = "(" & getBhtAlternativ("Versicherter").ToString("0.00") & ")"
            End If
        Else
            txtBeihilfeVBetrag.Text = ""
            txtBeihilfePBetrag.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Adds up Anzahl and Zahlungen over every row of the given Typ and returns 0 for an empty
    ''' table or when either total is zero.
    ''' </summary>
    Friend Function getBhtAlternativ(ByVal typ As String) As Integer
        Dim multiDs As clsMultiDS = New clsMultiDS("SELECT * FROM BhtAlternativ WHERE Typ='" & typ.Replace("'", "''") & "'", "BhtAlternativ", hpr5Conn, False, Nothing, False)
        Dim dt As DataTable = multiDs.DataTable("BhtAlternativ")
        Dim anzahl As Integer = 0
        Dim zahlungen As Double = 0.0
        Dim dr As DataRow
        If dt.Rows.Count = 0 Then
            Return 0
        End If
        For Each dr In dt.Rows
            ' Concatenating with 0 turns a null or empty cell into "0"; a value of 5 becomes "05".
            anzahl = anzahl + CInt(0 & dr("Anzahl"))
            zahlungen = zahlungen + CDbl(0 & dr("Zahlungen"))
        Next
        If Not anzahl = 0 And Not zahlungen = 0 Then
            ' The two divisions by 3 cancel, so this is zahlungen / anzahl / 12 rounded by CInt:
            ' 36000 over 10 gives 300.
            getBhtAlternativ = CInt(zahlungen / 3 / (anzahl / 3) / 12)
        Else
            Return 0
        End If
    End Function

    'Teilzeit vom screen nach Datatable übertragen
    Friend Sub persTZtoDataRow(ByRef dtTeilzeit As DataTable)
        Dim dr As DataRow
        Dim i As Integer
        Dim di As DataGridViewRow
        Dim Pers_Id As Long = CType(txtPersonId.Text, Long)
        Dim rowIndex As Integer

        Try
            If dtTeilzeit Is Nothing Then Exit Sub
            ' Existing rows are reused from the last index downward, and new rows are appended
            ' once the index drops below zero.
            rowIndex = dtTeilzeit.Rows.Count - 1
            For Each di In grdKuerzungsFaktor.Rows
                ' Grid rows whose first cell is blank, such as the empty entry row, write nothing.
                If (di.Cells(0).Value & "").ToString.Trim.Length > 0 Then
                    If rowIndex < 0 Then
                        dr = dtTeilzeit.NewRow
                        dtTeilzeit.Rows.Add(dr)
                    Else
                        dr = dtTeilzeit.Rows(rowIndex)
                        ' A row already marked deleted is not revived; a new row is added, and the
                        ' index still moves past it.
                        If dr.RowState = DataRowState.Deleted Then
                            dr = dtTeilzeit.NewRow
                            dtTeilzeit.Rows.Add(dr)
                        End If
                        rowIndex = rowIndex - 1
                    End If
                    dr.Item("PersId") = Pers_Id
                    ' A non-numeric cell or a failed conversion leaves the column as it was, which
                    ' keeps the old value on a reused row.
                    If IsNumeric(di.Cells(0).Value) Then
                        Try
                            dr.Item("Jahr") = screenToDb(di.Cells(0).Value)
                        Catch ex As Exception

                        End Try
                    End If
                    If IsNumeric(di.Cells(1).Value) Then
                        Try
                            dr.Item("Faktor") = screenToDb(di.Cells(1).Value)
                        Catch ex As Exception

                        End Try
                    End If


                End If
            Next
            ' Rows from 0 to rowIndex were not reused and are deleted; with 5 rows and 2 grid
            ' entries, rows 4 and 3 are reused and rows 0 to 2 are deleted.
            For i = 0 To rowIndex
                dtTeilzeit.Rows(i).Delete()
            Next i
        Catch ex As Exception
            show_msg("Fehler beim Speichern der Teilzeitdaten: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    Private Sub berechneRenteAbMitAnhebung(ByVal dr As DataRow)

        ' Recomputes only when the text is in parentheses, which marks a derived value, and leaves
        ' a typed-in date untouched.
        If txtRenteAb.Text.Trim.StartsWith("(") And txtRenteAb.Text.Trim.EndsWith(")") Then
            buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung("" & dr("RenteAb"), "" & dr("MID"), "" & dr("gebdat"), "" & dr("Personengruppe"), "" & dr("zulage"), "" & dr("DatumErstZugang"), "" & dr("laufbahn"), buf_ktab, CType(dr("KuerzErrechnen"), Boolean), New cache, isBeamtenVersorgung)
            txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
        End If
    End Sub
End Class

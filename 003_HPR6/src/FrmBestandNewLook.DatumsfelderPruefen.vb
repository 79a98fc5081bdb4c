' Validates and normalizes the date fields of the person entry form and keeps the per-person
' pension vectors consistent when birth, entry or commitment dates change. Each Validating handler
' first calls normalize_date on its text box. Most then either refresh the civil-servant vector
' (updateBeamtenVektorOnScreen) or call evtl_shift_vektoren, which rebuilds existing
' non-civil-servant vectors in the shared PersVek table after the user confirms. Everything works
' on the form-wide dataset mdsPersonen. personKopieren replaces that dataset with a new person
' whose rows are copied from the current one. showVektorFrm opens the vector editor for one
' benefit type and writes the edited amount back to its text box.
Imports System.Data
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports Interop

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rejects birth dates with a year below 1900 or later than rgBerechnungsStichTag. It shows a
    ''' message, puts focus back on the field and skips all vector work. Because Or does not
    ''' short-circuit, both CDate conversions run, which is harmless here since IsDate was already
    ''' checked.
    ''' </summary>
    Private Sub txtGebDat_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        normalize_date(sender)

        If IsDate(txtGebDat.Text) Then
            If CDate(txtGebDat.Text).Year < 1900 Or CDate(txtGebDat.Text) > rgBerechnungsStichTag Then
                show_msg("Geburtsdatum ungültig!", Nothing, True, MsgBoxStyle.Exclamation)
                txtGebDat.Focus()
                Exit Sub
            End If
        End If

        ' Vector updates run only when ermittleRentenEintrittScreen returns True. CanFocus limits
        ' them to a field that is visible and enabled.
        If ermittleRentenEintrittScreen() = True Then
            If txtGebDat.CanFocus Then
                If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                    updateBeamtenVektorOnScreen()
                Else
                    If isDatum(txtGebDat.Text) Then
                        ' A True result means some benefit type uses individual dynamics, so the
                        ' user is told to rebuild those vectors by hand.
                        If evtl_shift_vektoren() Then
                            show_msg("Individuelle Vektoren müssen neu aufgebaut werden!", Nothing, True, MsgBoxStyle.Exclamation)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the user agreed to recalculate and at least one AnwDynArt column in
    ''' the first PersDyn row is "Individuell". Every early exit, a "No" answer and any caught
    ''' exception return False. When the user agrees, each benefit type that already has rows in
    ''' PersVek has those rows deleted and recalculated through frmVektor.BerechneVektor. Types
    ''' without rows are left untouched.
    ''' </summary>
    Private Function evtl_shift_vektoren() As Boolean
        ''' <summary>
        ''' Fragt, ob das Eintrittsdatum sich so geändert hat, daß Vektoren verschoben werden müssen
        ''' </summary>

        Dim result As Boolean
        ' Both tables come from the form-wide dataset, so deleting through their view changes the
        ' same PersVek data that the rest of the form uses.
        Dim dtVektor As DataTable = mdsPersonen.get_DataTable("PersVek")
        Dim dtDyn As DataTable = mdsPersonen.get_DataTable("PersDyn")

        result = False
        'Beamte nehmen Sonderrolle ein
        If cmbVersorgungsart.Text = "Beamtenversorgung" Then Return False

        'Vektoren noch nicht vorhanden
        If dtVektor.Rows.Count = 0 Then Return False

        'Parameter noch nicht vorhanden
        If dtDyn.Rows.Count = 0 Then Return False

        Dim vektView As DataView
        ' This form instance is never shown. It is used only to call BerechneVektor.
        Dim vektFrm As New frmVektor
        Dim vektArt As String
        Dim vektValue As String

        ' DefaultView is shared by everything bound to PersVek, which is why the Finally block
        ' clears the RowFilter again.
        vektView = dtVektor.DefaultView

        ' Birth, commitment and first-entry dates must all be valid dates, since each is converted
        ' with CDate in the recalculation calls below. Exit Function here returns False.
        If Not IsDate(txtGebDat.Text) Then Exit Function
        If Not IsDate(txtDatumZusage.Text) Then Exit Function
        If Not IsDate(txtDatumErstZugang.Text) Then Exit Function

        Dim geburtsJahr As Integer
        geburtsJahr = Year(CDate(txtGebDat.Text))
        result = True

        Try
            If Connect_hprDB(ConnStr_dbPath) Then
                If result = True Then
                    If MsgBox("Soll der Vektor neu berechnet werden?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.Yes Then
                        Me.Cursor = Cursors.WaitCursor

                        'Vektorwerte ermitteln. Ggf. aktuellen vektor aktualisieren.
                        '(temp.) Tabelle wird nicht zurückgegeben

                        'Altersrente
                        vektView.RowFilter = "Vektorart='Ar'"
                        ' Rows are always deleted at index 0. Once deleted, a row drops out of the
                        ' view's current-rows set, so Count falls by one each pass and the loop
                        ' ends when the filtered view is empty.
                        If vektView.Count > 0 Then
                            While vektView.Count <> 0
                                vektView.Delete(0)
                            End While
                            vektArt = "Ar"
                            vektValue = txtArWert.Text
                            ' The amount passed is the text of the matching benefit field, here
                            ' the old-age pension amount. The remaining arguments are the same for
                            ' every benefit type.
                            vektFrm.BerechneVektor(mdsPersonen.get_DataTable("PersVek"),
                                                  CLng(txtPersonId.Text),
                                                  dtDyn,
                                                  vektArt,
                                                  txtDatumZusage.Text,
                                                  vektValue,
                                                  CDate(txtDatumErstZugang.Text),
                                                  buf_Altersrente_ab,
                                                  CDate(txtGebDat.Text),
                                                  cmbVersorgungsart.Text,
                                                  cmbPersonenGruppe.Text,
                                                  grdKuerzungsFaktor)
                        End If

                        'Altersrenten-Hinterbliebene
                        vektView.RowFilter = "Vektorart='Arh'"
                        ' The same delete-and-recalculate pattern as for "Ar", here for the
                        ' old-age survivor vector, using txtArhWert.
                        If vektView.Count > 0 Then
                            While vektView.Count <> 0
                                vektView.Delete(0)
                            End While
                            vektArt = "Arh"
                            vektValue = txtArhWert.Text
                            vektFrm.BerechneVektor(mdsPersonen.get_DataTable("PersVek"),
                                                  CLng(txtPersonId.Text),
                                                  dtDyn,
                                                  vektArt,
                                                  txtDatumZusage.Text,
                                                  vektValue,
                                                  CDate(txtDatumErstZugang.Text),
                                                  buf_Altersrente_ab,
                                                  CDate(txtGebDat.Text),
                                                  cmbVersorgungsart.Text,
                                                  cmbPersonenGruppe.Text,
                                                  grdKuerzungsFaktor)

                        End If

                        'Invaliditätsrente
                        vektView.RowFilter = "Vektorart='Ir'"
                        ' The same pattern for the disability pension vector, using txtIrWert.
                        If vektView.Count > 0 Then
                            While vektView.Count <> 0
                                vektView.Delete(0)
                            End While
                            vektArt = "Ir"
                            vektValue = txtIrWert.Text
                            vektFrm.BerechneVektor(mdsPersonen.get_DataTable("PersVek"),
                                                  CLng(txtPersonId.Text),
                                                  dtDyn,
                                                  vektArt,
                                                  txtDatumZusage.Text,
                                                  vektValue,
                                                  CDate(txtDatumErstZugang.Text),
                                                  buf_Altersrente_ab,
                                                  CDate(txtGebDat.Text),
                                                  cmbVersorgungsart.Text,
                                                  cmbPersonenGruppe.Text,
                                                  grdKuerzungsFaktor)
                        End If

                        'Invaliditätsrenten-Hinterbliebene
                        vektView.RowFilter = "Vektorart='Irh'"
                        ' The same pattern for the disability survivor vector, using txtIrhWert.
                        If vektView.Count > 0 Then
                            While vektView.Count <> 0
                                vektView.Delete(0)
                            End While
                            vektArt = "Irh"
                            vektValue = txtIrhWert.Text
                            vektFrm.BerechneVektor(mdsPersonen.get_DataTable("PersVek"),
                                                  CLng(txtPersonId.Text),
                                                  dtDyn,
                                                  vektArt,
                                                  txtDatumZusage.Text,
                                                  vektValue,
                                                  CDate(txtDatumErstZugang.Text),
                                                  buf_Altersrente_ab,
                                                  CDate(txtGebDat.Text),
                                                  cmbVersorgungsart.Text,
                                                  cmbPersonenGruppe.Text,
                                                  grdKuerzungsFaktor)
                        End If


                        'Hinterbliebenenrente
                        vektView.RowFilter = "Vektorart='Hr'"
                        ' The same pattern for the survivor pension vector, using txtHrWert.
                        If vektView.Count > 0 Then
                            While vektView.Count <> 0
                                vektView.Delete(0)
                            End While
                            vektArt = "Hr"
                            vektValue = txtHrWert.Text
                            vektFrm.BerechneVektor(mdsPersonen.get_DataTable("PersVek"),
                                                  CLng(txtPersonId.Text),
                                                  dtDyn,
                                                  vektArt,
                                                  txtDatumZusage.Text,
                                                  vektValue,
                                                  CDate(txtDatumErstZugang.Text),
                                                  buf_Altersrente_ab,
                                                  CDate(txtGebDat.Text),
                                                  cmbVersorgungsart.Text,
                                                  cmbPersonenGruppe.Text,
                                                  grdKuerzungsFaktor)
                        End If


                        'Sterbegeld
                        vektView.RowFilter = "Vektorart='Sg'"
                        ' The same pattern for the death benefit vector. Its amount comes from
                        ' txtStgWert, while its PersDyn column is named with "Stg".
                        If vektView.Count > 0 Then
                            While vektView.Count <> 0
                                vektView.Delete(0)
                            End While
                            vektArt = "Sg"
                            vektValue = txtStgWert.Text
                            vektFrm.BerechneVektor(mdsPersonen.get_DataTable("PersVek"),
                                                  CLng(txtPersonId.Text),
                                                  dtDyn,
                                                  vektArt,
                                                  txtDatumZusage.Text,
                                                  vektValue,
                                                  CDate(txtDatumErstZugang.Text),
                                                  buf_Altersrente_ab,
                                                  CDate(txtGebDat.Text),
                                                  cmbVersorgungsart.Text,
                                                  cmbPersonenGruppe.Text,
                                                  grdKuerzungsFaktor)
                        End If

                        Dim intIndividuell As String = "Individuell"
                        ' Appending "" turns DBNull into an empty string, so a missing value
                        ' compares as not individual instead of throwing. For example, if only
                        ' HrAnwDynArt is "Individuell", the result is True.
                        If intIndividuell = dtDyn.Rows(0)("ArAnwDynArt") & "" OrElse _
                            intIndividuell = dtDyn.Rows(0)("ArhAnwDynArt") & "" OrElse _
                            intIndividuell = dtDyn.Rows(0)("IrAnwDynArt") & "" OrElse _
                            intIndividuell = dtDyn.Rows(0)("IrhAnwDynArt") & "" OrElse _
                            intIndividuell = dtDyn.Rows(0)("HrAnwDynArt") & "" OrElse _
                            intIndividuell = dtDyn.Rows(0)("StgAnwDynArt") & "" Then

                            Return True
                        End If

                    Else
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are reported to the user and not rethrown, so callers receive False.
            MsgBox("Fehler bei der Vektorprüfung: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        Finally
            ' Clears the filter that the per-type passes left on the shared view and restores the
            ' cursor on every path.
            vektView.RowFilter = ""
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Vector handling runs before the commitment date is filled in. On a first entry with an empty
    ''' commitment date, evtl_shift_vektoren therefore exits early, and its result is ignored here
    ''' anyway.
    ''' </summary>
    Private Sub txtDatumErstZugang_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDatumErstZugang.Validating
        normalize_date(sender)
        If txtDatumErstZugang.CanFocus Then
            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                updateBeamtenVektorOnScreen()
            Else
                evtl_shift_vektoren()
            End If
        End If

        ' Defaults the commitment date to the entry date when it is blank, but only if the entry
        ' year lies from 1900 to 2050. Outside that range, a message is shown and the commitment
        ' field stays empty.
        If txtDatumZusage.Text.Trim = "" Then
            If IsDate(txtDatumErstZugang.Text) Then
                If CDate(txtDatumErstZugang.Text).Year < 1900 Or _
                        CDate(txtDatumErstZugang.Text).Year > 2050 Then
                    show_msg("Eintrittsdatum nicht korrekt", Nothing, True, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If

                txtDatumZusage.Text = txtDatumErstZugang.Text
                ' Selecting the copied text lets the user overwrite the default as soon as the
                ' field is entered.
                txtDatumZusage.SelectAll()
            End If
        End If
    End Sub

    Private Sub txtDatumAnrBeg_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDatumAnrBeg.Validating
        normalize_date(sender)

        ' The civil-servant vector refresh runs here whatever the pension type is.
        If txtDatumAnrBeg.CanFocus Then updateBeamtenVektorOnScreen()

        Try
            ' A year outside 1900 to 2050 returns focus, selects the text and informs the user.
            ' Any exception during this check is silently ignored.
            If IsDate(txtDatumAnrBeg.Text) Then
                If CDate(txtDatumAnrBeg.Text).Year < 1900 Or CDate(txtDatumAnrBeg.Text).Year > 2050 Then
                    txtDatumAnrBeg.Focus()
                    txtDatumAnrBeg.SelectAll()
                    MsgBox("Anrechnungsbeginn nicht korrekt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The exit date is only normalized and triggers no further checks.
    ''' </summary>
    Private Sub txtDatumAbgang_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDatumAbgang.Validating
        normalize_date(sender)

    End Sub

    ''' <summary>
    ''' Mirrors the birth-date handler: civil servants get an on-screen vector refresh, other people
    ''' get the optional recalculation and a warning when individual vectors exist.
    ''' </summary>
    Private Sub txtDatumZusage_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDatumZusage.Validating
        normalize_date(sender)
        If txtDatumZusage.CanFocus Then

            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                updateBeamtenVektorOnScreen()
            Else
                If evtl_shift_vektoren() Then
                    show_msg("Individuelle Vektoren müssen neu aufgebaut werden!", Nothing, True, MsgBoxStyle.Exclamation)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' One handler serves the partner birth date and two further date fields, and it only
    ''' normalizes their text.
    ''' </summary>
    Private Sub txtGebDatPartner_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtGebDatPartner.Validating, txtVDWUnverfallbar.Validating, txtVDWDatBeginnRente.Validating
        normalize_date(sender)
    End Sub

    ''' <summary>
    ''' Creates a new person from the one on screen. It gives the copy a new id from
    ''' GetNextSequence, replaces mdsPersonen with a fresh dataset and copies the person row, the
    ''' dynamics row and all non-deleted rows of the dependent tables, rewriting their PersId. The
    ''' copy is marked "Neu", has no personnel number and becomes the current record (isPersonNew).
    ''' </summary>
    Private Sub personKopieren()

        If GlobalVars.irgendein_Fehler = True Then
            ShowDbStatistics()
        End If

        ' All source tables must be captured before mdsPersonen is replaced, because afterwards
        ' the old dataset is no longer reachable. Note that vekTable holds PersTZ and tzTable
        ' holds PersTW.
        Dim thisRow, newRow, editRow, sourceRow As DataRow
        Dim thisTable, yergTable, yerg2Table, vekTable, tzTable, zinsTable, jubTable As DataTable
        jubTable = Nothing
        zinsTable = Nothing

        Try
            If Connect_hprDB(ConnStr_dbPath) Then
                Me.lstPersonen.SelectedItems.Clear()
                txtPersonNummer.Text = ""

                ' Rows(0) requires that a person and its PersDyn row are loaded. Otherwise an
                ' exception is thrown and reported by the Catch block.
                thisRow = mdsPersonen.get_DataTable("Person").Rows(0)
                editRow = mdsPersonen.get_DataTable("PersDyn").Rows(0)
                thisTable = mdsPersonen.get_DataTable("PersErg")
                yerg2Table = mdsPersonen.get_DataTable("PersErg2")
                yergTable = mdsPersonen.get_DataTable("PersVek")
                vekTable = mdsPersonen.get_DataTable("PersTZ")
                tzTable = mdsPersonen.get_DataTable("PersTW")
                zinsTable = mdsPersonen.get_DataTable("persErgZinsen")
                jubTable = mdsPersonen.get_DataTable("PersJub")

                'SQL erzeugen
                isPersonNew = True
                ' The new id is written to the text box first, because every query below builds
                ' its filter from txtPersonId.Text.
                txtPersonId.Text = CStr(mdsPersonen.GetNextSequence("Person", True))
                txtPersonNummer.Text = ""

                mdsPersonen = New clsMultiDS("select * from Person where id = " & txtPersonId.Text, "Person", hpr5Conn, False, Nothing, True)
                newRow = mdsPersonen.get_DataTable("Person").NewRow()

                ' Copying ItemArray takes over every column. The key, number, status and
                ' change-time columns are then overwritten so the copy does not carry the source's
                ' identity.
                newRow.ItemArray = thisRow.ItemArray

                newRow("id") = txtPersonId.Text
                newRow("PersNr") = ""
                newRow("Status") = "Neu"
                newRow("AendDatum") = Now

                ' The preset pension type replaces the copied one only when it is not blank. The
                ' preset personnel group is applied only together with a pension type.
                If mVersArt.Trim <> "" Then
                    newRow("Versorgungsart") = mVersArt
                    cmbVersorgungsart.Text = mVersArt
                    If mPersGruppe.Trim <> "" Then
                        newRow("Personengruppe") = mPersGruppe
                        cmbPersonenGruppe.Text = mPersGruppe
                    End If
                End If

                mdsPersonen.get_DataTable("Person").Rows.Add(newRow)

                ' Each dependent table is loaded for the new id so its schema exists before rows
                ' are added. Each copied row then gets the new PersId.
                mdsPersonen.Add("Select * from PersDyn where PersId=" & txtPersonId.Text, "PersDyn", False, Nothing, True)
                newRow = mdsPersonen.get_DataTable("PersDyn").NewRow()
                newRow.ItemArray = editRow.ItemArray
                newRow("PersId") = txtPersonId.Text
                mdsPersonen.get_DataTable("PersDyn").Rows.Add(newRow)

                'PersVek kopieren
                mdsPersonen.Add("Select * from PersVek where PersId=" & txtPersonId.Text & " order by VektorArt,Jahr", "PersVek", False, Nothing, True)

                For Each sourceRow In yergTable.Rows
                    ' Deleted source rows are skipped, because reading ItemArray of a deleted
                    ' DataRow throws.
                    If sourceRow.RowState <> DataRowState.Deleted Then
                        newRow = mdsPersonen.get_DataTable("PersVek").NewRow()
                        newRow.ItemArray = sourceRow.ItemArray
                        newRow("PersId") = txtPersonId.Text
                        mdsPersonen.get_DataTable("PersVek").Rows.Add(newRow)
                    End If
                Next

                'PersJub kopieren
                mdsPersonen.Add("Select * from PersJub where PersId=" & txtPersonId.Text, "PersJub", False, Nothing, True)

                For Each sourceRow In jubTable.Rows
                    If sourceRow.RowState <> DataRowState.Deleted Then
                        newRow = mdsPersonen.get_DataTable("PersJub").NewRow()
                        newRow.ItemArray = sourceRow.ItemArray
                        newRow("PersId") = txtPersonId.Text
                        mdsPersonen.get_DataTable("PersJub").Rows.Add(newRow)
                    End If
                Next

                'persergzinsen kopieren
                mdsPersonen.Add("select * from persergzinsen where 1=2", "persergzinsen", False, Nothing, True)

                For Each sourceRow In zinsTable.Rows
                    If sourceRow.RowState <> DataRowState.Deleted Then
                        newRow = mdsPersonen.get_DataTable("persergzinsen").NewRow()
                        newRow.ItemArray = sourceRow.ItemArray
                        newRow("PersId") = txtPersonId.Text
                        mdsPersonen.get_DataTable("persergzinsen").Rows.Add(newRow)
                    End If
                Next

                'PersTZ kopieren
                mdsPersonen.Add("Select * from PersTZ where PersId=" & txtPersonId.Text & " order by Jahr", "PersTZ", False, Nothing, True)

                For Each sourceRow In vekTable.Rows
                    If sourceRow.RowState <> DataRowState.Deleted Then
                        newRow = mdsPersonen.get_DataTable("PersTZ").NewRow()
                        newRow.ItemArray = sourceRow.ItemArray
                        newRow("PersId") = txtPersonId.Text
                        mdsPersonen.get_DataTable("PersTZ").Rows.Add(newRow)
                    End If
                Next

                'PersTW
                mdsPersonen.Add("Select * from PersTW where PersId=" & txtPersonId.Text & " order by Stichtag", "PersTW", False, Nothing, True)

                For Each sourceRow In tzTable.Rows
                    If sourceRow.RowState <> DataRowState.Deleted Then
                        newRow = mdsPersonen.get_DataTable("PersTW").NewRow()
                        newRow.ItemArray = sourceRow.ItemArray
                        newRow("PersId") = txtPersonId.Text
                        mdsPersonen.get_DataTable("PersTW").Rows.Add(newRow)
                    End If
                Next

                'PersErg
                mdsPersonen.Add("Select * from PersErg where PersId=" & txtPersonId.Text, "PersErg", False, Nothing, True)

                For Each sourceRow In thisTable.Rows
                    If sourceRow.RowState <> DataRowState.Deleted Then
                        newRow = mdsPersonen.get_DataTable("PersErg").NewRow()
                        newRow.ItemArray = sourceRow.ItemArray
                        newRow("PersId") = txtPersonId.Text
                        mdsPersonen.get_DataTable("PersErg").Rows.Add(newRow)
                    End If
                Next

                'PersErg2
                mdsPersonen.Add("Select * from PersErg2 where PersId=" & txtPersonId.Text, "PersErg2", False, Nothing, True)

                For Each sourceRow In yerg2Table.Rows
                    If sourceRow.RowState <> DataRowState.Deleted Then
                        newRow = mdsPersonen.get_DataTable("PersErg2").NewRow()
                        newRow.ItemArray = sourceRow.ItemArray
                        newRow("PersId") = txtPersonId.Text
                        mdsPersonen.get_DataTable("PersErg2").Rows.Add(newRow)
                    End If
                Next


                ' Reports success and refreshes permissions for the new record state.
                show_msg("Person wurde kopiert.", txtPersonName, False, MsgBoxStyle.Exclamation)

                setBerechtigungen()

            End If
        Catch ex As Exception
            MsgBox("Fehler beim Kopieren der Person: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        Finally
            ' Closes the connection whether the copy succeeded or failed.
            If hpr5Conn.isClosed = False Then
                hpr5Conn.CloseConn()
            End If
        End Try
    End Sub

    Private Sub toolNeuePersonKopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolNeuePersonKopieren.Click
        personKopieren()
    End Sub

    Private Sub btnAltersRente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' An amount must be entered before the old-age vector can be opened. The message names the
        ' field by its check box caption.
        If Me.txtArWert.TextLength = 0 Then
            MsgBox("Bitte tragen Sie einen Betrag in das Feld " & chkArJN.Text, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Me.txtArWert.Focus()
            Exit Sub
        End If

        showVektorFrm("Ar")

    End Sub

    ''' <summary>
    ''' Opens the vector editor for one benefit type after plausi_stammdaten approves the master
    ''' data. The editor receives the current amount of the matching field and edits PersVek in
    ''' place. The dirty state and a possibly changed base amount are then carried back to the form.
    ''' An unknown type shows an error and opens nothing.
    ''' </summary>
    Private Sub showVektorFrm(ByVal vektorArt As String)
        Dim vektFrm As frmVektor = Nothing

        Dim vektValue As String
        Try
            If plausi_stammdaten("Vektor", vektorArt) Then
                Select Case vektorArt
                    Case "Ar" : vektValue = txtArWert.Text
                    Case "Arh" : vektValue = txtArhWert.Text
                    Case "Ir" : vektValue = txtIrWert.Text
                    Case "Irh" : vektValue = txtIrhWert.Text
                    Case "Hr" : vektValue = txtHrWert.Text
                    Case "Sg" : vektValue = txtStgWert.Text
                    Case "ArSg" : vektValue = txtArStg.Text
                    Case "IrSg" : vektValue = txtIrStg.Text
                    Case Else
                        MsgBox("Fehler: Vektorart nicht definiert", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                        Exit Sub
                End Select

                vektFrm = New frmVektor
                ' Requires valid dates in the entry and birth fields and a numeric person id. If a
                ' conversion fails, it is reported by the Catch block.
                vektFrm.init(mdsPersonen.get_DataTable("PersVek"), _
                             CLng(txtPersonId.Text), _
                             mdsPersonen.get_DataTable("PersDyn"), _
                             vektorArt, _
                             txtDatumZusage.Text, _
                             vektValue, _
                             CDate(txtDatumErstZugang.Text), _
                             buf_Altersrente_ab, _
                             CDate(txtGebDat.Text), _
                         cmbVersorgungsart.Text, cmbPersonenGruppe.Text, _
                             grdKuerzungsFaktor)

                vektFrm.ShowDialog()

                ' Clears the form's message area after the dialog closes.
                show_msg("", Nothing, True, MsgBoxStyle.Exclamation)

                If vektFrm.isDirty Then
                    personIsDirty = True
                    lblStatus.Text = "Geändert"
                End If

                ' For salary-dependent dynamics, the field keeps its previous text. For other
                ' dynamics, a base amount of 0 or more replaces it, formatted by numToText, while
                ' -1 leaves the text unchanged.
                Select Case vektFrm.cmbDynArt.Text
                    Case "Gehaltsabhängig (Steigerung %)"
                    Case Else
                        If vektFrm.getSockelBetrag > -1 Then
                            vektValue = numToText(vektFrm.getSockelBetrag, "JJ2J", 1)
                        End If
                End Select

                ' Only the six single benefit types are written back. The values for "ArSg" and
                ' "IrSg" are read but never returned to their fields.
                Select Case vektorArt
                    Case "Ar" : txtArWert.Text = vektValue
                    Case "Arh" : txtArhWert.Text = vektValue
                    Case "Ir" : txtIrWert.Text = vektValue
                    Case "Irh" : txtIrhWert.Text = vektValue
                    Case "Hr" : txtHrWert.Text = vektValue
                    Case "Sg" : txtStgWert.Text = vektValue
                End Select
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 10179: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            ' A form opened with ShowDialog is not disposed on close, so it is disposed here
            ' explicitly.
            If vektFrm IsNot Nothing Then vektFrm.Dispose()
        End Try
    End Sub

End Class

' Creates new persons, copies the loaded person into a new one, validates the date fields on the
' person panel and keeps the person's stored vectors in step with those dates. Creating a person
' switches to the person tab and fills the panel for a new record. Copying replaces the form-wide
' mdsPersonen with a data set for a new id and re-adds copies of every child table row. Date
' handlers first normalize the typed text, then either update the civil-servant vector or call
' evtl_shift_vektoren, which deletes and recalculates each vector type already present in PersVek.
' showVektorFrm edits one vector type in a modal frmVektor and writes the resulting amount back to
' the matching field.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports FastReport

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read by showVektorFrm for the vector types ArSg and IrSg; the write-back after that dialog
    ''' does not include these two fields.
    ''' </summary>
    Private WithEvents txtArStg As TextBox
    Private WithEvents txtIrStg As TextBox

    ''' <summary>
    ''' Starts a new person under the selected client and shows an empty person panel.
    ''' </summary>
    Private Sub toolPersonNeu_Click(sender As Object, e As EventArgs) Handles toolPersonNeu.Click

        fill_grdErgebnisKompakt(True)

        ' A person can only be created under a client, so nothing changes unless one is marked in
        ' lstMandanten.
        If lstMandanten.SelectedItems.Count = 0 Then
            MsgBox("Bitte markieren Sie zuerst den Mandant unter dem die Person erstellt werden soll.", 64 + 0 + 0, "HPR Pensionsrückstellung")
            Return
        End If

        ' The flag is raised only for this programmatic tab switch and is reset right after, so
        ' the tab control lets the switch through.
        Me.alllowTabControlDeselect = True
        Me.tabControl1.SelectTab(Me.tabPerson)
        Me.alllowTabControlDeselect = False

        ' -1 is passed where an existing person id would otherwise go.
        fillPnlPerson(-1)

    End Sub

    ''' <summary>
    ''' Normalizing first lets IsDate judge the reformatted text rather than what was typed.
    ''' </summary>
    Private Sub txtGebDat_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtGebDat.Validating
        PrAllg.normalize_date(sender)

        If IsDate(txtGebDat.Text) Then
            Dim gebDat As Date = CDate(txtGebDat.Text)
            ' Accepts birth years from 1900 up to the calculation reference date. For example,
            ' 31.12.1899 is rejected. e.Cancel is not set, so focus is put back on the field
            ' instead and the vector steps are skipped.
            If gebDat.Year < 1900 Or gebDat > vmb.rgBerechnungsStichTag Then
                PrAllg.show_msg("Geburtsdatum ungültig!", Nothing, True, 48)
                txtGebDat.Focus()
                Return
            End If
        End If

        ' Vectors are recalculated only when ermittleRentenEintrittScreen succeeds and the field
        ' can take focus.
        If ermittleRentenEintrittScreen() AndAlso txtGebDat.CanFocus Then

            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                updateBeamtenVektorOnScreen()
            ElseIf PrAllg.isDatum(txtGebDat.Text) Then
                ' A True result means at least one dynamic type is "Individuell". Those vectors
                ' cannot be derived automatically, so the user is told to rebuild them.
                If evtl_shift_vektoren() Then
                    PrAllg.show_msg("Individuelle Vektoren müssen neu aufgebaut werden!", Nothing, True, 48)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' For each of the six types Ar, Arh, Ir, Irh, Hr and Sg that already has rows, deletes them
    ''' and recalculates them through BerechneVektor, using the amount field for that type. Types
    ''' without rows are not created. Returns False for Beamtenversorgung, when PersVek or PersDyn
    ''' is empty, or when the birth, grant or entry date is not a date.
    ''' </summary>
    Private Function evtl_shift_vektoren() As Boolean

        Dim dtPersVek As DataTable = mdsPersonen.get_DataTable("PersVek")
        Dim dtPersDyn As DataTable = mdsPersonen.get_DataTable("PersDyn")
        Dim dummy As Boolean = False

        If cmbVersorgungsart.Text = "Beamtenversorgung" Then Return False
        If dtPersVek.Rows.Count = 0 Then Return False
        If dtPersDyn.Rows.Count = 0 Then Return False

        Dim iVek As New frmVektor
        ' Filtering and deleting through this view removes rows from dtPersVek itself, which is
        ' the same table that BerechneVektor receives later.
        Dim dvVek As DataView = dtPersVek.DefaultView
        If Not IsDate(txtGebDat.Text) Then Return False
        If Not IsDate(txtDatumZusage.Text) Then Return False
        If Not IsDate(txtDatumErstZugang.Text) Then Return False

        Dim gebDatJahr As Integer = Year(CDate(txtGebDat.Text))

        Dim alterInZ As String
        Dim artAlter As String

        Try

            If dummy Then
                If MsgBox("Soll der Vektor neu berechnet werden?", 32 + 4 + 0, "HPR Pensionsrückstellung") <> 6 Then
                    Return False
                End If
            End If

            Me.Cursor = Cursors.WaitCursor
            dvVek.RowFilter = "Vektorart='Ar'"
            If dvVek.Count > 0 Then
                ' Deleted rows drop out of the filtered view, so deleting index 0 shrinks Count on
                ' each pass until no row of the type is left.
                While dvVek.Count <> 0
                    dvVek.Delete(0)
                End While
                artAlter = "Ar"
                alterInZ = txtArWert.Text
                ' Recalculation runs only after the old rows of this type are gone, so the new
                ' rows do not mix with stale ones. A non-numeric person id makes CLng throw, which
                ' ends up in the Catch.
                iVek.BerechneVektor(mdsPersonen.get_DataTable("PersVek"), CLng(txtPersonId.Text), dtPersDyn, artAlter, txtDatumZusage.Text, alterInZ,
                                    CDate(txtDatumErstZugang.Text), vmb.buf_Altersrente_ab, CDate(txtGebDat.Text), cmbVersorgungsart.Text, cmbPersonenGruppe.Text, grdKuerzungsFaktor)

            End If

            'Invaliden- AR
            dvVek.RowFilter = "Vektorart='Arh'"
            If dvVek.Count > 0 Then
                While dvVek.Count <> 0
                    dvVek.Delete(0)
                End While
                artAlter = "Arh"
                alterInZ = txtArhWert.Text
                iVek.BerechneVektor(mdsPersonen.get_DataTable("PersVek"), CLng(txtPersonId.Text), dtPersDyn, artAlter, txtDatumZusage.Text, alterInZ,
                                    CDate(txtDatumErstZugang.Text), vmb.buf_Altersrente_ab, CDate(txtGebDat.Text), cmbVersorgungsart.Text, cmbPersonenGruppe.Text, grdKuerzungsFaktor)

            End If


            dvVek.RowFilter = "Vektorart='Ir'"
            If dvVek.Count > 0 Then
                While dvVek.Count <> 0
                    dvVek.Delete(0)
                End While
                artAlter = "Ir"
                alterInZ = txtIrWert.Text
                iVek.BerechneVektor(mdsPersonen.get_DataTable("PersVek"), CLng(txtPersonId.Text), dtPersDyn, artAlter, txtDatumZusage.Text, alterInZ,
                                    CDate(txtDatumErstZugang.Text), vmb.buf_Altersrente_ab, CDate(txtGebDat.Text), cmbVersorgungsart.Text, cmbPersonenGruppe.Text, grdKuerzungsFaktor)
            End If


            'Invaliden- R
            dvVek.RowFilter = "Vektorart='Irh'"
            If dvVek.Count > 0 Then
                While dvVek.Count <> 0
                    dvVek.Delete(0)
                End While
                artAlter = "Irh"
                alterInZ = txtIrhWert.Text
                iVek.BerechneVektor(mdsPersonen.get_DataTable("PersVek"), CLng(txtPersonId.Text), dtPersDyn, artAlter, txtDatumZusage.Text, alterInZ,
                                    CDate(txtDatumErstZugang.Text), vmb.buf_Altersrente_ab, CDate(txtGebDat.Text), cmbVersorgungsart.Text, cmbPersonenGruppe.Text, grdKuerzungsFaktor)
            End If

            dvVek.RowFilter = "Vektorart='Hr'"
            If dvVek.Count > 0 Then
                While dvVek.Count <> 0
                    dvVek.Delete(0)
                End While
                artAlter = "Hr"
                alterInZ = txtHrWert.Text
                iVek.BerechneVektor(mdsPersonen.get_DataTable("PersVek"), CLng(txtPersonId.Text), dtPersDyn, artAlter, txtDatumZusage.Text, alterInZ,
                                    CDate(txtDatumErstZugang.Text), vmb.buf_Altersrente_ab, CDate(txtGebDat.Text), cmbVersorgungsart.Text, cmbPersonenGruppe.Text, grdKuerzungsFaktor)
            End If

            ' The Sg type reads its amount from txtStgWert, and its dynamic column below is named
            ' StgAnwDynArt.
            dvVek.RowFilter = "Vektorart='Sg'"
            If dvVek.Count > 0 Then
                While dvVek.Count <> 0
                    dvVek.Delete(0)
                End While
                artAlter = "Sg"
                alterInZ = txtStgWert.Text
                iVek.BerechneVektor(mdsPersonen.get_DataTable("PersVek"), CLng(txtPersonId.Text), dtPersDyn, artAlter, txtDatumZusage.Text, alterInZ,
                                    CDate(txtDatumErstZugang.Text), vmb.buf_Altersrente_ab, CDate(txtGebDat.Text), cmbVersorgungsart.Text, cmbPersonenGruppe.Text, grdKuerzungsFaktor)
            End If

            ' Appending "" turns DBNull into an empty string, so a missing column value compares
            ' as not "Individuell" instead of throwing.
            If (dtPersDyn.Rows(0).Item("ArAnwDynArt") & "" = "Individuell") OrElse
                (dtPersDyn.Rows(0).Item("ArhAnwDynArt") & "" = "Individuell") OrElse
                (dtPersDyn.Rows(0).Item("IrAnwDynArt") & "" = "Individuell") OrElse
                (dtPersDyn.Rows(0).Item("IrhAnwDynArt") & "" = "Individuell") OrElse
                (dtPersDyn.Rows(0).Item("HrAnwDynArt") & "" = "Individuell") OrElse
                (dtPersDyn.Rows(0).Item("StgAnwDynArt") & "" = "Individuell") Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MsgBox("Fehler beim Neuaufbau der Vektoren: " & ex.Message, 16, "HPR Pensionsrückstellung")
        Finally
            ' DefaultView is shared with every other user of PersVek, so the filter must be
            ' cleared even after an error. Any exception is reported in the Catch, and the
            ' function then returns False.
            dvVek.RowFilter = ""
            Me.Cursor = Cursors.Default
        End Try


    End Function

    ''' <summary>
    ''' The vectors are recalculated before the grant date gets filled in. So when the grant date is
    ''' still empty, evtl_shift_vektoren returns early on this pass. Its result is not used here, so
    ''' no "Individuell" message appears.
    ''' </summary>
    Private Sub txtDatumErstZugang_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDatumErstZugang.Validating

        PrAllg.normalize_date(sender)

        If txtDatumErstZugang.CanFocus Then
            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                updateBeamtenVektorOnScreen()
            Else
                evtl_shift_vektoren()
            End If
        End If

        ' An empty grant date takes over the entry date. For example, entry 01.04.2010 with an
        ' empty grant field sets the grant date to 01.04.2010, but only for years 1900 to 2050.
        If txtDatumZusage.Text.Trim = "" Then
            If IsDate(txtDatumErstZugang.Text) Then
                Dim dtEintritt As Date = CDate(txtDatumErstZugang.Text)
                If dtEintritt.Year < 1900 Or dtEintritt.Year > 2050 Then
                    PrAllg.show_msg("Eintrittsdatum nicht korrekt", Nothing, True, 48)
                    Return
                End If

                txtDatumZusage.Text = txtDatumErstZugang.Text
                txtDatumZusage.SelectAll()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The civil-servant vector is updated whatever the pension type is, and before the range check
    ''' below.
    ''' </summary>
    Private Sub txtDatumAnrBeg_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDatumAnrBeg.Validating

        PrAllg.normalize_date(sender)

        If txtDatumAnrBeg.CanFocus Then
            updateBeamtenVektorOnScreen()
        End If

        Try
            If IsDate(txtDatumAnrBeg.Text) Then
                Dim dtPruef As Date = CDate(txtDatumAnrBeg.Text)

                ' A year outside 1900–2050 puts focus back on the field with the text selected.
                ' Exceptions in this check are caught and dropped.
                If dtPruef.Year < 1900 Or dtPruef.Year > 2050 Then
                    txtDatumAnrBeg.Focus()
                    txtDatumAnrBeg.SelectAll()
                    MsgBox("Anrechnungsbeginn nicht korrekt", 64, "HPR Pensionsrückstellung")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Serves both the anniversary start and the leaving date, and only normalizes the text.
    ''' </summary>
    Private Sub txtDatumAbgang_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtJubiStart.Validating, txtDatumAbgang.Validating
        PrAllg.normalize_date(sender)

    End Sub

    Private Sub txtGebDatPartner_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtGebDatPartner.Validating
        PrAllg.normalize_date(sender)
    End Sub


    ''' <summary>
    ''' Copies the loaded person, with its PersDyn, PersVek, PersJub, persErgZinsen, PersTZ, PersTW,
    ''' PersErg and PersErg2 rows, under a new id as Added rows. A later save then inserts them
    ''' while the source person stays untouched.
    ''' </summary>
    Private Sub personKopieren()


        Dim drPerson As DataRow = Nothing
        Dim drPersDyn As DataRow = Nothing
        Dim drNeu As DataRow = Nothing
        Dim drPersErg As DataRow = Nothing
        Dim drPersErg2 As DataRow = Nothing
        Dim drPersVek As DataRow = Nothing
        Dim drPersTZ As DataRow = Nothing
        Dim drPersTW As DataRow = Nothing
        Dim drErgInfo As DataRow = Nothing
        Dim dtPersJub As DataTable = Nothing

        Dim dtPersErg As DataTable
        Dim dtPersErg2 As DataTable
        Dim dtPersVek As DataTable
        Dim dtPersTZ As DataTable
        Dim dtPersTW As DataTable
        Dim dtErgInfo As DataTable = Nothing
        Try

            ' Clears the list selection and the person number so the form no longer points at the
            ' source person.
            lstPersonen.SelectedItems.Clear()
            txtPersonNummer.Text = ""
            'NEUE PERSON-->INSERT

            drPerson = mdsPersonen.get_DataTable("Person").Rows(0)
            drPersDyn = mdsPersonen.get_DataTable("PersDyn").Rows(0)

            dtPersErg = mdsPersonen.get_DataTable("PersErg")
            dtPersErg2 = mdsPersonen.get_DataTable("PersErg2")
            dtPersVek = mdsPersonen.get_DataTable("PersVek")
            dtPersTZ = mdsPersonen.get_DataTable("PersTZ")
            dtPersTW = mdsPersonen.get_DataTable("PersTW")
            dtErgInfo = mdsPersonen.get_DataTable("persErgZinsen")
            dtPersJub = mdsPersonen.get_DataTable("PersJub")


            isPersonNew = True

            ' The new id comes from the Person sequence and goes into the text box. Every query
            ' and PersId assignment below reads it back from there.
            txtPersonId.Text = CStr(mdsPersonen.GetNextSequence("Person", True))
            txtPersonNummer.Text = ""

            ' Loads by the new id, so the Person table arrives with its schema but without rows.
            mdsPersonen = New clsMultiDS("select * from Person where id = " & txtPersonId.Text, "Person", GlobalVars.hpr5Conn, False, Nothing, True)


            'PERSON
            drNeu = mdsPersonen.get_DataTable("Person").NewRow
            ' ItemArray copies every column value. Only the columns set below differ from the
            ' source.
            drNeu.ItemArray = drPerson.ItemArray

            drNeu("id") = txtPersonId.Text
            drNeu("PersNr") = ""
            drNeu("Status") = "Neu"
            drNeu("AendDatum") = Now

            ' A preset pension type overrides the copied one, and the preset person group is
            ' applied only together with it.
            If mVersArt.Trim <> "" Then
                drNeu("Versorgungsart") = mVersArt
                Me.cmbVersorgungsart.Text = mVersArt
                If mPersGruppe.Trim <> "" Then
                    drNeu("Personengruppe") = mPersGruppe
                    cmbPersonenGruppe.Text = mPersGruppe
                End If
            End If

            mdsPersonen.get_DataTable("Person").Rows.Add(drNeu)

            ' Each child table is added with a query for the new PersId to get its schema and an
            ' empty row set. Copied rows then get the new PersId.
            mdsPersonen.Add("Select * from PersDyn where PersId=" & txtPersonId.Text, "PersDyn", False, Nothing, True)
            drNeu = mdsPersonen.get_DataTable("PersDyn").NewRow
            drNeu.ItemArray = drPersDyn.ItemArray

            drNeu("PersId") = txtPersonId.Text
            mdsPersonen.get_DataTable("PersDyn").Rows.Add(drNeu)


            'PersVek
            mdsPersonen.Add("Select * from PersVek where PersId=" & txtPersonId.Text & " order by VektorArt,Jahr", "PersVek", False, Nothing, True)
            For Each dr As DataRow In dtPersVek.Rows
                ' Values of a deleted row cannot be read, and such rows should not be copied
                ' anyway, so they are skipped.
                If dr.RowState <> DataRowState.Deleted Then
                    drPersVek = mdsPersonen.get_DataTable("PersVek").NewRow
                    drPersVek.ItemArray = dr.ItemArray

                    drPersVek("PersId") = txtPersonId.Text
                    mdsPersonen.get_DataTable("PersVek").Rows.Add(drPersVek)
                End If
            Next

            'Jubi
            mdsPersonen.Add("Select * from PersJub where PersId=" & txtPersonId.Text, "PersJub", False, Nothing, True)
            For Each dr As DataRow In dtPersJub.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    drPersVek = mdsPersonen.get_DataTable("PersJub").NewRow
                    drPersVek.ItemArray = dr.ItemArray

                    drPersVek("PersId") = txtPersonId.Text
                    mdsPersonen.get_DataTable("PersJub").Rows.Add(drPersVek)
                End If
            Next


            'ergzinsen
            mdsPersonen.Add("select * from persergzinsen where 1=2", "persergzinsen", False, Nothing, True)

            For Each dr As DataRow In dtErgInfo.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    drErgInfo = mdsPersonen.get_DataTable("persergzinsen").NewRow
                    drErgInfo.ItemArray = dr.ItemArray

                    drErgInfo("PersId") = txtPersonId.Text
                    mdsPersonen.get_DataTable("persergzinsen").Rows.Add(drErgInfo)
                End If
            Next


            'PERS_TZ
            mdsPersonen.Add("Select * from PersTZ where PersId=" & txtPersonId.Text & " order by Jahr", "PersTZ", False, Nothing, True)
            For Each dr As DataRow In dtPersTZ.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    drPersTZ = mdsPersonen.get_DataTable("PersTZ").NewRow
                    drPersTZ.ItemArray = dr.ItemArray

                    drPersTZ("PersId") = txtPersonId.Text
                    mdsPersonen.get_DataTable("PersTZ").Rows.Add(drPersTZ)
                End If
            Next

            'PERS_TW
            mdsPersonen.Add("Select * from PersTW where PersId=" & txtPersonId.Text & " order by Stichtag", "PersTW", False, Nothing, True)
            For Each dr As DataRow In dtPersTW.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    drPersTW = mdsPersonen.get_DataTable("PersTW").NewRow
                    drPersTW.ItemArray = dr.ItemArray

                    drPersTW("PersId") = txtPersonId.Text
                    mdsPersonen.get_DataTable("PersTW").Rows.Add(drPersTW)
                End If
            Next

            'PersErg
            mdsPersonen.Add("Select * from PersErg where PersId=" & txtPersonId.Text, "PersErg", False, Nothing, True)
            For Each dr As DataRow In dtPersErg.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    drPersErg = mdsPersonen.get_DataTable("PersErg").NewRow
                    drPersErg.ItemArray = dr.ItemArray

                    drPersErg("PersId") = txtPersonId.Text
                    mdsPersonen.get_DataTable("PersErg").Rows.Add(drPersErg)
                End If
            Next

            'PersErg2
            mdsPersonen.Add("Select * from PersErg2 where PersId=" & txtPersonId.Text, "PersErg2", False, Nothing, True)
            For Each dr As DataRow In dtPersErg2.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    drPersErg2 = mdsPersonen.get_DataTable("PersErg2").NewRow
                    drPersErg2.ItemArray = dr.ItemArray

                    drPersErg2("PersId") = txtPersonId.Text
                    mdsPersonen.get_DataTable("PersErg2").Rows.Add(drPersErg2)
                End If
            Next

            PrAllg.show_msg("Person wurde kopiert.", Me.txtPersonName, False, 48)

            ' Permissions are applied again for the new, unsaved person.
            setBerechtigungen()

        Catch ex As Exception
            MsgBox("Fehler beim Kopieren der Person: " & ex.Message, 16, "HPR Pensionsrückstellung")
        Finally
            ' Runs after success or failure and closes the shared connection if it is still open.
            If Not GlobalVars.hpr5Conn.isClosed Then GlobalVars.hpr5Conn.CloseConn()
        End Try

    End Sub


    Private Sub toolNeuePersonKopieren_Click(sender As Object, e As EventArgs) Handles toolNeuePersonKopieren.Click
        personKopieren()
    End Sub

    ''' <summary>
    ''' The dialog is not opened while the old-age pension amount is empty, and focus goes to that
    ''' field.
    ''' </summary>
    Private Sub btnAltersRente_Click(sender As Object, e As EventArgs) Handles btnAltersRente.Click

        If txtArWert.TextLength = 0 Then
            MsgBox("Bitte tragen Sie einen Betrag in das Feld " & chkArJN.Text, 48 + 0 + 0, "HPR Pensionsrückstellung")
            txtArWert.Focus()
            Return
        End If

        showVektorFrm("Ar")
        buildPnlVektor("")

    End Sub

    ''' <summary>
    ''' Checks the master data for this vector type, then takes the amount field matching vektorArt
    ''' and opens frmVektor modally on the current PersVek and PersDyn. Afterwards it takes over the
    ''' dirty state and the base amount and rebuilds the vector grid. An unknown type shows a
    ''' message and returns.
    ''' </summary>
    Private Sub showVektorFrm(ByVal vektorArt As String)

        Dim alterInZ As String
        Dim eFrmVek As frmVektor = Nothing


        Try


            ' When plausi_stammdaten reports a problem, nothing is opened.
            If plausi_stammdaten("Vektor", vektorArt) = False Then Exit Sub

            Select Case vektorArt
                Case "Ar"
                    alterInZ = Me.txtArWert.Text
                Case "Arh"
                    alterInZ = Me.txtArhWert.Text
                Case "Ir"
                    alterInZ = Me.txtIrWert.Text
                Case "Irh"
                    alterInZ = Me.txtIrhWert.Text
                Case "Hr"
                    alterInZ = Me.txtHrWert.Text
                Case "Sg"
                    alterInZ = Me.txtStgWert.Text
                Case "ArSg"
                    alterInZ = Me.txtArStg.Text
                Case "IrSg"
                    alterInZ = Me.txtIrStg.Text
                Case Else
                    MsgBox("Fehler: Vektorart nicht definiert", 16, "HPR Pensionsrückstellung")
                    Return
            End Select

            eFrmVek = New frmVektor

            ' CDate throws on an invalid entry or birth date, and the Catch reports that before
            ' any dialog is shown.
            eFrmVek.init(mdsPersonen.get_DataTable("PersVek"), CLng(Me.txtPersonId.Text), mdsPersonen.get_DataTable("PersDyn"), vektorArt, Me.txtDatumZusage.Text, alterInZ,
                         CDate(Me.txtDatumErstZugang.Text), vmb.buf_Altersrente_ab, CDate(Me.txtGebDat.Text), cmbVersorgungsart.Text, cmbPersonenGruppe.Text, Me.grdKuerzungsFaktor)

            eFrmVek.ShowDialog()
            PrAllg.show_msg("", Nothing, True, 48)

            ' Only a dialog that reports changes marks the person as changed.
            If eFrmVek.isDirty Then
                personIsDirty = True
                lblStatus.Text = "Geändert"
            End If

            ' For salary-based dynamics the field keeps its text. For any other type, a base
            ' amount greater than -1 replaces it, so 0 is written and -1 leaves the field as it
            ' was.
            Select Case eFrmVek.cmbDynArt.Text
                Case "Gehaltsabhängig (Steigerung %)"
                    'nop
                Case Else
                    If eFrmVek.getSockelBetrag > -1 Then
                        alterInZ = PrAllg.numToText(eFrmVek.getSockelBetrag, "JJ2J", 1)
                    End If
            End Select


            ' ArSg and IrSg have no case here, so txtArStg and txtIrStg keep their text.
            Select Case vektorArt
                Case "Ar"
                    Me.txtArWert.Text = alterInZ
                Case "Arh"
                    Me.txtArhWert.Text = alterInZ
                Case "Ir"
                    Me.txtIrWert.Text = alterInZ
                Case "Irh"
                    Me.txtIrhWert.Text = alterInZ
                Case "Hr"
                    Me.txtHrWert.Text = alterInZ
                Case "Sg"
                    Me.txtStgWert.Text = alterInZ
            End Select

            ' Rebuilds the grid from the vectors the dialog may have changed, using the first
            ' PersDyn row.
            Me.buildVektorGrid(Me.txtDatumErstZugang.Text, Me.txtGebDat.Text, vmb.buf_Altersrente_ab, mdsPersonen.get_DataTable("PersVek"), mdsPersonen.get_DataTable("PersDyn").Rows(0))

        Catch ex As Exception
            MsgBox("Fehler in Zeile 10179: " & ex.Message, 64, "HPR Pensionsrückstellung")
        Finally
            ' The dialog is disposed even when init or ShowDialog failed.
            If eFrmVek IsNot Nothing Then eFrmVek.Dispose()
        End Try

    End Sub

End Class

' Copies or moves the persons whose ids are in selectedPersonen into the one client selected in
' lstMandanten. It also checks whether the shown person's edits differ from cached values, sets
' input length limits from table schemas, and fills grdEigeneFelder for one person.
' personenEinfügen loads Person rows and their PersId-keyed tables into one clsMultiDS. A move
' rewrites MID on the existing rows; a copy clones each row under a new Id and uses
' copyPersonenRows to clone its dependent rows under that Id. Person is saved first, then the
' dependent tables, and the list is refreshed.
Imports System.ComponentModel
Imports System
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing

Partial Friend Class FrmBestandNewLook

    ''' <summary>
    ''' Needs exactly one selected client, whose Tag holds the target MID. In move mode
    ''' (selectedPersonen4move), existing rows are edited; otherwise new rows are created. i ends up
    ''' holding the Id of the last person handled, which is used to reselect it after the refresh.
    ''' </summary>
    Private Sub personenEinfügen()
        Dim sp As String = selectedPersonen
        Dim idx As Long
        Dim r As DataRow
        Dim dt As DataTable
        Dim i, newPersNr As Integer
        Dim mds As clsMultiDS
        Dim sql, sqlPers As String
        Dim nr As DataRow
        Dim pid As Long
        Dim c As Collection
        Dim persId As Long
        Dim persIdValue As Long
        ' selectedPersonen is split on semicolons. For example, "12;abc;15" gives three entries,
        ' and only 12 and 15 parse below.
        Dim arrP() As String = sp.Split(";"c)

        sqlPers = ""
        c = New Collection
        idx = 1
        If Me.lstMandanten.SelectedItems.Count <> 1 Then Exit Sub

        Try
            ScreenWait(True, "")
            Dim newMID As Long = CLng(Me.lstMandanten.SelectedItems(0).Tag)

            ' For "12;abc;15" this builds ",12,15". The Substring(1) below turns it into "12,15",
            ' which is used in every IN clause.
            For i = 0 To arrP.Length - 1
                If Long.TryParse(arrP(i), persIdValue) Then
                    sqlPers = sqlPers & "," & persIdValue
                End If
            Next

            ' If no entry parsed, the method exits before any query. The Finally block still runs,
            ' so the wait screen ends and the connection closes.
            If sqlPers.Length = 0 Then Exit Sub
            sqlPers = sqlPers.Substring(1)

            ' A move changes only MID, PersNr, Versorgungsart and Personengruppe, so only those
            ' columns and Id are fetched. A copy must clone whole rows, so it needs every column.
            If selectedPersonen4move Then
                sql = "Select MID,Id,PersNr,versorgungsart,personengruppe from Person where Id in (" & sqlPers & ")"
            Else
                sql = "Select * from Person where Id in (" & sqlPers & ")"
            End If


            mds = New clsMultiDS(sql, "Person", hpr5Conn, False, Nothing, True)
            ' Each dependent table is loaded for the same id list. PersJub is loaded only when
            ' glob_Jubilaeum is set, and the same flag controls copying and saving it below.
            mds.Add("Select * from PersDyn where PersId in (" & sqlPers & ")", "PersDyn", False, Nothing, True)
            mds.Add("Select * from PersVek where PersId in (" & sqlPers & ") order by VektorArt,Jahr", "PersVek", False, Nothing, True)
            mds.Add("Select * from PersTZ where PersId in (" & sqlPers & ") order by Jahr", "PersTZ", False, Nothing, True)
            mds.Add("Select * from PersTW where PersId in (" & sqlPers & ") order by Stichtag", "PersTW", False, Nothing, True)
            mds.Add("Select * from PersErg where PersId in (" & sqlPers & ")", "PersErg", False, Nothing, True)
            mds.Add("Select * from PersErg2 where PersId in (" & sqlPers & ")", "PersErg2", False, Nothing, True)

            If glob_Jubilaeum Then
                mds.Add("Select * from PersJub where PersId in (" & sqlPers & ")", "PersJub", False, Nothing, True)
            End If

            dt = mds.DataTable("Person")
            ' The next free PersNr for the target client is fetched once and then incremented on
            ' each clash. Two clashing persons therefore get consecutive numbers, for example 500
            ' and 501.
            newPersNr = CInt(jub.get_new_persnr(newMID, False))
            i = 0
            For Each r In dt.Rows
                Me.StatusStripInfo.Text = "Kopiere Person " & idx & " von " & dt.Rows.Count
                Application.DoEvents()

                idx += 1
                If selectedPersonen4move Then
                    ' In move mode a PersNr clash asks the user. Answering No skips the person,
                    ' who stays in the old client. Answering Yes gives the person the next free
                    ' number.
                    If personExists(CStr(r("PersNr")), CStr(newMID)) Then
                        If MsgBox("Es gibt schon eine Person " & r("PersNr") & " im Mandant " & newMID & "." & vbNewLine & _
                                  "Soll die Personennummer geändert werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, _
                                  "HPR Pensionsrückstellung") <> MsgBoxResult.Yes Then
                            Continue For
                        End If
                        r("PersNr") = newPersNr
                        newPersNr = newPersNr + 1
                    End If
                    r("MID") = newMID
                    i = CInt(r("id"))
                    ' Versorgungsart is overwritten only when mVersArt is non-blank.
                    ' Personengruppe is overwritten only when both mVersArt and mPersGruppe are
                    ' non-blank.
                    If mVersArt.Trim <> "" Then
                        r("Versorgungsart") = mVersArt
                        If mPersGruppe.Trim <> "" Then
                            r("Personengruppe") = mPersGruppe
                        End If
                    End If
                Else
                    ' The new row is a clone made through ItemArray. Its Id comes from the Person
                    ' sequence of mdsPersonen, which is created here with an empty query if it
                    ' does not exist yet.
                    nr = dt.NewRow
                    nr.ItemArray = r.ItemArray
                    persId = CLng(r("Id"))
                    If mdsPersonen Is Nothing Then
                        mdsPersonen = New clsMultiDS("Select * from Person where id=0", "Person", hpr5Conn, False, Nothing, True)
                    End If
                    ' The same pid becomes the PersId of every cloned dependent row, which links
                    ' them to the new person.
                    pid = mdsPersonen.GetNextSequence("Person", True)
                    nr("Id") = pid

                    ' Copying within the same client keeps MID and prefixes the name with "Kopie
                    ' von". Copying into another client changes only MID.
                    If nr("MID") = newMID Then
                        nr("Name") = "Kopie von " & nr("Name")
                    Else
                        nr("MID") = newMID
                    End If
                    ' Unlike a move, a copy never asks: a clashing PersNr is replaced at once.
                    If personExists(CStr(nr("PersNr")), CStr(newMID)) Then
                        nr("PersNr") = newPersNr
                        newPersNr = newPersNr + 1
                    End If
                    If mVersArt.Trim <> "" Then
                        nr("Versorgungsart") = mVersArt
                        If mPersGruppe.Trim <> "" Then
                            nr("Personengruppe") = mPersGruppe
                        End If
                    End If
                    ' New rows are collected in c rather than added to dt right away. Adding to
                    ' dt.Rows while For Each enumerates it would break the enumeration.
                    c.Add(item:=nr)
                    copyPersonenRows(mds.DataTable("PersDyn"), persId, pid)
                    copyPersonenRows(mds.DataTable("PersVek"), persId, pid)
                    copyPersonenRows(mds.DataTable("PersTZ"), persId, pid)
                    copyPersonenRows(mds.DataTable("PersTW"), persId, pid)
                    copyPersonenRows(mds.DataTable("PersErg"), persId, pid)
                    copyPersonenRows(mds.DataTable("PersErg2"), persId, pid)
                    If glob_Jubilaeum Then
                        copyPersonenRows(mds.DataTable("PersJub"), persId, pid)
                    End If

                    Application.DoEvents()
                    mds.Update("Person")
                    i = CInt(nr("id"))
                End If
            Next

            ' Only after the loop ends are the cloned Person rows added to dt.
            For Each r In c
                dt.Rows.Add(r)
            Next

            ' Person is written first, then each dependent table, with a status message and
            ' DoEvents before each step. An exception at any step skips the remaining saves and is
            ' reported by the inner handler.
            Try
                StatusStripInfo.Text = "Speichere Personen..."
                Application.DoEvents()
                mds.Update("Person")
                StatusStripInfo.Text = "Speichere dynamische Daten..."
                Application.DoEvents()
                mds.Update("PersDyn")
                StatusStripInfo.Text = "Speichere Vektoren..."
                Application.DoEvents()
                mds.Update("PersVek")
                StatusStripInfo.Text = "Speichere Teilzeitdaten..."
                Application.DoEvents()
                mds.Update("PersTZ")
                StatusStripInfo.Text = "Speichere Teilwerte..."
                Application.DoEvents()
                mds.Update("PersTW")
                StatusStripInfo.Text = "Speichere Ergebnisse..."
                Application.DoEvents()
                mds.Update("PersErg")
                mds.Update("PersErg2")
                If glob_Jubilaeum Then
                    StatusStripInfo.Text = "Speichere Jubiläumsdaten..."
                    Application.DoEvents()
                    mds.Update("PersJub")
                End If
                StatusStripInfo.Text = "Fertig"
                ' The list is rebuilt. If selectedPersonen had exactly one entry, the item whose
                ' Tag equals i is selected and shown. That is the new Id after a copy and the
                ' unchanged Id after a move. Unparsable entries also count toward that length.
                personenFillLstVw(False, "", False, False)

                If arrP.Length = 1 Then
                    For Each lstItem As ListViewItem In lstPersonen.Items
                        If lstItem.Tag = i Then
                            lstItem.Selected = True
                            lstPersonen.SelectedIndices.Add(lstItem.Index)
                            Exit For
                        End If
                    Next
                    showPerson()
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Kopieren von Person " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try
        Catch ex As Exception
            MsgBox("Fehler beim Kopieren von Person " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        Finally
            ' After a move, selectedPersonen is cleared, so a later paste finds nothing to move.
            ' After a copy the selection is kept, so it can be pasted again.
            If Not hpr5Conn.isClosed Then
                hpr5Conn.CloseConn()
            End If
            If selectedPersonen4move Then
                selectedPersonen = ""
            End If
            ScreenWait(False, "")
        End Try
    End Sub

    ''' <summary>
    ''' Appends, to the same table, a clone of every row whose PersId is oldId, with PersId set to
    ''' newId. The clones have PersId = newId and so fall outside the filter. The view's Count
    ''' therefore stays fixed while rows are added. The RowFilter stays set on DefaultView after the
    ''' call.
    ''' </summary>
    Private Sub copyPersonenRows(ByVal dt As DataTable, ByVal oldId As Long, ByVal newId As Long)
        Dim dv As DataView = dt.DefaultView
        Dim r2 As DataRow

        ' For oldId 12 the filter is "PersId=12".
        dv.RowFilter = "PersId=" & oldId & ""
        For i As Integer = 0 To dv.Count - 1
            If dv(i).Row("PersId") = oldId Then
                r2 = dt.NewRow
                r2.ItemArray = dv(i).Row.ItemArray
                r2("PersId") = newId
                dt.Rows.Add(r2)
            End If
        Next
    End Sub


    Private Sub ctxMandantPersonenEinfügen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMandantPersonenEinfügen.Click
        personenEinfügen()
    End Sub

    ''' <summary>
    ''' Returns False when no person data is loaded. Returns True if personIsDirty is set or if
    ''' isDatenCacheChanged reports a change for any listed control. The Jubiläum tab is checked
    ''' only when it is visible and glob_Jubilaeum is set. Any exception is swallowed, so errors
    ''' give False.
    ''' </summary>
    Friend Function isPersonChanged() As Boolean
        Try
            If mdsPersonen Is Nothing Then Return False
            If lstPersonen.Items.Count = 0 Then Return False
            If mdsPersonen.DataTable("Person").Rows.Count = 0 Then Return False
            If personIsDirty Then Return True
            If datenCacheMP Is Nothing Then Return False

            If isDatenCacheChanged(gbPersonendaten) Then Return True
            If isDatenCacheChanged(gbVersorgungsart) Then Return True
            If isDatenCacheChanged(gbDienstverhaeltnis) Then Return True
            If isDatenCacheChanged(gbBezuegeBeamten) Then Return True
            If isDatenCacheChanged(tabTeilzeit) Then Return True
            If isDatenCacheChanged(pnlAbweichungen) Then Return True
            If isDatenCacheChanged(tabBeihilfeDaten) Then Return True
            If isDatenCacheChanged(gbBezuege) Then Return True
            If isDatenCacheChanged(gbBezuegeDynamik) Then Return True
            If isDatenCacheChanged(tabTeilwerte) Then Return True
            If isModuleVisible(tbcModules, tabJubiDaten) AndAlso glob_Jubilaeum Then
                If isDatenCacheChanged(tabJubiDaten) Then Return True
            End If
            Try
                ' The ATZ panels are found by name under pnlAtz. If a lookup fails, the inner
                ' Catch ends the check, and the function returns False without looking at the
                ' remaining panels.
                If glob_NurAtz Then
                    Dim panel As Panel = CType(tabPersonenDaten.Controls("pnlAtz").Controls("pnlATZArt"), Panel)
                    If isDatenCacheChanged(panel) Then Return True
                    panel = CType(tabPersonenDaten.Controls("pnlAtz").Controls("pnlATZDatum"), Panel)
                    If isDatenCacheChanged(panel) Then Return True
                    panel = CType(tabPersonenDaten.Controls("pnlAtz").Controls("pnlATZBetrag"), Panel)
                    If isDatenCacheChanged(panel) Then Return True
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Limits come from the column lengths of dt (Person columns) and dtDyn (ArWert, HrWert,
    ''' ArRenDynProz). The other limits are fixed counts.
    ''' </summary>
    Private Sub setMaxLengthPerson(ByVal dt As DataTable, ByVal dtDyn As DataTable)
        Me.txtPersonNummer.MaxLength = getFieldLengthFromSchema(dt, mdsPersonen, "PersNr", True)
        Me.txtPersonName.MaxLength = getFieldLengthFromSchema(dt, mdsPersonen, "Name", True)
        Me.txtGebDat.MaxLength = 10
        Me.cmbGeschlecht.MaxLength = getFieldLengthFromSchema(dt, mdsPersonen, "Geschlecht", True)
        Me.txtGebDatPartner.MaxLength = 10
        Me.txtPersonZusatzInfo1.MaxLength = getFieldLengthFromSchema(dt, mdsPersonen, "ZusatzInfo1", True)
        Me.txtPersonZusatzInfo2.MaxLength = getFieldLengthFromSchema(dt, mdsPersonen, "ZusatzInfo2", True)
        Me.txtDatumErstZugang.MaxLength = 10
        Me.txtDatumAnrBeg.MaxLength = 10
        Me.txtDatumZusage.MaxLength = 10
        Me.txtDatumAbgang.MaxLength = 10
        Me.txtEndeAmtszeit.MaxLength = 10
        Me.txtBemerkungen.MaxLength = getFieldLengthFromSchema(dt, mdsPersonen, "Bemerkungen", True)
        Me.txtKuerzfaktor.MaxLength = getFieldLengthFromSchema(dt, mdsPersonen, "Kuerzfaktor", True)
        Me.txtRgfGehaltEingabe.MaxLength = getFieldLengthFromSchema(dt, mdsPersonen, "RgfGehaltEingabe", True)
        Me.txtArWert.MaxLength = getFieldLengthFromSchema(dtDyn, mdsPersonen, "ArWert", True)
        Me.txtBezArWert.MaxLength = getFieldLengthFromSchema(dtDyn, mdsPersonen, "ArWert", True)
        Me.cmbArWertArt.MaxLength = 3
        ' Several value boxes copy the limits of txtArWert and txtBezArWert. Those two must
        ' therefore be set before these lines, or the copies would take the controls' previous
        ' values.
        Me.txtArhWert.MaxLength = txtArWert.MaxLength
        Me.cmbArhWertArt.MaxLength = 3
        Me.txtIrWert.MaxLength = txtArWert.MaxLength
        Me.txtBezIrWert.MaxLength = txtBezArWert.MaxLength
        Me.cmbIrWertArt.MaxLength = 3
        Me.txtIrhWert.MaxLength = txtArWert.MaxLength
        Me.cmbIrhWertArt.MaxLength = 3
        Me.txtHrWert.MaxLength = txtArWert.MaxLength
        Me.cmbHrWertArt.MaxLength = 3
        Me.txtStgWert.MaxLength = txtArWert.MaxLength
        Me.cmbStgWertArt.MaxLength = 3
        Me.txtBeihilfeVBetrag.MaxLength = 8
        Me.txtBeihilfePBetrag.MaxLength = 8
        Me.txtAnzZahlungen.MaxLength = getFieldLengthFromSchema(dt, mdsPersonen, "AnzZahlungen", True)
        Me.txtHrWertBeamte.MaxLength = getFieldLengthFromSchema(dtDyn, mdsPersonen, "HrWert", True)
        Me.txtBezRenteAb.MaxLength = 2
        Me.txtAnrSVJahre.MaxLength = 10
        Me.txtAnrSVProzent.MaxLength = 3
        Me.txtArRenDynProz.MaxLength = getFieldLengthFromSchema(dtDyn, mdsPersonen, "ArRenDynProz", True)

    End Sub

    ''' <summary>
    ''' Rebuilds grdEigeneFelder with three columns: a hidden ID, a read-only Name, and an editable
    ''' Wert. It then adds one row per felder record, with the person's value from felder_person.
    ''' hideModules is first called with True for tabEigeneFelder, and with False only when felder
    ''' has no rows.
    ''' </summary>
    Private Sub fillPnlEigeneFelder(ByVal id As Long)
        Dim mdsFelder As clsMultiDS
        Dim dtF, dtFp As DataTable
        Dim sql As String
        Dim r As DataRow
        Dim c, c1, c2 As DataGridViewTextBoxColumn
        Dim row As DataGridViewRow
        Dim typ As String

        grdEigeneFelder.Rows.Clear()
        grdEigeneFelder.Columns.Clear()

        hideModules(tbcModules, tabEigeneFelder, True)

        sql = "SELECT " & _
        "felder.id," & _
        " felder.name AS Name," & _
        " felder.typ AS Typ," & _
        " felder.moeglicheWerte AS [Mögliche Werte (durch ; getrennt)]," & _
        " felder.nullWert AS [Leerer Wert]" & _
     " FROM felder"

        mdsFelder = New clsMultiDS(sql, "felder", hpr5Conn, False, Nothing, False)

        With grdEigeneFelder
            .AllowUserToAddRows = False
            .Columns.Clear()

            ' Create new DataGridView columns.
            c = New DataGridViewTextBoxColumn
            c.Name = "ID"
            c.Visible = False

            c1 = New DataGridViewTextBoxColumn
            c1.Name = "Name"
            c1.HeaderText = "Name"
            c1.ReadOnly = True
            c1.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            c1.Width = 100
            c2 = New DataGridViewTextBoxColumn
            c2.Name = "Wert"
            c2.HeaderText = "Wert"
            grdEigeneFelder.Columns.Add(c)
            grdEigeneFelder.Columns.Add(c1)
            grdEigeneFelder.Columns.Add(c2)
            grdEigeneFelder.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End With

        ' With id -1 the grid keeps its columns but gets no rows, and no felder_person query runs.
        If id = -1 Then Exit Sub

        dtF = mdsFelder.DataTable("felder")
        If dtF.Rows.Count = 0 Then
            hideModules(tbcModules, tabEigeneFelder, False)
        Else
            For Each r In dtF.Rows
                row = grdEigeneFelder.Rows(grdEigeneFelder.Rows.Add())
                row.Cells(0).Value = r("id")
                row.Cells(1).Value = r("Name")
                typ = CStr(r("Typ"))
                ' One query is run per field, filtered by both the person id and the field id.
                ' Only the first returned value goes into Wert; when no row is found, Wert stays
                ' empty.
                mdsFelder.Add(CStr("SELECT wert from felder_person WHERE persId=" & id & " AND feldId=" & r("id")), "felder_person", False, Nothing, False)
                dtFp = mdsFelder.DataTable("felder_person")
                If dtFp.Rows.Count <> 0 Then
                    row.Cells(2).Value = dtFp.Rows(0)(0)
                End If
                ' The table is removed so that the next field's Add can reuse the name
                ' "felder_person".
                mdsFelder.DeleteTable("felder_person")
            Next
        End If

    End Sub

End Class

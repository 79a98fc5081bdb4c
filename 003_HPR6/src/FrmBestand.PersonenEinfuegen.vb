' Pastes persons that were marked for copying or moving into the client selected in the client
' list, checks the person form for unsaved edits, and sets input length limits for the person
' fields. personenEinfügen reads the ids in selectedPersonen and loads those persons and their
' dependent tables into one clsMultiDS. For a move it rewrites client and number in place; for a
' copy it builds new rows with fresh ids and duplicates the dependent rows through
' copyPersonenRows. All tables are written back afterwards, Person first. isPersonChanged checks
' the personIsDirty flag and then asks isDatenCacheChanged about each group and tab, whose cache
' is picked by the tab selected in tabControl1.
Imports System.Data.OleDb
Partial Friend Class FrmBestand
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' The input controls below are declared WithEvents, which lets Handles clauses in the class bind
  ''' to their events; several of them get length limits in setMaxLengthPerson.
  ''' </summary>
  Private WithEvents txtBezIrWert As System.Windows.Forms.TextBox
  Private WithEvents txtBezRenteAb As System.Windows.Forms.TextBox
  Private WithEvents txtRgfGehaltEingabe As System.Windows.Forms.TextBox
  Private WithEvents cmbStgWertArt As System.Windows.Forms.ComboBox
  Private WithEvents txtStgWert As System.Windows.Forms.TextBox
  Private WithEvents txtHrWert As System.Windows.Forms.TextBox
  Private WithEvents cmbHrWertArt As System.Windows.Forms.ComboBox
  Private WithEvents cmbIrWertArt As System.Windows.Forms.ComboBox
  Private WithEvents txtIrWert As System.Windows.Forms.TextBox
  Private WithEvents txtArWert As System.Windows.Forms.TextBox
  Private WithEvents cmbArWertArt As System.Windows.Forms.ComboBox
  Private WithEvents txtGebDat As System.Windows.Forms.TextBox
  Private WithEvents cmbGeschlecht As System.Windows.Forms.ComboBox
  ''' <summary>
  ''' isPersonChanged reaches panels named pnlATZDatum and pnlATZBetrag by name under pnlAtz on
  ''' tabPerson, not through these fields.
  ''' </summary>
  Private WithEvents pnlATZDatum As Panel
  Private WithEvents pnlATZBetrag As Panel
  Private WithEvents txtIrhWert As TextBox
  Private WithEvents txtArhWert As TextBox
  Private WithEvents cmbIrhWertArt As ComboBox
  Private WithEvents cmbArhWertArt As ComboBox

#Region "Mandanten"



  ''' <summary>
  ''' Pastes the persons whose ids are in selectedPersonen into the single client selected in
  ''' lstMandanten. With selectedPersonen4move set, the existing Person rows get a new MID, and a
  ''' new PersNr on a clash the user approves. Otherwise each person is duplicated with a new Id,
  ''' together with its rows in the dependent tables. Apart from the dsx.Update call inside the copy
  ''' branch, writing happens after all persons are processed.
  ''' </summary>
  Private Sub personenEinfügen()
    Dim dr As DataRow
    Dim i As Integer
    Dim dsx As clsMultiDS
    Dim persNrString As String
    Dim sInfo As String

    Dim dr1 As DataRow
    Dim newid As Long
    Dim aenderungen As Boolean
    Dim colAddNewRows As Collection
    Dim mId As Long
    Dim oldPersId As Long
    Dim lastId As Long
    Dim idWert As Long

    Dim arrPersonen() As String
    ' Ids are separated by ";".
    arrPersonen = selectedPersonen.Split(";")
    persNrString = ""
    colAddNewRows = New Collection
    newid = 1
    ' Requires exactly one target client; with none or several selected the method returns before
    ' the wait screen is shown.
    If lstMandanten.SelectedItems.Count <> 1 Then Exit Sub

    Try
      ScreenWait(True, "")
      mId = CType(lstMandanten.SelectedItems(0).Tag, Long)
      ' Builds the id list for the IN clauses and drops entries that are not numbers: "12;x;15;"
      ' splits into "12", "x", "15" and "", which yields ",12,15"; the next line trims this to
      ' "12,15".
      For i = 0 To arrPersonen.Length - 1
        If Long.TryParse(arrPersonen(i), idWert) Then
          persNrString = persNrString & "," & idWert
        End If
      Next
      If persNrString.Length > 0 Then persNrString = persNrString.Substring(1)
      ' This exit is inside the Try, so the Finally block still closes the connection and hides
      ' the wait screen.
      If persNrString.Length = 0 Then
        Exit Sub
      End If

      Dim sSql As String
      ' A move only changes MID, PersNr, Versorgungsart and Personengruppe, so only these columns
      ' and Id are loaded; a copy needs every column to duplicate the row.
      If selectedPersonen4move Then
        sSql = "Select MID,Id,PersNr,versorgungsart,personengruppe from Person where Id in (" & persNrString & ")"
      Else
        sSql = "Select * from Person where Id in (" & persNrString & ")"
      End If

      ' All tables share this one clsMultiDS, so rows added later by copyPersonenRows are written
      ' with dsx.Update per table. Jubilee and liquidity tables are loaded only when those
      ' features are on, and every later access to them checks the same flags.
      dsx = New clsMultiDS(sSql, "Person", hpr5Conn, False, Nothing, True)

      dsx.Add("Select * from PersDyn where PersId in (" & persNrString & ")", "PersDyn", False, Nothing, True)
      dsx.Add("Select * from PersVek where PersId in (" & persNrString & ") order by VektorArt,Jahr", "PersVek", False, Nothing, True)
      dsx.Add("Select * from PersTZ where PersId in (" & persNrString & ") order by Jahr", "PersTZ", False, Nothing, True)
      dsx.Add("Select * from PersTW where PersId in (" & persNrString & ") order by Stichtag", "PersTW", False, Nothing, True)
      dsx.Add("Select * from PersErg where PersId in (" & persNrString & ")", "PersErg", False, Nothing, True)
      dsx.Add("Select * from PersErg2 where PersId in (" & persNrString & ")", "PersErg2", False, Nothing, True)
      If glob_Jubilaeum Then
        dsx.Add("Select * from PersJub where PersId in (" & persNrString & ")", "PersJub", False, Nothing, True)
      End If
      If glob_liquiditaet Then
        dsx.Add("Select * from PersLiq where PersId in (" & persNrString & ")", "PersLiq", False, Nothing, True)
        dsx.Add("Select * from PersErgLiq where PersId in (" & persNrString & ")", "PersErgLiq", False, Nothing, True)
      End If
      Dim dtPersonen = dsx.DataTable("Person")
      ' First free person number in the target client, counted up locally. Copied and moved rows
      ' are only saved after the loop, so each clash gets the next number: 100, then 101 and so
      ' on.
      Dim newNrIncrement As Integer = CInt(get_new_persnr(mId, False))
      ' Holds the Id of the last processed person; after saving it is used to select that person
      ' in the list.
      Dim personNeueId As Integer
      For Each dr In dtPersonen.Rows
        ' newid is only the running counter for the status text, not a key.
        StatusStripInfo.Text = "Kopiere Person " & newid & " von " & dtPersonen.Rows.Count
        System.Windows.Forms.Application.DoEvents()
        newid = newid + 1
        If selectedPersonen4move Then
          ' On a number clash in the target client the user decides: No skips the person and
          ' leaves its row unchanged, while Yes gives it the next number from newNrIncrement.
          If personExists(CType(dr("PersNr"), String), CType(mId, String)) = True Then
            If MsgBox("Es gibt schon eine Person " & dr("PersNr") & " im Mandant " & mId & "." & vbCrLf & "Soll die Personennummer geändert werden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "HPR Pensionsrückstellung") <> MsgBoxResult.Yes Then
              Continue For
            End If
            dr("PersNr") = newNrIncrement
            newNrIncrement = newNrIncrement + 1
          End If
          dr("MID") = mId

          personNeueId = CInt(dr("id"))
          ' A non-blank mVersArt overrides the pension type of the pasted person; mPersGruppe is
          ' applied only together with it.
          If mVersArt.Trim <> "" Then
            dr("Versorgungsart") = mVersArt
            If Not mPersGruppe.Trim = "" Then
              dr("Personengruppe") = mPersGruppe
            End If
          End If


        Else    'kopieren
          ' The copy is kept in colAddNewRows instead of being added now, because adding to
          ' dtPersonen while its Rows are enumerated by the For Each would make the enumeration
          ' throw.
          dr1 = dtPersonen.NewRow
          dr1.ItemArray = dr.ItemArray
          oldPersId = CLng(dr("Id"))

          ' neue Id ermitteln
          If mdsPersonen Is Nothing Then
            mdsPersonen = New clsMultiDS("Select * from Person where id=0", "Person", hpr5Conn, False, Nothing, True)
          End If
          ' The new key comes from mdsPersonen's sequence; if that dataset does not exist yet, it
          ' is created with a query that loads no person (id=0).
          lastId = mdsPersonen.GetNextSequence("Person", True)
          dr1("Id") = lastId

          ' Pasting into the same client marks the copy with "Kopie von " before its name; pasting
          ' into another client only changes MID.
          If dr1("MID") = mId Then
            dr1("Name") = "Kopie von " & dr1("Name")
          Else
            dr1("MID") = mId
          End If
          ' Unlike a move, a copy takes a fresh number on a clash without asking.
          If personExists(CType(dr1("PersNr"), String), CType(mId, String)) = True Then
            dr1("PersNr") = newNrIncrement
            newNrIncrement = newNrIncrement + 1
          End If
          If mVersArt.Trim <> "" Then
            dr1("Versorgungsart") = mVersArt
            If Not mPersGruppe.Trim = "" Then
              dr1("Personengruppe") = mPersGruppe
            End If
          End If
          colAddNewRows.Add(dr1)

          ' Each dependent table gets duplicates of the old person's rows pointing at the new Id.
          copyPersonenRows(dsx.DataTable("PersDyn"), oldPersId, lastId)
          copyPersonenRows(dsx.DataTable("PersVek"), oldPersId, lastId)
          copyPersonenRows(dsx.DataTable("PersTZ"), oldPersId, lastId)
          copyPersonenRows(dsx.DataTable("PersTW"), oldPersId, lastId)
          copyPersonenRows(dsx.DataTable("PersErg"), oldPersId, lastId)
          copyPersonenRows(dsx.DataTable("PersErg2"), oldPersId, lastId)
          If glob_Jubilaeum Then
            copyPersonenRows(dsx.DataTable("PersJub"), oldPersId, lastId)
          End If
          If glob_liquiditaet Then
            copyPersonenRows(dsx.DataTable("PersLiq"), oldPersId, lastId)
            copyPersonenRows(dsx.DataTable("PersErgLiq"), oldPersId, lastId)
          End If

          System.Windows.Forms.Application.DoEvents()
          dsx.Update("Person")

          personNeueId = CInt(dr1("id"))
        End If
      Next
      ' Only now are the copies added to the Person table, after the For Each over its rows has
      ' finished.
      For Each dr In colAddNewRows
        dtPersonen.Rows.Add(dr)
      Next


      ' Person is saved before the dependent tables whose rows carry PersId. An error is reported
      ' by the inner Catch, so tables after the failing one are not saved, while tables already
      ' updated stay written.
      Try
        StatusStripInfo.Text = "Speichere Personen..."
        System.Windows.Forms.Application.DoEvents()
        dsx.Update("Person")

        StatusStripInfo.Text = "Speichere dynamische Daten..."
        System.Windows.Forms.Application.DoEvents()
        dsx.Update("PersDyn")

        StatusStripInfo.Text = "Speichere Vektoren..."
        System.Windows.Forms.Application.DoEvents()
        dsx.Update("PersVek")

        StatusStripInfo.Text = "Speichere Teilzeitdaten..."
        System.Windows.Forms.Application.DoEvents()
        dsx.Update("PersTZ")

        StatusStripInfo.Text = "Speichere Teilwerte..."
        System.Windows.Forms.Application.DoEvents()
        dsx.Update("PersTW")

        StatusStripInfo.Text = "Speichere Ergebnisse..."
        System.Windows.Forms.Application.DoEvents()
        dsx.Update("PersErg")
        dsx.Update("PersErg2")

        If glob_Jubilaeum Then
          StatusStripInfo.Text = "Speichere Jubiläumsdaten..."
          System.Windows.Forms.Application.DoEvents()
          dsx.Update("PersJub")
        End If

        If glob_liquiditaet Then
          StatusStripInfo.Text = "Speichere Liquiditätsdaten..."
          System.Windows.Forms.Application.DoEvents()
          dsx.Update("PersLiq")
          dsx.Update("PersErgLiq")
        End If

        StatusStripInfo.Text = "Fertig"
        personenFillLstVw(False, "", False, False)
        ' arrPersonen counts every split entry, including empty ones, so this runs only when
        ' selectedPersonen held a single entry; the loop selects the item whose Tag equals
        ' personNeueId, and showPerson displays it.
        If arrPersonen.Length = 1 Then
          'Person im Listview markieren, damit man die neuen Daten sieht
          For Each lvi As ListViewItem In lstPersonen.Items
            If lvi.Tag = personNeueId Then
              lvi.Selected = True
              lstPersonen.SelectedIndices.Add(lvi.Index)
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
      If hpr5Conn.isClosed = False Then hpr5Conn.CloseConn()
      ' A move clears the selection; after a copy selectedPersonen is kept and can be pasted
      ' again.
      If selectedPersonen4move Then selectedPersonen = ""
      ScreenWait(False, "")
    End Try
  End Sub

  ''' <summary>
  ''' Duplicates every row of dt whose PersId is oldId, gives the duplicate newId and appends it to
  ''' dt. The filter is set on dt.DefaultView and stays there after return; the next call replaces
  ''' it. As long as newId differs from oldId, the added rows fall outside the filter, so dv.Count
  ''' does not grow during the loop. Example: two PersVek rows of person 7 copied to 42 leave four
  ''' rows, two with PersId 7 and two with PersId 42.
  ''' </summary>
  Private Sub copyPersonenRows(ByVal dt As DataTable, ByVal oldId As Long, ByVal newId As Long)
    Dim dv As DataView = dt.DefaultView

    Dim dr1 As DataRow
    dv.RowFilter = "PersId=" & oldId & ""
    For i As Integer = 0 To dv.Count - 1
      If dv(i).Row.Item("PersId") = oldId Then
        dr1 = dt.NewRow
        dr1.ItemArray = dv(i).Row.ItemArray
        dr1("PersId") = newId
        dt.Rows.Add(dr1)
      End If
    Next
  End Sub

  Private Sub ctxMandantPersonenEinfügen_Click(sender As Object, e As EventArgs) Handles ctxMandantPersonenEinfügen.Click
    personenEinfügen()
  End Sub

  ''' <summary>
  ''' Returns True when the displayed person has unsaved edits. Without data or list items it
  ''' returns False, and personIsDirty answers True at once. Otherwise each group and tab is
  ''' compared with its cache, and the first difference returns True. Any exception yields False.
  ''' </summary>
  Friend Function isPersonChanged() As Boolean
    Try
      If mdsPersonen Is Nothing Then Return False
      If lstPersonen.Items.Count = 0 Then Return False
      If mdsPersonen.DataTable("Person").Rows.Count = 0 Then Return False
      If personIsDirty = True Then Return True

      If datenCacheMP Is Nothing Then Return False

      If isDatenCacheChanged(grpPersonenDaten) Then Return True
      If isDatenCacheChanged(grpVersorgungsart) Then Return True
      If isDatenCacheChanged(grpDienstverhältnis) Then Return True
      If isDatenCacheChanged(grpBezuegeBeamte) Then Return True

      If isDatenCacheChanged(tabTeilzeit) Then Return True
      If isDatenCacheChanged(tabAbweichungen) Then Return True
      If isDatenCacheChanged(tabBeihilfePerson) Then Return True

      If isDatenCacheChanged(grpBezuege) Then Return True
      If isDatenCacheChanged(grpVersorgungsLeistungen) Then Return True

      If isDatenCacheChanged(tabTeilwerte) Then Return True
      ' The jubilee tab is checked only when it is visible and the feature is on.
      If tabJubilaeum.Visible = True AndAlso glob_Jubilaeum Then
        If isDatenCacheChanged(tabJubilaeum) Then Return True
      End If

      Try
        ' Controls(name) returns Nothing for an unknown name, so a missing pnlAtz ends in an
        ' exception that the empty Catch turns into no change for the ATZ panels.
        If glob_NurAtz Then
          Dim pnl As Panel
          pnl = CType(tabPerson.Controls("pnlAtz").Controls("pnlATZArt"), Panel)

          If isDatenCacheChanged(pnl) Then Return True

          pnl = CType(tabPerson.Controls("pnlAtz").Controls("pnlATZDatum"), Panel)
          If isDatenCacheChanged(pnl) Then Return True

          pnl = CType(tabPerson.Controls("pnlAtz").Controls("pnlATZBetrag"), Panel)
          If isDatenCacheChanged(pnl) Then Return True
        End If
      Catch ex As Exception

      End Try
    Catch ex As Exception
    End Try

    Return False
  End Function

  ''' <summary>
  ''' Always returns False without save permission. The cache is chosen by the selected tab:
  ''' datenCacheMP on tabMandant or tabPerson, otherwise datenCache2, and a missing cache counts as
  ''' unchanged. TabPage derives from Panel, so the tabs passed by isPersonChanged use this
  ''' overload.
  ''' </summary>
  Private Function isDatenCacheChanged(pnl As Panel) As Boolean
    If berechtigungSpeichern = False Then Return False
    Dim cache As Collection
    Dim selectedTab As String = tabControl1.SelectedTab.Name
    If selectedTab = tabMandant.Name OrElse selectedTab = tabPerson.Name Then
      cache = datenCacheMP
    Else
      cache = datenCache2
    End If
    If cache Is Nothing Then Return False

    Return PrAllg.isDatenCacheChanged(pnl, cache)

  End Function

  ''' <summary>
  ''' Same logic as the Panel overload, for HPRGroupBox controls.
  ''' </summary>
  Private Function isDatenCacheChanged(pnl As HPRGroupBox) As Boolean
    If berechtigungSpeichern = False Then Return False
    Dim cache As Collection
    Dim selectedTab As String = tabControl1.SelectedTab.Name
    If selectedTab = tabMandant.Name OrElse selectedTab = tabPerson.Name Then
      cache = datenCacheMP
    Else
      cache = datenCache2
    End If
    If cache Is Nothing Then Return False

    Return PrAllg.isDatenCacheChanged(pnl, cache)

  End Function

#End Region

  ''' <summary>
  ''' Sets input length limits. Schema lengths are read via mdsPersonen, from dt for person columns
  ''' and from dtDyn for dynamic columns; date fields are fixed at 10 characters and value-type
  ''' combos at 3.
  ''' </summary>
  Private Sub setMaxLengthPerson(dt As DataTable, dtDyn As DataTable)
    txtPersonNummer.MaxLength = GetFieldLengthFromSchema(dt, mdsPersonen, "PersNr", True)
    txtPersonName.MaxLength = GetFieldLengthFromSchema(dt, mdsPersonen, "Name", True)
    txtGebDat.MaxLength = 10
    cmbGeschlecht.MaxLength = GetFieldLengthFromSchema(dt, mdsPersonen, "Geschlecht", True)
    txtGebDatPartner.MaxLength = 10

    txtPersonZusatzInfo1.MaxLength = GetFieldLengthFromSchema(dt, mdsPersonen, "ZusatzInfo1", True)
    txtPersonZusatzInfo2.MaxLength = GetFieldLengthFromSchema(dt, mdsPersonen, "ZusatzInfo2", True)

    txtDatumErstZugang.MaxLength = 10
    txtDatumAnrBeg.MaxLength = 10
    txtDatumZusage.MaxLength = 10
    txtDatumAbgang.MaxLength = 10
    txtEndeAmtszeit.MaxLength = 10

    txtBemerkungen.MaxLength = GetFieldLengthFromSchema(dt, mdsPersonen, "Bemerkungen", True)
    txtKuerzfaktor.MaxLength = GetFieldLengthFromSchema(dt, mdsPersonen, "Kuerzfaktor", True)
    txtRgfGehaltEingabe.MaxLength = GetFieldLengthFromSchema(dt, mdsPersonen, "RgfGehaltEingabe", True)

    txtArWert.MaxLength = GetFieldLengthFromSchema(dtDyn, mdsPersonen, "ArWert", True)
    txtBezArWert.MaxLength = GetFieldLengthFromSchema(dtDyn, mdsPersonen, "ArWert", True)
    cmbArWertArt.MaxLength = 3

    ' These value boxes copy txtArWert's limit, so they must follow the assignment of
    ' txtArWert.MaxLength above.
    txtArhWert.MaxLength = txtArWert.MaxLength
    cmbArhWertArt.MaxLength = 3

    txtIrWert.MaxLength = txtArWert.MaxLength
    ' txtBezIrWert follows txtBezArWert's limit instead, which also comes from the ArWert column.
    txtBezIrWert.MaxLength = txtBezArWert.MaxLength
    cmbIrWertArt.MaxLength = 3

    txtIrhWert.MaxLength = txtArWert.MaxLength
    cmbIrhWertArt.MaxLength = 3

    txtHrWert.MaxLength = txtArWert.MaxLength
    cmbHrWertArt.MaxLength = 3

    txtStgWert.MaxLength = txtArWert.MaxLength
    cmbStgWertArt.MaxLength = 3

    txtBeihilfeVBetrag.MaxLength = 8
    txtBeihilfePBetrag.MaxLength = 8

    txtAnzZahlungen.MaxLength = GetFieldLengthFromSchema(dt, mdsPersonen, "AnzZahlungen", True)
    txtHrWertBeamte.MaxLength = GetFieldLengthFromSchema(dtDyn, mdsPersonen, "HrWert", True)
    txtBezRenteAb.MaxLength = 2
    txtAnrSVJahre.MaxLength = 10
    txtAnrSVProzent.MaxLength = 3
    txtArRenDynProz.MaxLength = GetFieldLengthFromSchema(dtDyn, mdsPersonen, "ArRenDynProz", True)

  End Sub

End Class

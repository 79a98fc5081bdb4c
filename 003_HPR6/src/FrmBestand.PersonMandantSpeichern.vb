' Saves the person being edited in the form and the client (Mandant) record, then brings the
' on-screen list views in line with what was written. savePerson validates the master data and
' settles the person number. It then writes the detail tables of mdsPersonen one after another and
' either adds a new list item or rewrites the subitems of the existing one before showing the
' person again. saveMandant chooses between mandantSaveNew and mandantSaveChanges by whether the
' client ID box is empty; both fill a row through mandantToDataRow and return an empty string on
' success or a message otherwise. After a client save it updates or inserts the list entry, offers
' to convert the client's persons to the chosen pension type and group, and refreshes the client
' panel.
Imports HPR6.PresentationLayer
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

#Region "Lokale Personendaten-Methoden"


#End Region


#Region "Personenmethoden allgemein"


#Region "Plausis"

    ''' <summary>
    ''' Speichert die aktuelle Person samt ihren Detaildaten
    ''' </summary>
    ''' <returns>True, wenn die Person gespeichert wurde</returns>
    Private Function savePerson() As Boolean

        ' These conversions sit before the Try, so an empty or non-numeric ID box throws straight
        ' to the caller before the wait cursor is set or any save step runs.
        Dim ID As Long = CLng(Me.txtPersonId.Text)
        Dim persG As ListViewItem
        Dim persListItem As ListViewItem.ListViewSubItem
        Dim persNr As String = Me.txtPersonNummer.Text
        Dim MID As Long = CLng(Me.txtPersonMID.Text)
        Dim person As DataRow
        Dim tabelle As String = ""
        ' Holds the Tag of the person item selected before saving; it is used afterwards both to
        ' reselect that item and to decide whether the form is redisplayed.
        Dim delId As Long

        ' Stays False on every early exit and becomes True only after all detail tables have been
        ' updated without an exception.
        savePerson = False

        Try

            Cursor = Cursors.WaitCursor
            ' Moving focus and pumping messages lets the previously focused control's leave and
            ' validation events run before the fields are checked and saved.
            Me.txtPersonNummer.Focus()

            Application.DoEvents()

            ' Master data is checked for the save action against the pension type derived from the
            ' two combo boxes; on failure nothing has been written yet and the method returns
            ' False.
            If Not plausi_stammdaten("speichern", getVersorgungsArt(Me.cmbVersorgungsart.Text, Me.cmbPersonenGruppe.Text)) Then Exit Function

            ' An empty number gets a new one from get_new_persnr for client MID. A number equal to
            ' the loaded Person row passes unchanged. A changed number already used within the
            ' same client stops the save. Example: loaded "1001", typed "1002", and "1002" exists
            ' for this MID gives the warning and returns False.
            If persNr.Length = 0 Then
                persNr = get_new_persnr(MID, False)
                Me.txtPersonNummer.Text = persNr
            ElseIf persNr = mdsPersonen.DataTable("Person").Rows(0).Item("PersNr") & "" Then

                'hier nichts tun, es ist alles supi
            ElseIf personExists(persNr, MID) Then

                MsgBox("Diese Personennummer ist bereits vergeben.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Exit Function

            End If

            Try
                ' The API status is recomputed from the loaded Person row; any error is swallowed
                ' so the save continues with the previous value in the row.
                mdsPersonen.DataTable("Person").Rows(0).Item("apiStatus") = BerechnungsAutomatisierung.ApiStatus(mdsPersonen.DataTable("Person").Rows(0))
            Catch ex As Exception

            End Try


            Try

                Try
                    ' The person's current state is archived before any table is written; a
                    ' failure only shows its message and the save still goes on.
                    Historie.archivierePersonendaten(CInt(ID))
                Catch ex As Exception
                    MsgBox(ex.Message)

                End Try

                ' personSaveChanges returns an empty string on success; any text is shown as a
                ' warning and stops the save before the detail tables are touched, leaving the
                ' text in the label.
                lblPersonEditMeldung.Text = personSaveChanges()
                If lblPersonEditMeldung.Text.Length > 0 Then
                    show_msg(lblPersonEditMeldung.Text, , True, MsgBoxStyle.Exclamation)
                    Exit Function
                End If

                ' tabelle is set before each Update so the catch below can name the table whose
                ' write failed.
                tabelle = "PersDyn"
                Me.mdsPersonen.Update("PersDyn")

                If GlobalVars.glob_liquiditaet Then
                    ' Liquidity data for this person is stored only when the liquidity feature is
                    ' switched on, between the PersDyn and PersVek writes.
                    modLiquidität.speicherePersLiq(CInt(ID), modLiquidität.liqJahre)
                End If


                tabelle = "PersVek"
                mdsPersonen.Update("PersVek")


                Try
                    ' Part-time and jubilee data are copied from the form into their DataTables
                    ' before those tables are updated below; an error here is reported but does
                    ' not stop the save, so the later Update writes whatever rows the table then
                    ' holds.
                    Me.persTZtoDataRow(Me.mdsPersonen.DataTable("PersTZ"))
                Catch ex As Exception
                    MsgBox("Fehler beim Schreiben von Teilzeitdaten. " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                End Try

                Try
                    persJubToDataRow(Me.mdsPersonen.DataTable("PersJub"), CLng(Me.txtPersonId.Text), grdJubi)
                Catch ex As Exception
                    MsgBox("Fehler beim Schreiben von Jubiläumsdaten. " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                End Try

                tabelle = "PersTZ"
                Me.mdsPersonen.Update("PersTZ")
                tabelle = "PersTW"
                Me.mdsPersonen.Update("PersTW")
                tabelle = "PersErg"
                Me.mdsPersonen.Update("PersErg")
                tabelle = "PersErg2"
                mdsPersonen.Update("PersErg2")

                ' Jubilee tables are written only when the jubilee feature is on; the
                ' persErgZinsen update still carries the label "PersJub", so an error there is
                ' reported under that name.
                If GlobalVars.glob_Jubilaeum Then
                    tabelle = "PersJub"
                    mdsPersonen.Update("PersJub")
                    mdsPersonen.Update("persErgZinsen")
                End If


            Catch ex As Exception
                ' After this message the method returns False. Tables earlier in the sequence have
                ' already been written by then.
                MsgBox("Fehler beim Speichern der Person. " + ex.Message + vbCrLf + "Tabelle: " + tabelle, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                Exit Function
            End Try

            savePerson = True
            ' After every successful write the dirty flag is cleared and the shared data cache
            ' emptied, so cached values are rebuilt from the saved state.
            Me.personIsDirty = False

            If Not datenCacheMP Is Nothing Then datenCacheMP.Clear()

            ' personSaveChanges returned an empty string to get here, so the label is empty and
            ' this list refresh runs after every successful save.
            If lblPersonEditMeldung.Text.Length = 0 Then
                lblPersonEditMeldung.Text = "Person wurde gespeichert"
                Try
                    If lstPersonen.SelectedItems.Count = 1 Then
                        ' Remembers the Tag of the single selected item; with no or several
                        ' selected items delId stays 0.
                        delId = lstPersonen.SelectedItems(0).Tag
                    End If
                Catch ex As Exception
                    MsgBox("Person wurde gespeichert! Fehler beim Aktualisieren der Personenliste." + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                End Try
                Try
                    ' A new person gets a list item built from the semicolon-separated column
                    ' setting of lstPersonen, and the item whose Tag equals the ID box is then
                    ' selected and scrolled into view.
                    If isPersonNew Then
                        lstPersonen.SelectedItems.Clear()
                        Dim settings As String = HPRSettings.getListViewSetting("lstPersonen")
                        addPersonenLstvItem(settings.Split(";"), mdsPersonen.DataTable("Person").Rows(0), "")
                        For Each persG In lstPersonen.Items
                            If persG.Tag = txtPersonId.Text Then
                                persG.Selected = True
                                persG.EnsureVisible()
                                Exit For
                            End If
                        Next
                    Else
                        ' An existing person's item is found by its key equal to the ID text; each
                        ' subitem is rewritten according to its Name, names not listed are left
                        ' unchanged, and errors on single subitems are ignored.
                        Dim persG_2() As ListViewItem = lstPersonen.Items.Find(txtPersonId.Text, False)
                        If persG_2.Length > 0 Then
                            persG = persG_2(0)
                            person = mdsPersonen.DataTable("Person").Rows(0)


                            For Each persListItem In persG.SubItems
                                Try
                                    Select Case persListItem.Name
                                        Case "Name" : persListItem.Text = txtPersonName.Text.Trim
                                        Case "Fehlertext" : persListItem.Text = person("Fehlertext") & ""
                                        Case "Datum" : persListItem.Text = person("Datum") & ""
                                        Case "Status" : persListItem.Text = person("Status") & ""
                                        Case "API-Status" : persListItem.Text = person("apiStatus") & ""
                                        Case "PersNr" : persListItem.Text = txtPersonNummer.Text.Trim
                                        Case "Personengruppe" : persListItem.Text = person("Personengruppe") & ""

                                    End Select

                                Catch ex As Exception

                                End Try
                            Next

                        End If
                    End If

                    ' If nothing is selected after the refresh, the item whose Tag matches the
                    ' remembered delId is selected and scrolled to the top of the list.
                    If lstPersonen.SelectedItems.Count = 0 Then 'Fall, wenn vorher nichts ausgesucht wurde
                        For Each persG In lstPersonen.Items
                            If persG.Tag = delId Then
                                persG.Selected = True
                                Me.lstPersonen.TopItem = persG
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Person wurde gespeichert! Fehler beim Selektieren der Person." + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                End Try
            End If

            Application.DoEvents()

            ' The form is redisplayed for a new person always, and for an existing one only when
            ' the single selected item is the person just saved; otherwise the form is left as it
            ' is.
            If Me.isPersonNew Then

                Call personAnzeigen()
                Call setBerechtigungen()

            ElseIf lstPersonen.SelectedItems.Count = 1 AndAlso delId = txtPersonId.Text Then

                Call personAnzeigen()
                Call setBerechtigungen()

            End If


            ' The status message names the person by name, or by the person number when the name
            ' box is empty.
            If Me.txtPersonName.TextLength > 0 Then
                show_msg("Person '" + Me.txtPersonName.Text + "' wurde gespeichert.")
            Else
                show_msg("Person '" + persNr + "' wurde gespeichert.")
            End If

            ' isPersonNew is reset only here because the list refresh and the redisplay above both
            ' branch on it.
            Me.isPersonNew = False

        Catch ex As Exception
            MsgBox("Fehler in Zeile 6180: " + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        Finally
            ' Runs on every exit, including the early Exit Function paths, so permissions are
            ' reapplied and the cursor restored even when the save was refused.
            setBerechtigungen()
            Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Finds items in lstPersonen whose key equals the row's ID, searching subitems too, and
    ''' updates only when exactly one matches. The item text becomes persnr, and each subitem whose
    ''' Name matches a column of the row's table takes that column's value. With On Error Resume
    ''' Next, any failing step is skipped and the rest still run.
    ''' </summary>
    Private Sub aktualisiereMandantListe(ByVal dr As DataRow)
        On Error Resume Next
        Dim lsvItem As ListViewItem
        Dim lsvItems() As ListViewItem = lstPersonen.Items.Find(dr("ID"), True)

        If lsvItems.Length = 1 Then
            lsvItem = lsvItems(0)
            lsvItem.Text = dr("persnr")
            Dim lstvSubItm As ListViewItem.ListViewSubItem
            For Each lstvSubItm In lsvItem.SubItems
                If dr.Table.Columns.Contains(lstvSubItm.Name) Then
                    lstvSubItm.Text = dr(lstvSubItm.Name)
                End If
            Next
        End If

    End Sub

    Private Sub aktualisierePersListe(ByVal dr As DataRow)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Prüft, ob das Datum zwischen min und max liegt (leere Werte werden nicht geprüft)
    ''' </summary>
    Private Function proofDate(ByVal datum As String, ByVal min As String, ByVal max As String) As Boolean
        ' An empty date always passes and an empty bound is not checked; bounds are inclusive.
        ' Example: datum "15.03.2020", min "01.01.2020", max "" gives True. Conversion uses CDate,
        ' so an unparseable string throws.
        If datum.Length = 0 Then Return True
        If min.Length > 0 Then
            If CDate(datum) < CDate(min) Then Return False
        End If

        If max.Length > 0 Then
            If CDate(datum) > CDate(max) Then Return False
        End If

        Return True

    End Function

#End Region


#End Region


#Region "Mandant (multiple Personen)"

    ''' <summary>
    ''' Speichert Mandant unabhängig, also aus nen Manantenbereich oder aus Personenbereich
    ''' </summary>
    ''' <returns>True, wenn der Mandant gespeichert wurde</returns>
    Private Function saveMandant() As Boolean

        ' Records whether the client was inserted, which decides below between rewriting the
        ' existing list item and adding a new one.
        Dim insert As Boolean
        Dim MandantListViewItems() As String
        Dim meld As String
        Dim lstv_Item As ListViewItem = Nothing
        Dim isSelected As Boolean = False
        Dim index As Integer
        Dim val_retstr As String = ""
        Dim lstvSubItem As ListViewItem.ListViewSubItem
        Dim returnValue As Boolean = False

        meld = ""
        Cursor = Cursors.WaitCursor

        Try
            ' A failed check exits inside the Try, so the Finally restores the cursor but no
            ' status message is shown, and the result stays False.
            If Not plausiMandant() Then Exit Function

            Try
                ' An empty client ID box means the client has not been stored yet and is inserted;
                ' otherwise the row with that ID is updated.
                If Me.txt_mp_MandantId.TextLength = 0 Then
                    meld = Me.mandantSaveNew
                    insert = True
                Else
                    meld = Me.mandantSaveChanges
                    insert = False

                End If
            Catch ex As Exception
                ' If either save call throws, the message is shown and meld keeps its empty value,
                ' so the code below continues as on success.
                show_msg("Fehler beim Speichern des Mandanten: " + ex.Message, , True, MsgBoxStyle.Exclamation)
            End Try

            If meld.Length > 0 Then
                show_msg(meld, , True, MsgBoxStyle.Exclamation)
                Exit Function
            Else
                returnValue = True
                If Not datenCacheMP Is Nothing Then datenCacheMP.Clear()

            End If

            Try

                ' For an existing client, the selected item is used if its Tag matches the ID box;
                ' otherwise all items are searched, and the matching item's subitems are
                ' overwritten from the text boxes by subitem Name.
                If Not insert Then

                    If Me.lstMandanten.SelectedItems.Count = 1 Then

                        lstv_Item = Me.lstMandanten.SelectedItems(0)
                        If lstv_Item.Tag = Me.txt_mp_MandantId.Text Then isSelected = True

                    End If

                    If Not isSelected Then
                        For Each lstv_Item In Me.lstMandanten.Items
                            If lstv_Item.Tag = Me.txt_mp_MandantId.Text Then
                                isSelected = True
                                Exit For
                            End If
                        Next
                    End If

                    If lstv_Item IsNot Nothing AndAlso isSelected Then

                        For Each lstvSubItem In lstv_Item.SubItems


                            Try
                                Select Case lstvSubItem.Name
                                    Case "Mitglied" : lstvSubItem.Text = Me.txt_mp_Mitglied.Text
                                    Case "MandantName" : lstvSubItem.Text = Me.txt_mp_Name.Text
                                    Case "MandantOrt" : lstvSubItem.Text = Me.txt_mp_Ort.Text
                                    Case "MandantStraße" : lstvSubItem.Text = Me.txt_mp_Strasse.Text
                                    Case "OrgEinheit" : lstvSubItem.Text = Me.txt_mp_OrgEinh.Text
                                    Case "MandantPLZ" : lstvSubItem.Text = Me.txt_mp_Plz.Text

                                End Select

                            Catch ex As Exception

                            End Try

                        Next
                    End If

                Else
                    Try
                        ' For a new client, the stored row is read back by member number so the
                        ' list item reflects what the database holds; the item is added and the
                        ' row whose mitglied column equals the member number is selected.
                        val_retstr = HPRSettings.getListViewSetting("lstMandanten")
                        MandantListViewItems = val_retstr.Split(";")

                        Dim mds As New clsMultiDS(getMandantenSQL, "Mandant", hpr5Conn)
                        Dim tbl As DataTable = mds.DataTable("Mandant")
                        Dim dr As DataRow

                        dr = tbl.Rows(0)
                        mandantenAddLstItem(MandantListViewItems, dr)

                        Me.lstMandanten.SelectedItems.Clear()
                        index = Me.lstMandanten.Columns("mitglied").Index
                        For Each lstv_Item In Me.lstMandanten.Items
                            If lstv_Item.SubItems(index).Text = Me.txt_mp_Mitglied.Text Then
                                lstv_Item.Selected = True
                                lstv_Item.EnsureVisible()
                                Exit For
                            End If
                        Next

                        showMandant(True)
                    Catch ex As Exception
                        MsgBox("Mandant wurde gespeichert! Fehler beim Aktualisieren der Mandantenliste." + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                    End Try

                    ' The selection is repeated outside the inner Try, so it still happens if the
                    ' inner refresh failed, and the item is scrolled to the top before the client
                    ' is shown with showMandant(False).
                    index = Me.lstMandanten.Columns("mitglied").Index
                    For Each lstv_Item In Me.lstMandanten.Items
                        If lstv_Item.SubItems(index).Text = Me.txt_mp_Mitglied.Text Then
                            lstv_Item.Selected = True
                            Me.lstMandanten.TopItem = lstv_Item
                            Exit For
                        End If
                    Next

                    showMandant(False)

                End If


            Catch ex As Exception
                MsgBox("Mandant wurde gespeichert! Fehler beim Selektieren der Mandanten." + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            End Try

            ' Both steps take the client ID from the box; conversion asks the user first, and the
            ' panel is then refilled from the stored data.
            konvertierePersonenImMandant(txt_mp_MandantId.Text)
            fillPnlMandant(txt_mp_MandantId.Text)

        Catch ex As Exception

        Finally
            Cursor = Cursors.Default
        End Try

        ' The success message appears only when neither save routine returned a message.
        If meld.Length = 0 Then
            show_msg("Mandant wurde gespeichert.")
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' konvertierenm von Mitgliedern in V-Art und PersGrp
    ''' </summary>
    Private Sub konvertierePersonenImMandant(ByVal id As Long)

        ' IDs -1 and 0 stand for no stored client, and nothing happens when both combo boxes are
        ' blank. Otherwise, after a Yes, both fields are set for every Person with this MID, a
        ' blank one as an empty string. Example: pension type "X" and blank group write
        ' Versorgungsart='X', Personengruppe=''. Single quotes in the values are doubled.
        If id = -1 Or id = 0 Then Exit Sub

        Dim vers As String = Me.cmbMandantVersorgungsart.Text.Trim
        Dim persGrp As String = Me.cmbMandantPersonengruppe.Text.Trim

        If vers = "" And persGrp = "" Then Exit Sub

        Dim ergebnis As MsgBoxResult = MsgBox("Personen in entsprechende Versorgungsart bzw. Personengruppe konvertieren?", MsgBoxStyle.YesNo, "Personen konvertieren?")
        If ergebnis = Microsoft.VisualBasic.MsgBoxResult.Yes Then

            hpr5Conn.CallSQL("UPDATE Person SET Versorgungsart='" + vers.Replace("'", "''") + "', Personengruppe='" + persGrp.Replace("'", "''") + "' WHERE MID=" & id, False)

        End If


    End Sub

    Private Sub btnMandantBearbeitenOk_Click(sender As Object, e As EventArgs) Handles btnMandantBearbeitenOk.Click
        Me.saveMandant()
    End Sub

    Private Function mandantSaveChanges() As String

        Dim tbl As DataTable
        Dim dr As DataRow
        Dim meld As String
        Dim mds As clsMultiDS

        Try
            ' The ID conversion sits inside the Try, so a non-numeric ID box returns the search
            ' error text instead of throwing.
            mds = New clsMultiDS("Select * from Mandant where id=" & CLng(txt_mp_MandantId.Text), "Mandant", hpr5Conn)
            tbl = mds.DataTable("Mandant")
        Catch ex As Exception

            Return "Fehler bei Suchen nach Mandantennummer "
        End Try

        ' Exactly one row must match the ID; zero or several rows return a message and nothing is
        ' written.
        If tbl.Rows.Count > 1 Then

            meld = "Fehler: Es wurden mehrere Mandanten mit der Nummer " + Me.txt_mp_MandantId.Text + "gefunden"
            Return meld
        ElseIf tbl.Rows.Count = 0 Then
            meld = "Es kein Mandant mit der Nummer " & Me.txt_mp_Mitglied.Text & "gefunden"
            Return meld
        Else
            Try

                dr = tbl.Rows(0)
                ' mandantToDataRow copies the form fields into the row and returns a message that
                ' aborts before the database update.
                meld = mandantToDataRow(dr)

                If meld.Length > 0 Then Return meld
                mds.Update("Mandant")

            Catch ex As Exception
                ' Error number 5 is reported as an already used client number; any other error
                ' returns the exception text.
                If Err.Number = 5 Then
                    meld = "Mandantennummer bereits vergeben"
                Else
                    meld = "Änderungen konnten nicht gespeichert werden: " + ex.Message

                End If
                Return meld


            End Try

            Return ""

        End If

    End Function

    Private Function getMandantenSQL() As String
        ' A SQLBestand value above -1 limits the lookup to that data set; otherwise only the
        ' member number is matched. Single quotes in the member number are doubled.
        If sqlServer.SQLBestand > -1 Then
            Return "Select * from Mandant where SQLBESTAND=" & sqlServer.SQLBestand & " AND Mitglied='" & Me.txt_mp_Mitglied.Text.Replace("'", "''") & "'"
        Else
            Return "Select * from Mandant WHERE Mitglied='" + txt_mp_Mitglied.Text.Replace("'", "''") + "'"
        End If

    End Function

    Private Function mandantSaveNew() As String

        Dim tbl As DataTable
        Dim dr As DataRow
        Dim meld As String
        Dim mds As clsMultiDS

        Try
            mds = New clsMultiDS(getMandantenSQL, "Mandant", hpr5Conn)
            tbl = mds.DataTable("Mandant")

            ' Any stored client with the same member number rejects the insert, naming the client
            ' that already holds it.
            If tbl.Rows.Count > 0 Then
                meld = "Die Mandantennummer '" + Me.txt_mp_Mitglied.Text + "' wurde bereits an '" & tbl.Rows(0)("Mandantname") & "' vergeben!"
                Return meld
            End If
        Catch ex As Exception
            Return "Fehler beim Hinzufügen des neuen Mandanten "

        End Try


        If tbl.Rows.Count > 0 Then


            Return "Nummer ist bereits vergeben"

        Else

            Try
                ' The new row comes from the same table so its columns match; it is added only
                ' after mandantToDataRow returns no message, and Update then inserts it.
                dr = tbl.NewRow
                meld = mandantToDataRow(dr)
                If meld.Length > 0 Then Return meld
                tbl.Rows.Add(dr)
                mds.Update("Mandant")

            Catch ex As Exception
                ' Error number 5 gets a hint about missing write permission; both messages include
                ' the exception text.
                If Err.Number = 5 Then
                    meld = "Fehler beim Hinzufügen des neuen Mandanten. Möglicherweise haben Sie keine Schreibrechte." + vbCrLf + ex.Message
                Else

                    meld = "Fehler beim Hinzufügen des neuen Mandanten: " + ex.Message

                End If

                Return meld

            End Try

            Return ""

        End If

    End Function


#End Region


End Class

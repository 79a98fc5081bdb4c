' Saves the person and client (Mandant) edit panels of the form to the database and then refreshes
' the matching list-view rows. savePerson validates the input, assigns or checks the person number
' and lets personSaveChanges fill mdsPersonen. It then writes the dependent tables in a fixed
' order, replaces the custom fields and updates lstPersonen before redisplaying. saveMandant runs
' plausiMandant and then either mandantSaveNew or mandantSaveChanges; both fill the row through
' mandantToDataRow and return an empty string on success or a message otherwise. After a
' successful save both paths clear datenCacheMP and report through PrAllg.show_msg.
Imports HPR6.clsParameterizedQuery
Imports System.Linq
Imports System.Data.SqlClient
Partial Friend Class FrmBestandNewLook
	Inherits System.Windows.Forms.Form
	
	
	
#Region "Windows-Formular-Designer generierter Code "
#End Region 
	
#Region "Personen bearbeiten"
	
	
	
	
	''' <summary>
	''' speichert die änderungen der Person, die mit persondatatorow
	''' in MDSPersonen übertragen wurden
	''' </summary>
	Private Function savePerson() As Boolean
		
		Dim sel As Long
		' The text is converted implicitly to Long here and for mandantId below, before the Try,
		' so non-numeric text raises to the caller instead of reaching the message boxes.
		Dim selectedPersonId As Long = txtPersonId.Text
		Dim personNr As String
		
		Dim mandantId As Long
		personNr = txtPersonNummer.Text
		mandantId = txtPersonMID.Text
		Dim li As ListViewItem
		Dim lis As ListViewItem.ListViewSubItem
		Dim tblName As String = ""
		Try
			savePerson = False
			Cursor = System.Windows.Forms.Cursors.WaitCursor
			' Moving focus and pumping messages lets the previously focused control finish its
			' edit events before its values are checked and read.
			txtPersonNummer.Focus()
			System.Windows.Forms.Application.DoEvents()
			
			' The check receives the pension type derived from both combo texts; if it fails,
			' nothing is written and False is returned.
			If Not plausi_stammdaten("speichern", frmBestandFunc.getVersorgungsArt(cmbVersorgungsart.Text, cmbPersonenGruppe.Text)) Then
				savePerson = False
				Exit Function
			End If
			' A blank number gets a new one for the client from jub.get_new_persnr. A typed number
			' is checked for duplicates only when it differs from the loaded PersNr, so an
			' unchanged number never collides with the person itself.
			If personNr.Length = 0 Then
				personNr = jub.get_new_persnr(mandantId, False)
				txtPersonNummer.Text = personNr
			Else
				If personNr <> mdsPersonen.get_DataTable("Person").Rows(0).Item("PersNr") & "" Then
					If personExists(personNr, mandantId) Then
						MsgBox("Diese Personennummer ist bereits vergeben.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
						
						Exit Function
					End If
				End If
			End If
			
			Try
				' A non-empty message from personSaveChanges aborts before any table update and
				' stays visible in the label.
				lblPersonEditMeldung.Text = personSaveChanges()
				If lblPersonEditMeldung.Text.Length > 0 Then
					PrAllg.show_msg(lblPersonEditMeldung.Text, Nothing, True, MsgBoxStyle.Exclamation)
					
					savePerson = False
					Exit Function
				End If
				' tblName follows each write so the outer Catch can name the failing table. For
				' example, if PersTW fails, the message ends with "Tabelle: PersTW"; the tables
				' before it are already written and the later ones are not.
				tblName = "PersDyn"
				mdsPersonen.Update("PersDyn")
				tblName = "PersVek"
				mdsPersonen.Update("PersVek")
				Try
					' Part-time rows are rebuilt from the form first. A failure is reported but
					' saving continues, so the PersTZ update below writes whatever rows were
					' built.
					persTZtoDataRow(mdsPersonen.get_DataTable("PersTZ"))
				Catch excp As Exception
					MsgBox("Fehler beim Schreiben von Teilzeitdaten. " & excp.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
				End Try
				
				Try
					frmBestandFunc.persJubToDataRow(mdsPersonen.get_DataTable("PersJub"), CLng(txtPersonId.Text), grdJubi)
				Catch excp As Exception
					MsgBox("Fehler beim Schreiben von Jubiläumsdaten. " & excp.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
				End Try
				
				tblName = "PersTZ"
				mdsPersonen.Update("PersTZ")
				tblName = "PersTW"
				mdsPersonen.Update("PersTW")
				tblName = "PersErg"
				mdsPersonen.Update("PersErg")
				tblName = "PersErg2"
				mdsPersonen.Update("PersErg2")
				' Anniversary tables are written only when the global flag is set; a failure in
				' persErgZinsen is still reported as PersJub.
				If GlobalVars.glob_Jubilaeum = True Then
					tblName = "PersJub"
					
					mdsPersonen.Update("PersJub")
					mdsPersonen.Update("persErgZinsen")
				End If
				Try
					' Custom fields are replaced as a whole: all rows for the person are deleted,
					' then only non-blank grid values are inserted again, so blanking a value
					' removes that field. A failed insert is reported and the remaining fields are
					' still inserted.
					Dim persId As Long = mdsPersonen.get_DataTable("Person").Rows(0).Item("id")
					GlobalVars.hpr5Conn.CallSQL("DELETE FROM felder_person WHERE persId=" & persId, False, False)
					
					For Each gridRow As DataGridViewRow In Me.grdEigeneFelder.Rows
						If gridRow.Cells(2).Value IsNot Nothing AndAlso Not gridRow.Cells(2).Value.ToString.Trim = "" Then
							Try
								' Each value gets its own data set. The query matches no rows and
								' only supplies the table schema. Columns are set by position: 1
								' takes the person id, 2 takes grid column 0 and 3 takes grid
								' column 2.
								Dim FelderMng As New clsMultiDS("SELECT * FROM felder_person WHERE 1=2", "felder_person", GlobalVars.hpr5Conn, False, Nothing, False)
								Dim r As DataRow = FelderMng.get_DataTable("felder_person").NewRow
								r(1) = persId
								r(2) = gridRow.Cells(0).Value
								r(3) = gridRow.Cells(2).Value
								FelderMng.get_DataTable("felder_person").Rows.Add(r)
								FelderMng.Update("felder_person")
								' The table is released after every insert, before the next grid
								' row builds a new data set.
								FelderMng.DeleteTable("felder_person")
							Catch exFeld As Exception
								MsgBox("Fehler beim Schreiben von eigenen Feldern. " & exFeld.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
							End Try
						End If
					Next gridRow
				Catch ex As Exception
				End Try
			Catch excp As Exception
				MsgBox("Fehler beim Speichern der Person. " & excp.Message & vbCrLf & "Tabelle: " & tblName, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
				savePerson = False
				Exit Function
			End Try
			' A failed table update, a failed check, a duplicate number or a personSaveChanges
			' message return False.
			savePerson = True
			
			' Once all writes succeed, the form is no longer dirty and cached data is dropped, so
			' later reads go back to the database.
			personIsDirty = False
			If datenCacheMP IsNot Nothing Then datenCacheMP.Clear()
			If lblPersonEditMeldung.Text.Length = 0 Then
				lblPersonEditMeldung.Text = "Person wurde gespeichert"
				
				Try
					' sel keeps the tag of the single selected item so that selection can be
					' restored after the list changes. It stays 0 when zero or several items are
					' selected.
					If lstPersonen.SelectedItems.Count = 1 Then sel = lstPersonen.SelectedItems.Item(0).Tag
				Catch excp As Exception
					MsgBox("Person wurde gespeichert! Fehler beim Aktualisieren der Personenliste." & excp.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
				End Try
				Try
					Dim t As String
					' A new person gets a list item built from the saved column layout, a
					' semicolon-separated setting. It is then selected by matching its tag to the
					' id.
					If isPersonNew = True Then
						lstPersonen.SelectedItems.Clear()
						t = HPRSettings.getListViewSetting("lstPersonen")
						addPersonenLstvItem(t.Split(CChar(";")), mdsPersonen.get_DataTable("Person").Rows(0))
						For Each li In lstPersonen.Items
							If li.Tag = txtPersonId.Text Then
								li.Selected = True
								li.EnsureVisible()
								Exit For
							End If
						Next 
					Else
						' An existing person's item is found by its key, which is the id text. Its
						' subitems are refreshed by name from the form and the Person row. Any
						' other subitem name receives the person number, and errors on a single
						' subitem are ignored.
						Dim lvit() As ListViewItem = lstPersonen.Items.Find(txtPersonId.Text, False)
						If lvit.Length > 0 Then
							li = lvit(0)
							With mdsPersonen.get_DataTable("Person").Rows(0)
								For Each lis In li.SubItems
									Try
										Select Case lis.Name
											Case "Name"
												lis.Text = txtPersonName.Text.Trim
											Case "Fehlertext"
												lis.Text = .Item("Fehlertext") & ""
											Case "Datum"
												lis.Text = .Item("Datum") & ""
											Case "Status"
												lis.Text = .Item("Status") & ""
											Case "PersNr"
												lis.Text = txtPersonNummer.Text.Trim
											Case "Personengruppe"
												lis.Text = .Item("Personengruppe") & ""
											Case Else
												lis.Text = txtPersonNummer.Text.Trim
										End Select
									Catch excp As Exception
									End Try
								Next lis
							End With
						End If
					End If
					' If nothing is selected now, the previously selected item is reselected and
					' scrolled to the top.
					If lstPersonen.SelectedItems.Count = 0 Then
						For Each li In lstPersonen.Items
							If li.Tag = sel Then
								li.Selected = True
								lstPersonen.TopItem = li
								Exit For
							End If
						Next 
					End If
				Catch excp As Exception
					MsgBox("Person wurde gespeichert! Fehler beim Selektieren der Person." & excp.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
				End Try
			End If
			System.Windows.Forms.Application.DoEvents()
			' A new person is always redisplayed. An existing one is redisplayed only when the
			' single selected item is the saved person, e.g. sel 42 and id text "42".
			If isPersonNew Then
				personAnzeigen()
				setBerechtigungen()
			Else
				If lstPersonen.SelectedItems.Count = 1 AndAlso sel = CDbl(txtPersonId.Text) Then
					personAnzeigen()
					setBerechtigungen()
				End If
			End If
			If txtPersonName.TextLength > 0 Then
				PrAllg.show_msg("Person '" & txtPersonName.Text & "' wurde gespeichert.", Nothing, False, MsgBoxStyle.Exclamation)
			Else
				PrAllg.show_msg("Person '" & personNr & "' wurde gespeichert.", Nothing, False, MsgBoxStyle.Exclamation)
			End If
			' The flag is reset only after the branches above that depend on it.
			isPersonNew = False
			Exit Function
			
		Catch excp As Exception
			MsgBox("Fehler in Zeile 6180: " & excp.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
		Finally
			' This runs on every exit, including the early returns, so permissions and the cursor
			' are always restored.
			setBerechtigungen()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End Try
		
	End Function
	
	''' <summary>
	''' Looks for exactly one item in lstPersonen whose key matches the row's ID, searching subitems
	''' as well. It sets the item text to persnr and copies every column whose name matches a
	''' subitem. With On Error Resume Next, a failing assignment (e.g. CStr of a DBNull value) is
	''' skipped and the next one runs.
	''' </summary>
	Private Sub aktualisiereMandantListe(ByVal dr As DataRow)
		On Error Resume Next
		Dim li As ListViewItem
		Dim lis As ListViewItem.ListViewSubItem
		Dim lvi() As ListViewItem = lstPersonen.Items.Find(dr("ID"), True)
		If lvi.Length = 1 Then
			li = lvi(0)
			li.Text = CStr(dr("persnr"))
			For Each lis In li.SubItems
				If dr.Table.Columns.Contains(lis.Name) Then lis.Text = CStr(dr(lis.Name))
			Next 
		End If
	End Sub
	
	Private Sub aktualisierePersListe(ByVal dr As DataRow)
		On Error Resume Next
	End Sub
	
	''' <summary>
	''' An empty date always passes, and an empty bound means no limit on that side. Bounds are
	''' inclusive, and CDate parses by the current culture. For example, datum "2019-12-31" with min
	''' "2020-01-01" returns False.
	''' </summary>
	Private Function proofDate(ByVal datum As String, ByVal min As String, ByVal max As String) As Boolean
		If datum.Length = 0 Then
			Return True
		End If
		If min.Length > 0 Then
			If CDate(datum) < CDate(min) Then Return False
		End If
		If max.Length > 0 Then
			If CDate(datum) > CDate(max) Then Return False
		End If
		Return True
	End Function
	
#End Region
	
#Region "Mandant bearbeiten"
	
	
	Private Function saveMandant() As Boolean
		Dim neuerMandant As Boolean
		Dim mitglKolonne As Int32
		Dim meldung As String
		meldung = ""
		Dim mandChanged As Boolean = False
		Dim li As ListViewItem = Nothing
		Dim lis As ListViewItem.ListViewSubItem
		Dim ok As Boolean = False
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		Try
			If Not plausiMandant() Then
				saveMandant = False
				Exit Function
			End If
			
			Try
				' An empty client id means the panel holds a new client.
				If txt_mp_MandantId.TextLength = 0 Then
					meldung = mandantSaveNew()
					neuerMandant = True
				Else
					meldung = mandantSaveChanges()
					neuerMandant = False
				End If
			Catch excp As Exception
				PrAllg.show_msg("Fehler beim Speichern des Mandanten: " & excp.Message, Nothing, True, MsgBoxStyle.Exclamation)
			End Try
			' Exit Function skips the final assignment, so the function returns its default False;
			' Finally still restores the cursor.
			If meldung.Length > 0 Then
				PrAllg.show_msg(meldung, Nothing, True, MsgBoxStyle.Exclamation)
				
				ok = False
				Exit Function
			Else
				ok = True
				If datenCacheMP IsNot Nothing Then datenCacheMP.Clear()
				Try
					' For an existing client the selected item is used if its tag is the client
					' id; otherwise all items are searched.
					If Not neuerMandant Then
						If lstMandanten.SelectedItems.Count = 1 Then
							li = lstMandanten.SelectedItems.Item(0)
							If li.Tag = txt_mp_MandantId.Text Then
								mandChanged = True
							End If
						End If
						If Not mandChanged Then
							For Each li In lstMandanten.Items
								If li.Tag = txt_mp_MandantId.Text Then
									mandChanged = True
									Exit For
								End If
							Next 
						End If
						' After a For Each without a match, li still refers to the last item, so
						' mandChanged rather than li decides whether to update. li is Nothing only
						' when the list is empty.
						If li Is Nothing OrElse Not mandChanged Then Exit Try
						
						For Each lis In li.SubItems
							Try
								Select Case lis.Name
									Case "Mitglied"
										lis.Text = txt_mp_Mitglied.Text
									Case "MandantName"
										lis.Text = txt_mp_Name.Text
									Case "MandantOrt"
										lis.Text = txt_mp_Ort.Text
									Case "MandantStraße"
										lis.Text = txt_mp_Strasse.Text
									Case "OrgEinheit"
										lis.Text = txt_mp_OrgEinh.Text
									Case "MandantPLZ"
										lis.Text = txt_mp_Plz.Text
								End Select
							Catch excp As Exception
							End Try
						Next lis
						
					Else
						Try
							Dim spForms As String
							spForms = HPRSettings.getListViewSetting("lstMandanten")
							Dim lvers() As String = spForms.Split(CChar(";"))
							
							' A new client is read back by its number to get the stored row for
							' the new list item. The item is then selected through the "mitglied"
							' column.
							Dim md As clsMultiDS = New clsMultiDS(getMandantenSQL, "Mandant", GlobalVars.hpr5Conn, False, Nothing, False)
							Dim dt As DataTable = md.get_DataTable("Mandant")
							
							Dim dr As DataRow = dt.Rows(0)
							
							frmBestandFunc.mandantenAddLstItem(lvers, dr)
							
							lstMandanten.SelectedItems.Clear()
							mitglKolonne = lstMandanten.Columns.Item("mitglied").Index
							For Each li In lstMandanten.Items
								If li.SubItems(mitglKolonne).Text = txt_mp_Mitglied.Text Then
									li.Selected = True
									li.EnsureVisible()
									Exit For
								End If
							Next 
							showMandant(True)
						Catch excp As Exception
							MsgBox("Mandant wurde gespeichert! Fehler beim Aktualisieren der Mandantenliste." & excp.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
						End Try
						
						' The item is looked up again by number and scrolled to the top, so the
						' selection also holds when the block above failed.
						mitglKolonne = lstMandanten.Columns.Item("mitglied").Index
						For Each li In lstMandanten.Items
							If li.SubItems(mitglKolonne).Text = txt_mp_Mitglied.Text Then
								li.Selected = True
								lstMandanten.TopItem = li
								Exit For
							End If
						Next 
						showMandant(False)
					End If
				Catch excp As Exception
					MsgBox("Mandant wurde gespeichert! Fehler beim Selektieren der Mandanten." & excp.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
				End Try
				fillPnlMandant(Me.txt_mp_MandantId.Text)
			End If
		Catch excp As Exception
		Finally
			Cursor = System.Windows.Forms.Cursors.Default
		End Try
		If meldung.Length = 0 Then
			PrAllg.show_msg("Mandant wurde gespeichert.", Nothing, False, MsgBoxStyle.Exclamation)
		End If
		saveMandant = ok
	End Function
	
	Private Sub btnMandantBearbeitenOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		saveMandant()
	End Sub
	
	Private Function mandantSaveChanges() As String
		Dim dt As DataTable
		Dim md As clsMultiDS
		Dim dr As DataRow
		Dim meldung As String
		Try
			' The client is loaded by id. A non-numeric id or a failed query produces the
			' search-error message.
			md = New clsMultiDS("Select * from Mandant where id=" & CLng(txt_mp_MandantId.Text), "Mandant", GlobalVars.hpr5Conn, False, Nothing, False)
			dt = md.get_DataTable("Mandant")
		Catch excp As Exception
			meldung = "Fehler bei Suchen nach Mandantennummer "
			Return meldung
		End Try
		' Exactly one row is expected; zero or several rows yield a message and nothing is
		' written.
		If dt.Rows.Count > 1 Then
			meldung = "Fehler: Es wurden mehrere Mandanten mit der Nummer " & txt_mp_MandantId.Text & "gefunden"
		ElseIf dt.Rows.Count = 0 Then 
			meldung = "Es kein Mandant mit der Nummer " & txt_mp_Mitglied.Text & "gefunden"
		Else
			Try
				dr = dt.Rows(0)
				
				
				' mandantToDataRow returns a validation message. A non-empty one returns before
				' Update, so the row change is never written.
				meldung = mandantToDataRow(dr)
				
				
				If meldung.Length > 0 Then
					Return meldung
				End If
				md.Update("Mandant")
			Catch excp As Exception
				' Error number 5 is reported as a duplicate client number, anything else with the
				' exception text.
				If Err.Number = 5 Then
					meldung = "Mandantennummer bereits vergeben"
				Else
					meldung = "Änderungen konnten nicht gespeichert werden: " & excp.Message
				End If
				Return meldung
			End Try
			Return ""
		End If
		Return meldung
	End Function
	
	Private Function getMandantenSQL() As String
		If sqlServer.SQLBestand > -1 Then
			' With SQLBestand above -1 the lookup is limited to that Bestand. Apostrophes are
			' doubled so the number stays one SQL literal, e.g. O'B becomes 'O''B'.
			Return "" & "Select * from Mandant where SQLBESTAND=" & sqlServer.SQLBestand & " AND Mitglied='" & txt_mp_Mitglied.Text.Replace("'", "''") & "'"
		Else
			' nur Test
			Return "Select * from Mandant WHERE Mitglied='" & txt_mp_Mitglied.Text.Replace("'", "''") & "'"
		End If
	End Function
	
	Private Function mandantSaveNew() As String
		Dim md As clsMultiDS
		Dim dt As DataTable
		Dim dr As DataRow
		Dim meldung As String
		Try
			' The same query is used as in the later list refresh. Any row found means the number
			' is taken, and the message names the existing client.
			md = New clsMultiDS(getMandantenSQL, "Mandant", GlobalVars.hpr5Conn, False, Nothing, False)
			dt = md.get_DataTable("Mandant")
			If dt.Rows.Count > 0 Then
				
				meldung = "Die Mandantennummer '" & txt_mp_Mitglied.Text & "' wurde bereits an '" & dt.Rows(0).Item("Mandantname") & "' vergeben!"
				Return meldung
				
			End If
		Catch excp As Exception
			meldung = "Fehler beim Hinzufügen des neuen Mandanten "
			Return meldung
		End Try
		If dt.Rows.Count > 0 Then
			meldung = "Nummer ist bereits vergeben"
		Else
			Try
				' The row comes from the queried table, so it has the stored schema. It is added
				' and written only after mandantToDataRow returns no message.
				dr = dt.NewRow
				meldung = mandantToDataRow(dr)
				If meldung.Length > 0 Then
					Return meldung
				End If
				dt.Rows.Add(dr)
				md.Update("Mandant")
			Catch excp As Exception
				If Err.Number = 5 Then
					meldung = "Fehler beim Hinzufügen des neuen Mandanten. Möglicherweise haben Sie keine Schreibrechte." & vbCrLf & excp.Message
				Else
					meldung = "Fehler beim Hinzufügen des neuen Mandanten: " & excp.Message
				End If
				Return meldung
			End Try
			Return ""
		End If
		Return meldung
	End Function
	
#End Region
	
End Class

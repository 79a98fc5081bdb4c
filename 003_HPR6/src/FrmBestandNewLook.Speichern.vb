' Saves whichever tab of the record form is currently selected and then refreshes the form. save()
' dispatches on the selected tab's name to the matching save routine, then clears caches and
' returns to the previous view. The forecast tab goes through savePrognoseTabelle, which does not
' return a result. Instead it reports failure through the prognoseSpeichernFehler field, which
' save() reads right after the call. The wait cursor is shown for the whole save and always reset
' in the Finally block.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports DynamicDotNetTWAIN

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region " Save Deleted "
    ''' <summary>
    ''' Cleared at the start of savePrognoseTabelle and set True only in its Catch block. save()
    ''' tests it right after that call to decide whether to return False.
    ''' </summary>
    Private prognoseSpeichernFehler As Boolean


    ''' <summary>
    ''' Returns True when the save succeeds and the form has moved on. It returns False when a save
    ''' routine fails or throws (the message is shown), and also for the e-file tab. Some tabs
    ''' return True early and skip the shared cache reset and goBack at the end.
    ''' </summary>
    Friend Function save() As Boolean
        Dim value As Boolean = True
        ' Every Return inside the Try still passes through the Finally block, so the wait state is
        ' always switched off.
        Me.ScreenWait(True)
        Try
            Select Case tbcRG.SelectedTab.Name
                Case tabMandant.Name
                    If Not saveMandant() Then
                        Return False
                    End If
                    lookForCachingDaten()
                    lstMandanten.Sort()
                    Return True
                Case tabPersonenDaten.Name
                    ' Moving focus and ending the grid edit commits a pending cell value, so
                    ' savePerson reads the edited data. Errors here are ignored.
                    Try
                        txtPersonName.Focus()
                        grdKuerzungsFaktor.EndEdit()
                        Application.DoEvents()
                    Catch ex As Exception
                    End Try
                    If Not savePerson() Then
                        Return False
                    End If
                    lookForCachingDaten()
                    lstPersonen.Sort()

                    Return True
                Case TabPageEAP.Name
                    If Not saveEakteParams() Then
                        Return False
                    End If
                    lookForCachingDaten()

                Case TabPageEAkte.Name
                    If Not saveEakte(txtElAkteDatum.Text) Then
                        Return False
                    End If
                    lookForCachingDaten()
                    ' Clearing value skips the cache reset and goBack at the end. Because no
                    ' Return follows, the function ends with the Boolean default, False, even
                    ' after a successful save.
                    value = False
                Case tabRechenGrundLage.Name
                    Try
                        cmbBewertungsVerfahren.Focus()
                        Application.DoEvents()
                    Catch ex As Exception
                    End Try
                    If Not saveRG() Then
                        Return False
                    End If
                    If IsNumeric(txtPersonId.Text) Then
                        fillPnlPersonInterim(CLng(txtPersonId.Text))
                    End If
                    lookForCachingDaten()
                Case tabPageLizenz.Name
                Case tabPageKennwortEingabe.Name
                    saveKennwortEingabe()
                Case tabPageKennwortVerwaltung.Name
                    If Not saveKennwortVerwaltung() Then
                        Return False
                    End If
                Case tabOptionen.Name
                    Dim tabAlt As String
                    Dim ansichtAlt As String
                    Dim bezeichnerAlt As Color
                    Dim framesAlt As Color
                    Dim backAlt As Color
                    Dim grenzeAlt As Color
                    ' Captures the current tab, view and colours so the code below can tell what
                    ' saveOptionen changed.
                    tabAlt = tabLetztesAktivesName
                    ansichtAlt = My.Settings.Ansicht
                    bezeichnerAlt = My.Settings.FarbeBezeichner
                    framesAlt = My.Settings.FarbeGruppe
                    backAlt = My.Settings.FarbeHintergrund
                    grenzeAlt = My.Settings.FarbeGrenze
                    saveOptionen()
                    datenCache2 = Nothing
                    lblPersonZusatz1.Text = txtOptionenZusatz1.Text
                    lblPersonZusatz2.Text = txtOptionenZusatz2.Text
                    beschriftungMandant = txtOptBeschriftungMandant.Text
                    If beschriftungMandant = "" Then beschriftungMandant = "Mandant"
                    ' The view is rebuilt only when the setting actually changed. doNothing is
                    ' held True just for the duration of the rebuild.
                    If ansichtAlt <> My.Settings.Ansicht Then
                        doNothing = True
                        erstelleAnsicht()
                        doNothing = False
                    End If
                    Try
                        ' On SQL Server the colours are always reapplied. Otherwise they are
                        ' reapplied only if one of the four colour settings changed.
                        If (glob_SQLSERVER Or bezeichnerAlt <> My.Settings.FarbeBezeichner) _
                        Or framesAlt <> My.Settings.FarbeGruppe Or backAlt <> My.Settings.FarbeHintergrund _
                        Or grenzeAlt <> My.Settings.FarbeGrenze Then
                            setzeFarben(Me)
                        End If
                    Catch ex As Exception
                    End Try
                    ' Puts back the tab name captured before saveOptionen and the view rebuild.
                    tabLetztesAktivesName = tabAlt
                Case TabBenutzerVerwaltung.Name
                    If Not saveBVAccess() Then
                        Return False
                    End If
                    lookForCachingDaten()
                Case tabBeihilfe.Name
                    If saveBeihilfe() Then
                        lookForCachingDaten()
                        Return True
                    Else : Return False
                    End If
                ' This tab returns True right away, so the cache is not cleared and goBack is not
                ' called here. A failed save returns False.
                Case tabPrognose.Name
                    savePrognoseTabelle()
                    ' savePrognoseTabelle returns nothing, so the error flag it sets is the only
                    ' sign of failure.
                    If prognoseSpeichernFehler Then Return False
                    If mdsPersonen Is Nothing OrElse mdsPersonen.DataTable("mandant") Is Nothing Then
                        fillpnlPrognose()
                    Else
                        fillpnlPrognose()
                    End If
                    Return True
                Case tabStart.Name
                Case TabPageReports.Name
                    saveReportsVerw()
                Case tabRTMod.Name
                    If Not saveRTmod() Then
                        Return False
                    End If
                    ' goBack runs here and again in the shared block at the end, because value is
                    ' still True.
                    goBack()
                Case tabJubi.Name

                    If Not saveSystemJubi() Then Return False
                    value = True
                Case tabMassenänderungen.Name
                    ' Each list entry is split at the first colon, and the trimmed part before it
                    ' is used as the Mitglied key. For example, "1234 : Name" gives "1234". Single
                    ' quotes are doubled before the key goes into the SQL text.
                    For Each mand As String In lsbMassenMandanten.Items
                        Dim mId As String = mand.Split(":")(0).Trim
                        Dim mds As New clsMultiDS("SELECT Id FROM Mandant WHERE Mitglied='" & mId.Replace("'", "''") & "'", "Mandant", hpr5Conn)
                        ' Rows(0) expects a matching Mandant. If there is none, the exception goes
                        ' to the outer Catch. Mandants already updated earlier in the loop stay
                        ' saved.
                        mds.Add("SELECT * FROM Person WHERE Mid=" & mds.DataTable("Mandant").Rows(0).Item(0), "Person")
                        Dim tblP As DataTable = mds.DataTable("Person")
                        Dim iZ As Integer
                        For iZ = 0 To mds.DataTable("Person").Rows.Count - 1 Step 1
                            ' The Beihilfe flags are overwritten only when the enable box is
                            ' checked, so the two choices can be applied independently.
                            If chkMassenEnableBeihilfe.Checked Then
                                tblP.Rows(iZ).Item("BeihilfeVJN") = chkMassenBeihilfe.Checked
                                tblP.Rows(iZ).Item("BeihilfePJN") = chkMassenBeihilfePartner.Checked
                            End If
                            If chkMassenHinweis.Checked And txtMassenHinweis.Text <> "" Then
                                ' A non-empty remark gets the note appended on a new line. An
                                ' empty remark is replaced by the note.
                                If tblP.Rows(iZ).Item("Bemerkungen").ToString.Trim <> "" Then
                                    tblP.Rows(iZ).Item("Bemerkungen") = tblP.Rows(iZ).Item("Bemerkungen") & vbNewLine & txtMassenHinweis.Text
                                Else
                                    tblP.Rows(iZ).Item("Bemerkungen") = txtMassenHinweis.Text
                                End If
                            End If
                        Next
                        mds.Update("Person")
                    Next

                Case Else
                    Stop
            End Select
            If value Then
                datenCache2 = Nothing
                goBack()
                Return True
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.ScreenWait(False)
        End Try
    End Function
    ''' <summary>
    ''' Syncs the forecast grid with the prognose table in two passes. First it deletes database
    ''' rows that no longer appear in the grid, then it updates or adds rows for grid lines with a
    ''' valid date. It then stores the hint text as a system parameter.
    ''' </summary>
    Private Sub savePrognoseTabelle()
        prognoseSpeichernFehler = False
        Try
            ' Ending the edit and moving focus commits the cell being edited, so it appears in the
            ' grid values read below.
            dgrPrognose.EndEdit()
            txtHinweisPrognose.Focus()
            Application.DoEvents()
            Dim prRow As DataGridViewRow
            Dim datRow As DataRow
            Dim hitRow As Boolean
            Dim sSQL As String
            ' A SQLBestand value above -1 limits both loading and new rows to that partition.
            ' Otherwise the whole table is used.
            If sqlServer.SQLBestand > -1 Then
                sSQL = "Select * from prognose WHERE SQLBestand=" & sqlServer.SQLBestand & " order by gueltig,id"
            Else
                sSQL = "Select * from prognose order by gueltig,id"
            End If

            Dim mds As New clsMultiDS(sSQL, "Prognose", hpr5Conn)
            Dim dta As DataTable = mds.DataTable("Prognose")
            Dim view As DataView = dta.DefaultView
            Dim idLong As Long

            For Each datRow In dta.Rows
                hitRow = False
                If datRow.RowState <> DataRowState.Deleted Then
                    idLong = CLng(datRow.Item("id"))
                    ' Grid rows are scanned in order. Reaching a row whose gueltig cell is empty
                    ' deletes the record, while finding a row whose id matches ends the scan. For
                    ' example, grid id 17 keeps record 17.
                    For Each prRow In dgrPrognose.Rows
                        If prRow.Cells(cProgGueltig.Index).Value & "" = "" Then
                            datRow.Delete()
                        Else
                            If prRow.Cells(cPrognoseId.Index).Value & "" <> "" Then
                                If prRow.Cells(cPrognoseId.Index).Value & "" = idLong Then
                                    hitRow = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    ' A record that no grid row refers to is deleted. The state check avoids
                    ' deleting a row twice.
                    If Not hitRow AndAlso datRow.RowState <> DataRowState.Deleted Then datRow.Delete()
                End If
            Next
            For Each prRow In dgrPrognose.Rows
                datRow = Nothing
                ' Grid lines without a parseable date in gueltig are skipped entirely, including
                ' the empty new-row line.
                If IsDate(prRow.Cells(cProgGueltig.Index).Value & "") Then
                    ' A missing or non-numeric percentage is written back to the grid as "0"
                    ' before it is stored.
                    If Not IsNumeric(prRow.Cells(cProgProzent.Index).Value & "") Then
                        prRow.Cells(cProgProzent.Index).Value = "0"
                    End If
                    If IsNumeric(prRow.Cells(cPrognoseId.Index).Value & "") Then
                        ' The filtered view excludes rows deleted in the first pass, so only a
                        ' surviving record is updated. An unmatched id leads to a new row.
                        view.RowFilter = "id=" & prRow.Cells(cPrognoseId.Index).Value
                        If view.Count > 0 Then datRow = view.Item(0).Row
                    End If
                    If datRow Is Nothing Then
                        datRow = dta.NewRow
                        dta.Rows.Add(datRow)
                        If sqlServer.SQLBestand > -1 Then
                            datRow.Item("SQLBestand") = sqlServer.SQLBestand
                        End If
                    End If
                    datRow.Item("gueltig") = prRow.Cells(cProgGueltig.Index).Value
                    datRow.Item("wert") = prRow.Cells(cProgProzent.Index).Value
                    ' An unset checkbox cell is Nothing and is stored as False. The same rule
                    ' applies to the other flag columns below.
                    If prRow.Cells(cProgAbBerStichtag.Index).Value Is Nothing Then
                        datRow.Item("abStichtag") = CBool(False)
                    Else
                        datRow.Item("abStichtag") = prRow.Cells(cProgAbBerStichtag.Index).Value

                    End If

                    If prRow.Cells(cProgAktive.Index).Value Is Nothing Then
                        datRow.Item("aktive") = CBool(False)
                    Else
                        datRow.Item("aktive") = prRow.Cells(cProgAktive.Index).Value

                    End If
                    If prRow.Cells(cProgLe.Index).Value Is Nothing Then
                        datRow.Item("la") = CBool(False)
                    Else
                        datRow.Item("la") = prRow.Cells(cProgLe.Index).Value

                    End If
                    ' Stichtag is kept equal to gueltig only on databases that have that column.
                    If dta.Columns.Contains("Stichtag") Then datRow.Item("Stichtag") = datRow.Item("gueltig")
                    If glob_beih Then
                        If prRow.Cells(cProgBeihilfe.Index).Value Is Nothing Then
                            datRow.Item("beihilfe") = CBool(False)
                        Else
                            datRow.Item("beihilfe") = prRow.Cells(cProgBeihilfe.Index).Value

                        End If
                    End If
                End If
            Next
            ' Sends all deletions, changes and inserts in one update. A failure here also ends in
            ' the Catch block and sets the error flag.
            mds.Update("Prognose")
            setSysPar("PrognoseHinweis", txtHinweisPrognose.Text)


        Catch ex As Exception
            MsgBox("Fehler in Zeile 8949: " & ex.Message, MsgBoxStyle.Information + MsgBoxStyle.DefaultButton1, "HPR Pensionsrückstellung")
            prognoseSpeichernFehler = True
        End Try
    End Sub

#End Region

End Class

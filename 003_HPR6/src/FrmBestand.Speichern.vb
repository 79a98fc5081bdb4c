' Saves whatever tab of the main form is currently selected and then updates the screen to match,
' including the forecast table ("Prognose"), which this file writes back to the database itself.
' save() chooses a tab-specific routine by the selected tab's name; most of these routines are
' defined elsewhere in the class. It also refreshes caches, sorts lists, repaints colours or
' rebuilds the view where needed. savePrognoseTabelle reports failure only through the
' prognoseSpeichernFehler field, which save() checks right after calling it. A wait screen stays
' on for the whole save, and the Finally block always removes it.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Private WithEvents tabStart As System.Windows.Forms.TabPage
    Private WithEvents tabPageKennwortEingabe As System.Windows.Forms.TabPage
    Private WithEvents tabPageKennwortVerwaltung As System.Windows.Forms.TabPage
    Private WithEvents txtOptBeschriftungMandant As System.Windows.Forms.TextBox
    Private WithEvents txtOptionenZusatz2 As System.Windows.Forms.TextBox
    Private WithEvents txtOptionenZusatz1 As System.Windows.Forms.TextBox
    Private WithEvents tabJubi As System.Windows.Forms.TabPage
    Private WithEvents tabEinstellungen As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Set by savePrognoseTabelle when its save fails and read by save() right afterwards. It is
    ''' reset at the start of every call, so it only ever describes the most recent forecast save.
    ''' </summary>
    Private prognoseSpeichernFehler As Boolean

    ''' <summary>
    ''' Returns True only after a successful save. A tab-specific failure returns False. An
    ''' exception is shown in a message box and the function then ends with the default False. So
    ''' does the electronic-file tab, which sets returnValue to False and never reaches an explicit
    ''' Return.
    ''' </summary>
    Friend Function save() As Boolean

        Dim target As String
        Dim returnValue As Boolean = True
        ' Paired with the Finally block below, so the wait screen is removed on every path,
        ' including the early Returns.
        ScreenWait(True, "")

        Try
            Select Case tabControl1.SelectedTab.Name
                Case tabMandant.Name
                    ' The master-data, person, allowance and forecast tabs return directly. They
                    ' skip the datenCache2 reset and goBack at the end of the method.
                    If saveMandant() = False Then
                        Return False
                    End If
                    lookForCachingDaten()
                    lstMandanten.Sort()
                    Return True
                Case tabPerson.Name
                    Try
                        ' Moving focus and processing pending messages commits edits still in
                        ' progress in the grid before savePerson reads the values. Any error here
                        ' is ignored so the save still runs.
                        txtPersonName.Focus()
                        grdKuerzungsFaktor.EndEdit()
                        System.Windows.Forms.Application.DoEvents()
                    Catch ex As Exception

                    End Try

                    If savePerson() = False Then Return False

                    lookForCachingDaten()
                    lstPersonen.Sort()
                    Return True
                Case TabPageEAP.Name
                    If saveEakteParams() = False Then Return False

                    lookForCachingDaten()
                    saveSysPar()
                Case TabPageEAkte.Name
                    If Eakte.saveEakte(txtElAkteDatum.Text) = False Then Return False
                    lookForCachingDaten()
                    ' Keeps the shared tail from running, so after saving the electronic file the
                    ' cache is kept and goBack is not called.
                    returnValue = False
                Case tabRechenGrundLage.Name
                    Try
                        cmbBewertungsVerfahren.Focus()
                        System.Windows.Forms.Application.DoEvents()
                    Catch ex As Exception

                    End Try

                    If saveRG() = False Then Return False

                    If txtPersonMID.Text <> "" Then
                        Dim cc As New cache
                        ' CLng throws on a non-numeric ID. The outer Catch then shows the message
                        ' and the method returns False.
                        strBewertung.Text = "Verfahren: " & cc.getAktVorlageMandant(CLng(txtPersonMID.Text))
                    End If

                    If IsNumeric(txtPersonId.Text) Then
                        fillPnlPersonInterim(CLng(txtPersonId.Text))
                    End If
                    lookForCachingDaten()
                Case tabPageLizenz.Name
                Case tabPageKennwortEingabe.Name
                    saveKennwortEingabe()
                Case tabPageKennwortVerwaltung.Name
                    If saveKennwortVerwaltung() = False Then Return False
                Case tabOptionen.Name
                    ' Remembered here and written back at the end of this case, so the last active
                    ' tab name is kept whatever the calls in between do to it.
                    target = tabLetztesAktivesName

                    ' Snapshot of the view and colour settings, compared after saveOptionen to
                    ' find out what actually changed.
                    Dim sANsichtOld As String = My.Settings.Ansicht
                    Dim ccolorBezeichnerOld As System.Drawing.Color = My.Settings.FarbeBezeichner
                    Dim ccolorGruppeOld As System.Drawing.Color = My.Settings.FarbeGruppe
                    Dim ccolorHintergrundOld As System.Drawing.Color = My.Settings.FarbeHintergrund
                    Dim ccolorHervorhebungOld As System.Drawing.Color = My.Settings.FarbeHevorhebung
                    saveOptionen()
                    datenCache2 = Nothing
                    lblPersonZusatz1.Text = txtOptionenZusatz1.Text
                    lblPersonZusatz2.Text = txtOptionenZusatz2.Text
                    beschriftungMandant = txtOptBeschriftungMandant.Text
                    ' An empty label falls back to the default caption "Mandant".
                    If beschriftungMandant = "" Then beschriftungMandant = "Mandant"

                    If sANsichtOld <> My.Settings.Ansicht Then
                        ' doNothing is raised while the view is rebuilt, and cleared again
                        ' afterwards.
                        doNothing = True
                        erstelleAnsicht()
                        doNothing = False
                    End If
                    Try
                        ' Colours are reapplied whenever glob_SQLSERVER is set, or when the label,
                        ' group or background colour changed.
                        If (glob_SQLSERVER Or ccolorBezeichnerOld <> My.Settings.FarbeBezeichner) Or ccolorGruppeOld <> My.Settings.FarbeGruppe Or ccolorHintergrundOld <> My.Settings.FarbeHintergrund Then
                            PrAllg.setzeFarben(Me)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If ccolorHervorhebungOld <> My.Settings.FarbeHevorhebung Then
                            ' The highlight colour only affects the result grids. They are
                            ' refilled only if the person tab was the last active one.
                            If target = tabPerson.Name Then
                                fill_grdErgebnis()
                                If glob_liquiditaet Then
                                    fill_grdLiquiditaet()
                                End If
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                    tabLetztesAktivesName = target
                Case tabEinstellungen.Name
                    saveEinstellungen()
                Case TabBenutzerVerwaltung.Name
                    If saveBVAccess() = False Then Return False
                    lookForCachingDaten()
                Case tabBeihilfe.Name
                    If saveBeihilfe() = False Then Return False
                    lookForCachingDaten()
                    Return True
                Case tabPrognose.Name
                    savePrognoseTabelle()
                    If prognoseSpeichernFehler Then Return False

                    ' Both branches refill the forecast panel from the saved data.
                    If mdsPersonen Is Nothing OrElse mdsPersonen.DataTable("mandant") Is Nothing Then
                        fillpnlPrognose()
                    Else
                        fillpnlPrognose()
                    End If

                    Return True
                Case tabStart.Name
                    ' no save action needed for start page
                Case TabPageReports.Name

                    ReportViewer.saveSettingsFromGridView(grdReports)

                Case tabRTMod.Name

                    If saveRTmod() = False Then Return False
                    goBack()
                Case tabJubi.Name
                    If saveSystemJubi() = False Then Return False
                    returnValue = True
                Case Else
                    ' An unknown tab pauses an attached debugger. Execution then falls through to
                    ' the shared tail with returnValue still True.
                    Debugger.Break()
            End Select

            ' Shared tail for tabs that did not return early: it clears the data cache and calls
            ' goBack. The RT tab has already called goBack once above.
            If returnValue Then
                datenCache2 = Nothing
                goBack()
                Return True
            End If


        Catch EX As Exception
            MsgBox(EX.Message)
        Finally
            ScreenWait(False, "")
        End Try


    End Function

    ''' <summary>
    ''' Brings the prognose table in line with the grid in two passes. The first pass deletes
    ''' database rows; the second inserts or updates rows from the grid. A single ds.Update at the
    ''' end writes everything.
    ''' </summary>
    Private Sub savePrognoseTabelle()
        prognoseSpeichernFehler = False
        Try
            Dim ds As clsMultiDS

            ' Ends the grid edit and moves focus away so the last typed value is in the cells
            ' before they are read.
            dgrPrognose.EndEdit()

            txtHinweisPrognose.Focus()
            System.Windows.Forms.Application.DoEvents()

            Dim row As DataGridViewRow
            Dim dataRow As DataRow
            Dim dataTable As DataTable
            Dim dv As DataView
            Dim checkId As Boolean
            Dim HprId As Long
            Dim sql As String
            ' With SQLBestand above -1, only that portfolio's rows are loaded. New rows are
            ' stamped with the same value below, so they belong to the same filtered set.
            If SQLBestand > -1 Then
                sql = "Select * from prognose WHERE SQLBestand=" & SQLBestand & " order by gueltig,id"
            Else
                sql = "Select * from prognose order by gueltig,id"
            End If
            ds = New clsMultiDS(sql, "Prognose", hpr5Conn, False, Nothing, False)
            dataTable = ds.DataTable("Prognose")
            dv = dataTable.DefaultView
            'Zuerst zu löschende Zeilen ermitteln
            For Each dataRow In dataTable.Rows
                checkId = False

                If dataRow.RowState <> DataRowState.Deleted Then
                    HprId = CLng(dataRow("id"))
                    ' A database row is kept only if a grid row with its id in the first cell
                    ' comes before any grid row whose third cell is empty. Reaching such an empty
                    ' row first deletes it at once; finding no match deletes it after the scan.
                    For Each row In dgrPrognose.Rows
                        If row.Cells(2).Value & "" = "" Then
                            'Zeile löschen
                            dataRow.Delete()
                            Exit For
                        ElseIf row.Cells(0).Value & "" <> "" AndAlso row.Cells(0).Value & "" = HprId Then
                            checkId = True
                            Exit For
                        End If
                    Next
                    If Not checkId AndAlso dataRow.RowState <> DataRowState.Deleted Then dataRow.Delete()
                End If
            Next
            'Jetzt Zeilen aus der Gridview einfügen oder aktualisieren
            For Each row In dgrPrognose.Rows
                dataRow = Nothing
                ' A trailing asterisk on the validity value is stripped, along with the spaces
                ' around it, before the date test. This change is also written back into the grid
                ' cell.
                If (row.Cells(cProgGueltig.Name).Value & "").ToString.Trim.EndsWith("*") Then
                    row.Cells(cProgGueltig.Name).Value = row.Cells(cProgGueltig.Name).Value.ToString.Trim.Replace("*", "").Trim
                End If
                ' Grid rows without a valid date are neither inserted nor updated.
                If IsDate(row.Cells(cProgGueltig.Name).Value & "") Then
                    ' A missing or non-numeric percentage is saved as "0".
                    If Not IsNumeric(row.Cells(cProgProzent.Name).Value & "") Then
                        row.Cells(cProgProzent.Name).Value = "0"
                    End If
                    If IsNumeric(row.Cells(cPrognoseId.Name).Value & "") Then
                        ' The row filter is replaced on every pass, so dv only ever shows the row
                        ' matching the current grid id.
                        dv.RowFilter = "id=" & row.Cells(cPrognoseId.Name).Value
                        If dv.Count > 0 Then dataRow = dv.Item(0).Row
                    End If
                    ' Grid rows with no id, or with an id not found in the table, become new rows.
                    If dataRow Is Nothing Then
                        dataRow = dataTable.NewRow
                        dataTable.Rows.Add(dataRow)
                        If SQLBestand > -1 Then dataRow("SQLBestand") = SQLBestand
                    End If
                    'Inhalt wird am Ende nur aktuallisiert
                    dataRow("gueltig") = row.Cells(cProgGueltig.Name).Value
                    dataRow("wert") = row.Cells(cProgProzent.Name).Value
                    ' Empty checkbox cells are stored as False. The same rule applies to the next
                    ' two flags.
                    If row.Cells(cProgAbBerStichtag.Name).Value Is Nothing Then
                        dataRow("abStichtag") = False
                    Else
                        dataRow("abStichtag") = row.Cells(cProgAbBerStichtag.Name).Value
                    End If
                    If row.Cells(cProgAktive.Name).Value Is Nothing Then
                        dataRow("aktive") = False
                    Else
                        dataRow("aktive") = row.Cells(cProgAktive.Name).Value
                    End If
                    If row.Cells(cProgLe.Name).Value Is Nothing Then
                        dataRow("la") = False
                    Else
                        dataRow("la") = row.Cells(cProgLe.Name).Value
                    End If
                    If dataTable.Columns.Contains("Stichtag") Then
                        ' Where the table has a Stichtag column, it mirrors the validity value.
                        dataRow("Stichtag") = dataRow("gueltig")
                    End If

                    If glob_beih Then
                        If row.Cells(cProgBeihilfe.Name).Value Is Nothing Then
                            dataRow("beihilfe") = False
                        Else
                            dataRow("beihilfe") = row.Cells(cProgBeihilfe.Name).Value
                        End If
                    End If

                    ' Without the global glob_beamt flag, every row is saved with the type
                    ' "Dynamik", whatever the grid shows.
                    If Not glob_beamt Then
                        dataRow("versorgungsart") = "Dynamik"
                    Else
                        dataRow("versorgungsart") = "" & row.Cells(cProgVersorgungsart.Name).Value
                    End If

                    ' An empty type cell defaults to "%".
                    If row.Cells(cProgArt.Name).Value Is Nothing Then
                        dataRow("art") = "%"
                    Else
                        dataRow("art") = row.Cells(cProgArt.Name).Value
                    End If

                End If
            Next
            ' Writes the deletions, inserts and updates in one call. The hint text is stored only
            ' if this succeeds.
            ds.Update("Prognose")
            setSysPar("PrognoseHinweis", txtHinweisPrognose.Text)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 8949: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            ' Signals the failure to save(), which then returns False.
            prognoseSpeichernFehler = True
            Exit Sub
        End Try
    End Sub

End Class

' The partial form class declares a set of WithEvents control fields and handles activation,
' deactivation and file drag-and-drop. Deactivate sets a flag that Activated consumes. On the next
' activation, if planungsDingsStarted is also set, Activated looks up the planning mandant in
' hpr5Conn and makes sure it is listed in lstMandanten, reloading the list once if needed. It then
' calls showMandant when the person id is non-numeric or that person no longer exists. DragEnter
' and DragDrop both filter on the first dropped file's extension; DragDrop then validates the file
' with isHPR6ValidDB before recording it and switching databases with changeDb.
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared
Imports HPR6.CustomFieldControl
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Windows.Forms
Imports System.Runtime.InteropServices
Imports DynamicDotNetTWAIN

Partial Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The controls are declared WithEvents so that handlers in the class can bind to their events
    ''' through Handles clauses.
    ''' </summary>
    Private WithEvents Label170 As System.Windows.Forms.Label
    Private WithEvents txtVDWNach1 As System.Windows.Forms.TextBox
    Private WithEvents Label118 As System.Windows.Forms.Label
    Private WithEvents Label179 As System.Windows.Forms.Label
    Private WithEvents Label178 As System.Windows.Forms.Label
    Private WithEvents txtTWFolgejahr As System.Windows.Forms.TextBox
    Private WithEvents Label177 As System.Windows.Forms.Label
    Private WithEvents txtTWUbergang As System.Windows.Forms.TextBox
    Private WithEvents Label165 As System.Windows.Forms.Label
    Private WithEvents txtUbergangsJahr As System.Windows.Forms.TextBox
    Private WithEvents Label142 As System.Windows.Forms.Label
    Private WithEvents txtRechengrundlagen As System.Windows.Forms.Label
    Private WithEvents lblErgebnisDatum As System.Windows.Forms.Label
    Private WithEvents lblStatus As System.Windows.Forms.Label
    Private WithEvents lblFehlertext As System.Windows.Forms.Label
    Private WithEvents grdErgebnis As System.Windows.Forms.DataGridView
    Private WithEvents chkPrognoseZumStichtag As System.Windows.Forms.CheckBox
    Private WithEvents lblAendDatum As System.Windows.Forms.Label
    Private WithEvents txtPersonMID As System.Windows.Forms.TextBox
    Private WithEvents lblPersonMID As System.Windows.Forms.Label
    Private WithEvents lblPersonId As System.Windows.Forms.Label
    Private WithEvents cmdZusageEntw As System.Windows.Forms.Button
    Private WithEvents chkRGAmtszeitBeachten As System.Windows.Forms.CheckBox
    Private WithEvents optDominanzAnrechnung As System.Windows.Forms.RadioButton
    Private WithEvents chkRG45Dienstjahre As System.Windows.Forms.CheckBox
    Private WithEvents chkRentenEinIR As System.Windows.Forms.CheckBox
    Private WithEvents optDominanzEintritt As System.Windows.Forms.RadioButton
    Private WithEvents cmbRGBundesLand As System.Windows.Forms.ComboBox
    Private WithEvents berech_hblproz As System.Windows.Forms.TextBox
    Private WithEvents txtRgEndalterFWB As System.Windows.Forms.TextBox
    Private WithEvents cmbBesTabelle As System.Windows.Forms.ComboBox
    Private WithEvents chkMindestversorgung As System.Windows.Forms.CheckBox
    Private WithEvents Berech_MaxAnrRente_EUR As System.Windows.Forms.TextBox
    Private WithEvents Berech_AnrSV As System.Windows.Forms.TextBox
    Private WithEvents cmbErmittlungGRV As System.Windows.Forms.ComboBox
    Private WithEvents cmbRgFluktESTG As System.Windows.Forms.ComboBox
    Private WithEvents chkRGFlukJubi As System.Windows.Forms.CheckBox
    Private WithEvents chkRGFlukBeih As System.Windows.Forms.CheckBox
    Private WithEvents cmbFluktuation As System.Windows.Forms.ComboBox
    Private WithEvents Label121 As System.Windows.Forms.Label
    Private WithEvents txtRgFlukWahrscheinlichkeit As System.Windows.Forms.TextBox
    Private WithEvents txtRgFLukEndAlter As System.Windows.Forms.TextBox
    Private WithEvents lblGeschlecht As System.Windows.Forms.Label
    Private WithEvents Panel1 As System.Windows.Forms.Panel

    Private Sub FrmBestand_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim rs As DataTable
        Dim blnFound As Boolean = False
        Dim lvItmLoop As ListViewItem = Nothing
        Dim sid As clsMultiDS
        ' A runtime error in any statement below is swallowed and execution continues with the
        ' following statement, so no error from the refresh reaches the user.
        On Error Resume Next


        ' Runs only after the form has been deactivated at least once. The flag is reset
        ' here, so the refresh runs once per deactivation.
        If planungsDingsStarted And frmDeactiveated Then
            frmDeactiveated = False

            If hpr5Conn Is Nothing Then
                Exit Sub
            End If
            Dim sstmt As String
            ' A non-negative SQLBestand adds a numeric flag test and a bestand filter; for
            ' example, SQLBestand = 3 gives "...isPlanungsMandant=1 AND SQLBESTAND=3". Otherwise
            ' the flag is compared with the literal true and no bestand filter is added.
            If sqlServer.SQLBestand > -1 Then
                sstmt = "Select mitglied from mandant where isPlanungsMandant=1 AND SQLBESTAND=" & sqlServer.SQLBestand
            Else
                sstmt = "Select mitglied from mandant where isPlanungsMandant=true"
            End If

            sid = New clsMultiDS(sstmt, "mandant", hpr5Conn, debugMode)
            If sid Is Nothing Then
                Exit Sub
            End If

            ' Only the first returned row is used below, so if several mandants are flagged as
            ' planning mandants, the first one in result order wins.
            rs = sid.DataTable("mandant")
            If rs.Rows.Count = 0 Then
                Exit Sub
            End If

            ' Matches the item by its displayed text against the mitglied value; after Exit For,
            ' lvItmLoop still holds the matching item.
            For Each lvItmLoop In lstMandanten.Items
                If lvItmLoop.Text = rs.Rows(0)("mitglied") Then
                    blnFound = True
                    Exit For
                End If
            Next
            ' If the planning mandant is missing, the list view is refilled once and searched
            ' again; if it is still missing, blnFound stays False and nothing is selected later.
            If Not blnFound Then
                frmBestandFunc.mandantenFillLstVw()
                For Each lvItmLoop In lstMandanten.Items
                    If lvItmLoop.Text = rs.Rows(0)("mitglied") Then
                        blnFound = True
                        Exit For
                    End If
                Next
            End If
            ' An empty or non-numeric person id skips the lookup and goes straight to showMandant.
            If IsNumeric(txtPersonId.Text) Then
                ' The person query is added to the same clsMultiDS and read back as table
                ' "person"; a returned row means the shown person still exists, so the current
                ' display is kept.
                sid.Add("select id from person where id=" & txtPersonId.Text, "person", False, Nothing, debugMode)
                rs = sid.DataTable("person")
                If rs.Rows.Count = 0 Then
                    If blnFound Then
                        ' Selects the planning mandant found above before showMandant runs, so the
                        ' mandant view refreshes for that entry.
                        lvItmLoop.Selected = True
                    End If
                    showMandant()
                End If
            Else
                showMandant()
            End If
        End If
    End Sub
    Private Sub FrmBestand_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Arms the refresh in FrmBestand_Activated for the next time the form becomes active.
        frmDeactiveated = True
    End Sub

    Private Sub FrmBestand_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim retRes As Collection
        Dim filenames() As String

        ' Only the first dropped file is used; any further files in the same drop are ignored.
        filenames = e.Data.GetData(DataFormats.FileDrop)
        Dim sDatei As String = filenames(0)
        Try
            If isRemote Then
                'RDS CLient
            Else
                ' The extension is lowercased, so ".MDB" is accepted as well; any other extension
                ' ends the drop without a message.
                Select Case LCase(IO.Path.GetExtension(sDatei))
                    Case ".mdb", ".hpr", ".accdb"
                    Case Else
                        Exit Sub
                End Select
                If IO.File.Exists(sDatei) Then
                    retRes = isHPR6ValidDB(sDatei)
                    ' Codes 1, 2 and 5 show a message and stop. Code 0 falls through to open the
                    ' file, and so does any code not listed here.
                    Select Case CShort(retRes("ret"))
                        Case 0
                        Case 1
                            MsgBox("Die Datei '" & sDatei & "' ist eine HPR 4 Datenbank! Sie kann nur mit HPR Version 4 geöffnet werden." & vbNewLine & _
                               "Benutzen Sie ggf. das Menü 'Bestand->Import/Export->Daten aus HPR4 importieren' um die Daten zu übernehmen.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                            Exit Sub
                        Case 2
                            MsgBox("Die Datei '" & sDatei & "' ist KEINE HPR Datenbank!" & vbNewLine & vbNewLine & _
                            retRes("message"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                            Exit Sub
                        Case 5
                            MsgBox("Die Datei '" & sDatei & "' ist eine HPR 5 Datenbank! Sie kann nur mit HPR Version 5 geöffnet werden." & vbNewLine & _
                               "Benutzen Sie ggf. das Menü 'Bestand->Import/Export->Daten aus HPR4 importieren' um die Daten zu übernehmen.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                            Exit Sub
                    End Select
                    ' The file is added to the recent list before changeDb switches to it.
                    recentlist.addRecentList(DATA_MDB, sDatei)
                    changeDb(sDatei)
                End If
            End If
        Catch ex As Exception
            ' An exception from the validation, the recent list or the database switch is shown to
            ' the user in a message box instead of propagating.
            MsgBox("Fehler in Zeile 110: " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Try

    End Sub
    Private Sub FrmBestand_DragEnter(ByVal sender As Object, ByVal e As _
    System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Applies the same extension test as the drop handler to the first file, so the cursor
            ' already shows a rejection for unsupported files.
            Select Case LCase(IO.Path.GetExtension(e.Data.GetData(DataFormats.FileDrop)(0)))
                Case ".mdb", ".hpr", ".accdb"
                    ' Move is the effect that lets the drop proceed; None makes Windows Forms
                    ' refuse the drop, so DragDrop is not raised.
                    e.Effect = DragDropEffects.Move
                Case Else
                    e.Effect = DragDropEffects.None
            End Select
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
End Class

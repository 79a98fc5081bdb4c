' Fills the info list view with persons for a chosen level and starts the calculation from the
' toolbar. fillPnlInfo reads the persons either from the database (the whole stock, or the
' currently selected clients) or from the rows of lstPersonen. It passes each person to
' addInfoListItem and sorts the list once at the end. It shares form state with the calculation:
' both paths reset letzteBerechnetePerson to 0, and the database branches close hpr5Conn when they
' finish.
Option Strict Off
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports DynamicDotNetTWAIN
Imports HPRSecurity.HPRSecurity
Imports System.Security.Cryptography

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The level chooses the source: "Bestand" and "Mandant" query the database, "Person" uses the
    ''' selected rows of lstPersonen and "lstviewPersonen" uses all of its rows. Any other value
    ''' leaves the list empty but still builds the grid and sets the cursor.
    ''' </summary>
    Private Sub fillPnlInfo(ByVal ebene As String)

        'UPGRADE_WARNING: Konstante vbHourglass wird in neue Konstante aufgelöst: WindowsFormsEinstellungen.Cursor Eigenschaft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4CFB2D55-637A-479B-8873-BB3F9BF1F2A8"'
        lstInfo.Items.Clear()
        ' Lets the cleared list repaint before the possibly slow read begins.
        System.Windows.Forms.Application.DoEvents()
        infoEbene = ebene
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try

            ' The sorter is removed so items can be added without re-sorting on each add; sorting
            ' happens once, after the Select Case.
            frmBestandFunc.createGrdInfo(lstInfo)
            lstInfo.ListViewItemSorter = Nothing

            btnInfoFortsetzen.Enabled = False
            If glob_standard Then
                btnInfoOk.Enabled = False
            End If
            ' A freshly filled list starts with no person marked as computed.
            letzteBerechnetePerson = 0
            Select Case ebene
                Case "Bestand"
                    Try
                        show_msg("Daten werden gelesen.", Nothing, False, MsgBoxStyle.Exclamation)
                        System.Windows.Forms.Application.DoEvents()
                        Dim s As String
                        ' Only a negative SQLBestand drops the stock filter; with SQLBestand = 3
                        ' the subquery reads "SELECT id FROM Mandant WHERE SQLBestand=3 and
                        ' archiviert=0".
                        If SQLBestand > -1 Then
                            s = "SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & " and archiviert=0"
                        Else
                            s = "SELECT id FROM Mandant WHERE archiviert=0"
                        End If
                        ' Ordering by len(persnr) before PersNr keeps digit-only numbers in
                        ' numeric order, e.g. "9" comes before "10" because the shorter string
                        ' sorts first.
                        Dim ssql As String = "Select id,MID,Name,Status,PersNr from Person WHERE mid in(" & s & ") order by mid,len(persnr),PersNr"
                        Dim nDS As clsMultiDS = New clsMultiDS(ssql, "Person", hpr5Conn, False, Nothing, False)


                        Dim dtblPerson As System.Data.DataTable = nDS.DataTable("Person")
                        Dim rowPerson As DataRow

                        lstInfo.View = View.Details
                        For Each rowPerson In dtblPerson.Rows
                            ' The UI is pumped only once, when exactly 10 items exist, so the
                            ' first rows show early without slowing the rest of the loop.
                            If lstInfo.Items.Count = 10 Then
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            ' Rows without a client id are skipped; appending "" turns DBNull text
                            ' fields into empty strings.
                            If rowPerson.Item("MID") IsNot System.DBNull.Value Then
                                addInfoListItem(CLng(rowPerson.Item("MID")), rowPerson.Item("PersNr") & "", rowPerson.Item("Name") & "", rowPerson.Item("Status") & "", CStr(rowPerson.Item("id")), Nothing)
                            End If

                        Next
                        show_msg("", Nothing, False, MsgBoxStyle.Exclamation)

                    Catch ex As Exception
                        ' The error is shown and the method continues, so the list keeps whatever
                        ' rows were added before the failure.
                        MsgBox("Fehler in Zeile 13789-1: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Finally
                        ' Runs on success and on failure, so the connection is not left open after
                        ' the read.
                        If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
                    End Try
                Case "Mandant"
                    Try
                        show_msg("Daten werden gelesen", Nothing, False, MsgBoxStyle.Exclamation)
                        System.Windows.Forms.Application.DoEvents()
                        ' The client ids from getSelektierteMAndanten are placed directly into the
                        ' IN clause.
                        Dim s As String = getSelektierteMAndanten()
                        Dim ssql As String = "select PersNr,Name,Status,Id,mid from Person where MID in (" & s & ") order by mid,len(persnr),PersNr"


                        Dim nDS As clsMultiDS = New clsMultiDS(ssql, "Person", hpr5Conn, False, Nothing, True)

                        Dim dtblPerson As System.Data.DataTable = nDS.DataTable("Person")
                        Dim rowPerson As DataRow

                        lstInfo.View = View.Details
                        For Each rowPerson In dtblPerson.Rows
                            If rowPerson.Item("MID") IsNot System.DBNull.Value Then
                                addInfoListItem(CLng(rowPerson.Item("MID")), rowPerson.Item("PersNr") & "", rowPerson.Item("Name") & "", rowPerson.Item("Status") & "", CStr(rowPerson.Item("id")), Nothing)
                            End If

                        Next
                        show_msg("", Nothing, False, MsgBoxStyle.Exclamation)
                    Catch ex As Exception
                        MsgBox("Fehler in Zeile 13789-2: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Finally
                        If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
                    End Try

                Case "Person"
                    Dim selP As ListViewItem

                    For Each selP In lstPersonen.SelectedItems
                        ' For rows taken from lstPersonen, -1 is passed instead of a client id,
                        ' together with colPID2MID. The database branches pass the real MID and
                        ' Nothing. The row Tag supplies the person id.
                        addInfoListItem(-1, selP.SubItems(0).Text, selP.SubItems("Name").Text, selP.SubItems("Status").Text & "", CStr(selP.Tag), colPID2MID)
                    Next
                Case "lstviewPersonen"
                    Dim LI As ListViewItem
                    Dim s As String, pnr As String, status As String


                    For Each LI In lstPersonen.Items
                        ' Looking up a subitem by key returns Nothing when that column is missing,
                        ' so each field falls back to an empty string.
                        If LI.SubItems("Status") Is Nothing Then
                            status = ""
                        Else
                            status = LI.SubItems("Status").Text & ""
                        End If
                        If LI.SubItems("Name") Is Nothing Then
                            s = ""
                        Else
                            s = LI.SubItems("Name").Text & ""
                        End If
                        If LI.SubItems(0) Is Nothing Then
                            pnr = ""
                        Else
                            pnr = LI.SubItems(0).Text & ""
                        End If
                        addInfoListItem(-1, pnr, s, status, CStr(LI.Tag), colPID2MID)
                    Next
            End Select

            ' Column 0 holds the personnel number; sorting is ascending over the complete list.
            lstInfo.ListViewItemSorter = New ListViewComparer(0, SortOrder.Ascending, lstInfo, "Person")
            lstInfo.Sort()

        Catch ex As Exception
            MsgBox("Fehler in Zeile 13830: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
        'UPGRADE_WARNING: Konstante vbDefault wird in neue Konstante aufgelöst: WindowsFormsEinstellungen.Cursor Eigenschaft. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4CFB2D55-637A-479B-8873-BB3F9BF1F2A8"'
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub



    Private Sub toolBerechnen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles toolBerechnen.Click
        ' The counter is reset before berechnen runs, so a new calculation does not carry over the
        ' last computed person. Errors from berechnen are shown in a message box instead of
        ' propagating.
        letzteBerechnetePerson = 0
        Try
            berechnen()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13210: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

        End Try


    End Sub



End Class

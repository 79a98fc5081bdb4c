Imports System.Windows.Forms

Public Class frmRentenDynamisierung
    ''' <summary>
    ''' Percentage read from the text box when Start is clicked; doChanges uses it as the increase
    ''' rate.
    ''' </summary>
    Dim wert As Double
    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        wert = CDbl(txtDynamik.Text)
        ' busy toggles controls, so this call and the one in Finally disable them during the run
        ' and restore them afterwards, even when doChanges throws.
        busy()
        Try
            doChanges()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.ToString)
        Finally
            busy()
        End Try
        
    End Sub
    Private Sub txtDynamik_TextChanged(sender As Object, e As EventArgs) Handles txtDynamik.TextChanged
        Try
            ' Local copy used only to validate: Start is enabled just for a parsable value above
            ' zero.
            Dim wert As Double = CDbl(txtDynamik.Text)
            If wert > 0.0 Then
                cmdStart.Enabled = True
            Else
                cmdStart.Enabled = False
            End If
        Catch ex As Exception
            cmdStart.Enabled = False
        End Try
    End Sub
    Private Sub busy()
        ' Toggles rather than sets, so calls must come in pairs.
        cmdStart.Enabled = Not cmdStart.Enabled
        txtDynamik.Enabled = Not txtDynamik.Enabled
        Application.DoEvents()
    End Sub
    Private Sub doChanges()
        Dim Personen As New clsMultiDS("SELECT * FROM Person Where Versorgungsart='Beamtenversorgung' AND (Personengruppe='Versorgungsempfänger' OR Personengruppe='Invalide' OR Personengruppe='Witwe(r)' OR Personengruppe='Waise' OR Personengruppe='Waise (lebensl. Zahlung)')", "Person", hpr5Conn, False, Nothing, False)
        pbProgress.Minimum = 0
        pbProgress.Value = 0
        ' One progress step per selected person.
        pbProgress.Maximum = Personen.DataTable("Person").Rows.Count
        Application.DoEvents()
        Dim dtblPersons As DataTable = Personen.DataTable("Person")
        For Each drwPerson As DataRow In dtblPersons.Rows
            Dim sGruppe As String = CStr(drwPerson.Item("Personengruppe"))
            ' Loads the dynamisation rows of the current person into a PersDyn table.
            Personen.Add("SELECT * FROM PersDyn WHERE PersId=" & drwPerson.Item("ID"), "PersDyn", False, Nothing, False)
            Dim sField As String = ""
            ' The person group decides which value column is raised.
            Select Case sGruppe
                Case "Invalide" : sField = "IrWert"
                Case "Witwe(r)" : sField = "HrWert"
                Case "Waise", "Waise (lebensl. Zahlung)" : sField = "HrWert"
                Case "Rentner(in)", "Versorgungsempfänger" : sField = "ArWert"
            End Select
            If Personen.DataTable("PersDyn").Rows.Count > 0 Then
                Dim drPersDyn As DataRow = Personen.DataTable("PersDyn").Rows(0)
                ' Only the first PersDyn row is scaled, e.g. wert 2.5 turns 1000 into 1000 × 1.025
                ' = 1025.
                drPersDyn(sField) = (1.0 + wert / 100.0) * drPersDyn(sField)
                drwPerson.Item("Status") = "Geändert"
                Personen.Update("PersDyn")
            End If
            ' PersDyn is dropped after each person, so each loop pass loads and updates it anew.
            Personen.DeleteTable("PersDyn")
            pbProgress.Value += 1
            Application.DoEvents()
        Next
        ' Person rows marked as changed are saved once after the loop.
        Personen.Update("Person")
        Application.DoEvents()
    End Sub
End Class

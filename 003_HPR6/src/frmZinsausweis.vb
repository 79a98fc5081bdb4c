''' <summary>
''' Computes an interest expense from a provision value, a benefits sum and an interest rate. The
''' relevant amount is the provision minus half the benefits, and the expense is that amount times
''' the rate divided by 100. Entries and results are saved through setSysPar when the form closes
''' and reloaded through getSysPar on load, so the last calculation reappears.
''' </summary>
Friend Class frmZinsausweis

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The old result is cleared first, so a failed check never leaves a stale interest
            ' value showing.
            txtZinsaufwand.Text = ""
            ' Inputs are checked in order; the first non-numeric field gets focus and the
            ' calculation stops.
            If Not IsNumeric(txtRueckstellung.Text) Then
                MsgBox("Rückstellungswert fehlt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                txtRueckstellung.Focus()
                Exit Sub
            End If
            If Not IsNumeric(txtZins.Text) Then
                MsgBox("Zinsfuß fehlt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                txtZins.Focus()
                Exit Sub
            End If

            If Not IsNumeric(txtLeistungen.Text) Then
                MsgBox("Summe Leistungen fehlt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                txtLeistungen.Focus()
                Exit Sub
            End If

            txtMassgeblich.Text = runden(CDbl(txtRueckstellung.Text) - (CDbl(txtLeistungen.Text) / 2), 2)
            ' This reads back the rounded amount just written. For example, provision 10000 and
            ' benefits 2000 give 9000; at rate 6 that yields 540.
            txtZinsaufwand.Text = runden((CDbl(txtMassgeblich.Text) * CDbl(txtZins.Text)) / 100, 2)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmZinsausweis_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' These keys match the ones read in frmZinsausweis_Load, so renaming one breaks the
        ' reload.
        setSysPar("ZARueckWert", txtRueckstellung.Text)
        setSysPar("ZAZins", txtZins.Text)
        setSysPar("ZALeistung", txtLeistungen.Text)
        setSysPar("ZAErgebnis", txtZinsaufwand.Text)
        setSysPar("ZAMassgeblich", txtMassgeblich.Text)
    End Sub

    Private Sub frmZinsausweis_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        txtRueckstellung.Text = getSysPar("ZARueckWert", "")
        txtZins.Text = getSysPar("ZAZins", "")
        txtLeistungen.Text = getSysPar("ZALeistung", "")
        txtZinsaufwand.Text = getSysPar("ZAErgebnis", "")
        txtMassgeblich.Text = getSysPar("ZAMassgeblich", "")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub

    Private Sub ATZDecimalKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLeistungen.KeyPress, txtZins.KeyPress, txtRueckstellung.KeyPress, txtMassgeblich.KeyPress
        ' ChrW(22), ChrW(3) and ChrW(24) are Ctrl+V, Ctrl+C and Ctrl+X.
        If ("1234567890,." & ControlChars.Back & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then e.Handled = True
        ' Only one comma is accepted per field; a second comma keystroke is discarded.
        If e.KeyChar = "," Then If DirectCast(sender, TextBox).Text.IndexOf(",") > -1 Then e.Handled = True
    End Sub


End Class

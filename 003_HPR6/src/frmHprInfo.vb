' Shows an about-style dialog with the licence holder, the licensed components, the licence notice
' for the actuarial tables, the subscription status and a grid of component versions. The Load
' handler sets each label from global flags and settings, then splits the licensed-component list
' into the two text boxes. fillGridVersionen reads lblVersion.Text, so Load must set that label
' before calling it. Clicking the form or the cancel button closes the dialog.
Option Explicit On

Imports HPR6.General

#Disable Warning BC42105 ' Funktion stellt nicht für alle Codepfade einen Wert bereit
#Disable Warning BC42105 ' Funktion stellt nicht für alle Codepfade einen Wert bereit
#Disable Warning BC42105 ' Funktion stellt nicht für alle Codepfade einen Wert bereit
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class FrmHprInfo

	Private Sub FrmHprInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Click

		Me.Close()

	End Sub
	Private Sub FrmHprInfo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

		Try

			' Each enabled table adds ", name", so Substring(1) later removes only the leading
			' comma; e.g. the 1998 and 2018 G flags give ", 1998, 2018 G", shown as " 1998, 2018
			' G".
			Dim overtext As String = ""

			Dim lizenzierteKomponenten() As String
			If globRT98Tafel Then
				overtext = ", 1998"
			End If

			If globRT2005G Then overtext &= ", 2005 G"

			If globRT2018G Then overtext &= ", 2018 G"

			' Splitting on vbCr alone leaves the vbLf of each CRLF at the start of the next entry;
			' fillGridKomponents strips it from the name part.
			lizenzierteKomponenten = PrAllg.lizenzierteKomponenten.Split(vbCr)
			fillGridKomponents(lizenzierteKomponenten)
			ApplicationTitle.Text = "HPR Pensionsrückstellung"

			lblLizdaten.Text = getLicenceText()

			' The demo notice wins over any table flag, and the revision text appears only when no
			' table flag is set.
			If isDemoLizenz Then
				lblcopyrightHeubeck.Text = "Die DEMO Version verwendet eine Richttafel die aus Zufallswerten besteht." & vbCrLf &
				 "Damit erzeugte Ergebnisse weichen daher von echten Ergebnissen ab und sind nicht verwertbar!"
				lblcopyrightHeubeck.ForeColor = System.Drawing.Color.Red
			ElseIf overtext.Length > 0 Then
				lblcopyrightHeubeck.Text = "Diese Software verwendet die (c) RICHTTAFELN " & overtext.Substring(1) & vbCrLf & "von Klaus Heubeck - Lizenz Heubeck-Richttafeln-GmbH, Köln"
				lblcopyrightHeubeck.ForeColor = System.Drawing.Color.Black
			ElseIf glob_Revision Then
				lblcopyrightHeubeck.Text = "Revision"
			Else
				lblcopyrightHeubeck.Text = "Es wurde keine Lizenz für die Verwendung der Richttafeln von Klaus Heubeck gefunden!"
				lblcopyrightHeubeck.ForeColor = System.Drawing.Color.Red
			End If

			lblVersion.Text = PrAllg.getRelease()
			Dim input As String = ""

			' Both flags give the combined text; with neither set, the label is cleared to an
			' empty string.
			If glob_BerechnungsAutomatisierung And glob_ErfassungsClient Then

				input = "Berechnungsautomatisierung und Erfassungsclient"

			ElseIf glob_BerechnungsAutomatisierung Then

				input = "Berechnungsautomatisierung"

			ElseIf glob_ErfassungsClient Then

				input = "Erfassungsclient"

			End If

			lblBerechnungOderErfassung.Text = input

			fillGridVersionen()
			btnAbbrechen.Focus()

			Refresh() ' neu zeichnen
		Catch ex As Exception
			MsgBox("Fehler in Zeile 63: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
		End Try
	End Sub

	Private Sub FrmHprInfo_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
		' The system-info button follows the cancel button's visibility, read once the form is
		' shown.
		cmdSystemInfo.Visible = btnAbbrechen.Visible
	End Sub

	''' <summary>
	''' Rows are appended, so every call adds four more rows. The first row shows the release string
	''' that Load already put into lblVersion. Disabling the grid and clearing any default selection
	''' makes it display-only.
	''' </summary>
	Private Sub fillGridVersionen()

		Dim count As Integer = gridVersionen.Rows.Add()
		gridVersionen.Rows.Item(count).Cells.Item(0).Value = "HPR"
		gridVersionen.Rows.Item(count).Cells.Item(1).Value = lblVersion.Text

		count = gridVersionen.Rows.Add()
		gridVersionen.Rows.Item(count).Cells.Item(0).Value = "Beamtenrecht"
		gridVersionen.Rows.Item(count).Cells.Item(1).Value = "1.0.9"

		count = gridVersionen.Rows.Add()
		gridVersionen.Rows.Item(count).Cells.Item(0).Value = "Rechenkern"
		gridVersionen.Rows.Item(count).Cells.Item(1).Value = "1.0.4"

		count = gridVersionen.Rows.Add()
		gridVersionen.Rows.Item(count).Cells.Item(0).Value = "RT 2018 G"
		gridVersionen.Rows.Item(count).Cells.Item(1).Value = heub2018G.hprhnVersion

		gridVersionen.Enabled = False

		If gridVersionen.SelectedRows.Count > 0 Then
			gridVersionen.SelectedRows(0).Selected = False
		End If

	End Sub

	''' <summary>
	''' An entry with a colon is split into name and version, and text after a second colon is
	''' dropped; e.g. LF + "Modul:1.2" gives name "Modul" and version "1.2". Entries without a colon
	''' are skipped, and a failure on one entry does not stop the loop.
	''' </summary>
	Private Sub fillGridKomponents(ByVal s() As String)
		Dim splitted() As String
		Dim names As String = ""
		Dim vers As String = ""
		For x As Integer = 0 To s.Length - 1
			Try
				If s(x).IndexOf(":") > -1 Then
					splitted = s(x).Split(":"c)
					names += splitted(0).Replace(vbLf, "") + vbCrLf
					vers += splitted(1) + vbCrLf
				End If
			Catch ex As Exception

			End Try
		Next

		Try
			' Each matching check overwrites lblAbos, so the last match wins: a missing federal
			' subscription beats everything, then a missing state one, then the federal end date
			' over the state end date.
			If (glob_beamt) Then
				Dim aboBund = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Bund, licenceString)
				Dim aboLand = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Land, licenceString)

				If (aboLand IsNot Nothing AndAlso aboLand.Ende <> Nothing) Then
					lblAbos.Text = "Bezug Abonnement Landesbesoldung beendet am " & aboLand.Ende
				End If
				If (aboBund IsNot Nothing AndAlso aboBund.Ende <> Nothing) Then
					lblAbos.Text = "Bezug Abonnement Bundesbesoldung beendet am " & aboBund.Ende & vbCrLf
				End If

				If aboLand Is Nothing Then
					lblAbos.Text = "Kein Landes-Abonnement vorhanden!"
				End If
				If aboBund Is Nothing Then
					lblAbos.Text = "Kein Bundes-Abonnement vorhanden!"
				End If

			End If
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try

		' These are set after the subscription block, so an error shown there still leaves the
		' text boxes filled.
		txtLK1.Text = names
		txtLK2.Text = vers
	End Sub
	Private Function getLicenceText() As String
		' If reading a setting fails, execution continues with the next statement instead of
		' raising.
		On Error Resume Next
		Dim returnstring As String
		Dim nameRegegistratedUser As String = HPRSettings.registrierterBenutzerName & ""
		Dim sFirma As String = HPRSettings.firma
		' Appending "" turns Nothing into an empty string, so the length check also catches a
		' missing licence.
		Dim sNummer As String = licenceString & ""
		If (sNummer.Length = 0) Then
			sNummer = "Noch nicht lizenziert"
		End If
		' When the registered user name is blank, the text leaves out the company and flags the
		' user as not correctly licensed.
		If nameRegegistratedUser.Trim = "" Then
			returnstring = "Benutzer nicht korrekt lizenziert" + vbCrLf + vbCrLf + "Lizenznummer:    " + sNummer
			Return returnstring
		End If
		returnstring = nameRegegistratedUser + vbCrLf + sFirma + vbCrLf + "Lizenznummer:     " + sNummer
		Return returnstring
	End Function
	Private Function show_lizenzinfo() As Boolean
		Dim licenceString As String
		' The label comes from the customer code first, then the demo flag, and the licence count
		' is appended.
		If PrConst.customer = "HEUB" Then
			licenceString = "Belegexemplar"
		ElseIf GlobalVars.isDemoLizenz Then
			licenceString = "Demolizenz"
		Else
			licenceString = "zeitlich unbegrenzte Lizenz"
		End If
		Return licenceString & " " & GlobalVars.noOfLicences & " Benutzer"
	End Function

	Private Sub btnAbbrechen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAbbrechen.Click
		Me.Close()
	End Sub

	Private Sub FrmHprInfo_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
		' Taking focus back on LostFocus keeps the dialog focused while it is open.
		Me.Focus()
	End Sub
	Private Sub cmdSystemInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSystemInfo.Click
		' Using disposes the system-info dialog after it closes, even if ShowDialog throws.
		Using systemIn As New frmSystemInfo
			Try
				systemIn.ShowDialog()
			Catch ex As Exception
				MsgBox("Fehler in Zeile 165: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
			End Try
		End Using
	End Sub

#Enable Warning BC42105 ' Funktion stellt nicht für alle Codepfade einen Wert bereit
End Class
#Enable Warning BC42105 ' Funktion stellt nicht für alle Codepfade einen Wert bereit

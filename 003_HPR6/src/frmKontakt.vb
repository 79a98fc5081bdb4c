' Collects support request data and sends it by mail or saves it to a text file. init stores the
' person data set and fills the subject list. The fetch button writes a text dump into
' txtDatenAktPerson: the calculation settings, then the person's table data. Sending first tries
' to open a prefilled message through a late-bound COM mail object. If that fails, saveEmail
' writes the request to a file and a mailto link is opened. The data set set by init is read by
' the fetch handler and released on closing; without it, only the settings block is produced.
Imports System.IO
Imports System.Text

Friend Class frmKontakt
  ''' <summary>
  ''' Holds the current person's tables; set by init, read by the fetch handler and set to Nothing
  ''' when the form closes.
  ''' </summary>
  Dim mdsPersonen As clsMultiDS
  ''' <summary>
  ''' Fixed subject texts for cmbBetreff; the chosen text becomes part of the mail subject and the
  ''' first line of a saved request.
  ''' </summary>
  Private betreff() As String = {"Fachliche Frage (Support Ticket erforderlich)",
                                 "Technisches Problem",
                                 "Verbesserungsvorschlag",
                                 "Frage zur Produktpalette",
                                 "Bitte informieren Sie mich über Neuerungen"}

  Friend Sub init(ByVal mds As clsMultiDS)

    Me.mdsPersonen = mds
    ' Filling only an empty combo keeps a repeated init on the same instance from adding the five
    ' entries twice.
    If Me.cmbBetreff.Items.Count = 0 Then
      For i As Integer = 0 To Me.betreff.Length - 1
        Me.cmbBetreff.Items.Add(Me.betreff(i))
      Next
    End If
    Me.BackColor = My.Settings.FarbeGruppe
    ' Without a database connection the fetch button is disabled, since the building-block query
    ' in the fetch handler runs on that connection.
    If GlobalVars.hpr5Conn Is Nothing Then
      Me.cmdWerteHolen.Enabled = False
    End If
  End Sub

  Private Sub btnWerteHolen_Click(sender As Object, e As EventArgs) Handles cmdWerteHolen.Click
    Dim aktID As Long
    Dim dt As DataTable
    Dim dr As DataRow

    Dim sb As New StringBuilder
    ' The current template name is passed to setBewertungsverfahren before any getSettetRG read
    ' and is also written as the Bewertungsverfahren line.
    Dim bvt As String = getAktVorlage()
    setBewertungsverfahren(bvt)

    Dim aktBestand As String = ""

    ' A failing statement is skipped and the next one runs, so a missing table or column gives a
    ' partial dump instead of an exception, and the method still reaches the lines that re-enable
    ' Panel1.
    On Error Resume Next
    Me.Panel1.Enabled = False
    sb.Append("Rechengrundlagen;" & vbCrLf)
    sb.Append("Bewertungsverfahren = " & bvt & ";" & vbCrLf)
    ' Every settings line has the form "key = value;" plus CRLF; getSettetRG receives the settings
    ' key and a default, here BilMon with default "12".
    sb.Append("bilMon = " & getSettetRG("BilMon", "12") & ";" & vbCrLf)
    sb.Append("domi_anr = " & getSettetRG("DomiAnr", "True") & ";" & vbCrLf)
    sb.Append("Stichtag = " & getSettetRG("Stichtag", PrConst.defStichtag.ToString) & ";" & vbCrLf)
    sb.Append("RenteAb = " & getSettetRG("RenteAb", "65") & ";" & vbCrLf)
    sb.Append("RenteAbFWB = " & getSettetRG("RenteAbFWB", "G".ToString) & ";" & vbCrLf)
    sb.Append("WaisenEndAlter = " & getSettetRG("WaisenEndAlter", "27") & ";" & vbCrLf)
    sb.Append("RechnungsZins V = " & getSettetRG("RechnungsZinsVers", "6") & ";" & vbCrLf)
    ' Each optional block (ATZ, Beihilfe, Jubiläum, Beamte) is written only when its global flag
    ' is True.
    If GlobalVars.glob_atz = True Then
      sb.Append("RechnungsZins ATZ= " & getSettetRG("RechnungsZinsATZ", "5,5") & ";" & vbCrLf)
      sb.Append("ATZVariante = " & getSettetRG("ATZVariante", "") & ";" & vbCrLf)
    End If
    If GlobalVars.glob_beih = True Then
      sb.Append("Beih-Tarif = " & getSettetRG("Beih-Tarif", "Beispieltarif") & ";" & vbCrLf)
      sb.Append("RechnungsZins Beih= " & getSettetRG("RechnungsZinsBH", "5,5") & ";" & vbCrLf)
    End If

    sb.Append("FBegGrundlage = " & getSettetRG("FBegGrundlage", "EStG") & ";" & vbCrLf)
    sb.Append("RDynZeitpunkt = " & getSettetRG("RDynZeitpunkt", "gleichmäßig") & ";" & vbCrLf)
    sb.Append("AnspGewErstJ = " & getSettetRG("AnspGewErstJ", "anteilig") & ";" & vbCrLf)
    sb.Append("AltersGenauigkeit = " & getSettetRG("AltersGenauigkeit", "vt") & ";" & vbCrLf)
    sb.Append("AnzZahlungen = " & getSettetRG("AnzZahlungen", "13") & ";" & vbCrLf)
    sb.Append("ErmittlungGRV = " & getSettetRG("ErmittlungGRV", "") & ";" & vbCrLf)
    sb.Append("ratierlich = " & getSettetRG("ratierlich", "") & ";" & vbCrLf)
    If GlobalVars.glob_Jubilaeum = True Then
      sb.Append("VarianteJubi = " & getSettetRG("VarianteJubi", "") & ";" & vbCrLf)
      sb.Append("RechnungsZins Jubiläum= " & getSettetRG("RechnungsZinsJubi", "6") & ";" & vbCrLf)
    End If
    If GlobalVars.glob_beamt = True Then
      sb.Append("BundesLand = " & getSettetRG("BundesLand", PrConst.bundesLand(0)) & ";" & vbCrLf)
      sb.Append("AnrSVProzent = " & getSettetRG("AnrSVProzent", "100") & ";" & vbCrLf)
      sb.Append("SVAnrechEUR = " & getSettetRG("SVAnrechEUR", "9999") & ";" & vbCrLf)
      sb.Append("HrWert = " & getSettetRG("HrWert", "60") & ";" & vbCrLf)
    End If
    sb.Append("JubiRatierlich = " & getSettetRG("JubiRatierlich", "True") & ";" & vbCrLf)
    sb.Append("Rententrend = " & getSettetRG("Rententrend", "0") & ";" & vbCrLf)
    sb.Append("Gehaltstrend = " & getSettetRG("Gehaltstrend", "0") & ";" & vbCrLf)
    sb.Append("ghTrendJubi = " & getSettetRG("ghTrendJubi", "False") & ";" & vbCrLf)
    sb.Append("ghTrendATZ = " & getSettetRG("ghTrendATZ", "False") & ";" & vbCrLf)
    sb.Append("ghTrendBeih = " & getSettetRG("ghTrendBeih", "False") & ";" & vbCrLf)
    sb.Append("bilmogRatierlich = " & getSettetRG("bilmogRatierlich", "False") & ";" & vbCrLf)
    sb.Append("degressivesmntel = " & getSettetRG("degressivesmntel", "False") & ";" & vbCrLf)
    sb.Append("mntelVerfahren = " & getSettetRG("mntelVerfahren", "") & ";" & vbCrLf)
    sb.Append("mntelBeih = " & getSettetRG("mntelBeih", "False") & ";" & vbCrLf)
    sb.Append("Mindestversorgung = " & getSettetRG("MindestVersbeachten", "True") & ";" & vbCrLf)
    sb.Append("Fluktuation = " & getSettetRG("FluktuationVariante", "Keine") & ";" & vbCrLf)
    sb.Append("FluktuationAlter = " & getSettetRG("flEndAlter", "Keine") & ";" & vbCrLf)
    sb.Append("FluktuationWert = " & getSettetRG("flWert", "Keine") & ";" & vbCrLf)
    sb.Append("FluktuationPension = " & getSettetRG("flukPension", "True") & ";" & vbCrLf)
    sb.Append("FluktuationBeihilfe = " & getSettetRG("flukBeih", "True") & ";" & vbCrLf)
    sb.Append("FluktuationJubi = " & getSettetRG("flukJubi", "True") & ";" & vbCrLf)
    sb.Append("Altersverschiebung = " & getSettetRG("altersVerschiebung", "0") & ";" & vbCrLf)

    sb.Append(vbCrLf)
    ' Without a person data set only the settings block is shown; Panel1 is re-enabled here
    ' because this exit skips the end of the method.
    If Me.mdsPersonen Is Nothing Then
      Me.txtDatenAktPerson.Text = sb.ToString
      Me.Panel1.Enabled = True
      Exit Sub
    End If

    ' Only the first Mandant row is used; the columns named in the empty Case branches are left
    ' out, and every other column becomes "Mandant <column> = <value>;".
    dt = Me.mdsPersonen.get_DataTable("Mandant")
    If dt IsNot Nothing Then
      If dt.Rows.Count > 0 Then
        dr = dt.Rows(0)
        sb.Append("Personendaten;" & vbCrLf)
        For i As Integer = 0 To dr.ItemArray.Length - 1
          Select Case dt.Columns(i).ColumnName.ToLower
            Case "id"
            Case "mandantname"
            Case "mitglied"
            Case "mandantplz"
            Case "mandantstrasse"
            Case "mandantort"
            Case "orgeinheit"
            Case Else
              sb.Append("Mandant " & dt.Columns(i).ColumnName & " = " & dr.ItemArray(i) & ";" & vbCrLf)
          End Select
        Next
      End If
    End If

    dt = Me.mdsPersonen.get_DataTable("Person")
    If dt IsNot Nothing Then
      If dt.Rows.Count > 0 Then
        dr = dt.Rows(0)
        ' aktID feeds the building-block query and aktBestand decides below whether vector rows
        ' are written; appending "" turns a DBNull group into an empty string. If the Person table
        ' has no row, aktID stays 0.
        aktID = dr("id")
        aktBestand = dr("personengruppe") & ""
        sb.Append("Personendaten;" & vbCrLf)
        For i As Integer = 0 To dr.ItemArray.Length - 1
          Select Case dt.Columns(i).ColumnName.ToLower
            Case "id"
            Case "persnr"
            Case "mid"
            Case "name"
            Case "zusatzinfo2"
            Case "zusatzinfo1"
            Case Else
              sb.Append(dt.Columns(i).ColumnName & " = " & dr.ItemArray(i) & ";" & vbCrLf)
          End Select
        Next
      End If
    End If

    ' All building-block rows for aktID come from a fresh query. Each row gets a numbered header
    ' starting at 1, followed by "BST<column> = <value>;" lines; two rows give Bausteine1 and
    ' Bausteine2.
    If TORLALINVersion Then
      Dim mdsBst As New clsMultiDS("select * from bausteineTORLALIN where persid=" & aktID, "BausteineTORLALIN", GlobalVars.hpr5Conn, False, Nothing, False)
      dt = mdsBst.get_DataTable("BausteineTORLALIN")
      If dt IsNot Nothing Then
        Dim anz As Integer = 1
        For Each dr In dt.Rows
          sb.Append("Bausteine" & anz & ";" & vbCrLf)
          For i As Integer = 0 To dr.ItemArray.Length - 1
            Select Case dt.Columns(i).ColumnName.ToLower
              Case "id"
              Case Else
                sb.Append("BST" & dt.Columns(i).ColumnName & " = " & dr.ItemArray(i) & ";" & vbCrLf)
            End Select
          Next
          anz += 1
        Next
      End If
    End If

    ' PersDyn columns follow the Person lines directly, with no header of their own.
    dt = Me.mdsPersonen.get_DataTable("PersDyn")
    If dt IsNot Nothing Then
      If dt.Rows.Count > 0 Then
        dr = dt.Rows(0)

        For i As Integer = 0 To dr.ItemArray.Length - 1
          Select Case dt.Columns(i).ColumnName.ToLower
            Case "id"
            Case "persnr"
            Case "mid"
            Case "persid"
            Case Else
              sb.Append(dt.Columns(i).ColumnName & " = " & dr.ItemArray(i) & ";" & vbCrLf)
          End Select
        Next
      End If
    End If
    ' Vector rows are written only for the three listed person groups; any other or empty group
    ' skips them. Each row is one line with fields separated by two spaces, and deleted rows are
    ' left out.
    Select Case aktBestand
      Case "Aktive(r)", "ehem. Aktive(r)", "Freistellungsjahr"
        dt = Me.mdsPersonen.get_DataTable("PersVek")
        If dt IsNot Nothing Then
          If dt.Rows.Count > 0 Then
            sb.Append("Vektordaten;" & vbCrLf)
            For Each dr In dt.Rows
              If dr.RowState <> DataRowState.Deleted Then
                For i As Integer = 0 To dr.ItemArray.Length - 1
                  Select Case dt.Columns(i).ColumnName.ToLower
                    Case "id"
                    Case "persid"
                    Case "mid"
                    Case Else
                      sb.Append(dt.Columns(i).ColumnName & " = " & dr.ItemArray(i) & "  ")
                  End Select
                Next
                sb.Append(vbCrLf)
              End If
            Next
          End If
        End If
    End Select
    ' Part-time rows are written for every person group, one line per row with fields separated by
    ' three spaces.
    dt = Me.mdsPersonen.get_DataTable("PersTZ")
    If dt IsNot Nothing Then
      If dt.Rows.Count > 0 Then
        sb.Append("Teilzeit;" & vbCrLf)
        For Each dr In dt.Rows
          ' Reading the fields of a row in Deleted state throws, so such rows must be skipped
          ' before ItemArray is touched.
          If dr.RowState = DataRowState.Deleted Then Continue For
          For i As Integer = 0 To dr.ItemArray.Length - 1
            Select Case dt.Columns(i).ColumnName.ToLower
              Case "id"
              Case "persid"
              Case "mid"
              Case Else
                sb.Append(dt.Columns(i).ColumnName & " = " & dr.ItemArray(i) & "   ")
            End Select
          Next
          sb.Append(vbCrLf)
        Next
      End If
    End If

    Me.txtDatenAktPerson.Text = sb.ToString
    Me.Panel1.Enabled = True
  End Sub
  Private Sub frmKontakt_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    Me.mdsPersonen = Nothing
  End Sub

  Private Sub frmKontakt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    setzeFarben(Me)
    Me.lblVersion.Text = getRelease()
    ' The database release is read only when a connection exists; otherwise lblVersionDB keeps its
    ' designer text.
    If GlobalVars.hpr5Conn IsNot Nothing Then Me.lblVersionDB.Text = getSysPar("Release", "")
    initHelp(Me.HelpProvider1)
    Me.lblLizenz.Text = General.licenceString
    changeCHMPath(Me.HelpProvider1)
  End Sub

  ''' <summary>
  ''' The body joins name, version, description and dump, with CRLF turned into vertical tabs. If
  ''' the COM path succeeds, the form closes. Otherwise the request is saved through saveEmail and a
  ''' mailto link carrying only recipient and subject is opened, so the user must attach the saved
  ''' file by hand.
  ''' </summary>
  Private Sub btnEmailSenden_Click(sender As Object, e As EventArgs)
    Dim mailTo As String = "support@vendor.example"
    Dim subject As String = lblLizenz.Text & " " & Me.cmbBetreff.Text
    Dim body As StringBuilder
    Dim mailTxt As String
    Dim AnhangDatei As String

    body = New StringBuilder
    Try
      body.Append("Name = " & Me.txtNameKunde.Text & vbVerticalTab)
      body.Append("Version = " & Me.lblVersion.Text & vbVerticalTab)
      body.Append(Me.txtBeschreibung.Text.Replace(vbCrLf, vbVerticalTab))
      body.Append(Me.txtDatenAktPerson.Text.Replace(vbCrLf, vbVerticalTab))
      ' Double quotes and ampersands are replaced by spaces before the text is set as the message
      ' body.
      If Not sendOutlook(mailTo, subject, body.ToString.Replace(Chr(34), " ").ToString.Replace("&", " ").ToString.Replace("&", " ")) Then
        AnhangDatei = saveEmail()
        mailTxt = "mailto:" & mailTo & "?subject=" & subject
        If AnhangDatei = "" Then
          MsgBox("Es wurde keine E-Mail erstellt! Bitte speichern Sie die Anfrage und fügen Sie die Datei in die E-Mail ein.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Else
          MsgBox("Es wird eine E-Mail erstellt! Bitte fügen Sie noch die Datei '" & AnhangDatei & "' in die E-Mail ein.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End If
        ' The mailto link is opened even when no file was saved, but the form is closed here only
        ' when a path came back.
        System.Diagnostics.Process.Start(mailTxt)
        If AnhangDatei <> "" Then
          Me.Close()
        End If
      Else
        Me.Close()
      End If
    Catch ex As Exception
      MsgBox("Fehler beim Erstellen einer E-Mail: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
    End Try
  End Sub

  ''' <summary>
  ''' Creates the mail application by ProgID through late binding and makes a new item of type 0. It
  ''' sets the body, shows the item, then fills in subject and recipient. True means the item was
  ''' shown; False means the object was missing or any step threw, which sends the caller to its
  ''' fallback.
  ''' </summary>
  Private Function sendOutlook(ByVal mailTo As String, ByVal subject As String, ByVal body As String) As Boolean
    Dim outLookApp As Object = Nothing
    Dim mailItem As Object

    Try
            outLookApp = CreateObject("Outlook.Application")
            If outLookApp Is Nothing Then Return False
            mailItem = outLookApp.CreateItem(0)
            mailItem.HTMLBody = body
            mailItem.display()
            mailItem.Subject = subject
            mailItem.To = mailTo
            mailItem = Nothing
            outLookApp = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
  End Function

  ''' <summary>
  ''' Asks for a .txt path and writes subject, name, program and database version, operating system,
  ''' description and dump. It returns the path, or an empty string when the dialog is cancelled or
  ''' writing fails. On success it also closes the form.
  ''' </summary>
  Private Function saveEmail() As String

    Dim fdialog As New SaveFileDialog
    Dim mailTo As String = "support@vendor.example"
    Dim subject As String = lblLizenz.Text & " " & Me.cmbBetreff.Text
    Dim body As StringBuilder
    body = New StringBuilder
		Try
			fdialog.DefaultExt = "txt"
			fdialog.Title = "Speichern einer Supportanfrage"
			fdialog.Filter = " (*.txt)|*.txt"
			fdialog.OverwritePrompt = True
			fdialog.ShowDialog()
      ' A cancelled dialog leaves FileName empty, which callers treat as nothing saved.
      If fdialog.FileName = "" Then
        Return ""
      End If

      body.Append(subject & vbCrLf & vbCrLf)
      body.Append("Name = " & Me.txtNameKunde.Text & vbCrLf)
      body.Append("Version = " & Me.lblVersion.Text & "  " & Me.lblVersionDB.Text & vbCrLf)
      body.Append("OS = " & General.getOS() & vbCrLf & vbCrLf)
      body.Append(Me.txtBeschreibung.Text & vbCrLf & vbCrLf)
      ' Vertical tabs are stripped so the dump keeps its original CRLF line structure in the file.
      body.Append(Me.txtDatenAktPerson.Text.Replace(vbVerticalTab, "") & vbCrLf & vbCrLf)

			' The writer below opens in append mode, so an existing file is deleted first; without
			' this, the new request would be added after the old content.
			If Dir(fdialog.FileName) <> "" Then
				Kill(fdialog.FileName)
			End If
			' The file is written in the system's default encoding rather than UTF-8.
			Using objStreamWriter As StreamWriter = New StreamWriter(fdialog.FileName, True, System.Text.Encoding.Default)
				objStreamWriter.WriteLine(body.ToString)
				objStreamWriter.Close()
			End Using
			Me.Close()
		Catch ex As Exception
			MsgBox("Fehler beim Erstellen der Supportanfrage: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
			Return ""
		End Try
		Return fdialog.FileName

	End Function

  ''' <summary>
  ''' Saves the request through saveEmail and ignores the returned path.
  ''' </summary>
  Private Sub btnEmailSpeichern_Click(sender As Object, e As EventArgs)
    saveEmail()
  End Sub

End Class

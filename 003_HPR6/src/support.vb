' Imports a support text file into the database. One chosen .txt file is split into name=value
' fields. Those fields set parameters under a template, can fill the first Mandant row, create one
' new Person with its linked PersDyn row, and can add bausteineTORLALIN rows for that person.
' speichereWerte runs the whole import on one cleaned field array, using getSupportLine for each
' named setting. It calls insertBausteineTORLALIN last, because that step needs the new person's
' id.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO
Imports System.Text

Module support

  ''' <summary>
  ''' Returns the value of the first field whose start matches suchWort, ignoring case, and which
  ''' contains "=". Only the text between the first and second "=" is used, with ";" removed and
  ''' trimmed. It returns "" when nothing matches. Because this is a prefix match, line order
  ''' decides: "Fluktuation" also matches a field such as "FluktuationAlter=5" if that field comes
  ''' first.
  ''' </summary>
  Friend Function getSupportLine(ByVal suchWort As String, ByVal supportFIleContent() As String) As String
    For i = 0 To supportFIleContent.Length - 1
      If supportFIleContent(i).ToLower.StartsWith(suchWort.ToLower) And supportFIleContent(i).IndexOf("=") > -1 Then
        Return supportFIleContent(i).Split("=")(1).Replace(";", "").Trim
      End If
    Next
    Return ""
  End Function

  ''' <summary>
  ''' Returns False if the dialog is cancelled, the file is empty, or it has fewer than 5 fields.
  ''' Otherwise it returns True after Person and PersDyn are saved, even if the Bausteine step later
  ''' shows an error.
  ''' </summary>
  Friend Function speichereWerte(mdsPersonen As clsMultiDS, ByVal mid As Long) As Boolean
    Dim ofDlg As New OpenFileDialog
    Dim content As String
    Dim rowMand As DataRow
    Dim rowPers As DataRow
    Dim rowPersDyn As DataRow
    Dim dtPersonen As DataTable
    Dim dtPersDyn As DataTable
    Dim dtMand As DataTable
    Dim zeile As String

    ' Die Text-Datei spielen wir in die Mdb-Datei hinein!
    Dim felder() As String

    ' This is read again after setAktVorlage below changes it, so the parameters are stored under
    ' the template set by this import.
    Dim aktVorlage As String = HPRSettings.getAktVorlage
    ofDlg.Filter = " (*.txt)|*.txt"
    ofDlg.CheckFileExists = True
    ofDlg.Multiselect = False
    ofDlg.Title = "Suche HPR Supportfile"
    Dim erg As DialogResult = ofDlg.ShowDialog
    If erg = Windows.Forms.DialogResult.Cancel Then
      Return False
    End If

    ' nun den Inhalt der Datei auslesen und in die mdb-Datei schreiben
    Using sr As New StreamReader(ofDlg.FileName, Encoding.Default)
      ' Checks for an empty file before reading, so an empty file gets its own message rather than
      ' the field-count error.
      If sr.EndOfStream Then
        show_msg("Die Datei ist leer!", Nothing, True, MsgBoxStyle.Exclamation)
        Return False
      End If
      content = sr.ReadToEnd
      ' Semicolons and carriage returns both end a field. For example, "a=1;b=2" + CRLF + "c=3"
      ' becomes "a=1", "b=2", and LF + "c=3".
      felder = content.Replace(";", vbCr).Split(vbCr)

      ' A file that splits into fewer than five fields is rejected before anything is written.
      If felder.Length < 5 Then
        MsgBox("Datei nicht in Ordnung")
        Return False
      End If

      For i = 0 To felder.Length - 1

        ' Removes the LF left over from CRLF line ends, plus any tabs. Without this, a field such
        ' as LF + "c=3" would not match StartsWith, or the prefix lookups, or a column name.
        felder(i) = felder(i).Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "").Trim
      Next

      zeile = getSupportLine("Bewertungsverfahren", felder)
      ' Template and parameters are written only when the file names a Bewertungsverfahren. Any
      ' key missing from the file is passed on as "".
      If zeile <> "" Then
        HPRSettings.setAktVorlage(zeile)
        aktVorlage = HPRSettings.getAktVorlage
        setSysParAusSupport("BilMon", getSupportLine("bilMon", felder), aktVorlage)
        setSysParAusSupport("DomiAnr", getSupportLine("domi_anr", felder), aktVorlage)
        setSysParAusSupport("Stichtag", getSupportLine("Stichtag", felder), aktVorlage)
        setSysParAusSupport("RenteAb", getSupportLine("RenteAb", felder), aktVorlage)
        setSysParAusSupport("RenteAbFWB", getSupportLine("RenteAbFWB", felder), aktVorlage)
        setSysParAusSupport("WaisenEndAlter", getSupportLine("WaisenEndAlter", felder), aktVorlage)
        ' The lookup keys in the file can differ from the stored names. Here, a field starting
        ' "RechnungsZins V" is stored as RechnungsZinsVers.
        setSysParAusSupport("RechnungsZinsVers", getSupportLine("RechnungsZins V", felder), aktVorlage)
        setSysParAusSupport("RechnungsZinsATZ", getSupportLine("RechnungsZins ATZ", felder), aktVorlage)
        setSysParAusSupport("RechnungsZinsBH", getSupportLine("RechnungsZins Beih", felder), aktVorlage)
        setSysParAusSupport("RechnungsZinsJubi", getSupportLine("RechnungsZins Jubiläum", felder), aktVorlage)
        setSysParAusSupport("FBegGrundlage", getSupportLine("FBegGrundlage", felder), aktVorlage)
        setSysParAusSupport("RDynZeitpunkt", getSupportLine("RDynZeitpunkt", felder), aktVorlage)
        setSysParAusSupport("AnspGewErstJ", getSupportLine("AnspGewErstJ", felder), aktVorlage)
        setSysParAusSupport("AltersGenauigkeit", getSupportLine("AltersGenauigkeit", felder), aktVorlage)
        setSysParAusSupport("AnzZahlungen", getSupportLine("AnzZahlungen", felder), aktVorlage)
        setSysParAusSupport("BundesLand", getSupportLine("BundesLand", felder), aktVorlage)
        setSysParAusSupport("AnrSVProzent", getSupportLine("AnrSVProzent", felder), aktVorlage)
        setSysParAusSupport("SVAnrechEUR", getSupportLine("SVAnrechEUR", felder), aktVorlage)
        setSysParAusSupport("HrWert", getSupportLine("HrWert", felder), aktVorlage)
        setSysParAusSupport("ATZVariante ", getSupportLine("ATZVariante ", felder), aktVorlage)
        setSysParAusSupport("ATZVariante", getSupportLine("ATZVariante", felder), aktVorlage)
        setSysParAusSupport("ErmittlungGRV", getSupportLine("ErmittlungGRV", felder), aktVorlage)
        setSysParAusSupport("ratierlich", getSupportLine("ratierlich", felder), aktVorlage)
        setSysParAusSupport("VarianteJubi", getSupportLine("VarianteJubi", felder), aktVorlage)
        setSysParAusSupport("BilMon", getSupportLine("BilMon", felder), aktVorlage)
        setSysParAusSupport("JubiRatierlich", getSupportLine("JubiRatierlich", felder), aktVorlage)
        setSysParAusSupport("Zinsgrundlage", getSupportLine("Zinsgrundlage", felder), aktVorlage)
        setSysParAusSupport("Rententren", getSupportLine("Rententrend", felder), aktVorlage)
        setSysParAusSupport("Gehaltstrend", getSupportLine("Gehaltstrend", felder), aktVorlage)
        setSysParAusSupport("ghTrendJubi", getSupportLine("ghTrendJubi", felder), aktVorlage)
        setSysParAusSupport("ghTrendATZ", getSupportLine("ghTrendATZ", felder), aktVorlage)
        setSysParAusSupport("ghTrendBeih", getSupportLine("ghTrendBeih", felder), aktVorlage)
        setSysParAusSupport("TrendMitDynamik", getSupportLine("TrendMitDynamik", felder), aktVorlage)
        setSysParAusSupport("bilmogRatierlich", getSupportLine("bilmogRatierlich", felder), aktVorlage)
        setSysParAusSupport("degressivesmntel", getSupportLine("degressivesmntel", felder), aktVorlage)
        setSysParAusSupport("mntelVerfahren", getSupportLine("mntelVerfahren", felder), aktVorlage)
        setSysParAusSupport("mntelBeih", getSupportLine("mntelBeih", felder), aktVorlage)
        setSysParAusSupport("MindestVersbeachten", getSupportLine("Mindestversorgung", felder), aktVorlage)
        setSysParAusSupport("FluktuationVariante", getSupportLine("Fluktuation", felder), aktVorlage)
        setSysParAusSupport("flEndAlter", getSupportLine("FluktuationAlter", felder), aktVorlage)
        setSysParAusSupport("flWert", getSupportLine("FluktuationWert", felder), aktVorlage)
        setSysParAusSupport("flukPension", getSupportLine("FluktuationPension", felder), aktVorlage)
        setSysParAusSupport("flukBeih", getSupportLine("FluktuationBeihilfe", felder), aktVorlage)
        setSysParAusSupport("flukJubi", getSupportLine("FluktuationJubi", felder), aktVorlage)
        setSysParAusSupport("altersVerschiebung", getSupportLine("Altersverschiebung", felder), aktVorlage)
      End If


      ' nun die Mandanten anlegen
      If getSupportLine("Mandant Bundesland", felder) <> "" Then

        ' Rows(0) requires that mdsPersonen has already loaded at least one Mandant row. That row
        ' is overwritten rather than a new one being added.
        dtMand = mdsPersonen.get_DataTable("Mandant")
        rowMand = dtMand.Rows(0)
        rowMand("Bundesland") = screenToDb(getSupportLine("Mandant Bundesland", felder))
        rowMand("RenteAb") = screenToDb(getSupportLine("Mandant RenteAb", felder))
        rowMand("WaisenEndAlter") = screenToDb(getSupportLine("Mandant WaisenEndAlter", felder))
        rowMand("ZinsGrundLage") = screenToDb(getSupportLine("Mandant ZinsGrundLage", felder))
        rowMand("RechnungsZins") = screenToDb(getSupportLine("Mandant RechnungsZins", felder))
        rowMand("AnrSVProzent") = screenToDb(getSupportLine("Mandant AnrSVProzent", felder))
        rowMand("AnzZahlungen") = screenToDb(getSupportLine("Mandant AnzZahlungen", felder))
        rowMand("HrWert") = screenToDb(getSupportLine("Mandant HrWert", felder))
        rowMand("RechnungsZinsATZ") = screenToDb(getSupportLine("Mandant RechnungsZinsATZ", felder))
        rowMand("RechnungsZinsBH") = screenToDb(getSupportLine("Mandant RechnungsZinsBH", felder))
        mdsPersonen.Update("Mandant")

      End If

      dtPersonen = mdsPersonen.get_DataTable("Person")
      rowPers = dtPersonen.NewRow
      dtPersonen.Rows.Add(rowPers)

      dtPersDyn = mdsPersonen.get_DataTable("PersDyn")
      rowPersDyn = dtPersDyn.NewRow
      dtPersDyn.Rows.Add(rowPersDyn)
      ' The id comes from the sequence before the field loop runs. The loop skips "id", so the
      ' file cannot replace it, and PersDyn.Persid points to this same id.
      rowPers("id") = mdsPersonen.GetNextSequence("Person")
      rowPersDyn("Persid") = rowPers("id")

      ' Every non-empty "name=value" field goes into each Person and PersDyn column of that name,
      ' except the keys id and PersDyn.Persid, so one field can fill both tables. A later duplicate
      ' overwrites an earlier one.
      For i = 0 To felder.Length - 1
        ' Fields without "=" and fields with an empty value are skipped. As a result, an empty
        ' value in the file never clears a column.
        If felder(i).IndexOf("=") > -1 Then

          If felder(i).Split("=")(1).Trim.Length > 0 Then
            Dim feldname As String = felder(i).Split("=")(0).Trim
            zeile = felder(i).Split("=")(1).Trim

            ' A name that is a column in both tables fills both. A later field with the same name
            ' overwrites an earlier one.
            If dtPersonen.Columns.Contains(feldname) AndAlso feldname.ToLower <> "id" Then
              rowPers(feldname) = screenToDb(zeile)
            End If
            If dtPersDyn.Columns.Contains(feldname) AndAlso feldname.ToLower <> "persid" AndAlso feldname.ToLower <> "id" Then
              rowPersDyn(feldname) = screenToDb(zeile)
            End If
          End If
        End If
      Next

      ' die Mandantennummer in die Person setzen, damit die Persnr vergeben werden kann

      rowPers("MID") = mid
      ' MID and Persnr are set after the loop, so values for them in the file are replaced. MID
      ' comes from the mid argument, and Persnr is derived from that MID.
      rowPers("Persnr") = jub.get_new_persnr(rowPers("MID"), False)

      ' Person is written before PersDyn, whose Persid refers to the new Person id.
      mdsPersonen.Update("Person")
      mdsPersonen.Update("PersDyn")
      ' Bausteine einfügen
      If content.IndexOf("Bausteine1;") > -1 Then
        ' Only runs when the raw text contains "Bausteine1;" literally. The person id is passed on
        ' so each Bausteine row belongs to this person.
        insertBausteineTORLALIN(felder, CLng(rowPers("id")))
      End If
      Return True
    End Using

  End Function


  Private Sub insertBausteineTORLALIN(str() As String, ByVal persid As Long)
    Dim rowBst As DataRow = Nothing
    Dim dtBst As DataTable
    Dim feldName As String
    Dim feldInhalt As String
    Dim mdsBst As clsMultiDS
    Try
      ' The condition 1=2 loads no rows, only the table's columns, so every row added here is new.
      mdsBst = New clsMultiDS("Select * from bausteineTORLALIN where 1=2", "bausteineTORLALIN", hpr5Conn)
      dtBst = mdsBst.get_DataTable("bausteineTORLALIN")
      For i = 0 To str.Length - 1
        ' A field starting "Bausteine" (case-sensitive) begins a new row, and the previous row is
        ' added first. For example, "Bausteine1", "BSTName=X", "Bausteine2", "BSTName=Y" produces
        ' two rows, with Name X and Name Y.
        If str(i).StartsWith("Bausteine") Then
          If rowBst IsNot Nothing Then
            dtBst.Rows.Add(rowBst)
          End If
          rowBst = dtBst.NewRow
          rowBst("persid") = persid
        End If
        If str(i).IndexOf("=") > -1 Then
          If str(i).Split("=")(1).Trim.Length > 0 Then
            If str(i).StartsWith("BST") Then
              ' The column name is the key minus its first three characters, so "BSTName" fills
              ' the column "Name". Values are stored as raw strings, without screenToDb.
              feldName = str(i).Split("=")(0).Trim.Substring(3)
              feldInhalt = str(i).Split("=")(1).Trim
              Select Case feldName.ToLower
                ' A persid from the file is ignored, so the id passed in by the caller stays on
                ' the row.
                Case "persid"
                Case Else
                  rowBst(feldName) = feldInhalt
              End Select
            End If
          End If

        End If
      Next
      ' The last row is added after the loop, since no later "Bausteine" field pushes it.
      If rowBst IsNot Nothing Then
        dtBst.Rows.Add(rowBst)
      End If
      ' All rows are saved with one Update call, after every field has been read.
      mdsBst.Update("bausteineTORLALIN")
    Catch ex As Exception
      ' Errors are only shown and are not passed back to the caller. The Person and PersDyn rows
      ' saved earlier stay in place.
      MsgBox(ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
    End Try

  End Sub
End Module

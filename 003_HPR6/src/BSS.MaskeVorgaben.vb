Imports System.ComponentModel

Partial Module BSS

    Const bssMuenster As String = "Münster"
    Const bssMuenster2 As String = "Münster2"
    Const bssTelroVio As String = "EliQa"

    ''' <summary>
    ''' Rebuilds the delete-option list and the missing-client list from the import logic now
    ''' selected. It then restores the saved BSSDbLoe and BSSMandant choices and enables the save
    ''' button when error text is present. It runs after the validating handler has rewritten the
    ''' logic name, so the exact comparisons below can match the constants.
    ''' </summary>
    Private Sub buildScreen()

        cmbBSSDatenBankLoeschen.Items.Clear()
        cmbFehlendeMandanten.Items.Clear()
        lblBSSDatenAusJahr.Visible = False
        txtBSSDatenAusJahr.Visible = False

        ' Matching here is exact and case-sensitive, so a name typed in other casing only matches
        ' after txtBSSUmsetzungsLogik_Validating has replaced it with the constant's spelling.
        Select Case cmbUmsetzungsLogik.Text
            Case bssMuenster, bssMuenster2
                cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeNichts)
                cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonen)
                cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonenMandanten)
                If cmbUmsetzungsLogik.Text = bssMuenster2 Then
                    cmbBSSDatenBankLoeschen.Text = dbBSSLoeNichts
                End If

            ' Only TalvoNia shows the year field, offers all six delete options and starts the
            ' missing-client list with the fmanlegen entry.
            Case bssTALVONIA
                lblBSSDatenAusJahr.Visible = True
                txtBSSDatenAusJahr.Visible = True
                cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeNichts)
                cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonen)
                cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonenMandanten)
                cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonenImportierterMandanten)
                cmbBSSDatenBankLoeschen.Items.Add(dbBSSloeNichtImportiertePersonenVonMandanten)
                cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeNichtImportiertePersonenAlle)

                cmbFehlendeMandanten.Items.Add(fmanlegen)

                ' A saved BSSMandant value is preferred; if it is empty, the first entry,
                ' fmanlegen, is selected.
                Dim m = getSysPar("BSSMandant", "")
                If m.Length > 0 Then
                    cmbFehlendeMandanten.Text = m
                Else
                    cmbFehlendeMandanten.SelectedIndex = 0
                End If

            Case Else
                ' An Access database gets fmanlegen in the missing-client list. Other server types
                ' get the same four delete options but leave that list empty.
                If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                    cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeNichts)
                    cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonen)
                    cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonenMandanten)
                    cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonenImportierterMandanten)

                    cmbFehlendeMandanten.Items.Add(fmanlegen)
                Else
                    cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeNichts)
                    cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonen)
                    cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonenMandanten)
                    cmbBSSDatenBankLoeschen.Items.Add(dbBSSLoeAllePersonenImportierterMandanten)
                End If

                Dim m = getSysPar("BSSMandant", "")
                If m.Length > 0 Then
                    cmbFehlendeMandanten.Text = m
                ElseIf cmbFehlendeMandanten.Items.Count > 0 Then
                    cmbFehlendeMandanten.SelectedIndex = 0
                End If
        End Select


        ' The first delete option is the default. The saved BSSDbLoe value replaces it only when
        ' the current logic offers it, so a value saved under a logic with more options is ignored
        ' here.
        Dim p = getSysPar("BSSDbLoe", "")
        cmbBSSDatenBankLoeschen.SelectedIndex = 0
        If p.Length > 0 Then
            If cmbBSSDatenBankLoeschen.Items.Contains(p) Then cmbBSSDatenBankLoeschen.Text = p

        End If

        ' Saving is only offered when there is error text to save.
        If lblBssFehlertext.TextLength > 0 Then
            btnBssSpeichernUnter.Enabled = True
        Else
            btnBssSpeichernUnter.Enabled = False
        End If

        writeINFO()
    End Sub

    ''' <summary>
    ''' Runs on every text change, including the rewrite done in Validating. The Münster variants
    ''' relabel the two spare fields, force 12 payments a year and offer Ja/Nein.
    ''' </summary>
    Private Sub cmbUmsetzungsLogik_TextChanged(sender As Object, e As EventArgs) Handles cmbUmsetzungsLogik.TextChanged

        Select Case cmbUmsetzungsLogik.Text.ToLower
            Case bssMuenster.ToLower, bssMuenster2.ToLower
                lblBssDummy.Text = "Versorgungslücke"
                lblBssDummy2.Text = "Invalidenrente"
                lblBssDummy.ForeColor = Color.DarkBlue
                lblBssDummy2.ForeColor = Color.DarkBlue
                cmbBSSAnzZahlungenPA.Text = "12"
                txtBSSDummy2.Items.Clear()
                txtBSSDummy2.Items.Add("Ja")
                txtBSSDummy2.Items.Add("Nein")
                txtBSSDummy2.Text = "Ja"
                cmbBSSHBLfaktor.Text = "Ja"

            Case Else
                ' The HBL labels and list are restored only while cmbBSSHBLfaktor still holds the
                ' Münster "Ja"/"Nein". Leaving Münster therefore resets them once, and the factor
                ' is reloaded from My.Settings.BSSHBLFaktor.
                If cmbBSSHBLfaktor.Text.ToLower = "ja" Or cmbBSSHBLfaktor.Text.ToLower = "nein" Then
                    lblBssDummy2.Text = "HBL-Faktor"
                    lblBssDummy.Text = "Benutzerdefiniert"
                    lblBssDummy.ForeColor = lblAnzZahlungen.ForeColor
                    lblBssDummy2.ForeColor = lblAnzZahlungen.ForeColor
                    txtBSSDummy2.Items.Clear()
                    txtBSSDummy2.Items.Add("")
                    txtBSSDummy2.Items.Add("55")
                    txtBSSDummy2.Items.Add("60")
                    txtBSSDummy2.Items.Add("V")
                    txtBSSDummy2.Items.Add("G")

                    cmbBSSHBLfaktor.Text = My.Settings.BSSHBLFaktor
                End If

        End Select

        ' The Altersgeld panel is enabled only for an exact match on the BEA name.
        Select Case cmbUmsetzungsLogik.Text
            Case bssBEA
                pnlBSSAltersgeld.Enabled = True
            Case Else
                pnlBSSAltersgeld.Enabled = False
        End Select


        writeINFO()

    End Sub

    ''' <summary>
    ''' Maps the typed name case-insensitively, after trimming, onto the canonical spelling of each
    ''' known logic; for example "ffm" becomes "FFM". Unknown text keeps the focus, selects the text
    ''' and shows a message, leaving the field unchanged.
    ''' </summary>
    Private Sub txtBSSUmsetzungsLogik_Validating(sender As Object, e As CancelEventArgs) Handles cmbUmsetzungsLogik.Validating

        Dim m As String

        Select Case cmbUmsetzungsLogik.Text.Trim.ToLower

            Case bssMimevex.ToLower
                m = bssMimevex
            Case bssTORLALINBestand.ToLower
                m = bssTORLALINBestand
            Case bssTORLALIN.ToLower
                m = bssTORLALIN
            Case "evtenor-1".ToLower
                m = "Evtenor-1"
            Case bssDyn.ToLower
                m = bssDyn
            Case bssEvtaVik.ToLower
                m = bssEvtaVik
            Case bssBEA.ToLower
                m = bssBEA
            Case bssAtzAngestellte.ToLower
                m = bssAtzAngestellte
            Case bssJubilaeumsRueckstellung.ToLower
                m = bssJubilaeumsRueckstellung
            Case bssKapital.ToLower
                m = bssKapital
            Case bssTallaNia.ToLower
                m = bssTallaNia
            Case bssTelroVio.ToLower
                m = bssTelroVio
            Case bssMuenster2.ToLower
                m = bssMuenster2
            Case bssMuenster.ToLower
                m = bssMuenster
            Case bssMandantIL.ToLower
                m = bssMandantIL
            Case bssTALVONIA.ToLower
                m = bssTALVONIA
            Case bssSolletra.ToLower
                m = bssSolletra
            Case bssAachen.ToLower
                m = bssAachen
            Case "ffm"
                m = "FFM"
            ' An empty name becomes BEA unless PrConst.BSSleereUmsetzungslogik allows an empty
            ' logic.
            Case ""
                'vordefiniert damit FFM damit klar kommt
                If PrConst.BSSleereUmsetzungslogik = False Then
                    m = bssBEA
                Else
                    m = ""
                End If
            Case bssVektor.ToLower
                m = bssVektor
            Case bssVKD.ToLower
                m = bssVKD
            Case Else
                cmbUmsetzungsLogik.Focus()
                cmbUmsetzungsLogik.SelectAll()
                PrAllg.show_msg("Die Importlogik '" & cmbUmsetzungsLogik.Text & "' ist nicht erlaubt.", , True, MsgBoxStyle.Exclamation)
                Exit Sub
        End Select

        ' Assigning Text raises TextChanged again, so labels are set for the canonical name before
        ' buildScreen runs. The choice is written with SaveSetting, except for "Produktaufteilung"
        ' and bssMandantIL.
        cmbUmsetzungsLogik.Text = m
        If Not m = "Produktaufteilung" AndAlso Not m = bssMandantIL _
         Then SaveSetting("QualelioPensionsRueckstellung", "IMPEXP", "Transcript", m)

        BSS.buildScreen()

    End Sub


    ''' <summary>
    ''' Lets the user pick the import file. It sets isExcel and isText, which decide how the file is
    ''' read later.
    ''' </summary>
    Private Sub btnBSSImportDatei_Click(sender As Object, e As EventArgs) Handles btnBSSImportDatei.Click


        Dim myValue As String
        Dim ofd As New OpenFileDialog

        Dim x As String
        With ofd
            x = .Title
            .Title = "HPR Pensionsrückstellung   Importdatei für Beamtenschnittstelle"
            .CheckFileExists = False

            If cmbUmsetzungsLogik.Text = bssTALVONIA Then

                ' TalvoNia accepts only a file named Basisdaten.xls. The path then shown is
                ' whatever talvoniaXLSDateienOK returns for the chosen file.
                .Filter = "HPR Importdateien (Basisdaten.xls)|Basisdaten.xls"
            Else

                .Filter = "HPR Importdateien (*.txt;*.xls;*.csv;*.xlsx)|*.txt;*.xls;*.csv;*.xlsx|" &
                    "Microsoft Excel(*.xls)|*.xls|Textdateien(*.txt)|*.txt|Character Separated Value(*.csv)|*.csv"
            End If

            .Multiselect = False
            ' The dialog starts at the current path, unless that path ends in a backslash and so
            ' names only a folder.
            If Not txtimppfad.Text.EndsWith("\") Then .FileName = txtimppfad.Text Else .FileName = ""
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else
                myValue = .FileName
            End If
            .Title = x
        End With

        ' The extension is compared in lower case. Anything other than .xls or .xlsx, including
        ' .csv, is flagged as text.
        If myValue.ToLower.EndsWith(".xls") Or myValue.ToLower.EndsWith(".xlsx") Then
            isExcel = True
            isText = False
            Select Case cmbUmsetzungsLogik.Text
                Case bssTALVONIA
                    txtimppfad.Text = Global.HPR6.bssTALVONIA.talvoniaXLSDateienOK(myValue)

                Case Else
                    txtimppfad.Text = myValue
            End Select

        Else
            isExcel = False
            isText = True
            txtimppfad.Text = myValue
        End If

    End Sub


    ''' <summary>
    ''' Reads one sheet or range into a new DataSet through the JET provider. When no connection is
    ''' passed, one is built for the file with the given HDR value. tabelle is placed inside
    ''' brackets unchanged, so a sheet name must carry the form the provider expects.
    ''' </summary>
    Friend Function getDataSetFromExcel(ByVal xlsFile As String, ByVal tabelle As String, ByVal conn As IDbConnection, ByVal hdr As String) As DataSet

        Dim myDataAdapter As Common.DbDataAdapter
        Dim myDataSet As DataSet

        Try

            myDataSet = New DataSet

            If conn Is Nothing Then

                conn = providerFactory.GetConnection(providerFactory.AdoNetProvider.JET)
                conn.ConnectionString =
                "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & xlsFile & ";Extended Properties=" & """Excel 8.0;HDR=" & hdr & ";IMEX=0;"""
            End If

            'Get the DataAdapter for the data store.
            myDataAdapter = providerFactory.GetDataAdapter(providerFactory.AdoNetProvider.JET)

            'Create the SELECT command using the sheet name in the SQL statement
            myDataAdapter.SelectCommand = providerFactory.GetCommand(providerFactory.AdoNetProvider.JET, "select * from [" & tabelle & "]", conn)

            'Fill the DataSet with the values contained in the spreadsheet
            myDataAdapter.Fill(myDataSet)

            ' The Finally block still closes the connection before this return, including a
            ' connection supplied by the caller.
            Return myDataSet

        Catch ex As Exception

            ' On any error the message is shown and Nothing is returned, so callers must check for
            ' Nothing.
            PrAllg.show_msg(ex.Message, , True, MsgBoxStyle.Exclamation)

        Finally

            If conn IsNot Nothing Then conn.Close()
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Checks the dialog entries in order and stops at the first failure, moving the focus to that
    ''' control. It returns True only when every check passes; an early exit returns the result of
    ''' show_msg or the default False.
    ''' </summary>
    Private Function vorgabenOk() As Boolean


        Dim rtn As Boolean = False
        Dim msg As String

        If txtimppfad.Text.Length = 0 Then
            PrAllg.show_msg("Bitte geben Sie eine Importdatei an.", txtimppfad, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If

        ' Dir returns an empty string when no file matches the path.
        If Not Dir(txtimppfad.Text) <> "" Then
            PrAllg.show_msg("Die Importdatei wurde nicht gefunden.", txtimppfad, True, MsgBoxStyle.Exclamation)
            Exit Function
        End If

        msg = "Ungültiger Wert! Min 0, max 10"
        ' Dez 0 means the value must be a whole number, here from 0 to 10.
        If Not gueltig(txtfeu_svanr.Text, 0, 0, 10) Then
            rtn = PrAllg.show_msg(msg, txtfeu_svanr, True, MsgBoxStyle.Exclamation)
            Return rtn
        End If

        ' "G" or "V", in any case, skips the 55 to 65 range check.
        If Not txtfeu_arab.Text.ToUpper = "G" And Not txtfeu_arab.Text.ToUpper = "V" Then
            msg = "Ungültiger Wert! Min 55, max 65"
            If Not gueltig(txtfeu_arab.Text, 0, 55, 65) Then
                rtn = PrAllg.show_msg(msg, txtfeu_arab, True, MsgBoxStyle.Exclamation)
                Return rtn
            End If
        End If

        msg = "Ungültiger Wert! Min 0, max 5"
        If Not gueltig(txtfeu_zurech.Text, 0, 0, 5) Then
            rtn = PrAllg.show_msg(msg, txtfeu_zurech, True, MsgBoxStyle.Exclamation)
            Return rtn
        End If

        msg = "Ungültiger Wert! Min 55, max 70 oder 'V' oder 'G' um die Vorgabe zu nehmen"
        ' And and AndAlso are evaluated left to right here. The range check only runs when the
        ' text is neither "v" nor "g".
        If Not cmbSonst_arab.Text.ToLower = "v" And
         Not cmbSonst_arab.Text.ToLower = "g" _
         AndAlso
         Not gueltig(cmbSonst_arab.Text, 0, 55, 70) Then
            rtn = PrAllg.show_msg(msg, cmbSonst_arab, True, MsgBoxStyle.Exclamation)
            Return rtn
        End If

        msg = "Ungültiger Wert! Min 12, max 13 oder 'V' um die Vorgabe zu nehmen"
        ' Upper-casing and turning "0" into "V" make both mean "use the default".
        cmbBSSAnzZahlungenPA.Text = cmbBSSAnzZahlungenPA.Text.ToUpper
        If cmbBSSAnzZahlungenPA.Text.Trim = "0" Then cmbBSSAnzZahlungenPA.Text = "V"

        If Not cmbBSSAnzZahlungenPA.Text.ToLower = "v" _
         And Not cmbBSSAnzZahlungenPA.Text.ToLower = "g" _
         AndAlso
         ' Up to two decimals are allowed after a comma, so "12,5" passes when the current culture
         ' reads the comma as the decimal separator.
         Not gueltig(cmbBSSAnzZahlungenPA.Text, 2, 12, 13) Then
            rtn = PrAllg.show_msg(msg, cmbBSSAnzZahlungenPA, True, MsgBoxStyle.Exclamation)
            Return rtn
        End If

        ' The label reads "HBL-Faktor" only for non-Münster logics, so Münster's Ja/Nein value is
        ' not range-checked.
        If lblBssDummy2.Text = "HBL-Faktor" Then
            cmbBSSHBLfaktor.Text = cmbBSSHBLfaktor.Text.ToUpper
            If Not cmbBSSHBLfaktor.Text.ToLower = "v" _
             And Not cmbBSSHBLfaktor.Text.ToLower = "g" Then

                msg = "Ungültiger Wert! Min 55, max 60 oder 'V' um die Vorgabe zu nehmen"
                If Not gueltig(cmbBSSHBLfaktor.Text, 0, 55, 60) Then
                    rtn = PrAllg.show_msg(msg, cmbBSSHBLfaktor, True, MsgBoxStyle.Exclamation)
                    Return rtn
                End If
            End If
        End If

        rtn = True

        Return rtn

    End Function

    ''' <summary>
    ''' Range limits are inclusive. Only digits after the first comma count as decimals; for example
    ''' "60,25" fails with dez 0 and passes with dez 2, while "60,255" fails with dez 2.
    ''' </summary>
    Private Function gueltig(ByVal wert As String,
                              ByVal dez As Integer,
                              ByVal minval As Integer,
                              ByVal maxval As Integer) As Boolean

        Dim rtn As Boolean
        Dim laenge As Integer

        rtn = True

        ' IsNumeric comes first so that CDec is never called on non-numeric text.
        If Not IsNumeric(wert) Then
            rtn = False
        ElseIf CDec(wert) < minval Then
            rtn = False
        ElseIf CDec(wert) > maxval Then
            rtn = False
        Else
            Dim cpos As Integer
            cpos = InStr(1, wert, ",")
            If cpos > 0 Then
                If dez = 0 Then
                    rtn = False
                Else
                    laenge = Len(Mid(wert, cpos + 1))
                    If laenge > dez Then rtn = False
                End If
            End If
        End If

        Return rtn

    End Function


End Module

''' <summary>
''' Prepares Crystal Reports cover sheets ("Deckblatt") that document the calculation settings.
''' fillCMBDeckblatt offers the sheet display names held in the constants below in a ComboBox.
''' getReportFileNameDB turns the chosen name into an .rpt path, and setLogonInfo points every table
''' of that report and its subreports at the program's data file. putRepParamsDB fills the report's
''' parameter fields, first from the stored calculation settings and otherwise from a fixed set of
''' lowercase parameter names. Several of those names pull legal text from the get...Text functions,
''' and each of these picks its text by comparing a state name with the entries of
''' PrConst.bundesLand.
''' </summary>
Module deckblatt
    ''' <summary>
    ''' Display names of the cover sheets. Each constant is both a ComboBox entry in
    ''' fillCMBDeckblatt and a Case label in getReportFileNameDB, so both places always agree.
    ''' Changing the text of a constant breaks the match with a name already stored in
    ''' My.Settings.letztesDeckblatt, because that setting keeps the old text.
    ''' </summary>
    Private Const crxFormel As String = "Formelwerk"
    Private Const crxHPRDyn As String = "PR Rechengrundlagen"
    ''' <summary>
    ''' This constant is Friend, unlike the other names, so code outside this module can compare
    ''' against it as well.
    ''' </summary>
    Friend Const crxHPRBeamt As String = "PR Rechengrundlagen Beamtenrecht"
    Private Const crxHPRMandant As String = "PR Abweichungen Mandant"
    Private Const crxATZVers As String = "ATZ versicherungsmathematisch"
    Private Const crxATZIDWA As String = "ATZ IDW Abfindungscharakter"
    Private Const crxATZIDWE As String = "ATZ IDW Entlohnungscharakter"
    Private Const crxFormelTWV As String = "Formelwerk Teilwertverfahren"
    Private Const crxFormelMTV As String = "Formelwerk mod. Teilwertverfahren"
    Private Const crxFormelJUB As String = "Jubiläumsrückstellung Barwert"
    Private Const crxFormelVMW As String = "Vermögenswert bei Arbeitgeberwechsel"

    ''' <summary>
    ''' Fills the parameter fields of a loaded report document and returns that same object.
    ''' reportDocument, cfield and the report objects are declared As Object or untyped, so
    ''' ReportDefinition, Subreports, ParameterFields and CurrentValues are late-bound and a wrong
    ''' object fails only at run time. cmbCRXSeitenzahl is the text of the page-number choice and
    ''' chkDruckDatum is the print-date flag. Each parameter receives at most one AddValue call. A
    ''' parameter whose name matches neither a stored setting nor one of the lowercase Case labels
    ''' is left without a value.
    ''' </summary>
    Friend Function putRepParamsDB(reportDocument As Object, cmbCRXSeitenzahl As String, chkDruckDatum As Boolean) As Object
        ' The template name is read once and reused for the vorlage and isteilwertverfahren
        ' parameters. initBerechnungsLauf further down asks HPRSettings.getAktVorlage for it again
        ' rather than using this variable.
        Dim AktVorlage As String = HPRSettings.getAktVorlage()
        ' setBewertungsverfahren here and resetBewertungsverfahren after the development block are
        ' a pair. The block between them runs with the evaluation method set for the current
        ' template, and the parameter loop runs only after the reset.
        rechengrundlagen.setBewertungsverfahren(AktVorlage)

        If GlobalVars.isEntwUmgebung Then
            Dim reportObject, Subreport

            For Each reportObject In reportDocument.ReportDefinition.ReportObjects
                If reportObject.GetType().Name = "TextObject" Then
                    If ("Tahoma" <> reportObject.Font.FontFamily.Name) Then
                    End If
                End If
            Next

            For Each Subreport In reportDocument.Subreports
                For Each reportObject In reportDocument.ReportDefinition.ReportObjects
                    If reportObject.GetType().Name = "TextObject" Then
                        If ("Tahoma" <> reportObject.Font.FontFamily.Name) Then
                        End If
                    End If
                Next
            Next

        End If

        rechengrundlagen.resetBewertungsverfahren()
        ' A new cache object is created on every call, so nothing cached by an earlier report run
        ' is reused. The calculation run opened here stays open for the whole parameter loop, and
        ' vma.closeBerechnung ends it just before the document is returned.
        vma.initBerechnungsLauf(HPRSettings.getAktVorlage(), New cache)

        Dim paramName As String
        Dim cfield
        ' Only the main document's ParameterFields are walked. CurrentValues.AddValue appends a
        ' value to the field, and the value's type follows what each branch passes: a string, a
        ' Boolean, a date value or a number from systemTabellen.
        For Each cfield In reportDocument.ParameterFields
            paramName = cfield.Name
            ' A stored calculation setting under the parameter's name takes priority over every
            ' case in the Else branch. getSettetRG is called with an empty second argument, and an
            ' empty result is treated as "no setting". Example: if the setting for bbg is
            ' non-empty, that trimmed string is added and systemTabellen.getBBG is never called.
            Dim rgValue As String = rechengrundlagen.getSettetRG(paramName, "")
            If rgValue <> "" Then
                ' This Select uses the name in its original case, not lowercased. Only a parameter
                ' spelled exactly ErmittlungGRV gets the special handling; every other name with a
                ' setting gets the trimmed setting string.
                Select Case paramName
                    Case "ErmittlungGRV"
                        ' The stored setting is passed only when at least one person row has
                        ' AnrSVJahre above zero. Otherwise the parameter receives an empty string,
                        ' even though a setting exists. The count query runs once for each report
                        ' that has this parameter.
                        If GlobalVars.hpr5Conn.CallSQL("SELECT Count(*) FROM person WHERE AnrSVJahre>0", True, False) > 0 Then
                            cfield.CurrentValues.AddValue(rgValue.ToString.Trim)
                        Else
                            cfield.CurrentValues.AddValue("")
                        End If
                    Case Else
                        cfield.CurrentValues.AddValue(rgValue.ToString.Trim)
                End Select
            Else
                ' Names are lowercased before matching. Every Case label is either written in
                ' lowercase or made lowercase with .ToLower, so "SEITENZAHL", "Seitenzahl" and
                ' "seitenzahl" all reach the same branch. A new Case must follow this rule,
                ' because a label containing capitals can never equal a lowercased name.
                Select Case paramName.ToLower
                    Case "vorlage"
                        ' The template name read at the start of the method.
                        cfield.CurrentValues.AddValue(AktVorlage)
                    Case "isestg"
                        cfield.CurrentValues.AddValue(vmb.isRechtEStG)
                    Case "isteilwertverfahren"
                        ' Plain string comparison against three template names. Any other
                        ' template, including one spelled differently, yields False.
                        Select Case AktVorlage
                            Case ("EStG Teilwertverfahren"), "HGB Teilwertverfahren", "HGB modifiziertes Teilwertverfahren nach Engbroks"
                                cfield.CurrentValues.AddValue(True)
                            Case Else
                                cfield.CurrentValues.AddValue(False)
                        End Select
                    Case "glob_beamt"
                        ' The same flag decides in fillCMBDeckblatt whether the Beamt cover sheet
                        ' is offered at all.
                        cfield.CurrentValues.AddValue(GlobalVars.glob_beamt)
                    Case "besttabzum"
                        cfield.CurrentValues.AddValue(systemTabellen.rgBesTab.zum)
                    ' SEITENZAHL and SEITENZAHLFORT together encode three page-number modes from
                    ' the combo text. "Unterdrücken" gives False and False, and "Fortlaufend"
                    ' gives True and True. Any other text, including an empty one, gives True and
                    ' False. A new combo entry behaves like that last case unless matching Cases
                    ' are added to both Select blocks.
                    Case "SEITENZAHL".ToLower
                        Select Case cmbCRXSeitenzahl
                            Case "Unterdrücken"
                                cfield.CurrentValues.AddValue(False)
                            Case "Fortlaufend"
                                cfield.CurrentValues.AddValue(True)
                            Case Else
                                cfield.CurrentValues.AddValue(True)
                        End Select
                    ' Differs from SEITENZAHL only in the Case Else value, which is False here.
                    ' That difference is what separates the default mode from "Fortlaufend".
                    Case "SEITENZAHLFORT".ToLower
                        Select Case cmbCRXSeitenzahl
                            Case "Unterdrücken"
                                cfield.CurrentValues.AddValue(False)
                            Case "Fortlaufend"
                                cfield.CurrentValues.AddValue(True)
                            Case Else
                                cfield.CurrentValues.AddValue(False)
                        End Select
                    Case "DRUCKDATUM".ToLower
                        cfield.CurrentValues.AddValue(chkDruckDatum)
                    Case "VERSION".ToLower
                        cfield.CurrentValues.AddValue(PrAllg.getRelease)
                    Case "bbg"
                        ' bbg and gd pass only the year of the stichtag setting together with the
                        ' bundesland setting. CDate needs stichtag to hold a date string that the
                        ' current culture can parse. An empty or unreadable value makes CDate
                        ' raise an InvalidCastException, and the method stops there.
                        cfield.CurrentValues.AddValue(systemTabellen.getBBG(CDate(rechengrundlagen.getSettetRG("stichtag", "")).Year, rechengrundlagen.getSettetRG("bundesland", "")))
                    Case "gd"
                        cfield.CurrentValues.AddValue(systemTabellen.getGD(CDate(rechengrundlagen.getSettetRG("stichtag", "")).Year, rechengrundlagen.getSettetRG("bundesland", "")))
                    Case "rentenwert"
                        ' rentenwert passes the whole stichtag date, unlike bbg and gd, which pass
                        ' only its year. It has the same requirement that stichtag parses as a
                        ' date.
                        cfield.CurrentValues.AddValue(systemTabellen.getRentenwert(CDate(rechengrundlagen.getSettetRG("stichtag", "")), rechengrundlagen.getSettetRG("bundesland", "")))
                    Case "jubiratierlich"
                        cfield.CurrentValues.AddValue(vmb.rgJubiRatierlich)
                    Case "prognosebeiAkt".ToLower
                        ' The four prognosis flags are always False when no stored setting under
                        ' their name exists. A non-empty setting with the same name still
                        ' overrides them through the first branch.
                        cfield.CurrentValues.AddValue(False)
                    Case "prognosebeila"
                        cfield.CurrentValues.AddValue(False)
                    Case "prognosebeijubi"
                        cfield.CurrentValues.AddValue(False)
                    Case "prognosebeiatz"
                        cfield.CurrentValues.AddValue(False)
                    Case "ehemaktschonratierlich"
                        ' The parameter receives one of two fixed German sentences about former
                        ' active members, never a Boolean. Which sentence is used depends only on
                        ' vmb.rgEhemAktSchonRatierlich.
                        If vmb.rgEhemAktSchonRatierlich Then
                            cfield.CurrentValues.AddValue("Bei ehem. Aktiven wurde bereits der nach BetrAVG § 2 Abs. 1 gekürzte Anspruch eingetragen.")
                        Else
                            cfield.CurrentValues.AddValue("Die Höhe des Anspruchs bei ehem. Aktiven entsprechen dem zugesagten Betrag bei Erreichen der Altersgrenze. HPR hat zur Bewertung den Anspruch gemäß BetrAVG § 2 Abs. 1 gekürzt")
                        End If
                    Case "modrt"
                        ' The text is built when the table factors are modified or
                        ' rgRTEndeProjektion is above -1, but factor lines are appended only when
                        ' isRtModified is true. Example: with isRtModified False and
                        ' rgRTEndeProjektion 5 the branch is taken, nothing is appended, and an
                        ' empty string is added, the same result as the Else branch.
                        If modRT.isRtModified() Or modRT.rgRTEndeProjektion > -1 Then
                            Dim rtMod As New Text.StringBuilder

                            If modRT.isRtModified() Then
                                ' AppendLine ends each factor line with a newline, so the
                                ' parameter holds one line per factor. The shorter labels get two
                                ' vbTab characters and the longer ones (qxaa and the yx summand)
                                ' get one.
                                rtMod.AppendLine("Faktor qxaa:" & vbTab & modRT.rgRTmodqxaa)
                                rtMod.AppendLine("Faktor ix:" & vbTab & vbTab & modRT.rgRTmodIX)
                                rtMod.AppendLine("Faktor qxi:" & vbTab & vbTab & modRT.rgRTmodqxi)
                                rtMod.AppendLine("Faktor qxr:" & vbTab & vbTab & modRT.rgRTmodqxr)
                                rtMod.AppendLine("Faktor qxw:" & vbTab & vbTab & modRT.rgRTmodqxw)
                                rtMod.AppendLine("Faktor hx:" & vbTab & vbTab & modRT.rgRTmodhx)
                                rtMod.AppendLine("Summand yx:" & vbTab & modRT.rgRTmodyx)
                            End If

                            cfield.CurrentValues.AddValue(rtMod.ToString)
                        Else
                            cfield.CurrentValues.AddValue("")
                        End If

                    Case "mindesverstext"
                        ' These text parameters pass the state name from
                        ' _modBundesland.clsbundesland to the helpers below. Those helpers return
                        ' an empty string when the name matches none of their cases; getBAZText
                        ' also returns empty when no person is flagged BeamterAufZeit.
                        cfield.CurrentValues.AddValue(getMindestVersText(_modBundesland.clsbundesland.name()))
                    Case "ruhegehalttext"
                        cfield.CurrentValues.AddValue(getRuhegehaltText(_modBundesland.clsbundesland.name()))
                    Case "anhebungpa_ir"
                        ' This helper takes no argument; it reads the state name and
                        ' vmb.rgRentenEinWgIR itself.
                        cfield.CurrentValues.AddValue(getAbschlagsAlterDienstunfähigkeitText())
                    Case "45djtext"
                        cfield.CurrentValues.AddValue(_45Dienstjahre.get45DienstjahreText(_modBundesland.clsbundesland.name))
                    Case "besoldungtext"
                        cfield.CurrentValues.AddValue(getBesoldungText())
                    Case "rgfdienstzeit"
                        cfield.CurrentValues.AddValue(getRuhegehaltDienstzeitText(_modBundesland.clsbundesland.name))
                    Case "zurechnungtext"
                        cfield.CurrentValues.AddValue(getZurechnungText(_modBundesland.clsbundesland.name))
                    Case "ausgleichszahlung"
                        ' Here the setting is read under a key different from the parameter name,
                        ' and with a non-empty second argument instead of the empty string used
                        ' elsewhere in this method.
                        cfield.CurrentValues.AddValue(rechengrundlagen.getSettetRG("Ausgleichsbetrag", "4091"))
                    Case "baztext"
                        cfield.CurrentValues.AddValue(getBAZText(_modBundesland.clsbundesland.name))
                End Select
            End If
        Next

        ' Every value above is read between initBerechnungsLauf and this call, so new parameter
        ' cases that need calculation values belong inside the loop, before this line.
        vma.closeBerechnung()

        ' The same object that was passed in is returned, now carrying its parameter values. This
        ' lets the call be nested with setLogonInfo, which returns its argument in the same way.
        Return reportDocument
    End Function

    ''' <summary>
    ''' Fills the cover-sheet ComboBox once. A call on a box that already has items returns at once,
    ''' so items are never duplicated, but later changes to glob_beamt, glob_atz or glob_Jubilaeum
    ''' are not picked up either. Six entries are always added; the flags add up to five more, for
    ''' at most eleven. The order of the Add calls is the order shown to the user.
    ''' </summary>
    Friend Sub fillCMBDeckblatt(cmb As System.Windows.Forms.ComboBox)
        If cmb.Items.Count > 0 Then Exit Sub
        cmb.Items.Add(crxFormel)
        cmb.Items.Add(crxFormelTWV)
        cmb.Items.Add(crxFormelMTV)

        cmb.Items.Add(crxHPRDyn)
        ' Beamt sheet only with glob_beamt; the three ATZ sheets below are added together, only
        ' with glob_atz.
        If GlobalVars.glob_beamt Then cmb.Items.Add(crxHPRBeamt)
        cmb.Items.Add(crxHPRMandant)
        If GlobalVars.glob_atz Then
            cmb.Items.Add(crxATZVers)
            cmb.Items.Add(crxATZIDWA)
            cmb.Items.Add(crxATZIDWE)
        End If

        If GlobalVars.glob_Jubilaeum Then
            cmb.Items.Add(crxFormelJUB)
        End If

        ' The asset-value sheet is always added and is always the last entry.
        cmb.Items.Add(crxFormelVMW)
        ' Restores the last used choice by setting Text. Whether a stored name that is not in the
        ' current list is accepted depends on the ComboBox's DropDownStyle.
        If My.Settings.letztesDeckblatt <> "" Then
            cmb.Text = My.Settings.letztesDeckblatt
        End If

        ' When no text remains, index 0 is selected. That item is always crxFormel, because it is
        ' added first without any condition.
        If cmb.Text.Trim = "" Then cmb.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Applies one TableLogOnInfo to every table of the main report and of each subreport, then
    ''' returns the same document. The database name comes from GlobalVars.DATA_MDB, the user ID is
    ''' set to an empty string and the password comes from HPRDB.hppw(). The info object is held As
    ''' Object, so its members are late-bound.
    ''' </summary>
    Friend Function setLogonInfo(reportDocument As Object) As Object

        Dim myConnectionInfo As Object = New CrystalDecisions.Shared.TableLogOnInfo
        Dim oSection
        Dim Subreport

        myConnectionInfo.ConnectionInfo.DatabaseName = GlobalVars.DATA_MDB
        myConnectionInfo.ConnectionInfo.UserID = ""
        myConnectionInfo.ConnectionInfo.Password = HPRDB.hppw()

        ' Crystal Reports keeps logon data per table, so ApplyLogOnInfo is called for each table
        ' in turn. Subreports have their own Database.Tables, and the second loop covers them.
        For Each oSection In reportDocument.Database.Tables
            oSection.ApplyLogOnInfo(myConnectionInfo)
        Next


        For Each Subreport In reportDocument.Subreports
            For Each oSection In Subreport.Database.Tables
                oSection.ApplyLogOnInfo(myConnectionInfo)
            Next
        Next

        Return reportDocument
    End Function

    ''' <summary>
    ''' Maps a cover-sheet display name to its .rpt file in the ReportsDB folder under
    ''' General.getProgramData(). The function name serves as the result variable: the path is
    ''' assigned inside the Select and returned implicitly at End Function once the file is found.
    ''' Example: "Formelwerk Teilwertverfahren" gives &lt;ProgramData
    ''' folder&gt;\ReportsDB\FormelwerkTWV.rpt. Unknown names and missing files show a message box
    ''' and return an empty string, which callers have to check for.
    ''' </summary>
    Friend Function getReportFileNameDB(repname As String) As String

        ' The argument must equal one of the module's constants exactly. File names do not follow
        ' the display names; for example, crxFormelMTV maps to FormelwerkMTW.rpt and crxHPRDyn to
        ' HPRRGPR.rpt.
        Select Case repname
            Case crxFormel
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "Formelwerk.rpt")
            Case crxHPRDyn
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "HPRRGPR.rpt")
            Case crxHPRBeamt
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "HPRRGPRBeamt.rpt")
            Case crxHPRMandant
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "PRAbwMandant.rpt")
            Case crxATZVers
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "ATZVM.rpt")
            Case crxATZIDWA
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "ATZIDWA.rpt")
            Case crxATZIDWE
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "ATZIDWE.rpt")
            Case crxFormelTWV
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "FormelwerkTWV.rpt")
            Case crxFormelMTV
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "FormelwerkMTW.rpt")
            Case crxFormelJUB
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "FormelJUBi.rpt")
            Case crxFormelVMW
                getReportFileNameDB = IO.Path.Combine(General.getProgramData(), "ReportsDB", "FormelwerkVMW.rpt")

            Case Else
                ' MsgBox blocks until the user confirms. The function then returns an empty string
                ' without touching the file system.
                MsgBox("Unbekanntes Deckblatt: " & repname, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return ""
        End Select

        ' The existence check runs only after a name has matched. The message shows the full path
        ' that was looked for, so a wrong ProgramData location is visible to the user.
        If System.IO.File.Exists(getReportFileNameDB) = False Then
            MsgBox("Die Datei " & getReportFileNameDB & " ist nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return ""
        End If

    End Function

    'Menü: Rechtsausführungen
    Friend Function getBesoldungText() As String

        ' Builds a one-sentence note naming the salary tables in use: the date from
        ' systemTabellen.rgBesTab.zum, then either the federal wording when bundesLand equals
        ' "Bund" exactly, or the state's name. Example: with bundesLand "Bund" the result ends in
        ' "zum <zum> des Bundes verwendet.".
        Dim tmp As New System.Text.StringBuilder
        tmp.Append("Zur Ermittlung der Ruhegehaltfähigen Dienstbezüge werden die Besoldungstabellen")
        If systemTabellen.rgBesTab.bundesLand = "Bund" Then
            tmp.Append(" zum " & CStr(systemTabellen.rgBesTab.zum) & " des Bundes verwendet.")
        Else
            tmp.Append(" zum " & CStr(systemTabellen.rgBesTab.zum) & " des Bundeslandes " & systemTabellen.rgBesTab.bundesLand & " verwendet.")
        End If
        Return tmp.ToString
    End Function

    ''' <summary>
    ''' Returns the minimum-pension legal text for a state name compared against the entries of
    ''' PrConst.bundesLand; the first matching Case wins. Indexes 0 and 3 share one text, and
    ''' indexes 1, 8, 10 and 17 each choose between two texts by a date. Index 14 and any unmatched
    ''' name fall through to the empty string at the end.
    ''' </summary>
    Friend Function getMindestVersText(bufbundesland As String) As String
        Select Case bufbundesland
            Case PrConst.bundesLand(0), PrConst.bundesLand(3)
                Return "Das Ruhegehalt beträgt mindestens fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, fünfundsechzig vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für den Ruhestandsbeamten und die Witwe."

            Case PrConst.bundesLand(1)
                ' Index 1 compares the calculation reference date vmb.rgBerechnungsStichTag with
                ' the DateSerial cutoff. On or after the cutoff the full cited text is returned;
                ' before it, only a short note.
                If vmb.rgBerechnungsStichTag >= DateSerial(2011, 3, 11) Then
                    Return "§ 27 Abs. 3 LBeamtVGBW: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 19). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 61,4 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 5."
                Else
                    Return "Mindestversorgung gemäß § 14 BeamtVG Abs.4 beachtet"
                End If

            Case PrConst.bundesLand(2)
                Return "Art 26 BayBeamtVG: Das Ruhegehalt beträgt mindestens 35 v.H. der ruhegehaltfähigen Bezüge (Art. 12).2An dessen Stelle treten, wenn dies günstiger ist, 66,5 v.H. der ruhegehaltfähigen Bezüge aus der Endstufe der Besoldungsgruppe A 3."

            Case PrConst.bundesLand(4)
                Return "§ 25 Abs 4. BbgBeamtVG: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge nach § 13 (amtsabhängige Mindestversorgung). An dessen Stelle treten, wenn dies günstiger ist, 66,5 Prozent der ruhegehaltfähigen Bezüge aus der Endstufe der Besoldungsgruppe A 4 (amtsunabhängige Mindestversorgung)."

            Case PrConst.bundesLand(5)
                Return "§ 16 Abs. 3 BremBeamtVG: Das Ruhegehalt beträgt mindestens 35 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für die Ruhestandsbeamtin, den Ruhestandsbeamten, die Witwe und den Witwer."

            Case PrConst.bundesLand(6)
                Return "§ 16 Abs. 3 HmbBeamtVG: Das Ruhegehalt beträgt mindestens 35 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für die Ruhestandsbeamtin, den Ruhestandsbeamten, die Witwe und den Witwer."

            Case PrConst.bundesLand(7)
                Return "§ 14 Abs. 3 HBeamtVG: Das Ruhegehalt nach Anwendung von Abs. 3 beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge nach § 5. 2An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 62 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 6."

            Case PrConst.bundesLand(8)
                ' Indexes 8, 10 and 17 decide by rgBesTab.datum, not by the calculation date used
                ' for index 1. CDate parses the literal with the current culture's date format, so
                ' which day the cutoff means depends on the machine's regional settings. On or
                ' before the cutoff the first text is returned.
                If rgBesTab.datum <= CDate("01.07.2016") Then
                    Return "Mindestversorgung gemäß § 14 Abs. 4 LBeamtVG M-V beachtet"
                Else
                    Return "§ 14 Abs. 4 LBeamtVG M-V: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für den Ruhestandsbeamten und die Witwe."
                End If

            Case PrConst.bundesLand(9)
                Return "§ 16 Abs. 2 NBeamtVG: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5). 2An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. 3Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für die Ruhestandsbeamtin, den Ruhestandsbeamten, die Witwe und den Witwer."

            Case PrConst.bundesLand(10)
                If rgBesTab.datum <= CDate("01.07.2016") Then
                    Return "Das Ruhegehalt beträgt mindestens fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, fünfundsechzig vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für den Ruhestandsbeamten und die Witwe."
                Else
                    Return "§ 16 Abs. 3 NBeamtVG: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 61,6 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 5."
                End If

            Case PrConst.bundesLand(11)
                Return "§ 24 Abs. 2 LBeamtVG: Das Ruhegehalt beträgt mindestens 35 v. H. der ruhegehaltfähigen Dienstbezüge (§ 12). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 v. H. aus der Stufe 7 der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 31,96 Euro für die Ruhestandsbeamtin oder den Ruhestandsbeamten und die Witwe oder den Witwer"

            Case PrConst.bundesLand(12)
                Return "§ 14 (4) BeamtVG-ÜSL: Das Ruhegehalt beträgt mindestens fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5).An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, fünfundsechzig vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um sechzig Deutsche Mark für den Ruhestandsbeamten und die Witwe;"
            Case PrConst.bundesLand(13)
                Return "§ 15 Abs. 2 SächsBG: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 6). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 66,47 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4."

            ' Index 14 has an empty Case. It stops further matching, and the function returns the
            ' empty string at the end.
            Case PrConst.bundesLand(14)
                'nop
            Case PrConst.bundesLand(15)
                Return "§ 14 BeamtVG Abs. 3: Das Ruhegehalt beträgt mindestens fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, fünfundsechzig vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für den Ruhestandsbeamten und die Witwe"
            Case PrConst.bundesLand(16)
                Return "Das Ruhegehalt beträgt mindestens 35 % der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 % der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für die Ruhestandsbeamtin oder den Ruhestandsbeamten und die Witwe oder den Witwer"
            Case PrConst.bundesLand(17)

                If rgBesTab.datum <= CDate("01.01.2016") Then
                    Return "§ 21 Abs. 4 ThürBeamtVG: Das Ruhegehalt beträgt mindestens 35 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 12). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 31 Euro für den Ruhestandsbeamten und die  Witwe."
                Else
                    Return "§ 21 Abs. 4 ThürBeamtVG: Das Ruhegehalt beträgt mindestens 35 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 12). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 59,15 vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 6. Die Mindestversorgung nach Satz 2 erhöht sich um 31 Euro für den Ruhestandsbeamten und die Witwe"
                End If

        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Returns the state-specific legal note for the anhebungpa_ir parameter, or an empty string
    ''' when vmb.rgRentenEinWgIR is False. Unlike the other text helpers it takes no argument and
    ''' reads the state name from _modBundesland.clsbundesland itself. Indexes 3 and 15 return empty
    ''' text. Any name not listed, including indexes 0 and 14 and unknown names, gets the Case Else
    ''' text, so this helper does not return empty text for an unmatched name.
    ''' </summary>
    Friend Function getAbschlagsAlterDienstunfähigkeitText() As String
        If vmb.rgRentenEinWgIR = False Then Return ""

        Select Case _modBundesland.clsbundesland.name()

            Case PrConst.bundesLand(1)
                Return "Für Beamte, die wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 14 Abs. 3 mit § 69h Abs. 3.LBeamtVG anzuwenden."

            Case PrConst.bundesLand(2)
                Return "Für Beamte und Beamtinnen, die vor dem 1. Januar 2024 wegen Dienstunfähigkeit (§ 26 Abs. 1 BeamtStG), die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist Art. 26 Abs. 2 Satz 1 Nr. 3 mit der Maßgabe anzuwenden, dass an die Stelle des 65. Lebensjahres, folgende Altersgrenzen treten: Art 106 Abs. 3 BayBeamtVG."

            Case PrConst.bundesLand(3)
                Return ""

            Case PrConst.bundesLand(4)
                Return "Für Beamtinnen und Beamte, die nach dem 31. Dezember 2013 und vor dem 1. Januar 2024 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, gilt Folgendes: § 25 Absatz 2 Satz 1 Nummer 3 ist mit der Maßgabe anzuwenden, dass an die Stelle der Vollendung des 65. Lebensjahres das Erreichen folgenden Lebensalters tritt: § 88 Abs 3 BbgBeamtVG."

            Case PrConst.bundesLand(5)
                Return "Für Beamtinnen und Beamte, die wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, vor dem 1. Januar 2024 in den Ruhestand versetzt werden, ist § 16 Absatz 2 mit folgenden Maßgaben anzuwenden: In Satz 1 Nummer 3 tritt an die Stelle der Vollendung des 65. Lebensjahres: § 95 Abs 3  1. BremBeamtVG."

            Case PrConst.bundesLand(6)
                Return "Für Beamtinnen und Beamte, die nach dem 31.01.10 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 16 Absatz 2 Satz 1 Nummer 3 mit folgenden Maßgaben anzuwenden:: § 89 Abs 3  2. HambBeamtVG."

            Case PrConst.bundesLand(7)
                Return "Für Beamtinnen und Beamte, die nach dem 31. Dezember 2010 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 14 Abs. 3 mit folgenden Maßgaben anzuwenden: § 80 Abs 3 2. DRModG."

            Case PrConst.bundesLand(8)
                Return "§ 69h Abs. 3 LBeamtVG M-V."

            Case PrConst.bundesLand(9)
                Return " Für Beamtinnen und Beamte, die vor dem 1. Januar 2024 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 16 Abs. 2 mit der Maßgabe anzuwenden, dass in § 16 Abs. 2 Satz 1 Nr. 3 an die Stelle der Vollendung des 65. Lebensjahres das Erreichen folgenden Lebensalters tritt: § 90  Abs 4 NBeamtVG."

            Case PrConst.bundesLand(10)
                Return "Für Beamtinnen und Beamte, die nach dem 30. Juni 2016 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 16 Absatz 2 Satz 1 Nummer 3 mit der Maßgabe anzuwenden, dass an die Stelle der Vollendung des 65. Lebensjahres, wenn sie nach dem 31. Dezember 2015 und vor dem 1. Januar 2025 in den Ruhestand versetzt werden: § 69f Abs 2 LBeamtVG NRW."

            Case PrConst.bundesLand(11)
                Return "Für Beamtinnen und Beamte, die nach dem 24. Juni 2015 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 24 Abs. 2 Satz 1 Nr. 3 mit der Maßgabe anzuwenden, dass an die Stelle des vollendeten 65. Lebensjahres das Erreichen folgenden Lebensalters tritt: § 97a Abs 3 LBeamtVG RP."

            Case PrConst.bundesLand(12)
                Return "Für Beamte, die vor dem 1. Januar 2024 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 14 Abs.3 Nr.3 mit der Maßgabe anzuwenden, dass an die Stelle des 65. Lebensjahres das Erreichen folgenden Lebensalters tritt: § 69f Abs 3 SBeamtVG."

            Case PrConst.bundesLand(13)
                Return "Für Beamte, die nach dem 31. Dezember 2011 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 17c Abs. 2 Satz 1 Nr. 3 mit folgenden Maßgaben anzuwenden:   an die Stelle der Vollendung des 65. Lebensjahres tritt, wenn der Beamte vor dem 1. Januar 2024 in den Ruhestand versetzt wird, die Vollendung des nach nachfolgender Tabelle maßgeblichen Lebensalters: § 17o Abs 4 1. SächsGVBI."

            Case PrConst.bundesLand(15)
                Return ""

            Case PrConst.bundesLand(16)
                Return " Für Beamtinnen und Beamte, die nach dem 31. März 2009 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 16 Abs. 2 Satz 1 Nr. 4 mit folgenden Maßgaben anzuwenden: § 88 Abs 2 SHBeamtVG."

            Case PrConst.bundesLand(17)
                Return "Für Beamte, die nach dem Inkrafttreten dieses Gesetzes wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 21 Abs. 2 Satz 1 Nr. 2 mit folgenden Maßgaben anzuwenden: § 92 ThürBeamtVG."

            Case Else
                Return "Für Beamte, die nach dem 11. Februar 2009 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 14 Abs. 3 mit folgenden Maßgaben anzuwenden: § 69h Abs. 3 BeamtVG."

        End Select

    End Function

    ''' <summary>
    ''' Returns the cited pension-rate section for a state name as a multi-line string literal. The
    ''' line breaks, and the tab characters in the index 1 text, are part of the returned value and
    ''' reach the report as written. Index 14 and unmatched names give an empty string.
    ''' </summary>
    Friend Function getRuhegehaltText(bufbundesland As String) As String

        Select Case bufbundesland
            Case PrConst.bundesLand(0)
                Return "§ 14 BeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert.
(3)Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird; die Minderung des Ruhegehalts darf 10,8 vom Hundert nicht übersteigen."
            Case PrConst.bundesLand(1)
                Return "§ 27  LBeamtVGBW
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 19), insgesamt jedoch höchstens 71,75 Prozent. 

(2) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das der Beamte

1.	vor Ablauf des Monats, in dem er die für ihn geltende gesetzliche Altersgrenze erreicht, nach 
	§ 40 Abs. 1 Satz 1 Nr. 1 und Satz 2 LBG in den Ruhestand versetzt wird,
2. 	vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, nach 
	§ 40 Abs. 1 Satz 1 Nr. 2 LBG in den Ruhestand versetzt wird,
3.	vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem
	Dienstunfall beruht, in den Ruhestand versetzt wird.

Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case PrConst.bundesLand(2)
                Return "Art 26 BayBeamtVG
(1) Das Ruhegehalt wird durch Anwendung eines Vomhundertsatzes (Ruhegehaltssatz) auf die ruhegehaltfähigen Bezüge (Art. 12) ermittelt. Der Ruhegehaltssatz beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 v.H., insgesamt jedoch höchstens 71,75 v.H. 
(2) Das Ruhegehalt vermindert sich um 3,6 v.H. für jedes Jahr, um das der Beamte oder die Beamtin vor Ablauf des Monats, in dem das 65. Lebensjahr vollendet wird, wegen Dienstunfähigkeit (§ 26 Abs. 1 BeamtStG), die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Der Versorgungsabschlag darf 10,8 v.H. nicht übersteigen."
            Case PrConst.bundesLand(3)
                Return "§ 14 LBeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert. 
(3) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 63. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird; die Minderung des Ruhegehalts darf 10,8 vom Hundert nicht übersteigen."
            Case PrConst.bundesLand(4)
                Return "§ 25 BbgBeamtVG
(1) Das Ruhegehalt wird durch Anwendung eines Prozentsatzes (Ruhegehaltssatz) auf die ruhegehaltfähigen Bezüge (§ 13) ermittelt. Der Ruhegehaltssatz beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent, insgesamt jedoch höchstens 71,75 Prozent.
(2) Das Ruhegehalt vermindert sich um einen Versorgungsabschlag in Höhe von 3,6 Prozent für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case PrConst.bundesLand(5)
                Return "§ 16 BremBeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert. 
(2) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case PrConst.bundesLand(6)
                Return "§ 16 HmbBeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert (dieser Höchstruhegehaltssatz wird nach einer ruhegehaltfähigen Dienstzeit von 40 Jahren erreicht). 
(2) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case PrConst.bundesLand(7)
                Return "§ 14 HBeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert. 
(3) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case PrConst.bundesLand(8)
                Return "§ 14 LBeamtVG M-V
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 Prozent.
(3) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case PrConst.bundesLand(9)
                Return "§ 16 NBeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 Prozent. 
(2) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das eine Beamtin oder ein Beamter vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen. "
            Case PrConst.bundesLand(10)
                Return "§ 16 LBeamtVG NRW
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 Prozent. 
(2) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."

            Case PrConst.bundesLand(11)
                Return "§ 24 LBeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 v. H. der ruhegehaltfähigen Dienstbezüge (§ 12), insgesamt jedoch höchstens 71,75 v. H. 
(2) Das Ruhegehalt vermindert sich um 3,6 v. H. für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem das 65. Lebensjahr vollendet wird, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."

            Case PrConst.bundesLand(12)
                Return "§ 14 BeamtVG-ÜSL
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert.
(3) Das Ruhegehalt vermindert sich um 3,6 v.H. für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."

            Case PrConst.bundesLand(13)
                Return "§ 15 SächsBeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 6), insgesamt jedoch höchstens 71,75 Prozent.
(2) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das Beamtevor Ablauf des Monats, in dem sie das 65. Lebensjahr vollenden, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."

            ' Empty Case for index 14: the Select is left without a Return, and the empty string
            ' below is returned.
            Case PrConst.bundesLand(14)

            Case PrConst.bundesLand(15)
                Return "§ 14 BeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert.
(3) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 63. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."

            Case PrConst.bundesLand(16)
                Return "§ 16 SHBeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 % der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 %.
(2) Das Ruhegehalt vermindert sich um 3,6 % für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case PrConst.bundesLand(17)
                Return "§ 21 ThürBeamtVG
(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 12), insgesamt jedoch höchstens 71,75 vom Hundert.
(2) Das Ruhegehalt vermindert sich um einen Versorgungsabschlag von 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."

        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Returns the cited section on pensionable service time for a state name, a heading line
    ''' followed by paragraph (1). Indexes 3, 6, 8, 12 and 15 carry an additional sentence in that
    ''' paragraph. Index 14 and unmatched names give the empty string at the end.
    ''' </summary>
    Friend Function getRuhegehaltDienstzeitText(bufbundesland As String) As String

        Select Case bufbundesland
            Case PrConst.bundesLand(0)
                Return "§ 6 LBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(1)
                Return "§ 21  LBeamtVGBW
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(2)
                Return "Art 14
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(3)
                Return "§ 6 LBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case PrConst.bundesLand(4)
                Return "§ 14 BbgBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(5)
                Return "§ 6 BremBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(6)
                Return "§ 6 HmbBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case PrConst.bundesLand(7)
                Return "§ 6 HBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(8)
                Return "§ 6 LBeamtVG M-V
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case PrConst.bundesLand(9)
                Return "§ 6 NBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(10)
                Return "§ 6 LBeamtVG NRW
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(11)
                Return "§ 13 LBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(12)
                Return "§ 6 BeamtVG-ÜSL
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case PrConst.bundesLand(13)
                Return "§ 7 SächsBG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(14)

            Case PrConst.bundesLand(15)
                Return "§ 6 BeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case PrConst.bundesLand(16)
                Return "§ 6 SHBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case PrConst.bundesLand(17)
                Return "§ 13 ThürBeamtVG
(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Returns the cited Zurechnungszeit section for a state name, again a heading line followed by
    ''' paragraph text inside one multi-line literal. Index 14 has an empty Case, and it and
    ''' unmatched names return the empty string below.
    ''' </summary>
    Friend Function getZurechnungText(bufbundesland As String) As String

        Select Case bufbundesland
            Case PrConst.bundesLand(0)
                Return "§ 13 BeamtVG
(1) Ist der Beamte vor Vollendung des sechzigsten Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des sechzigsten Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case PrConst.bundesLand(1)
                Return "§ 26 LBeamtVGBW 
Ist der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des (60.Lebensjahres, soweit) diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet (Zurechnungszeit)."
            Case PrConst.bundesLand(2)
                Return "Art. 23 BayBeamtVG
(1)Ist der Beamte oder die Beamtin vor Vollendung des 62. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt worden, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 62. Lebensjahres für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet, soweit sie nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird."
            Case PrConst.bundesLand(3)
                Return "§ 13 LBeamtVG
(1) Ist der Beamte vor Vollendung des sechzigsten Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des sechzigsten Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case PrConst.bundesLand(4)
                Return "§ 22 BBGBeamtVG
(1) Ist die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt worden, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet, soweit sie nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird"
            Case PrConst.bundesLand(5)
                Return "§ 15 BremBeamtVG
(1) Wird die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case PrConst.bundesLand(6)
                Return "§ 15 HmbBeamtVG
(1) Wird die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case PrConst.bundesLand(7)
                Return "§ 7 HBeamtVG
(4) Ist die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case PrConst.bundesLand(8)
                Return "§ 13 LBeamtVG M-V
(1) Ist der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case PrConst.bundesLand(9)
                Return "§ 15 NBeamtVG
(1) Wird die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt, so wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case PrConst.bundesLand(10)
                Return "§ 15 LBeamtVG NRW
(1) Ist die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt worden, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet, soweit sie nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird."

            Case PrConst.bundesLand(11)
                Return "§ 21 LBeamtVG
(1) Ist die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt worden, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet, soweit sie nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird."

            Case PrConst.bundesLand(12)
                Return "§ 13 BeamtVG-ÜSL
(1) Ist der Beamte vor Vollendung des sechzigsten Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des sechzigsten Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Drittel hinzugerechnet."

            Case PrConst.bundesLand(13)
                Return "§ 14 SächsBeamtVG
(1) Sind Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten,wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigenDienstzeit zu zwei Dritteln hinzugerechnet."

            Case PrConst.bundesLand(14)

            Case PrConst.bundesLand(15)
                Return "§ 13 BeamtVG
(1) Ist der Beamte vor Vollendung des sechzigsten Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des sechzigsten Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."

            Case PrConst.bundesLand(16)
                Return "§ 15 SHBeamtVG
(1) Wird die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case PrConst.bundesLand(17)
                Return "§ 20 ThürBeamtVG
(1) Ist der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
        End Select
        Return ""
    End Function

    Friend Function getBAZText(bufbundesland As String) As String

        ' The person table is queried first. When no row has BeamterAufZeit set, the text is empty
        ' for every state and the Select is not reached. The query runs on each call, once per
        ' report that has the baztext parameter.
        If GlobalVars.hpr5Conn.CallSQL("SELECT Count(*) FROM person WHERE BeamterAufZeit=true", True, False) = 0 Then Return ""

        Select Case bufbundesland
            Case PrConst.bundesLand(0)
                Return "§ 66 BeamtVG
(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert"
            Case PrConst.bundesLand(1)
                Return "§ 73 LBeamtVGBW
(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit 33,48345 Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstsatz von 71,75 Prozent. § 27 Abs. 2 findet Anwendung."
            Case PrConst.bundesLand(2)
                Return "Art 28
Für Beamte und Beamtinnen auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter oder Beamtin auf Zeit 35 v.H. der ruhegehaltfähigen Bezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter oder Beamtin auf Zeit um 1,91333 v.H. der ruhegehaltfähigen Bezüge bis zum Höchstruhegehaltssatz von 71,75 v.H."
            Case PrConst.bundesLand(3)
                Return "§ 66 LBeamtVG
(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert."
            Case PrConst.bundesLand(4)
                Return "§ 27 BbgBeamtVG
(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt der Ruhegehaltssatz, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin auf Zeit oder als Beamter auf Zeit 35 Prozent der ruhegehaltfähigen Bezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin auf Zeit oder als Beamter auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Bezüge bis zum Höchstruhegehaltssatz von 71,75 Prozent."
            Case PrConst.bundesLand(5)
                Return "§ 78 BremBeamtVG
(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert;"
            Case PrConst.bundesLand(6)
                Return "§ 77 HmbBeamtVG
(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert;"
            Case PrConst.bundesLand(7)
                ' ChrW(160) inserts non-breaking spaces between numbers and the words next to
                ' them, so a line wrap cannot separate them. The literal is therefore split and
                ' joined with & here and for indexes 9 and 13.
                Return "§ 17 HBeamtVG
(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn" & ChrW(160) & "Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht" & ChrW(160) & "Jahren als Beamtin oder Beamter auf Zeit 33,48345" & ChrW(160) & "Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333" & ChrW(160) & "Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75" & ChrW(160) & "Prozent."

            Case PrConst.bundesLand(8)
                Return "§ 66 LBeamtVG M-V
(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit 35 Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 Prozent."
            Case PrConst.bundesLand(9)
                Return "§ 78 NBeamtVG
(2)" & ChrW(160) & "Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren im Beamtenverhältnis auf Zeit 33,48345 Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr im Beamtenverhältnis auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 Prozent."
            Case PrConst.bundesLand(10)
                Return "§ 81 LBeamtVG NRW
(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 Prozent."

            Case PrConst.bundesLand(11)
                Return "§ 83 LBeamtVG
(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 v. H. der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 v. H. der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 v. H."

            Case PrConst.bundesLand(12)
                Return "§ 66 BeamtVG-ÜSL
(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit 33,48345 (6) vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 (3) vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 (3) vom Hundert."
            Case PrConst.bundesLand(13)
                Return "§ 61 SächsBG
(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt der Ruhegehaltssatz, wenn es für sie günstiger ist, nach einer Amtszeit von sieben Jahren als Beamte auf Zeit" & ChrW(160) & "33,48" & ChrW(160) & "Prozent und steigt mit jedem weiteren vollen Amtsjahr als Beamte auf Zeit um" & ChrW(160) & "1,91333" & ChrW(160) & "Prozent bis zum Höchstruhegehaltssatz von 71,75" & ChrW(160) & "Prozent."

            Case PrConst.bundesLand(14)

            Case PrConst.bundesLand(15)
                Return "§ 66 BeamtVG
(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert."

            Case PrConst.bundesLand(16)
                Return "§ 77 SHBeamtVG
(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 % der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 % der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 %."
            Case PrConst.bundesLand(17)
                Return "§ 77 ThürBeamtVG
(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt der Ruhegehaltssatz, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit 33,48345 vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert."

        End Select
        ' Reached by index 14, whose Case is empty, and by names that match no Case.
        Return ""
    End Function
End Module

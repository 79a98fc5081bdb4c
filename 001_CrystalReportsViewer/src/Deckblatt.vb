''' <summary>
''' Resolves a chosen report name to an .rpt path, applies a database logon to a report document's
''' tables, and fills its parameter fields, and it also supplies state-specific German legal
''' paragraphs that some of those parameters carry. fillCMBDeckblatt offers the display-name
''' constants, getReportFileNameDB turns the chosen one into a file path, setLogonInfo gives the
''' main report and every subreport one shared logon, and putRepParamsDB gives each parameter either
''' its stored setting or a name-based default. The per-state text functions pick their wording by
''' comparing a key with the entries of TechnRentnerZuVersorgungsempfaenger.bundesLand.
''' getBesoldungText and getMindestVersText also read the module fields bundesland, dt and stichtag,
''' which only getData writes, so their output reflects the last getData run. putRepParamsDB appends
''' values, so each loaded document should go through it only once.
''' </summary>
Module deckblatt
    ''' <summary>
    ''' These texts are the combo box items, the keys that getReportFileNameDB resolves, and the
    ''' value saved in My.Settings.LetztesDeckblatt. Changing one text affects all three uses.
    ''' </summary>
    Private Const crxFormel As String = "Formelwerk"
    ''' <summary>
    ''' It maps to HPRRGPR.rpt and is always listed. Its text is also the start of crxHPRBeamt, but
    ''' getReportFileNameDB matches whole strings, so neither name ever resolves to the other's
    ''' file.
    ''' </summary>
    Private Const crxHPRDyn As String = "PR Rechengrundlagen"
    ''' <summary>
    ''' This is the only display name visible outside the module.
    ''' </summary>
    Friend Const crxHPRBeamt As String = "PR Rechengrundlagen Beamtenrecht"
    ''' <summary>
    ''' Listed unconditionally between the PR entries and the ATZ group, and resolved to
    ''' PRAbwMandant.rpt.
    ''' </summary>
    Private Const crxHPRMandant As String = "PR Abweichungen Mandant"
    ''' <summary>
    ''' The three ATZ names appear in the list only while glob_atz is True at the first fill, and
    ''' they map to ATZVM.rpt, ATZIDWA.rpt and ATZIDWE.rpt in that order.
    ''' </summary>
    Private Const crxATZVers As String = "ATZ versicherungsmathematisch"
    Private Const crxATZIDWA As String = "ATZ IDW Abfindungscharakter"
    Private Const crxATZIDWE As String = "ATZ IDW Entlohnungscharakter"
    ''' <summary>
    ''' Added second, straight after crxFormel, and resolved to FormelwerkTWV.rpt.
    ''' </summary>
    Private Const crxFormelTWV As String = "Formelwerk Teilwertverfahren"
    ''' <summary>
    ''' Resolved to FormelwerkMTW.rpt. The file name ends in MTW while the constant ends in MTV, so
    ''' search for both spellings when renaming either one.
    ''' </summary>
    Private Const crxFormelMTV As String = "Formelwerk mod. Teilwertverfahren"
    ''' <summary>
    ''' Offered only when glob_Jubilaeum is True at the first fill. Its file is FormelJUBi.rpt.
    ''' </summary>
    Private Const crxFormelJUB As String = "Jubiläumsrückstellung Barwert"
    ''' <summary>
    ''' Always the last item in the list, resolved to FormelwerkVMW.rpt.
    ''' </summary>
    Private Const crxFormelVMW As String = "Vermögenswert bei Arbeitgeberwechsel"

    ''' <summary>
    ''' This is module-wide state shared by every caller, and in this file only getData assigns it.
    ''' stichtag keeps DateTime.MinValue until then.
    ''' </summary>
    Private bundesland, dt As String
    ''' <summary>
    ''' getMindestVersText compares this value against the BW cutoff, and getData copies it into dt
    ''' when besTab asks for the Stichtag. Both uses therefore see whatever the last getData call
    ''' stored.
    ''' </summary>
    Private stichtag As DateTime

    ''' <summary>
    ''' This fills the parameter fields of a Crystal report document. The document arrives as
    ''' Object, so every member call here is late-bound and resolves at run time. cmbCRXSeitenzahl
    ''' is the page-number option text and chkDruckDatum the print-date flag. version may be
    ''' Nothing.
    ''' </summary>
    Friend Function putRepParamsDB(ByVal reportDocument As Object, ByVal cmbCRXSeitenzahl As String, ByVal chkDruckDatum As Boolean, ByVal version As HPRVersion)
        ' Declared without a type, these variables are Object. Each For Each below therefore walks
        ' a Crystal collection through late binding, and a misspelled member name fails only at
        ' run time.
        Dim fld, subrep, obj

        'entwicklung
        If isEntwUmgebung Then
            ' isEntwUmgebung limits this walk over the report objects to the development setup. It
            ' runs before any parameter gets a value.
            For Each obj In reportDocument.ReportDefinition.ReportObjects
                ' The class name is compared as a string because obj is late-bound. Only objects
                ' whose runtime type is named exactly TextObject reach the font check.
                If obj.GetType.Name = "TextObject" Then
                    If "Tahoma" <> obj.Font.FontFamily.Name Then
                    End If
                End If
            Next
            For Each subrep In reportDocument.Subreports
                For Each obj In reportDocument.ReportDefinition.ReportObjects
                    If obj.GetType.Name = "TextObject" Then
                        If "Tahoma" <> obj.Font.FontFamily.Name Then
                        End If
                    End If
                Next
            Next
        End If

        ' This runs once per fill, before the first lookup in the loop below.
        resetBewertungsverfahren()

        ' Each parameter first takes the value that rechengrundlagen.getSettetRG returns for its
        ' name. Only when that value is an empty string does the name-based default below apply.
        For Each fld In reportDocument.ParameterFields
            ' fldnm keeps the parameter name's original case. The default branch lowers it before
            ' matching, the stored-value branch matches it as is, and getSettetRG receives it
            ' unchanged.
            Dim fldnm As String = fld.Name
            'ErmittlungGRV sonst wird die Tabelle nicht erkannt
            Dim buf As String = rechengrundlagen.getSettetRG(fldnm, "")
            ' An empty result selects the name-based defaults, and any other result takes the
            ' stored path, even one made only of spaces. For example, a stored value of three
            ' spaces is not empty, so it goes to Case Else, is trimmed, and reaches the report as
            ' an empty string instead of the default.
            Select Case buf
                Case ""
                    'wenn nix in der Tabelle ist
                    Select Case fldnm.ToLower
                        ' This passes the current value of the global glob_beamt. The report sees
                        ' the flag as it stands at fill time, not as it stood when the combo box
                        ' was filled.
                        Case "glob_beamt"
                            fld.CurrentValues.AddValue(glob_beamt)
                        ' A case with no statement still matters. Without it the parameter would
                        ' fall to Case Else below and get an empty string, zero or False; here it
                        ' gets no current value at all. The other cases marked 'bleibt leer' work
                        ' the same way.
                        Case "besttabzum"
                            'bleibt leer
                        Case ("SEITENZAHL").ToLower
                            ' The page-number choice maps to two flags. "Unterdrücken" gives
                            ' SEITENZAHL False and SEITENZAHLFORT False. "Fortlaufend" gives True
                            ' and True. Any other text, including an empty one, gives True and
                            ' False.
                            Select Case cmbCRXSeitenzahl
                                Case "Unterdrücken"
                                    fld.CurrentValues.AddValue(False)
                                Case "Fortlaufend"
                                    fld.CurrentValues.AddValue(True)
                                Case Else
                                    fld.CurrentValues.AddValue(True)
                            End Select

                        ' This flag reads the same combo text as SEITENZAHL. A new page-number
                        ' option therefore needs a branch in both cases to keep the pair
                        ' consistent.
                        Case ("SEITENZAHLFORT").ToLower
                            Select Case cmbCRXSeitenzahl
                                Case "Unterdrücken"
                                    fld.CurrentValues.AddValue(False)
                                Case "Fortlaufend"
                                    fld.CurrentValues.AddValue(True)
                                Case Else
                                    fld.CurrentValues.AddValue(False)
                            End Select

                        ' The check box state goes in as a Boolean, so the parameter is True
                        ' exactly when the box was checked.
                        Case ("DRUCKDATUM").ToLower
                            fld.CurrentValues.AddValue(chkDruckDatum)

                        ' When version is Nothing the parameter still gets a value, the empty
                        ' string.
                        Case ("VERSION").ToLower
                            ' getHPR is called only when a version object exists, which keeps the
                            ' member call off a Nothing reference.
                            If Not version Is Nothing Then
                                fld.CurrentValues.AddValue(version.getHPR)
                            Else
                                fld.CurrentValues.AddValue("")
                            End If
                        ' The forecast flags are False whenever nothing is stored for them.
                        Case "prognosebeiAkt".ToLower
                            fld.CurrentValues.AddValue(False)
                        Case "prognosebeila".ToLower
                            fld.CurrentValues.AddValue(False)
                        Case "prognosebeijubi".ToLower
                            fld.CurrentValues.AddValue(False)
                        Case "prognosebeiatz".ToLower
                            fld.CurrentValues.AddValue(False)
                        Case "ehemaktschonratierlich".ToLower
                            'bleibt leer
                        Case "modrt".ToLower
                            'bleibt leer
                        Case "mindesverstext".ToLower
                            'bleibt leer
                        Case "ruhegehalttext".ToLower
                            'bleibt leer
                        Case "anhebungpa_ir".ToLower
                            ' Unlike the stored-value path, this text is built anew on every fill,
                            ' because the callee queries the state from the database each time.
                            ' For BE and SH it yields an empty string, which is still added as a
                            ' value, unlike the 'bleibt leer' names.
                            fld.CurrentValues.AddValue(getAbschlagsAlterDienstunfähigkeitText)
                        Case "45djtext".ToLower
                            'bleibt leer
                        Case "besoldungtext".ToLower
                            ' bundesland and dt are module fields that only getData sets, and this
                            ' loop does not call getData. The text reflects the last getData call;
                            ' before any call both fields are Nothing and the sentence has empty
                            ' gaps.
                            fld.CurrentValues.AddValue(getBesoldungText)
                        ' Like the other 'bleibt leer' names, rgfdienstzeit gets a value only when
                        ' a setting is stored for it. In that case the trimmed-text branch further
                        ' down supplies it.
                        Case "rgfdienstzeit".ToLower
                            'bleibt leer
                        Case "zurechnungtext".ToLower
                            'bleibt leer
                        Case "ausgleichszahlung".ToLower
                            ' This value is read under the stored name "Ausgleichsbetrag", not
                            ' under the parameter's own name, and with its own second argument.
                            fld.CurrentValues.AddValue(rechengrundlagen.getSettetRG("Ausgleichsbetrag", "4091"))
                        ' baztext likewise gets no default here, and a stored text still reaches
                        ' it through the trimmed-text branch.
                        Case "baztext".ToLower
                            'bei BAZ bleibt eine leere Zeile übrig
                        Case Else
                            ' A name without its own case gets a neutral value by parameter kind:
                            ' an empty string, zero or False. Kinds other than these three, such
                            ' as date parameters, receive no value here.
                            Dim l As New CRLatebinding
                            ' getEnumValue is given the enum type's full name and the member name
                            ' as strings, and the result is compared with the late-bound
                            ' ParameterValueType.
                            Select Case fld.ParameterValueType
                                ' Case expressions are evaluated in order until one matches. A
                                ' Boolean parameter therefore causes three getEnumValue lookups
                                ' and a string parameter one, for every field that reaches this
                                ' default.
                                Case l.getEnumValue("CrystalDecisions.Shared.ParameterValueKind", "StringParameter")
                                    fld.CurrentValues.AddValue("")
                                Case l.getEnumValue("CrystalDecisions.Shared.ParameterValueKind", "NumberParameter")
                                    fld.CurrentValues.AddValue(0)
                                Case l.getEnumValue("CrystalDecisions.Shared.ParameterValueKind", "BooleanParameter")
                                    fld.CurrentValues.AddValue(False)
                                Case Else
                            End Select

                    End Select

                ' A non-empty stored value always wins over the name-based defaults above,
                ' including for names such as SEITENZAHL, DRUCKDATUM or VERSION. A stored setting
                ' under such a name therefore overrides the combo box choice, the check box or the
                ' version passed in.
                Case Else
                    Select Case fldnm
                        ' This is matched against fldnm as it stands, not against the lowered name
                        ' used in the branch above. The stored text reaches the report only when
                        ' at least one person has AnrSVJahre above zero; otherwise the parameter
                        ' gets an empty string.
                        Case "ErmittlungGRV"
                            ' The count query runs once for each ErmittlungGRV field that has
                            ' stored text, and only then. No other field touches the person table
                            ' in this loop.
                            If hpr5conn.CallSQL("SELECT Count(*) FROM person WHERE AnrSVJahre>0", True, False) > 0 Then
                                fld.CurrentValues.AddValue(buf.ToString.Trim)
                            Else
                                fld.CurrentValues.AddValue("")
                            End If
                        Case Else
                            ' Stored text is trimmed before it is handed to the report.
                            fld.CurrentValues.AddValue(buf.ToString.Trim)
                    End Select
            End Select
        Next

        ' AddValue appends to CurrentValues, so running this twice on one document adds a second
        ' value to each field. Fill a freshly loaded document once. The same object is returned,
        ' typed as Object.
        Return reportDocument


    End Function

    ''' <summary>
    ''' Fills the report chooser in a fixed order and then restores the last saved choice. With
    ''' every global flag False the list holds six names, and with glob_beamt, glob_atz and
    ''' glob_Jubilaeum all True it holds all eleven constants. For example, only glob_atz True gives
    ''' nine items: crxFormel, crxFormelTWV, crxFormelMTV, crxHPRDyn, crxHPRMandant, the three ATZ
    ''' names and crxFormelVMW.
    ''' </summary>
    Friend Sub fillCMBDeckblatt(cmb As ComboBox)
        ' The list is filled only once. Later calls keep the items and the selection, so changes
        ' to glob_beamt, glob_atz or glob_Jubilaeum after the first call do not alter the list.
        If cmb.Items.Count > 0 Then Exit Sub
        ' crxFormel goes in first so that it sits at index 0, the fallback selected when no saved
        ' choice applies.
        cmb.Items.Add(crxFormel)
        cmb.Items.Add(crxFormelTWV)
        cmb.Items.Add(crxFormelMTV)
        cmb.Items.Add(crxHPRDyn)
        ' When present, the Beamtenrecht entry sits directly after crxHPRDyn and moves each later
        ' item down one place. Item positions therefore differ between setups with and without
        ' glob_beamt.
        If glob_beamt Then
            cmb.Items.Add(crxHPRBeamt)
        End If
        cmb.Items.Add(crxHPRMandant)

        ' The ATZ names are added by three separate tests of the same flag, so they appear as a
        ' block of three or not at all.
        If glob_atz Then cmb.Items.Add(crxATZVers)
        If glob_atz Then cmb.Items.Add(crxATZIDWA)
        If glob_atz Then cmb.Items.Add(crxATZIDWE)

        ' When present, crxFormelJUB always sits directly before crxFormelVMW.
        If glob_Jubilaeum Then cmb.Items.Add(crxFormelJUB)
        ' crxFormelVMW is added unconditionally, so the list never ends with an optional entry.
        cmb.Items.Add(crxFormelVMW)
        ' The setting holds the display text, so after a constant above is renamed, an older saved
        ' choice no longer equals any item.
        If My.Settings.LetztesDeckblatt <> "" Then cmb.Text = My.Settings.LetztesDeckblatt

        ' crxFormel is always added first, so index 0 exists whenever this line runs.
        If cmb.Text.Trim = "" Then cmb.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' One logon is applied to every table of the main report and of each subreport: the database
    ''' name from hpr5conn.db, an empty user id and the password from hppw(). No server name is set
    ''' here. The same object is returned.
    ''' </summary>
    Friend Function setLogonInfo(ByVal reportDocument)
        ' CRLatebinding builds the TableLogOnInfo from its full type name at run time, with
        ' Nothing passed as the second argument.
        Dim l As New CRLatebinding
        Dim sr, tl
        Dim ta As Object
        ' A single logon object is built once and handed to every table, so all tables of the main
        ' report and of its subreports get identical connection details.
        ta = l.newObject("CrystalDecisions.Shared.TableLogOnInfo", Nothing)

        ta.ConnectionInfo.DatabaseName = hpr5conn.db
        ta.ConnectionInfo.UserID = ""
        ' hppw() is evaluated once per call. A changed password reaches tables only on the next
        ' setLogonInfo call, not tables already logged on.
        ta.ConnectionInfo.Password = hppw()

        ' This first pass covers only the main report's own tables.
        For Each tl In reportDocument.Database.Tables
            tl.ApplyLogOnInfo(ta)
        Next

        ' Subreport tables live in each subreport's own Database.Tables collection, not in the
        ' main report's, so they need this second pass.
        For Each sr In reportDocument.Subreports
            For Each tl In sr.Database.Tables
                tl.ApplyLogOnInfo(ta)
            Next
        Next

        ' With an untyped parameter and no declared return type, the function returns Object.
        ' Callers get back the very document they passed in.
        Return reportDocument
    End Function
    ''' <summary>
    ''' This maps a display name from fillCMBDeckblatt to its .rpt file in the reportsDB folder
    ''' under getProgramData(). It shows a message box and returns an empty string when the name is
    ''' unknown or the file does not exist, so callers must check for an empty result before
    ''' loading.
    ''' </summary>
    Friend Function getReportFileNameDB(ByVal repname As String) As String
        ' buf carries either the resolved path or, on failure, the message text shown to the user.
        Dim buf As String

        ' Each Case compares repname with one display constant, so a caller must pass exactly a
        ' text that fillCMBDeckblatt adds. An empty repname falls to Case Else and shows the
        ' unknown-name message.
        Select Case repname
            Case crxFormel
                ' Every branch builds getProgramData() plus ReportsDB plus the file name with
                ' IO.Path.Combine, which inserts the separators. For example, crxFormel resolves
                ' to Formelwerk.rpt inside that ReportsDB folder.
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "Formelwerk.rpt")
            Case crxHPRDyn
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "HPRRGPR.rpt")
            ' crxHPRBeamt resolves here even when glob_beamt is False and the combo box does not
            ' offer it, because this lookup does not check the flags.
            Case crxHPRBeamt
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "HPRRGPRBeamt.rpt")
            Case crxHPRMandant
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "PRAbwMandant.rpt")
            Case crxATZVers
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "ATZVM.rpt")
            Case crxATZIDWA
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "ATZIDWA.rpt")
            Case crxATZIDWE
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "ATZIDWE.rpt")
            Case crxFormelTWV
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "FormelwerkTWV.rpt")
            Case crxFormelMTV
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "FormelwerkMTW.rpt")
            Case crxFormelJUB
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "FormelJUBi.rpt")
            Case crxFormelVMW
                buf = IO.Path.Combine(getProgramData(), "ReportsDB", "FormelwerkVMW.rpt")
            Case Else
                ' buf is reused for the message text. The branch returns at once so that text
                ' never reaches the file check below.
                buf = "Unbekanntes Deckblatt: " & repname
                ' The message box is modal, so the caller stays blocked until the user closes it
                ' and only then receives the empty string.
                MsgBox(buf, MsgBoxStyle.Information, "")
                Return ""
        End Select
        ' Only the file's existence is checked here; its content is not.
        If Not System.IO.File.Exists(buf) Then
            ' buf is overwritten with the message, which quotes the full expected path so the user
            ' can see which folder was searched.
            buf = "Die Datei " & buf & " ist nicht vorhanden"
            MsgBox(buf, MsgBoxStyle.Information, "")
            Return ""
        End If
        ' This is reached only for a known name whose file exists.
        Return buf
    End Function

    ''' <summary>
    ''' This reads only the first row of RechengrundlagenAllgemein, so an empty table fails at
    ''' Rows(0). The "" &amp; prefix turns a DBNull bundesland or besTab into an empty string.
    ''' Stichtag has no such guard, so a null Stichtag fails the assignment.
    ''' </summary>
    Private Sub getData()
        ' The query selects the whole table without a filter or an ordering, and only the first
        ' returned row is read below.
        Dim ds As New clsMultiDS("SELECT Stichtag, besTab, bundesland FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", hpr5conn, False)
        bundesland = "" & ds.DataTable("RechengrundlagenAllgemein").Rows(0).Item("bundesland")
        dt = "" & ds.DataTable("RechengrundlagenAllgemein").Rows(0).Item("besTab")
        ' Item returns Object, and assigning it to a DateTime converts it implicitly.
        stichtag = ds.DataTable("RechengrundlagenAllgemein").Rows(0).Item("stichtag")

        ' When besTab contains "zum Stichtag", dt is replaced by the Stichtag converted to text in
        ' the current culture, and a Stichtag at midnight converts without a time part. Otherwise
        ' dt keeps the besTab text as read. getMindestVersText later passes dt to CDate for MV,
        ' NRW and THÜ, so for those states it must parse as a date.
        If dt.Contains("zum Stichtag") Then
            dt = stichtag
        End If
    End Sub

    ''' <summary>
    ''' This builds the salary-table sentence from bundesland and dt, and only the exact text "Bund"
    ''' selects the federal wording. For example, "Bund" gives "... zum &lt;dt&gt; des Bundes
    ''' verwendet.", while any other value, including an empty one, gives "... des Bundeslandes
    ''' &lt;bundesland&gt; verwendet."
    ''' </summary>
    Friend Function getBesoldungText() As String
        ' The sentence is built from a fixed opening and one of two endings, and both endings
        ' splice in dt unchanged.
        Dim sb As New System.Text.StringBuilder

        sb.Append("Zur Ermittlung der Ruhegehaltfähigen Dienstbezüge werden die Besoldungstabellen")

        ' Only a value equal to "Bund" takes the federal ending. For example, bundesland "X" with
        ' dt "Tabelle A" gives "... Besoldungstabellen zum Tabelle A des Bundeslandes X
        ' verwendet."
        If bundesland = "Bund" Then
            sb.Append(" zum " & dt & " des Bundes verwendet.")
        Else
            sb.Append(" zum " & dt & " des Bundeslandes " & bundesland & " verwendet.")
        End If

        Return sb.ToString

    End Function

    ''' <summary>
    ''' The keys are the entries of TechnRentnerZuVersorgungsempfaenger.bundesLand, compared by
    ''' value in the order listed. The trailing comments give the abbreviation used for each index.
    ''' Any value not listed, including an empty string, returns an empty string.
    ''' </summary>
    Friend Function getMindestVersText(ByVal bufbundesland As String) As String
        ' bundesLand(i) is read for each test, and the first Case whose value equals the argument
        ' wins. A duplicated entry in that list would therefore always select the earlier branch.
        Select Case bufbundesland
            ' Bund and BE share this wording.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(0), TechnRentnerZuVersorgungsempfaenger.bundesLand(3) 'Bund, BE
                ' Bund and BE return exactly the same paragraph, so changing it here changes both.
                Return "Das Ruhegehalt beträgt mindestens fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, fünfundsechzig vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für den Ruhestandsbeamten und die Witwe."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(1) 'BW
                ' Unlike MV, NRW and THÜ, BW checks its cutoff against the Stichtag itself. On or
                ' after the cutoff it returns the state wording, and before it only the reference
                ' to the federal rule. stichtag stays DateTime.MinValue until getData has run,
                ' which selects the older text.
                Dim dt1 As Date = DateSerial(2011, 3, 11)
                ' The test is inclusive: a stichtag equal to the cutoff already selects the state
                ' wording, while one a day earlier selects the short reference.
                If stichtag >= dt1 Then
                    Return "§ 27 Abs. 3 LBeamtVGBW: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 19). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 61,4 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 5."
                Else
                    Return "Mindestversorgung gemäß § 14 BeamtVG Abs.4 beachtet"
                End If

            ' BAY, like most states here, returns one fixed paragraph with no date test and no
            ' line breaks.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(2) 'BAY
                Return "Art 26 BayBeamtVG: Das Ruhegehalt beträgt mindestens 35 v.H. der ruhegehaltfähigen Bezüge (Art. 12).2An dessen Stelle treten, wenn dies günstiger ist, 66,5 v.H. der ruhegehaltfähigen Bezüge aus der Endstufe der Besoldungsgruppe A 3."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(4) 'BB
                Return "§ 25 Abs 4. BbgBeamtVG: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge nach § 13 (amtsabhängige Mindestversorgung). An dessen Stelle treten, wenn dies günstiger ist, 66,5 Prozent der ruhegehaltfähigen Bezüge aus der Endstufe der Besoldungsgruppe A 4 (amtsunabhängige Mindestversorgung)."
            ' The HB and HH paragraphs differ only in the law name at their start, so a wording
            ' change usually has to be made in both.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(5) 'HB
                Return "§ 16 Abs. 3 BremBeamtVG: Das Ruhegehalt beträgt mindestens 35 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für die Ruhestandsbeamtin, den Ruhestandsbeamten, die Witwe und den Witwer."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(6) 'HH
                Return "§ 16 Abs. 3 HmbBeamtVG: Das Ruhegehalt beträgt mindestens 35 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für die Ruhestandsbeamtin, den Ruhestandsbeamten, die Witwe und den Witwer."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(7) 'H
                Return "§ 14 Abs. 3 HBeamtVG: Das Ruhegehalt nach Anwendung von Abs. 3 beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge nach § 5. 2An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 62 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 6."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(8) 'MV
                ' This compares dt, not stichtag, against the cutoff, and the cutoff day itself
                ' counts as on or before. CDate parses both dt and the literal with the current
                ' culture, so a dt that holds table text instead of a date throws here.
                If CDate(dt) <= CDate("01.07.2016") Then
                    ' The short reference is returned for a dt on or before the cutoff, and a
                    ' later dt returns the full paragraph below.
                    Return "Mindestversorgung gemäß § 14 Abs. 4 LBeamtVG M-V beachtet"
                Else
                    Return ("§ 14 Abs. 4 LBeamtVG M-V: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für den Ruhestandsbeamten und die Witwe.")
                End If
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(9) 'NDS
                Return "§ 16 Abs. 2 NBeamtVG: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5). 2An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. 3Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für die Ruhestandsbeamtin, den Ruhestandsbeamten, die Witwe und den Witwer."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(10) 'NRW
                ' NRW uses the same dt comparison and cutoff as MV, with the same need for dt to
                ' parse as a date.
                If CDate(dt) <= CDate("01.07.2016") Then
                    ' For NRW the earlier wording is the same paragraph that Bund and BE return,
                    ' and a dt after the cutoff replaces it with the paragraph below.
                    Return "Das Ruhegehalt beträgt mindestens fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, fünfundsechzig vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für den Ruhestandsbeamten und die Witwe."
                Else
                    Return "§ 16 Abs. 3 NBeamtVG: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 61,6 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 5."
                End If
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(11) 'RP
                Return "§ 24 Abs. 2 LBeamtVG: Das Ruhegehalt beträgt mindestens 35 v. H. der ruhegehaltfähigen Dienstbezüge (§ 12). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 v. H. aus der Stufe 7 der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 31,96 Euro für die Ruhestandsbeamtin oder den Ruhestandsbeamten und die Witwe oder den Witwer"
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(12) 'SLD
                Return "§ 14 (4) BeamtVG-ÜSL: Das Ruhegehalt beträgt mindestens fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5).An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, fünfundsechzig vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um sechzig Deutsche Mark für den Ruhestandsbeamten und die Witwe;"
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(13) 'SACH
                Return "§ 15 Abs. 2 SächsBG: Das Ruhegehalt beträgt mindestens 35 Prozent der ruhegehaltfähigen Dienstbezüge (§ 6). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 66,47 Prozent der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4."
            ' ST has an empty Case. A VB Case does not fall through to the next one, so ST does
            ' not share SH's text: it leaves the Select and ends at the final Return with an empty
            ' string.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(14) 'ST
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(15) 'SH
                ' SH gets this text through its own Case only.
                Return "§ 14 BeamtVG Abs. 3: Das Ruhegehalt beträgt mindestens fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, fünfundsechzig vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für den Ruhestandsbeamten und die Witwe"
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(16) 'TH
                Return "Das Ruhegehalt beträgt mindestens 35 % der ruhegehaltfähigen Dienstbezüge (§ 5). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 % der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 30,68 Euro für die Ruhestandsbeamtin oder den Ruhestandsbeamten und die Witwe oder den Witwer"
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(17) 'THÜ
                ' THÜ has its own cutoff. A dt on or before it gives the A 4 wording, and a later
                ' one gives the A 6 wording.
                If CDate(dt) <= CDate("01.01.2016") Then
                    ' The boundary is inclusive here too, so a dt equal to the cutoff still gets
                    ' this first wording.
                    Return "§ 21 Abs. 4 ThürBeamtVG: Das Ruhegehalt beträgt mindestens 35 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 12). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 65 vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 4. Die Mindestversorgung nach Satz 2 erhöht sich um 31 Euro für den Ruhestandsbeamten und die  Witwe."
                Else
                    Return "§ 21 Abs. 4 ThürBeamtVG: Das Ruhegehalt beträgt mindestens 35 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 12). An die Stelle des Ruhegehalts nach Satz 1 treten, wenn dies günstiger ist, 59,15 vom Hundert der jeweils ruhegehaltfähigen Dienstbezüge aus der Endstufe der Besoldungsgruppe A 6. Die Mindestversorgung nach Satz 2 erhöht sich um 31 Euro für den Ruhestandsbeamten und die Witwe"
                End If
        End Select
        ' This is reached for every state value that no case above returns for.
        Return ""
    End Function
    ''' <summary>
    ''' This takes no parameter and reads the state from the database instead. Bund, ST and any
    ''' value not listed fall to Case Else and get the federal BeamtVG wording. BE and SH return an
    ''' empty string.
    ''' </summary>
    Friend Function getAbschlagsAlterDienstunfähigkeitText() As String
        ' This reads the state from the database on every call and never uses the module fields
        ' that getData fills.
        Dim bufbundesland = TechnRentnerZuVersorgungsempfaenger.getBundesland(hpr5conn)
        ' The value comes from getBundesland rather than an argument, so callers cannot choose the
        ' state. Each call produces the text for whatever the database holds at that moment.
        Select Case bufbundesland
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(1) 'BW
                Return "Für Beamte, die wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 14 Abs. 3 mit § 69h Abs. 3.LBeamtVG anzuwenden."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(2) 'BAY
                Return "Für Beamte und Beamtinnen, die vor dem 1. Januar 2024 wegen Dienstunfähigkeit (§ 26 Abs. 1 BeamtStG), die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist Art. 26 Abs. 2 Satz 1 Nr. 3 mit der Maßgabe anzuwenden, dass an die Stelle des 65. Lebensjahres, folgende Altersgrenzen treten: Art 106 Abs. 3 BayBeamtVG."
            ' BE returns an empty string explicitly. Without this Case it would fall to Case Else
            ' and get the federal wording.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(3) 'BE
                Return ""
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(4) 'BB
                Return "Für Beamtinnen und Beamte, die nach dem 31. Dezember 2013 und vor dem 1. Januar 2024 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, gilt Folgendes: § 25 Absatz 2 Satz 1 Nummer 3 ist mit der Maßgabe anzuwenden, dass an die Stelle der Vollendung des 65. Lebensjahres das Erreichen folgenden Lebensalters tritt: § 88 Abs 3 BbgBeamtVG."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(5) 'HB
                Return "Für Beamtinnen und Beamte, die wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, vor dem 1. Januar 2024 in den Ruhestand versetzt werden, ist § 16 Absatz 2 mit folgenden Maßgaben anzuwenden: In Satz 1 Nummer 3 tritt an die Stelle der Vollendung des 65. Lebensjahres: § 95 Abs 3  1. BremBeamtVG."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(6) 'HH
                Return "Für Beamtinnen und Beamte, die nach dem 31.01.10 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 16 Absatz 2 Satz 1 Nummer 3 mit folgenden Maßgaben anzuwenden:: § 89 Abs 3  2. HambBeamtVG."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(7) 'H
                Return "Für Beamtinnen und Beamte, die nach dem 31. Dezember 2010 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 14 Abs. 3 mit folgenden Maßgaben anzuwenden: § 80 Abs 3 2. DRModG."
            ' MV returns only a short citation, not a full sentence like its neighbours.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(8) 'MV
                Return "§ 69h Abs. 3 LBeamtVG M-V."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(9) 'NDS
                ' This text begins with a space, as does the TH text further down, and that space
                ' reaches the report parameter unchanged.
                Return " Für Beamtinnen und Beamte, die vor dem 1. Januar 2024 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 16 Abs. 2 mit der Maßgabe anzuwenden, dass in § 16 Abs. 2 Satz 1 Nr. 3 an die Stelle der Vollendung des 65. Lebensjahres das Erreichen folgenden Lebensalters tritt: § 90  Abs 4 NBeamtVG."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(10) 'NRW
                Return "Für Beamtinnen und Beamte, die nach dem 30. Juni 2016 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 16 Absatz 2 Satz 1 Nummer 3 mit der Maßgabe anzuwenden, dass an die Stelle der Vollendung des 65. Lebensjahres, wenn sie nach dem 31. Dezember 2015 und vor dem 1. Januar 2025 in den Ruhestand versetzt werden: § 69f Abs 2 LBeamtVG NRW."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(11) 'RP
                Return "Für Beamtinnen und Beamte, die nach dem 24. Juni 2015 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 24 Abs. 2 Satz 1 Nr. 3 mit der Maßgabe anzuwenden, dass an die Stelle des vollendeten 65. Lebensjahres das Erreichen folgenden Lebensalters tritt: § 97a Abs 3 LBeamtVG RP."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(12) 'SLD
                Return "Für Beamte, die vor dem 1. Januar 2024 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 14 Abs.3 Nr.3 mit der Maßgabe anzuwenden, dass an die Stelle des 65. Lebensjahres das Erreichen folgenden Lebensalters tritt: § 69f Abs 3 SBeamtVG."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(13) 'SACH
                Return "Für Beamte, die nach dem 31. Dezember 2011 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 17c Abs. 2 Satz 1 Nr. 3 mit folgenden Maßgaben anzuwenden:   an die Stelle der Vollendung des 65. Lebensjahres tritt, wenn der Beamte vor dem 1. Januar 2024 in den Ruhestand versetzt wird, die Vollendung des nach nachfolgender Tabelle maßgeblichen Lebensalters: § 17o Abs 4 1. SächsGVBI."
            ' SH, like BE, is kept out of Case Else by this explicit empty result.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(15) 'SH
                Return ""
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(16) 'TH
                Return " Für Beamtinnen und Beamte, die nach dem 31. März 2009 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 16 Abs. 2 Satz 1 Nr. 4 mit folgenden Maßgaben anzuwenden: § 88 Abs 2 SHBeamtVG."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(17) 'THÜ
                Return "Für Beamte, die nach dem Inkrafttreten dieses Gesetzes wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 21 Abs. 2 Satz 1 Nr. 2 mit folgenden Maßgaben anzuwenden: § 92 ThürBeamtVG."
            ' Bund at index 0 and ST at index 14 have no Case of their own, so both land here, as
            ' does any value from the database that matches no listed entry.
            Case Else
                Return "Für Beamte, die nach dem 11. Februar 2009 wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden, ist § 14 Abs. 3 mit folgenden Maßgaben anzuwenden: § 69h Abs. 3 BeamtVG."
        End Select
    End Function
    ''' <summary>
    ''' This returns the state's pension-rate paragraphs joined by vbNewLine, and the BW text also
    ''' indents its list items with vbTab. An unlisted value returns an empty string.
    ''' </summary>
    Friend Function getRuhegehaltText(ByVal bufbundesland As String) As String
        ' Each result is the provision's heading, a vbNewLine, and then the quoted paragraphs,
        ' each further paragraph preceded by vbNewLine. A caller that splits on line breaks gets
        ' the heading as the first line.
        Select Case bufbundesland
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(0) 'Bund
                Return "§ 14 BeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert." + vbNewLine +
                        "(3)Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird; die Minderung des Ruhegehalts darf 10,8 vom Hundert nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(1) 'BW
                ' BW alone uses a double vbNewLine between its parts, which gives blank lines, and
                ' a vbTab after each item number so its continuation lines start with a tab. For
                ' example, item 1 spans two lines: "1." plus a tab and text, then a tab and the
                ' rest.
                Return "§ 27  LBeamtVGBW" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 19), insgesamt jedoch höchstens 71,75 Prozent. " + vbNewLine + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das der Beamte" + vbNewLine + vbNewLine +
                        "1." + vbTab + "vor Ablauf des Monats, in dem er die für ihn geltende gesetzliche Altersgrenze erreicht, nach " + vbNewLine +
                        vbTab + "§ 40 Abs. 1 Satz 1 Nr. 1 und Satz 2 LBG in den Ruhestand versetzt wird," + vbNewLine +
                        "2. " + vbTab + "vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, nach " + vbNewLine +
                        vbTab + "§ 40 Abs. 1 Satz 1 Nr. 2 LBG in den Ruhestand versetzt wird," + vbNewLine +
                        "3." + vbTab + "vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem" + vbNewLine +
                        vbTab + "Dienstunfall beruht, in den Ruhestand versetzt wird." + vbNewLine + vbNewLine +
                        "Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(2) 'BAY
                Return "Art 26 BayBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt wird durch Anwendung eines Vomhundertsatzes (Ruhegehaltssatz) auf die ruhegehaltfähigen Bezüge (Art. 12) ermittelt. Der Ruhegehaltssatz beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 v.H., insgesamt jedoch höchstens 71,75 v.H. " + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um 3,6 v.H. für jedes Jahr, um das der Beamte oder die Beamtin vor Ablauf des Monats, in dem das 65. Lebensjahr vollendet wird, wegen Dienstunfähigkeit (§ 26 Abs. 1 BeamtStG), die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Der Versorgungsabschlag darf 10,8 v.H. nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(3) 'BE
                Return "§ 14 LBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert. " + vbNewLine +
                        "(3) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 63. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird; die Minderung des Ruhegehalts darf 10,8 vom Hundert nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(4) 'BB
                Return "§ 25 BbgBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt wird durch Anwendung eines Prozentsatzes (Ruhegehaltssatz) auf die ruhegehaltfähigen Bezüge (§ 13) ermittelt. Der Ruhegehaltssatz beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent, insgesamt jedoch höchstens 71,75 Prozent." + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um einen Versorgungsabschlag in Höhe von 3,6 Prozent für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(5) 'HB
                Return "§ 16 BremBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert. " + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(6) 'HH
                Return "§ 16 HmbBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert (dieser Höchstruhegehaltssatz wird nach einer ruhegehaltfähigen Dienstzeit von 40 Jahren erreicht). " + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(7) 'H
                Return "§ 14 HBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert. " + vbNewLine +
                        "(3) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(8) 'MV
                Return "§ 14 LBeamtVG M-V" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 Prozent." + vbNewLine +
                        "(3) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(9) 'NDS
                Return "§ 16 NBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 Prozent. " + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das eine Beamtin oder ein Beamter vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen. "
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(10) 'NRW
                Return "§ 16 LBeamtVG NRW" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 Prozent. " + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(11) 'RP
                Return "§ 24 LBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 v. H. der ruhegehaltfähigen Dienstbezüge (§ 12), insgesamt jedoch höchstens 71,75 v. H. " + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um 3,6 v. H. für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem das 65. Lebensjahr vollendet wird, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(12) 'SLD
                Return "§ 14 BeamtVG-ÜSL" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert." + vbNewLine +
                        "(3) Das Ruhegehalt vermindert sich um 3,6 v.H. für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(13) 'SACH
                Return "§ 15 SächsBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 Prozent der ruhegehaltfähigen Dienstbezüge (§ 6), insgesamt jedoch höchstens 71,75 Prozent." + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um 3,6 Prozent für jedes Jahr, um das Beamtevor Ablauf des Monats, in dem sie das 65. Lebensjahr vollenden, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt werden. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            ' ST matches here but has no statements, so it reaches the final Return and gets an
            ' empty string.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(14) 'ST

            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(15) 'SH
                ' SH uses the same heading as the Bund case but quotes a different age in
                ' paragraph (3), so the two cases are not interchangeable.
                Return "§ 14 BeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 vom Hundert." + vbNewLine +
                        "(3) Das Ruhegehalt vermindert sich um 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 63. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(16) 'TH
                Return "§ 16 SHBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 % der ruhegehaltfähigen Dienstbezüge (§ 5), insgesamt jedoch höchstens 71,75 %." + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um 3,6 % für jedes Jahr, um das die Beamtin oder der Beamte vor Ablauf des Monats, in dem sie oder er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(17) 'THÜ
                Return "§ 21 ThürBeamtVG" + vbNewLine +
                        "(1) Das Ruhegehalt beträgt für jedes Jahr ruhegehaltfähiger Dienstzeit 1,79375 vom Hundert der ruhegehaltfähigen Dienstbezüge (§ 12), insgesamt jedoch höchstens 71,75 vom Hundert." + vbNewLine +
                        "(2) Das Ruhegehalt vermindert sich um einen Versorgungsabschlag von 3,6 vom Hundert für jedes Jahr, um das der Beamte vor Ablauf des Monats, in dem er das 65. Lebensjahr vollendet, wegen Dienstunfähigkeit, die nicht auf einem Dienstunfall beruht, in den Ruhestand versetzt wird. Die Minderung des Ruhegehalts darf 10,8 Prozent nicht übersteigen."
        End Select
        ' This is reached for ST and for any key that matches no entry of bundesLand.
        Return ""
    End Function
    ''' <summary>
    ''' This uses the same key scheme as getMindestVersText, and an unlisted value returns an empty
    ''' string.
    ''' </summary>
    Friend Function getRuhegehaltDienstzeitText(ByVal bufbundesland As String) As String
        ' Every listed state returns a heading line and one paragraph joined by vbNewLine. Some
        ' states add one more sentence at the end of that paragraph.
        Select Case bufbundesland
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(0) 'Bund
                ' The Bund case returns the same heading as BE, so a report cannot tell the two
                ' apart from the heading alone.
                Return "§ 6 LBeamtVG" + vbNewLine +
        "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(1) 'BW
                Return "§ 21  LBeamtVGBW" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(2) 'BAY
                ' BAY's heading names only the article, without a law name, unlike the
                ' neighbouring cases.
                Return "Art 14" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(3) 'BE
                Return "§ 6 LBeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(4) 'BB
                Return "§ 14 BbgBeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(5) 'HB
                Return "§ 6 BremBeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(6) 'HH
                Return "§ 6 HmbBeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(7) 'H
                Return "§ 6 HBeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(8) 'MV
                Return "§ 6 LBeamtVG M-V" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(9) 'NDS
                Return "§ 6 NBeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(10) 'NRW
                Return "§ 6 LBeamtVG NRW" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(11) 'RP
                Return "§ 13 LBeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(12) 'SLD
                Return "§ 6 BeamtVG-ÜSL" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(13) 'SACH
                Return "§ 7 SächsBG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            ' ST has no statements, so it drops through to the empty result at the end.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(14) 'ST

            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(15) 'SH
                Return "§ 6 BeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat. Dies gilt nicht für die Zeit vor der Vollendung des 17. Lebensjahres."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(16) 'TH
                Return "§ 6 SHBeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(17) 'THÜ
                Return "§ 13 ThürBeamtVG" + vbNewLine +
                "(1) Ruhegehaltfähig ist die Dienstzeit, die der Beamte vom Tage seiner ersten Berufung in das Beamtenverhältnis an im Dienst eines öffentlich-rechtlichen Dienstherrn im Beamtenverhältnis zurückgelegt hat."
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' This uses the same key scheme as getMindestVersText, and an unlisted value returns an empty
    ''' string.
    ''' </summary>
    Friend Function getZurechnungText(ByVal bufbundesland As String) As String

        ' The texts are single paragraphs after a heading line. Bund and SH return the same
        ' wording under the same heading, and BE the same wording under its own heading.
        Select Case bufbundesland
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(0) 'Bund
                Return "§ 13 BeamtVG" + vbNewLine +
        "(1) Ist der Beamte vor Vollendung des sechzigsten Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des sechzigsten Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(1) 'BW
                Return "§ 26 LBeamtVGBW " + vbNewLine +
                "Ist der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des (60.Lebensjahres, soweit) diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet (Zurechnungszeit)."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(2) 'BAY
                Return "Art. 23 BayBeamtVG" + vbNewLine +
                "(1)Ist der Beamte oder die Beamtin vor Vollendung des 62. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt worden, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 62. Lebensjahres für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet, soweit sie nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(3) 'BE
                Return "§ 13 LBeamtVG" + vbNewLine +
                "(1) Ist der Beamte vor Vollendung des sechzigsten Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des sechzigsten Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(4) 'BB
                Return "§ 22 BBGBeamtVG" + vbNewLine +
                "(1) Ist die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt worden, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet, soweit sie nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird"
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(5) 'HB
                Return "§ 15 BremBeamtVG" + vbNewLine +
                "(1) Wird die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(6) 'HH
                Return "§ 15 HmbBeamtVG" + vbNewLine +
                        "(1) Wird die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(7) 'H
                Return "§ 7 HBeamtVG" + vbNewLine +
                    "(4) Ist die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(8) 'MV
                Return "§ 13 LBeamtVG M-V" + vbNewLine +
                        "(1) Ist der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(9) 'NDS
                Return "§ 15 NBeamtVG" + vbNewLine +
                        "(1) Wird die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt, so wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(10) 'NRW
                Return "§ 15 LBeamtVG NRW" + vbNewLine +
                        "(1) Ist die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt worden, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet, soweit sie nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(11) 'RP
                Return "§ 21 LBeamtVG" + vbNewLine +
                        "(1) Ist die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt worden, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet, soweit sie nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(12) 'SLD
                Return "§ 13 BeamtVG-ÜSL" + vbNewLine +
                        "(1) Ist der Beamte vor Vollendung des sechzigsten Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des sechzigsten Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Drittel hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(13) 'SACH
                Return "§ 14 SächsBeamtVG" + vbNewLine +
                        "(1) Sind Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten,wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigenDienstzeit zu zwei Dritteln hinzugerechnet."
            ' ST sits directly before SH but does not share SH's result. A Case with no statements
            ' ends the Select, so ST reaches the empty return.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(14) 'ST
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(15) 'SH
                Return "§ 13 BeamtVG" + vbNewLine +
                        "(1) Ist der Beamte vor Vollendung des sechzigsten Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des sechzigsten Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(16) 'TH
                Return "§ 15 SHBeamtVG" + vbNewLine +
                        "(1) Wird die Beamtin oder der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand versetzt, wird die Zeit von der Versetzung in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(17) 'THÜ
                Return "§ 20 ThürBeamtVG" + vbNewLine +
                        "(1) Ist der Beamte vor Vollendung des 60. Lebensjahres wegen Dienstunfähigkeit in den Ruhestand getreten, wird die Zeit vom Eintritt in den Ruhestand bis zum Ablauf des Monats der Vollendung des 60. Lebensjahres, soweit diese nicht nach anderen Vorschriften als ruhegehaltfähig berücksichtigt wird, für die Berechnung des Ruhegehalts der ruhegehaltfähigen Dienstzeit zu zwei Dritteln hinzugerechnet."
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' This first checks for any person with BeamterAufZeit and returns an empty string when there
    ''' is none, whatever the state. The count query runs on every call.
    ''' </summary>
    Friend Function getBAZText(ByVal bufbundesland As String) As String
        ' The query compares BeamterAufZeit with true, and when CallSQL gives zero the state
        ' argument is never examined. For example, a database with no such person returns an empty
        ' string even for Bund.
        If hpr5conn.CallSQL("SELECT Count(*) FROM person WHERE BeamterAufZeit=true", True, False) = 0 Then Return ""
        ' Once at least one such person exists, the key selects the paragraph exactly as in the
        ' other text functions, with the same fallback to an empty string.
        Select Case bufbundesland
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(0) 'Bund
                ' The Bund text is joined with an explicit line-continuation character, while the
                ' other cases rely on implicit continuation after +. Both produce the same kind of
                ' heading-plus-paragraph string.
                Return "§ 66 BeamtVG" _
                    + vbNewLine + "(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert"
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(1) 'BW
                Return "§ 73 LBeamtVGBW" + vbNewLine +
                        "(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit 33,48345 Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstsatz von 71,75 Prozent. § 27 Abs. 2 findet Anwendung."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(2) 'BAY
                ' BAY's heading again names only the article, without a law name.
                Return "Art 28" + vbNewLine +
                    "Für Beamte und Beamtinnen auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter oder Beamtin auf Zeit 35 v.H. der ruhegehaltfähigen Bezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter oder Beamtin auf Zeit um 1,91333 v.H. der ruhegehaltfähigen Bezüge bis zum Höchstruhegehaltssatz von 71,75 v.H."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(3) 'BE
                Return "§ 66 LBeamtVG" + vbNewLine +
                    "(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(4) 'BB
                Return "§ 27 BbgBeamtVG" + vbNewLine +
                "(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt der Ruhegehaltssatz, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin auf Zeit oder als Beamter auf Zeit 35 Prozent der ruhegehaltfähigen Bezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin auf Zeit oder als Beamter auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Bezüge bis zum Höchstruhegehaltssatz von 71,75 Prozent."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(5) 'HB
                Return "§ 78 BremBeamtVG" + vbNewLine +
                    "(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert;"
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(6) 'HH
                Return "§ 77 HmbBeamtVG" + vbNewLine +
                    "(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert;"
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(7) 'H
                ' ChrW(160) is a non-breaking space, which keeps each number on the same printed
                ' line as the word after it. The NDS and SACH texts use it in the same way.
                Return "§ 17 HBeamtVG" + vbNewLine +
                "(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn" + ChrW(160) + "Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht" + ChrW(160) + "Jahren als Beamtin oder Beamter auf Zeit 33,48345" + ChrW(160) + "Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333" + ChrW(160) + "Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75" + ChrW(160) + "Prozent."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(8) 'MV
                Return "§ 66 LBeamtVG M-V" + vbNewLine +
                "(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit 35 Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 Prozent."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(9) 'NDS
                Return "§ 78 NBeamtVG" + vbNewLine +
                    "(2)" + ChrW(160) + "Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren im Beamtenverhältnis auf Zeit 33,48345 Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr im Beamtenverhältnis auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 Prozent."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(10) 'NRW
                Return "§ 81 LBeamtVG NRW" + vbNewLine +
                    "(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 Prozent der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 Prozent der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 Prozent."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(11) 'RP
                Return "§ 83 LBeamtVG" + vbNewLine +
                    "(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 v. H. der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 v. H. der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 v. H."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(12) 'SLD
                Return "§ 66 BeamtVG-ÜSL" + vbNewLine +
                    "(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit 33,48345 (6) vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 (3) vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 (3) vom Hundert."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(13) 'SACH
                Return "§ 61 SächsBG" + vbNewLine +
                    "(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt der Ruhegehaltssatz, wenn es für sie günstiger ist, nach einer Amtszeit von sieben Jahren als Beamte auf Zeit" + ChrW(160) + "33,48" + ChrW(160) + "Prozent und steigt mit jedem weiteren vollen Amtsjahr als Beamte auf Zeit um" + ChrW(160) + "1,91333" + ChrW(160) + "Prozent bis zum Höchstruhegehaltssatz von 71,75" + ChrW(160) + "Prozent."
            ' ST returns nothing from this Case, so even a database that has such persons yields
            ' an empty string for ST.
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(14) 'ST
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(15) 'SH
                Return "§ 66 BeamtVG" + vbNewLine +
                "(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit fünfunddreißig vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(16) 'TH
                Return "§ 77 SHBeamtVG" + vbNewLine +
                "(2) Für Beamtinnen und Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt das Ruhegehalt, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamtin oder Beamter auf Zeit 33,48345 % der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamtin oder Beamter auf Zeit um 1,91333 % der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 %."
            Case TechnRentnerZuVersorgungsempfaenger.bundesLand(17) 'THÜ
                Return "§ 77 ThürBeamtVG" + vbNewLine +
                    "(2) Für Beamte auf Zeit, die eine ruhegehaltfähige Dienstzeit von zehn Jahren zurückgelegt haben, beträgt der Ruhegehaltssatz, wenn es für sie günstiger ist, nach einer Amtszeit von acht Jahren als Beamter auf Zeit 33,48345 vom Hundert der ruhegehaltfähigen Dienstbezüge und steigt mit jedem weiteren vollen Amtsjahr als Beamter auf Zeit um 1,91333 vom Hundert der ruhegehaltfähigen Dienstbezüge bis zum Höchstruhegehaltssatz von 71,75 vom Hundert."
        End Select
        ' This is reached for ST and for keys that match no entry of bundesLand, after the count
        ' check has found at least one such person.
        Return ""
    End Function

End Module

' Fills the parameter fields of a Crystal Reports document before it is shown, as part of the
' frmCrystalRp form. putReportParams walks the document's parameters by name and takes each value
' from form controls, from system parameters via sysparFNC, from calculation bases via
' rechengrundlagen, or from flags in GlobalVars. A few values, such as the year count, the client
' label and the sort field, are prepared before the loop so that several cases can use them. Names
' that are not listed fall back to a convention where the default value is written after an
' underscore in the parameter name. The result is True when every parameter was handled, and False
' after a license refusal or after any exception, which is reported with the name of the parameter
' being processed.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared exactly, case included, with the text of cmbZinsanteil to decide the PRINTZA
    ''' parameter.
    ''' </summary>
    Private Const zaBRASAFEN As String = "Variante Vorjahr"

    ''' <summary>
    ''' Assigns a current value to each parameter field of reportDocument: reportName feeds the
    ''' footer version and the headline, repdetail goes to DETAIL and reportTitle to REPORTTITLE. A
    ''' False result can leave some parameters with values and the rest without any.
    ''' </summary>
    Private Function putReportParams(ByRef reportDocument As ReportDocument, ByVal reportName As String, ByVal repdetail As String, ByVal reportTitle As String) As Boolean
        Dim anzJahre As String
        ' Holds the name of the parameter currently being filled so the Catch block can name it;
        ' it stays empty if a failure happens before the loop starts.
        Dim paramName As String = ""
        ' A numeric entry in txtAnzJahre wins; otherwise the system parameter AnzTeilwertZeilen is
        ' used, with 5 as its fallback. The value stays a string and is passed that way to
        ' ANZJAHRE.
        If IsNumeric(txtAnzJahre.Text) Then
            anzJahre = txtAnzJahre.Text
        Else
            anzJahre = sysparFNC.getSysPar("AnzTeilwertZeilen", "5")
        End If
        ' Stored on the shared PrAllg object rather than a local; an empty stored value is treated
        ' like a missing one and replaced by Mandant.
        PrAllg.beschriftungMandant = sysparFNC.getSysPar("BeschriftungMandant", "Mandant")
        If PrAllg.beschriftungMandant = "" Then
            PrAllg.beschriftungMandant = "Mandant"
        End If

        Dim result As Boolean
        Dim faktor As Single

        If GlobalVars.isEntwUmgebung Then
            For Each repObj As ReportObject In reportDocument.ReportDefinition.ReportObjects
                If repObj.GetType().Name = "TextObject" AndAlso "Tahoma" <> CType(repObj, TextObject).Font.FontFamily.Name Then
                End If
            Next
            For Each subReport As ReportDocument In reportDocument.Subreports
                For Each repObj As ReportObject In reportDocument.ReportDefinition.ReportObjects
                    If repObj.GetType().Name = "TextObject" AndAlso "Tahoma" <> CType(repObj, TextObject).Font.FontFamily.Name Then
                    End If
                Next
            Next
        End If

        Dim sortierung As String
        Dim bestandsVersion As String
        Dim systemVersion As String
        Dim reportVersion As String
        Dim kernVersion As String
        Dim beamtenVersion As String
        Dim release As String
        Dim footer As String
        Dim zaRueckWert As String
        Dim zaZins As String
        Dim zaLeistung As String
        Dim zaErgebnis As String
        Dim zaMassgeblich As String
        Dim gridColumns As String
        Dim colIdx As Integer
        Dim colDef As String
        Dim numValue As String
        Dim dateValue As String

        Try
            sortierung = ""
            ' PersSort N sorts by personnel number; every other value, including the default A,
            ' sorts by name.
            Select Case sysparFNC.getSysPar("PersSort", "A")
                Case "N"
                    sortierung = "Person.PersNr"
                Case Else
                    sortierung = "Person.Name"
            End Select

            For Each param As ParameterField In reportDocument.ParameterFields
                paramName = param.ParameterFieldName
                ' Matching uses the upper-cased name, so report parameters are found whatever
                ' their case; the labels built with ToUpper keep mixed-case spellings while still
                ' comparing in upper case.
                Select Case param.ParameterFieldName.ToUpper()
                    Case "FOOTER"
                        ' Only the first space-separated token of each version string is kept, so
                        ' a value such as "15 beta" becomes "15".
                        bestandsVersion = modRelease.getBestandsVersion().Split(" "c)(0).Trim()
                        systemVersion = modRelease.getSystemVersion().Split(" "c)(0).Trim()
                        ' Removes every "hpr" and ".rpt" from the lower-cased file name and
                        ' appends the report subject, e.g. HPR123.rpt with subject 2 gives 123.2.
                        reportVersion = reportName.ToLower().Replace("hpr", "").Replace(".rpt", "") & "." & reportDocument.SummaryInfo.ReportSubject
                        kernVersion = "1.0.4"
                        beamtenVersion = "1.0.9"
                        release = PrAllg.getRelease()
                        ' The format indices are not in argument order: release fills {0} but
                        ' appears after the report version, which fills {1}.
                        footer = String.Format("Bericht {1}, erstellt mit HPR {0}" & vbCrLf & "Kern {2}, Beamtenrecht {3}, DB 6.0.{4}, SysDB 6.0.{5}", release, reportVersion, kernVersion, beamtenVersion, bestandsVersion, systemVersion)
                        param.CurrentValues.AddValue(footer)
                    Case "BESTAB"
                        ' Passes the date of the salary table that getBesoldungsTabAktuelle
                        ' returns for the state and the Stichtag from the calculation bases, with
                        ' PrConst.defStichtag used when none is stored.
                        param.CurrentValues.AddValue(systemTabellen.getBesoldungsTabAktuelle(systemTabellen.rgBesTab.bundesLand, CDate(rechengrundlagen.getDrRGa("Stichtag", CStr(PrConst.defStichtag))), False, "zum Stichtag gültige").datum)
                    Case "UNTERSCHIEDSBETRAGESTG"
                        param.CurrentValues.AddValue(chkUnterschiedsbetragESTG.Checked)
                    Case "showTechnrentner".ToUpper()
                        param.CurrentValues.AddValue(chkTechnrentner.Checked)
                    Case "LBLMANDANT"
                        param.CurrentValues.AddValue(PrAllg.beschriftungMandant)
                    Case "SORTIERUNG"
                        param.CurrentValues.AddValue(sortierung)
                    Case "REPORTTITLE"
                        param.CurrentValues.AddValue(reportTitle)
                    Case "HEADLINE"
                        param.CurrentValues.AddValue(ReportDesc.getHeadline(reportName))
                    Case "SEITENZAHL"
                        ' Unterdrücken turns page numbers off, Fortlaufend turns them on, and any
                        ' other selection also turns them on.
                        Select Case cmbCRXSeitenzahl.Text
                            Case "Unterdrücken"
                                param.CurrentValues.AddValue(False)
                            Case "Fortlaufend"
                                param.CurrentValues.AddValue(True)
                            Case Else
                                param.CurrentValues.AddValue(True)
                        End Select
                    Case "SEITENZAHLFORT"
                        ' Same choices as SEITENZAHL, but an unrecognised selection gives False
                        ' here, so the default is numbered pages without continuous counting.
                        Select Case cmbCRXSeitenzahl.Text
                            Case "Unterdrücken"
                                param.CurrentValues.AddValue(False)
                            Case "Fortlaufend"
                                param.CurrentValues.AddValue(True)
                            Case Else
                                param.CurrentValues.AddValue(False)
                        End Select
                    Case "DRUCKDATUM"
                        param.CurrentValues.AddValue(chkDruckDatum.Checked)
                    Case "GETRENNT"
                        ' An empty selection is treated like grpKeine and gives N; the other group
                        ' constants map to J, AEV and AV.
                        Select Case cmbGruppe.Text
                            Case "", grpKeine
                                param.CurrentValues.AddValue("N")
                            Case grpAlle
                                param.CurrentValues.AddValue("J")
                            Case grpAEV
                                param.CurrentValues.AddValue("AEV")
                            Case grpAV
                                param.CurrentValues.AddValue("AV")
                        End Select
                    Case "ARCHIVIERT"
                        ' Maps by position, not by text: index 0 gives N, 1 gives A and 2 gives J,
                        ' and any other index, including -1 when nothing is selected, gives A.
                        Select Case cmbArchiviert.SelectedIndex
                            Case 0
                                param.CurrentValues.AddValue("N")
                            Case 1
                                param.CurrentValues.AddValue("A")
                            Case 2
                                param.CurrentValues.AddValue("J")
                            Case Else
                                param.CurrentValues.AddValue("A")
                        End Select
                    Case "ANZJAHRE"
                        param.CurrentValues.AddValue(anzJahre)
                    Case "BEIHILFEANZ"
                        ' True only when the global flag and the checkbox are both set.
                        param.CurrentValues.AddValue(GlobalVars.glob_beih AndAlso chkBeihilfe.Checked)
                    Case "DETAIL"
                        param.CurrentValues.AddValue(repdetail)
                    Case "VERSION"
                        param.CurrentValues.AddValue(PrAllg.getRelease())
                    Case "GUTACHTEN"
                        ' Acts as a license gate: without option_gutachten the user is warned and
                        ' the method returns False at once, so the remaining parameters are not
                        ' processed.
                        If Not GlobalVars.option_gutachten Then
                            MsgBox("Ihre Lizenz reicht für diesen Report nicht aus.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                            Return False
                        End If
                    Case "FAKTOR"
                        ' When PrConst.TORLALINVersion is set, the factor is always 0
                        ' regardless of the stored value.
                        faktor = CSng(rechengrundlagen.getDrRGa("RUFaktor", PrConst.defProjektSpez()))
                        If PrConst.TORLALINVersion Then
                            faktor = 0
                        End If
                        param.CurrentValues.AddValue(faktor)
                    Case "HINWEIS"
                        param.CurrentValues.AddValue(sysparFNC.getSysPar("PrognoseHinweis", ""))
                    Case "ATZ"
                        param.CurrentValues.AddValue(GlobalVars.glob_atz)
                    Case "JUBI"
                        param.CurrentValues.AddValue(GlobalVars.glob_Jubilaeum)
                    Case "BEIH", "BEIHILFE"
                        param.CurrentValues.AddValue(GlobalVars.glob_beih)
                    Case "PROGNOSE"
                        param.CurrentValues.AddValue(GlobalVars.glob_prognose)
                    Case "USEBARWERTE"
                        param.CurrentValues.AddValue(chkBarwerte.Checked)
                    Case "ZARUECKSTELLUNG"
                        ' Each of the five ZA system parameters follows the same rule: a numeric
                        ' string is passed as text, and anything else becomes the number 0, so an
                        ' empty or "abc" value gives 0.
                        zaRueckWert = sysparFNC.getSysPar("ZARueckWert", "0")
                        If Not IsNumeric(zaRueckWert) Then
                            param.CurrentValues.AddValue(0)
                        Else
                            param.CurrentValues.AddValue(zaRueckWert)
                        End If
                    Case "ZAZINS"
                        zaZins = sysparFNC.getSysPar("ZAZins", CStr(0))
                        If Not IsNumeric(zaZins) Then
                            param.CurrentValues.AddValue(0)
                        Else
                            param.CurrentValues.AddValue(zaZins)
                        End If
                    Case "ZALEISTUNGEN"
                        zaLeistung = sysparFNC.getSysPar("ZALeistung", CStr(0))
                        If Not IsNumeric(zaLeistung) Then
                            param.CurrentValues.AddValue(0)
                        Else
                            param.CurrentValues.AddValue(zaLeistung)
                        End If
                    Case "ZAZINSAUFWAND"
                        zaErgebnis = sysparFNC.getSysPar("ZAErgebnis", "0")
                        If Not IsNumeric(zaErgebnis) Then
                            param.CurrentValues.AddValue(0)
                        Else
                            param.CurrentValues.AddValue(zaErgebnis)
                        End If
                    Case "ZAMASSGEBLICH"
                        zaMassgeblich = sysparFNC.getSysPar("ZAMassgeblich", "0")
                        If Not IsNumeric(zaMassgeblich) Then
                            param.CurrentValues.AddValue(0)
                        Else
                            param.CurrentValues.AddValue(zaMassgeblich)
                        End If
                    Case "PRINTZA"
                        If cmbZinsanteil.Text = zaBRASAFEN Then
                            param.CurrentValues.AddValue(True)
                        Else
                            param.CurrentValues.AddValue(False)
                        End If
                    Case "JEMANDANT"
                        ' Only the Bestand category, in any letter case, lets the user choose
                        ' per-client output; every other category forces True.
                        If cmbKategorie.Text.ToLower() = "bestand" Then
                            param.CurrentValues.AddValue(chkJeMandant.Checked)
                        Else
                            param.CurrentValues.AddValue(True)
                        End If
                    Case "ISDEBUG"
                        param.CurrentValues.AddValue(GlobalVars.isDebugMode)
                    Case "STICHTAG"
                        param.CurrentValues.AddValue(rechengrundlagen.getDrRGa("Stichtag", CStr(PrConst.defStichtag)))
                    Case "ISDEMO"
                        param.CurrentValues.AddValue(GlobalVars.isDemoLizenz)
                    ' These names receive an empty string whatever type they are declared with.
                    Case "SHOWATZ", "SHOWBEIH", "SHOWJUBI", "DEBUG", "DEBUGMODE", "TWBW", "FILTER", "DATENFILTER", "SORT", "SORTORDER", "NURESTG", "GRUPPIERUNG", "HIGHLIGHT", "CUSTOMER"
                        param.CurrentValues.AddValue("")
                    Case "ZAVV"
                        ' Same exact-text comparison as PRINTZA, this time against zaVV.
                        If cmbZinsanteil.Text = zaVV Then
                            param.CurrentValues.AddValue(True)
                        Else
                            param.CurrentValues.AddValue(False)
                        End If
                    Case "GLOB_ZINSVEKTOR"
                        param.CurrentValues.AddValue(GlobalVars.glob_zinsvektor)
                    Case "GLOB_VERGLEICH"
                        param.CurrentValues.AddValue(GlobalVars.glob_7jahreZins)
                    Case "glob_RTModify".ToUpper()
                        param.CurrentValues.AddValue(GlobalVars.glob_RTModify)
                    Case "ENDALTER1"
                        ' The three end ages and the salary trend use the same rule as the ZA
                        ' values: numeric text is passed through, and anything else becomes 0.
                        If Not IsNumeric(txtVDW1.Text) Then
                            param.CurrentValues.AddValue(0)
                        Else
                            param.CurrentValues.AddValue(txtVDW1.Text)
                        End If
                    Case "ENDALTER2"
                        If Not IsNumeric(txtVDW2.Text) Then
                            param.CurrentValues.AddValue(0)
                        Else
                            param.CurrentValues.AddValue(txtVDW2.Text)
                        End If
                    Case "ENDALTER3"
                        If Not IsNumeric(txtVDW3.Text) Then
                            param.CurrentValues.AddValue(0)
                        Else
                            param.CurrentValues.AddValue(txtVDW3.Text)
                        End If
                    Case "GEHALTSTREND"
                        If Not IsNumeric(txtVDWGehalttrend.Text) Then
                            param.CurrentValues.AddValue(0)
                        Else
                            param.CurrentValues.AddValue(txtVDWGehalttrend.Text)
                        End If
                    Case "GRIDCOLUMNS"
                        ' Collects the first comma-separated field of every enabled grdErgN entry,
                        ' e.g. grdErg1 = "Name,true", grdErg2 = "PersNr,false" and an empty
                        ' grdErg3 give "Name;".
                        gridColumns = ""
                        colIdx = 1
                        Do
                            ' Reading stops at the first empty grdErgN entry, so a gap in the
                            ' numbering hides every later column.
                            colDef = sysparFNC.getSysPar("grdErg" & colIdx, "")
                            If colDef = "" Then Exit Do
                            ' The enabled test is case-insensitive and looks only at the end of
                            ' the whole entry, not at a particular field.
                            If colDef.ToLower().EndsWith("true") Then
                                gridColumns = gridColumns & colDef.Split(","c)(0) & ";"
                            End If
                            colIdx += 1
                        Loop
                        param.CurrentValues.AddValue(gridColumns)
                    Case Else
                        ' Names starting with Pm- or ind-, checked case-sensitively, are skipped
                        ' and get no value from this method.
                        If param.ParameterFieldName.StartsWith("Pm-") Then Continue For
                        If param.ParameterFieldName.StartsWith("ind-") Then Continue For
                        ' The remaining parameters take their value from the text after the first
                        ' underscore in their name, read according to the declared type; any other
                        ' type gets no value here.
                        Select Case param.ParameterValueType
                            Case ParameterValueKind.StringParameter
                                If param.ParameterFieldName.IndexOf("_") = -1 Then
                                    param.CurrentValues.AddValue("")
                                Else
                                    ' Only the second underscore-separated segment is used, e.g.
                                    ' Titel_Abc gives Abc and A_B_C gives B.
                                    param.CurrentValues.AddValue(param.ParameterFieldName.Split("_"c)(1))
                                End If
                            Case ParameterValueKind.BooleanParameter
                                ' The suffix check is case-sensitive, e.g. Zeige_TRUE gives True
                                ' while Zeige_true or plain Zeige gives False.
                                If param.ParameterFieldName.EndsWith("_TRUE") Then
                                    param.CurrentValues.AddValue(True)
                                Else
                                    param.CurrentValues.AddValue(False)
                                End If
                            Case ParameterValueKind.NumberParameter, ParameterValueKind.CurrencyParameter
                                If param.ParameterFieldName.IndexOf("_") = -1 Then
                                    param.CurrentValues.AddValue(0)
                                Else
                                    ' E.g. Zeilen_12 passes the text 12, while Zeilen_x passes 0,
                                    ' as does a name without an underscore.
                                    numValue = param.ParameterFieldName.Split("_"c)(1)
                                    If IsNumeric(numValue) Then
                                        param.CurrentValues.AddValue(numValue)
                                    Else
                                        param.CurrentValues.AddValue(0)
                                    End If
                                End If
                            Case ParameterValueKind.DateTimeParameter
                                If param.ParameterFieldName.IndexOf("_") = -1 Then
                                    param.CurrentValues.AddValue(Nothing)
                                Else
                                    ' A segment that IsDate accepts is passed as text; otherwise,
                                    ' and also when there is no underscore, Nothing is passed.
                                    dateValue = param.ParameterFieldName.Split("_"c)(1)
                                    If IsDate(dateValue) Then
                                        param.CurrentValues.AddValue(dateValue)
                                    Else
                                        param.CurrentValues.AddValue(Nothing)
                                    End If
                                End If
                        End Select
                End Select
            Next
            ' Reached only when the loop has gone through every parameter without an exception or
            ' an early return.
            result = True
        Catch ex As Exception
            ' Names the parameter that was being filled and the report, so the user can tell which
            ' field could not be set.
            PrAllg.show_msg("Fehler beim Setzen des Parameters '" & paramName & "' für den Bericht " & reportName & ": " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
            result = False
        End Try
        Return result
    End Function
End Class

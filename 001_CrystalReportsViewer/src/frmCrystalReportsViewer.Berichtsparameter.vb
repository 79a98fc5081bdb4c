' Fills each parameter field of a report document, handled late-bound as Object, with a value from
' the form's controls, system parameters, calculation bases or global flags before the report is
' shown. putReportParams walks reportDocument.ParameterFields and branches on the upper-cased
' field name, adding at most one value to each field's CurrentValues. Names with no explicit case
' take a value encoded after an underscore in the name itself, converted according to the field's
' value kind. It returns True when every field was handled, and False when the license check for
' GUTACHTEN fails or any exception occurs; in the exception case it first shows a message naming
' the failing parameter.
Imports System.Drawing.Printing

Partial Public Class frmCrystalReportsViewer

    Private Function putReportParams(ByRef reportDocument As Object, ByVal reportName As String,
                                     ByVal repdetail As String, ByVal reportTitle As String) As Boolean
        ' Holds the outcome until the end. The GUTACHTEN branch leaves via Exit Function, which
        ' skips the final assignment, so the function then returns its default False.
        Dim Result As Boolean
        ' nur, wenn ein Parameter existiert, weitermachen
        Dim pmName As String = ""
        Dim azJahre As String
        ' The year count comes from the text box when it is numeric; otherwise the system
        ' parameter AnzTeilwertZeilen is used, with 5 as its default. It is computed once here and
        ' reused for every ANZJAHRE field.
        If IsNumeric(txtAnzJahre.Text) Then
            azJahre = txtAnzJahre.Text
        Else
            azJahre = sysparFNC.getSysPar("AnzTeilwertZeilen", 5)
        End If
        ' beschriftungMandant is a member of the form, not a local, so this also overwrites any
        ' earlier value. An empty system parameter is replaced by the fixed label so the report
        ' never gets a blank caption.
        beschriftungMandant = sysparFNC.getSysPar("BeschriftungMandant", "Mandant")
        If beschriftungMandant = "" Then
            beschriftungMandant = "Mandant"
        End If
        If (isEntwUmgebung) Then

            For Each ro As Object In reportDocument.ReportDefinition.ReportObjects
                If (ro.GetType.Name = "TextObject") Then
                    If "Tahoma" <> ro.Font.FontFamily.Name Then
                    End If
                End If
            Next
            For Each ro As Object In reportDocument.Subreports
                For Each rs As Object In reportDocument.ReportDefinition.ReportObjects
                    If (rs.GetType.Name = "TextObject") Then
                        If "Tahoma" <> rs.Font.FontFamily.Name Then
                        End If
                    End If
                Next
            Next
        End If


        Try
            Dim pf As Object

            Dim persSort As String = ""
            ' A PersSort value of exactly "N" sorts by personnel number. Any other value,
            ' including the default "A", sorts by name.
            Dim sortPers As String = sysparFNC.getSysPar("PersSort", "A")
            If sortPers = "N" Then
                persSort = "Person.PersNr"
            Else
                persSort = "Person.Name"
            End If
            For Each pf In reportDocument.ParameterFields
                pmName = pf.ParameterFieldName
                ' Matching uses the upper-cased name, so every case label must be upper case. That
                ' is why mixed-case labels such as "showTechnrentner" are passed through ToUpper
                ' here.
                Select Case pf.ParameterFieldName.ToUpper()

                    Case "FOOTER"
                        ' Only the text before the first space of each version string is kept.
                        Dim bestandsVersion As String = modRelease.getBestandsVersion.Split(" ")(0).Trim()
                        Dim sysversion As String = modRelease.getSystemVersion.Split(" ")(0).Trim()
                        ' The report identifier is the lower-cased file name with every "hpr" and
                        ' ".rpt" removed, then "." and the document's SummaryInfo.ReportSubject.
                        ' For example, "HPRListe.rpt" with subject "X" gives "liste.X".
                        Dim name As String = reportName.ToLower().Replace("hpr", "").Replace(".rpt", "") & "." & reportDocument.SummaryInfo.ReportSubject
                        Dim kernVersion As String = hprVersion.getKern()
                        Dim beamtVersion As String = hprVersion.getBeamtenrecht()
                        Dim report As String = hprVersion.getHPR()
                        ' The placeholders are not in argument order: {1} is the report identifier
                        ' and {0} the HPR version.
                        Dim msg As String = String.Format("Bericht {1}, erstellt mit HPR {0}" & vbCrLf & "Kern {2}, Beamtenrecht {3}, DB 6.0.{4}, SysDB 6.0.{5}", report, name, kernVersion, beamtVersion, bestandsVersion, sysversion)
                        pf.CurrentValues.AddValue(msg)

                    Case "BESTAB"
                    Case "UNTERSCHIEDSBETRAGESTG"
                        pf.CurrentValues.AddValue(chkUnterschiedsbetragESTG.Checked)
                    Case "showTechnrentner".ToUpper()
                        pf.CurrentValues.AddValue(chkTechnrentner.Checked)
                    Case "LBLMANDANT"
                        pf.CurrentValues.AddValue(beschriftungMandant)
                    Case "SORTIERUNG"
                        pf.CurrentValues.AddValue(persSort)
                    Case "REPORTTITLE"
                        pf.CurrentValues.AddValue(reportTitle)
                    Case "HEADLINE"
                        pf.CurrentValues.AddValue(ReportVerwaltung.getHeadline(reportTitle, "", "HPR"))
                    Case "SEITENZAHL"
                        ' The page-number flag is False only for "Unterdrücken"; "Fortlaufend" and
                        ' any other selection give True.
                        Dim sz As String = cmbCRXSeitenzahl.Text
                        If sz = "Unterdrücken" Then
                            pf.CurrentValues.AddValue(False)
                        ElseIf sz = "Fortlaufend" Then
                            pf.CurrentValues.AddValue(True)
                        Else
                            pf.CurrentValues.AddValue(True)
                        End If
                    Case "SEITENZAHLFORT"
                        ' Unlike SEITENZAHL, continuous numbering is True only for "Fortlaufend".
                        ' With any other text, SEITENZAHL is True while this flag is False.
                        Dim szf As String = cmbCRXSeitenzahl.Text
                        If szf = "Unterdrücken" Then
                            pf.CurrentValues.AddValue(False)
                        ElseIf szf = "Fortlaufend" Then
                            pf.CurrentValues.AddValue(True)
                        Else
                            pf.CurrentValues.AddValue(False)
                        End If

                    Case "DRUCKDATUM"
                        pf.CurrentValues.AddValue(chkDruckDatum.Checked)
                    Case "GETRENNT"
                        Dim grp As String = cmbGruppe.Text
                        ' Empty text or grpKeine gives "N", and grpAlle, grpAEV and grpAV map to
                        ' their codes. Any other text adds no value to the field.
                        If grp = "" OrElse grp = grpKeine Then
                            pf.CurrentValues.AddValue("N")
                        ElseIf grp = grpAlle Then
                            pf.CurrentValues.AddValue("J")
                        ElseIf grp = grpAEV Then
                            pf.CurrentValues.AddValue("AEV")
                        ElseIf grp = grpAV Then
                            pf.CurrentValues.AddValue("AV")
                        End If
                    Case "ARCHIVIERT"
                        ' Index 0 gives "N", 1 gives "A" and 2 gives "J". No selection (-1) or any
                        ' higher index falls back to "A", the same as index 1.
                        Select Case cmbArchiviert.SelectedIndex
                            Case 0
                                pf.CurrentValues.AddValue("N")
                            Case 1
                                pf.CurrentValues.AddValue("A")
                            Case 2
                                pf.CurrentValues.AddValue("J")
                            Case Else
                                pf.CurrentValues.AddValue("A")
                        End Select

                    Case "ANZJAHRE"

                        pf.CurrentValues.AddValue(azJahre)

                    Case "BEIHILFEANZ"
                        ' True only when the global beihilfe flag is set and the checkbox is
                        ' ticked.
                        pf.CurrentValues.AddValue(glob_beih AndAlso chkBeihilfe.Checked)
                    Case "DETAIL"
                        pf.CurrentValues.AddValue(repdetail)
                    Case "VERSION"
                        pf.CurrentValues.AddValue(hprVersion.getHPR)
                    Case "GUTACHTEN"
                        ' Without the Gutachten option, the user is warned and the whole method
                        ' ends at once, leaving all remaining parameters unset.
                        If Not option_gutachten Then
                            MsgBox("Ihre Lizenz reicht für diesen Report nicht aus.", vbExclamation)
                            Result = False
                            Exit Function
                        End If

                    Case "FAKTOR"
                        ' The calculation basis is initialised before RUFaktor is read. Under
                        ' TORLALINVersion the factor is always 0.
                        rechengrundlagen.rgInit(Nothing)
                        Dim rufaktor As Single = rechengrundlagen.getDrRGa("RUFaktor", 1)
                        If General.TORLALINVersion Then
                            rufaktor = 0
                        End If
                        pf.CurrentValues.AddValue(rufaktor)

                    Case "HINWEIS"
                        pf.CurrentValues.AddValue(sysparFNC.getSysPar("PrognoseHinweis", ""))
                    Case "ATZ"
                        pf.CurrentValues.AddValue(glob_atz)
                    Case "JUBI"
                        pf.CurrentValues.AddValue(glob_Jubilaeum)
                    Case "BEIH", "BEIHILFE"
                        pf.CurrentValues.AddValue(glob_beih)
                    Case "PROGNOSE"
                        pf.CurrentValues.AddValue(glob_prognose)
                    Case "USEBARWERTE"
                        pf.CurrentValues.AddValue(chkBarwerte.Checked)
                    Case "ZARUECKSTELLUNG"
                        ' Each ZA* value is read from a system parameter. A non-numeric value,
                        ' empty included, becomes 0; a numeric one is passed on as its original
                        ' string.
                        Dim sysval As String = sysparFNC.getSysPar("ZARueckWert", "0")
                        If Not IsNumeric(sysval) Then
                            pf.CurrentValues.AddValue(0)
                        Else
                            pf.CurrentValues.AddValue(sysval)
                        End If

                    Case "ZAZINS"
                        Dim sysval As String = sysparFNC.getSysPar("ZAZins", 0)
                        If Not IsNumeric(sysval) Then
                            pf.CurrentValues.AddValue(0)
                        Else
                            pf.CurrentValues.AddValue(sysval)
                        End If

                    Case "ZALEISTUNGEN"
                        Dim sysval As String = sysparFNC.getSysPar("ZALeistung", 0)
                        If Not IsNumeric(sysval) Then
                            pf.CurrentValues.AddValue(0)
                        Else
                            pf.CurrentValues.AddValue(sysval)
                        End If
                    Case "ZAZINSAUFWAND"
                        Dim sysval As String = sysparFNC.getSysPar("ZAErgebnis", "0")
                        If Not IsNumeric(sysval) Then
                            pf.CurrentValues.AddValue(0)
                        Else
                            pf.CurrentValues.AddValue(sysval)
                        End If
                    Case "ZAMASSGEBLICH"
                        Dim sysval As String = sysparFNC.getSysPar("ZAMassgeblich", "0")
                        If Not IsNumeric(sysval) Then
                            pf.CurrentValues.AddValue(0)
                        Else
                            pf.CurrentValues.AddValue(sysval)
                        End If
                    Case "PRINTZA"
                        ' This is True only when the selected interest-share text equals
                        ' zaKPMG.
                        If cmbZinsanteil.Text = zaKPMG Then
                            pf.CurrentValues.AddValue(True)
                        Else
                            pf.CurrentValues.AddValue(False)
                        End If
                    Case "JEMANDANT"
                        ' The per-Mandant checkbox is consulted only when the category is
                        ' "bestand", compared case-insensitively; every other category forces
                        ' True.
                        If cmbKategorie.Text.ToLower() = "bestand" Then
                            pf.CurrentValues.AddValue(chkJeMandant.Checked)
                        Else
                            pf.CurrentValues.AddValue(True)
                        End If

                    Case "ISDEBUG"
                        pf.CurrentValues.AddValue(isDebugMode)
                    Case "STICHTAG"
                        ' The cutoff date comes from the calculation bases, with a fixed literal
                        ' as the fallback default.
                        pf.CurrentValues.AddValue(rechengrundlagen.getDrRGa("Stichtag", "31.12.2021"))
                    Case "ISDEMO"
                        pf.CurrentValues.AddValue(isDemoLizenz)

                    ' Each of these names receives an empty string, so these fields get a value
                    ' without any prompt being needed.
                    Case Is = "SHOWATZ", "SHOWBEIH", "SHOWJUBI", "DEBUG", "DEBUGMODE", "TWBW", "FILTER", "DATENFILTER", "SORT", "SORTORDER", "NURESTG",
                         "GRUPPIERUNG", "HIGHLIGHT", "CUSTOMER"
                        pf.CurrentValues.AddValue("")

                    Case "ZAVV"
                        ' zinsvektor (RT GLOB_7JAHREVALUE, Zeitraum der Vorsorge und Verzinsung 7 Jahre)
                        ' nicht übergeben, da der Zahlenstrahl vom Datamart aktuell ist
                        If cmbZinsanteil.Text = zaVV Then
                            pf.CurrentValues.AddValue(True)
                        Else
                            pf.CurrentValues.AddValue(False)
                        End If

                    Case "GLOB_ZINSVEKTOR"
                        pf.CurrentValues.AddValue(glob_zinsvektor)
                    Case "GLOB_VERGLEICH"
                        pf.CurrentValues.AddValue(glob_7jahreZins)
                    Case "glob_RTModify".ToUpper()
                        pf.CurrentValues.AddValue(glob_RTModify)

                    Case "ENDALTER1"
                        ' Each age and trend field passes its text box value when it is numeric
                        ' and 0 otherwise, for example when the box is empty.
                        If Not IsNumeric(txtVDW1.Text) Then
                            pf.CurrentValues.AddValue(0)
                        Else
                            pf.CurrentValues.AddValue(txtVDW1.Text)
                        End If

                    Case "ENDALTER2"
                        If Not IsNumeric(txtVDW2.Text) Then
                            pf.CurrentValues.AddValue(0)
                        Else
                            pf.CurrentValues.AddValue(txtVDW2.Text)
                        End If
                    Case "ENDALTER3"
                        If Not IsNumeric(txtVDW3.Text) Then
                            pf.CurrentValues.AddValue(0)
                        Else
                            pf.CurrentValues.AddValue(txtVDW3.Text)
                        End If
                    Case "GEHALTSTREND"
                        If Not IsNumeric(txtVDWGehalttrend.Text) Then
                            pf.CurrentValues.AddValue(0)
                        Else
                            pf.CurrentValues.AddValue(txtVDWGehalttrend.Text)
                        End If
                    Case "GRIDCOLUMNS"
                        ' Scans the system parameters grdErg1, grdErg2, … in order and stops at
                        ' the first empty one, so a gap in the numbering hides every later entry.
                        Dim grid As String = ""
                        Dim i As Integer = 1
                        Dim val As String
                        While True
                            val = sysparFNC.getSysPar("grdErg" & i, "")
                            If val = "" Then
                                Exit While
                            End If
                            ' Only entries ending in "true" (case-insensitive) contribute, and
                            ' each adds its text before the first comma plus ";". For example,
                            ' grdErg1="Name,true", grdErg2="Betrag,false", grdErg3="" gives
                            ' "Name;".
                            If val.ToLower.EndsWith("true") Then
                                grid = grid & val.Split(",")(0) & ";"
                            End If
                            i = i + 1
                        End While
                        pf.CurrentValues.AddValue(grid)
                    Case Else
                        ' These prefix checks use the original name, not the upper-cased one, so
                        ' they are case-sensitive. Fields starting with "Pm-" or "ind-" are left
                        ' without a value.
                        If pf.ParameterFieldName.StartsWith("Pm-") Then
                        ElseIf pf.ParameterFieldName.StartsWith("ind-") Then
                        Else
                            ' The field's value type is compared against ParameterValueKind
                            ' members looked up by name through crlb.
                            Select Case pf.ParameterValueType
                                Case crlb.getEnumValue("CrystalDecisions.Shared.ParameterValueKind", "StringParameter")
                                    ' A string field takes the segment after its first underscore;
                                    ' with no underscore it gets "". For example, "Titel_Summe"
                                    ' gives "Summe", and "A_B_C" gives only "B".
                                    If pf.ParameterFieldName.IndexOf("_") = -1 Then
                                        pf.CurrentValues.AddValue("")
                                    Else
                                        pf.CurrentValues.AddValue(pf.ParameterFieldName.Split("_")(1))
                                    End If

                                Case crlb.getEnumValue("CrystalDecisions.Shared.ParameterValueKind", "BooleanParameter")
                                    ' True only when the name ends with "_TRUE" exactly, upper
                                    ' case included. Every other Boolean field gets False.
                                    If pf.ParameterFieldName.EndsWith("_TRUE") Then
                                        pf.CurrentValues.AddValue(True)
                                    Else
                                        pf.CurrentValues.AddValue(False)
                                    End If

                                Case crlb.getEnumValue("CrystalDecisions.Shared.ParameterValueKind", "CurrencyParameter"), crlb.getEnumValue("CrystalDecisions.Shared.ParameterValueKind", "NumberParameter")
                                    ' Currency and number fields take the segment after the first
                                    ' underscore when IsNumeric accepts it, and 0 otherwise. For
                                    ' example, "Faktor_2" gives "2" and "Faktor_x" gives 0.
                                    If pf.ParameterFieldName.IndexOf("_") = -1 Then
                                        pf.CurrentValues.AddValue(0)
                                    Else
                                        Dim par As String = pf.ParameterFieldName.Split("_")(1)
                                        If IsNumeric(par) Then
                                            pf.CurrentValues.AddValue(par)
                                        Else
                                            pf.CurrentValues.AddValue(0)
                                        End If
                                    End If

                                Case crlb.getEnumValue("CrystalDecisions.Shared.ParameterValueKind", "DateTimeParameter"), crlb.getEnumValue("CrystalDecisions.Shared.ParameterValueKind", "DateParameter")
                                    ' Date and date-time fields take the segment after the first
                                    ' underscore when IsDate accepts it. With no underscore or an
                                    ' invalid date, the field gets Nothing.
                                    If pf.ParameterFieldName.IndexOf("_") = -1 Then
                                        pf.CurrentValues.AddValue(Nothing)
                                    Else
                                        Dim par As String = pf.ParameterFieldName.Split("_")(1)
                                        If IsDate(par) Then
                                            pf.CurrentValues.AddValue(par)
                                        Else
                                            pf.CurrentValues.AddValue(Nothing)
                                        End If
                                    End If
                            End Select

                        End If

                End Select
            Next
            ' Reached only when the loop has handled every parameter field without an exception.
            Result = True
        Catch ex As Exception
            ' pmName still holds the field that was being processed, so the message tells the user
            ' which parameter failed.
            MessageBox.Show("Fehler beim Setzen des Parameters '" & pmName & "' für den Bericht " & reportName & ": " &
                            ex.Message)
            Result = False
        End Try
        putReportParams = Result
    End Function


End Class

' Sets up the viewer's filter controls for the report being shown. handlevisibility first disables
' every optional control, then re-enables only those whose matching parameter the report declares,
' and fills the interest-share combo with the variants that apply. It stores the handled report
' name in visibilityHandledFile, so a repeat call for the same name returns at once. Saved user
' settings then restore the interest choice and two checkboxes.
Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These texts are both shown in cmbZinsanteil and used to test whether an entry is already
    ''' there, so renaming one changes both.
    ''' </summary>
    Private Const zaNix As String = "Nichts andrucken"
    Private Const zaKPMG As String = "Variante Vorjahr"
    Private Const zaVV As String = "Variante Abzinsung"

    Private Sub handlevisibility(ByVal reportDocument As Object, ByVal rptName As String)

        ' Returning early on a repeat keeps the user's current choices, because the steps below
        ' reset enabled states and rebuild the combo list.
        If rptName = visibilityHandledFile Then Return


        visibilityHandledFile = rptName

        cmbGruppe.Enabled = False
        cmbArchiviert.Enabled = False
        chkJeMandant.Enabled = False
        chkDruckDatum.Enabled = False
        cmbCRXSeitenzahl.Enabled = False

        chkBeihilfe.Enabled = False
        chkBarwerte.Enabled = False
        txtAnzJahre.Enabled = False
        chklebensErwartung.Enabled = False

        ' The list always restarts with the no-print entry, and variants are added only by
        ' matching parameters below.
        cmbZinsanteil.Items.Clear()


        cmbZinsanteil.Items.Add(zaNix)

        chkTechnrentner.Enabled = False
        chklebensErwartung.Enabled = False

        ' Names are compared upper-cased, so "hpr608.rpt" also enables the life-expectancy box;
        ' the second group changes nothing.
        Select Case rptName.ToUpper
            Case "HPR608.RPT", "HPR609.RPT"
                chklebensErwartung.Enabled = True

            Case "HPR540.RPT", "HPR539.RPT", "HPR541.RPT"

            Case "VDW BAYERN.RPT", "HPR557.RPT"
                pnlFilter.Visible = False
                pnlVDWBayern.Visible = True
                pnlVDWBayern.Location = pnlFilter.Location
        End Select

        Dim oparamField As Object
        For Each oparamField In reportDocument.ParameterFields()
            Dim oParameterName As String = oparamField.ParameterFieldName

            Select Case oParameterName.ToUpper
                Case "SHOWTECHNRENTNER"
                    chkTechnrentner.Enabled = True
                Case "GETRENNT"
                    cmbGruppe.Enabled = True
                Case "ARCHIVIERT"
                    cmbArchiviert.Enabled = True
                Case "JEMANDANT"
                    ' This control is enabled only while the category text is exactly "Bestand".
                    chkJeMandant.Enabled = (cmbKategorie.Text = "Bestand")
                Case "DRUCKDATUM"
                    chkDruckDatum.Enabled = True
                Case "SEITENZAHL"
                    cmbCRXSeitenzahl.Enabled = True
                Case "BEIHILFEANZ", "BEIH"
                    chkBeihilfe.Enabled = glob_beih
                Case "USEBARWERTE"
                    chkBarwerte.Enabled = True
                Case "ANZJAHRE"
                    txtAnzJahre.Enabled = True
                Case "ZAVV"
                    If Not (cmbZinsanteil.Items.Contains(zaVV)) Then
                        cmbZinsanteil.Items.Add(zaVV)
                    End If
                Case "PRINTZA"
                    Try

                        ' Appending "" turns a missing value into an empty string, and any
                        ' exception here just leaves the previous-year variant out.
                        Dim fmzaNachtragView As String = sysparFNC.getSysPar("ZAErgebnis", "0") & ""

                        If IsNumeric(fmzaNachtragView) AndAlso fmzaNachtragView <> 0 Then
                            If Not (cmbZinsanteil.Items.Contains(zaKPMG)) Then
                                cmbZinsanteil.Items.Add(zaKPMG)
                            End If
                        End If

                    Catch ex As Exception

                    End Try

            End Select

        Next oparamField


        ' With only the no-print entry present the combo is locked; otherwise the saved choice is
        ' restored.
        If cmbZinsanteil.Items.Count = 1 Then
            cmbZinsanteil.Enabled = False
        Else
            cmbZinsanteil.Enabled = True
            cmbZinsanteil.Text = My.Settings.printZinsausweis
        End If

        chkUnterschiedsbetragESTG.Checked = My.Settings.crxUnterschiedsbetrag
        chkAnonymisierung.Checked = My.Settings.Anonymisierung

    End Sub

End Class

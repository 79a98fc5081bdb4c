''' <summary>
''' Combines two aids for Windows Forms input. The first is KeyPress handlers that reject characters
''' a field must not contain. The second is a per-tab check that marks a TabPage when its controls
''' hold something other than their blank or default state. Each add…Action method wraps its
''' controls in a Func(Of Boolean) and registers it through addTabPageValidationAction. execute
''' later looks up that function for a tab and passes the result to showTabChanged, which writes ""
''' or "changed" into the tab's Tag and invalidates the parent so it repaints. A tab must be
''' registered before execute does anything for it.
''' </summary>
Module ValidatorModule
    ''' <summary>
    ''' Holds one check per TabPage. True means every watched control is still blank or default;
    ''' False means the user entered something there.
    ''' </summary>
    Dim tabValidateActions As New Dictionary(Of TabPage, Func(Of Boolean))
    ''' <summary>
    ''' Setting e.Handled drops the key. Allowed are digits, the dot, backspace and three control
    ''' characters, so editing keys keep working while letters are rejected.
    ''' </summary>
    Public Sub DateValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If ("1234567890." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Accepts both comma and dot. Only the comma is limited to one occurrence, while dots may
    ''' repeat.
    ''' </summary>
    Public Sub DecimalValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If ("1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
        ' This looks at the text before the key is applied. For "3,5" a further comma is rejected,
        ' while ",5" still allows a second dot.
        If e.KeyChar = "," AndAlso CType(sender, TextBox).Text.IndexOf(",") > -1 Then
            e.Handled = True
        End If
    End Sub
    Public Sub NumericValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If ("1234567890" & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same rules as DecimalValidator, with the minus sign added to the allowed characters.
    ''' </summary>
    Public Sub NegativeDecimalValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If ("-1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
        If e.KeyChar = "," AndAlso CType(sender, TextBox).Text.IndexOf(",") > -1 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The rule depends on the radio button. If it is checked, the shortening text must be blank or
    ''' exactly "1". Otherwise the grid must hold no data rows.
    ''' </summary>
    Public Sub addTabTeilzeitAction(txtKuerzung As TextBox, optKuerzNichtErrechnen As RadioButton, grd As DataGridView, tab As TabPage)
        addTabPageValidationAction(tab, Function()
                                            If optKuerzNichtErrechnen.Checked Then
                                                If Not (txtKuerzung.Text.Trim = "" OrElse txtKuerzung.Text.Trim = "1") Then
                                                    Return False
                                                End If
                                            Else
                                                ' A grid that shows only the placeholder row for new
                                                ' entries has Rows.Count = 1 and Rows(0).IsNewRow =
                                                ' True, so it still counts as empty.
                                                If (grd.Rows.Count <> 0 AndAlso Not grd.Rows(0).IsNewRow) Then
                                                    Return False
                                                End If
                                            End If
                                            Return True

                                        End Function)
    End Sub
    ''' <summary>
    ''' The tab counts as default only when the text box is blank and the grid has no data rows.
    ''' </summary>
    Public Sub addTabJubilaeumAction(grd As DataGridView, txt As TextBox, tab As TabPage)
        addTabPageValidationAction(tab, Function()
                                            If txt.Text.Trim <> "" Then
                                                Return False
                                            End If
                                            If (grd.Rows.Count <> 0 AndAlso Not grd.Rows(0).IsNewRow) Then
                                                Return False
                                            End If
                                            Return True
                                        End Function)
    End Sub
    ''' <summary>
    ''' Either checked box marks the tab as changed.
    ''' </summary>
    Public Sub addTabBeihilfeAction(chkV As CheckBox, chkP As CheckBox, tab As TabPage)
        addTabPageValidationAction(tab, Function()
                                            If chkV.Checked Or chkP.Checked Then
                                                Return False
                                            End If
                                            Return True
                                        End Function)
    End Sub
    ''' <summary>
    ''' Same pattern as the Beihilfe tab: the tab is default only while both boxes are unchecked.
    ''' </summary>
    Public Sub addTabAbwHbl(chkabwhbl As CheckBox, chkabs As CheckBox, tab As TabPage)
        addTabPageValidationAction(tab, Function()
                                            If chkabwhbl.Checked Or chkabs.Checked Then
                                                Return False
                                            End If
                                            Return True
                                        End Function)
    End Sub

    ''' <summary>
    ''' Each text box passes when it is disabled, blank, or fully wrapped in parentheses, as
    ''' textBoxRGChange decides. The first box that fails ends the check with False.
    ''' </summary>
    Public Sub addTabAbweichungenAction(txtPersonZinsFuss As TextBox, txtAnzZahlungen As TextBox, txtRenteAb As TextBox,
                                        txtArRenDynProz As TextBox, txtRenteBis As TextBox, cmbFinanzierungsBeginn As ComboBox,
                                        txtGebDatPartner As TextBox, txtHrWertBeamte As TextBox, txtAnrSVJahre As TextBox,
                                        txtAnrSVProzent As TextBox, txtBeteiligungsfaktor As TextBox, tab As TabPage)
        addTabPageValidationAction(tab, Function()
                                            If textBoxRGChange(txtPersonZinsFuss) = False And txtPersonZinsFuss.Enabled Then
                                                Return False
                                            End If
                                            If textBoxRGChange(txtAnzZahlungen) = False And txtAnzZahlungen.Enabled Then
                                                Return False
                                            End If
                                            If textBoxRGChange(txtRenteAb) = False And txtRenteAb.Enabled Then
                                                Return False
                                            End If
                                            If textBoxRGChange(txtArRenDynProz) = False And txtArRenDynProz.Enabled Then
                                                Return False
                                            End If
                                            If textBoxRGChange(txtRenteBis) = False And txtRenteBis.Enabled Then
                                                Return False
                                            End If
                                            ' For the combo box, any non-blank text counts as a
                                            ' change while it is enabled; parentheses are not
                                            ' accepted here.
                                            If cmbFinanzierungsBeginn.Text.Trim <> "" And cmbFinanzierungsBeginn.Enabled Then
                                                Return False
                                            End If
                                            If textBoxRGChange(txtGebDatPartner) = False And txtGebDatPartner.Enabled Then
                                                Return False
                                            End If
                                            If textBoxRGChange(txtHrWertBeamte) = False And txtHrWertBeamte.Enabled Then
                                                Return False
                                            End If
                                            If textBoxRGChange(txtAnrSVJahre) = False And txtAnrSVJahre.Enabled Then
                                                Return False
                                            End If
                                            If textBoxRGChange(txtAnrSVProzent) = False And txtAnrSVProzent.Enabled Then
                                                Return False
                                            End If
                                            If textBoxRGChange(txtBeteiligungsfaktor) = False And txtBeteiligungsfaktor.Enabled Then
                                                Return False
                                            End If
                                            Return True
                                        End Function)
    End Sub
    ''' <summary>
    ''' The tab is marked as changed exactly when the box is checked.
    ''' </summary>
    Public Sub addTabATZAction(chkATZ As CheckBox, tab As TabPage)
        addTabPageValidationAction(tab, Function()
                                            If chkATZ.Checked Then
                                                Return False
                                            Else
                                                Return True
                                            End If
                                        End Function)
    End Sub
    ''' <summary>
    ''' The remarks tab counts as default only while its text is blank after trimming.
    ''' </summary>
    Public Sub addTabHinweisAction(txtBemerkungen As TextBox, tab As TabPage)
        addTabPageValidationAction(tab, Function()
                                            Return txtBemerkungen.Text.Trim = ""
                                        End Function)
    End Sub

    ''' <summary>
    ''' Dictionary.Add throws an ArgumentException if the same TabPage is registered twice, so each
    ''' tab may be registered only once.
    ''' </summary>
    Public Sub addTabPageValidationAction(tab As TabPage, ByVal func As Func(Of Boolean))
        tabValidateActions.Add(tab, func)
    End Sub
    ''' <summary>
    ''' Tabs with no registered check are left untouched, and their Tag keeps its earlier value.
    ''' </summary>
    Public Sub execute(tab As TabPage)
        If tabValidateActions.ContainsKey(tab) Then
            ' The tab is first reset to unmarked. If the stored function is Nothing, it stays
            ' unmarked instead of keeping an earlier "changed".
            showTabChanged(tab, True)
            Dim tmp As Func(Of Boolean)
            tmp = tabValidateActions(tab)
            If tmp IsNot Nothing Then
                showTabChanged(tab, tmp())
            End If
        End If
    End Sub
    ''' <summary>
    ''' The state is stored as text in tab.Tag: "" when valid and "changed" otherwise. Invalidating
    ''' the parent makes the tab control redraw with the new state.
    ''' </summary>
    Public Sub showTabChanged(tab As TabPage, isValid As Boolean)
        If isValid Then
            tab.Tag = ""
        Else
            tab.Tag = "changed"
        End If
        ' A TabPage that has not been added to a container has no parent, and then only the Tag is
        ' set.
        If tab.Parent IsNot Nothing Then
            tab.Parent.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Returns True for blank text or text that starts with "(" and ends with ")" after trimming.
    ''' For example, " (5) " gives True and "5" gives False.
    ''' </summary>
    Private Function textBoxRGChange(txt As TextBox) As Boolean
        If txt.Text.Trim <> "" Then
            If txt.Text.Trim.StartsWith("(") And txt.Text.Trim.EndsWith(")") Then
                Return True
            Else
                Return False
            End If
        End If
        Return True
    End Function
End Module

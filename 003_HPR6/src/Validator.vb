''' <summary>
''' KeyPress handlers for text boxes, each passing only a fixed character set plus backspace and
''' clipboard keys and setting Handled to drop anything else. The decimal variants also admit
''' separators and refuse a second comma. Each handler judges only the typed key, so it must be
''' attached to a KeyPress event.
''' </summary>
Module Validator

    Public Sub DateValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' ChrW(8) is backspace, ChrW(22) Ctrl+V, ChrW(3) Ctrl+C and ChrW(24) Ctrl+X, so editing
        ' and clipboard keys pass; any character not listed is swallowed by setting Handled.
        If ("1234567890." & ChrW(8) & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

#Region "Number validation"
    Public Sub DecimalValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If ("1234567890,." & ChrW(8) & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If


        ' The second check runs after the allowed-set test, so typing "," into "3,5" is dropped
        ' while periods stay unlimited.
        If CStr(e.KeyChar) = "," Then
            ' The sender must be a TextBox, or CType throws an InvalidCastException.
            If CType(sender, System.Windows.Forms.TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    Public Sub NumericValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If ("1234567890" & ChrW(8) & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    Public Sub NegativeDecimalValidator(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' This is like DecimalValidator but also accepts "-", in any position and any number of
        ' times.
        If ("-1234567890,." & ChrW(8) & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If CStr(e.KeyChar) = "," Then
            If CType(sender, System.Windows.Forms.TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If
    End Sub
#End Region

End Module

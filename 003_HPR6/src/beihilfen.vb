' Deletes a Beihilfe tariff chosen in a combo box after refusing to delete the only entry or the
' tariff selected for calculation. It then moves the selection and stores the newly selected name
' in the system parameter Beih-TarifBearb.
Imports HPR6DAO

Friend Module beihilfen

    ''' <summary>
    ''' Returns True only after a confirmed, successful delete. An empty box, a refusal, a declined
    ''' prompt or a database error all give False, since Return Nothing in a Boolean function yields
    ''' False.
    ''' </summary>
    Friend Function deleteTarifx(ByVal cmbBhtTabellen As ComboBox) As Boolean
        Dim tarifName As String
        Dim allesOK As Boolean
        If cmbBhtTabellen.Text.Length = 0 Then
            Beep()
            Return False
        End If

        If cmbBhtTabellen.Items.Count = 1 Then
            show_msg("Diese Tabelle kann nicht gelöscht werden, da sonst keine mehr vorhanden wäre.", MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        ' Both names are compared trimmed and upper-cased, so "beispieltarif " matches the default
        ' "Beispieltarif".
        tarifName = getSysPar("Beih-Tarif", "Beispieltarif").Trim.ToUpper
        If tarifName = cmbBhtTabellen.Text.Trim.ToUpper Then
            MsgBox("Der Tarif kann nicht gelöscht werden, da er momentan für die Berechnung ausgewählt wurde" + vbCrLf + vbCrLf + "Ändern Sie zuerst in den Rechengrundlagen den ausgewählten Beihilfetarif", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return Nothing
        End If
        If MsgBox("Wollen Sie den Beihilfetarif '" & cmbBhtTabellen.Text & "' löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.Yes Then
            Try
                ' Deletes every BhTarif row with this name, whatever its SQLBestand.
                hpr5Conn.CallSQL("Delete from BhTarif where Name='" & cmbBhtTabellen.Text.Replace("'", "''") & "'", True, False)
                ' The first remaining entry is selected before its text is stored as the tariff
                ' being edited; the list is bound, so the deleted entry is still in it.
                cmbBhtTabellen.SelectedIndex = If(cmbBhtTabellen.FindStringExact(cmbBhtTabellen.Text) = 0, 1, 0)
                sysparFNC.setSysPar("Beih-TarifBearb", cmbBhtTabellen.Text)
                allesOK = True
            Catch exc As Exception
                Return False
            End Try
        End If
        Return allesOK
    End Function


End Module

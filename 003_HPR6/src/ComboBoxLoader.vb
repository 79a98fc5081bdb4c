''' <summary>
''' Fills pension-type and person-group lists with fixed German labels. The pension-type loaders put
''' "Beamtenversorgung" in only when glob_beamt is set, so that flag must be set before they run.
''' The ComboBox person-group loader clears and rebuilds its list for the chosen pension type, so it
''' can run again each time the type changes. The other loaders only append, so calling them twice
''' on one control adds every entry twice.
''' </summary>
Module ComboBoxLoader

    Public Sub loadVersorgungsart(cmb As CheckedListBox)
        With cmb.Items
            .Add("")
            If glob_beamt Then
                ' Passing True checks the item, so every type starts selected and only the leading
                ' empty entry is unchecked.
                .Add("Beamtenversorgung", True)
            End If
            .Add("Dynamik", True)
            .Add("Kapitalzusage", True)
        End With

    End Sub

    Public Sub loadVersorgungsart(cmb As ComboBox)
        With cmb.Items
            .Add("")
            If glob_beamt Then
                .Add("Beamtenversorgung")
            End If
            .Add("Dynamik")
            .Add("Kapitalzusage")
        End With
    End Sub

    Public Sub loadPersonengruppe(cmb As ComboBox, versorgungsArt As String)
        ' Trim lets values with surrounding spaces match. Matching is case-sensitive, so any other
        ' spelling, including an empty string, falls to Case Else and leaves just the empty entry.
        Select Case versorgungsArt.Trim()
            Case "Beamtenversorgung"
                With cmb.Items
                    .Clear()
                    .Add("")
                    .Add("Aktive(r)")
                    .Add("ehem. Aktive(r)")
                    .Add("Versorgungsempfänger")
                    .Add("Waise")
                    .Add("Waise (lebensl. Zahlung)")
                    .Add("Witwe(r)")
                    .Add("Invalide")
                End With
            Case "Dynamik"
                With cmb.Items
                    .Clear()
                    .Add("")
                    .Add("Aktive(r)")
                    .Add("ehem. Aktive(r)")
                    .Add("Rentner(in)")
                    .Add("Waise")
                    .Add("Waise (lebensl. Zahlung)")
                    .Add("Witwe(r)")
                    .Add("Invalide")
                End With
            Case "Kapitalzusage"
                With cmb.Items
                    .Clear()
                    .Add("")
                    .Add("Aktive(r)")
                    .Add("ehem. Aktive(r)")
                End With
            Case Else
                With cmb.Items
                    .Clear()
                    .Add("")
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Lists every group of both pension types, all checked, with no empty entry and no clearing
    ''' first.
    ''' </summary>
    Public Sub loadPersonengruppe(cmb As CheckedListBox)
        With cmb.Items
            .Add("Aktive(r)", True)
            .Add("ehem. Aktive(r)", True)
            .Add("Rentner(in)", True)
            .Add("Versorgungsempfänger", True)
            .Add("Waise", True)
            .Add("Waise (lebensl. Zahlung)", True)
            .Add("Witwe(r)", True)
            .Add("Invalide", True)
        End With

    End Sub
End Module

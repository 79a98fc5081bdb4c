''' <summary>
''' Helpers for simulation runs. One derives a person's calculation cut-off date from the birth date
''' and status in shared globals and records it on the person's row. The other reads an application
''' path from the current user's registry.
''' </summary>
Friend Module simulation

    ''' <summary>
    ''' Returns buf_gebdat plus 60 years when buf_sd_dv is "Rentner(in)" or "Altersgeldempfänger",
    ''' and plus 16 years otherwise. The date is also stored in rgBerechnungsStichTag and written to
    ''' the row's "Bemerkungen" column.
    ''' </summary>
    Friend Function checkStichtag(ByVal drPerson As DataRow) As Date
        rgBerechnungsStichTag = CDate(getDrRGa("Stichtag", CStr(defStichtag)))
        Select Case buf_sd_dv
            Case "Rentner(in)", "Altersgeldempfänger"
                rgBerechnungsStichTag = DateAdd(DateInterval.Year, 60, buf_gebdat)
                drPerson("Bemerkungen") = "Stichtag: " & rgBerechnungsStichTag
            Case Else
                rgBerechnungsStichTag = DateAdd(DateInterval.Year, 16, buf_gebdat)
                drPerson("Bemerkungen") = "Stichtag: " & rgBerechnungsStichTag
        End Select
        checkStichtag = rgBerechnungsStichTag
    End Function

    Friend Function getSimulationApplicPath() As String
        Dim regKey As Microsoft.Win32.RegistryKey
        getSimulationApplicPath = ""
        ' Simulation-Eintrag auslesen
        On Error Resume Next
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Qualelio Information GmbH\Simulation\Application", True)
        getSimulationApplicPath = regKey.GetValue("R3BestandssimulationApplicPath") & ""
        regKey.Close()
        Exit Function

    End Function

End Module

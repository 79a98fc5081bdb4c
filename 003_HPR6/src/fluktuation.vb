''' <summary>
''' Applies turnover to a person's rates in two ways. loadFluktuation reads per-sex rates by entry
''' age and service years from two tables once and caches them. F_FlukDachwerte loads them on
''' demand, stores the entry age in x0_fluk, and has f_s build an age-indexed vector from it. It
''' then reduces vmb.qx.qxaa and vmb.qx.IX up to age 70, keeping the originals.
''' handleLineareFluktuation is the alternative used when vmf.useLinearFluktuation is set; in that
''' mode F_FlukDachwerte skips its table-based step.
''' </summary>
Module fluktuation
    ''' <summary>
    ''' Indexed by (sex, entry age, service years). Index 0 holds the FluktuationM rows and 1 the
    ''' FluktuationW rows; only service years 0 to 45 are filled, and every other cell stays 0.
    ''' </summary>
    Private flukTabelle(,,) As Single = Nothing
    '  0 Fluktuation: Männer
    '  1 Fluktuation: Frauen

    Friend x0_fluk As Single ' = x.x0_actual der Person =  GebDat - Eintrittsdatum
    Friend s() As Single
    Friend rgMitFluktuation As String = "Keine"

    Friend Function loadFluktuation() As Boolean
        Try
            ' Cached after the first success. The Catch resets the field to Nothing, so a failed
            ' load is retried on the next call.
            If Not flukTabelle Is Nothing Then Return True
            ReDim flukTabelle(2, 115, 75)

            Dim mTab As New clsMultiDS("Select * from FluktuationM", "FluktuationM", GlobalVars.hprhnConn, False, Nothing, True)
            mTab.Add("Select * from FluktuationW", "FluktuationW", False, Nothing, False)

            Dim i As Integer, row As DataRow, tmpTab As DataTable
            Dim j As Integer
            tmpTab = mTab.DataTable("FluktuationM")
            For Each row In tmpTab.Rows
                i = row("eintrittsalter")
                For j = 0 To 45 ' dienstjahre
                    ' Prefixing "0" makes a null or empty cell convert to 0 instead of failing,
                    ' while a number keeps its value after the leading zero.
                    flukTabelle(0, i, j) = "0" & row("Dienstjahre" & j)
                Next
            Next
            tmpTab = mTab.DataTable("FluktuationW")
            For Each row In tmpTab.Rows
                i = row("eintrittsalter")
                For j = 0 To 45
                    flukTabelle(1, i, j) = "0" & row("Dienstjahre" & j)
                Next
            Next
            Return True
        Catch ex As Exception
            flukTabelle = Nothing
            MsgBox("Fehler in Zeile 43: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Return False
        End Try
    End Function

    Friend Function F_FlukDachwerte() As Boolean
        Try
            ' A missing table or a zero in this cell is taken to mean the table has not been loaded yet.
            If flukTabelle Is Nothing OrElse flukTabelle(0, 30, 1) = 0 Then
                If Not loadFluktuation() Then Return False
            End If
            Dim I As Integer, twert, Pwert, qxaa2, IX2 As Double
            If vmb.buf_sd_dv = "Aktive(r)" Then
                ' Kept in the module field rather than a local because f_s reads x0_fluk to pick
                ' both the table row and the start age.
                x0_fluk = vmb.f_Alter(vmb.buf_gebdat, vmb.buf_eintritt, "O")
                If vmb.useFluktuation And Not vmf.useLinearFluktuation Then
                    s = f_s()
                    ' The Single entry age is rounded to an Integer start value; ages above 70 are
                    ' not adjusted.
                    For I = x0_fluk To 70
                        qxaa2 = vmb.qx.qxaa(I)
                        IX2 = vmb.qx.IX(I)
                        ' Example: s 0.1, IX2 0.01 and qxaa2 0.02 give a factor of 0.985, so s
                        ' becomes 0.0985. The next line divides that factor back out, so Pwert = 1
                        ' - 0.05 = 0.95, qxaaDach = 0.019 and IXDach = 0.0095.
                        s(I) *= (1 - 0.5 * (IX2 + qxaa2))
                        Pwert = 1 - 0.5 * s(I) / (1 - 0.5 * (IX2 + qxaa2))
                        twert = qxaa2 * Pwert
                        vmb.qx.qxaaDach(I) = twert
                        twert = IX2 * Pwert
                        vmb.qx.IXDach(I) = twert
                        vmb.qx.qxaaOrig(I) = qxaa2
                        vmb.qx.IxOrig(I) = IX2
                        ' The adjusted values replace qxaa and IX in place, while the Orig arrays
                        ' keep the inputs; a repeated call would start from the already adjusted
                        ' values.
                        vmb.qx.qxaa(I) = vmb.qx.qxaaDach(I)
                        vmb.qx.IX(I) = vmb.qx.IXDach(I)
                    Next I
                End If
            End If
            F_FlukDachwerte = True
        Catch ex As Exception
            If vmb.berechenePersonOnScreen Then
                MsgBox("Fehler in Zeile 109: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End If
            F_FlukDachwerte = False
        End Try

    End Function

    ''' <summary>
    ''' Returns a 116-element vector where position age holds the rate for service years age minus
    ''' x0_fluk. For entry age 30, smm(30) is column 0 and smm(75) column 45. Ages below the entry
    ''' age stay 0, and entry ages under 30 reach service years beyond 45, which read 0. Requires
    ''' loadFluktuation to have run and x0_fluk to be set.
    ''' </summary>
    Friend Function f_s() As Single()
        'Called by F_FlukDachwerte

        Dim i As Integer, m As Integer, geschl As Integer, smm() As Single

        ' A value of 0 reads the FluktuationM rates; any other value reads FluktuationW.
        If vmb.buf_geschlecht = 0 Then geschl = 0 Else geschl = 1
        ReDim smm(115)
        m = 0
        For i = x0_fluk To 75
            smm(i) = flukTabelle(geschl, x0_fluk, m)
            m += 1
        Next
        Return smm
    End Function

    ''' <summary>
    ''' Returns Wert unchanged when bedingung is false, linear turnover is off, or the person is not
    ''' active. Otherwise it subtracts the percentage for position GZ(xm)+offset; for example, 1000
    ''' at 5 percent gives 950.
    ''' </summary>
    Public Function handleLineareFluktuation(ByVal Wert As Single, ByVal bedingung As Boolean, Optional ByVal offset As Integer = 0) As Long
        If bedingung Then
            If vmf.useLinearFluktuation Then
                'Fluktuation lineare berücksichtigen: 22.02.2022:
                Dim prozent As Single
                Dim flukVektor() As Single

                Select Case vmb.buf_sd_dv
                    Case "Aktive(r)"
                        '1. Fluktuation abziehen
                    Case Else
                        '2. keine Fluktuation abziehen
                        handleLineareFluktuation = Wert
                        Exit Function
                End Select
                ' Uses the lower of the configured end age and the retirement age as the end age
                ' of the vector.
                If vmf.rgFlukEndalter > vmb.buf_Altersrente_ab Then
                    flukVektor = vmf.getFlukVektor(vmb.buf_Altersrente_ab, vmf.rgFlukWert)
                Else
                    flukVektor = vmf.getFlukVektor(vmf.rgFlukEndalter, vmf.rgFlukWert)
                End If
                ' An index past the end of the vector reuses its last percentage.
                If flukVektor.Length > vmb.GZ(vmb.xm) + offset Then
                    prozent = flukVektor(vmb.GZ(vmb.xm) + offset)
                Else
                    prozent = flukVektor(flukVektor.Length - 1)
                End If
                Try
                    ' CInt rounds to whole units; an overflow is swallowed, and Wert keeps its
                    ' unreduced value.
                    Wert = CInt(Wert - prozent / 100 * Wert)
                Catch ex As Exception

                End Try
            End If
        End If

        handleLineareFluktuation = Wert
    End Function

End Module

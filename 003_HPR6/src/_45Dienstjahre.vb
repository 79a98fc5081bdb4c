''' <summary>
''' Retirement of civil servants after 45 years of service, chosen in the calculation bases
''' ("rente45DJneu"): "N" no, "E" service counted from entry, "A" from the start of credited
''' service. The years and the minimum age come from the state rule set (clsbundesland).
''' </summary>
Friend Module _45Dienstjahre
    ''' <summary>
    ''' Reads the choice from the calculation bases into vmb.rg45DienstJahreNeu and
    ''' vmb.rg45DienstJahre.
    ''' </summary>
    Friend Sub init45Dienstjahre()
        vmb.rg45DienstJahreNeu = rechengrundlagen.getDrRGa("rente45DJneu", "N").Trim.ToUpper
        vmb.rg45DienstJahre = (vmb.rg45DienstJahreNeu = "E" OrElse vmb.rg45DienstJahreNeu = "A")
    End Sub

    ''' <summary>
    ''' The earliest age at which an active civil servant has served the years and reached the
    ''' minimum age of the state (for firefighters the FWB values); when it lies below renteAb it is
    ''' returned and kept in vmb.buf_rente45Dienstjahre, otherwise renteAb is returned. Example with
    ''' 45 years and 65: born 01.01.1960, entry 01.08.1977 gives 63 years, so 65 instead of 67.
    ''' </summary>
    Friend Function getRente45Dienstjahre(ByVal eintritt As String, ByVal anrbeg As String, ByVal gebdat As Date, ByVal renteAb As Integer,
                                          ByVal kuerzErrechnen As Boolean, ByVal ktab() As Double, ByVal sd_dv As String,
                                          ByVal zulage As String, ByVal isBeamtenVersorgung As Boolean) As Integer
        If Not vmb.rg45DienstJahre OrElse Not isBeamtenVersorgung OrElse _modBundesland.clsbundesland Is Nothing Then Return renteAb
        Select Case sd_dv
            Case "Aktive(r)", "Beamte auf Zeit"
            Case Else
                Return renteAb
        End Select
        Dim beginn As String = eintritt
        If vmb.rg45DienstJahreNeu = "A" AndAlso IsDate(anrbeg) Then beginn = anrbeg
        If Not IsDate(beginn) Then Return renteAb

        Dim feuerwehr As Boolean = ("" & zulage).StartsWith("Feuer")
        Dim jahre As Integer = If(feuerwehr, _modBundesland.clsbundesland.mindestDienstjahreFWB45, _modBundesland.clsbundesland.mindestDienstjahre45)
        Dim mindestAlter As Integer = If(feuerwehr, _modBundesland.clsbundesland.mindestAlterFWB45, _modBundesland.clsbundesland.mindestAlter45)

        Dim erfuellt As Date = DateAdd(DateInterval.Year, jahre, CDate(beginn))
        Dim alter As Integer = erfuellt.Year - gebdat.Year
        If DateAdd(DateInterval.Year, alter, gebdat) < erfuellt Then alter += 1
        If alter < mindestAlter Then alter = mindestAlter
        If alter >= renteAb Then Return renteAb
        vmb.buf_rente45Dienstjahre = alter
        Return alter
    End Function

    ''' <summary>
    ''' Sentence for the report on the 45-year rule of the state; "" when the rule is off.
    ''' </summary>
    Friend Function get45DienstjahreText(ByVal bundesland As String) As String
        If Not vmb.rg45DienstJahre OrElse _modBundesland.clsbundesland Is Nothing Then Return ""
        Return "Beamte, die " & _modBundesland.clsbundesland.mindestDienstjahre45 & " Dienstjahre erreicht haben, treten mit Vollendung des " &
               _modBundesland.clsbundesland.mindestAlter45 & ". Lebensjahres in den Ruhestand (" & bundesland & ", " &
               If(vmb.rg45DienstJahreNeu = "A", "Dienstzeit ab Anrechnungsbeginn", "Dienstzeit ab Eintritt") & ")."
    End Function
End Module

''' <summary>
''' Holds report formula source text as string constants, written in a Basic-like syntax that reads
''' {PersErg.field} values and a {?prognose} parameter. Each fragment appends lines to a variable s,
''' separating them with Chr(10) &amp; Chr(13), and ends with vbNewLine so fragments can be
''' concatenated into one formula. crxBewertungsverfahren is the only fragment that assigns s from
''' scratch, so it must come first, and the others only extend it. The order of concatenation fixes
''' the order of the printed lines.
''' </summary>
Module crxFormularFields

    ''' <summary>
    ''' A null method prints a single space. "Teilwertverfahren" prints as is, and any other value
    ''' prints Anwartschaftsbarwertverfahren. In that last case, when ErgBilMoGRatierlich is set, a
    ''' second line names the m/n-tel shortening, using the degressive variant when ErgDegrMntel is
    ''' set.
    ''' </summary>
    Const crxBewertungsverfahren As String = _
"if not(isnull({PersErg.berechnungsvariante}))then" & vbNewLine & _
"If {PersErg.berechnungsvariante} = ""Teilwertverfahren"" Then " & vbNewLine & _
"    s = ""Teilwertverfahren""" & vbNewLine & _
"Else" & vbNewLine & _
"    s = ""Anwartschaftsbarwertverfahren""" & vbNewLine & _
"    if {PersErg.ErgBilMoGRatierlich} Then" & vbNewLine & _
"        if {PersErg.ErgDegrMntel} Then" & vbNewLine & _
"            s = s & Chr(10) & Chr(13) & ""Kürzung nach degressivem m/n-tel""" & vbNewLine & _
"        else" & vbNewLine & _
"            s = s & Chr(10) & Chr(13) & ""Kürzung nach m/n-tel""" & vbNewLine & _
"        End if" & vbNewLine & _
"    End if" & vbNewLine & _
"End If" & vbNewLine & _
"else" & vbNewLine & _
"    s = "" """ & vbNewLine & _
"end if" & vbNewLine

    ''' <summary>
    ''' Unconditional line: the interest rate is printed even when it is empty or zero.
    ''' </summary>
    Const crxZinsV As String = _
    "s = s & Chr(10) & Chr(13) & ""Zins Versorgung: "" & {PersErg.ErgZinsVorsorge} & "" %""" & vbNewLine

    ''' <summary>
    ''' Prefixing "0" lets an empty value convert to 0. For example, "2.5" becomes "02.5", which is
    ''' 2.5, so the trend line is printed, while an empty field gives 0 and is skipped.
    ''' </summary>
    Const crxTrend As String = _
    "If Not isnull({PersErg.Rententrent}) Then" & vbNewLine & _
    "   If CDbl(""0"" & {PersErg.Rententrent}) > 0 Then" & vbNewLine & _
    "        s = s & Chr(10) & Chr(13) & ""Rententrend: "" & {PersErg.Rententrent} & "" %""" & vbNewLine & _
    "    End If" & vbNewLine & _
    "End If" & vbNewLine & _
    "If Not isnull({PersErg.Gehaltstrent}) Then" & vbNewLine & _
    "    If CDbl(""0"" & {PersErg.Gehaltstrent}) > 0 Then" & vbNewLine & _
    "        s = s & Chr(10) & Chr(13) & ""Lohn- Gehaltstrend: "" & {PersErg.Gehaltstrent} & "" %""" & vbNewLine & _
    "    End If" & vbNewLine & _
    "End If" & vbNewLine

    Const crxATZBerart As String = _
    "If Not isnull({PersErg.ErgATZBerArt}) Then" & vbNewLine & _
    "    If CDbl(""0"" & {PersErg.ErgBarwertATZ}) > 0 Then" & vbNewLine & _
    "        If {PersErg.ErgATZBerArt} = ""P"" Then" & vbNewLine & _
    "            s = s & Chr(10) & Chr(13) & ""Bewertungsverfahren ATZ: Pauschalwertverfahren""" & vbNewLine & _
    "        End If" & vbNewLine & _
    "        If {PersErg.ErgATZBerArt} = ""V"" Then" & vbNewLine & _
    "            s = s & Chr(10) & Chr(13) & ""Bewertungsverfahren ATZ: Versicherungsmathematisch""" & vbNewLine & _
    "        End If" & vbNewLine & _
    "        If {PersErg.ErgATZBerArt} = ""I"" Then" & vbNewLine & _
    "            s = s & Chr(10) & Chr(13) & ""Bewertungsverfahren ATZ: IDW""" & vbNewLine & _
    "        End If" & vbNewLine & _
    "    End If" & vbNewLine & _
    "End If" & vbNewLine

    ''' <summary>
    ''' Prints the raw ErgJubBerArt value, not a mapped text, and only when the anniversary partial
    ''' value is positive.
    ''' </summary>
    Const crxJubArt As String = _
    "If Not isnull({PersErg.ErgJubBerArt}) Then" & vbNewLine & _
    "    If CDbl(""0"" & {PersErg.ErgTeilwertJub}) > 0 Then" & vbNewLine & _
    "        s = s & Chr(10) & Chr(13) & ""Bewertungsverfahren Jubiläum: "" & {PersErg.ErgJubBerArt}" & vbNewLine & _
    "    End If" & vbNewLine & _
    "End If" & vbNewLine

    ''' <summary>
    ''' The modification suffix is appended to the same line as the fluctuation note. It appears
    ''' only when fluctuation is set and the deviation is non-null and non-zero.
    ''' </summary>
    Const crxFluktuation As String = _
    "if {PersErg.ergFluktuation} Then" & vbNewLine & _
    "   s = s & Chr(10) & Chr(13) & ""Fluktuation wurde berücksichtig.""" & vbNewLine & _
    "If not isnull({PersErg.ergFluktAbweichung}) Then" & vbNewLine & _
    "If {PersErg.ergFluktAbweichung}<> 0 Then" & vbNewLine & _
    "    s = s & "" - Modifikation: "" & {PersErg.ergFluktAbweichung} & "" %""" & vbNewLine & _
    "    End If" & vbNewLine & _
    "End If" & vbNewLine & _
    "End If" & vbNewLine

    Const crxStichtag As String = _
    "if not(isnull({PersErg.ErgStichtag}))then" & vbNewLine & _
    "   s = s & chr(10) & chr(13) & ""Stichtag: "" & {PersErg.ErgStichtag}" & vbNewLine & _
    "end if" & vbNewLine

    ''' <summary>
    ''' The {?prognose} report parameter gates the line, so a record marked mitPrognose prints
    ''' nothing while that parameter is false.
    ''' </summary>
    Const crxPrognose As String = _
    "if {?prognose} then" & vbNewLine & _
    "  if not(isnull({PersErg.mitPrognose}))then" & vbNewLine & _
    "      if {PersErg.mitPrognose} then" & vbNewLine & _
    "          s = s & chr(10) & chr(13) & ""Prognoseberechnung: Ja""" & vbNewLine & _
    "       end if" & vbNewLine & _
    "   end if" & vbNewLine & _
    "End if" & vbNewLine


    ''' <summary>
    ''' Unconditional, like crxZinsV: the field is printed with a percent sign even when it is
    ''' empty.
    ''' </summary>
    Const crxZinsBh As String = _
    "s = s & Chr(10) & Chr(13) & ""Zins Beihilfe: "" & {PersErg.ErgZinsBeihilfe} & "" %""" & vbNewLine

End Module

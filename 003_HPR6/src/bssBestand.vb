' Holds one person's record as text fields. Each setter takes a raw string, trims or normalises
' it, and checks it against fixed codes, numeric ranges or date rules. When input is rejected, the
' setter appends a message to fehlertext instead of throwing. Most getters return the stored text,
' but several derive their result from other fields or from form and global defaults (BSS controls
' and vg-prefixed values). Order matters: gebDat must be set before zusageDat is assigned and
' before anrBeginn or teilzeit is read, zulageBeamtenrecht must come before renteAb, anrJahreGRV
' and anrBeginn because it sets feuBea, and bundesLandM must come before familienZuschlag.
' Adjustments that replace an input value are logged through schreibe_fehler with the row held in
' privZeile.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class bssBestand
    ''' <summary>
    ''' Most fields hold the text form of a value. Several setters assign a Single or Double into
    ''' these String fields, which Option Strict Off converts to the number's string form, so the
    ''' stored text can differ from the input; for example "03" is kept as "3".
    ''' </summary>
    Dim privEintrittDat As String = ""
    Dim privAustrittDat As String = ""
    Dim privanspruchsArt As String = ""
    Dim privZusageDat As String = ""
    Friend importLogik As String
    ''' <summary>
    ''' Collects every validation message for the record, most ending in vbCrLf. Nothing in this
    ''' class resets it, so messages from all setters and getters accumulate in call order.
    ''' </summary>
    Friend fehlertext As String = ""
    Dim privGebDat As String = ""
    Dim privRenteAb As String = ""
    Friend jubiDaten As String = ""
    Friend privRente As String = ""
    ''' <summary>
    ''' Row number handed to schreibe_fehler whenever a date is moved to a minimum age or a start
    ''' date is shifted; it is set from outside the class.
    ''' </summary>
    Friend privZeile As Integer
    Dim privpersNr As String = ""
    Dim privmnr As String = ""
    Friend privGeschl As String = ""
    Friend name As String = ""
    Friend vorname As String = ""
    Friend pplz As String = ""
    Friend port As String = ""
    Friend pstrasse As String = ""
    Friend mplz As String = ""
    Friend mort As String = ""
    Friend mstrasse As String = ""
    Friend privrentenEintrittATZ As String = ""
    Private privZinsATZ As String = ""
    Private privAnrFaktorSV As String = ""
    Private privAnzZahlungen As String = ""
    Private privHBLAnteil As String = ""
    Private privWaisenEndAlter As String = ""
    Friend orgEinheit As String = ""
    Private privbilanzMonat As String = ""
    Private privbundesland As String = ""
    Private privZinsGl As String = ""
    Dim privzinsVorsorge As String = ""
    Dim privzinsBeihilfe As String = ""
    Friend textNr As String = ""
    Dim privzinsJubiläum As String = ""
    Friend hinweis As String = ""
    ''' <summary>
    ''' Upper bound for the interest fields (zinsJubiläum, zinsBeihilfe, zinsVorsorge, zinsATZ); a
    ''' larger value is reported but still stored.
    ''' </summary>
    Const maxZins As Integer = 100
    Const maxHBLFaktor As Integer = 100
    Const maxRentenZahl As Integer = 100
    Const maxAnrechnungGRV As Integer = 100
    ''' <summary>
    ''' Together with minJahr, this gives the accepted year range 1900 to 2100 for the date setters.
    ''' A year outside it is reported, but the date is still stored.
    ''' </summary>
    Const maxJahr As Integer = 2100
    Const minJahr As Integer = 1900
    Dim privVersart As String = ""
    Dim privGebDatPartner As String = ""
    Dim privRentenDynamik As String = ""
    Dim privfinanzierungsBeginn As String = ""
    Dim privbeteiligungsFaktor As String = ""
    Dim privArWert As String = ""
    Dim privArhWert As String = ""
    Dim privIrWert As String = ""
    Dim privIrhWert As String = ""
    Dim privHrWert As String = ""
    Dim privStgWert As String = ""
    Dim privArStgWert As String = ""
    Dim privIrStgWert As String = ""
    ''' <summary>
    ''' nurAlsAktiver and irAbgek only ever switch from False to True through their setters; no
    ''' shown code sets them back.
    ''' </summary>
    Dim privNurAlsAktiver As Boolean = False
    Dim privIrAbgek As Boolean = False
    Dim privVektorAR As String = ""
    Dim privVektorARh As String = ""
    Dim privVektorIR As String = ""
    Dim privVektorIRh As String = ""
    Dim privVektorHR As String = ""
    Dim privVektorStg As String = ""
    Dim privBeihilfe As String = ""
    Dim privrentenEintrittsAlter As String = ""
    ''' <summary>
    ''' Value-type defaults: the AR amount starts as "EUR" and every other amount as "%". The amount
    ''' getters divide the stored number by 100 only when the type is "EUR".
    ''' </summary>
    Private privARWertart As String = "EUR"
    Private privARhWertart As String = "%"
    Private privIRWertart As String = "%"
    Private privIRhWertart As String = "%"
    Private privHRWertart As String = "%"
    Private privStgWertart As String = "%"
    Private privArStgWertArt As String = "%"
    Private privIrStgWertArt As String = "%"
    Dim privLaufbahn As String = ""
    Friend arJN As Boolean
    Friend irJN As Boolean
    Friend hrJN As Boolean
    Friend stgJN As Boolean
    Friend ArStgJN As Boolean
    Friend IrStgJN As Boolean
    Dim privBSG As String = ""
    Dim privFamilienZu As String = ""
    Dim privzulageBeamtenrecht As String = ""
    Dim privRGFGehalt As String = ""
    Dim privanrfaktorGRV As String = ""
    Dim privanrJahreGRV As String = ""
    Dim privanrBeginn As String = ""
    Dim privTZ As String = ""
    Dim privKzFaktor As String = ""
    Dim privBeihBEA As Integer = 0
    Friend fZulage As Boolean = False
    Friend feuBea As Boolean = False
    ''' <summary>
    ''' Filled in parallel by tzvals: index w of tzJarr holds a year and the same index of tzFarr
    ''' holds that year's factor, both as text.
    ''' </summary>
    Friend tzFarr() As String
    Friend tzJarr() As String
    Friend privbeihB As String
    Friend privbeihEP As String
    Friend GRVAbziehen As Boolean
    Friend maxVektor As Single
    Friend wahlDatum As Date
    Friend fsjBis As Date
    Friend fsjVon As Date
    Friend fsjQuote As Single
    Friend rgfZulagen As Single
    Friend personenkreis As String
    Friend FSJBeginnArbeitsphase As Date
    Friend jubiStartDat As Date
    ''' <summary>
    ''' Stored as the text "True" or "False", never as a Boolean; the abwSterbegeld setter reduces
    ''' every input to one of these two strings.
    ''' </summary>
    Private privabwSterbegeld As String = "False"
    Private privÜbVermWerte As String
    Friend Property ÜbVermWerte As String
        Get
            Return privÜbVermWerte
        End Get
        Set(ByVal value As String)
            privÜbVermWerte = value
        End Set
    End Property
    ''' <summary>
    ''' The stored flag is only passed through for an active record (raw code "A") with versart
    ''' "Dynamik"; every other record reads "False", whatever was assigned.
    ''' </summary>
    Friend Property abwSterbegeld As String
        Get
            If privanspruchsArt <> "A" Then Return "False"
            If privVersart <> "Dynamik" Then Return "False"
            Return privabwSterbegeld
        End Get
        Set(ByVal value As String)
            ' Matching is case-insensitive, so "Ja", "TRUE" and "1" all store "True", and any
            ' other text, including "nein" or an empty string, stores "False".
            Select Case value.ToLower
                Case "ja", "true", "1"
                    privabwSterbegeld = "True"
                Case Else
                    privabwSterbegeld = "False"
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The read and write sides are a Function/Sub overload pair rather than a property, because
    ''' the write side needs the second argument p.
    ''' </summary>
    Friend Function persNr() As String
        persNr = privpersNr
    End Function
    Friend Sub persNr(ByVal value As String, ByVal p As String)
        Dim Datum As Date
        privpersNr = value.Trim
        ' Only when p is "J" (any case) is an empty number an error; otherwise an empty number is
        ' accepted silently and stored as "".
        If p.ToUpper = "J" AndAlso privpersNr = "" Then
            fehlertext = fehlertext & "Person Nummer fehlt" & value & vbCrLf
        End If
    End Sub

    Friend Function mnr() As String
        mnr = privmnr
    End Function
    ''' <summary>
    ''' Works like persNr: the value is stored trimmed, and an empty value is reported only when p
    ''' is "J".
    ''' </summary>
    Friend Sub mnr(ByVal value As String, ByVal p As String)
        Dim Datum As Date
        privmnr = value.Trim
        If p.ToUpper = "J" AndAlso privmnr = "" Then
            fehlertext = fehlertext & "Mandant Nummer fehlt" & value & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' The getter passes the stored name through korrigiereSachsen on every read; the setter stores
    ''' only names found in the bundesLand table.
    ''' </summary>
    Friend Property bundesLandM() As String
        Get
            Return korrigiereSachsen(privbundesland)
        End Get

        Set(ByVal Value As String)
            ' Blank input leaves the previous Bundesland unchanged rather than clearing it.
            If Value.Trim = "" Then Exit Property
            Dim I As Integer
            ' Scans entries 0 to 17 of bundesLand case-insensitively and stores the table's own
            ' spelling, so "BAYERN" is kept in the table's form. Falling out of the loop means no
            ' entry matched, which is reported.
            For I = 0 To 17
                If bundesLand(I).ToLower = Value.Trim.ToLower Then
                    privbundesland = bundesLand(I)
                    Exit Property
                End If
            Next I
            fehlertext = fehlertext & "ungültiges Bundesland:" & Value & vbCrLf
        End Set
    End Property
    ''' <summary>
    ''' Blank input keeps the previous rate, and non-numeric input is rejected. A value above
    ''' maxZins is reported but still stored as typed; for example, "150" produces a message and is
    ''' kept as "150".
    ''' </summary>
    Friend Property zinsJubiläum() As String
        Get
            zinsJubiläum = privzinsJubiläum
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            If IsNumeric(value) = False Then
                fehlertext = fehlertext & "fehlerhafter Zins Jubiläum" & value & vbCrLf
                Exit Property
            Else
                If CDbl(value) > maxZins Then
                    fehlertext = fehlertext & "fehlerhafter Zins Jubiläum" & value & vbCrLf
                End If

            End If
            privzinsJubiläum = value
        End Set
    End Property
    ''' <summary>
    ''' Same checks as zinsJubiläum, but the accepted value is stored through CSng, and a conversion
    ''' failure is caught and reported with the same message.
    ''' </summary>
    Friend Property zinsBeihilfe() As String
        Get
            zinsBeihilfe = privzinsBeihilfe
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            Try
                If IsNumeric(value) = False Then
                    fehlertext = fehlertext & "fehlerhafter Zins Beihilfe" & value & vbCrLf
                    Exit Property
                Else
                    If CDbl(value) > maxZins Then
                        fehlertext = fehlertext & "fehlerhafter Zins Beihilfe" & value & vbCrLf
                    End If

                End If
                ' Reached even after the maxZins message, so an out-of-range rate is stored as its
                ' Single form.
                privzinsBeihilfe = CSng(value)
            Catch ex As Exception
                fehlertext = fehlertext & "fehlerhafter Zins Beihilfe" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Mirrors zinsBeihilfe: blank is ignored, non-numeric is rejected, a rate above maxZins is
    ''' reported but stored through CSng, and a failure is caught.
    ''' </summary>
    Friend Property zinsVorsorge() As String
        Get
            zinsVorsorge = privzinsVorsorge
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            Try
                If IsNumeric(value) = False Then
                    fehlertext = fehlertext & "fehlerhafter Zins Vorsorge" & value & vbCrLf
                    Exit Property
                Else
                    If CDbl(value) > maxZins Then
                        fehlertext = fehlertext & "fehlerhafter Zins Vorsorge" & value & vbCrLf
                    End If

                End If
                privzinsVorsorge = CSng(value)
            Catch ex As Exception
                fehlertext = fehlertext & "fehlerhafter Zins Vorsorge" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Normalises the accepted spellings to one canonical text each; blank input keeps the previous
    ''' basis.
    ''' </summary>
    Friend Property zinsGrundLage() As String
        Get
            zinsGrundLage = privZinsGl
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            ' The comparison is case-insensitive, so "estg", "EStG" and "estg zinssätze" all
            ' become "EStG Zinssätze".
            Select Case value.Trim.ToLower
                Case "EStG".ToLower, "EStG Zinssätze".ToLower
                    privZinsGl = "EStG Zinssätze"
                Case "individuell".ToLower
                    privZinsGl = "individuell"
                Case ""
                    privZinsGl = ""
            Case Else
                fehlertext = fehlertext & "ungültige Zinsgrundlage: " & value & vbCrLf
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Accepts a numeric age; a value above 115 is reported but still stored. A non-numeric value
    ''' or a conversion failure leaves the previous age.
    ''' </summary>
    Friend Property waisenEndAlter() As String
        Get
            waisenEndAlter = privWaisenEndAlter
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            Try
                If IsNumeric(value) = False Then
                    fehlertext = fehlertext & "fehlerhafte Waisenrente bis" & value & vbCrLf
                    Exit Property
                Else
                    If CDbl(value) > 115 Then
                        fehlertext = fehlertext & "fehlerhafte Waisenrente bis" & value & vbCrLf
                    End If

                End If
                ' CInt rounds a fractional age to the nearest whole number, with halves going to
                ' the even neighbour, so the stored text is always an integer.
                privWaisenEndAlter = CInt(value)
            Catch ex As Exception
                fehlertext = fehlertext & "fehlerhafte Waisenrente bis" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' The assigned value is used only when the form does not force a default and the import logic
    ''' is not "Mandant". Otherwise the fallback is built from vgHBL.
    ''' </summary>
    Friend Property HBLAnteil() As String
        Get
            HBLAnteil = privHBLAnteil
        End Get
        Set(ByVal value As String)
            Try
                ' A combo box text of "v" (any case, trimmed) always wins and clears the share,
                ' before the import logic or the value is looked at.
                If BSS.cmbBSSHBLfaktor.Text.Trim.ToLower = "v" Then
                    privHBLAnteil = ""
                    Exit Property
                End If
                ' With importLogik "Mandant", the share is always cleared, even if a number was
                ' supplied.
                If Me.importLogik = "Mandant" Then
                    privHBLAnteil = ""
                    Exit Property
                End If
                ' A numeric input is stored as given, with no range check.
                If IsNumeric(value) Then
                    privHBLAnteil = value
                    Exit Property
                Else
                    ' Fallback for non-numeric input: vgHBL "g" gives an empty share; otherwise a
                    ' numeric vgHBL of zero or more is taken, for example vgHBL "50" gives "50",
                    ' and anything else leaves "".
                    If BSS.vgHBL.ToLower = "g" Then
                        privHBLAnteil = ""
                    Else
                        privHBLAnteil = ""
                        If IsNumeric(vgHBL) = True Then
                            If CDbl(vgHBL) > -1 Then
                                privHBLAnteil = CSng(vgHBL)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "fehlerhafter HBL-Faktor '" & value & "'" & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same precedence as HBLAnteil: the form's "v" clears the value, a numeric input is kept, and
    ''' otherwise the combo box value "g" or vgRentenzahl decides.
    ''' </summary>
    Friend Property anzZahlungen() As String
        Get
            anzZahlungen = privAnzZahlungen
        End Get
        Set(ByVal value As String)
            ' The "v" test trims the combo box text; the later "g" test only lowercases it.
            If BSS.cmbBSSAnzZahlungenPA.Text.Trim.ToLower = "v" Then
                privAnzZahlungen = ""
                Exit Property
            End If
            If IsNumeric(value) = True Then
                privAnzZahlungen = value
            Else
                If BSS.cmbBSSAnzZahlungenPA.Text.ToLower = "g" Then
                    privAnzZahlungen = ""
                Else
                    ' vgRentenzahl is used only when it is numeric and greater than -1. For
                    ' example, "12" is stored as "12", while "-1" or non-numeric text leaves the
                    ' count empty.
                    If IsNumeric(vgRentenzahl) = True Then
                        If CDbl(vgRentenzahl) > -1 Then
                            privAnzZahlungen = CSng(vgRentenzahl)
                        Else
                            privAnzZahlungen = ""
                        End If
                    Else
                        privAnzZahlungen = ""

                    End If
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Blank input keeps the previous factor, and non-numeric input is reported and not stored.
    ''' </summary>
    Friend Property anrFaktorSV() As String
        Get
            anrFaktorSV = privAnrFaktorSV
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            If IsNumeric(value) = False Then
                fehlertext = fehlertext & "ungültiger Anrechnungsfaktor SV:" & value & vbCrLf
            Else
                ' The accepted range is 0 to maxAnrechnungGRV. A value outside it is reported, but
                ' the next line still stores it.
                If CDbl(value) > maxAnrechnungGRV Or CDbl(value) < 0 Then
                    fehlertext = fehlertext & "ungültiger Anrechnungsfaktor SV" & value & vbCrLf
                End If
                privAnrFaktorSV = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike most setters here, blank input is stored: it clears the rate to "".
    ''' </summary>
    Friend Property zinsATZ() As String
        Get
            zinsATZ = privZinsATZ
        End Get
        Set(ByVal value As String)
            ' Only non-blank input is checked. Non-numeric input leaves the old rate, and a rate
            ' above maxZins is reported but kept.
            If value.Trim <> "" Then
                If IsNumeric(value) = False Then
                    fehlertext = fehlertext & "Ungültiger Wert in 'Zins ATZ':" & value & vbCrLf
                    Exit Property
                Else
                    If CDbl(value) > maxZins Then
                        fehlertext = fehlertext & "Ungültiger Wert in 'Zins ATZ':" & value & vbCrLf
                    End If
                End If
            End If
            ' Stores the trimmed text, not a converted number, so the input's own formatting
            ' survives.
            privZinsATZ = value.Trim
        End Set
    End Property
    ''' <summary>
    ''' The value is first normalised by dataufbe; all later checks and the stored text use that
    ''' result.
    ''' </summary>
    Friend Sub rentenEintrittATZ(ByVal value As String, ByVal p As String)
        Dim Datum As Date
        value = dataufbe(value)
        If IsDate(value) = False Then
            ' An unparsable date is reported only when p is "J"; otherwise it is dropped silently
            ' and the previous value stays.
            If p.ToUpper = "J" Then
                fehlertext = fehlertext & "Ungültiger Wert in 'Renteneintritt ATZ':" & value & vbCrLf
            End If
        Else
            Datum = value
            ' A date with a year outside 1900 to 2100 is reported but still stored on the next
            ' line.
            If Datum.Year < minJahr Or CDate(value).Year > maxJahr Then
                fehlertext = fehlertext & "Ungültiger Wert in 'Renteneintritt ATZ':" & value & vbCrLf
            End If
            privrentenEintrittATZ = value
        End If

    End Sub
    Friend Function rentenEintrittATZ() As String

        rentenEintrittATZ = privrentenEintrittATZ

    End Function


    ''' <summary>
    ''' Returns "name, vorname" when a first name is present, for example name "A" and vorname "B"
    ''' give "A, B"; otherwise it returns the trimmed name alone.
    ''' </summary>
    Friend Function nameFormatted() As String
        If Me.vorname.Trim.Length > 0 Then
            nameFormatted = Me.name.Trim + ", " + Me.vorname.Trim
        Else
            nameFormatted = name.Trim
        End If
    End Function
    ''' <summary>
    ''' Normalises several codes to "männlich" or "weiblich"; an unrecognised code is reported and
    ''' the previous value stays.
    ''' </summary>
    Friend Property geschlecht() As String
        Get
            geschlecht = privGeschl
        End Get
        Set(ByVal Value As String)
            ' Matching is on the upper-cased input without trimming, so " M" with a leading space
            ' is rejected.
            Select Case Value.ToUpper
                Case "M", "1", "MÄNNLICH"
                    privGeschl = "männlich"
                Case "W", "2", "WEIBLICH", "F"
                    privGeschl = "weiblich"
                Case Else
                    fehlertext = fehlertext & "ungültiges Geschlechtskennzeichen : " & Value & vbCrLf
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored age when it is numeric; otherwise it falls back to defaults that depend
    ''' on feuBea, so zulageBeamtenrecht must be set before this is read.
    ''' </summary>
    Friend Function renteAb() As String
        Dim RenteAbalt As String
        ' A global vgArab of "v" suppresses every age, including a valid stored one.
        If vgArab.ToLower = "v" Then
            renteAb = ""
            Exit Function
        End If
        RenteAbalt = privRenteAb
        ' A valid stored age takes precedence over all defaults below.
        If IsNumeric(privRenteAb) = True Then
            renteAb = privRenteAb
        Else
            ' For records marked feuBea, vgFeu_arab is used whenever it is greater than -1; the
            ' "g" switch is not consulted on this path.
            If feuBea Then
                If BSS.vgFeu_arab > -1 Then
                    renteAb = vgFeu_arab
                Else
                    renteAb = ""
                End If
            Else
                ' For other records, vgArab "g" means no default. Otherwise vgSonst_arab is used
                ' when it is greater than -1; for example, vgSonst_arab 65 gives "65".
                If vgArab.ToLower = "g" Then
                    renteAb = ""
                Else
                    If BSS.vgSonst_arab > -1 Then
                        renteAb = vgSonst_arab
                    Else
                        renteAb = ""
                    End If
                End If

            End If
        End If

    End Function

    ''' <summary>
    ''' The field is cleared first, so blank, non-numeric or out-of-range input removes any earlier
    ''' age instead of keeping it.
    ''' </summary>
    Friend Sub renteAb(ByVal value As String, ByVal p As String)
        ' After this reset, only input that passes every check below is stored again.
        privRenteAb = ""
        If value.Trim = "" Then Exit Sub
        If IsNumeric(value) = False Then
            If p.ToUpper = "J" Then
                fehlertext = fehlertext & "Ungültiger Wert in 'Altersrente ab':" & value & vbCrLf
                Exit Sub
            Else
                Exit Sub
            End If
        End If
        ' Ages outside 0 to 115 are always reported and discarded, whatever p is.
        If CDbl(value) > 115 Or CDbl(value) < 0 Then
            fehlertext = fehlertext & "Ungültiger Wert in 'Altersrente ab':" & value & vbCrLf
            Exit Sub
        End If
        privRenteAb = value
    End Sub
    ''' <summary>
    ''' Blank input is ignored; an unparsable date is reported and not stored. A date with a year
    ''' outside the range is reported but still stored.
    ''' </summary>
    Friend Sub eintrittDat(ByVal value As String)
        Dim eintritt As Date
        Dim minEintritt As Date
        value = dataufbe(value)
        If value.Trim <> "" Then
            If IsDate(value) = False Then
                fehlertext = fehlertext & "ungültiges Eintrittsdatum" & vbCrLf
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        ' The year check and the minimum-age check below both work on the date parsed from the
        ' dataufbe result.
        eintritt = CDate(value)
        If eintritt.Year < minJahr Or CDate(value).Year > maxJahr Then
            fehlertext = fehlertext & "ungültiges Eintrittsdatum:" & value & vbCrLf
        End If
        privEintrittDat = dataufbe(value)
        ' With a positive vgMindestalterEintritt, the earliest allowed date is the birth date read
        ' from bssItem.gebDat plus that many years. For example, a birth date of 01.05.1980 with
        ' minimum 17 gives 01.05.1997, so an entry of 01.01.1995 is replaced.
        If vgMindestalterEintritt > 0 Then
            minEintritt = DateAdd(DateInterval.Year, vgMindestalterEintritt, CDate(bssItem.gebDat))
            If CDate(privEintrittDat) < minEintritt Then
                ' Assigning the Date to the String field stores it in the current culture's short
                ' date format, and the replacement is logged for privZeile.
                privEintrittDat = minEintritt
                schreibe_fehler(privZeile, "Eintrittsdatum wg. Mindestalter geändert auf: " & privEintrittDat)
            End If

        End If
        ' The entry date also becomes the commitment date while none is set; a later zusageDat
        ' assignment overwrites it.
        If privZusageDat = "" Then privZusageDat = privEintrittDat
    End Sub
    Friend Function eintrittDat() As String
        eintrittDat = privEintrittDat
    End Function
    ''' <summary>
    ''' Reading falls back to the entry date while no separate commitment date is stored.
    ''' </summary>
    Friend Property zusageDat() As String
        Get
            ' The fallback covers both the case where zusageDat was never set and the case where
            ' eintrittDat has not yet copied its date here.
            If privZusageDat.Trim = "" Then
                zusageDat = privEintrittDat
            Else
                zusageDat = privZusageDat
            End If
        End Get
        Set(ByVal value As String)
            Dim zusage As Date
            Dim minZusage As Date
            value = dataufbe(value)
            If value.Trim <> "" Then
                If IsDate(value) = False Then
                    fehlertext = fehlertext & "ungültiges Zusagedatum" & vbCrLf
                    Exit Property
                End If
            Else
                Exit Property
            End If
            zusage = CDate(value)
            If zusage.Year < minJahr Or CDate(value).Year > maxJahr Then
                fehlertext = fehlertext & "ungültiges Zusagedatum:" & value & vbCrLf
            End If
            privZusageDat = dataufbe(value)
            ' The minimum-age rule mirrors eintrittDat, but it compares the parsed input date and
            ' uses this record's privGebDat.
            If vgMindestalterEintritt > 0 Then
                ' CDate needs privGebDat to hold a valid date here, so gebDat must be set before
                ' the commitment date whenever vgMindestalterEintritt is positive.
                minZusage = DateAdd(DateInterval.Year, vgMindestalterEintritt, CDate(privGebDat))
                If zusage < minZusage Then
                    privZusageDat = minZusage
                    schreibe_fehler(privZeile, "Zusagedatum wg. Mindestalter geändert auf: " & privZusageDat)
                End If

            End If

        End Set
    End Property
    ''' <summary>
    ''' Unlike rentenEintrittATZ, an unparsable birth date is never stored; p only decides whether
    ''' it is reported.
    ''' </summary>
    Friend Sub gebDat(ByVal value As String, ByVal p As String)
        Dim Datum As Date
        value = dataufbe(value)
        ' The IsDate check also covers an empty value, so blank input with p "J" produces the
        ' "ungültiges Geburtsdatum" message.
        If IsDate(value) = False Then
            If p.ToUpper = "J" Then
                fehlertext = fehlertext & "ungültiges Geburtsdatum" & vbCrLf
                Exit Sub
            Else
                Exit Sub
            End If
        End If
        Datum = CDate(value)
        If Datum.Year < minJahr Or CDate(value).Year > maxJahr Then
            fehlertext = fehlertext & "ungültiges Geburtsdatum:" & value & vbCrLf
        End If
        privGebDat = dataufbe(value)
    End Sub
    Friend Function gebDat() As String
        gebDat = privGebDat
    End Function
    ''' <summary>
    ''' The setter accepts three exact, case-sensitive spellings. anspruchsArt "R", abwSterbegeld,
    ''' ArStgWert and IrStgWert all compare against the stored text.
    ''' </summary>
    Friend Property versart() As String
        Get
            versart = privVersart
        End Get
        Set(ByVal value As String)
            ' The value is stored before it is checked, so an invalid type is kept as well as
            ' reported.
            privVersart = value
            Select Case value
                Case "Dynamik", "Kapitalzusage", "Beamtenversorgung"
                Case Else
                    fehlertext = fehlertext & "ungültige Versorgungsart:" & value & vbCrLf
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Blank input is ignored. Setting any valid date turns an active record's anspruchsArt display
    ''' from "Aktive(r)" into "ehem. Aktive(r)".
    ''' </summary>
    Friend Property austrittsDat() As String
        Get
            austrittsDat = privAustrittDat
        End Get
        Set(ByVal value As String)
            value = dataufbe(value)
            If value.Trim.Length > 0 Then
                If IsDate(value) = False Then
                    ' "00.00.0000" is taken as no exit date: it is neither reported nor stored.
                    If value <> "00.00.0000" Then
                        fehlertext = fehlertext & "Austrittsdatum falsch:" & value & vbCrLf
                    End If
                Else
                    privAustrittDat = value

                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The vektor properties below share the same handling: each stores checkVektor's canonical
    ''' text, which is "" when the input is rejected, so invalid input clears the previous vector.
    ''' </summary>
    Friend Property vektorAR() As String
        Get
            vektorAR = privVektorAR
        End Get
        Set(ByVal value As String)
            privVektorAR = checkVektor(value)
        End Set
    End Property
    Friend Property vektorARh() As String
        Get
            vektorARh = privVektorARh
        End Get
        Set(ByVal value As String)
            privVektorARh = checkVektor(value)
        End Set
    End Property
    Friend Property vektorIR() As String
        Get
            vektorIR = privVektorIR
        End Get
        Set(ByVal value As String)
            privVektorIR = checkVektor(value)
        End Set
    End Property
    Friend Property vektorIRh() As String
        Get
            vektorIRh = privVektorIRh
        End Get
        Set(ByVal value As String)
            privVektorIRh = checkVektor(value)
        End Set
    End Property
    Friend Property vektorHR() As String
        Get
            vektorHR = privVektorHR
        End Get
        Set(ByVal value As String)
            privVektorHR = checkVektor(value)
        End Set
    End Property
    Friend Property vektorStg() As String
        Get
            vektorStg = privVektorStg
        End Get
        Set(ByVal value As String)
            privVektorStg = checkVektor(value)
        End Set
    End Property
    ''' <summary>
    ''' Normalises a vector name by removing single spaces around "/" and "-" before a
    ''' case-insensitive match. For example, "m / n - tel" becomes "m/n-tel" and is returned as
    ''' "m/n-tel ab Eintritt".
    ''' </summary>
    Private Function checkVektor(ByVal value As String) As String
        value = value.Trim
        ' Each Replace removes only one space next to the separator, so two spaces in a row leave
        ' one behind and the name then fails to match.
        value = value.Replace("/ ", "/")
        value = value.Replace(" /", "/")
        value = value.Replace("- ", "-")
        value = value.Replace(" -", "-")
        Select Case value.ToUpper
            ' A bare "m/n-tel" counts as "ab Eintritt"; only the explicit "ab Zusage" form gives
            ' the other variant.
            Case "m/n-tel".ToUpper, "m/n-tel ab Eintritt".ToUpper, "m/n-tel ab Eintritt".ToUpper
                Return "m/n-tel ab Eintritt"
            Case "m/n-tel ab Zusage".ToUpper
                Return "m/n-tel ab Zusage"
            Case ""
                Return ""
            Case "Beamtenrecht".ToUpper
                Return "Beamtenrecht"
            ' Unknown names are reported and mapped to "", which the vektor setters then store.
            Case Else
                fehlertext = fehlertext & "Vektor nicht vorhanden:" & value & vbCrLf
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' The getter returns display text for the stored code, and the setter stores only the listed
    ''' codes in upper case. Other members compare the raw code, for example "A", not this text.
    ''' </summary>
    Friend Property anspruchsArt() As String
        Get
            Dim a As String = privanspruchsArt.Trim.ToUpper
            Select Case a
                Case "A"
                    ' An active record's label depends on austrittsDat, and a pensioner's label
                    ' depends on versart. Both must be set for the label to be final.
                    If privAustrittDat = "" Then
                        Return "Aktive(r)"
                    Else
                        Return "ehem. Aktive(r)"
                    End If
                Case "R"
                    If privVersart = "Beamtenversorgung" Then
                        Return "Versorgungsempfänger"
                    Else
                        Return "Rentner(in)"
                    End If
                Case "W"
                    Return "Witwe(r)"
                Case "WA"
                    Return "Waise"
                Case "I"
                    Return "Invalide"
                Case "WB"
                    Return "Waise (lebensl. Zahlung)"
                ' These three codes return the numbers 8, 9 and 10, which the String property
                ' hands back as "8", "9" and "10".
                Case "EHE"
                    Return 8
                Case "ERP"
                    Return 9
                Case "U"
                    Return 10
                Case "AG"
                    Return "Altersgeldempfänger"
                Case "RAG"
                    Return "ruhender Altersgeldempfänger"
                Case "AW"
                    Return "Witwenaltersgeld"
                Case "AWA"
                    Return "Waisenaltersgeld"
                Case "AWB"
                    Return "Waisenaltersgeld (lebensl.)"
                Case "AI"
                    Return "Invalidenaltersgeld"
                Case "BAZ"
                    Return "Beamte auf Zeit"
                Case "F"
                    Return "Freistellungsjahr"
                Case Else
                    Return ""
            End Select
        End Get
        Set(ByVal value As String)
            ' Trimmed and upper-cased before matching, so " wa " is stored as "WA"; an unknown
            ' code is reported and the previous code stays.
            Select Case value.Trim.ToUpper
                Case "A", "R", "W", "WA", "I", "WB", "AG", "RAG", "F", "AW", "AWA", "AWB", "BAZ", "AI", "EHE", "ERP", "U"
                    privanspruchsArt = value.Trim.ToUpper
                Case Else
                    fehlertext = fehlertext & "ungültige Anspruchsart:" & value & vbCrLf
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The value goes through dataufbe and must be a parsable date. There is no year range check
    ''' here, unlike the other date setters.
    ''' </summary>
    Friend Property gebDatPartner() As String
        Get
            gebDatPartner = privGebDatPartner
        End Get
        Set(ByVal value As String)
            value = dataufbe(value)
            If value.Trim.Length > 0 Then
                If IsDate(value) = False Then
                    fehlertext = fehlertext & "Geb.Dat. Partner falsch:" & value & vbCrLf
                Else
                    privGebDatPartner = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' A numeric rate is stored as its Single form; non-numeric input or a conversion failure is
    ''' reported and the previous rate stays. beteiligungsFaktor below works the same way.
    ''' </summary>
    Friend Property rentenDynamik() As String
        Get
            rentenDynamik = privRentenDynamik
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Rentendynamik falsch:" & value & vbCrLf
                    Else
                        privRentenDynamik = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Rentendynamik falsch: " & value & vbCrLf
            End Try
        End Set
    End Property
    Friend Property beteiligungsFaktor() As String
        Get
            beteiligungsFaktor = privbeteiligungsFaktor
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Beteiligungsfaktor falsch: " & value & vbCrLf
                    Else
                        privbeteiligungsFaktor = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Beteiligungsfaktor falsch: " & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Unset or non-numeric amounts read as "0". With value type "EUR", the stored number is
    ''' divided by 100; for example, 12345 reads as "123.45" in the current culture's format.
    ''' </summary>
    Friend Property arWert() As String
        Get
            If IsNumeric(privArWert) = False Then
                arWert = 0
                Exit Property
            End If
            ' privARWertart starts as "EUR", so the division applies unless the value type is
            ' changed to "%".
            Select Case privARWertart
                Case "EUR"
                    arWert = CDbl(privArWert) / 100
                Case Else
                    arWert = privArWert
            End Select
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Höhe Rentenzusage falsch:" & value & vbCrLf
                    Else
                        privArWert = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Höhe Rentenzusage falsch:" & value & vbCrLf
            End Try
        End Set
    End Property
    Friend Property arhWert() As String
        Get
            If IsNumeric(privArhWert) = False Then
                arhWert = 0
                Exit Property
            End If
            Select Case privARhWertart
                Case "EUR"
                    arhWert = CDbl(privArhWert) / 100
                Case Else
                    arhWert = privArhWert
            End Select

        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Höhe HBL der Rentenphase falsch:" & value & vbCrLf
                    Else
                        privArhWert = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Höhe HBL der Rentenphase falsch:" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same handling as arWert, but the branch tests for "%". Any other value type, which the
    ''' setter limits to "EUR", divides by 100.
    ''' </summary>
    Friend Property irWert() As String
        Get
            If IsNumeric(privIrWert) = False Then
                irWert = 0
                Exit Property
            End If
            If Me.irWertArt = "%" Then
                irWert = privIrWert
            Else
                irWert = CDbl(privIrWert) / 100
            End If

        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Höhe der Invalidenzusage falsch:" & value & vbCrLf
                    Else
                        privIrWert = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Höhe der Invalidenzusage falsch:" & value & vbCrLf
            End Try
        End Set
    End Property
    Friend Property irhWert() As String
        Get
            If IsNumeric(privIrhWert) = False Then
                irhWert = 0
                Exit Property
            End If
            Select Case Me.irhWertArt
                Case "EUR"
                    irhWert = CDbl(privIrhWert) / 100
            Case Else
                    irhWert = privIrhWert
            End Select

        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Höhe HBL der Invalidenzusage falsch:" & value & vbCrLf
                    Else
                        privIrhWert = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Höhe HBL der Invalidenzusage falsch:" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Only "TRUE", "1" or "JA" (trimmed, any case) set the flag; every other input leaves it as it
    ''' was. The getter returns the Boolean as "True" or "False".
    ''' </summary>
    Friend Property irAbgek() As String
        Get
            irAbgek = privIrAbgek
        End Get
        Set(ByVal value As String)
            Try
                Select Case value.Trim.ToUpper
                    Case "TRUE", "1", "JA"
                        privIrAbgek = True
                        Exit Property
                End Select
            Catch ex As Exception
                fehlertext = fehlertext & "Angabe abgekürzte IR falsch:" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same handling as irAbgek: only "TRUE", "1" or "JA" set the flag, and other input leaves it
    ''' unchanged.
    ''' </summary>
    Friend Property nurAlsAktiver() As String
        Get
            nurAlsAktiver = privNurAlsAktiver
        End Get
        Set(ByVal value As String)
            Try
                Select Case value.Trim.ToUpper
                    Case "TRUE", "1", "JA"
                        privNurAlsAktiver = True
                        Exit Property
                End Select
            Catch ex As Exception
                fehlertext = fehlertext & "Angabe nur bei Erreichen als Aktiver falsch:" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Reads "0" unless the raw anspruchsArt code is "A" and versart is "Dynamik". Only then is the
    ''' stored amount returned, divided by 100 for type "EUR".
    ''' </summary>
    Friend Property IrStgWert() As String
        Get
            If privanspruchsArt <> "A" Then
                Return 0
            End If
            If privVersart <> "Dynamik" Then
                Return 0
            End If
            If IsNumeric(privIrStgWert) = False Then
                Return 0
            End If
            Select Case privIrStgWertArt
                Case "EUR"
                    Return CDbl(privIrStgWert) / 100
                Case Else
                    Return privIrStgWert
            End Select
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Höhe Sterbegeld Invalide falsch:" & value & vbCrLf
                    Else
                        privIrStgWert = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Höhe Sterbegeld Invalide falsch:" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same handling as IrStgWert, but reading privArStgWert and its own value type.
    ''' </summary>
    Friend Property ArStgWert() As String
        Get
            If privanspruchsArt <> "A" Then
                Return 0
            End If
            If privVersart <> "Dynamik" Then

                Return 0
            End If
            If IsNumeric(privArStgWert) = False Then
                Return 0
            End If
            Select Case privArStgWertArt
                Case "EUR"
                    Return CDbl(privArStgWert) / 100
                Case Else
                    Return privArStgWert
            End Select

        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Höhe Sterbegeld Rentenphase falsch:" & value & vbCrLf
                    Else
                        privArStgWert = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Höhe Sterbegeld Rentenphase falsch:" & value & vbCrLf
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Unlike ArStgWert and IrStgWert, this amount is not limited to active Dynamik records. It
    ''' reads "0" when unset and is divided by 100 for type "EUR".
    ''' </summary>
    Friend Property stgWert() As String
        Get
            If IsNumeric(privStgWert) = False Then
                stgWert = 0
                Exit Property
            End If
            Select Case privStgWertart
                Case "EUR"
                    stgWert = CDbl(privStgWert) / 100
                Case Else
                    stgWert = privStgWert
            End Select

        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Höhe Sterbegeld falsch:" & value & vbCrLf
                    Else
                        privStgWert = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Höhe Sterbegeld falsch:" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Stored through CSng and returned unchanged. There is no value-type handling and no division
    ''' by 100 here.
    ''' </summary>
    Friend Property rente() As String
        Get
            rente = privRente
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Rentenhöhe falsch:" & value & vbCrLf
                    Else
                        privRente = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Rentenhöhe falsch:" & value & vbCrLf
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Same value-type handling as arWert: non-numeric reads "0" and "EUR" divides by 100; the
    ''' inner IsNumeric test repeats the one above.
    ''' </summary>
    Friend Property hrWert() As String
        Get
            If IsNumeric(privHrWert) = False Then
                hrWert = 0
                Exit Property
            End If
            Select Case privHRWertart
                Case "EUR"
                    If IsNumeric(privHrWert) = True Then
                        hrWert = CDbl(privHrWert) / 100
                    Else
                        hrWert = 0
                    End If
                Case Else
                    hrWert = privHrWert
            End Select
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    If IsNumeric(value) = False Then
                        fehlertext = fehlertext & "Höhe für Hinterbliebene falsch:" & value & vbCrLf
                    Else
                        privHrWert = CSng(value)
                    End If
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Höhe für Hinterbliebene falsch:" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Accepts only the three codes "0", "1" and "2"; blank input keeps the previous code.
    ''' </summary>
    Friend Property beihilfe() As String
        Get
            beihilfe = privBeihilfe
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    ' The match uses the untrimmed value, so only the exact strings "0", "1" and
                    ' "2" pass.
                    Select Case value
                        Case "0", "1", "2"
                            privBeihilfe = value
                        Case Else
                            fehlertext = fehlertext & "Beihilfe falsch: " & value & vbCrLf
                    End Select
                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Finanzierungsbeginn falsch: " & value & vbCrLf
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Case-insensitive input is stored in one canonical spelling each: "EStG", "Eintritt" or
    ''' "Zusage". Blank input keeps the previous value.
    ''' </summary>
    Friend Property finanzierungsBeginn() As String
        Get
            finanzierungsBeginn = privfinanzierungsBeginn
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    Select Case value.Trim.ToUpper
                        Case "ESTG"
                            privfinanzierungsBeginn = "EStG"
                        Case "EINTRITT"
                            privfinanzierungsBeginn = "Eintritt"
                        Case "ZUSAGE"
                            privfinanzierungsBeginn = "Zusage"

                        Case Else
                            fehlertext = fehlertext & "Finanzierungsbeginn: nur EStG, Eintritt oder Zusage erlaubt -" & value & vbCrLf
                    End Select

                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Finanzierungsbeginn falsch:" & value & vbCrLf
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The value-type setters below all behave alike: "EUR" or "%" in any case is accepted, other
    ''' text is reported, and blank input keeps the current setting, which starts as the field's
    ''' default.
    ''' </summary>
    Friend Property arhWertArt() As String
        Get
            Return privARhWertart
        End Get
        Set(ByVal value As String)
            Try
                ' The outer length test returns before the Select for blank input, so blank never
                ' resets the type to "%".
                If value.Trim.Length > 0 Then
                    Select Case value.Trim.ToUpper
                        Case "EUR"
                            privARhWertart = "EUR"
                        Case "%", ""
                            privARhWertart = "%"
                        Case Else
                            fehlertext = fehlertext & "HBL aus Altersrente Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
                    End Select

                End If
            Catch ex As Exception
                fehlertext = fehlertext & "HBL aus Altersrente Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
            End Try
        End Set
    End Property
    Friend Property irWertArt() As String
        Get
            Return privIRWertart
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    Select Case value.Trim.ToUpper
                        Case "EUR"
                            privIRWertart = "EUR"
                        Case "%", ""
                            privIRWertart = "%"
                        Case Else
                            fehlertext = fehlertext & "Invalidenrente Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
                    End Select

                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Invalidenrente Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
            End Try
        End Set
    End Property
    Friend Property irhWertArt() As String
        Get
            Return privIRhWertart
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    Select Case value.Trim.ToUpper
                        Case "EUR"
                            privIRhWertart = "EUR"
                        Case "%", ""
                            privIRhWertart = "%"
                        Case Else
                            fehlertext = fehlertext & "HBL aus Invalidenrente Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
                    End Select

                End If
            Catch ex As Exception
                fehlertext = fehlertext & "HBL aus Invalidenrente Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
            End Try
        End Set
    End Property
    Friend Property hrWertArt() As String
        Get
            Return privHRWertart
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    Select Case value.Trim.ToUpper
                        Case "EUR"
                            privHRWertart = "EUR"
                        Case "%", ""
                            privHRWertart = "%"
                        Case Else
                            fehlertext = fehlertext & "Hinterbliebene Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
                    End Select

                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Hinterbliebene Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
            End Try
        End Set
    End Property
    Friend Property stgWertArt() As String
        Get
            Return privStgWertart
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    Select Case value.Trim.ToUpper
                        Case "EUR"
                            privStgWertart = "EUR"
                        Case "%", ""
                            privStgWertart = "%"
                        Case Else
                            fehlertext = fehlertext & "Sterbegeld Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
                    End Select

                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Sterbegeld Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Accepts numeric values from 0 to 7. The BSG setter also writes here through this property,
    ''' so its mapped values pass the same check.
    ''' </summary>
    Friend Property laufbahn() As String
        Get
            laufbahn = privLaufbahn
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            If IsNumeric(value) = True Then
                If CDbl(value) < 0 Or CDbl(value) > 7 Then
                    fehlertext = fehlertext & "ungültige Laufbahndaten: " & value & vbCrLf
                Else
                    privLaufbahn = value
                End If
            Else
                fehlertext = fehlertext & "ungültige Laufbahndaten: " & value & vbCrLf
            End If
        End Set
    End Property
    ''' <summary>
    ''' Upper-cases the grade and stores it as is when it appears in Tab_BSG entries 1 to 31.
    ''' Otherwise it maps the known spellings to a padded code and sets laufbahn as a side effect.
    ''' </summary>
    Friend Property BSG() As String
        Get
            BSG = privBSG
        End Get
        Set(ByVal value As String)
            Dim I As Integer

            value = value.Trim.ToUpper
            If value = "" Then Exit Property
            ' A match in the table returns at once, so a listed code never changes laufbahn.
            For I = 1 To 31
                If Tab_BSG(I) = value Then
                    privBSG = value
                    Exit Property
                End If
            Next I

            ' Single-digit grades are padded to two digits: "A5" becomes "A05" with laufbahn 1,
            ' and "B3" becomes "B03" with laufbahn 4.
            Select Case value
                Case "A1", "A2", "A3", "A4", "A5"
                    laufbahn = 1
                    privBSG = "A0" & Mid(value, 2, 1)
                ' Mid(value, 2, 1) takes the digit after "A", so "A9 M.D." becomes "A09" with
                ' laufbahn 2, while "A9 G.D." on the next case becomes "A09" with laufbahn 3.
                Case "A6", "A7", "A8", "A9", "A9 M.D."
                    laufbahn = 2
                    privBSG = "A0" & Mid(value, 2, 1)
                Case "A9 G.D."
                    laufbahn = 3
                    privBSG = "A09"
                ' Mid(value, 2, 2) keeps the two digits, so "A13 G.D." becomes "A13" with laufbahn
                ' 3.
                Case "A10", "A11", "A12", "A13", "A13 G.D."
                    laufbahn = 3
                    privBSG = "A" & Mid(value, 2, 2)
                ' Left(value, 3) also gives "A13", but with laufbahn 4, so the suffix only changes
                ' laufbahn.
                Case "A13 H.D."
                    laufbahn = 4
                    privBSG = Left(value, 3)
                Case "A14", "A15", "A16"
                    laufbahn = 4
                    privBSG = Left(value, 3)
                Case "B1", "B2", "B3", "B4", "B5", "B6", "B7", "B8", "B9"
                    laufbahn = 4
                    privBSG = "B0" & Mid(value, 2, 1)
                Case "B10", "B11"
                    laufbahn = 4
                    privBSG = Mid(value, 1, 3)
                Case "FEST G.D", "FEST M.D", "", "X"
                    laufbahn = 0
                    privBSG = "X"

                Case "C1", "C2", "C3", "C4"
                    laufbahn = 4
                    privBSG = "C0" & Mid(value, 2, 1)
                Case "C01", "C02", "C03", "C04"
                    laufbahn = 4
                    privBSG = value
                Case "ANWÄRTMD"
                    laufbahn = 2
                    privBSG = "A05"
                Case "ANWÄRTGD"
                    laufbahn = 3
                    privBSG = "A09"
                Case Else
                    ' Any other grade starting with "R" or "W" is kept as is with laufbahn 4;
                    ' everything else is reported and leaves both fields unchanged.
                    If value.ToUpper.StartsWith("R") Or value.ToUpper.StartsWith("W") Then
                        laufbahn = 4
                        privBSG = value.ToUpper
                    Else
                        fehlertext = fehlertext & "Unbekannte BSG: " & value & vbCrLf
                    End If
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Numeric codes 0, 1 and 2 map to marital texts. Two-digit codes 21 to 27 and 31 to 37 map to
    ''' a stage text, but only when bundesLandM is "Bayern" or empty, so bundesLandM must be set
    ''' first.
    ''' </summary>
    Friend Property familienZuschlag() As String
        Get
            familienZuschlag = privFamilienZu
        End Get
        Set(ByVal value As String)
            Dim stufe As String
            Dim Ortsklasse As String
            If value.Trim = "" Then Exit Property
            If IsNumeric(value) = True Then
                ' This first test only rejects numbers outside 0 to 5 that are also outside both
                ' code bands. Values 3 to 5 pass it and are then rejected in the Case Else branch
                ' below.
                If (CDbl(value) < 0 Or CDbl(value) > 5) And _
                    ((CInt(value) < 21 Or CInt(value) > 27) And (CInt(value) < 31 Or CInt(value) > 37)) Then
                    fehlertext = fehlertext & "ungültige Familienzulage: " & value & vbCrLf
                Else
                    ' The match compares the untrimmed input text, so " 1" is numeric but falls
                    ' through to Case Else and is rejected there.
                    Select Case value
                        Case ""
                            privFamilienZu = "unbekannt"
                            fehlertext = fehlertext & "unbekannte Familienzulage: " & value & vbCrLf
                        Case "0"
                            privFamilienZu = "ledig"
                        Case "1"
                            privFamilienZu = "verheiratet"
                        Case "2"
                            privFamilienZu = "verh. beide im öff. Dienst"
                        Case Else

                            ' A band code outside Bayern (or outside an empty Bundesland) is
                            ' reported, even though the first test let it through.
                            If ((CInt(value) >= 21 And CInt(value) <= 27) Or (CInt(value) >= 31 And CInt(value) <= 37)) _
                                    And (bundesLandM = "Bayern" Or bundesLandM = "") Then
                                Ortsklasse = ""
                                ' The second digit is the stage and the first digit picks the
                                ' letter. For example, "24" gives "Stufe L Ortskl. 4" and "33"
                                ' gives "Stufe V Ortskl. 3".
                                stufe = value.Substring(1, 1)
                                If value.Substring(0, 1) = "2" Then
                                    Ortsklasse = "L"
                                Else
                                    Ortsklasse = "V"
                                End If

                                privFamilienZu = "Stufe " & Ortsklasse & " Ortskl. " & stufe
                            Else
                                fehlertext = fehlertext & "ungültige Familienzulage: " & value & vbCrLf
                            End If
                    End Select
                End If
            Else
                fehlertext = fehlertext & "ungültige Familienzulage: " & value & vbCrLf
            End If
        End Set
    End Property
    ''' <summary>
    ''' Besides the text, this setter drives fZulage and feuBea, which renteAb, anrJahreGRV and
    ''' anrBeginn read later, so it must be set before those.
    ''' </summary>
    Friend Property zulageBeamtenrecht() As String
        Get
            zulageBeamtenrecht = privzulageBeamtenrecht
        End Get
        Set(ByVal value As String)
            value = value.Trim.ToUpper
            Select Case value
                Case "", "keine".ToUpper, "N"
                    privzulageBeamtenrecht = "keine"
                    fZulage = False
                    feuBea = False
                ' "J" and "F" set both flags, while "FO" sets feuBea without fZulage.
                Case "J", "F"
                    fZulage = True
                    feuBea = True
                    privzulageBeamtenrecht = "Feuerwehrzulage"
                Case "FO"
                    fZulage = False
                    feuBea = True
                    privzulageBeamtenrecht = "Feuerwehrbeamter ohne Feuerwehrzulage"
                Case "T"
                    privzulageBeamtenrecht = "Technikerzulage"
                    fZulage = False
                    feuBea = False
                ' "RP" and the "HVB" prefixes change only the text and leave fZulage and feuBea as
                ' they were before this call.
                Case "RP"
                    privzulageBeamtenrecht = "Regionspräsident(in)"
                Case Else
                    If value.StartsWith("HVB1") Then
                        privzulageBeamtenrecht = "HVB bis 10.000 Einw."
                    ElseIf value.StartsWith("HVB4") Then
                        privzulageBeamtenrecht = "HVB ab 400.000 Einw."
                    Else
                        fehlertext = fehlertext & "Zulage falsch: " & value & vbCrLf
                    End If
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Stores the value divided by 100; for example, "250000" is kept as "2500". Negative or
    ''' non-numeric input is reported, and blank input is ignored.
    ''' </summary>
    Friend Property rgfGehalt() As String
        Get
            rgfGehalt = privRGFGehalt
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            If IsNumeric(value) = True Then
                If CDbl(value) >= 0 Then
                    ' The Double result is assigned to the String field, so the stored text
                    ' follows the current culture's number format.
                    privRGFGehalt = CDbl(value) / 100
                Else
                    fehlertext = fehlertext & "RGF Gehalt falsch: " & value & vbCrLf
                End If
            Else
                fehlertext = fehlertext & "RGF Gehalt falsch: " & value & vbCrLf
            End If
        End Set
    End Property
    ''' <summary>
    ''' Any numeric text is stored as typed, with no range check; blank input keeps the previous
    ''' factor.
    ''' </summary>
    Friend Property anrfaktorGRV() As String
        Get
            anrfaktorGRV = privanrfaktorGRV
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            If IsNumeric(value) = True Then
                privanrfaktorGRV = value
            Else
                fehlertext = fehlertext & "Anrechnungsfaktor GRV falsch: " & value & vbCrLf
            End If
        End Set
    End Property
    ''' <summary>
    ''' Before the new value is applied, an empty or zero field is filled with vgFeu_svanr for
    ''' records marked feuBea. As a result, a blank assignment on such a record leaves the default
    ''' in place.
    ''' </summary>
    Friend Property anrJahreGRV() As String
        Get
            anrJahreGRV = privanrJahreGRV
        End Get
        Set(ByVal value As String)
            ' OrElse matters here: CDbl only runs on a non-empty field, which the setter only ever
            ' fills with numeric text or vgFeu_svanr.
            If privanrJahreGRV = "" OrElse CDbl(privanrJahreGRV) = 0 Then
                If feuBea AndAlso vgFeu_svanr > 0 Then
                    privanrJahreGRV = vgFeu_svanr
                End If
            End If
            ' A numeric value replaces the default just set, while a non-numeric value is reported
            ' and the default stays.
            If value.Trim = "" Then Exit Property
            If IsNumeric(value) = True Then
                privanrJahreGRV = value
            Else
                fehlertext = fehlertext & "Anrechnungsjahre GRV falsch: " & value & vbCrLf
            End If
        End Set
    End Property
    ''' <summary>
    ''' The getter works on a copy and leaves privanrBeginn as set, so every read gives the same
    ''' result. Each read repeats the validation message and the log entries.
    ''' </summary>
    Friend Property anrBeginn() As String
        Get
            Dim beginn As String
            ' Only a non-blank start that dataufbe cannot turn into a date is reported; an empty
            ' start silently falls back.
            If privanrBeginn.Trim <> "" Then
                If IsDate(dataufbe(privanrBeginn)) = False Then
                    fehlertext = fehlertext & "Anrechnungsbeginn falsch" & vbCrLf
                End If
            End If
            ' Without a valid start date, the entry date is used, so eintrittDat should be set
            ' before this is read.
            If IsDate(dataufbe(privanrBeginn)) = False Then
                beginn = privEintrittDat
            Else
                beginn = dataufbe(privanrBeginn)
            End If

            ' For records marked feuBea, the start moves back by vgFeu_zurech years. For example,
            ' 01.09.2000 with vgFeu_zurech 5 becomes 01.09.1995, and the change is logged.
            If feuBea Then
                If vgFeu_zurech > 0 Then
                    ' Format fixes the shifted date as dd.MM.yyyy regardless of culture.
                    beginn = Format(DateAdd("yyyy", vgFeu_zurech * -1, CDate(beginn)), "dd.MM.yyyy")
                    schreibe_fehler(privZeile, "Feuerwehrbeamter: Anrechnungsbeginn geändert auf: " & beginn)
                End If
            End If
            Dim minAnrB As Date
            ' The start is clamped to birth date plus vgMindestalterAnrechnung years, which needs
            ' privGebDat to be a valid date. Assigning the Date to the String variable stores it in
            ' the current culture's short date format.
            If vgMindestalterAnrechnung > 0 Then
                minAnrB = DateAdd(DateInterval.Year, vgMindestalterAnrechnung, CDate(privGebDat))
                If CDate(beginn) < minAnrB Then
                    beginn = minAnrB
                    schreibe_fehler(privZeile, "Anrechnungsbeginn wg. Mindestalter geändert auf: " & beginn)
                End If
            End If

            Return beginn

        End Get
        Set(ByVal value As String)
            privanrBeginn = value
        End Set
    End Property
    ''' <summary>
    ''' Checks the split part-time segments: each non-empty one must contain "|" or ";", and no year
    ''' may appear twice. The first failure is reported to fehlertext and returns False.
    ''' </summary>
    Private Function plausiTZ(ByVal arr As String()) As Boolean
        Dim T As Integer
        Dim col As New Collection
        Dim H As String
        Dim V As String
        Try
            For T = 0 To arr.Length - 1
                If arr(T) <> "" Then
                    H = arr(T)
                    ' Any segment without a separator fails the whole input immediately, so later
                    ' segments are not examined.
                    If H.IndexOf("|") = -1 And H.IndexOf(";") = -1 Then
                        fehlertext = fehlertext & "Fehler in den Teilzeitdaten: Format nicht richtig '(Jahr1|Faktor1)(Jahr2|Faktor2) ...'" & vbCrLf
                        Return False
                    End If
                    ' The trimmed text before "|" is used as the Collection key. Adding a key that
                    ' already exists raises an exception, which is how a repeated year, as in
                    ' "(2010|1)(2010|2)", is detected.
                    col.Add(H, Trim(Split(H, "|")(0)))
                End If
            Next
        Catch ex As Exception
            ' The message quotes the first four characters of the segment being added when the
            ' exception occurred.
            fehlertext = fehlertext & "Fehler in den Zeilzeitdaten: das Jahr " & arr(T).Substring(0, 4) & " ist mehrfach vorhanden" & vbCrLf
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Reading returns tzvals' True or False for the stored text, not the text itself, and every
    ''' read parses again, refills tzJarr and tzFarr, and may add messages.
    ''' </summary>
    Friend Property teilzeit() As String
        Get
            ' The setter only stores the trimmed text; all validation waits until this getter
            ' runs.
            teilzeit = tzvals(privTZ)
        End Get
        Set(ByVal value As String)
            privTZ = value.Trim

        End Set
    End Property

    ''' <summary>
    ''' Parses "(Jahr|Faktor)" pairs into tzJarr and tzFarr and returns True on success. Text of two
    ''' characters or fewer returns False with no message.
    ''' </summary>
    Private ReadOnly Property tzvals(ByVal tzWert As String) As Boolean
        Get
            Dim stunden As Single
            Dim ptr As Object
            Dim Jahr1 As Integer
            Dim Jahr As Integer
            Dim gebJahr As Integer
            Dim zahl As Integer
            Dim w As Integer
            Dim J As Integer
            Dim ArrJ() As String
            Dim val As String
            Dim tzarr() As String
            On Error GoTo Err_Handler
            ' On the failure paths inside this block, the error handler below reports the problem
            ' and returns False.
            If Trim(tzWert).Length > 2 Then
                ' The birth year is the lower bound for every pair, so gebDat must hold a valid
                ' date; otherwise the handler reports a general part-time error.
                Jahr1 = CDate(privGebDat).Year
                ' Brackets are dropped and ";" becomes "|", so "(2010|1)(2011;2)" is split at ")"
                ' into "2010|1", "2011|2" and an empty last element.
                val = Replace(Trim(tzWert), "(", "")
                val = val.Replace(";", "|")
                ' plausiTZ sees the segments after ";" has already been replaced, so its ";" test
                ' applies to the original text only in principle.
                tzarr = Split(val, ")")
                If plausiTZ(tzarr) = False Then
                    Return False
                End If
                ' Both arrays get one slot per split element; because the loop stops at UBound -
                ' 1, the empty element after the final ")" is left out and its slot stays empty.
                ReDim tzFarr(UBound(tzarr))
                ReDim tzJarr(UBound(tzarr))
                ' Pairs are checked in order, and any pairs already stored in the arrays stay
                ' there when a later pair raises an error.
                For w = 0 To UBound(tzarr) - 1
                    tzarr(w) = Trim(Replace(tzarr(w), ")", ""))
                    ArrJ = Split(tzarr(w), "|")
                    If UBound(ArrJ) = 1 Then

                        stunden = CSng(ArrJ(1))
                        Jahr = CInt(ArrJ(0))
                        ' Valid years run from the birth year to birth year plus 115; for a birth
                        ' year of 1960, that means 1960 to 2075.
                        If Jahr < Jahr1 Then
                            Err.Raise(98)
                        ElseIf Jahr > Jahr1 + 115 Then
                            Err.Raise(98)
                        ElseIf stunden < 0 Then
                            Err.Raise(97)
                        ElseIf stunden > 2 Then
                            Err.Raise(97)
                        Else

                            tzJarr(w) = Jahr
                            tzFarr(w) = stunden
                        End If
                    Else
                        Err.Raise(99, "", "")
                    End If
                Next w
                Return True
            Else
                Return False
            End If
' Error numbers 99, 98 and 97 come from the Err.Raise calls above; any other error, such as a
' failed CSng or CInt, takes the general message.
Err_Handler:
            Select Case Err.Number
                Case 99
                    fehlertext = fehlertext & "Unvollständiges Teilzeit-Wertepaar in " & tzWert
                Case 98
                    fehlertext = fehlertext & "Ungültiges Jahr in Teilzeitinfo " & tzWert
                Case 97
                    fehlertext = fehlertext & "Ungültiger Faktor in Teilzeitinfo " & tzWert
                Case Else
                    fehlertext = fehlertext & "Fehler in Teilzeitinformationen: " & tzWert
            End Select
            ' These messages are appended without a trailing vbCrLf, unlike the other setters'
            ' messages.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Any numeric text is stored as typed; blank input keeps the previous factor, and other input
    ''' is reported.
    ''' </summary>
    Friend Property kzFaktor() As String
        Get
            kzFaktor = privKzFaktor
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            If IsNumeric(value) = True Then
                privKzFaktor = value
            Else
                fehlertext = fehlertext & "Kürzungsfaktor falsch: " & value & vbCrLf
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only months 1 to 12 are stored; out-of-range or non-numeric input is reported and the
    ''' previous month stays.
    ''' </summary>
    Friend Property bilanzMonat() As String
        Get
            bilanzMonat = privbilanzMonat
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            If IsNumeric(value) = True Then
                If CDbl(value) < 1 Or CDbl(value) > 12 Then
                    fehlertext = fehlertext & "Bilanzmonat falsch: " & value & vbCrLf
                Else
                    privbilanzMonat = value
                End If
            Else
                fehlertext = fehlertext & "Bilanzmonat falsch: " & value & vbCrLf
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads "" until a numeric value is set; after that it returns the value divided by 100, so
    ''' "5000" reads as "50".
    ''' </summary>
    Friend Property beihB() As String
        Get
            If IsNumeric(privbeihB) = False Then Return ""
            ' The division happens on every read; the stored text keeps the value exactly as it
            ' was assigned.
            Return CDbl(privbeihB) / 100
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            If value.Trim > "" Then
                If IsNumeric(value) = True Then
                    privbeihB = value
                Else
                    fehlertext = fehlertext & "Beihilfe Berechtigter falsch: " & value & vbCrLf
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same handling as beihB: "" while unset or non-numeric, otherwise the stored number divided
    ''' by 100.
    ''' </summary>
    Friend Property beihEP() As String
        Get
            If IsNumeric(privbeihEP) = False Then Return ""
            Return CDbl(privbeihEP) / 100
        End Get
        Set(ByVal value As String)
            If value.Trim = "" Then Exit Property
            If value.Trim > "" Then
                If IsNumeric(value) = True Then
                    privbeihEP = value
                Else
                    fehlertext = fehlertext & "Beihilfe Ehepartner falsch: " & value & vbCrLf
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Checks each non-empty "Jahr|Betrag" element, with an optional third part for interest.
    ''' Problems are written through schreibe_fehler for the given row instead of to fehlertext, and
    ''' the first problem returns False.
    ''' </summary>
    Private Function plausiJubiDaten(ByVal zeile As Integer, ByVal arr As String()) As Boolean
        Dim jahr As Integer
        Dim betrag As Integer
        Dim T As Integer
        Dim col As New Collection
        Dim ArrPaar() As String
        Dim AendJahr As Integer
        Dim AendZins As String
        Try
            For T = 0 To arr.Length - 1
                If arr(T) <> "" Then
                    ' Fewer than two "|" parts is a format error, and checking stops at the first
                    ' bad element.
                    If arr(T).Split(CChar("|")).Length < 2 Then
                        schreibe_fehler(zeile, "Fehler in den Jubiläumsdaten: Format nicht richtig '(Jahr1|Betrag1)(Jahr2|Betrag2) ...'")
                        Return False
                    Else

                        ArrPaar = arr(T).Split(CChar("|"))

                        jahr = CInt(ArrPaar(0))
                        betrag = CInt(ArrPaar(1))
                        ' A missing third part counts as interest "0", so it always passes the
                        ' numeric test below.
                        If ArrPaar.Length > 2 Then
                            AendZins = ArrPaar(2)
                        Else
                            AendZins = CStr(0)
                        End If

                        ' This check runs on the raw amount text, so an amount with "," or "." is
                        ' rejected even if CInt above already converted it.
                        If ArrPaar(1).IndexOf(",") > -1 OrElse ArrPaar(1).IndexOf(".") > -1 Then
                            schreibe_fehler(zeile, "Fehler in den Jubiläumsdaten: Betrag muß in Cent angegeben werden.")
                            Return False
                        End If
                        If IsNumeric(AendZins) = False Then
                            schreibe_fehler(zeile, "Fehler in den Jubiläumsdaten: Zins falsch.")
                            Return False
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' A failed CInt on the year or amount ends here, and the exception text is passed on
            ' in the logged message.
            schreibe_fehler(zeile, "Fehler in den Jubiläumsdaten: " & ex.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same handling as the other value-type setters: "EUR" or "%" is accepted, other text is
    ''' reported, and blank input keeps the current type, which starts as "%".
    ''' </summary>
    Friend Property arStgWertArt() As String
        Get
            Return privArStgWertArt
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    Select Case value.Trim.ToUpper
                        Case "EUR"
                            privArStgWertArt = "EUR"
                        Case "%", ""
                            privArStgWertArt = "%"
                        Case Else
                            fehlertext = fehlertext & "Sterbegeld Rentenphase Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
                    End Select

                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Sterbegeld Rentenphase Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same handling as arStgWertArt, for the value type read by IrStgWert.
    ''' </summary>
    Friend Property irStgWertArt() As String
        Get
            Return privIrStgWertArt
        End Get
        Set(ByVal value As String)
            Try
                If value.Trim.Length > 0 Then
                    Select Case value.Trim.ToUpper
                        Case "EUR"
                            privIrStgWertArt = "EUR"
                        Case "%", ""
                            privIrStgWertArt = "%"
                        Case Else
                            fehlertext = fehlertext & "Sterbegeld Invalide Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
                    End Select

                End If
            Catch ex As Exception
                fehlertext = fehlertext & "Sterbegeld Invalide Wertart: nur EUR oder % erlaubt -" & value & vbCrLf
            End Try
        End Set
    End Property

End Class

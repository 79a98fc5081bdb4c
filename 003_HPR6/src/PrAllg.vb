''' <summary>
''' General helpers of the screens and calculations: conversion between screen text and database
''' values, date and number checks, messages, and the snapshot of panel contents that tells
''' whether the user changed something.
''' </summary>
Public Module PrAllg
    ''' <summary>
    ''' True while the program runs a calculation started from the command line ("BERECHNE|...").
    ''' </summary>
    Friend isRemote As Boolean = False
    ''' <summary>
    ''' "W" for Windows authentication at the SQL Server, "S" for a server login.
    ''' </summary>
    Friend sqlAuthMode As String = ""
    Friend beschriftungMandant As String = "Mandant"
    ''' <summary>
    ''' One line per licensed component, filled by StartModul.readLicenceProperties.
    ''' </summary>
    Friend lizenzierteKomponenten As String = ""

    Friend NotInheritable Class NativeMethods
        Private Sub New()
        End Sub
        Friend Shared Sub Sleep(ByVal millisekunden As Integer)
            Threading.Thread.Sleep(millisekunden)
        End Sub
    End Class

    ''' <summary>
    ''' Value of a screen field for a DataRow column. Nothing, DBNull and empty or blank text become
    ''' DBNull; text is stored trimmed; any other value (e.g. a Boolean) is passed on unchanged.
    ''' </summary>
    Friend Function screenToDb(ByVal wert As Object) As Object
        If wert Is Nothing OrElse IsDBNull(wert) Then Return DBNull.Value
        If TypeOf wert Is String Then
            Dim s As String = CStr(wert).Trim
            If s.Length = 0 Then Return DBNull.Value
            Return s
        End If
        Return wert
    End Function

    ''' <summary>
    ''' Writes msg into the message field of the main window (StatusStripMeldung, beside the status
    ''' text of ScreenWait; it stays until the next call, "" clears it) and returns False, so a check
    ''' can end with "Return show_msg(...)". With fokus a control passed as ctl gets the focus and its
    ''' text is selected; anything else in ctl is ignored.
    ''' </summary>
    Friend Function show_msg(ByVal msg As String, Optional ByVal ctl As Object = Nothing, Optional ByVal fokus As Boolean = True,
                             Optional ByVal style As MsgBoxStyle = MsgBoxStyle.Exclamation) As Boolean
        If frmBestandFunc.globFrmBestand IsNot Nothing Then frmBestandFunc.globFrmBestand.StatusStripMeldung.Text = msg
        Dim feld As Control = TryCast(ctl, Control)
        If fokus AndAlso feld IsNot Nothing Then
            Try
                feld.Focus()
                If TypeOf feld Is TextBoxBase Then CType(feld, TextBoxBase).SelectAll()
            Catch ex As Exception
            End Try
        End If
        Return False
    End Function

    Friend Function show_msg(ByVal msg As String, ByVal style As MsgBoxStyle) As Boolean
        Return show_msg(msg, Nothing, False, style)
    End Function

    ''' <summary>
    ''' True for an empty entry and for a date from 1900 to 2100; False for anything else, e.g.
    ''' "31.02.2020", "12" or an unset Date (year 1).
    ''' </summary>
    Friend Function isDatum(ByVal datum As Object) As Boolean
        Dim s As String = ("" & datum).Trim
        If s.Length = 0 Then Return True
        If Not IsDate(s) Then Return False
        Dim d As Date = CDate(s)
        Return d.Year >= 1900 AndAlso d.Year <= 2100
    End Function

    ''' <summary>
    ''' Brings a date entry into the form dd.MM.yyyy: "1.2.20" gives "01.02.2020", "010220" and
    ''' "01022020" give "01.02.2020". A TextBox (or other control) gets its Text replaced; a string is
    ''' returned normalised. Empty entries and text that is no date are left as they are.
    ''' </summary>
    Friend Function normalize_date(ByVal eingabe As Object) As String
        Dim ctl As Control = TryCast(eingabe, Control)
        Dim s As String = If(ctl IsNot Nothing, ctl.Text, "" & eingabe).Trim
        If IsNumeric(s) AndAlso (s.Length = 6 OrElse s.Length = 8) Then
            s = s.Substring(0, 2) & "." & s.Substring(2, 2) & "." & s.Substring(4)
        End If
        If s.Length > 0 AndAlso IsDate(s) Then s = Format(CDate(s), "dd.MM.yyyy")
        If ctl IsNot Nothing AndAlso ctl.Text <> s Then ctl.Text = s
        Return s
    End Function

    Friend Function maximum(ByVal a As Double, ByVal b As Double) As Double
        Return If(a > b, a, b)
    End Function

    Friend Function minimum2(ByVal a As Double, ByVal b As Double) As Double
        Return If(a < b, a, b)
    End Function

    Friend Function minimum(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Double
        Return minimum2(minimum2(a, b), c)
    End Function

    ''' <summary>
    ''' Formats wert * faktor for a screen field. format holds J/N flags and the decimals:
    ''' 1st character J = thousands separator; 2nd J = always show the decimals, N = only when the
    ''' value has them; then the number of decimals (none = 0); a last N shows 0 as empty text.
    ''' Examples: 1234.5 with "JJ2J" gives "1.234,50", with "JN2J" "1.234,5", with "JN" "1.235";
    ''' 0 with "JJ2N" gives "". DBNull, Nothing and empty text give ""; other non-numbers are
    ''' returned as text.
    ''' </summary>
    Friend Function numToText(ByVal wert As Object, ByVal format As String, ByVal faktor As Double) As String
        If wert Is Nothing OrElse IsDBNull(wert) Then Return ""
        Dim s As String = ("" & wert).Trim
        If s.Length = 0 OrElse Not IsNumeric(s) Then Return s
        Dim zahl As Double = CDbl(s) * faktor
        format = format.ToUpper
        Dim tausender As Boolean = format.StartsWith("J")
        Dim immerKomma As Boolean = format.Length > 1 AndAlso format.Substring(1, 1) = "J"
        Dim stellen As Integer = 0
        Dim rest As String = If(format.Length > 2, format.Substring(2), "")
        Do While rest.Length > 0 AndAlso Char.IsDigit(rest(0))
            stellen = stellen * 10 + Val(rest(0))
            rest = rest.Substring(1)
        Loop
        If zahl = 0 AndAlso rest = "N" Then Return ""
        Dim muster As String = If(tausender, "#,##0", "0")
        If stellen > 0 Then muster &= "." & New String(If(immerKomma, "0"c, "#"c), stellen)
        Return zahl.ToString(muster)
    End Function

    ''' <summary>
    ''' Number in a screen text divided by teiler, e.g. "12,5 %" with 100 gives 0.125. "%", "€" and
    ''' blanks are ignored; empty text and text that is no number give 0.
    ''' </summary>
    Friend Function texttonum(ByVal text As Object, ByVal teiler As Double) As Double
        Dim s As String = ("" & text).Replace("%", "").Replace("€", "").Trim
        If s.Length = 0 OrElse Not IsNumeric(s) Then Return 0
        Return CDbl(s) / teiler
    End Function

    ''' <summary>
    ''' Entry value of an input control, Nothing for every other control.
    ''' </summary>
    Private Function eingabeWert(ByVal ctl As Control) As Object
        If TypeOf ctl Is CheckBox Then Return CType(ctl, CheckBox).Checked
        If TypeOf ctl Is RadioButton Then Return CType(ctl, RadioButton).Checked
        If TypeOf ctl Is DateTimePicker Then Return CType(ctl, DateTimePicker).Value
        If TypeOf ctl Is TextBoxBase OrElse TypeOf ctl Is ComboBox Then Return ctl.Text
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the entries of all named input controls inside pnl (at any depth) in daten, keyed by
    ''' control name. A control cached before gets its new value. Nothing happens without daten.
    ''' </summary>
    Friend Sub cacheDaten(ByVal pnl As Control, ByVal daten As Collection)
        If pnl Is Nothing OrElse daten Is Nothing Then Exit Sub
        For Each ctl As Control In pnl.Controls
            Dim wert As Object = eingabeWert(ctl)
            If wert IsNot Nothing AndAlso ctl.Name <> "" Then
                If daten.Contains(ctl.Name) Then daten.Remove(ctl.Name)
                daten.Add(wert, ctl.Name)
            End If
            cacheDaten(ctl, daten)
        Next
    End Sub

    ''' <summary>
    ''' True when an input control inside pnl holds another entry than the one cacheDaten stored.
    ''' Controls that were not cached count as unchanged.
    ''' </summary>
    Friend Function isDatenCacheChanged(ByVal pnl As Control, ByVal cache As Collection) As Boolean
        If pnl Is Nothing OrElse cache Is Nothing Then Return False
        For Each ctl As Control In pnl.Controls
            Dim wert As Object = eingabeWert(ctl)
            If wert IsNot Nothing AndAlso ctl.Name <> "" AndAlso cache.Contains(ctl.Name) Then
                If Not wert.Equals(cache(ctl.Name)) Then Return True
            End If
            If isDatenCacheChanged(ctl, cache) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Program release as major.minor.build, e.g. "6.5.12".
    ''' </summary>
    Friend Function getRelease() As String
        Return My.Application.Info.Version.ToString(3)
    End Function

    ''' <summary>
    ''' Release stored with each result (VersionGerechnet).
    ''' </summary>
    Friend ReadOnly Property bufHPRVersion() As String
        Get
            Return getRelease()
        End Get
    End Property

    Friend Function getErrorMsg(ByVal fehler As ErrObject) As String
        Return "Fehler " & fehler.Number & ": " & fehler.Description
    End Function

    ''' <summary>
    ''' ID of the Mandant with the member number mitglied in the table "Mandant" of mds, -1 when there
    ''' is none.
    ''' </summary>
    Friend Function getMandantId(ByVal mitglied As String, ByVal mds As clsMultiDS) As Long
        For Each dr As DataRow In mds.DataTable("Mandant").Rows
            If dr.RowState <> DataRowState.Deleted AndAlso ("" & dr("Mitglied")).Trim = ("" & mitglied).Trim Then Return CLng(dr("ID"))
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Paints a form in the colours of the options: background for the form, tab pages and
    ''' panels, group colour for group boxes, and the label colour for labels and group captions.
    ''' </summary>
    Friend Sub setzeFarben(ByVal frm As Control)
        If TypeOf frm Is HPRGroupBox Then
            frm.BackColor = My.Settings.FarbeGruppe
            CType(frm, HPRGroupBox).TextBackColor = My.Settings.FarbeBezeichner
        ElseIf TypeOf frm Is GroupBox Then
            frm.BackColor = My.Settings.FarbeGruppe
        ElseIf TypeOf frm Is Label Then
            frm.BackColor = My.Settings.FarbeBezeichner
        ElseIf TypeOf frm Is Form OrElse TypeOf frm Is TabPage OrElse TypeOf frm Is Panel Then
            frm.BackColor = My.Settings.FarbeHintergrund
        End If
        For Each ctl As Control In frm.Controls
            setzeFarben(ctl)
        Next
    End Sub
End Module

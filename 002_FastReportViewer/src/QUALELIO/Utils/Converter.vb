Option Explicit On
Option Infer Off

Imports FastReportViewer
Namespace Global.QUALELIO.Utils
''' <summary>
''' Each converter reads its input through ToString and returns defaultValue when the text does not
''' parse, so callers get a fallback value instead of a parse error.
''' </summary>
Public Module Converter

    Public Function ToBoolean(convertValue As Object, Optional defaultValue As Boolean = False) As Boolean
        ' The fallback is returned explicitly because a failed Boolean.TryParse overwrites
        ' boolValue with False, which would lose a default of True.
        Dim boolValue As Boolean = defaultValue
        ' Tokens are matched after trimming and upper-casing, in English and German; other text
        ' falls back to Boolean.TryParse, then to defaultValue.
        Dim value As String = ToString(convertValue, "").Trim.ToUpper
        Select Case value
            ' For example " ja " trims and upper-cases to "JA" and gives True, while "maybe"
            ' matches nothing here and falls through to defaultValue.
            Case "1", "Y", "YES", "J", "JA", "W", "WAHR", "TRUE", "OK"
                Return True
            Case "0", "N", "NO", "NEIN", "F", "FALSCH", "FALSE", "NOK"
                Return False
            Case Else
                If Not Boolean.TryParse(ToString(convertValue, ""), boolValue) Then
                    Return defaultValue
                End If
                Return boolValue
        End Select
    End Function

    ''' <summary>
    ''' The nullable result lets callers pass no default and get Nothing for unparseable text,
    ''' separating that case from a real date.
    ''' </summary>
    Public Function ToDate(convertValue As Object, format As String, Optional defaultValue As Date? = Nothing) As Date?
        Dim dateValue As Date
        ' Date values pass through; text must match format exactly under invariant culture, e.g.
        ' "31.12.2020" with "dd.MM.yyyy".
        If TypeOf (convertValue) Is Date Then
            ' A boxed Date is returned unchanged, so format is only applied to text input.
            Return CType(convertValue, Date?)
        ElseIf Not Date.TryParseExact(ToString(convertValue, ""),
                      format, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dateValue) Then
            Return defaultValue
        End If
        Return dateValue
    End Function

    Public Function ToDecimal(convertValue As Object, Optional defaultValue As Decimal = 0D) As Decimal
        ' Decimal.TryParse sets decValue to zero on failure, so the default is returned on that
        ' path instead of decValue.
        Dim decValue As Decimal = defaultValue
        ' Dates are refused rather than turned into numbers; text parses with the current culture.
        If TypeOf (convertValue) Is Date Then
            Return defaultValue
        ElseIf Not Decimal.TryParse(ToString(convertValue, ""), decValue) Then
            Return defaultValue
        End If
        Return decValue
    End Function

    ''' <summary>
    ''' Integer.TryParse accepts only whole-number text, so "12.0" or a value beyond the Int32 range
    ''' gives defaultValue rather than a rounded or truncated number.
    ''' </summary>
    Public Function ToInteger(convertValue As Object, Optional defaultValue As Integer = 0) As Integer
        Dim intValue As Decimal = defaultValue
        If TypeOf (convertValue) Is Date Then
            Return defaultValue
        ElseIf Not Integer.TryParse(ToString(convertValue, ""), intValue) Then
            Return defaultValue
        End If
        Return CInt(intValue)
    End Function

    Public Function ToLong(convertValue As Object, Optional defaultValue As Long = 0L) As Long
        Dim longValue As Decimal = defaultValue
        If TypeOf (convertValue) Is Date Then
            Return defaultValue
        ElseIf Not Long.TryParse(ToString(convertValue, ""), longValue) Then
            Return defaultValue
        End If
        Return CLng(longValue)
    End Function

    ''' <summary>
    ''' Only text in the range -32768 to 32767 parses here; "40000" returns defaultValue.
    ''' </summary>
    Public Function ToShort(convertValue As Object, Optional defaultValue As Short = 0S) As Short
        Dim int16value As Short = defaultValue
        If TypeOf (convertValue) Is Date Then
            Return defaultValue
        ElseIf Not Short.TryParse(ToString(convertValue, ""), int16value) Then
            Return defaultValue
        End If
        Return int16value
    End Function

    ''' <summary>
    ''' Because every other converter reads its input through this function, an Exception passed to
    ''' any of them becomes "", fails to parse and yields that converter's default.
    ''' </summary>
    Public Function ToString(convertValue As Object, Optional defaultValue As String = "") As String
        ' Exceptions map to defaultValue; Nothing concatenates to "", so defaultValue is not used
        ' for it.
        If TypeOf (convertValue) Is Exception Then
            Return defaultValue
        End If
        Return "" & convertValue
    End Function

    ''' <summary>
    ''' Version.TryParse needs two to four dot-separated components, so "1.2.3" parses but "1"
    ''' returns defaultValue.
    ''' </summary>
    Public Function ToVersion(convertValue As Object, Optional defaultValue As Version = Nothing) As Version
        Dim versionValue As Version = defaultValue
        If Not Version.TryParse(ToString(convertValue, ""), versionValue) Then
            Return defaultValue
        End If
        Return versionValue
    End Function

    Public Class Currency
        ''' <summary>
        ''' Both directions use this one factor and round separately, so a round trip only comes
        ''' back close to the start value: 10 € gives 19.56 DM, and 19.56 / 1.95583 = 10.0009 rounds
        ''' back to 10.00 €.
        ''' </summary>
        Public Const FaktorEuroDeutscheMark As Decimal = 1.95583D

        Public Shared Function DeutscheMarkToEuro(value As Decimal, Optional rounding As Integer = 2) As Decimal
            ' Rounds away from zero: 100 DM / 1.95583 = 51.1292 gives 51.13 €.
            Return Math.Round(value / FaktorEuroDeutscheMark, rounding, MidpointRounding.AwayFromZero)
        End Function

        Public Shared Function EuroToDeutscheMark(value As Decimal, Optional rounding As Integer = 2) As Decimal
            ' 10 € * 1.95583 = 19.5583 gives 19.56 DM.
            Return Math.Round(value * FaktorEuroDeutscheMark, rounding, MidpointRounding.AwayFromZero)
        End Function

    End Class
End Module
End Namespace

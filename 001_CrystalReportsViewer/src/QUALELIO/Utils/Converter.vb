Imports CrystalReportsViewer
Namespace Global.QUALELIO.Utils
    ''' <summary>
    ''' Klasse zum Konvertieren von Datentypen (sicher!)
    ''' </summary>
    Module Converter

#Region "Boolean"

        ''' <summary>
        ''' sicheres Konvertieren in das Format Boolean
        ''' </summary>
        ''' <param name="convertValue">zu konvertierender Wert</param>
        ''' <param name="defaultValue">Default-Wert</param>
        ''' <returns>Zielwert</returns>
        Public Function ToBoolean(ByVal convertValue As Object, Optional ByVal defaultValue As Boolean = False) As Boolean

            'Default
            ToBoolean = defaultValue

            'Text bereinigen
            Dim value As String = Converter.ToString(convertValue).Trim().ToUpper()

            'Booleans !!!
            '--------------------------------------------------------------------------------------------------------
            If value = "1" OrElse value = "Y" OrElse value = "YES" OrElse value = "J" OrElse value = "JA" OrElse value = "W" OrElse value = "WAHR" OrElse value = "TRUE" OrElse value = "OK" Then
                ' Input is trimmed and upper-cased before these lists, so " ja " and "Wahr" both
                ' count as True.
                Return True
            End If

            ' Text in neither list, including "" from Nothing, goes on to Boolean.TryParse on the
            ' untrimmed text; if that fails, defaultValue is returned.
            If value = "0" OrElse value = "N" OrElse value = "NO" OrElse value = "NEIN" OrElse value = "F" OrElse value = "FALSCH" OrElse value = "FALSE" OrElse value = "NOK" Then
                Return False
            End If

            'Konvertieren in den gewünschten Datentyp
            If Not Boolean.TryParse(Converter.ToString(convertValue), ToBoolean) Then Return defaultValue

            'Return new value
            Return ToBoolean

        End Function

#End Region

#Region "Date"

        ''' <summary>
        ''' sicheres Konvertieren in das Format Date
        ''' </summary>
        ''' <param name="convertValue">zu konvertierender Wert</param>
        ''' <param name="defaultValue">Default-Wert</param>
        ''' <returns>Zielwert</returns>
        Public Function ToDate(ByVal convertValue As Object, ByVal format As String, Optional ByVal defaultValue As Date? = Nothing) As Date?

            'Datum ist bereits ein Datum
            If TypeOf convertValue Is Date Then Return DirectCast(convertValue, Date?)

            'Konvertieren in den gewünschten Datentyp
            Dim neuerWert As Date
            ' A Date passes through regardless of format. Text must match format exactly under
            ' invariant culture, e.g. "dd.MM.yyyy" accepts "15.03.1960" but not "15.3.1960".
            ' Failure returns defaultValue, which is Nothing unless set.
            If Not Date.TryParseExact(Converter.ToString(convertValue), format, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, neuerWert) Then Return defaultValue

            'Neuen Wert zurückgeben
            Return neuerWert

        End Function

#End Region

#Region "Numeric"

        ''' <summary>
        ''' sicheres Konvertieren in das Format Decimal
        ''' </summary>
        ''' <param name="convertValue">zu konvertierender Wert</param>
        ''' <param name="defaultValue">Default-Wert</param>
        ''' <returns>Zielwert</returns>
        Public Function ToDecimal(ByVal convertValue As Object, Optional ByVal defaultValue As Decimal = 0D) As Decimal

            'Default
            ToDecimal = defaultValue

            'Datum -> Fehler abfangen
            If TypeOf convertValue Is Date Then Return defaultValue

            'Konvertieren in den gewünschten Datentyp
            If Not Decimal.TryParse(Converter.ToString(convertValue), ToDecimal) Then Return defaultValue

            'Neuen Wert zurückgeben
            Return ToDecimal

        End Function

#End Region

#Region "Integer"

        ''' <summary>
        ''' sicheres Konvertieren in das Format Integer
        ''' </summary>
        ''' <param name="convertValue">zu konvertierender Wert</param>
        ''' <param name="defaultValue">Default-Wert</param>
        ''' <returns>Zielwert</returns>
        Public Function ToInteger(ByVal convertValue As Object, Optional ByVal defaultValue As Integer = 0) As Integer

            'Default
            Dim returnValue As Decimal = defaultValue

            'Datum -> Fehler abfangen
            If TypeOf convertValue Is Date Then Return defaultValue

            'Konvertieren in den gewünschten Datentyp
            If Not Integer.TryParse(Converter.ToString(convertValue), returnValue) Then Return defaultValue

            'Neuen Wert zurückgeben
            Return Convert.ToInt32(returnValue)

        End Function

#End Region

#Region "Long"

        ''' <summary>
        ''' sicheres Konvertieren in das Format Long
        ''' </summary>
        ''' <param name="convertValue">zu konvertierender Wert</param>
        ''' <param name="defaultValue">Default-Wert</param>
        ''' <returns>Zielwert</returns>
        Public Function ToLong(ByVal convertValue As Object, Optional ByVal defaultValue As Long = 0) As Long

            'Default
            Dim returnValue As Decimal = defaultValue

            'Datum -> Fehler abfangen
            If TypeOf convertValue Is Date Then Return defaultValue

            'Konvertieren in den gewünschten Datentyp
            If Not Long.TryParse(Converter.ToString(convertValue), returnValue) Then Return defaultValue

            'Neuen Wert zurückgeben
            Return Convert.ToInt64(returnValue)

        End Function

#End Region

#Region "Short"

        ''' <summary>
        ''' sicheres Konvertieren in das Format Short
        ''' </summary>
        ''' <param name="convertValue">zu konvertierender Wert</param>
        ''' <param name="defaultValue">Default-Wert</param>
        ''' <returns>Zielwert</returns>
        Public Function ToShort(ByVal convertValue As Object, Optional ByVal defaultValue As Int16 = 0) As Int16

            'Default
            ToShort = defaultValue

            'Datum -> Fehler abfangen
            If TypeOf convertValue Is Date Then Return defaultValue

            'Konvertieren in den gewünschten Datentyp
            If Not Short.TryParse(Converter.ToString(convertValue), ToShort) Then Return defaultValue

            'Neuen Wert zurückgeben
            Return ToShort

        End Function

#End Region

#Region "String"

        ''' <summary>
        ''' sicheres Konvertieren in das Format String
        ''' </summary>
        ''' <param name="convertValue">zu konvertierender Wert</param>
        ''' <param name="defaultValue">Default-Wert</param>
        ''' <returns>Zielwert</returns>
        Public Function ToString(ByVal convertValue As Object, Optional ByVal defaultValue As String = "") As String

            ' An Exception object yields defaultValue instead of its text.
            If TypeOf convertValue Is Exception Then Return defaultValue

            ' Nothing becomes "", not defaultValue. Every other converter reads its input through
            ' this function, so Nothing there fails to parse and ends in that converter's own
            ' default.
            Return "" & convertValue

        End Function

#End Region

#Region "Version"

        ''' <summary>
        ''' sicheres Konvertieren in das Format Version
        ''' </summary>
        ''' <param name="convertValue">zu konvertierender Wert</param>
        ''' <param name="defaultValue">Default-Wert</param>
        ''' <returns>Zielwert</returns>
        Public Function ToVersion(ByVal convertValue As Object, Optional ByVal defaultValue As Version = Nothing) As Version

            'Konvertieren in den gewünschten Datentyp
            If Not Version.TryParse(Converter.ToString(convertValue), ToVersion) Then Return defaultValue

            'Neuen Wert zurückgeben
            Return ToVersion

        End Function

#End Region

#Region "Währung"

        ''' <summary>
        ''' Konvertierung aus DM-Beträgen (Fremdprogramme) in aktuelle Euro-Beträge (Datenbanken)
        ''' </summary>
        Public Class Currency

            ''' <summary>
            ''' aktueller EURO-Kurs für die Konvertierung aus deutschen Mark (DM)
            ''' </summary>
            Public Const FaktorEuroDeutscheMark As Decimal = 1.95583D

            ''' <summary>
            ''' DM nach Euro
            ''' </summary>
            ''' <param name="value">DM-Wert</param>
            ''' <param name="rounding">Genauigkeit der Rundung (Vorgabe 2)</param>
            ''' <returns>Euro-Wert auf 2 Stellen gerundet</returns>
            Public Shared Function DeutscheMarkToEuro(ByVal value As Decimal, Optional rounding As Integer = 2) As Decimal

                ' Fixed rate: 100 DM / 1.95583 = 51.1292, which rounds to 51.13. AwayFromZero
                ' turns 0.005 into 0.01, where banker's rounding would give 0.00. rounding must be
                ' 0 to 28, or Math.Round throws.
                Return Math.Round(value / FaktorEuroDeutscheMark, rounding, MidpointRounding.AwayFromZero)

            End Function

            ''' <summary>
            ''' Euro nach DM
            ''' </summary>
            ''' <param name="value">Euro-Wert</param>
            ''' <param name="rounding">Genauigkeit der Rundung (Vorgabe 2)</param>
            ''' <returns>DM-Wert auf 2 Stellen gerundet</returns>
            Public Shared Function EuroToDeutscheMark(ByVal value As Decimal, Optional rounding As Integer = 2) As Decimal

                ' 100 Euro * 1.95583 = 195.583, which rounds to 195.58. A round trip can drift by
                ' a cent: 0.01 DM becomes 0.01 Euro, which becomes 0.02 DM.
                Return Math.Round(value * FaktorEuroDeutscheMark, rounding, MidpointRounding.AwayFromZero)

            End Function

        End Class

#End Region

    End Module
End Namespace

' Declares Mindestversorgung, a holder of fields only: two strings and three Single values, with
' mindestBetrag starting at zero.
Imports System
Imports System.Runtime.InteropServices

Module MindestVersorgungAusEndstufe

    <ComVisible(False)> _
    Friend Class Mindestversorgung
        Friend besoldungsgruppe As String
        Friend faktor As Single
        Friend betrag As Single
        Friend label As String
        Friend mindestBetrag As Single = 0
    End Class

End Module

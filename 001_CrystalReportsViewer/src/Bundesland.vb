''' <summary>
''' Declares the members each implementer must supply: a name, an exact Date computed from a birth
''' Date, string and flag, an integer from a birth Date, an integer from two strings, and four
''' integer thresholds.
''' </summary>
Public Interface Bundesland
    Function getRentenEintrittsDatumEcht(ByVal gebDat As Date, ByVal zulage As String, ByVal rg45DJ As Boolean) As Date
    Function getName() As String
    Function getRentenEintrittsDatumGerundet(ByVal gebdat As Date) As Integer
    Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer
    Function mindestDienstjahre45() As Integer
    Function mindestAlterFWB45() As Integer
    Function mindestDienstjahreFWB45() As Integer
    Function mindestAlter45() As Integer
End Interface

''' <summary>
''' Derives from ImpExpBasis, and its export, import and validate overrides only return the current
''' Ergebnis text without doing any work.
''' </summary>
Public Class ImpExpKapitalzusage
    Inherits ImpExpBasis

    Public Sub New(ByVal worker As System.ComponentModel.BackgroundWorker)
        MyBase.New(worker, Nothing)
    End Sub
    Protected Overrides Function doExport() As String
        Return Ergebnis
    End Function

    Protected Overrides Function doImport() As String
        Return Ergebnis
    End Function

    Public Overrides Function validate() As String
        Return Ergebnis
    End Function


End Class

''' <summary>
''' Passes the background worker and Nothing to the base constructor; export, import and validate
''' each just return the inherited Ergebnis unchanged.
''' </summary>
Public Class ImpExpVektoren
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

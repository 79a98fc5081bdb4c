''' <summary>
''' Serializable COM-visible class; berechne ignores its argument and always returns False.
''' </summary>
<Serializable()> _
<ComClass()> _
Public Class HPRremote
    Public Sub New()
        MyBase.New()
    End Sub
    Public Function berechne(ByVal db As String) As Boolean
        Dim success As Boolean
        Return success
    End Function
End Class

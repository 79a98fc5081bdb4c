''' <summary>
''' Program entry point that reads the process command-line arguments into a local array.
''' </summary>
Module Main

    Public Sub main()

        Dim args() As String = Environment.GetCommandLineArgs()

    End Sub

End Module

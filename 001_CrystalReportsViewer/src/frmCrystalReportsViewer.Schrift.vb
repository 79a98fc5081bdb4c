' Resets a caller-supplied font object to non-bold, non-italic text at size 8.
Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports System.Windows.Forms

Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The untyped parameter is late-bound, so these properties are resolved only at runtime.
    ''' </summary>
    Private Sub createFont(ByVal font)
        font.Bold = False
        font.Italic = False
        font.Size = 8
    End Sub
End Class

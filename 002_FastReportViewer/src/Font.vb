' Wraps a FontFamily and overrides ToString to return the family's name, so the object displays as
' that name.
Imports System
Imports System.Drawing
Imports System.Drawing.Text

Public Class Font
    Private font As FontFamily
    Public Sub New(font As FontFamily)
        Me.font = font
    End Sub

    Public ReadOnly Property FontFamily() As FontFamily
        Get
            Return font
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return font.GetName(49)
    End Function

End Class

' Holds four private values that only code inside the vmb module can see.
Imports System.Runtime.CompilerServices

Partial Module vmb
    Private ek As Integer
    Private el As Integer
    Private em As Double()
    Private en As String
End Module

' Platzhalter für die Scanner-Komponente Dynamsoft.DotNet.TWAIN (ein Gerät, das hier nicht zu
' haben ist): nur die Mitglieder, die HPR6 (Eakte, FrmBestand) aufruft. Es gibt eine Quelle; jeder
' Scan legt eine leere weiße DIN-A4-Seite in der eingestellten Auflösung in den Puffer. Das
' Steuerelement zeigt die aktuelle Seite, SaveAllAsPDF schreibt alle Seiten über PdfPig als PDF.
Imports System.IO
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Writer

Namespace Dynamsoft.DotNet.TWAIN.Enums
    Public Enum EnumSupportedDeviceType
        SDT_TWAIN = 0
    End Enum

    Public Enum ErrorCode
        Succeed = 0
        General_Error = -1
    End Enum
End Namespace

Namespace Dynamsoft.DotNet.TWAIN
    Public Class DynamicDotNetTwain
        Inherits Control

        Private Const quelle As String = "Platzhalter-Scanner"
        Private ReadOnly seiten As New List(Of Bitmap)
        Private aktuell As Integer = -1
        Private zoomFaktor As Single = 1.0F
        Private fitWindow As Boolean = True

        Public Property LicenseKeys As String
        Public Property ScanInNewProcess As Boolean
        Public Property SupportedDeviceType As Enums.EnumSupportedDeviceType
        Public Property MouseShape As Boolean
        Public Property IfAppendImage As Boolean = True
        Public Property IfShowUI As Boolean
        Public Property IfFeederEnabled As Boolean
        Public Property IfDuplexEnabled As Boolean
        Public Property IfDisableSourceAfterAcquire As Boolean
        Public Property BitDepth As Integer = 24
        Public Property Resolution As Integer = 100
        Public Property ErrorCode As Enums.ErrorCode = Enums.ErrorCode.Succeed

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.Gray
        End Sub

        ''' <summary>
        ''' Both arguments are ignored and only the current page is drawn, whereas the real viewer
        ''' lays out the buffer in the given grid of columns and rows.
        ''' </summary>
        Public Sub SetViewMode(ByVal spalten As Integer, ByVal zeilen As Integer)
            Invalidate()
        End Sub

        Public Property IfFitWindow As Boolean
            Get
                Return fitWindow
            End Get
            Set(ByVal value As Boolean)
                fitWindow = value
                Invalidate()
            End Set
        End Property

        Public Property Zoom As Single
            Get
                Return zoomFaktor
            End Get
            Set(ByVal value As Single)
                If value > 0 Then zoomFaktor = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property SourceCount As Integer
            Get
                ' Fixed at one source in this stub; the real component counts the TWAIN sources
                ' installed on the machine.
                Return 1
            End Get
        End Property

        Public Function SourceNameItems(ByVal index As Short) As String
            If index <> 0 Then Return ""
            Return quelle
        End Function

        Public Function SelectSourceByIndex(ByVal index As Integer) As Boolean
            Return index = 0
        End Function

        Public Function OpenSource() As Boolean
            Return True
        End Function

        ''' <summary>Scannt eine leere weiße DIN-A4-Seite in der eingestellten Auflösung.</summary>
        Public Function AcquireImage() As Boolean
            If Not IfAppendImage Then RemoveAllImages()
            ' No device is read here: IfShowUI, IfFeederEnabled, IfDuplexEnabled and BitDepth are
            ' ignored, and each call adds exactly one blank page, where the real component
            ' acquires from the selected source.
            Dim seite As New Bitmap(CInt(8.27 * Resolution), CInt(11.69 * Resolution))
            seite.SetResolution(Resolution, Resolution)
            Using g As Graphics = Graphics.FromImage(seite)
                g.Clear(Color.White)
            End Using
            seiten.Add(seite)
            CurrentImageIndexInBuffer = seiten.Count - 1
            ErrorCode = Enums.ErrorCode.Succeed
            Return True
        End Function

        Public ReadOnly Property HowManyImagesInBuffer As Integer
            Get
                Return seiten.Count
            End Get
        End Property

        Public Property CurrentImageIndexInBuffer As Integer
            Get
                Return aktuell
            End Get
            Set(ByVal value As Integer)
                If value >= 0 AndAlso value < seiten.Count Then aktuell = value
                Invalidate()
            End Set
        End Property

        Public Sub RemoveAllImages()
            For Each b As Bitmap In seiten
                b.Dispose()
            Next
            seiten.Clear()
            aktuell = -1
            Invalidate()
        End Sub

        ''' <summary>Entfernt die Seite mit dem Index aus dem Puffer; die aktuelle Seite bleibt an ihrer Stelle, höchstens die letzte.</summary>
        Public Function RemoveImage(ByVal index As Short) As Boolean
            If index < 0 OrElse index >= seiten.Count Then Return False
            seiten(index).Dispose()
            seiten.RemoveAt(index)
            aktuell = Math.Min(aktuell, seiten.Count - 1)
            Invalidate()
            Return True
        End Function

        Public Sub RotateLeft(ByVal index As Integer)
            seiten(index).RotateFlip(RotateFlipType.Rotate270FlipNone)
            Invalidate()
        End Sub

        Public Sub RotateRight(ByVal index As Integer)
            seiten(index).RotateFlip(RotateFlipType.Rotate90FlipNone)
            Invalidate()
        End Sub

        ''' <summary>Schreibt alle Seiten des Puffers, jede auf eine Seite ihrer Größe, in eine PDF-Datei.</summary>
        Public Function SaveAllAsPDF(ByVal datei As String) As Boolean
            Dim pdf As New PdfDocumentBuilder()
            For Each b As Bitmap In seiten
                Dim breite As Double = b.Width * 72.0 / b.HorizontalResolution
                Dim hoehe As Double = b.Height * 72.0 / b.VerticalResolution
                Using png As New MemoryStream()
                    b.Save(png, Imaging.ImageFormat.Png)
                    pdf.AddPage(breite, hoehe).AddPng(png.ToArray(), New PdfRectangle(0, 0, breite, hoehe))
                End Using
            Next
            File.WriteAllBytes(datei, pdf.Build())
            Return True
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If aktuell < 0 Then Exit Sub
            Dim b As Bitmap = seiten(aktuell)
            Dim f As Single = zoomFaktor
            If fitWindow Then f = Math.Min(CSng(ClientSize.Width / b.Width), CSng(ClientSize.Height / b.Height))
            e.Graphics.DrawImage(b, 0, 0, b.Width * f, b.Height * f)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then RemoveAllImages()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace

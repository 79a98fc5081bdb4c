Option Strict On
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
''' <summary>
''' Group box that paints its own border and caption. The base BackColor is kept Transparent, and
''' the colour a caller assigns is stored in _backColor and filled in OnPaint.
''' </summary>
Public Class HPRGroupBox
    Inherits System.Windows.Forms.GroupBox

    Private _bordercolor As Color = Color.Black
    ''' <summary>
    ''' Reads the base BackColor when the field is initialised, which is before the constructor
    ''' switches it to Transparent.
    ''' </summary>
    Private _textBackColor As Color = BackColor
    Private _backColor As Color
    Private _borderwidth As Short = 1
    Private _borderstyle As Windows.Forms.ButtonBorderStyle = Windows.Forms.ButtonBorderStyle.Solid
    Private _textalign As StringAlignment = StringAlignment.Near

    Public Sub New()
        MyBase.new()
        'Required by the Visual Designer
        InitializeComponent()
        'when using on a form, the backcolor is the color of the area of the form
        'covered by the textbacrcolor
        MyBase.BackColor = Color.Transparent
    End Sub

    ' we need a BorderColor property because the basic BackColor doesn't suit our need
    ' BackColor will be used to match the color of the form
    Public Property BorderColor() As Color
        Get
            Return _bordercolor
        End Get
        Set(ByVal Value As Color)
            _bordercolor = Value
            Me.Invalidate()
        End Set
    End Property

    ' it is difficult to work with the caption having the same background color as the border
    Public Property TextBackColor() As Color
        Get
            Return _textBackColor
        End Get
        Set(ByVal Value As Color)
            _textBackColor = Value
            Me.Invalidate()
        End Set
    End Property

    ' new border width property
    Public Property BorderWidth() As Short
        Get
            Return _borderwidth
        End Get
        Set(ByVal Value As Short)
            _borderwidth = Value
        End Set
    End Property

    ' new border style property
    Public Property BorderStyle() As System.Windows.Forms.ButtonBorderStyle
        Get
            Return _borderstyle
        End Get
        Set(ByVal Value As System.Windows.Forms.ButtonBorderStyle)
            _borderstyle = Value
        End Set
    End Property

    'New property for text alignment
    Public Property TextAlign() As StringAlignment
        Get
            Return _textalign
        End Get
        Set(ByVal Value As StringAlignment)
            _textalign = Value
        End Set
    End Property

    ' we need to add a space to create margins for the caption, otherwise there would be no
    ' space between the caption and the vertical borders
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' Non-blank captions are trimmed and get two trailing spaces, so " Daten" reads back
            ' as "Daten  ". Blank or whitespace-only input is stored as "".
            If Value.Trim() = "" Then
                MyBase.Text = ""
            Else
                MyBase.Text = Value.Trim() & "  "
            End If
        End Set
    End Property

    ' the default BackColor will hide the controls in the area covered by the 
    ' text backcolor, so we need to override it with Transparent
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            ' The base colour stays Transparent whatever is assigned. RealBackColor returns the
            ' assigned value.
            MyBase.BackColor = Color.Transparent
            _backColor = Value
            Me.Invalidate()
        End Set
    End Property

    ' we can't use the usual BackColor because we set it to Transparent
    Public ReadOnly Property RealBackColor() As Color
        Get
            Return _backColor
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        'this is important, otherwise the text backcolor appear over other controls
        MyBase.BackColor = Color.Transparent

        With Me
            ' draw the area with the desired color
            Dim rectBack As Rectangle

            ' reserve a margin on bottom for the caption
            Dim StringSize As Size = TextRenderer.MeasureText(.Text, .Font)
            rectBack = .ClientRectangle
            ' The filled area and border start half a caption height down, so the border runs
            ' through the caption. A 100-pixel-high box with a 14-pixel caption gives Y 7 and
            ' Height 93.
            rectBack.Height = CInt(rectBack.Height - StringSize.Height / 2)
            rectBack.Y = CInt(rectBack.Y + StringSize.Height / 2)

            ' draw back area
            Using backBrush As New SolidBrush(_backColor)
                e.Graphics.FillRectangle(backBrush, rectBack)
            End Using

            ' draw the borders
            ControlPaint.DrawBorder(e.Graphics, rectBack, _
                    _bordercolor, _borderwidth, _borderstyle, _
                    _bordercolor, _borderwidth, _borderstyle, _
                    _bordercolor, _borderwidth, _borderstyle, _
                    _bordercolor, _borderwidth, _borderstyle)

            ' prepare the rect used to draw the string background
            Dim RectText As Rectangle = .ClientRectangle
            RectText.Width = StringSize.Width
            RectText.Height = StringSize.Height

            ' set text alignment
            Select Case _textalign
                Case StringAlignment.Near
                    ' The caption sits two border widths in from the edge, e.g. X 2 for width 1.
                    ' Far mirrors this on the right.
                    RectText.X = CInt(RectText.X + _borderwidth * 2)
                Case StringAlignment.Center
                    ' CInt rounds halves to even: a width of 101 with a 50-pixel caption gives
                    ' 25.5, so X is 26.
                    RectText.X = CInt((.ClientRectangle.Width - StringSize.Width) / 2)
                Case StringAlignment.Far
                    RectText.X = CInt(.ClientRectangle.Right - RectText.Width - _borderwidth * 2)
            End Select

            With e.Graphics
                'anti aliasing
                .SmoothingMode = SmoothingMode.HighQuality
                .TextRenderingHint = TextRenderingHint.ClearTypeGridFit

                ' draw backcolor and text of the caption
                Using textBackBrush As New SolidBrush(_textBackColor), textBrush As New SolidBrush(ForeColor)
                    .FillRectangle(textBackBrush, RectText)
                    .DrawString(Text, Font, textBrush, RectText)
                End Using
            End With
        End With
    End Sub

End Class

' Extends ListView so that rows get alternating background colours and selected rows get the
' system highlight colours with a bold font. Items returns a nested collection whose Add overloads
' colour each item as it is inserted: even indexes get the alternate colour, odd indexes get
' DarkGray. OnItemSelectionChanged applies the same parity rule again whenever a row is selected
' or deselected, and getFont supplies the regular or bold font. Because Color is a structure, the
' collection keeps its own copy of the alternate colour. A later change to _alternateColor reaches
' the collection only through setColor.
Imports System.Drawing.Text
Public Class HPRListView
    Inherits System.Windows.Forms.ListView

    Private _items As HPRListViewItemCollection
    Private _alternateColor As Color
    Private _regularFont As Font
    Private _boldFont As Font

    Public Sub New()
        MyBase.New()

        'Required by the Visual Designer
        InitializeComponent()
        ' The colour must be assigned before the collection is built, because the collection
        ' copies the value it receives here.
        _alternateColor = Color.White
        ' The collection is bound to this control, so its Add calls insert into this view's own
        ' items.
        _items = New HPRListViewItemCollection(Me, _alternateColor)
        Me.FullRowSelect = True
    End Sub

    ' We need to override this for change appearance when selected
    Protected Overrides Sub OnItemSelectionChanged(ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        ' The base call raises ItemSelectionChanged first, so event handlers still see the row's
        ' previous colours and font.
        MyBase.OnItemSelectionChanged(e)
        If e.IsSelected Then
            e.Item.BackColor = SystemColors.Highlight
            e.Item.ForeColor = SystemColors.HighlightText
        Else
            e.Item.ForeColor = SystemColors.ControlText
            ' Uses the same parity rule as setAlternateColor, so a deselected row returns to its
            ' insertion colour: index 0 or 4 gets _alternateColor, index 3 gets DarkGray.
            If e.ItemIndex Mod 2 = 0 Then
                e.Item.BackColor = _alternateColor
            Else
                e.Item.BackColor = Color.DarkGray
            End If
        End If
        ' The font follows the selection state: bold while a row is selected, regular once it is
        ' deselected.
        e.Item.Font = getFont(e.IsSelected)
    End Sub

    ''' <summary>
    ''' Builds each weight lazily on first use and caches it in _boldFont or _regularFont. Every
    ''' later call for that weight returns the same Font instance instead of allocating a new one.
    ''' </summary>
    Private Function getFont(ByVal bold As Boolean) As Font
        If bold AndAlso _boldFont IsNot Nothing Then Return _boldFont
        If Not bold AndAlso _regularFont IsNot Nothing Then Return _regularFont
        ' The family is not disposed: under Mono the font keeps using it.
        Dim FontFamily As New FontFamily("Tahoma")
        Dim FontStile As FontStyle
        If bold Then
            FontStile = FontStyle.Bold
        Else
            FontStile = FontStyle.Regular
        End If
        Dim result As New Font(FontFamily, 8.25, FontStile)
        If bold Then
            _boldFont = result
        Else
            _regularFont = result
        End If
        Return result
    End Function

    ''' <summary>
    ''' Passes straight through to the base sorter; reading or assigning it behaves exactly like the
    ''' base property.
    ''' </summary>
    Public Overloads Property ListViewItemSorter() As System.Collections.IComparer
        Get
            Return MyBase.ListViewItemSorter
        End Get
        Set(ByVal Value As System.Collections.IComparer)
            MyBase.ListViewItemSorter = Value
        End Set
    End Property

    ' new property to hide the base Items with the HPRItems
    Public Shadows ReadOnly Property Items() As ListView.ListViewItemCollection
        Get
            Return _items
        End Get
    End Property

    ' we need to create a new class to avoid the conflict between New and Overrides
    Public Class HPRListViewItemCollection
        Inherits System.Windows.Forms.ListView.ListViewItemCollection

        ''' <summary>
        ''' Background applied to even-indexed rows when they are added.
        ''' </summary>
        Private color As Color
        Private backColor As Color

        Public Sub New(ByVal listView As HPRListView, ByVal color As Color)
            MyBase.new(listView)
            Me.color = color
        End Sub

        ''' <summary>
        ''' Only items added afterwards use the new colour; rows already in the list keep theirs.
        ''' </summary>
        Public Sub setColor(ByVal color As Color)
            Me.color = color
        End Sub

        ''' <summary>
        ''' Every Add overload lets the base insert the item first, so item.Index is valid when
        ''' setAlternateColor reads its parity.
        ''' </summary>
        Public Overloads Overrides Function Add(ByVal text As String) As ListViewItem
            Return setAlternateColor(MyBase.Add(text))
        End Function

        Public Overloads Overrides Function Add(ByVal text As String, ByVal imageIndex As Integer) As ListViewItem
            Return setAlternateColor(MyBase.Add(text, imageIndex))
        End Function

        Public Overloads Overrides Function Add(ByVal text As String, ByVal imageKey As String) As ListViewItem
            Return setAlternateColor(MyBase.Add(text, imageKey))
        End Function

        Public Overloads Overrides Function Add(ByVal key As String, ByVal text As String, ByVal imageIndex As Integer) As ListViewItem
            Return setAlternateColor(MyBase.Add(key, text, imageIndex))
        End Function

        Public Overloads Overrides Function Add(ByVal key As String, ByVal text As String, ByVal imageKey As String) As ListViewItem
            Return setAlternateColor(MyBase.Add(key, text, imageKey))
        End Function

        Public Overloads Overrides Function Add(ByVal value As ListViewItem) As ListViewItem
            Return setAlternateColor(MyBase.Add(value))
        End Function

        ''' <summary>
        ''' A selected item gets both highlight colours. An unselected item gets only a background
        ''' colour by index parity, and its ForeColor is left as it was.
        ''' </summary>
        Private Function setAlternateColor(ByRef item As ListViewItem) As ListViewItem
            If Not item.Selected Then
                If item.Index Mod 2 = 0 Then
                    item.BackColor = color
                Else
                    item.BackColor = Color.DarkGray
                End If
            Else
                item.BackColor = SystemColors.Highlight
                item.ForeColor = SystemColors.HighlightText
            End If
            Return item
        End Function
    End Class

End Class

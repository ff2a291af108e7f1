' Shows a scrollable grid of image tiles grouped under headers, and owns its item collection and a
' vertical scrollbar docked on the right. Any change to the items, the tile size or the spacing
' runs UpdateItems. That method copies the items into GroupSortedList sorted by group, gives each
' a Rect in content coordinates and sizes the scrollbar. OnPaint and OnMouseMove both walk
' GroupSortedList and shift by the scrollbar value, so hit-testing matches what is drawn. A
' mouse-up over a hovered tile raises OnItemClicked with that item.
Imports System.ComponentModel

Public Class CategoryListView
    Inherits UserControl
    Dim Scrollbar As VScrollBar
    Dim _Items As CategoryListViewItems
    Dim _ItemSize As Size = New Size(250, 200)
    ''' <summary>
    ''' Items in display order. Each tile rectangle and MouseOverItem refer to this list, not to
    ''' Items.
    ''' </summary>
    Dim GroupSortedList As New List(Of CategoryListViewItem)
    Dim _ItemBorder As Integer = 20
    Dim GroupSpace As Integer = 40
    ''' <summary>
    ''' Index into GroupSortedList of the tile under the pointer, or -1 for none.
    ''' </summary>
    Dim MouseOverItem As Integer = -1
    Dim MouseIsDown As Boolean = False
    Private _font As New Font("Source Sans Pro", 9, FontStyle.Regular, GraphicsUnit.Point, 0)
    Private _GroupFont As New Font(Font.FontFamily, 12, FontStyle.Regular)

    ''' <summary>
    ''' Content visibility makes the designer write out each item in the collection rather than the
    ''' collection object itself.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Items() As CategoryListViewItems
        Get
            ' Created on first access and bound to this control, so its Add, Remove and Insert
            ' re-run the layout.
            If _Items Is Nothing Then _Items = New CategoryListViewItems(Me)
            Return _Items
        End Get
    End Property

    Public Property ItemSize As Size
        Get
            Return _ItemSize
        End Get
        Set(value As Size)
            _ItemSize = value
            ' Tile positions depend on the size, so the layout is rebuilt at once.
            UpdateItems()
        End Set
    End Property

    Public Property ItemBorder As Object
        Get
            Return _ItemBorder
        End Get
        Set(value As Object)
            _ItemBorder = value
            ' The border spaces every tile and row, so the layout is rebuilt at once.
            UpdateItems()
        End Set
    End Property

    Public Overrides Property Font As Font
        Get
            Return _font
        End Get
        Set(value As Font)
            _font = value
            UpdateItems()
            Invalidate()
        End Set
    End Property

    Public Property GroupFont As Font
        Get
            Return _GroupFont
        End Get
        Set(value As Font)
            _GroupFont = value
            Invalidate()
        End Set
    End Property

    Sub New()

        ' The scrollbar stays hidden until UpdateItems finds content taller than the control.
        Scrollbar = New VScrollBar
        Scrollbar.Parent = Me
        Scrollbar.Dock = DockStyle.Right
        Scrollbar.Visible = False
        AddHandler Scrollbar.Scroll, AddressOf OnScrollBar

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        SetStyle(ControlStyles.AllPaintingInWmPaint Or
           ControlStyles.OptimizedDoubleBuffer Or
           ControlStyles.ResizeRedraw Or
           ControlStyles.UserPaint, True)

    End Sub
    ''' <summary>
    ''' While True, UpdateItems returns at once. BeginUpdate sets it so a batch of adds is laid out
    ''' only once, at EndUpdate.
    ''' </summary>
    Dim DontChange As Boolean = False
    Public Sub BeginUpdate()
        DontChange = True
    End Sub
    Public Sub EndUpdate()
        DontChange = False
        UpdateItems()
    End Sub
    Public Event OnItemClicked(ByVal sender As Object, ByVal Item As CategoryListViewItem)
    Private Sub OnScrollBar(Sender As Object, E As EventArgs)
        Invalidate()
    End Sub
    Public Sub UpdateItems()
        If DontChange Then Exit Sub
        ' Indices shift after re-sorting, so the hover index is dropped rather than left pointing
        ' at a different tile.
        MouseOverItem = -1
        GroupSortedList.Clear()
        For Each I As CategoryListViewItem In Items
            GroupSortedList.Add(I)
        Next
        ' OrderBy is a stable sort, so items in the same group keep their insertion order and each
        ' group forms one contiguous run.
        GroupSortedList = GroupSortedList.OrderBy(Function(c As CategoryListViewItem) c.Group).ToList
        Dim x As Integer = ItemBorder
        ' The first row starts one border in and leaves GroupSpace above it for the first header.
        ' With the defaults it starts at x = 20, Y = 60.
        Dim Y As Integer = ItemBorder + GroupSpace
        ' Col counts each row started after the first, whether by a new group or by a wrap. It
        ' stays 0 only when every tile fits in one row.
        Dim Col As Integer = 0
        For i = 0 To GroupSortedList.Count - 1
            Dim Item As CategoryListViewItem = GroupSortedList(i)
            ' A new group always starts a fresh row with GroupSpace above it for the header. With
            ' the defaults Y grows by 200 + 40 + 20 = 260.
            If i > 0 AndAlso GroupSortedList(i - 1).Group <> Item.Group Then
                x = ItemBorder
                Y += ItemSize.Height + GroupSpace + ItemBorder
                Col += 1
            End If
            ' Wraps when the tile would cross the right border, leaving room for the scrollbar's
            ' width even while it is hidden. At 800 px wide with a scrollbar 17 px wide the limit
            ' is 763, so tiles at x = 20 and 290 fit and the next at 560 (right edge 810) wraps.
            If x + ItemSize.Width > ClientRectangle.Right - ItemBorder - Scrollbar.Width Then
                x = ItemBorder
                Y += ItemSize.Height + ItemBorder
                Col += 1
            End If
            ' Rect is in content coordinates, before the scroll offset is applied.
            Item.Rect = New Rectangle(x, Y, ItemSize.Width, ItemSize.Height)
            x += ItemSize.Width + ItemBorder
        Next

        ' Total content height is the bottom of the last row plus one border.
        Dim h As Integer = Y + ItemBorder + ItemSize.Height

        ' The scrollbar only shows when the content is too tall and there is more than one row.
        ' For example, h = 800 with a height of 416 gives a range of 384, and Col = 2 gives
        ' LargeChange 192. The thumb reaches Maximum - LargeChange + 1, so Maximum is 575.
        If h > ClientRectangle.Height And Col > 0 Then
            Scrollbar.Visible = True
            Scrollbar.Minimum = 0
            Scrollbar.Maximum = h - ClientRectangle.Height
            Scrollbar.SmallChange = 100
            Scrollbar.LargeChange = CInt(Scrollbar.Maximum / (Col))
            Scrollbar.Maximum += Scrollbar.LargeChange - 1
        Else
            Scrollbar.Visible = False
            ' Resetting the value means painting and hit-testing use no offset once everything
            ' fits.
            Scrollbar.Value = 0
        End If
        Invalidate()
    End Sub
    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        UpdateItems()
    End Sub
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim Area As Rectangle = ClientRectangle
        With e.Graphics
            .FillRectangle(New SolidBrush(SystemColors.Control), Area)
            ' Shifts all drawing up by the scroll position, so each tile is drawn at its
            ' content-coordinate Rect.
            .TranslateTransform(0, -Scrollbar.Value)
            ' Starting with a single space makes the first tile draw its group's header. After
            ' that a header is drawn only where the group changes, which relies on the sorted
            ' order.
            Dim LastGroupName = " "
            .SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            For i = 0 To GroupSortedList.Count - 1
                Dim Item As CategoryListViewItem = GroupSortedList(i)

                Dim TilePath = RoundedRectangle.Create(Item.Rect, 4)
                Dim TxtColor = ForeColor
                Dim SF As New StringFormat
                SF.Alignment = StringAlignment.Near
                SF.LineAlignment = StringAlignment.Near
                SF.Trimming = StringTrimming.EllipsisCharacter

                If Item.Group <> LastGroupName Then
                    ' The header sits in the GroupSpace gap above the row, raised by half a
                    ' border. For the first row with the defaults its Y is 60 - 40 - 10 = 10.
                    Dim GroupRect As Rectangle = New Rectangle(Item.Rect.X, (Item.Rect.Y - GroupSpace) - ItemBorder / 2, ClientRectangle.Width, GroupSpace)
                    .DrawString(Item.Group, _GroupFont, SystemBrushes.Highlight, GroupRect, SF)
                End If

                If i = MouseOverItem Then
                    .FillPath(SystemBrushes.ControlLight, TilePath)
                    TxtColor = Color.White
                Else

                    Dim c1 = SystemColors.ControlDark
                    ' Tiles that are not hovered use ControlDark lightened by 8 on each channel.
                    Dim c2 = Color.FromArgb(c1.R + 8, c1.G + 8, c1.B + 8)
                    .FillPath(New SolidBrush(c2), TilePath)
                End If
                ' Clipping to the rounded tile crops the image and the caption strip to its
                ' corners until ResetClip.
                .SetClip(TilePath)
                Dim ImageRect As New Rectangle(0, 0, 0, 0)
                If Item.Image IsNot Nothing Then
                    ' Height of a 16:9 frame at the image's own width. For a 1600×1200 image that
                    ' is 900, the drawn size is 250×188, and HeightDiff is 150 px of the image,
                    ' 23 px at the tile's scale, so it is moved up 23 px.
                    Dim FullItemWidth As Integer = CInt(Item.Image.Width / (160 / 90))
                    Dim HeightDiff As Integer = CInt((Item.Image.Height - (FullItemWidth)) * 0.5 * Item.Rect.Width / Item.Image.Width)
                    ' The image is scaled to the tile width with its aspect ratio kept, and
                    ' anything outside the tile is clipped.
                    Dim ImgSize As Size = New Size(Item.Rect.Width, Item.Rect.Width * (Item.Image.Height / Item.Image.Width))
                    Dim p = New Point(Item.Rect.X, Item.Rect.Y - HeightDiff)
                    ImageRect = New Rectangle(p, ImgSize)
                    .DrawImage(Item.Image, ImageRect)
                End If
                If i <> MouseOverItem Then
                    ' Translucent black darkens every tile except the hovered one.
                    .FillPath(New SolidBrush(Color.FromArgb(50, Color.Black)), TilePath)
                End If
                Dim Inset = 5
                Dim TextRect As Rectangle = New Rectangle(Item.Rect.X + Inset, Item.Rect.Bottom - 35, Item.Rect.Width - (Inset * 2), 35)
                ' A 40 px dark strip along the bottom of the tile holds the caption. The caption
                ' is drawn 5 px in from each side and trimmed with an ellipsis.
                .FillRectangle(SystemBrushes.ControlDarkDark, New Rectangle(Item.Rect.X, Item.Rect.Bottom - 40, Item.Rect.Width, 40))
                .DrawString(Item.Text, Font, New SolidBrush(TxtColor), TextRect, SF)
                .ResetClip()
                If i = MouseOverItem Then
                    .DrawPath(SystemPens.ControlLightLight, TilePath)
                Else
                    .DrawPath(SystemPens.ControlDark, TilePath)
                End If
                LastGroupName = Item.Group
            Next
            ' The transform is undone so later drawing on this Graphics is not offset.
            .ResetTransform()
        End With
    End Sub
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        If Scrollbar.Visible Then
            If e.Delta < 0 Then
                ' Each wheel notch scrolls SmallChange (100 px) whatever the delta size, clamped
                ' to the range the thumb reaches.
                Scrollbar.Value = Math.Min(Scrollbar.Maximum - Scrollbar.LargeChange + 1, Scrollbar.Value + Scrollbar.SmallChange)
            Else
                ' Scrolling up clamps at Minimum, by the same 100 px step.
                Scrollbar.Value = Math.Max(Scrollbar.Minimum, Scrollbar.Value - Scrollbar.SmallChange)
            End If
            Invalidate()
        End If
    End Sub
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim X = e.X
        ' Adding the scroll offset moves the pointer into content coordinates, matching the
        ' transform in OnPaint.
        Dim Y = e.Y + Scrollbar.Value
        Dim VisibleItem As Boolean = False
        Dim oldMouseOverItem = MouseOverItem
        For i = 0 To GroupSortedList.Count - 1
            Dim Item As CategoryListViewItem = GroupSortedList(i)
            With Item.Rect
                ' The comparisons are strict, so a point on a tile's edge counts as outside it.
                If X > .X And X < .Right And Y > .Y And Y < .Bottom Then
                    MouseOverItem = i
                    VisibleItem = True
                    Exit For
                End If
            End With
        Next
        If Not VisibleItem Then MouseOverItem = -1
        ' The control repaints and swaps the cursor only when the hovered tile changes, not on
        ' every move.
        If MouseOverItem <> oldMouseOverItem Then
            Invalidate()
            If VisibleItem Then
                Cursor = Cursors.Hand
            Else
                Cursor = Cursors.Default
            End If
        End If

    End Sub
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)

    End Sub
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Fires for any mouse button released while a tile is hovered.
        If MouseOverItem >= 0 Then
            Dim Item As CategoryListViewItem = GroupSortedList(MouseOverItem)
            RaiseEvent OnItemClicked(Me, Item)
        End If
    End Sub
End Class

'CategoryListViewItem

Public Class CategoryListViewItem
    Private _Text As String
    Private _Image As Image
    Private _Group As String = ""
    Public Rect As Rectangle
    Public Tag As Object = Nothing
    Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property
    Property Image As Image
        Get
            Return _Image
        End Get
        Set(value As Image)
            _Image = value
        End Set
    End Property
    Property Group As String
        Get
            Return _Group
        End Get
        Set(value As String)
            _Group = value
        End Set
    End Property
End Class
Public Class CategoryListViewItems
    Inherits CollectionBase
    Dim parent As CategoryListView
    Sub New(_parent As CategoryListView)
        parent = _parent
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As CategoryListViewItem
        Get
            Return CType(List.Item(Index), CategoryListViewItem)
        End Get
    End Property

    Public Function Contains(ByVal itemType As CategoryListViewItem) As Boolean
        Return List.Contains(itemType)
    End Function

    Public Function Add(ByVal itemType As CategoryListViewItem) As Integer
        Dim ret = List.Add(itemType)
        parent.UpdateItems()
        Return ret
    End Function

    Public Sub Remove(ByVal itemType As CategoryListViewItem)
        List.Remove(itemType)
        parent.UpdateItems()
    End Sub

    Public Sub Insert(ByVal index As Integer, ByVal itemType As CategoryListViewItem)
        List.Insert(index, itemType)
        parent.UpdateItems()
    End Sub

    Public Function IndexOf(ByVal itemType As CategoryListViewItem) As Integer
        Return List.IndexOf(itemType)
    End Function
End Class

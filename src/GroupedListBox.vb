''' <summary>
''' Draws a scrollable, owner-painted list of two-line rows, each with a title, a smaller subtext,
''' an optional image and an optional per-row button image, broken up by group-header rows, and
''' turns mouse activity into click, button-click and selection events. TGroupedListBoxItems holds
''' the TGroupedListBoxItem rows and calls UpdateItems after each Add, Remove or Insert, which
''' recomputes the shared row height and the scroll range. OnPaint and OnMouseMove both place row i
''' at i times itemHeight minus the scrollbar value, so their geometry must stay in step.
''' OnMouseMove records the hovered row and whether its button is hit, and OnMouseDown and OnMouseUp
''' read that state to paint the pressed look and choose which event to raise.
''' </summary>
Public Class GroupedListBox
    Private Const innerBorder As Integer = 5
    Private WithEvents Scrollbar As New VScrollBar() With {.Dock = DockStyle.Right, .Visible = True}
    Private mouseOverItem As Integer = -1
    Public lastMouseOverItem As Integer = -1
    Private mouseIsDown As Boolean = False
    Private mouseOverItemButton As Boolean = False


    Overrides Property Font As Font
        Get
            Return _font
        End Get
        Set(value As Font)
            _font = value
            ' The row height comes from the font height, so the scroll range has to be recomputed
            ' as well as repainted.
            UpdateItems()
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Field initializers run in declaration order, so this must stay above the two fonts below
    ''' that borrow its family.
    ''' </summary>
    Private _font As New Font("Source Sans Pro", 10, FontStyle.Bold, GraphicsUnit.Point, 0)

    Property SubTextFont As Font
        Get
            Return _SubTextFont
        End Get
        Set(value As Font)
            _SubTextFont = value
            UpdateItems()
            Invalidate()
        End Set
    End Property
    Private _SubTextFont As Font = New Font(_font.FontFamily, 8, FontStyle.Regular)


    Property HeaderFont As Font
        Get
            Return _HeaderFont
        End Get
        Set(value As Font)
            _HeaderFont = value
            ' Header rows use the same itemHeight as other rows, so changing this font only needs
            ' a repaint.
            Invalidate()
        End Set
    End Property
    Private _HeaderFont As Font = New Font(_font.FontFamily, 11, FontStyle.Regular)


    Property ShowImages As Boolean
        Get
            Return _ShowImages
        End Get
        Set(value As Boolean)
            _ShowImages = value
            Invalidate()
        End Set
    End Property
    Dim _ShowImages As Boolean = True

    ''' <summary>
    ''' Content visibility makes the designer serialize the items inside the collection rather than
    ''' the property itself; the collection is created on first access with this control as its
    ''' parent.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
    ReadOnly Property Items As TGroupedListBoxItems
        Get
            If _Items Is Nothing Then _Items = New TGroupedListBoxItems(Me)
            Return _Items
        End Get
    End Property
    Private _Items As TGroupedListBoxItems


    Property ShowItemButtons
        Get
            Return _ShowItemButtons
        End Get
        Set(value)
            _ShowItemButtons = value
            Invalidate()
        End Set
    End Property
    Private _ShowItemButtons As Boolean = True

    Property Selectable As Boolean = False

    Property HideScrollBarOnMouseLeave As Boolean = False
    ''' <summary>
    ''' Painting reads Scrollbar.Value directly, so any scroll needs a repaint.
    ''' </summary>
    Private Sub OnScrollItems(sender As Object, e As ScrollEventArgs) Handles Scrollbar.Scroll
        Invalidate()
    End Sub

    Event OnItemClicked(Sender As Object, ItemIndex As Integer)
    Event OnItemButtonClicked(Sender As Object, ItemIndex As Integer)
    Event OnSelectedIndexChanged(Sender As Object, e As EventArgs)

    ''' <summary>
    ''' Setting this only repaints when the value changes and, unlike a click, does not raise
    ''' OnSelectedIndexChanged; a value with no matching row, such as -1, leaves no row highlighted.
    ''' </summary>
    Property SelectedIndex As Integer
        Get
            Return _SelectedIndex
        End Get
        Set(value As Integer)
            If value <> SelectedIndex Then
                _SelectedIndex = value
                Invalidate()
            End If
        End Set
    End Property
    Private _SelectedIndex As Integer = -1
    Dim itemHeight As Integer = 20
    Dim ScrollBarNeeded As Boolean = False


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
        ControlStyles.ResizeRedraw Or
        ControlStyles.OptimizedDoubleBuffer Or
        ControlStyles.UserPaint, True)

        ' Makes the scrollbar a child docked to the right edge, which takes its width out of the
        ' row area used by painting and hit-testing.
        Scrollbar.Parent = Me
        AddHandler MouseEnter, AddressOf ThisOnMouseEnter
        AddHandler MouseLeave, AddressOf ThisMouseLeave

    End Sub


    Public Sub UpdateItems()
        ' Hover is cleared because indices can shift after the collection changes.
        mouseOverItem = -1
        ' Example: title height 18 and subtext height 13 give a row height of 46.
        itemHeight = Font.Height + SubTextFont.Height + 15
        Dim totalHeight = itemHeight * Items.Count
        If totalHeight > Height Then
            Scrollbar.Minimum = 0
            ' With 10 rows of 46 in a 300-pixel control the overflow is 160, so Maximum is 206;
            ' the added itemHeight offsets LargeChange, because a user can only scroll to Maximum
            ' minus LargeChange plus one, here 161.
            Scrollbar.Maximum = Math.Max(1, totalHeight - Height) + itemHeight
            Scrollbar.LargeChange = itemHeight
            ' 46 * 0.5 gives a step of 23 pixels per wheel notch.
            Scrollbar.SmallChange = itemHeight * 0.5
            ScrollBarNeeded = True
            Scrollbar.Visible = True
        Else
            ScrollBarNeeded = False
            ' Painting still offsets by Value while the bar is hidden, so it is reset to keep the
            ' first row at the top.
            Scrollbar.Value = 0
            Scrollbar.Visible = False
        End If
    End Sub


    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        UpdateItems()
    End Sub

    Private Function GetCompactPathString(path As String, font As Font, maxWidth As Integer)
        ' ModifyString makes MeasureText write the ellipsized text into the string it is given, so
        ' a separate copy keeps the caller's path unchanged.
        Dim res As String = String.Copy(path)
        Dim proposedSize As New Size(maxWidth, 0)
        Dim flags As TextFormatFlags = (TextFormatFlags.ModifyString Or TextFormatFlags.PathEllipsis)
        TextRenderer.MeasureText(res, font, proposedSize, flags)
        Return res
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics

        Dim rect As Rectangle = ClientRectangle

        Using br As New SolidBrush(BackColor)
            g.FillRectangle(br, rect)
        End Using


        Dim totalWidth = rect.Width
        If Scrollbar.Visible Then
            rect.Width = rect.Width - Scrollbar.Width
        End If

        ' Rows start above the top by the scroll value; Math.Max keeps a negative value from
        ' pushing them down.
        Dim totalHeight = -Math.Max(0, Scrollbar.Value)

        For i = 0 To Items.Count - 1
            Dim item = Items.Item(i)
            Dim itemRect As New Rectangle(rect.X, totalHeight, rect.Width, itemHeight)

            Dim ButtonRect As Rectangle = GetItemButtonRect(itemRect)
            Dim ImageRect As New Rectangle(ButtonRect.X + 4, ButtonRect.Y + 4, 16, 16)

            Dim drawnbuttonImage = False

            If item.IsGroupHeader Then
                Dim sf As New StringFormat
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                g.DrawString(item.Text, _HeaderFont, SystemBrushes.Highlight, itemRect, sf)
            Else
                If Me._SelectedIndex = i Then
                    g.FillRectangle(SystemBrushes.ControlLight, itemRect)
                End If


                If mouseOverItem = i Then
                    ' Pressing on the row body fills the whole row with Highlight and skips the
                    ' button image here; pressing on the button keeps the row light and highlights
                    ' only the button square.
                    If mouseIsDown And Not mouseOverItemButton Then
                        g.FillRectangle(SystemBrushes.Highlight, itemRect)
                    Else
                        g.FillRectangle(SystemBrushes.ControlLight, itemRect)
                        If mouseOverItemButton Then
                            If mouseIsDown Then
                                g.FillRectangle(SystemBrushes.Highlight, ButtonRect)
                            Else
                                g.FillRectangle(SystemBrushes.ControlLightLight, ButtonRect)
                            End If
                        End If
                        If _ShowItemButtons And Not item.ButtonImage Is Nothing Then
                            g.DrawImage(item.ButtonImage, ImageRect)
                            drawnbuttonImage = True
                        End If
                    End If

                End If

                ' drawnbuttonImage stops the image being drawn twice when the row is hovered and
                ' also set to always show it.
                If _ShowItemButtons And item.AlwaysShowButtonImage And Not item.ButtonImage Is Nothing And Not drawnbuttonImage Then
                    g.DrawImage(item.ButtonImage, ImageRect)
                End If

                Dim _innerBorder = 10

                Dim rectImage As Rectangle
                If ShowImages Then
                    ' Example: a 46-pixel row gives a 26-pixel square image inset 10 pixels, so
                    ' the text starts at x = 41; with images off the empty rectangle puts text at
                    ' x = 5.
                    Dim imageSize = itemHeight - (_innerBorder * 2)
                    rectImage = New Rectangle(itemRect.X + _innerBorder, itemRect.Y + _innerBorder, imageSize, imageSize)
                    If Not item.Image Is Nothing Then
                        g.DrawImage(item.Image, rectImage)
                    End If
                Else
                    rectImage = New Rectangle(0, 0, 0, 0)
                End If

                Dim rectText As New Rectangle(rectImage.Right + 5, itemRect.Y + 5, itemRect.Width, Font.Height)
                ' The subtext width leaves 40 pixels on the right, which in the 46-pixel example
                ' covers the 24-pixel button and its 11-pixel right gap.
                Dim rectSubText As New Rectangle(rectImage.Right + 5, rectText.Bottom, itemRect.Width - (rectImage.Right + 5) - 40, SubTextFont.Height)

                Dim Brush As Brush = SystemBrushes.ActiveCaptionText
                ' White text stands on the selected row's ControlLight fill.
                If i = _SelectedIndex Then Brush = Brushes.White
                g.DrawString(item.Text, Me.Font, Brush, rectText)

                Select Case item.SubTextIsPath
                    Case False
                        g.DrawString(item.SubText, SubTextFont, SystemBrushes.ControlText, rectSubText)
                    Case True
                        Using sf As New StringFormat
                            sf.Trimming = StringTrimming.EllipsisPath
                            g.DrawString(item.SubText, SubTextFont, SystemBrushes.ControlText, rectSubText, sf)
                        End Using
                End Select


            End If
            totalHeight += itemHeight
        Next


    End Sub
    Private Function GetItemButtonRect(itemRect As Rectangle) As Rectangle
        Dim ButtonSize As Integer = 24
        ' Centres the 24-pixel button vertically and uses the same gap from the right edge; 46
        ' gives 11, and an odd difference such as 21 becomes 10.5, which Integer conversion rounds
        ' to even, here 10.
        Dim padding As Integer = (itemHeight - ButtonSize) / 2
        Return New Rectangle(itemRect.Right - ButtonSize - padding, itemRect.Top + padding, ButtonSize, ButtonSize)
    End Function

    Private Sub ThisMouseLeave(sender As Object, e As EventArgs)
        mouseOverItem = -1
        ' The scrollbar is hidden here only while the option is on; ThisOnMouseEnter brings it
        ' back only when UpdateItems found it needed.
        If HideScrollBarOnMouseLeave Then
            Scrollbar.Visible = False
        End If
        Invalidate()
    End Sub


    Private Sub ThisOnMouseEnter(sender As Object, e As EventArgs)
        If HideScrollBarOnMouseLeave Then
            If ScrollBarNeeded Then
                Scrollbar.Visible = True
            End If
        End If
    End Sub


    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        mouseIsDown = False
        Invalidate()

        ' Reset first so a release over no row or over a header leaves it at -1.
        lastMouseOverItem = -1

        If mouseOverItem < 0 Then Exit Sub
        If Items(mouseOverItem).IsGroupHeader Then Exit Sub

        lastMouseOverItem = mouseOverItem

        If e.Button = MouseButtons.Left Then
            ' A release on the row's button raises only OnItemButtonClicked, without a row click
            ' or a selection change.
            If mouseOverItemButton Then
                RaiseEvent OnItemButtonClicked(Me, mouseOverItem)
            Else
                RaiseEvent OnItemClicked(Me, mouseOverItem)

                If Selectable Then
                    If mouseOverItem <> _SelectedIndex Then
                        ' The field is set directly, so the event below is raised once here rather
                        ' than through the property setter.
                        _SelectedIndex = mouseOverItem
                        RaiseEvent OnSelectedIndexChanged(Me, New EventArgs)
                    End If
                End If

            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        mouseIsDown = True
        Invalidate()

        ' Records the pressed row for outside code; a press over no row keeps the previous value.
        If mouseOverItem >= 0 Then
            lastMouseOverItem = mouseOverItem
        End If

    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        If Scrollbar.Visible Then
            If e.Delta < 0 Then
                ' Scrolling down is capped at Maximum minus itemHeight, which is the full
                ' overflow, 160 in the UpdateItems example; setting Value in code does not raise
                ' Scroll, hence the Invalidate below.
                Scrollbar.Value = Math.Min(Scrollbar.Maximum - itemHeight, Scrollbar.Value + Scrollbar.SmallChange)
            Else
                Scrollbar.Value = Math.Max(Scrollbar.Minimum, Scrollbar.Value - Scrollbar.SmallChange)
            End If
            Invalidate()
        End If
    End Sub


    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim rect As Rectangle = ClientRectangle
        If Scrollbar.Visible Then
            rect.Width = rect.Width - Scrollbar.Width
        End If

        ' Uses the same offset and width as OnPaint so the hit row matches the drawn row.
        Dim totalHeight = -Math.Max(0, Scrollbar.Value)


        Dim _lastMouseOverItem = mouseOverItem
        Dim _lastMouseOverItemButton = mouseOverItemButton

        mouseOverItem = -1
        mouseOverItemButton = False

        For i As Integer = 0 To Items.Count - 1
            Dim item = Items.Item(i)

            Dim itemRect As New Rectangle(rect.X, totalHeight, rect.Width, itemHeight)

            ' Strict comparisons mean a pointer exactly on a row edge hits no row; group headers
            ' can be hovered here and are filtered out in OnMouseUp.
            If e.X > itemRect.X And e.Y > itemRect.Y And e.X < itemRect.Right And e.Y < itemRect.Bottom Then
                Dim ButtonRect As Rectangle = GetItemButtonRect(itemRect)
                ' The button area counts whether or not the row has a ButtonImage.
                If _ShowItemButtons And e.X > ButtonRect.X And e.Y > ButtonRect.Y And e.X < ButtonRect.Right And e.Y < ButtonRect.Bottom Then
                    mouseOverItemButton = True
                End If

                mouseOverItem = i
                Exit For
            End If
            totalHeight += itemHeight
        Next

        ' Repaints only when the hover target changes, not on every pointer move.
        If _lastMouseOverItem <> mouseOverItem Or _lastMouseOverItemButton <> mouseOverItemButton Then
            Invalidate()
        End If
    End Sub


End Class

''' <summary>
''' One row's data; IsGroupHeader rows draw only Text in the header font and ignore the other
''' fields.
''' </summary>
Public Class TGroupedListBoxItem
    Public Property Text As String
    Public Property SubText As String
    Public Property Image As Image
    Public Property ButtonImage As Image
    Property AlwaysShowButtonImage As Boolean = False
    Public Property IsGroupHeader As Boolean = False
    Public Property SubTextIsPath As Boolean      'renders the subtext as a path string
    ''' <summary>
    ''' Free-form value kept for the caller; the control never reads it.
    ''' </summary>
    Public Tag As Object
End Class

Public Class TGroupedListBoxItems
    Inherits CollectionBase
    Private parent As GroupedListBox

    Public Sub New(_parent As GroupedListBox)
        parent = _parent
    End Sub

    ''' <summary>
    ''' -1 and indices past the end return Nothing instead of throwing; other negative values are
    ''' passed to the underlying list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As TGroupedListBoxItem
        Get
            If Index = -1 Then Return Nothing
            If Index > (List.Count - 1) Then Return Nothing
            Return CType(List.Item(Index), TGroupedListBoxItem)
        End Get
    End Property

    Public Function Contains(ByVal itemType As TGroupedListBoxItem) As Boolean
        Return List.Contains(itemType)
    End Function

    Public Function Add(ByVal itemType As TGroupedListBoxItem) As Integer
        Dim i = List.Add(itemType)
        ' Recomputes row height and scroll range after the count changes; Remove and Insert do the
        ' same.
        parent.UpdateItems()
        Return i
    End Function

    Public Sub Remove(ByVal itemType As TGroupedListBoxItem)
        List.Remove(itemType)
        parent.UpdateItems()
    End Sub

    Public Sub Insert(ByVal index As Integer, ByVal itemType As TGroupedListBoxItem)
        List.Insert(index, itemType)
        parent.UpdateItems()
    End Sub

    Public Function IndexOf(ByVal itemType As TGroupedListBoxItem) As Integer
        Return List.IndexOf(itemType)
    End Function

End Class

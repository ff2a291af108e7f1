''' <summary>
''' Exercises the list, button and dial controls by feeding them synthetic mouse, wheel and key
''' events through the Input helpers, then checking the values, events and pixels that result. Most
''' tests build a control in code, drive it with Down, Move, Up and Click, and compare the events
''' raised against an expected log. Pixel checks render through Paint into a bitmap with no window.
''' Tests that depend on timers or on scrolling show the control on a form and pump messages first.
''' Helper functions inside a test class build a shared starting state for that class.
''' </summary>
Public Class AlphaImgButtonTests
    <Fact>
    Sub ImageIsTintedOnlyWhileHoveredOrPressed()
        Dim img As New Bitmap(4, 4)
        Using g = Graphics.FromImage(img) : g.Clear(Color.FromArgb(0, 200, 0)) : End Using
        Dim b As New AlphaImgButton With {.Size = New Size(4, 4), .Image = img, .MouseOverColor = Color.Black, .MouseDownColor = Color.White}
        Assert.Equal(Color.FromArgb(0, 200, 0).ToArgb(), Paint(b).GetPixel(2, 2).ToArgb())
        Fire(b, "OnMouseEnter", EventArgs.Empty)
        Dim hovered = Paint(b).GetPixel(2, 2)
        Assert.NotEqual(Color.FromArgb(0, 200, 0).ToArgb(), hovered.ToArgb())
        Down(b, 2, 2)
        Dim pressed = Paint(b).GetPixel(2, 2)
        Assert.NotEqual(hovered.ToArgb(), pressed.ToArgb())
        ' The image is pure green with red and blue at 0. A white press tint must raise red and
        ' blue by the same amount, so equal R and B show the tint was applied evenly.
        Assert.Equal(pressed.R, pressed.B)
        Up(b, 2, 2)
        Fire(b, "OnMouseLeave", EventArgs.Empty)
        Assert.Equal(Color.FromArgb(0, 200, 0).ToArgb(), Paint(b).GetPixel(2, 2).ToArgb())
    End Sub
End Class

Public Class ButtonMatrixTests
    ''' <summary>
    ''' Returns the matrix and hands back the item list through ByRef, so tests can compare items by
    ''' identity. Item A sits in cell 1 and item B in cell 4. The matrix is painted once before it
    ''' is returned, so each test starts from a painted control.
    ''' </summary>
    Private Shared Function Matrix(ByRef items As List(Of ButtonGroupItem)) As ButtonMatrix
        Dim m As New ButtonMatrix With {.Size = New Size(64 * 3 + 20, 150), .CellCount = 30}
        items = New List(Of ButtonGroupItem) From {New ButtonGroupItem("A") With {.CellIndex = 1}, New ButtonGroupItem("B") With {.CellIndex = 4}}
        m.Items = items
        Paint(m)
        Return m
    End Function

    <Fact>
    Sub ItemsSitInTheirCellsAndClicksReportTheCell()
        Dim items As List(Of ButtonGroupItem) = Nothing
        Dim m = Matrix(items)
        Assert.Equal(3, m.NumCellX)
        ' With three cells across and 64-pixel cells, (70,70) is column 1 and row 1, which gives
        ' index 1*3+1 = 4. The later click at (150,10) is column 2 and row 0, which gives cell 2.
        Assert.Equal(4, m.GetCellIndex(70, 70))
        Assert.Same(items(1), m.GetButtonFromCellIndex(4))
        Dim log As New List(Of String)
        AddHandler m.OnButtonMouseDown, Sub(s, e, c) log.Add("down " & c)
        AddHandler m.OnButtonMouseUp, Sub(s, e, c) log.Add("up " & c)
        Click(m, 70, 70)
        Click(m, 150, 10)
        ' Cell 2 holds no item, yet its press and release are still reported with the cell number.
        Assert.Equal({"down 4", "up 4", "down 2", "up 2"}, log)
    End Sub

    <Fact>
    Sub SelectionFollowsTheMode()
        Dim items As List(Of ButtonGroupItem) = Nothing
        Dim m = Matrix(items)
        ' In the default selection mode a click leaves item A unselected.
        Click(m, 70, 10)
        Assert.False(items(0).Selected)
        m.SelectionMode = ButtonMatrix.SelectionModes.SingleSelection
        ' In SingleSelection, clicking A and then B leaves only B selected. In MultiSelection,
        ' clicking A keeps B, and clicking B again toggles B off.
        Click(m, 70, 10)
        Click(m, 70, 70)
        Assert.False(items(0).Selected)
        Assert.True(items(1).Selected)
        m.SelectionMode = ButtonMatrix.SelectionModes.MultiSelection
        Click(m, 70, 10)
        Assert.True(items(0).Selected AndAlso items(1).Selected)
        Click(m, 70, 70)
        Assert.False(items(1).Selected)
    End Sub

    <Fact>
    Sub CellNumbersShowOnlyWithShowCellID()
        Dim items As List(Of ButtonGroupItem) = Nothing
        Dim m = Matrix(items)
        Dim withNumbers = Paint(m)
        m.ShowCellID = False
        Assert.False(SamePixels(withNumbers, Paint(m)))
    End Sub

    <Fact>
    Sub DragBeyondTwelvePixelsBeginsADragAndTheWheelScrolls()
        Dim items As List(Of ButtonGroupItem) = Nothing
        Dim m = Matrix(items)
        Dim dragged As New List(Of ButtonGroupItem)
        AddHandler m.BeginDrag, Sub(s, b) dragged.Add(b)
        Down(m, 70, 70)
        ' Moving from (70,70) to (80,80) is 10 pixels on each axis, about 14 in a straight line,
        ' and begins no drag. Moving to (83,70) is 13 pixels on one axis and does begin one. This
        ' points to a limit checked per axis rather than by straight-line distance.
        Move(m, 80, 80)
        Assert.Empty(dragged)
        Move(m, 83, 70)
        Assert.Same(items(1), dragged.Single())
        Up(m, 83, 70)

        Fire(m, "OnMouseWheel", Mouse(10, 10, MouseButtons.None, delta:=-120))
        ' One downward wheel notch moves the scroll bar to 32. The two upward notches then show
        ' the value stops at 0 instead of going below.
        Assert.Equal(32, Child(Of VScrollBar)(m, "VScrollBar1").Value)
        Fire(m, "OnMouseWheel", Mouse(10, 10, MouseButtons.None, delta:=120))
        Fire(m, "OnMouseWheel", Mouse(10, 10, MouseButtons.None, delta:=120))
        Assert.Equal(0, Child(Of VScrollBar)(m, "VScrollBar1").Value)
    End Sub
End Class

Public Class CategoryListViewTests
    <Fact>
    Sub ItemsAreGroupedInRowsAndClicksReportTheTile()
        Dim v As New CategoryListView With {.Size = New Size(600, 400)}
        Dim a As New CategoryListViewItem With {.Text = "a", .Group = "Spots"}
        Dim b As New CategoryListViewItem With {.Text = "b", .Group = "Beams"}
        Dim c As New CategoryListViewItem With {.Text = "c", .Group = "Spots"}
        v.BeginUpdate()
        v.Items.Add(a) : v.Items.Add(b) : v.Items.Add(c)
        ' While BeginUpdate is in effect, added items get no layout, so their Rect stays empty
        ' until EndUpdate.
        Assert.Equal(Rectangle.Empty, a.Rect)
        v.EndUpdate()
        ' The Beams row lies above the Spots row even though a was added first. Items of the same
        ' group share a row, ordered left to right as they were added.
        Assert.True(b.Rect.Y < a.Rect.Y)
        Assert.Equal(a.Rect.Y, c.Rect.Y)
        Assert.True(a.Rect.X < c.Rect.X)
        Paint(v)

        Dim clicked As CategoryListViewItem = Nothing
        AddHandler v.OnItemClicked, Sub(s, i) clicked = i
        ' The pointer is first moved over the tile with no button down, and only the release
        ' raises OnItemClicked.
        Move(v, c.Rect.X + 5, c.Rect.Y + 5, MouseButtons.None)
        Up(v, c.Rect.X + 5, c.Rect.Y + 5)
        Assert.Same(c, clicked)
    End Sub

    <Fact>
    Sub ReleaseAfterTheHostRemovesTheClickedTileRaisesNothing()
        Dim v As New CategoryListView With {.Size = New Size(600, 400)}
        Dim a As New CategoryListViewItem With {.Text = "a"}
        v.Items.Add(a)
        Dim clicks = 0
        AddHandler v.OnItemClicked, Sub(s, i)
                                        clicks += 1
                                        ' The handler removes the clicked item. The second release
                                        ' at the same spot must then raise no click for an item
                                        ' that is no longer in the list.
                                        v.Items.Remove(i)
                                    End Sub
        Move(v, a.Rect.X + 5, a.Rect.Y + 5, MouseButtons.None)
        Up(v, a.Rect.X + 5, a.Rect.Y + 5)
        Up(v, a.Rect.X + 5, a.Rect.Y + 5)
        Assert.Equal(1, clicks)
    End Sub

    <Fact>
    Sub ScrollbarReachesTheLastRowAndReturnsToTopWhenHidden()
        Dim v As New CategoryListView With {.Size = New Size(600, 400)}
        For i = 1 To 6
            v.Items.Add(New CategoryListViewItem With {.Text = CStr(i)})
        Next
        Dim sb = v.Controls.OfType(Of VScrollBar)().Single()
        Assert.True(sb.Visible)
        ' Maximum - LargeChange + 1 is the largest value a user can scroll a WinForms scroll bar
        ' to. At that value, the bottom of the sixth item plus ItemBorder lines up exactly with
        ' the control's bottom edge.
        sb.Value = sb.Maximum - sb.LargeChange + 1
        Assert.Equal(v.Height, v.Items(5).Rect.Bottom + CInt(v.ItemBorder) - sb.Value)
        v.Height = 2000
        ' Once the items fit, the scroll bar hides itself and resets to 0, so the rows are not
        ' left scrolled off the top.
        Assert.False(sb.Visible)
        Assert.Equal(0, sb.Value)
    End Sub

    <Fact>
    Sub TallImageIsCentredOnItsTile()
        Dim img As New Bitmap(100, 400)
        Using g = Graphics.FromImage(img)
            g.Clear(Color.Red)
            ' The lime band fills only the middle quarter of the tall red image, so a point 50
            ' pixels into the tile shows lime only if the image is centred.
            g.FillRectangle(Brushes.Lime, 0, 150, 100, 100)
        End Using
        Dim v As New CategoryListView With {.Size = New Size(600, 400)}
        Dim a As New CategoryListViewItem With {.Image = img}
        v.Items.Add(a)
        Dim c = Paint(v).GetPixel(a.Rect.X + 125, a.Rect.Y + 50)
        Assert.True(c.G > c.R)
    End Sub
End Class

Public Class CircleKnopTests
    <Fact>
    Sub PressAndDragSetTheAngleFromThePointer()
        Dim k As New CircleKnop With {.Size = New Size(100, 100)}
        Dim angles As New List(Of Single)
        Dim ups = 0
        AddHandler k.OnAngleChanged, Sub(s, a) angles.Add(a)
        AddHandler k.MouseUp, Sub(s, e) ups += 1
        ' The knob's centre is (50,50), and angles run clockwise from the top. (90,50) gives 90,
        ' (50,90) gives 180 and (50,10) gives 0.
        Down(k, 90, 50)
        Assert.Equal(90.0F, k.Angle, 2)
        Move(k, 50, 90)
        Assert.Equal(180.0F, k.Angle, 2)
        Move(k, 50, 10, MouseButtons.None)
        Up(k, 50, 10)
        ' MouseUp is still raised exactly once, so the knob passes the release on to its normal
        ' event.
        Assert.Equal(1, ups)
        Assert.Equal(0.0F, k.Angle, 2)
        Assert.Equal({90.0F, 180.0F, 0.0F}, angles.Select(Function(a) CSng(Math.Round(a))))
        Paint(k)
    End Sub

    <Fact>
    Sub HemisphereKeepsTheAngleWithinAHalfCircle()
        Dim k As New CircleKnop With {.Size = New Size(100, 100), .Hemisphere = True}
        ' In Hemisphere mode, points on the left half snap to 0 or 180. (20,20) would be about 315
        ' degrees and becomes 0. (10,60) would be about 256 degrees and becomes 180.
        Down(k, 20, 20)
        Assert.Equal(0.0F, k.Angle)
        Down(k, 10, 60)
        Assert.Equal(180.0F, k.Angle)
        Down(k, 90, 50)
        Assert.Equal(90.0F, k.Angle, 2)
    End Sub
End Class

Public Class CollapsePanelTests
    <Fact>
    Sub HeaderClickAndCollapsedToggleTheHeight()
        Dim p As New CollapsePanel With {.Size = New Size(200, 150)}
        Dim header = Child(Of PictureBox)(p, "Header")
        p.Collapsed = False
        Assert.Equal(150, p.Height)
        Fire(header, "OnClick", EventArgs.Empty)
        Assert.True(p.Collapsed)
        ' A collapsed panel is exactly as tall as its header.
        Assert.Equal(header.Height, p.Height)
        Fire(header, "OnClick", EventArgs.Empty)
        Assert.False(p.Collapsed)
        Assert.Equal(150, p.Height)
        p.Collapsed = True
        ' Setting Collapsed to True a second time keeps the height at 25, and expanding afterwards
        ' still restores 150. So a repeated set does not overwrite the stored expanded height.
        p.Collapsed = True
        Assert.Equal(25, p.Height)
        p.Collapsed = False
        Assert.Equal(150, p.Height)
    End Sub

    <Fact>
    Sub HoveredHeaderShowsItsArrowAndCaption()
        Dim p As New CollapsePanel With {.Size = New Size(200, 150)}
        Dim header = Child(Of PictureBox)(p, "Header")
        Fire(header, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal(Color.White.ToArgb(), Paint(header).GetPixel(10, 13).ToArgb())
    End Sub
End Class

Public Class ColorSliderTests
    <Fact>
    Sub PressAndDragSetTheValueInEitherOrientation()
        Dim s As New ColorSlider With {.Size = New Size(255, 20)}
        ' The slider is shown on a form because OnValueChanged is raised from a timer, which needs
        ' a pumped message loop.
        Dim form = ShownIn(s)
        Dim ticks As New List(Of Byte)
        Dim done = 0
        AddHandler s.OnValueChanged, Sub(v) ticks.Add(v)
        AddHandler s.OnValueHasChanged, Sub(o, e) done += 1
        Down(s, 100, 5)
        ' On the 255-pixel track one pixel is one step, so x 100 gives 100 and x 400 clamps to
        ' 255.
        Assert.Equal(100, CInt(s.Value))
        Move(s, 400, 5)
        Assert.Equal(255, CInt(s.Value))
        PumpUntil(Function() ticks.Count > 0)
        Up(s, 400, 5)
        form.Close()
        Assert.Equal(255, CInt(ticks.Last()))
        ' OnValueHasChanged fires once, on release, however many ticks came before it.
        Assert.Equal(1, done)

        s.Orientation = Orientation.Vertical
        s.Size = New Size(20, 255)
        Down(s, 5, 55)
        ' The vertical track is inverted, with the top at the maximum: y 55 gives 255 - 55 = 200,
        ' y -50 clamps to 255 and y 400 clamps to 0.
        Assert.Equal(200, CInt(s.Value))
        Move(s, 5, -50)
        Assert.Equal(255, CInt(s.Value))
        Move(s, 5, 400)
        Assert.Equal(0, CInt(s.Value))
        Up(s, 5, 400)
    End Sub
End Class

Public Class GradientPickerTests
    <Fact>
    Sub MarkersAreAddedMovedAndRemovedButTheEndsStay()
        Dim g As New GradientPicker With {.Size = New Size(300, 40)}
        Paint(g)
        Dim changes = 0
        AddHandler g.OnGradientChanged, Sub(s, e) changes += 1
        Fire(g, "OnMouseDoubleClick", Mouse(150, 30, clicks:=2))
        ' A double-click adds a marker between the two end markers, inserts it at index 1 and
        ' selects it.
        Assert.Equal(3, g.Gradient.Count)
        Assert.Equal(1, changes)
        Dim added = g.SelectedItem
        Assert.Same(added, g.Gradient(1))
        Paint(g)
        ' This is how the test places a marker, with 5 pixels of margin on each side of the
        ' 300-pixel width.
        Dim x = CInt(added.Position * (300 - 10) + 5)
        Down(g, x, 5)
        Move(g, 60, 5)
        Assert.Equal(0.2F, added.Position, 2)
        Move(g, 400, 5)
        ' Dragging far right stops the inner marker at 0.99, short of the end marker at 1.
        Assert.Equal(0.99F, added.Position, 3)
        Assert.True(changes >= 3)
        Assert.Equal({0.0F, 0.99F, 1.0F}, g.Gradient.Select(Function(i) i.Position))

        Paint(g)
        Down(g, 2, 5)
        Move(g, 100, 5)
        ' The end marker at 0 is selected but cannot be dragged. A double-click on it neither
        ' removes it nor adds a marker.
        Assert.Equal(0.0F, g.Gradient(0).Position)
        Fire(g, "OnMouseDoubleClick", Mouse(2, 5, clicks:=2))
        Assert.Equal(3, g.Gradient.Count)

        x = CInt(0.99F * 290 + 5)
        Down(g, x, 5)
        changes = 0
        ' With the inner marker selected, the Delete key removes it and raises one change.
        Fire(g, "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Assert.Equal(2, g.Gradient.Count)
        Assert.Equal(1, changes)

        Fire(g, "OnMouseDoubleClick", Mouse(100, 30, clicks:=2))
        Paint(g)
        x = CInt(g.SelectedItem.Position * 290 + 5)
        Down(g, x, 5)
        changes = 0
        ' A double-click on an existing inner marker removes it, raises one change and clears the
        ' selection.
        Fire(g, "OnMouseDoubleClick", Mouse(x, 5, clicks:=2))
        Assert.Equal(2, g.Gradient.Count)
        Assert.Equal(1, changes)
        Assert.Null(g.SelectedItem)
    End Sub

    <Fact>
    Sub ExternPaintMarkersAreHitWhereTheHostDrewThem()
        Dim g As New GradientPicker With {.Size = New Size(300, 60), .ExternPaint = True}
        Using bmp As New Bitmap(300, 60), gr = Graphics.FromImage(bmp)
            ' In ExternPaint mode the host draws the markers into the rectangle it passes, and hit
            ' testing then uses that rectangle. So (190-100)/180 gives 0.5, and (136-100)/180
            ' gives 0.2.
            g.GradientPicker_ExternPaint(New Rectangle(100, 10, 180, 40), gr)
        End Using
        Down(g, 102, 15)
        Assert.Same(g.Gradient(0), g.SelectedItem)
        Fire(g, "OnMouseDoubleClick", Mouse(190, 40, clicks:=2))
        Assert.Equal(0.5F, g.SelectedItem.Position, 2)
        Move(g, 100 + 36, 15)
        Assert.Equal(0.2F, g.SelectedItem.Position, 2)
    End Sub
End Class

Public Class GroupedListBoxTests
    Private Shared Function ListBox(rows As Integer) As GroupedListBox
        Dim l As New GroupedListBox With {.Size = New Size(200, 200)}
        ' Index 0 is a group header, so the items are numbered from 1 in the logs.
        l.Items.Add(New TGroupedListBoxItem With {.Text = "Group", .IsGroupHeader = True})
        For i = 1 To rows
            l.Items.Add(New TGroupedListBoxItem With {.Text = "Item " & i, .SubText = "sub"})
        Next
        l.UpdateItems()
        Return l
    End Function

    Private Shared Function RowHeight(l As GroupedListBox) As Integer
        ' Each row holds the main text, the sub text and 15 pixels of padding.
        Return l.Font.Height + l.SubTextFont.Height + 15
    End Function

    ''' <summary>
    ''' Records each item click and item-button click as "item N" or "button N".
    ''' </summary>
    Private Shared Function ClickLog(l As GroupedListBox) As List(Of String)
        Dim log As New List(Of String)
        AddHandler l.OnItemClicked, Sub(s, i) log.Add("item " & i)
        AddHandler l.OnItemButtonClicked, Sub(s, i) log.Add("button " & i)
        Return log
    End Function

    <Fact>
    Sub ClicksReportItemsButtonsAndSelection()
        Dim l = ListBox(2)
        Dim h = RowHeight(l)
        Dim log = ClickLog(l)
        AddHandler l.OnSelectedIndexChanged, Sub(s, e) log.Add("selected " & l.SelectedIndex)
        Paint(l)
        ' The first point is on the header row and raises nothing. The second is item 1. The
        ' third, 20 pixels from the right edge, hits item 1's button.
        For Each pt In {New Point(20, h \ 2), New Point(20, h + h \ 2), New Point(200 - 20, h + h \ 2)}
            Move(l, pt.X, pt.Y, MouseButtons.None)
            Click(l, pt.X, pt.Y)
        Next
        l.Selectable = True
        Move(l, 20, 2 * h + h \ 2, MouseButtons.None)
        Click(l, 20, 2 * h + h \ 2)
        ' With Selectable on, the first click selects row 2. The repeated click reports the item
        ' again but raises no selection change, because the index did not change.
        Click(l, 20, 2 * h + h \ 2)
        Assert.Equal({"item 1", "button 1", "item 2", "selected 2", "item 2"}, log)
    End Sub

    <Fact>
    Sub WithoutItemButtonsTheButtonsPlaceIsTheRow()
        Dim l = ListBox(1)
        Dim h = RowHeight(l)
        Dim log = ClickLog(l)
        Move(l, 200 - 20, h + h \ 2, MouseButtons.None)
        Dim withButton = Paint(l)
        l.ShowItemButtons = False
        Move(l, 200 - 20, h + h \ 2, MouseButtons.None)
        Assert.False(SamePixels(withButton, Paint(l)))
        ' With the buttons hidden, a click where a button would be reports the row itself.
        Click(l, 200 - 20, h + h \ 2)
        Assert.Equal({"item 1"}, log)
    End Sub

    <Fact>
    Sub ReleaseAfterTheHostRemovesTheLastRowRaisesNothing()
        Dim l = ListBox(2)
        Dim h = RowHeight(l)
        Dim log = ClickLog(l)
        AddHandler l.OnItemButtonClicked, Sub(s, i) l.Items.Remove(l.Items(i))
        Move(l, 200 - 20, 2 * h + h \ 2, MouseButtons.None)
        Click(l, 200 - 20, 2 * h + h \ 2)
        ' The button handler removes the last row. The second click at the same spot then finds no
        ' row and raises nothing.
        Click(l, 200 - 20, 2 * h + h \ 2)
        Assert.Equal({"button 2"}, log)
    End Sub

    <Fact>
    Sub RowsScrollWhenTheyOverflow()
        Dim l = ListBox(10)
        Dim form = ShownIn(l)
        Dim h = RowHeight(l)
        Dim clicked As New List(Of Integer)
        AddHandler l.OnItemClicked, Sub(s, i) clicked.Add(i)
        For n = 1 To 50
            ' Fifty downward notches are more than enough to reach the bottom, where the last
            ' item, item 10, fills the lowest row.
            Fire(l, "OnMouseWheel", Mouse(10, 10, MouseButtons.None, delta:=-120))
        Next
        Move(l, 20, 200 - h \ 2, MouseButtons.None)
        Click(l, 20, 200 - h \ 2)
        form.Close()
        Assert.Equal({10}, clicked)
    End Sub
End Class

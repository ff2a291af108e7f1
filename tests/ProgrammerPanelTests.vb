Imports GarnoTo.Syncronorm.Controls

''' <summary>
''' A panel as a host derives it, recording the hooks the base control calls.
''' </summary>
Public Class ProbePanel
    Inherits ProgrammerBaseControl
    ''' <summary>
    ''' Each hook appends one line, and the tests compare the whole log, so any extra hook call
    ''' breaks them.
    ''' </summary>
    Public Log As New List(Of String)
    Protected Overrides Sub OnButtonClick(sender As Object, e As EventArgs)
        Log.Add("button " & CType(sender, TProgrammerFaderButton).Text)
    End Sub
    Protected Overrides Sub OnParameterIDClick(sender As Object, SelectedID As Integer)
        Log.Add("id " & SelectedID)
    End Sub
    Protected Overrides Sub OnIndicatorClick(sender As Object, e As EventArgs)
        Log.Add("indicator")
    End Sub
    Protected Overrides Sub OnButtonEffect_Click(sender As Object, e As EventArgs)
        Log.Add("fx")
    End Sub
End Class

Public Class ProgrammerBaseControlTests
    ''' <summary>
    ''' Drops the panel's own buttons and adds enabled ones with the given captions; UpdateButtons
    ''' has to run after the change so the buttons get their ClientRect and any overflow moves to
    ''' the More menu.
    ''' </summary>
    Private Shared Function Panel(width As Integer, ParamArray names As String()) As ProbePanel
        Dim p As New ProbePanel With {.Size = New Size(width, 100)}
        p.Buttons.Clear()
        For Each n In names
            p.Buttons.Add(New TProgrammerFaderButton(n) With {.Enabled = True})
        Next
        p.UpdateButtons()
        Return p
    End Function

    ''' <summary>
    ''' MoreButton is a private field of the base class, and reflection only finds it when asked on
    ''' the ProgrammerBaseControl type, not on the derived one.
    ''' </summary>
    Private Shared Function MoreButton(p As ProgrammerBaseControl) As TProgrammerFaderButton
        Return CType(GetType(ProgrammerBaseControl).GetField("MoreButton", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(p), TProgrammerFaderButton)
    End Function

    ''' <summary>
    ''' A move with no button held comes first, as with a real pointer, and then the press and
    ''' release happen at that same point.
    ''' </summary>
    Friend Shared Sub ClickAt(p As Control, pt As Point)
        Move(p, pt.X, pt.Y, MouseButtons.None)
        Down(p, pt.X, pt.Y)
        Up(p, pt.X, pt.Y)
    End Sub

    <Fact>
    Sub FooterButtonsAreLaidOutCheckedAndClicked()
        ' The panel is 100 high, so a top at 70 or lower puts the buttons in the footer, and Alpha
        ' must end before Beta starts.
        Dim p = Panel(400, "Alpha", "Beta")
        Dim a = p.Buttons(0).ClientRect, b = p.Buttons(1).ClientRect
        Assert.True(a.Top >= 70 AndAlso a.Right < b.Left AndAlso b.Width > 0, $"{a} {b}")
        ' Points 3 pixels inside a button's ClientRect land on that button.
        ClickAt(p, New Point(b.X + 3, b.Y + 3))
        Assert.True(p.Buttons(1).Checked)
        Assert.Equal({"button Beta"}, p.Log)
        ' While AutoCheckButtons is on, checking one button clears the others.
        ClickAt(p, New Point(a.X + 3, a.Y + 3))
        Assert.False(p.Buttons(1).Checked)

        ' With AutoCheckButtons off, a click leaves Checked alone; Paint then runs the drawing
        ' code in this state.
        p.AutoCheckButtons = False
        ClickAt(p, New Point(b.X + 3, b.Y + 3))
        Assert.False(p.Buttons(1).Checked)
        Paint(p)
    End Sub

    <Fact>
    Sub ButtonsThatDoNotFitGoIntoTheMoreMenu()
        ' 150 pixels cannot hold four buttons and the More button, so the last ones go into
        ' MoreContextMenu, read by reflection, while the first stays in the footer.
        Dim p = Panel(150, "First", "Second", "Third", "Fourth")
        Dim menu = CType(GetType(ProgrammerBaseControl).GetField("MoreContextMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(p), ContextMenuStrip)
        Dim hidden = menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToList()
        Assert.Contains("Fourth", hidden)
        Assert.DoesNotContain("First", hidden)
        Dim more = MoreButton(p)
        Assert.True(more.ClientRect.Right < p.Width)
        ' A menu entry acts as a click on its button: Fourth is checked and the hook gets the
        ' button itself as sender, which the probe casts to read its text.
        menu.Items(menu.Items.Count - 1).PerformClick()
        Assert.True(p.Buttons(3).Checked)
        Assert.Equal({"button Fourth"}, p.Log)
        Paint(p)
    End Sub

    <Fact>
    Sub DisablingKeepsTheButtonsAndHiddenButtonsTakeNoClicks()
        Dim p = Panel(400, "First", "Second", "Third", "Fourth")
        ' Disabling the panel for one paint must not rewrite each button's own Enabled.
        p.Enabled = False
        Paint(p)
        p.Enabled = True
        Assert.True(p.Buttons.All(Function(b) b.Enabled))
        ' Fourth's rectangle comes from the wide layout; shrinking the panel to 10 pixels short of
        ' its right edge pushes Fourth out, e.g. a button ending at 390 gives a width of 380 and a
        ' click at 377, still on the panel where Fourth used to be and off the More button.
        Dim stale = p.Buttons(3).ClientRect
        p.Width = stale.Right - 10
        Dim more = MoreButton(p)
        Dim pt As New Point(stale.Right - 13, stale.Y + 3)
        Assert.False(more.ClientRect.Contains(pt))
        ' The hidden button must not take the click, so nothing reaches the hooks.
        ClickAt(p, pt)
        Assert.Empty(p.Log)
    End Sub

    <Fact>
    Sub ParameterIdsFillTheSelectorAndReportClicks()
        Dim p = Panel(450)
        ' Control.Visible reads false while the parent form is not shown, so the panel is hosted
        ' on a shown form before the selector's visibility is checked.
        Dim form = ShownIn(p)
        Dim selector = Child(Of SNButtonGroup)(p, "bgParID")
        p.Count_ParameterID = 4
        ' A count of n lists All and then 1 to n.
        Assert.Equal({"All", "1", "2", "3", "4"}, selector.Items.Select(Function(i) i.Text))
        Assert.True(selector.Visible)
        Assert.Equal(4, p.Count_ParameterID)
        ' With five equal segments, 2/5 of the width plus 2 lies just inside the third one,
        ' labelled 2; at a width of 250 that is x 102 within 100 to 149, and the hook receives 2.
        Click(selector, selector.Width * 2 \ 5 + 2, 5)
        Assert.Equal({"id 2"}, p.Log)

        ' A single ID leaves nothing to choose, so the selector hides.
        p.Count_ParameterID = 1
        Assert.False(selector.Visible)
        ' NoParameterID_Zerro drops the All entry, so ID n sits at index n - 1, and
        ' SelectedParameterID 2 selects index 1.
        p.NoParameterID_Zerro = True
        p.Count_ParameterID = 3
        Assert.Equal({"1", "2", "3"}, selector.Items.Select(Function(i) i.Text))
        Assert.True(selector.Visible)
        ' Close to the right edge lies the last entry, ID 3.
        Click(selector, selector.Width - 2, 5)
        Assert.Equal("id 3", p.Log.Last())
        p.SelectedParameterID = 2
        Assert.Equal(1, selector.SelectedIndex)

        ' A release near the panel's top-left corner reaches the indicator hook, and a click on
        ' btnFX reaches the effect hook.
        Up(p, 8, 8)
        Assert.Equal("indicator", p.Log.Last())
        Fire(Child(Of Button)(p, "btnFX"), "OnClick", EventArgs.Empty)
        Assert.Equal("fx", p.Log.Last())
        form.Close()
    End Sub

    <Fact>
    Sub SelectorRepaintsWhenTheIdCountChanges()
        Dim p = Panel(450)
        Dim selector = Child(Of SNButtonGroup)(p, "bgParID")
        p.Count_ParameterID = 4
        ' Raising the count from 4 to 6 has to repaint the selector as well as change its items.
        Assert.True(RepaintsAfter(p, selector, Sub() p.Count_ParameterID = 6))
    End Sub
End Class

Public Class SNButtonGroupTests
    <Fact>
    Sub ClickSelectsOrTogglesAndCodeRaisesNothing()
        ' 90 pixels over three items gives each 30, so x 10 is A, x 45 is B and x 80 is C.
        Dim g As New SNButtonGroup With {.Size = New Size(90, 20)}
        g.Items.Add(New ButtonGroupItem("A"))
        g.Items.Add(New ButtonGroupItem("B"))
        g.Items.Add(New ButtonGroupItem("C"))
        Dim raised = 0
        AddHandler g.OnChangeSelectedIndex, Sub(s, e) raised += 1
        ' Setting SelectedIndex from code raises no event; only clicks count.
        g.SelectedIndex = 0
        Assert.Equal(0, raised)
        Dim before = Paint(g).GetPixel(45, 3)
        Click(g, 45, 10)
        Assert.Equal(1, g.SelectedIndex)
        Assert.Equal(1, raised)
        ' The sampled pixel lies in B's area, and its colour changes once B is selected.
        Assert.NotEqual(before, Paint(g).GetPixel(45, 3))

        ' In MultiSelect a click toggles its item: A is selected and then cleared, C stays
        ' selected, SelectedIndex keeps 1, and each of the three clicks raises once more, 4 in
        ' all.
        g.MultiSelect = True
        Click(g, 80, 10)
        Click(g, 10, 10)
        Click(g, 10, 10)
        Assert.True(g.Items(2).Selected)
        Assert.False(g.Items(0).Selected)
        Assert.Equal(1, g.SelectedIndex)
        Assert.Equal(4, raised)
    End Sub
End Class

Public Class ProgrammerColorPickerControlTests
    <Fact>
    Sub FadersPopupAndSetColorStayInStep()
        Dim c As New ProgrammerColorPickerControl
        Dim raised = 0
        AddHandler c.OnChangeSelectedColor, Sub(s, e) raised += 1
        Dim red = Child(Of ProgressFader)(c, "RedFader")
        ' Dragging the red fader from the middle to its right edge sets red to 255 while green and
        ' blue stay 0.
        Down(red, red.Width \ 2, 5)
        Move(red, red.Width, 5)
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), c.SelectedColor.ToArgb())
        Assert.True(raised >= 1)

        Dim popup = Child(Of PopupColorPicker)(c, "PopupColorPicker1")
        ' The colour diagram is a private field of PopupColorPicker, read by reflection and given
        ' a fixed size so the pointer position used below means the same colour on every run.
        Dim chart = CType(GetType(PopupColorPicker).GetField("_Diagram", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(popup), Control)
        chart.Size = New Size(300, 200)
        raised = 0
        ' Moving over the diagram with no button held still picks a colour and raises one change;
        ' the green fader then shows the new green as a fraction of 255.
        Move(chart, 20 + 93, 100, MouseButtons.None)
        Assert.Equal(1, raised)
        Assert.Equal(c.SelectedColor.G / 255.0F, Child(Of ProgressFader)(c, "GreenFader").Value, 3)
        Assert.True(c.SelectedColor.G > c.SelectedColor.R)

        ' SetColor from code raises nothing, so the count stays 1; the faders take each channel
        ' over 255, 204 / 255 = 0.8 for blue, and the popup gets the same colour.
        c.SetColor(Color.FromArgb(51, 102, 204))
        Assert.Equal(1, raised)
        Assert.Equal(0.8F, Child(Of ProgressFader)(c, "BlueFader").Value, 3)
        Assert.Equal(Color.FromArgb(51, 102, 204), popup.SelectedColor)
    End Sub
End Class

Public Class ProgrammerFaderControlTests
    <Fact>
    Sub FaderDragAndReleaseAreReported()
        Dim c As New ProgrammerFaderControl
        Dim log As New List(Of String)
        AddHandler c.OnFaderChange, Sub(s, e) log.Add("change")
        AddHandler c.OnFaderChanged, Sub(s, e) log.Add("changed")
        Dim fader = Child(Of ProgressFader)(c, "ProgressFader1")
        ' Dragging from 0 to a quarter of the width gives 0.25; OnFaderChange fires while dragging
        ' and OnFaderChanged after the release, so they come first and last in the log.
        Down(fader, 0, 5)
        Move(fader, fader.Width \ 4, 5)
        Up(fader, fader.Width \ 4, 5)
        Assert.Equal(0.25F, c.Value, 2)
        Assert.Equal("change", log.First())
        Assert.Equal("changed", log.Last())
        ' Setting Value from code passes it straight to the fader.
        c.Value = 0.7F
        Assert.Equal(0.7F, fader.Value)
    End Sub
End Class

Public Class ProbePanTilt
    Inherits ProgrammerPanTiltControl
    ''' <summary>
    ''' The pointer hooks log positions to one decimal, so the test can check how the picker scales
    ''' them.
    ''' </summary>
    Public Log As New List(Of String)
    Protected Overrides Sub PanTiltDown(button As MouseButtons, x As Single, y As Single)
        Log.Add($"down {x:0.0} {y:0.0}")
    End Sub
    Protected Overrides Sub PanTiltMove(button As MouseButtons, x As Single, y As Single)
        Log.Add($"move {x:0.0} {y:0.0}")
    End Sub
    Protected Overrides Sub PanTiltUp(button As MouseButtons, x As Single, y As Single)
        Log.Add($"up {x:0.0} {y:0.0}")
    End Sub
    Protected Overrides Sub OnButtonClick(sender As Object, e As EventArgs)
        Log.Add("button " & CType(sender, TProgrammerFaderButton).Text)
    End Sub
End Class

Public Class ProgrammerPanTiltControlTests
    <Fact>
    Sub FooterButtonsPickerLayoutAndPointerInput()
        Dim c As New ProbePanTilt
        ' A new pan-tilt control starts with these three footer buttons.
        Assert.Equal({"Center", "Pan Lock", "Tilt Lock"}, c.Buttons.Select(Function(b) b.Text))
        c.Size = New Size(320, 260)
        Dim picker = c.GetPanTiltPicker()
        Assert.Equal(c.ContentRectangle, picker.Bounds)
        picker.FineFactor = 1
        ' With FineFactor 1, positions reach the hooks scaled so the first pixel is 0 and the last
        ' is 1: x 0 gives 0.0, (Width - 1) \ 2 gives 0.5, and the far corner gives 1.0 on both
        ' axes.
        Down(picker, 0, 0)
        Move(picker, (picker.Width - 1) \ 2, 0)
        Up(picker, picker.Width - 1, picker.Height - 1)
        Assert.Equal({"down 0.0 0.0", "move 0.5 0.0", "up 1.0 1.0"}, c.Log)
    End Sub

    <Fact>
    Sub EnabledCenterButtonReachesOnButtonClick()
        Dim c As New ProbePanTilt With {.Size = New Size(320, 260)}
        ' Every button is enabled and the layout is rebuilt before the click, so the press lands
        ' on Center and reaches its hook.
        For Each b In c.Buttons
            b.Enabled = True
        Next
        c.UpdateButtons()
        Dim r = c.Buttons(0).ClientRect
        ProgrammerBaseControlTests.ClickAt(c, New Point(r.X + 3, r.Y + 3))
        Assert.Equal({"button Center"}, c.Log)
    End Sub
End Class

Imports Globals

Public Class InputLabelTests
    <Fact>
    Sub DragsStepTheValueWithinItsRange()
        ' No MaxValue is set, so the 100 the value stops at below is the label's own upper bound;
        ' Increment is the step for a left-button drag and IncrementLarge the step for a
        ' right-button drag.
        Dim l As New InputLabel With {.Size = New Size(80, 40), .Value = 50, .Increment = 1, .IncrementLarge = 10}
        Dim changing = 0, changed = 0
        AddHandler l.AfterChangeValue, Sub(s) changing += 1
        AddHandler l.AfterValueWasChanged, Sub(s) changed += 1
        ' With the left button held, each of the two upward moves of 5 pixels adds one Increment:
        ' 50 to 51, then to 52.
        Down(l, 10, 30)
        Move(l, 10, 25)
        Move(l, 10, 20)
        Assert.Equal(52.0, l.Value)
        Up(l, 10, 20)
        ' With the right button held, a single 5-pixel move adds IncrementLarge, taking 52 to 62.
        Down(l, 10, 30, MouseButtons.Right)
        Move(l, 10, 25, MouseButtons.Right)
        Assert.Equal(62.0, l.Value)
        ' These thirteen further upward moves would add far more than the 38 left, yet the value
        ' has to stop at 100.
        For y = 20 To -40 Step -5
            Move(l, 10, y, MouseButtons.Right)
        Next
        Assert.Equal(100.0, l.Value)
        Up(l, 10, 0, MouseButtons.Right)
        ' AfterValueWasChanged fires once per release, one for each of the two drags, while
        ' AfterChangeValue fires during dragging and counts at least the four moves that changed
        ' the value.
        Assert.Equal(2, changed)
        Assert.True(changing >= 4)
    End Sub

    <Fact>
    Sub DoubleClickEditsAndEnterCommitsLessTheOffset()
        ' The edit box shows Value plus ValueOffset and a committed entry is stored less the
        ' offset: 10 shows as 12, and typing 30 stores 28.
        Dim l As New InputLabel With {.Size = New Size(80, 40), .Value = 10, .ValueOffset = 2}
        Dim changed = 0
        AddHandler l.AfterValueWasChanged, Sub(s) changed += 1
        Dim box = Child(Of TextBox)(l, "TextBox1")
        Fire(l, "OnMouseDoubleClick", Mouse(5, 5, clicks:=2))
        Assert.True(box.Visible)
        Assert.Equal("12", box.Text)
        ' Text that is not a number is ignored on Enter, and Escape throws away a typed number;
        ' neither case raises AfterValueWasChanged.
        box.Text = "abc"
        Fire(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(10.0, l.Value)
        box.Text = "30"
        Fire(box, "OnKeyDown", New KeyEventArgs(Keys.Escape))
        Assert.Equal(10.0, l.Value)
        Assert.Equal(0, changed)
        Fire(l, "OnMouseDoubleClick", Mouse(5, 5, clicks:=2))
        box.Text = "30"
        Fire(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(28.0, l.Value)
        Assert.Equal(1, changed)
        Assert.False(box.Visible)

        ' Focus only moves on a shown form whose messages are pumped, so this part hosts the label
        ' and waits for the box to gain and then lose focus; losing focus after Escape must not
        ' commit the typed 40.
        Dim form = ShownIn(l)
        Fire(l, "OnMouseDoubleClick", Mouse(5, 5, clicks:=2))
        PumpUntil(Function() box.Focused)
        box.Text = "40"
        Fire(box, "OnKeyDown", New KeyEventArgs(Keys.Escape))
        PumpUntil(Function() Not box.Focused)
        form.Close()
        Assert.Equal(28.0, l.Value)
    End Sub

    <Fact>
    Sub MeasuredValuePaintsConvertedInTheDefaultUnit()
        ' CurrentSystem is shared by every control, so the Finally puts it back to Metric for the
        ' other tests.
        Measurement.CurrentSystem = MeasureSystem.Imperial
        Try
            ' 254 cm painted in the Imperial default unit must look exactly like the hand-written
            ' text 100 ", since 254 / 2.54 is 100; the second comparison shows the paint converts
            ' rather than drawing the raw number.
            Dim measured As New InputLabel With {.Size = New Size(120, 40), .MaxValue = 1000, .Value = 254, .UseMeasurement = True}
            Dim written As New InputLabel With {.Size = New Size(120, 40), .UserDrawText = True, .UserText = "100 """}
            Assert.True(SamePixels(Paint(written), Paint(measured)))
            written.UserText = "254 """
            Assert.False(SamePixels(Paint(written), Paint(measured)))
        Finally
            Measurement.CurrentSystem = MeasureSystem.Metric
        End Try
    End Sub
End Class

Public Class MeasureTextboxTests
    <Fact>
    Sub ShowsCommonValueWritesBackAndFollowsTheUnit()
        ' Fixture levels are held in centimetres; two objects with the same 250 show it with the
        ' cm unit.
        Dim a As New Fixture(250), b As New Fixture(250)
        Dim box As New MeasureTextbox With {.DisplayProperty = "Level", .Objects = {a, b}}
        Assert.Equal("250 cm", box.Text)
        ' Typed text is parsed with its own unit and written to every object, so 3 m becomes 300
        ' cm on both.
        box.Text = "3 m"
        Assert.Equal(300.0F, a.Level)
        Assert.Equal(300.0F, b.Level)
        ' Once the objects disagree, Refresh leaves the box empty rather than picking one of them.
        b.Level = 100
        box.Refresh()
        Assert.Equal("", box.Text)
        b.Level = 300

        Assert.Equal({"mm", "cm", "m"}, box.ContextMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
        ' Item 2 is m: it changes only the shown unit, and the stored 300 survives the round trip
        ' to three decimals.
        box.ContextMenu.MenuItems(2).PerformClick()
        Assert.Equal("3 m", box.Text)
        Assert.Equal(300.0F, a.Level, 3)

        ' In Imperial the menu offers inches and feet, and 300 cm is shown in inches, 300 / 2.54 =
        ' 118.11...
        Measurement.CurrentSystem = MeasureSystem.Imperial
        Try
            Assert.Equal({"""", "ft"}, box.ContextMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
            Assert.StartsWith("118.11", box.Text)
            Assert.EndsWith(" """, box.Text)
        Finally
            Measurement.CurrentSystem = MeasureSystem.Metric
        End Try
    End Sub

    <Fact>
    Sub ShowingTheValuesWritesNothingBack()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Under a German culture the decimal separator is a comma, and 12.3456 shows as 12,345
        ' rather than 12,346, so the text is cut to three decimals; showing it must leave the
        ' stored level untouched.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim a As New Fixture(12.3456F)
            Dim box As New MeasureTextbox With {.DisplayProperty = "Level", .Objects = {a}}
            Assert.Equal("12,345 cm", box.Text)
            Assert.Equal(12.3456F, a.Level)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' 110 objects at 5 and 10 at 7: a large majority still is not a common value, so the text
        ' stays empty.
        Dim many = Enumerable.Range(0, 120).Select(Function(i) New Fixture(If(i < 110, 5, 7))).ToArray()
        Assert.Equal("", New MeasureTextbox With {.DisplayProperty = "Level", .Objects = many}.Text)
    End Sub
End Class

Public Class PopupColorPickerEditorTests
    <Fact>
    Sub ChannelInputsAndSelectedColorStayInStep()
        Dim ed As New PopupColorPickerEditor
        Dim changes = 0
        AddHandler ed.OnChangeColor, Sub(s, e) changes += 1
        ' Setting SelectedColor from code fills the channel inputs without raising OnChangeColor.
        ed.SelectedColor = Color.FromArgb(10, 20, 30)
        Dim red = Child(Of InputLabel)(ed, "edRed")
        Assert.Equal(10.0, red.Value)
        Assert.Equal(30.0, Child(Of InputLabel)(ed, "edBlue").Value)
        Assert.Equal(0, changes)

        ' Committing 200 through the red input's edit box rebuilds the colour from all channels,
        ' keeping green and blue at 20 and 30, and this path does raise OnChangeColor.
        red.Size = New Size(60, 30)
        Fire(red, "OnMouseDoubleClick", Mouse(5, 5, clicks:=2))
        Dim box = Child(Of TextBox)(red, "TextBox1")
        box.Text = "200"
        Fire(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(Color.FromArgb(200, 20, 30), ed.SelectedColor)
        Assert.True(changes >= 1)
    End Sub
End Class

Public Class MeasurementRuleTests
    ''' <summary>
    ''' Centimetres are the system unit; each row gives a length in the unit and the same length in
    ''' cm, e.g. 2.54 cm is 25.4 mm, 254 cm is 100 inches and 30.48 cm is 1 ft, checked both ways to
    ''' three decimals.
    ''' </summary>
    <Theory>
    <InlineData("mm", 25.4F, 2.54F)>
    <InlineData("cm", 254.0F, 254.0F)>
    <InlineData("m", 2.54F, 254.0F)>
    <InlineData("""", 100.0F, 254.0F)>
    <InlineData("ft", 1.0F, 30.48F)>
    Sub EachUnitConvertsBothWays(unit As String, shown As Single, centimetres As Single)
        Assert.Equal(shown, Measurement.SystemValue_To_UserOutput(centimetres, unit), 3)
        Assert.Equal(centimetres, Measurement.UserInput_To_SystemValue(shown.ToString(), unit), 3)
    End Sub

    ''' <summary>
    ''' A unit written in the text wins over the unit argument, so 12 cm read as m is still 12; bare
    ''' numbers take the argument's unit, surrounding spaces are dropped, % and deg pass through
    ''' unchanged, and text with no number reads as 0.
    ''' </summary>
    <Theory>
    <InlineData("12 cm", "m", 12.0F)>
    <InlineData("12.5", "cm", 12.5F)>
    <InlineData("10""", "cm", 25.4F)>
    <InlineData("  7 ft ", "cm", 213.36F)>
    <InlineData("40 %", "%", 40.0F)>
    <InlineData("90", "deg", 90.0F)>
    <InlineData("abc", "cm", 0.0F)>
    Sub TextFormsReadBackIntoCentimetres(text As String, unit As String, centimetres As Single)
        Assert.Equal(centimetres, Measurement.UserInput_To_SystemValue(text, unit), 3)
    End Sub

    <Fact>
    Sub NumbersFollowTheCurrentCulture()
        ' Input is parsed with the current culture, so under de-DE the comma in 12,5 is the
        ' decimal separator, and the written cm again overrides m.
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal(12.5F, Measurement.UserInput_To_SystemValue("12,5 cm", "m"), 3)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

    <Fact>
    Sub ChangingTheSystemRaisesTheSettingEvent()
        ' Starting from Metric, the repeated Imperial raises nothing, so only the two real changes
        ' count; the handler is removed because the event is shared and would outlive the test.
        Dim raised = 0
        Dim h As GlobalSettings.setting_Globals.OnChangeMeasurementEventHandler = Sub() raised += 1
        AddHandler GlobalSettings.setting_Globals.OnChangeMeasurement, h
        Try
            Measurement.CurrentSystem = MeasureSystem.Imperial
            Measurement.CurrentSystem = MeasureSystem.Imperial
            Measurement.CurrentSystem = MeasureSystem.Metric
        Finally
            RemoveHandler GlobalSettings.setting_Globals.OnChangeMeasurement, h
        End Try
        Assert.Equal(2, raised)
    End Sub
End Class

''' <summary>
''' Checks two value controls by driving their protected mouse handlers and reading Value, the
''' raised events and painted pixels. For HorizontalFader, the knob is drawn at the position Value
''' gives and changes colour on hover. A left drag moves the value, a wheel notch or a right drag
''' nudges it, and every result is clamped to 0 to 1. For RotatingValueController, each wheel notch
''' steps the value by 0.02, raises ChangeValue and then an up or down event, and stops at 1.
''' </summary>
Public Class HorizontalFaderTests
    <Fact>
    Sub KnobIsPaintedWhereValuePutsIt()
        Dim f As New HorizontalFader With {.Size = New Size(124, 31), .Value = 0.5F}
        Dim knob As Func(Of Bitmap, Integer, Boolean) = Function(b, x) b.GetPixel(x, 15).ToArgb() = SystemColors.Highlight.ToArgb()
        Dim bmp = Paint(f)
        ' On the 124-pixel fader, Value 0.5 puts the knob at x 62, the midpoint, and Value 0 puts
        ' it at x 10.
        Assert.True(knob(bmp, 62))
        Assert.False(knob(bmp, 10))
        f.Value = 0
        bmp = Paint(f)
        Assert.True(knob(bmp, 10))
        Assert.False(knob(bmp, 62))
        Fire(f, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal(SystemColors.HighlightText.ToArgb(), Paint(f).GetPixel(10, 15).ToArgb())
    End Sub

    <Fact>
    Sub DragsAndWheelChangeTheValueWithinRange()
        Dim f As New HorizontalFader With {.Size = New Size(124, 31)}
        Dim reported As New List(Of Single)
        AddHandler f.OnChangeValue, Sub(s, v) reported.Add(v)
        Down(f, 10, 15)
        Move(f, 60, 15)
        ' A left drag from x 10 to x 60 gives 0.5, so 50 pixels cover half the range. The move to
        ' x 300 shows the value clamps at 1.
        Assert.Equal(0.5F, f.Value, 3)
        Move(f, 300, 15)
        Assert.Equal(1.0F, f.Value)
        Up(f, 300, 15)
        ' The press at x 10 reports nothing, and the release reports the final value again.
        Assert.Equal({0.5F, 1.0F, 1.0F}, reported)

        f.Value = 0.5F
        Fire(f, "OnMouseWheel", Mouse(0, 0, MouseButtons.None, delta:=120))
        ' One wheel notch of 120 adds 0.01. A right drag of 4 pixels also adds 0.01, a much finer
        ' step than the left drag.
        Assert.Equal(0.51F, f.Value, 3)
        Down(f, 10, 15, MouseButtons.Right)
        Move(f, 14, 15, MouseButtons.Right)
        Assert.Equal(0.52F, f.Value, 3)
        Move(f, -1000, 15, MouseButtons.Right)
        Assert.Equal(0.0F, f.Value)
    End Sub
End Class

Public Class RotatingValueControllerTests
    <Fact>
    Sub WheelNotchesStepTheValueAndReportTheDirection()
        Dim r As New RotatingValueController With {.Value = 0.5F}
        Dim log As New List(Of String)
        AddHandler r.ChangeValue, Sub(s, e) log.Add("change")
        AddHandler r.ChangeValueUp, Sub(s, e) log.Add("up")
        AddHandler r.ChangeValueDown, Sub(s, e) log.Add("down")
        Fire(r, "OnMouseWheel", Mouse(0, 0, MouseButtons.None, delta:=120))
        Assert.Equal(0.52F, r.Value, 4)
        Fire(r, "OnMouseWheel", Mouse(0, 0, MouseButtons.None, delta:=-120))
        Fire(r, "OnMouseWheel", Mouse(0, 0, MouseButtons.None, delta:=-120))
        Assert.Equal(0.48F, r.Value, 4)
        Assert.Equal({"change", "up", "change", "down", "change", "down"}, log)
        r.Value = 0.99F
        Fire(r, "OnMouseWheel", Mouse(0, 0, MouseButtons.None, delta:=120))
        Assert.Equal(1.0F, r.Value)
    End Sub
End Class

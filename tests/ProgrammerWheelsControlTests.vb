Imports Globals

Public Class ProbeWheels
    Inherits ProgrammerWheelsControl
    ''' <summary>
    ''' Both hooks log what the base control passes them, with fader values to two decimals.
    ''' </summary>
    Public Log As New List(Of String)
    Protected Overrides Sub OnImageSelectionChanged(SelectedIndex As Integer)
        Log.Add("image " & SelectedIndex)
    End Sub
    Protected Overrides Sub OnFaderChanged(newValue As Single)
        Log.Add($"fader {newValue:0.00}")
    End Sub
End Class

Public Class ProgrammerWheelsControlTests
    <Fact>
    Sub ImagesAndFaderReachTheHooks()
        Dim w As New ProbeWheels
        Dim strip = Child(Of ImageSelector)(w, "ImageSelector1")
        Dim red As New Bitmap(8, 8), blue As New Bitmap(8, 8)
        Using g = Graphics.FromImage(red) : g.Clear(Color.Red) : End Using
        Using g = Graphics.FromImage(blue) : g.Clear(Color.Blue) : End Using
        w.SetImageList(New List(Of Image) From {red, blue})
        ' The sampled x lies past the first tile, in the middle of the second, which has to show
        ' the blue image.
        Dim tile = strip.Height - 9
        Dim bmp = Paint(strip)
        Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(2 + tile + 2 + tile \ 2, 20).ToArgb())

        ' A move and a release over the second tile, with no press, select it, and the hook
        ' receives index 1.
        Move(strip, 2 + tile + 5, 20, MouseButtons.None)
        Up(strip, 2 + tile + 5, 20)
        Assert.Equal({"image 1"}, w.Log)

        ' Selecting from code updates the strip but does not call the hook, so the log still holds
        ' one entry.
        w.SetSelectedImage(0)
        Assert.Equal(0, strip.SelectedIndex)
        Assert.Single(w.Log)

        Dim fader = Child(Of ProgressFader)(w, "ProgressFader1")
        Down(fader, fader.Width \ 2, 5)
        Move(fader, fader.Width \ 2, 5)
        Assert.Equal("fader 0.50", w.Log.Last())
        ' SetFader pushes the value straight to the fader.
        w.SetFader(0.2F)
        Assert.Equal(0.2F, fader.Value)
    End Sub

    <Fact>
    Sub StripRepaintsAfterSetSelectedImage()
        Dim w As New ProbeWheels
        Dim strip = Child(Of ImageSelector)(w, "ImageSelector1")
        w.SetImageList(New List(Of Image) From {New Bitmap(8, 8), New Bitmap(8, 8)})
        ' SetSelectedImage has to repaint the strip as well as change its selection.
        Assert.True(RepaintsAfter(w, strip, Sub() w.SetSelectedImage(0)))
    End Sub
End Class

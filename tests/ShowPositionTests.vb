Imports Globals

Public Class ShowPositionTests
    <Fact>
    Sub PaintShowsTheLevelBarsAndTheTimecodeDigits()
        Dim sp As New ShowPosition
        ' 3725.5 seconds is 1 h 2 min 5.5 s; with levels 0.5 and 1.0 the bar at x 160 is lit low
        ' but not high, the bar at x 172 is lit at both heights, and the timecode digits light
        ' more than 40 of the first 150 columns.
        sp.SetPositionInfo(New TTimeCode(3725.5, TimeCodeResolution.FPS24), 0.5F, 1.0F)
        Dim bmp = Paint(sp)
        Dim lit As Func(Of Integer, Integer, Boolean) = Function(x, y) bmp.GetPixel(x, y).ToArgb() = SystemColors.Highlight.ToArgb()
        Assert.True(lit(160, 31))
        Assert.False(lit(160, 15))
        Assert.True(lit(172, 15))
        Dim digits = Enumerable.Range(0, 150).Count(Function(x) Enumerable.Range(0, 46).Any(Function(y) lit(x, y)))
        Assert.True(digits > 40, digits.ToString())

        ' Zero time and zero levels leave the full bar dark and no column of the digit area lit.
        sp.SetPositionInfo(New TTimeCode(0, TimeCodeResolution.FPS24), 0, 0)
        bmp = Paint(sp)
        Assert.False(lit(172, 31))
        Assert.Equal(0, Enumerable.Range(0, 150).Count(Function(x) Enumerable.Range(0, 46).Any(Function(y) lit(x, y))))
    End Sub
End Class

Public Class TTimeCodeTests
    ''' <summary>
    ''' Frames are the fractional second times the frame rate: 0.5 s is frame 12 at 24 fps and 15 at
    ''' 30 fps; 0.99 s at 30 fps is 29.7 and shows 29, so frames are not rounded up, while 2.3 s and
    ''' 4 + 10/30 s, whose double values fall just short of frames 9 and 10, must still show those
    ''' frames.
    ''' </summary>
    <Theory>
    <InlineData(3725.5, TimeCodeResolution.FPS24, "01:02:05:12")>
    <InlineData(3725.5, TimeCodeResolution.FPS30, "01:02:05:15")>
    <InlineData(0.0, TimeCodeResolution.FPS24, "00:00:00:00")>
    <InlineData(86399.99, TimeCodeResolution.FPS30, "23:59:59:29")>
    <InlineData(2.3, TimeCodeResolution.FPS30, "00:00:02:09")>
    <InlineData(4 + 10 / 30, TimeCodeResolution.FPS30, "00:00:04:10")>
    Sub TextIsHoursMinutesSecondsAndFrames(seconds As Double, resolution As TimeCodeResolution, text As String)
        Assert.Equal(text, New TTimeCode(seconds, resolution).ToFullTimecodeString())
    End Sub
End Class

''' <summary>
''' A click on LedControl reports the opposite of Selected without changing Selected itself, and
''' only setting Selected changes the painted lamp.
''' </summary>
Public Class LedControlTests
    <Fact>
    Sub ClickReportsTheOppositeAndSelectedSwitchesTheLamp()
        Dim led As New LedControl With {.Size = New Size(20, 20)}
        Dim reported As New List(Of Boolean)
        AddHandler led.SelectedChanged, Sub(s, v) reported.Add(v)
        Click(led, 10, 10)
        Assert.Equal({True}, reported)
        Assert.False(led.Selected)
        Dim off As Color = Paint(led).GetPixel(10, 10)
        led.Selected = True
        Click(led, 10, 10)
        Assert.Equal({True, False}, reported)
        Assert.NotEqual(off, Paint(led).GetPixel(10, 10))
    End Sub
End Class

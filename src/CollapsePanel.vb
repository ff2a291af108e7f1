' Draws a clickable header strip above the panel's content and collapses the panel to that strip's
' height or restores it. OnHeaderPaint fills the header with a vertical gradient, then draws a
' caption and a triangle arrow, both dimmed unless the pointer is over the header. Clicking the
' header or setting Collapsed switches state through Collapse and Expand, which share LastHeight
' as the height to return to. MouseEnter and MouseLeave update MouseOverHeader and repaint so the
' dimming follows the pointer.
Option Strict Off
Public Class CollapsePanel

    Private FCollapsed As Boolean = False
    Private FHeaderColorUp As Color = Color.DarkGray
    Private FHeaderColorDown As Color = Color.FromArgb(64, 64, 64)
    Private FHeaderText As String = "MyRentelinPanel"
    Private FHeaderFontColor As Color = Color.White

    Public Property HeaderHeight As Single
        Get
            Return Header.Height
        End Get
        Set(value As Single)
            Header.Height = value
        End Set
    End Property
    Public Property HeaderColorUp As Color
        Get
            Return FHeaderColorUp
        End Get
        Set(value As Color)
            FHeaderColorUp = value
            Header.Invalidate()
        End Set
    End Property
    Public Property HeaderColorDown As Color
        Get
            Return FHeaderColorDown
        End Get
        Set(value As Color)
            ' Unlike the other header properties, no repaint is requested here, so the new color
            ' shows at the header's next paint.
            FHeaderColorDown = value
        End Set
    End Property
    Public Property HeaderText As String
        Get
            Return FHeaderText
        End Get
        Set(value As String)
            FHeaderText = value
            Header.Invalidate()
        End Set
    End Property
    Public Property HeaderFontColor As Color
        Get
            Return FHeaderFontColor
        End Get
        Set(value As Color)
            FHeaderFontColor = value
            Header.Invalidate()
        End Set
    End Property
    Public Property Collapsed As Boolean
        Get
            Return FCollapsed
        End Get
        Set(value As Boolean)
            ' Leaving early keeps a second collapse from storing the header height as LastHeight.
            If value = FCollapsed Then Exit Property
            If value Then
                Collapse()
            Else
                Expand()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Captured from the height at instance creation, before InitializeComponent runs; each
    ''' Collapse overwrites it with the current height.
    ''' </summary>
    Private LastHeight As Integer = Me.Height
    Private Sub Collapse()
        LastHeight = Me.Height
        ' With Option Strict Off, the Single header height is converted implicitly to the Integer
        ' Height.
        Me.Height = HeaderHeight
        FCollapsed = True
    End Sub
    Private Sub Expand()
        Me.Height = LastHeight
        FCollapsed = False
    End Sub
    Public Sub New()
        InitializeComponent()
        AddHandler Header.Paint, AddressOf OnHeaderPaint

    End Sub
    Private Sub OnHeaderPaint(sender As Object, e As PaintEventArgs)
        Dim br As New Drawing2D.LinearGradientBrush(New PointF(0, 0), New PointF(0, Header.Height), HeaderColorUp, HeaderColorDown)
        e.Graphics.FillRectangle(br, Header.ClientRectangle)
        br.Dispose()
        Dim CaptionColor As Color = HeaderFontColor
        Dim Dimming As Integer = 50
        If Not MouseOverHeader Then
            ' Each channel drops by 50 and Abs folds values below 50 upward, e.g. white 255
            ' becomes 205 and a channel of 20 becomes 30; alpha becomes 255.
            CaptionColor = Color.FromArgb(Math.Abs(CaptionColor.R - Dimming), Math.Abs(CaptionColor.G - Dimming), Math.Abs(CaptionColor.B - Dimming))
        End If
        ' The caption starts at x 20 and is centred vertically: a header of 30 and a font height
        ' of 13 give 8.5, which rounds to 8.
        e.Graphics.DrawString(HeaderText, Font, New SolidBrush(CaptionColor), New Point(20, HeaderHeight / 2 - (Me.Font.GetHeight / 2)))
        Dim ArrowX As Integer = 10
        ' The arrow is 10 pixels tall, so subtracting 6 roughly centres it; a header of 30 gives
        ' ArrowY 9.
        Dim ArrowY As Integer = (HeaderHeight / 2) - 6
        Dim Arrow() As Point = {}
        ' Collapsed draws a right-pointing triangle with its tip at x 15. Expanded draws a
        ' downward one spanning x 5 to 15 with its tip at (10, ArrowY+10). The last point repeats
        ' the first to close the outline.
        If Collapsed Then
            Arrow = {New Point(ArrowX, ArrowY), New Point(ArrowX, ArrowY + 10), New Point(ArrowX + 5, ArrowY + 5), New Point(ArrowX, ArrowY)}
        Else
            Arrow = {New Point(ArrowX - 5, ArrowY + 5), New Point(ArrowX, ArrowY + 10), New Point(ArrowX + 5, ArrowY + 5), New Point(ArrowX - 5, ArrowY + 5)}
        End If
        e.Graphics.FillPolygon(New SolidBrush(CaptionColor), Arrow)

    End Sub
    Private Sub Header_Click(sender As Object, e As EventArgs) Handles Header.Click

        If Collapsed Then
            Expand()
        Else
            Collapse()
        End If
        ' Needed so the arrow switches shape; Collapse and Expand do not repaint the header
        ' themselves.
        Header.Invalidate()
    End Sub
    Private MouseOverHeader As Boolean = False
    Private Sub Header_MouseEnter(sender As Object, e As EventArgs) Handles Header.MouseEnter
        MouseOverHeader = True
        Header.Invalidate()
    End Sub
    Private Sub Header_MouseLeave(sender As Object, e As EventArgs) Handles Header.MouseLeave
        MouseOverHeader = False
        Header.Invalidate()
    End Sub
End Class

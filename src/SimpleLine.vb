' Paints one horizontal or vertical line through the centre of the control, optionally with a
' shadow copy offset by ShadowOffsetX and ShadowOffsetY. All appearance comes from plain
' properties given defaults in the constructor; setting them does not repaint, so changes appear
' at the next paint. The Paint handler splits the line at its midpoint into two gradient segments,
' so each end can fade while the middle keeps the full LineColor. The shadow is then drawn the
' same way after the main line.
Option Strict Off
Imports System.Drawing.Drawing2D
Public Class SimpleLine

    Private _Orientation As Orientation
    Private _FadeIn As Boolean
    Private _FadeOut As Boolean
    ''' <summary>
    ''' Alpha fraction at the faded ends, from 0 (transparent) to 1 (opaque); it is multiplied by
    ''' 255, so values outside 0 to 1 give an alpha that Color.FromArgb rejects with an
    ''' ArgumentException.
    ''' </summary>
    Private _FadeAmount As Single
    Private _LineColor As Color
    Private _Shadow As Boolean
    Private _ShadowColor As Color
    Private _ShadowOffsetX As Single
    Private _ShadowOffsetY As Single

    Public Property Orientation() As Orientation
        Get
            Return _Orientation
        End Get
        Set(ByVal value As Orientation)
            _Orientation = value
        End Set
    End Property
    Public Property FadeIn() As Boolean
        Get
            Return _FadeIn
        End Get
        Set(ByVal value As Boolean)
            _FadeIn = value
        End Set
    End Property
    Public Property FadeOut() As Boolean
        Get
            Return _FadeOut
        End Get
        Set(ByVal value As Boolean)
            _FadeOut = value
        End Set
    End Property
    Public Property FadeAmount() As Single
        Get
            Return _FadeAmount
        End Get
        Set(ByVal value As Single)
            _FadeAmount = value
        End Set
    End Property
    Public Property LineColor() As Color
        Get
            Return _LineColor
        End Get
        Set(ByVal value As Color)
            _LineColor = value
        End Set
    End Property
    Public Property Shadow() As Boolean
        Get
            Return _Shadow
        End Get
        Set(ByVal value As Boolean)
            _Shadow = value
        End Set
    End Property
    Public Property ShadowColor() As Color
        Get
            Return _ShadowColor
        End Get
        Set(ByVal value As Color)
            _ShadowColor = value
        End Set
    End Property
    Public Property ShadowOffsetX() As Single
        Get
            Return _ShadowOffsetX
        End Get
        Set(ByVal value As Single)
            _ShadowOffsetX = value
        End Set
    End Property
    Public Property ShadowOffsetY() As Single
        Get
            Return _ShadowOffsetY
        End Get
        Set(ByVal value As Single)
            _ShadowOffsetY = value
        End Set
    End Property

    Public Sub New()

        ' Defaults give a solid horizontal line in the highlight color with a one-pixel shadow to
        ' the lower right.
        Orientation = Windows.Forms.Orientation.Horizontal
        FadeIn = False
        FadeOut = False
        FadeAmount = 0.0!
        LineColor = SystemColors.Highlight
        Shadow = True
        ShadowColor = SystemColors.InactiveBorder
        ShadowOffsetX = 1.0!
        ShadowOffsetY = 1.0!
        InitializeComponent()

    End Sub

    Private Sub SimpleLine_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Main line (from ptStart to ptEnd) is drawn as two gradient halves,
        ' this gradient will fade-in and fade-out.
        ' Calculate coordinates of the start and end points of main line
        Dim gr As Graphics = e.Graphics
        Dim ptStart As PointF
        Dim ptEnd As PointF
        Dim ptMid As PointF
        ' Both cases run through the control's centre, e.g. width 200 and height 10 give start
        ' (0,5), mid (100,5) and end (200,5).
        Select Case Orientation
            Case Windows.Forms.Orientation.Horizontal
                ptStart = New PointF(0, CSng(Me.Height / 2))
                ptEnd = New PointF(CSng(Me.Width), CSng(Me.Height / 2))
                ptMid = New PointF(CSng(Me.Width / 2), CSng(Me.Height / 2))
            Case Windows.Forms.Orientation.Vertical
                ptStart = New PointF(CSng(Me.Width / 2), 0)
                ptEnd = New PointF(CSng(Me.Width / 2), CSng(Me.Height))
                ptMid = New PointF(CSng(Me.Width / 2), CSng(Me.Height / 2))
        End Select
        Dim colorStart As Color = LineColor
        Dim colorEnd As Color = LineColor
        If FadeIn Then
            ' Only the alpha changes and RGB stays LineColor; FadeAmount 0.5 gives 127.5, which
            ' rounds to alpha 128.
            colorStart = Color.FromArgb(CType(255 * FadeAmount, Integer), LineColor)
        End If
        If FadeOut Then
            colorEnd = Color.FromArgb(CType(255 * FadeAmount, Integer), LineColor)
        End If
        ' This first half goes from the possibly faded start color to full LineColor at the
        ' middle, drawn with a default one-pixel pen.
        gr.DrawLine(New Pen(New LinearGradientBrush(ptStart, ptMid, colorStart, LineColor)), ptStart, ptMid)
        ' The second half mirrors the first, going from full LineColor at the middle to the
        ' possibly faded end color.
        gr.DrawLine(New Pen(New LinearGradientBrush(ptMid, ptEnd, LineColor, colorEnd)), ptMid, ptEnd)

        ' Shadow is drawn like the main line, offset and in the shadow color.
        If Shadow Then
            ' The color variables are reused, so they are reset to ShadowColor before the fade
            ' flags are applied again.
            colorStart = ShadowColor
            colorEnd = ShadowColor
            If FadeIn Then
                colorStart = Color.FromArgb(CType(255 * FadeAmount, Integer), ShadowColor)
            End If
            If FadeOut Then
                colorEnd = Color.FromArgb(CType(255 * FadeAmount, Integer), ShadowColor)
            End If
            ' Every point shifts by the same offsets, e.g. with 1 and 1 a start at (0,5) becomes
            ' (1,6).
            ptStart = New PointF(ptStart.X + ShadowOffsetX, ptStart.Y + ShadowOffsetY)
            ptEnd = New PointF(ptEnd.X + ShadowOffsetX, ptEnd.Y + ShadowOffsetY)
            ptMid = New PointF(ptMid.X + ShadowOffsetX, ptMid.Y + ShadowOffsetY)
            ' Drawn after the main line, so the shadow covers it wherever the two overlap, as with
            ' zero offsets.
            gr.DrawLine(New Pen(New LinearGradientBrush(ptStart, ptMid, colorStart, ShadowColor)), ptStart, ptMid)
            gr.DrawLine(New Pen(New LinearGradientBrush(ptMid, ptEnd, ShadowColor, colorEnd)), ptMid, ptEnd)
        End If
    End Sub

End Class

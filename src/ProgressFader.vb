' Implements a WinForms control that shows a value between MinValue and MaxValue, either as a flat
' progress bar or as a rounded ruler with a round thumb, chosen by Mode. Mouse handlers turn
' clicks and drags into Value, either absolutely from the pointer position or relatively from
' horizontal movement, and raise the fader events plus OnScroll. Pressing a button sets a glow
' target of 1 and releasing sets it back to MinGlow. A 20 ms timer eases GlowIntensity toward that
' target and repaints until it arrives. The paint handler then draws the glow into the bar edge or
' the thumb halo.
Imports Globals
Imports Globals.GDIHelper
Imports System.Drawing.Drawing2D
<System.ComponentModel.DefaultEvent("OnFaderChange")> Public Class ProgressFader
    Public Event OnDeltaChange(ByVal sender As Object, ByVal Delta As Single)
    Public Event OnFaderChange(ByVal sender As Object, ByVal RelativeMove As Boolean, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event OnFaderChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Private _Mode As FaderMode
    Private _HighlightColor As Color = System.Drawing.SystemColors.Highlight
    Private _Caption As String
    Private _ValueText As String
    Private _DrawText As Boolean
    Private _DrawShadow As Boolean
    Private _RelativeChangeLeftMouse As Boolean
    Private _RelativeChanging As Boolean
    ''' <summary>
    ''' Changing Mode repaints at once; the paint handler only draws the ProgressBar and KnopFader
    ''' modes.
    ''' </summary>
    Public Property Mode() As FaderMode
        Get
            Return _Mode
        End Get
        Set(ByVal Value As FaderMode)
            _Mode = Value
            Invalidate()
        End Set
    End Property

    Public Property HighlightColor() As Color
        Get
            Return _HighlightColor
        End Get
        Set(ByVal Value As Color)
            _HighlightColor = Value
            Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' The setter does not clamp. Values outside MinValue..MaxValue give a fill fraction below 0 or
    ''' above 1. Only the mouse handlers clamp.
    ''' </summary>
    Public Property Value() As Single
        Get
            Return _Value
        End Get
        Set(ByVal Value As Single)
            _Value = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Range defaults to 0..1. The drawing code divides by MaxValue - MinValue, so the two must
    ''' differ.
    ''' </summary>
    Dim _Value As Single = 0.0
    Dim _MinValue As Single = 0.0
    Dim _MaxValue As Single = 1.0
    Public Property MinValue() As Single
        Get
            Return _MinValue
        End Get
        Set(ByVal Value As Single)
            _MinValue = Value
            Invalidate()
        End Set
    End Property
    Public Property MaxValue() As Single
        Get
            Return _MaxValue
        End Get
        Set(ByVal Value As Single)
            _MaxValue = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Unlike Value and the range, the Caption, ValueText, DrawText and DrawShadow setters do not
    ''' call Invalidate; a change shows only on the next repaint.
    ''' </summary>
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal Value As String)
            _Caption = Value
        End Set
    End Property

    Public Property ValueText() As String
        Get
            Return _ValueText
        End Get
        Set(ByVal Value As String)
            _ValueText = Value
        End Set
    End Property
    Public Property DrawText() As Boolean
        Get
            Return _DrawText
        End Get
        Set(ByVal Value As Boolean)
            _DrawText = Value
        End Set
    End Property
    Public Property DrawShadow() As Boolean
        Get
            Return _DrawShadow
        End Get
        Set(ByVal Value As Boolean)
            _DrawShadow = Value
        End Set
    End Property


    ''' <summary>
    ''' When True, the left button drags relatively and no mouse path sets Value absolutely. When
    ''' False, RelativeChanging decides how the right button behaves.
    ''' </summary>
    Public Property RelativeChangeLeftMouse() As Boolean
        Get
            Return _RelativeChangeLeftMouse
        End Get
        Set(ByVal Value As Boolean)
            _RelativeChangeLeftMouse = Value
        End Set
    End Property
    Public Property RelativeChanging() As Boolean
        Get
            Return _RelativeChanging
        End Get
        Set(ByVal Value As Boolean)
            _RelativeChanging = Value
        End Set
    End Property
    Sub New()

        Caption = ""
        ValueText = "%"
        DrawText = True
        DrawShadow = True
        RelativeChangeLeftMouse = False
        RelativeChanging = True

        InitializeComponent()

        ' SupportsTransparentBackColor must be set before BackColor becomes Transparent, because
        ' WinForms rejects a transparent back color otherwise.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        UpdateStyles()
        BackColor = Color.Transparent
        ' Starts disabled. The mouse handlers enable it, and OnTimer disables it once the glow
        ' reaches its target.
        Timer = New Timer
        Timer.Interval = 20
        AddHandler Timer.Tick, AddressOf OnTimer
    End Sub
    ''' <summary>
    ''' Resting glow level. A press raises the target to 1 and release returns it here, so the
    ''' highlight never fully disappears while enabled.
    ''' </summary>
    Dim MinGlow As Single = 0.2
    Dim GlowIntensity As Single = MinGlow
    Dim GlowIntensityTo As Single = MinGlow
    ''' <summary>
    ''' Exponential easing: each call keeps Delay of the remaining distance. From 0.2 toward 1 with
    ''' Delay 0.8 it goes 0.36, then 0.488, and so on. It snaps to ValueTo once within MinDiff, so
    ''' the timer can see exact equality and stop.
    ''' </summary>
    Sub ApproachTo(ByRef Value As Single, ByVal ValueTo As Single, ByVal Delay As Single, Optional ByVal MinDiff As Single = 0.01)
        Value = Delay * (Value - ValueTo) + ValueTo
        If Math.Abs(ValueTo - Value) < MinDiff Then
            Value = ValueTo
        End If
    End Sub
    Dim Timer As System.Windows.Forms.Timer
    Private Sub OnTimer(ByVal Sender As Object, ByVal e As EventArgs)
        ' The repaint below needs the parent, so ticks do nothing until the control is sited.
        If Parent Is Nothing Then
            Return
        End If
        ApproachTo(GlowIntensity, GlowIntensityTo, 0.8, 0.01)
        If GlowIntensityTo <> GlowIntensity Then
            ' Because the background is transparent, the parent's area under the control is
            ' repainted as well, so the fading glow is not drawn over stale pixels.
            Parent.Invalidate(New Rectangle(Location, Size), True)
            Invalidate()
        Else
            Timer.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Fills a 1-pixel-inset rectangle whose width is the fraction P of the client width. For
    ''' example, width 200 with P 0.25 gives 50 - 2 = 48 pixels.
    ''' </summary>
    Private Sub DrawProgress(ByVal g As Graphics, ByVal MainRect As Rectangle)
        Dim Tm As Integer = 1
        Dim P As Single = (Value - MinValue) / (MaxValue - MinValue)
        Dim ProgRectangle As RectangleF = New RectangleF(MainRect.X + Tm, MainRect.Y + Tm, (MainRect.Width * P) - Tm * 2, MainRect.Height - Tm * 2)
        ' Fills are skipped below one pixel of width. The edge lines further down are still drawn,
        ' so an empty bar keeps a marker at its left side.
        If ProgRectangle.Width >= 1 Then
            Dim ProgBrush As LinearGradientBrush = New LinearGradientBrush(ProgRectangle, Color.FromArgb(50, 50, 50), Color.FromArgb(40, 40, 40), LinearGradientMode.Vertical)
            g.FillRectangle(ProgBrush, ProgRectangle)
            If GlowIntensity > 0 Then
                ' A 50-pixel band starts at the fill's right edge. Its ellipse is shifted 25 px
                ' left and stretched by BlurSwing vertically, so the glow is centred on the edge.
                ' Only the band's right half is painted.
                Dim GlowRectangle As Rectangle = New Rectangle(ProgRectangle.Right, MainRect.Top, 50, MainRect.Height)
                Dim GlowPath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                Dim BlurSwing As Single = 10
                GlowPath.AddEllipse(New Rectangle(GlowRectangle.Left - 25, GlowRectangle.Top - (BlurSwing / 2), GlowRectangle.Width, GlowRectangle.Height + BlurSwing))

                Dim GlowBrush As PathGradientBrush
                GlowBrush = New PathGradientBrush(GlowPath)
                ' Alpha scales with GlowIntensity: 20 at the resting 0.2, 100 while pressed.
                GlowBrush.CenterColor = Color.FromArgb(100 * GlowIntensity, HighlightColor)
                GlowBrush.SurroundColors = New Color() {Color.Transparent}
                GlowBrush.FocusScales = New PointF(0.0, 0.0)
                GlowBrush.SetSigmaBellShape(1, 1)

                g.FillRectangle(GlowBrush, GlowRectangle)

            End If
        End If
        ' A solid edge line at the fill's end, followed by a faint one pixel to its right.
        g.DrawLine(New Pen(Color.FromArgb(0, 180, 255), 1), New Point(ProgRectangle.Right, ProgRectangle.Top), New Point(ProgRectangle.Right, ProgRectangle.Bottom - 1))
        g.DrawLine(New Pen(Color.FromArgb(50, 0, 180, 255), 1), New Point(ProgRectangle.Right + 1, ProgRectangle.Top), New Point(ProgRectangle.Right + 1, ProgRectangle.Bottom - 1))

    End Sub
    Private Sub DrawValueText(ByVal g As Graphics, ByVal Mainrect As Rectangle)
        Dim StrForm As StringFormat = New StringFormat
        StrForm.Alignment = StringAlignment.Center
        StrForm.LineAlignment = StringAlignment.Center
        Dim TextBrush As SolidBrush = New SolidBrush(System.Drawing.Color.FromArgb(200, Color.Black))
        Dim ShadowRectangle As Rectangle = Mainrect
        ShadowRectangle.Y -= 1
        ' The number is Value times 100, rounded, so it reads as a percentage only for the default
        ' 0..1 range; Value 0.456 shows "46 %".
        Dim DrawString = Math.Round(Value * 100) & " " & ValueText
        If _Caption <> "" Then
            DrawString = _Caption & " " & DrawString
        End If
        ' The translucent black copy is drawn one pixel higher first, so the dark gray text on top
        ' appears embossed.
        g.DrawString(DrawString, Font, TextBrush, ShadowRectangle, StrForm)
        g.DrawString(DrawString, Me.Font, Brushes.DarkGray, Mainrect, StrForm)
    End Sub
    ''' <summary>
    ''' Rebuilds the colour through GDIHelper.HSLColor with the given luminosity and returns the
    ''' result as a Color.
    ''' </summary>
    Private Function LuminanceColor(ByVal Color As Color, ByVal V As Single) As Color
        Dim hslc As New GDIHelper.HSLColor(Color)
        hslc.Luminosity = V
        Return hslc

    End Function
    Private Sub DrawRuler(ByVal g As Graphics, ByVal CR As Rectangle)
        Dim RulerHeight As Integer = 8
        ' The thumb diameter is the client height minus 2.
        Dim ThumbD As Integer = CR.Height - 2
        ' A disabled control shows no glow, and its fill uses ControlDarkDark instead of
        ' HighlightColor.
        Dim ShownGlow As Single = IIf(Me.Enabled, GlowIntensity, 0)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' RulerRectangle
        Dim RulerRectangle As Rectangle = New Rectangle(CR.X + (ThumbD / 2), CR.Y + ((CR.Height - RulerHeight) / 2), CR.Width - 1 - ThumbD, RulerHeight)
        ' The ruler is inset by half the thumb diameter on each side, so the thumb fits at both
        ' ends. With height 24 the thumb is 22 and the ruler loses 23 pixels of width. If nothing
        ' remains, nothing is drawn.
        If RulerRectangle.Width <= 0 Then Return


        ' FüLLUNG DES RULERS
        Dim RulerPath As Drawing2D.GraphicsPath = RoundedRectangle.Create(RulerRectangle, 4)
        Dim RulerBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(RulerRectangle, Color.FromArgb(10, 10, 10), Color.FromArgb(30, 30, 30), Drawing2D.LinearGradientMode.Vertical)


        g.FillPath(RulerBrush, RulerPath)

        ' Fill fraction, e.g. Value 0.3 in range 0..1 gives 0.3, so PR covers 30 percent of the
        ' ruler's width.
        Dim P As Single = (Value - MinValue) / (MaxValue - MinValue)

        Dim PR As Rectangle = New Rectangle(RulerRectangle.X, RulerRectangle.Y, RulerRectangle.Width * P, RulerHeight)

        If PR.Width > 0 Then
            ' Clipping to the rounded path keeps the square fill inside the ruler's rounded
            ' corners; the clip is reset before the border and thumb are drawn.
            g.SetClip(RulerPath)
            Dim FillBrush As LinearGradientBrush = New LinearGradientBrush(PR, HighlightColor, Color.White, LinearGradientMode.Vertical)
            Dim cb As ColorBlend = New ColorBlend
            Dim DrawColor As Color = IIf(Me.Enabled, HighlightColor, System.Drawing.SystemColors.ControlDarkDark)
            cb.Positions = New Single() {0, 0.5, 1}
            ' Vertical shading of the fill: dark at the top, bright in the middle, medium at the
            ' bottom.
            cb.Colors = New Color() {LuminanceColor(DrawColor, 0.2), LuminanceColor(DrawColor, 0.7), LuminanceColor(DrawColor, 0.4)}

            FillBrush.InterpolationColors = cb

            g.FillRectangle(FillBrush, PR)


            g.ResetClip()
        End If

        ' RULER-RAND DARSTELLEN
        Dim RulerBorder As LinearGradientBrush = New LinearGradientBrush(Rectangle.Inflate(RulerRectangle, 0, 1), System.Drawing.SystemColors.ControlDarkDark, System.Drawing.SystemColors.ControlLightLight, LinearGradientMode.Vertical)
        g.DrawPath(New Pen(RulerBorder, 1), RulerPath)




        'Thumbrectangle
        Dim ThumbRectangle As Rectangle = New Rectangle(RulerRectangle.Width * P, (CR.Height - ThumbD) / 2, ThumbD, ThumbD)

        ' darstellung des slider-kopfes
        Dim TMargin As Integer = 5
        ' The inner knob is the thumb shrunk by 5 px per side, e.g. 22 to 12 px.
        Dim ThInner As Rectangle = Rectangle.Inflate(ThumbRectangle, TMargin * (-1), TMargin * (-1))

        ' ein unterer ellipse
        Dim PathBottom As System.Drawing.Drawing2D.GraphicsPath
        PathBottom = New System.Drawing.Drawing2D.GraphicsPath()
        PathBottom.AddEllipse(ThInner)
        Dim InnerBrush As New System.Drawing.Drawing2D.PathGradientBrush(PathBottom)
        ' The gradient centre is moved 5 px up and left, so the knob's highlight sits off-centre.
        InnerBrush.CenterPoint = New Point(ThumbRectangle.Left + ThumbRectangle.Width / 2 - 5, ThumbRectangle.Top + ThumbRectangle.Height / 2 - 5)
        InnerBrush.CenterColor = System.Drawing.SystemColors.ControlLightLight
        InnerBrush.SurroundColors = New Color() {System.Drawing.SystemColors.Control}
        InnerBrush.FocusScales = New PointF(0.0, 0.0)

        ' Der obere ellipse
        Dim ThumbPath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        ThumbPath.AddEllipse(ThumbRectangle)
        Dim ThumbBack As Drawing2D.PathGradientBrush = New PathGradientBrush(ThumbPath)
        ' The halo is brightest at the thumb centre and fades to transparent at its rim, scaled by
        ' ShownGlow.
        ThumbBack.CenterPoint = New PointF(ThumbRectangle.X + ThumbRectangle.Width / 2, ThumbRectangle.Y + ThumbRectangle.Height / 2)
        ' ShownGlow is between 0 and 1, so the alpha stays within 0..255.
        ThumbBack.CenterColor = Color.FromArgb(ShownGlow * 255, HighlightColor)
        ThumbBack.SurroundColors = New Color() {Color.FromArgb(0, HighlightColor)}
        ThumbBack.FocusScales = New PointF(0.0, 0.0)

        ' farb-blending des oberen ellipsen hintergrundes
        Dim CB2 As ColorBlend = New ColorBlend
        CB2.Positions = New Single() {0, 0.7, 1}
        CB2.Colors = New Color() {Color.FromArgb(0, LuminanceColor(HighlightColor, 0.8)), Color.FromArgb(ShownGlow * 255, HighlightColor), Color.FromArgb(ShownGlow * 255, HighlightColor)}
        ThumbBack.InterpolationColors = CB2

        ' rand des obereren ellipsen
        Dim TickBrush As LinearGradientBrush = New LinearGradientBrush(Rectangle.Inflate(ThInner, 0, 1), System.Drawing.SystemColors.ControlLightLight, System.Drawing.SystemColors.ControlDarkDark, LinearGradientMode.Vertical)

        ' darstellung des ellipsen-hintergrundes
        Dim InnerEllipse As Rectangle = New Rectangle(ThInner.X + 5, ThInner.Y + 5, ThInner.Width, ThInner.Height)
        Dim PathInner As System.Drawing.Drawing2D.GraphicsPath
        PathInner = New System.Drawing.Drawing2D.GraphicsPath()
        PathInner.AddEllipse(InnerEllipse)
        Dim InsideBrush As New System.Drawing.Drawing2D.PathGradientBrush(PathInner)
        InsideBrush.CenterPoint = New Point(ThumbRectangle.Left + ThumbRectangle.Width / 2 - 5, ThumbRectangle.Top + ThumbRectangle.Height / 2 - 5)
        InsideBrush.CenterColor = Color.Black
        InsideBrush.SurroundColors = New Color() {Color.FromArgb(0, 0, 0, 0)}
        InsideBrush.FocusScales = New PointF(0.0, 0.0)
        g.FillEllipse(InsideBrush, InnerEllipse)


        ' thumb & halo darstellen
        g.FillEllipse(ThumbBack, ThumbRectangle)
        g.FillEllipse(InnerBrush, ThInner)
        ' obere linie des ellipsenkopfes
        g.DrawEllipse(New Pen(TickBrush, 1), ThInner)

        ' halo far für den ellipsenkopf
        g.DrawEllipse(New Pen(Color.FromArgb(ShownGlow * 255, HighlightColor), 1), ThInner)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)

    End Sub

    ''' <summary>
    ''' Refresh is overridden with an empty body, so repaints come only from Invalidate calls.
    ''' </summary>
    Public Overrides Sub Refresh()
    End Sub

    Private Sub ProgressFader_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The thumb's X position is not offset by the client origin. It lines up with the ruler
        ' fill because the client rectangle starts at 0, so thumb centre = RulerRectangle.Width *
        ' P + ThumbD / 2 = the fill's end.
        Dim R As Rectangle = ClientRectangle


        Dim G As Graphics = e.Graphics
        ' ProgressBar draws the bar and KnopFader the slider. Any other mode leaves only the
        ' background.
        If Mode = FaderMode.ProgressBar Then

            Dim BotBrush As SolidBrush = New SolidBrush(Color.FromArgb(30, 30, 30))
            G.FillRectangle(BotBrush, R)
            If _DrawShadow Then
                ' Darkens the inner edges by 5 px over the flat background before the bar is
                ' drawn.
                GDITools.DrawInnerDropShadow(Color.FromArgb(128, 10, 10, 10), 5, R, G, Nothing)
            End If

            DrawProgress(G, R)
            If DrawText Then
                DrawValueText(G, R)
            End If

        End If

        If Mode = FaderMode.KnopFader Then
            DrawRuler(G, R)
        End If
    End Sub


    Private Sub ProgressFader_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown


        If Not _RelativeChangeLeftMouse Then
            ' Absolute jump to the pointer, e.g. X 50 on a 200-wide control with range 0..1 gives
            ' 0.25. This happens for the left button, or any button when RelativeChanging is off.
            ' The right button with RelativeChanging on, or any button when
            ' RelativeChangeLeftMouse is on, only records LastX as the drag's starting point.
            If Not _RelativeChanging Or e.Button = System.Windows.Forms.MouseButtons.Left Then
                Value = (e.X / ClientRectangle.Width) * (_MaxValue - _MinValue) + _MinValue
                Invalidate()
            Else
                LastX = e.X
            End If

        Else
            LastX = e.X
        End If
        ' Any press brightens the glow, and the timer eases it up.
        GlowIntensityTo = 1
        Timer.Enabled = True

    End Sub

    Private Sub ProgressFader_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        GlowIntensityTo = MinGlow
        Timer.Enabled = True
        ' Release reports RelativeChanging as the move kind, whatever button was used.
        RaiseEvent OnFaderChange(Me, RelativeChanging, e)
        ' The scroll value is Value truncated to Integer by CInt's rounding, so with the 0..1
        ' range it is only ever 0 or 1.
        OnScroll(New ScrollEventArgs(ScrollEventType.ThumbPosition, CInt(Value)))
        ' Passes the mouse arguments on as the plain EventArgs.
        RaiseEvent OnFaderChanged(Me, e)

    End Sub
    ''' <summary>
    ''' Last pointer X seen during a relative drag. MouseDown seeds it, and each relative move
    ''' updates it, so every delta is measured from the previous event.
    ''' </summary>
    Dim LastX As Integer = 0
    Private Sub ProgressFader_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If Not _RelativeChangeLeftMouse Then
            If Not _RelativeChanging Or e.Button = System.Windows.Forms.MouseButtons.Left Then
                ' Absolute dragging follows the pointer with either button. Unlike MouseDown, it
                ' clamps the result into MinValue..MaxValue.
                If e.Button = System.Windows.Forms.MouseButtons.Left Or e.Button = System.Windows.Forms.MouseButtons.Right Then
                    Value = (e.X / ClientRectangle.Width) * (_MaxValue - _MinValue) + _MinValue
                    Value = Math.Max(Value, MinValue)
                    Value = Math.Min(Value, MaxValue)
                    Invalidate()
                    OnScroll(New ScrollEventArgs(ScrollEventType.ThumbPosition, CInt(Value)))
                    RaiseEvent OnFaderChange(Me, False, e)
                End If

            ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                Dim DeltaX As Integer = e.X - LastX
                ' Pixel movement is scaled by the range per client width: a 20 px move on a
                ' 200-wide control with range 0..1 changes Value by 0.1.
                Dim Change As Double = ((DeltaX) / ClientRectangle.Width) * (_MaxValue - _MinValue)
                LastX = e.X
                Value += Change
                Value = Math.Max(Value, MinValue)
                Value = Math.Min(Value, MaxValue)
                Invalidate()
                OnScroll(New ScrollEventArgs(ScrollEventType.ThumbPosition, CInt(Value)))
                RaiseEvent OnFaderChange(Me, True, e)

                ' The delta is reported as computed, before clamping, so it can exceed the actual
                ' change at the ends of the range.
                RaiseEvent OnDeltaChange(Me, CSng(Change))
            End If

        Else
            ' With RelativeChangeLeftMouse on, only a left-button drag moves the value, using the
            ' same relative arithmetic as the right-button branch above.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                Dim DeltaX As Integer = e.X - LastX

                Dim Change As Double = ((DeltaX) / ClientRectangle.Width) * (_MaxValue - _MinValue)
                LastX = e.X
                Value += Change
                Value = Math.Max(Value, MinValue)
                Value = Math.Min(Value, MaxValue)
                Invalidate()
                OnScroll(New ScrollEventArgs(ScrollEventType.ThumbPosition, CInt(Value)))
                RaiseEvent OnFaderChange(Me, True, e)
                RaiseEvent OnDeltaChange(Me, CSng(Change))
            End If
        End If

    End Sub


End Class

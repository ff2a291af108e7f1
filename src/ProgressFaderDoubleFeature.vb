' Draws a horizontal range slider whose rounded trough shows a list of value items, each a min/max
' pair of fractions from 0 to 1, and lets the user drag those ranges with the mouse. Painting
' derives two spans from the items: the outer span runs from the lowest min to the highest max and
' is drawn red when enabled. The inner span, where all items overlap, is drawn over it in the
' highlight color, with a knob at each end of the outer span. Painting also stores the trough and
' knob rectangles, which the mouse handlers hit-test and use to turn pixel drags into fractions. A
' press starts a glow fade-in and a timer that raises Scroll every 20 ms with the live item list;
' release commits the dragged values into each item and fades the glow back out.
Partial Public Class ProgressFaderDoubleFeature
    Inherits UserControl
    ' extends the UserControl class

#Region "Declarations"
    Const DrawShadow As Boolean = True
    ''' <summary>
    ''' Resting glow level; the knob halo fades back to it after release.
    ''' </summary>
    Const MinGlow As Single = 0.2

    ''' <summary>
    ''' Current glow, moved toward GlowIntensityTo one step per tick by OnTimer; PaintKnob turns it
    ''' into the halo's alpha.
    ''' </summary>
    Dim GlowIntensity As Single = MinGlow
    Dim GlowIntensityTo As Single = MinGlow
    ''' <summary>
    ''' Glow animation timer; OnTimer turns it off once the target is reached, and press and release
    ''' turn it back on.
    ''' </summary>
    Dim Timer As Timer
    ''' <summary>
    ''' Enabled only between press and release, raising Scroll on every tick.
    ''' </summary>
    Dim ScrollTimer As Timer

    ''' <summary>
    ''' Passes the control's own list, so handlers see valueNewMin and valueNewMax change while the
    ''' user drags.
    ''' </summary>
    Public Event Scroll(ByVal sender As Object, ByVal e As List(Of ProgressFaderValueItem))

    ''' <summary>
    ''' Drag target chosen on mouse down; it keeps its value after release until the next press.
    ''' </summary>
    Dim mouseInPoint As MouseInPoints = MouseInPoints.None
    Dim _lstValues As New List(Of ProgressFaderValueItem)

#End Region

    Public Sub New()
        InitializeComponent()

        ' ResizeRedraw matters because the trough and knob sizes are derived from Width and Height
        ' on every paint.
        Me.SetStyle(ControlStyles.UserPaint Or
                    ControlStyles.ResizeRedraw Or
                    ControlStyles.AllPaintingInWmPaint Or
                    ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()

        ' Starts with a single item covering 0.4 to 0.6.
        Me.Clear(0.4, 0.6)

        Timer = New Timer
        Timer.Interval = 20
        AddHandler Timer.Tick, AddressOf Me.OnTimer

        ScrollTimer = New Timer
        ScrollTimer.Interval = 20
        AddHandler ScrollTimer.Tick, AddressOf Me.OnScrollTimer

    End Sub


    ''' <summary>
    ''' With factor 0.8, a fade from 0.2 to 1 shrinks the 0.8 gap to 0.64, 0.512 and so on; the snap
    ''' in ApproachTo ends it after 20 ticks, about 400 ms.
    ''' </summary>
    Private Sub OnTimer(ByVal Sender As Object, ByVal e As EventArgs)
        ' Without a parent the tick does nothing and the timer keeps running.
        If Me.Parent Is Nothing = False Then
            ApproachTo(GlowIntensity, GlowIntensityTo, 0.8)

            If GlowIntensityTo <> GlowIntensity Then
                ' Repaints the parent area under the control too, so the background behind the
                ' partly transparent halo is redrawn each step.
                Me.Parent.Invalidate(New Rectangle(Me.Location, Me.Size), True)
                Me.Invalidate()
            Else
                ' Equality is reached only because ApproachTo snaps to the exact target.
                Timer.Enabled = False
            End If
        End If
    End Sub

    Private Sub OnScrollTimer(ByVal Sender As Object, ByVal e As EventArgs)
        RaiseEvent Scroll(Me, _lstValues)
    End Sub

    ''' <summary>
    ''' Replaces all items with one range; the values are not clamped here.
    ''' </summary>
    Public Sub Clear(vMin As Single, vMax As Single)
        _lstValues.Clear()
        _lstValues.Add(New ProgressFaderValueItem(vMin, vMax, Nothing))
        Me.Invalidate()
    End Sub

#Region "Events"

    Private memLocation As Point

    Private rc_Min As Rectangle
    Private rc_Max As Rectangle
    Private rc_Fader As Rectangle

    ''' <summary>
    ''' Hit-tests against the knob rectangles from the last paint, each narrowed by 5 px per side.
    ''' Later checks win, so Max beats Min where the knobs overlap, and Between wins whenever X lies
    ''' strictly between the narrowed knobs.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' Drag deltas are measured from this press point, not from the previous move.
        memLocation = e.Location


        mouseInPoint = MouseInPoints.None

        Dim mR_Min As Rectangle = rc_Min
        Dim mR_Max As Rectangle = rc_Max
        mR_Min.Inflate(-5, 0)
        mR_Max.Inflate(-5, 0)
        If mR_Min.Contains(e.Location) Then
            mouseInPoint = MouseInPoints.MinPoint
        End If

        If mR_Max.Contains(e.Location) Then
            mouseInPoint = MouseInPoints.MaxPoint
        End If


        ' Normal layout, with the min knob left of the max knob.
        If e.Location.X > mR_Min.Right And e.Location.X < mR_Max.Left Then
            mouseInPoint = MouseInPoints.Between
        End If

        ' A min dragged past its max puts the min knob on the right, so this check covers the
        ' reversed layout.
        If e.Location.X > mR_Max.Right And e.Location.X < mR_Min.Left Then
            mouseInPoint = MouseInPoints.Between
        End If

        ' Any button starts the fade-in and Scroll ticks, but only left-button moves change
        ' values.
        GlowIntensityTo = 1
        Timer.Enabled = True


        ScrollTimer.Enabled = True
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        If e.Button = Windows.Forms.MouseButtons.Left Then

            Dim delta As Point = e.Location - memLocation

            changeValues(delta)
            Me.Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        GlowIntensityTo = MinGlow

        ' Commits the dragged values, so the next press starts from where this drag ended.
        ValueToMemValue()

        Timer.Enabled = True
        ScrollTimer.Enabled = False
    End Sub

#End Region

    ''' <summary>
    ''' Lowest valueNewMin across items, so it follows a drag live; 0.5 for an empty list.
    ''' </summary>
    Public ReadOnly Property DisplayLeftValue As Single
        Get
            Dim vMin, vMax As Single

            GetOuterArea(vMin, vMax)
            Return vMin
        End Get
    End Property

    Public ReadOnly Property DisplayRightValue As Single
        Get
            Dim vMin, vMax As Single

            GetOuterArea(vMin, vMax)
            Return vMax
        End Get
    End Property

    ''' <summary>
    ''' Sets both the live and the committed min of every item without invalidating, so the change
    ''' shows on the next repaint.
    ''' </summary>
    Public Sub OverwriteMinValue(vMin As Single)

        For Each wVar As ProgressFaderValueItem In _lstValues
            wVar.valueNewMin = vMin
            wVar.update()
        Next
    End Sub

    Public Sub OverwriteMaxValue(vMax As Single)
        For Each wVar As ProgressFaderValueItem In _lstValues
            wVar.valueNewMax = vMax
            wVar.update()
        Next
    End Sub

#Region "Zeichenfunktionen"

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim DrawingRectangle As New Rectangle(0, 0, Me.Width, Me.Height)

        ' Below these sizes nothing is drawn, and rc_Min, rc_Max and rc_Fader keep their last
        ' values for hit-testing.
        If DrawingRectangle.Height >= 12 AndAlso DrawingRectangle.Width >= 10 Then
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            PaintFader(e, DrawingRectangle)
        End If

    End Sub

    Private Sub PaintFader(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal DrawingRectangle As Rectangle)

        Dim yMitte As Integer = Me.Height / 2
        Dim KnopHoehe As Integer = Me.Height - 2
        Const RectTroughHeight As Integer = 8

        ' Insets the trough by half a knob at each end so knobs centred at 0 and 1 stay inside;
        ' Width 200 and Height 30 give knob 28 and a trough at X 14, Y 11, 171 wide and 8 high.
        Dim rc_Trough As New Rectangle(DrawingRectangle.X + KnopHoehe / 2,
                                         DrawingRectangle.Y + (DrawingRectangle.Height - RectTroughHeight) / 2,
                                         DrawingRectangle.Width - 1 - KnopHoehe, RectTroughHeight)

        ' Kept for changeValues, which divides drag pixels by this width.
        rc_Fader = rc_Trough
        Dim pathMuldeFader As Drawing2D.GraphicsPath = Globals.GDIHelper.RoundedRectangle.Create(rc_Trough, RectTroughHeight / 2)

        Dim Mulde As New Drawing2D.LinearGradientBrush(rc_Trough,
                                                       Color.FromArgb(10, 10, 10),
                                                       Color.FromArgb(30, 30, 30),
                                                       Drawing2D.LinearGradientMode.Vertical)


        e.Graphics.FillPath(Mulde, pathMuldeFader)
#Region "Innenbereich"
        Dim vMin As Single = 0.5
        Dim vMax As Single = 0.5

        GetInnerArea(vMin, vMax)

        ' Fraction to pixel: on the 171 px trough at X 14, 0.4 maps to 82.4, stored as 82.
        Dim x1 As Integer = vMin * rc_Fader.Width + rc_Fader.Left
        Dim x2 As Integer = vMax * rc_Fader.Width + rc_Fader.Left
        Dim rc_inner As Rectangle

        ' x1 exceeds x2 when the items share no span or a min was dragged past its max; the swap
        ' then fills the span between the two values.
        If x1 < x2 Then
            rc_inner = New Rectangle(x1, rc_Trough.Y, x2 - x1, RectTroughHeight)
        Else
            rc_inner = New Rectangle(x2, rc_Trough.Y, x1 - x2, RectTroughHeight)
        End If
#End Region
#Region "Außenbereich"
        GetOuterArea(vMin, vMax)

        Dim xa1 As Single = vMin * rc_Fader.Width + rc_Fader.Left
        Dim xa2 As Single = vMax * rc_Fader.Width + rc_Fader.Left
        Dim rc_Outer As Rectangle = Nothing

        If xa1 < xa2 Then
            rc_Outer = New Rectangle(xa1, rc_Trough.Y, xa2 - xa1, RectTroughHeight)
        Else
            rc_Outer = New Rectangle(xa2, rc_Trough.Y, xa1 - xa2, RectTroughHeight)
        End If
#End Region
        Dim HighlightColor As Color = SystemColors.Highlight
        Dim KritischColor As Color = Color.Red

        ' A disabled control draws both spans in one dark system color.
        Dim OuterColor As Color = If(Me.Enabled, KritischColor, SystemColors.ControlDarkDark)

        ' Outer span first, so the inner span covers it and red stays visible only where some item
        ' does not reach.
        PaintRange(e, pathMuldeFader, rc_Outer, OuterColor)

        Dim InnerColor As Color = If(Me.Enabled, HighlightColor, SystemColors.ControlDarkDark)

        PaintRange(e, pathMuldeFader, rc_inner, InnerColor)


        Dim penMuldeFader As New Drawing2D.LinearGradientBrush(Rectangle.Inflate(rc_Trough, 0, 1),
                                                        SystemColors.ControlDarkDark,
                                                        SystemColors.ControlLightLight,
                                                        Drawing2D.LinearGradientMode.Vertical)


        e.Graphics.DrawPath(New Pen(penMuldeFader, 1), pathMuldeFader)

        ' Knobs are centred on the outer span's ends and vertically on the control; OnMouseDown
        ' hit-tests these rectangles.
        rc_Min = New Rectangle(xa1 - KnopHoehe / 2, yMitte - KnopHoehe / 2, KnopHoehe, KnopHoehe)
        PaintKnob(e, rc_Min, 1)

        rc_Max = New Rectangle(xa2 - KnopHoehe / 2, yMitte - KnopHoehe / 2, KnopHoehe, KnopHoehe)
        PaintKnob(e, rc_Max, 2)

    End Sub

    ''' <summary>
    ''' Clips to the rounded trough so the square ends of FillRect follow its rounded shape;
    ''' zero-width ranges are skipped because no gradient can be built on them.
    ''' </summary>
    Private Sub PaintRange(ByVal e As System.Windows.Forms.PaintEventArgs, Path As Drawing2D.GraphicsPath, FillRect As Rectangle, FillColor As Color)
        If FillRect.Width > 0 Then
            e.Graphics.SetClip(Path)
            Dim mulBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(FillRect,
                                                                                              _HighlightColor,
                                                                                              Color.White,
                                                                                              Drawing2D.LinearGradientMode.Vertical)
            Dim mulCol As New Drawing2D.ColorBlend

            mulCol.Positions = New Single() {0.0F, 0.5F, 1.0F}
            ' The blend replaces the brush's two constructor colors: dark at the top, brightest in
            ' the middle, medium at the bottom, all in FillColor's hue.
            mulCol.Colors = New Color() {LuminanceColor(FillColor, 0.2F),
                                         LuminanceColor(FillColor, 0.7F),
                                         LuminanceColor(FillColor, 0.4F)}


            mulBrush.InterpolationColors = mulCol

            e.Graphics.FillRectangle(mulBrush, FillRect)
            e.Graphics.ResetClip()
        End If
    End Sub

    Private _HighlightColor As Color = SystemColors.Highlight

    ''' <summary>
    ''' Layers back to front: a shadow 5 px down and right, a halo over the full knob, a lit core
    ''' inset 5 px, two outlines, and a chevron that points left for KType 1 and right for KType 2.
    ''' </summary>
    Private Sub PaintKnob(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal KnopRect As Rectangle, KType As Integer)

        ' The local hides the field so a disabled control draws no glow.
        Dim GlowIntensity As Single = If(Me.Enabled, Me.GlowIntensity, 0F)

        ' Knobs need more than 12 px, so controls under 15 px high show the trough but no knobs.
        If KnopRect.Height <= 12 Or KnopRect.Width <= 12 Then Exit Sub
        Dim d As Integer = 5
        Dim KnopKernRect As Rectangle = Rectangle.Inflate(KnopRect, -d, -d)

        Dim pathMuldeKnob As New Drawing2D.GraphicsPath
        pathMuldeKnob.AddEllipse(KnopKernRect)

        Dim muldeKnob As New Drawing2D.PathGradientBrush(pathMuldeKnob)

        muldeKnob.CenterPoint = New Point(KnopRect.Left + KnopRect.Width / 2 - 5, KnopRect.Top + KnopRect.Height / 2 - 5)
        muldeKnob.CenterColor = SystemColors.ControlLightLight
        muldeKnob.SurroundColors = {SystemColors.Control}

        muldeKnob.FocusScales = New PointF(0, 0)


        Dim pathMuldeHigh As New Drawing2D.GraphicsPath
        pathMuldeHigh.AddEllipse(KnopRect)

        Dim muldeKnob2 As New Drawing2D.PathGradientBrush(pathMuldeHigh)

        muldeKnob2.CenterPoint = New PointF(KnopRect.X + KnopRect.Width / 2, KnopRect.Y + KnopRect.Height / 2)
        ' Halo alpha follows the glow: 0.2 gives 51, 1 gives 255.
        muldeKnob2.CenterColor = Color.FromArgb(CInt(GlowIntensity * 255), _HighlightColor)
        muldeKnob2.SurroundColors = {Color.FromArgb(0, _HighlightColor)}


        muldeKnob2.FocusScales = New PointF(0, 0)

        Dim col As New Drawing2D.ColorBlend

        ' For a path gradient, position 0 is the ellipse edge and 1 its centre, so the halo is
        ' transparent at the rim and at full glow alpha from 70% inward.
        col.Positions = New Single() {0.0F, 0.7F, 1.0F}
        col.Colors = {Color.FromArgb(0, LuminanceColor(_HighlightColor, 0.8F)),
                      Color.FromArgb(CInt(GlowIntensity * 255), _HighlightColor),
                      Color.FromArgb(CInt(GlowIntensity * 255), _HighlightColor)}


        muldeKnob2.InterpolationColors = col


        Dim penMuldeKnob As New Drawing2D.LinearGradientBrush(Rectangle.Inflate(KnopKernRect, 0, 1),
                                                        SystemColors.ControlLightLight,
                                                        SystemColors.ControlDarkDark,
                                                        Drawing2D.LinearGradientMode.Vertical)

        Dim rcKnopf2 As New Rectangle(KnopKernRect.X + 5, KnopKernRect.Y + 5, KnopKernRect.Width, KnopKernRect.Height)


        Dim pathKnopfschatten As New Drawing2D.GraphicsPath
        pathKnopfschatten.AddEllipse(rcKnopf2)

        Dim linGrBschattenKnob As New Drawing2D.PathGradientBrush(pathKnopfschatten)

        linGrBschattenKnob.CenterPoint = New Point(KnopRect.Left + KnopRect.Width / 2 - 5, KnopRect.Top + KnopRect.Height / 2 - 5)
        linGrBschattenKnob.CenterColor = Color.Black
        linGrBschattenKnob.SurroundColors = {Color.FromArgb(0, 0, 0, 0)}
        linGrBschattenKnob.FocusScales = New PointF(0, 0)

        e.Graphics.FillEllipse(linGrBschattenKnob, rcKnopf2)


        e.Graphics.FillEllipse(muldeKnob2, KnopRect)
        e.Graphics.FillEllipse(muldeKnob, KnopKernRect)

        e.Graphics.DrawEllipse(New Pen(penMuldeKnob, 1), KnopKernRect)
        ' Tints the core's edge with the glow at the halo's alpha.
        e.Graphics.DrawEllipse(New Pen(Color.FromArgb(CInt(GlowIntensity * 255), _HighlightColor), 1), KnopKernRect)


        Dim mList As New List(Of Point)
        Dim rc As Rectangle = KnopKernRect

        rc.Inflate(-5, -5)

        If KType = 1 Then
            mList.Add(New Point(rc.Right, rc.Top))
            mList.Add(New Point(rc.Left, rc.Top + rc.Height / 2))
            mList.Add(New Point(rc.Right, rc.Bottom))
        ElseIf KType = 2 Then
            mList.Add(New Point(rc.Left, rc.Top))
            mList.Add(New Point(rc.Right, rc.Top + rc.Height / 2))
            mList.Add(New Point(rc.Left, rc.Bottom))
        End If
        ' Other KType values leave the list empty, so no chevron is drawn.
        If mList.Count >= 2 Then e.Graphics.DrawLines(New Pen(Color.FromArgb(20, 20, 20), 1), mList.ToArray)
    End Sub

    ''' <summary>
    ''' Adds the drag's fraction of the trough width to the committed values and stores the clamped
    ''' result in the live ones: a 34 px move on a 171 px trough adds about 0.199, turning a min of
    ''' 0.4 into about 0.599. Between moves both ends, each clamped separately, so a range pushed
    ''' against 0 or 1 shrinks.
    ''' </summary>
    Private Sub changeValues(pDelta As Point)

        Dim delta As Single = pDelta.X / rc_Fader.Width

        For Each wVar As ProgressFaderValueItem In _lstValues
            If mouseInPoint = MouseInPoints.MinPoint Or mouseInPoint = MouseInPoints.Between Then wVar.valueNewMin = MinMax(wVar.valueMin + delta)

            If mouseInPoint = MouseInPoints.MaxPoint Or mouseInPoint = MouseInPoints.Between Then wVar.valueNewMax = MinMax(wVar.valueMax + delta)
        Next
    End Sub

    Private Function MinMax(v As Single) As Single
        If v < 0 Then v = 0
        If v > 1 Then v = 1
        Return v
    End Function

    ''' <summary>
    ''' Copies each item's live values into its committed pair.
    ''' </summary>
    Private Sub ValueToMemValue()
        For Each wVar As ProgressFaderValueItem In _lstValues
            wVar.update()
        Next
    End Sub

    ''' <summary>
    ''' Returns the internal list itself, so the caller's changes affect what is drawn and dragged.
    ''' </summary>
    Public Function Values() As List(Of ProgressFaderValueItem)
        Return _lstValues
    End Function

    ''' <summary>
    ''' Common span: the largest min and the smallest max, starting from 0 and 1. Items 0.2 to 0.7
    ''' and 0.4 to 0.9 give 0.4 to 0.7.
    ''' </summary>
    Private Sub GetInnerArea(ByRef vMin As Single, ByRef vMax As Single)
        vMin = 0.5
        vMax = 0.5

        If _lstValues.Count > 0 Then
            vMin = 0
            vMax = 1
            For Each wVar As ProgressFaderValueItem In _lstValues
                If wVar.valueNewMax < vMax Then
                    vMax = wVar.valueNewMax
                End If
                If wVar.valueNewMin > vMin Then
                    vMin = wVar.valueNewMin
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Overall span: the smallest min and the largest max, starting from the opposite extremes. The
    ''' same items give 0.2 to 0.9.
    ''' </summary>
    Private Sub GetOuterArea(ByRef vMin As Single, ByRef vMax As Single)
        vMin = 0.5
        vMax = 0.5

        If _lstValues.Count > 0 Then
            vMin = 1
            vMax = 0

            For Each wVar As ProgressFaderValueItem In _lstValues
                If wVar.valueNewMax > vMax Then
                    vMax = wVar.valueNewMax
                End If
                If wVar.valueNewMin < vMin Then
                    vMin = wVar.valueNewMin
                End If
            Next
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Keeps hue and saturation and replaces luminosity with V; the return relies on HSLColor
    ''' converting to Color.
    ''' </summary>
    Private Function LuminanceColor(ByVal Color As Color, V As Single) As Color
        Dim hsl As New Globals.GDIHelper.HSLColor(Color)
        hsl.Luminosity = V

        Return hsl
    End Function

    Private Enum MouseInPoints
        None
        MinPoint
        MaxPoint
        Between
    End Enum

    ''' <summary>
    ''' Keeps the fraction Delay of the remaining gap, then snaps to ValueTo within MinDiff so
    ''' equality checks such as OnTimer's see the motion end.
    ''' </summary>
    Public Sub ApproachTo(ByRef Value As Single, ValueTo As Single, Delay As Single, Optional MinDiff As Single = 0.01)
        Value = (Delay * (Value - ValueTo)) + ValueTo

        If Math.Abs(ValueTo - Value) < MinDiff Then Value = ValueTo
    End Sub

    ''' <summary>
    ''' valueNewMin and valueNewMax are the live values drawn and changed during a drag; valueMin
    ''' and valueMax hold the pre-drag values that changeValues adds the mouse delta to, and update
    ''' copies the live pair into them.
    ''' </summary>
    Public Class ProgressFaderValueItem
        Public Sub New(_valueMin As Single, _valueMax As Single, _Tag As Object)
            valueNewMin = _valueMin
            valueNewMax = _valueMax
            update()
            Tag = _Tag
        End Sub

        Public Sub update()
            valueMin = valueNewMin
            valueMax = valueNewMax
        End Sub

        Public Tag As Object
        Public valueMin As Single
        Public valueMax As Single
        Public valueNewMin As Single
        Public valueNewMax As Single
    End Class
End Class

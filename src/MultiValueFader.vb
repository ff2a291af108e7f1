' A Windows Forms control that shows one numeric property of every object in an array as tick
' marks on a ruler between Min and Max, and lets the user edit those values with the mouse. The
' property is found by name through reflection on each object's runtime type. A left drag shifts
' every value by the pointer movement, starting from the values stored at mouse down. A right drag
' sets all values to the pointer position. Dragging one of two small pickers spreads the values
' evenly between a new low and high. Painting computes RulerRect and RangePoints, which the mouse
' handlers then use for pixel-to-value conversion and hit-testing.
Imports Globals
Public Class MultiValueFader

    ''' <summary>
    ''' Raised on every mouse move while a button is held down, and again on release.
    ''' </summary>
    Public Event ValueChange(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Raised only from OnMouseUp, once for each button release over the control, even when nothing
    ''' was dragged.
    ''' </summary>
    Public Event ValueChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Pointer location at the last mouse down; it is the origin for the relative (left-button)
    ''' drag.
    ''' </summary>
    Dim _MouseMemo As Point
    ''' <summary>
    ''' Offset from the press point, with Y negated so that moving the pointer upward gives a
    ''' positive value.
    ''' </summary>
    Dim _MouseDelta As Point
    ''' <summary>
    ''' Current pointer location in client coordinates, used by the right-button drag and by both
    ''' picker drags.
    ''' </summary>
    Dim _MouseAbsolut As Point

    ''' <summary>
    ''' Snapshot of each object's value, in the same order as _Objects. SetDeltaValues adds the drag
    ''' offset to these entries, not to the current values.
    ''' </summary>
    Dim _MemoValue As New List(Of Single)
    ''' <summary>
    ''' StoreOldValues and the set methods start the low at Max and the high at Min, so the first
    ''' value read replaces both.
    ''' </summary>
    Dim _LowestValue As Single = 0
    Dim _HighestValue As Single = 0

    ''' <summary>
    ''' Rebuilt on every paint by DrawHorizontal or DrawVertical, and empty until the first paint.
    ''' All pixel-to-value conversions measure against it.
    ''' </summary>
    Dim RulerRect As Rectangle
    ''' <summary>
    ''' Centres of the low (index 0) and high (index 1) pickers, written by DrawRangePicker and
    ''' hit-tested in OnMouseDown and OnMouseMove.
    ''' </summary>
    Dim RangePoints(1) As Point
    ''' <summary>
    ''' Half the side of the square picker box; 3 gives a 6 by 6 pixel hit and draw area.
    ''' </summary>
    Dim pickerRadius As Integer = 3

    ''' <summary>
    ''' 0 means a value drag, 1 the low picker and 2 the high picker. Set at mouse down; if both
    ''' boxes contain the point, 2 wins because it is tested second.
    ''' </summary>
    Dim _MouseOnPickerID As Integer = 0

    Public Sub New()
        InitializeComponent()

        ' Owner painting with a repaint on resize and double buffering, so the control is fully
        ' redrawn in OnPaint without flicker.
        Me.SetStyle(ControlStyles.UserPaint _
           Or ControlStyles.ResizeRedraw _
           Or ControlStyles.SupportsTransparentBackColor _
           Or ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()

        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' In vertical mode Min is drawn at the bottom and Max at the top.
    ''' </summary>
    Dim _Orientation As Orientation = Orientation.Vertical
    Public Property Orientation As Windows.Forms.Orientation
        Get
            Return _Orientation
        End Get
        Set(value As Windows.Forms.Orientation)
            _Orientation = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Controls whether the pickers are drawn, hit-tested and given the cross cursor.
    ''' </summary>
    Dim _AllowChangeRange As Boolean = True
    Public Property AllowChangeRange As Boolean
        Get
            Return _AllowChangeRange
        End Get
        Set(value As Boolean)
            _AllowChangeRange = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Name of the property that is read and written on each object. Its boxed value is converted
    ''' to Single, so it should hold a numeric type.
    ''' </summary>
    Dim _DisplayProperty As String
    Public Property DisplayProperty As String
        Get
            Return _DisplayProperty
        End Get
        Set(value As String)
            _DisplayProperty = value
            Me.Invalidate()
        End Set
    End Property

    Dim _Objects() As Object
    ''' <summary>
    ''' The setter casts the value to Object(), so anything other than an object array or Nothing
    ''' fails the cast. It then snapshots the values and the range at once.
    ''' </summary>
    Public Property Objects As Object
        Get
            Return _Objects
        End Get
        Set(value As Object)
            _Objects = CType(value, Object())
            StoreOldValues()
            Me.Invalidate()
        End Set
    End Property

    Dim _Min As Single = 0
    ''' <summary>
    ''' Changing Min or Max does not call StoreOldValues, so the stored low and high are only
    ''' re-clamped at the next mouse down or Objects assignment. The clamps and the ruler mapping
    ''' expect Max to be above Min.
    ''' </summary>
    Public Property Min As Single
        Get
            Return _Min
        End Get
        Set(value As Single)
            _Min = value
            Me.Invalidate()
        End Set
    End Property

    Dim _Max As Single = 1
    Public Property Max As Single
        Get
            Return _Max
        End Get
        Set(value As Single)
            _Max = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Toggles the dark fill and the inner drop shadow behind the ruler.
    ''' </summary>
    Dim _DrawBackground As Boolean = True
    Public Property DrawBackground As Boolean
        Get
            Return _DrawBackground
        End Get
        Set(value As Boolean)
            _DrawBackground = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Returns the low end as last computed by StoreOldValues, a picker drag, or a value drag.
    ''' </summary>
    Public Function GetRangeLow() As Single
        Return Me._LowestValue
    End Function
    Public Function GetRangeHigh() As Single
        Return Me._HighestValue
    End Function
    ''' <summary>
    ''' Used for the range fill gradient and the knob glow; nothing shown here changes it.
    ''' </summary>
    Dim _HighlightColor As Color = SystemColors.Highlight

    ''' <summary>
    ''' Snapshots the values on every press, so a following left drag is measured against the values
    ''' at press time. Picker hit-testing uses RangePoints from the last paint.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        _MouseMemo = e.Location

        StoreOldValues()

        ' Reset first, so a press outside both pickers, or with any button other than the left,
        ' becomes a value drag.
        _MouseOnPickerID = 0
        If (e.Button = Windows.Forms.MouseButtons.Left And _AllowChangeRange) Then
            If _Objects IsNot Nothing Then
                ' Pickers only exist with at least two objects, because the range spread divides
                ' by Count - 1.
                If _Objects.Count >= 2 Then
                    Dim PickerRect0 As New Drawing.Rectangle(RangePoints(0).X - pickerRadius, RangePoints(0).Y - pickerRadius, 2 * pickerRadius, 2 * pickerRadius)
                    Dim PickerRect1 As New Drawing.Rectangle(RangePoints(1).X - pickerRadius, RangePoints(1).Y - pickerRadius, 2 * pickerRadius, 2 * pickerRadius)
                    If PickerRect0.Contains(e.Location) Then
                        _MouseOnPickerID = 1
                    End If
                    If PickerRect1.Contains(e.Location) Then
                        _MouseOnPickerID = 2
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        Dim mouseCursor As Cursor = Cursors.Default
        ' With no button held, only the cursor shape changes: a cross over either picker.
        If (e.Button = Windows.Forms.MouseButtons.None And _AllowChangeRange) Then
            If _Objects IsNot Nothing Then
                If _Objects.Count >= 2 Then
                    Dim PickerRect0 As New Drawing.Rectangle(RangePoints(0).X - pickerRadius, RangePoints(0).Y - pickerRadius, 2 * pickerRadius, 2 * pickerRadius)
                    Dim PickerRect1 As New Drawing.Rectangle(RangePoints(1).X - pickerRadius, RangePoints(1).Y - pickerRadius, 2 * pickerRadius, 2 * pickerRadius)
                    If PickerRect0.Contains(e.Location) Then
                        mouseCursor = Cursors.Cross
                    End If
                    If PickerRect1.Contains(e.Location) Then
                        mouseCursor = Cursors.Cross
                    End If
                End If
            End If
        End If

        ' The mode chosen at mouse down decides what the drag does.
        If e.Button <> Windows.Forms.MouseButtons.None Then
            If _MouseOnPickerID = 0 Then
                ' Example: press at (50,100), move to (50,80); the delta becomes (0,20) after
                ' negation, so an upward drag is positive.
                _MouseDelta = e.Location - _MouseMemo
                _MouseDelta.Y = _MouseDelta.Y * -1
                _MouseAbsolut = e.Location

                ' Left shifts the values relative to the snapshot and right sets them to an
                ' absolute position. Any other button changes no values, but still repaints and
                ' raises ValueChange.
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    ChangeValues(False)
                End If
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    ChangeValues(True)
                End If

                Me.Invalidate()

                RaiseEvent ValueChange(Me, New EventArgs)

            ElseIf _MouseOnPickerID = 1 Then
                ' Picker drags use the absolute pointer position, not the offset from the press
                ' point.
                _MouseAbsolut = e.Location
                ChangeMinRange()

                Me.Invalidate()

                RaiseEvent ValueChange(Me, New EventArgs)

            ElseIf _MouseOnPickerID = 2 Then
                _MouseAbsolut = e.Location
                ChangeMaxRange()

                Me.Invalidate()

                RaiseEvent ValueChange(Me, New EventArgs)
            End If
        End If

        ' Set on every move, so the cursor returns to the default once the pointer leaves a
        ' picker.
        Cursor.Current = mouseCursor
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        RaiseEvent ValueChange(Me, New EventArgs)
        RaiseEvent ValueChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Rebuilds the snapshot list so its indices line up with the current _Objects. It also
    ''' recomputes the low and high from the values read.
    ''' </summary>
    Private Sub StoreOldValues()
        If Me._Objects IsNot Nothing Then
            _HighestValue = _Min
            _LowestValue = _Max
            _MemoValue = New List(Of Single)
            For Each Item In Me._Objects
                ' Looked up per item, so objects of different types work as long as they share the
                ' property name.
                Dim Prop As Reflection.PropertyInfo = Item.GetType.GetProperty(Me._DisplayProperty)
                If Prop IsNot Nothing AndAlso Prop.PropertyType.IsValueType Then

                    Dim val As Single = Prop.GetValue(Item)
                    _MemoValue.Add(val)

                    If val > _HighestValue Then
                        _HighestValue = val
                    End If
                    If val < _LowestValue Then
                        _LowestValue = val
                    End If

                Else
                    ' An object that cannot be read keeps its place with an entry that is not
                    ' written back.
                    _MemoValue.Add(0)
                End If
            Next


            ' The range is clamped into Min..Max. Example: Min 0, Max 1, values 1.4 and -0.2 give
            ' low 0 and high 1. If no object is readable, low stays at Max and high at Min.
            If _HighestValue > _Max Then
                _HighestValue = _Max
            End If
            If _HighestValue < _Min Then
                _HighestValue = _Min
            End If
            If _LowestValue > _Max Then
                _LowestValue = _Max
            End If
            If _LowestValue < _Min Then
                _LowestValue = _Min
            End If
        End If
    End Sub
    ''' <summary>
    ''' Converts the pointer to a value on the ruler. The right button passes the result on; the
    ''' left button passes the pixel count to SetDeltaValues.
    ''' </summary>
    Private Sub ChangeValues(ByVal Absolut As Boolean)
        If Me._Objects IsNot Nothing Then

            Dim ControlPixel As Integer = 0
            Dim MousePixel As Integer = 0

            Dim MousePoint As Point = _MouseDelta
            If Absolut Then MousePoint = _MouseAbsolut


            Dim RulerOffset As Integer = 0
            ' Vertical mode measures along Y against the ruler height; horizontal mode measures
            ' along X against the width.
            If _Orientation = Orientation.Vertical Then
                ControlPixel = RulerRect.Height
                MousePixel = MousePoint.Y
                RulerOffset = RulerRect.Top
            End If
            If _Orientation = Orientation.Horizontal Then
                ControlPixel = RulerRect.Width
                MousePixel = MousePoint.X
                RulerOffset = RulerRect.Left
            End If

            ' Example: Min 0, Max 10, vertical ruler with Top 5 and Height 100, pointer Y 30:
            ' 10/100*(30-5)+0 = 2.5.
            Dim newValue As Single = (_Max - _Min) / ControlPixel * (MousePixel - RulerOffset) + _Min

            ' Clamping before the vertical inversion keeps the inverted value inside Min..Max as
            ' well.
            If newValue < _Min Then newValue = _Min
            If newValue > _Max Then newValue = _Max

            If _Orientation = Orientation.Vertical Then
                ' Flips the axis so the top of the ruler is Max. The example value of 2.5 becomes
                ' 10-2.5+0 = 7.5.
                newValue = (_Max - newValue) + _Min
            End If

            If Absolut Then
                SetAbsolutValues(newValue)
            Else
                ' SetDeltaValues receives only the pixel count and does its own scaling.
                SetDeltaValues(MousePixel)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves the low end to the pointer, pushes the high end up if the two cross, and rewrites
    ''' every object's value evenly spaced from low to high by array index.
    ''' </summary>
    Private Sub ChangeMinRange()

        Dim ControlPixel As Integer = 0
        Dim MousePixel As Integer = 0

        Dim MousePoint As Point = _MouseAbsolut

        Dim RulerOffset As Integer = 0
        If _Orientation = Orientation.Vertical Then
            ControlPixel = RulerRect.Height
            ' Vertical picker positions are measured from the control's bottom edge, matching the
            ' frame DrawRangePicker uses to place the pickers.
            MousePixel = Me.Height - MousePoint.Y
            RulerOffset = RulerRect.Top
        End If
        If _Orientation = Orientation.Horizontal Then
            ControlPixel = RulerRect.Width
            MousePixel = MousePoint.X
            RulerOffset = RulerRect.Left
        End If

        Dim newValue As Single = (_Max - _Min) / ControlPixel * (MousePixel - RulerOffset) + _Min

        ' Half the knob width converted to value units. Example: Min 0, Max 10, ruler 100 px, knob
        ' 12 px wide gives 10/100*12/2 = 0.6. The low picker is drawn half a knob outside the
        ' range end, so this offset is added back.
        Dim KnopRadius As Single = (_Max - _Min) / ControlPixel * Me.GetKnopRect(0).Width / 2.0F

        newValue = newValue + KnopRadius

        If newValue > _Max Then newValue = _Max
        If newValue < _Min Then newValue = _Min

        _LowestValue = newValue
        ' Keeps low no greater than high.
        If _LowestValue > _HighestValue Then _HighestValue = _LowestValue

        ' Example: low 2, high 8, four objects gives a step of 2 and values 2, 4, 6, 8. Count is
        ' at least 2 here, because only then can a picker be hit.
        Dim DeltaRange As Single = (_HighestValue - _LowestValue) / (Me._Objects.Count - 1)

        For Index = 0 To Me._Objects.Count - 1
            Dim Item = Me._Objects(Index)

            Dim Prop As Reflection.PropertyInfo = Item.GetType.GetProperty(Me._DisplayProperty)
            ' Unlike StoreOldValues, this checks only that the property exists.
            If Prop IsNot Nothing Then

                Dim newRangeValue As Single = (Index * DeltaRange) + _LowestValue

                Prop.SetValue(Item, newRangeValue)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirror of ChangeMinRange for the high end. The half-knob offset is subtracted because the
    ''' high picker sits half a knob beyond the range end.
    ''' </summary>
    Private Sub ChangeMaxRange()

        Dim ControlPixel As Integer = 0
        Dim MousePixel As Integer = 0

        Dim MousePoint As Point = _MouseAbsolut

        Dim RulerOffset As Integer = 0
        If _Orientation = Orientation.Vertical Then
            ControlPixel = RulerRect.Height
            MousePixel = Me.Height - MousePoint.Y
            RulerOffset = RulerRect.Top
        End If
        If _Orientation = Orientation.Horizontal Then
            ControlPixel = RulerRect.Width
            MousePixel = MousePoint.X
            RulerOffset = RulerRect.Left
        End If

        Dim newValue As Single = (_Max - _Min) / ControlPixel * (MousePixel - RulerOffset) + _Min

        Dim KnopRadius As Single = (_Max - _Min) / ControlPixel * Me.GetKnopRect(0).Width / 2.0F

        newValue = newValue - KnopRadius

        If newValue > _Max Then newValue = _Max
        If newValue < _Min Then newValue = _Min

        _HighestValue = newValue
        ' Pulls the low end down if the high end drags past it, so the spread step never goes
        ' negative.
        If _HighestValue < _LowestValue Then _LowestValue = _HighestValue

        Dim DeltaRange As Single = (_HighestValue - _LowestValue) / (Me._Objects.Count - 1)

        For Index = 0 To Me._Objects.Count - 1
            Dim Item = Me._Objects(Index)

            Dim Prop As Reflection.PropertyInfo = Item.GetType.GetProperty(Me._DisplayProperty)
            If Prop IsNot Nothing Then

                Dim newRangeValue As Single = (Index * DeltaRange) + _LowestValue

                Prop.SetValue(Item, newRangeValue)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the same value to every object that has the property. The low and high then both
    ''' equal that value, or stay at Max and Min if no object had it.
    ''' </summary>
    Private Sub SetAbsolutValues(ByVal valueNew As Single)

        _HighestValue = _Min
        _LowestValue = _Max
        For Each Item In Me._Objects
            Dim Prop As Reflection.PropertyInfo = Item.GetType.GetProperty(Me._DisplayProperty)
            If Not Prop Is Nothing Then
                Prop.SetValue(Item, valueNew)

                If valueNew > _HighestValue Then
                    _HighestValue = valueNew
                End If
                If valueNew < _LowestValue Then
                    _LowestValue = valueNew
                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' Each new value is its snapshot value plus one shared offset, clamped on its own. Because the
    ''' snapshot is used, values that hit a limit spread out again when the drag turns back.
    ''' </summary>
    Private Sub SetDeltaValues(ByVal pxMouseDelta As Integer)
        _HighestValue = _Min
        _LowestValue = _Max

        ' Pixel span along the drag axis, matching the axis ChangeValues measured.
        Dim pixelnum As Integer = RulerRect.Width
        If _Orientation = Orientation.Vertical Then
            pixelnum = RulerRect.Height
        End If

        ' Example: Min 0, Max 10, ruler height 100, delta 20 px gives +2.0 for every object.
        Dim deltaValue As Single = (_Max - _Min) / pixelnum * pxMouseDelta

        For Index = 0 To Me._Objects.Count - 1
            Dim Item = Me._Objects(Index)
            ' Relies on _MemoValue having one entry per object, which StoreOldValues guarantees
            ' for the current array. The placeholder entries are never written, because the same
            ' value-type test below fails for them.
            Dim newValue As Single = _MemoValue(Index) + deltaValue
            If newValue < _Min Then newValue = _Min
            If newValue > _Max Then newValue = _Max

            Dim Prop As Reflection.PropertyInfo = Item.GetType.GetProperty(Me._DisplayProperty)
            If Prop IsNot Nothing AndAlso Prop.PropertyType.IsValueType Then

                Prop.SetValue(Item, newValue)

                If newValue > _HighestValue Then
                    _HighestValue = newValue
                End If
                If newValue < _LowestValue Then
                    _LowestValue = newValue
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws the background, then the orientation-specific ruler. That drawing also refreshes
    ''' RulerRect and RangePoints for the mouse handlers.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim rect As Rectangle = Me.ClientRectangle
        If _DrawBackground Then
            Dim backBrush As New SolidBrush(Color.FromArgb(30, 30, 30))
            e.Graphics.FillRectangle(backBrush, rect)

            GDIHelper.GDITools.DrawInnerDropShadow(Color.FromArgb(128, 10, 10, 10), 5, rect, e.Graphics, Nothing)
        End If

        If _Orientation = Windows.Forms.Orientation.Horizontal Then
            DrawHorizontal(e)
        Else
            DrawVertical(e)
        End If

    End Sub
    ''' <summary>
    ''' The ruler is inset by half the knob size at each end, so a knob drawn at Min or Max stays
    ''' inside the control.
    ''' </summary>
    Private Sub DrawHorizontal(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim rect As Rectangle = Me.ClientRectangle
        Dim ControlRulerWidth As Integer = 8
        Dim ControlKnopSize As Integer = rect.Height - 2
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        'Ruler
        RulerRect = New Rectangle(rect.X + ControlKnopSize / 2, rect.Y + (rect.Height - ControlRulerWidth) / 2, rect.Width - 1 - ControlKnopSize, ControlRulerWidth)
        ' Nothing is drawn when the control is too narrow for a ruler.
        If RulerRect.Width > 0 Then

            Dim RulerPath As Drawing2D.GraphicsPath = GDIHelper.RoundedRectangle.Create(RulerRect, 4)
            Dim RulerBrush As New Drawing2D.LinearGradientBrush(RulerRect, Color.FromArgb(10, 10, 10), Color.FromArgb(30, 30, 30), Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillPath(RulerBrush, RulerPath)

            Dim DeltaValue As Single = _Max - _Min

            ' Example: ruler Left 15, Width 200, Min 0, Max 10, low 2.5 gives 200/10*2.5+15 = 65.
            Dim rangeLowPosition As Integer = RulerRect.Width / DeltaValue * (_LowestValue - _Min) + RulerRect.Left
            Dim rangeHighPosition As Single = RulerRect.Width / DeltaValue * (_HighestValue - _Min) + RulerRect.Left

            Dim fillRect As New Rectangle(rangeLowPosition, RulerRect.Y, rangeHighPosition - rangeLowPosition, RulerRect.Height)

            Dim interpolationColors As New Drawing2D.ColorBlend

            Dim HighColor As Color = SystemColors.ControlDarkDark
            If Me.Enabled Then
                HighColor = _HighlightColor
            End If

            interpolationColors.Positions = New Single() {0.0F, 0.5F, 1.0F}
            ' Three-stop gradient of the highlight colour (dark grey when disabled), with
            ' luminance 0.2, 0.7 and 0.4 from one edge through the middle to the other.
            interpolationColors.Colors = New Color() {LuminanceColor(HighColor, 0.2), LuminanceColor(HighColor, 0.7), LuminanceColor(HighColor, 0.4)}


            ' A positive width means the values differ enough to draw a band with one tick per
            ' object. Otherwise they collapse to one spot, which gets a widened band and a knob.
            If fillRect.Width > 0 Then

                Dim FillBrush As New Drawing2D.LinearGradientBrush(fillRect, _HighlightColor, Color.White, Drawing2D.LinearGradientMode.Vertical)
                FillBrush.InterpolationColors = interpolationColors
                ' Clipping to the rounded ruler path makes the fill follow its corners.
                e.Graphics.SetClip(RulerPath)
                e.Graphics.FillRectangle(FillBrush, fillRect)
                e.Graphics.ResetClip()

                For Each Item In Me._Objects
                    Dim Prop As Reflection.PropertyInfo = Item.GetType.GetProperty(Me._DisplayProperty)
                    If Not Prop Is Nothing Then

                        Dim val As Single = Prop.GetValue(Item)

                        ' Same linear mapping as the range ends, so each tick lies inside the
                        ' filled band.
                        Dim xPosition As Single = RulerRect.Width / DeltaValue * (val - _Min) + RulerRect.Left

                        e.Graphics.DrawLine(SystemPens.ControlText, xPosition, RulerRect.Top, xPosition, RulerRect.Bottom)

                    End If
                Next

                Dim Shadingbrush As New Drawing2D.LinearGradientBrush(Rectangle.Inflate(RulerRect, 0, 1), SystemColors.ControlDarkDark, SystemColors.ControlLightLight, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.DrawPath(New Pen(Shadingbrush, 1), RulerPath)

                DrawRangePicker(e.Graphics)

            Else

                ' The shared position of the collapsed values, kept before the band is widened by
                ' 10 px on each side.
                Dim _BiggerRangeStart As Single = rangeLowPosition
                rangeLowPosition = rangeLowPosition - 10
                rangeHighPosition = rangeHighPosition + 10

                Dim _BiggerFill As New Rectangle(rangeLowPosition, RulerRect.Y, rangeHighPosition - rangeLowPosition, RulerRect.Height)
                Dim BiggerFillBrush As New Drawing2D.LinearGradientBrush(_BiggerFill, _HighlightColor, Color.White, Drawing2D.LinearGradientMode.Vertical)
                BiggerFillBrush.InterpolationColors = interpolationColors
                e.Graphics.SetClip(RulerPath)
                e.Graphics.FillRectangle(BiggerFillBrush, _BiggerFill)
                e.Graphics.ResetClip()

                e.Graphics.DrawLine(SystemPens.ControlText, _BiggerRangeStart, RulerRect.Top, _BiggerRangeStart, RulerRect.Bottom)

                Dim Shadingbrush As New Drawing2D.LinearGradientBrush(Rectangle.Inflate(RulerRect, 0, 1), SystemColors.ControlDarkDark, SystemColors.ControlLightLight, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.DrawPath(New Pen(Shadingbrush, 1), RulerPath)


                ' The knob is drawn only in the collapsed case, marking the single common value.
                DrawKnop(e.Graphics, _BiggerRangeStart)

                DrawRangePicker(e.Graphics)


            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of DrawHorizontal with the axis flipped, so Min is at the bottom.
    ''' </summary>
    Private Sub DrawVertical(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim rect As Rectangle = Me.ClientRectangle
        Dim ControlRulerWidth As Integer = 8
        Dim ControlKnopSize As Integer = rect.Width - 2
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        'Ruler
        RulerRect = New Rectangle(rect.X + (rect.Width - ControlRulerWidth) / 2, rect.Y + ControlKnopSize / 2, ControlRulerWidth, rect.Height - 1 - ControlKnopSize)
        If RulerRect.Width > 0 And RulerRect.Height > 0 Then
            Dim RulerPath As Drawing2D.GraphicsPath = GDIHelper.RoundedRectangle.Create(RulerRect, 4)
            Dim RulerBrush As New Drawing2D.LinearGradientBrush(RulerRect, Color.FromArgb(10, 10, 10), Color.FromArgb(30, 30, 30), Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillPath(RulerBrush, RulerPath)

            Dim DeltaValue As Single = _Max - _Min

            ' Example: ruler Top 5, Height 100, Min 0, Max 10, value 2.5 gives 100-25+5 = 80, so
            ' higher values sit nearer the top.
            Dim rangeLowPosition As Integer = RulerRect.Height - RulerRect.Height / DeltaValue * (_LowestValue - _Min) + RulerRect.Top
            Dim rangeHighPosition As Single = RulerRect.Height - RulerRect.Height / DeltaValue * (_HighestValue - _Min) + RulerRect.Top

            ' The fill runs downward from the high position (smaller Y) to the low position.
            Dim fillRect As New Rectangle(RulerRect.X, rangeHighPosition, RulerRect.Width, rangeLowPosition - rangeHighPosition)

            Dim interpolationColors As New Drawing2D.ColorBlend

            Dim HighColor As Color = SystemColors.ControlDarkDark
            If Me.Enabled Then
                HighColor = _HighlightColor
            End If

            interpolationColors.Positions = New Single() {0.0F, 0.5F, 1.0F}
            interpolationColors.Colors = New Color() {LuminanceColor(HighColor, 0.2), LuminanceColor(HighColor, 0.7), LuminanceColor(HighColor, 0.4)}


            ' Same split as the horizontal case: ticks for a spread range, a widened band and a
            ' knob for collapsed values.
            If fillRect.Height > 0 Then

                Dim FillBrush As New Drawing2D.LinearGradientBrush(fillRect, _HighlightColor, Color.White, Drawing2D.LinearGradientMode.Horizontal)
                FillBrush.InterpolationColors = interpolationColors
                e.Graphics.SetClip(RulerPath)
                e.Graphics.FillRectangle(FillBrush, fillRect)
                e.Graphics.ResetClip()

                For Each Item In Me._Objects
                    Dim Prop As Reflection.PropertyInfo = Item.GetType.GetProperty(Me._DisplayProperty)
                    If Not Prop Is Nothing Then

                        Dim val As Single = Prop.GetValue(Item)

                        Dim yPosition As Single = RulerRect.Height - RulerRect.Height / DeltaValue * (val - _Min) + RulerRect.Top

                        e.Graphics.DrawLine(SystemPens.ControlText, RulerRect.Left, yPosition, RulerRect.Right, yPosition)

                    End If
                Next

                Dim Shadingbrush As New Drawing2D.LinearGradientBrush(Rectangle.Inflate(RulerRect, 1, 0), SystemColors.ControlDarkDark, SystemColors.ControlLightLight, Drawing2D.LinearGradientMode.Horizontal)
                e.Graphics.DrawPath(New Pen(Shadingbrush, 1), RulerPath)

                DrawRangePicker(e.Graphics)


            Else

                ' When collapsed, the high and low positions coincide, so either can mark the
                ' knob.
                Dim _BiggerRangeStart As Single = rangeHighPosition
                rangeHighPosition = rangeHighPosition - 10
                rangeLowPosition = rangeLowPosition + 10

                Dim _BiggerFill As New Rectangle(RulerRect.X, rangeHighPosition, RulerRect.Width, rangeLowPosition - rangeHighPosition)
                Dim BiggerFillBrush As New Drawing2D.LinearGradientBrush(_BiggerFill, _HighlightColor, Color.White, Drawing2D.LinearGradientMode.Horizontal)
                BiggerFillBrush.InterpolationColors = interpolationColors
                e.Graphics.SetClip(RulerPath)
                e.Graphics.FillRectangle(BiggerFillBrush, _BiggerFill)
                e.Graphics.ResetClip()

                e.Graphics.DrawLine(SystemPens.ControlText, RulerRect.Left, _BiggerRangeStart, RulerRect.Right, _BiggerRangeStart)

                Dim Shadingbrush As New Drawing2D.LinearGradientBrush(Rectangle.Inflate(RulerRect, 1, 0), SystemColors.ControlDarkDark, SystemColors.ControlLightLight, Drawing2D.LinearGradientMode.Horizontal)
                e.Graphics.DrawPath(New Pen(Shadingbrush, 1), RulerPath)


                DrawKnop(e.Graphics, _BiggerRangeStart)

                DrawRangePicker(e.Graphics)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps hue and saturation and replaces only the luminosity, relying on HSLColor converting
    ''' back to Color.
    ''' </summary>
    Private Function LuminanceColor(ByVal Color As Color, ByVal V As Single) As Color
        Dim HLS As New GDIHelper.HSLColor(Color)
        HLS.Luminosity = V
        Return HLS
    End Function
    ''' <summary>
    ''' The knob is a square whose side is the cross-axis size minus 8, centred across the control
    ''' and centred on KnopPos along the axis. Example: horizontal, height 30, KnopPos 100 gives a
    ''' 22 px square at (89, 4). The range handlers use only its size.
    ''' </summary>
    Private Function GetKnopRect(ByVal KnopPos As Single) As Rectangle
        Dim rect As Rectangle = Me.ClientRectangle
        Dim ControlKnopSize As Integer = 0
        If _Orientation = Windows.Forms.Orientation.Horizontal Then
            ControlKnopSize = rect.Height - 8
        Else
            ControlKnopSize = rect.Width - 8
        End If

        Dim bounds As New Rectangle(rect.Width / 2 - ControlKnopSize / 2, KnopPos - ControlKnopSize / 2, ControlKnopSize, ControlKnopSize)
        If _Orientation = Windows.Forms.Orientation.Horizontal Then
            bounds = New Rectangle(KnopPos - ControlKnopSize / 2, rect.Height / 2 - ControlKnopSize / 2, ControlKnopSize, ControlKnopSize)
        End If
        Return bounds
    End Function
    ''' <summary>
    ''' Layers are painted back to front: a dark shadow offset 5 px down-right, the highlight glow,
    ''' the light inner disc, then two outlines.
    ''' </summary>
    Private Sub DrawKnop(ByVal g As Graphics, ByVal KnopPos As Single)

        Dim bounds As Rectangle = GetKnopRect(KnopPos)

        Dim Depth As Single = 0.0F
        ' Depth sets the glow alpha to 0.2*255 = 51 when enabled and 0 when disabled, so a
        ' disabled knob shows no colour.
        If Me.Enabled Then Depth = 0.2F

        Dim InnerDistance As Integer = 5
        ' The inner disc is inset 5 px on every side of the outer bounds.
        Dim InnerBounds As Rectangle = New Rectangle(bounds.X + InnerDistance, bounds.Y + InnerDistance, bounds.Width - 2 * InnerDistance, bounds.Height - 2 * InnerDistance)

        'GradientBackground for the InnerCircle
        Dim InnerPath As New Drawing2D.GraphicsPath()
        InnerPath.AddEllipse(InnerBounds)
        Dim InnerBrush As New Drawing2D.PathGradientBrush(InnerPath)
        ' The gradient centre is shifted 5 px up and left of the knob centre, so the disc looks
        ' lit from the top left.
        InnerBrush.CenterPoint = New Point(bounds.Left + bounds.Width / 2 - InnerDistance, bounds.Top + bounds.Height / 2 - InnerDistance)
        InnerBrush.CenterColor = SystemColors.ControlLightLight
        InnerBrush.SurroundColors = {SystemColors.Control}
        InnerBrush.FocusScales = New PointF(0.0F, 0.0F)

        'Gradient Shadow
        Dim OutPath As New Drawing2D.GraphicsPath()
        OutPath.AddEllipse(bounds)
        Dim OutBrush As New Drawing2D.PathGradientBrush(OutPath)
        OutBrush.CenterPoint = New PointF(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2)
        OutBrush.CenterColor = Color.FromArgb(Depth * 255, _HighlightColor)
        OutBrush.SurroundColors = {Color.FromArgb(0, _HighlightColor)}
        OutBrush.FocusScales = New PointF(0.0F, 0.0F)

        Dim OutInterpolationColors As New Drawing2D.ColorBlend()
        OutInterpolationColors.Positions = New Single() {0.0F, 0.7F, 1.0F}
        OutInterpolationColors.Colors = New Color() {Color.FromArgb(0, LuminanceColor(_HighlightColor, 0.8)), Color.FromArgb(Depth * 255, _HighlightColor), Color.FromArgb(Depth * 255, _HighlightColor)}
        OutBrush.InterpolationColors = OutInterpolationColors

        'DrawBrush for Inner
        Dim Penbrush As New Drawing2D.LinearGradientBrush(Rectangle.Inflate(InnerBounds, 0, 1), SystemColors.ControlLightLight, SystemColors.ControlDarkDark, Drawing2D.LinearGradientMode.Vertical)

        'DrawBrushHover for Outer with hover
        Dim ShadingBounds As New Rectangle(InnerBounds.X + 5, InnerBounds.Y + 5, InnerBounds.Width, InnerBounds.Height)
        Dim ShadingOutPath As New Drawing2D.GraphicsPath()
        ShadingOutPath.AddEllipse(ShadingBounds)
        Dim ShadingOutBrush As New Drawing2D.PathGradientBrush(ShadingOutPath)
        ShadingOutBrush.CenterPoint = New Point(bounds.Left + bounds.Width / 2 - InnerDistance, bounds.Top + bounds.Height / 2 - InnerDistance)
        ShadingOutBrush.CenterColor = Color.Black
        ShadingOutBrush.SurroundColors = {Color.FromArgb(0, 0, 0, 0)}
        ShadingOutBrush.FocusScales = New PointF(0.0F, 0.0F)
        g.FillEllipse(ShadingOutBrush, ShadingBounds)

        'Draw Outer
        g.FillEllipse(OutBrush, bounds)
        'Draw Inner
        g.FillEllipse(InnerBrush, InnerBounds)
        g.DrawEllipse(New Pen(Penbrush, 1), InnerBounds)

        'Draw Outer with hover
        g.DrawEllipse(New Pen(Color.FromArgb(Depth * 255, _HighlightColor), 1), InnerBounds)

    End Sub
    ''' <summary>
    ''' Drawn only when range editing is allowed and there are at least two objects. Each picker is
    ''' placed half a knob beyond its range end, and the centres are stored in RangePoints for
    ''' hit-testing.
    ''' </summary>
    Private Sub DrawRangePicker(ByVal g As Graphics)
        If _Objects IsNot Nothing Then
            If Not (Not _AllowChangeRange Or Me._Objects.Count < 2) Then
                Dim bounds As Rectangle = GetKnopRect(0)

                If _Orientation = Orientation.Horizontal Then

                    ' Example: ruler Left 15, Width 200, Min 0, Max 10, low 2, knob 22 px wide
                    ' gives 40+15-11 = 44.
                    Dim rangeLowPosition As Integer = RulerRect.Width / (_Max - _Min) * (_LowestValue - _Min) + RulerRect.Left - bounds.Width / 2
                    RangePoints(0) = New Point(rangeLowPosition, bounds.Top + bounds.Height / 2)

                    Dim rangeHighPosition As Integer = RulerRect.Width / (_Max - _Min) * (_HighestValue - _Min) + RulerRect.Left + bounds.Width / 2
                    RangePoints(1) = New Point(rangeHighPosition, bounds.Top + bounds.Height / 2)


                    Dim PickerRect0 As New Drawing.Rectangle(rangeLowPosition - pickerRadius, RangePoints(0).Y - pickerRadius, 2 * pickerRadius, 2 * pickerRadius)
                    Dim PickerRect1 As New Drawing.Rectangle(rangeHighPosition - pickerRadius, RangePoints(1).Y - pickerRadius, 2 * pickerRadius, 2 * pickerRadius)

                    g.FillEllipse(Brushes.Red, PickerRect0)
                    g.FillEllipse(Brushes.Red, PickerRect1)

                ElseIf _Orientation = Orientation.Vertical Then

                    ' The inner expression counts from the bottom edge. Subtracting it from
                    ' Me.Height turns it into a screen Y, and ChangeMinRange and ChangeMaxRange
                    ' undo this with Me.Height - Y.
                    Dim rangeLowPosition As Integer = Me.Height - (RulerRect.Height / (_Max - _Min) * (_LowestValue - _Min) + RulerRect.Top - bounds.Height / 2)
                    RangePoints(0) = New Point(bounds.Left + bounds.Width / 2, rangeLowPosition)

                    Dim rangeHighPosition As Integer = Me.Height - (RulerRect.Height / (_Max - _Min) * (_HighestValue - _Min) + RulerRect.Top + bounds.Height / 2)
                    RangePoints(1) = New Point(bounds.Left + bounds.Width / 2, rangeHighPosition)

                    Dim PickerRect0 As New Drawing.Rectangle(RangePoints(0).X - pickerRadius, rangeLowPosition - pickerRadius, 2 * pickerRadius, 2 * pickerRadius)
                    Dim PickerRect1 As New Drawing.Rectangle(RangePoints(1).X - pickerRadius, rangeHighPosition - pickerRadius, 2 * pickerRadius, 2 * pickerRadius)

                    g.FillEllipse(Brushes.Red, PickerRect0)
                    g.FillEllipse(Brushes.Red, PickerRect1)

                End If
            End If
        End If
    End Sub

End Class

' Draws a caption and a formatted number on one user control, and lets the user change that number
' in three ways: dragging vertically with a mouse button held, double-clicking to open TextBox1 as
' an inline editor, or setting the Value property. The stored _Value is kept between MinValue and
' MaxValue. What is shown is _Value plus ValueOffset, or a converted value when UseMeasurement is
' on. Property setters mostly store and Invalidate, and OnPaint rebuilds all text each time
' through PaintCaption and PaintValue. The mouse handlers share MemPoint, CurPoint and
' ValueWasMoved, so MouseDown must come before MouseMove and MouseUp for dragging and the cursor
' restore to work.
Imports Globals

''' <summary>
''' Marks AfterChangeValue as the default event, so double-clicking the control in the Windows Forms
''' designer wires a handler for it.
''' </summary>
<System.ComponentModel.DefaultEvent("AfterChangeValue")> _
Public Class InputLabel
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised on every drag MouseMove while a button is held, even when that step left the value
    ''' unchanged, and once on a numeric Enter in the editor.
    ''' </summary>
    Public Event AfterChangeValue(ByVal sender As Object)
    ''' <summary>
    ''' Raised once when a drag that actually changed the value ends on MouseUp, and on a numeric
    ''' Enter in the editor; commits made by LostFocus never raise it.
    ''' </summary>
    Public Event AfterValueWasChanged(ByVal Sender As Object)
    ''' <summary>
    ''' Raised at the start of every double-click, before AllowInputAfterDoubleClick is read, so a
    ''' handler can still turn editing off for that same click.
    ''' </summary>
    Public Event BeforeDoubleClick(ByVal sender As Object)

    ''' <summary>Col MouseDown si memorizzano qua le coordinate dell'ultimo MouseButton.</summary>
    Dim MemPoint As System.Drawing.Point
    ''' <summary>Col MouseDown si memorizzano qua le coordinate del vecchio cursore</summary>
    Dim CurPoint As System.Drawing.Point


    ''' <summary>
    ''' Font used for the value text, for measuring its underline and for the inline editor; it
    ''' starts as the control's Font at construction.
    ''' </summary>
    Public Property ValueFont As Font
        Get
            Return _ValueFont
        End Get
        Set(ByVal value As Font)
            _ValueFont = value
            Invalidate()
        End Set
    End Property


    ''' <summary>La Caption del controllo</summary>
    Dim _Caption As String = "Text"
    ''' <summary>Il valore del controllo</summary>
    Dim _Value As Double = 0
    Dim _CapAlignment As System.Windows.Forms.HorizontalAlignment = Windows.Forms.HorizontalAlignment.Left
    Dim _ValAlignment As System.Windows.Forms.HorizontalAlignment = Windows.Forms.HorizontalAlignment.Right
    Dim _CapLineAlignment As System.Drawing.StringAlignment = System.Drawing.StringAlignment.Near
    Dim _ValLineAlignment As System.Drawing.StringAlignment = System.Drawing.StringAlignment.Far
    Dim _CapForeColor As System.Drawing.Color = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlText)
    Dim _ValForeColor As System.Drawing.Color = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Highlight)
    ''' <summary>Cifre decimali da visualizzare</summary>
    Dim _DecPlaces As Integer = 0
    Dim _UnitText As String = ""
    Dim _ValueFont As Font = Me.Font
    ''' <summary>If True, a dotted line is drawn under the Value</summary>
    Dim _UnderlineValue As Boolean = True
    ''' <summary>Nascondi la caption del controllo</summary>
    Dim _HideCaption As Boolean = False
    ''' <summary>Se indeterminate, viene tratteggiato il valore</summary>
    Dim _Indeterminate As Boolean = False

    ''' <summary>
    ''' When True, PaintValue and the editor show _UserText instead of the formatted number, while
    ''' _Value keeps being stepped and clamped underneath.
    ''' </summary>
    Dim _UserDrawText As Boolean = False
    Dim _UserText As String = ""

    Private _AllowInputAfterDoubleClick As Boolean = True
    Private _AllowChangeValueMouseUpDown As Boolean = True

    ''' <summary>
    ''' Step sizes for a drag: Increment for the left button, IncrementLarge for the right.
    ''' </summary>
    Private _Increment As Single = 1
    Private _IncrementLarge As Single = 10

    Private _MinValue As Single = 0
    Private _MaxValue As Single = 100

    ''' <summary>
    ''' When False, a disabled control shows "---" in place of its value.
    ''' </summary>
    Private _ShowValueOnDisable As Boolean = True

    ''' <summary>
    ''' Differenza tra valore MEM e valore utente
    ''' </summary>
    Private _ValueOffset As Single = 0

    Private _InternalSize As Globals.InternalSize = Globals.InternalSize.s

    ' Indica quando vengono cliccati i pulsanti per la variazione del valore
    Private ValueWasMoved As Boolean = False


    ''' <summary>
    ''' Turns on custom double-buffered painting with a repaint on every resize, since all text is
    ''' drawn by OnPaint; the vertical-move cursor matches the default True of
    ''' AllowChangeValueMouseUpDown.
    ''' </summary>
    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or
                    ControlStyles.UserPaint Or
                    ControlStyles.OptimizedDoubleBuffer Or
                    ControlStyles.ResizeRedraw, True)
        If Me.AllowChangeValueMouseUpDown Then
            Me.Cursor = Cursors.NoMoveVert
        End If
    End Sub


    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)

            If value <> _Caption Then
                _Caption = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property HideCaption() As Boolean
        Get
            Return _HideCaption
        End Get
        Set(ByVal value As Boolean)

            _HideCaption = value
            Invalidate()

        End Set
    End Property

    ''' <summary>
    ''' Clamps into MinValue..MaxValue, clears Indeterminate and preloads TextBox1 with the shown
    ''' number; with range 0..100 and offset 10, setting 150 stores 100 and puts 110 in the box.
    ''' Drag and editor commits write _Value directly and skip this setter.
    ''' </summary>
    Public Property Value() As Double
        Get
            Return _Value
        End Get
        Set(ByVal value As Double)
            _Value = value
            If _Value < MinValue Then _Value = MinValue
            If _Value > MaxValue Then _Value = MaxValue
            Indeterminate = False

            Me.TextBox1.Text = _Value + ValueOffset
            Invalidate()

        End Set
    End Property

    Public Property UserDrawText() As Boolean
        Get
            Return _UserDrawText
        End Get
        Set(ByVal value As Boolean)
            _UserDrawText = value
            Invalidate()
        End Set
    End Property

    Public Property UserText() As String
        Get
            Return _UserText
        End Get
        Set(ByVal value As String)
            _UserText = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' When True, painting replaces the value with dashes; setting Value, dragging, double-clicking
    ''' or committing typed text clears it.
    ''' </summary>
    Public Property Indeterminate() As Boolean
        Get
            Return _Indeterminate
        End Get
        Set(ByVal value As Boolean)
            _Indeterminate = value
            Me.Invalidate()
        End Set
    End Property

    Public Property AllowInputAfterDoubleClick() As Boolean
        Get
            Return _AllowInputAfterDoubleClick
        End Get
        Set(ByVal value As Boolean)
            _AllowInputAfterDoubleClick = value
        End Set
    End Property

    Public Property AllowChangeValueMouseUpDown() As Boolean
        Get
            Return _AllowChangeValueMouseUpDown
        End Get
        Set(ByVal value As Boolean)
            _AllowChangeValueMouseUpDown = value
        End Set
    End Property

    Public Property Increment() As Single
        Get
            Return _Increment
        End Get
        Set(ByVal value As Single)
            _Increment = value
        End Set
    End Property

    Public Property IncrementLarge() As Single
        Get
            Return _IncrementLarge
        End Get
        Set(ByVal value As Single)
            _IncrementLarge = value
        End Set
    End Property

    ''' <summary>
    ''' Changing MinValue or MaxValue does not reclamp at once; _Value is pulled into range on the
    ''' next OnPaint or Value set.
    ''' </summary>
    Public Property MinValue() As Single
        Get
            Return _MinValue
        End Get
        Set(ByVal value As Single)
            _MinValue = value
        End Set
    End Property

    Public Property MaxValue() As Single
        Get
            Return _MaxValue
        End Get
        Set(ByVal value As Single)
            _MaxValue = value
        End Set
    End Property

    Public Property ShowValueOnDisable() As Boolean
        Get
            Return _ShowValueOnDisable
        End Get
        Set(ByVal value As Boolean)
            _ShowValueOnDisable = value
        End Set
    End Property

    ''' <summary>
    ''' Added to _Value for display and in the editor, and subtracted from typed text on commit, so
    ''' the shown number is always stored value plus offset.
    ''' </summary>
    Public Property ValueOffset() As Single
        Get
            Return _ValueOffset
        End Get
        Set(ByVal value As Single)
            _ValueOffset = value
        End Set
    End Property

    Public Property InternalSize() As InternalSize
        Get
            Return _InternalSize
        End Get
        Set(ByVal value As InternalSize)
            _InternalSize = value
        End Set
    End Property

    Public Property UnderlineValue() As Boolean
        Get
            Return _UnderlineValue
        End Get
        Set(ByVal value As Boolean)
            If value <> _UnderlineValue Then
                _UnderlineValue = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property UnitText() As String
        Get
            Return _UnitText
        End Get
        Set(ByVal value As String)
            If value <> _UnitText Then
                _UnitText = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return _DecPlaces
        End Get
        Set(ByVal value As Integer)
            If value <> _DecPlaces Then
                _DecPlaces = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property CaptionForeColor() As Color
        Get
            Return _CapForeColor
        End Get
        Set(ByVal value As Color)
            If value <> _CapForeColor Then
                _CapForeColor = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property ValueForeColor() As Color
        Get
            Return _ValForeColor
        End Get
        Set(ByVal value As Color)
            If value <> _ValForeColor Then
                _ValForeColor = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property ValueBackgroundColor() As Color
        Get
            Return _ValueBackgroundColor
        End Get
        Set(ByVal value As Color)
            If value <> _ValueBackgroundColor Then
                _ValueBackgroundColor = value
                Invalidate()
            End If
        End Set
    End Property
    Private _ValueBackgroundColor As Color = Color.Transparent

    Public Property CaptionAlignment() As System.Windows.Forms.HorizontalAlignment
        Get
            Return _CapAlignment
        End Get
        Set(ByVal value As System.Windows.Forms.HorizontalAlignment)
            If value <> _CapAlignment Then
                _CapAlignment = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property CaptionVerticalAlignment() As System.Drawing.StringAlignment
        Get
            Return _CapLineAlignment
        End Get
        Set(ByVal value As System.Drawing.StringAlignment)
            _CapLineAlignment = value
            Invalidate()
        End Set
    End Property

    Dim _UseMeasurement As Boolean = False
    Public Property UseMeasurement() As Boolean
        Get
            Return _UseMeasurement
        End Get
        Set(ByVal value As Boolean)
            If value <> _UseMeasurement Then
                _UseMeasurement = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property ValueAlignment() As System.Windows.Forms.HorizontalAlignment
        Get
            Return _ValAlignment
        End Get
        Set(ByVal value As System.Windows.Forms.HorizontalAlignment)
            If value <> _ValAlignment Then
                _ValAlignment = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property ValueVerticalAlignment() As System.Drawing.StringAlignment
        Get
            Return _ValLineAlignment
        End Get
        Set(ByVal value As System.Drawing.StringAlignment)
            _ValLineAlignment = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Holds a single double-quote character; DefaultUnit returns it whenever the measurement
    ''' system isn't metric.
    ''' </summary>
    Dim _Default_Unit_Imperial As String = """"
    Public Property Default_Unit_Imperial() As String
        Get
            Return _Default_Unit_Imperial
        End Get
        Set(ByVal value As String)
            _Default_Unit_Imperial = value
        End Set
    End Property


    Dim _Default_Unit_Metric As String = "cm"
    Public Property Default_Unit_Metric() As String
        Get
            Return _Default_Unit_Metric
        End Get
        Set(ByVal value As String)
            _Default_Unit_Metric = value
        End Set
    End Property
    ''' <summary>
    ''' Picks the unit string from Measurement.CurrentSystem: the metric default when metric, the
    ''' imperial one for any other system.
    ''' </summary>
    Private Function DefaultUnit() As String
        If Measurement.CurrentSystem = MeasureSystem.Metric Then
            Return Default_Unit_Metric
        Else
            Return Default_Unit_Imperial
        End If
    End Function

    ''' <summary>
    ''' Clamps _Value on each paint, so a range narrowed after the value was set still shows a legal
    ''' value; this writes the field without raising any event. The caption is drawn first, then the
    ''' value over it.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If _Value < MinValue Then _Value = MinValue
        If _Value > MaxValue Then _Value = MaxValue

        MyBase.OnPaint(e)
        If Not _HideCaption Then PaintCaption(e)
        PaintValue(e)


    End Sub

    ''' <summary>
    ''' Maps HorizontalAlignment onto StringFormat alignment (Left to Near, Right to Far) and draws
    ''' the caption over the whole client area; PaintValue may then shrink its own area to sit
    ''' beside it.
    ''' </summary>
    Private Sub PaintCaption(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim sf As New System.Drawing.StringFormat
        If _CapAlignment = Windows.Forms.HorizontalAlignment.Center Then sf.Alignment = StringAlignment.Center
        If _CapAlignment = Windows.Forms.HorizontalAlignment.Left Then sf.Alignment = StringAlignment.Near
        If _CapAlignment = Windows.Forms.HorizontalAlignment.Right Then sf.Alignment = StringAlignment.Far
        sf.LineAlignment = _CapLineAlignment

        Dim b As New System.Drawing.SolidBrush(_CapForeColor)
        Dim r As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        e.Graphics.DrawString(_Caption, Font, b, r, sf)
        b.Dispose()
        b = Nothing
    End Sub

    ''' <summary>
    ''' Builds the value text in steps, each later rule overriding the earlier: formatted number
    ''' plus unit, then UserText, then "-----" if indeterminate, then "---" if disabled with
    ''' ShowValueOnDisable off.
    ''' </summary>
    Private Sub PaintValue(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim sf As New System.Drawing.StringFormat
        If _ValAlignment = Windows.Forms.HorizontalAlignment.Center Then sf.Alignment = StringAlignment.Center
        If _ValAlignment = Windows.Forms.HorizontalAlignment.Left Then sf.Alignment = StringAlignment.Near
        If _ValAlignment = Windows.Forms.HorizontalAlignment.Right Then sf.Alignment = StringAlignment.Far
        sf.LineAlignment = _ValLineAlignment


        Dim PaintedValue As Single = _Value + ValueOffset
        Dim UnitText As String = _UnitText
        Dim PaintedColor As Color = _ValForeColor

        If Not Me.Enabled Then
            ' A disabled control darkens each color channel to 60 percent, so a channel of 200
            ' becomes 120; this three-argument FromArgb makes the color fully opaque.
            PaintedColor = Color.FromArgb(PaintedColor.R * 0.6, PaintedColor.G * 0.6, PaintedColor.B * 0.6)

        End If

        ' The converted value ignores ValueOffset, and the system's default unit replaces
        ' UnitText.
        If Me.UseMeasurement Then
            PaintedValue = Measurement.SystemValue_To_UserOutput(_Value, DefaultUnit)
            UnitText = DefaultUnit()
        End If

        ' Builds a format with one zero per decimal place: DecimalPlaces 2 gives "0.00", so
        ' 3.14159 shows as 3.14; zero or a negative count gives "0", a whole number.
        Dim FormatText As String = "0"
        If _DecPlaces > 0 Then
            FormatText &= "."
            For i As Integer = 1 To _DecPlaces
                FormatText &= "0"
            Next
        End If
        Dim DrawValue = Format(PaintedValue, FormatText)
        ' A space separates number and unit, giving for example "12.5 cm".
        If UnitText <> "" Then DrawValue &= " " & UnitText
        If _UserDrawText Then DrawValue = _UserText
        If _Indeterminate Then
            UnitText = ""
            DrawValue = "-----"
        End If
        If Not Me.Enabled And Not Me.ShowValueOnDisable Then DrawValue = "---"

        Dim SB As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(PaintedColor)
        Dim r As Rectangle = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)

        If Not _HideCaption Then
            ' With the caption left-aligned and vertically centered, both texts share one line, so
            ' the value area starts 5 pixels past the caption's measured width; a caption 40.3
            ' pixels wide moves it to x = 45.
            If Me.CaptionVerticalAlignment = StringAlignment.Center And Me.CaptionAlignment = Windows.Forms.HorizontalAlignment.Left Then
                'Recalculate rectangle size
                Dim x As Integer = e.Graphics.MeasureString(_Caption, Me.Font).Width + 5
                r = New Rectangle(x, 0, Width - x - 1, Height - 1)
            End If
        End If


        '##### Draw Background color
        Using br As New System.Drawing.SolidBrush(Me.ValueBackgroundColor)
            ' Only the value area is filled, so when the rectangle is shifted the caption's
            ' background is left alone.
            e.Graphics.FillRectangle(br, r)
        End Using

        e.Graphics.DrawString(DrawValue, _ValueFont, SB, r, sf)
        SB.Dispose()
        SB = Nothing

        ' The dotted line spans exactly the measured text width, placed by the same alignment
        ' inside r. Right-aligned in a 100-pixel area with 30-pixel text, it starts at 70, then
        ' r.X shifts it; it runs 2 pixels above the bottom edge.
        If _UnderlineValue Then
            Dim sizes2 As SizeF = e.Graphics.MeasureString(DrawValue, _ValueFont)
            Dim UnderlinePen As New System.Drawing.Pen(PaintedColor)
            UnderlinePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            Dim PXStart As Single = 0
            If _ValAlignment = Windows.Forms.HorizontalAlignment.Left Then PXStart = 0
            If _ValAlignment = Windows.Forms.HorizontalAlignment.Right Then PXStart = r.Width - sizes2.Width
            If _ValAlignment = Windows.Forms.HorizontalAlignment.Center Then PXStart = (r.Width / 2) - (sizes2.Width / 2)
            PXStart += r.X
            e.Graphics.DrawLine(UnderlinePen, PXStart, Height - 2, PXStart + sizes2.Width, Height - 2)
            UnderlinePen.Dispose()
        End If

    End Sub

#Region "Input"

    ''' <summary>
    ''' Opens TextBox1 over the control with the text PaintValue would show, minus the unit,
    ''' selected so typing replaces it; a numeric Enter, Escape or losing focus closes it again.
    ''' </summary>
    Private Sub InputLabel_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        RaiseEvent BeforeDoubleClick(Me)
        If Not Me.AllowInputAfterDoubleClick Then Exit Sub

        Dim FormatText As String = "0"
        If _DecPlaces > 0 Then
            FormatText &= "."
            For i As Integer = 1 To _DecPlaces
                FormatText &= "0"
            Next

        End If
        Dim DrawValue = Format(_Value + ValueOffset, FormatText)
        If _UserDrawText Then DrawValue = _UserText

        ' Tag holds "X" only while the editor is being filled, placed and focused, and is cleared
        ' at the end of this handler.
        Me.TextBox1.Tag = "X"

        Me.TextBox1.Text = DrawValue
        Me.TextBox1.Font = Me._ValueFont

        Me.TextBox1.Left = 0
        Me.TextBox1.Width = Me.Width
        ' With a caption shown, the box sits just above mid-height, over the lower half; with the
        ' caption hidden, it starts at the top.
        If Not Me._HideCaption Then
            Me.TextBox1.Top = Me.Height / 2 - 2
        Else
            Me.TextBox1.Top = 0
        End If

        Me.TextBox1.Visible = True
        Me.TextBox1.SelectAll()
        Me.TextBox1.Focus()


        Indeterminate = False

        Me.TextBox1.Tag = Nothing
    End Sub

    ''' <summary>
    ''' MemPoint is in client coordinates and is the drag's reference point; CurPoint is in screen
    ''' coordinates and is where MouseUp puts the pointer back.
    ''' </summary>
    Private Sub InputLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        MemPoint = e.Location
        CurPoint = Cursor.Position
    End Sub

    Private Sub InputLabel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
    End Sub

    Private Sub InputLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        ' Resets a zero Increment to 1 on every move, so a left-button drag always has a nonzero
        ' step.
        If Me.Increment = 0 Then Me.Increment = 1

        If AllowChangeValueMouseUpDown Then
            Me.Cursor = Cursors.NoMoveVert
        Else
            Me.Cursor = Cursors.Default
        End If


        ' Moving up raises the value and moving down lowers it, at most one step per MouseMove and
        ' only after more than 3 pixels from MemPoint, which then moves to the current point. With
        ' Increment 1, a left drag up in 4-pixel moves gives +1 per move, but a single 20-pixel
        ' jump still gives just one step.
        If (e.Button = Windows.Forms.MouseButtons.Left Or e.Button = Windows.Forms.MouseButtons.Right) And AllowChangeValueMouseUpDown Then
            Dim Delta = e.Location - MemPoint
            Dim OldValue = _Value
            If Delta.Y < -3 Then
                MemPoint = e.Location
                If e.Button = Windows.Forms.MouseButtons.Left Then _Value += Me.Increment
                If e.Button = Windows.Forms.MouseButtons.Right Then _Value += Me.IncrementLarge
            ElseIf Delta.Y > 3 Then
                MemPoint = e.Location
                If e.Button = Windows.Forms.MouseButtons.Left Then _Value -= Me.Increment
                If e.Button = Windows.Forms.MouseButtons.Right Then _Value -= Me.IncrementLarge
            End If

            ' Clamped after the step, so the right button's larger step stops at the bound instead
            ' of passing it.
            If Me._Value > Me.MaxValue Then _Value = Me.MaxValue
            If Me._Value < Me.MinValue Then _Value = Me.MinValue

            RaiseEvent AfterChangeValue(Me)
            ' This flag makes MouseUp raise AfterValueWasChanged once per drag that changed the
            ' value, not once per step.
            If _Value <> OldValue Then ValueWasMoved = True
            Invalidate()

            Indeterminate = False
        End If


        ' While any button is held, a pointer leaving above the top is moved to the bottom edge,
        ' and one leaving below the bottom is moved to the top. MemPoint is reset there, so a drag
        ' can go on past the screen height without a jump in Delta.
        If e.Button Then
            If AllowChangeValueMouseUpDown Then
                If e.Y < 0 Then
                    Cursor.Position = PointToScreen(New Point(e.X, Height))
                    MemPoint = PointToClient(Cursor.Position)
                    Exit Sub
                End If

                If e.Y > Height Then
                    Cursor.Position = PointToScreen(New Point(e.X, 0))

                    MemPoint = PointToClient(Cursor.Position)
                End If
            End If
        End If

    End Sub

    Private Sub InputLabel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Puts the pointer back where MouseDown found it, hiding the jumps made by edge wrapping;
        ' this runs on every mouse-up, even without a drag.
        Cursor.Position = CurPoint

        If ValueWasMoved Then
            RaiseEvent AfterValueWasChanged(Me)
            ValueWasMoved = False
        End If


    End Sub


    ''' <summary>
    ''' Enter with numeric text commits and closes; with other text nothing happens and the box
    ''' stays open. Escape closes without changing the value.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            If IsNumeric(TextBox1.Text) Then
                Dim myValue As Double
                myValue = CType(TextBox1.Text, Double)
                ' Typed text is in displayed units, so the offset is removed before clamping: with
                ' ValueOffset 10 and range 0..100, typing 25 stores 15 and typing 200 stores 100.
                myValue -= ValueOffset
                If myValue < MinValue Then myValue = MinValue
                If myValue > MaxValue Then myValue = MaxValue
                _Value = myValue
                Invalidate()
                Me.TextBox1.Visible = False

                e.Handled = True
                e.SuppressKeyPress = True

                ' Enter raises both events back to back, since a typed commit is a finished
                ' change.
                RaiseEvent AfterChangeValue(Me)
                RaiseEvent AfterValueWasChanged(Me)


                Indeterminate = False
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            ' Emptied first, so the LostFocus that hiding the box raises commits nothing.
            Me.TextBox1.Text = ""
            Me.TextBox1.Visible = False

            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box commits numeric text the same way Enter does but raises no event;
    ''' non-numeric or emptied text is dropped, and the box is always hidden.
    ''' </summary>
    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        If IsNumeric(TextBox1.Text) Then
            Dim myValue As Double
            myValue = CType(TextBox1.Text, Double)
            myValue -= ValueOffset
            If myValue < MinValue Then myValue = MinValue
            If myValue > MaxValue Then myValue = MaxValue
            _Value = myValue
            Invalidate()


            Indeterminate = False
        End If

        Me.TextBox1.Visible = False
    End Sub

#End Region
End Class

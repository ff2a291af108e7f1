''' <summary>
''' A Windows Forms control for editing a color gradient made of GradientItem stops, each a color
''' and a 0 to 1 position, shown as a horizontal blended bar with a pointed marker above it for each
''' stop. Painting fills the area, draws one marker per stop, then fills the bar with a ColorBlend
''' built from the stops' positions and colors in list order. Mouse down selects a marker, dragging
''' moves an inner stop, double-click adds a stop or removes the selected inner one, and Delete
''' removes the selected inner stop. Each edit re-sorts the list by position and raises
''' OnGradientChanged, while the fixed stops at 0 and 1 keep the blend's ends in place.
''' </summary>
Public Class GradientPicker
    Private Const ClickArea As Integer = 15
    Private Const ButtonHeight As Integer = 15
    Private Const ButtonWidth As Integer = 10

    ''' <summary>
    ''' Set only while painting, so hit tests and drag positions use the rectangle from the most
    ''' recent paint, not the current size.
    ''' </summary>
    Private MyRectangle As Rectangle 'Current Rectangle
    Public Gradient As New List(Of GradientItem) ' List with all Sub-Gradients
    ''' <summary>
    ''' When True the control's own Paint event draws nothing, and drawing happens only through
    ''' GradientPicker_ExternPaint.
    ''' </summary>
    Public ExternPaint As Boolean = False

    Private _SelectedItem As GradientItem = Nothing
    ''' <summary>
    ''' Setting this raises no event and does not repaint; the mouse handlers raise
    ''' OnSelectionChanged and call Invalidate themselves. Nothing means no selection.
    ''' </summary>
    Public Property SelectedItem As GradientItem
        Get
            Return _SelectedItem
        End Get
        Set(value As GradientItem)
            _SelectedItem = value
        End Set
    End Property

    Public Event OnSelectionChanged(ByVal Sender As Object, ByVal e As EventArgs)
    Public Event OnGradientChanged(ByVal Sender As Object, ByVal e As EventArgs)

    Private FirstItem As GradientItem = Nothing
    Private LastItem As GradientItem = Nothing

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint, True)


        ' The end stops go in first, so the list already forms a valid blend from 0 to 1 before
        ' the first paint.
        FirstItem = AddItem(0, Color.White)
        LastItem = AddItem(1, Color.Black)
    End Sub

    ''' <summary>
    ''' Appends without sorting, so a caller adding a stop between others must call SortList before
    ''' the next paint.
    ''' </summary>
    Private Function AddItem(Position As Single, Color As Color) As GradientItem
        Dim NewItem As New GradientItem(Color, Position)
        Gradient.Add(NewItem)
        Return NewItem
    End Function

    Private Sub DrawClickBtn(ByVal SelColor As Color, ByVal R As Rectangle, ByVal g As Graphics, ByVal Selected As Boolean)

        'Button Geometry
        Dim Button As New System.Drawing.Drawing2D.GraphicsPath
        ' A pentagon with a flat top, sides down to mid-height, and two edges meeting at the
        ' bottom center so the tip points at the bar. For R of 10 by 15 at (0,0), the tip is at
        ' (5,15) and the sides end at y 7.5, which rounds to 8.
        Dim Points() As Point = {New Point(R.Left, R.Top), New Point(R.Right, R.Top), New Point(R.Right, R.Top + (R.Height / 2)), New Point(R.Left + (R.Width / 2), R.Bottom), New Point(R.Left, R.Top + (R.Height / 2)), New Point(R.Left, R.Top)}
        Button.AddPolygon(Points)

        'Body

        Dim BodyBrush As New System.Drawing.Drawing2D.LinearGradientBrush(R, SystemColors.ControlLightLight, SystemColors.ControlDark, Drawing2D.LinearGradientMode.Vertical)
        g.FillPath(BodyBrush, Button)

        'Border
        If Selected Then
            g.DrawPath(SystemPens.Highlight, Button)
        Else
            g.DrawPath(SystemPens.ControlDarkDark, Button)
        End If

        ' The swatch sits inside the square top part of the marker; for a 10 pixel wide button it
        ' is 6 by 5 at an offset of 2,2. It is then shrunk by 1 for the faint outline.
        Dim SwatchRect As New Rectangle(R.Left + 2, R.Top + 2, R.Width - 4, R.Width - 5)
        g.FillRectangle(New SolidBrush(SelColor), SwatchRect) 'fill in the middle with the actual color
        SwatchRect.Inflate(New Size(-1, -1))
        g.DrawRectangle(New Pen(Color.FromArgb(50, Color.Black)), SwatchRect)
    End Sub

    ''' <summary>
    ''' Maps a 0 to 1 position onto the bar, which starts 5 px in and is ButtonWidth narrower, so
    ''' marker tips line up with the bar's ends. For a width of 200 at left 0, position 0.5 gives x
    ''' 100 and a button from 95 to 105, and position 1 gives 190 to 200.
    ''' </summary>
    Private Function GetButtonRect(Position As Single) As Rectangle
        Dim PickRect As New Rectangle(MyRectangle.Left + 5, MyRectangle.Top + 15, MyRectangle.Width - ButtonWidth, MyRectangle.Height - 15)
        Dim x As Integer = CInt(Position * (PickRect.Width) + PickRect.Left)

        Return New Rectangle(x - 5, MyRectangle.Top, ButtonWidth, ButtonHeight)
    End Function

    ''' <summary>
    ''' GetColors and GetPositions walk the same list in the same order, so entry i of each array
    ''' describes the same stop, as ColorBlend needs.
    ''' </summary>
    Private Function GetColors() As Color()
        Dim Colors As New List(Of Color)
        For Each Item As GradientItem In Gradient
            Colors.Add(Item.Color)
        Next

        Return Colors.ToArray
    End Function

    Private Function GetPositions() As Single()
        Dim Pos As New List(Of Single)
        For Each Item As GradientItem In Gradient
            Pos.Add(Item.Position)
        Next
        Return Pos.ToArray
    End Function

    Private Sub PaintMe(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If Not ExternPaint Then GradientPicker_Paint(sender, e)
    End Sub

    ''' <summary>
    ''' Refreshes MyRectangle from the client area on every paint, which keeps mouse hit tests
    ''' matched to what is on screen.
    ''' </summary>
    Private Sub GradientPicker_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        MyRectangle = Me.ClientRectangle
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' The same bar geometry as GetButtonRect; the two must change together or markers drift
        ' off the bar.
        Dim PickRect As New Rectangle(MyRectangle.Left + 5, MyRectangle.Top + 15, MyRectangle.Width - ButtonWidth, MyRectangle.Height - 15)

        g.FillRectangle(SystemBrushes.Control, MyRectangle)

        For i As Integer = 0 To Gradient.Count - 1
            DrawClickBtn(Gradient(i).Color, GetButtonRect(Gradient(i).Position), g, Gradient(i) Is SelectedItem)
        Next

        Dim b As New System.Drawing.Drawing2D.ColorBlend
        b.Positions = GetPositions()
        b.Colors = GetColors()

        'Draw Background Gradient
        Dim lgBrush As New System.Drawing.Drawing2D.LinearGradientBrush(PickRect, Color.Black, Color.Black, 0, False)
        ' InterpolationColors replaces the brush's two colors with the stops. Its positions must
        ' rise from 0 to 1, which SortList and the fixed end stops keep.
        lgBrush.InterpolationColors = b
        g.FillRectangle(lgBrush, PickRect) 'Main gradient
    End Sub

    ''' <summary>
    ''' Does the same drawing as GradientPicker_Paint, but into a rectangle and Graphics from the
    ''' caller. It stores that rectangle so later mouse input is tested against it.
    ''' </summary>
    Public Sub GradientPicker_ExternPaint(ByVal DrawingRectangle As Rectangle, g As Graphics)
        MyRectangle = DrawingRectangle
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim PickRect As New Rectangle(MyRectangle.Left + 5, MyRectangle.Top + 15, MyRectangle.Width - ButtonWidth, MyRectangle.Height - 15)

        g.FillRectangle(SystemBrushes.Control, MyRectangle)

        For i As Integer = 0 To Gradient.Count - 1
            DrawClickBtn(Gradient(i).Color, GetButtonRect(Gradient(i).Position), g, Gradient(i) Is SelectedItem)
        Next

        Dim b As New System.Drawing.Drawing2D.ColorBlend
        b.Positions = GetPositions()
        b.Colors = GetColors()

        'Draw Background Gradient
        Dim lgBrush As New System.Drawing.Drawing2D.LinearGradientBrush(PickRect, Color.Black, Color.Black, 0, False)
        lgBrush.InterpolationColors = b
        g.FillRectangle(lgBrush, PickRect) 'Main gradient
    End Sub

    ''' <summary>
    ''' Returns the first stop in list order whose marker contains the point, edges included, so
    ''' where markers overlap the lower position wins. Returns Nothing on a miss.
    ''' </summary>
    Private Function GetItemAtPos(e As Point) As GradientItem
        For Each Item As GradientItem In Gradient
            Dim rect As Rectangle = GetButtonRect(Item.Position)
            If e.X >= rect.Left And e.X <= rect.Right And e.Y >= rect.Top And e.Y <= rect.Bottom Then
                Return Item
            End If
        Next
        Return Nothing
    End Function

    Public Sub GradientPicker_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' A click on empty space clears the selection, and the event fires even when the selection
        ' did not change.
        SelectedItem = GetItemAtPos(e.Location)
        RaiseEvent OnSelectionChanged(Me, New EventArgs)
        Me.Invalidate()
    End Sub

    Public Sub GradientPicker_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
    End Sub

    Private Function Clamp(V As Single, Min As Single, Max As Single)
        If V < Min Then Return Min Else If V > Max Then Return Max Else Return V
    End Function

    Private Sub SortList()
        ' Builds a new list, so any reference to Gradient taken before this call no longer sees
        ' later edits. LINQ ordering is stable, so equal positions keep their order.
        Gradient = (From x In Gradient Order By x.Position).ToList
    End Sub

    Public Sub GradientPicker_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If SelectedItem IsNot Nothing Then
                ' Only inner stops move. Clamping to 0.01 to 0.99 keeps a dragged stop off the
                ' ends, so it stays draggable.
                If SelectedItem.Position < 1 And SelectedItem.Position > 0 Then
                    ' A fraction of the full width from its left edge, e.g. X 164 of 328 gives 0.5.
                    SelectedItem.Position = Clamp((e.X - MyRectangle.Left) / MyRectangle.Width, 0.01, 0.99)
                    SortList()
                    RaiseEvent OnGradientChanged(Me, New EventArgs)
                    Me.Invalidate()
                End If
            End If
        End If

    End Sub

    Public Sub GradientPicker_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        Dim Pick As GradientItem = GetItemAtPos(e.Location)

        If Pick Is Nothing Then
            ' The new stop is selected before sorting; because selection is held by reference, it
            ' stays selected after the list is rebuilt.
            SelectedItem = AddItem((e.X - MyRectangle.Left) / MyRectangle.Width, Color.Red)
            RaiseEvent OnSelectionChanged(Me, New EventArgs)
            SortList()
            RaiseEvent OnGradientChanged(Me, New EventArgs)
            Me.Invalidate()
        Else
            ' Removal needs more than two stops and a selected stop that is neither first nor last
            ' in the list. MouseDown has already set the selection to the stop under the pointer.
            If Gradient.Count > 2 Then
                If SelectedItem IsNot Nothing Then
                    If Gradient.IndexOf(SelectedItem) <> 0 And Gradient.IndexOf(SelectedItem) <> Gradient.Count - 1 Then
                        Gradient.Remove(SelectedItem)
                        SelectedItem = Nothing
                        RaiseEvent OnSelectionChanged(Me, New EventArgs)
                        SortList()
                        RaiseEvent OnGradientChanged(Me, New EventArgs)
                        Me.Invalidate()
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub GradientPicker_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Delete Then
            If SelectedItem IsNot Nothing Then
                ' The markers at 0 and 1 are never deleted. Unlike double-click, this raises no
                ' selection event.
                If SelectedItem.Position < 1 And SelectedItem.Position > 0 Then
                    Gradient.Remove(SelectedItem)
                    SortList()
                    RaiseEvent OnGradientChanged(Me, New EventArgs)
                    Me.Invalidate()
                End If
            End If
        End If
    End Sub

End Class

''' <summary>
''' One gradient stop. Position is a fraction of the bar width, and the picker changes it in place
''' while dragging.
''' </summary>
Public Class GradientItem
    Public Property Color As Color
    Public Property Position As Single

    Public Sub New(_color As Color, _Position As Single)
        Me.Color = _color
        Me.Position = _Position
    End Sub

End Class

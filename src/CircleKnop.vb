''' <summary>
''' Draws a dial: a ring, a knob on it and a line from the centre to the knob, and lets the user set
''' Angle by clicking or dragging. Angle is in degrees, 0 at the top and increasing clockwise.
''' GetKnopRect turns it into a knob position and GetAngle turns a pointer position back into a
''' value in the same convention. Each mouse handler sets Angle, whose setter repaints only on a
''' change, and raises OnAngleChanged only when the value differs. RoundedRectangle builds the
''' rounded outlines that CategoryListView fills, clips to and strokes for its tiles.
''' </summary>
Public Class CircleKnop
    Inherits System.Windows.Forms.UserControl
    Private _Angle As Single = 0
    Private _KnopImage As Image = Nothing
    Private _KnopSize As Size = New Size(16, 16)
    Private _LineColor As Color = Color.White
    ''' <summary>
    ''' When True, GetAngle limits its results to the right half, 0 to 180.
    ''' </summary>
    Private _Hemisphere As Boolean = False


    Public Property Angle() As Single
        Get
            Return Me._Angle
        End Get
        Set
            If value <> Me._Angle Then
                Me._Angle = value
                Me.Invalidate()
            End If
        End Set
    End Property
    Public Property KnopImage() As Image
        Get
            Return Me._KnopImage
        End Get
        Set
            Me._KnopImage = value
            Me.Invalidate()
        End Set
    End Property
    Public Property KnopSize() As Size
        Get
            Return Me._KnopSize
        End Get
        Set
            If value <> Me._KnopSize Then
                Me._KnopSize = value
                Me.Invalidate()
            End If
        End Set
    End Property
    Public Property LineColor() As Color
        Get
            Return Me._LineColor
        End Get
        Set
            If value <> Me._LineColor Then
                Me._LineColor = value
                Me.Invalidate()
            End If
        End Set
    End Property
    Public Property Hemisphere() As Boolean
        Get
            Return Me._Hemisphere
        End Get
        Set
            Me._Hemisphere = value
        End Set
    End Property

    Public Event OnAngleChanged(ByVal Sender As Object, ByVal newAngle As Single)

    Private Function GetCircleRect() As Rectangle
        Dim circleRect As Rectangle = Me.ClientRectangle
        ' The circle is inset by half the knob on each side so the knob stays inside the control
        ' at any angle. A 100×100 control with a 16×16 knob gives (8, 8, 84, 84).
        circleRect.Inflate(-Me.KnopSize.Width * 0.5, -Me.KnopSize.Height * 0.5)
        Return circleRect
    End Function

    Public Sub New()
        Me.InitializeComponent()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
    End Sub

    Private Function GetKnopRect() As Rectangle
        ' Get the basic circle rect
        Dim circleRect As Rectangle = Me.GetCircleRect()
        ' Convert the current angle to radians
        Dim angleRad As Single = CSng((Math.PI - (Math.PI * Me.Angle) / 180.0))
        ' Get the center of the circle
        Dim center As New Point(CInt(circleRect.X + circleRect.Width / 2.0), CInt(circleRect.Y + circleRect.Height / 2.0))
        ' Get the location of the knop
        Dim knopX As Integer = CInt(center.X + Math.Sin(angleRad) * (circleRect.Width / 2.0))
        ' Both offsets use half the circle's width as the radius.
        Dim knopY As Integer = CInt(center.Y + Math.Cos(angleRad) * (circleRect.Width / 2.0))
        ' Return the knop's rectangle
        Return New Rectangle(CInt(knopX - Me.KnopSize.Width / 2.0), CInt(knopY - Me.KnopSize.Height / 2.0), Me.KnopSize.Width, Me.KnopSize.Height)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim circleRect As Rectangle = GetCircleRect()
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Using br As New SolidBrush(Me.BackColor)
            g.FillRectangle(br, Me.ClientRectangle)
        End Using
        ' A background image replaces the drawn ring and is stretched over the whole client area.
        If BackgroundImage Is Nothing Then
            ' Draw the circle
            Using pen As New Pen(LineColor, 2)
                g.DrawEllipse(pen, circleRect)
            End Using
        Else
            g.DrawImage(BackgroundImage, ClientRectangle)
        End If
        ' Get the location of the knop
        Dim knopRect As Rectangle = Me.GetKnopRect()

        ' Draw the angle line
        Dim center As New Point(CInt(circleRect.X + circleRect.Width / 2.0), CInt(circleRect.Y + circleRect.Height / 2.0))
        ' The angle line ends at the centre of the knob.
        Dim [to] As New Point(CInt(knopRect.X + knopRect.Width / 2.0), CInt(knopRect.Y + knopRect.Height / 2.0))
        Using pen As New Pen(LineColor, 3)
            g.DrawLine(pen, center, [to])
        End Using

        ' Draw the knop
        If KnopImage IsNot Nothing Then
            g.DrawImage(KnopImage, knopRect)
        Else
            g.FillEllipse(SystemBrushes.Highlight, knopRect)
            g.DrawEllipse(SystemPens.ControlDarkDark, knopRect)
        End If


    End Sub

    Private Function GetAngle(ByVal MP As Point) As Single

        Dim circleRect As Rectangle = GetCircleRect()
        Dim center As New Point(CInt(circleRect.X + circleRect.Width / 2.0), CInt(circleRect.Y + circleRect.Height / 2.0))
        ' Offset of the pointer from the circle's centre, in pixels.
        Dim relativeCenter As Point = MP - CType(center, Size)
        Dim Angle As Single
        If Hemisphere Then
            ' Atan2 with X first measures from straight down, and subtracting from 180 makes 0
            ' point up. A pointer to the right gives 180 − 90 = 90 and one to the left gives 180 +
            ' 90 = 270.
            Angle = CSng(Math.Atan2(relativeCenter.X, relativeCenter.Y))
            Angle = Angle * (180 / Math.PI)
            Angle = 180 - Angle
            ' Positions in the left half snap. The upper-left quadrant becomes 0 and the
            ' lower-left becomes 180, which keeps the knob on the right half.
            If Angle > 270 And Angle < 360 Then Angle = 0
            If Angle > 180 And Angle <= 270 Then Angle = 180
        Else
            ' Same mapping without snapping. Results run from 0 at the top through 90 at the
            ' right, 180 below and 270 at the left.
            Angle = CSng(Math.PI - Math.Atan2(relativeCenter.X, relativeCenter.Y)) * (180 / Math.PI)
        End If
        Return Angle
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Dim oldAngle = Angle
        ' A press of any button sets the angle, while move and up react only to the left button.
        Me.Angle = Me.GetAngle(e.Location)
        If Angle <> oldAngle Then RaiseEvent OnAngleChanged(Me, Angle)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim oldAngle = Angle
            Me.Angle = Me.GetAngle(e.Location)
            If Angle <> oldAngle Then RaiseEvent OnAngleChanged(Me, Angle)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim oldangle = Angle
            Me.Angle = Me.GetAngle(e.Location)
            If Angle <> oldangle Then RaiseEvent OnAngleChanged(Me, Angle)
        End If
    End Sub
End Class

Public Class RoundedRectangle
    ''' <summary>
    ''' Flags combine with Or, and All (15) sets every bit.
    ''' </summary>
    Public Enum RectangleCorners
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = 15
    End Enum

    ''' <summary>
    ''' Traces the outline clockwise from the top-left. Each flagged corner is a quarter arc in a
    ''' square twice the radius across, and each other corner is two lines meeting at the
    ''' rectangle's corner, with straight sides between them. With x = 0, y = 0, width 100 and
    ''' radius 4, the top-left arc sits in (0, 0, 8, 8), the top side runs from 4 to 96 and the
    ''' top-right arc sits in (92, 0, 8, 8).
    ''' </summary>
    Public Shared Function Create(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer,
                                  ByVal radius As Integer, ByVal corners As RectangleCorners) As System.Drawing.Drawing2D.GraphicsPath
        Dim xw As Integer = x + width
        Dim yh As Integer = y + height
        Dim xwr As Integer = xw - radius
        Dim yhr As Integer = yh - radius
        Dim xr As Integer = x + radius
        Dim yr As Integer = y + radius
        Dim r2 As Integer = radius * 2
        Dim xwr2 As Integer = xw - r2
        Dim yhr2 As Integer = yh - r2

        Dim p As New System.Drawing.Drawing2D.GraphicsPath()
        p.StartFigure()

        ' Top Left Corner
        If (corners And RectangleCorners.TopLeft) = RectangleCorners.TopLeft Then
            p.AddArc(x, y, r2, r2, 180, 90)
        Else
            p.AddLine(x, yr, x, y)
            p.AddLine(x, y, xr, y)
        End If

        ' Top Side
        p.AddLine(xr, y, xwr, y)

        ' Top Right Corner
        If (corners And RectangleCorners.TopRight) = RectangleCorners.TopRight Then
            p.AddArc(xwr2, y, r2, r2, 270, 90)
        Else
            p.AddLine(xwr, y, xw, y)
            p.AddLine(xw, y, xw, yr)
        End If

        ' Right Side
        p.AddLine(xw, yr, xw, yhr)

        ' Bottom Right Corner
        If (corners And RectangleCorners.BottomRight) = RectangleCorners.BottomRight Then
            p.AddArc(xwr2, yhr2, r2, r2, 0, 90)
        Else
            p.AddLine(xw, yhr, xw, yh)
            p.AddLine(xw, yh, xwr, yh)
        End If

        ' Bottom Side
        p.AddLine(xwr, yh, xr, yh)

        ' Bottom Left Corner
        If (corners And RectangleCorners.BottomLeft) = RectangleCorners.BottomLeft Then
            p.AddArc(x, yhr2, r2, r2, 90, 90)
        Else
            p.AddLine(xr, yh, x, yh)
            p.AddLine(x, yh, x, yhr)
        End If

        ' Left Side
        p.AddLine(x, yhr, x, yr)

        ' Closing the figure joins the left side back to the start, so the path can be filled and
        ' used as a clip region.
        p.CloseFigure()

        Return p
    End Function

    Public Shared Function Create(ByVal rect As Rectangle, ByVal radius As Integer, ByVal c As RectangleCorners) As System.Drawing.Drawing2D.GraphicsPath
        Return Create(rect.X, rect.Y, rect.Width, rect.Height, radius, c)
    End Function

    Public Shared Function Create(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer,
                                  ByVal radius As Integer) As System.Drawing.Drawing2D.GraphicsPath
        ' Overloads without corners round all four, and those without a radius use 5.
        Return Create(x, y, width, height, radius, RectangleCorners.All)
    End Function


    Public Shared Function Create(ByVal rect As Rectangle, ByVal radius As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Return Create(rect.X, rect.Y, rect.Width, rect.Height, radius)
    End Function

    Public Shared Function Create(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Return Create(x, y, width, height, 5)
    End Function

    Public Shared Function Create(ByVal rect As Rectangle) As System.Drawing.Drawing2D.GraphicsPath
        Return Create(rect.X, rect.Y, rect.Width, rect.Height)
    End Function
End Class

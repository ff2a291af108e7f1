' Draws a dark grid with a center cross and marker crosses, and turns mouse drags over it into pan
' and tilt values. Mouse down and mouse up report the cursor position scaled to 0..1. A drag moves
' a virtual point by each mouse step times FineFactor and reports that point, or only the scaled
' step when DeltaMode is on. From press until release, or until capture is lost, the cursor is
' hidden. When it leaves the control it wraps to the opposite edge, so a drag can continue past
' the edges.
Imports Globals

<System.ComponentModel.DefaultEvent("PanTiltMove")> _
Public Class PanTiltPicker
    ''' <summary>
    ''' Marker positions in normalized units, 0 to 1 on each axis of the client area. Changing the
    ''' list does not repaint, so call RefreshPoints afterwards.
    ''' </summary>
    Public Points As New List(Of PointF)
    Public Event PanTiltDown(ByVal sender As Object, ByVal MouseButton As MouseButtons, ByVal x As Single, ByVal y As Single)
    Public Event PanTiltMove(ByVal sender As Object, ByVal MouseButton As MouseButtons, ByVal x As Single, ByVal y As Single)
    Public Event PanTiltUp(ByVal sender As Object, ByVal MouseButton As MouseButtons, ByVal x As Single, ByVal y As Single)
    ''' <summary>
    ''' Scale applied to every mouse step before it moves the virtual point. At 0.5 the reported
    ''' value moves half as fast as the cursor.
    ''' </summary>
    Property FineFactor As Single = 0.5

#Region "Constructor"
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
#End Region

    Public Sub RefreshPoints()
        Me.Invalidate()
    End Sub

    Private Sub DrawPoint(ByVal g As Graphics, ByVal P As PointF, ByVal CR As Rectangle)
        ' Maps the normalized point into CR. For example, (0.5, 0.25) in a 200 by 100 rectangle at
        ' the origin gives pixel (100, 25).
        Dim pt As New Point(CR.Left + (P.X * CR.Width), CR.Top + (P.Y * CR.Height))
        Dim Size = 8
        Dim p1 As New Drawing2D.GraphicsPath
        p1.AddLine(New Point(pt.X - Size, pt.Y), New PointF(pt.X + Size, pt.Y))
        p1.CloseFigure()
        p1.AddLine(New Point(pt.X, pt.Y - Size), New Point(pt.X, pt.Y + Size))
        ' The wide translucent stroke is drawn first and the thin solid one on top of it, giving
        ' the cross a soft halo.
        Using br As New SolidBrush(Color.FromArgb(60, SystemColors.Highlight)), pen As New Pen(br, 3)
            g.DrawPath(pen, p1)
        End Using

        g.DrawPath(SystemPens.Highlight, p1)
        p1.Dispose()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim R As Rectangle = Me.ClientRectangle
        Dim G As Graphics = e.Graphics
        G.FillRectangle(SystemBrushes.ControlDark, R)
        Dim GridLines As Integer = 11
        Dim GridPen As New Pen(SystemBrushes.ControlLight)
        Dim CenterPen As New Pen(SystemBrushes.ControlLightLight, 1)
        Dim dx As Integer = R.Width / (GridLines - 1)
        Dim x As Integer = R.Left + dx

        For i As Integer = 0 To GridLines - 3
            If (i + 1) = CInt((GridLines - 1) / 2) Then
                G.DrawLine(CenterPen, x - 1, R.Top, x - 1, R.Bottom)
            End If
            G.DrawLine(GridPen, x, R.Top, x, R.Bottom)
            x += dx
        Next
        dx = R.Height / (GridLines - 1)
        x = R.Top + dx
        For i As Integer = 0 To GridLines - 3
            If (i + 1) = CInt((GridLines - 1) / 2) Then
                G.DrawLine(CenterPen, R.Left, x + 1, R.Right, x + 1)
            End If
            G.DrawLine(GridPen, R.Left, x, R.Right, x)
            x += dx
        Next

        ' The shadow goes on after the grid and before the markers, so the markers stay unshaded
        ' on top.
        GDIHelper.GDITools.DrawInnerDropShadow(Color.FromArgb(200, SystemColors.ControlDarkDark), 40, R, G)


        For Each Pt As PointF In Points
            DrawPoint(G, Pt, R)
        Next
        GridPen.Dispose()
        CenterPen.Dispose()

    End Sub

   
#Region "Normal Mode"
    Private MemPoint As PointF
    Private StartPoint As PointF
    Property DeltaMode As Boolean = False
    Private CursorHidden As Boolean = False
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Cursor.Hide and Cursor.Show are counted, so the one hide is matched by one show: on the
        ' up, or when the capture is lost and no up comes.
        If Not CursorHidden Then Cursor.Hide()
        CursorHidden = True

        MyBase.OnMouseDown(e)
        MemPoint = e.Location
        StartPoint = MemPoint
        ' Scales the pixel position by the last pixel index, then clamps to 0..1. For example, e.X
        ' = 100 in a 101-pixel-wide control gives 1.
        Dim px As Single = (1.0F / (Me.Width - 1) * e.X)
        Dim py As Single = (1.0F / (Me.Height - 1) * e.Y)
        If px < 0 Then px = 0
        If px > 1 Then px = 1

        If py < 0 Then py = 0

        If py > 1 Then py = 1
        RaiseEvent PanTiltDown(Me, e.Button, px, py)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Not e.Button = Windows.Forms.MouseButtons.None Then

            Dim Delta As PointF = New PointF(e.X - MemPoint.X, e.Y - MemPoint.Y)
            MemPoint = e.Location
            Dim ActualPos As Point = Cursor.Position

            ' When the cursor leaves past an edge, it is moved back one control width or height
            ' and the reference point is reset to the new spot. Returning here keeps that jump
            ' from counting as motion.
            If e.X > Me.Width Then
                ActualPos.X -= Me.Width
                Cursor.Position = ActualPos
                MemPoint = Me.PointToClient(ActualPos)
                Return
            End If
            If e.X < 0 Then
                ActualPos.X += Me.Width
                Cursor.Position = ActualPos
                MemPoint = Me.PointToClient(ActualPos)
                Return
            End If

            If e.Y > Me.Height Then
                ActualPos.Y -= Me.Height
                Cursor.Position = ActualPos
                MemPoint = Me.PointToClient(ActualPos)
                Return
            End If
            If e.Y < 0 Then
                ActualPos.Y += Me.Height
                Cursor.Position = ActualPos
                MemPoint = Me.PointToClient(ActualPos)
                Return
            End If
            ' Each step is scaled and added to the virtual point. That point is not clamped and
            ' can drift past the edges; a 20-pixel step at 0.5 moves it 10 pixels.
            Delta = New PointF(Delta.X * FineFactor, Delta.Y * FineFactor)
            StartPoint = New PointF(StartPoint.X + Delta.X, StartPoint.Y + Delta.Y)

            ' Absolute mode reports the virtual point normalized and clamped. Delta mode reports
            ' only this step, normalized, unclamped and signed: 10 pixels in a 201-pixel-wide
            ' control gives 0.05.
            If DeltaMode = False Then
                Dim px As Single = (1.0F / (Me.Width - 1) * StartPoint.X)
                Dim py As Single = (1.0F / (Me.Height - 1) * StartPoint.Y)
                If px < 0 Then px = 0
                If px > 1 Then px = 1

                If py < 0 Then py = 0

                If py > 1 Then py = 1

                RaiseEvent PanTiltMove(Me, e.Button, px, py)
                OnPanTiltChange(e.Button, px, py)

            Else
                Dim px As Single = (1.0F / (Me.Width - 1) * Delta.X)
                Dim py As Single = (1.0F / (Me.Height - 1) * Delta.Y)
                RaiseEvent PanTiltMove(Me, e.Button, px, py)
                OnPanTiltChange(e.Button, px, py)
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseCaptureChanged(e As EventArgs)
        MyBase.OnMouseCaptureChanged(e)
        If CursorHidden Then Cursor.Show()
        CursorHidden = False
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If CursorHidden Then Cursor.Show()
        CursorHidden = False
        MyBase.OnMouseUp(e)
        Dim px As Single = (1.0F / (Me.Width - 1) * e.X)
        Dim py As Single = (1.0F / (Me.Height - 1) * e.Y)
        If px < 0 Then px = 0
        If px > 1 Then px = 1

        If py < 0 Then py = 0

        If py > 1 Then py = 1

        RaiseEvent PanTiltUp(Me, e.Button, px, py)
    End Sub
#End Region

    ''' <summary>
    ''' Called after each PanTiltMove with the same values; mouse down and mouse up do not reach it.
    ''' </summary>
    Protected Overridable Sub OnPanTiltChange(ByVal Button As MouseButtons, pan As Single, tilt As Single)

    End Sub

End Class

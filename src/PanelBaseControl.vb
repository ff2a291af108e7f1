' Paints a rounded panel with a gradient header bar, a gradient footer bar and an inner shadow
' around the space between them, and exposes that space as ContentRectangle. CreateOutLinePath and
' CreateRects build the outline path and the header, footer and content rectangles in the
' constructor and again on every resize. OnPaint only reads them, so a value that CreateRects uses
' takes effect on the next resize.
Imports Globals

Public Class PanelBaseControl
    Private OutlinePath As Drawing2D.GraphicsPath

    Private HeaderFont As Drawing.Font

#Region "Rect"
    Private HeaderRect As Rectangle
    Private FooterRect As Rectangle
    Private IndicatorRect As Rectangle
    Public ContentRectangle As Rectangle
#End Region
    ''' <summary>
    ''' When set, OnPaint shades the inside edges of the area between header and footer.
    ''' </summary>
    Public DrawInnerShadow As Boolean = True

    Private _FooterHeight As Integer = 30
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        CreateOutLinePath()
        CreateRects()

        HeaderFont = New Font("Segoe UI", 9, FontStyle.Bold)
    End Sub

    Dim _ShowFooter As Boolean = True

    Private _HeaderHeight As Integer = 32

    Property HeaderHeight As Integer
        Get
            Return Me._HeaderHeight
        End Get
        Set(ByVal value As Integer)
            Me._HeaderHeight = value
        End Set
    End Property
    Private _ShowHeader As Boolean = True

    Property ShowHeader As Boolean
        Get
            Return Me._ShowHeader
        End Get
        Set(ByVal value As Boolean)
            Me._ShowHeader = value
        End Set
    End Property
    Private Sub CreateOutLinePath()
        ' One pixel is taken off width and height so a 1-pixel border stroked along the path stays
        ' inside the client area.
        Dim rOutline As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height - 1)
        OutlinePath = GDIHelper.RoundedRectangle.Create(rOutline, 4)
    End Sub

    Private Sub CreateRects()
        Dim rOutline As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height)

        HeaderRect = New Rectangle(rOutline.X, rOutline.Y, rOutline.Width, HeaderHeight)
        ' A hidden header keeps its rectangle at zero height, so the content area starts at the
        ' top.
        If Not Me._ShowHeader Then HeaderRect.Height = 0

        Dim IndicatorDiameter As Integer = HeaderRect.Height - 8
        IndicatorRect = New Rectangle(4, 5, IndicatorDiameter, IndicatorDiameter)
        FooterRect = New Rectangle(rOutline.X, rOutline.Bottom - If(Me._ShowFooter, Me._FooterHeight, 0), rOutline.Width, If(Me._ShowFooter, Me._FooterHeight, 0))
        ' The content area leaves 1 pixel at each side and gaps beside header and footer. A 200 by
        ' 150 client gives a header from 0 to 32, a footer top at 120 and a content rectangle of
        ' (1, 33, 197, 84).
        ContentRectangle = New Rectangle(rOutline.X + 1, HeaderRect.Bottom + 1, rOutline.Width - 2, FooterRect.Top - HeaderRect.Bottom - 4)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        CreateOutLinePath()
        CreateRects()
    End Sub

    Private Function LuminanceColor(ByVal Color As Color, ByVal V As Single) As Color
        Dim hslC As New GDIHelper.HSLColor(Color)
        hslC.Luminosity = V
        Return hslC
    End Function


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim G As Graphics = e.Graphics



        ' The body is filled before smoothing is switched on, so the fill is drawn without
        ' antialiasing.
        G.FillPath(SystemBrushes.ControlDark, OutlinePath)
        G.SmoothingMode = Drawing2D.SmoothingMode.HighQuality


        Dim rOutline As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height)
        ' A control with no width skips everything but the fill, since a gradient brush cannot be
        ' built over an empty rectangle.
        If rOutline.Width > 0 Then
            ' The shadow area runs from the bottom of the header down to the top of the footer.
            Dim rContent As Rectangle = New Rectangle(rOutline.X, rOutline.Y + HeaderRect.Height, rOutline.Width, rOutline.Height - HeaderRect.Height - FooterRect.Height)

            If DrawInnerShadow Then
                ' Clipping to the outline keeps the shadow inside the rounded corners. The clip is
                ' reset so the bars and border are not cut.
                G.SetClip(OutlinePath)
                GDIHelper.GDITools.DrawInnerDropShadow(SystemColors.ControlDarkDark, 5, rContent, G)
                G.ResetClip()
            End If


            Dim pOutline As New Drawing2D.LinearGradientBrush(rOutline, SystemColors.ControlDarkDark, SystemColors.ControlLight, Drawing2D.LinearGradientMode.Vertical)

            ' The bars are drawn after the shadow and the border last, so each covers what came
            ' before along the shared edges.
            If Me._ShowHeader Then DrawHeader(G, HeaderRect)
            If Me._ShowFooter And Me._FooterHeight > 0 Then DrawFooter(G, FooterRect)

            Using pen As New Pen(pOutline, 1)
                G.DrawPath(pen, OutlinePath)
            End Using
            pOutline.Dispose()
        End If
    End Sub

    Private Sub DrawHeader(ByVal g As Graphics, ByVal HeaderRect As Rectangle)
        ' Only the top corners are rounded, since the header meets the body square below. The
        ' border is the same shape inset by one pixel, shading light to dark for a raised look.
        Dim HeaderPath As Drawing2D.GraphicsPath = GDIHelper.RoundedRectangle.Create(HeaderRect, 4, GDIHelper.RoundedRectangle.RectangleCorners.TopLeft Or GDIHelper.RoundedRectangle.RectangleCorners.TopRight)
        Dim pHeader As New Drawing2D.LinearGradientBrush(HeaderRect, SystemColors.Control, SystemColors.ControlDark, Drawing2D.LinearGradientMode.Vertical)

        Dim r3 As Rectangle = Rectangle.Inflate(HeaderRect, -1, -1)
        Dim pBorderOutline As New Drawing2D.LinearGradientBrush(HeaderRect, SystemColors.ControlLightLight, SystemColors.ControlDark, Drawing2D.LinearGradientMode.Vertical)
        Dim HeaderPathBorder As Drawing2D.GraphicsPath = GDIHelper.RoundedRectangle.Create(r3, 4, GDIHelper.RoundedRectangle.RectangleCorners.TopLeft Or GDIHelper.RoundedRectangle.RectangleCorners.TopRight)

        g.FillPath(pHeader, HeaderPath)
        g.DrawPath(New Pen(pBorderOutline, 1), HeaderPathBorder)
    End Sub

    Private Sub DrawFooter(ByVal g As Graphics, ByVal R As Rectangle)
        ' A zero height is raised to 1 so the gradient brush and path get a non-empty rectangle.
        If R.Height <= 0 Then R.Height = 1
        Dim FooterPath As Drawing2D.GraphicsPath = GDIHelper.RoundedRectangle.Create(R, 4, GDIHelper.RoundedRectangle.RectangleCorners.BottomLeft Or GDIHelper.RoundedRectangle.RectangleCorners.BottomRight)
        Dim pFooter As New Drawing2D.LinearGradientBrush(R, SystemColors.Control, SystemColors.ControlDark, Drawing2D.LinearGradientMode.Vertical)
        g.FillPath(pFooter, FooterPath)

        ' The inner stroke is inset 1 pixel at the sides and 2 at top and bottom.
        Dim FooterInnerPath As Drawing2D.GraphicsPath = GDIHelper.RoundedRectangle.Create(Rectangle.Inflate(R, -1, -2), 4, GDIHelper.RoundedRectangle.RectangleCorners.BottomLeft Or GDIHelper.RoundedRectangle.RectangleCorners.BottomRight)
        Dim pInnerStroke As New Drawing2D.LinearGradientBrush(R, SystemColors.ControlLight, SystemColors.ControlDarkDark, Drawing2D.LinearGradientMode.Vertical)
        g.DrawPath(New Pen(pInnerStroke, 1), FooterInnerPath)
        pInnerStroke.RotateTransform(180)

    End Sub

End Class

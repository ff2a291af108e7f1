' A Windows Forms user control that paints its own frame: a rounded outline, a header with a
' caption and an optional round status indicator, and a footer row of text buttons. CreateRects
' computes every rectangle and button path into fields, and OnPaint draws only from those fields,
' so any change to sizes, footer settings or the Buttons list needs CreateRects (through OnResize
' or UpdateButtons) before it shows. Buttons that do not fit in the footer move into a context
' menu, which a generated More button opens. Mouse handlers track the hovered button, set its
' pressed and checked flags and forward clicks to overridable hooks. A bgParID group maps its
' selected index to a parameter ID, shifted by one when NoParameterID_Zerro is set.
Imports System.Drawing.Drawing2D
Imports Globals
Imports Globals.GDIHelper
Imports System.IO

Public Class ProgrammerBaseControl
    Inherits UserControl

    ''' <summary>
    ''' The styles give flicker-free owner drawing, with a full repaint on every resize.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)

        ' Layout runs here before ButtonFont is assigned. This only works because Buttons is still
        ' empty, so no text is measured yet.
        Me.CreateOutLinePath()
        Me.CreateRects()
        Me.HeaderFont = New Font("Segoe UI", 9.0, FontStyle.Bold)
        Me.ButtonFont = New Font("Segoe UI", 8.0, FontStyle.Regular)
        Me.ButtonTextFormat = New StringFormat()
        Me.ButtonTextFormat.Alignment = StringAlignment.Center
        Me.ButtonTextFormat.LineAlignment = StringAlignment.Center

        ' The button is added after layout, so it gets a ClientRect only at the next CreateRects,
        ' which OnResize triggers once the control is sized.
        Me.Buttons.Add(New TProgrammerFaderButton("Open"))
    End Sub

#Region "Properties"


    ''' <summary>
    ''' Highlight fills the dot and adds a glow. Intermediate draws the glow and a dark ring but no
    ''' fill. Off draws only the dark dot with its bevel ring.
    ''' </summary>
    Enum IndicatorStateEnum
        Highlight
        Intermediate
        Off
    End Enum

    Public Property IndicatorColor As Color = SystemColors.Highlight

    Private _IndicatorState As IndicatorStateEnum = IndicatorStateEnum.Off
    ''' <summary>
    ''' The setter repaints only when the state actually changes.
    ''' </summary>
    Public Property IndicatorState As IndicatorStateEnum
        Get
            Return _IndicatorState
        End Get
        Set(value As IndicatorStateEnum)
            If value <> _IndicatorState Then
                _IndicatorState = value
                Invalidate()
            End If
        End Set
    End Property

    Private OutlinePath As GraphicsPath
    Private HeaderFont, ButtonFont As Font
    Private ButtonTextFormat As StringFormat
    Private HeaderRect, FooterRect, IndicatorRect As Rectangle
    ''' <summary>
    ''' Set by CreateRects to the area between header and footer, inset 1 px at each side.
    ''' </summary>
    Public ContentRectangle As Rectangle
    Public DrawInnerShadow As Boolean = True
    ''' <summary>
    ''' Set by OnMouseMove. It is the button that OnMouseDown presses and that OnMouseUp clicks or
    ''' uses to open the More menu.
    ''' </summary>
    Private MouseOverButton As TProgrammerFaderButton = Nothing
    ''' <summary>
    ''' CreateRects creates this only when buttons overflow the footer and leaves it Nothing
    ''' otherwise. It is never part of Buttons.
    ''' </summary>
    Private MoreButton As TProgrammerFaderButton = Nothing
    Private MoreContextMenu As ContextMenuStrip
    ''' <summary>
    ''' This is the side of the drop-down arrow square, and it also widens each drop-down button by
    ''' that much.
    ''' </summary>
    Dim DropDownIconSize As Integer = 10

    Private _Description As String = "Unknow"
    Public Property Description As String
        Get

            Return _Description
        End Get
        Set(value As String)
            _Description = value
            Invalidate()
        End Set
    End Property

    Private _ShowFooter As Boolean = True
    ''' <summary>
    ''' The setter only repaints. FooterRect and the button layout come from CreateRects, so a
    ''' change shows fully only after a resize or UpdateButtons.
    ''' </summary>
    Public Property ShowFooter As Boolean
        Get
            Return _ShowFooter
        End Get
        Set(value As Boolean)
            _ShowFooter = value
            Invalidate()
        End Set
    End Property

    Private _FooterHeight As Integer = 30
    ''' <summary>
    ''' Like ShowFooter, the new height reaches the layout only through CreateRects.
    ''' </summary>
    Public Property FooterHeight As Integer
        Get
            Return _FooterHeight
        End Get
        Set(value As Integer)
            _FooterHeight = value
            Invalidate()
        End Set
    End Property

    Private _ShowIndicator As Boolean = True
    Public Property ShowIndicator As Boolean
        Get
            Return _ShowIndicator
        End Get
        Set(value As Boolean)
            _ShowIndicator = value
            Invalidate()
        End Set
    End Property

    Private _ShowParameterID As Boolean = True
    ''' <summary>
    ''' The Count_ParameterID setter also sets bgParID.Visible, so whichever of the two runs last
    ''' decides.
    ''' </summary>
    Public Property ShowParameterID As Boolean
        Get
            Return _ShowParameterID
        End Get

        Set(value As Boolean)
            _ShowParameterID = value
            bgParID.Visible = value
        End Set
    End Property

    '-------------------- Value
    Private _ValueText As String = ""
    ''' <summary>
    ''' Label1 is placed in the header, right of the indicator, by CreateRects.
    ''' </summary>
    Public Property ValueText As String
        Get

            Return _ValueText
        End Get
        Set(value As String)
            _ValueText = value
            Label1.Text = value
        End Set
    End Property
    '----------- Buttons

    Private _AutoCheckButtons As Boolean = True
    ''' <summary>
    ''' When true, a click unchecks every button and checks the clicked one, so at most one button
    ''' stays checked.
    ''' </summary>
    Public Property AutoCheckButtons As Boolean
        Get
            Return _AutoCheckButtons
        End Get
        Set(value As Boolean)
            _AutoCheckButtons = value
        End Set
    End Property

    Public Buttons As New List(Of TProgrammerFaderButton)
    ''' <summary>
    ''' This is the count of leading Buttons laid out in the footer, and the rest live in the More
    ''' menu. It is -1 before the first layout and reset to 0 by each CreateRects.
    ''' </summary>
    Dim MaxVisibleButtons As Integer = -1
    '-----------Parameter ID
    Private _SelectedParameterID As Integer = 1
    ''' <summary>
    ''' When true, IDs start at 1 with no All item, so the group index is ID - 1. Otherwise index 0
    ''' is All and the index equals the ID.
    ''' </summary>
    Private _IsWheel As Boolean = False


#End Region



#Region "Drawing and layout"

    Private Sub CreateOutLinePath()
        ' Width and height are reduced by 1 so the stroke on the right and bottom edges stays
        ' inside the client area.
        Dim R As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height - 1)
        Me.OutlinePath = RoundedRectangle.Create(R, 4)
    End Sub

    ''' <summary>
    ''' The color is converted to HSL and only its luminosity is replaced. The method relies on
    ''' HSLColor converting back to Color on return.
    ''' </summary>
    Private Function LuminanceColor(ByVal Color As Color, ByVal V As Single) As Color
        Dim C As New GDIHelper.HSLColor(Color)
        C.Luminosity = V
        Return C
    End Function

    ''' <summary>
    ''' Drawing order is outline fill, then the inner shadow clipped to the outline, then header and
    ''' footer. The outline stroke comes last so it sits on top.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim G As Graphics = e.Graphics
        G.FillPath(SystemBrushes.ControlDark, Me.OutlinePath)
        G.SmoothingMode = SmoothingMode.HighQuality

        Dim R As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height)
        ' A control 1 px wide gives R.Width 0, and then only the background fill is drawn.
        If R.Width > 0 Then
            Dim ContentRect As New Rectangle(R.X, R.Y + Me.HeaderRect.Height, R.Width, R.Height - Me.HeaderRect.Height - Me.FooterRect.Height)
            If DrawInnerShadow Then
                G.SetClip(Me.OutlinePath)
                GDIHelper.GDITools.DrawInnerDropShadow(SystemColors.ControlDarkDark, 5, ContentRect, G, Nothing)
                G.ResetClip()
            End If

            Dim Brush As New LinearGradientBrush(R, SystemColors.ControlDarkDark, SystemColors.ControlLight, LinearGradientMode.Vertical)

            Me.DrawHeader(G, Me.HeaderRect)

            If Me.ShowFooter And Me.FooterHeight > 0 Then Me.DrawFooter(G, Me.FooterRect)
            G.DrawPath(New Pen(Brush, 1.0F), Me.OutlinePath)
        End If
    End Sub

    Private Sub DrawHeader(ByVal g As Graphics, ByVal HeaderRect As Rectangle)
        Dim HeaderPath As GraphicsPath = RoundedRectangle.Create(HeaderRect, 4, RoundedRectangle.RectangleCorners.TopLeft Or RoundedRectangle.RectangleCorners.TopRight)
        Dim Brush As New LinearGradientBrush(HeaderRect, SystemColors.Control, SystemColors.ControlDark, LinearGradientMode.Vertical)

        Dim PenRect As Rectangle = Rectangle.Inflate(HeaderRect, -1, -1)
        Dim BorderBrush As New LinearGradientBrush(HeaderRect, SystemColors.ControlLightLight, SystemColors.ControlDark, LinearGradientMode.Vertical)
        Dim HeaderPath2 As GraphicsPath = RoundedRectangle.Create(PenRect, 4, RoundedRectangle.RectangleCorners.TopLeft Or RoundedRectangle.RectangleCorners.TopRight)
        g.FillPath(Brush, HeaderPath)
        g.DrawPath(New Pen(BorderBrush), HeaderPath2)
        ' The caption's x offset is 20 px, which clears the indicator at x 4 with diameter 12
        ' (ending at 16). It is 5 px when the indicator is hidden.
        Dim D As Single = 20.0F
        If Me._ShowIndicator = False Then
            D = 5.0F
        End If
        ' The caption is drawn twice, black 1 px higher and then in the text color, which gives a
        ' 1 px shadow. A disabled control uses InactiveCaptionText for the upper copy.
        If Me.Enabled = True Then
            g.DrawString(Me.Description, Me.HeaderFont, Brushes.Black, New PointF(HeaderRect.X + D, HeaderRect.Y + 1))
            g.DrawString(Me.Description, Me.HeaderFont, SystemBrushes.ControlText, New PointF(HeaderRect.X + D, HeaderRect.Y + 2))
        Else
            g.DrawString(Me.Description, Me.HeaderFont, Brushes.Black, New PointF(HeaderRect.X + D, HeaderRect.Y + 1))
            g.DrawString(Me.Description, Me.HeaderFont, SystemBrushes.InactiveCaptionText, New PointF(HeaderRect.X + D, HeaderRect.Y + 2))

        End If
        If Me._ShowIndicator = True Then
            DrawIndicator(g, Me.IndicatorRect)
        End If
    End Sub
    ''' <summary>
    ''' The glow ellipse is R inflated by 3 px, with a path gradient from IndicatorColor at the
    ''' center to fully transparent at the rim. For the 12x12 indicator at (4,5), the glow is 18x18
    ''' at (1,2).
    ''' </summary>
    Private Sub DrawIndicator(ByVal g As Graphics, ByVal R As Rectangle)
        If Not Me.IndicatorState = IndicatorStateEnum.Off Then
            Dim P As New GraphicsPath
            P.AddEllipse(Rectangle.Inflate(R, +3, 3))
            Dim GlowBrush As New PathGradientBrush(P)
            GlowBrush.SurroundColors = New Color() {Color.FromArgb(0, Me.IndicatorColor)}
            GlowBrush.CenterColor = Me.IndicatorColor
            GlowBrush.FocusScales = New PointF(0.0F, 0.0F)
            g.FillPath(GlowBrush, P)
        End If
        g.FillEllipse(SystemBrushes.ControlDarkDark, R)
        Select Case Me.IndicatorState
            Case IndicatorStateEnum.Highlight
                ' Only Highlight fills the inner ellipse, which is R shrunk by 2 px (8x8).
                ' Intermediate gets just the ring below, darkened to luminosity 0.3.
                g.FillEllipse(New SolidBrush(Me.IndicatorColor), Rectangle.Inflate(R, -2, -2))
        End Select
        If Not Me.IndicatorState = IndicatorStateEnum.Off Then
            g.DrawEllipse(New Pen(Me.LuminanceColor(Me.IndicatorColor, 0.3F), 2.0F), Rectangle.Inflate(R, -2, -2))
        End If
        Dim Brush As New LinearGradientBrush(Rectangle.Inflate(R, 1, 1), SystemColors.ControlDarkDark, SystemColors.ControlLightLight, LinearGradientMode.Vertical)
        g.DrawEllipse(New Pen(Brush), R)
    End Sub

    Private Sub DrawFooter(ByVal g As Graphics, ByVal R As Rectangle)
        ' LinearGradientBrush rejects a rectangle with zero height, so the height is clamped to 1.
        If R.Height <= 0 Then R.Height = 1
        Dim FooterPath As GraphicsPath = RoundedRectangle.Create(R, 4, RoundedRectangle.RectangleCorners.BottomLeft Or RoundedRectangle.RectangleCorners.BottomRight)
        Dim Brush As New LinearGradientBrush(R, SystemColors.Control, SystemColors.ControlDark, LinearGradientMode.Vertical)
        g.FillPath(Brush, FooterPath)
        Dim FooterPath2 As GraphicsPath = RoundedRectangle.Create(Rectangle.Inflate(R, -1, -2), 4, RoundedRectangle.RectangleCorners.BottomLeft Or RoundedRectangle.RectangleCorners.BottomRight)
        Dim Brush2 As New LinearGradientBrush(R, SystemColors.ControlLight, SystemColors.ControlDarkDark, LinearGradientMode.Vertical)
        g.DrawPath(New Pen(Brush2, 1.0F), FooterPath2)

        Brush2.RotateTransform(180.0F)
        ' Only the first MaxVisibleButtons entries have a current footer position, and the rest
        ' are reached through the More menu.
        For i As Integer = 0 To Buttons.Count - 1
            If i < Me.MaxVisibleButtons Then
                Me.DrawButton(Buttons(i), g)
            End If
        Next
        If Not Me.MoreButton Is Nothing Then
            Me.DrawButton(Me.MoreButton, g)
        End If

    End Sub
    ''' <summary>
    ''' A button looks pressed while it is held down or checked. The More button also looks pressed
    ''' whenever a button hidden in its menu is checked, and it is always drawn enabled.
    ''' </summary>
    Private Sub DrawButton(ByVal btn As TProgrammerFaderButton, ByVal G As Graphics)
        Dim ForceDown As Boolean = False
        If btn Is Me.MoreButton Then
            ForceDown = Me.MoreButtonMustBeDown
            btn.Enabled = True
        End If
        If btn.Down Or btn.Checked Or ForceDown Then
            GDIHelper.GDITools.DrawInnerDropShadow(SystemColors.ControlDarkDark, 10, btn.ClientRect, G, btn.Path)
            Dim Brush As New LinearGradientBrush(btn.ClientRect, SystemColors.ControlDarkDark, SystemColors.ControlLight, LinearGradientMode.Vertical)
            G.DrawPath(New Pen(Brush, 1.0F), btn.Path)
        End If

        ' A disabled control draws each button disabled. The button keeps its own Enabled, so it
        ' is back once the control is enabled again.
        Dim IsEnabled As Boolean = btn.Enabled
        If Me.Enabled = False Then
            IsEnabled = False
        End If

        Dim V As Integer = 0
        ' Drop-down text is shifted left by DropDownIconSize - 2 (8 px with the default 10), so
        ' text and arrow together sit roughly centered.
        If btn.DropDown Then V = Me.DropDownIconSize - 2
        G.DrawString(btn.Text, Me.ButtonFont, Brushes.Black, New Rectangle(btn.ClientRect.X - V, btn.ClientRect.Y - 1, btn.ClientRect.Width, btn.ClientRect.Height), Me.ButtonTextFormat)
        G.DrawString(btn.Text, Me.ButtonFont, If(IsEnabled, SystemBrushes.ControlText, SystemBrushes.InactiveCaptionText), New Rectangle(btn.ClientRect.X - V, btn.ClientRect.Y, btn.ClientRect.Width, btn.ClientRect.Height), Me.ButtonTextFormat)
        ' This is the 1 px separator at the right edge, drawn in the gap that CreateRects leaves
        ' between buttons.
        G.DrawLine(New Pen(SystemBrushes.ControlDark), btn.ClientRect.Right, btn.ClientRect.Top, btn.ClientRect.Right, btn.ClientRect.Bottom)

        If btn.DropDown Then
            Dim S As Size = TextRenderer.MeasureText(btn.Text, Me.ButtonFont)
            ' The arrow square starts 3 px after the measured text and is centered vertically. The
            ' triangle spans its full width, from a quarter down to a quarter up from the bottom.
            Dim R0 As New Rectangle(btn.ClientRect.X + S.Width + 3, btn.ClientRect.Y + ((btn.ClientRect.Height / 2) - (Me.DropDownIconSize / 2)), Me.DropDownIconSize, Me.DropDownIconSize)
            Dim P As New GraphicsPath
            P.AddPolygon(New Point() _
                {New Point(R0.Left, R0.Top + (R0.Height / 4)), New Point(R0.Right, R0.Top + (R0.Height / 4)), New Point(R0.Left + (R0.Width / 2), R0.Bottom - (R0.Height / 4))})
            G.FillPath(SystemBrushes.ControlDarkDark, P)
            Dim ArrowBrush As New LinearGradientBrush(R0, SystemColors.ControlDarkDark, SystemColors.ControlLightLight, LinearGradientMode.Vertical)
            G.DrawPath(New Pen(ArrowBrush), P)
        End If
        If Me.MouseOverButton Is btn Then
            G.DrawPath(SystemPens.Highlight, btn.Path)
        End If
    End Sub

    ''' <summary>
    ''' The scan starts at the first overflowed index, so a checked button still shown in the footer
    ''' never counts.
    ''' </summary>
    Private Function MoreButtonMustBeDown() As Boolean
        For i As Integer = MaxVisibleButtons To Me.Buttons.Count - 1
            If Me.Buttons(i).Checked Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Public entry for a new layout after Buttons, their texts or the footer settings change.
    ''' </summary>
    Public Sub UpdateButtons()
        Me.CreateRects()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' The header is fixed at 20 px and the indicator at a 12 px diameter, placed at (4,5). The
    ''' footer is anchored to the bottom and has height 0 when hidden. Label1 starts at x 16 and
    ''' fills the rest of the header.
    ''' </summary>
    Private Sub CreateRects()
        Dim R As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height)

        Dim HeaderHeight As Integer = 20
        Me.HeaderRect = New Rectangle(R.X, R.Y, R.Width, HeaderHeight)

        Dim IndicatorDiameter As Integer = Me.HeaderRect.Height - 8
        Me.IndicatorRect = New Rectangle(4, 5, IndicatorDiameter, IndicatorDiameter)

        Me.FooterRect = New Rectangle(R.X, R.Bottom - If(Me.ShowFooter, Me.FooterHeight, 0), R.Width, If(Me.ShowFooter, Me.FooterHeight, 0))
        Label1.SetBounds(HeaderRect.X + (IndicatorRect.Width + IndicatorRect.X), HeaderRect.Y + 4, HeaderRect.Width - (IndicatorRect.Width + IndicatorRect.X), HeaderRect.Height - 2)
        Me.ContentRectangle = New Rectangle(R.X + 1, Me.HeaderRect.Bottom + 1, R.Width - 2, Me.FooterRect.Top - Me.HeaderRect.Bottom - 4)

        Me.MoreButton = Nothing
        Me.MaxVisibleButtons = 0
        Dim TotalRect As New Rectangle(Me.FooterRect.X, Me.FooterRect.Y, 20, Me.FooterRect.Height)
        Dim X As Integer = Me.FooterRect.X + 2
        ' Trace, with FooterRect.Right 200: X starts at 2, and "Open" measured at 35 gives
        ' 2+35+10+50 = 97, which fits. The button gets width 45 and X moves to 48. The first
        ' button that fails the test is replaced by More at the same X.
        For i As Integer = 0 To Buttons.Count - 1
            Dim MoreSpace As Integer = 50
            Dim btn As TProgrammerFaderButton = Buttons(i)
            Dim HasMore As Boolean = False
            ' The last button needs no reserve, since no More button can follow it.
            If i = Buttons.Count - 1 Then MoreSpace = 0

            ' The fit test measures the button's width as it is set further down. MoreSpace keeps 50
            ' px free for a More button behind this one.
            If (X + TextRenderer.MeasureText(btn.Text, Me.ButtonFont).Width + 10 + If(btn.DropDown, Me.DropDownIconSize, 0) + MoreSpace) > Me.FooterRect.Right Then
                Me.MoreButton = New TProgrammerFaderButton("More")
                Me.MoreButton.DropDown = True
                HasMore = True
                btn = Me.MoreButton
            End If
            Dim S As Size = TextRenderer.MeasureText(btn.Text, Me.ButtonFont)
            Dim D As Integer = If(btn.DropDown, Me.DropDownIconSize, 0)
            btn.ClientRect = New Rectangle(X, Me.FooterRect.Y + 2, S.Width + 10 + D, Me.FooterRect.Height - 5)

            ' Only index 0 rounds its bottom-left corner to match the footer. If More replaces
            ' index 0, More gets that corner.
            If i = 0 Then
                btn.Path = RoundedRectangle.Create(btn.ClientRect, 4, RoundedRectangle.RectangleCorners.BottomLeft)
            Else
                btn.Path = New GraphicsPath
                btn.Path.AddRectangle(btn.ClientRect)
            End If

            ' The loop exits before counting, so the replaced button and every later one go into
            ' the menu.
            If HasMore Then Exit For
            Me.MaxVisibleButtons += 1

            ' The 1 px step leaves room for the separator line.
            X += btn.ClientRect.Width + 1
        Next
        If Not Me.MoreButton Is Nothing Then
            ' The old menu is disposed before rebuilding, so repeated layouts do not pile up
            ' menus. Each item carries its button in Tag for OnMoreItemClicked and OnMouseUp.
            If Not Me.MoreContextMenu Is Nothing Then
                Me.MoreContextMenu.Dispose()
                Me.MoreContextMenu = Nothing
            End If
            Me.MoreContextMenu = New ContextMenuStrip
            For i As Integer = Me.MaxVisibleButtons To Buttons.Count - 1
                Dim It As New ToolStripMenuItem()
                AddHandler It.Click, AddressOf OnMoreItemClicked
                It.Text = Buttons(i).Text
                It.Tag = Buttons(i)
                ' Checked and Enabled are copied at build time. OnMouseUp refreshes Checked before
                ' showing the menu, but not Enabled.
                It.Checked = Buttons(i).Checked
                It.Enabled = Buttons(i).Enabled
                Me.MoreContextMenu.Items.Add(It)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The outline and layout are rebuilt here, and ResizeRedraw takes care of the repaint.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        Me.CreateOutLinePath()
        Me.CreateRects()
    End Sub

    ''' <summary>
    ''' Menu picks follow the same single-check rule as footer clicks. They then invalidate, so
    ''' More's pressed look updates.
    ''' </summary>
    Private Sub OnMoreItemClicked(sender As Object, e As System.EventArgs)
        Dim I As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim btn As TProgrammerFaderButton = DirectCast(I.Tag, TProgrammerFaderButton)
        If Me.AutoCheckButtons Then
            For Each B As TProgrammerFaderButton In Me.Buttons
                B.Checked = False
            Next
            btn.Checked = True
        End If
        Invalidate()
        Me.OnButtonWasClicked(btn, New EventArgs())
    End Sub
    ''' <summary>
    ''' The sender passed on is the clicked button, not the control.
    ''' </summary>
    Protected Overridable Sub OnButtonWasClicked(ByVal sender As Object, ByVal e As EventArgs)
        Me.OnButtonClick(sender, e)
    End Sub

    ''' <summary>
    ''' The right and bottom edges are excluded, as in Rectangle.Contains.
    ''' </summary>
    Private Function MouseOverRect(ByVal X As Integer, ByVal y As Integer, ByVal R As Rectangle) As Boolean
        Return X >= R.Left And X < R.Right And y >= R.Top And y < R.Bottom
    End Function

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim LastOverButton As TProgrammerFaderButton = Me.MouseOverButton
        Me.MouseOverButton = Nothing
        ' Hover is tested only inside the footer, and only on the buttons drawn there: those in
        ' the More menu keep a stale rectangle. More is tested last, and unlike the other buttons
        ' its Enabled is not checked.
        If Me.MouseOverRect(e.X, e.Y, Me.FooterRect) Then
            ' The first enabled button under the cursor wins.
            For i As Integer = 0 To Me.MaxVisibleButtons - 1
                If Me.MouseOverRect(e.X, e.Y, Me.Buttons(i).ClientRect) And Me.Buttons(i).Enabled Then
                    Me.MouseOverButton = Me.Buttons(i)
                    Exit For
                End If
            Next
            If Me.MoreButton IsNot Nothing Then
                If Me.MouseOverRect(e.X, e.Y, Me.MoreButton.ClientRect) Then
                    Me.MouseOverButton = Me.MoreButton
                End If
            End If
        End If

        ' The control repaints only when the hovered button changes, not on every mouse move.
        If Not LastOverButton Is MouseOverButton Then Invalidate()
    End Sub
    ''' <summary>
    ''' Pressing only changes the look. The click itself is decided on release from MouseOverButton.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Not Me.MouseOverButton Is Nothing Then
            Me.MouseOverButton.Down = True
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Dim AnyWasDown As Boolean = False
        ' The indicator reacts to a release over its rectangle, whether or not the press started
        ' there.
        If Me.MouseOverRect(e.X, e.Y, Me.IndicatorRect) Then
            Me.OnIndicatorClick(Me, New EventArgs)
        End If
        If Me.MouseOverButton IsNot Nothing Then
            ' Releasing over More never counts as a button click. It opens the menu below instead.
            If Not Me.MouseOverButton Is Me.MoreButton Then
                If Me.AutoCheckButtons Then
                    For Each B In Me.Buttons
                        B.Checked = False
                    Next
                    Me.MouseOverButton.Checked = True

                End If
                Me.OnButtonWasClicked(MouseOverButton, New EventArgs())
            End If
        End If
        ' AnyWasDown records whether anything was pressed, so a single repaint clears all pressed
        ' looks.
        For Each B As TProgrammerFaderButton In Me.Buttons
            If B.Down Then AnyWasDown = True
            B.Down = False
        Next
        Dim Pos As Point
        If Not Me.MoreButton Is Nothing Then
            If Me.MouseOverButton Is Me.MoreButton Then
                ' The menu is anchored at More's bottom-left corner, converted to screen
                ' coordinates.
                Pos = New Point(Me.MoreButton.ClientRect.Left, Me.MoreButton.ClientRect.Bottom)
                Pos = Me.PointToScreen(Pos)
                ' Checked states may have changed since the menu was built, so they are copied
                ' back from the buttons.
                For Each C In Me.MoreContextMenu.Items
                    Dim ITM As TProgrammerFaderButton = C.Tag
                    CType(C, ToolStripMenuItem).Checked = ITM.Checked
                Next
                Me.MoreContextMenu.Show(Pos)
            End If
            If Me.MoreButton.Down Then AnyWasDown = True
            Me.MoreButton.Down = False
        End If


        If AnyWasDown Then Me.Invalidate()
    End Sub
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        ' This clears the hover highlight when the cursor leaves the control.
        If Not Me.MouseOverButton Is Nothing Then
            Me.MouseOverButton = Nothing
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The value is the highest ID. Without the wheel flag, value 4 gives All,1,2,3,4 (five items),
    ''' and the getter returns 5 - 1 = 4. With it, 1..4 gives four items and the getter returns 4,
    ''' so both round-trip.
    ''' </summary>
    Public Property Count_ParameterID As Integer
        Get
            Dim R As Integer = Me.bgParID.Items.Count - 1
            If _IsWheel Then R = R + 1
            Return R
        End Get

        Set(value As Integer)
            Me.bgParID.Items.Clear()
            Dim ID As Integer = 0
            If _IsWheel Then ID = 1

            For i As Integer = ID To value
                Dim S As String = "All"
                If i > 0 Then S = i.ToString
                Dim ButtonItem As New ButtonGroupItem(S)
                Me.bgParID.Items.Add(ButtonItem)
            Next
            ' The group is hidden when it offers at most one real choice. Without the wheel flag
            ' it needs more than 2 items (All plus two IDs), so value 1 gives All,1 and hides it.
            ' With the flag it needs more than 1 item.
            ID = 2
            If _IsWheel Then ID = 1
            If Me.bgParID.Items.Count <= ID Then
                Me.bgParID.Visible = False
            Else
                Me.bgParID.Visible = True
            End If

        End Set
    End Property

    ''' <summary>
    ''' The setter does not rebuild bgParID items. Count_ParameterID reads the flag, so set this one
    ''' first for the items to match.
    ''' </summary>
    Public Property NoParameterID_Zerro As Boolean
        Get
            Return _IsWheel
        End Get

        Set(value As Boolean)
            _IsWheel = value
            _SelectedParameterID = 1

        End Set
    End Property

    ''' <summary>
    ''' The ID is stored as given and converted to an index. With the wheel flag, ID 3 selects index
    ''' 2. Without it, ID 3 selects index 3, and 0 selects All.
    ''' </summary>
    Public Property SelectedParameterID As Integer
        Get
            Return _SelectedParameterID
        End Get

        Set(value As Integer)
            _SelectedParameterID = value

            If _IsWheel Then
                value = value - 1
            End If
            Me.bgParID.SelectedIndex = value
        End Set
    End Property
    ''' <summary>
    ''' This is the reverse mapping: a selected index becomes an ID before it reaches the hook.
    ''' </summary>
    Private Sub bgParID_OnChangeSelectedIndex(Sender As Object, e As EventArgs) Handles bgParID.OnChangeSelectedIndex
        Dim j As Integer = Me.bgParID.SelectedIndex
        If _IsWheel Then
            j = j + 1
        End If
        Me.OnParameterIDClick(Me, j)
    End Sub
    ''' <summary>
    ''' Empty hook for derived controls. It receives the ID, not the group index.
    ''' </summary>
    Protected Overridable Sub OnParameterIDClick(ByVal sender As Object, ByVal SelectedID As Integer)

    End Sub

    ''' <summary>
    ''' Empty hook, raised from OnMouseUp when the release falls inside IndicatorRect.
    ''' </summary>
    Protected Overridable Sub OnIndicatorClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Empty hook. The sender is the clicked TProgrammerFaderButton.
    ''' </summary>
    Protected Overridable Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
#End Region
    ' === Config
    Private Sub btnFX_Click(sender As Object, e As EventArgs) Handles btnFX.Click
        ' The control itself is passed as sender in place of btnFX.
        Me.OnButtonEffect_Click(Me, e)

    End Sub

    Private Sub btnFan_Click(sender As Object, e As EventArgs)
        Me.OnButtonFanning_Click(Me, e)
    End Sub
    Protected Overridable Sub OnButtonEffect_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Protected Overridable Sub OnButtonFanning_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub


End Class

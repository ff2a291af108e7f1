' Draws a scrollable grid of fixed-size cells and reports mouse activity on them by cell index.
' Entries in Items are placed by their own CellIndex, not by their list position; cells without an
' entry are drawn as plain numbered squares. OnPaint recomputes the column count on every paint
' and sets the scroll range. The mouse handlers and GetCellIndex then use that column count to
' turn pixel positions into cell indices. Selection state lives on the items themselves and is
' changed on mouse down and up according to SelectionMode, and a press followed by a drag raises
' BeginDrag.
Imports System.Drawing.Drawing2D

''' <summary>
''' The DefaultEvent attribute makes the designer create an OnButtonMouseUp handler when the control
''' is double-clicked.
''' </summary>
<System.ComponentModel.DefaultEvent("OnButtonMouseUp")> Public Class ButtonMatrix

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' ResizeRedraw matters beyond appearance, because a repaint after resizing is what
        ' recomputes _NumCellX for hit testing; double buffering avoids flicker while scrolling.
        Me.SetStyle(ControlStyles.UserPaint Or _
        ControlStyles.AllPaintingInWmPaint Or _
        ControlStyles.ResizeRedraw Or _
        ControlStyles.OptimizedDoubleBuffer, True)
        ' Without AllowDrop, the OnDragEnter, OnDragOver and OnDragDrop overrides below would not
        ' be raised for this control.
        Me.AllowDrop = True

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Public Event OnButtonMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, CellIndex As Int32)
    Public Event OnButtonMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, CellIndex As Int32)
    Public Event OnButtonMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, CellIndex As Int32)
    Public Event BeginDrag(ByVal sender As Object, ByVal ButtonToDrag As ButtonGroupItem)

#Region "Settings"

    Public Items As New List(Of ButtonGroupItem)

    ''' <summary>
    ''' Set only in OnPaint, so it stays 0 until the first paint, and GetCellIndex and RangeIn rely
    ''' on the value from the last paint.
    ''' </summary>
    Private _NumCellX As Int32 = 0
    Public ReadOnly Property NumCellX() As Int32
        Get
            Return _NumCellX
        End Get
    End Property

    ''' <summary>
    ''' Total number of cells drawn, whether or not an item occupies them; indices run from 0 to
    ''' CellCount - 1.
    ''' </summary>
    Private _CellCount As Int32 = 999
    Public Property CellCount() As Int32
        Get
            Return _CellCount
        End Get
        Set(ByVal value As Int32)
            _CellCount = value
            Invalidate()
        End Set
    End Property

    Private _CellSize As New Size(64, 64)
    Public Property CellSize() As Size
        Get
            Return _CellSize
        End Get
        Set(ByVal value As Size)
            _CellSize = value
            Invalidate()
        End Set
    End Property

    Private _ShowCellID As Boolean = True
    Public Property ShowCellID() As Boolean
        Get
            Return _ShowCellID
        End Get
        Set(ByVal value As Boolean)
            _ShowCellID = value
            Invalidate()
        End Set
    End Property

    Private _IconSize As Int32 = 24
    Public Property IconSize() As Int32
        Get
            Return _IconSize
        End Get
        Set(ByVal value As Int32)
            _IconSize = value
            Invalidate()
        End Set
    End Property

    Private _SelectionMode As SelectionModes = SelectionModes.None
    Public Enum SelectionModes
        None
        SingleSelection
        MultiSelection
    End Enum
    Public Property SelectionMode() As SelectionModes
        Get
            Return _SelectionMode
        End Get
        Set(ByVal value As SelectionModes)
            ' Unlike the other setters, this one does not repaint, so existing Selected flags stay
            ' as they are until the next mouse up.
            _SelectionMode = value
        End Set
    End Property

    Public Property DrawColorCorner() As Boolean = False
    Public Property CornerColor() As Color = Color.Red
#End Region

#Region "Painting"

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' The 2 pixels are kept free next to the scrollbar; e.g. Width 300 and a 17-pixel bar
        ' leave 281, and 281 / 64 floors to 4 columns.
        Dim AvailWidth As Int32 = Me.Width - VScrollBar1.Width - 2
        _NumCellX = Int(AvailWidth / _CellSize.Width)

        If (_NumCellX > 0) Then
            ' With 999 cells and 4 columns this gives 249, so rows 0 to 249 are looped (1000
            ' slots); the CellIndex + 1 <= _CellCount test skips the surplus slot 999.
            Dim MaxYCount As Int32 = Int(_CellCount / _NumCellX)
            ' Pixels of content that do not fit: 250 rows * 64 = 16000, minus a 400-pixel-high
            ' control, gives a scroll maximum of 15600.
            Dim MargeY = (((MaxYCount + 1) * _CellSize.Height) - Me.Height)
            If (MargeY < 0) Then MargeY = 0

            VScrollBar1.Maximum = MargeY

            For CellYCount As Int32 = 0 To MaxYCount

                For CellXCount As Int32 = 0 To _NumCellX - 1

                    Dim pxX As Single = CellXCount * _CellSize.Width
                    Dim pxY As Single = CellYCount * _CellSize.Height - VScrollBar1.Value

                    ' Culling: rows lying completely below or above the visible area are skipped,
                    ' so only a few rows are drawn, however large CellCount is.
                    Dim Draw As Boolean = True
                    If (pxY > Me.Height) Then Draw = False
                    If (pxY + _CellSize.Height < 0) Then Draw = False

                    If Draw Then

                        Dim CellIndex As Int32 = CellXCount + (CellYCount * _NumCellX)
                        If (CellIndex + 1 <= _CellCount) Then

                            Dim Button As ButtonGroupItem = GetButtonFromCellIndex(CellIndex)

                            If Button Is Nothing Then
                                PaintCell(e.Graphics, pxX, pxY, CellIndex)
                            Else
                                PaintButton(e.Graphics, Button, pxX, pxY)
                            End If

                        End If
                    End If

                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Layers are drawn in a fixed order: background or selection shadow, checked shadow, icon,
    ''' palette swatch, text, cell number, disabled overlay, corner mark and border. Later layers
    ''' cover earlier ones, e.g. the grey overlay also dims the text.
    ''' </summary>
    Private Sub PaintButton(ByVal g As Graphics, ByVal btn As ButtonGroupItem, ByVal pxX As Int32, pxY As Int32)
        Dim BackColor1 As Color = SystemColors.ControlLight
        Dim BackColor2 As Color = SystemColors.ControlDark

        Dim rect As New Rectangle(pxX, pxY, _CellSize.Width, _CellSize.Height)
        Dim br As New LinearGradientBrush(rect, BackColor1, BackColor2, LinearGradientMode.Vertical)
        Dim sf As New StringFormat
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' A selected button gets an inner shadow instead of the rounded gradient fill, which gives
        ' it a pressed look.
        If btn.Selected Then
            Globals.GDIHelper.GDITools.DrawInnerDropShadow(SystemColors.ControlDarkDark, 15, rect, g)
        Else
            Dim path As GraphicsPath = Me.RoundedRectangle(rect, 8)
            g.FillPath(br, path)
            path.Dispose()
        End If

        If btn.Checked Then
            Globals.GDIHelper.GDITools.DrawInnerDropShadow(SystemColors.ButtonHighlight, 15, rect, g)
        End If


        If btn.Image IsNot Nothing Then
            ' Centers the icon and shifts it 4 pixels down; for a 64-pixel cell and IconSize 24 it
            ' lands at offset (20, 24).
            Dim rect2 As New Rectangle(rect.X + (rect.Width / 2) - (_IconSize / 2), 4 + rect.Y + (rect.Height / 2) - (_IconSize / 2), _IconSize, _IconSize)
            g.DrawImage(btn.Image, rect2)
        End If

        If btn.HasPaletteColor Then
            Dim rect2 As Rectangle
            ' With text, the swatch becomes a strip a third as tall, just below the center (offset
            ' y 42, height 8 for the defaults). Without text, it takes the icon's square slot.
            If btn.Text <> "" Then
                rect2 = New Rectangle(rect.X + (rect.Width / 2) - (_IconSize / 2), rect.Y + (rect.Height / 2) + 10, _IconSize, _IconSize / 3)
            Else
                rect2 = New Rectangle(rect.X + (rect.Width / 2) - (_IconSize / 2), 4 + rect.Y + (rect.Height / 2) - (_IconSize / 2), _IconSize, _IconSize)
            End If
            Using palette As New SolidBrush(btn.PaletteColor)
                g.FillRectangle(palette, rect2)
            End Using
        End If

        If btn.Text <> "" Then
            Dim RectText As Rectangle = rect
            ' When there is an icon, the text moves to the lower half of the cell so it does not
            ' cover it.
            If btn.Image IsNot Nothing Then
                RectText = New Rectangle(rect.X, rect.Y + (rect.Height / 2), rect.Width, rect.Height / 2)
            End If
            ' The text is drawn twice, first in a dark color one pixel higher, then in TextColor,
            ' for an embossed effect.
            Dim rect3 As Rectangle = RectText
            rect3.Y -= 1

            g.DrawString(btn.Text, Me.Font, SystemBrushes.ControlDarkDark, rect3, sf)

            Dim textbrush As SolidBrush = New SolidBrush(btn.TextColor)
            g.DrawString(btn.Text, Me.Font, textbrush, RectText, sf)
            textbrush.Dispose()
            textbrush = Nothing
        End If

        Dim NumberBrush As SolidBrush = SystemBrushes.ControlLightLight
        If (btn.HighLighted = True) Then NumberBrush = SystemBrushes.Highlight

        ' Cell numbers are shown 1-based, while CellIndex itself is 0-based.
        If _ShowCellID Then g.DrawString((btn.CellIndex + 1).ToString, Me.Font, NumberBrush, pxX + 2, pxY + 2)

        If btn.Enabled = False Then
            Dim path As GraphicsPath = Me.RoundedRectangle(rect, 8)
            Dim greybrush As SolidBrush = New SolidBrush(Color.FromArgb(200, 25, 25, 25))
            g.FillPath(greybrush, path)
            greybrush.Dispose()
            path.Dispose()
        End If

        If Me.DrawColorCorner Then

            Dim pts = New List(Of PointF)
            pts.Add(New PointF(rect.Right - 10, rect.Top + 2))
            pts.Add(New PointF(rect.Right - 2, rect.Top + 2))
            pts.Add(New PointF(rect.Right - 2, rect.Top + 10))
            Using corner As New SolidBrush(Me.CornerColor)
                g.FillPolygon(corner, pts.ToArray)
            End Using

        End If

        g.DrawRectangle(SystemPens.ControlDark, rect)
        br.Dispose()
        sf.Dispose()

    End Sub

    Private Sub PaintCell(ByVal g As Graphics, ByVal pxX As Int32, pxY As Int32, ByVal CellIndex As Int32)
        Dim rect2 As New Rectangle(pxX, pxY, _CellSize.Width, _CellSize.Height)

        g.FillRectangle(SystemBrushes.ControlDark, rect2)
        g.DrawRectangle(SystemPens.ControlDarkDark, rect2)

        If _ShowCellID Then g.DrawString((CellIndex + 1).ToString, Me.Font, SystemBrushes.ControlLightLight, pxX + 2, pxY + 2)
    End Sub


#End Region

#Region "Mouse handling"

    Private _MemPosition As Point
    Private _MemButton As ButtonGroupItem
    ''' <summary>
    ''' In SelectionModes.None, a left press marks the button Selected only as a temporary pressed
    ''' look. MouseUp clears it again, and MouseMove uses _MemButton and _MemPosition to detect a
    ''' drag.
    ''' </summary>
    Private Sub ButtonMatrix_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim pX As Int32 = e.X
        Dim pY As Int32 = e.Y
        ' Clamping first means a press to the right of the last column still maps to that column
        ' instead of to a cell in the next row.
        RangeIn(pX, pY)

        _MemButton = Nothing
        _MemPosition = e.Location

        Dim CellIndex As Int32 = GetCellIndex(pX, pY)
        Dim Button As ButtonGroupItem = GetButtonFromCellIndex(CellIndex)

        If Button IsNot Nothing Then

            If (_SelectionMode = SelectionModes.None) And (e.Button = Windows.Forms.MouseButtons.Left) Then
                Button.Selected = True
                _MemButton = Button
            End If

            Invalidate()

        End If

        RaiseEvent OnButtonMouseDown(Me, e, CellIndex)

    End Sub

    Private Sub ButtonMatrix_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim pX As Int32 = e.X
        Dim pY As Int32 = e.Y
        RangeIn(pX, pY)

        Dim CellIndex As Int32 = GetCellIndex(pX, pY)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The offset is measured from the unclamped press position; a move of more than 12
            ' pixels on either axis counts as a drag, e.g. moving 13 pixels right.
            Dim deltalocationOffset As Point = e.Location - _MemPosition
            If ((Math.Abs(deltalocationOffset.X) > 12) Or (Math.Abs(deltalocationOffset.Y) > 12)) AndAlso (_MemButton IsNot Nothing) Then

                _MemButton.Selected = False
                Invalidate()

                ' Exit Sub means OnButtonMouseMove is not raised for the move that starts the
                ' drag.
                RaiseEvent BeginDrag(Me, _MemButton)

                Exit Sub
            End If
        End If

        RaiseEvent OnButtonMouseMove(Me, e, CellIndex)

    End Sub

    Private Sub ButtonMatrix_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim pX As Int32 = e.X
        Dim pY As Int32 = e.Y
        RangeIn(pX, pY)

        ' Clears the temporary pressed look that MouseDown set, before any mode-specific selection
        ' is applied.
        If _SelectionMode = SelectionModes.None Then
            DeSelectAll()
            Invalidate()
        End If

        Dim CellIndex As Int32 = GetCellIndex(pX, pY)
        Dim Button As ButtonGroupItem = GetButtonFromCellIndex(CellIndex)

        If (Button IsNot Nothing) And (e.Button = Windows.Forms.MouseButtons.Left) Then

            ' SingleSelection keeps exactly the clicked button selected; MultiSelection toggles
            ' only the clicked one, leaving the others as they are.
            If (_SelectionMode = SelectionModes.SingleSelection) Then
                DeSelectAll()
                Button.Selected = True

            ElseIf (_SelectionMode = SelectionModes.MultiSelection) Then
                Button.Selected = Not Button.Selected

            End If

            Invalidate()

        End If

        RaiseEvent OnButtonMouseUp(Me, e, CellIndex)

    End Sub

    Private Sub ButtonMatrix_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) _
                Handles Me.MouseWheel

        Dim NewValue As Int32 = VScrollBar1.Value
        If (e.Delta < 0) Then
            ' A wheel turn toward the user (negative delta) scrolls down by half a cell height,
            ' e.g. 32 pixels for 64-pixel cells; the result is clamped to the scroll range below.
            NewValue = CInt(NewValue + (_CellSize.Height / 2))
        Else
            NewValue = CInt(NewValue - (_CellSize.Height / 2))
        End If

        If (NewValue < 0) Then NewValue = 0
        If (NewValue > VScrollBar1.Maximum) Then NewValue = VScrollBar1.Maximum

        VScrollBar1.Value = NewValue
        Invalidate()

    End Sub

    Private Sub VScrollBar1_Scroll(sender As Object, _
                                   e As System.Windows.Forms.ScrollEventArgs) _
                                   Handles VScrollBar1.Scroll

        Invalidate()

    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As DragEventArgs)
        MyBase.OnDragEnter(drgevent)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal drgevent As DragEventArgs)
        MyBase.OnDragOver(drgevent)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal drgevent As DragEventArgs)
        MyBase.OnDragDrop(drgevent)
    End Sub

    ''' <summary>
    ''' Clamps a point in place so that x stays within the drawn columns and y within 0..Height;
    ''' e.g. with 4 columns of 64, x = 300 becomes 255.
    ''' </summary>
    Public Sub RangeIn(ByRef x As Int32, ByRef y As Int32)
        If (x < 0) Then x = 0
        ' The _NumCellX > 0 guard leaves x unclamped on the right before the first paint, when no
        ' column count is known yet.
        If (_NumCellX > 0) AndAlso (x >= _CellSize.Width * _NumCellX) Then x = _CellSize.Width * _NumCellX - 1
        If (y < 0) Then y = 0
        If (y > Me.Height) Then y = Me.Height
    End Sub

#End Region

#Region "Functions"

    Private Sub DeSelectAll()
        For Each _Btn As ButtonGroupItem In Items
            _Btn.Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Each line is inset by the full diameter, and each corner arc sits in a diameter-sized
    ''' square, so for radius 8 the corners span 16 pixels.
    ''' </summary>
    Private Function RoundedRectangle(ByVal r As Rectangle, ByVal Radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath
        Dim Diameter As Integer = Radius * 2

        ' top side
        path.AddLine(r.Left + Diameter, r.Top, r.Right - Diameter, r.Top)

        ' Top right corner.
        path.AddArc(Rectangle.FromLTRB(r.Right - Diameter, r.Top, r.Right, r.Top + Diameter), -90, 90)

        ' Right side.
        path.AddLine(r.Right, r.Top + Diameter, r.Right, r.Bottom - Diameter)

        ' Bottom right corner.
        path.AddArc(Rectangle.FromLTRB(r.Right - Diameter, r.Bottom - Diameter, r.Right, r.Bottom), 0, 90)

        ' Bottom side.
        path.AddLine(r.Right - Diameter, r.Bottom, r.Left + Diameter, r.Bottom)

        ' Bottom left corner.
        path.AddArc(Rectangle.FromLTRB(r.Left, r.Bottom - Diameter, r.Left + Diameter, r.Bottom), 90, 90)

        ' Left side.
        path.AddLine(r.Left, r.Bottom - Diameter, r.Left, r.Top + Diameter)

        ' Top left corner.
        path.AddArc(Rectangle.FromLTRB(r.Left, r.Top, r.Left + Diameter, r.Top + Diameter), 180, 90)

        ' CloseFigure joins the last arc back to the first line, so FillPath fills a closed shape.
        path.CloseFigure()

        Return path
    End Function

#End Region

#Region "Coordinates to index"

    Public Function GetCellIndex(ByVal pX As Int32, ByVal pY As Int32) As Int32
        ' The scroll offset is added before dividing, so hit testing matches the scrolled drawing;
        ' e.g. y = 100 at scroll 50 gives row Int(150 / 64) = 2, and x = 130 with 4 columns gives
        ' index 2 + 2 * 4 = 10.
        Dim RowCount As Int32 = Int((pY + VScrollBar1.Value) / _CellSize.Height)
        Return CInt(Int(pX / _CellSize.Width)) + (RowCount * _NumCellX)
    End Function

    Public Function GetButtonFromCellIndex(ByVal CellIndex As Int32) As ButtonGroupItem
        ' A linear search through Items; if several items share a CellIndex, the first one in list
        ' order is drawn and hit, and Nothing marks an empty cell.
        For Each Btn In Items
            If (Btn.CellIndex = CellIndex) Then Return Btn
        Next
        Return Nothing
    End Function

#End Region

End Class

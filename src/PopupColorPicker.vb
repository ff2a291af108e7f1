' Shows a colour swatch that, when pressed, opens a borderless modal popup below itself with a
' shared ColorPickerDiagram. The diagram maps each mouse position to a colour: a grey ramp on its
' left strip and hue by luminosity elsewhere. ColorToPosition maps a colour back to a point, used
' to place the cursor at the current colour. Each mouse move in the diagram sets PickedColor and
' raises PickMove, which the swatch copies into SelectedColor before raising OnColorChange.
' Releasing the mouse sets the dialog result, closing the popup, and the cursor is then put back
' where it was.
Imports Globals.GDIHelper

Public Class PopupColorPicker 

    Public Const PopupWidth As Integer = 300
    Public Const PopupHeight As Integer = 200 
    Public Const GrayScaleArea As Integer = 20 
    Public MemMouse As Point
    Private _SelectedColor As Color

    Public ModalForm As Form 
    Dim WithEvents Diagram As New ColorPickerDiagram

    Public Property SelectedColor() As Color
        Get
            Return _SelectedColor
        End Get
        Set
            _SelectedColor=Value
            ' Setting the property also repaints the swatch in the new colour.
            me.BackColor = SelectedColor
        End Set
    End Property

    Public Event OnColorChange(ByVal Sender As Object, ByVal e As EventArgs)
    Private Sub OnPickerMove(ByVal sender As Object, e As EventArgs) Handles Diagram.PickMove
        SelectedColor = Diagram.PickedColor
        RaiseEvent OnColorChange(Me, New EventArgs())
    End Sub

    Private Sub PopupColorPicker_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ModalForm = New Form()
        ModalForm.Width = PopupWidth
        ModalForm.Height = PopupHeight
        ' Mouse moves are ignored while the popup is being sized and placed; picking is re-enabled
        ' just before the dialog opens.
        Diagram.DontChange = True 
        Diagram.Width = PopupWidth
        Diagram.Height = PopupHeight
        Dim BottomPnt As New Point(Me.Left, Me.Bottom)
        ' Left and Bottom are in the parent's client coordinates, so the swatch's lower-left
        ' corner is converted to screen space to place the form.
        BottomPnt = Me.Parent.PointToScreen(BottomPnt)
        ModalForm.Left = BottomPnt.X
        ModalForm.Top = BottomPnt.Y
        ModalForm.StartPosition = FormStartPosition.Manual
        ModalForm.FormBorderStyle = FormBorderStyle.None
        ModalForm.Controls.Add(Diagram)
        Diagram.Dock = DockStyle.Fill
        Dim Pt As Point = Diagram.ColorToPosition(SelectedColor)
        MemMouse = Cursor.Position
        ' The diagram fills the form at its own bitmap size, so a diagram point plus the form's
        ' screen origin is the matching screen point. For example, a grey colour maps to X = 10,
        ' the middle of the grey strip.
        Cursor.Position = New Point(Pt.X + BottomPnt.X, Pt.Y + BottomPnt.Y)
        Diagram.DontChange = False
        ModalForm.ShowDialog()
        ' The chart is kept for the next popup, and the form is released.
        ModalForm.Controls.Remove(Diagram)
        ModalForm.Dispose()
        ' Returns the cursor to where it was before the popup opened.
        Cursor.Position = MemMouse
    End Sub
End Class

Public Class ColorPickerDiagram : Inherits PictureBox

    Public Const PopupWidth As Integer = 300
    Public Const PopupHeight As Integer = 200 
    Public Const GrayScaleArea As Integer = 20 
    Public MemMouse As Point
    ''' <summary>
    ''' Holds the precomputed colour chart. It is built once per diagram, and the same diagram is
    ''' reused by each popup.
    ''' </summary>
    Private BG As Bitmap
    Private mP As Point
    Public PickedColor As Color = Color.Black
    Public DontChange As Boolean = False

    Public Sub New()
        MyBase.new()
        Dim W As Integer = ColorPickerDiagram.PopupWidth
        Dim H As Integer = ColorPickerDiagram.PopupHeight
        ' Fills every pixel of a 300 by 200 bitmap from PositionToColor. Stretch layout keeps
        ' pixels aligned with mouse positions only while the control is the same size.
        BG = New Bitmap(W, H)
        For x As Integer = 0 To W - 1
            For y As Integer = 0 To H - 1
                BG.SetPixel(x, y, PositionToColor(New Point(x, y)))
            Next
        Next
        MyBase.BackgroundImage = BG
        MyBase.BackgroundImageLayout = ImageLayout.Stretch
    End Sub
    ''' <summary>
    ''' Bounds a fraction to [min, max] so positions outside the chart still give valid colour
    ''' components.
    ''' </summary>
    Private Function Clamp(ByVal V As Single, ByVal min As Single, ByVal max As Single) As Single
        If V < min Then Return min
        If V > max Then Return max
        Return V
    End Function

    Public Function PositionToColor(MP As Point) As Color 
        Dim R As Color
        ' In the leftmost 20 columns, grey level is Y / 200. For example, Y = 100 gives 0.5, which
        ' becomes 128 for each of R, G and B.
        If MP.X < ColorPickerDiagram.GrayScaleArea Then
            Dim Level As Single = MP.Y / ColorPickerDiagram.PopupHeight
            Level = Clamp(Level, 0, 1)
            R = Color.FromArgb(CInt(Level * 255), CInt(Level * 255), CInt(Level * 255))
        Else
            ' Elsewhere, hue runs from 0 at X = 20 to 1 at X = 299, and luminosity from 0 at the
            ' top row to 1 at Y = 199, at full saturation.
            Dim Hue As Single = (MP.X - ColorPickerDiagram.GrayScaleArea) / (ColorPickerDiagram.PopupWidth - 1 - ColorPickerDiagram.GrayScaleArea)
            Dim Level As Single = MP.Y / (ColorPickerDiagram.PopupHeight - 1)
            Hue = Clamp(Hue, 0, 1)
            Level = Clamp(Level, 0, 1)
            R = New HSLColor(Hue, 1, Level)
        End If
        Return R
    End Function
    Public Function ColorToPosition(  Color As Color) As Point
        Dim Temp As New HSLColor(Color)
        Dim X As Integer = CInt(ColorPickerDiagram.GrayScaleArea + Temp.Hue * (ColorPickerDiagram.PopupWidth - 1 - ColorPickerDiagram.GrayScaleArea))
        Dim TempColor As Color = Temp
        ' If the colour converted back is grey, it belongs in the grey strip, whatever hue it
        ' reports.
        If (TempColor.R = TempColor.G And TempColor.B = TempColor.G) Then 
            X = ColorPickerDiagram.GrayScaleArea \ 2
        End If
        Dim Y As Integer = CInt(Temp.Luminosity * (ColorPickerDiagram.PopupHeight - 1))
        Return New Point(X, Y)
    End Function

    Private Sub PB_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        BG.Dispose()
    End Sub

    Private Sub PB_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If DontChange Then Return 
        mP = New Point(e.X, e.Y)
        PickedColor = PositionToColor(mP)
        MyBase.Invalidate()
        RaiseEvent PickMove(Me, New EventArgs())
    End Sub

    Private Sub PB_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' The parent must be a Form; setting its DialogResult ends ShowDialog.
        CType(MyBase.Parent, Form).DialogResult = DialogResult.OK
    End Sub

    Private Sub PB_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Marks the last picked point with a 10-pixel circle centred on it.
        e.Graphics.DrawEllipse(Pens.Black, New Rectangle(mP.X - 5, mP.Y - 5, 10, 10))
    End Sub

    Public Event PickMove (ByVal Sender As Object, e As EventArgs)
End Class

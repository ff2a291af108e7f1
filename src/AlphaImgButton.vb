' Draws an assigned image stretched over the control's client area on a transparent background,
' and tints it through a color matrix while the mouse hovers or is pressed. The mouse handlers set
' two flags and force an immediate repaint. The paint handler reads those flags to pick the tint,
' and pressed wins over hover. With no image set, nothing is drawn.
Imports System.ComponentModel
Imports System.Drawing.Imaging

<DefaultEvent("Click")>
Public Class AlphaImgButton

    Public Sub New()

        InitializeComponent()
        ' The style must be enabled first, because WinForms rejects a transparent BackColor
        ' otherwise.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
    End Sub
    Private _Image As Image = Nothing
    Public Property Image() As Image
        Get
            Return _Image
        End Get
        Set(ByVal value As Image)
            _Image = value
            ' The color setters do not repaint, so a changed color only shows at the next repaint.
            Invalidate()
        End Set
    End Property

    Private _MouseDownColor As Color = Color.DarkCyan
    Public Property MouseDownColor() As Color
        Get
            Return _MouseDownColor
        End Get
        Set(ByVal value As Color)
            _MouseDownColor = value
        End Set
    End Property

    Private _MouseOverColor As Color = Color.Cyan
    Public Property MouseOverColor() As Color
        Get
            Return _MouseOverColor
        End Get
        Set(ByVal value As Color)
            _MouseOverColor = value
        End Set
    End Property


    Dim MouseIsOver As Boolean = False, MouseIsDown As Boolean = False
    Private Sub AlphaImgButton_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        MouseIsDown = True
        Refresh()
    End Sub

    Private Sub AlphaImgButton_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        MouseIsOver = True
        Refresh()
    End Sub

    Private Sub AlphaImgButton_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        MouseIsOver = False
        Refresh()
    End Sub

    Private Sub AlphaImgButton_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        MouseIsDown = False
        Refresh()
    End Sub


    Private Sub AlphaImgButton_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim G As Graphics = e.Graphics
        If Image IsNot Nothing Then
            Dim bColor As Color = Color.White
            If MouseIsOver Then bColor = MouseOverColor
            If MouseIsDown Then bColor = MouseDownColor

            ' Each channel is scaled by 0.5 plus its fraction, and the last matrix row then
            ' subtracts 0.5. For Cyan (0,255,255), a white pixel's red goes 0.5−0.5=0 and green
            ' 1.5−0.5=1, which yields cyan. Alpha is unchanged.
            Dim ColorScale_R As Single = bColor.R / 255
            Dim ColorScale_G As Single = bColor.G / 255
            Dim ColorScale_B As Single = bColor.B / 255

            Dim matrix As New ColorMatrix(New Single()() {
            New Single() {0.5 + ColorScale_R, 0, 0, 0, 0},
            New Single() {0, 0.5 + ColorScale_G, 0, 0, 0},
            New Single() {0, 0, 0.5 + ColorScale_B, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {-0.5, -0.5, -0.5, 0, 1}})
            Using attributes As New ImageAttributes

                ' With neither flag set, the image draws unaltered.
                If MouseIsDown Or MouseIsOver Then attributes.SetColorMatrix(matrix)

                ' The whole source image, in pixels, is scaled to the client rectangle.
                G.DrawImage(Image, ClientRectangle, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attributes)
            End Using
        End If
    End Sub
End Class

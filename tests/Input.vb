Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives a control as a user would, through its protected On... methods.
''' </summary>
Module Input
    Sub Fire(ctl As Control, method As String, e As EventArgs)
        ctl.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {e.GetType()}, Nothing).Invoke(ctl, {e})
    End Sub

    Function Mouse(x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left, Optional clicks As Integer = 1, Optional delta As Integer = 0) As MouseEventArgs
        Return New MouseEventArgs(button, clicks, x, y, delta)
    End Function

    Sub Down(ctl As Control, x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left)
        Fire(ctl, "OnMouseDown", Mouse(x, y, button))
    End Sub
    Sub Move(ctl As Control, x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left)
        Fire(ctl, "OnMouseMove", Mouse(x, y, button))
    End Sub
    Sub Up(ctl As Control, x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left)
        Fire(ctl, "OnMouseUp", Mouse(x, y, button))
    End Sub
    Sub Click(ctl As Control, x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left)
        Down(ctl, x, y, button)
        Up(ctl, x, y, button)
        Fire(ctl, "OnClick", Mouse(x, y, button))
        Fire(ctl, "OnMouseClick", Mouse(x, y, button))
    End Sub

    ''' <summary>
    ''' Shows the control on a form, for what needs a shown window: timers, Visible, the cursor.
    ''' </summary>
    Function ShownIn(ctl As Control) As Form
        Dim form As New Form
        form.Controls.Add(ctl)
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Runs the message loop, for the controls' timers, until done or two seconds have passed.
    ''' </summary>
    Sub PumpUntil(done As Func(Of Boolean))
        Dim until = DateTime.Now.AddSeconds(2)
        While Not done() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>
    ''' Shows the host on a form and tells whether ctl, inside it, repaints after change.
    ''' </summary>
    Function RepaintsAfter(host As Control, ctl As Control, change As Action) As Boolean
        Dim painted = 0
        AddHandler ctl.Paint, Sub(s, e) painted += 1
        Dim form = ShownIn(host)
        PumpUntil(Function() painted > 0)
        painted = 0
        change()
        PumpUntil(Function() painted > 0)
        form.Close()
        Return painted > 0
    End Function

    ''' <summary>
    ''' Paints the control into a bitmap of its size.
    ''' </summary>
    Function Paint(ctl As Control) As Bitmap
        Dim bmp As New Bitmap(ctl.Width, ctl.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.Magenta)
            Dim e As New PaintEventArgs(g, ctl.ClientRectangle)
            Fire(ctl, "OnPaintBackground", e)
            Fire(ctl, "OnPaint", e)
        End Using
        Return bmp
    End Function
End Module

Module Lookup
    ''' <summary>
    ''' A designer-made child control, by its Name.
    ''' </summary>
    Function Child(Of T As Control)(ctl As Control, name As String) As T
        Return CType(ctl.Controls.Find(name, True)(0), T)
    End Function

    Function Darkness(c As Color) As Integer
        Return 765 - c.R - c.G - c.B
    End Function

    Function SamePixels(a As Bitmap, b As Bitmap) As Boolean
        For x = 0 To a.Width - 1
            For y = 0 To a.Height - 1
                If a.GetPixel(x, y) <> b.GetPixel(x, y) Then Return False
            Next
        Next
        Return True
    End Function
End Module

''' <summary>
''' A bound object for the controls that read and write a property by name.
''' </summary>
Public Class Fixture
    Public Property Level As Single
    Sub New(v As Single)
        Level = v
    End Sub
End Class

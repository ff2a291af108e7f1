' Wraps an image selector and a progress fader. Public setters push values into the two child
' controls, and the child controls' change events are forwarded to empty overridable hooks that
' derived classes can fill in.
Imports Globals

Public Class ProgrammerWheelsControl

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub SetImageList(imgList As List(Of Image))
        Me.ImageSelector1.ImageList = imgList
        ' Repaint so the new list shows.
        Me.ImageSelector1.Invalidate()
    End Sub

    Private Sub ImageSelector1_OnSelectionChanged(ByVal Sender As Object, e As System.EventArgs) Handles ImageSelector1.OnSelectionChanged
        Call OnImageSelectionChanged(Me.ImageSelector1.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Empty here; a subclass overrides it to react to the new index.
    ''' </summary>
    Protected Overridable Sub OnImageSelectionChanged(SelectedIndex As Integer)

    End Sub

    Public Sub SetFader(value As Single)
        Me.ProgressFader1.Value = value
    End Sub

    ''' <summary>
    ''' Passes only the fader's current Value on, dropping RelativeMove and the mouse data.
    ''' </summary>
    Private Sub ProgressFader1_OnFaderChange(sender As Object, RelativeMove As Boolean, e As System.Windows.Forms.MouseEventArgs) Handles ProgressFader1.OnFaderChange
        Call OnFaderChanged(Me.ProgressFader1.Value)
    End Sub


    Protected Overridable Sub OnFaderChanged(newValue As Single)

    End Sub

    Public Sub SetSelectedImage(Index As Integer)
        Me.ImageSelector1.SelectedIndex = Index
        ' Repaint so the new selection shows.
        Me.ImageSelector1.Invalidate()
    End Sub

End Class

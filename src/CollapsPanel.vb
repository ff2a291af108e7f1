' Hosts one supplied control below a header row holding a caption, an expand/collapse picture and
' a selection LED. Clicking the picture flips Expandet, which shrinks the panel to the header
' height and later restores the height remembered at collapse. Releasing the mouse on the LED only
' raises ClickOnSelection with the hosted control, and the LED image changes only when a caller
' sets IsSelected.
Imports Globals
Public Class CollapsPanel
    Private _Expandet As Boolean = True
    ''' <summary>
    ''' Height saved when collapsing and restored when expanding; it stays 0 until the first
    ''' collapse.
    ''' </summary>
    Private _OldHeight As Single = 0
    Private ImgExpanded As Image = My.Resources.iconpagenext16
    Private ImgCollapsed As Image = My.Resources.iconpageprev16
    Private ImgUnselected As Image = My.Resources.LED_Off
    Private ImgSelected As Image = My.Resources.LED_On
    Private MyControl As Control
    Private _Selected As Boolean = False
    Public Event ClickOnSelection(ByVal sender As Object, IncludedControl As Control)
    Public Sub New(IncludeControl As Control, HeaderText As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Label1.Text = HeaderText
        If IncludeControl IsNot Nothing Then
            pnContainer.SuspendLayout()
            ' Sized before docking so the container can hold the control's own height, e.g. header
            ' 25 and control 100 give 133.
            Height = pnHead.Height + IncludeControl.Height + 8
            IncludeControl.Dock = DockStyle.Fill
            pnContainer.Controls.Add(IncludeControl)
            pnContainer.ResumeLayout()
            MyControl = IncludeControl
        End If

    End Sub

    Public Property Expandet As Boolean
        Get
            Return _Expandet
        End Get
        Set(value As Boolean)
            ' Leaving early keeps a repeated collapse from overwriting _OldHeight with the header
            ' height.
            If value = _Expandet Then Exit Property
            _Expandet = value
            If _Expandet = False Then
                _OldHeight = Height
                Height = pnHead.Height
                picExpand.BackgroundImage = ImgCollapsed
            Else
                Height = _OldHeight
                picExpand.BackgroundImage = ImgExpanded
            End If
        End Set
    End Property

    Public Property IsSelected As Boolean

        Get
            Return _Selected
        End Get
        Set(value As Boolean)
            _Selected = value
            If value Then
                btnIsSelected.BackgroundImage = ImgSelected
            Else
                btnIsSelected.BackgroundImage = ImgUnselected
            End If
        End Set

    End Property

    Private Sub picExpand_Click(sender As Object, e As EventArgs) Handles picExpand.Click
        Expandet = Not Expandet
    End Sub

    Private Sub btnIsSelected_MouseUp(sender As Object, e As MouseEventArgs) Handles btnIsSelected.MouseUp

        ' MyControl is Nothing when the constructor received Nothing.
        RaiseEvent ClickOnSelection(Me, MyControl)

    End Sub

    Private Sub SimpleLine1_Load(sender As Object, e As EventArgs)

    End Sub
End Class

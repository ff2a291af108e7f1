''' <summary>
''' Draws a right-aligned row of numbered boxes, one per parameter, and toggles a box's selection
''' when it is clicked, raising ParameterSelectChanged. Painting and hit testing share the same slot
''' layout, so a change to one must be matched in the other. A click that would leave nothing
''' selected selects the first parameter instead. The Set and SelectAll methods change selections
''' without raising the event.
''' </summary>
Public Class ParameterChooser
    Private SmallFont As Font

#Region "Events"
    Public Event ParameterSelectChanged(sender As Object, ParameterID As Integer, selected As Boolean)
#End Region

#Region "Properties"
    Private _ButtonWidth As Single = 8
    Property ButtonWidth As Single
        Get
            Return Me._ButtonWidth
        End Get
        Set(value As Single)
            Me._ButtonWidth = value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        SmallFont = New System.Drawing.Font(Me.Font.FontFamily, 6)
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub


#End Region

#Region "Methods"
    Private _NumButton As Integer = 4
    ''' <summary>
    ''' Four entries, matching the default count of four buttons.
    ''' </summary>
    Private _SelectedArray(3) As Boolean

    Public Sub SetParameterCount(ByVal numParameters As Int32)
        Me._NumButton = numParameters
        ' ReDim without Preserve clears every selection whenever the count changes.
        ReDim _SelectedArray(_NumButton - 1)
        Me.Invalidate()
    End Sub

    Public Sub SetParameterSelected(ByVal ParameterID As Int32, ByVal IsSelected As Boolean)
        Me._SelectedArray(ParameterID) = IsSelected
        Me.Invalidate()
    End Sub

    Public Function GetParameterSelected(ByVal ParameterID As Int32) As Boolean
        ' With one parameter or none, the single choice always counts as selected, whatever the
        ' array holds.
        If _NumButton <= 1 Then Return True
        Return Me._SelectedArray(ParameterID)
    End Function

    Public Sub SelectAllParameter(ByVal Selected As Boolean)
        For i As Int32 = 0 To _NumButton - 1
            Me._SelectedArray(i) = Selected
        Next
        Me.Invalidate()
    End Sub
#End Region

    Private Sub ParameterChooser_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Each slot is the box plus 6 pixels, and the row ends at the right edge. With Width 100,
        ' ButtonWidth 8 and 4 buttons, the slots start at 44, 58, 72 and 86.
        Dim SlotWidth As Single = Me._ButtonWidth + 6
        Dim TotalWidth As Single = SlotWidth * Me._NumButton
        For i As Int32 = 0 To _NumButton - 1
            Dim x As Single = Me.Width - TotalWidth + i * SlotWidth
            ' Both ends are inclusive, so a click on a shared boundary goes to the left slot, the
            ' first one the loop reaches.
            If e.X >= x And e.X <= x + SlotWidth Then
                Me._SelectedArray(i) = Not Me._SelectedArray(i)
                Dim OneSelected As Boolean = False
                For a As Int32 = 0 To Me._SelectedArray.Count - 1
                    If Me._SelectedArray(a) = True Then
                        OneSelected = True
                    End If
                Next
                ' If the click cleared the last selection, parameter 0 is selected instead and the
                ' event reports index 0, not the clicked index. Clicking box 0 when it is the only
                ' one selected therefore leaves it selected.
                If OneSelected = False Then
                    Me._SelectedArray(0) = True
                    RaiseEvent ParameterSelectChanged(Me, 0, True)
                    Me.Invalidate()
                    Return
                Else
                    RaiseEvent ParameterSelectChanged(Me, i, Me._SelectedArray(i))
                End If
                Me.Invalidate()
                Return
            End If
        Next
    End Sub

    Private Sub ParameterChooser_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim SlotWidth As Single = Me._ButtonWidth + 6
        Dim TotalWidth As Single = SlotWidth * Me._NumButton
        For i As Int32 = 0 To _NumButton - 1
            Dim x As Single = Me.Width - TotalWidth + i * SlotWidth
            Dim Str As String = CStr(i + 1)
            Dim Bounds As SizeF = e.Graphics.MeasureString(Str, SmallFont)
            Dim BColour As Color = Color.FromKnownColor(KnownColor.ControlLightLight)
            ' Selected boxes draw their number and fill in light green; the others get only the
            ' outline and a light number.
            If Me._SelectedArray(i) Then BColour = Color.LightGreen
            Dim BoxBrush As New SolidBrush(BColour)
            ' The number is centered over its box at the top, and the box itself starts 9 pixels
            ' down.
            e.Graphics.DrawString(Str, SmallFont, BoxBrush, x + Me._ButtonWidth / 2 - Bounds.Width / 2, 0)
            If Me._SelectedArray(i) Then
                e.Graphics.FillRectangle(BoxBrush, x, 9, Me._ButtonWidth, Me._ButtonWidth)
            End If
            Using pen As New Pen(Color.FromKnownColor(KnownColor.ControlLightLight))
                e.Graphics.DrawRectangle(pen, x, 9, Me._ButtonWidth, Me._ButtonWidth)
            End Using
            BoxBrush.Dispose()

        Next

    End Sub
End Class

' Shows a list of ButtonGroupItem entries either as a button grid (ButtonMatrix1) or as a table
' (DGV1), and CheckBox1 switches between the two views. Callers pass the items in through
' SetButtonList, which gives them to the matrix, repaints it and rebuilds the table rows. Mouse,
' BeginDrag and drag events from the matrix are passed on with this control as sender, so the
' holder only needs to subscribe here. A double-click in the table is reported as a left mouse-up
' on that item's cell index, through the same event the matrix uses.
Imports System.Windows

Partial Public Class PalettenControl
    Inherits PanelBaseControl

#Region "Callback events to User control who holds this PaletteGridControl"
    ''' <summary>
    ''' CellIndex is the value ButtonMatrix1 reports with its own mouse events, or, for a table
    ''' double-click, the CellIndex of the selected row's item.
    ''' </summary>
    Public Event OnButtonMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal CellIndex As Integer)
    Public Event OnButtonMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal CellIndex As Integer)
    Public Event OnButtonMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal CellIndex As Integer)
    Public Event BeginDrag(ByVal sender As Object, ByVal Button As ButtonGroupItem)
#End Region

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        Me.InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

#Region "Methods"
    Public Property DrawColorCorner As Boolean
        Set(ByVal v As Boolean)
            'Transfer
            ButtonMatrix1.DrawColorCorner = v
        End Set
        Get
            Return ButtonMatrix1.DrawColorCorner
        End Get
    End Property

    Public Property CornerColor As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            'Transfer
            ButtonMatrix1.CornerColor = value
        End Set
        Get
            Return ButtonMatrix1.CornerColor
        End Get
    End Property

    'Access Matrix Control to get Scrollbar values
    Public Function GetVScrollValue() As Integer
        Return ButtonMatrix1.VScrollBar1.Value
    End Function

    ''' <summary>
    ''' Setting the scrollbar value does not repaint the matrix by itself, so Invalidate follows. A
    ''' value outside the scrollbar's Minimum..Maximum range throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub SetVScrollValue(ByVal v As Integer)
        ButtonMatrix1.VScrollBar1.Value = v
        ButtonMatrix1.Invalidate()
    End Sub

    ''' <summary>
    ''' FillDGV must run after the assignment because it reads ButtonMatrix1.Items, so the table
    ''' then shows the new list.
    ''' </summary>
    Public Sub SetButtonList(ByVal ListOfButtons As List(Of ButtonGroupItem))
        ButtonMatrix1.Items = ListOfButtons
        ButtonMatrix1.Invalidate()

        FillDGV()
    End Sub

    ''' <summary>
    ''' Clearing first keeps repeated calls from stacking duplicate rows. Column 0 shows a one-based
    ''' number, so cell index 0 appears as 1. Row.Tag keeps the item so that a double-click can
    ''' recover it.
    ''' </summary>
    Private Sub FillDGV()
        DGV1.Rows.Clear()
        For Each Item As ButtonGroupItem In ButtonMatrix1.Items
            Dim Idx As Integer = DGV1.Rows.Add
            Dim Row = DGV1.Rows.Item(Idx)
            Row.Cells(0).Value = Item.CellIndex + 1
            Row.Cells(1).Value = Item.Text
            Row.Tag = Item
        Next
    End Sub

    Public Function MatrixPointToClient(ByVal pt As System.Drawing.Point) As System.Drawing.Point
        Return ButtonMatrix1.PointToClient(pt)
    End Function

    Public Function GetButtonList() As List(Of ButtonGroupItem)
        Return ButtonMatrix1.Items
    End Function

    Private Sub ButtonMatrix1_OnButtonMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal CellIndex As Integer) Handles ButtonMatrix1.OnButtonMouseDown
        RaiseEvent OnButtonMouseDown(Me, e, CellIndex)
    End Sub

    Private Sub ButtonMatrix1_OnButtonMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal CellIndex As Integer) Handles ButtonMatrix1.OnButtonMouseMove
        RaiseEvent OnButtonMouseMove(Me, e, CellIndex)
    End Sub

    Private Sub ButtonMatrix1_OnButtonMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal CellIndex As Integer) Handles ButtonMatrix1.OnButtonMouseUp
        RaiseEvent OnButtonMouseUp(Me, e, CellIndex)
    End Sub

    ''' <summary>
    ''' The coordinates go to RangeIn before GetCellIndex maps them to a cell index.
    ''' </summary>
    Public Function GetCellIndexFromMousePosition(ByVal x As Integer, ByVal y As Integer) As Integer
        ButtonMatrix1.RangeIn(x, y)
        Return ButtonMatrix1.GetCellIndex(x, y)
    End Function

    ''' <summary>
    ''' Converts screen points relative to ButtonMatrix1 rather than to this control, the same way
    ''' MatrixPointToClient does.
    ''' </summary>
    Public Function PointToClient(ByVal ScreenPos As Point) As Point
        Return ButtonMatrix1.PointToClient(ScreenPos)
    End Function

    Public Function GetButtonFromCellIndex(ByVal CellIndex As Integer) As ButtonGroupItem
        Return ButtonMatrix1.GetButtonFromCellIndex(CellIndex)
    End Function

    ''' <summary>
    ''' OnDragOver, OnDragDrop, OnDragEnter and OnDragLeave raise this control's own drag events. A
    ''' holder subscribed here therefore also sees drags over the matrix.
    ''' </summary>
    Private Sub ButtonMatrix1_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ButtonMatrix1.DragOver
        OnDragOver(e)
    End Sub

    Private Sub ButtonMatrix1_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ButtonMatrix1.DragDrop
        OnDragDrop(e)
    End Sub

    Private Sub ButtonMatrix1_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ButtonMatrix1.DragEnter
        OnDragEnter(e)
    End Sub
    Private Sub ButtonMatrix1_DragLeave(sender As Object, e As System.EventArgs) Handles ButtonMatrix1.DragLeave
        OnDragLeave(e)
    End Sub
    Private Sub ButtonMatrix1_BeginDrag(sender As Object, ButtonToDrag As ButtonGroupItem) Handles ButtonMatrix1.BeginDrag
        RaiseEvent BeginDrag(Me, ButtonToDrag)
    End Sub
#End Region

    ''' <summary>
    ''' Only one view is visible at a time. The box text names the view that checking or unchecking
    ''' will switch to.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            CheckBox1.Text = "Buttons"
            ButtonMatrix1.Visible = False
            DGV1.Visible = True
        Else
            CheckBox1.Text = "List"
            DGV1.Visible = False
            ButtonMatrix1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The item comes from the first selected row, not from e.RowIndex. The event carries a left
    ''' button, a click count of 1 and a wheel delta of 0, with the mouse position in DGV1's client
    ''' coordinates.
    ''' </summary>
    Private Sub DGV1_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGV1.CellContentDoubleClick
        If DGV1.SelectedRows.Count > 0 Then
            Dim Item As ButtonGroupItem = DGV1.SelectedRows.Item(0).Tag
            Dim pt = DGV1.PointToClient(MousePosition)
            RaiseEvent OnButtonMouseUp(Me, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, pt.X, pt.Y, 0), Item.CellIndex)
        End If
    End Sub

    ''' <summary>
    ''' Shrinks the client area by 2 pixels on each side, so a 100x50 panel fills the rectangle at
    ''' (2,2) sized 96x46. It then draws the half-transparent inner shadow inside that rectangle and
    ''' disposes the brush afterwards.
    ''' </summary>
    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint
        Dim Bounds As Rectangle = sender.ClientRectangle
        Bounds.Inflate(New System.Drawing.Size(-2, -2))
        Dim BackBrush As New System.Drawing.SolidBrush(System.Drawing.SystemColors.ControlDark)
        e.Graphics.FillRectangle(BackBrush, Bounds)
        Globals.GDIHelper.GDITools.DrawInnerDropShadow(Color.FromArgb(128, 10, 10, 10), 5, Bounds, e.Graphics, Nothing)
        BackBrush.Dispose()
    End Sub

End Class

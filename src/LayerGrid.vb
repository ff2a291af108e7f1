''' <summary>
''' A user control that lists layers, each with a visibility flag, a lock flag, a color and a name,
''' in a DataGridView whose cells are all drawn by hand from LayerDescriptions rather than from cell
''' values. Grid rows are added only by RefreshGrid, so list index i must stay aligned with row i.
''' Clicks on columns 0 to 3 change the selection, visibility, lock or color and raise matching
''' events. Name edits in column 4 are picked up during cell validation. Adding and deleting layers
''' are handed to the host through LayerAddNew and LayerDelete, and SuspendLayout/ResumeLayout batch
''' many LayerAdd calls into one grid rebuild.
''' </summary>
Public Class LayerGrid


    ''' <summary>
    ''' Icons are loaded once per control instance and are used only by DGV1_CellPainting, for the
    ''' header row and the layer cells.
    ''' </summary>
    Private imgSel As Image = My.Resources.checkmark
    Private imgShow As Image = My.Resources.visible
    Private imgHide As Image = My.Resources.invisible
    Private imgLock As Image = My.Resources.lock
    Private imgUnlock As Image = My.Resources.unlock

    Private imgCol As Image = My.Resources.bg_color

    'ctrl functionality
    Private VisibleOnlySelected As Boolean = False

    'Drawing data
    Private LayerDescriptions As New List(Of TLayerDesc)
    ''' <summary>
    ''' Set by SuspendLayout so that LayerAdd skips rebuilding the grid on each call.
    ''' </summary>
    Private LockRefresh As Boolean = False
    ''' <summary>
    ''' Row whose icon areas get the tinted background; any mouse down or up on a layer cell moves
    ''' it.
    ''' </summary>
    Private HighLightedIndex As Integer = 0

    ''' <summary>
    ''' Index of the active layer; it becomes -1 after the last layer is deleted, and setting it
    ''' from outside neither repaints nor raises events.
    ''' </summary>
    Public Property SelectedLayerIndex As Integer = 0


    ''' <summary>
    ''' A value type, so changing an entry means copying it out, editing the copy and assigning it
    ''' back into the list.
    ''' </summary>
    Private Structure TLayerDesc
        Public Visible As Boolean
        Public Locked As Boolean
        Public Color As Color
        Public Name As String

    End Structure

    Private Sub LayerGrid_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Shadows only hides the base method, so a call through a base-typed reference skips setting
    ''' LockRefresh.
    ''' </summary>
    Public Shadows Sub SuspendLayout()
        LockRefresh = True
        MyBase.SuspendLayout()
    End Sub
    ''' <summary>
    ''' The grid is rebuilt here unconditionally, even if no layers were added while suspended.
    ''' </summary>
    Public Shadows Sub ResumeLayout(ByVal performLayout As Boolean)


        LockRefresh = False
        RefreshGrid()


        MyBase.ResumeLayout(performLayout)
    End Sub

    ''' <summary>
    ''' SelectedLayerIndex and HighLightedIndex are left unchanged.
    ''' </summary>
    Public Sub LayerClearAll()
        'Clear all layers
        LayerDescriptions.Clear()
        DGV1.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Appends at the end, so the new layer's index is the previous Count.
    ''' </summary>
    Public Sub LayerAdd(ByVal LayerName As String, ByVal Locked As Boolean, ByVal Color As Color, ByVal Visible As Boolean)
        Dim LD As New TLayerDesc
        LD.Color = Color
        LD.Locked = Locked
        LD.Name = LayerName
        LD.Visible = Visible

        LayerDescriptions.Add(LD)
        If Not LockRefresh Then
            RefreshGrid()
        End If

    End Sub
    ''' <summary>
    ''' Rows are added empty and are drawn by CellPainting from the list; the Tag holds a copy of
    ''' the struct that later edits do not update.
    ''' </summary>
    Private Sub RefreshGrid()
        DGV1.Rows.Clear()
        For Each LD As TLayerDesc In LayerDescriptions
            Dim i As Integer = DGV1.Rows.Add()
            DGV1.Rows(i).Tag = LD

        Next
    End Sub

    ''' <summary>
    ''' Column 0 selects on mouse down, while other columns only move the highlight. CellMouseUp
    ''' repeats the selection, so a click on column 0 raises LayerChangeIndex twice.
    ''' </summary>
    Private Sub DGV1_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGV1.CellMouseDown
        If (e.ColumnIndex > -1 And e.RowIndex > -1) Then
            Dim i As Integer = e.RowIndex
            ' Rows without a matching list entry are ignored.
            If i <= LayerDescriptions.Count - 1 Then
                HighLightedIndex = i
                If e.ColumnIndex = 0 Then
                    SelectedLayerIndex = i
                    If VisibleOnlySelected Then
                        HideUnselected()
                    End If
                    RaiseEvent LayerChangeIndex(Me, i)
                End If
                DGV1.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The selected column's value is toggled or picked on a copy of the entry, which is written
    ''' back at the end and repainted.
    ''' </summary>
    Private Sub DGV1_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGV1.CellMouseUp
        If (e.ColumnIndex > -1 And e.RowIndex > -1) Then
            Dim i As Integer = e.RowIndex
            If i <= LayerDescriptions.Count - 1 Then
                HighLightedIndex = i
                Dim LD As TLayerDesc = LayerDescriptions(i)
                Select Case e.ColumnIndex
                    Case 0
                        SelectedLayerIndex = i
                        If VisibleOnlySelected Then
                            HideUnselected()
                        End If
                        RaiseEvent LayerChangeIndex(Me, i)

                    ' A visibility toggle here ignores VisibleOnlySelected.
                    Case 1
                        LD.Visible = Not LD.Visible
                        RaiseEvent LayerChangeVisible(Me, i, LD.Visible)
                    Case 2
                        LD.Locked = Not LD.Locked
                        RaiseEvent LayerChangeLocked(Me, i, LD.Locked)
                    Case 3
                        ' The dialog is modal and starts on the current color; Cancel leaves
                        ' through Exit Sub before the write-back, so nothing changes and no event
                        ' is raised.
                        Using CD As New ColorDialog
                            CD.Color = LD.Color
                            If CD.ShowDialog(Me) = DialogResult.OK Then
                                LD.Color = CD.Color
                                RaiseEvent LayerChangeColor(Me, i, LD.Color)
                            Else
                                Exit Sub 'User abort
                            End If
                        End Using
                    ' Column 4 changes nothing here; the unchanged copy is still written back and
                    ' the grid repainted.
                    Case Else
                        'Name changed
                End Select

                LayerDescriptions(i) = LD
                DGV1.Refresh()
            End If
        End If


    End Sub
    ''' <summary>
    ''' Runs when a column 4 cell is left. Empty text keeps the old name, but LayerChangeName is
    ''' still raised with it.
    ''' </summary>
    Private Sub DGV1_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DGV1.CellValidating
        If e.ColumnIndex = 4 And e.RowIndex > -1 Then
            Dim i As Integer = e.RowIndex
            If i <= LayerDescriptions.Count - 1 Then
                Dim LD As TLayerDesc = LayerDescriptions(i)
                If e.FormattedValue <> "" Then
                    LD.Name = e.FormattedValue
                End If
                LayerDescriptions(i) = LD
                RaiseEvent LayerChangeName(Me, i, LD.Name)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The whole cell is painted here. The highlight tints the back color, e.g. (240,240,240)
    ''' becomes (248,248,255), because 240+18 is clamped to 255.
    ''' </summary>
    Private Sub DGV1_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles DGV1.CellPainting
        Dim BrushBack As New SolidBrush(e.CellStyle.BackColor)
        Dim BrushLine As New SolidBrush(DGV1.GridColor)
        Dim GridPen As New Pen(BrushLine)
        Dim HighlightColor As Color = Color.FromArgb(Math.Min(255, e.CellStyle.BackColor.R + 8), Math.Min(255, e.CellStyle.BackColor.G + 8), Math.Min(255, e.CellStyle.BackColor.B + 18))
        Dim BrushHBack As New SolidBrush(HighlightColor)

        e.Graphics.FillRectangle(BrushBack, e.CellBounds)
        ' The background fill covers the default grid lines, so the bottom and right edges are
        ' redrawn in the grid color.
        e.Graphics.DrawLine(GridPen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
        e.Graphics.DrawLine(GridPen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)

        ' For a 30x24 cell, RectIcon is 20x18 and the smaller RectIconIn is 12x12.
        Dim RectIcon As New Rectangle(e.CellBounds.Left + 5, e.CellBounds.Top + 3, e.CellBounds.Width - 10, e.CellBounds.Height - 6)
        Dim RectIconIn As New Rectangle(e.CellBounds.Left + 9, e.CellBounds.Top + 6, e.CellBounds.Width - 18, e.CellBounds.Height - 12)

        ' Header cells show each column's icon, or a caption in the name column.
        If e.ColumnIndex > -1 And e.RowIndex = -1 Then
            Select Case e.ColumnIndex
                Case 0
                    e.Graphics.DrawImage(imgSel, RectIcon)
                Case 1
                    e.Graphics.DrawImage(imgShow, RectIcon)
                Case 2
                    e.Graphics.DrawImage(imgLock, RectIcon)
                Case 3
                    e.Graphics.DrawImage(imgCol, RectIcon)
                Case 4
                    Using br As New SolidBrush(Color.FromArgb(0, 170, 250))
                        e.Graphics.DrawString("Layer name", e.CellStyle.Font, br, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                    End Using
            End Select

            e.Handled = True
        End If

        If (e.ColumnIndex > -1 And e.RowIndex > -1) Then
            Dim i As Integer = e.RowIndex
            If i <= LayerDescriptions.Count - 1 Then

                Dim LD As TLayerDesc = LayerDescriptions(i)
                ' Tints the icon area behind every cell of the highlighted row.
                If i = HighLightedIndex Then
                    e.Graphics.FillRectangle(BrushHBack, RectIcon)
                End If
                Select Case e.ColumnIndex
                    Case 0
                        ' For unselected rows Handled stays False, so the grid's own painting
                        ' follows the custom fill.
                        If i = SelectedLayerIndex Then

                            e.Graphics.DrawImage(imgSel, RectIconIn)
                            e.Handled = True
                        End If

                    Case 1
                        If LD.Visible Then
                            e.Graphics.DrawImage(imgShow, RectIcon)
                        Else
                            e.Graphics.DrawImage(imgHide, RectIconIn)
                        End If
                        e.Handled = True
                    Case 2
                        If LD.Locked Then
                            e.Graphics.DrawImage(imgLock, RectIconIn)
                        Else
                            e.Graphics.DrawImage(imgUnlock, RectIconIn)
                        End If
                        e.Handled = True
                    Case 3
                        ' Column 3 shows the layer color as a filled swatch.
                        Using br As New SolidBrush(LD.Color)
                            e.Graphics.FillRectangle(br, RectIconIn)
                        End Using
                        e.Handled = True
                    Case 4
                        Using br As New SolidBrush(Color.FromArgb(0, 170, 250))
                            e.Graphics.DrawString(LD.Name, e.CellStyle.Font, br, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                        End Using
                        e.Handled = True
                End Select


            End If
        End If


        ' The brushes and pen are created on every paint call, so they are disposed here.
        GridPen.Dispose()
        BrushLine.Dispose()
        BrushBack.Dispose()
        BrushHBack.Dispose()
    End Sub


    ''' <summary>
    ''' The host is expected to add the layer during the event; the last index is then selected, or
    ''' -1 if the list is still empty.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click

        RaiseEvent LayerAddNew(Me)
        SelectedLayerIndex = (LayerDescriptions.Count - 1)
        RaiseEvent LayerChangeIndex(Me, SelectedLayerIndex)

    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ' -1, left when the last layer was deleted, selects no layer to delete.
        If DGV1.SelectedCells.Count > 0 And SelectedLayerIndex > -1 Then

            Dim index As Integer = SelectedLayerIndex
            Dim HasDeleted As Boolean = False
            ' The handler decides whether removal happens by setting the ByRef HasDeleted to True.
            RaiseEvent LayerDelete(Me, index, HasDeleted)

            If HasDeleted Then
                ' The list entry and the grid row are removed at the same index so the two stay
                ' aligned.
                LayerDescriptions.RemoveAt(index)
                DGV1.Rows.RemoveAt(index)
                ' Clamps the selection, e.g. with 3 layers and index 2 deleted, Count is 2 and the
                ' selection becomes 1; deleting the only layer gives -1.
                If (SelectedLayerIndex > (LayerDescriptions.Count - 1)) Then
                    SelectedLayerIndex = (LayerDescriptions.Count - 1)
                End If
                RaiseEvent LayerChangeIndex(Me, SelectedLayerIndex)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Applies the mode at once, but raises no LayerChangeVisible events for the layers it hides.
    ''' </summary>
    Private Sub VisibleOnlySelectedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisibleOnlySelectedToolStripMenuItem.Click
        ToolStripButton3.Image = VisibleOnlySelectedToolStripMenuItem.Image
        VisibleOnlySelected = True
        HideUnselected()
        DGV1.Refresh()
    End Sub

    Private Sub VisibleAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisibleAllToolStripMenuItem.Click
        ToolStripButton3.Image = VisibleAllToolStripMenuItem.Image
        VisibleOnlySelected = False
        AllVisible()
        DGV1.Refresh()
    End Sub
    ''' <summary>
    ''' If SelectedLayerIndex is -1 or past the end, every layer ends up hidden.
    ''' </summary>
    Private Sub HideUnselected()
        For i = 0 To (LayerDescriptions.Count - 1)
            Dim data = LayerDescriptions(i)
            If i = SelectedLayerIndex Then
                data.Visible = True
            Else
                data.Visible = False
            End If

            LayerDescriptions(i) = data
        Next

    End Sub
    ''' <summary>
    ''' Sets every layer visible without raising events.
    ''' </summary>
    Private Sub AllVisible()
        For i = 0 To (LayerDescriptions.Count - 1)
            Dim data = LayerDescriptions(i)
            data.Visible = True
            LayerDescriptions(i) = data
        Next

    End Sub

    ''' <summary>
    ''' Every event passes the control as sender and the list index, which equals the grid row
    ''' index.
    ''' </summary>
    Public Event LayerChangeIndex(ByVal sender As Object, ByVal index As Integer)
    Public Event LayerChangeVisible(ByVal sender As Object, ByVal index As Integer, ByVal IsVisible As Boolean)
    Public Event LayerChangeLocked(ByVal sender As Object, ByVal index As Integer, ByVal IsLocked As Boolean)
    Public Event LayerChangeColor(ByVal sender As Object, ByVal index As Integer, ByVal Color As Color)
    Public Event LayerChangeName(ByVal sender As Object, ByVal index As Integer, ByVal Name As String)

    Public Event LayerAddNew(ByVal sender As Object)
    Public Event LayerDelete(sender As Object, Index As Integer, ByRef HasDeleted As Boolean)

End Class

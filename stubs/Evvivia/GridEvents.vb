' Stand-in for more of the host's grid: a double-click on a cell (the DoubleClick event, which may
' cancel the edit it begins), the right click's context menu (BeforeShowContextMenu chooses it) and
' the last column that stretches to the grid's right edge (ExtendLastCol).
Partial Public Class Table
    Private _ExtendLastCol As Boolean

    ''' <summary>The grid's last column stretches to its right edge.</summary>
    Public Property ExtendLastCol As Boolean
        Get
            Return _ExtendLastCol
        End Get
        Set(value As Boolean)
            _ExtendLastCol = value
            StretchLastCol(True)
        End Set
    End Property

    Private Sub StretchLastCol(Optional always As Boolean = False)
        If _Grid Is Nothing OrElse Not (_ExtendLastCol OrElse always) Then Return
        Dim last As DataGridViewColumn = _Grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).LastOrDefault()
        If last IsNot Nothing Then last.AutoSizeMode = If(_ExtendLastCol, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.NotSet)
    End Sub

    ''' <summary>A double click on a cell: DoubleClick; a handler that cancels it keeps the cell from being edited.</summary>
    Private Sub DoubleClickCell(row As Integer, col As String)
        Position = row
        Dim e As New RowColEventArgs With {.Table = Me, .Row = Rows(row), .Col = Cols(col)}
        HostProject.Raise(DataTable.Part, "DoubleClick", e)
        If e.Cancel Then _Grid.CancelEdit()
    End Sub

    ''' <summary>A right click: BeforeShowContextMenu names the menu the grid then shows (none: no menu).</summary>
    Private Sub ShowContextMenu(hit As DataGridView.HitTestInfo)
        If hit.RowIndex >= 0 Then Position = hit.RowIndex
        Dim e As New BeforeShowContextMenuEventArgs With {.Table = Me}
        HostProject.Raise(DataTable.Part, "BeforeShowContextMenu", e)
        If e.ContextMenu IsNot Nothing Then e.ContextMenu.View.Name = e.ContextMenu.Name
        _Grid.ContextMenuStrip = e.ContextMenu?.View
    End Sub
End Class

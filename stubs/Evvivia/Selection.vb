' Stand-in for the host's Table selection members: the grid's current cell and selected block as
' row and column indexes (of Rows and Cols), the selected cell's text, and the statistics of a block.
' A change of the grid's selection raises the AfterSelRangeChange system event; a right click shows
' the context menu.
Partial Public Class Table

    ''' <summary>The index in Cols of the current cell's column; -1 when there is none.</summary>
    Public ReadOnly Property ColSel As Integer
        Get
            Return If(_Grid?.CurrentCell Is Nothing, -1, ColIndex(_Grid.CurrentCell.ColumnIndex))
        End Get
    End Property

    ''' <summary>The current cell's text as the grid shows it.</summary>
    Public ReadOnly Property Text As String
        Get
            Return CStr(_Grid?.CurrentCell?.FormattedValue)
        End Get
    End Property

    ''' <summary>The selection's first row; -1 when no cell of the table's columns is selected (so for BottomRow, LeftCol and RightCol).</summary>
    Public ReadOnly Property TopRow As Integer
        Get
            Return Selected.Select(Function(c) c.RowIndex).DefaultIfEmpty(-1).Min()
        End Get
    End Property

    Public ReadOnly Property BottomRow As Integer
        Get
            Return Selected.Select(Function(c) c.RowIndex).DefaultIfEmpty(-1).Max()
        End Get
    End Property

    Public ReadOnly Property LeftCol As Integer
        Get
            Return Selected.Select(Function(c) ColIndex(c.ColumnIndex)).DefaultIfEmpty(-1).Min()
        End Get
    End Property

    Public ReadOnly Property RightCol As Integer
        Get
            Return Selected.Select(Function(c) ColIndex(c.ColumnIndex)).DefaultIfEmpty(-1).Max()
        End Get
    End Property

    ''' <summary>The selected cells of the table's columns; the current one alone when nothing is selected (none: the block's bounds are -1).</summary>
    Private Function Selected() As IEnumerable(Of DataGridViewCell)
        Dim ofCols As Func(Of DataGridViewCell, Boolean) = Function(c) Cols.Contains(ColName(c.ColumnIndex))
        Dim cells As IEnumerable(Of DataGridViewCell) = If(_Grid Is Nothing, {}, _Grid.SelectedCells.Cast(Of DataGridViewCell)().Where(ofCols))
        Return If(cells.Any(), cells, If(_Grid?.CurrentCell Is Nothing, {}, {_Grid.CurrentCell}.Where(ofCols)))
    End Function

    ''' <summary>The index in Cols of a grid column; -1 for the system columns (_Identify, _SortKey).</summary>
    Private Function ColIndex(gridColumn As Integer) As Integer
        Dim name As String = ColName(gridColumn)
        Return If(Cols.Contains(name), Cols.IndexOf(Cols(name)), -1)
    End Function

    ''' <summary>A right click on the grid shows the context menu RowHeader on a row header, ColHeader on a column header,
    ''' Table below the rows, else Cell, or Range when more than one cell is selected;
    ''' the table's BeforeShowContextMenu may name another menu (or none) in its place.</summary>
    Private Sub ShowContextMenu(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Right Then Return
        Dim name As String = If(_Grid.SelectedCells.Count > 1, "Range", "Cell")
        Select Case _Grid.HitTest(e.X, e.Y).Type
            Case DataGridViewHitTestType.RowHeader : name = "RowHeader"
            Case DataGridViewHitTestType.ColumnHeader : name = "ColHeader"
            Case DataGridViewHitTestType.None : name = "Table"
        End Select
        Dim a As New BeforeShowContextMenuEventArgs With {.Table = Me, .ContextMenu = If(ContextMenus.Items.Contains(name), ContextMenus(name), Nothing)}
        HostProject.Raise(DataTable.Part, "BeforeShowContextMenu", a)
        a.ContextMenu?.View.Show(_Grid, e.Location)
    End Sub

    ''' <summary>A statistic of the numeric cells (a null one left out) from row top, col left to row bottom, col right.</summary>
    Public Function Aggregate(kind As AggregateEnum, top As Integer, left As Integer, bottom As Integer, right As Integer) As Double
        Dim v As New List(Of Double)
        For r As Integer = top To bottom
            For c As Integer = left To right
                Dim x As Object = View(r).Row(Cols(c).Name)
                If Not IsDBNull(x) AndAlso Cols(c).IsNumeric Then v.Add(CDbl(x))
            Next
        Next
        If v.Count = 0 Then Return 0
        Dim mean As Double = v.Average(), squares As Double = v.Sum(Function(x) (x - mean) ^ 2)
        Select Case kind
            Case AggregateEnum.Count : Return v.Count
            Case AggregateEnum.Sum : Return v.Sum()
            Case AggregateEnum.Average : Return mean
            Case AggregateEnum.Max : Return v.Max()
            Case AggregateEnum.Min : Return v.Min()
            Case AggregateEnum.Var : Return squares / (v.Count - 1)
            Case AggregateEnum.VarPop : Return squares / v.Count
            Case AggregateEnum.Std : Return Math.Sqrt(squares / (v.Count - 1))
            Case AggregateEnum.StdPop : Return Math.Sqrt(squares / v.Count)
        End Select
        Return 0
    End Function
End Class

Partial Public Class Col
    Public ReadOnly Property DataCol As DataCol
        Get
            Return Table.DataTable.DataCols(Name)
        End Get
    End Property

    Public ReadOnly Property IsNumeric As Boolean
        Get
            Return {GetType(Integer), GetType(Long), GetType(Double), GetType(Decimal)}.Contains(DataType)
        End Get
    End Property

    Public ReadOnly Property IsDate As Boolean
        Get
            Return DataType Is GetType(Date)
        End Get
    End Property

    Public ReadOnly Property IsString As Boolean
        Get
            Return DataType Is GetType(String)
        End Get
    End Property

    Public ReadOnly Property IsBoolean As Boolean
        Get
            Return DataType Is GetType(Boolean)
        End Get
    End Property

    Private ReadOnly Property DataType As Type
        Get
            Return Table.DataTable.BaseTable.Columns(Name).DataType
        End Get
    End Property
End Class

Partial Public Class Row
    Public Overloads ReadOnly Property IsNull(col As Integer) As Boolean
        Get
            Return DataRow.IsNull(Table.Cols(col).Name)
        End Get
    End Property
End Class

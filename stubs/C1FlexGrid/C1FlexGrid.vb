' Stand-in for ComponentOne's C1FlexGrid (the host's table grid) with its outline tree, over DataGridView.
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits DataGridView

        Public ReadOnly Property Tree As New GridTree(Me)
        ''' <summary>The grid's styles by name: Normal (the cells), CurrentRow (the selected row), EmptyArea (below the rows).</summary>
        Public ReadOnly Property Styles As New CellStyleCollection(Me)
        ''' <summary>False: the grid does not paint (until set True again).</summary>
        Public Property Redraw As Boolean = True

        Public Sub New()
            AddHandler HorizontalScrollBar.Scroll, AddressOf ScrollColumns
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Redraw Then MyBase.OnPaint(e)
        End Sub

        ''' <summary>Mono's grid scrolls a column at a time, counting hidden columns' widths, and its bar ends before
        ''' the last columns show: after it, the bar's value picks the first visible column, its end the first from which the rest fit.</summary>
        Private Sub ScrollColumns(sender As Object, e As ScrollEventArgs)
            Dim shown As List(Of DataGridViewColumn) = Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
            If shown.Count = 0 Then Return
            Dim room As Integer = ClientSize.Width - If(RowHeadersVisible, RowHeadersWidth, 0) - If(VerticalScrollBar.Visible, VerticalScrollBar.Width, 0)
            Dim atEnd As Boolean = e.NewValue > HorizontalScrollBar.Maximum - HorizontalScrollBar.LargeChange
            Dim first As Integer = 0, left As Integer = 0
            While first < shown.Count - 1 AndAlso (atEnd OrElse left + shown(first).Width <= e.NewValue) AndAlso shown.Skip(first).Sum(Function(c) c.Width) > room
                left += shown(first).Width
                first += 1
            End While
            GetType(DataGridView).GetField("first_col_index", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.SetValue(Me, shown(first).Index)
            Invalidate()
        End Sub

        ''' <summary>A right click on a cell of the selected block keeps the block (Mono's grid would select that cell alone).</summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim hit As HitTestInfo = HitTest(e.X, e.Y)
            Dim block As List(Of DataGridViewCell) = SelectedCells.Cast(Of DataGridViewCell)().ToList()
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Right AndAlso block.Count > 1 AndAlso block.Any(Function(c) c.RowIndex = hit.RowIndex AndAlso c.ColumnIndex = hit.ColumnIndex) Then block.ForEach(Sub(c) c.Selected = True)
        End Sub

        ''' <summary>A right click on a column header opens its menu and does not sort (Mono's grid sorts on either button).</summary>
        Protected Overrides Sub OnColumnHeaderMouseClick(e As DataGridViewCellMouseEventArgs)
            If e.Button <> MouseButtons.Right Then MyBase.OnColumnHeaderMouseClick(e)
        End Sub

        ''' <summary>Return and Tab end the edit before the current cell moves: an edit that moves its row (a sorted view)
        ''' rebuilds the rows, which Mono's grid does not bear in the middle of a move. The current cell follows the
        ''' row to its place, then moves on from there.</summary>
        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            If ((keyData And Keys.KeyCode) = Keys.Enter OrElse (keyData And Keys.KeyCode) = Keys.Tab) AndAlso IsCurrentCellInEditMode Then
                Dim item As Object = CurrentRow.DataBoundItem, col As Integer = CurrentCell.ColumnIndex
                If Not EndEdit() Then Return True
                Dim at As Integer = Rows.Cast(Of DataGridViewRow)().ToList().FindIndex(Function(r) r.DataBoundItem Is item)
                If at >= 0 AndAlso at <> CurrentCell?.RowIndex Then CurrentCell = Me(col, at)
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        ''' <summary>Delete raises UserDeletingRow for each selected row, as WinForms' grid does (Mono's removes them without it); a row it cancels stays (a handler may have deleted it itself).</summary>
        Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
            If e.KeyCode = Keys.Delete AndAlso AllowUserToDeleteRows Then
                For Each r As DataGridViewRow In SelectedRows.Cast(Of DataGridViewRow)().ToList()
                    Dim a As New DataGridViewRowCancelEventArgs(r)
                    OnUserDeletingRow(a)
                    If a.Cancel AndAlso r.DataGridView IsNot Nothing Then r.Selected = False
                Next
            End If
            Return MyBase.ProcessDataGridViewKey(e)
        End Function
    End Class

    ''' <summary>The outline: a row whose Tag is an Integer is a node of that level, heading the rows below it.</summary>
    Public Class GridTree
        Private ReadOnly Grid As C1FlexGrid

        Friend Sub New(g As C1FlexGrid)
            Grid = g
        End Sub

        ''' <summary>Expands the nodes up to level and collapses those below: a collapsed node hides the rows under it.
        ''' A current row that is hidden hands the current cell to the nearest shown row above it (its node).</summary>
        Public Sub Show(level As Integer)
            Dim hiding As Integer = Integer.MaxValue, shown As New List(Of Boolean)
            For Each r As DataGridViewRow In Grid.Rows
                If TypeOf r.Tag Is Integer AndAlso CInt(r.Tag) <= hiding Then hiding = Integer.MaxValue
                shown.Add(hiding = Integer.MaxValue)
                If TypeOf r.Tag Is Integer AndAlso CInt(r.Tag) > level AndAlso shown.Last() Then hiding = CInt(r.Tag)
            Next
            Dim c As DataGridViewCell = Grid.CurrentCell
            If c IsNot Nothing AndAlso Not shown(c.RowIndex) Then Grid.CurrentCell = Grid(c.ColumnIndex, shown.LastIndexOf(True, c.RowIndex))
            For i As Integer = 0 To shown.Count - 1
                Grid.Rows(i).Visible = shown(i)
            Next
        End Sub
    End Class

    Public Class CellStyleCollection
        Private ReadOnly Grid As C1FlexGrid

        Friend Sub New(g As C1FlexGrid)
            Grid = g
        End Sub

        Default Public ReadOnly Property Item(name As String) As CellStyle
            Get
                Return New CellStyle(Grid, name)
            End Get
        End Property
    End Class

    ''' <summary>A style of the grid, over the DataGridView's colours.</summary>
    Public Class CellStyle
        Private ReadOnly Grid As C1FlexGrid
        Private ReadOnly Name As String

        Friend Sub New(g As C1FlexGrid, name As String)
            Grid = g
            Me.Name = name
        End Sub

        Public Property BackColor As Drawing.Color
            Get
                Return If(Name = "EmptyArea", Grid.BackgroundColor, If(Name = "CurrentRow", Grid.DefaultCellStyle.SelectionBackColor, Grid.DefaultCellStyle.BackColor))
            End Get
            Set(value As Drawing.Color)
                If Name = "EmptyArea" Then
                    Grid.BackgroundColor = value
                ElseIf Name = "CurrentRow" Then
                    Grid.DefaultCellStyle.SelectionBackColor = value
                Else
                    Grid.DefaultCellStyle.BackColor = value
                End If
            End Set
        End Property

        ''' <summary>The cells' border: the grid lines.</summary>
        Public ReadOnly Property Border As CellBorder
            Get
                Return New CellBorder(Grid)
            End Get
        End Property
    End Class

    Public Class CellBorder
        Private ReadOnly Grid As C1FlexGrid

        Friend Sub New(g As C1FlexGrid)
            Grid = g
        End Sub

        Public Property Color As Drawing.Color
            Get
                Return Grid.GridColor
            End Get
            Set(value As Drawing.Color)
                Grid.GridColor = value
            End Set
        End Property
    End Class

End Namespace

' Stand-in for the host's grid subtotals (Table.SubtotalGroups, Subtotal ...): while subtotals are
' on, the grid shows a computed list of the rows with the subtotal lines among them.
Partial Public Class Table
    Public ReadOnly Property SubtotalGroups As New List(Of SubtotalGroup)
    ''' <summary>True: a subtotal line heads its group's rows; False: it follows them.</summary>
    Public Property GroupAboveData As Boolean
    ''' <summary>Kept for the tree lines and the spilling of node text, which the stand-in's grid does not draw.</summary>
    Public Property TreeVisible As Boolean
    Public Property SpillNode As Boolean
    ''' <summary>The lines the grid shows while subtotals are on (else Nothing), and each one's node level (Nothing: a row).</summary>
    Friend Lines As System.Data.DataTable
    Private ReadOnly Levels As New List(Of Object)

    ''' <summary>
    ''' Turns subtotals on: the rows shown are grouped by each SubtotalGroup in turn ("*", all rows in one
    ''' group, outermost), each group getting a line with its caption (in the GroupOn column, else the
    ''' first) and the sums of TotalOn; the grid then shows these lines, read-only. The parts pass False, the one mode the stand-in has.
    ''' </summary>
    Public Sub Subtotal(value As Boolean)
        Lines = New System.Data.DataTable
        Levels.Clear()
        For Each c As Data.DataColumn In DataTable.BaseTable.Columns
            Lines.Columns.Add(c.ColumnName, GetType(Object))
        Next
        AddLines(View.Cast(Of Data.DataRowView)().Select(Function(v) v.Row), SubtotalGroups.OrderBy(Function(g) g.GroupOn <> "*").ToList(), 0)
        Grid.DataSource = Lines
        Grid.ReadOnly = True
    End Sub

    Private Sub AddLines(rows As IEnumerable(Of System.Data.DataRow), groups As List(Of SubtotalGroup), level As Integer)
        If level = groups.Count Then
            For Each r As System.Data.DataRow In rows
                Lines.Rows.Add(r.ItemArray)
                Levels.Add(Nothing)
            Next
            Return
        End If
        Dim g As SubtotalGroup = groups(level)
        For Each part As IGrouping(Of Object, System.Data.DataRow) In rows.GroupBy(Function(r) If(g.GroupOn = "*", "", r(g.GroupOn)))
            Dim line As System.Data.DataRow = Lines.NewRow(), at As Integer = Lines.Rows.Count
            line(If(g.GroupOn = "*", Cols(0).Name, g.GroupOn)) = String.Format(g.Caption, part.Key)
            ' Aggregate: Sum, the one the parts use.
            For Each c As String In g.TotalOn.Split(","c)
                line(c) = part.Sum(Function(r) If(IsDBNull(r(c)), 0, CDbl(r(c))))
            Next
            AddLines(part, groups, level + 1)
            If Not GroupAboveData Then at = Lines.Rows.Count
            Lines.Rows.InsertAt(line, at)
            Levels.Insert(at, level)
        Next
    End Sub

    ''' <summary>Once the grid has bound the lines, each subtotal line is a tree node of its level.</summary>
    Private Sub MarkNodes(sender As Object, e As EventArgs)
        If _Grid.DataSource IsNot Lines Then Return
        For i As Integer = 0 To _Grid.Rows.Count - 1
            _Grid.Rows(i).Tag = Levels(i)
        Next
    End Sub

    Public Sub StopRedraw()
        Grid.Redraw = False
    End Sub

    Public Sub ResumeRedraw()
        Grid.Redraw = True
        Grid.Invalidate()
    End Sub

    ''' <summary>Makes the cell (row of the grid's lines, col of Cols) the current one, scrolled into view.</summary>
    Public Sub ShowCell(row As Integer, col As Integer)
        Grid.CurrentCell = Grid(Cols(col).Name, row)
    End Sub
End Class

''' <summary>A grouping of Table.SubtotalGroups.</summary>
Public Class SubtotalGroup
    Public Property Aggregate As AggregateEnum
    ''' <summary>The column grouped on; "*" puts all rows in one group (the grand line).</summary>
    Public Property GroupOn As String
    ''' <summary>The columns totalled, "a,b".</summary>
    Public Property TotalOn As String
    ''' <summary>The line's text; {0} is the group's value.</summary>
    Public Property Caption As String
End Class

''' <summary>A Table's rows.</summary>
Public Class RowCollection
    Inherits List(Of Row)
    Private ReadOnly Table As Table

    Friend Sub New(t As Table, rows As IEnumerable(Of Row))
        MyBase.New(rows)
        Table = t
    End Sub

    ''' <summary>The number of rows; with subtotal True, of the grid's lines, subtotal lines included.</summary>
    Public Shadows Function Count(Optional subtotal As Boolean = False) As Integer
        Return If(subtotal AndAlso Table.Lines IsNot Nothing, Table.Lines.Rows.Count, MyBase.Count)
    End Function
End Class

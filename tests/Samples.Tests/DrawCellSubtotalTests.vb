' The Samples application's progress cells (012) and order subtotals (013).
Imports System.Drawing
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Checks two Samples features by what the grids show. The progress test draws the 项目进度 grid into a
''' bitmap and reads pixels of its 进度 cells to see how far the red bar reaches and whether the text
''' is light. The subtotal test runs 树形汇总 and 平面汇总 on the 订单 grid and compares its rows, written as
''' text by Lines, with and without the hidden ones.
''' </summary>
Public Class DrawCellSubtotalTests
    Inherits AppProject

    Public Sub New()
        MyBase.New("Samples")
    End Sub

    <Fact>
    Public Sub Progress_cells_paint_a_bar_and_text()
        ' Adds a third row with no progress; rows 0 and 1 hold 50 and 100, as the tags below show.
        Tables("项目进度").AddNew()
        Dim g As DataGridView = Shown("项目进度"), col As Integer = g.Columns("进度").Index
        Dim b As New Bitmap(g.Width, g.Height)
        g.DrawToBitmap(b, New Rectangle(Point.Empty, g.Size))
        Dim red = Function(x As Integer, y As Integer) b.GetPixel(x, y).ToArgb() = Color.Red.ToArgb()
        ' light looks for a pixel with green above 128 in the first n columns of the cell, inside
        ' its border.
        Dim light = Function(r As Rectangle, n As Integer) Enumerable.Range(r.X + 1, n).Any(Function(x) Enumerable.Range(r.Y + 1, r.Height - 3).Any(Function(y) b.GetPixel(x, y).G > 128))
        Dim c50 As Rectangle = g.GetCellDisplayRectangle(col, 0, False), c100 As Rectangle = g.GetCellDisplayRectangle(col, 1, False)
        ' Half the inner width: a 102-pixel cell gives w = 50, so a 50% bar ends at X + 50 and X +
        ' 52 is past it.
        Dim w As Integer = (c50.Width - 2) \ 2
        Assert.True(red(c50.X + w, c50.Y + 2) AndAlso Not red(c50.X + w + 2, c50.Y + 2))
        Assert.True(red(c100.X + c100.Width - 2, c100.Y + 2))
        ' Style "100" writes white on the bar; the default writes black.
        Assert.True(light(c100, c100.Width - 2))
        Assert.False(light(c50, w))
        ' Each cell's tag holds its text; the empty row's tag is empty.
        Assert.Equal({"50%", "100%", ""}, Enumerable.Range(0, 3).Select(Function(r) g(col, r).Tag))
        Dim e As Rectangle = g.GetCellDisplayRectangle(col, 2, False)
        Assert.False(red(e.X + 2, e.Y + 2))
    End Sub

    ''' <summary>The grid's lines: (caption in 日期,) 客户, 产品, 数量, 金额.</summary>
    Private Shared Function Lines(g As DataGridView, visibleOnly As Boolean) As String
        ' Date cells are written as empty so the text does not change from day to day; visibleOnly
        ' leaves out hidden rows.
        Return String.Join("|", g.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Visible OrElse Not visibleOnly).Select(
            Function(r) String.Join(",", {"日期", "客户", "产品", "数量", "金额"}.Select(Function(c) If(TypeOf r.Cells(c).Value Is Date, "", r.Cells(c).Value)))))
    End Function

    <Fact>
    Public Sub Order_subtotals_as_tree_and_flat()
        Dim g As DataGridView = Shown("订单")
        Functions.Execute("树形汇总")
        Assert.Equal("框架模式,,,20,200|,A 小计,,12,120|,,x 合计,8,80|,A,x,2,20|,A,x,6,60|,,y 合计,4,40|,A,y,4,40|" &
                     ",B 小计,,8,80|,,y 合计,3,30|,B,y,3,30|,,x 合计,5,50|,B,x,5,50", Lines(g, False))
        ' With the hidden rows left out, the tree shows only the top line and the two customer
        ' subtotals.
        Assert.Equal("框架模式,,,20,200|,A 小计,,12,120|,B 小计,,8,80", Lines(g, True))
        Functions.Execute("平面汇总")
        ' Flat subtotals group by product, then customer: for x, 8 + 5 = 13; for y, 3 + 4 = 7; and
        ' 13 + 7 = 20 in the 总计 line.
        Assert.Equal(",A,x,2,20|,A,x,6,60|,A 小计,,8,80|,B,x,5,50|,B 小计,,5,50|,,x 小计,13,130|" &
                     ",B,y,3,30|,B 小计,,3,30|,A,y,4,40|,A 小计,,4,40|,,y 小计,7,70|总计,,,20,200", Lines(g, True))
        ' The current cell moves to the 总计 line, row 11, and the grid scrolls so row 0 is off
        ' screen.
        Assert.Equal(11, g.CurrentCell.RowIndex)
        Application.DoEvents()
        Assert.True(g.Rows(11).Displayed AndAlso Not g.Rows(0).Displayed)
    End Sub
End Class

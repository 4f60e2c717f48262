' Both functions rebuild subtotals on the 订单 table for a fixed date range, summing 数量 and 金额 over
' three group levels. Each one stops redraw, clears the old groups, sets the filter and adds the
' new groups. It then calls Subtotal(False) and resumes redraw. Clearing first keeps new groups
' from being added to earlier ones. The first groups by 客户, then 产品, with the tree shown.
Imports System.Windows.Forms
Imports Evvivia
Imports System.Math
Imports C1.Win.C1FlexGrid

Public Module UserCode

    Public Function Abu2gh6LGFkKGbEqC(ByVal Args As Object())
        Dim t As Table = Tables("订单")
        t.StopRedraw()
        t.SubtotalGroups.Clear()
        t.Filter = "日期 >= #1/1/2010# And 日期 <= #3/31/2010#"
        t.GroupAboveData = True
        t.TreeVisible = True
        t.SpillNode = True
        Dim g As SubtotalGroup = New SubtotalGroup()
        g.Aggregate = AggregateEnum.Sum
        g.GroupOn = "客户"
        g.TotalOn = "数量,金额"
        g.Caption = "{0} 小计"
        t.SubtotalGroups.Add(g)
        g = New SubtotalGroup()
        g.Aggregate = AggregateEnum.Sum
        g.GroupOn = "产品"
        g.TotalOn = "数量,金额"
        g.Caption = "{0} 合计"
        t.SubtotalGroups.Add(g)
        g = New SubtotalGroup()
        g.Aggregate = AggregateEnum.Sum
        g.GroupOn = "*"
        g.TotalOn = "数量,金额"
        g.Caption = "框架模式"
        t.SubtotalGroups.Add(g)
        t.Subtotal(False)
        t.Grid.Tree.Show(1)
        t.Grid.Tree.Show(0)
        t.ResumeRedraw()
    End Function

    ''' <summary>
    ''' This variant groups by 产品 first, then 客户, and turns off GroupAboveData and the tree.
    ''' </summary>
    Public Function A0wPOlf42icZsUHuw(ByVal Args As Object())
        Dim t As Table = Tables("订单")
        t.StopRedraw()
        t.SubtotalGroups.Clear()
        t.Filter = "日期 >= #1/1/2010# And 日期 <= #3/31/2010#"
        t.GroupAboveData = False
        t.TreeVisible = False
        t.SpillNode = True
        Dim g As SubtotalGroup = New SubtotalGroup()
        g.Aggregate = AggregateEnum.Sum
        g.GroupOn = "产品"
        g.TotalOn = "数量,金额"
        g.Caption = "{0} 小计"
        t.SubtotalGroups.Add(g)
        g = New SubtotalGroup()
        g.Aggregate = AggregateEnum.Sum
        g.GroupOn = "客户"
        g.TotalOn = "数量,金额"
        g.Caption = "{0} 小计"
        t.SubtotalGroups.Add(g)
        g = New SubtotalGroup()
        g.Aggregate = AggregateEnum.Sum
        g.GroupOn = "*"
        g.TotalOn = "数量,金额"
        g.Caption = "总计"
        t.SubtotalGroups.Add(g)
        t.Subtotal(False)
        t.ResumeRedraw()
        ' Scrolls to column 0 of the last row counted by Rows.Count(True).
        t.ShowCell(t.Rows.Count(True) - 1, 0)
    End Function

End Module

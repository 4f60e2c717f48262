' The Printing application's statistics (004): the order and purchase query tables' forms.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Checks the order and purchase query forms by saving dated rows, reopening the project so the
''' forms start from what is stored, then setting search controls, pressing buttons and reading the
''' total labels. Orders and Labels serve the order test; Labels joins Label7 to Label9 with "|". In
''' the order test the three labels carry amount, cost and their difference, e.g. 100×2 + 10×1 =
''' 210, costs 50 + 5 = 55, and 210 − 55 = 155.
''' </summary>
Public Class StatisticsTests
    Inherits PrintingProject

    ''' <summary>Saved orders with one line each (customer, quantity, price, cost, days ago), then the project opened again to load the query tables.</summary>
    Private Sub Orders(ParamArray lines As Object()())
        ' Each line is (customer, quantity, price, cost, days ago); every call adds one 订单表 row
        ' and one child 订单明细表 row.
        For Each l As Object() In lines
            Add("订单表", "客户名称", l(0))
            Add("订单表.订单明细表", "印品名称", "名片", "数量", l(1), "单价", l(2), "成本", l(3))("订单日期") = Date.Today.AddDays(-CInt(l(4)))
        Next
        ' Both tables are saved so the project opened next finds the rows in the database.
        DataTables("订单表").Save()
        DataTables("订单明细表").Save()
        HostProject.Open(Folder)
    End Sub

    Private Shared Function Labels(form As String) As String
        Return String.Join("|", {"Label7", "Label8", "Label9"}.Select(Function(n) Forms(form).Controls(n).Text))
    End Function

    <Fact>
    Public Sub Order_lines_are_searched_summed_reset_and_exported()
        Orders({"星辰广告", 100, 2, 50, 0}, {"华南印务", 10, 1, 5, 10})
        Dim f As WinForm.Form = Forms("订单明细查询")
        f.Open()
        Assert.Equal("210|55|155", Labels("订单明细查询"))
        f.Controls("ComboBox1").Text = "星辰"
        Press("订单明细查询", "查询")
        ' Only 星辰广告's line matches "星辰": 100×2 = 200, cost 50, 200 − 50 = 150.
        Assert.Equal("200|50|150", Labels("订单明细查询"))
        ' Reset empties the search; dates left empty limit nothing.
        Press("订单明细查询", "取消")
        Assert.Equal({"", "", "210|55|155"}, {f.Controls("开始日期").Text, f.Controls("ComboBox1").Text, Labels("订单明细查询")})
        f.Controls("结束日期").Value = Date.Today.AddDays(-1)
        Press("订单明细查询", "查询")
        ' An end date of yesterday drops today's line, leaving 华南印务's line from ten days ago: 10,
        ' 5, 5.
        Assert.Equal("10|5|5", Labels("订单明细查询"))

        Dim file As String = Path.Combine(Folder, "明细.xls")
        Dim started As String = Nothing
        ' Export hands its file to Process.Shell; capturing it here records the path instead of
        ' starting a program.
        Evvivia.Process.Shell = Sub(s) started = s
        ' The save dialog's answer is queued before the press that shows it.
        Dialogs.Answer(Dialogs.PickFile(file, "Save"))
        Press("订单明细查询", "导出")
        Assert.Equal(file, started)
        Dim sheet As XLS.Sheet = New XLS.Book(file).Sheets(0)
        ' The sheet follows the search still set, so row 1 holds only 华南印务, with its amount 10 in
        ' column 16.
        Assert.Equal({"客户名称", "印品名称", "订单金额", "订单日期", "华南印务", "名片", "10"}, {sheet(0, 0).Text, sheet(0, 4).Text, sheet(0, 16).Text, sheet(0, 17).Text, sheet(1, 0).Text, sheet(1, 4).Text, sheet(1, 16).Text})

        ' 订单统计 opens on today's lines and lists the customers.
        Forms("订单统计").Open()
        Press("订单统计", "查询")
        ' 订单统计's start date is today, so the query totals only today's line.
        Assert.Equal({Format(Date.Today, "yyyy-MM-dd"), "200|50|150"}, {Forms("订单统计").Controls("开始日期").Text, Labels("订单统计")})
        Dim combo As ComboBox = Forms("订单统计").Controls("客户名称").BaseControl
        ' Dropping the list down is what fills ComboList; the customers come in the order they
        ' were entered.
        combo.DroppedDown = True
        Assert.Equal("星辰广告|华南印务", Forms("订单统计").Controls("客户名称").ComboList)
    End Sub

    <Fact>
    Public Sub Purchase_lines_are_searched_by_supplier_and_purchase_date()
        ' Each p is (supplier, amount, days ago).
        For Each p As Object() In {({"华艺纸业", 300.0, 0}), ({"东方纸行", 80.0, 3})}
            Add("产品采购表", "供货商家", p(0))("采购日期") = Date.Today.AddDays(-CInt(p(2)))
            Add("产品采购表.产品采购明细表", "金额", p(1))
        Next
        DataTables("产品采购表").Save()
        DataTables("产品采购明细表").Save()
        HostProject.Open(Folder)
        Dim f As WinForm.Form = Forms("产品采购明细查询")
        f.Open()
        ' No search yet: 300 + 80 = 380.
        Assert.Equal("380", f.Controls("Label7").Text)
        f.Controls("开始日期").Value = Date.Today.AddDays(-5)
        f.Controls("结束日期").Value = Date.Today.AddDays(-1)
        Press("产品采购明细查询", "查询")
        ' The window of five to one days ago keeps only 东方纸行's purchase three days ago.
        Assert.Equal("80", f.Controls("Label7").Text)
        f.Controls("ComboBox1").Text = "华艺"
        Press("产品采购明细查询", "查询")
        ' Adding 华艺 to that window matches nothing, and the label is left empty rather than
        ' showing 0.
        Assert.Equal("", f.Controls("Label7").Text)
        Press("产品采购明细查询", "取消")
        ' Cancel clears both dates and the supplier, so all 380 comes back.
        Assert.Equal("380", f.Controls("Label7").Text)
    End Sub
End Class

' The Printing application's purchasing, paper and stock jobs: 001, 002, 026, 038 and 041.
Imports System.Drawing
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

Public Class PurchasingTests
    Inherits PrintingProject

    <Fact>
    Public Sub Purchase_header_is_numbered_dated_totalled_and_opens_its_form()
        Dim t As Table = Tables("产品采购表")
        Dim r As Row = t.AddNew()
        ' New headers are numbered CG plus today as yyMMdd plus a two-digit count, and they pay in
        ' cash by default.
        Assert.Equal({"CG" & Today & "01", "现金"}, {r("采购编号"), r("付款方式")})
        Assert.Equal(Date.Today, r("采购日期"))
        Assert.Equal("CG" & Today & "02", t.AddNew()("采购编号"))
        ' Makes the first header current, so the lines added next belong to r.
        t.Position = 0
        Add("产品采购表.产品采购明细表", "金额", 150)
        Add("产品采购表.产品采购明细表", "金额", 200)
        ' The header's total is the sum of its lines: 150 + 200 = 350.
        Assert.Equal(350.0, r("合计金额"))
        r("预付款") = 100
        ' The unpaid amount is the total less the prepayment: 350 − 100 = 250.
        Assert.Equal(250.0, r("未付款"))
        DoubleClickRowHeader(Shown("产品采购表"), 1)
        Assert.True(Forms("修改采购订单").Opened)
    End Sub

    <Fact>
    Public Sub Purchase_lines_offer_the_category_papers_and_keep_stock_and_amounts()
        Add("纸张设置", "产品类别", "铜版纸", "纸张名称", "157g铜版纸")
        Add("纸张设置", "产品类别", "铜版纸", "纸张名称", "200g铜版纸")
        Add("纸张设置", "产品类别", "双胶纸", "纸张名称", "80g双胶纸")
        Dim stock As Row = Add("产品库存表", "纸张ID", "0001", "纸张名称", "157g铜版纸", "数量", 100)
        Dim head As Row = Tables("产品采购表").AddNew()
        Const lines As String = "产品采购表.产品采购明细表"
        Dim l As Row = Add(lines, "产品类别", "铜版纸")
        ' The line takes the header's number and a batch number of P plus today plus a two-digit
        ' count.
        Assert.Equal({head("采购编号"), "P" & Today & "01"}, {l("采购编号"), l("批号")})
        ' Only papers of the line's category are offered: the two 铜版纸 papers, not 80g双胶纸.
        Assert.Equal("157g铜版纸|200g铜版纸", Offered(lines, 0, "纸张名称"))
        Assert.True(Type(lines, 0, "纸张名称", "157g铜版纸"))
        Assert.Equal("0001", l("纸张ID"))
        Assert.Equal({"正度|大度", "令|张"}, {Offered(lines, 0, "规格"), Offered(lines, 0, "单位")})
        Assert.True(Type(lines, 0, "采购单价", "5"))
        Assert.True(Type(lines, 0, "数量", "20"))
        ' A purchase adds to stock, 100 + 20 = 120, and the amount is price times quantity, 5 × 20
        ' = 100, which also becomes the header's total.
        Assert.Equal({CObj(120.0), 100.0, 100.0}, {stock("数量"), l("金额"), head("合计金额")})
        ' A changed price changes the amount and the header's total.
        Assert.True(Type(lines, 0, "采购单价", "6"))
        ' The new price gives 6 × 20 = 120.
        Assert.Equal({CObj(120.0), 120.0}, {l("金额"), head("合计金额")})
        ' A changed quantity adds its difference; another paper takes the line's quantity along.
        Assert.True(Type(lines, 0, "数量", "30"))
        ' Raising the quantity from 20 to 30 adds only the difference of 10, giving 130.
        Assert.Equal(130.0, stock("数量"))
        Assert.True(Type(lines, 0, "纸张名称", "200g铜版纸"))
        ' Switching the paper takes the 30 back from 0001, leaving 100, and puts it on 200g铜版纸,
        ' which is 0002.
        Assert.Equal({CObj(100.0), 30.0}, {stock("数量"), DataTables("产品库存表").Find("纸张ID = '0002'")("数量")})
        Assert.True(Type(lines, 0, "纸张名称", "157g铜版纸"))
        Assert.Equal(130.0, stock("数量"))

        ' A paper not yet set up is added to 纸张设置 and gets a stock row of its own.
        Dim l2 As Row = Add(lines, "纸张名称", "哑银不干胶", "数量", 5)
        Assert.Equal("P" & Today & "02", l2("批号"))
        ' Three papers already exist, so the new one becomes 0004.
        Assert.Equal("0004", l2("纸张ID"))
        Assert.Equal("哑银不干胶", DataTables("纸张设置").Find("纸张ID = '0004'")("纸张名称"))
        Assert.Equal(5.0, DataTables("产品库存表").Find("纸张ID = '0004'")("数量"))

        ' Deleting a line takes its quantity back out of stock.
        l.DataRow.Delete()
        ' Deleting the line takes its 30 back out, so stock returns from 130 to 100.
        Assert.Equal(100.0, stock("数量"))
    End Sub

    <Fact>
    Public Sub Papers_take_their_category_specs_and_are_numbered()
        Dim t As Table = Tables("纸张设置")
        Dim r As Row = t.AddNew()
        Assert.Equal("0001", r("纸张ID"))
        Assert.Equal(Date.Today, r("日期"))
        r("产品类别") = "铜版纸"
        Assert.Equal({"正度|大度", "令|张"}, {r("规格"), r("单位")})
        r("纸张ID") = "0041"
        ' Numbering continues from the highest id present, so after 0041 comes 0042.
        Assert.Equal("0042", t.AddNew()("纸张ID"))
        DoubleClickRowHeader(Shown("纸张设置"), 0)
        Assert.True(Forms("纸张修改").Opened)
    End Sub

    <Fact>
    Public Sub Dictionary_and_stock_rows_are_numbered_and_stock_cells_show_their_state()
        Dim d As Table = Tables("数据字典")
        Assert.Equal({"001", "002"}, {d.AddNew()("编号"), d.AddNew()("编号")})
        d.Rows(1)("编号") = "041"
        ' The dictionary's numbers work the same way: after 041 comes 042.
        Assert.Equal("042", d.AddNew()("编号"))

        For Each n As Integer In {30, 20, 1, 0}
            Add("产品库存表", "数量", n)
        Next
        Assert.Equal("0001,0002,0003,0004", String.Join(",", Tables("产品库存表").Rows.Select(Function(r) r("流水号"))))
        Dim g As DataGridView = Shown("产品库存表")
        Dim colors As List(Of Color) = Enumerable.Range(0, 4).Select(Function(i) Painted(g, "库存状态", i)).ToList()
        ' Quantities of 30, 20, 1 and 0 give the states normal, low, low and out of stock.
        Assert.Equal({"库存正常", "少量库存", "少量库存", "库存缺货!"}, Enumerable.Range(0, 4).Select(Function(i) g("库存状态", i).Tag))
        Assert.Equal({"#C6EFCE", "#FFEB9C", "#FFEB9C", "#FFC7CE"}, colors.Select(Function(c) ColorTranslator.ToHtml(c)))
    End Sub
End Class

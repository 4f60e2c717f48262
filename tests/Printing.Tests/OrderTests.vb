' The Printing application's orders and order lines: 043 and 031.
Imports System.Drawing
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

Public Class OrderTests
    Inherits PrintingProject

    Private Shared Sub AddCustomer()
        ' The discount of 0.9 set here is what the orders and order lines below are expected to
        ' copy from this customer.
        Add("客户表", "客户名称", "星辰广告", "联系人", "李明", "联系电话", "0755-12345678", "手机", "13800138000", "客户地址", "深圳南山", "折扣", 0.9)
    End Sub

    <Fact>
    Public Sub Orders_are_numbered_take_the_customer_check_phones_and_show_their_state()
        AddCustomer()
        Dim t As Table = Tables("订单表")
        Dim o As Row = t.AddNew()
        Dim day As String = Format(Date.Today, "yyyyMMdd")
        ' A fresh order starts unchecked, at discount 1, ordered today and due two days later, and
        ' its number is the date followed by a three-digit count.
        Assert.Equal({CObj("未审核"), 1.0, Date.Today, Date.Today.AddDays(2), day & "001"}, {o("订单状态"), o("折扣"), o("订单日期"), o("交货日期"), o("订单编号")})
        ' Numbers count the saved orders of the day.
        t.Save()
        Assert.Equal(day & "002", t.AddNew()("订单编号"))
        o("客户名称") = "星辰广告"
        ' Choosing the customer copies the contact, phones, address and discount from 客户表 into the
        ' order.
        Assert.Equal({CObj("李明"), "0755-12345678", "13800138000", "深圳南山", 0.9}, {o("联系人"), o("联系电话"), o("手机"), o("客户地址"), o("折扣")})
        ' A fragment such as "12-34" is refused with 号码有误 and the cell keeps its old value; an
        ' 11-digit mobile number is accepted.
        Assert.False(Type("订单表", 0, "联系电话", "12-34"))
        Assert.Equal("号码有误", Dialogs.Shown.Last())
        Assert.True(Type("订单表", 0, "联系电话", "13912345678"))
        Assert.Equal("13912345678", o("联系电话"))

        o("订单状态") = "已审核"
        Dim g As DataGridView = Shown("订单表")
        ' Row 0 is now 已审核, while row 1 is the unsaved order added above and still 未审核, so the two
        ' state cells are expected in different colours.
        Assert.Equal({"#9BC2E6", "#FFE699"}, {ColorTranslator.ToHtml(Painted(g, "订单状态", 0)), ColorTranslator.ToHtml(Painted(g, "订单状态", 1))})
        ' A double click opens the edit form instead of putting the cell into edit mode.
        DoubleClickCell(g, "客户名称", 0)
        Assert.True(Forms("修改订单").Opened)
        Assert.False(g.IsCurrentCellInEditMode)
        RightClickCell(g, "客户名称", 1)
        Assert.True(ContextMenus("右键").View.Visible)
        ' The menu is closed so it does not stay open over later steps.
        ContextMenus("右键").View.Close()
    End Sub

    <Fact>
    Public Sub Order_lines_price_cost_and_keep_stock()
        AddCustomer()
        Add("纸张设置", "产品类别", "铜版纸", "纸张名称", "157g铜版纸", "单价", 2)
        Add("纸张设置", "产品类别", "双胶纸", "纸张名称", "80g双胶纸", "单价", 1)
        Dim stock As Row = Add("产品库存表", "纸张ID", "0001", "纸张名称", "157g铜版纸", "数量", 500)
        Dim o As Row = Add("订单表", "客户名称", "星辰广告")
        Const lines As String = "订单表.订单明细表"
        Dim l As Row = Add(lines, "产品类别", "铜版纸")
        ' The line copies the order's number and the customer's 0.9 discount, and its product
        ' number is today's month and day with a two-digit count.
        Assert.Equal({CObj(o("订单编号")), Format(Date.Today, "MMdd") & "01", 0.9}, {l("订单编号"), l("产品编号"), l("折扣")})
        ' Only papers of the line's category are offered, so 80g双胶纸 is left out.
        Assert.Equal("157g铜版纸", Offered(lines, 0, "纸张名称"))
        l("纸张名称") = "157g铜版纸"
        Assert.Equal({CObj(2.0), "0001"}, {l("单价"), l("纸张ID")})
        Assert.Equal({"正度|大度", "令|张"}, {Offered(lines, 0, "产品规格"), Offered(lines, 0, "单位")})

        For Each c As Object() In {({"数量", 100}), ({"印色", 4}), ({"印色单价", 0.05}), ({"工艺名称", "覆膜,压痕"}), ({"制版类型", "CTP版"}), ({"成本", 100})}
            l(CStr(c(0))) = c(1)
        Next
        ' The expected cost figures fit together: 成本总价 270 = 成本 100 + 工艺成本 20 + 制版成本 150, and 利润
        ' 160 = 金额 430 − 270.
        Assert.Equal({CObj(0.3), 20.0, "华艺制版", 150.0, 200.0}, {Math.Round(CDbl(l("后期价格")), 6), l("工艺成本"), l("制版厂家"), l("制版成本"), l("制版费用")})
        Assert.Equal({430.0, 270.0, 160.0}, {"金额", "成本总价", "利润"}.Select(Function(c) Math.Round(CDbl(l(c)), 6)))

        ' Plate fields open only while 需要制版 is ticked.
        Assert.Null(Offered(lines, 0, "制版费用"))
        l("需要制版") = True
        Assert.NotNull(Offered(lines, 0, "制版类型"))
        Assert.NotNull(Offered(lines, 0, "制版费用"))

        ' Saving a line takes its quantity from stock.
        Tables(lines).Save()
        ' Stock 500 less the line's 100 leaves 400.
        Assert.Equal(400.0, stock("数量"))
        ' Saved again after a change, it takes only the change.
        l("数量") = 150
        Tables(lines).Save()
        ' Raising the line from 100 to 150 takes only the further 50, giving 350.
        Assert.Equal(350.0, stock("数量"))

        ' A paper not yet set up joins 纸张设置 with its category's specs.
        Dim l2 As Row = Add(lines, "产品类别", "不干胶", "纸张名称", "哑银不干胶")
        Assert.Equal(Format(Date.Today, "MMdd") & "02", l2("产品编号"))
        ' The new paper is the third in 纸张设置, so it becomes 0003.
        Assert.Equal({"0003", "A4|A3", "张"}, {l2("纸张ID"), l2("产品规格"), l2("单位")})
        Assert.Equal("不干胶", DataTables("纸张设置").Find("纸张ID = '0003'")("产品类别"))

        ' A line deleted before it was ever saved took nothing; deleting a saved one puts its quantity back.
        Add(lines, "纸张名称", "157g铜版纸", "数量", 50).DataRow.Delete()
        Assert.Equal(350.0, stock("数量"))
        l.DataRow.Delete()
        ' Deleting the saved line returns its 150, so stock goes back from 350 to 500.
        Assert.Equal(500.0, stock("数量"))

        Dim g As DataGridView = Shown(lines)
        ' The visible column shown furthest to the right is the one that must fill the grid's
        ' spare width.
        Dim last As DataGridViewColumn = g.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Last()
        Assert.Equal(DataGridViewAutoSizeColumnMode.Fill, last.AutoSizeMode)
    End Sub
End Class

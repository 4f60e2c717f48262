' The Printing application's print quote (003) and suppliers (023).
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

Public Class QuoteSupplierTests
    Inherits PrintingProject

    <Fact>
    Public Sub Quotes_look_up_the_dictionary_and_price_paper_and_printing()
        Add("数据字典", "开幅", "正度", "定律", 2)
        Add("数据字典", "开度", "大度16开", "开度规格", 40, "值", 2)
        Add("数据字典", "机台", "海德堡四开", "开机费", 200, "千印价", 30)
        Add("通用纸张设置", "纸张名称", "100g双胶纸", "克重", 100)
        Dim q As Row = Add("印刷报价表", "开幅", "正度", "纸张名称", "100g双胶纸", "开度", "大度16开", "机台", "海德堡四开")
        ' The quote copies 定律 from 开幅, 克重 from the paper, 规格 and 值 from 开度, and the start-up fee
        ' and price per thousand from 机台.
        Assert.Equal({2.0, 100.0, 40.0, 2.0, 200.0, 30.0}, {"定律", "克重", "规格", "值", "开机费", "千印价"}.Select(Function(c) CDbl(q(c))))
        For Each c As Object() In {({"吨价", 5000}), ({"损耗", 1.05}), ({"印数", 10000})}
            q(CStr(c(0))) = c(1)
        Next
        ' The expected total is the sum of paper and printing: 525 + 350 = 875.
        Assert.Equal({525.0, 350.0, 875.0}, {"纸价", "印费", "印刷费合计"}.Select(Function(c) Math.Round(CDbl(q(c)), 6)))
        ' A quote priced before its 开度 is chosen has no prices yet.
        Dim q2 As Row = Add("印刷报价表", "开幅", "正度", "纸张名称", "100g双胶纸", "吨价", 5000, "损耗", 1.05, "印数", 10000)
        ' With no 开度 chosen, all three prices stay at 0.
        Assert.Equal({0.0, 0.0, 0.0}, {"纸价", "印费", "印刷费合计"}.Select(Function(c) CDbl(q2(c))))
    End Sub

    <Fact>
    Public Sub Suppliers_are_numbered_checked_and_open_their_form()
        Dim t As Table = Tables("供货商家")
        Dim r As Row = t.AddNew()
        ' Suppliers are numbered SJ plus today as yyMMdd plus a two-digit count.
        Assert.Equal("SJ" & Today & "01", r("商家编号"))
        Assert.Equal("SJ" & Today & "02", t.AddNew()("商家编号"))
        r("商家名称") = "华艺纸业"
        ' Five digits are refused.
        Assert.False(Type("供货商家", 0, "电话", "12345"))
        Assert.Equal("号码有误", Dialogs.Shown.Last())
        ' Twelve digits are refused too. A number with an area code is accepted.
        Assert.False(Type("供货商家", 0, "电话", "138001380001"))
        Assert.True(Type("供货商家", 0, "电话", "0755-12345678"))
        Assert.Equal("0755-12345678", r("电话"))
        t.Rows(1)("商家名称") = "华艺纸业"
        Assert.Equal("此商家已经存在!", Dialogs.Shown.Last())
        ' A name that already exists is refused and the cell is cleared.
        Assert.Equal("", t.Rows(1)("商家名称"))
        Dim g As DataGridView = Shown("供货商家")
        DoubleClickCell(g, "商家名称", 0)
        Assert.True(Forms("修改供货商").Opened)
        Assert.False(g.IsCurrentCellInEditMode)
    End Sub
End Class

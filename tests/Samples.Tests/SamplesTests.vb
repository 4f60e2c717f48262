' The Samples application's jobs, through its project file as the start program opens it.
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Checks the Samples jobs by entering rows as a person does and reading back the columns the
''' project works out. Add goes through Tables(table).AddNew, so each value passes the project's own
''' handlers; Column joins one column of every DataRow with commas. Type and the window tests drive
''' the grid and the start window to check refusals, dialogs and commands.
''' </summary>
Public Class SamplesTests
    Inherits AppProject

    Public Sub New()
        MyBase.New("Samples")
    End Sub

    ''' <summary>Adds a row and sets its cells (column, value, column, value ...) as a person types them.</summary>
    Private Shared Function Add(table As String, ParamArray cells() As Object) As DataRow
        Dim dr As DataRow = Tables(table).AddNew().DataRow
        ' The cells must come in column, value pairs; an odd count would index past the end.
        For i As Integer = 0 To cells.Length - 1 Step 2
            dr(CStr(cells(i))) = cells(i + 1)
        Next
        Return dr
    End Function

    Private Shared Function Column(table As String, col As String) As String
        Return String.Join(",", DataTables(table).DataRows.Select(Function(r) CStr(r(col))))
    End Function

    <Fact>
    Public Sub Ledger_balances_follow_edits_and_moves()
        Add("流水账", "收入", 100)
        Add("流水账", "支出", 30)
        Add("流水账", "收入", 50)
        ' A running balance: 100, 100 − 30 = 70, 70 + 50 = 120.
        Assert.Equal("100,70,120", Column("流水账", "余额"))
        DataTables("流水账").DataRows(1)("支出") = 40
        Assert.Equal("100,60,110", Column("流水账", "余额"))
        Tables("流水账").MoveRow(2, 0)
        ' Moved to the top, 50 comes first: 50, 50 + 100 = 150, 150 − 40 = 110.
        Assert.Equal("50,150,110", Column("流水账", "余额"))
    End Sub

    <Fact>
    Public Sub Deleting_a_row_while_a_cell_is_edited_leaves_the_other_rows_as_they_are()
        For Each v As Integer In {50, 120, 30, 10}
            Add("流水账", "支出", v)
        Next
        Dim w As New EvviviaHost.MainWindow()
        w.Show()
        Dim g As DataGridView = MainTable.Grid
        Dim command = Sub(text As String) Dialogs.AllControls(w).OfType(Of ToolStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text).PerformClick()
        g.CurrentCell = g("支出", 1)
        g.BeginEdit(True)
        ' Deleting while row 1's 支出 is still being edited removes only that row, the 120.
        command("删除行")
        g.CurrentCell = g("收入", 0)
        Tables("流水账").Save()
        Assert.Equal("50,30,10", Column("流水账", "支出"))
        ' The first row deleted, the row commands go on with the row shown current.
        ClickCell(g, "支出", 0)
        command("删除行")
        ' After the first row (50) goes, 30 is current; 下移 moves it below 10.
        command("下移")
        Assert.Equal("10,30", String.Join(",", Tables("流水账").Rows.Select(Function(r) CStr(r("支出")))))
        w.Close()
    End Sub

    <Fact>
    Public Sub Stock_balances_per_product()
        Add("出入库", "产品", "A", "入库", 10)
        Add("出入库", "产品", "B", "入库", 7)
        Add("出入库", "产品", "A", "入库", 5, "出库", 3)
        ' Each product keeps its own balance: A 10, B 7, then A 10 + 5 − 3 = 12.
        Assert.Equal("10,7,12", Column("出入库", "库存"))
        DataTables("出入库").DataRows(0)("入库") = 20
        Assert.Equal("20,7,22", Column("出入库", "库存"))
        Tables("出入库").MoveRow(2, 0)
        ' With A's third line moved first, A reads 5 − 3 = 2, then 2 + 20 = 22; B keeps its 7.
        Assert.Equal("2,22,7", Column("出入库", "库存"))
    End Sub

    <Fact>
    Public Sub Customers_get_ids_discount_and_form()
        Dim t As Table = Tables("客户")
        ' Ids are KH, today as yyMMdd, and a two-digit serial.
        Dim head As String = "KH" & Format(Date.Today, "yyMMdd")
        Dim r As Row = t.AddNew()
        Assert.Equal(head & "01", r("客户ID"))
        Assert.Equal(head & "02", t.AddNew()("客户ID"))
        r("客户名称") = "甲"
        r("折扣") = 0.9
        Assert.True(Type("客户", 0, "联系电话", "0755-12345678"))
        Assert.Equal("0755-12345678", r("联系电话"))
        Assert.Equal(0.9, r("折扣"))
        DoubleClickRowHeader(Shown("客户"), 0)
        Assert.True(Forms("修改客户").Opened)
    End Sub

    <Fact>
    Public Sub Customers_refuse_bad_phone_and_duplicate_name()
        Dim t As Table = Tables("客户")
        t.AddNew()("客户名称") = "甲"
        Dim r As Row = t.AddNew()
        ' "12345" is refused, an eleven-digit number is taken, and clearing the cell is refused,
        ' which leaves the number in place.
        Assert.False(Type("客户", 1, "联系电话", "12345"))
        Assert.True(Type("客户", 1, "联系电话", "13800001111"))
        Assert.False(Type("客户", 1, "联系电话", ""))
        r("客户名称") = "甲"
        Assert.Equal("13800001111", r("联系电话"))
        ' A name already in the table is emptied, and the last dialog says why.
        Assert.Equal("", r("客户名称"))
        Assert.Equal({"号码有误", "号码有误", "此客户已经存在!"}, Dialogs.Shown)
    End Sub

    <Fact>
    Public Sub Address_codes_come_from_the_province_and_county()
        Dim t As Table = Tables("通讯地址")
        Dim r As Row = t.AddNew()
        r("省") = "广东"
        Assert.True(Type("通讯地址", 0, "县市", "深圳"))
        Assert.Equal("广州|深圳", t.Cols("县市").ComboList)
        Assert.Equal("0755,518000", r("区号") & "," & r("邮编"))
        r("省") = "湖南"
        ' Switching the province clears both codes to null.
        Assert.True(r.DataRow.IsNull("区号") AndAlso r.DataRow.IsNull("邮编"))
    End Sub

    <Fact>
    Public Sub Exam_statistics_of_a_subject()
        For Each s As Integer In {95, 142, 58, 120}
            Add("学生成绩", "姓名", "学生" & s, "数学", s)
        Next
        Dim r As DataRow = Add("成绩统计", "科目", "数学")
        Dim cols As String() = {"最高分", "最低分", "平均分", "分布_60分以下", "分布_60分以上", "分布_70分以上", "分布_80分以上", "分布_90分以上",
            "分布_100分以上", "分布_110分以上", "分布_120分以上", "分布_130分以上", "优秀率", "及格率"}
        ' For 95, 142, 58, 120: average 415 / 4 = 103.75; 58 falls below 60, 95 in the 90s, 120 in
        ' the 120s and 142 in 130以上; three of four pass, giving 0.75.
        Assert.Equal("142,58,103.75,1,0,0,0,1,0,0,1,1,0.25,0.75", String.Join(",", cols.Select(Function(c) CStr(r(c)))))
    End Sub
    <Fact>
    Public Sub Start_window_switches_tables_and_closing_it_closes_the_project()
        Dim w As New EvviviaHost.MainWindow()
        w.Show()
        Assert.Contains(MainTable.Grid, Dialogs.AllControls(w))
        ' The first item of the first tool strip is the table chooser.
        CType(Dialogs.AllControls(w).OfType(Of ToolStrip)().First().Items(0), ToolStripComboBox).SelectedItem = "客户"
        Assert.Equal("客户", MainTable.Name)
        Assert.Contains(Tables("客户").Grid, Dialogs.AllControls(w))
        Forms("返回").Open()
        ' Closing the start window also closes the forms left open.
        w.Close()
        Assert.False(Forms("返回").Opened)
    End Sub

End Class

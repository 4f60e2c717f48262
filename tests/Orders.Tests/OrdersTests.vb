' The Orders application's jobs, through its project file as the start program opens it.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Each Fact drives the Orders project as a user would, through ribbon items, forms, grids and
''' dialogs. It then checks rows in memory, values stored in the database as read by SQLCompute,
''' dialog texts recorded by Dialogs.Shown, and pixels drawn by the grid.
''' </summary>
Public Class OrdersTests
    Inherits AppProject

    Public Sub New()
        MyBase.New("Orders")
    End Sub

    ''' <summary>
    ''' Null until Ribbon first needs it, then kept for the rest of the Fact; tests that never call
    ''' Ribbon run without a main window, and those that use Window directly call Ribbon first.
    ''' </summary>
    Private Window As EvviviaHost.MainWindow

    ''' <summary>A ribbon item of the main window, by its text; its tab is chosen first, as a person does.</summary>
    Private Function Ribbon(tab As String, text As String) As ToolStripItem
        ' The window is created and shown before any tab is chosen, so the ribbon's controls exist
        ' when they are searched.
        If Window Is Nothing Then
            Window = New EvviviaHost.MainWindow()
            Window.Show()
        End If
        RibbonTabs.SelectedTab = RibbonTabs(tab)
        ' Pumping messages after the tab change lets the tab's handlers run first, such as the 出入库
        ' tab making 出入库 the main table, so some callers use Ribbon only for this side effect and
        ' never click the item.
        Application.DoEvents()
        ' Flattens the items of every ToolStrip under the selected tab's view; First throws when
        ' no item's text matches exactly, so a missing button fails the Fact here rather than
        ' later.
        Return Dialogs.AllControls(RibbonTabs.View.SelectedTab).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Text = text)
    End Function

    ''' <summary>Adds an order (saved at once by 009) with detail lines (产品分类, 产品名称, 产品规格, 订单数量, 交货日期), made current.</summary>
    Private Shared Function Order(no As String, customer As String, ParamArray lines()() As Object) As Row
        ' No 订单号 is set on the lines: with the new order current, lines added to 订单明细 take its
        ' key, as Detail_lines_take_the_order_key_and_total_and_refuse_duplicates shows.
        Dim o As Row = Tables("订单管理").AddNew()
        o("订单号") = no
        o("客户名称") = customer
        ' Only this DataRow is saved here, while the lines are saved as a table after the loop.
        o.DataRow.Save()
        ' With no lines the ParamArray is empty, so the loop is skipped but the detail table is
        ' still saved.
        For Each l As Object() In lines
            Dim r As Row = Tables("订单明细").AddNew()
            ' The positions follow the summary's order; an array of fewer than five values throws
            ' IndexOutOfRangeException.
            r("产品分类") = l(0) : r("产品名称") = l(1) : r("产品规格") = l(2) : r("订单数量") = l(3) : r("交货日期") = l(4)
        Next
        Tables("订单明细").Save()
        ' The order row is returned so that a Fact can change it later, as setting 安排 does.
        Return o
    End Function

    ''' <summary>
    ''' Names in cols are matched to values by position: for example, "订单号,明细键" with {"A2", "x"}
    ''' sets two columns, a shorter value array leaves the rest unset, and a longer one throws.
    ''' </summary>
    Private Shared Sub AddRows(table As String, cols As String, ParamArray rows()() As Object)
        For Each v As Object() In rows
            Dim r As Row = Tables(table).AddNew()
            For i As Integer = 0 To v.Length - 1
                r(cols.Split(","c)(i)) = v(i)
            Next
        Next
        ' A single save runs after every row has been added.
        Tables(table).Save()
    End Sub

    Private Shared Function Saved(table As String, col As String, filter As String) As Object
        ' With an empty filter the max runs over all rows; when one row matches, as with
        ' 产品名称='A4', the result is that row's stored value, not the in-memory one.
        Return DataTables(table).SQLCompute("max([" & col & "])", filter)
    End Function

    ''' <summary>
    ''' With a cell width of 100 the probes sit at X+2 and X+48, which must be goldenrod, and at
    ''' X+52, which must not, so a bar reaching to about the middle of 入库 is expected.
    ''' </summary>
    <Fact>
    Public Sub Start_prepares_the_data_folder_opens_tables_empty_and_draws_stock_bars()
        ' Both files exist in the data folder before the project is opened again.
        Assert.True(File.Exists(Path.Combine(Folder, "D", "ct订单管理文件", "数据文件.mdb")))
        Assert.True(File.Exists(Path.Combine(Folder, "D", "ct订单管理文件", "销售单.xls")))
        Order("A1", "甲")
        Tables("订单管理").Current("入库记数") = 50
        ' Reopening leaves the table empty while the database still holds the order, so the
        ' explicit Load is needed before anything is drawn.
        HostProject.Open(Folder)
        Assert.Empty(Tables("订单管理").Rows)
        Assert.Equal(1L, DataTables("订单管理").SQLCompute("count(*)"))
        DataTables("订单管理").Load()
        Dim g As DataGridView = Shown("订单管理")
        Dim b As New Bitmap(g.Width, g.Height)
        g.DrawToBitmap(b, New Rectangle(Point.Empty, g.Size))
        Dim c As Rectangle = g.GetCellDisplayRectangle(g.Columns("入库").Index, 0, False)
        ' Pixels are read two rows below the cell's top, inside the painted area.
        Dim gold = Function(x As Integer) b.GetPixel(x, c.Y + 2).ToArgb() = Color.Goldenrod.ToArgb()
        Assert.True(gold(c.X + 2) AndAlso gold(c.X + (c.Width - 2) \ 2 - 1) AndAlso Not gold(c.X + (c.Width - 2) \ 2 + 3))
        ' Right of the bar (seen above the box), 入库 shows its check box as 出库 (not painted by 028) does.
        Assert.Equal(Drawn(g, "出库", 0).Skip(c.Width \ 2 + 2), Drawn(g, "入库", 0).Skip(c.Width \ 2 + 2))

        Forms("订单明细").Open()
        ' 显示明细 is not clicked: with the detail form opened directly, the toggle is expected to
        ' show as pressed once the wait and the message pump have let it update.
        Ribbon("订单管理", "显示明细")
        Threading.Thread.Sleep(400)
        Application.DoEvents()
        Assert.True(RibbonTabs("订单管理")("其他操作")("显示明细").Pressed)
    End Sub

    ''' <summary>
    ''' Exit as a developer closes only the login form, while exit as an ordinary user closes the
    ''' project.
    ''' </summary>
    <Fact>
    Public Sub Login_checks_the_password_keeps_the_account_and_exit_depends_on_the_user()
        AddRows("用户", "账号,所属组,密码", {"王", "销售", "pw"})
        ' The stored password differs from what was typed;
        ' Users_and_groups_lists_defaults_and_the_permission_drop_down checks its exact form.
        Assert.NotEqual("pw", Saved("用户", "密码", ""))
        Forms("登录").Open()
        Assert.True(CType(Forms("登录").Controls("密码").BaseControl, TextBox).UseSystemPasswordChar)
        Forms("登录").Controls("账号").Value = "王"
        Forms("登录").Controls("密码").Value = "bad"
        Press("登录", "登录")
        ' A wrong password keeps the form open and shows this message.
        Assert.Equal("账号或密码错误", Dialogs.Shown.Last())
        Forms("登录").Controls("密码").Value = "pw"
        Press("登录", "登录")
        Assert.False(Forms("登录").Opened)
        ' When reopened, the form fills in the account that last logged in.
        Forms("登录").Open()
        Assert.Equal("王", Forms("登录").Controls("账号").Value)
        Press("登录", "退出")
        Assert.False(Forms("登录").Opened)
        Assert.True(HostProject.IsOpen)
        User.Type = UserTypeEnum.User
        Forms("登录").Open()
        Press("登录", "退出")
        ' The developer type is restored before the assertion, so a failing assert does not leave
        ' the user type changed.
        User.Type = UserTypeEnum.Developer
        Assert.False(HostProject.IsOpen)
    End Sub

    <Fact>
    Public Sub Load_data_brings_back_an_order_saved_before_a_restart_and_its_lines()
        ' Order saves the order at once, so reopening the project can only bring it back through
        ' 加载数据.
        Order("A1", "甲", {"纸", "A4", "70g", 5, #2026-12-20#})
        HostProject.Open(Folder)
        Ribbon("Table", "加载数据").PerformClick()
        Assert.Equal("A1", Tables("订单管理").Rows(0)("订单号"))
        Assert.Equal("A4", Tables("订单明细").Rows(0)("产品名称"))
    End Sub

    <Fact>
    Public Sub Save_in_the_quick_access_bar_saves_the_lines_of_the_detail_form()
        Order("A1", "甲")
        Ribbon("订单管理", "显示明细").PerformClick()
        ' 订单数量 is left unset and takes its default of 0, so the lines total 0.
        Dim r As Row = Tables("订单明细").AddNew()
        r("产品分类") = "纸" : r("产品名称") = "A4" : r("产品规格") = "70g" : r("交货日期") = #2026-12-20#
        QAT.Items("Save").View.PerformClick()
        Assert.Equal(1L, DataTables("订单明细").SQLCompute("count(*)"))
        Assert.Equal(0L, Saved("订单管理", "入库记数", "")) ' synced, though the lines total 0
    End Sub

    ''' <summary>
    ''' Fifteen clicks near the right end of the horizontal bar scroll to the end; an undisplayed
    ''' column gives an empty rectangle whose Right is 0, which the lower bound of 1 rejects.
    ''' </summary>
    <Fact>
    Public Sub The_detail_forms_grid_scrolls_to_its_last_column()
        Forms("订单明细").Open()
        Dim g As DataGridView = Tables("订单明细").Grid
        Dim bar As HScrollBar = g.Controls.OfType(Of HScrollBar)().Single()
        For i As Integer = 1 To 15
            Click(bar, New Point(bar.Width - 5, bar.Height \ 2))
        Next
        Assert.InRange(g.GetColumnDisplayRectangle(g.Columns("备注").Index, False).Right, 1, g.ClientSize.Width)
    End Sub

    <Fact>
    Public Sub Detail_lines_take_the_order_key_and_total_and_refuse_duplicates()
        Order("A1", "甲")
        Dim r As Row = Tables("订单明细").AddNew()
        Assert.Equal("A1", r("订单号"))
        ' The expected key is ct, then 18 digits, then 3 letters or digits.
        Assert.Matches("^ct\d{18}[A-Za-z0-9]{3}$", CStr(r("明细键")))
        Assert.Equal(0.0, r("订单数量"))
        r("产品分类") = "纸" : r("产品名称") = "A4" : r("产品规格") = "70g" : r("交货日期") = #2026-12-20#
        ' Type returns True when the grid accepts the text, and the total follows: 5 × 2.5 = 12.5.
        Assert.True(Type("订单明细", 0, "订单数量", "5"))
        Assert.True(Type("订单明细", 0, "产品单价", "2.5"))
        Assert.Equal(12.5, r("总额"))
        r("已入库") = 5
        Tables("订单明细").Save()
        ' With 已入库 5 of 5 ordered, the order shows 100 and 入库 is 1; in the stock-in Fact, 87
        ' leaves 入库 at 0.
        Assert.Equal({100L, 1L}, {Saved("订单管理", "入库记数", ""), Saved("订单管理", "入库", "")})
        ' A quantity of 0 is still accepted here because no 出入库 record refers to this line.
        Assert.True(Type("订单明细", 0, "订单数量", "0"))
        Assert.Equal(0.0, r("总额"))
        Dim r2 As Row = Tables("订单明细").AddNew()
        r2("产品分类") = "纸" : r2("产品名称") = "A4" : r2("产品规格") = "70g"
        r2("交货日期") = #2026-12-20#
        ' A second line with the same product and date has its date cleared and a message shown.
        Assert.True(r2.IsNull("交货日期"))
        Assert.StartsWith("此订单明细已存在这个产品和日期", Dialogs.Shown.Last())
        ' Clearing the shown dialogs lets Single check that the loop below raised exactly one.
        Dialogs.Reset()
        ' The first quoted name is accepted and only the second is refused, so a quote in the name
        ' does not break the duplicate check.
        For i As Integer = 1 To 2 ' a name with a quote, twice
            r2 = Tables("订单明细").AddNew()
            r2("产品分类") = "纸" : r2("产品名称") = "5'A4" : r2("产品规格") = "70g"
            Type("订单明细", Tables("订单明细").Rows.Count - 1, "交货日期", "2026-12-20")
        Next
        Assert.True(r2.IsNull("交货日期"))
        Assert.StartsWith("此订单明细已存在这个产品和日期", Dialogs.Shown.Single())
        Dim g As DataGridView = Shown("订单明细")
        ' Once check boxes are shown, clicking an ordinary cell checks the row.
        Tables("订单明细").ShowCheckBox = True
        ClickCell(g, "产品名称", 0)
        Assert.True(Tables("订单明细").Rows(0).Checked)
    End Sub

    <Fact>
    Public Sub Lines_with_stock_records_or_of_an_arranged_order_stay_as_they_are()
        Dim o As Row = Order("A1", "甲", {"纸", "A4", "70g", 10, #2026-12-20#}, {"纸", "A5", "70g", 5, #2026-12-20#})
        ' The stock record refers to the first line only, by its 明细键.
        AddRows("出入库", "订单号,明细键,操作类型,操作数量", {"A1", Tables("订单明细").Rows(0)("明细键"), "入库", 3})
        Assert.False(Type("订单明细", 0, "订单数量", "20"))
        Assert.StartsWith("此订单: A1 已有 出入库 操作", Dialogs.Shown.Last())
        ' Deleting a line with records is refused: the row stays, and the reason is set as a
        ' column error on 备注.
        Tables("订单明细").Rows(0).DataRow.Delete()
        Assert.Equal(2, Tables("订单明细").Rows.Count)
        Assert.StartsWith("此明细 有 出入库 操作", Tables("订单明细").Rows(0).DataRow.BaseRow.GetColumnError("备注"))
        ' The second line has no records, so it is deleted.
        Tables("订单明细").Rows(1).DataRow.Delete()
        Assert.Single(Tables("订单明细").Rows)
        ' An arranged order refuses edits to its lines even where no record exists.
        o("安排") = True
        Assert.False(Type("订单明细", 0, "订单数量", "20"))
        Assert.StartsWith("此订单: A1 已安排", Dialogs.Shown.Last())
    End Sub

    <Fact>
    Public Sub Orders_list_partner_customers_delete_with_their_lines_and_load_theirs()
        AddRows("客户管理", "客户名称,联系电话,地址", {"甲", "123", "北京"}, {"乙", "456", "上海"})
        Dim c As DataGridView = Shown("客户管理")
        ' 合作中 starts null, and one click sets 甲 as a partner while 乙 stays unset.
        ClickCell(c, "合作中", 0) ' a check box still null
        Tables("客户管理").Save()
        Order("A1", "甲", {"纸", "B", "1", 1, #2026-12-20#}, {"纸", "A", "1", 1, #2026-12-21#})
        Order("A2", "甲", {"纸", "C", "1", 1, #2026-12-20#})
        Assert.Equal(2L, DataTables("订单管理").SQLCompute("count(*)"))
        Dim g As DataGridView = Shown("订单管理")
        g.CurrentCell = g("客户名称", 0)
        ' The customer list is built when editing starts, and only 甲 appears in it.
        g.BeginEdit(True)
        g.CancelEdit()
        Assert.Equal("甲", Tables("订单管理").Cols("客户名称").ComboList)
        ' A1's lines show A before B, although B was added first.
        Assert.Equal("A,B", String.Join(",", Tables("订单明细").Rows.Select(Function(r) r("产品名称"))))
        ' Making A2 current shows only its own line.
        g.CurrentCell = g("客户名称", 1)
        Assert.Equal("C", String.Join(",", Tables("订单明细").Rows.Select(Function(r) r("产品名称"))))
        AddRows("出入库", "订单号,明细键", {"A2", "x"})
        ' A2 has a stock record, so its delete is refused with this message.
        Tables("订单管理").Rows(1).DataRow.Delete()
        Assert.StartsWith("此订单:A2 有 出入库 操作", Dialogs.Shown.Last())
        ' Deleting A1 also removes both of its lines, leaving one order and one line in the
        ' database.
        Tables("订单管理").Rows(0).DataRow.Delete()
        Tables("订单管理").Save()
        Assert.Equal(1L, DataTables("订单管理").SQLCompute("count(*)"))
        Assert.Equal(1L, DataTables("订单明细").SQLCompute("count(*)"))
    End Sub

    <Fact>
    Public Sub Sales_slip_counts_up_and_fills_its_template()
        AddRows("客户管理", "客户名称,联系电话,地址,合作中", {"甲", "123", "北京", True})
        Order("A1", "甲", {"纸", "A4", "70g", 10, #2026-12-20#})
        Dim started As String = Nothing
        ' The shell records the file it was given and then throws the error code the system's
        ' shell throws when no program opens an .xls.
        Evvivia.Process.Shell = Sub(f)
                                    started = f
                                    Throw New System.ComponentModel.Win32Exception(2) ' as the system's shell, where nothing opens an .xls
                                End Sub
        Dim out As New StringWriter
        ' Console output is captured to check that the failed open is reported there and not in a
        ' dialog.
        Console.SetOut(out)
        ' Clicking the 销售单 cell raises its count from 0 to 1.
        ClickCell(Shown("订单管理"), "销售单", 0)
        Assert.Equal(1, Tables("订单管理").Rows(0)("销售单"))
        Assert.Contains(started, out.ToString())
        Assert.Empty(Dialogs.Shown)
        Assert.Equal(Path.Combine(Folder, "Reports", "销售单.xls"), HostProject.LocalPath(started))
        Dim sheet As XLS.Sheet = New XLS.Book(started).Sheets(0)
        ' The slip takes the order number, then the customer's phone and address, then the line's
        ' product name and quantity, each at fixed cells.
        Assert.Equal({"A1", "123", "北京", "A4", "10"}, {sheet(1, 1).Text, sheet(2, 1).Text, sheet(2, 3).Text, sheet(4, 1).Text, sheet(4, 3).Text})
    End Sub

    <Fact>
    Public Sub Stock_in_adds_a_record_per_line_and_saving_it_updates_the_lines_and_the_order()
        Order("A1", "甲", {"纸", "A4", "70g", 10, #2026-12-20#}, {"纸", "A5", "70g", 5, #2026-12-20#})
        ' 入库 opens both the picker and the detail form, and check boxes are shown on the lines.
        Ribbon("订单管理", "入库").PerformClick()
        Assert.True(Forms("订单入库选择").Opened AndAlso Forms("订单明细").Opened)
        Assert.True(Tables("订单明细").ShowCheckBox)
        Press("订单入库选择", "全选")
        Assert.True(Tables("订单明细").Rows.All(Function(r) r.Checked))
        ' Confirming hides the check boxes, moves the main table and tab to 出入库, and adds one 入库
        ' record for each checked line.
        Press("订单入库选择", "确定")
        Assert.False(Tables("订单明细").ShowCheckBox)
        Assert.Equal("出入库", MainTable.Name)
        Assert.Equal("出入库", RibbonTabs.SelectedTab.Name)
        Assert.Equal("入库,入库", String.Join(",", Tables("出入库").Rows.Select(Function(r) r("操作类型"))))
        Tables("出入库").Rows(0)("操作数量") = 12
        Tables("出入库").Rows(1)("操作数量") = 3
        ' Saving the records writes each quantity into its line's 已入库 and updates the order's
        ' counters.
        Ribbon("出入库", "保存").PerformClick()
        Assert.Equal({12.0, 3.0}, {Saved("订单明细", "已入库", "产品名称='A4'"), Saved("订单明细", "已入库", "产品名称='A5'")})
        Assert.Equal({87L, 0L}, {Saved("订单管理", "入库记数", ""), Saved("订单管理", "入库", "")})
    End Sub

    <Fact>
    Public Sub Stock_delete_removes_the_selected_records_only_and_recounts_the_line()
        Order("A1", "甲", {"纸", "A4", "70g", 10, #2026-12-20#})
        Dim key As String = Tables("订单明细").Rows(0)("明细键")
        ' Three records for one line, with quantities 3, 4 and 5.
        AddRows("出入库", "订单号,明细键,操作类型,操作数量", {"A1", key, "入库", 3}, {"A1", key, "入库", 4}, {"A1", key, "入库", 5})
        Dim delete As ToolStripItem = Ribbon("出入库", "删除")
        ' Idle lets the tab change settle before the grid is read.
        Idle()
        Dim g As DataGridView = Tables("出入库").Grid
        g.CurrentCell = g("操作数量", 0)
        ' A current cell in the first row plus a selected cell in the second makes two rows
        ' selected.
        g("操作数量", 1).Selected = True
        delete.PerformClick()
        Assert.Equal("你确定要删除吗?", Dialogs.Shown.Last())
        Assert.Equal(5.0, Tables("出入库").Rows.Single()("操作数量"))
        Assert.Equal(1L, DataTables("出入库").SQLCompute("count(*)"))
        ' After the first two records are deleted, 已入库 is counted again from what remains: 5.
        Assert.Equal(5.0, Saved("订单明细", "已入库", ""))
    End Sub

    <Fact>
    Public Sub A_line_clicked_in_its_form_is_the_one_deleted_and_the_form_and_main_window_both_show_the_lines()
        Order("A1", "甲", {"纸", "A4", "70g", 1, #2026-12-20#}, {"纸", "A5", "70g", 1, #2026-12-20#})
        ' The record's 明细键 matches no line, so neither line is held back by stock records.
        AddRows("出入库", "订单号,明细键", {"A1", "x"})
        Ribbon("出入库", "保存") ' its tab chosen, the main window shows 出入库
        Idle()
        Forms("订单明细").Open()
        ClickCell(Tables("订单明细").Grid, "产品名称", 0)
        ClickCell(Tables("出入库").Grid, "订单号", 0)
        ' The detail form's grid is clicked last, so 删除行 acts on its second line and not on the
        ' 出入库 row.
        ClickCell(Tables("订单明细").Grid, "产品名称", 1)
        Dim bar As ToolStrip = Dialogs.AllControls(Window).OfType(Of ToolStrip)().First()
        bar.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "删除行").PerformClick()
        Assert.Equal({1, 1}, {Tables("出入库").Rows.Count, Tables("订单明细").Rows.Count})
        ' Choosing 订单明细 in the bar's combo shows the lines in the main window while the form still
        ' shows them.
        bar.Items.OfType(Of ToolStripComboBox)().First().SelectedItem = "订单明细"
        Assert.True(ShowsTable(Window, "订单明细") AndAlso ShowsTable(Forms("订单明细").BaseForm, "订单明细"))
    End Sub

    <Fact>
    Public Sub Users_and_groups_lists_defaults_and_the_permission_drop_down()
        AddRows("用户组", "用户组,表名,列名", {"销售", "订单管理", "订单号"})
        ' A new permission row defaults to not editable.
        Assert.True(Tables("用户组").Rows(0)("不可编辑"))
        Dim u As Row = Tables("用户").AddNew()
        Assert.True(u("启用"))
        u("密码") = "pw"
        ' The stored password is the MD5 of the MD5 of the typed text with a suffix, plus a second
        ' suffix.
        Assert.Equal(MD5Encrypt(MD5Encrypt("pwct-管理系统") & "~@54)FP[]"), u("密码"))
        Dim g As DataGridView = Shown("用户")
        g.CurrentCell = g("所属组", 0)
        g.BeginEdit(True)
        g.CancelEdit()
        ' The group list holds the groups from 用户组 followed by 管理员.
        Assert.Equal("销售|管理员", Tables("用户").Cols("所属组").ComboList)

        Tables("用户组").AddNew()
        ClickCell(Shown("用户组"), "表名", 1)
        ' A row with no group refuses to open the permission picker.
        Assert.Equal("请先 填写或选择 用户组", Dialogs.Shown.Last())
        Assert.False(Forms("权限选择").Opened)
        Tables("用户组").Rows(1)("用户组") = "销售"
        ClickCell(Shown("用户组"), "表名", 1)
        Dim tree As WinForm.TreeView = Forms("权限选择").Controls("TreeView1")
        ' A column the group already holds is left out of the tree.
        Assert.DoesNotContain(tree.AllNodes, Function(n) n.FullName = "订单管理\订单号")
        Assert.Contains(tree.AllNodes, Function(n) n.FullName = "订单管理\客户名称")
        tree.AllNodes.First(Function(n) n.FullName = "订单管理\客户名称").Checked = True
        Press("权限选择", "确定")
        Assert.False(Forms("权限选择").Opened)
        ' Confirming adds one 用户组 row for each checked column.
        Assert.Equal(1L, DataTables("用户组").SQLCompute("count(*)", "表名='订单管理' and 列名='客户名称'"))
    End Sub

    <Fact>
    Public Sub Ribbon_tabs_switch_the_main_table_and_combos_list_column_values()
        AddRows("客户管理", "客户名称,合作中", {"甲", True}, {"乙", True})
        ' The load filter limits loading to 甲, yet the tab change below shows both customers.
        DataTables("客户管理").LoadFilter = "客户名称='甲'"
        DataTables("客户管理").Load()
        Ribbon("订单管理", "关于")
        RibbonTabs.SelectedTab = RibbonTabs("客户管理")
        Assert.Equal("客户管理", MainTable.Name)
        Idle()
        Assert.True(Window.Contains(Tables("客户管理").Grid))
        Assert.Equal(2, Tables("客户管理").Rows.Count)
        Assert.True(Tables("客户管理").ListMode)
        ' The 其他操作 group is visible on the 订单管理 tab only.
        Assert.False(RibbonTabs("客户管理")("其他操作").Visible)
        Assert.True(RibbonTabs("订单管理")("其他操作").Visible)
        ' The menu is taken before any order exists; its items are read when it drops down, so
        ' both customers appear.
        Dim combo As ToolStripMenuItem = Ribbon("订单管理", "客户名称")
        Order("A1", "甲")
        Order("A2", "乙")
        combo.ShowDropDown()
        Assert.Equal("甲,乙", String.Join(",", combo.DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text)))
        ' 显示明细 opens the detail form and then closes it again.
        Ribbon("订单管理", "显示明细").PerformClick()
        Assert.True(Forms("订单明细").Opened)
        Ribbon("订单管理", "显示明细").PerformClick()
        Assert.False(Forms("订单明细").Opened)
        Ribbon("订单管理", "关于").PerformClick()
        Assert.StartsWith("可以增加功能和模版", Dialogs.Shown.Last())
    End Sub

    <Fact>
    Public Sub Customers_are_checked_and_each_heads_a_price_column_of_the_products()
        AddRows("产品信息表", "产品分类,产品名称,产品规格", {"纸", "A4", "70g"})
        Ribbon("订单管理", "关于")
        RibbonTabs.SelectedTab = RibbonTabs("客户管理")
        Dim c As Row = Tables("客户管理").AddNew()
        ' Each bad name is refused with its own message, in this order.
        For Each bad As String In {"产品名称", "1号", "甲-乙"}
            c("客户名称") = bad
        Next
        Assert.Equal({"禁止使用程序自带 名称: 产品名称", "客户名称不能以 数字开头,请用 中文或者 字母开头", "客户名称只能包含,中文,字母,数字"}, Dialogs.Shown)
        ' Spaces are trimmed from the name.
        c("客户名称") = " 甲 "
        Assert.Equal("甲", c("客户名称"))
        ' The row strip's 保存: saving a customer reloads 产品信息表 (034).
        Window.Controls.OfType(Of ToolStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "保存").PerformClick()
        Assert.Equal(1L, DataTables("客户管理").SQLCompute("count(*)"))
        ' A name already stored is refused.
        Tables("客户管理").AddNew()("客户名称") = "甲"
        Assert.Equal("数据库已存在客户   甲", Dialogs.Shown.Last())
        Tables("客户管理").Rows(1).DataRow.Delete()
        ' Each customer gives 产品信息表 a price column, 0 by default, whose header carries the 客户名称_
        ' prefix.
        Assert.Equal(0, Tables("产品信息表").Rows(0)("甲"))
        Assert.Equal("客户名称_甲", Tables("产品信息表").Grid.Columns("甲").HeaderText)
        Tables("产品信息表").Rows(0)("甲") = 7
        Tables("产品信息表").Save()
        Order("A1", "甲")
        Ribbon("订单管理", "添加产品").PerformClick()
        CType(Forms("产品选择").Controls("TreeView1"), WinForm.TreeView).AllNodes(0).Checked = True
        Press("产品选择", "确定")
        ' Adding a product to the order takes its price from its customer's column.
        Assert.Equal(7.0, Tables("订单明细").Rows(0)("产品单价"))
        ' Emptying the name is refused and the old name restored.
        Type("客户管理", 0, "客户名称", "")
        Assert.Equal({"不要直接清空客户名称,请删除或者直接改名", "甲"}, {Dialogs.Shown.Last(), Tables("客户管理").Rows(0)("客户名称")})
        Type("客户管理", 0, "客户名称", "乙") ' renamed and saved: its prices go with it
        Tables("客户管理").Save()
        ' Renaming moves the price column to the new name, keeping 7, and deleting the customer
        ' removes it.
        Assert.False(DataTables("产品信息表").DataCols.Contains("甲"))
        Assert.Equal(7L, Saved("产品信息表", "乙", ""))
        Tables("客户管理").Rows(0).DataRow.Delete()
        Assert.False(DataTables("产品信息表").DataCols.Contains("乙"))
    End Sub

    <Fact>
    Public Sub Product_picker_offers_products_not_on_the_order_and_adds_the_checked()
        AddRows("产品信息表", "产品分类,产品名称,产品规格", {"纸", "A4", "70g"}, {"纸", "A4", "80g"}, {"纸", "A5", "70g"})
        Order("A1", "甲", {"纸", "A5", "70g", 1, #2026-12-20#})
        Ribbon("订单管理", "添加产品").PerformClick()
        Dim tree As WinForm.TreeView = Forms("产品选择").Controls("TreeView1")
        ' A5/70g is already on the order, so only its branch is left out of the tree.
        Assert.Equal("纸,纸\A4,纸\A4\70g,纸\A4\80g", String.Join(",", tree.AllNodes.Select(Function(n) n.FullName)))
        ' Checking a parent checks both of its products, so the label counts 2.
        tree.AllNodes.First(Function(n) n.FullName = "纸\A4").Checked = True
        Assert.Equal("当前选中: 2 个", Forms("产品选择").Controls("Label1").Text)
        Press("产品选择", "确定")
        ' New lines get quantity 0 and are listed in order with the existing line.
        Assert.Equal("A4/70g/0,A4/80g/0,A5/70g/1", String.Join(",", Tables("订单明细").Rows.Select(Function(r) r("产品名称") & "/" & r("产品规格") & "/" & r("订单数量"))))
        Assert.Equal(3L, DataTables("订单明细").SQLCompute("count(*)"))
        ' The products just added leave the tree.
        Assert.Empty(tree.AllNodes.Where(Function(n) n.Level = 2))
    End Sub

    <Fact>
    Public Sub Return_and_Tab_in_the_sorted_lines_land_each_edit_in_its_row_and_a_second_line_of_a_product_and_date_is_refused()
        Order("A0", "甲")
        Order("A1", "甲", {"书", "A4", "70g", 1, #2026-12-20#}, {"五金", "锤", "1kg", 1, #2026-12-20#})
        Forms("订单明细").Open()
        Dim t As Table = Tables("订单明细"), g As DataGridView = t.Grid
        ' PreProcessMessage is sent a key down (0x100) for the given key while the cell is still
        ' being edited, so the grid commits the text as it would on a real key press.
        Dim edit As Action(Of String, Integer, String, Keys) = Sub(col, row, text, key)
                                                                   g.CurrentCell = g(col, row)
                                                                   g.BeginEdit(True)
                                                                   g.EditingControl.Text = text
                                                                   g.EditingControl.PreProcessMessage(Message.Create(g.EditingControl.Handle, &H100, CType(key, IntPtr), IntPtr.Zero)) ' key down
                                                               End Sub
        Dim r As Row = t.AddNew()
        For Each cell As String() In From c In {"产品分类=五金", "产品名称=锤", "产品规格=1kg", "交货日期=2026-12-20"} Select c.Split("="c)
            ' The row index is looked up again before each cell, matched by its BaseRow, because
            ' the sorted grid may move the row after each commit.
            edit(cell(0), t.Rows.FindIndex(Function(x) x.DataRow.BaseRow Is r.DataRow.BaseRow), cell(1), Keys.Enter)
        Next
        ' Rows are kept sorted, and the new row already matches an existing product.
        Assert.Equal("书/A4,五金/锤,五金/锤", String.Join(",", t.Rows.Select(Function(x) x("产品分类") & "/" & x("产品名称"))))
        Assert.True(r.IsNull("交货日期"))
        Assert.StartsWith("此订单明细已存在这个产品和日期", Dialogs.Shown.Last())
        ' Tab: the row goes to its place, and the current cell with it.
        edit("产品分类", 0, "纸", Keys.Tab)
        ' After Tab the edited row moves to its place in the sort, and the current cell moves with
        ' it to row 2.
        Assert.Equal("五金/锤,五金/锤,纸/A4", String.Join(",", t.Rows.Select(Function(x) x("产品分类") & "/" & x("产品名称"))))
        Assert.Equal(2, g.CurrentCell.RowIndex)
    End Sub
End Class

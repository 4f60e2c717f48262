' The Printing application's forms and ribbon: 004 and 027.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

Public Class PrintingFormsTests
    Inherits PrintingProject

    ''' <summary>
    ''' Collects console output, where the update command shows up as text.
    ''' </summary>
    Private ReadOnly Out As New StringWriter

    Public Sub New()
        ' Set in the constructor so that every test's output goes into this instance's writer.
        Console.SetOut(Out)
    End Sub

    ''' <summary>Clicks a link of the main menu's topic bar, with the mouse messages the display sends.</summary>
    Private Shared Sub Link(text As String)
        ' Opens the main menu first, so the link can be found even when no form is open.
        If Not Forms("主菜单").Opened Then Forms("主菜单").Open()
        Dim l As LinkLabel = Dialogs.AllControls(Forms("主菜单").BaseForm).OfType(Of LinkLabel)().First(Function(x) x.Text = text)
        ' Clicks 3 pixels in from the left edge, half way down. For a label 20 pixels high, that
        ' is the point (3, 10).
        Click(l, New Drawing.Point(3, l.Height \ 2))
    End Sub

    <Fact>
    Public Sub Main_menu_links_open_their_forms_pages_fold_and_exit_saves_all()
        ' Each pair holds a link's text and the form it must open. The link text is passed as the
        ' assert message, so a failure names the link.
        For Each pair As String() In {({"纸张/物料管理", "纸张管理"}), ({"管理客户", "客户管理"}), ({"订单明细管理", "订单明细"}), ({"新增采购订单", "产品采购"})}
            Link(pair(0))
            Assert.True(Forms(pair(1)).Opened, pair(0))
        Next
        Link("系统更新")
        ' The update link only writes its command to the console, so the test looks for that text
        ' in the captured output.
        Assert.Contains("Syscmd.Project.Update", Out.ToString())
        ' A page chosen folds the others.
        Dim bar As WinForm.TopicBar = Forms("主菜单").Controls("TopicBar1")
        Dim header As Button = Dialogs.AllControls(bar.BaseControl).OfType(Of Button)().First(Function(b) b.Text = "订单")
        header.PerformClick()
        ' After two clicks, 订单 is still the only page left open, so choosing the open page a
        ' second time does not fold it.
        header.PerformClick()
        Assert.Equal({"订单"}, bar.Pages.Where(Function(p) Not p.Collapsed).Select(Function(p) p.Name))
        ' A form's open and close buttons.
        Link("订单管理")
        Press("订单管理", "新增订单")
        Assert.True(Forms("新增订单").Opened)
        Press("订单管理", "关闭")
        Assert.False(Forms("订单管理").Opened)
        ' Exit asks, then saves all tables and closes the project.
        Add("客户表", "客户名称", "星辰广告")
        Dialogs.Answer("No")
        Press("主菜单", "退出系统")
        ' Answering No leaves the main menu open and saves nothing.
        Assert.True(Forms("主菜单").Opened)
        Dialogs.Answer("Yes")
        Press("主菜单", "退出系统")
        ' Both presses ask the same question, and no other dialog is shown.
        Assert.Equal({"确定要退出系统 ?", "确定要退出系统 ?"}, Dialogs.Shown)
        HostProject.Open(Folder)
        Assert.Equal("星辰广告", DataTables("客户表").Find("")("客户名称"))
    End Sub

    <Fact>
    Public Sub Registration_opens_at_each_start_with_the_starts_left_and_refuses_a_wrong_code()
        Dim f As WinForm.Form = Forms("注册")
        Assert.True(f.Opened)
        ' TextBox1 shows the disk id, and a first start has 99 starts left.
        Assert.Equal({HardDiskId, "剩余试用次数:99"}, {f.Controls("TextBox1").Text, f.Controls("注册提示").Text})
        f.Controls("TextBox2").Text = "1234"
        Press("注册", "注册")
        Assert.Equal("注册码错误,请重新输入", Dialogs.Shown.Last())
        ' A wrong code leaves the registration form open.
        Assert.True(f.Opened)
        ' Inside the trial, closing the form goes on with the program.
        Press("注册", "关闭")
        Assert.False(f.Opened)
        HostProject.Open(Folder)
        ' Reopening the project uses up one more start, so 99 becomes 98.
        Assert.Equal("剩余试用次数:98", Forms("注册").Controls("注册提示").Text)
        Press("注册", "关闭")
        Link("系统注册")
        Assert.True(Forms("注册").Opened)
    End Sub

    <Fact>
    Public Sub Closing_registration_past_the_trial_ends_the_program()
        ' A saved count of 100 starts means the next start is past the trial.
        ProjectConfig.SaveConfigValue("Count", 100)
        HostProject.Open(Folder)
        Assert.Equal("当前试用已经结束,请输入注册码激活!", Forms("注册").Controls("注册提示").Text)
        Press("注册", "关闭")
        ' Closing the form at this point closes the project instead of going on.
        Assert.False(HostProject.IsOpen)
    End Sub

    <Fact>
    Public Sub Ribbon_opens_forms_updates_shows_registration_and_sets_saved_order_states()
        Dim w As New EvviviaHost.MainWindow()
        w.Show()
        ' Finds a ribbon button by its text among the strips of the selected tab.
        Dim ribbon = Function(text As String) Dialogs.AllControls(RibbonTabs.View.SelectedTab).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Text = text)
        RibbonTabs.SelectedTab = RibbonTabs("印刷管理")
        ' Lets the tab switch finish and lay out its strips before the buttons are searched.
        Application.DoEvents()
        ribbon("订单管理").PerformClick()
        Assert.True(Forms("订单管理").Opened)
        ribbon("在线更新").PerformClick()
        Assert.Contains("Syscmd.Project.Update", Out.ToString())
        ribbon("系统注册").PerformClick()
        Assert.True(Forms("注册").Opened)

        Tables("订单表").AddNew()
        Dim g As DataGridView = Shown("订单表")
        RightClickCell(g, "客户名称", 0)
        ' The 已审核 item is expected to write the state straight to the database, as the query below
        ' shows, with no Save call in between.
        ContextMenus("右键").View.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "已审核").PerformClick()
        Dim cmd As New SQLCommand With {.CommandText = "SELECT 订单状态 FROM {订单表}"}
        Assert.Equal("已审核", cmd.ExecuteScalar())
        w.Close()
    End Sub
    <Fact>
    Public Sub Users_are_listed_added_with_md5_passwords_and_deleted_but_not_the_administrator()
        Add("数据字典", "部门", "印刷部")
        Add("数据字典", "部门", "财务部")
        Link("用户管理")
        Dim list As WinForm.ListBox = Forms("用户管理").Controls("ListBox1")
        Assert.Equal({"管理员"}, list.Items.Cast(Of String)())
        Press("用户管理", "增加用户")
        Dim f As WinForm.Form = Forms("增加用户")
        ' The underlying WinForms combo box, so that its drop-down state can be read and set.
        Dim group As System.Windows.Forms.ComboBox = f.Controls("UserGroup").BaseControl
        group.Focus()
        Dim wndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' WndProc is protected, so it is called through reflection with a WM_KEYDOWN message
        ' (0x100) for the down arrow, as the keyboard would send it.
        wndProc.Invoke(group, {Message.Create(group.Handle, &H100, CType(Keys.Down, IntPtr), IntPtr.Zero)}) ' the down arrow opens the list
        ' The groups offered are the 部门 entries of 数据字典, in the order they were added.
        Assert.Equal({True, "印刷部|财务部"}, {CObj(group.DroppedDown), f.Controls("UserGroup").ComboList})
        group.DroppedDown = False
        f.Controls("UserName").Text = "张三"
        Press("增加用户", "确定")
        ' A name alone is refused, because the group is still empty.
        Assert.Equal("请输入用户名和用户分组!", Dialogs.Shown.Last())
        group.Text = "印刷部"
        f.Controls("PassWord").Text = "abc"
        Press("增加用户", "确定")
        Assert.Equal("添加用户成功!", Dialogs.Shown.Last())
        Dim cmd As New SQLCommand With {.CommandText = "SELECT [Group] || '/' || Password FROM {Users} WHERE Name = '张三'"}
        ' The password is stored as its MD5Encrypt hash, not as plain text.
        Assert.Equal("印刷部/" & MD5Encrypt("abc"), cmd.ExecuteScalar())
        Assert.Equal({"管理员", "张三"}, list.Items.Cast(Of String)())
        Press("用户管理", "增加用户")
        f.Controls("UserName").Text = "张三"
        f.Controls("UserGroup").Text = "财务部"
        Press("增加用户", "确定")
        ' A second 张三 is refused, even with a different group.
        Assert.Equal("增加用户失败,已经能存在同名用户!", Dialogs.Shown.Last())
        f.Close()

        list.SelectedIndex = 0
        Press("用户管理", "删除用户")
        ' Index 0 is 管理员, which cannot be deleted.
        Assert.Equal("系统默认管理员不可删除!", Dialogs.Shown.Last())
        list.SelectedIndex = 1
        Dialogs.Answer("Yes")
        Press("用户管理", "删除用户")
        Assert.Equal({"管理员"}, list.Items.Cast(Of String)())
        cmd.CommandText = "SELECT count(*) FROM {Users}"
        ' count(*) comes back as a Long, so it is compared with 1L.
        Assert.Equal(1L, cmd.ExecuteScalar())
    End Sub
    <Fact>
    Public Sub A_user_chosen_in_the_list_is_edited_and_a_chosen_users_password_changed()
        Add("数据字典", "部门", "印刷部")
        Link("用户管理")
        Press("用户管理", "增加用户")
        Forms("增加用户").Controls("UserName").Text = "张三"
        Forms("增加用户").Controls("UserGroup").Text = "印刷部"
        Press("增加用户", "确定")
        Dim list As WinForm.ListBox = Forms("用户管理").Controls("ListBox1")
        list.SelectedIndex = 1
        Press("用户管理", "更改用户")
        Dim f As WinForm.Form = Forms("更改用户")
        ' The edit form's title carries the chosen user's name.
        Assert.Equal("更改用户-张三", f.Text)
        f.Controls("UserName").Text = "李四"
        f.Controls("UserGroup").Text = "印刷部"
        Press("更改用户", "确定")
        Assert.Equal("更改用户成功!", Dialogs.Shown.Last())
        Assert.Equal({"管理员", "李四"}, list.Items.Cast(Of String)())
        ' The password form changes the user chosen in its list.
        Link("修改密码")
        f = Forms("修改密码")
        ' The user is chosen in the form's own name list, by index 1, and not in the 用户管理 list.
        CType(f.Controls("UserName").BaseControl, System.Windows.Forms.ComboBox).SelectedIndex = 1
        f.Controls("UserGroup").Text = "印刷部"
        f.Controls("UserRoles").Text = "录入"
        f.Controls("PassWord").Text = "xyz"
        Press("修改密码", "确定")
        Assert.Equal("密码更改成功!", Dialogs.Shown.Last())
        Dim cmd As New SQLCommand With {.CommandText = "SELECT Roles || '/' || Password FROM {Users} WHERE Name = '李四'"}
        ' Roles and the hashed password are both written for the chosen user.
        Assert.Equal("录入/" & MD5Encrypt("xyz"), cmd.ExecuteScalar())
    End Sub
    <Fact>
    Public Sub Permissions_add_groups_make_column_rows_refuse_duplicate_names_save_and_delete()
        Forms("用户授权").Open() ' as the 窗口 menu opens it
        Dim f As WinForm.Form = Forms("用户授权")
        Dim strip As ToolStrip = f.Controls("ToolStrip1").BaseControl
        Dim tree As TreeView = f.Controls("TreeView1").BaseControl
        For Each g As String In {"印刷部", "财务部"}
            ' The handler is set before the click so that it answers the input dialog the click
            ' opens: it types the group name and presses 确定.
            Dialogs.Answer(Sub(d As Form)
                               Dialogs.AllControls(d).OfType(Of TextBox)().First().Text = g
                               Dialogs.AllControls(d).OfType(Of Button)().First(Function(b) b.Text = "确定").PerformClick()
                           End Sub)
            strip.Items("增加用户组").PerformClick()
        Next
        Assert.Equal({"印刷部", "财务部"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name))
        ' Choosing a table under the first group creates one permission row for each of the
        ' table's columns.
        tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "客户表")
        ' Reads each permission row as group/table/lm/column.
        Dim rows As Func(Of List(Of String)) = Function() DataTables("授权表").Select("").Select(Function(r) CStr(r("用户组") & "/" & r("表名") & "/" & r("lm") & "/" & r("列名"))).ToList()
        ' Rows ending in "//" have empty lm and column values and are left out. What remains is
        ' one row for each column of 客户表, in the table's column order.
        Assert.Equal({"客户名称", "客户类型", "联系人", "联系电话", "手机", "客户地址", "客户ID", "QQ", "微信", "电子邮箱", "折扣"}.Select(Function(c) "印刷部/客户表/" & c & "/" & c), rows().Where(Function(r) Not r.EndsWith("//")).ToList())
        strip.Items("保存设置").PerformClick()
        ' A group renamed to another group's name keeps its name.
        tree.Nodes(1).BeginEdit()
        Dim edit As Control = Dialogs.AllControls(tree).OfType(Of TextBox)().First()
        edit.Text = "印刷部"
        ' EndEdit(False) commits the edit, so the rename check runs.
        tree.Nodes(1).EndEdit(False)
        Assert.Equal("已有这个用户组 印刷部", Dialogs.Shown.Last())
        ' The duplicate name is refused, and the node keeps its text.
        Assert.Equal("财务部", tree.Nodes(1).Text)
        ' The group deleted leaves no rows.
        tree.SelectedNode = tree.Nodes(0)
        strip.Items("删除用户组").PerformClick()
        Dim cmd As New SQLCommand With {.CommandText = "SELECT count(*) FROM {授权表}"}
        Assert.Equal({"财务部"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name))
        ' After the delete, the saved permission table holds no rows.
        Assert.Equal(0L, cmd.ExecuteScalar())
    End Sub
    <Fact>
    Public Sub Order_entry_adds_checks_saves_and_deletes_lines_and_keeps_checked_orders()
        Link("新增订单")
        Press("新增订单", "添加明细")
        ' Lines cannot be added before there is an order.
        Assert.Equal("您还没有新增订单!", Dialogs.Shown.Last())
        Press("新增订单", "新增")
        Press("新增订单", "新增")
        ' A second 新增 does not add another order while the first is still being filled in.
        Assert.Equal("已经新增订单,请填入客户相关信息!", Dialogs.Shown.Last())
        Dim o As Row = Tables("订单表").Current
        Press("新增订单", "添加明细")
        ' The customer name must be filled in before lines can be added.
        Assert.Equal("客户名称不能为空!", Dialogs.Shown.Last())
        Dim fill As String()() = {({"客户名称", "星辰广告"}), ({"联系人", "李明"}), ({"手机", "13800138000"}), ({"提货方式", "自提"})}
        For Each c As String() In fill
            o(c(0)) = c(1)
        Next
        Press("新增订单", "添加明细")
        Dim l As Row = Tables("订单表.订单明细表").Current
        ' The new line takes the current order's number.
        Assert.Equal(o("订单编号"), l("订单编号"))
        Press("新增订单", "直接保存")
        Forms("新增订单").Close()

        ' The order list: search, save with checks, delete a line, keep a checked order.
        Link("订单管理")
        Press("订单管理", "查询")
        Assert.Equal(1, Tables("订单表").Rows.Count)
        Press("订单管理", "保存")
        ' Saving checks the order's own fields first and the lines' fields after them.
        Assert.Equal("客户地址不能为空!", Dialogs.Shown.Last())
        o("客户地址") = "深圳南山"
        o("结算方式") = "月结"
        Press("订单管理", "保存")
        Assert.Equal("供货商家不能为空!", Dialogs.Shown.Last())
        l("供货商家") = "华艺纸业"
        l("成本") = 100
        Press("订单管理", "保存")
        Assert.Equal("保存成功!", Dialogs.Shown.Last())
        ' Counts the saved rows of a table in the database.
        Dim count = Function(t As String) New SQLCommand With {.CommandText = "SELECT count(*) FROM {" & t & "}"}.ExecuteScalar()
        Assert.Equal({1L, 1L}, {count("订单表"), count("订单明细表")})
        Dialogs.Answer("Yes")
        Press("订单管理", "删除明细")
        ' Deleting a line, once confirmed, removes it from the database at once.
        Assert.Equal(0L, count("订单明细表"))
        o("订单状态") = "已审核"
        Press("订单管理", "删除订单")
        ' A checked order is refused with its number in the message, and it stays in the database.
        Assert.Equal("订单编号 " & o("订单编号") & " 已审核 , 不能删除!", Dialogs.Shown.Last())
        Assert.Equal(1L, count("订单表"))

        ' A line saved in 新增订单 and deleted there is gone from the database too.
        Link("新增订单")
        Press("新增订单", "新增")
        For Each c As String() In fill
            Tables("订单表").Current(c(0)) = c(1)
        Next
        Press("新增订单", "添加明细")
        Press("新增订单", "直接保存")
        Assert.Equal(1L, count("订单明细表"))
        Dialogs.Answer("Yes")
        Press("新增订单", "删除明细")
        Assert.Equal(0L, count("订单明细表"))
    End Sub
    <Fact>
    Public Sub Printing_an_order_fills_the_template_and_previews_it()
        Dim o As Row = Add("订单表", "客户名称", "星辰广告")
        Add("订单表.订单明细表", "纸张名称", "157g铜版纸")
        DataTables("订单表").Save()
        DataTables("订单明细表").Save()
        Link("订单管理")
        Press("订单管理", "查询")
        Dim shown As New List(Of String)
        ' The handler reads the first four cells of each row of the preview grid and closes the
        ' preview so that the test can go on.
        Dialogs.Answer(Sub(d As Form)
                           For Each r As DataGridViewRow In Dialogs.AllControls(d).OfType(Of DataGridView)().First().Rows
                               shown.Add(String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value).Take(4)))
                           Next
                           d.Close()
                       End Sub)
        Press("订单管理", "打印")
        Assert.Equal("打印预览 - 订单.xls - 订单", Dialogs.Shown.Last())
        ' The filled copy of the template is written under the project's Reports folder.
        Assert.True(File.Exists(Path.Combine(Folder, "Reports", "订单.xls")))
        ' The second row of the preview pairs labels with the order's values.
        Assert.Equal("订单编号|" & o("订单编号") & "|客户名称|星辰广告", shown(1))
        ' The sixth row is expected to carry the line's paper after an empty first cell.
        Assert.StartsWith("|157g铜版纸|", shown(5))
    End Sub
    <Fact>
    Public Sub Customers_are_added_with_checks_and_unsaved_rows_dropped_on_close()
        Link("添加客户")
        Press("添加客户", "保存")
        Assert.Equal("客户名称不能为空!", Dialogs.Shown.Last())
        Dim r As Row = Tables("客户表").Current
        r("客户名称") = "星辰广告"
        r("客户类型") = "公司"
        Press("添加客户", "保存")
        ' After the name, the contact is checked next.
        Assert.Equal("联系人不能为空!", Dialogs.Shown.Last())
        r("联系人") = "李明"
        Press("添加客户", "保存")
        Assert.Equal("保存成功!", Dialogs.Shown.Last())
        Press("添加客户", "新增")
        Tables("客户表").Current("客户名称") = "华艺纸业"
        Dialogs.Answer("Yes")
        Press("添加客户", "新增")
        ' Adding a new row while the current one has unsaved changes asks whether to save them;
        ' here the answer is Yes.
        Assert.Equal("客户信息已被修改!,是否保存?", Dialogs.Shown.Last())
        Press("添加客户", "新增")
        ' A further 新增 is refused while the new row is still empty.
        Assert.Equal("已经新增一行,请填入客户信息!", Dialogs.Shown.Last())
        Forms("添加客户").Close() ' the unsaved row is dropped
        ' Closing the form drops the unsaved empty row, so only the two saved customers remain.
        Assert.Equal(2, Tables("客户表").Rows.Count)

        Dim cmd As New SQLCommand With {.CommandText = "SELECT group_concat(客户名称) FROM {客户表}"}
        Assert.Equal("星辰广告,华艺纸业", cmd.ExecuteScalar())
    End Sub
    <Fact>
    Public Sub Purchases_need_a_supplier_for_lines_which_are_saved_and_deleted()
        Link("新增采购订单")
        Press("产品采购", "新增")
        Press("产品采购", "添加明细")
        ' Lines need the header's supplier first.
        Assert.Equal("供货商家不能为空!", Dialogs.Shown.Last())
        Tables("产品采购表").Current("供货商家") = "华艺纸业"
        Press("产品采购", "添加明细")
        Tables("产品采购表.产品采购明细表").Current("纸张名称") = "157g铜版纸"
        ' 保存明细 writes the line to the database.
        Press("产品采购", "保存明细")
        Dim count As New SQLCommand With {.CommandText = "SELECT count(*) FROM {产品采购明细表}"}
        Assert.Equal(1L, count.ExecuteScalar())
        ' A line deleted is deleted in the database too.
        Dialogs.Answer("Yes")
        Press("产品采购", "删除明细")
        Assert.Equal(0L, count.ExecuteScalar())
    End Sub
End Class

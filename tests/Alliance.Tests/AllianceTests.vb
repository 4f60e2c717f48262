' The Alliance application's jobs, through its project file as the start program opens it.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Drives the Alliance application's forms the way a person would, then checks what they leave in
''' the grid, the exported sheets and the "sqldb" database. Each test reaches forms by name through
''' Forms, sets controls with Fill and clicks buttons with Press. Results are read back through
''' Query or through the rows of Tables. Tree, Paths and Node turn a form's TreeView1 into a sorted
''' string or a node, so user and group trees can be compared and selected. AddUser and Report seed
''' users and daily-report rows along the same form and table paths that the tests then examine.
''' </summary>
Public Class AllianceTests
    Inherits AppProject

    ''' <summary>
    ''' Each test instance is built for the project named "Alliance".
    ''' </summary>
    Public Sub New()
        MyBase.New("Alliance")
    End Sub

    ''' <summary>
    ''' Reaches through the wrapped control to the WinForms TreeView, so tests can set SelectedNode
    ''' and read Checked directly. The CType throws InvalidCastException if TreeView1 wraps any
    ''' other control type.
    ''' </summary>
    Private Shared Function Tree(form As String) As System.Windows.Forms.TreeView
        Return CType(Forms(form).Controls("TreeView1").BaseControl, System.Windows.Forms.TreeView)
    End Function

    ''' <summary>The tree's nodes as "parent/child" paths, sorted.</summary>
    Private Shared Function Paths(form As String) As String
        ' Only second-level nodes appear, each as "group/child", so a group with no children adds
        ' nothing. The ordinal sort makes the result independent of tree order. For example, admin
        ' under 管理员 and bob under 门店 give "管理员/admin,门店/bob", because 管 sorts before 门 by code
        ' point.
        Return String.Join(",", Tree(form).Nodes.Cast(Of TreeNode)().SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)().Select(Function(n) g.Text & "/" & n.Text)).OrderBy(Function(x) x, StringComparer.Ordinal))
    End Function

    Private Shared Function Node(form As String, path As String) As TreeNode
        ' The path splits on "/": one part selects a top-level node, two parts select its child.
        ' Both lookups use the collection's key indexer, which matches node Name and returns
        ' Nothing when no node matches.
        Dim parts As String() = path.Split("/"c)
        Dim n As TreeNode = Tree(form).Nodes(parts(0))
        Return If(parts.Length > 1, n.Nodes(parts(1)), n)
    End Function

    Private Shared Sub Fill(form As String, ParamArray pairs As String())
        ' The arguments alternate control name and value. An odd count leaves the last name
        ' without a value, and pairs(i + 1) then throws IndexOutOfRangeException.
        For i As Integer = 0 To pairs.Length - 1 Step 2
            Forms(form).Controls(pairs(i)).Value = pairs(i + 1)
        Next
    End Sub

    Private Shared Function Query(sql As String) As String
        Dim cmd As New SQLCommand With {.ConnectionName = "sqldb", .CommandText = sql}
        ' Each row's ItemArray is joined with "|" and the rows with ",". A null column prints as
        ' empty, as in "管理员|", and an empty result gives "". When a value itself holds "|" or ",",
        ' the output cannot be split back into columns.
        Return String.Join(",", cmd.ExecuteReader().DataRows.Select(Function(r) String.Join("|", r.BaseRow.ItemArray)))
    End Function

    ''' <summary>
    ''' Setup and cleanup that the forms do not offer, sent over the same connection as Query.
    ''' </summary>
    Private Shared Sub Exec(sql As String)
        Dim cmd As New SQLCommand With {.ConnectionName = "sqldb", .CommandText = sql}
        cmd.ExecuteNonQuery()
    End Sub

    Private Shared Sub AddUser(name As String, group As String)
        ' Users are added through the 增加用户 form rather than SQL, so the form's duplicate-name
        ' check runs. Every user made here has the password "pw".
        Forms("增加用户").Open()
        Fill("增加用户", "UserName", name, "UserGroup", group, "PassWord", "pw")
        Press("增加用户", "确定")
    End Sub

    Private Shared Sub Report(ParamArray rows As Object()())
        ' Each array is (cjr, rptdate). All rows are added first and then written with a single
        ' Save.
        For Each v As Object() In rows
            Dim r As Row = Tables("dayrpt").AddNew()
            r("cjr") = v(0)
            r("rptdate") = v(1)
        Next
        Tables("dayrpt").Save()
    End Sub

    <Fact>
    Public Sub Ribbon_items_open_their_forms()
        Dim w As New EvviviaHost.MainWindow()
        w.Show()
        Dim items As List(Of ToolStripItem) = Dialogs.AllControls(w).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).ToList()
        ' Each name is both a ribbon item's text and the name of the form it must open. First
        ' throws if no item carries that text.
        For Each name As String In {"售卡明细", "数据明细", "联动次数统计", "明细统计", "卡成单", "联盟活动记录", "成单奖励", "联动成单统计", "对赌统计", "贡献汇总", "关于", "联动贡献"}
            items.First(Function(i) i.Text = name).PerformClick()
            Assert.True(Forms(name).Opened, name)
        Next
        w.Close()
    End Sub

    <Fact>
    Public Sub Exports_write_the_grid_with_captions_and_fill_the_templates()
        ' Two shops on consecutive days. After 导出, captions sit in sheet row 0 and the second
        ' report in row 2.
        Report({"东店", #2026-12-01#}, {"西店", #2026-12-02#})
        Forms("数据明细").Open()
        Dim xls As String = Path.Combine(Folder, "日报.xls")
        ' The answer is queued before Press because the save dialog appears during the press and
        ' takes the xls path from the queue.
        Dialogs.Answer(Dialogs.PickFile(xls, "Save"))
        Press("数据明细", "导出")
        Dim sheet As XLS.Sheet = New XLS.Book(xls).Sheets(0)
        Assert.Equal({"门店", "日期", "西店", "2026-12-02"}, {sheet(0, 0).Text, sheet(0, 1).Text, sheet(2, 0).Text, sheet(2, 1).Text})

        Forms("明细统计").Open()
        Fill("明细统计", "DateTimePicker1", "2026-12-01", "DateTimePicker2", "2026-12-31")
        Dialogs.Answer(Dialogs.PickFile(xls, "Save"))
        Press("明细统计", "导出统计")
        sheet = New XLS.Book(xls).Sheets(0)
        ' The expected caption concatenates Date values with &, so it follows the current culture
        ' just as the form's own text does.
        Assert.Equal("统计区间:" & #2026-12-01# & "至" & #2026-12-31#, sheet(1, 1).Text)
        Assert.Equal({"东店", "西店"}, {sheet(3, 0).Text, sheet(4, 0).Text})
        Dialogs.Answer(Dialogs.PickFile(xls, "Save"))
        Press("数据明细", "导出明细")
        sheet = New XLS.Book(xls).Sheets(0)
        ' 导出明细 lays the grid one row lower than 导出: captions in row 1 and the first shop in row 2.
        Assert.Equal({"门店", "东店", "2026-12-01", "西店"}, {sheet(1, 0).Text, sheet(2, 0).Text, sheet(2, 1).Text, sheet(3, 0).Text})
        File.Delete(xls)
        ' Once the file is deleted, a cancelled save dialog must leave no file behind.
        Dialogs.Answer("Cancel")
        Press("数据明细", "导出")
        Assert.False(File.Exists(xls))
    End Sub

    <Fact>
    Public Sub Login_lists_the_administrators()
        AddUser("bob", "管理员")
        AddUser("eve", "门店")
        Forms("登录").Open()
        ' Only users of group 管理员 are listed, next to admin, and admin is preselected. eve, in 门店,
        ' is left out.
        Assert.Equal("admin|bob", CType(Forms("登录").Controls("UserName"), WinForm.ComboBox).ComboList)
        Assert.Equal("admin", Forms("登录").Controls("UserName").Value)
    End Sub

    <Fact>
    Public Sub Users_are_added_edited_and_deleted_through_the_tree()
        Forms("用户管理").Open()
        Press("用户管理", "增加")
        Fill("增加用户", "UserName", "bob", "UserGroup", "门店", "PassWord", "secret")
        Press("增加用户", "确定")
        Assert.False(Forms("增加用户").Opened)
        ' bob lands under 门店 while admin stays under 管理员.
        Assert.Equal("管理员/admin,门店/bob", Paths("用户管理"))
        ' The stored password is not the plain text; decrypting the stored value gives "secret"
        ' back.
        Assert.Equal("secret", O0__0_O0.DecryptText(Query("SELECT Password FROM Users WHERE Name = 'bob'"), "<ENCRYPTION_KEY>", "<ENCRYPTION_KEY>"))
        ' A second bob is refused even in another group. The form stays open after the refusal,
        ' hence the Close that follows.
        AddUser("bob", "管理员")
        Assert.Equal("增加用户失败,存在同名用户!", Dialogs.Shown.Last())
        Forms("增加用户").Close()

        Tree("用户管理").SelectedNode = Node("用户管理", "门店/bob")
        Press("用户管理", "更改")
        Assert.Equal("更改用户-bob", Forms("更改用户").Text)
        ' Renaming bob to admin collides with an existing user and is refused. The next Fill
        ' changes only name and group.
        Fill("更改用户", "UserName", "admin", "UserGroup", "门店", "PassWord", "x")
        Press("更改用户", "确定")
        Assert.Equal("修改用户失败,存在同名用户!", Dialogs.Shown.Last())
        Fill("更改用户", "UserName", "rob", "UserGroup", "管理员")
        Press("更改用户", "确定")
        Assert.False(Forms("更改用户").Opened)
        ' The edit moves the user across groups, so rob now sits under 管理员.
        Assert.Equal("管理员/admin,管理员/rob", Paths("用户管理"))

        Tree("用户管理").SelectedNode = Node("用户管理", "管理员/rob")
        Press("用户管理", "删除")
        ' 删除 removes the Users row itself, leaving only admin.
        Assert.Equal("admin", Query("SELECT Name FROM Users"))
        Assert.Equal("管理员/admin", Paths("用户管理"))

        ' With a group node selected instead of a user, both 更改 and 数据权限 open nothing.
        Tree("用户管理").SelectedNode = Node("用户管理", "管理员")
        Press("用户管理", "更改")
        Press("用户管理", "数据权限")
        Assert.False(Forms("更改用户").Opened OrElse Forms("数据权限").Opened)
        Press("用户管理", "分组管理")
        Assert.True(Forms("分组管理").Opened)
        Press("用户管理", "关闭")
        Assert.False(Forms("用户管理").Opened)
    End Sub

    <Fact>
    Public Sub Permission_groups_are_made_given_rights_and_deleted()
        Forms("分组管理").Open()
        Dim tv As System.Windows.Forms.TreeView = Tree("分组管理")
        ' The rights tree has two top-level nodes.
        Assert.Equal(2, tv.Nodes.Count)
        ' Checking a top-level node cascades the check to its children and then clears itself, so
        ' only leaf rights stay checked.
        Node("分组管理", "报表").Checked = True
        Assert.False(Node("分组管理", "报表").Checked)
        Assert.True(Node("分组管理", "报表").Nodes.Cast(Of TreeNode)().All(Function(n) n.Checked))
        Press("分组管理", "新建")
        ' 新建 clears every right in the tree for the group being made.
        Assert.False(tv.Nodes.Cast(Of TreeNode)().SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)()).Any(Function(n) n.Checked))
        Press("分组管理", "保存")
        Assert.Equal("分组名不允许为空!", Dialogs.Shown.Last())
        ' The new group's row is row 1, since the built-in 管理员 occupies row 0.
        Assert.True(Type("分组管理_Table1", 1, "gname", "门店"))
        Press("分组管理", "保存")
        Node("分组管理", "系统/用户管理").Checked = True
        Node("分组管理", "系统/数据权限").Checked = True
        Press("分组管理", "设置权限")
        Assert.Equal("分组【门店】的权限授权成功!", Dialogs.Shown.Last())
        ' qx stores the checked rights as "parent|child" joined by ",". That is why Query's own
        ' separators make the second row read "门店|系统|用户管理,系统|数据权限", while 管理员 has an empty qx.
        Assert.Equal("管理员|,门店|系统|用户管理,系统|数据权限", Query("SELECT gname, qx FROM groups"))

        Tables("分组管理_Table1").Position = 0
        Press("分组管理", "删除")
        ' Position 0 is the built-in group, which cannot be deleted.
        Assert.Equal("管理员组为系统内置分组,不允许删除!", Dialogs.Shown.Last())
        AddUser("bob", "门店")
        Tables("分组管理_Table1").Position = 1
        Press("分组管理", "删除")
        ' A group that still has users is refused. The user is then removed by SQL, so the next 删除
        ' goes through.
        Assert.Equal("此分组下存在用户,不允许删除!", Dialogs.Shown.Last())
        Exec("DELETE FROM Users WHERE Name = 'bob'")
        Press("分组管理", "删除")
        Press("分组管理", "保存")
        ' The deletion reaches the database only after 保存.
        Assert.Equal("管理员|", Query("SELECT gname, qx FROM groups"))
        Press("分组管理", "关闭")
        Assert.False(Forms("分组管理").Opened)
    End Sub

    <Fact>
    Public Sub A_users_groups_are_shown_checked_and_saved()
        ' The table holds 管理员, 门店 and 财务 in rows 0, 1 and 2, and admin already belongs to 财务.
        Tables("groups").AddNew()("gname") = "门店"
        Tables("groups").AddNew()("gname") = "财务"
        Tables("groups").Save()
        Exec("INSERT INTO usergroups (username, qxgroup) VALUES ('admin', '财务')")
        Forms("用户管理").Open()
        Tree("用户管理").SelectedNode = Node("用户管理", "管理员/admin")
        Press("用户管理", "数据权限")
        Assert.Equal("admin", Forms("数据权限").Controls("TextBox1").Value)
        ' Only the row for admin's existing group comes up checked.
        Assert.Equal({"财务"}, Tables("groups").GetCheckedRows().Select(Function(r) CStr(r("gname"))))
        Dim g As DataGridView = Tables("groups").Grid
        ' The painted cells are compared, so the tick must actually be drawn and not merely stored
        ' as a value.
        Assert.NotEqual(Drawn(g, "_Checked", 1), Drawn(g, "_Checked", 2)) ' 财务's box shows its tick, 门店's none
        ' A click toggles a box: 管理员 becomes checked and 财务 unchecked.
        ClickCell(g, "_Checked", 0)
        ClickCell(g, "_Checked", 2)
        Press("数据权限", "保存")
        Assert.Equal("权限保存成功!", Dialogs.Shown.Last())
        ' Saving rewrites usergroups to hold only the checked groups.
        Assert.Equal("admin|管理员", Query("SELECT username, qxgroup FROM usergroups"))
        Press("数据权限", "关闭")
        Assert.False(Forms("数据权限").Opened)
        Press("用户管理", "数据权限")
        ' Reopening titles the form with the selected user's name.
        Assert.Equal("数据权限-admin", Forms("数据权限").Text)
    End Sub

    <Fact>
    Public Sub A_groups_users_are_listed_when_the_group_is_chosen()
        AddUser("bob", "门店")
        AddUser("eve", "门店")
        For Each f As String In {"明细统计", "对赌统计"}
            Forms(f).Open()
            Forms(f).Controls("ComboBox1").Value = "门店"
            ' Both statistics forms fill ComboBox2 with the users of the group chosen in
            ' ComboBox1.
            Assert.Equal("bob|eve", CType(Forms(f).Controls("ComboBox2"), WinForm.ComboBox).ComboList)
        Next
    End Sub

    <Fact>
    Public Sub Daily_reports_are_recomputed_given_lines_saved_and_approved()
        Report({"东店", #2026-12-01#}, {"西店", #2026-12-01#})
        ' All three detail lines point at the first report through its _Identify.
        Dim id As Integer = CInt(Tables("dayrpt").Rows(0)("_Identify"))
        For Each v As Object() In New Object()() {New Object() {"东店", 3, 1, "老板"}, New Object() {"东店", 2, 2, "任务"}, New Object() {"西店", 5, 0, "合并任务"}}
            Dim d As DataRow = DataTables("rptdetail").AddNew()
            d("ldshop") = v(0) : d("lddate") = #2026-12-01# : d("ldcs") = v(1) : d("ldcd") = v(2) : d("cdlx") = v(3) : d("rptid") = id
        Next
        DataTables("rptdetail").Save()
        Forms("数据明细").Open()
        Press("数据明细", "重置")
        Dim r As Row = Tables("dayrpt").Rows(0)
        ' Traced for 东店: bldcs = 3 + 2 = 5 and bldcd = 1 + 2 = 3. 西店 gets its single line's 5 and
        ' 0.
        Assert.Equal({5, 3, 1, 1, 1}, {"bldcs", "bldcd", "boss", "rw", "hbrw"}.Select(Function(c) CInt(r(c))))
        Assert.Equal({5, 0, 0, 0, 0}, {"bldcs", "bldcd", "boss", "rw", "hbrw"}.Select(Function(c) CInt(Tables("dayrpt").Rows(1)(c))))
        Press("数据明细", "保存")
        ' 保存 writes the recomputed totals to the database.
        Assert.Equal("东店|5", Query("SELECT cjr, bldcs FROM dayrpt WHERE _Identify = " & id))

        Tables("dayrpt").Position = 1
        Press("数据明细", "生成明细")
        ' 生成明细 creates one detail row, tied to the current report through rptid.
        Assert.Equal(CInt(Tables("dayrpt").Rows(1)("_Identify")), CInt(Tables("dayrpt.rptdetail").Rows.Single()("rptid")))
        Press("数据明细", "保存明细")
        Assert.Equal("保存成功!", Dialogs.Shown.Last())
        ' The three seeded lines plus the generated one make 4.
        Assert.Equal(4, DataTables("rptdetail").DataRows.Count)

        Dim g As DataGridView = Shown("dayrpt")
        ClickCell(g, "_Checked", 1)
        Press("数据明细", "审核")
        Assert.Equal("审核完成!共审核1条数据", Dialogs.Shown.Last())
        ' Only the checked 西店 row is approved, with shbz set to 1; 东店 stays empty. The checks are
        ' cleared afterwards.
        Assert.Equal("东店|,西店|1", Query("SELECT cjr, shbz FROM dayrpt"))
        Assert.Empty(Tables("dayrpt").GetCheckedRows())
    End Sub

    <Fact>
    Public Sub Activity_log_is_kept_and_cards_are_looked_up()
        Forms("联盟活动记录").Open()
        Press("联盟活动记录", "新建")
        Assert.True(Type("活动记录", 0, "内容", "路演"))
        Press("联盟活动记录", "保存")
        ' A new record carries only the typed 内容; 日期 and 门店 stay empty.
        Assert.Equal("||路演", Query("SELECT 日期, 门店, 内容 FROM 活动记录"))
        Press("联盟活动记录", "删除")
        ' 删除 removes the record from the database at once, with no 保存 needed.
        Assert.Equal("", Query("SELECT 内容 FROM 活动记录"))

        Exec("INSERT INTO carddetail (kh, cjr) VALUES ('A1', '东店'), ('B2', '西店')")
        Forms("卡成单").Open()
        Fill("卡成单", "TextBox1", "B2")
        Press("卡成单", "查询")
        ' 查询 filters carddetail by the card number in TextBox1, so only B2's row remains.
        Assert.Equal("西店", Tables("卡成单_Table1").Rows.Single()("cjr"))
    End Sub
End Class

' The Documents application's jobs, through its project file as the start program opens it.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Drives the Documents application through its forms, its main-window ribbon and its project
''' config. It checks the trial counter, the storage-path wizard, how entries are numbered under
''' their catalogue, and where attachments land on disk. State lives in ProjectConfig values such as
''' "mypath" and "Count"; several tests change them and then reopen the project so startup reads
''' them again. Store creates a folder under the test folder and records it as "mypath", which the
''' attachment columns rely on. AddEntry fills 增加内容 as a person does, and AddFile clicks the first
''' item drawn on a form's tool strip.
''' </summary>
Public Class DocumentsTests
    Inherits AppProject

    Public Sub New()
        MyBase.New("Documents")
    End Sub

    Private Shared Sub Reopen(folder As String)
        ' The project is exited before the folder is opened again, so startup code runs anew
        ' against the saved config.
        Syscmd.Project.Exit()
        HostProject.Open(folder)
    End Sub

    Private Function Store() As String
        Dim dir As String = Path.Combine(Folder, "store")
        ' The directory exists before it is stored, so anything reading "mypath" finds a real
        ' folder. The path is returned for later path assertions.
        Directory.CreateDirectory(dir)
        ProjectConfig.SaveConfigValue("mypath", dir)
        Return dir
    End Function

    ''' <summary>Adds an entry through 增加内容 as a person fills it in.</summary>
    Private Shared Sub AddEntry(kind As String, catalogue As String, content As String)
        Press("主窗口", "增加内容")
        ' The kind is set before the catalogue because ComboBox2's list depends on ComboBox1.
        Forms("增加内容").Controls("ComboBox1").Value = kind
        Forms("增加内容").Controls("ComboBox2").Value = catalogue
        Forms("增加内容").Controls("TextBox1").Value = content
        Press("增加内容", "确定")
    End Sub

    ''' <summary>Clicks the file manager's 添加文件 where its strip draws it (its text there).</summary>
    Private Shared Sub AddFile(form As String)
        ' Single throws unless the form holds exactly one ToolStrip.
        Dim strip As ToolStrip = Dialogs.AllControls(Forms(form).BaseForm).OfType(Of ToolStrip)().Single()
        Dim b As Drawing.Rectangle = strip.Items(0).Bounds
        Dim shot As New Drawing.Bitmap(strip.Width, strip.Height)
        strip.DrawToBitmap(shot, New Drawing.Rectangle(Drawing.Point.Empty, strip.Size))
        ' Requires at least one pixel darker than half brightness inside the first item's bounds,
        ' so the item is really drawn before it is clicked. Index i walks the rectangle row by
        ' row, with x = i Mod width and y = i \ width.
        Assert.Contains(Enumerable.Range(0, b.Width * b.Height), Function(i) shot.GetPixel(b.X + i Mod b.Width, b.Y + i \ b.Width).GetBrightness() < 0.5)
        Click(strip, New Drawing.Point(b.X + b.Width \ 2, b.Y + b.Height \ 2))
    End Sub

    Private Shared Function Column(table As String, col As String) As String
        ' One column's values in table row order, joined with ",".
        Return String.Join(",", Tables(table).Rows.Select(Function(r) CStr(r(col))))
    End Function

    <Fact>
    Public Sub Startup_opens_the_main_form_and_asks_for_the_path_until_one_is_stored()
        Assert.True(Forms("主窗口").Opened)
        Assert.Equal("资料", MainTable.Name)
        ' With no stored path, startup opens 路径.
        Assert.Equal(34, Tables("资料").DefaultRowHeight)
        Assert.True(Forms("路径").Opened)
        Dim w As New EvviviaHost.MainWindow()
        w.Show()
        Assert.Equal("商务资料管理软件", w.Text)
        ' Before a path is stored and before the user type changes, the BTc item is hidden and no
        ' label shows.
        Assert.False(ConfigBar.Items("BTc").Visible)
        Assert.DoesNotContain(Dialogs.AllControls(w), Function(c) TypeOf c Is Label AndAlso c.Visible)
        w.Close()

        Dim dir As String = Store()
        User.Type = UserTypeEnum.Administrator
        ' Reopened as Administrator with a stored path, 路径 stays closed and all three attachment
        ' columns take the path as their default folder.
        HostProject.Open(Folder)
        Assert.False(Forms("路径").Opened)
        Assert.Equal({dir, dir, dir}, {DataTables("资料").DataCols("资料附件").DefaultFolder, DataTables("资料").DataCols("影像").DefaultFolder, DataTables("备忘录").DataCols("附件").DefaultFolder})
        w = New EvviviaHost.MainWindow()
        w.Show()
        Assert.True(ConfigBar.Items("BTc").Visible)
        Assert.Contains(Dialogs.AllControls(w), Function(c) TypeOf c Is Label AndAlso c.Text = "资料" AndAlso c.Visible)
        w.Close()
        ' The user type is left as Developer for the tests that follow.
        User.Type = UserTypeEnum.Developer
    End Sub

    <Fact>
    Public Sub Trial_counts_starts_asks_for_registration_past_80_and_ends_past_90()
        ' Each Reopen adds one to Count, taking 2 to 3.
        Assert.Equal("2", ProjectConfig.GetConfigValue("Count", ""))
        Reopen(Folder)
        Assert.Equal("3", ProjectConfig.GetConfigValue("Count", ""))
        Assert.False(Forms("注册").Opened)
        ProjectConfig.SaveConfigValue("Count", 81)
        Reopen(Folder)
        ' Once Count is above 80, startup opens 注册 with ComputerId in TextBox1.
        Assert.True(Forms("注册").Opened)
        Assert.Equal(ComputerId, Forms("注册").Controls("TextBox1").Value)
        Forms("注册").Controls("TextBox2").Value = "ABC123"
        Press("注册", "注册")
        Assert.False(Forms("注册").Opened)
        ' The typed code is saved under "Register2" & ComputerId, and the form closes.
        Assert.Equal("ABC123", ProjectConfig.GetConfigValue("Register2" & ComputerId, ""))

        ' A code that does not decrypt to this machine's id registers nothing.
        ProjectConfig.SaveConfigValue("Count", 91)
        Reopen(Folder)
        ' Above 90, startup shows the over-limit message and closes the project, yet Count still
        ' rises from 91 to 92.
        Assert.Contains("您正在使用的产品已经超出试用次数!", Dialogs.Shown)
        Assert.False(HostProject.IsOpen)
        Assert.Equal("92", ProjectConfig.GetConfigValue("Count", ""))
    End Sub

    <Fact>
    Public Sub Path_wizard_browses_asks_twice_and_stores_the_path()
        Dim dir As String = Path.Combine(Folder, "store")
        Directory.CreateDirectory(dir)
        ' Before a path is stored, Button4 is visible and opens the folder picker while Label3 is
        ' hidden. Once a path is stored, the two swap.
        Assert.True(Forms("路径").Controls("Button4").Visible)
        Assert.False(Forms("路径").Controls("Label3").Visible)
        Dialogs.Answer(PickFolder(dir))
        Press("路径", "Button4")
        Assert.Equal(dir, Forms("路径").Controls("TextBox1").Value)
        ' 下一步 hands over to 再读, which wants the path typed twice and rejects a mismatch.
        Press("路径", "下一步")
        Assert.False(Forms("路径").Opened)
        Forms("再读").Controls("TextBox1").Value = dir
        Forms("再读").Controls("TextBox2").Value = dir & "x"
        Press("再读", "确定")
        Assert.Equal("输入有误", Dialogs.Shown.Last())
        Forms("再读").Controls("TextBox2").Value = dir
        Press("再读", "确定")
        Assert.False(Forms("再读").Opened)
        ' The 确定 form refuses an empty path; a filled-in path is saved as "mypath".
        Press("确定", "确定")
        Assert.Equal("未选择存放位置", Dialogs.Shown.Last())
        Forms("确定").Controls("TextBox1").Value = dir
        Press("确定", "确定")
        Assert.Equal("默认存储位置设置成功", Dialogs.Shown.Last())
        Assert.Equal(dir, ProjectConfig.GetConfigValue("mypath", ""))
        Forms("路径").Open()
        Assert.Equal(dir, Forms("路径").Controls("TextBox1").Value)
        Assert.True(Forms("路径").Controls("Label3").Visible)
        Assert.False(Forms("路径").Controls("Button4").Visible)
    End Sub

    <Fact>
    Public Sub Ribbon_opens_and_forgets_the_path_saves_all_and_exports()
        Dim w As New EvviviaHost.MainWindow()
        w.Show()
        ' Finds a ribbon item by its text across every ToolStrip in the window.
        Dim ribbon As Func(Of String, ToolStripItem) = Function(text) Dialogs.AllControls(w).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Text = text)
        Forms("路径").Close()
        ribbon("存储路径").PerformClick()
        Assert.True(Forms("路径").Opened)
        Store()
        ribbon("清除路径").PerformClick()
        ' 清除路径 stores an empty string rather than removing the key, since a missing key would
        ' return the default "wu".
        Assert.Equal("", ProjectConfig.GetConfigValue("mypath", "wu"))
        Tables("资料").AddNew()("编号") = "9"
        Tables("备忘录").AddNew()("备忘事项") = "会议"
        ribbon("全部保存").PerformClick()
        Dim out As New StringWriter
        ' 导出到Excel is checked by what it prints, captured in a StringWriter. Standard output is
        ' restored right after so later output is not lost.
        Console.SetOut(out)
        ribbon("导出到Excel").PerformClick()
        Console.SetOut(New StreamWriter(Console.OpenStandardOutput()) With {.AutoFlush = True})
        Assert.Equal("Syscmd.Project.ExportToExcel", out.ToString().Trim())
        ' Reloading both tables from the database proves that 全部保存 saved each of them.
        DataTables("资料").Load()
        DataTables("备忘录").Load()
        Assert.Equal("9|会议", DataTables("资料").DataRows(0)("编号") & "|" & DataTables("备忘录").DataRows(0)("备忘事项"))
        w.Close()
    End Sub

    <Fact>
    Public Sub Entries_are_numbered_under_their_catalogue_and_shown_as_a_tree()
        Dim g As DataGridView = Shown("资料")
        Press("主窗口", "增加内容")
        Forms("增加内容").Controls("ComboBox1").Value = "商务资料"
        ' The catalogue list follows the chosen kind.
        Assert.Equal("合同|报价单", CType(Forms("增加内容").Controls("ComboBox2"), WinForm.ComboBox).ComboList)
        Forms("增加内容").Controls("ComboBox2").Value = "报价单"
        Assert.EndsWith("报价单、询价记录", CStr(Forms("增加内容").Controls("TextBox2").Value))
        Press("增加内容", "确定")
        ' An empty TextBox1 is refused and the form stays open.
        Assert.Equal("请完善内容", Dialogs.Shown.Last())
        Forms("增加内容").Controls("TextBox1").Value = "甲"
        Press("增加内容", "确定")
        Assert.False(Forms("增加内容").Opened)
        AddEntry("商务资料", "报价单", "乙")
        AddEntry("商务资料", "合同", "丙")
        ' Traced: the kind 商务资料 gets 1, catalogue 报价单 gets 1.02 with its entries 1.02.01 and
        ' 1.02.02, and 合同, added later, gets 1.01 with entry 1.01.01. Rows stay in the order they
        ' were added. Catalogue rows carry 资料类别 and no 归属; entry rows carry 归属, which is their
        ' catalogue's number.
        Assert.Equal("1,1.02,1.02.01,1.02.02,1.01,1.01.01", Column("资料", "编号"))
        Assert.Equal("商务资料,报价单,,,合同,", Column("资料", "资料类别"))
        Assert.Equal(",,1.02,1.02,,1.01", Column("资料", "归属"))
        ' One digit per grid row, 1 meaning visible.
        Dim visible As Func(Of String) = Function() String.Join("", g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) If(r.Visible, 1, 0)))
        Assert.Equal("111111", visible())
        g.CurrentCell = g("资料内容", 2) ' an entry: 一级 hides it, and its node becomes current
        Press("主窗口", "一级")
        ' Only entry rows are hidden by 一级, giving 110010.
        Assert.Equal("110010", visible())
        Assert.Equal(1, g.CurrentCell.RowIndex)
        Press("主窗口", "默认树")
        ' 默认树 leaves only the top node visible, and 全部展开 shows every row again.
        Assert.Equal("100000", visible())
        Press("主窗口", "全部展开")
        Assert.Equal("111111", visible())
        ' A new entry after a deleted one takes the next number, not the deleted one's.
        g.CurrentCell = g("资料内容", 2)
        Press("主窗口", "删除资料")
        AddEntry("商务资料", "报价单", "丁")
        ' The deleted 1.02.01 is gone, 1.02.02 keeps its number, and 丁 is appended last as
        ' 1.02.03.
        Assert.Equal("1,1.02,1.02.02,1.01,1.01.01,1.02.03", Column("资料", "编号"))
    End Sub

    <Fact>
    Public Sub Entries_move_within_their_parent_and_the_row_commands_work()
        Dim g As DataGridView = Shown("资料")
        For Each s As String In {"甲", "乙", "丙"}
            ' After these entries, the rows are 1, 1.02 and then the three entries at positions 2
            ' to 4.
            AddEntry("商务资料", "报价单", s)
        Next
        ' 上移 on the first row and 下移 on the last do nothing.
        g.CurrentCell = g("资料内容", 0)
        Press("主窗口", "上移")
        g.CurrentCell = g("资料内容", 4)
        Press("主窗口", "下移")
        Assert.Empty(Dialogs.Shown)
        g.CurrentCell = g("资料内容", 4)
        Press("主窗口", "上移")
        ' A move swaps contents but renumbers the rows, so 编号 stays 1.02.01 to 1.02.03 in row
        ' order.
        Assert.Equal("甲,丙,乙", String.Join(",", Tables("资料").Rows.Skip(2).Select(Function(r) r("资料内容"))))
        Assert.Equal("1.02.01,1.02.02,1.02.03", String.Join(",", Tables("资料").Rows.Skip(2).Select(Function(r) r("编号"))))
        Press("主窗口", "上移")
        Assert.Equal("丙,甲,乙", String.Join(",", Tables("资料").Rows.Skip(2).Select(Function(r) r("资料内容"))))
        Press("主窗口", "上移") ' the node row above has another parent
        ' A third 上移 stops at position 2, the first entry under 1.02.
        Assert.Equal(2, Tables("资料").Position)
        Press("主窗口", "下移")
        Assert.Equal("1.02.01,1.02.02,1.02.03", String.Join(",", Tables("资料").Rows.Skip(2).Select(Function(r) r("编号"))))
        Assert.Equal("甲,丙,乙", String.Join(",", Tables("资料").Rows.Skip(2).Select(Function(r) r("资料内容"))))

        Press("主窗口", "插入")
        ' 插入 adds an empty row between 甲 and 丙, and 删除资料 then removes it again.
        Assert.Equal("甲,,丙", String.Join(",", Tables("资料").Rows.Skip(2).Take(3).Select(Function(r) r("资料内容"))))
        Press("主窗口", "删除资料")
        Assert.Equal("甲,丙,乙", String.Join(",", Tables("资料").Rows.Skip(2).Select(Function(r) r("资料内容"))))
        Tables("资料").Filter = "归属 = '1.02'"
        Press("主窗口", "取消筛选")
        ' 取消筛选 clears the filter, bringing all five rows back.
        Assert.Equal(5, Tables("资料").Rows.Count)
        Press("主窗口", "新增备忘")
        ' 新增备忘 adds a memo only while 备忘录 is the MainTable.
        Assert.Empty(Tables("备忘录").Rows)
        MainTable = Tables("备忘录")
        Press("主窗口", "新增备忘")
        Assert.Single(Tables("备忘录").Rows)
    End Sub

    <Fact>
    Public Sub Attachments_go_below_the_stored_path_in_the_row_folder()
        Dim file As String = Path.Combine(Folder, "a.txt")
        IO.File.WriteAllText(file, "x")
        Dim g As DataGridView = Shown("资料")
        AddEntry("商务资料", "报价单", "甲")
        ' Without a stored path the attachment asks for one and opens no file dialog.
        ClickCell(g, "影像", 2)
        Assert.True(Forms("路径").Opened)
        Assert.Empty(Dialogs.Shown)
        Forms("路径").Close()
        Dim dir As String = Store()
        ClickCell(g, "影像", 1) ' a node row has no 归属: locked
        Dialogs.Answer(PickFile(file))
        ' This click uses the queued file, because the locked node-row click before it consumed no
        ' answer.
        ClickCell(g, "影像", 2)
        ' The file is copied to mypath\kind\catalogue\content\column\. The cell stores that path
        ' relative to mypath, with "\" separators.
        Assert.True(IO.File.Exists(Path.Combine(dir, "商务资料", "报价单", "甲", "影像", "a.txt")))
        Assert.Equal("商务资料\报价单\甲\影像\a.txt", Tables("资料").Rows(2)("影像"))
        ClickCell(g, "资料附件", 2)
        Assert.True(Forms("文件管理").Opened)
        Dialogs.Answer(PickFile(file))
        AddFile("文件管理")
        ' The 文件管理 form copies into a 资料 folder under the same entry.
        Assert.True(IO.File.Exists(Path.Combine(dir, "商务资料", "报价单", "甲", "资料", "a.txt")))
        Directory.CreateDirectory(Path.Combine(Folder, "src", "sub"))
        IO.File.Copy(file, Path.Combine(Folder, "src", "sub", "b.txt"))
        Dialogs.Answer(PickFolder(Path.Combine(Folder, "src")))
        Press("主窗口", "复制文件夹")
        Assert.True(IO.File.Exists(Path.Combine(dir, "商务资料", "报价单", "甲", "src", "sub", "b.txt")))
        ' 复制文件夹 copies the whole tree. 资料附件 lists files as relative paths and folders in brackets,
        ' one per line separated by vbLf.
        Assert.Equal("商务资料\报价单\甲\资料\a.txt" & vbLf & "[商务资料\报价单\甲\src]", Tables("资料").Rows(2)("资料附件"))

        g = Shown("备忘录")
        Dim r As Row = Tables("备忘录").AddNew()
        ClickCell(g, "附件", 0) ' locked until 备忘事项 is filled
        Assert.False(Forms("备忘录附件").Opened)
        r("备忘事项") = "会议"
        r("标记") = "重要"
        r("日期") = #2026-12-01#
        ClickCell(g, "附件", 0)
        Assert.True(Forms("备忘录附件").Opened)
        Dialogs.Answer(PickFile(file))
        AddFile("备忘录附件")
        Assert.StartsWith("备忘录\", CStr(r("附件")))
        ' Memo attachments go under 备忘录\ inside mypath. The stored "\" is turned into the platform
        ' separator to find the file.
        Assert.True(IO.File.Exists(Path.Combine(dir, CStr(r("附件")).Replace("\"c, Path.DirectorySeparatorChar))))
        ProjectConfig.SaveConfigValue("mypath", "") ' as 清除路径 leaves it: attaching asks for the path again
        ' Clearing the record means an empty Shown proves that no dialog appeared.
        Dialogs.Reset()
        AddFile("备忘录附件")
        Assert.Empty(Dialogs.Shown)
        Tables("备忘录").AddNew()
        g.CurrentCell = g("标记", 1)
        g.BeginEdit(True)
        ' The 标记 list offers the value already entered above, 重要.
        Assert.Equal("重要", Tables("备忘录").Cols("标记").ComboList)
    End Sub
End Class

' The platform's system menu (044) in an application's main window: its ribbon, bar and context-menu
' items clicked as a person clicks them, then the data, the Output window, the status bar and the
' form checked.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Drives the platform's ribbon, context menus, row strip and config bar in a live main window over
''' the Samples project, then checks the table data, print and state flags, the status bar, drawn
''' pixels and the commands written to the console. Each item is pressed through its view, as a
''' mouse would press it. The constructor captures console output in Out before the window is built,
''' so each test sees only what its own clicks wrote. Item, Opened and CellMenu reach items the way
''' a person does, opening each drop-down on the way so that its opening handlers relabel, show or
''' hide the items. Pick and SelectBlock set up the table and the selection those handlers read.
''' </summary>
Public Class SystemMenuTests
    Inherits AppProject
    Private ReadOnly Window As EvviviaHost.MainWindow
    Private ReadOnly Out As New StringWriter

    Public Sub New()
        MyBase.New("Samples")
        ' Commands that the platform reports by writing a line to the console land in Out, where
        ' tests split or join its lines and compare them with the clicks made.
        Console.SetOut(Out)
        Window = New EvviviaHost.MainWindow()
        Window.Show()
        ' Pumps the messages that Show queued, so the window is laid out and its load handlers
        ' have run before any test clicks.
        Application.DoEvents()
    End Sub

    ''' <summary>A ribbon item: its tab (shown), group, then the keys down its drop-downs (each opened on the way, as the mouse does).</summary>
    Private Shared Function Item(tab As String, group As String, ParamArray keys() As String) As Object
        ' Shows the tab first, so its items belong to a visible strip, as they do when a person
        ' clicks them.
        RibbonTabs.SelectedTab = RibbonTabs(tab)
        Dim i As Object = RibbonTabs(tab)(group)(keys(0))
        For Each k As String In keys.Skip(1)
            ' Opening each drop-down before looking up the next key runs its opening handlers,
            ' which can fill or relabel the items below it.
            DirectCast(i.View, ToolStripDropDownItem).ShowDropDown()
            i = i.Items(k)
        Next
        Return i
    End Function

    Private Shared Sub Press(item As Object)
        DirectCast(item.View, ToolStripItem).PerformClick()
    End Sub

    ''' <summary>Opens a drop-down (ribbon menu or context submenu) anew as the mouse does; returns it.</summary>
    Private Shared Function Opened(menu As Object) As Object
        ' Hiding first makes the following ShowDropDown a real opening even when the menu is
        ' already open, so its items are relabelled for the current cell.
        DirectCast(menu.View, ToolStripMenuItem).HideDropDown()
        DirectCast(menu.View, ToolStripMenuItem).ShowDropDown()
        Return menu
    End Function

    ''' <summary>Right-clicks the main table's grid: its context menu Cell opens.</summary>
    Private Function CellMenu() As RibbonMenu.ContextMenu
        ' Showing the menu at a point on the grid raises its opening, which sets the items for the
        ' current cell before the test reads them.
        ContextMenus("Cell").View.Show(MainTable.Grid, 5, 5)
        Return ContextMenus("Cell")
    End Function

    ''' <summary>Picks a table in the main window's switcher and shows rows of values (col, value, col, value ...), the first cell current.</summary>
    Private Function Pick(table As String, ParamArray rows()() As Object) As DataGridView
        ' The first combo box on the window's first tool strip is the table switcher; setting it
        ' makes the table current as MainTable.
        Dialogs.AllControls(Window).OfType(Of ToolStrip)().First().Items.OfType(Of ToolStripComboBox)().First().SelectedItem = table
        For Each cells As Object() In rows
            Dim r As Row = Tables(table).AddNew()
            ' Each row array must alternate a column name and its value; an odd length fails at
            ' cells(i + 1).
            For i As Integer = 0 To cells.Length - 1 Step 2
                r(CStr(cells(i))) = cells(i + 1)
            Next
        Next
        ' Lets the grid catch up with the added rows before the test addresses its cells.
        Application.DoEvents()
        Return MainTable.Grid
    End Function

    ''' <summary>Selects the block of cells from (row, col) to (row2, col2), the first one current.</summary>
    Private Shared Sub SelectBlock(g As DataGridView, row As Integer, col As String, row2 As Integer, col2 As String)
        g.CurrentCell = g(col, row)
        For r As Integer = row To row2
            ' Runs over column indexes inclusively, so col must come no later than col2; otherwise
            ' no cell is selected beyond the current one.
            For c As Integer = g.Columns(col).Index To g.Columns(col2).Index
                g(c, r).Selected = True
            Next
        Next
    End Sub

    ''' <summary>Tries to start editing a cell as a person does; False when the grid refuses.</summary>
    Private Shared Function CanEdit(row As Integer, col As String) As Boolean
        Dim g As DataGridView = MainTable.Grid
        g.CurrentCell = g(col, row)
        ' BeginEdit returns False when the grid, row, column or a CellBeginEdit handler refuses
        ' the edit. CancelEdit then drops the edit, so the check leaves the cell's value alone.
        Dim editing As Boolean = g.BeginEdit(True)
        g.CancelEdit()
        Return editing
    End Function

    ''' <summary>Clicks an item of the main window's row strip (新增行, 删除行, 保存 ...).</summary>
    Private Sub Strip(text As String)
        Dialogs.AllControls(Window).OfType(Of ToolStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text).PerformClick()
    End Sub

    Private ReadOnly Property StatusText As String
        Get
            ' The first item of the window's status strip is where the selection's statistics
            ' appear.
            Return Dialogs.AllControls(Window).OfType(Of StatusStrip)().First().Items(0).Text
        End Get
    End Property

    <Fact>
    Public Sub Ribbon_and_context_items_run_their_commands()
        Dim g As DataGridView = Pick("流水账", {"收入", 10}, {"收入", 20})
        g.CurrentCell = g("收入", 0)
        Press(Item("Common", "Edit", "Copy"))
        Press(Item("Common", "Data", "Other", "Clone"))
        Press(CellMenu().Items("Ascending"))
        Press(Item("Table", "Table", "AddTable"))
        ' Splitting on both CR and LF with empty entries removed gives one entry per line whatever
        ' the line ending, in the order the four items were pressed.
        Assert.Equal({"Syscmd.Edit.Copy", "Syscmd.Row.Clone", "Syscmd.Sort.Ascending", "Syscmd.Table.AddDataTable"}, Out.ToString().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries))
        ' The current row is row 0 (收入 10), so only the row with 20 remains.
        Press(Item("Common", "Data", "Delete"))
        Assert.Equal(20.0, MainTable.Rows.Single()("收入"))
        MainTable.Filter = "收入 > 100"
        ' UnFilter clears a filter set in code as well, bringing back the single row it hid.
        Press(Item("Common", "SortAndFilter", "UnFilter"))
        Assert.Equal("", MainTable.Filter)
        Assert.Single(MainTable.Rows)
    End Sub

    <Fact>
    Public Sub Print_boxes_switch_the_current_tables_print_options_and_print_buttons_print_it()
        Press(Item("Print", "QuickSetting", "PrintTitle"))
        Press(Item("Print", "DirectPrint", "DirectHighLight"))
        ' A second press switches the option back, which is why DirectHighLight is expected False
        ' below.
        Press(Item("Print", "DirectPrint", "DirectHighLight"))
        Assert.True(MainTable.PrintInfo.PrintTitle)
        Assert.False(MainTable.PrintInfo.DirectHighLight)
        Press(Item("Print", "Print", "Preview"))
        Press(Item("Print", "DirectPrint", "DirectPrint"))
        Press(Item("Print", "Print", "PrintSetting"))
        ' Trim drops the final newline, so the three command lines join into one string with no
        ' trailing separator.
        Assert.Equal("流水账.Print(True, False)|流水账.DirectPrint(False, False)|流水账.PrintSetting()", Out.ToString().Trim().Replace(Environment.NewLine, "|"))
    End Sub

    <Fact>
    Public Sub Statistics_of_a_numeric_selection_go_to_the_status_bar_when_idle()
        Dim g As DataGridView = Pick("学生成绩", {"语文", 80, "数学", 90}, {"语文", 70, "数学", 60})
        SelectBlock(g, 0, "语文", 1, "数学")
        ' The status bar is refreshed only when the application is idle, so each check follows an
        ' Idle.
        Idle()
        ' The four values 80, 90, 70 and 60 give a count of 4, a sum of 300, a mean of 75, a
        ' maximum of 90 and a minimum of 60.
        Assert.Equal("计数:4 累计:300 平均:75 最大:90 最小:60 ", StatusText)
        Press(Item("Other", "Aggregate", "Other", "Var"))
        Idle()
        ' Var adds the variance with n − 1: deviations from 75 are 5, 15, −5 and −15, their
        ' squares sum to 500, and 500 / 3 is expected.
        Assert.Equal("计数:4 累计:300 平均:75 最大:90 最小:60 方差:" & (500 / 3) & " ", StatusText)
        Press(Item("Other", "Aggregate", "Other", "Var"))
        Idle()
        ' A second Var press removes the variance again.
        Assert.Equal("计数:4 累计:300 平均:75 最大:90 最小:60 ", StatusText)
    End Sub

    <Fact>
    Public Sub No_statistics_for_one_cell_or_a_selection_with_a_text_column()
        Dim g As DataGridView = Pick("客户", {"客户名称", "甲"}, {"客户名称", "乙"})
        SelectBlock(g, 0, "折扣", 0, "折扣")
        Idle()
        ' A single cell gives no statistics, even a numeric one.
        Assert.Equal("", StatusText)
        SelectBlock(g, 0, "客户名称", 1, "折扣")
        Idle()
        ' A block that takes in the text column 客户名称 gives none either.
        Assert.Equal("", StatusText)
    End Sub

    <Fact>
    Public Sub Filter_menus_label_their_items_by_the_selected_columns_type_and_value()
        Dim g As DataGridView = Pick("学生成绩", {"姓名", "abc", "语文", 12.5})
        g.CurrentCell = g("语文", 0)
        Dim filter As Object = Opened(Item("Common", "SortAndFilter", "Filter"))
        ' For a numeric column, the items carry the current cell's value unquoted.
        Assert.Equal({"等于 12.5", "小于 12.5", "不大于 12.5"}, {filter.Items("Equal").Text, filter.Items("Less").Text, filter.Items("LessOrEqual").Text})
        Assert.Equal({"数值筛选", "False", "False", "True"}, {filter.Items("ValueFilter").Text, filter.Items("StringFilter").Visible.ToString(), filter.Items("FilterTrue").Visible.ToString(), filter.Items("Less").Visible.ToString()})
        g.CurrentCell = g("姓名", 0)
        Dim cell As Object = Opened(CellMenu().Items("Filter"))
        ' For a text column, the value is quoted and the string filters replace the ordering ones.
        Assert.Equal("等于 ""abc""", cell.Items("Equal").Text)
        Assert.False(cell.Items("Less").Visible)
        Assert.True(cell.Items("StringFilter").Visible)
        g.CurrentCell = g("数学", 0)
        ' The row's 数学 cell was never given a value, so reopening the filter menu there hides
        ' Equal.
        Opened(CellMenu().Items("Filter"))
        Assert.False(cell.Items("Equal").Visible)
    End Sub

    <Fact>
    Public Sub Filter_menus_word_a_date_column_by_earlier_and_later_and_offer_its_periods()
        Dim g As DataGridView = Pick("订单")
        g.CurrentCell = g("日期", 0)
        Dim filter As Object = Opened(Item("Common", "SortAndFilter", "Filter"))
        Assert.Equal({"早于 " & MainTable.Text, "不晚于 " & MainTable.Text, "日期筛选"}, {filter.Items("Less").Text, filter.Items("LessOrEqual").Text, filter.Items("ValueFilter").Text})
        ' For a date column, both period menus are shown, with Year offered and Hour not.
        Assert.Equal({True, True, True, False}, {filter.Items("Period").Visible, filter.Items("SamePeriod").Visible, filter.Items("SamePeriod").Items("Year").Visible, filter.Items("SamePeriod").Items("Hour").Visible})
        Assert.Equal("晚于...", Opened(filter.Items("ValueFilter")).Items("More").Text)
    End Sub

    <Fact>
    Public Sub State_filter_toggles_follow_the_tables_state()
        Pick("流水账", {"收入", 1})
        ' Saving first makes the row with 1 unchanged, so the row with 2 is the only one added.
        MainTable.Save()
        MainTable.AddNew()("收入") = 2
        Press(Item("Common", "SortAndFilter", "StateFilter", "Added"))
        Assert.Equal(2.0, MainTable.Rows.Single()("收入"))
        Dim menu As Object = Opened(Item("Common", "SortAndFilter", "StateFilter"))
        ' The two state toggles are exclusive: pressing one releases the other.
        Assert.Equal({True, False}, {menu.Items("Added").Pressed, menu.Items("Default").Pressed})
        Press(menu.Items("Default"))
        Opened(menu)
        Assert.Equal({False, True}, {menu.Items("Added").Pressed, menu.Items("Default").Pressed})
        ' Under Default both rows show again.
        Assert.Equal(2, MainTable.Rows.Count)
    End Sub

    <Fact>
    Public Sub Cell_menu_shows_dock_setting_only_for_related_tables()
        Pick("流水账", {"收入", 1})
        Dim menu As RibbonMenu.ContextMenu = CellMenu()
        Assert.False(menu.Items("DockSetting").Visible)
        Assert.True(menu.Items("Filter").Enabled)
    End Sub

    <Fact>
    Public Sub Edit_switches_refuse_edits_in_all_tables_a_table_or_a_column()
        Dim g As DataGridView = Pick("流水账", {"收入", 1})
        Dim deleteKey As Action = Sub() ' on the first row, clicked by its header
                                      ' Clicking the row header selects the whole row, which is
                                      ' what the Delete key then deletes.
                                      Click(g, New Drawing.Point(g.RowHeadersWidth \ 2, g.GetRowDisplayRectangle(0, False).Top + 5))
                                      Key(g, Keys.Delete)
                                  End Sub
        Press(ConfigBar.Items("BrowseMode"))
        Idle()
        Assert.False(CanEdit(0, "收入"))
        ' BrowseMode stays pressed after Idle, so the idle refresh does not reset it.
        Assert.True(ConfigBar.Items("BrowseMode").Pressed)
        ' Nor are rows added, inserted or deleted: the row strip, the ribbon, the Delete key.
        Strip("新增行")
        Press(Item("Common", "Data", "Insert"))
        ' Neither the strip's 新增行 nor the ribbon's Insert adds a row in browse mode.
        Assert.Equal(1, MainTable.Rows.Count)
        Strip("删除行")
        deleteKey()
        Assert.Equal(1, MainTable.Rows.Count)
        Press(ConfigBar.Items("BrowseMode"))
        ' With browse mode released, the table's own AllowEdit switch alone keeps 收入 read-only and
        ' blocks deleting.
        Press(Item("Table", "Table", "AllowEdit"))
        Assert.False(CanEdit(0, "收入"))
        deleteKey()
        Assert.Equal(1, MainTable.Rows.Count)
        Press(Item("Table", "Table", "AllowEdit"))
        Press(Item("Table", "Column", "AllowEdit"))
        ' Refusing edits on the 收入 column leaves the other columns editable and rows deletable.
        Assert.False(CanEdit(0, "收入"))
        Assert.True(Type("流水账", 0, "支出", "5"))
        ' The expected −4 is the row's 收入 of 1 less the 5 typed into 支出.
        Assert.Equal(-4.0, MainTable.Rows(0)("余额"))
        deleteKey()
        Assert.Empty(MainTable.Rows)
    End Sub

    <Fact>
    Public Sub Modified_cells_are_marked_until_saved_while_MarkModifiedCell_is_pressed()
        ' The test needs modified-cell marking on at its start, since the asserts below expect a
        ' mark first and then none.
        If Not MarkModifedCell Then Press(Item("Other", "Setting", "MarkModifiedCell")) ' a host setting, which another test may have left off
        Dim g As DataGridView = Pick("流水账", {"收入", 610}, {"收入", 1})
        Strip("保存")
        ' Row 1 now holds 610 like row 0, so the two 收入 cells differ in drawing only through the
        ' modified mark.
        Assert.True(Type("流水账", 1, "收入", "610"))
        ' Moving the current cell to 支出 keeps either 收入 cell from being drawn as current.
        g.CurrentCell = g("支出", 0)
        Dim same As Func(Of Boolean) = Function() Drawn(g, "收入", 0).SequenceEqual(Drawn(g, "收入", 1))
        Assert.False(same())
        Press(Item("Other", "Setting", "MarkModifiedCell"))
        Assert.True(same())
        Press(Item("Other", "Setting", "MarkModifiedCell"))
        Strip("保存")
        ' After a save, nothing is marked even with marking on.
        Assert.True(same())
    End Sub

    <Fact>
    Public Sub A_split_buttons_arrow_opens_its_list_whose_items_run_their_commands()
        Dim b As ToolStripSplitButton = Item("Table", "Table", "AddTable").View
        ' The point lies 4 pixels inside the button's right edge at half its height, in the
        ' drop-down arrow rather than the button's face.
        Dim arrow As New Drawing.Point(b.Bounds.Right - 4, b.Bounds.Y + b.Height \ 2)
        For i As Integer = 0 To 3
            ' Clicking an item closes the list, so the arrow is clicked anew for each of the four
            ' items.
            Click(b.Owner, arrow)
            Assert.True(b.DropDown.Visible)
            b.DropDownItems(i).PerformClick()
        Next
        Assert.Equal({"AddDataTable", "AddTemporaryTable", "OuterTableManager", "QueryManager"}, Out.ToString().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Replace("Syscmd.Table.", "")))
    End Sub

    <Fact>
    Public Sub View_switches_set_the_tables_and_hosts_states_and_follow_the_current_table()
        Press(Item("Common", "Edit", "ListMode"))
        Press(ConfigBar.Items("RecordWindow"))
        Press(Item("Project", "Timers", "Pause"))
        Press(Item("Other", "Setting", "MarkModifiedCell"))
        Press(Item("Table", "View", "ShowTree"))
        Idle()
        ' Each press flips its state, and ShowTree and ListMode belong to the current table.
        Assert.Equal({True, True, True, True, False, True}, {MainTable.ListMode, MainTable.NeedSaveSetting, MainTable.RecordGridVisible, MyTimers.Pause, MarkModifedCell, MainTable.TreeVisible})
        Assert.True(Item("Common", "Edit", "ListMode").Pressed)
        Assert.True(RibbonTabs("Project")("Timers")("Pause").Pressed)
        Press(ConfigBar.Items("RecordWindow"))
        Assert.False(MainTable.RecordGridVisible)
        Assert.False(ConfigBar.Items("RecordWindow").Pressed)
        Pick("学生成绩")
        Idle()
        ' Switching to 学生成绩 shows that table's own states, so the ListMode toggle and
        ' NeedSaveSetting are off there.
        Assert.False(Item("Common", "Edit", "ListMode").Pressed)
        Assert.False(MainTable.NeedSaveSetting)
    End Sub

    <Fact>
    Public Sub Table_commands_recompute_a_column_and_reach_trees_and_chart()
        Dim g As DataGridView = Pick("流水账", {"收入", 10}, {"收入", 5})
        MainTable.Rows(1).DataRow.BaseRow("余额") = 99
        g.CurrentCell = g("收入", 0)
        Press(Item("Table", "Column", "Recompute"))
        ' After Recompute, 余额 ignores the 99 forced into the base row and holds the running sum 10
        ' + 5 = 15.
        Assert.Equal(15.0, MainTable.Rows(1)("余额"))
        Press(Item("Table", "Tree", "SetLoadTree"))
        Press(Item("Table", "Tree", "OpenFilterTree"))
        Press(Item("Common", "Statisic", "Chart"))
        Assert.Equal("流水账.SetLoadTree()|流水账.OpenFilterTree()|流水账.BuildChart()", Out.ToString().Trim().Replace(Environment.NewLine, "|"))
    End Sub

    <Fact>
    Public Sub Load_fits_the_ribbon_to_the_screen_and_fills_the_range_menu()
        ' Both the arrow and the longer label depend only on whether the working area is wider
        ' than 1024 pixels.
        Assert.Equal(SysInfo.WorkingAreaWidth > 1024, Item("Common", "Edit", "Other").ArrowVisible)
        Assert.Equal(SysInfo.WorkingAreaWidth > 1024, Item("Common", "Statisic", "Statistic").Text = "数据统计")
        ' The Range menu holds exactly these items, in this order.
        Assert.Equal("Cut,Copy,Paste,RowMenu,ColMenu,Ascending,Descending,UnSort", String.Join(",", ContextMenus("Range").Items.Select(Function(i) i.Name)))
    End Sub

    <Fact>
    Public Sub Idle_keeps_print_boxes_undo_and_sort_filter_toggle_with_the_current_table()
        Pick("学生成绩", {"语文", 1})
        Press(Item("Print", "QuickSetting", "WrapMemo"))
        MainTable.Filter = "语文 > 0"
        Idle()
        Assert.True(Item("Common", "SortAndFilter", "Toggle").Pressed)
        Assert.False(QAT.Items("Undo").Enabled)
        Pick("流水账")
        Idle()
        ' WrapMemo is a print option of each table: it shows unticked on 流水账 and ticked again back
        ' on 学生成绩.
        Assert.False(Item("Print", "QuickSetting", "WrapMemo").Checked)
        Assert.False(Item("Common", "SortAndFilter", "Toggle").Pressed)
        Assert.False(Item("Common", "SortAndFilter", "Filter").Enabled)
        Pick("学生成绩")
        Idle()
        Assert.True(Item("Print", "QuickSetting", "WrapMemo").Checked)
    End Sub

    <Fact>
    Public Sub Ticked_boxes_and_pressed_toggles_show_on_the_ribbon()
        For Each k As String() In {({"Print", "QuickSetting", "WrapMemo"}), ({"Common", "Edit", "ListMode"})}
            Dim v As ToolStripItem = Item(k(0), k(1), k(2)).View
            Dim corner = Function() As Integer
                             ' The item's owner strip is drawn to a bitmap, and the pixel at the
                             ' item's top-left corner is read.
                             Using b As New Drawing.Bitmap(v.Owner.Width, v.Owner.Height)
                                 v.Owner.DrawToBitmap(b, New Drawing.Rectangle(Drawing.Point.Empty, v.Owner.Size))
                                 Return b.GetPixel(v.Bounds.X, v.Bounds.Y).ToArgb()
                             End Using
                         End Function
            Assert.NotEqual(Drawing.SystemColors.Highlight.ToArgb(), corner())
            v.PerformClick()
            ' Ticking a box or pressing a toggle paints that corner in the system highlight
            ' colour.
            Assert.Equal(Drawing.SystemColors.Highlight.ToArgb(), corner())
        Next
    End Sub

    <Fact>
    Public Sub Right_clicks_open_the_menu_of_the_part_clicked_each_with_items_of_its_own()
        Dim g As DataGridView = Pick("流水账", {"收入", 1}, {"收入", 2})
        Dim cell As Drawing.Rectangle = g.GetCellDisplayRectangle(g.Columns("收入").Index, 0, False)
        Dim opened = Function(x As Integer, y As Integer) As RibbonMenu.ContextMenu
                         ' Every context menu is closed first, so the one found visible afterwards
                         ' is the one this right-click opened.
                         ContextMenus.Items.ToList().ForEach(Sub(m) m.View.Close())
                         Click(g, New Drawing.Point(x, y), right:=True)
                         Return ContextMenus.Items.First(Function(m) m.View.Visible)
                     End Function
        Assert.Equal("Cell", opened(cell.X + 5, cell.Y + 5).Name)
        SelectBlock(g, 0, "收入", 1, "收入")
        Dim range As RibbonMenu.ContextMenu = opened(cell.X + 5, cell.Y + 5)
        Assert.Equal("Range", range.Name)
        ' The Range menu is the one opened on a multi-cell selection; its 行 submenu adds a row,
        ' making three.
        Dim rows As ToolStripMenuItem = range.View.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = "行")
        Assert.True(rows.Visible)
        rows.ShowDropDown()
        rows.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "增加行").PerformClick()
        Assert.Equal(3, MainTable.Rows.Count)
        ' Ten pixels below the third row is empty grid, where the Table menu opens.
        Dim below As Integer = g.GetRowDisplayRectangle(2, False).Bottom + 10
        Assert.Equal({"RowHeader", "ColHeader", "Table"}, {opened(g.RowHeadersWidth \ 2, cell.Y + 5).Name, opened(cell.X + 5, g.ColumnHeadersHeight \ 2).Name, opened(cell.X + 5, below).Name})
        ' No right-click sorted the table.
        Assert.Equal("", MainTable.Sort)
    End Sub

    <Fact>
    Public Sub Help_about_and_web_items()
        Dim started As New List(Of String)
        ' Started processes are recorded instead of run, so the web items can be checked by what
        ' they would open.
        Evvivia.Process.Shell = AddressOf started.Add
        Press(Item("Other", "Help", "Help"))
        Press(Item("Other", "Help", "About"))
        For Each k As String In {"Mail", "Contact", "Web", "Publisher"}
            Press(Item("Other", "Help", k))
        Next
        ' Help is the only one of these items that writes a command; About shows a dialog,
        ' answered by the shared dialog helper, whose text is checked next.
        Assert.Equal("ShowHelpWindow", Out.ToString().Trim())
        Assert.StartsWith("Evvivia Stand-in: ", Dialogs.Shown.Single())
        Assert.Contains(".NET Framework: ", Dialogs.Shown.Single())
        Assert.Equal({"mailto:support@vendor.example", "http://www.vendor.example/contact.html", "http://www.vendor.example", "http://www.publisher.example"}, started)
    End Sub
End Class

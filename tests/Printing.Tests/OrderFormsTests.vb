' The Printing application's order and customer forms (004): entry and edit fields, totals, export and import.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

Public Class OrderFormsTests
    Inherits PrintingProject

    Private ReadOnly Out As New StringWriter
    Private Started As String

    Public Sub New()
        Console.SetOut(Out)
        Evvivia.Process.Shell = Sub(f) Started = f
    End Sub

    ''' <summary>Focuses a field of a form (its Enter handler runs) and tells whether it is then locked.</summary>
    Private Shared Function Locked(form As String, field As String) As Boolean
        Forms(form).Controls("新增").BaseControl.Focus()
        Forms(form).Controls(field).BaseControl.Focus()
        Application.DoEvents()
        Return Forms(form).Controls(field).ReadOnly = BooleanEnum.True
    End Function

    ''' <summary>Starts editing a cell of the first order in the grid where it is shown: False when the cell is locked.</summary>
    Private Shared Function Edits(col As String) As Boolean
        Dim g As DataGridView = Tables("订单表").Grid
        g.CurrentCell = g(col, 0)
        Edits = g.BeginEdit(True)
        g.CancelEdit()
        g.EndEdit()
    End Function

    <Fact>
    Public Sub Entry_fields_list_values_lock_by_plate_and_card_total_and_are_dropped_on_close()
        Add("客户表", "客户名称", "星辰广告")
        Forms("新增订单").Open() ' as the 窗口 menu opens it
        Dim f As WinForm.Form = Forms("新增订单")
        Press("新增订单", "新增")
        Dim o As Row = Tables("订单表").Current
        ' The down arrow opens the customer list, which lists 客户表.
        Dim customer As ComboBox = f.Controls("客户名称").BaseControl
        customer.Focus()
        Dim wndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        wndProc.Invoke(customer, {Message.Create(customer.Handle, &H100, CType(Keys.Down, IntPtr), IntPtr.Zero)})
        Assert.Equal({CObj(True), "星辰广告"}, {customer.DroppedDown, f.Controls("客户名称").ComboList})
        customer.DroppedDown = False
        For Each c As String() In {({"客户名称", "星辰广告"}), ({"联系人", "李明"}), ({"手机", "13800138000"}), ({"提货方式", "自提"})}
            o(c(0)) = c(1)
        Next
        Assert.Equal("星辰广告", customer.Text)
        Press("新增订单", "添加明细")
        Dim l As Row = Tables("订单表.订单明细表").Current
        Dim plate As ComboBox = f.Controls("制版名称").BaseControl
        plate.DroppedDown = True
        Assert.Equal("CTP版|菲林", f.Controls("制版名称").ComboList)
        plate.DroppedDown = False

        ' Plate fields open with 需要制版 ticked, print colours for 胶印名片 only.
        Assert.Equal({True, True}, {Locked("新增订单", "制版成本"), Locked("新增订单", "印色")})
        Dim tick As CheckBox = f.Controls("需要制版").BaseControl
        Click(tick, New Drawing.Point(5, tick.Height \ 2))
        Assert.Equal(True, l("需要制版"))
        l("产品类别") = "胶印名片"
        Assert.Equal({False, False}, {Locked("新增订单", "制版成本"), Locked("新增订单", "印色")})
        Assert.False(CType(f.Controls("制版成本").BaseControl, TextBox).ReadOnly)

        l("单价") = 2
        l("数量") = 100
        Press("新增订单", "合计")
        Assert.Contains("金额:200", Out.ToString())
        ' Closing drops what was not saved (adding the line saved the order).
        o("客户地址") = "深圳南山"
        f.Close()
        Assert.Equal({"", "0"}, {o("客户地址"), CStr(DataTables("订单明细表").DataRows.Count)})
    End Sub

    <Fact>
    Public Sub Order_edit_locks_the_customer_until_closed_lines_save_and_the_list_totals_clears_and_exports()
        Dim o As Row = Add("订单表", "客户名称", "星辰广告")
        Add("订单表.订单明细表", "数量", 10, "单价", 3)
        DataTables("订单表").Save()
        DataTables("订单明细表").Save()
        Dim w As New EvviviaHost.MainWindow()
        w.Show()
        Forms("订单管理").Open()
        Press("订单管理", "查询")
        DoubleClickCell(Tables("订单表").Grid, "客户名称", 0)
        Assert.True(Forms("修改订单").Opened)
        Assert.True(ShowsTable(w, "订单表") AndAlso ShowsTable(Forms("订单管理").BaseForm, "订单表"))
        Assert.Equal({False, True}, {Edits("客户名称"), Edits("客户地址")})
        o("客户地址") = "深圳南山"
        Press("修改订单", "合计")
        Assert.Contains("金额:30", Out.ToString())
        Forms("修改订单").Close() ' drops the change; the customer may be edited again
        Assert.Equal("", o("客户地址"))
        Assert.Same(Forms("订单管理").BaseForm, Tables("订单表").Grid.FindForm())
        Assert.True(ShowsTable(w, "订单表"))
        Forms("新增订单").Open()
        Press("新增订单", "新增")
        Assert.True(Edits("客户名称"))
        Forms("新增订单").Close()

        ' The list: 清除 shows all orders again, 导出 writes four columns and opens the file.
        Assert.Equal(0, Tables("订单表").Rows.Count)
        Press("订单管理", "清除")
        Assert.Equal(1, Tables("订单表").Rows.Count)
        Dim file As String = Path.Combine(Folder, "订单.xls")
        Dialogs.Answer(Dialogs.PickFile(file, "Save"))
        Press("订单管理", "导出")
        Assert.Equal(file, Started)
        Dim sheet As XLS.Sheet = New XLS.Book(file).Sheets(0)
        Assert.Equal({"订单编号", "客户名称", "金额", "订单日期", o("订单编号"), "星辰广告"}, {sheet(0, 0).Text, sheet(0, 1).Text, sheet(0, 2).Text, sheet(0, 3).Text, sheet(1, 0).Text, sheet(1, 1).Text})

        ' The lines form saves a line added there.
        Forms("订单明细").Open()
        Add("订单表.订单明细表", "数量", 5)
        Press("订单明细", "保存")
        Dim cmd As New SQLCommand With {.CommandText = "SELECT count(*) FROM {订单明细表}"}
        Assert.Equal(2L, cmd.ExecuteScalar())
        w.Close()
    End Sub

    <Fact>
    Public Sub Customers_import_search_export_step_and_delete()
        Add("客户表", "客户名称", "星辰广告", "客户ID", "K01", "QQ", "10001")
        DataTables("客户表").Save()
        ' On the add form, 上一条 leaves the new row for the saved one before it.
        Forms("添加客户").Open()
        Press("添加客户", "上一条")
        Assert.Equal("星辰广告", Tables("客户表").Current("客户名称"))
        Forms("添加客户").Close()
        Forms("客户管理").Open()
        Application.DoEvents()
        ' Import: a sheet's rows update the customer of their name or add one.
        Dim book As New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim s As NPOI.SS.UserModel.ISheet = book.CreateSheet()
        For r As Integer = 0 To 2
            Dim cells As String() = {"客户名称|联系人|备注", "星辰广告|李明|x", "华艺纸业|王五|y"}(r).Split("|"c)
            Dim row As NPOI.SS.UserModel.IRow = s.CreateRow(r)
            For c As Integer = 0 To 2
                row.CreateCell(c).SetCellValue(cells(c))
            Next
        Next
        Dim file As String = Path.Combine(Folder, "客户.xlsx")
        Using w As New FileStream(file, FileMode.Create)
            book.Write(w)
        End Using
        Dialogs.Answer(Dialogs.PickFile(file))
        Press("客户管理", "导入")
        Assert.Equal("新增1 条记录    旧数据1 条记录", Dialogs.Shown.Last())
        Press("客户管理", "保存")
        Dim cmd As New SQLCommand With {.CommandText = "SELECT group_concat(客户名称 || ':' || 联系人) FROM {客户表}"}
        Assert.Equal("星辰广告:李明,华艺纸业:王五", cmd.ExecuteScalar())

        ' Search by a part of the name, clear.
        Forms("客户管理").Controls("ComboBox1").Value = "华艺"
        Press("客户管理", "查询")
        Assert.Equal(1, Tables("客户表").Rows.Count)
        Press("客户管理", "清除")
        Assert.Equal({2, ""}, {CObj(Tables("客户表").Rows.Count), Forms("客户管理").Controls("ComboBox1").Text})

        ' Export: nine columns, opened.
        Dialogs.Answer(Dialogs.PickFile(Path.Combine(Folder, "客户.xls"), "Save"))
        Press("客户管理", "导出")
        Dim sheet As XLS.Sheet = New XLS.Book(Started).Sheets(0)
        Assert.Equal({"客户ID", "客户名称", "QQ", "客户地址", "K01", "星辰广告", "10001"}, {sheet(0, 0).Text, sheet(0, 1).Text, sheet(0, 5).Text, sheet(0, 8).Text, sheet(1, 0).Text, sheet(1, 1).Text, sheet(1, 5).Text})

        ' A checked row is deleted, then the current one.
        ClickCell(Tables("客户表").Grid, "_Checked", 1)
        Dialogs.Answer("Yes")
        Press("客户管理", "删除")
        cmd.CommandText = "SELECT group_concat(客户名称) FROM {客户表}"
        Assert.Equal("星辰广告", cmd.ExecuteScalar())
        Tables("客户表").Position = 0
        Dialogs.Answer("Yes")
        Press("客户管理", "删除当前")
        Assert.Equal(DBNull.Value, cmd.ExecuteScalar())
    End Sub
End Class

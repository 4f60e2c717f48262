' The Printing application's suppliers, paper, lookup tables and purchase management (004's job 9).
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Checks the supplier, paper, lookup-table and purchase forms by pressing their buttons and
''' comparing the rows shown with the rows stored. Drop opens a combo's list so the form fills its
''' ComboList, then closes it again; Saved counts a table's stored rows through an SQLCommand, so a
''' row only in the grid can be told from one in the database. Every dialog reply is queued with
''' Dialogs.Answer before the press that raises it, and the tests read Dialogs.Shown for the
''' messages the forms gave.
''' </summary>
Public Class SupplyTests
    Inherits PrintingProject

    ''' <summary>Drops a combo box's list down and back: the values it offers.</summary>
    Private Shared Function Drop(form As String, combo As String) As String
        Dim c As ComboBox = Forms(form).Controls(combo).BaseControl
        c.DroppedDown = True
        ' Lets the drop-down handlers run while the list is open, before it is closed and
        ' ComboList is read.
        Application.DoEvents()
        c.DroppedDown = False
        Return Forms(form).Controls(combo).ComboList
    End Function

    Private Shared Function Saved(table As String) As Long
        ' ExecuteScalar's result is converted to the Long return type.
        Return New SQLCommand With {.CommandText = "SELECT count(*) FROM {" & table & "}"}.ExecuteScalar()
    End Function

    <Fact>
    Public Sub Suppliers_are_added_searched_exported_and_deleted_and_unsaved_ones_dropped()
        Forms("供货商管理").Open() ' as the menu opens it (PrintingFormsTests clicks its links)
        Press("供货商管理", "添加供应商")
        Dim t As Table = Tables("供货商家")
        t.Current("商家名称") = "华艺纸业"
        Press("添加供货商", "保存")
        ' This 新增 leaves an empty unsaved row, which closing the form must drop.
        Press("添加供货商", "新增")
        t.Current("商家名称") = "星辰纸品"
        Press("添加供货商", "保存")
        Press("添加供货商", "新增")
        Forms("添加供货商").Close()
        ' Two rows in the grid and two stored: the empty third row went with the form.
        Assert.Equal({2L, 2L}, {CLng(t.Rows.Count), Saved("供货商家")})
        Assert.Equal("华艺纸业|星辰纸品", Drop("供货商管理", "ComboBox1"))
        Forms("供货商管理").Controls("ComboBox1").Text = "星辰"
        Press("供货商管理", "查询")
        ' "星辰" narrows the grid to the one matching supplier.
        Assert.Equal("星辰纸品", t.Rows.Cast(Of Row)().Single()("商家名称"))
        Press("供货商管理", "清除")
        ' 清除 brings both rows back and empties the search text.
        Assert.Equal({"2", ""}, {CStr(t.Rows.Count), Forms("供货商管理").Controls("ComboBox1").Text})

        Dim xls As String = Path.Combine(Folder, "供货商.xls"), started As String = Nothing
        Evvivia.Process.Shell = Sub(f) started = f
        Dialogs.Answer(Dialogs.PickFile(xls, "Save"))
        Press("供货商管理", "导出")
        Dim sheet As XLS.Sheet = New XLS.Book(xls).Sheets(0)
        ' Row 0 is the header, with 主要经营 in column 9; the names sit in column 1 of rows 1 and 2.
        Assert.Equal({xls, "主要经营", "华艺纸业", "星辰纸品"}, {started, sheet(0, 9).Text, sheet(1, 1).Text, sheet(2, 1).Text})

        t.Position = 0
        ' Answering No keeps the row; the second press with Yes deletes it, and the stored count
        ' drops to 1, so deleting also removes the stored row.
        Dialogs.Answer("No")
        Press("供货商管理", "删除")
        Dialogs.Answer("Yes")
        Press("供货商管理", "删除")
        Assert.Equal(1L, Saved("供货商家"))
    End Sub

    <Fact>
    Public Sub Paper_is_added_only_with_its_category_searched_and_deleted()
        Forms("纸张管理").Open()
        Press("纸张管理", "新增纸张")
        Dim t As Table = Tables("纸张设置")
        Assert.Equal("铜版纸|双胶纸|不干胶", Drop("添加纸张", "产品类别"))
        Press("添加纸张", "新增")
        ' Pressing 新增 with no category gives this message.
        Assert.Equal("产品类别不能为空!", Dialogs.Shown.Last())
        t.Current("产品类别") = "铜版纸"
        t.Current("纸张名称") = "157g铜版纸"
        Press("添加纸张", "新增")
        t.Current("产品类别") = "双胶纸"
        t.Current("纸张名称") = "80g双胶纸"
        Press("添加纸张", "保存")
        Press("添加纸张", "新增")
        Forms("添加纸张").Close() ' the unsaved row goes and the grid is read-only again
        ' Both filled rows are stored; the blank row added last is not.
        Assert.Equal({2L, 2L}, {CLng(t.Rows.Count), Saved("纸张设置")})
        t.Grid.CurrentCell = t.Grid("纸张名称", 0)
        ' BeginEdit returning False shows the grid refuses edits once the add form is closed.
        Assert.False(t.Grid.BeginEdit(True))
        Forms("纸张管理").Controls("ComboBox1").Text = "双胶"
        Press("纸张管理", "查询")
        ' "双胶" leaves only the 80g row.
        Assert.Equal("80g双胶纸", t.Rows.Cast(Of Row)().Single()("纸张名称"))
        Press("纸张管理", "清除")
        t.Position = 0
        Dialogs.Answer("Yes")
        Press("纸张管理", "删除")
        Assert.Equal(1L, Saved("纸张设置"))
    End Sub

    <Fact>
    Public Sub Lookup_tables_are_added_saved_and_deleted_and_their_combos_list_their_sources()
        Add("供货商家", "商家名称", "华艺制版")
        ' Each f is (form, table, name column, rows the project already holds).
        For Each f As Object() In {({"工艺", "工艺价格表", "工艺名称", 3L}), ({"制版", "制版价格表", "制版名称", 2L}), ({"部门管理", "数据字典", "部门", 0L})}
            Dim form As String = f(0), t As Table = Tables(CStr(f(1)))
            Forms(form).Open()
            Press(form, "新增")
            t.Current(CStr(f(2))) = "新" & form
            Press(form, "保存")
            ' Saving stores the one new row.
            Assert.Equal(CLng(f(3)) + 1, Saved(t.Name))
            t.Position = 0
            Dialogs.Answer("Yes")
            Press(form, "删除")
            ' Deleting the first row with Yes brings the count back to where it started.
            Assert.Equal(CLng(f(3)), Saved(t.Name))
        Next
        ' 制版厂家 lists the supplier added at the start of the test.
        Assert.Equal("华艺制版", Drop("制版", "制版厂家"))
        Press("制版", "新增")
        Forms("制版").Close()
        ' The unsaved row from 新增 goes on close, leaving the two rows 制版价格表 holds after the loop.
        Assert.Equal(2, Tables("制版价格表").Rows.Count)

        ' Categories: a new one asks to save the one changed and needs its name.
        Forms("添加/删除分类").Open()
        Press("添加/删除分类", "新增")
        ' The second 新增 comes while the first new row still has no category, so the form refuses
        ' it.
        Press("添加/删除分类", "新增")
        Assert.Equal("产品类别不能为空!", Dialogs.Shown.Last())
        Tables("产品分类表").Current("产品类别") = "牛皮纸"
        ' Yes is queued for the save question the next 新增 asks about the changed row.
        Dialogs.Answer("Yes")
        Press("添加/删除分类", "新增")
        Assert.Equal("产品信息已被修改!,是否保存?", Dialogs.Shown.Last())
        Forms("添加/删除分类").Close()
        ' Closing leaves as many rows in the grid as are stored.
        Assert.Equal({4L, 4L}, {CLng(Tables("产品分类表").Rows.Count), Saved("产品分类表")})

        Forms("公司信息").Open() ' the project file's one empty row: its first edit is saved
        ' Type returns True only when the grid accepts the edit.
        Assert.True(Type("主窗口", 0, "公司名称", "星辰印务"))
        Press("公司信息", "保存")
        Assert.Equal("星辰印务", New SQLCommand With {.CommandText = "SELECT 公司名称 FROM {主窗口}"}.ExecuteScalar())

        ' The quote's combos list the dictionary and the paper names; an unsaved quote goes on close.
        Add("数据字典", "开幅", "正度", "机台", "海德堡四开")
        Forms("印刷报价").Open() ' as the 窗口 menu opens it
        ' Each of the quote's three combos is read after its own drop-down.
        Assert.Equal({"正度", "157g铜版纸|80g双胶纸", "海德堡四开"}, {Drop("印刷报价", "开幅"), Drop("印刷报价", "纸张名称"), Drop("印刷报价", "机台")})
        ' Saving the quote form stores the dictionary row added just before.
        Press("印刷报价", "保存")
        Add("印刷报价表", "开幅", "正度")
        Forms("印刷报价").Close()
        ' The dictionary row is stored; the quote row added after the save is gone once the form
        ' closes.
        Assert.Equal({1L, 0}, {Saved("数据字典"), CLng(Tables("印刷报价表").Rows.Count)})
    End Sub

    <Fact>
    Public Sub Purchases_are_searched_by_supplier_and_purchase_date_saved_with_stock_and_deleted()
        Add("供货商家", "商家名称", "华艺纸业")
        Add("供货商家", "商家名称", "星辰纸品")
        Dim p1 As Row = Add("产品采购表", "供货商家", "华艺纸业")
        ' The first purchase gets no date here; the second is dated yesterday.
        Add("产品采购表", "供货商家", "星辰纸品", "采购日期", Date.Today.AddDays(-1))
        DataTables("产品采购表").Save()
        Forms("采购管理").Open()
        Dim f As WinForm.Form = Forms("采购管理"), t As Table = Tables("产品采购表")
        Dim shown As Func(Of String) = Function() String.Join("|", t.Rows.Cast(Of Row)().Select(Function(r) r("供货商家")))
        Assert.Equal("华艺纸业|星辰纸品", Drop("采购管理", "ComboBox1"))
        ' With no search set, the query shows today's purchases only.
        Press("采购管理", "查询") ' today's purchases
        Assert.Equal("华艺纸业", shown())
        f.Controls("开始日期").Value = Date.Today.AddDays(-1)
        f.Controls("ComboBox1").Text = "星辰"
        Press("采购管理", "查询")
        ' From yesterday on and matching "星辰", only 星辰纸品's purchase is left.
        Assert.Equal("星辰纸品", shown())
        Press("采购管理", "清除")
        Assert.Equal(2, t.Rows.Count)

        ' Saving saves the purchases, their lines and the stock; a purchase deleted goes.
        p1("预付款") = 50
        ' An unsaved stock row, to show 保存 stores 产品库存表 as well.
        Add("产品库存表", "纸张名称", "157g铜版纸", "数量", 10)
        Press("采购管理", "保存")
        Assert.Equal({1L, 1L}, {New SQLCommand With {.CommandText = "SELECT count(*) FROM {产品采购表} WHERE 预付款 = 50"}.ExecuteScalar(), Saved("产品库存表")})
        ' Position 1 is 星辰纸品's purchase; with Yes it is deleted and one purchase stays stored.
        t.Position = 1
        Dialogs.Answer("Yes")
        Press("采购管理", "删除")
        Assert.Equal(1L, Saved("产品采购表"))

        Forms("产品库存表").Open() ' as the ribbon opens it
        Press("产品库存表", "删除")
        Assert.Equal(0L, Saved("产品库存表"))
    End Sub
End Class

Option Compare Text

Imports Evvivia
Imports Excel = Microsoft.Office.Interop.Excel


Public Module UserCode
    Public Sub ArzzalM99GP3SY6HE(ByVal e As Evvivia.ControlEventArgs)
        ' A detail line can only be added under an existing order, so without a current 订单表 row
        ' the user is told to create the order first and nothing is added.
        If us.tables("订单表").Current Is Nothing Then
            MessageBox.Show("您还没有新增订单!", "提示")
            Exit Sub
        End If
        ' ls lists the four order fields that must be filled before a detail line may be added;
        ' the loop stops at the first empty one, so one click reports one field, e.g. with 联系人 and
        ' 手机 both empty only 联系人 is shown.
        Dim ls(3), aa As String
        ls(0) = "客户名称"
        ls(1) = "联系人"
        ls(2) = "手机"
        ls(3) = "提货方式"

        For Each aa In ls
            If us.tables("订单表").Current.IsNull(aa) Then
                MessageBox.Show(aa & "不能为空!", "提醒")
                Exit Sub
            End If
        Next
        ' AddNew on the relation table 订单表.订单明细表 creates the detail row under the current order,
        ' which is why the master checks above must pass first.
        us.Tables("订单表.订单明细表").AddNew()

    End Sub

    '增加用户
    Public Sub A2uLpWttjuJopmijN(ByVal e As Evvivia.ControlEventArgs)

        Dim name As String
        Dim group As String
        Dim roles As String
        Dim psw As String
        Dim time As String
        ' The four inputs of the add-user form give the new account; roles may be left empty,
        ' since only name and group are required below.
        name = e.Form.Controls("UserName").Value            '输入用户名
        group = e.Form.Controls("UserGroup").Value
        roles = e.Form.Controls("UserRoles").Value
        psw = e.Form.Controls("PassWord").Value             '密码
        ' Date.Today is turned into text here by implicit conversion, so the stored time follows
        ' the current culture's short date format and carries no time of day.
        time = Date.Today
        Dim sc As New SQLCommand
        sc.ConnectionName = "Dingdan"
        ' Only the MD5 text of the password is written to Users; the change-user and
        ' change-password handlers hash the same way before their updates.
        psw = MD5Encrypt(psw)                               '经密码保存为MD5密码

        '二次判断是否有相同用户名
        If name = "" OrElse group = "" Then
            ' An empty name or group stops the handler before any SQL is sent.
            MessageBox.Show("请输入用户名和用户分组!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Counts Users rows with the same Name, doubling single quotes so a name like a'b becomes
        ' a''b inside the literal; any count above zero blocks the insert.
        sc.CommandText = "Select Count(*) From {Users} Where Name = '" & Replace(name, "'", "''") & "'"
        If sc.ExecuteScalar > 0 Then
            MessageBox.Show("增加用户失败,已经能存在同名用户!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        '新增用户
        sc.CommandText = "Insert Into {Users} ([Name],[Group],[Roles],[Password],[time]) Values ('" & Replace(name, "'", "''") & "','" & Replace(group, "'", "''") & "','" & Replace(roles, "'", "''") & "','" & psw & "','" & time & "')"

        ' The list on 用户管理 is only touched when the insert reports exactly one affected row;
        ' otherwise the window stays open without a message.
        If sc.ExecuteNonQuery = 1 Then
            If Us.Forms("用户管理").Opened Then
                Dim lb As Object = Us.Forms("用户管理").Controls("ListBox1")
                ' The new name is appended at the end of ListBox1, which is why the index Count -
                ' 1 selects it; with 4 names listed the new one lands at index 4.
                lb.Items.Add(name)
                lb.SelectedIndex = lb.Items.Count - 1                           '列表光标定位于新增项
            End If
            MessageBox.Show("添加用户成功!", "提示")
            ' The add-user window closes only after a successful insert, so a failed attempt keeps
            ' the typed values.
            e.Form.Close()
        End If
    End Sub


    '供货商新增
    Public Sub At50tah9EkE5fogAH(ByVal e As Evvivia.FormEventArgs)
        ' Adds a blank supplier row when the form opens; it stays unsaved until a supplier save
        ' handler runs, or is dropped by the cancel handler below.
        us.Tables("供货商家").AddNew()
    End Sub

    '供货商家取消
    Public Sub ABW8byUwRFBXu6LQC(ByVal e As Evvivia.FormEventArgs)
        ' RejectChanges drops every unsaved addition and edit in 供货商家, not only the row added on
        ' open.
        Us.DataTables("供货商家").RejectChanges()

    End Sub

    '客户信息新增
    Public Sub AMoQJXbvGdIHGOE5i(ByVal e As Evvivia.FormEventArgs)
        Us.Tables("客户表").AllowEdit = True    '设置客户表为可以编辑
        ' AllowEdit must be on before AddNew because the customer save handlers lock the grid
        ' after saving.
        Us.Tables("客户表").AddNew()

    End Sub

    '客户信息取消
    Public Sub AfjsmzH4WPy6454vL(ByVal e As Evvivia.FormEventArgs)
        ' Drops all unsaved customer rows and edits; the grid is left editable afterwards.
        Us.DataTables("客户表").RejectChanges()
        Us.Tables("客户表").AllowEdit = True    '设置客户表为可以编辑


    End Sub


    '更改用户
    Public Sub AQhug11pWyBj0UKDm(ByVal e As Evvivia.ControlEventArgs)

        Dim name As String
        Dim ss() As String
        Dim group, roles As String
        Dim old, psw As String
        Dim sc As New SQLCommand
        ' The four controls give the new state of the account, which replaces the old one in a
        ' single update.
        name = e.Form.Controls("UserName").Value        '输入的用户名
        group = e.Form.Controls("UserGroup").Value      '用户分组
        roles = e.Form.Controls("UserRoles").Value      '用户权限
        psw = e.Form.Controls("PassWord").Value         '密码

        ' The old name comes from the window title that ABLJxKClx3e92ofwA sets to 更改用户-<name>;
        ' splitting on - and taking the last piece gives it, e.g. the title 更改用户-abc yields abc.
        ss = e.Form.Text.Split("-")
        old = ss(ss.Length - 1)
        sc.ConnectionName = "Dingdan"
        ' The password box is hashed even when left empty, so the update always writes a new
        ' Password value.
        psw = MD5Encrypt(psw)           '密码转MD5密码

        If name = "" OrElse group = "" Then     '判断用户名或用户分组是否为空
            MessageBox.Show("请输入用户名和用户分组!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End If

        '更新用户信息
        sc.CommandText = "Update {Users} Set [Name] = '" & Replace(name, "'", "''") & "',[Group] = '" & Replace(group, "'", "''") & "',[Roles] = '" & Replace(roles, "'", "''")
        ' The WHERE clause matches the old name, so a changed UserName renames the account; quotes
        ' are doubled in every typed value, while the MD5 text goes in as produced.
        sc.CommandText = sc.CommandText & "', [Password] = '" & psw & "' Where [Name]= '" & Replace(old, "'", "''") & "'"

        '更新更改用户的列表信息
        If sc.ExecuteNonQuery = 1 Then
            ' Exactly one updated row counts as success; zero rows, such as when the old name no
            ' longer exists, leads to the failure message.
            If Us.Forms("用户管理").Opened Then
                Dim lb As Object = Us.Forms("用户管理").Controls("ListBox1")
                ' Overwrites the list entry at the current selection, the entry ABLJxKClx3e92ofwA
                ' read when it opened this window, so list and table stay in step.
                lb.Items(lb.SelectedIndex) = name
            End If
            MessageBox.Show("更改用户成功!", "提示")
            e.Form.Close()
        Else
            MessageBox.Show("更改用户失败!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub



    '印刷报价表新增明细行，制版价格=0时为不需要制版，此时单元格为只读状态---应该放在订单明细中
    Public Sub A1wxVLgLRSVkcBFC5(ByVal e As Evvivia.ControlEventArgs)
        ' The editor is locked when the current detail row's 需要制版 is False and opened otherwise;
        ' the test runs on every event, so the lock follows whichever detail row is current.
        If us.Tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If

    End Sub

    '纸张查询表刷新---应该放在纸张查询中
    Public Sub AggeCMyEHQOm6LQZn(ByVal e As Evvivia.ControlEventArgs)
        ' An empty Filter shows every row of 产品采购表 again.
        us.Tables("产品采购表").Filter = ""

    End Sub

    '公司信息取消
    Public Sub Aw7iwBE9hJAOFblWg(ByVal e As Evvivia.ControlEventArgs)
        ' Closes the company information window without saving anything.
        e.Form.Close()
    End Sub

    '纸张设置新增--新增前先设置允许单元表可以编辑,再新增行
    Public Sub AXQ24eO76HtHo9LND(ByVal e As Evvivia.FormEventArgs)
        us.Tables("纸张设置").AllowEdit = True
        us.Tables("纸张设置").AddNew()
    End Sub


    '纸张设置取消
    Public Sub AUfizhPXPlepEx1pL(ByVal e As Evvivia.FormEventArgs)
        ' Undoes unsaved 纸张设置 rows and locks the grid again, the reverse of the add handler above.
        us.DataTables("纸张设置").RejectChanges()
        us.Tables("纸张设置").AllowEdit = False
    End Sub


    '纸张设置只读
    Public Sub AwmQnmYix5shPMHSo(ByVal e As Evvivia.ControlEventArgs)
        ' Only the 产品类别 editor gets a list, filled from the 产品类别 column of 产品分类表; other controls
        ' keep theirs.
        Select Case e.Sender.name
            Case "产品类别"
                e.Sender.ComboList = us.datatables("产品分类表").GetComboListString("产品类别", "", "")

        End Select
    End Sub


    '新增后期工艺明细
    Public Sub AosthIJAPUXcTQ5VO(ByVal e As Evvivia.ControlEventArgs)
        ' Adds a blank row to 工艺价格表; the 工艺价格 save handler writes it.
        Us.tables("工艺价格表").Addnew()

    End Sub

    '纸张设置查询
    Public Sub AztSV9QqSTMu2i9Fl(ByVal e As Evvivia.ControlEventArgs)
        us.tables("纸张设置").ApplyFilter = False
        ' The paper name typed or picked in ComboBox1 becomes a like condition; an empty box
        ' builds no condition at all.
        Dim paper As String = e.Form.Controls("ComboBox1").text
        Dim strFilter As String
        If paper > "" Then
            ' strFilter starts as Nothing, which compares like empty text, so the IIf adds no
            ' leading and; typing ab gives 纸张名称 like '%ab%' with quotes doubled.
            strFilter = strFilter & IIf(strFilter > "", " and  ", "") & " 纸张名称 like '%" & Replace(paper, "'", "''") & "%'"
        End If

        ' When the box is empty strFilter is still Nothing when it is assigned here.
        us.Tables("纸张设置").Filter = strFilter
    End Sub


    '产品采购明细表取消
    Public Sub AdXcqvOv2fFg7K7FN(ByVal e As Evvivia.ControlEventArgs)
        ' Drops unsaved rows and edits in 产品采购明细表.
        us.DataTables("产品采购明细表").RejectChanges()
    End Sub

    '订单明细表只读
    Public Sub AwvQiHp7dIkKANKCB(ByVal e As Evvivia.ControlEventArgs)
        ' Same lock rule as the other 需要制版 handlers: False locks the editor, any other value opens
        ' it.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True
        Else
            e.Sender.ReadOnly = BooleanEnum.False

        End If
    End Sub


    ' Each start of the project counts one more use of the trial, which 注册 shows and its 关闭 checks.
    Public Sub AfterOpenProject(ByVal e As ProjectEventArgs)
        ' GetConfigValue falls back to 0 when no Count is stored yet, so the first open saves 1
        ' and each later open adds one.
        Dim ncount As Integer = ProjectConfig.GetConfigValue("Count", 0)
        ProjectConfig.SaveConfigValue("Count", ncount + 1)
    End Sub

    '启动窗口-避免用户意外关闭程序导致无法使用,已经限制行数的情况下
    Public Sub AnOB10vM5SW2A44K5(ByVal e As Evvivia.ControlEventArgs)
        ' Reads the same Count that AfterOpenProject raises on every project open.
        Dim ncount As Integer = ProjectConfig.GetConfigValue("Count", 0)
        ' The code sits under HKEY_CURRENT_USER\Software\MyAPP in a value named Register plus the
        ' hard disk id, so each disk id has its own entry; CStr turns the default into text when
        ' nothing is stored.
        Dim encrypt As String = CStr(Us.Registry.GetValue("HKEY_CURRENT_USER\Software\MyAPP", "Register" & Us.HardDiskId, ""))
        ' The program counts as registered only when the stored text decrypts, with the same two
        ' keys the register form passes to EncryptText, back to this machine's hard disk id.
        If encrypt > "" AndAlso DecryptText(encrypt, "acbd", "cad") = Us.HardDiskId Then
            e.Form.Close()

        ElseIf ncount < 100 Or ncount = 100 Then
            e.Form.Close()

        Else
            ' Ends the whole project once the trial count is used up and no valid code is stored.
            Syscmd.Project.Exit()
        End If


    End Sub


    '供货商家保存

    Public Sub ANjs4SXXO9hWJeYec(ByVal e As Evvivia.ControlEventArgs)
        ' Writes all pending supplier changes and confirms.
        Us.DataTables("供货商家").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub

    '订单明细只读
    Public Sub AUvviFfBNqMlh12UU(ByVal e As Evvivia.ControlEventArgs)
        '原理为订单明细单元格的值,因为菜单中只能设置定值,变量無效
        If us.Tables("订单表.订单明细表").Current.DataRow.Item("产品类别") = "胶印名片" Then
            ' Only rows whose 产品类别 is exactly 胶印名片 open the editor; any other category, including
            ' an empty one, locks it.
            e.Sender.ReadOnly = BooleanEnum.False

        Else
            e.Sender.ReadOnly = BooleanEnum.True

        End If
    End Sub

    '供货商设置只读-有caption
    Public Sub A1rZhevfhKcK8MG5F(ByVal e As Evvivia.FormEventArgs)
        ' Unlocks the supplier grid when the form opens so rows can be edited.
        us.Tables("供货商家").AllowEdit = True

    End Sub

    '客户信息保存
    Public Sub AuYnMSeZ0HE1PRJX4(ByVal e As Evvivia.ControlEventArgs)
        Us.DataTables("客户表").Save()
        MessageBox.Show("保存成功!", "提醒")
        ' Editing is turned off after saving, so the customer add handlers must switch AllowEdit
        ' on again before the next AddNew.
        us.Tables("客户表").AllowEdit = False
    End Sub

    '数据字典保存-没有文件范围
    Public Sub Ap3DItDwGE09Gdl7F(ByVal e As Evvivia.ControlEventArgs)
        ' Saves 数据字典 with no checks on the rows.
        Us.DataTables("数据字典").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub


    '订单明细查询窗口
    Public Sub Ar7vGMuof2wYhzAhv(ByVal e As Evvivia.ControlEventArgs)
        Dim customer As String
        Dim StartDate As String
        Dim EndDate As String
        ' Each filled box adds one condition and String.Join puts and between them, so a customer
        ' ab plus an end date gives 客户名称 like '%ab%' and 订单日期 <= #end#.
        Dim conditions As List(Of String) = New List(Of String)()
        customer = e.Form.Controls("ComboBox1").text
        StartDate = e.Form.Controls("开始日期").text
        EndDate = e.Form.Controls("结束日期").text
        If customer > "" Then
            ' Single quotes in the customer text are doubled so they stay inside the like literal.
            conditions.Add("客户名称 like '%" & Replace(customer, "'", "''") & "%'")
        End If

        If StartDate > "" Then
            ' The picker text is placed between # marks, which the filter reads as a date; both
            ' ends are inclusive.
            conditions.Add("订单日期 >=  #" & StartDate & "# ")
        End If

        If EndDate > "" Then
            conditions.Add("订单日期 <=  #" & EndDate & "# ")
        End If

        ' With no box filled the joined string is empty, the same value the cancel handlers of
        ' this window assign.
        us.Tables("订单明细查询表").Filter = String.Join(" and ", conditions.ToArray())
        ' The three totals are computed on the grid view right after the new filter is set, so
        ' they are refreshed on every search.
        e.Form.Controls("Label7").Text = us.Tables("订单明细查询表").Compute("Sum(金额)")
        e.Form.Controls("Label8").Text = us.Tables("订单明细查询表").Compute("Sum(成本总价)")
        e.Form.Controls("Label9").Text = us.Tables("订单明细查询表").Compute("Sum(利润)")



    End Sub

    '订单明细表只读
    Public Sub AW6WL4IndCX7PjvqZ(ByVal e As Evvivia.ControlEventArgs)
        ' Same 需要制版 lock rule applied to another editor.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If
    End Sub


    '更改用户
    Public Sub ABLJxKClx3e92ofwA(ByVal e As Evvivia.ControlEventArgs)
        ' SelectedIndex is -1 with nothing selected, in which case no window is opened.
        Dim index As Integer = e.Form.Controls("ListBox1").SelectedIndex
        If index >= 0 Then
            ' The selected name goes into the title of 更改用户, which is the only place
            ' AQhug11pWyBj0UKDm reads the old account name from.
            Us.Forms("更改用户").Text = "更改用户-" & e.Form.Controls("ListBox1").Items(index)
            Us.Forms("更改用户").Open(Integer.MaxValue, Integer.MaxValue)
        End If

    End Sub


    ''' <summary>
    ''' Deletes the current order after a Yes and writes the change at once; with no current order
    ''' nothing happens.
    ''' </summary>
    Public Sub AHUZJIy8Fh6m7BZXo(ByVal e As Evvivia.ControlEventArgs)
        Dim r As Evvivia.Row
        r = us.Tables("订单表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If
        If MessageBox.Show("确认要删除当前订单?", "请确认", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            us.Tables("订单表").Current.Delete()     '删除订单
            us.DataTables("订单表").Save()           '保存订单
            ' 订单明细表 is saved as well, which also writes any other detail edits still pending.
            us.DataTables("订单明细表").Save()           '保存明细
        End If
    End Sub

    ''' <summary>
    ''' Builds a report from the 订单.xls template in Attachments, saves it as Reports\订单.xls, then
    ''' opens that file in Excel through COM for a print preview.
    ''' </summary>
    Public Sub AX7jQ0TZ7yIXo3fsY(ByVal e As Evvivia.ControlEventArgs)
        Dim wb As Evvivia.XLS.Book = New Evvivia.XLS.Book(us.ProjectPath & "Attachments\订单.xls")
        ' The output path is fixed, so each run writes to the same report file.
        Dim FilePath As String = us.ProjectPath & "Reports\订单.xls"
        wb.Build()
        wb.Save(FilePath)
        '预览excel格式
        Dim xlsApp As New Excel.ApplicationClass()
        Dim xlsBook As Excel.Workbook = xlsApp.Workbooks.Open(FilePath)
        Dim xlsSheet As Excel.Worksheet = xlsBook.Worksheets(1)
        ' Excel is made visible before PrintPreview so the preview can be seen; Quit runs once
        ' PrintPreview returns.
        xlsApp.Visible = True
        xlsSheet.PrintPreview()

        ' Clean up
        xlsApp.Quit()

    End Sub

    '订单明细母表只读
    Public Sub ApUntf9PZEztjMVWH(ByVal e As Evvivia.ControlEventArgs)
        ' Opens the editor only for 胶印名片 rows of the current detail line.
        If us.Tables("订单表.订单明细表").Current.DataRow.Item("产品类别") = "胶印名片" Then
            e.Sender.ReadOnly = BooleanEnum.False

        Else
            e.Sender.ReadOnly = BooleanEnum.True

        End If

    End Sub


    '纸张设置保存
    Public Sub A33diVd5DtG2jCLlX(ByVal e As Evvivia.ControlEventArgs)
        ' Saves the paper settings and confirms.
        Us.DataTables("纸张设置").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub



    '订单明细只读
    Public Sub AEupP45R63Z5aV2Wa(ByVal e As Evvivia.ControlEventArgs)
        ' Same 胶印名片 rule: that category unlocks the editor, every other locks it.
        If us.Tables("订单表.订单明细表").Current.DataRow.Item("产品类别") = "胶印名片" Then
            e.Sender.ReadOnly = BooleanEnum.False

        Else
            e.Sender.ReadOnly = BooleanEnum.True

        End If
    End Sub

    '订单表设置只读-- 打开追加窗口时,行不可修改
    Public Sub AnSla0XRmt6OgnINp(ByVal e As Evvivia.FormEventArgs)
        Us.Tables("订单表").Filter = "_Identify is null"     '只展示新增的行
        ' Editing is turned on after the filter has narrowed the grid to rows not yet saved.
        Us.Tables("订单表").AllowEdit = True

    End Sub

    '订单表取消
    Public Sub AWz2JHdTKHrM1AqhO(ByVal e As Evvivia.FormEventArgs)
        ' Both the order and the detail table are rolled back, since rows added in this window may
        ' sit in either; the grid is then locked.
        Us.DataTables("订单表").RejectChanges()
        Us.DataTables("订单明细表").RejectChanges()
        Us.tables("订单表").AllowEdit = False

    End Sub



    '数据字典显示设置
    Public Sub AeLqsczhb50bfI9UL(ByVal e As Evvivia.ControlEventArgs)

        ' Fills the editor's list according to its name: customer names, plate names, supplier
        ' names or process names, each from its own table column.
        Select Case e.Sender.name
            Case "客户名称"
                e.Sender.ComboList = us.datatables("客户表").GetComboListString("客户名称", "", "")
            Case "制版名称"
                e.Sender.ComboList = us.datatables("制版价格表").GetComboListString("制版名称", "", "")
            Case "商家名称"
                e.Sender.ComboList = us.datatables("供货商家").GetComboListString("商家名称", "", "")
            Case "工艺名称"
                e.Sender.ComboList = us.datatables("工艺价格表").GetComboListString("工艺名称", "", "")

        End Select
    End Sub

    '导出为excel
    Public Sub AwFu0nMbdtKnTxbZo(ByVal e As Evvivia.ControlEventArgs)
        ' fields, captions and widths are parallel arrays indexed by the same column number c, so
        ' all three must keep the same length and order.
        Dim fields() As String = {"商家编号", "商家名称", "联系人", "电话", "手机", "QQ", "微信", "电子邮箱", "地址", "主要经营"}
        Dim captions() As String = {"商家编号", "商家名称", "联系人", "电话", "手机", "QQ", "微信", "电子邮箱", "地址", "主要经营"}
        Dim widths() As Integer = {100, 210, 80, 120, 120, 110, 120, 100, 120, 260}
        Dim t As Evvivia.Table
        t = us.Tables("供货商家")
        Dim book As New Evvivia.XLS.Book()
        Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
        ' One date style is shared by every date column of the sheet.
        Dim styleDate As Evvivia.XLS.Style = book.NewStyle

        styleDate.Format = "yyyy-MM-dd"
        Dim c, r As Integer

        ' Row 0 gets the captions and each column its width; columns whose table column is a date
        ' get the yyyy-MM-dd style.
        For c = 0 To fields.Length - 1
            sheet(0, c).Value = captions(c)       '第一行为表头
            sheet.Cols(c).Width = widths(c)
            If t.Cols(fields(c)).IsDate() Then
                sheet.Cols(c).Style = styleDate
            End If
        Next
        ' Table row r goes to sheet row r + 1 because row 0 holds the header, e.g. 3 rows fill
        ' sheet rows 1 to 3.
        For r = 0 To t.Rows.Count - 1       '数据从第二行开始
            For c = 0 To fields.Length - 1
                sheet(r + 1, c).Value = t.Rows(r)(fields(c))
            Next
        Next
        Dim sd As New System.Windows.Forms.SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        ' Nothing is written when the dialog is cancelled; after saving, the file is started
        ' through Evvivia.Process.
        If sd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            book.Save(sd.FileName)
            Dim p As New Evvivia.Process
            p.File = sd.FileName
            p.Start()
        End If
    End Sub

    '用户删除
    Public Sub ASxa9lDikmEmPAclN(ByVal e As Evvivia.ControlEventArgs)

        Dim Lst As WinForm.ListBox = e.Form.Controls("ListBox1")
        ' Without a selected name the handler stops before asking anything.
        If Lst.SelectedIndex < 0 Then            '当前没有选中行
            Exit Sub
        End If

        ' The account listed as 管理员 can never be removed from this window.
        If Lst.SelectedValue = "管理员" Then
            MessageBox.Show("系统默认管理员不可删除!", "重要提示")
            Exit Sub
        End If


        If MessageBox.Show("确认要删除当前用户吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Dim name As String = Lst.SelectedItem     '选种用户名称
            Dim sc As New SQLCommand
            sc.ConnectionName = "Dingdan"
            ' The Users row is deleted by name with quotes doubled; the list entry is removed
            ' after the command, whatever row count it reports.
            sc.CommandText = "Delete From {Users} Where [Name] = '" & Replace(name, "'", "''") & "'"
            sc.ExecuteNonQuery()
            Lst.Items.RemoveAt(Lst.SelectedIndex)
        End If

    End Sub



    '工艺价格保存
    Public Sub Aut03bIYabD7tzNPs(ByVal e As Evvivia.ControlEventArgs)
        ' Saves process prices and confirms.
        Us.DataTables("工艺价格表").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub


    '数据字典
    Public Sub AUv9XOx76Q7WPoUkB(ByVal e As Evvivia.ControlEventArgs)
        ' The UserGroup list is filled from the 部门 column of 数据字典.
        Select Case e.Sender.name
            Case "UserGroup"
                e.Sender.ComboList = Us.DataTables("数据字典").GetComboListString("部门", "", "")
        End Select
    End Sub

    '更改用户-输入框打开下拉菜单
    Public Sub Ag7riImkL4jKmySCr(ByVal e As Evvivia.ControlKeyEventArgs)
        '方向键向下,打开下拉菜单
        If e.KeyCode = Keys.Down Then
            ' OpenDropDown shows the list and e.Cancel keeps the Down key from its usual handling
            ' in the box.
            e.Sender.OpenDropDown()
            e.Cancel = True
        End If
    End Sub


    '删除产品明细
    Public Sub AVyIbN9IPZt3ntLbD(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current paper row after a Yes; with no current row nothing happens.
        Dim r As Row = us.Tables("纸张设置").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            ' The deletion is saved at once, so it cannot be undone by the cancel handlers.
            us.DataTables("纸张设置").Save()
        End If

    End Sub


    '数据窗口增加表中的值
    Public Sub AFYvyQHcmn5xg7EDJ(ByVal e As Evvivia.ControlEventArgs)

        Select Case e.Sender.name
            Case "UserGroup"
                ' Same UserGroup list as above, taken from the 部门 column of 数据字典.
                e.Sender.ComboList = Us.DataTables("数据字典").GetComboListString("部门", "", "")
        End Select
    End Sub


    '订单明细保存
    Public Sub AZssxAM1Tj3E1Wei9(ByVal e As Evvivia.ControlEventArgs)
        ' The details are saved through the relation table first, then the order master table.
        Us.Tables("订单表.订单明细表").Save()
        Us.DataTables("订单表").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub


    '产品采购取消
    Public Sub AKiSx0l6XDnZycH5K(ByVal e As Evvivia.ControlEventArgs)
        ' Drops unsaved purchase detail rows.
        us.DataTables("产品采购明细表").RejectChanges()

    End Sub

    '授权表查询
    Public Sub AMBGQPuc4t0bXZP9k(ByVal e As Evvivia.FormEventArgs)
        Dim strdelete As String
        Dim strBm As String
        Dim TreeView As WinForm.TreeView = e.Form.Controls("TreeView1")
        ' The tree is rebuilt from scratch each time the form loads.
        TreeView.Nodes.Clear()
        ' Group names come from the 用户组 column of 授权表, read by SQLGetValues; an empty name gets no
        ' node.
        Dim groups As List(Of String) = us.DataTables("授权表").SQLGetValues("用户组", "", "")
        For Each groupName In groups
            If groupName = "" Then
                Continue For
            End If
            Dim groupnode As WinForm.TreeNode = TreeView.Nodes.Add(groupName)

            ' strBm collects quoted table names; it restarts for each group but receives the same
            ' tables each time, so after the loop it lists every table except 授权表 and users.
            strBm = "'"
            For Each Table As Evvivia.DataTable In us.DataTables
                Dim TableName As String = Table.Name
                ' Option Compare Text makes these name tests ignore case, so a table called Users
                ' is skipped as well.
                If TableName = "授权表" Or TableName = "users" Then
                    Continue For
                End If
                strBm = strBm & TableName & "','"

                Dim Caption As String = IIf(Table.Caption > "", Table.Caption, Table.Name)
                ' The node Name keeps table+caption, which A9pzhXhowCH6HJ1w0 splits on + to find
                ' the table; the shown Text is then set to the caption alone.
                Dim tablenode As WinForm.TreeNode = groupnode.Nodes.Add(TableName & "+" & Caption)
                tablenode.Text = Caption
            Next
        Next
        If strBm > "" Then
            ' strBm ends as 'A','B',' and trimming the quote and then the comma leaves 'A','B';
            ' with no table added it is just ' and becomes empty, so no delete follows.
            strBm = strBm.TrimEnd("'").TrimEnd(",")
        End If
        If strBm > "" Then
            us.DataTables("授权表").SQLDeleteFor("bm not in(" & strBm & ")")        '将授权表中没有的条目删除,以防止字段有所改变时,数据无法清除
        End If

        ' Second pass: for every table, permission rows whose lm is not one of its present column
        ' names are gathered into one or condition.
        For Each Table As Evvivia.DataTable In us.DataTables
            Dim strLm As String = "'"
            For Each col As Evvivia.Col In us.tables(Table.Name).Cols
                strLm = strLm & col.Name & "','"
            Next
            ' A table without columns leaves only ' which trims to empty, so that table adds no
            ' clause.
            strLm = strLm.TrimEnd("'").TrimEnd(",")
            If strLm > "" Then
                ' Each table adds a clause such as (表名='A' and lm not in('x','y')) or with a
                ' trailing or.
                strdelete = strdelete & "(表名='" & Table.Name & "' and lm not in(" & strLm & ")) or "
            End If
        Next
        If strdelete > "" Then
            ' Strips the trailing or: (a) or  loses the space, then r, then o, then the space,
            ' leaving (a).
            strdelete = strdelete.TrimEnd(" ").TrimEnd("r").TrimEnd("o").TrimEnd(" ")
        End If
        If strdelete > "" Then
            us.DataTables("授权表").SQLDeleteFor(strdelete)
        End If
        ' Only rows whose _identify is null are loaded, which keeps stored permission rows out of
        ' the grid until a table node is clicked and loads one group and table.
        us.DataTables("授权表").LoadFilter = "[_identify] is null"
        us.DataTables("授权表").Load(True, Nothing)

    End Sub

    '授权表保存
    Public Sub AeHP6Z7IjzwxNB3hQ(ByVal e As Evvivia.StripItemEventArgs)
        Dim tv As WinForm.TreeView = e.Form.Controls("TreeView1")
        Select Case e.StripItem.Name
            Case "保存设置"
                ' Writes all pending changes in 授权表, such as the flags set for the loaded group
                ' and table.
                us.DataTables("授权表").Save()
            Case "增加用户组"
                Dim groupname As String

                ' InputValue returns False when the prompt is cancelled, in which case the tree is
                ' left as it was.
                If Not us.InputValue(groupname, "增加用户组", "请输入用户组名称") Then
                    Exit Sub
                End If

                ' The new group is only added to the tree; its 授权表 rows are created once one of
                ' its table nodes is clicked.
                Dim groupnode As WinForm.TreeNode = tv.Nodes.Add(groupname)       '同级

                For Each table As Evvivia.DataTable In us.DataTables()
                    Dim TableName As String = table.Name
                    ' The same two tables are left out here as on form load, so new groups show
                    ' the same children.
                    If TableName = "授权表" Or TableName = "users" Then
                        Continue For
                    End If
                    Dim caption As String = IIf(table.Caption > "", table.Caption, table.Name)
                    Dim tablenode As WinForm.TreeNode = groupnode.Nodes.Add(TableName & "+" & caption)
                    tablenode.Text = caption
                Next

            Case "删除用户组"
                '删除用户结点，还有删除服务器上的数据
                Dim selectedNode As WinForm.TreeNode = tv.SelectedNode       '找树中的位置
                Dim groupname As String
                If Not selectedNode.ParentNode Is Nothing Then   '不是用户组
                    groupname = selectedNode.ParentNode.Name
                    selectedNode.ParentNode.Delete()
                Else
                    groupname = selectedNode.Name
                    selectedNode.Delete()
                End If
                ' Every permission row of that group is deleted on the server, then the grid is
                ' reloaded with the same filter used on form load.
                us.DataTables("授权表").SQLDeleteFor("用户组='" & Replace(groupname, "'", "''") & "'")
                us.DataTables("授权表").LoadFilter = "[_identify] is null"
                us.DataTables("授权表").Load(True, Nothing)
        End Select
    End Sub



    '数据字典删除
    Public Sub A5uLzzyPG7AiWMXUB(ByVal e As Evvivia.ControlEventArgs)
        ' Deletes the current 数据字典 row after a Yes; with no current row nothing happens.
        Dim r As Row = us.Tables("数据字典").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("数据字典").Save()
        End If

    End Sub

    Public Sub AqhkCPKt9n35SRTz6(ByVal e As Evvivia.ControlEventArgs)
        ' Same 需要制版 lock rule: False locks the editor.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If
    End Sub

    '更改密码-密码框打开下拉菜单
    Public Sub ADYsfiz9Jip1i9ILi(ByVal e As Evvivia.ControlKeyEventArgs)
        '方向键向下,打开下拉菜单
        If e.KeyCode = Keys.Down Then
            ' Down opens the list of the password box and is not passed on.
            e.Sender.OpenDropDown()
            e.Cancel = True
        End If
    End Sub


    '纸张设置保存
    Public Sub Ay05H5cKCR722Ylpr(ByVal e As Evvivia.ControlEventArgs)
        ' Saves the paper settings and confirms.
        us.DataTables("纸张设置").Save()
        MessageBox.Show("保存成功!", "提醒")

    End Sub


    '订单明细删除
    Public Sub ADLYLkjJnWtqDy8bS(ByVal e As Evvivia.ControlEventArgs)
        ' Orders in state 已审核 or 已完成 are refused with a message naming the order number and state;
        ' any other state goes on to confirmation.
        If us.Tables("订单表").Current("订单状态") = "已审核" OrElse us.Tables("订单表").Current("订单状态") = "已完成" Then
            MessageBox.Show("订单编号 " & us.Tables("订单表").Current("订单编号") & " " & us.Tables("订单表").Current("订单状态") & " , 不能删除!", "提醒")
        Else

            If MessageBox.Show("确认要删除当前订单?", "请确认", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                us.Tables("订单表").Current.Delete()     '删除订单
                us.DataTables("订单表").Save()           '保存订单
                ' Master and detail tables are both saved right after the delete.
                us.DataTables("订单明细表").Save()           '保存明细
            End If
        End If

    End Sub

    '印刷报价表取消
    Public Sub A3lzgIvZEO6eui3hN(ByVal e As Evvivia.FormEventArgs)
        ' Drops unsaved rows of 印刷报价表.
        Us.DataTables("印刷报价表").RejectChanges()
    End Sub


    '印刷报价表设置只读
    Public Sub AP3rjmsktrnJQFJv9(ByVal e As Evvivia.ControlEventArgs)

        ' 开幅, 开度 and 机台 lists come from columns of the same name in 数据字典, and 纸张名称 from 通用纸张设置.
        Select Case e.Sender.name
            Case "开幅"
                e.Sender.ComboList = Us.DataTables("数据字典").GetComboListString("开幅", "", "")
            Case "纸张名称"
                e.Sender.ComboList = Us.DataTables("通用纸张设置").GetComboListString("纸张名称", "", "")
            Case "开度"
                e.Sender.ComboList = Us.DataTables("数据字典").GetComboListString("开度", "", "")
            Case "机台"
                e.Sender.ComboList = Us.DataTables("数据字典").GetComboListString("机台", "", "")

        End Select

    End Sub

    '订单保存
    Public Sub AbnunHMjUnQk6ghC0(ByVal e As Evvivia.ControlEventArgs)

        ' The five master fields are checked first, then the current detail row; a missing order
        ' row stops the handler without a message.
        Dim r As Row = us.Tables("订单表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If
        Dim ls(4), aa As String
        ls(0) = "客户名称"
        ls(1) = "手机"
        ls(2) = "客户地址"
        ls(3) = "交货日期"
        ls(4) = "结算方式"
        For Each aa In ls
            If us.Tables("订单表").Current.IsNull(aa) Then
                MessageBox.Show(aa & "不能为空!", "提醒")
                Exit Sub
            End If
        Next
        Dim detail As Row = us.Tables("订单表.订单明细表").Current
        ' Without a current detail line the handler stops silently and nothing is saved.
        If detail Is Nothing Then
            Exit Sub
        End If
        ' Only the current detail line is checked for 供货商家 and 成本; other lines are saved as they
        ' are.
        Dim ls1(1), aa1 As String
        ls1(0) = "供货商家"
        ls1(1) = "成本"
        For Each aa1 In ls1
            If us.Tables("订单表.订单明细表").Current.IsNull(aa1) Then
                MessageBox.Show(aa1 & "不能为空!", "提醒")
                Exit Sub
            End If
        Next

        ' The master is written before the details, both through us.DataTables.
        us.DataTables("订单表").Save()              '保存订单母表
        us.DataTables("订单明细表").Save()           '保存明细
        MessageBox.Show("保存成功!", "提醒")
    End Sub

    '产品库存表删除
    Public Sub AkVGtqNuWE04t4tOL(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current purchase row after a Yes and saves at once.
        Dim r As Row = us.Tables("产品采购表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("产品采购表").Save()
        End If

    End Sub


    Public Sub AEbpAKxMw47aCh3gg(ByVal e As Evvivia.ControlEventArgs)
        ' Same 需要制版 lock rule as the other editors.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If
    End Sub


    Public Sub A2uG6RXLJAbJo5xp4(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current paper row after a Yes and saves at once.
        Dim r As Row = us.Tables("纸张设置").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("纸张设置").Save()
        End If

    End Sub


    '主菜单动作
    Public Sub Ao9EHd1gRam4TYAyv(ByVal e As Evvivia.TopicLinkEventArgs)
        ' Each link name opens one form or runs one project command; a name not listed does
        ' nothing.
        Select Case e.Link.Name
            Case "产品分类管理"
                us.Forms("添加/删除分类").Open(Integer.MaxValue, Integer.MaxValue)

            Case "纸张/物料管理"
                us.Forms("纸张管理").Open(Integer.MaxValue, Integer.MaxValue)

            Case "供货商管理"
                us.Forms("供货商管理").Open(Integer.MaxValue, Integer.MaxValue)

            Case "部门管理"
                us.Forms("部门管理").Open(Integer.MaxValue, Integer.MaxValue)

            Case "企业信息设置"
                us.Forms("公司信息").Open(Integer.MaxValue, Integer.MaxValue)

            Case "新增订单"
                us.Forms("新增订单").Open(Integer.MaxValue, Integer.MaxValue)

            Case "订单管理"
                us.Forms("订单管理").Open(Integer.MaxValue, Integer.MaxValue)

            Case "订单明细管理"
                us.Forms("订单明细").Open(Integer.MaxValue, Integer.MaxValue)

            Case "制版管理"
                us.Forms("制版").Open(Integer.MaxValue, Integer.MaxValue)

            Case "工艺管理"
                us.Forms("工艺").Open(Integer.MaxValue, Integer.MaxValue)


            Case "新增采购订单"
                us.Forms("产品采购").Open(Integer.MaxValue, Integer.MaxValue)

            Case "采购订单管理"
                us.Forms("采购管理").Open(Integer.MaxValue, Integer.MaxValue)

            Case "添加客户"
                us.Forms("添加客户").Open(Integer.MaxValue, Integer.MaxValue)

            Case "管理客户"
                us.Forms("客户管理").Open(Integer.MaxValue, Integer.MaxValue)

            Case "用户管理"
                us.Forms("用户管理").Open(Integer.MaxValue, Integer.MaxValue)

            Case "修改密码"
                us.Forms("修改密码").Open(Integer.MaxValue, Integer.MaxValue)


            Case "系统更新"
                ' Starts the project update without a prompt; the button handler AmxGZLe9Zn1QHJjc2
                ' asks first.
                Syscmd.Project.Update()
            Case "系统注册"
                ' Uses the same registry value and check as the start window, so a registered
                ' machine only gets a message.
                Dim encrypt As String = CStr(us.Registry.GetValue("HKEY_CURRENT_USER\Software\MyAPP", "Register" & us.HardDiskId, ""))
                If encrypt > "" AndAlso DecryptText(encrypt, "acbd", "cad") = us.HardDiskId Then
                    MessageBox.Show("软件已注册! 谢放心使用^-^!", "提示")
                Else
                    ' Unregistered machines get the register window, whose load handler shows the
                    ' remaining trial count.
                    Us.Forms("注册").Open(Integer.MaxValue, Integer.MaxValue)
                End If
        End Select
    End Sub


    '使窗口只有一个展开
    Public Sub A685iwkvvGqH69WXz(ByVal e As Evvivia.TopicPageEventArgs)
        ' Every page other than the one in the event is collapsed, so only one page stays open.
        Dim tb As WinForm.TopicBar = e.Form.Controls("TopicBar1")
        For Each page As WinForm.TopicPage In tb.Pages
            If page.Name <> e.Page.Name Then
                page.Collapsed = True
            End If
        Next
    End Sub


    Public Sub AF2iIZAZdPX7znlJL(ByVal e As Evvivia.ControlEventArgs)
        With us.Tables("客户表")
            ' After a cancel the cursor may rest on a row still marked Added; moving Position
            ' forward one row leaves it, e.g. from 4 to 5.
            If Not .Current Is Nothing AndAlso .Current.DataRow.RowState = Evvivia.DataRowState.Added Then        '取消后,光标在新增行
                .Position += 1              '光标不在新增行
            End If
        End With
    End Sub


    '订单信息窗口
    Public Sub AlP8fqiP1PxkTIlps(ByVal e As Evvivia.FormEventArgs)
        ' The order grid is locked and both pickers start at today, so a search run at once covers
        ' only today's orders.
        us.Tables("订单表").AllowEdit = False
        Dim StartDate As WinForm.DateTimePicker = e.Form.Controls("开始日期")
        StartDate.Value = Date.Today
        Dim EndDate As WinForm.DateTimePicker = e.Form.Controls("结束日期")
        EndDate.Value = Date.Today

    End Sub

    Public Sub At3QJQiDeYBBHDYtm(ByVal e As Evvivia.ControlEventArgs)
        Select Case e.Sender.name
            Case "客户名称"
                ' The 客户名称 list is taken from the names already used in 订单表, not from 客户表.
                e.Sender.ComboList = us.datatables("订单表").GetComboListString("客户名称", "", "")

        End Select
    End Sub

    '删除工艺明细
    Public Sub AgbXqegZHBkVzr7FK(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current process row after a Yes and saves at once.
        Dim r As Row = us.Tables("工艺价格表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If

        If MessageBox.Show("确认要删除当前工艺信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("工艺价格表").Save()
        End If
    End Sub

    Public Sub ADY5KWisCE1BEiEke(ByVal e As Evvivia.ControlEventArgs)
        ' Same template report and Excel preview as the other order print buttons.
        Dim wb As Evvivia.XLS.Book = New Evvivia.XLS.Book(us.ProjectPath & "Attachments\订单.xls")
        Dim FilePath As String = us.ProjectPath & "Reports\订单.xls"
        wb.Build()
        wb.Save(FilePath)
        '预览excel格式
        Dim xlsApp As New Excel.ApplicationClass()
        Dim xlsBook As Excel.Workbook = xlsApp.Workbooks.Open(FilePath)
        Dim xlsSheet As Excel.Worksheet = xlsBook.Worksheets(1)
        xlsApp.Visible = True
        xlsSheet.PrintPreview()

        ' Clean up
        xlsApp.Quit()

    End Sub
    Public Sub AImE6Ik3oHcAVMO6Y(ByVal e As Evvivia.ControlKeyEventArgs)
        '方向键向下,打开下拉菜单
        If e.KeyCode = Keys.Down Then
            ' Down opens the list and e.Cancel stops the key's usual handling.
            e.Sender.OpenDropDown()
            e.Cancel = True
        End If
    End Sub


    Public Sub AoHx40W4c8oBV4eeL(ByVal e As Evvivia.ControlEventArgs)
        ' Only 胶印名片 rows unlock the editor.
        If us.Tables("订单表.订单明细表").Current.DataRow.Item("产品类别") = "胶印名片" Then
            e.Sender.ReadOnly = BooleanEnum.False

        Else
            e.Sender.ReadOnly = BooleanEnum.True

        End If
    End Sub
    '密码修改
    Public Sub Adw4uXVkZtd0an6Uo(ByVal e As Evvivia.ControlEventArgs)
        Dim name As String
        Dim ss() As String
        Dim group, old, psw, roles As String
        Dim sc As New SQLCommand
        name = e.Form.Controls("UserName").Value        '输入的用户名
        group = e.Form.Controls("UserGroup").Value      '用户分组
        roles = e.Form.Controls("UserRoles").Value      '用户权限
        psw = e.Form.Controls("PassWord").Value        '密码
        ss = e.Form.Text.Split("-")                     '文本
        ' old is the typed name itself, so the update finds the account by the entered name and
        ' cannot rename it.
        old = name                                      '选中的用户
        sc.ConnectionName = "Dingdan"
        ' The new password is stored as MD5, the same form the add-user handler writes.
        psw = MD5Encrypt(psw)           '密码转md5

        ' Here roles are required as well as name and group.
        If name = "" OrElse group = "" OrElse roles = "" Then
            MessageBox.Show("请输入用户名和用户分组!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        '更新密码数据
        sc.CommandText = "Update {Users} Set [Name] = '" & Replace(name, "'", "''") & "',[Group] = '" & Replace(group, "'", "''") & "',[Roles] = '" & Replace(roles, "'", "''")
        ' Name, group, roles and password are all written; the name stays the same because it is
        ' also the key.
        sc.CommandText = sc.CommandText & "', [Password] = '" & psw & "' Where [Name]= '" & Replace(old, "'", "''") & "'"


        If sc.ExecuteNonQuery = 1 Then
            If Us.Forms("用户管理").Opened Then
                Dim lb As Object = Us.Forms("用户管理").Controls("ListBox1")
                ' When 用户管理 is open, its selected entry is overwritten with the same name.
                lb.Items(lb.SelectedIndex) = name

            End If
            MessageBox.Show("密码更改成功!", "提示")
            e.Form.Close()
        Else
            ' Zero or several updated rows count as failure and the window stays open.
            MessageBox.Show("密码更改失败!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
    End Sub

    Public Sub ACLIGweuKxEPi9wZq(ByVal e As Evvivia.FormEventArgs)
        ' Editing is turned on before AddNew because the customer save handlers lock the grid.
        Us.Tables("客户表").AllowEdit = True
        Us.Tables("客户表").AddNew()
    End Sub

    '客户窗口取消
    Public Sub AOUMBl6LqwTnuevmO(ByVal e As Evvivia.FormEventArgs)
        ' Drops unsaved customer rows and leaves editing on.
        Us.DataTables("客户表").RejectChanges()
        Us.Tables("客户表").AllowEdit = True

    End Sub


    '订单明细点中行时不可改允许二行以上列表使用
    Public Sub A99lteeYZ9n4lbApE(ByVal e As Evvivia.ControlEventArgs)
        ' Only 胶印名片 rows unlock the editor.
        If us.Tables("订单表.订单明细表").Current.DataRow.Item("产品类别") = "胶印名片" Then
            e.Sender.ReadOnly = BooleanEnum.False

        Else
            e.Sender.ReadOnly = BooleanEnum.True

        End If
    End Sub

    Public Sub A3SpayHWtZ8JzgV8L(ByVal e As Evvivia.FormEventArgs)
        ' Drops unsaved rows of 产品分类表.
        Us.DataTables("产品分类表").RejectChanges()
    End Sub

    Public Sub AM8Xz4t4iokUL7c5G(ByVal e As Evvivia.ControlEventArgs)
        ' Sums 金额 over the whole 订单明细表 data table, not a filtered view, and shows it in the output
        ' window.
        Dim t As Evvivia.DataTable = us.DataTables("订单明细表")
        Dim d As Double = t.Compute("Sum(金额)")
        Evvivia.Output.Show("金额:" & d)
    End Sub

    Public Sub AmxGZLe9Zn1QHJjc2(ByVal e As Evvivia.ControlEventArgs)
        ' The update runs only after Yes; the window closes either way.
        Dim answer As DialogResult = MessageBox.Show("升级前请先保存相关数据,以免造成数据丢失", "重要提醒", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If answer = Windows.Forms.DialogResult.Yes Then
            Syscmd.Project.Update(True, False)
        End If
        e.Form.Close()

    End Sub

    '订单查询-取消
    Public Sub A20m9lOd2dyMtRH2v(ByVal e As Evvivia.ControlEventArgs)
        ' Clearing the filter and all three boxes returns the query to every row.
        us.Tables("订单明细查询表").Filter = ""
        e.Form.Controls("ComboBox1").Value = Nothing
        e.Form.Controls("开始日期").Value = Nothing
        e.Form.Controls("结束日期").Value = Nothing
        ' Totals are recomputed after the filter is cleared, so the labels show the sums for all
        ' rows.
        e.Form.Controls("Label7").Text = Us.Tables("订单明细查询表").Compute("Sum(金额)")
        e.Form.Controls("Label8").Text = Us.Tables("订单明细查询表").Compute("Sum(成本总价)")
        e.Form.Controls("Label9").Text = Us.Tables("订单明细查询表").Compute("Sum(利润)")

    End Sub


    Public Sub A0Iealli3ucdbXgQ8(ByVal e As Evvivia.ControlEventArgs)

        ' Same 需要制版 lock rule.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True       '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False        '可修改

        End If
    End Sub


    Public Sub Av7zo6cwqR5fQFuKO(ByVal e As Evvivia.ControlEventArgs)
        ' Adds a blank supplier row.
        us.Tables("供货商家").AddNew()
    End Sub

    '采购订单新增
    Public Sub A3Tp1lm0CAX2MEHjd(ByVal e As Evvivia.ControlEventArgs)
        ' A purchase detail can only be added under an existing purchase whose 供货商家 is set.
        If us.Tables("产品采购表").Current Is Nothing Then
            MessageBox.Show("您还没有新增采购信息!", "提示")
            Exit Sub
        End If
        ' A one-element list keeps the same loop shape as the order checks.
        Dim ListNull(0), aa As String

        ListNull(0) = "供货商家"
        For Each aa In ListNull
            If us.tables("产品采购表").Current.IsNull(aa) Then
                MessageBox.Show("供货商家不能为空!", "提醒")
                Exit Sub

            End If
        Next
        ' AddNew on the relation table ties the new detail to the current purchase.
        us.Tables("产品采购表.产品采购明细表").AddNew()


    End Sub

    Public Sub AW5BpJRzSJNHjuKbr(ByVal e As Evvivia.ControlEventArgs)
        ' Closes the window; unsaved rows are left to the form's own close handlers.
        e.Form.Close()
    End Sub

    Public Sub ASeLxldaAzjF3s305(ByVal e As Evvivia.ControlEventArgs)
        ' Same template report and Excel preview as the other print buttons.
        Dim wb As Evvivia.XLS.Book = New Evvivia.XLS.Book(us.ProjectPath & "Attachments\订单.xls")
        Dim FilePath As String = us.ProjectPath & "Reports\订单.xls"
        wb.Build()
        wb.Save(FilePath)
        '预览excel格式
        Dim xlsApp As New Excel.ApplicationClass()
        Dim xlsBook As Excel.Workbook = xlsApp.Workbooks.Open(FilePath)
        Dim xlsSheet As Excel.Worksheet = xlsBook.Worksheets(1)
        xlsApp.Visible = True
        xlsSheet.PrintPreview()

        ' Clean up
        xlsApp.Quit()
    End Sub

    Public Sub AvckI7HMHpydA1say(ByVal e As Evvivia.ControlEventArgs)
        ' Adds a blank purchase row.
        us.Tables("产品采购表").AddNew()
    End Sub

    Public Sub AKX1oC06rHPjEdImg(ByVal e As Evvivia.ControlEventArgs)
        ' Saves purchase details through the relation table only.
        Us.Tables("产品采购表.产品采购明细表").Save()
        MessageBox.Show("保成成功!", "提醒")
    End Sub


    Public Sub ANX3Sx2AYw9F0xeFq(ByVal e As Evvivia.ControlEventArgs)
        ' Opens the new-order window.
        Us.forms("新增订单").open(Integer.MaxValue, Integer.MaxValue)
    End Sub


    '订单生成金额
    Public Sub AkhLLz4yfqGPF7r4M(ByVal e As Evvivia.ControlEventArgs)
        Dim t As Evvivia.DataTable = us.DataTables("订单明细表")
        ' Sums 金额 over the whole detail data table and shows the result.
        Dim d As Double = t.Compute("Sum(金额)")
        Evvivia.Output.Show("金额:" & d)

    End Sub

    Public Sub AMXGsr9G9KnHxP4kx(ByVal e As Evvivia.ControlEventArgs)
        ' Closes the window.
        e.Form.Close()
    End Sub

    '产品采购删除
    Public Sub A0EUDWXvJGUx5Maia(ByVal e As Evvivia.ControlEventArgs)
        ' Deletes the current purchase row after a Yes and saves at once.
        Dim r As Row = us.Tables("产品采购表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("产品采购表").Save()
        End If
    End Sub


    '订单保存
    Public Sub AlPGfvdZzsv50CNTL(ByVal e As Evvivia.ControlEventArgs)

        ' Same checks and save order as the other order save buttons: master fields, current
        ' detail, its supplier and cost.
        Dim r As Row = us.Tables("订单表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If

        Dim ls(4), aa As String
        ls(0) = "客户名称"
        ls(1) = "手机"
        ls(2) = "客户地址"
        ls(3) = "交货日期"
        ls(4) = "结算方式"
        For Each aa In ls
            If us.Tables("订单表").Current.IsNull(aa) Then
                MessageBox.Show(aa & "不能为空!", "提醒")
                Exit Sub
            End If
        Next

        Dim detail As Row = us.Tables("订单表.订单明细表").Current
        If detail Is Nothing Then
            Exit Sub
        End If
        Dim ls1(1), aa1 As String
        ls1(0) = "供货商家"
        ls1(1) = "成本"
        For Each aa1 In ls1
            If us.Tables("订单表.订单明细表").Current.IsNull(aa1) Then
                MessageBox.Show(aa1 & "不能为空!", "提醒")
                Exit Sub
            End If
        Next
        ' The master is written before the details.
        us.DataTables("订单表").Save()              '保存订单母表
        us.DataTables("订单明细表").Save()           '保存明细
        MessageBox.Show("保存成功!", "提醒")


    End Sub


    Public Sub AVGnXhstimWkkA0lg(ByVal e As Evvivia.FormEventArgs)
        ' Fills the three total labels when the query window opens, before any filter is set.
        e.Form.Controls("Label7").Text = Us.Tables("订单明细查询表").Compute("Sum(金额)")
        e.Form.Controls("Label8").Text = Us.Tables("订单明细查询表").Compute("Sum(成本总价)")
        e.Form.Controls("Label9").Text = Us.Tables("订单明细查询表").Compute("Sum(利润)")

    End Sub

    Public Sub ANwCWHqx9X1gGSuwU(ByVal e As Evvivia.ControlEventArgs)
        ' Same template report and Excel preview.
        Dim wb As Evvivia.XLS.Book = New Evvivia.XLS.Book(us.ProjectPath & "Attachments\订单.xls")
        Dim FilePath As String = us.ProjectPath & "Reports\订单.xls"
        wb.Build()
        wb.Save(FilePath)
        '预览excel格式
        Dim xlsApp As New Excel.ApplicationClass()
        Dim xlsBook As Excel.Workbook = xlsApp.Workbooks.Open(FilePath)
        Dim xlsSheet As Excel.Worksheet = xlsBook.Worksheets(1)
        xlsApp.Visible = True
        xlsSheet.PrintPreview()

        ' Clean up
        xlsApp.Quit()


    End Sub

    '产品采购查询
    Public Sub AE0Sk7uGZU6dG3dC4(ByVal e As Evvivia.ControlEventArgs)

        Dim supplier As String
        Dim StartDate As String
        Dim EndDate As String
        ' Each filled box adds one condition, joined with and; dates are inclusive on both ends.
        Dim conditions As List(Of String) = New List(Of String)()
        supplier = e.Form.Controls("ComboBox1").text
        StartDate = e.Form.Controls("开始日期").text
        EndDate = e.Form.Controls("结束日期").text
        If supplier > "" Then
            ' Quotes in the supplier text are doubled so they stay inside the like literal.
            conditions.Add("供货商家 like '%" & Replace(supplier, "'", "''") & "%'")
        End If

        If StartDate > "" Then
            conditions.Add("采购日期 >=  #" & StartDate & "# ")
        End If

        If EndDate > "" Then
            conditions.Add("采购日期 <=  #" & EndDate & "# ")
        End If

        ' Only 金额 is summed here, into Label7.
        us.Tables("产品采购明细查询表").Filter = String.Join(" and ", conditions.ToArray())
        e.Form.Controls("Label7").Text = us.Tables("产品采购明细查询表").Compute("Sum(金额)")

    End Sub
    '数据字典保存
    Public Sub AcP04cW4cEhA8jffl(ByVal e As Evvivia.ControlEventArgs)
        ' Saves 数据字典 and confirms.
        Us.DataTables("数据字典").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub


    '采购订单明细窗口设置只读
    Public Sub AbeNuOx9WyASBqeUc(ByVal e As Evvivia.FormEventArgs)
        ' Locks editing of 产品采购表 at the data-table level.
        Us.DataTables("产品采购表").AllowEdit = False
    End Sub
    '采购订单设置可读
    Public Sub Au5bfhIFISIy5Cs90(ByVal e As Evvivia.FormEventArgs)
        ' Rolls back purchase details and stock and unlocks 产品采购表 again.
        Us.DataTables("产品采购明细表").RejectChanges()
        Us.DataTables("产品库存表").RejectChanges()
        Us.DataTables("产品采购表").AllowEdit = True

    End Sub


    Public Sub AlpOl2jDJTKCS7cEl(ByVal e As Evvivia.ControlEventArgs)

        Select Case e.Sender.name
            Case "ComboBox1"
                ' ComboBox1 lists supplier names from 供货商家.
                e.Sender.ComboList = Us.DataTables("供货商家").GetComboListString("商家名称", "", "")
        End Select
    End Sub

    '订单查询
    Public Sub AN01qOr1jalw6B5wq(ByVal e As Evvivia.ControlEventArgs)
        Dim customer As String
        Dim StartDate As String
        Dim EndDate As String
        Dim conditions As List(Of String) = New List(Of String)()

        ' Same search as the detail query window, but the customer box here is named 客户名称.
        customer = e.Form.Controls("客户名称").text
        StartDate = e.Form.Controls("开始日期").text
        EndDate = e.Form.Controls("结束日期").text
        If customer > "" Then
            conditions.Add("客户名称 like '%" & Replace(customer, "'", "''") & "%'")
        End If

        If StartDate > "" Then
            conditions.Add("订单日期 >=  #" & StartDate & "# ")
        End If

        If EndDate > "" Then
            conditions.Add("订单日期 <=  #" & EndDate & "# ")
        End If
        ' With no box filled the joined filter is empty text.
        us.Tables("订单明细查询表").Filter = String.Join(" and ", conditions.ToArray())
        ' Totals are computed on the grid view right after the filter changes.
        e.Form.Controls("Label7").Text = us.Tables("订单明细查询表").Compute("Sum(金额)")
        e.Form.Controls("Label8").Text = us.Tables("订单明细查询表").Compute("Sum(成本总价)")
        e.Form.Controls("Label9").Text = us.Tables("订单明细查询表").Compute("Sum(利润)")

    End Sub
    Public Sub AVrV4xPbHQmDtYDII(ByVal e As Evvivia.ControlEventArgs)
        ' Same 需要制版 lock rule.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If

    End Sub


    Public Sub AYeM1qJEwwBxmsQkx(ByVal e As Evvivia.FormEventArgs)
        ' Unlocks the paper grid when the form opens.
        us.Tables("纸张设置").AllowEdit = True
    End Sub


    '纸张设置取消
    Public Sub AW9zSMouhmnGiqzeK(ByVal e As Evvivia.FormEventArgs)
        ' Drops unsaved paper rows without locking the grid.
        us.DataTables("纸张设置").RejectChanges()

    End Sub


    '纸张设置只读
    Public Sub AvfSJfXtPygnTA33I(ByVal e As Evvivia.ControlEventArgs)
        Select Case e.Sender.name
            Case "产品类别"
                ' 产品类别 list from 产品分类表.
                e.Sender.ComboList = us.datatables("产品分类表").GetComboListString("产品类别", "", "")

        End Select
    End Sub


    '订单明细删除
    Public Sub ASBPK3VE7SgerOCaB(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current detail line after a Yes and saves at once.
        Dim r As Row = us.Tables("订单表.订单明细表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("订单明细表").Save()
        End If

    End Sub
    '采购订单明细保存
    Public Sub APSMpkez0MuiyV8T3(ByVal e As Evvivia.ControlEventArgs)
        ' Saves purchase details through the relation table.
        Us.Tables("产品采购表.产品采购明细表").Save()
        MessageBox.Show("保成成功!", "提醒")
    End Sub

    '定单信息需求录入完成才可新增行
    Public Sub ACbeALXvu0xLkBLD6(ByVal e As Evvivia.ControlEventArgs)
        '当前行录入录入完成才可新增行
        If us.Tables("订单表").Current Is Nothing Then
            ' Without a current order nothing can be added.
            MessageBox.Show("您还没有新增订单!", "提示")
            Exit Sub
        End If
        ' Same four master fields as the other add-detail handler; the first empty one is
        ' reported.
        Dim ls(3), aa As String
        ls(0) = "客户名称"
        ls(1) = "联系人"
        ls(2) = "手机"
        ls(3) = "提货方式"

        For Each aa In ls
            If us.Tables("订单表").Current.IsNull(aa) Then
                MessageBox.Show(aa & "不能为空!", "提醒")
                Exit Sub
            End If
        Next
        ' The detail row is created under the current order.
        us.Tables("订单表.订单明细表").AddNew()

    End Sub

    '供货商设置删除
    Public Sub AvGk6xnMLFIUHJXPv(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current supplier after a Yes and saves at once.
        Dim r As Row = us.Tables("供货商家").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If
        If MessageBox.Show("确认要删除当前供货商信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("供货商家").Save()
        End If

    End Sub
    '产品分类删除
    Public Sub Adr3VuQgu7Lu9hQjD(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current category after a Yes and saves at once.
        Dim r As Row = us.Tables("产品分类表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("产品分类表").Save()
        End If
    End Sub


    Public Sub AUOpfdipFw3Nzl31j(ByVal e As Evvivia.ControlEventArgs)

        ' Same checks and save order as the other order save buttons.
        Dim r As Row = us.Tables("订单表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If

        Dim ls(4), aa As String
        ls(0) = "客户名称"
        ls(1) = "手机"
        ls(2) = "客户地址"
        ls(3) = "交货日期"
        ls(4) = "结算方式"
        For Each aa In ls
            If us.Tables("订单表").Current.IsNull(aa) Then
                MessageBox.Show(aa & "不能为空!", "提醒")
                Exit Sub
            End If
        Next

        Dim detail As Row = us.Tables("订单表.订单明细表").Current
        If detail Is Nothing Then
            Exit Sub
        End If
        Dim ls1(1), aa1 As String
        ls1(0) = "供货商家"
        ls1(1) = "成本"
        For Each aa1 In ls1
            If us.Tables("订单表.订单明细表").Current.IsNull(aa1) Then
                MessageBox.Show(aa1 & "不能为空!", "提醒")
                Exit Sub
            End If
        Next

        ' The master is written before the details.
        us.DataTables("订单表").Save()              '保存订单母表
        us.DataTables("订单明细表").Save()           '保存明细
        MessageBox.Show("保存成功!", "提醒")
    End Sub

    '采购订单明细窗口取消
    Public Sub A5MAUJxTleutPgHjl(ByVal e As Evvivia.FormEventArgs)
        ' Closes the purchase detail window.
        e.Form.Close()

    End Sub

    '采购窗口设置过滤器
    Public Sub A8Pm6KMRtW0CwlfeQ(ByVal e As Evvivia.FormEventArgs)
        Us.tables("产品采购表").Filter = "_Identify is null"     '只展示新增的行

    End Sub

    '采购订单设置可读
    Public Sub AkTceEshvItinDHta(ByVal e As Evvivia.FormEventArgs)
        ' Rolls back purchase details and stock without changing edit rights.
        Us.DataTables("产品采购明细表").RejectChanges()
        Us.DataTables("产品库存表").RejectChanges()
    End Sub

    '供应商库存查询
    Public Sub A5URMSU8b26YCEW3O(ByVal e As Evvivia.ControlEventArgs)

        Select Case e.Sender.name
            Case "ComboBox1"
                ' ComboBox1 lists supplier names.
                e.Sender.ComboList = Us.DataTables("供货商家").GetComboListString("商家名称", "", "")
        End Select
    End Sub

    Public Sub AuekFQ7A7k5bvfL0g(ByVal e As Evvivia.ControlEventArgs)
        ' Exports 18 columns of 订单明细查询表; every entry of fields must be a column of that table,
        ' since t.Cols is indexed by it.
        Dim t As Evvivia.Table = Us.Tables("订单明细查询表")
        '设置列名
        Dim fields() As String = {"客户名称", "订单编号", "产品编号", "产品类别", "印品名称", "纸张名称", "产品规格", "数量", "单位", "单价", "印色", "印色单价", "制版类型", "制版费用", "工艺名称", "后期价格", "订单金额", "订单日期"}
        ' Captions differ from field names for 单价 and 印色, giving the sheet header extra wording.
        Dim captions() As String = {"客户名称", "订单编号", "产品编号", "产品类别", "印品名称", "纸张名称", "产品规格", "数量", "单位", "单价(纸价)", "印色(双面)", "印色单价", "制版类型", "制版费用", "工艺名称", "后期价格", "订单金额", "订单日期"}
        Dim widths() As Integer = {180, 100, 60, 80, 120, 180, 80, 80, 80, 80, 80, 80, 180, 80, 80, 80, 80, 120}

        Dim book As New Evvivia.XLS.Book()
        Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
        Dim styleDate As Evvivia.XLS.Style = book.NewStyle

        styleDate.Format = "yyyy-MM-dd"

        Dim c, r As Integer

        ' Header row, widths and date style are set per column before the data rows.
        For c = 0 To fields.Length - 1
            sheet(0, c).Value = captions(c)       '第一行为表头
            sheet.Cols(c).Width = widths(c)
            If t.Cols(fields(c)).IsDate() Then
                sheet.Cols(c).Style = styleDate
            End If
        Next
        ' Table row r goes to sheet row r + 1 below the header.
        For r = 0 To t.Rows.Count - 1       '数据从第二行开始
            For c = 0 To fields.Length - 1
                sheet(r + 1, c).Value = t.Rows(r)(fields(c))
            Next
        Next
        Dim sd As New System.Windows.Forms.SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        ' Cancelling the dialog writes nothing; otherwise the saved file is started.
        If sd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            book.Save(sd.FileName)
            Dim p As New Evvivia.Process
            p.File = sd.FileName
            p.Start()
        End If
    End Sub


    '供应商库存查询取消
    Public Sub AsjRUXQcTXQNAloVu(ByVal e As Evvivia.ControlEventArgs)
        ' Clears the supplier filter and the search box.
        us.Tables("供货商家").Filter = ""
        e.Form.Controls("ComboBox1").Value = Nothing
    End Sub

    '订单明细只读
    Public Sub AcsDcff3tnzj52eRJ(ByVal e As Evvivia.ControlEventArgs)
        ' Only 胶印名片 rows unlock the editor.
        If us.Tables("订单表.订单明细表").Current.DataRow.Item("产品类别") = "胶印名片" Then
            e.Sender.ReadOnly = BooleanEnum.False

        Else
            e.Sender.ReadOnly = BooleanEnum.True

        End If
    End Sub


    Public Sub AQAlVgvDKzri20Gfu(ByVal e As Evvivia.ControlEventArgs)
        ' Closes the window.
        e.Form.Close()

    End Sub

    '数据字典


    Public Sub AXVKzEriuGyym0FeA(ByVal e As Evvivia.ControlEventArgs)
        ' Adds a blank 数据字典 row.
        us.Tables("数据字典").AddNew()                          '新增一行记录
    End Sub

    '印刷报价表新增明细行，制版价格:0时为不需要制版,此时单元格为只读状态，>0为需要制版,状态为可修改

    Public Sub AMewROtk4m4JiKO9Z(ByVal e As Evvivia.ControlEventArgs)
        ' Same 需要制版 lock rule.
        If us.Tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If
    End Sub
    '添加供应商

    Public Sub AVayutbSZiFcsWzJD(ByVal e As Evvivia.ControlEventArgs)
        ' Opens the add-supplier window.
        us.Forms("添加供货商").Open(Integer.MaxValue, Integer.MaxValue)

    End Sub
    '添加用户界面
    Public Sub ARJDTCVgZQjr834QU(ByVal e As Evvivia.FormEventArgs)
        Dim sc As New SQLCommand                                  '程新建SQL语句
        ' UserName is filled with the distinct names already stored in Users.
        Dim list As WinForm.ComboBox = e.Form.Controls("UserName")        '混合列表框
        sc.ConnectionName = "Dingdan"
        sc.CommandText = "SELECT DISTINCT Name From {Users}"      '查询数据库中已有的用户
        Dim dt As Evvivia.DataTable = sc.ExecuteReader(False)
        For Each r As Evvivia.DataRow In dt.DataRows
            list.Items.Add(r("Name"))
        Next
        ' The first name is selected at once, and the window is shown without its title bar.
        list.SelectedIndex = 0                                     '设置列表框选中第一个值
        '隐藏窗口标题栏
        e.Form.BaseForm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    End Sub

    Public Sub AQRutr1rlnWGCdIVD(ByVal e As Evvivia.ControlEventArgs)
        ' Closes the window.
        e.Form.Close()
    End Sub

    '项目注册窗口
    Public Sub ATEOaliMsm69EHACo(ByVal e As Evvivia.ControlEventArgs)
        '判断
        If e.Form.Controls("TextBox2").Text = EncryptText(e.Form.Controls("TextBox1").Text, "acbd", "cad") Then
            ' The code in TextBox2 is accepted only when it equals EncryptText of the id in
            ' TextBox1 with the fixed keys, then stored under the same registry value the start
            ' window reads; & "" turns Nothing into text.
            Us.Registry.SetValue("HKEY_CURRENT_USER\Software\MyAPP", "Register" & us.HardDiskId, e.Form.Controls("TextBox2").Value & "")
            MessageBox.Show("注册成功,感谢您的使用!")
            e.Form.Close()

        Else
            ' A wrong code leaves the window open and stores nothing.
            MessageBox.Show("注册码错误,请重新输入")

        End If
    End Sub
    Public Sub AUYWhk2NAKMoPjDkw(ByVal e As Evvivia.ControlEventArgs)
        ' Opens the add-customer window.
        Us.Forms("添加客户").Open(Integer.MaxValue, Integer.MaxValue)

    End Sub

    Public Sub Aqo3P3gO6a0HFmCmL(ByVal e As Evvivia.ControlEventArgs)
        ' Clears the paper filter so all rows show.
        us.Tables("纸张设置").Filter = ""

    End Sub


    '打开窗口创建过滤器
    Public Sub Aewna3HRXpi3VOHl5(ByVal e As Evvivia.FormEventArgs)
        ' The paper grid opens with no filter.
        us.Tables("纸张设置").Filter = ""
    End Sub


    Public Sub Ag2tVAPZljx4PbgS1(ByVal e As Evvivia.FormEventArgs)
        Dim sc As New SQLCommand
        Dim DT As Evvivia.DataTable
        ' Fills ListBox1 with the distinct user names from Users.
        Dim list As WinForm.ListBox = e.Form.Controls("ListBox1")        '混合列表框
        sc.ConnectionName = "Dingdan"
        sc.CommandText = "SELECT DISTINCT Name From {Users}"
        DT = sc.ExecuteReader(False)
        For Each r As Evvivia.DataRow In DT.DataRows
            list.Items.Add(r("Name"))
        Next
        ' The first name is selected only when at least one exists, so an empty Users table leaves
        ' no selection.
        If list.Items.Count > 0 Then
            list.SelectedIndex = 0
        End If

    End Sub

    Public Sub AzRJkFA1XZoxVZJFf(ByVal e As Evvivia.ControlEventArgs)
        ' Saves suppliers and confirms.
        us.DataTables("供货商家").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub

    '订单添加完金额
    Public Sub AcSN2xgOF1XHmXAVm(ByVal e As Evvivia.ControlEventArgs)
        Dim t As Evvivia.DataTable = us.DataTables("订单明细表")
        ' Sums 金额 over the whole detail data table and shows it.
        Dim d As Double = t.Compute("Sum(金额)")
        Evvivia.Output.Show("金额:" & d)
    End Sub

    Public Sub AOxBXx2RMxIHJAHWc(ByVal e As Evvivia.ControlEventArgs)
        With us.Tables("产品采购表")
            ' When the current purchase row is still marked Added the cursor moves back one row,
            ' e.g. from 4 to 3.
            If Not .Current Is Nothing AndAlso .Current.DataRow.RowState = Evvivia.DataRowState.Added Then        '取消后,光标在新增行
                .Position -= 1          '光标不在新增行
            End If
        End With


    End Sub

    Public Sub Afmdyybo9ks8Je453(ByVal e As Evvivia.ControlEventArgs)
        With us.Tables("产品采购表")
            ' Same test, moving forward one row instead.
            If Not .Current Is Nothing AndAlso .Current.DataRow.RowState = Evvivia.DataRowState.Added Then        '取消后,光标在新增行
                .Position += 1          '光标不在新增行
            End If
        End With
    End Sub


    Public Sub AVp4Z4AOyMO7YqiTc(ByVal e As Evvivia.ControlEventArgs)
        ' Same 需要制版 lock rule.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If
    End Sub

    '增加用户窗口
    Public Sub AUigTNZNUgLcwIkRY(ByVal e As Evvivia.ControlEventArgs)

        ' Opens the add-user window.
        us.Forms("增加用户").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    '制版保存
    Public Sub A393lnvbns2tjpaMS(ByVal e As Evvivia.ControlEventArgs)
        ' Saves plate prices and confirms.
        Us.DataTables("制版价格表").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub


    '客户表导入
    Public Sub ADcohN3XmOeYCqy0q(ByVal e As Evvivia.ControlEventArgs)
        ' Imports customers from an Excel file, matching rows by customer name; nothing happens
        ' when the dialog is cancelled.
        Dim ofd As New Windows.Forms.OpenFileDialog '定义一个打开文件的控件，公共域，命名空间System.Windows.Forms
        ofd.Filter = "Excel文件|*.xls;*.xlsx"         '筛选类型
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim r, c As Integer             '用于定义行和列
            '   将表初始化
            Dim t As Evvivia.Table = Us.Tables("客户表")         '设置表
            ' Grid redraw stops while rows are written and resumes after the summary message.
            t.StopRedraw()                          '导入数据时不刷新界面

            Dim book As New Evvivia.XLS.Book(ofd.FileName)
            Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)    '第一个sheet
            Dim newCount As Integer = 0                         '新增行数
            Dim editCount As Integer = 0                        '改变行数
            '巡查EXCEL的每一行（除了标题行外）
            '           定位该行在Evvivia中是否存在
            '           不存在，新增行
            '           存在，改变计数
            '           巡察每列（遇到两边都有的列名时），设置表中的值


            For r = 1 To sheet.Rows.Count - 1
                ' The first sheet column is the key: its name is looked up in 客户表 with quotes
                ' doubled; a miss adds a new row, a hit counts as an edit.
                Dim dr As Evvivia.DataRow = t.DataTable.Find("客户名称 = '" & Replace(sheet(r, 0).Text, "'", "''") & "'", "", 0)      '第一列为关键列
                If dr Is Nothing Then
                    dr = t.DataTable.AddNew(1)
                    newCount += 1
                Else
                    editCount += 1
                End If
                ' Each sheet column whose header in row 0 equals a 客户表 column name is copied as
                ' text; other columns are ignored.
                For c = 0 To sheet.Cols.Count - 1
                    Dim name As String = sheet(0, c).Text
                    If t.Cols.Contains(name) Then
                        dr.Item(name) = sheet(r, c).Text

                    End If
                Next


            Next
            ' E.g. a sheet with a header and 3 rows, one of whose names already exists, shows 新增2
            ' and 旧数据1.
            MessageBox.Show("新增" & newCount & " 条记录    旧数据" & editCount & " 条记录")
            ' The imported rows stay unsaved here until a customer save handler runs.
            t.ResumeRedraw()

        End If


    End Sub


    '新增纸张
    Public Sub AjW1PsCySa6vGc1aP(ByVal e As Evvivia.ControlEventArgs)
        ' Opens the add-paper window.
        Us.forms("添加纸张").open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Public Sub Awe5lkALuXnb5xt3o(ByVal e As Evvivia.ControlEventArgs)
        ' Same guard as the other add-purchase-detail handler: a current purchase with 供货商家 set.
        If us.Tables("产品采购表").Current Is Nothing Then
            MessageBox.Show("您还没有新增采购信息!", "提示")
            Exit Sub
        End If
        Dim ListNull(0), aa As String

        ListNull(0) = "供货商家"
        For Each aa In ListNull
            If us.tables("产品采购表").Current.IsNull(aa) Then
                MessageBox.Show("供货商家不能为空!", "提醒")
                Exit Sub

            End If
        Next
        ' Creates the detail under the current purchase.
        us.Tables("产品采购表.产品采购明细表").AddNew()


    End Sub


    '主窗口保存
    Public Sub ApcsntSjjQ3W8BAGh(ByVal e As Evvivia.ControlEventArgs)
        ' Saves the 主窗口 table.
        Us.dataTables("主窗口").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub

    '订单明细删除
    Public Sub AtP0a6tOpc6f22Iye(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current detail line after a Yes and saves at once.
        Dim r As Row = us.Tables("订单表.订单明细表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("订单明细表").Save()
        End If

    End Sub


    Public Sub AwqPVp4t1H9IXzGrj(ByVal e As Evvivia.ControlEventArgs)
        ' A new paper row is added only when the current one has 产品类别 and 纸张名称; the first empty
        ' field is reported.
        Dim ls(1), aa As String
        ls(0) = "产品类别"
        ls(1) = "纸张名称"
        For Each aa In ls
            If us.Tables("纸张设置").Current.IsNull(aa) Then
                MessageBox.Show(aa & "不能为空!", "提醒")
                Exit Sub
            End If
        Next
        us.Tables("纸张设置").AddNew()



    End Sub

    '纸张设置窗口取消
    Public Sub A40IDizV2EEKR3Tvr(ByVal e As Evvivia.ControlEventArgs)
        ' Closes the paper window.
        e.Form.Close()
    End Sub


    Public Sub AYWryoTVwHohp1YIH(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current customer after a Yes and saves through the grid.
        Dim r As Row = us.Tables("客户表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If

        If MessageBox.Show("确认要删除当前客户信息?", "请确认", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            us.Tables("客户表").Current.Delete()

            Us.Tables("客户表").Save()
        End If

    End Sub


    '产品库存表删除
    Public Sub At1mGOszzoR5QTekK(ByVal e As Evvivia.ControlEventArgs)
        ' Deletes the current stock row and saves at once.
        us.Tables("产品库存表").Current.Delete()
        us.DataTables("产品库存表").Save()
    End Sub


    '订单新增
    Public Sub A0x3ITwD2plBIDKLj(ByVal e As Evvivia.ControlEventArgs)

        ' Adds an order in three steps: an unfilled new order is reported, unsaved changes are
        ' offered for saving, otherwise a row is added.
        Dim r As Row = us.Tables("订单表").Current
        If Not r Is Nothing Then
            If r.IsNull("客户名称") Then
                MessageBox.Show("已经新增订单,请填入客户相关信息!")
            ElseIf us.DataTables("订单表").HasChanges Then
                Dim answer As DialogResult = MessageBox.Show("订单信息已被修改!,是否保存?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If answer = Windows.Forms.DialogResult.Yes Then
                    Us.DataTables("订单表").Save()
                    MessageBox.Show("保存成功!", "提醒")
                End If

            Else
                us.Tables("订单表").AddNew()

            End If
        Else
            ' With no current order a row is added straight away.
            us.Tables("订单表").AddNew()

        End If

    End Sub


    Public Sub AuR1shwLLdS7m56Tr(ByVal e As Evvivia.ControlEventArgs)
        ' Details first, then the order master.
        Us.tables("订单表.订单明细表").Save()
        Us.DataTables("订单表").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub

    '客户查询
    Public Sub AMDXV4Rr1c3G23GcW(ByVal e As Evvivia.ControlEventArgs)
        ' Clears the customer filter and the search box.
        us.Tables("客户表").Filter = ""
        e.Form.Controls("ComboBox1").Value = Nothing


    End Sub
    '客户表导出
    Public Sub AusrBBv2lRJU40wn0(ByVal e As Evvivia.ControlEventArgs)
        ' Exports 9 customer columns, one caption and one width per field.
        Dim fields() As String = {"客户ID", "客户名称", "联系人", "联系电话", "手机", "QQ", "微信", "电子邮箱", "客户地址"}
        Dim captions() As String = {"客户ID", "客户名称", "联系人", "联系电话", "手机", "QQ", "微信", "电子邮箱", "客户地址"}
        Dim widths() As Integer = {100, 210, 80, 120, 120, 110, 120, 160, 260}
        Dim t As Evvivia.Table
        t = us.Tables("客户表")
        Dim book As New Evvivia.XLS.Book()
        Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
        Dim styleDate As Evvivia.XLS.Style = book.NewStyle

        styleDate.Format = "yyyy-MM-dd"
        Dim c, r As Integer

        ' Header row, widths and date style are set before data rows.
        For c = 0 To fields.Length - 1
            sheet(0, c).Value = captions(c)       '第一行为表头
            sheet.Cols(c).Width = widths(c)
            If t.Cols(fields(c)).IsDate() Then
                sheet.Cols(c).Style = styleDate
            End If
        Next
        ' Table row r goes to sheet row r + 1.
        For r = 0 To t.Rows.Count - 1       '数据从第二行开始
            For c = 0 To fields.Length - 1
                sheet(r + 1, c).Value = t.Rows(r)(fields(c))
            Next
        Next
        Dim sd As New System.Windows.Forms.SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        ' Cancel writes nothing; otherwise the file is saved and started.
        If sd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            book.Save(sd.FileName)
            Dim p As New Evvivia.Process
            p.File = sd.FileName
            p.Start()
        End If
    End Sub


    '项目注册窗口

    Public Sub AkMa7XR24Dk31CYLL(ByVal e As Evvivia.FormEventArgs)
        ' TextBox1 shows this machine's hard disk id and TextBox2 any code already stored for it.
        e.Form.Controls("TextBox1").Value = us.HardDiskId                                                      '给出计算机序列号
        e.Form.Controls("TextBox2").Value = Us.Registry.GetValue("HKEY_CURRENT_USER\Software\MyAPP", "Register" & us.HardDiskId, "")    '获取注册码


        Dim ncount As Integer = ProjectConfig.GetConfigValue("Count", 0)

        ' A stored code equal to EncryptText of the id means registered; otherwise the remaining
        ' trial count is shown, e.g. Count 37 gives 63, and from Count 100 on the trial-ended
        ' text.
        If e.Form.Controls("TextBox2").Text = EncryptText(e.Form.Controls("TextBox1").Text, "acbd", "cad") Then
            e.Form.Controls("注册提示").Text = "当前系统已经注册"
            Exit Sub
        ElseIf ncount < 100 Then
            e.Form.Controls("注册提示").Text = "剩余试用次数:" & 100 - ncount
        Else
            e.Form.Controls("注册提示").Text = "当前试用已经结束,请输入注册码激活!"

        End If
    End Sub


    '保存采购信息
    Public Sub AIWffoJWt7fqFRsC5(ByVal e As Evvivia.ControlEventArgs)
        ' Saves the purchase master, its details and the stock table in that order.
        us.Tables("产品采购表").Save()
        us.Tables("产品采购明细表").Save()
        us.Tables("产品库存表").Save()
        MessageBox.Show("保存成功")

    End Sub


    '采购订单查询
    Public Sub AapX6vHTafA6lOduZ(ByVal e As Evvivia.ControlEventArgs)
        Dim supplier As String
        Dim StartDate As String
        Dim EndDate As String
        Dim conditions As List(Of String) = New List(Of String)()
        ' Same supplier and date conditions as the purchase detail query, applied to 产品采购表.
        supplier = e.Form.Controls("ComboBox1").text
        StartDate = e.Form.Controls("开始日期").text
        EndDate = e.Form.Controls("结束日期").text
        If supplier > "" Then
            conditions.Add("供货商家 like '%" & Replace(supplier, "'", "''") & "%'")
        End If

        If StartDate > "" Then
            conditions.Add("采购日期 >=  #" & StartDate & "# ")
        End If

        If EndDate > "" Then
            conditions.Add("采购日期 <=  #" & EndDate & "# ")
        End If

        ' No totals are shown for this grid.
        us.Tables("产品采购表").Filter = String.Join(" and ", conditions.ToArray())


    End Sub

    '产品分类保存
    Public Sub A1CEHPl7suGeJZDPU(ByVal e As Evvivia.ControlEventArgs)
        ' Saves product categories.
        Us.DataTables("产品分类表").Save()
        MessageBox.Show("保存成功")
    End Sub

    '制版窗口取消
    Public Sub ATUHMPBZWGgS2fKbf(ByVal e As Evvivia.ControlEventArgs)
        ' Closes the plate window.
        e.Form.Close()
    End Sub

    Public Sub AuSnTyzMVJUeDaYGP(ByVal e As Evvivia.ControlEventArgs)
        ' Exports 18 columns of 订单明细查询表 using the field 金额.
        Dim t As Evvivia.Table = Us.Tables("订单明细查询表")


        '设置列名


        Dim fields() As String = {"客户名称", "订单编号", "产品编号", "产品类别", "印品名称", "纸张名称", "产品规格", "数量", "单位", "单价", "印色", "印色单价", "制版类型", "制版费用", "工艺名称", "后期价格", "金额", "订单日期"}
        Dim captions() As String = {"客户名称", "订单编号", "产品编号", "产品类别", "印品名称", "纸张名称", "产品规格", "数量", "单位", "单价", "印色(双面)", "印色单价", "制版类型", "制版费用", "工艺名称", "后期价格", "金额", "订单日期"}
        Dim widths() As Integer = {180, 100, 60, 80, 120, 180, 80, 80, 80, 80, 80, 80, 180, 80, 80, 80, 80, 120}


        Dim book As New Evvivia.XLS.Book()

        Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)

        Dim styleDate As Evvivia.XLS.Style = book.NewStyle

        styleDate.Format = "yyyy-MM-dd"

        Dim c, r As Integer

        ' Header, widths and date style first, then the data rows.
        For c = 0 To fields.Length - 1
            sheet(0, c).Value = captions(c)       '第一行为表头
            sheet.Cols(c).Width = widths(c)
            If t.Cols(fields(c)).IsDate() Then
                sheet.Cols(c).Style = styleDate
            End If
        Next
        ' Table row r goes to sheet row r + 1.
        For r = 0 To t.Rows.Count - 1       '数据从第二行开始
            For c = 0 To fields.Length - 1
                sheet(r + 1, c).Value = t.Rows(r)(fields(c))
            Next
        Next
        Dim sd As New System.Windows.Forms.SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        ' Cancel writes nothing; otherwise the file is saved and started.
        If sd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            book.Save(sd.FileName)
            Dim p As New Evvivia.Process
            p.File = sd.FileName
            p.Start()
        End If
    End Sub
    '制版价格返回行
    Public Sub AGCihuYqYL29PluMy(ByVal e As Evvivia.ControlEventArgs)
        ' Adds a blank plate price row.
        Us.tables("制版价格表").Addnew()

    End Sub

    '印刷窗口-输入框打开下拉菜单
    Public Sub Amr5tvtqw2oVB9yYF(ByVal e As Evvivia.ControlKeyEventArgs)

        '方向键向下,打开下拉菜单
        If e.KeyCode = Keys.Down Then
            ' Down opens the list and is not passed on.
            e.Sender.OpenDropDown()
            e.Cancel = True
        End If
    End Sub

    Public Sub ALdAnlEc8gWy27mcQ(ByVal e As Evvivia.ControlEventArgs)
        ' Closes the window.
        e.Form.Close()
    End Sub
    Public Sub AWUfrOLfFx0Fec3MV(ByVal e As Evvivia.ControlEventArgs)
        Dim t As Evvivia.Table = us.Tables("订单明细查询表")


        Dim fields() As String = {"客户名称", "订单编号", "产品编号", "产品类别", "印品名称", "纸张名称", "产品规格", "数量", "单位", "单价", "印色", "印色单价", "制版类型", "制版费用", "工艺名称", "后期价格", "金额", "订单日期"}
        ' The caption 订单金额 heads the 金额 field and 单价 gets the 纸价 note.
        Dim captions() As String = {"客户名称", "订单编号", "产品编号", "产品类别", "印品名称", "纸张名称", "产品规格", "数量", "单位", "单价(纸价)", "印色(双面)", "印色单价", "制版类型", "制版费用", "工艺名称", "后期价格", "订单金额", "订单日期"}
        Dim widths() As Integer = {180, 100, 60, 80, 120, 180, 80, 80, 80, 80, 80, 80, 180, 80, 80, 80, 80, 120}

        Dim book As New Evvivia.XLS.Book()

        Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)

        Dim styleDate As Evvivia.XLS.Style = book.NewStyle

        styleDate.Format = "yyyy-MM-dd"

        Dim c, r As Integer

        ' Header, widths and date style first.
        For c = 0 To fields.Length - 1
            sheet(0, c).Value = captions(c)       '第一行为表头
            sheet.Cols(c).Width = widths(c)
            If t.Cols(fields(c)).IsDate() Then
                sheet.Cols(c).Style = styleDate
            End If
        Next
        ' Table row r goes to sheet row r + 1.
        For r = 0 To t.Rows.Count - 1       '数据从第二行开始
            For c = 0 To fields.Length - 1
                sheet(r + 1, c).Value = t.Rows(r)(fields(c))
            Next
        Next
        Dim sd As New System.Windows.Forms.SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        ' Cancel writes nothing; otherwise the file is saved and started.
        If sd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            book.Save(sd.FileName)
            Dim p As New Evvivia.Process
            p.File = sd.FileName
            p.Start()
        End If

    End Sub

    Public Sub AZLtWmd3F9S9d2rsV(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current plate row after a Yes and saves at once.
        Dim r As Row = us.Tables("制版价格表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前制版信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("制版价格表").Save()
        End If

    End Sub

    '客户信息删除
    Public Sub AEhULMv2KGgoCijZr(ByVal e As Evvivia.ControlEventArgs)

        ' Works on the current 供货商家 row, deleting and saving it after a Yes.
        Dim r As Row = Us.Tables("供货商家").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If
        If MessageBox.Show("确认要删除当前客户信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("供货商家").Save()
        End If

    End Sub

    Public Sub AOBqF0N6lz7xDCIEE(ByVal e As Evvivia.ControlEventArgs)
        ' Saves the purchase master, details and stock in that order.
        Us.tables("产品采购表").Save()
        us.Tables("产品采购明细表").Save()
        Us.Tables("产品库存表").Save()
        MessageBox.Show("保存成功")
    End Sub
    Public Sub AjrMxv8x2Qlo59VeJ(ByVal e As Evvivia.ControlEventArgs)
        ' Same 需要制版 lock rule.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If
    End Sub

    '客户信息删除
    Public Sub AfkXLMTdtLKDRtpnC(ByVal e As Evvivia.ControlEventArgs)
        ' Each checked customer row gets its own confirmation and is deleted and saved alone; with
        ' 3 checked rows the user answers 3 times and a No skips only that row.
        For Each Row As Row In Us.Tables("客户表").GetCheckedRows

            If MessageBox.Show("确认要删除当前客户信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Row.Delete()
                us.DataTables("客户表").Save()
            End If

        Next    '获取选中的行
    End Sub

    '订单明细查询取消
    Public Sub AHe4cdWCWOtJlKzlb(ByVal e As Evvivia.ControlEventArgs)
        ' Clears the detail query and its boxes, then shows totals for all rows.
        us.Tables("订单明细查询表").Filter = ""
        e.Form.Controls("客户名称").Value = Nothing
        e.Form.Controls("开始日期").Value = Nothing
        e.Form.Controls("结束日期").Value = Nothing
        e.Form.Controls("Label7").Text = Us.Tables("订单明细查询表").Compute("Sum(金额)")
        e.Form.Controls("Label8").Text = Us.Tables("订单明细查询表").Compute("Sum(成本总价)")
        e.Form.Controls("Label9").Text = Us.Tables("订单明细查询表").Compute("Sum(利润)")


    End Sub
    '产品采购明细表删除
    Public Sub AWU6cF4o9th0SeHHZ(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current purchase detail after a Yes and saves at once.
        Dim r As Row = us.Tables("产品采购表.产品采购明细表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("产品采购明细表").Save()
        End If

    End Sub
    '授权表查询

    Public Sub A9pzhXhowCH6HJ1w0(ByVal e As Evvivia.TreeViewEventArgs)

        ' Group nodes at level 0 only expand; table nodes at level 1 load and complete that
        ' group's permission rows for the table.
        If e.Node.Level = 0 Then
            e.Node.Expand()
            Exit Sub
        End If
        If e.Node.Level = 1 Then
            ' The table name is the part of the node Name before +, as built by the tree load
            ' handler.
            Dim tableName As String = e.Node.Name.Split("+")(0)

            ' Loads only rows of the node's group and table; the group name gets its quotes
            ' doubled.
            us.DataTables("授权表").LoadFilter = "用户组='" & Replace(e.Node.ParentNode.Name, "'", "''") & "' " & "and bm ='" & tableName & "'"
            us.DataTables("授权表").Load(True, Nothing)

            Dim cols As New Dictionary(Of String, String)
            cols.Clear()
            Dim tableRows As Integer = 0

            '查找数据库中已有的行,
            '将现有的行与表中的列名加入字典
            For Each datarow As Evvivia.DataRow In us.DataTables("授权表").DataRows
                ' cols records every lm already stored, and rows with an empty lm are the
                ' table-level entry counted in tableRows.
                If Not cols.ContainsKey(datarow.Item("lm")) Then
                    cols.Add(datarow.Item("lm"), "1")
                End If
                If datarow.IsNull("lm") Then
                    tableRows = tableRows + 1
                End If
            Next
            '将现有用户组，没有用户的值添加到授权表
            If tableRows = 0 Then
                ' Without a table-level row one is added with just 用户组 and bm and saved at once.
                Dim dr As Evvivia.DataRow = us.DataTables("授权表").AddNew(1)
                dr.Item("用户组") = e.Node.ParentNode.Name
                dr.Item("bm") = tableName
                dr.Save()

            End If

            '将实体表中的列中没有的列添加到字典
            Dim AddColsname As List(Of String) = New List(Of String)
            For Each col As Evvivia.Col In us.Tables(tableName).Cols
                If Not cols.ContainsKey(col.Name) Then
                    ' With no connections the missing column rows are added in memory; otherwise
                    ' an insert with 不可见 and 不可编辑 set to 0 is queued and the name marked present.
                    If us.Connections.Count = 0 Then
                        '添加dr,不使用sql语句添加
                        Dim dr As Evvivia.DataRow = us.DataTables("授权表").AddNew(1)
                        dr.Item("用户组") = e.Node.ParentNode.Name
                        dr.Item("bm") = tableName
                        dr.Item("lm") = col.Name        '不管用不用更新，都要将没有的列添加到列表中

                    Else
                        '添加sql文本
                        AddColsname.Add("('" & Replace(e.Node.ParentNode.Name, "'", "''") & "','" & tableName & "','" & col.Name & "',0,0)")
                        cols.Add(col.Name, "1")

                    End If

                End If
            Next


            '循环列表，后台批量保存到服务器
            Dim sc As New SQLCommand              '新建SQL语句
            sc.ConnectionName = "Dingdan"                                                            '设置数据库连接
            ' Each queued row is sent as its own insert on the Dingdan connection.
            For Each col As String In AddColsname
                sc.CommandText = "Insert Into 授权表 (用户组,bm,lm,不可见,不可编辑) Values " & col
                sc.ExecuteScalar()                                            '执行SQL命令
            Next


            ' Reloading with the same filter brings in the rows just inserted on the server.
            us.DataTables("授权表").LoadFilter = "用户组='" & Replace(e.Node.ParentNode.Name, "'", "''") & "' " & "and bm ='" & tableName & "'"  '表名下的所有
            us.DataTables("授权表").Load(True, Nothing)

            '授权表中的列名有改变的，列表中的列名就更新
            For Each col As Evvivia.Col In us.Tables(tableName).Cols

                ' 列名 becomes the column caption, or its name when the caption is empty; 表名
                ' likewise becomes the table caption or name.
                Dim ColName As String = IIf(col.Caption > "", col.Caption, col.Name)
                Dim BM As String = IIf(us.DataTables(tableName).Caption > "", us.DataTables(tableName).Caption, tableName)
                us.DataTables("授权表").ReplaceFor("列名", ColName, "lm='" & col.Name & "'")
                us.DataTables("授权表").ReplaceFor("表名", BM, "bm='" & tableName & "'")

            Next

            ' The 列名 and 表名 replacements are accepted so they do not show as pending edits.
            us.DataTables("授权表").AcceptChanges()
        End If

    End Sub
    '列名的双击
    Public Sub ATOJzIf0RogJ8OsxQ(ByVal e As Evvivia.TreeNodeEditEventArgs)

        ' The old group name is taken before the node is renamed, since it keys the server update.
        Dim oldName As String = e.Node.Name       '结点名称
        '遍历所有结点,将新结点的值与所有结点名进行比较,相同时，取消操作，退成原文本
        Dim nd As Evvivia.WinForm.TreeNode
        For Each nd In e.Sender.Nodes
            ' Compares the new text with each top-level node name, ignoring case under Option
            ' Compare Text; a match cancels the edit and the old text stays.
            If nd.Name = e.NewText Then
                e.Cancel = True
                MessageBox.Show("已有这个用户组 " & e.NewText)
                Exit Sub

            End If
        Next

        '退入数据库授权表
        '将值更新到授权表
        us.DataTables("授权表").SQLReplaceFor("用户组", e.NewText, "用户组='" & Replace(oldName, "'", "''") & "'", False)
        ' The server rows are renamed first, then the node Name, so later lookups through
        ' ParentNode.Name use the new group.
        e.Node.Name = e.NewText

    End Sub

    '客户表光标上移
    Public Sub AaAERMwnrC2oUxYK9(ByVal e As Evvivia.ControlEventArgs)
        With us.Tables("客户表")
            ' When the current customer row is still marked Added the cursor moves back one row.
            If Not .Current Is Nothing AndAlso .Current.DataRow.RowState = Evvivia.DataRowState.Added Then        '取消后,光标在新增行
                .Position -= 1          '光标不在新增行
            End If
        End With
    End Sub
    '退出系统
    Public Sub AWYcPprqn8itebKQh(ByVal e As Evvivia.ControlEventArgs)

        ' On Yes every data table is saved before the project exits; No leaves everything as it
        ' is.
        Dim answer As DialogResult = MessageBox.Show("确定要退出系统 ?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If answer = Windows.Forms.DialogResult.Yes Then
            us.DataTables.Save()
            Syscmd.Project.Exit()
        Else
            Exit Sub
        End If

    End Sub

    Public Sub AuvELVnWv70BwLpBp(ByVal e As Evvivia.ControlEventArgs)
        ' Same 需要制版 lock rule.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If
    End Sub

    '更改密码-用户分组打开下拉菜单
    Public Sub Asm7YbASSAK2leBdO(ByVal e As Evvivia.ControlKeyEventArgs)
        '方向键向下,打开下拉菜单
        If e.KeyCode = Keys.Down Then
            ' Down opens the group list and is not passed on.
            e.Sender.OpenDropDown()
            e.Cancel = True
        End If
    End Sub
    '产品采购明细表删除
    Public Sub AEpZ2gflgywk8YVYY(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current purchase detail after a Yes and saves at once.
        Dim r As Row = us.Tables("产品采购表.产品采购明细表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("产品采购明细表").Save()
        End If

    End Sub

    Public Sub AzXjD0FLwD5Hh4F5G(ByVal e As Evvivia.FormEventArgs)
        ' Shows the check boxes that the multi-row customer delete reads through GetCheckedRows.
        us.Tables("客户表").ShowCheckBox = True             '表格中显示

    End Sub

    Public Sub AN7Vpt8pU4SlMAQsp(ByVal e As Evvivia.FormEventArgs)
        ' Locks the customer grid when the form opens.
        Us.tables("客户表").AllowEdit = False
    End Sub

    Public Sub AzRJ0AUvNLWe3imxb(ByVal e As Evvivia.ControlEventArgs)
        ' Saves paper settings and confirms.
        us.DataTables("纸张设置").Save()
        MessageBox.Show("保存成功!", "提醒")
    End Sub

    '客户信息光标上移
    Public Sub AfBe0DsqZuZQ7IHmw(ByVal e As Evvivia.ControlEventArgs)
        With us.Tables("客户表")
            ' Moves the cursor back one row off a customer row still marked Added.
            If Not .Current Is Nothing AndAlso .Current.DataRow.RowState = Evvivia.DataRowState.Added Then        '取消后,光标在新增行
                .Position -= 1          '光标不在新增行
            End If
        End With


    End Sub

    Public Sub AL9CSw6HQH16SDUtm(ByVal e As Evvivia.ControlEventArgs)
        ' Same four lists as the other name-based list handlers.
        Select Case e.Sender.name
            Case "客户名称"
                e.Sender.ComboList = us.datatables("客户表").GetComboListString("客户名称", "", "")
            Case "制版名称"
                e.Sender.ComboList = us.datatables("制版价格表").GetComboListString("制版名称", "", "")
            Case "商家名称"
                e.Sender.ComboList = us.datatables("供货商家").GetComboListString("商家名称", "", "")
            Case "工艺名称"
                e.Sender.ComboList = us.datatables("工艺价格表").GetComboListString("工艺名称", "", "")

        End Select
    End Sub

    '订单明细窗口

    Public Sub Az74uF8Gco4ruFHEZ(ByVal e As Evvivia.ControlEventArgs)
        ' Filters suppliers by a like match on 商家名称; an empty box builds no condition.
        us.Tables("供货商家").ApplyFilter = False
        Dim supplier As String = e.Form.Controls("ComboBox1").text
        Dim strFilter As String
        If supplier > "" Then
            ' strFilter starts as Nothing, so no leading and is added; quotes are doubled.
            strFilter = strFilter & IIf(strFilter > "", " and  ", "") & " 商家名称 like '%" & Replace(supplier, "'", "''") & "%'"
        End If
        us.Tables("供货商家").Filter = strFilter

    End Sub
    '产品采购明细查询
    Public Sub AKqNraxoeXdBvcQna(ByVal e As Evvivia.ControlEventArgs)
        ' Clears the purchase detail query, its boxes and recomputes the 金额 total.
        us.Tables("产品采购明细查询表").Filter = ""
        e.Form.Controls("ComboBox1").Value = Nothing
        e.Form.Controls("开始日期").Value = Nothing
        e.Form.Controls("结束日期").Value = Nothing
        e.Form.Controls("Label7").Text = Us.Tables("产品采购明细查询表").Compute("Sum(金额)")

    End Sub

    Public Sub A2vxNrzIo7lrWAMuy(ByVal e As Evvivia.FormEventArgs)
        ' Drops unsaved process price rows.
        Us.DataTables("工艺价格表").RejectChanges()
    End Sub
    '订单统计
    Public Sub A4Fi92ycm5IaUTIDc(ByVal e As Evvivia.FormEventArgs)
        ' Totals come from the table bound to the Table1 control, and both pickers start at today.
        e.Form.Controls("Label7").Text = e.Form.Controls("Table1").Table.Compute("Sum(金额)")
        e.Form.Controls("Label8").Text = e.Form.Controls("Table1").Table.Compute("Sum(成本总价)")
        e.Form.Controls("Label9").Text = e.Form.Controls("Table1").Table.Compute("Sum(利润)")
        Dim StartDate As Evvivia.WinForm.DateTimePicker = e.Form.Controls("开始日期")
        StartDate.Value = Date.Today
        Dim EndDate As Evvivia.WinForm.DateTimePicker = e.Form.Controls("结束日期")
        EndDate.Value = Date.Today

    End Sub

    '客户名称
    Public Sub ARTUKEPtXaNcMt2hA(ByVal e As Evvivia.ControlEventArgs)
        Select Case e.Sender.name
            Case "客户名称"
                ' Customer names are taken from 订单表.
                e.Sender.ComboList = us.datatables("订单表").GetComboListString("客户名称", "", "")

        End Select
    End Sub

    '订单统计
    Public Sub AjXKew1tsoVEw6eXN(ByVal e As Evvivia.FormEventArgs)
        ' Shows the 金额 total of the Table1 control's table.
        e.Form.Controls("Label7").Text = e.Form.Controls("Table1").Table.Compute("Sum(金额)")

    End Sub
    ''' <summary>
    ''' Same conditions as the order query, but applied to the 订单表 grid and without totals.
    ''' </summary>
    Public Sub AwwakbZ3VlBGptOLG(ByVal e As Evvivia.ControlEventArgs)
        Dim customer As String
        Dim StartDate As String
        Dim EndDate As String
        Dim conditions As List(Of String) = New List(Of String)()
        customer = e.Form.Controls("客户名称").text
        StartDate = e.Form.Controls("开始日期").text
        EndDate = e.Form.Controls("结束日期").text
        If customer > "" Then
            conditions.Add("客户名称 like '%" & Replace(customer, "'", "''") & "%'")
        End If

        If StartDate > "" Then
            conditions.Add("订单日期 >=  #" & StartDate & "# ")
        End If


        If EndDate > "" Then
            conditions.Add("订单日期 <=  #" & EndDate & "# ")
        End If

        us.Tables("订单表").Filter = String.Join(" and ", conditions.ToArray())

    End Sub
    '客户信息删除

    Public Sub AiuOLf3664ScAvEZX(ByVal e As Evvivia.ControlEventArgs)
        ' Deletes the current customer after a Yes and saves through the grid.
        Dim r As Row = us.Tables("客户表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程
        End If

        If MessageBox.Show("确认要删除当前客户信息?", "请确认", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            us.Tables("客户表").Current.Delete()
            us.Tables("客户表").Save()

        End If
    End Sub
    '制版窗口取消

    Public Sub AHFjL4cGJqgYtKEmO(ByVal e As Evvivia.FormEventArgs)
        ' Drops unsaved plate price rows.
        Us.DataTables("制版价格表").RejectChanges()
    End Sub
    '制版窗口设置只读

    Public Sub ArCpUlM9FpUKIh7FO(ByVal e As Evvivia.ControlEventArgs)
        Select Case e.Sender.name
            Case "制版厂家"
                ' 制版厂家 lists supplier names from 供货商家.
                e.Sender.ComboList = Us.DataTables("供货商家").GetComboListString("商家名称", "", "")
        End Select
    End Sub

    Public Sub Anmzimg5j9iibnUb7(ByVal e As Evvivia.ControlEventArgs)
        With us.Tables("客户表")
            ' Moves the cursor forward one row off a customer row still marked Added.
            If Not .Current Is Nothing AndAlso .Current.DataRow.RowState = Evvivia.DataRowState.Added Then        '取消后,光标在新增行
                .Position += 1          '光标不在新增行
            End If
        End With
    End Sub
    '采购订单明细删除
    Public Sub Aae6uyGtfZFNCKCQw(ByVal e As Evvivia.ControlEventArgs)

        ' Deletes the current purchase row after a Yes and saves at once.
        Dim r As Row = us.Tables("产品采购表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        If MessageBox.Show("确认要删除当前产品信息吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            r.Delete()
            us.DataTables("产品采购表").Save()
        End If

    End Sub

    Public Sub AoUd8zYLXgQSVoKG2(ByVal e As Evvivia.ControlEventArgs)
        ' Exports 4 columns of the order grid with one caption and width each.
        Dim t As Evvivia.Table = Us.Tables("订单表")

        Dim fields() As String = {"订单编号", "客户名称", "金额", "订单日期"}
        Dim captions() As String = {"订单编号", "客户名称", "金额", "订单日期"}
        Dim widths() As Integer = {100, 260, 80, 120}

        Dim book As New Evvivia.XLS.Book()

        Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)

        Dim styleDate As Evvivia.XLS.Style = book.NewStyle

        styleDate.Format = "yyyy-MM-dd"

        Dim c, r As Integer

        ' Header, widths and date style first.
        For c = 0 To fields.Length - 1
            sheet(0, c).Value = captions(c)       '第一行为表头
            sheet.Cols(c).Width = widths(c)
            If t.Cols(fields(c)).IsDate() Then
                sheet.Cols(c).Style = styleDate
            End If
        Next
        ' Table row r goes to sheet row r + 1.
        For r = 0 To t.Rows.Count - 1       '数据从第二行开始
            For c = 0 To fields.Length - 1
                sheet(r + 1, c).Value = t.Rows(r)(fields(c))
            Next
        Next
        Dim sd As New System.Windows.Forms.SaveFileDialog
        sd.Filter = "Excel文件|*.xls"
        ' Cancel writes nothing; otherwise the file is saved and started.
        If sd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            book.Save(sd.FileName)
            Dim p As New Evvivia.Process
            p.File = sd.FileName
            p.Start()
        End If
    End Sub



    Public Sub AAMfv2QcwIdWviZfA(ByVal e As Evvivia.ControlEventArgs)

        ' 客户名称, 客户类型 and 联系人 must be filled; the first empty one stops the save.
        Dim r As Row = us.Tables("客户表").Current
        If r Is Nothing Then
            Exit Sub        'Exit Sub将立刻退出存储过程

        End If
        Dim ListNull(2), aa As String

        ListNull(0) = "客户名称"
        ListNull(1) = "客户类型"
        ListNull(2) = "联系人"

        For Each aa In ListNull
            If us.Tables("客户表").Current.IsNull(aa) Then
                MessageBox.Show(aa & "不能为空!", "提醒")
                Exit Sub

            End If
        Next

        ' Saving locks the grid again afterwards.
        us.DataTables("客户表").Save()              '保存客户表
        MessageBox.Show("保存成功!", "提醒")
        Us.tables("客户表").AllowEdit = False


    End Sub

    Public Sub AAzLmurua8LyzRRqT(ByVal e As Evvivia.ControlEventArgs)
        ' Closes the window.
        e.Form.Close()

    End Sub
    Public Sub ADBRc9SXlMYt9Opma(ByVal e As Evvivia.ControlEventArgs)
        ' Filters customers by a like match on 客户名称; an empty box builds no condition.
        Us.tables("客户表").ApplyFilter = False
        Dim 客户名称 As String = e.Form.Controls("ComboBox1").text
        Dim strFilter As String
        If 客户名称 > "" Then
            strFilter = strFilter & IIf(strFilter > "", " and  ", "") & " 客户名称 like '%" & Replace(客户名称, "'", "''") & "%'"
        End If
        Us.tables("客户表").Filter = strFilter
    End Sub

    Public Sub AqAMRMJq8SCuIXGvV(ByVal e As Evvivia.ControlEventArgs)

        ' Same 需要制版 lock rule.
        If us.tables("订单表.订单明细表").Current("需要制版") = False Then
            e.Sender.ReadOnly = BooleanEnum.True        '不可修改
        Else
            e.Sender.ReadOnly = BooleanEnum.False       '可修改

        End If
    End Sub
    '订单名称-键盘--输入框打开下拉菜单
    Public Sub AKhO2GyAEHsCEKSSR(ByVal e As Evvivia.ControlKeyEventArgs)

        '方向键向下,打开下拉菜单
        If e.KeyCode = Keys.Down Then
            ' Down opens the list and is not passed on.
            e.Sender.OpenDropDown()
            e.Cancel = True
        End If
    End Sub
    '订单表设置只读---打开追加窗口时
    Public Sub AdcwyDjsARUizUKCD(ByVal e As Evvivia.FormEventArgs)
        ' Rows may be edited, but 客户名称 stays fixed in this window.
        Us.Tables("订单表").AllowEdit = True

        Us.Tables("订单表").Cols("客户名称").AllowEdit = False

    End Sub

    '订单表取消
    Public Sub AOp22Zdvg3oBBkfYZ(ByVal e As Evvivia.FormEventArgs)
        ' Rolls back orders and details, locks the grid and frees 客户名称 again, undoing the open
        ' handler above.
        Us.DataTables("订单表").RejectChanges()
        Us.DataTables("订单明细表").RejectChanges()
        Us.Tables("订单表").AllowEdit = False
        Us.Tables("订单表").Cols("客户名称").AllowEdit = True


    End Sub
    Public Sub ABnJ1la2wbcuoXh8u(ByVal e As Evvivia.ControlEventArgs)

        ' Same four lists as the other name-based list handlers.
        Select Case e.Sender.name
            Case "客户名称"
                e.Sender.ComboList = us.datatables("客户表").GetComboListString("客户名称", "", "")
            Case "制版名称"
                e.Sender.ComboList = us.datatables("制版价格表").GetComboListString("制版名称", "", "")
            Case "商家名称"
                e.Sender.ComboList = us.datatables("供货商家").GetComboListString("商家名称", "", "")
            Case "工艺名称"
                e.Sender.ComboList = us.datatables("工艺价格表").GetComboListString("工艺名称", "", "")

        End Select
    End Sub

    '保存产品分类
    Public Sub AXuAXEVtAKgQbbjFs(ByVal e As Evvivia.ControlEventArgs)
        ' A category row is added unless the current one has no 产品类别; unsaved changes are offered
        ' for saving first, and a No still adds the row.
        Dim r As Row = us.Tables("产品分类表").Current
        If Not r Is Nothing Then
            If r.IsNull("产品类别") Then
                MessageBox.Show("产品类别不能为空!", "提醒")
            Else
                If us.DataTables("产品分类表").HasChanges Then
                    Dim answer As DialogResult = MessageBox.Show("产品信息已被修改!,是否保存?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If answer = Windows.Forms.DialogResult.Yes Then
                        Us.DataTables("产品分类表").Save()
                    End If
                End If
                us.Tables("产品分类表").AddNew()
            End If

        Else
            us.Tables("产品分类表").AddNew()
        End If

    End Sub

    '订单信息取消
    Public Sub AB24P1xi2IpjjOTPS(ByVal e As Evvivia.ControlEventArgs)
        ' Clears the order filter so all orders show.
        us.Tables("订单表").Filter = ""
    End Sub
    '新增客户
    Public Sub AwZWbZA6NDhjejCWT(ByVal e As Evvivia.ControlEventArgs)
        ' Adds a customer unless the current one has no 客户名称; unsaved changes are offered for
        ' saving first, and the row is added either way.
        Dim r As Row = Us.Tables("客户表").Current
        If Not r Is Nothing Then
            If r.IsNull("客户名称") Then
                MessageBox.Show("已经新增一行,请填入客户信息!")
            Else
                If Us.DataTables("客户表").HasChanges Then
                    Dim answer As DialogResult = MessageBox.Show("客户信息已被修改!,是否保存?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If answer = Windows.Forms.DialogResult.Yes Then
                        Us.DataTables("客户表").Save()
                    End If
                End If
                Us.tables("客户表").AddNew()
            End If
        Else
            Us.tables("客户表").AddNew()
        End If

    End Sub

End Module

' Event handlers for an Evvivia reporting and account-administration project. They close forms,
' export grid tables to .xls files, add, edit and delete login accounts in the Users table over
' the "sqldb" connection, manage user groups and their menu and data permissions, and recompute
' daily report counts from detail rows. Handlers keep no fields; they share state only through the
' OO_00oOO Tables, DataTables and Forms collections. The user tree on form "用户管理" is central: its
' selected node feeds the edit, delete and data-permission handlers, and the add and edit handlers
' rebuild it. Option Compare Text makes every VB string comparison with = in this module
' case-insensitive.
Option Compare Text
Imports Evvivia
Public Module UserCode
''' <summary>
''' Cancel handler: closes only the form that raised the event; nothing is saved.
''' </summary>
Public Sub AbucMrn4Q5l3NblOi(ByVal e As Evvivia.ControlEventArgs)
'取消按钮点击事件    
     e.Form.Close()
End Sub
''' <summary>
''' Exports grid "卡成单_Table1" to a new workbook. Row 0 receives the column captions, and grid row i
''' goes to sheet row i+1, so a 3-row grid fills sheet rows 0 to 3. Sheet column j matches grid
''' column j. Cancelling the dialog writes nothing.
''' </summary>
Public Sub AHHXA9ko3ypVmGAb0(ByVal e As Evvivia.ControlEventArgs)
            Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("卡成单_Table1")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        ' The +1 shifts data below the caption row written by the previous loop.
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
                book.Save(sd.FileName)
            End If
End Sub
''' <summary>
''' Unlike the plain exports, this handler starts from a template workbook under the project's
''' Attachments folder and then saves the result to the user's chosen path, so the template file
''' itself is not written to.
''' </summary>
Public Sub A9eVQUl4eKAljxw2n(ByVal e As Evvivia.ControlEventArgs)
'导出明细统计数据
      Dim startDate As Date = e.Form.Controls("DateTimePicker1").value
Dim endDate As Date = e.Form.Controls("DateTimePicker2").value

            Dim sd As New SaveFileDialog()

            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
               
                Dim t As Table = OO_00oOO.Tables("dayrpt")
                ' The template path is ProjectPath joined directly with "Attachments\...", so
                ' ProjectPath is expected to end with a separator.
                Dim book As New Evvivia.XLS.Book(OO_00oOO.ProjectPath & "Attachments\明细统计导出.xls")
                Dim Sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                ' The period text goes into cell (1,1) before Build runs. The dates are turned
                ' into text with VB's default Date-to-String conversion, so their format follows
                ' the current culture.
                Sheet(1, 1).Value = "统计区间:" & startDate & "至" & endDate
                book.Build()
                book.Save(sd.FileName)

            End If
End Sub
''' <summary>
''' Form load: fills the UserName combo box with each distinct name in the Users table whose Group
''' is the administrators group, then selects the first item.
''' </summary>
Public Sub AqKLy4g9SqBQIfHn1(ByVal e As Evvivia.FormEventArgs)
            Dim cbo As Evvivia.WinForm.ComboBox
            Dim cmd As New Evvivia.SQLCommand
            cbo = e.Form.Controls("UserName")
            cmd.ConnectionName = "sqldb"
            cmd.CommandText = "SELECT DISTINCT Name From {Users} where [Group]='管理员'"
            Dim dt As Evvivia.DataTable = cmd.ExecuteReader
            For Each datarow As Evvivia.DataRow In dt.DataRows
                cbo.Items.Add(datarow("Name"))
            Next
            ' The first returned name becomes the default choice; DISTINCT gives no guaranteed
            ' order, so which name that is depends on the database.
            cbo.SelectedIndex = 0
End Sub
''' <summary>
''' Saves an edited account. The old name and old group identify the row to update;
''' AQN7AyvuIqjWNuxsA supplies them through the form title and TextBox1. The password column is
''' rewritten on every save from the PassWord control, whether or not it was changed.
''' </summary>
Public Sub AHVkoqIBjQXqCQtsm(ByVal e As Evvivia.ControlEventArgs)
            Dim cmd As New Evvivia.SQLCommand
            Dim OldnName As String
            Dim OldGroupName As String

            Dim UserName As String = e.Form.Controls("UserName").Value
            Dim Group As String = e.Form.Controls("UserGroup").Value
            Dim PassWord As String = e.Form.Controls("PassWord").Value
            '获取原来的组名称和用户名称由此对应permid
            OldnName = e.Form.Text.Split("-")(e.Form.Text.Split("-").Length - 1)
            OldGroupName = e.Form.Controls("TextBox1").text

            cmd.ConnectionName = "sqldb"
            If UserName = "" OrElse Group = "" Then
                MessageBox.Show("请输入用户名和用户分组!", "提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Else
                '修改名称之后的人员名称和用户名重复
                If Not UserName = OldnName Then
                    ' Runs only when the name changed. Because of Option Compare Text, a change in
                    ' letter case alone counts as unchanged and skips this check. Single quotes
                    ' are doubled so that a name such as O'Neil stays inside the SQL literal.
                    cmd.CommandText = "Select Count(*) From {Users} Where Name = '" & Replace(UserName, "'", "''") & "'"
                    If cmd.ExecuteScalar > 0 Then
                        MessageBox.Show("修改用户失败,存在同名用户!", "提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
                '修改某用户原来所属组（部门）,以及人员名称
                cmd.CommandText = "Update {Users} Set [Name] = '" & Replace(UserName, "'", "''") & "',[Group] = '" & Replace(Group, "'", "''")
                
                ' The WHERE clause matches both the old name and the old group, so an account with
                ' the same name in another group is not touched.
                cmd.CommandText &= "', [Password] = '" & _
                Evvivia.O0__0_O0.EncryptText(PassWord, "<ENCRYPTION_KEY>", "<ENCRYPTION_KEY>") & "' Where [Name]= '" & Replace(OldnName, "'", "''") & "' and [Group]='" & Replace(OldGroupName, "'", "''") & "'"
                ' Success needs exactly one affected row. Any other count, including 0 when the
                ' old name/group pair no longer exists, shows the failure message and leaves the
                ' form open.
                If cmd.ExecuteNonQuery = 1 Then
                    If OO_00oOO.Forms("用户管理").Opened Then
                        ' 重新初始化 登录账号 分组树
                        cmd.CommandText = "SELECT  * From {Users}"
                        Dim dt As Evvivia.DataTable = cmd.ExecuteReader
                        Dim tv As Evvivia.WinForm.TreeView
                        tv = OO_00oOO.Forms("用户管理").Controls("TreeView1")
                        ' The path "Group|Name" nests each user under its group node. That is why
                        ' the other handlers treat Level > 0 as a user node and take the parent
                        ' node's text as its group.
                        tv.BuildTree(dt, "Group|Name", "", "")
                    End If
                    e.Form.Close()
                Else
                    MessageBox.Show("更改用户失败!", "提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
End Sub
''' <summary>
''' Adds a blank group row and clears every check in the menu tree, so the new group starts with no
''' permissions shown; ExpandAll makes all menu nodes visible for ticking.
''' </summary>
Public Sub AGWiuEjeBOGQS11WR(ByVal e As Evvivia.ControlEventArgs)
'新建分组
      OO_00oOO.Tables("分组管理_Table1").AddNew()
            Dim tv As Evvivia.WinForm.TreeView = e.Form.Controls("TreeView1")
            For Each n As Evvivia.WinForm.TreeNode In tv.AllNodes
                n.Checked = False
            Next
            tv.ExpandAll()
End Sub
Public Sub AzZyOl2zDFiNv9AqZ(ByVal e As Evvivia.ControlEventArgs)
'导出实时联动成交确认统计表
     Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("联动次数统计_Table1")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
                book.Save(sd.FileName)
            End If
End Sub
''' <summary>
''' Checks every group row before saving. The first empty gname aborts the whole save, so no row is
''' written while any name is blank.
''' </summary>
Public Sub AW2DFwIer7qdDZWsO(ByVal e As Evvivia.ControlEventArgs)
 '//保存用户分组
            For Each row As Evvivia.Row In OO_00oOO.Tables("分组管理_Table1").Rows
                If row("gname")="" Then
                    System.Windows.Forms.MessageBox.Show("分组名不允许为空!")
                    Exit Sub
                End If
            Next
            ' Persists the "groups" DataTable, which includes the qx permission strings built by
            ' A7EvgrBrbVMZBbIWj.
            OO_00oOO.DataTables("groups").Save
                System.Windows.Forms.MessageBox.Show("用户分组保存成功!")
End Sub
''' <summary>
''' Adds an account. It needs a name and a group, refuses a name already present in Users, and
''' stores the password after passing it through EncryptText. The form closes only when the insert
''' reports exactly one row; any other count shows no message.
''' </summary>
Public Sub AKEUmtgq4n8gYdfUe(ByVal e As Evvivia.ControlEventArgs)
Dim cmd As New Evvivia.SQLCommand
            Dim UserName As String = e.Form.Controls("UserName").Value
            Dim Group As String = e.Form.Controls("UserGroup").Value
            Dim PassWord As String = e.Form.Controls("PassWord").Value
            cmd.ConnectionName = "sqldb"
            If UserName = "" OrElse Group = "" Then
                MessageBox.Show("请输入用户名和用户分组!", "提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Else
                ' The duplicate check covers every group, so a name must be unique across the
                ' whole Users table.
                cmd.CommandText = "Select Count(*) From {Users} Where Name = '" & Replace(UserName, "'", "''") & "'"
                If cmd.ExecuteScalar > 0 Then
                    MessageBox.Show("增加用户失败,存在同名用户!", "提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Else
                    cmd.CommandText = "Insert Into {Users} ([Name],[Group],[Password]) Values ('"
                    cmd.CommandText &= Replace(UserName, "'", "''") & "','" & Replace(Group, "'", "''") & "','" & _
                    Evvivia.O0__0_O0.EncryptText(PassWord, "<ENCRYPTION_KEY>", "<ENCRYPTION_KEY>") & "')"
                    ' After a successful insert, the open user-management tree is rebuilt from a
                    ' fresh read so the new account appears under its group.
                    If cmd.ExecuteNonQuery = 1 Then
                        If OO_00oOO.Forms("用户管理").Opened Then
                            ' 重新初始化 登录账号 分组树
                            cmd.CommandText = "SELECT  * From {Users}"
                            Dim dt As Evvivia.DataTable = cmd.ExecuteReader
                            Dim tv As Evvivia.WinForm.TreeView
                            tv = OO_00oOO.Forms("用户管理").Controls("TreeView1")
                            tv.BuildTree(dt, "Group|Name", "", "")
                        End If
                        e.Form.Close()
                    End If
                End If
            End If
End Sub
''' <summary>
''' Writes pending changes of the activity-record table; rows added by ABMwrhC8d7yhoJm19 reach the
''' database only here.
''' </summary>
Public Sub AGAKseAScOblv2Yn0(ByVal e As Evvivia.ControlEventArgs)
' //保存活动记录

            OO_00oOO.DataTables("活动记录").Save
                System.Windows.Forms.MessageBox.Show("保存成功!")
End Sub
''' <summary>
''' Appends a detail row to the "dayrpt.rptdetail" table; it is stored only when AARwhZyWhUBw4QOE6
''' saves rptdetail.
''' </summary>
Public Sub Azu1v30ilutFJt8Vs(ByVal e As Evvivia.ControlEventArgs)
'//生成明细
            OO_00oOO.Tables("dayrpt.rptdetail").AddNew()
End Sub
''' <summary>
''' Same caption-plus-rows export as the other grid exports, applied to "carddetail", with one extra
''' step: date formatting of the rptdate column.
''' </summary>
Public Sub A3gY57F6TorwqrQAw(ByVal e As Evvivia.ControlEventArgs)
'导出成交确认统计表
Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("carddetail")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
                ' The style is applied to the whole sheet column that matches rptdate's index in
                ' the grid. This needs a column named rptdate in the table.
                style.Format = "yyyy-MM-dd"
                sheet.Cols(t.Cols("rptdate").Index).Style = style

                book.Save(sd.FileName)
            End If
End Sub
''' <summary>
''' Exports grid "明细统计_Table1" in the caption-plus-rows layout.
''' </summary>
Public Sub AVdJn16occvgomfVg(ByVal e As Evvivia.ControlEventArgs)
''//导出明细统计
Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("明细统计_Table1")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
                book.Save(sd.FileName)
            End If
End Sub
Public Sub A6Hua2eoxQCuu5i6N(ByVal e As Evvivia.ControlEventArgs)
'取消按钮点击事件    
     e.Form.Close()
End Sub
''' <summary>
''' Exports grid "对赌统计_Table1" in the caption-plus-rows layout.
''' </summary>
Public Sub AhmMBGfpvVUEwLW2L(ByVal e As Evvivia.ControlEventArgs)
'//导出对赌
            Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("对赌统计_Table1")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
                book.Save(sd.FileName)

            End If
End Sub
Public Sub AqDd5qZLR8PV5LdyT(ByVal e As Evvivia.ControlEventArgs)
'取消按钮点击事件    
     e.Form.Close()
End Sub
''' <summary>
''' Exports grid "联动成单统计_Table1" in the caption-plus-rows layout.
''' </summary>
Public Sub AjhyrQTu6JqW8UMgV(ByVal e As Evvivia.ControlEventArgs)
'//导出联动成单日报表
Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("联动成单统计_Table1")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
                book.Save(sd.FileName)

            End If
End Sub
''' <summary>
''' Deletes the user selected in the user-management tree, even when the button is on another form.
''' </summary>
Public Sub AvCNJOxzemuZdaG3C(ByVal e As Evvivia.ControlEventArgs)
'删除用户
 Dim tv As Evvivia.WinForm.TreeView = OO_00oOO.Forms("用户管理").Controls("TreeView1")
            ' Level 0 nodes are groups, so only user nodes can be deleted here.
            If tv.SelectedNode.Level > 0 Then
                Dim cmd As New Evvivia.SQLCommand
                Dim username As String
                Dim gname As String
                username = tv.SelectedNode.Text
                gname = tv.SelectedNode.ParentNode.Text
                cmd.ConnectionName = "sqldb"

                ' The account is matched by both name and group, mirroring how the tree nests
                ' users under groups.
                cmd.CommandText = "Delete From {Users} Where [Name] = '" & Replace(username, "'", "''") & "' and [Group]='" & Replace(gname, "'", "''") & "'"
                cmd.ExecuteNonQuery

                ' The node is removed whatever ExecuteNonQuery returned, so the tree can drop a
                ' node even when no database row matched.
                tv.SelectedNode.Delete
            End If
End Sub
''' <summary>
''' Template-based export of the daily detail report; only Build and Save run, with no cells set
''' first.
''' </summary>
Public Sub AA4ig4S5nyCQBNIJh(ByVal e As Evvivia.ControlEventArgs)
''//导出明细日报表
Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("dayrpt")
              
                Dim book As New Evvivia.XLS.Book(OO_00oOO.ProjectPath & "Attachments\明细导出.xls")

                book.Build
                book.Save(sd.FileName)

            End If
End Sub
''' <summary>
''' Reloads dayrpt, rptdetail and daycard from the database, which discards unsaved edits in them.
''' It then rewrites five count columns of each dayrpt row from rptdetail. The results stay in
''' memory until AlFMFBe7x8dXWTsgL saves dayrpt.
''' </summary>
Public Sub AdpFTALgvciY75GiX(ByVal e As Evvivia.ControlEventArgs)
            '重置数据
            OO_00oOO.DataTables("dayrpt").Load()
            OO_00oOO.DataTables("rptdetail").Load()
            OO_00oOO.DataTables("daycard").Load()

            Dim _bldcs, _bldcd, _boss, _rw, _hbrw As Integer
            Dim rptDate As Date
            Dim shop As String
            Dim rptid As Integer
            ' Indexing by i works because the loop only changes column values and never adds or
            ' removes rows.
            For i As Integer = 0 To OO_00oOO.DataTables("dayrpt").DataRows.Count - 1
                shop = OO_00oOO.DataTables("dayrpt").DataRows(i)("cjr")
                rptDate = OO_00oOO.DataTables("dayrpt").DataRows(i).Item("rptdate")
                ' _Identify is the key stored in rptdetail.rptid, which links detail rows to this
                ' report row for the three type counts below.
                rptid = OO_00oOO.DataTables("dayrpt").DataRows(i).Item("_Identify")
                '联动成功客户数
                _bldcs = OO_00oOO.DataTables("rptdetail").Compute("Sum(ldcs)", "ldshop='" & Replace(shop, "'", "''") & "' and lddate='" & rptDate & "'")
                '联动成单客户数
                _bldcd = OO_00oOO.DataTables("rptdetail").Compute("Sum(ldcd)", "ldshop='" & Replace(shop, "'", "''") & "' and lddate='" & rptDate & "'")
                ' The two sums above match detail rows by shop name and date. For example, detail
                ' rows for that shop and date with ldcs 3 and 4 give bldcs = 7. These three counts
                ' instead match by rptid and by the cdlx type value.
                _boss = OO_00oOO.DataTables("rptdetail").Compute("Count(rptid)", "cdlx='老板' and rptid=" & rptid )
                _rw = OO_00oOO.DataTables("rptdetail").Compute("Count(rptid)", "cdlx='任务' and rptid=" & rptid )
                _hbrw = OO_00oOO.DataTables("rptdetail").Compute("Count(rptid)", "cdlx='合并任务' and rptid=" & rptid )

                ' Assigning to the row's columns updates the loaded table only; no Save runs in
                ' this handler.
                OO_00oOO.DataTables("dayrpt").DataRows(i)("bldcs") = _bldcs
                OO_00oOO.DataTables("dayrpt").DataRows(i)("bldcd") = _bldcd

                OO_00oOO.DataTables("dayrpt").DataRows(i)("boss") = _boss
                OO_00oOO.DataTables("dayrpt").DataRows(i)("rw") = _rw
                OO_00oOO.DataTables("dayrpt").DataRows(i)("hbrw") = _hbrw
            Next
End Sub
Public Sub AetLvqMUx3IRioShW(ByVal e As Evvivia.ControlEventArgs)
'取消按钮点击事
      
      e.Form.Close()
End Sub
''' <summary>
''' Tree event: unchecks the node's parent and checks all of its direct children, whatever the
''' node's own state. Deeper levels are not touched.
''' </summary>
Public Sub As5EZRJwLDseuLTuV(ByVal e As Evvivia.TreeViewEventArgs)
'//解决第一个节点的选中问题
            Dim tv As Evvivia.WinForm.TreeView = e.Form.Controls("TreeView1")
            Dim tnactive As Evvivia.WinForm.TreeNode = tv.SelectedNode
            ' Root nodes have no parent, hence the Nothing test.
            If e.Node.ParentNode IsNot Nothing Then
                e.Node.ParentNode.Checked = False
            End If
            For Each tn As Evvivia.WinForm.TreeNode In e.Node.Nodes
                tn.Checked = True
            Next
End Sub
''' <summary>
''' Opens the edit-user form for the node selected in this form's tree.
''' </summary>
Public Sub AQN7AyvuIqjWNuxsA(ByVal e As Evvivia.ControlEventArgs)
'修改用户信息
 Dim tv As Evvivia.WinForm.TreeView = e.Form.Controls("TreeView1")
            ' Only user nodes (Level > 0) open the form. A selected group node does nothing.
            If tv.SelectedNode.Level > 0 Then
                OO_00oOO.Forms("更改用户").Open(Int32.MaxValue, Int32.MaxValue)
                ' The save reads the old name from the title and the old group from TextBox1.
                OO_00oOO.Forms("更改用户").Text = "更改用户-" & tv.SelectedNode.Text
                OO_00oOO.Forms("更改用户").Controls("TextBox1").Text = tv.SelectedNode.ParentNode.Text
            End If
End Sub
Public Sub AjgPrsQUpp9pKxkR8(ByVal e As Evvivia.ControlEventArgs)
 Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("ldgx")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
                style.Format = "yyyy-MM-dd"
                sheet.Cols(t.Cols("rptdate").Index).Style = style

                book.Save(sd.FileName)
            End If
End Sub
''' <summary>
''' Builds the permission string for the current group: each checked non-root menu node adds
''' "parentName|nodeName,". For example, checked nodes a and b under group node R give "R|a,R|b,"
''' before the trailing comma is cut.
''' </summary>
Public Sub A7EvgrBrbVMZBbIWj(ByVal e As Evvivia.ControlEventArgs)
'//更改权限分组
            Dim tv As Evvivia.WinForm.TreeView = e.Form.Controls("TreeView1")
            Dim s As String
            For Each tn As Evvivia.WinForm.TreeNode In tv.AllNodes
                ' Node Name, not Text, is stored. Root nodes are skipped even when checked, so a
                ' whole menu group is granted only through its children.
                If tn.Checked AndAlso tn.Level <> 0 Then
                    s &= tn.ParentNode.Name & "|" & tn.Name & ","
                End If
            Next
            '\\截住最后一个逗号
            If s <> "" Then
                ' When nothing is checked, s is Nothing. In VB, Nothing equals "", so Substring is
                ' skipped and qx receives Nothing.
                s = s.Substring(0, s.Length - 1)
            End If
           ' The string goes to the group row currently selected in the grid, so the right group
           ' must be selected before clicking.
           OO_00oOO.Tables("分组管理_Table1").Current("qx") = s
            
            OO_00oOO.DataTables("groups").Save
            System.Windows.Forms.MessageBox.Show("分组【" & OO_00oOO.Tables("分组管理_Table1").Current("gname") & "】的权限授权成功!")
End Sub
Public Sub AJIF9zpOTjBi2JvgU(ByVal e As Evvivia.ControlEventArgs)
 '取消按钮点击事
      
      e.Form.Close()
End Sub
''' <summary>
''' Opens the group-management form, whose load handler AcQJUCA4HXri3uXiF builds the menu tree.
''' </summary>
Public Sub AInM225aYytggHhh5(ByVal e As Evvivia.ControlEventArgs)
OO_00oOO.Forms("分组管理").Open(Int32.MaxValue, Int32.MaxValue)
End Sub
''' <summary>
''' Load of the data-permission form: shows the user selected in the user-management tree, then
''' ticks each row in "groups" whose gname appears as qxgroup in that user's usergroups rows. Stale
''' checks are cleared first, so only this user's grants show.
''' </summary>
Public Sub Acz2m5r47su9cvTbe(ByVal e As Evvivia.FormEventArgs)
'//选中现有权限
            OO_00oOO.Tables("groups").ClearCheckedRows()
            Dim UName As String

            ' This relies on A3gDQl4EhOzepkABT having opened the form while a user node was
            ' selected in that tree.
            Dim tv As Evvivia.WinForm.TreeView = OO_00oOO.Forms("用户管理").Controls("TreeView1")
            UName = tv.SelectedNode.Text
            e.Form.Controls("TextBox1").text = UName
            ' The name also goes into TextBox1, where AIZqOeMszNxrB3kwD reads it back when saving.
            e.Form.Text = e.Form.Text & "-" & UName
            Dim iselect As Integer
            Dim cmd As New Evvivia.SQLCommand
            cmd.ConnectionName = "sqldb"
            cmd.CommandText = "select * from usergroups where username='" & Replace(UName, "'", "''") & "'"
            Dim ldt As Evvivia.DataTable = cmd.ExecuteReader
            If Not(ldt Is Nothing) Then
                For Each dr As Evvivia.DataRow In ldt.DataRows
                    For iselect = 0 To OO_00oOO.Tables("groups").Rows.Count - 1
                        ' The name comparison is case-insensitive because of Option Compare Text.
                        If OO_00oOO.Tables("groups").Rows(iselect)("gname")=dr("qxgroup") Then
                            OO_00oOO.Tables("groups").Rows(iselect).Checked = true
                        End If
                    Next
                Next
            End If
End Sub
''' <summary>
''' Persists rptdetail, including rows added by Azu1v30ilutFJt8Vs.
''' </summary>
Public Sub AARwhZyWhUBw4QOE6(ByVal e As Evvivia.ControlEventArgs)
'//保存明细数据
            OO_00oOO.DataTables("rptdetail").Save
                System.Windows.Forms.MessageBox.Show("保存成功!")
End Sub
''' <summary>
''' Form load: builds the user tree from every Users row, grouped by Group.
''' </summary>
Public Sub AWOSdk3DSN5OPI6bY(ByVal e As Evvivia.FormEventArgs)
'//初始化分组树
            Dim cmd As New Evvivia.SQLCommand
            cmd.ConnectionName = "sqldb"
            cmd.CommandText = "SELECT  * From {Users}"
            Dim dt As Evvivia.DataTable = cmd.ExecuteReader
            Dim tv As Evvivia.WinForm.TreeView = e.Form.Controls("TreeView1")
            tv.BuildTree(dt, "Group|Name", "", "")
End Sub
''' <summary>
''' Deletes the current group only when it is not the built-in administrators group and no Users row
''' references it.
''' </summary>
Public Sub A3V5igphloRzRGWF6(ByVal e As Evvivia.ControlEventArgs)
'//删除分组

            Dim gname As String = OO_00oOO.Tables("分组管理_Table1").Current("gname")
            If gname = "管理员" Then
                MessageBox.Show("管理员组为系统内置分组,不允许删除!")
                Exit Sub
            End If
            Dim cmd As New Evvivia.SQLCommand
            cmd.ConnectionName = "sqldb"
            cmd.CommandText = "select count(*) from [Users] where [Group]='" & Replace(gname, "'", "''") & "'"
            ' Any account still in this group blocks the delete.
            If cmd.ExecuteScalar > 0 Then
                MessageBox.Show("此分组下存在用户,不允许删除!")
                Exit Sub
            Else
        ' The row is only removed from the grid's table; this handler calls no Save afterward.
        OO_00oOO.Tables("分组管理_Table1").Current.Delete()
    end If
End Sub
Public Sub ABMwrhC8d7yhoJm19(ByVal e As Evvivia.ControlEventArgs)
'新建活动记录
OO_00oOO.Tables("活动记录").AddNew()
End Sub
''' <summary>
''' Reloads carddetail from the database with only the rows whose kh equals the text in TextBox1;
''' single quotes are doubled to keep the value a single literal.
''' </summary>
Public Sub AoHtTnp88ayIh3IQ1(ByVal e As Evvivia.ControlEventArgs)
'//过滤卡成单明细和进行联动的保单号
 Dim kh As String = e.Form.Controls("TextBox1").text
            Dim filter As String = "kh ='" & Replace(kh, "'", "''") & "'"
            OO_00oOO.DataTables("carddetail").LoadFilter = filter
            OO_00oOO.DataTables("carddetail").Load
End Sub
''' <summary>
''' Load of the group-management form: builds the menu tree from table "menu" with menu groups at
''' level 0 and menus under them, the shape that A7EvgrBrbVMZBbIWj reads as parent|child. It also
''' hides the raw qx string column from the grid.
''' </summary>
Public Sub AcQJUCA4HXri3uXiF(ByVal e As Evvivia.FormEventArgs)
 Dim tv As Evvivia.WinForm.TreeView = e.Form.Controls("TreeView1")
            tv.BuildTree("menu", "groups|mname", "", "")
            OO_00oOO.Tables("分组管理_Table1").Cols("qx").Visible = False
End Sub
Public Sub AU37AWb1EdaNWuH66(ByVal e As Evvivia.ControlEventArgs)
'转到新建用户表单
 OO_00oOO.Forms("增加用户").Open(Int32.MaxValue, Int32.MaxValue)
End Sub
''' <summary>
''' Refills ComboBox2 with the names of users in the group shown in ComboBox1.
''' </summary>
Public Sub AbcroKgZDuzCrJfR0(ByVal e As Evvivia.ControlEventArgs)
Dim cmd As New Evvivia.SQLCommand
            cmd.ConnectionName = "sqldb"
            cmd.CommandText = "select * from Users where [Group]='" & Replace(e.Form.Controls("ComboBox1").text, "'", "''") & "'"
            Dim dt As Evvivia.DataTable = cmd.ExecuteReader
            e.Form.Controls("ComboBox2").ComboList = dt.GetComboListString("name", "", "")

End Sub
''' <summary>
''' Replaces the selected user's group grants: it deletes all of that user's usergroups rows, then
''' inserts one row per checked "groups" row.
''' </summary>
Public Sub AIZqOeMszNxrB3kwD(ByVal e As Evvivia.ControlEventArgs)
'//保存权限
            Dim cmd As New Evvivia.SQLCommand
            Dim username As String
            Dim qxgroupname As String
            username = e.Form.Controls("TextBox1").text
            cmd.ConnectionName = "sqldb"
            '//删除当前权限
            '//把原来的权限删除，再重新写入一次
            cmd.CommandText = "delete from usergroups where username='" & Replace(username, "'", "''") & "'"

            ' The delete runs before any insert. If an insert later fails, the loop stops, so the
            ' user keeps only the grants inserted before that point.
            cmd.ExecuteNonQuery
            For Each r As Evvivia.Row In OO_00oOO.Tables("groups").GetCheckedRows
                qxgroupname = r("gname")
                cmd.CommandText = "insert into usergroups (username,qxgroup) values ('" & Replace(username, "'", "''") & "','" & Replace(qxgroupname, "'", "''") & "')"
                ' Each insert must affect exactly one row; otherwise a failure message is shown
                ' and the remaining checked groups are skipped.
                If Not(cmd.ExecuteNonQuery = 1) Then
                    System.Windows.Forms.MessageBox.Show("权限保存失败!")
                    
                    Exit Sub
                End If
            Next
            System.Windows.Forms.MessageBox.Show("权限保存成功!")
End Sub
''' <summary>
''' Exports grid "贡献汇总_Table1" in the caption-plus-rows layout.
''' </summary>
Public Sub AdqziTJ61w5LSlFLe(ByVal e As Evvivia.ControlEventArgs)
'导出业绩汇总
 Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("贡献汇总_Table1")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
          
                book.Save(sd.FileName)
            End If
End Sub
''' <summary>
''' Persists dayrpt, including the counts recomputed by AdpFTALgvciY75GiX.
''' </summary>
Public Sub AlFMFBe7x8dXWTsgL(ByVal e As Evvivia.ControlEventArgs)
'//保存
            OO_00oOO.DataTables("dayrpt").Save
                System.Windows.Forms.MessageBox.Show("保存成功!")
End Sub
Public Sub AwFN9XYOpgDIgRIhL(ByVal e As Evvivia.ControlEventArgs)

'// 导出成单日报表
Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then
                Dim t As Table = OO_00oOO.Tables("dayrpt")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
                style.Format = "yyyy-MM-dd"
            sheet.Cols(t.Cols("rptdate").Index).Style = style

                book.Save(sd.FileName)
            End If
End Sub
Public Sub AfWOZFw8UQp6Qzlji(ByVal e As Evvivia.ControlEventArgs)
'导出成单奖励数据
Dim sd As New SaveFileDialog()
            sd.Filter = "Excel文件|*.xls"
            If sd.ShowDialog() = DialogResult.OK Then

                Dim t As Table = OO_00oOO.Tables("成单奖励_Table1")
                Dim book As New Evvivia.XLS.Book
                Dim sheet As Evvivia.XLS.Sheet = book.Sheets(0)
                Dim style As Evvivia.XLS.Style = book.NewStyle
                For i As Integer = 0 To t.Cols.Count - 1
                    sheet(0, i).Value = t.Cols(i).Caption
                Next
                For i As Integer = 0 To t.Rows.Count - 1
                    For j As Integer = 0 To t.Cols.Count - 1
                        sheet(i + 1, j).Value = t.Rows(i)(j)
                    Next
                Next
                book.Save(sd.FileName)
            End If
End Sub
''' <summary>
''' Persists daycard edits.
''' </summary>
Public Sub AJuCaNiHSw2e63kKp(ByVal e As Evvivia.ControlEventArgs)
OO_00oOO.DataTables("daycard").Save
                System.Windows.Forms.MessageBox.Show("保存成功!")
End Sub
''' <summary>
''' Opens the data-permission form only for a user node; its load handler then reads this same
''' selected node.
''' </summary>
Public Sub A3gDQl4EhOzepkABT(ByVal e As Evvivia.ControlEventArgs)
'进入数据权限
Dim tv As Evvivia.WinForm.TreeView=e.Form.Controls("TreeView1")
If tv.SelectedNode.Level>0 then
OO_00oOO.Forms("数据权限").Open(Int32.MaxValue, Int32.MaxValue)
End if
End Sub
''' <summary>
''' Deletes the current activity record and saves at once, unlike the other deletes, which wait for
''' a separate save.
''' </summary>
Public Sub AqKBFL1z15IQKVI3C(ByVal e As Evvivia.ControlEventArgs)
 '  // 删除按钮的点击事件
            Dim t As Evvivia.Table = OO_00oOO.Tables("活动记录")
        If (t.Current IsNot Nothing) Then
            t.Current.Delete()
            ' The Nothing check above ensures there is a current row to delete.
            OO_00oOO.DataTables("活动记录").Save
        End if
            t = Nothing
End Sub
Public Sub ARuQvfkWpAZHer5IZ(ByVal e As Evvivia.ControlEventArgs)
Dim cmd As New Evvivia.SQLCommand
            cmd.ConnectionName = "sqldb"
            cmd.CommandText = "select * from Users where [Group]='" & Replace(e.Form.Controls("ComboBox1").text, "'", "''") & "'"
            Dim dt As Evvivia.DataTable = cmd.ExecuteReader
            e.Form.Controls("ComboBox2").ComboList = dt.GetComboListString("name", "", "")

End Sub
''' <summary>
''' Marks each checked dayrpt row as audited by setting shbz to "1", saving each row on its own, and
''' counting them.
''' </summary>
Public Sub AUd3m44zU9dxnm9j4(ByVal e As Evvivia.ControlEventArgs)
'//自动审核
            Dim i As Integer
            For Each row As Evvivia.Row In OO_00oOO.Tables("dayrpt").GetCheckedRows
                ' Each row is saved immediately, so rows processed before an error stay saved.
                row("shbz") = "1"
                row.Save
                i = i + 1

            Next
            OO_00oOO.Tables("dayrpt").ClearCheckedRows
            ' Checks are cleared before the message. For example, 3 checked rows give "共审核3条数据",
            ' and with none checked i stays 0.
            System.Windows.Forms.MessageBox.Show("审核完成!共审核" & i & "条数据")
End Sub
End Module

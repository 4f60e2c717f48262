' Event handlers and one function for a WinForm order app: a login form, a product picker tree
' that fills 订单明细, checkbox toggles on 订单明细, a stock in/out choice, and a table/column picker for
' 用户组. The login button calls 登录 by name through Functions.Execute, and the saved account prefills
' the form on its next load. The product tree lists 产品信息表 minus products already in 订单明细. Its
' checked leaves become new rows priced from a column named after the current customer, and those
' nodes are then removed. Option Compare Text makes every string = and <> here case-insensitive,
' including the password check.
Option Compare Text
Imports Evvivia
Imports Evvivia.WinForm


Public Module UserCode

    ''' <summary>
    ''' Developers only close this form; any other user type exits the whole project.
    ''' </summary>
    Public Sub AY1qnP0g6yLkV2PyC(ByVal e As Evvivia.ControlEventArgs)
        If User.Type = UserTypeEnum.Developer Then
            e.Form.Close()
        Else
            Syscmd.Project.Exit()
        End If
    End Sub

    Public Sub AfJGwifLxckin9tfd(ByVal e As Evvivia.ControlEventArgs)
        ' The return value of 登录 is discarded, so success shows only through 登录 closing the 登录
        ' form.
        Functions.Execute("登录", e.Form.Controls("账号").text, e.Form.Controls("密码").text)
    End Sub

    Public Sub A9STcuRiSda7rPmKq(ByVal e As Evvivia.FormEventArgs)
        Dim cmd As New SQLCommand
        cmd.ConnectionName = "dd"
        cmd.CommandText = "select 产品分类,产品名称,产品规格 from {产品信息表}"
        Dim dt As DataTable = cmd.ExecuteReader

        Dim tree As TreeView = e.Form.Controls("TreeView1")
        tree.Nodes.Clear()

        Dim dict As New Dictionary(Of String, String)

        '删除掉此订单号已添加的产品名称
        For Each r As Row In Tables("订单明细").Rows
            ' Drops each product whose three key columns match a row already in 订单明细. Quotes are
            ' doubled so that, for example, O'Neil is written as O''Neil and the filter stays
            ' valid.
            dt.DeleteFor("产品分类='" & Replace(r("产品分类"), "'", "''") & "' and 产品名称='" & Replace(r("产品名称"), "'", "''") & "' and 产品规格='" & Replace(r("产品规格"), "'", "''") & "'")
        Next

        ' If every product is already used, the form closes instead of showing an empty tree.
        If dt.DataRows.Count = 0 Then
            MessageBox.Show("产品信息表 的数据已经用完,请将 产品信息告知管理员添加,再批量选择")
            e.Form.Close()
        Else
            ' The path yields three levels: 0 is category, 1 is name, 2 is spec. The add handler
            ' and the counter rely on level 2 being the spec.
            tree.buildtree(dt, "产品分类|产品名称|产品规格")
        End If

    End Sub

    Public Sub AK2o5JsbQdXLgsSkw(ByVal e As Evvivia.FormEventArgs)
        If Not Forms("订单明细").Opened Then Forms("订单明细").Open()
        '显示选择框
        Tables("订单明细").ShowCheckBox = True
        For Each r As Row In Tables("订单明细").Rows
            r.Checked = False
        Next
    End Sub

    Public Sub AEXNbtu1MNfaPgNqy(ByVal e As Evvivia.FormEventArgs)
        Tables("订单明细").ShowCheckBox = False
    End Sub

    Public Sub AmusZGimhrnPXh320(ByVal e As Evvivia.ControlEventArgs)
        '获取客户单价
        Dim customer As String = Tables("订单管理").Current("客户名称")
        ' If the customer has a 客户管理 record, the query also reads a column named after that
        ' customer. ] is doubled so that names containing it stay one bracketed identifier.
        Dim findRow = DataTables("客户管理").SQLFind("客户名称='" & customer.Replace("'", "''") & "'")

        Dim cmd As New SQLCommand
        cmd.ConnectionName = "dd"
        If findRow Is Nothing Then
            cmd.CommandText = "select 产品分类,产品名称,产品规格 from {产品信息表}"
        Else
            cmd.CommandText = "select 产品分类,产品名称,产品规格,[" & customer.Replace("]", "]]") & "] from {产品信息表}"
        End If

        Dim dels As New List(Of TreeNode)
        Dim reader As DataTable = cmd.ExecuteReader
        For Each node As TreeNode In e.Form.Controls("TreeView1").AllNodes
            If node.Level < 2 Then Continue For
            If Not node.Checked Then Continue For

            Dim r = Tables("订单明细").AddNew
            ' For a level-2 node, a FullName of A\B\C fills 产品分类 A, 产品名称 B and 产品规格 C.
            Dim parts As String() = node.FullName.Split("\"c)
            Dim cols As String() = {"产品分类", "产品名称", "产品规格"}
            For l As Integer = 0 To 2
                r(cols(l)) = parts(l)
            Next

            Dim row = reader.Find("产品分类='" & Replace(r("产品分类"), "'", "''") & "' and 产品名称='" & Replace(r("产品名称"), "'", "''") & "' and 产品规格='" & Replace(r("产品规格"), "'", "''") & "'")

            ' The new row is already added; when no product matches, it stays unpriced and its
            ' node stays in the tree.
            If row Is Nothing Then Continue For

            If Not findRow Is Nothing Then
                r("产品单价") = row(customer)
            Else
                ' Without a customer record there is no price column, so the price is 0.
                r("产品单价") = 0
            End If

            dels.Add(node)
        Next

        ' Nodes are deleted only after the loop, so AllNodes is not changed while it is being
        ' enumerated.
        For n As Integer = 0 To dels.Count - 1
            dels(n).Delete()
        Next

        Tables("订单明细").Save()

        ' Groups rows by product key with the latest 交货日期 first.
        Tables("订单明细").Sort = "产品分类,产品名称,产品规格,交货日期 desc"
    End Sub

    Public Sub An9IZMIPhCdlON45n(ByVal e As Evvivia.ControlEventArgs)
        ' The filter 1=2 matches no rows, so 出入库 loads empty before 订单出入库 fills it.
        DataTables("出入库").LoadFilter = "1=2"
        DataTables("出入库").Load()
        RibbonTabs.SelectedTab = RibbonTabs("出入库")
        ' The form caption picks the direction; any other caption just closes the form.
        If e.Form.Text = "订单入库选择" Then
            Functions.Execute("订单出入库", Tables("订单明细").Current("订单号"), "入库")
        ElseIf e.Form.Text = "订单出库选择" Then
            Functions.Execute("订单出入库", Tables("订单明细").Current("订单号"), "出库")
        End If
        e.Form.Close()

        MainTable = Tables("出入库")
    End Sub

    Public Sub Ag8zIDO1tj2phrGZX(ByVal e As Evvivia.TreeViewEventArgs)

        ' Checking a node cascades to all its descendants. Checking a category with three specs
        ' under it therefore counts those three specs.
        For Each n As TreeNode In e.Node.AllNodes
            n.Checked = e.Node.Checked
        Next

        Dim checkedCount As Integer = 0
        For Each n As TreeNode In e.Form.Controls("TreeView1").AllNodes
            If n.Checked AndAlso n.Level = 2 Then
                checkedCount += 1
            End If
        Next

        e.Form.Controls("Label1").text = "当前选中: " & checkedCount & " 个"

    End Sub

    Public Sub AS2FaonmoUSKL2CbV(ByVal e As Evvivia.ControlEventArgs)
        Dim tree As TreeView = e.Form.Controls("TreeView1")
        Dim selNode As TreeNode = tree.SelectedNode
        If Not selNode Is Nothing Then
            selNode.ExpandAll()
        Else
            ' With nothing selected, the whole tree expands.
            tree.ExpandAll()
        End If
    End Sub

    Public Sub AJ5e1quknBM02fQQr(ByVal e As Evvivia.FormEventArgs)
        ' Shows the account that 登录 saved under "zh".
        e.Form.Controls("账号").value = ProjectConfig.GetConfigValue("zh")

    End Sub

    Public Sub As26T5DtRyZHVkwCM(ByVal e As Evvivia.ControlEventArgs)
        Dim tree As TreeView = e.Form.Controls("TreeView1")
        Dim sel As String = Tables("用户组").Current("用户组")

        For Each n As TreeNode In tree.AllNodes
            ' A checked level-0 node adds a table-wide row with no 列名. A checked level-1 node adds
            ' a row for its column under the parent table. Checking both a table and its columns
            ' adds all of those rows.
            If Not n.Checked Then Continue For
            Dim r = Tables("用户组").AddNew
            r("用户组") = sel
            If n.Level = 0 Then
                r("表名") = n.Name
            ElseIf n.Level = 1 Then
                r("表名") = n.ParentNode.Name
                r("列名") = n.Name
            End If
        Next

        DataTables("用户组").Save()
        ' The dropdown closes only after the save.
        e.Form.DropDownBox.CloseDropdown()
    End Sub

    Public Sub AJQoO93q5Mkki32nq(ByVal e As Evvivia.ControlEventArgs)
        For Each r As Row In Tables("订单明细").Rows
            r.Checked = Not r.Checked
        Next
    End Sub

    Public Sub AURydkWxCFzPDNZxt(ByVal e As Evvivia.FormEventArgs)
        Dim dict As New Dictionary(Of String, String)
        Dim sel As String = Tables("用户组").Current("用户组")
        Dim rows As List(Of DataRow) = DataTables("用户组").SQLSelect("用户组='" & sel.Replace("'", "''") & "'")
        For Each r As DataRow In rows
            ' Duplicate table/column pairs in 用户组 would make Add throw, so each key is added once.
            If Not dict.ContainsKey(r("表名") & "-" & r("列名")) Then
                dict.Add(r("表名") & "-" & r("列名"), "")
            End If
        Next

        Dim tree As TreeView = e.Form.Controls("TreeView1")
        tree.Nodes.Clear()
        For Each t As Evvivia.Table In Tables
            Dim node As TreeNode = tree.Nodes.Add(t.Name)
            For i As Integer = 0 To t.Cols.Count - 1
                ' Columns already granted to this group are left out. A table-level row's key has
                ' no column part, so it hides none.
                If dict.ContainsKey(t.Name & "-" & t.Cols(i).Name) Then Continue For
                node.Nodes.Add(t.Cols(i).Name)
            Next
            ' Tables whose columns are all granted are removed from the tree.
            If node.Nodes.Count = 0 Then
                node.Delete()
            End If
        Next

    End Sub

    Public Sub AJU41ZkGoN0WzzeCX(ByVal e As Evvivia.ControlEventArgs)
        For Each r As Row In Tables("订单明细").Rows
            r.Checked = True
        Next
    End Sub

    Public Sub AhLb5NVGoxUqD1Kyr(ByVal e As Evvivia.ControlEventArgs)

        ' Closes without saving anything.
        e.Form.DropDownBox.CloseDropdown()

    End Sub

    ''' <summary>
    ''' 登录: Args(0) the account, Args(1) the password. An enabled user of 用户 whose stored password
    ''' is 029's hash of the one typed is logged in: the account is kept as config "zh" for the
    ''' login form's next start and the form closes; otherwise the login is refused.
    ''' </summary>
    Public Function 登录(ByVal Args() As Object)
        Dim r As DataRow = DataTables("用户").SQLFind("账号='" & Replace(Args(0), "'", "''") & "' and 启用=1")
        ' OrElse stops 密码 from being read when no user matched.
        If r Is Nothing OrElse r("密码") <> MD5Encrypt(MD5Encrypt(Args(1) & "ct-管理系统") & "~@54)FP[]") Then
            MessageBox.Show("账号或密码错误")
            Return False
        End If
        ProjectConfig.SaveConfigValue("zh", Args(0))
        Forms("登录").Close()
        Return True
    End Function

End Module

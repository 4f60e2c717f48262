' Event handlers for an order-detail table tie each new line to the order currently selected in
' 订单管理 and give it a unique 明细键 key. That key links detail rows to 出入库 rows: while any exist,
' deleting or editing the line is refused. Changing 交货日期 is refused when another line already has
' the same product and date. Quantity or price edits recompute 总额, and each save passes the order
' number to 订单_明细同步.
Option Compare Text
Imports Evvivia

Public Module UserCode
    '明细表事件
    Public Sub DataRowAdding(ByVal e As Evvivia.DataRowEventArgs)
        '正在添加数据,请为添加的数据新行的各列设置初始值
        ''正在添加数据,我们把"订单"表主表的订单号作为明细表的关键字
        e.DataRow("订单号") = Tables("订单管理").Current("订单号")
        ' The key is "ct", an 18-digit timestamp down to ten-thousandths of a second, and three
        ' random characters, so rows added in the same instant still differ.
        e.DataRow("明细键") = "ct" & Format(Now, "yyyyMMddHHmmssffff") & Rand.NextString(3)
        e.DataRow("订单数量") = 0
    End Sub

    '禁止删除的数据
    Public Sub BeforeDeleteDataRow(ByVal e As Evvivia.DataRowEventArgs)
        '表输出数据前，检查数据能否删除
        If DataTables("出入库").SQLFind("明细键='" & e.DataRow("明细键") & "'", "", 0) IsNot Nothing Then
            ' Cancelling keeps the row, and the error shown on 备注 tells the user why.
            e.Cancel = True
            e.DataRow.SetError("备注", "此明细 有 出入库 操作,不能删除" & vbCrLf & "如果要删除明细:请先删除 出入库 里面的数据")
        End If
    End Sub
    '删除明细数据后,把与之相关的数据 删除
    Public Sub DataRowDeleting(ByVal e As Evvivia.DataRowEventArgs)
        '正在删除数据,可在此处执行与该数据相关其他数据联动删除的代码.
        e.DataTable.SQLDeleteFor("明细键='" & e.DataRow("明细键") & "'")
    End Sub

    '编辑单元格事件
    Public Sub StartEdit(ByVal e As Evvivia.RowColEventArgs)
        '开始编辑一个单元格，返回True取消编辑。
        If Tables("订单管理").Current("安排") Then
            ' An order flagged 安排 blocks edits to every detail cell; this is checked before stock
            ' movements.
            MessageBox.Show("此订单: " & Tables("订单管理").Current("订单号") & " 已安排,禁止修改" & vbCrLf & "如要修改请联系管理员")
            e.Cancel = True
            Exit Sub
        End If
        If DataTables("出入库").SQLFind("明细键='" & e.Row("明细键") & "'", "", 0) IsNot Nothing Then
            MessageBox.Show("此订单: " & Tables("订单管理").Current("订单号") & " 已有 出入库 操作,禁止修改" & vbCrLf & "如要修改请先 删除  出入库操作")
            e.Cancel = True
            Exit Sub
        End If
        Select Case e.Col.Name
            Case "产品大类", "产品小类", "产品名称", "产品规格", "产品编码"
            Case "订单号", "明细键"
            Case "已入库", "已出库"
        End Select
    End Sub
    '值更改 触发执行的事件
    Public Sub DataColChanging(ByVal e As Evvivia.DataColEventArgs)
        '正在更改列值,返回True取消本次更改.
        '定义产品的详情 检查需要检查是否重复的数据
        Dim CheckColumns() As String = {"产品分类", "产品名称", "产品规格"}

        Select Case e.DataCol.Name
            Case "交货日期"
                ' A cleared date skips the duplicate check and is accepted.
                If IsNothing(e.NewValue) Then
                    Exit Sub
                End If
                '在新数值不等于空的情况下 进行查找
                Dim conditions As New List(Of String)
                For i = 0 To CheckColumns.Length - 1
                    ' Single quotes inside values are doubled so they cannot end the quoted
                    ' literal early.
                    conditions.Add(CheckColumns(i) & "='" & Replace(e.DataRow(CheckColumns(i)), "'", "''") & "'")
                Next
                ' Date literal syntax follows the source type of connection dd: type 1 wraps the
                ' value in #, type 2 in single quotes, and any other type adds no date condition.
                If Connections.Item("dd").SourceType = 1 Then
                    conditions.Add("交货日期=#" & e.NewValue & "#")
                ElseIf Connections.Item("dd").SourceType = 2 Then
                    conditions.Add("交货日期='" & e.NewValue & "'")
                End If
                '取出值
                Dim filter As String = String.Join(" and ", conditions.ToArray())
                If (e.DataTable.Find(filter, "", 0) IsNot Nothing) Then
                    e.Cancel = True
                    MessageBox.Show("此订单明细已存在这个产品和日期: " & e.NewValue)
                End If

        End Select
    End Sub
    Public Sub DataColChanged(ByVal e As Evvivia.DataColEventArgs)
        '值更改后 执行这个事件
        If e.DataCol.Name = "订单数量" Or e.DataCol.Name = "产品单价" Then
            ' A cleared quantity or price is set to 0 before 总额 is recomputed.
            If e.DataRow.IsNull(e.DataCol.Name) Then
                e.DataRow(e.DataCol.Name) = 0
            End If
            If e.DataRow("订单数量") = 0 OrElse e.DataRow.IsNull("订单数量") OrElse e.DataRow("产品单价") = 0 OrElse e.DataRow.IsNull("产品单价") Then
                e.DataRow("总额") = 0
            Else
                ' E.g. quantity 5 and price 2.5 give 总额 12.5.
                e.DataRow("总额") = e.DataRow("订单数量") * e.DataRow("产品单价")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs after each saved row to sync that row's order.
    ''' </summary>
    Public Sub AfterSaveDataRow(ByVal e As Evvivia.DataRowEventArgs)
        '数据已保存,据此同步订单的入库出库
        Functions.Execute("订单_明细同步", e.DataRow("订单号"))
    End Sub
    Public Sub Click(ByVal e As Evvivia.RowColEventArgs)
        '单击一个单元格后执行的事件
        If e.Table.ShowCheckBox Then
            ' When checkboxes are shown, clicking any cell toggles the current row's check.
            e.Table.Current.Checked = Not e.Table.Current.Checked
        End If
    End Sub


End Module

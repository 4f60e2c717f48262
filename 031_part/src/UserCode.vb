' Event handlers for an order-detail table. While a cell is edited they build its dropdown list
' from the paper settings. When a column changes they copy prices and costs from lookup tables and
' recompute amount, total cost and profit. Each assignment to a watched column raises
' DataColChanged again, so one edit can run through several calculations. Saving a line first
' gives back the stock its last save took and then takes the current quantity; deleting gives back
' the saved quantity. New lines get today's date, numbers built from that date, and the discount
' of their order.
Option Compare Text
Imports Evvivia

Public Module UserCode
    '在修改单元格内容之前触发此过程，可在此处理制版费的逻辑
    Public Sub PrepareEdit(ByVal e As RowColEventArgs)
        Select Case e.Col.Name
            Case "制版类型", "制版费用"
                If e.Row("需要制版") = False Then
                    ' Plate type and fee are edited only on a line that needs plate-making.
                    e.Cancel = True
                End If
        End Select
        ' The dropdown list is rebuilt each time the focused cell starts editing, so the choices
        ' follow this row's current category and paper rather than those of the row edited before.
        If e.IsFocusCell = True Then'编辑订单表中的产品的纸张，规格，单位，要和纸张库联动
            If e.Col.Name = "纸张名称" Then
                Dim dt As DataTable
                dt = DataTables("纸张设置")
                '设置它的ComboList属性，通过GetComboListString方法来根据产品类别得到一个ComboList
                e.Col.ComboList = dt.GetComboListString("纸张名称", "产品类别 = '" & e.Row("产品类别") & "'", "")
            Else
                If e.Col.Name = "产品规格" Then
                    ' Size and unit lists both come from the first paper-settings row that matches
                    ' both category and paper name; the stored field text is used as the whole
                    ' dropdown list.
                    Dim dr As DataRow = DataTables("纸张设置").Find("产品类别 = '" & e.Row("产品类别") & "' and 纸张名称='" & e.Row("纸张名称") & "'", "", 0)
                    If dr IsNot Nothing Then
                        e.Col.ComboList = dr("规格")
                    End If
                Else
                    If e.Col.Name = "单位" Then
                        Dim dr As DataRow = DataTables("纸张设置").Find("产品类别 = '" & e.Row("产品类别") & "' and 纸张名称='" & e.Row("纸张名称") & "'", "", 0)
                        If dr IsNot Nothing Then
                            e.Col.ComboList = dr("单位")
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    '列内容变化时触发，这里处理成本总价，利润，金额，制版成本等更新
    Public Sub DataColChanged(ByVal e As DataColEventArgs)
        '纸张单价自动填充
        If e.DataCol.Name = "纸张名称" Then
            Dim dr As DataRow
            ' The price lookup matches on paper name only, so when categories share a name the
            ' first match supplies the price.
            dr = DataTables("纸张设置").Find("纸张名称 = '" & e.DataRow.Item("纸张名称") & "'", "", 0)
            If dr IsNot Nothing Then
                '设置订单明细表的单价
                e.DataRow.Item("单价") = dr.Item("单价")
            End If
        End If
        '更新后期价格
        If e.DataCol.Name = "工艺名称" Then
            ' The process column holds comma-separated names: "A,B" becomes IN ('A','B'). Setting
            ' post-process price raises this handler again and updates the amount; setting process
            ' cost updates the total cost and then the profit.
            e.DataRow("后期价格") = DataTables("工艺价格表").Compute("Sum(价格)", "工艺名称 in ('" & e.DataRow("工艺名称").replace(",", "','") & "')")
            e.DataRow("工艺成本") = DataTables("工艺价格表").Compute("Sum(工艺成本)", "工艺名称 in ('" & e.DataRow("工艺名称").replace(",", "','") & "')")
        End If
        '制版类型变化调用
        If e.DataCol.Name = "制版类型" Then
            ' The copied plate fee changes the amount, and the copied plate cost changes the total
            ' cost.
            Dim dr As Datarow = DataTables("制版价格表").Find("制版名称 = '" & e.DataRow("制版类型") & "'", "", 0)
            If dr IsNot Nothing Then
                e.DataRow("制版厂家") = dr("制版厂家")
                e.DataRow("制版成本") = dr("制版成本")
                e.DataRow("制版费用") = dr("制版费用")
            End If
        End If
        '增加订单时，使纸张联动到纸张表
        If e.DataCol.Name = "纸张名称" Then
            Dim dr As DataRow
            dr = DataTables("纸张设置").Find("纸张名称 = '" & e.DataRow.Item("纸张名称") & "'", "", 0)
            If dr IsNot Nothing Then
                '设置订单明细表的纸张ID，减少库存时用得上
                e.DataRow.Item("纸张ID") = dr.Item("纸张ID")
            Else
                '如果不存在就在页面添加此纸张
                Dim newRow As Row
                ' Only name and category are set on the new paper row, so the price, size, unit
                ' and ID copied back are that row's initial values. The row is saved after they
                ' are read.
                newRow = Tables("纸张设置").AddNew()
                newRow("纸张名称") = e.DataRow.Item("纸张名称")
                newRow("产品类别") = e.DataRow.Item("产品类别")
                '设置订单明细表的单价，规格，单位，纸张ID
                e.DataRow.Item("单价") = newRow("单价")
                e.DataRow.Item("产品规格") = newRow("规格")
                e.DataRow.Item("单位") = newRow("单位")
                e.DataRow.Item("纸张ID") = newRow("纸张ID")
                '提交这条数据
                newRow.Save()
            End If
        End If
        '下面进行数据的一些计算
        Select Case e.DataCol.Name
            ' The amount is price × discount × quantity, plus colours × colour price × quantity,
            ' plus post-process price × quantity, plus the plate fee. A discount of 0 counts as 1.
            ' Example: price 2, discount 0, quantity 100, 2 colours at 0.5, post-process 0.1, fee
            ' 50 gives 200 + 100 + 10 + 50 = 360.
            Case "金额", "折扣", "制版费用", "单价", "数量", "印色", "印色单价", "后期价格" '金额，折扣，制版费用，单价，数量，印色，印色单价和后期价格变化时触发
                '设置主表的金额属性
                e.DataRow.Item("金额") = (e.DataRow.Item("单价") * IIf(e.DataRow.Item("折扣") = 0, 1, e.DataRow.Item("折扣"))) * e.DataRow.Item("数量") + (e.DataRow.Item("印色") * e.DataRow.Item("印色单价")) * e.DataRow.Item("数量") + e.DataRow.Item("后期价格") * e.DataRow.Item("数量") + e.DataRow.Item("制版费用")
        End Select
        Select Case e.DataCol.Name
            ' Setting the amount here raises this case again, so the profit follows every amount
            ' change. For example, 360 − 300 = 60.
            Case "金额", "成本总价" '这些列发生变化时触发
                '设置主表的利润属性
                e.DataRow.Item("利润") = e.DataRow.Item("金额") - e.DataRow.Item("成本总价")
        End Select
        Select Case e.DataCol.Name
            ' Setting the total cost raises the profit case above.
            Case "制版成本", "工艺成本", "成本" '这些列发生变化时
                '设置主表的成本总价属性
                e.DataRow.Item("成本总价") = e.DataRow.Item("成本") + e.DataRow.Item("制版成本") + e.DataRow.Item("工艺成本")
        End Select
    End Sub
    '在行提交数据库之前触发此事件。主要是控制库存，当一行提交数据库时，查找出对应的行减少库存数量
    Public Sub BeforeSaveDataRow(ByVal e As DataRowEventArgs)
        ' A line saved before first gives back what that save took, so stock is reduced by the
        ' line only once.
        If e.DataRow.OriginalIsNull("纸张名称") = False And e.DataRow.OriginalIsNull("数量") = False Then
            ' The original paper ID is used, so if the paper was changed since the last save, the
            ' stock goes back to the old paper's row.
            Dim dr As DataRow = DataTables("产品库存表").Find("纸张ID = '" & e.DataRow.OriginalValue("纸张ID") & "'", "", 0)
            If dr IsNot Nothing Then
                dr("数量") = dr("数量") + e.DataRow.OriginalValue("数量")
                dr.Save()
            End If
        End If
        If e.DataRow.IsNull("纸张名称") = False And e.DataRow.IsNull("数量") = False Then
            Dim nowdate As Date = Date.Today
            ' Stock is matched by paper ID and reduced by this line's quantity.
            Dim dr As DataRow = DataTables("产品库存表").Find("纸张ID = '" & e.DataRow("纸张ID") & "'", "", 0)
            If dr IsNot Nothing Then
                ' Example: a line saved with 100 and now saved with 120 gives 100 back above and
                ' takes 120 here, so stock falls by 20 in total.
                dr("数量") = dr("数量") - e.DataRow("数量")
                dr("日期") = nowdate
                '提交数据库
                dr.Save()
            End If
        End If
    End Sub
    '当一行被添加时此过程被触发。即订单明细表的订单编号，订单日期，产品编号的生成
    Public Sub DataRowAdded(ByVal e As DataRowEventArgs)
        ' The order date is always set to today, replacing any earlier value.
        e.DataRow.Item("订单日期") = Date.Today
        Dim nowdate As String = Format(e.DataRow.Item("订单日期"), "yyyyMMdd") '得到订单日期，转化为字符串
        If e.DataRow("订单编号").StartsWith(nowdate) = False Then '判断如果订单编号不是以订单日期开头
            Dim OrderNo As String '订单编号
            Dim Num As Integer '序列号
            ' The largest order number among other rows with the same date. The numbers have a
            ' fixed width, so the largest string is also the highest sequence.
            OrderNo = e.DataTable.Compute("Max(订单编号)", "订单日期 = #" & e.DataRow.Item("订单日期") & "# And [_Identify] <> " & e.DataRow.Item("_Identify"))
            '查找最大的比自身小的订单编号号
            If OrderNo > "" Then
                ' The three characters after the eight-digit date are the sequence: a maximum
                ' ending in 007 gives 8, stored as date & "008".
                Num = CInt(OrderNo.Substring(8, 3)) + 1 '得到最后三位数，加1得到序列号
            Else
                '否则如果没有以前的，设为1
                Num = 1
            End If
            '最后，重新设置订单编号
            e.DataRow.Item("订单编号") = nowdate & Format(Num, "000")
        End If
        Dim nowdate2 As String = Format(e.DataRow.Item("订单日期"), "MMdd") '得到订单日期，转化为字符串,格式mmdd
        If e.DataRow("产品编号").StartsWith(nowdate2) = False Then '判断如果产品编号不是以订单日期开头
            Dim ProductNo As String '产品编号
            Dim Num2 As Integer '序列号
            ' The product number uses the same rule with an MMdd prefix and a two-digit sequence
            ' taken from characters 4–5: a maximum ending in 07 gives "…08".
            ProductNo = e.DataTable.Compute("Max(产品编号)", "订单日期 = #" & e.DataRow.Item("订单日期") & "# And [_Identify] <> " & e.DataRow.Item("_Identify"))
            '查找最大的比自身小的产品编号号
            If ProductNo > "" Then
                Num2 = CInt(ProductNo.Substring(4, 2)) + 1 '得到最后两位数，加1得到序列号
            Else
                '否则如果没有以前的，设为1
                Num2 = 1
            End If
            '最后，重新设置产品编号
            e.DataRow.Item("产品编号") = nowdate2 & Format(Num2, "00")
        End If
        If e.DataRow.IsNull("订单编号") = False Then
            ' The discount is copied from the order with the same number. That assignment raises
            ' DataColChanged, which recomputes the amount with the discount.
            Dim dr As Datarow = DataTables("订单表").Find("订单编号 = '" & e.DataRow("订单编号") & "'", "", 0)
            If dr IsNot Nothing Then
                e.DataRow("折扣") = dr("折扣")
                dr.Save()
            End If
        End If
    End Sub
    '删除行时触发。控制库存，删除一行时，添加库存
    Public Sub DataRowDeleting(ByVal e As DataRowEventArgs)
        '删除时给库存添加回来
        Dim nowdate As Date = Date.Today
        ' Deleting a line returns what its last save took to the matching stock row; a line never
        ' saved took nothing.
        If e.DataRow.OriginalIsNull("纸张名称") Or e.DataRow.OriginalIsNull("数量") Then Exit Sub
        ' Original values are used, so quantity or paper edits that were not saved do not change
        ' what goes back to stock.
        Dim dr As DataRow = DataTables("产品库存表").Find("纸张ID = '" & e.DataRow.OriginalValue("纸张ID") & "'", "", 0)
        If dr IsNot Nothing Then
            dr("数量") = dr("数量") + e.DataRow.OriginalValue("数量")
            dr("日期") = nowdate
            '提交数据库
            dr.Save()
        End If
    End Sub
    Public Sub AfterLoadTableSetting(ByVal e As TableEventArgs)
        '最后一列固定宽度自动扩展
        Tables("订单表.订单明细表").ExtendLastCol = True
    End Sub
End Module

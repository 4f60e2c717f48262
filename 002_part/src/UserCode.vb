' Event handlers for a purchase-detail table that keep paper settings, stock and amounts in step.
' PrepareEdit fills drop-down lists from 纸张设置, using the row's 产品类别 and 纸张名称. DataColChanged
' resolves a typed paper name to a 纸张ID, adding a settings row when none exists. It posts an ID or
' quantity change to 产品库存表, recomputes 金额 and re-raises the header's 采购编号 change. DataRowAdded
' numbers batches per day, and DataRowDeleting takes a deleted line's quantity back out of stock.
' Option Compare Text makes the string comparisons here ignore case.
Option Compare Text
Imports Evvivia
Imports System.Data.SqlClient
Imports System.Windows.Forms

Public Module UserCode
    Sub PrepareEdit(ByVal e As Evvivia.RowColEventArgs)
        If e.IsFocusCell Then
            If e.Col.Name = "纸张名称" Then
                ' Only paper names listed for the row's own 产品类别 are offered.
                e.Col.ComboList = DataTables("纸张设置").GetComboListString("纸张名称", "产品类别 = '" & e.Row("产品类别") & "'")
            ElseIf e.Col.Name = "规格" Then
                Dim dr As DataRow
                ' The 规格 and 单位 lists come straight from the settings row matching both category
                ' and paper name. With no match, the column keeps whatever list it had.
                dr = DataTables("纸张设置").Find("产品类别 = '" & e.Row("产品类别") & "' and 纸张名称='" & e.Row("纸张名称") & "'")


                If Not dr Is Nothing Then
                    e.Col.ComboList = dr("规格")
                End If

            ElseIf e.Col.Name = "单位" Then
                Dim dr As DataRow
                dr = DataTables("纸张设置").Find("产品类别 = '" & e.Row("产品类别") & "' and 纸张名称='" & e.Row("纸张名称") & "'")


                If Not dr Is Nothing Then
                    e.Col.ComboList = dr("单位")
                End If
            End If
        End If
    End Sub


    '根据纸张名称 纸张ID 规格  单位    把数量添加到库存表里
    Sub DataColChanged(ByVal e As Evvivia.DataColEventArgs)
        If e.DataCol.Name = "纸张名称" Then
            '先添加到纸张设置

            Dim dr As DataRow
            ' Unlike PrepareEdit, this lookup uses the name alone, so a name stored under any
            ' category reuses that row's ID.
            dr = DataTables("纸张设置").Find("纸张名称 = '" & e.DataRow("纸张名称") & "'")

            If Not dr Is Nothing Then
                e.DataRow("纸张ID") = dr("纸张ID")

            Else

                Dim newRow As Row = Tables("纸张设置").AddNew()
                newRow("纸张名称") = e.DataRow("纸张名称")
                newRow.Save()
                e.DataRow("纸张ID") = newRow("纸张ID")
            End If
        End If
        ' A paper name sets 纸张ID, whose change counts the line in stock.
        If e.DataCol.Name = "纸张ID" OrElse e.DataCol.Name = "数量" Then
            '添加库存表
            ' A changed quantity adds its difference; a changed 纸张ID moves the whole quantity.
            Dim qty As Double = e.DataRow("数量") - IIf(e.DataCol.Name = "数量", e.OldValue, 0)

            ' Example: 数量 going from 5 to 8 gives qty 3, which is added to stock. 纸张ID going from
            ' A to B with 数量 8 takes 8 from A's stock row and adds 8 to B's. Rows with no paper
            ' name or no net change leave stock untouched.
            If e.DataRow("纸张名称") <> Nothing AndAlso qty <> 0 Then
                '查询纸张名称
                Dim daytoday As DateTime
                daytoday = Date.Today
                Dim row As DataRow
                ' The old-ID subtraction runs only when the line had a previous ID.
                If e.DataCol.Name = "纸张ID" AndAlso e.OldValue <> "" Then
                    row = DataTables("产品库存表").Find("纸张ID = '" & e.OldValue & "'")
                    If Not row Is Nothing Then
                        row("数量") = row("数量") - qty
                        row.Save()
                    End If
                End If
                row = DataTables("产品库存表").Find("纸张ID = '" & e.DataRow("纸张ID") & "'")

                If Not row Is Nothing Then
                    '相加
                    row("数量") = row("数量") + qty
                    row("规格") = e.DataRow("规格")
                    row("单位") = e.DataRow("单位")
                    row("日期") = daytoday
                    row.Save()
                Else
                    '新建行
                    Dim row1 As Row = Tables("产品库存表").AddNew()
                    row1("纸张名称") = e.DataRow("纸张名称")
                    row1("纸张ID") = e.DataRow("纸张ID")
                    row1("规格") = e.DataRow("规格")
                    row1("单位") = e.DataRow("单位")
                    row1("数量") = 0 + qty
                    row1("日期") = daytoday
                    row1.Save()

                End If

            End If

        End If
        Select Case e.DataCol.Name
            Case "采购单价", "数量"
                e.DataRow("金额") = e.DataRow("采购单价") * e.DataRow("数量")
        End Select

        Select Case e.DataCol.Name
            Case "金额"
                Dim caigou As DataRow

                caigou = DataTables("产品采购表").Find("采购编号 = '" & e.DataRow("采购编号") & "'")

                If Not caigou Is Nothing Then
                    ' Raising 采购编号 on the matched purchase row runs that table's column handler
                    ' again each time a line's amount changes.
                    DataTables("产品采购表").DataCols("采购编号").RaiseDataColChanged(caigou)
                End If


        End Select

    End Sub


    Sub DataRowAdded(ByVal e As Evvivia.DataRowEventArgs)

        '自动添加
        Dim strDate As String = "P" & Format(Date.Today, "yyMMdd")

        ' A row already holding a batch number from today keeps it.
        If e.DataRow("批号").StartsWith(strDate) = False Then


            ' This finds the highest batch number with today's prefix. "P" plus six date digits is
            ' 7 characters, so Substring(7, 2) is the two-digit sequence. A maximum ending in 05
            ' yields 06, and no match yields 01.
            Dim maxBatchNo As String = e.DataTable.Compute("Max(批号)", "批号 like '" & strDate & "*'")

            Dim i As System.Int32
            If maxBatchNo > "" Then
                i = CInt(maxBatchNo.Substring(7, 2)) + 1
            Else
                i = 1
            End If
            e.DataRow("批号") = strDate & Format(i, "00")
        End If

    End Sub

    Sub DataRowDeleting(ByVal e As Evvivia.DataRowEventArgs)


        Dim daytoday As DateTime
        daytoday = Date.Today
        Dim row As DataRow
        ' The whole line quantity is subtracted and the stock date set to today. With no stock row
        ' for that ID, nothing changes.
        row = DataTables("产品库存表").Find("纸张ID = '" & e.DataRow("纸张ID") & "'")

        If Not row Is Nothing Then
            '相减
            row("数量") = row("数量") - e.DataRow("数量")

            row("日期") = daytoday
            row.Save()

        End If
    End Sub

End Module

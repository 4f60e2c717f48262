' Keeps a stock-movement table (出入库) in step with order lines (订单明细) and order headers (订单管理). One
' function creates movement rows from an order's lines. Two others run after movement rows are
' saved or deleted: they re-sum 操作数量 per 明细键 from the database into each line's 已入库 and 已出库,
' reload the affected loaded rows, and then run the named function 订单_明细同步 once per order touched.
' Another function turns an order's line totals into whole-number percentages and flags on its
' header, and another styles every open table. Option Compare Text makes this module's string
' comparisons ignore case.
Option Compare Text
Imports Evvivia
Imports System
Imports System.Collections.Generic

Public Module UserCode
    Public Function ArjICFj6cCiJFHerP(ByVal Args() As Object)
        Dim SourceDr As DataRow


        Dim OrderNo As String = Args(0) '主单号值。
        Dim Type As String = Args(1) '操作类型

        ' The rows are read from the database, not the loaded rows, so unsaved lines of this order
        ' are not copied. Doubling each single quote keeps an order number that contains ' inside
        ' the filter's string literal.
        Dim SourceDrs As List(Of DataRow) = DataTables("订单明细").SQLSelect("订单号='" & Replace(OrderNo, "'", "''") & "'", "", "")
        ' An order with no lines returns 1 and adds nothing; otherwise the function ends without a
        ' Return value.
        If SourceDrs.Count = 0 Then
            Return 1
        End If

        For Each SourceDr In SourceDrs


            ' Each line gets its own new movement row, which is only added in memory; nothing here
            ' saves it.
            Dim newdr As DataRow = DataTables("出入库").AddNew(1)
            Output.Show("aaarr")

            ' 明细键 is copied so that later sums can match each movement back to its line.
            For Each s As String In New String() {"订单号", "产品分类", "产品名称", "产品规格", "订单数量", "交货日期", "明细键"}
                newdr(s) = SourceDr(s)
            Next

            newdr("操作类型") = Type '添加后，书写特殊列值
        Next
    End Function

    Public Function AQOZjg1JewCGU3BmK(ByVal Args() As Object)

        Dim rowsInfo As New Dictionary(Of String, String) ' 明细数据
        Dim orderNos As New Dictionary(Of String, String) '订单列表信息

        ' Changed rows must be collected before Save, which returns them to Unchanged. The
        ' dictionaries act as sets, so each line and each order is recomputed only once.
        For Each dr As DataRow In DataTables("出入库").DataRows

            If dr.RowState = DataRowState.Unchanged Then Continue For

            If Not orderNos.ContainsKey(dr("订单号")) Then
                orderNos.Add(dr("订单号"), "")
            End If

            If rowsInfo.ContainsKey(dr("明细键")) Then Continue For
            rowsInfo.Add(dr("明细键"), "")
        Next
        ' Saving must come first because SQLCompute sums what is in the database, and unsaved
        ' quantities would be left out.
        DataTables("出入库").Save()


        For Each key As String In rowsInfo.Keys

            ' The totals cover every saved movement of the line, not just the changed ones: 入库
            ' movements of 5 and 3 give 已入库 8.
            Dim sum2 As Double = DataTables("出入库").SQLCompute("sum(操作数量)", "明细键='" & Replace(key, "'", "''") & "' and 操作类型='出库'")

            Dim sum1 As Double = DataTables("出入库").SQLCompute("sum(操作数量)", "明细键='" & Replace(key, "'", "''") & "' and 操作类型='入库'")


            DataTables("订单明细").SQLReplaceFor("已出库", sum2, "明细键='" & Replace(key, "'", "''") & "'", False)

            DataTables("订单明细").SQLReplaceFor("已入库", sum1, "明细键='" & Replace(key, "'", "''") & "'", False)

            ' Find returns a loaded row; reloading it shows the values just written by SQL. A line
            ' that is not loaded is skipped.
            Dim detailDr As DataRow = DataTables("订单明细").Find("明细键='" & Replace(key, "'", "''") & "'", "", 0)

            If detailDr IsNot Nothing Then detailDr.Load(True)

        Next


        ' This runs once per distinct order, after all of that order's lines have fresh totals.
        For Each orderNo As String In orderNos.Keys
            Functions.Execute("订单_明细同步", orderNo)
        Next
    End Function

    Public Function Ap0TimdLQBmjlmj90(ByVal Args() As Object)

        Dim mResult As DialogResult
        Dim mText As String = "你确定要删除吗?"
        mResult = MessageBox.Show(mText, _
                                      "提示", _
                                      MessageBoxButtons.YesNo, _
                                      MessageBoxIcon.Question)
        ' Answering No returns 1 without touching any row.
        If mResult = DialogResult.No Then Return 1

        Dim rowsInfo As New Dictionary(Of String, String) ' 明细数据
        Dim orderNos As New Dictionary(Of String, String)
        ' The selected rows are walked from bottom to top, so deleting a row does not shift the
        ' positions still to be visited.
        For i = Tables("出入库").BottomPosition To Tables("出入库").TopPosition Step -1
            Dim dr As DataRow = Tables("出入库").Rows(i).DataRow

            If Not orderNos.ContainsKey(dr("订单号")) Then
                orderNos.Add(dr("订单号"), "")
            End If

            If Not rowsInfo.ContainsKey(dr("明细键")) Then
                rowsInfo.Add(dr("明细键"), "")
            End If

            '然后就可以删除相关数据，记住，如果不想触发该表的删除后逻辑，就要用SQL删除方法
            '如果行已经保存，则需要调用SQL删除方法
            If dr.RowState <> DataRowState.Added Then
                ' This removes only this row's saved record, not the others with the same 明细键.
                DataTables("出入库").SQLDeleteFor("_Identify=" & dr("_Identify"))
            End If
            '最后删除该行
            dr.Delete()
        Next

        ' The sums are read after the SQL deletes, so the removed saved records no longer count.
        For Each key As String In rowsInfo.Keys
            Dim sum As Double = DataTables("出入库").SQLCompute("sum(操作数量)", "明细键='" & Replace(key, "'", "''") & "' and 操作类型='入库'")
            DataTables("订单明细").SQLReplaceFor("已入库", sum, "明细键='" & Replace(key, "'", "''") & "'", False) '记得如果要设为False，必须同时写上默认的筛选条件

            sum = DataTables("出入库").SQLCompute("sum(操作数量)", "明细键='" & Replace(key, "'", "''") & "' and 操作类型='出库'")
            DataTables("订单明细").SQLReplaceFor("已出库", sum, "明细键='" & Replace(key, "'", "''") & "'", False) '记得如果要设为False，必须同时写上默认的筛选条件

            Dim detailDr As DataRow = DataTables("订单明细").Find("明细键='" & Replace(key, "'", "''") & "'", "", 0)
            If detailDr IsNot Nothing Then detailDr.Load(True)
        Next

        ' This runs once per distinct order whose movements were deleted.
        For Each orderNo As String In orderNos.Keys
            Functions.Execute("订单_明细同步", orderNo)

        Next

    End Function

    Public Function AS6lCaFje4VjCE0FN(ByVal Args() As Object)
        ' The same list mode and colours are applied to every table currently open.
        For Each Tb As Table In Tables
            Tb.ListMode = True

            '首先设置SysStyles("CurrentRow")的背景色，以便取消加深行和前置按钮加深行的背景设置
            Tb.DataTable.SysStyles("CurrentRow").BackColor = Color.SkyBlue
            '然后再进行CellStyle的设置
            Tb.Grid.Styles("Normal").Border.Color = Color.Silver
            '最后一步，进行空白区域背景色的设置
            Tb.DataTable.SysStyles("EmptyArea").BackColor = Color.White
        Next

    End Function

    Public Function ArgmxFHVjrdPt2l1s(ByVal Args() As Object)
        Dim TotalQty As Double
        Dim OrderNo As String = Args(0)
        If OrderNo = "" Then Return 1
        Dim sum1 As Double = 0
        Dim sum2 As Double = 0

        Dim DetailDr As DataRow
        Dim DetailDrs As List(Of DataRow)
        DetailDrs = DataTables("订单明细").SQLSelect("订单号='" & Replace(OrderNo, "'", "''") & "'", "", "")
        For Each DetailDr In DetailDrs
            ' Each line counts at most its ordered quantity, so extra stock received on one line
            ' cannot cover a shortfall on another. Lines with 10 ordered and 12 received, and 5
            ' ordered and 2 received, give sum1 12, not 14.
            If DetailDr("已入库") > DetailDr("订单数量") Then
                sum1 += DetailDr("订单数量")
            Else
                sum1 += DetailDr("已入库")
            End If
            If DetailDr("已出库") > DetailDr("订单数量") Then
                sum2 += DetailDr("订单数量")
            Else
                sum2 += DetailDr("已出库")
            End If
        Next
        ' TotalQty is summed in the database with the same filter that selected the lines in the
        ' loop.
        TotalQty = DataTables("订单明细").SQLCompute("sum(订单数量)", "订单号='" & Replace(OrderNo, "'", "''") & "'")

        ' Since sum1 and sum2 never exceed TotalQty, num1 and num2 stay within 0..100. The Integer
        ' conversion rounds, so 13/15 gives 87. An order whose lines total 0 counts 0.
        Dim num1 As Integer = If(TotalQty = 0, 0, sum1 / TotalQty * 100)
        Dim num2 As Integer = If(TotalQty = 0, 0, sum2 / TotalQty * 100)
        ' The flag is decided on the rounded percentage: 199.6 of 200 is 99.8, stored as 100, so
        ' 入库 becomes 1.
        If num1 >= 100 Then
            DataTables("订单管理").SQLReplaceFor("入库", 1, "订单号='" & Replace(OrderNo, "'", "''") & "'", False) '记得如果要设为False，必须同时写上默认的筛选条件
        Else
            DataTables("订单管理").SQLReplaceFor("入库", 0, "订单号='" & Replace(OrderNo, "'", "''") & "'", False) '记得如果要设为False，必须同时写上默认的筛选条件
        End If
        If num2 >= 100 Then
            DataTables("订单管理").SQLReplaceFor("出库", 1, "订单号='" & Replace(OrderNo, "'", "''") & "'", False) '记得如果要设为False，必须同时写上默认的筛选条件
        Else
            DataTables("订单管理").SQLReplaceFor("出库", 0, "订单号='" & Replace(OrderNo, "'", "''") & "'", False) '记得如果要设为False，必须同时写上默认的筛选条件
        End If
        DataTables("订单管理").SQLReplaceFor("入库记数", num1, "订单号='" & Replace(OrderNo, "'", "''") & "'", False) '记得如果要设为False，必须同时写上默认的筛选条件
        DataTables("订单管理").SQLReplaceFor("出库记数", num2, "订单号='" & Replace(OrderNo, "'", "''") & "'", False) '记得如果要设为False，必须同时写上默认的筛选条件
        ' The loaded header row, if any, is reloaded so it shows the values written by SQL.
        Dim orderDr As DataRow = DataTables("订单管理").Find("订单号='" & Replace(OrderNo, "'", "''") & "'", "", 0)
        If orderDr IsNot Nothing Then orderDr.Load(True)
    End Function

End Module

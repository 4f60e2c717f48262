' Event handlers for a purchase table: new rows get today's date, cash payment and a daily
' sequence number, the total is summed from 产品采购明细表 by that number, and 未付款 tracks 合计金额 minus 预付款.
Option Compare Text

Imports Evvivia

Public Module UserCode
#Region "采购管理"
    Public Sub DataColChanged(ByVal e As Evvivia.DataColEventArgs)
        Select Case e.DataCol.Name
            Case "预付款", "合计金额"
                e.DataRow("未付款") = e.DataRow("合计金额") - e.DataRow("预付款")
        End Select
        If e.DataCol.Name = "采购编号" Then
            Dim f As String = "[采购编号] = '" & e.NewValue & "'"
            e.DataRow("合计金额") = DataTables("产品采购明细表").Compute("Sum(金额)", f)
        End If
    End Sub

    Public Sub DataRowAdded(ByVal e As Evvivia.DataRowEventArgs)
        e.DataRow("采购日期") = Date.Today
        e.DataRow("付款方式") = "现金"
        Dim bm As String = "CG" & Format(Date.Today, "yyMMdd")
        If e.DataRow("采购编号").StartsWith(bm) = False Then
            ' Max over today's prefix finds the highest number issued today.
            Dim maxBm As String = e.DataTable.Compute("Max(采购编号)", "采购编号 like '" & bm & "*'")
            Dim ch As Integer
            If maxBm > "" Then
                ' Characters 8-9 follow the eight-character "CG"+yyMMdd prefix, so a maximum
                ' ending in 07 yields 08.
                ch = CInt(maxBm.Substring(8, 2)) + 1
            Else
                ch = 1
            End If
            e.DataRow("采购编号") = bm & Format(ch, "00")
        End If
    End Sub

    Public Sub DoubleClickRowHeader(ByVal e As Evvivia.RowColEventArgs)
        Forms("修改采购订单").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
#End Region


End Module

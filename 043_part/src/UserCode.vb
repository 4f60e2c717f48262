' Event handlers for an order table. New rows get a default status, discount, dates and a
' date-based order number. Phone entries are validated, and choosing a customer copies that
' customer's details from the customer table. Text comparison makes the string = and > checks
' case-insensitive.
Option Compare Text
Imports Evvivia

Public Module UserCode
    Public Sub DataRowAdding(ByVal e As Evvivia.DataRowEventArgs)
        e.DataRow("订单状态") = "未审核"
        ' Discount stays 1 unless DataColChanged later copies the customer's own discount.
        e.DataRow("折扣") = 1
    End Sub

    Public Sub ValidateEdit(ByVal e As Evvivia.ValidateEditEventArgs)
        If e.Col.Name = "联系电话" Then
            Dim str As String
            str = e.Text
            ' Eleven digits, or 7–8 digits with an optional hyphenated 3–4 digit area code and 1–4 digit extension.
            Dim r As New System.Text.RegularExpressions.Regex("^((\d{11})|((\d{7,8})|(\d{4}|\d{3})-(\d{7,8})|(\d{4}|\d{3})-(\d{7,8})-(\d{4}|\d{3}|\d{2}|\d{1})|(\d{7,8})-(\d{4}|\d{3}|\d{2}|\d{1})))$")
            If r.IsMatch(str) = False Then
                MsgBox("号码有误")
                e.Cancel = True
            End If
        End If
    End Sub

    Public Sub DataColChanged(ByVal e As Evvivia.DataColEventArgs)
        If e.DataCol.Name = "客户名称" Then
            ' Doubling apostrophes keeps the filter valid for names containing them. Appending ""
            ' turns a null name into an empty string.
            Dim r As Evvivia.DataRow = DataTables("客户表").Find("客户名称 = '" & Replace(e.DataRow("客户名称") & "", "'", "''") & "'")
            If Not r Is Nothing Then
                e.DataRow("联系人") = r("联系人")
                e.DataRow("联系电话") = r("联系电话")
                e.DataRow("手机") = r("手机")
                e.DataRow("客户地址") = r("客户地址")
                e.DataRow("折扣") = r("折扣")
            End If
        End If
    End Sub


    Public Sub DataRowAdded(ByVal e As Evvivia.DataRowEventArgs)
        e.DataRow("订单日期") = Date.Today
        e.DataRow("交货日期") = Date.Today.AddDays(2)

        Dim strNo As String = Format(e.DataRow("订单日期"), "yyyyMMdd")
        ' Numbers that already start with the date prefix are kept unchanged.
        If e.DataRow("订单编号").StartsWith(strNo) = False Then
            'max编号
            Dim strMax As String = e.DataTable.Compute("Max(订单编号)", "订单日期 = #" & e.DataRow("订单日期") & "# And [_Identify] <> " & e.DataRow("_Identify"))
            Dim iNo As Integer
            If strMax > "" Then
                ' A maximum ending in 007 gives 8, which becomes 008 after the date prefix.
                iNo = CInt(strMax.Substring(8, 3)) + 1
            Else
                iNo = 1
            End If
            e.DataRow("订单编号") = strNo & Format(iNo, "000")

        End If


    End Sub

    Public Sub DrawCell(ByVal e As Evvivia.DrawCellEventArgs)
        If e.Col.Name = "订单状态" Then
            If e.Row("订单状态") = "未审核" Then
                e.Style = "未审核"
            ElseIf e.Row("订单状态") = "已审核" Then
                e.Style = "已审核"
            ElseIf e.Row("订单状态") = "已完成" Then
                e.Style = "已完成"
            End If
        End If
    End Sub

    Public Sub DoubleClick(ByVal e As Evvivia.RowColEventArgs)
        ' Cancelling the default double-click action leaves opening the edit form as the only
        ' response.
        e.Cancel = True
        Forms("修改订单").Open()
    End Sub

    Public Sub BeforeShowContextMenu(ByVal e As Evvivia.BeforeShowContextMenuEventArgs)
        e.ContextMenu = ContextMenus("右键")
    End Sub
End Module

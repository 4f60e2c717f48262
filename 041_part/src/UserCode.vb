' Two event handlers: when a row is added, it gets the next four-digit serial number after the
' largest one in the product inventory table, and when a stock-status cell is drawn, its style and
' text are set from the row's quantity.
Option Compare Text
Imports Evvivia

'===================================================================================
' 说明：
' 该文件定义系统事件的处理代码。如要为某个事件添加代码，请按以下步骤操作：
' 1.将相应的事件从左上角的下拉组合框中选择出来
' 2.在右上角的下拉组合框中选择要处理的事件名称
' 3.在生成的模板中添加代码
'===================================================================================
Public Module UserCode
    Public Sub DataRowAdded(ByVal e As DataRowEventArgs)
        '此事件发生在添加完新行时
        Dim max As String = CStr(DataTables("产品库存表").Compute("max([流水号])")) '获取流水号的最大值
        If max <> Nothing Then
            ' Example: a maximum of "0041" becomes 42 and is written as "0042".
            e.DataRow("流水号") = Format(CDbl(max) + 1, "0000")
        Else
            e.DataRow("流水号") = "0001"
        End If

    End Sub
    Public Sub DrawCell(ByVal e As DrawCellEventArgs)
        '此事件可以对单元格的绘制进行编程,利用此事件,我们可以自由地绘制单元格的背景、内容、边框等，使它具有特殊的效果
        '
        '以下将库存状态的情况分为以下三种情况，并设置相应分色
        If e.Col.Name = "库存状态" Then
            ' Quantity above 20 is normal, 1 to 20 is low, and 0 or below is out of stock.
            If e.Row("数量") > 20 Then
                e.Style = "库存正常"
                e.Text = "库存正常"
            ElseIf e.Row("数量") <= 20 And e.Row("数量") >= 1 Then
                e.Style = "少量库存"
                e.Text = "少量库存"
            ElseIf e.Row("数量") <= 0 Then
                e.Style = "库存缺货!"
                e.Text = "库存缺货!"
            End If
        End If
    End Sub

End Module

' Keeps a running balance in 余额: a change to 收入 or 支出 recalculates balances by _SortKey from the
' previous row on, and after a row move the change event is raised again from the earliest moved
' position.
Option Compare Text

Public Module UserCode
    Public Sub DataColChanged(e As Evvivia.DataColEventArgs)
        Select Case e.DataCol.Name
            Case "收入", "支出"
                ' Takes the nearest earlier row by _SortKey; without one, the changed row starts
                ' the chain from its own values.
                Dim DR As Evvivia.DataRow = e.DataTable.Find("[_SortKey] < " & e.DataRow("_SortKey"), "[_SortKey] Desc", 0)
                If DR Is Nothing Then
                    e.DataRow("余额") = e.DataRow("收入") - e.DataRow("支出")
                    DR = e.DataRow
                End If
                Dim Rows As List(Of Evvivia.DataRow) = e.DataTable.Select("[_SortKey] >= " & DR("_SortKey"), "[_SortKey]")
                ' Starts at 1 because Rows(0) is the anchor row, whose balance is kept.
                For i As Integer = 1 To Rows.Count - 1
                    Rows(i)("余额") = Rows(i - 1)("余额") + Rows(i)("收入") - Rows(i)("支出")
                Next
        End Select
    End Sub
    '移动行后事件
    Public Sub AfterMoveRow(e As Evvivia.MoveRowEventArgs)
        Dim MinIndex As Integer = Math.Min(e.OldIndex, e.NewIndex)
        ' Only rows from the lower index onward changed order.
        Dim Value As Decimal = e.Table.Rows(MinIndex)("_SortKey")

        '修改某列的值,使之进行重算,以强制更新所有行.
        Dim Dc As Evvivia.DataCol = e.Table.DataTable.DataCols("收入")
        Dc.RaiseDataColChanged("[_SortKey] >= " & Value)
    End Sub
End Module

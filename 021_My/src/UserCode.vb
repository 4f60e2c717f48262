' Maintains each product's running stock in _SortKey order: editing product, inbound or outbound
' recomputes stock from the nearest earlier row of that product onward. After a row move, the
' upper of the old and new positions bounds a filter, and re-raising the inbound column's change
' event reruns that same recalculation.
Option Compare Text

Public Module UserCode

    '数据行更改事件
    Public Sub DataColChanged(ByVal e As Evvivia.DataColEventArgs)

        Select Case e.DataCol.Name
            Case "产品", "入库", "出库"
                '如果更新的是“产品”，“入库”，“出库”三列，则库存肯定发生变化
                Dim row1 As Evvivia.DataRow, rows As List(Of Evvivia.DataRow)
                Dim row As Evvivia.DataRow = e.DataRow
                '获取被更新行之前出现的一行
                row1 = e.DataTable.Find("[_SortKey] < " & row("_SortKey") & " And [产品] = '" & Replace(row("产品"), "'", "''") & "'", "[_SortKey] Desc", 0)
                If row1 Is Nothing Then
                    '如果第一行是新增的，则给它赋初值
                    row("库存") = row("入库") - row("出库")
                    row1 = row
                End If
                '获取与被更新行产品名称相同的所有数据行
                rows = e.DataTable.Select("[_SortKey] >= " & row1("_SortKey") & " And [产品] = '" & Replace(row1("产品"), "'", "''") & "'", "[_SortKey]")
                '根据与被更新行产品名称相同的行的顺序，依次计算库存
                For i As Integer = 1 To rows.Count - 1
                    ' Index 0 is the anchor whose stock is already known; for example, prior stock
                    ' 10, inbound 5 and outbound 3 give 12.
                    rows(i)("库存") = rows(i - 1)("库存") + rows(i)("入库") - rows(i)("出库")
                Next
        End Select
    End Sub

    '行移动后事件
    Public Sub AfterMoveRow(ByVal e As Evvivia.MoveRowEventArgs)

        '获取最上面的被移动行
        Dim index As Integer = Math.Min(e.OldIndex, e.NewIndex)
        '获取最上面的行的排序值
        Dim minSortKey As Decimal = e.Table.Rows(index)("_SortKey")
        '获取移动后处于新位置的数据行
        Dim row As Evvivia.Row = e.Table.Rows(e.NewIndex)
        '组合一个筛选条件
        Dim filter As String = "[_SortKey] >= " & minSortKey & " And [产品] = '" & Replace(row("产品"), "'", "''") & "'"
        '手动引发数据列更改事件
        e.Table.DataTable.DataCols("入库").RaiseDataColChanged(filter)
    End Sub
End Module

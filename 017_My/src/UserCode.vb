' Event handlers for the project: they filter rows of one inner table at load, skip saving on
' close, and adjust state when the main table switches, with string comparisons case-insensitive.
Option Compare Text
Imports Evvivia

Public Module UserCode

    Public Sub BeforeLoadInnerTable(ByVal e As Evvivia.BeforeLoadInnerTableEventArgs)
        If e.DataTableName = "动态加载" Then
            e.Filter = "[_Identify] < 0"
        End If
    End Sub

    Public Sub BeforeCloseProject(ByVal e As Evvivia.BeforeCloseProjectEventArgs)
        e.SkipSave = True
    End Sub

    Public Sub MainTableChanging(ByVal e As Evvivia.MaintableChangingEventArgs)
        ' Nothing here sets it back to True.
        If e.NewTableName <> "员工" Then MarkModifedCell = False
        If e.OldTableName = "统计表1" Then Forms("返回").Close()
    End Sub

    Public Sub MainTableChanged()
        If MainTable.Name = "级联列表" Then
            ' Refreshed on every switch, so the list follows the current data in 行政区域.
            Tables("级联列表").Cols("省").ComboList = DataTables("行政区域").GetComboListString("省")
        End If
    End Sub

End Module

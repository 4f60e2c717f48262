' Keeps region fields consistent. Editing the 县市 cell limits its dropdown to counties of the row's
' 省, and changing 省 or 县市 copies the matching 区号 and 邮编 from the 行政区域 table. Option Compare Text
' makes this file's string comparisons case-insensitive.
Option Compare Text
Imports Evvivia

Public Module UserCode

    '编辑前发生，可以在此事件中取消编辑
    Public Sub PrepareEdit(e As RowColEventArgs)
        If e.IsFocusCell AndAlso e.Col.Name = "县市" Then
            '给县市设置的下拉列表框
            '只显示相同省份的县市
            e.Col.ComboList = DataTables("行政区域").GetComboListString("县市", "[省] = '" & Replace(e.Row("省"), "'", "''") & "'", "")
        End If
    End Sub


    '数据列值发生改变时发生
    '判断修改的是否是行政区域相关信息
    Public Sub DataColChanged(e As DataColEventArgs)
        If e.DataCol.Name = "省" OrElse e.DataCol.Name = "县市" Then

            '根据省份与城市的信息，查找出区号与邮编
            Dim dr As Evvivia.DataRow
            Dim sFilter As String = "[省] = '" & Replace(e.DataRow("省"), "'", "''") & "' And [县市] = '" & Replace(e.DataRow("县市"), "'", "''") & "'"
            dr = DataTables("行政区域").Find(sFilter, "", 0)
            If Not dr Is Nothing Then
                e.DataRow("区号") = dr("区号")
                e.DataRow("邮编") = dr("邮编")
            Else
                e.DataRow("区号") = Nothing
                e.DataRow("邮编") = Nothing
            End If
        End If
    End Sub

End Module

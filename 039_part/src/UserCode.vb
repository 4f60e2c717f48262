' Runs before a row is saved: it reads the row's product category, name and spec, then walks every
' column of the product-info table except those three, checking whether each column's original
' value was null or equals its current value.
Option Compare Text
Imports Evvivia

Public Module UserCode

    '此过程在修改或添加一条记录时，会保存前发生，您可以在其中加入数据校验代码，当满足某一个条件时，取消保存操作
    Public Sub BeforeSaveDataRow(ByVal e As Evvivia.DataRowEventArgs)

        dim 分类 as string = e.DataRow("产品分类")
            dim 产品 as string = e.DataRow("产品名称")
    dim 规格 as string = e.DataRow("产品规格")


        dim col as DataCol
        For Each col in DataTables("产品信息表").DataCols
                Select Case col.Name
                    ' Under Option Compare Text, these column-name matches ignore letter case.
                    Case "产品分类" , "产品名称" , "产品规格"
                        Continue For
                End Select
                '判断列的数据是否发生变化

                '判断是否由空变为有值
                If e.DataRow.OriginalIsNull(col.Name) Then

                '判断是否有变化
                ElseIf e.DataRow.OriginalValue(col.Name) = e.DataRow(col.Name) Then

                End If
            Next

    End Sub

End Module

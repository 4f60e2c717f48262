' Fills dependent fields of a print-cost row whenever one of its columns changes. Lookups copy
' reference values from the 数据字典 and 通用纸张设置 tables into the row, keyed on the edited column's
' value. Three formulas then recompute 纸价, 印费 and 印刷费合计 when one of their inputs is the edited
' column. Option Compare Text makes the column-name comparisons case-insensitive.
Option Compare Text
Imports Evvivia

Public Module UserCode

#Region "DataColChanged"

    Sub DataColChanged(ByVal e As Evvivia.DataColEventArgs)

        If e.DataCol.Name = "开幅" Then
            Dim drSub As Evvivia.DataRow
            ' Quotes are doubled so a value containing an apostrophe stays a valid filter, and
            ' appending "" turns a null into an empty string. When no row matches, 定律 keeps its
            ' old value.
            drSub = DataTables("数据字典").Find("开幅 = '" & Replace(e.DataRow("开幅") & "", "'", "''") & "'", "", 0)
            If Not IsNothing(drSub) Then
                e.DataRow("定律") = drSub("定律")
            End If
        End If

        If e.DataCol.Name = "纸张名称" Then
            Dim drSub As Evvivia.DataRow
            drSub = DataTables("通用纸张设置").Find("纸张名称 = '" & Replace(e.DataRow("纸张名称") & "", "'", "''") & "'", "", 0)
            If Not IsNothing(drSub) Then
                e.DataRow("克重") = drSub("克重")
            End If
        End If

        If e.DataCol.Name = "开度" Then
            Dim drSub As Evvivia.DataRow
            drSub = DataTables("数据字典").Find("开度 = '" & Replace(e.DataRow("开度") & "", "'", "''") & "'", "", 0)
            If Not IsNothing(drSub) Then
                ' 开度 supplies both divisors used below, 规格 for 纸价 and 值 for the printing fees.
                e.DataRow("规格") = drSub("开度规格")
                e.DataRow("值") = drSub("值")
            End If
        End If

        If e.DataCol.Name = "机台" Then
            Dim drSub As Evvivia.DataRow
            drSub = DataTables("数据字典").Find("机台 = '" & Replace(e.DataRow("机台") & "", "'", "''") & "'", "", 0)
            If Not IsNothing(drSub) Then
                e.DataRow("开机费") = drSub("开机费")
                e.DataRow("千印价") = drSub("千印价")
            End If
        End If

        ' 印数 is listed in all three cases, so editing it recomputes 纸价, 印费 and 印刷费合计.
        Select Case e.DataCol.Name
            Case "纸价", "定律", "克重", "吨价", "规格", "印数", "损耗"
                ' Example: 定律 2, 克重 100, 吨价 5000, 规格 4, 印数 1000, 损耗 1.05 gives 525. An empty
                ' 规格 leaves 纸价 as it is.
                If e.DataRow("规格") <> 0 Then e.DataRow("纸价") = e.DataRow("定律") * e.DataRow("克重") / 1000 * e.DataRow("吨价") / 500 / e.DataRow("规格") * e.DataRow("印数") * e.DataRow("损耗")
        End Select


        Select Case e.DataCol.Name
            Case "开机费", "千印价", "值", "印数"
                ' Example: 开机费 200, 印数 10000, 值 2, 千印价 30 gives 350. An empty 值 leaves 印费 as it is.
                If e.DataRow("值") <> 0 Then e.DataRow("印费") = e.DataRow("开机费") + e.DataRow("印数") / e.DataRow("值") / 1000 * e.DataRow("千印价")
        End Select

        Select Case e.DataCol.Name
            Case "纸价", "开机费", "千印价", "值", "印数"
                ' The printing fee is recomputed inline rather than read from 印费. With 纸价 525 and
                ' the 350 fee from the example above, the total is 875.
                If e.DataRow("值") <> 0 Then e.DataRow("印刷费合计") = e.DataRow("纸价") + e.DataRow("开机费") + e.DataRow("印数") / e.DataRow("值") / 1000 * e.DataRow("千印价")
        End Select


    End Sub

#End Region

End Module

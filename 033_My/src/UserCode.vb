' Stretches the last column of several tables, gives the product-category column a dropdown when
' either detail table becomes current, and shows a prompt form when a remote text file carries a
' date later than this build's publish date.
Option Compare Text
Imports Evvivia

Public Module UserCode

    Public Sub AXLTDmLNmaFnv41Fw()
        For Each tName As String In {"客户表", "订单表", "订单表.订单明细表", "订单明细表", "供货商家", "产品采购表", "产品采购明细表", "产品采购表.产品采购明细表"}
            Tables(tName).ExtendLastCol = True
        Next
    End Sub

    Public Sub CurrentTableChanged()
        If CurrentTable.DataTable.Name = "产品采购明细表" Then
            ' The category choices come from the 纸张设置 table and are rebuilt on each table switch.
            CurrentTable.Cols("产品类别").ComboList = DataTables("纸张设置").GetComboListString("产品类别", "", "")
        End If
        If CurrentTable.DataTable.Name = "订单明细表" Then
            CurrentTable.Cols("产品类别").ComboList = DataTables("纸张设置").GetComboListString("产品类别", "", "")
        End If
    End Sub

    Public Sub Timer_升级提示()
        Dim TimeCheck As Date

        Dim t1 As New Evvivia.HttpClient("http://updates.example/update/update.txt")
        Dim str As String = t1.GetData()
        Dim sList() As String = str.Split("|"c)
        ' Only the first "|"-separated field is used, minus its first character; CDate throws if
        ' the rest is not a date.
        TimeCheck = CDate(sList(0).Substring(1))

        ' Equal dates do not show the prompt; only a strictly later remote date does.
        If (PublishDate() < TimeCheck) Then
            Forms("提示窗口").Show(Integer.MaxValue, Integer.MaxValue)
        End If
    End Sub

End Module

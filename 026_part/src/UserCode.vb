' Handles row events: changing a row's product category copies its spec and unit from the category
' table, and each new row gets today's date plus the next four-digit paper ID.
Option Compare Text
Public Module UserCode
    Sub DataColChanged(ByVal e As Evvivia.DataColEventArgs)
        If e.DataCol.name = "产品类别" Then
            ' Single quotes are doubled so the category text stays inside the filter's quoted
            ' literal.
            Dim dr As Evvivia.DataRow = Evvivia.DataTables("产品分类表").Find("产品类别 = '" & Replace(e.DataRow!产品类别 & "", "'", "''") & "'", "", 0)
            If Not dr Is Nothing Then
                e.DataRow!规格 = dr!规格
                e.DataRow!单位 = dr!单位
            End If

        End If
    End Sub
    Sub DataRowAdded(ByVal e As Evvivia.DataRowEventArgs)
        e.DataRow!日期 = Date.Today
        Dim str As String
        str = Evvivia.DataTables("纸张设置").Compute("max([纸张ID])")
        If str <> Nothing Then
            ' A maximum of "0041" becomes 42 and is formatted as "0042".
            e.DataRow!纸张ID = Format(CDbl(str) + 1, "0000")
        Else
            e.DataRow!纸张ID = "0001"
        End If
    End Sub

    Sub DoubleClickRowHeader(ByVal e As Evvivia.RowColEventArgs)
        Evvivia.Forms("纸张修改").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
End Module

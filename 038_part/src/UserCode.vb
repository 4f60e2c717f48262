' Sets a new row's 编号 to one above the largest existing 编号 in 数据字典, padded to three digits.
Option Compare Text

Imports Evvivia

Public Module UserCode
    Public Sub DataRowAdding(ByVal e As Evvivia.DataRowEventArgs)
        Dim max As String = DataTables("数据字典").Compute("max([编号])")
        If max <> Nothing Then
            ' For example, a max of "007" becomes 8 and is written as "008".
            e.DataRow("编号") = Format(CDbl(max) + 1, "000")
        Else
            e.DataRow("编号") = "001"
        End If
    End Sub
End Module

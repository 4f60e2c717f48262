' Event handlers for an order table. They limit customer choices to active customers, build and
' open a sales sheet from an Excel template, save new rows at once, refuse to delete orders that
' have stock movements, delete detail rows with an order, and reload details for the current
' order. Every filter built from a cell value goes through SqlText.
Option Compare Text
Imports System.Runtime.InteropServices.ComTypes
Imports Evvivia
Imports Evvivia.Entities
Imports Evvivia.Skin
Imports Evvivia.SqlParse
Imports Evvivia.ASS
Imports Evvivia.XLS
Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices.Marshal
Imports System.Net.Mail

Public Module UserCode


    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted SQL literal; for example, O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    Public Sub PrepareEdit(ByVal e As RowColEventArgs)
        If e.Col.Name = "客户名称" Then
            ' SourceType decides how the boolean is written: type 1 compares with true and type 2
            ' with 1. Any other type leaves ComboList unchanged.
            If DataTables("客户管理").SourceType = 1 Then
                e.Col.ComboList = DataTables("客户管理").SQLGetComboListString("客户名称", "合作中=true")
            ElseIf DataTables("客户管理").SourceType = 2 Then
                e.Col.ComboList = DataTables("客户管理").SQLGetComboListString("客户名称", "合作中=1")

            End If
        End If
    End Sub


    Public Sub CellButtonClick(ByVal e As RowColEventArgs)


        If e.Col.Name = "销售单" Then
            ' The counter goes up on each click, before the workbook is built.
            e.Row("销售单") += 1

            Dim orderRow As Row = e.Row

            Dim book As New Book("D:\ct订单管理文件\销售单.xls")

            Dim KHQuery As String = "客户名称='" & SqlText(e.Row("客户名称")) & "'"
            Dim drKH As Evvivia.DataRow = DataTables("客户管理").SQLFind(KHQuery)
            If drKH IsNot Nothing Then
                book.Marks.Add("联系电话", drKH("联系电话"))
                book.Marks.Add("送货地址", drKH("地址"))
            ElseIf drKH Is Nothing Then
                book.Marks.Add("联系电话", "无")
                book.Marks.Add("送货地址", "无")
            End If
            Dim path As String = ProjectPath & "Reports\销售单.xls"


            ' Both tables use the same order number and are related on 订单号, so the order row
            ' carries its detail rows.
            book.AddDataTable("订单管理", "dd", "Select * from {订单管理} where 订单号= '" & SqlText(orderRow("订单号")) & "'")
            book.AddDataTable("订单明细", "dd", "Select * from {订单明细} where 订单号= '" & SqlText(orderRow("订单号")) & "'")
            book.AddRelation("订单管理", "订单号", "订单明细", "订单号")

            book.Build()
            book.Save(path)

            Dim proc As New Evvivia.Process
            proc.File = path
            proc.Start()


        End If

    End Sub


    Public Sub DataRowAdded(ByVal e As DataRowEventArgs)
        e.DataRow.Save()


    End Sub

    Public Sub BeforeDeleteDataRow(ByVal e As DataRowEventArgs)


        Dim query As String = "订单号='" & SqlText(e.DataRow("订单号")) & "'"


        ' Any matching 出入库 row cancels the delete.
        If DataTables("出入库").SQLFind(query) IsNot Nothing Then
            e.Cancel = True
            MessageBox.Show("此订单:" & e.DataRow("订单号") & " 有 出入库" & " 操作,不能删除" & vbCrLf & "如果要删除订单:请先删除 出入库 里面的数据")
            Exit Sub
        End If
    End Sub

    Public Sub DataRowDeleting(ByVal e As DataRowEventArgs)

        ' Deletes the order and its details in the database by order number.
        e.DataTable.SQLDeleteFor("订单号='" & SqlText(e.DataRow("订单号")) & "'")
        DataTables("订单明细").SQLDeleteFor("订单号='" & SqlText(e.DataRow("订单号")) & "'")
    End Sub

    Public Sub CurrentChanged(ByVal e As TableEventArgs)

        ' With no current row, the previous detail filter stays as it is.
        If e.Table.Current Is Nothing Then
            Exit Sub
        Else
            DataTables("订单明细").LoadFilter = "订单号='" & SqlText(e.Table.Current("订单号")) & "'"
            DataTables("订单明细").Load()
            Tables("订单明细").Sort = "产品分类,产品名称,产品规格,交货日期 desc"
        End If

    End Sub

End Module

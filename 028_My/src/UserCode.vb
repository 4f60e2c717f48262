' Event handlers for the host application. Before the database connects, the code makes sure a
' folder on drive D holds the database file and the sales spreadsheet, copying each from the
' project's Attachments folder if it is missing. It then points the connection string at that
' folder's database. Table loads are limited to rows whose _Identify is null. Cell drawing turns
' the stock-in and stock-out counters into fill bars, and a timer keeps a ribbon button in step
' with whether a form is open.
Option Compare Text
Imports Evvivia
Imports Evvivia.Database
Imports Evvivia.Sys
Imports System.IO
Imports System.Data.OleDb

Public Module UserCode

    Sub BeforeConnectOuterDataSource(ByVal e As BeforeConnectOuterDataSourceEventArgs)
        '打开数据库前事件，这里可以设置自动连接的数据库
        '仅自动连接的数据库才触发本事件
        If Not FileSys.FileExists("d:\ct订单管理文件\数据文件.MDB") Then
            If Not FileSys.DirectoryExists("d:\ct订单管理文件") Then
                FileSys.CreateDirectory("d:\ct订单管理文件")
            End If
            ' The copy runs only when the database is missing, so an existing file is never
            ' overwritten. The folder is created first so the copy has a target.
            FileSys.CopyFile(e.ProjectPath & "Attachments\数据文件.MDB", "d:\ct订单管理文件\数据文件.mdb")
        End If

        If Not FileSys.FileExists("d:\ct订单管理文件\销售单.xls") Then
            FileSys.CopyFile(e.ProjectPath & "Attachments\销售单.xls", "d:\ct订单管理文件\销售单.xls")
        End If

        '可自行在这里指定新的连接字符串，本事件不执行则使用设置中指定的连接字符串，
        'Access数据库可使用Provider=Microsoft.Jet.OLEDB.4.0;Data Source=文件名;Persist Security Info=False，其中Data Source可使用 {DataFolder}表示项目文件所在路径
        e.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=d:\ct订单管理文件\数据文件.mdb;Persist Security Info=False"

    End Sub

    Sub BeforeLoadOuterTable(ByVal e As BeforeLoadOuterTableEventArgs)
        '加载数据前事件，可以在这里设置加载数据的范围，可以加速窗体的加载
        e.SelectString = "Select * From {" & e.DataTableName & "} Where [_Identify] Is Null" '这里只加载ID列的空值，这些值实际上都是没有用的
    End Sub

    Sub DrawCell(ByVal e As DrawCellEventArgs)
        Dim fillWidth As Integer
        Select Case e.Table.Name
            Case "订单管理"
                If (e.Col.Name = "入库") Or (e.Col.Name = "出库") Then

                    ' The counter acts as a percentage: zero, or 100 and above, leaves the default
                    ' drawing untouched.
                    If e.Row.Item(e.Col.Name & "记数") >= 100 Then Exit Sub
                    If e.Row.Item(e.Col.Name & "记数") = 0 Then Exit Sub
                    e.StartDraw()
                    ' Integer division scales the inner width: a width of 102 with a count of 50
                    ' gives 100*50\100 = 50 pixels.
                    fillWidth = (e.Width - 2) * e.Row.Item(e.Col.Name & "记数") \ 100

                    ' The offsets of 1 and the height minus 2 keep the bar inside the cell border.
                    e.Graphics.FillRectangle(Brushes.Goldenrod, e.X + 1, e.Y + 1, fillWidth, e.Height - 2)
                    e.EndDraw()
                End If
        End Select
        '绘制单元格事件，可以在这里绘制表格
    End Sub

    Sub MouseEnterCell(ByVal e As RowColEventArgs)
        '鼠标进入单元格事件

    End Sub

    Sub MouseLeaveCell(ByVal e As RowColEventArgs)
        '鼠标离开单元格事件

    End Sub

    '定时器事件，周期设置见设置窗体的定时器页
    Sub Timer_显示明细按键()
        '显示明细按键与窗体状态同步
        If RibbonTabs.Contains("订单管理") Then
            If RibbonTabs("订单管理").Groups.Contains("其他操作") Then
                ' Each tick sets Pressed to match the form's Opened state. The checks above keep
                ' the code from indexing a missing tab or group.
                If Forms("订单明细").Opened Then
                    RibbonTabs("订单管理")("其他操作")("显示明细").Pressed = True
                Else
                    RibbonTabs("订单管理")("其他操作")("显示明细").Pressed = False
                End If
            End If
        End If
    End Sub

End Module

Option Compare Text
Imports Evvivia

Public Module UserCode

    'Table事件: 在用户对单元格进行编辑前发生
    Public Sub PrepareEdit(e As RowColEventArgs)

        '获取列的Name属性
        Dim ColName As String = e.Col.Name
        Select Case ColName
            Case "影像"
                If e.Row.IsNull("归属") Then e.Cancel = True
            Case "资料附件"
                If e.Row.IsNull("归属") Then e.Cancel = True
        End Select

    End Sub

    'Table事件:单元格按钮被点击时发生
    Sub CellButtonClick(e As RowColEventArgs)
        If e.Col.Name = "资料附件" Then
            ' Cancel the default cell-button action so only the file manager opens.
            e.Cancel = True
            Forms("文件管理").Open()
        End If
    End Sub
    'Table事件:在准备添加新附件时发生
    Sub BeforeAttachFile(e As BeforeAttachFileEvents)
        ' "wu" is returned when "mypath" is unset and serves as the not-configured marker checked
        ' below; "" is a path cleared.
        Dim Path As String = ProjectConfig.GetConfigValue("mypath", "wu")
        '当前数据行
        Dim dr As Evvivia.DataRow = e.DataRow
        e.DataCol.DefaultFolder = Path
        ' With no root configured, open the path form and attach nothing.
        If Path = "wu" OrElse Path = "" Then
            Forms("路径").open()
            e.Cancel = True
        Else
            '授设置详细添加路径
            '获取添加的列
            Select Case e.DataCol.Name
                Case "影像"
                    ' Files go under DefaultFolder\一级\二级\资料内容\影像.
                    e.SubFolder = dr("一级") & "\" & dr("二级") & "\" & dr("资料内容") & "\" & "影像"
                Case "资料附件"
                    e.SubFolder = dr("一级") & "\" & dr("二级") & "\" & dr("资料内容") & "\" & "资料"

            End Select
        End If
    End Sub

End Module

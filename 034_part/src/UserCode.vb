' Keeps the columns of 产品信息表 on connection "dd" in step with the customer rows: each saved 客户名称
' has its own integer column there. DataColChanging checks a new name before it is accepted.
' BeforeSaveDataRow then adds the column, or moves values to it on a rename. DataRowDeleting drops
' the column and removes other rows with that name. After each schema change, both save and delete
' reload 产品信息表 and rebuild its captions and header. Option Compare Text makes every string
' comparison here case-insensitive.
Option Compare Text
Imports Evvivia
Imports Evvivia.Controls

Public Module UserCode


#Region "产品信息"
    ''' <summary>
    ''' A row with no name has no column to drop, so it is left alone.
    ''' </summary>
    Sub DataRowDeleting(ByVal e As Evvivia.DataRowEventArgs)
        '在列之前加客户名称_

        If e.DataRow.IsNull("客户名称") Then
            Return
        End If

        Dim Da As New Evvivia.ADOXBuilder("dd")
        Da.Open()
        ' Errors from dropping the column are ignored, so the row cleanup and reload below still
        ' run.
        Try
            Da.Tables("产品信息表").DeleteColumn(e.DataRow.Item("客户名称")) '删除列
        Catch ex As Exception

        End Try

        Da.Close()

        If e.DataRow.RowState <> Evvivia.DataRowState.Deleted Then
            ' Quotes are doubled for the SQL filter, e.g. a'b becomes '客户名称='a''b''.
            e.DataTable.SQLDeleteFor("客户名称='" & Replace(CStr(e.DataRow.Item("客户名称")), "'", "''") & "'") '删除其他相同的
        End If
        ' The reload picks up the dropped column, and captions are set on the reloaded columns
        ' before BuildHeader uses them.
        DataTables.Unload("产品信息表")
        DataTables.Load("产品信息表")
        '更改列信息
        For Each col As Evvivia.DataCol In DataTables("产品信息表").DataCols
            ' The three fixed product columns keep their captions; every other column is a
            ' customer price column.
            If col.Name = "产品名称" Then
            ElseIf col.Name = "产品规格" Then
            ElseIf col.Name = "产品分类" Then
            Else
                ' e.g. a column named 甲 gets the caption 客户名称_甲.
                col.Caption = "客户名称_" & col.Name
            End If

        Next

        DataTables("产品信息表").BuildHeader()
    End Sub

    Sub DataColChanging(ByVal e As Evvivia.DataColEventArgs)
        '新名称还不能是原有的名字

        If e.DataCol.Name = "客户名称" Then
            ' The name is trimmed before any check, so surrounding spaces never reach the stored
            ' value.
            e.NewValue = Trim(e.NewValue)
            Select Case e.NewValue
                Case "产品分类", "产品名称", "产品规格"
                    e.Cancel = True
                    MessageBox.Show("禁止使用程序自带 名称: " & e.NewValue)
                Case Else
                    ' Under Option Compare Text, a change in letter case alone counts as unchanged
                    ' and skips the remaining checks.
                    If e.OldValue = e.NewValue Then
                        Return
                    End If
                    ' The empty test guards NewValue(0). An empty name passes the loop with zero
                    ' iterations and is rejected further down.
                    If e.NewValue <> "" AndAlso Char.IsNumber(e.NewValue(0)) Then
                        MessageBox.Show("客户名称不能以 数字开头,请用 中文或者 字母开头")
                        e.Cancel = True
                        Return
                    Else
                        For i As Integer = 0 To e.NewValue.length - 1
                            ' The name becomes a column name, so spaces, underscores and
                            ' punctuation are refused, e.g. "a b" fails at the space.
                            If Char.IsLetter(e.NewValue(i)) = False AndAlso Char.IsNumber(e.NewValue(i)) = False Then
                                MessageBox.Show("客户名称只能包含,中文,字母,数字")
                                e.Cancel = True
                                Return
                            End If
                        Next

                        If e.NewValue = "" Then
                            MessageBox.Show("不要直接清空客户名称,请删除或者直接改名")
                            e.Cancel = True
                            Return
                        Else
                            ' The database is checked first, then the rows loaded in this table.
                            If e.DataTable.SQLFind("客户名称='" & Replace(CStr(e.NewValue), "'", "''") & "'", "", 0) IsNot Nothing Then
                                MessageBox.Show("数据库已存在客户   " & e.NewValue)
                                e.Cancel = True
                                Return
                            ElseIf e.DataTable.Find("客户名称='" & Replace(CStr(e.NewValue), "'", "''") & "'", "", 0) IsNot Nothing Then
                                MessageBox.Show("表里已存在客户   " & e.NewValue)
                                e.Cancel = True
                                Return
                            End If
                        End If
                    End If
            End Select

        End If

    End Sub

    Sub BeforeSaveDataRow(ByVal e As Evvivia.DataRowEventArgs)
        '在列之后加客户名称_
        If e.DataRow.IsNull("客户名称") Then
            Return
        End If

        ' A name already in the database already has its column. A renamed row still holds its old
        ' name there, so it goes on.
        If e.DataTable.SQLFind("客户名称='" & Replace(CStr(e.DataRow.Item("客户名称")), "'", "''") & "'", "", 0) IsNot Nothing Then
            Return
        End If


        Dim Da As New Evvivia.ADOXBuilder("dd")
        Da.Open()
        Try
            Da.Tables("产品信息表").AddColumn(e.DataRow.Item("客户名称"), ADOXType.IntNum, 16) '添加列 默认值0
        Finally
            Da.Close()
        End Try

        ' The empty filter sets the new column to 0.
        Evvivia.DataTables("产品信息表").SQLReplaceFor(e.DataRow.Item("客户名称"), 0, "", False)
        ' A renamed customer's prices move from its old column to the new one, and the old column goes.
        If Not e.DataRow.OriginalIsNull("客户名称") Then
            Dim cmd As New SQLCommand
            cmd.ConnectionName = "dd"
            ' The column names go inside brackets. DataColChanging has limited them to letters and
            ' digits.
            cmd.CommandText = "update {产品信息表} set [" & e.DataRow.Item("客户名称") & "] = [" & e.DataRow.OriginalValue("客户名称") & "]"
            cmd.ExecuteNonQuery()
            ' Da was closed in the Finally above, so it is reopened.
            Da.Open()
            Try
                Da.Tables("产品信息表").DeleteColumn(e.DataRow.OriginalValue("客户名称"))
            Finally
                Da.Close()
            End Try
        End If
        DataTables.Unload("产品信息表")
        DataTables.Load("产品信息表")
        '更改列信息
        For Each col As Evvivia.DataCol In DataTables("产品信息表").DataCols
            If col.Name = "产品名称" Then
            ElseIf col.Name = "产品规格" Then
            ElseIf col.Name = "产品分类" Then
            Else
                col.Caption = "客户名称_" & col.Name
            End If

        Next

        DataTables("产品信息表").BuildHeader()
    End Sub
#End Region

End Module

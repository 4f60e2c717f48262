Option Compare Text
Imports System.Text.RegularExpressions
Imports Evvivia

Public Module UserCode

    Sub ValidateEdit(ByVal e As Evvivia.ValidateEditEventArgs)
        If e.Col.Name = "电话" Then
            Dim phone = e.Text
            ' Accepts 11 digits, or 7–8 digits with an optional hyphenated 3–4 digit area code and
            ' 1–4 digit extension.
            Dim regex = New Regex("^((\d{11})|((\d{7,8})|(\d{4}|\d{3})-(\d{7,8})|(\d{4}|\d{3})-(\d{7,8})-(\d{4}|\d{3}|\d{2}|\d{1})|(\d{7,8})-(\d{4}|\d{3}|\d{2}|\d{1})))$")
            '电话格式不相同！

            If regex.IsMatch(phone) = False Then
                MsgBox("号码有误")

                e.Cancel = True
            End If
        End If
    End Sub

    Sub DataColChanging(ByVal e As Evvivia.DataColEventArgs)
        If e.DataCol.Name = "商家名称" Then
            '通过Row的Find方法找到商家名称与NewValue相同的行
            Dim r = e.DataTable.Find("商家名称 = '" & Replace(e.NewValue & "", "'", "''") & "'", "", 0)
            '如果找到相同的商家会返回DataRow，否则返回空
            If r IsNot Nothing Then
                '消息提示框，显示输入已经存在
                MessageBox.Show("此商家已经存在!", "提醒")
                '取消修改
                e.Cancel = True
            End If
        End If
    End Sub
    Sub DataRowAdded(ByVal e As Evvivia.DataRowEventArgs)
        Dim strRowID As String = "SJ" & Format(Today, "yyMMdd")
        ' A row whose number already carries today's prefix keeps it.
        If e.DataRow("商家编号").StartsWith(strRowID) = False Then
            '读取最大值，并对最后两位计数加1，作为ROWID的后续编号
            Dim max As String = e.DataTable.Compute("Max(商家编号)", "商家编号 like '" & strRowID & "*'")
            Dim num1 As Integer
            ' An empty result means no supplier has today's prefix yet, so numbering starts at 01.
            If max > "" Then
                ' "SJ" plus the six yyMMdd digits is 8 characters, so Substring(8, 2) reads the
                ' two-digit serial, e.g. "SJ" + six digits + "07" gives 8.
                num1 = CInt(max.Substring(8, 2)) + 1    '从2022123123456789的左起第9位开始，取2个字符
            Else
                num1 = 1
            End If
            '设置行的供货商编号
            e.DataRow("商家编号") = strRowID & Format(num1, "00")
        End If
    End Sub
    Sub DoubleClick(ByVal e As Evvivia.RowColEventArgs)
        '最后取消默认操作 
        e.Cancel = True
        '弹出输入窗口
        Forms("修改供货商").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub


End Module

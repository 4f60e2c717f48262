' Handles ribbon events for the host application. A button handler sends the selected tab name and
' the button name to 菜单按键函数, which opens the form with that name or else runs the function with
' that name. Clicking a tab loads its table if needed, makes it the main table, runs 表设置, hides
' empty groups and retitles columns. A combo box handler refills its list from a column of the
' current tab's table. Option Compare Text makes every name comparison with = ignore case.
Option Compare Text
Imports System.Windows.Forms
Imports thefoxapp = Evvivia.OO_00oOO

Public Module UserCode
    Sub Aj4htrcGy3N0fvqqi(ByVal e As Evvivia.RibbonEventArgs)
        Dim theTabName As String '定义一个变量，用于保存选定的选项卡名称
        Try
            If thefoxapp.RibbonTabs.SelectedTab.Name Is Nothing Then Exit Sub    '没有选定的选项卡时不处理
        Catch ex As Exception
            ' If the selected tab's name can't be read, the button's function still runs, with 无
            ' passed in place of a tab name.
            thefoxapp.Functions.Execute("菜单按键函数", "无", e.Sender.Name)
            Exit Sub
        End Try
        theTabName = thefoxapp.RibbonTabs.SelectedTab.Name    '取得当前选定的选项卡名称，即事件发生时菜单按钮所在的选项卡名称
        ' Senders of any other control type are ignored.
        If TypeOf e.Sender Is Evvivia.RibbonMenu.Button Then  '如果事件发播者是菜单按钮
            Dim theButton As Evvivia.RibbonMenu.Button = e.Sender  '赋给按钮控件
            thefoxapp.Functions.Execute("菜单按键函数", theTabName, theButton.Name)  '执行自定义函数，函数名为菜单按键函数，传入选项卡名和按键名
        End If
    End Sub
    Sub A508osnBackllglEt(ByVal e As Evvivia.RibbonEventArgs)
        If e.Sender.Name = "显示明细" Then '如果按键的名称等于“显示明细”
            Dim theToggleButton As Evvivia.RibbonMenu.ToggleButton '定义一个开关按键控件变量
            theToggleButton = e.Sender
            If theToggleButton.Pressed Then
                thefoxapp.Forms("订单明细").Open(Integer.MaxValue, Integer.MaxValue)
            Else
                ' Close is only called when the form is actually open.
                If thefoxapp.Forms("订单明细").Opened Then
                    thefoxapp.Forms("订单明细").Close()
                End If
            End If
        End If
    End Sub
    Sub ANPHHqiD4zHENOxdS(ByVal e As Evvivia.RibbonEventArgs)
        '以下代码的作用为，如果未开发模版中的所有子表，则把未开发的子表开发出来
        If thefoxapp.DataTables.Contains(e.Sender.Name) = False Then
            ' A table is only loaded if it isn't loaded yet, so a loaded table is never loaded
            ' twice.
            thefoxapp.DataTables.Load(e.Sender.Name)
        End If

        thefoxapp.MainTable = thefoxapp.Tables(e.Sender.Name) '使用当前表为主表，也可以根据按键名称使用不同的表
        ' This runs only after MainTable has been switched to the table named by the sender.
        thefoxapp.Functions.Execute("表设置")
        If e.Sender.Name = "订单管理" OrElse e.Sender.Name = "出入库" Then
            '这此按钮不要加载数据
        Else
            thefoxapp.CurrentTable.DataTable.LoadFilter = "" '加载数据前设置筛选条件为空！为了确保不会记忆上个筛选条件加载，切换表时强制显示所有数据
            thefoxapp.CurrentTable.DataTable.Load() '加载主表数据
        End If
        ' Groups with no items are hidden so that empty groups don't show on the tab.
        For Each aGroup As Evvivia.RibbonMenu.Group In e.Sender.groups
            If aGroup.Items.Count() = 0 Then aGroup.Visible = False
        Next
        If e.Sender.Name = "产品信息表" Then
            For Each aCol As Evvivia.DataCol In thefoxapp.DataTables("产品信息表").DataCols
                If aCol.Name = "产品名称" OrElse aCol.Name = "产品规格" OrElse aCol.Name = "产品分类" Then
                Else
                    ' The caption is built from Name, not from the old Caption, so repeated clicks
                    ' don't stack prefixes: a column 单价 always shows 客户名称_单价.
                    aCol.Caption = "客户名称_" & aCol.Name
                End If

                '检查列名是否为（产品名称，产品规格，产品分类），如果是，则保持不变，否则加上“客户名称_”前缀
            Next
            thefoxapp.DataTables("产品信息表").BuildHeader() '重新生成表头
        End If
    End Sub
    Sub AggZvx9yqw27Uoria(ByVal e As Evvivia.RibbonEventArgs)
        If Not TypeOf e.Sender Is Evvivia.RibbonMenu.ComboBox Then Exit Sub
        Dim theCombo As Evvivia.RibbonMenu.ComboBox = e.Sender

        ' With the spaces removed, a box named "订单 号" also matches 订单号 below.
        Dim theColName As String = e.Sender.Name.Replace(" ", "") '把所有的空格去掉
        '下拉框控件按键不是订单号，则改变下拉内容，
        '如果按键件名是订单号，则是过滤，不需要填写
        If theColName = "订单号" Then
            Exit Sub
        End If

        Dim theDataList As List(Of String) = thefoxapp.DataTables(thefoxapp.RibbonTabs.SelectedTab.Name).SQLGetValues(theColName, "", "")
        '把SQL中符合一定的要求的数据保存在list中，第一个参数是要获取的列名，第二个参数是筛选条件，第三个参数是排序信息
        theCombo.Items.Clear()

        For Each aValue As String In theDataList
            ' Each value becomes a button whose name and text are both that value.
            Dim aButton As New Evvivia.RibbonMenu.Button(aValue)
            aButton.Text = aValue
            theCombo.Items.Add(aButton)
        Next
        '把list中所有数据增加到下拉框中
    End Sub
    ''' <summary>
    ''' 菜单按键函数: runs a ribbon button, Args(0) its tab, Args(1) its name: a button named after a
    ''' form opens that form, one named after a function runs it.
    ''' </summary>
    Public Function 菜单按键函数(ByVal Args() As Object)
        ' Args(0) is never read. If a form and a function have the same name, the form opens.
        If thefoxapp.Forms.Contains(CStr(Args(1))) Then
            thefoxapp.Forms(CStr(Args(1))).Open()
        Else
            thefoxapp.Functions.Execute(CStr(Args(1)))
        End If
        Return Nothing
    End Function

    Sub AlNUDNw4lb5wHeQhY(ByVal e As Evvivia.RibbonButtonEventArgs)
        ' Shows a fixed message and does nothing else.
        MessageBox.Show("可以增加功能和模版:联系QQ 123456789,请附言:XY订单管理!")
    End Sub
End Module

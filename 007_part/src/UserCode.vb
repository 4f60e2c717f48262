' Builds the contents of the TopicBar1 sidebar on Form1 and keeps only the page the user picked
' open. When the form loads, fourteen collapsed pages are added, each with its own list of links.
' Selecting a page writes its name into the form title and switches the form timer on. On the next
' timer tick, the title is read back and every other page is collapsed. Option Compare Text makes
' the name-to-title test case-insensitive, so "excel报表" and "Excel报表" count as the same page.
Option Compare Text

Public Module UserCode

    ''' <summary>
    ''' Runs when Form1 loads. Every page is added before any of its links, because each links block
    ''' looks its page up by the name given to Pages.Add.
    ''' </summary>
    Public Sub Form1_Load(ByVal e As Evvivia.FormEventArgs)
        ' The sidebar is found by the control name "TopicBar1". If that control is missing or is a
        ' different type, this cast fails and none of the pages are built.
        With CType(e.Form.Controls("TopicBar1"), Evvivia.WinForm.TopicBar)
            ' Padding belongs to the underlying C1TopicBar, so it is set on BaseControl rather
            ' than on the wrapper. A value of 4 puts 4 pixels on each of the four sides.
            With DirectCast(.BaseControl, C1.Win.C1Command.C1TopicBar)
                .Padding = New System.Windows.Forms.Padding(4)
            End With
            ' Animation stays off while the pages are added and collapsed one after another. It is
            ' turned back on at the end of this routine.
            .Animation = False
            With .Pages
                ' Each page starts collapsed, so the bar opens showing only the fourteen headers.
                ' Both the name and the text are the same string, so the lookups below work
                ' whichever one Pages uses.
                .Add("特色功能", "特色功能", "evvivia.ico").Collapsed = True
                .Add("轻松录入", "轻松录入", "edit.ico").Collapsed = True
                .Add("汇总模式", "汇总模式", "07372.ico").Collapsed = True
                .Add("分组统计", "分组统计", "00107.ico").Collapsed = True
                .Add("交叉统计", "交叉统计", "00300.ico").Collapsed = True
                ' This page shares the 00300.ico icon with the 交叉统计 page.
                .Add("分级数据", "分级数据", "00300.ico").Collapsed = True
                .Add("窗口设计", "窗口设计", "window.ico").Collapsed = True
                .Add("票据设计", "票据设计", "design.ico").Collapsed = True
                .Add("Excel报表", "Excel报表", "00263.ico").Collapsed = True
                .Add("流水账簿", "流水账簿", "liushuizhang.ico").Collapsed = True
                .Add("轻松查询", "轻松查询", "00640.ico").Collapsed = True
                .Add("轻松开发", "轻松开发", "00589.ico").Collapsed = True
                .Add("移动开发", "移动开发", "00600.ico").Collapsed = True
                .Add("帮助文件", "帮助文件", "Question.ico").Collapsed = True
            End With
            ' Each page has its own Links collection. The same link name, such as 汇总模式 or 分组统计,
            ' can appear here and again under its own page without a clash.
            With .Pages("特色功能")
                With .Links
                    .Add("汇总模式", "汇总模式")
                    .Add("轻松录入", "轻松录入")
                    .Add("框架模式", "框架模式")
                    .Add("折叠模式", "折叠模式")
                    .Add("合并模式", "合并模式")
                    .Add("多层表头", "多层表头")
                    .Add("记录窗口", "记录窗口")
                    .Add("表达式列", "表达式列")
                    .Add("备注图片", "备注图片")
                    .Add("窗口设计", "窗口设计")
                    .Add("停靠窗口", "停靠窗口")
                    .Add("菜单设计", "菜单设计")
                    .Add("分组统计", "分组统计")
                    .Add("交叉统计", "交叉统计")
                    .Add("数据分析", "数据分析")
                    .Add("表间关联", "表间关联")
                    .Add("票据套打", "票据套打")
                    .Add("图示数据", "图示数据")
                    .Add("标记数据", "标记数据")
                    .Add("财务计算", "财务计算")
                    .Add("Excel报表", "Excel报表")
                    .Add("条码输出", "条码输出")
                    .Add("扩展类型", "扩展类型")
                    .Add("图片管理", "图片管理")
                    .Add("文件管理", "文件管理")
                    .Add("筛选树", "筛选树")
                    .Add("单元格图表", "单元格图表")
                    .Add("单元格绘图", "单元格绘图")
                End With
            End With
            ' Because these blocks find pages by name, they do not have to follow the order the
            ' pages were added in.
            With .Pages("分级数据")
                With .Links
                    .Add("折叠模式一", "折叠模式一")
                    .Add("折叠模式二", "折叠模式二")
                    .Add("折叠模式三", "折叠模式三")
                    .Add("折叠模式四", "折叠模式四")
                    .Add("BOM树一", "BOM树一")
                    .Add("BOM树二", "BOM树二")
                    .Add("MRP统计一", "MRP统计一")
                    .Add("MRP统计二", "MRP统计二")
                    .Add("分级统计一", "分级统计一")
                    .Add("分级统计二", "分级统计二")
                End With
            End With
            With .Pages("轻松录入")
                With .Links
                    .Add("列表项目", "列表项目")
                    .Add("目录列表", "目录列表")
                    .Add("代码项目", "代码项目")
                    .Add("数据目录", "数据目录")
                    .Add("数据字典", "数据字典")
                    .Add("图形字典", "图形字典")
                    .Add("多值字段", "多值字段")
                    .Add("级联列表", "级联列表")
                    .Add("数值输入", "数值输入")
                    .Add("输入助手", "输入助手")
                    .Add("文本编辑", "文本编辑")
                    .Add("日期输入", "日期输入")
                    .Add("权限控制", "权限控制")
                    .Add("修改标记", "修改标记")
                    .Add("逻辑列", "逻辑列")
                    .Add("冻结列", "冻结列")
                    .Add("行视图", "行视图")
                    .Add("整行突出", "整行突出")
                    .Add("插入行", "插入行")
                    .Add("记录窗口", "记录窗口")
                End With
            End With
            With .Pages("轻松查询")
                With .Links
                    .Add("筛选树", "筛选树")
                    .Add("按值筛选", "按值筛选")
                    .Add("日期筛选", "日期筛选")
                    .Add("字符筛选", "字符筛选")
                    .Add("数值筛选", "数值筛选")
                    .Add("高级筛选", "高级筛选")
                    .Add("关联筛选", "关联筛选")
                    .Add("重复值筛选", "重复值筛选")
                    .Add("手工隐藏行", "手工隐藏行")
                End With
            End With
            With .Pages("汇总模式")
                With .Links
                    .Add("汇总模式", "汇总模式")
                    .Add("日期统计", "日期统计")
                    .Add("截止统计", "截止统计")
                    .Add("多种统计", "多种统计")
                    .Add("框架模式", "框架模式")
                    .Add("折叠汇总", "折叠汇总")
                    .Add("自定义汇总", "自定义汇总")
                End With
            End With
            With .Pages("分组统计")
                With .Links
                    .Add("分组统计", "分组统计")
                    .Add("环比分析", "环比分析")
                    .Add("同比分析", "同比分析")
                    .Add("占比分析", "占比分析")
                    .Add("综合分析", "综合分析")
                    .Add("截止统计", "截止统计")
                    .Add("多种统计", "多种统计")
                    .Add("自定义统计", "自定义统计")
                End With
            End With
            With .Pages("交叉统计")
                With .Links
                    .Add("交叉统计", "交叉统计")
                    .Add("日期统计", "日期统计")
                    .Add("多个分组", "多个分组")
                    .Add("多个统计", "多个统计")
                    .Add("占比分析", "占比分析")
                    .Add("份额分析", "份额分析")
                    .Add("综合分析", "综合分析")
                End With
            End With
            With .Pages("流水账簿")
                With .Links
                    .Add("流水账一", "流水账一")
                    .Add("流水账二", "流水账二")
                End With
            End With
            With .Pages("窗口设计")
                With .Links
                    .Add("窗口设计", "窗口设计")
                    .Add("停靠窗口", "停靠窗口")
                    .Add("主窗口", "主窗口")
                    .Add("下拉窗口", "下拉窗口")
                    .Add("并列窗口", "并列窗口")
                    .Add("共有窗口", "共有窗口")
                End With
            End With
            With .Pages("票据设计")
                With .Links
                    .Add("票据设计", "票据设计")
                    .Add("支票套打", "支票套打")
                    .Add("对账单", "对账单")
                End With
            End With
            With .Pages("Excel报表")
                With .Links
                    .Add("出库单", "出库单")
                    .Add("资料卡", "资料卡")
                    .Add("工资条", "工资条")
                    .Add("打印标签", "打印标签")
                    .Add("分页汇总", "分页汇总")
                    .Add("分组汇总", "分组汇总")
                End With
            End With
            With .Pages("轻松开发")
                With .Links
                    .Add("发布项目", "发布项目")
                    .Add("外部数据", "外部数据")
                    .Add("动态加载", "动态加载")
                    .Add("分页加载", "分页加载")
                    .Add("后台统计", "后台统计")
                    .Add("短信收发", "短信收发")
                    .Add("Dll引用", "Dll引用")
                    .Add("API定义", "API定义")
                    .Add("VBA支持", "VBA支持")
                    .Add("SQL支持", "SQL支持")
                    .Add("系统迁移", "系统迁移")
                    .Add("高效开发", "高效开发")
                    .Add("动态数据源", "动态数据源")
                End With
            End With
            With .Pages("移动开发")
                With .Links
                    .Add("WEB服务", "WEB服务")
                    .Add("手机网页", "手机网页")
                    .Add("JSON解析", "JSON解析")
                    .Add("微信接入", "微信接入")
                    .Add("企业IM", "企业IM")
                    .Add("融合B/S和C/S优势", "融合B/S和C/S优势")
                End With
            End With
            ' This page gets only one link.
            With .Pages("帮助文件")
                With .Links
                    .Add("关于帮助文件", "关于帮助文件")
                End With
            End With
            ' Animation is restored only after all pages and links exist, so later expanding and
            ' collapsing is animated.
            .Animation = True
        End With
    End Sub

    ''' <summary>
    ''' Form timer handler, started by TopicBar1_PageSelected. It collapses every page except the
    ''' one whose name is now in the form title.
    ''' </summary>
    Public Sub Form1_Timer(ByVal e As Evvivia.FormEventArgs)
        '关闭计时器
        e.Form.TimerEnabled = False
        ' Turning the timer off first means each page selection causes exactly one collapse pass.
        Dim TopicBar1 As Evvivia.WinForm.TopicBar = CType(e.Form.Controls("TopicBar1"), Evvivia.WinForm.TopicBar)
        For Each p As Evvivia.WinForm.TopicPage In TopicBar1.Pages
            ' The title set in TopicBar1_PageSelected decides which page is spared. For example,
            ' if the title is 交叉统计, the other thirteen pages are collapsed and 交叉统计 is left as it
            ' is. If the title matches no page name, every page is collapsed.
            If p.Name <> e.Form.Text Then
                ' Only Collapsed = True is set here. The chosen page keeps whatever state the
                ' selection gave it.
                p.Collapsed = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs when the user selects a page in TopicBar1. It does not collapse the other pages itself
    ''' but hands that work to Form1_Timer.
    ''' </summary>
    Public Sub TopicBar1_PageSelected(ByVal e As Evvivia.TopicPageEventArgs)
        '把分页名称设置为窗口标题
        e.Form.Text = e.Page.Name

        ' Starting the timer moves the collapse of the other pages out of this event and into the
        ' next Form1_Timer tick. That tick reads the title written on the line above.
        e.Form.TimerEnabled = True
    End Sub

End Module

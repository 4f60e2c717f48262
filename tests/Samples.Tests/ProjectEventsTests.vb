' 017's project events, raised by the host stand-in as it opens, switches and closes the Samples project.
Imports Evvivia
Imports Xunit

Public Class ProjectEventsTests
    Inherits AppProject

    Public Sub New()
        MyBase.New("Samples")
    End Sub

    <Fact>
    Public Sub Dynamic_table_opens_empty_nothing_is_saved_and_main_table_switches_run_the_handlers()
        Tables("动态加载").AddNew()("名称") = "甲"
        Tables("动态加载").Save()
        DataTables("员工").DataRows(0)("姓名") = "王五"
        Syscmd.Project.Exit()
        HostProject.Open(Folder)
        Assert.Equal("张三", DataTables("员工").DataRows(0)("姓名"))
        Assert.Empty(Tables("动态加载").Rows)
        DataTables("动态加载").LoadFilter = "" ' the saved row is in the database
        DataTables("动态加载").Load()
        Assert.Single(Tables("动态加载").Rows)

        MarkModifedCell = True ' as the ribbon's toggle turns it on
        MainTable = Tables("员工")
        Assert.True(MarkModifedCell)
        MainTable = Tables("统计表1")
        Assert.False(MarkModifedCell)
        Forms("返回").Open()
        DataTables("行政区域").AddNew()("省") = "四川"
        MainTable = Tables("级联列表")
        Assert.False(Forms("返回").Opened)
        Assert.Equal("广东|湖南|四川", Tables("级联列表").Cols("省").ComboList)
    End Sub
End Class

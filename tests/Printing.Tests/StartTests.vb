' The Printing application's start (033) and its schema patch (005).
Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

Public Class StartTests
    Inherits PrintingProject

    <Fact>
    Public Sub Schema_patch_from_the_function_list_adds_tables_and_columns_and_deletes_its_file()
        Add("纸张设置", "纸张名称", "157g铜版纸")
        Tables("纸张设置").Save()
        Dim file As String = Path.Combine(Folder, "Attachments", "addtable.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' Each line names a table, then its columns as name(type) separated by "|", with a size
        ' after a full-width comma. 备注 is expected to become String, and DateTime to become Date.
        IO.File.WriteAllText(file, "工序表/工序名称(String，20)|工时(Double)|完工(Boolean)" & vbCrLf & "纸张设置/备注(备注)|克重(Integer)|到货日期(DateTime)" & vbCrLf)
        Dim w As New EvviviaHost.MainWindow()
        w.Show()
        Item(w, "更新表结构").PerformClick()
        ' The patch file is deleted once it has been applied.
        Assert.False(IO.File.Exists(file))
        Assert.Contains("工序表", Connections("Dingdan").GetTableNames())
        Dim types = Function(table As String, cols As String()) cols.Select(Function(c) DataTables(table).BaseTable.Columns(c).DataType)
        Assert.Equal({GetType(String), GetType(Double), GetType(Boolean)}, types("工序表", {"工序名称", "工时", "完工"}))
        Assert.Equal({GetType(String), GetType(Integer), GetType(Date)}, types("纸张设置", {"备注", "克重", "到货日期"}))
        ' The reloaded table keeps its rows, and the new columns take values that are saved.
        Dim r As Row = Tables("纸张设置").Rows(0)
        Assert.Equal("157g铜版纸", r("纸张名称"))
        r("克重") = 157
        Add("工序表", "工序名称", "覆膜", "工时", 1.5)
        DataTables("纸张设置").Save()
        DataTables("工序表").Save()
        Dim cmd As New SQLCommand With {.CommandText = "SELECT (SELECT 克重 FROM {纸张设置}) || '/' || (SELECT 工序名称 FROM {工序表})"}
        ' Both new values are read back from the database.
        Assert.Equal("157/覆膜", cmd.ExecuteScalar())
        Assert.True(Shown("纸张设置").Columns.Contains("到货日期"))
        w.Close()
    End Sub

    <Fact>
    Public Sub Start_stretches_last_columns_and_lists_categories_on_the_detail_tables()
        For Each n As String In {"客户表", "订单表", "订单表.订单明细表", "订单明细表", "供货商家", "产品采购表", "产品采购明细表", "产品采购表.产品采购明细表"}
            ' The table name is passed as the assert message, so a failure names the table.
            Assert.True(Tables(n).ExtendLastCol, n)
        Next
        Dim last As DataGridViewColumn = Shown("客户表").Columns("折扣")
        Assert.Equal(DataGridViewAutoSizeColumnMode.Fill, last.AutoSizeMode)

        Add("纸张设置", "产品类别", "铜版纸", "纸张名称", "157g铜版纸")
        Add("纸张设置", "产品类别", "双胶纸", "纸张名称", "80g双胶纸")
        Dim w As New EvviviaHost.MainWindow()
        w.Show()
        Application.DoEvents()
        ' Entering the order lines below the orders makes them current.
        Tables("订单表.订单明细表").Grid.Focus()
        Application.DoEvents()
        ' The category list holds the distinct 产品类别 values of 纸张设置, in the order they were added.
        Assert.Equal("铜版纸|双胶纸", CurrentTable.Cols("产品类别").ComboList)
        Dim switcher As ToolStripComboBox = Dialogs.AllControls(w).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.OfType(Of ToolStripComboBox)()).First()
        ' The window's table switcher changes the current table.
        switcher.SelectedItem = "产品采购明细表"
        Assert.Equal("产品采购明细表", CurrentTable.Name)
        Assert.Equal("铜版纸|双胶纸", Tables("产品采购明细表").Cols("产品类别").ComboList)
        w.Close()
    End Sub

    <Fact>
    Public Sub Update_notice_opens_when_the_published_date_is_newer()
        ' The project file points the code's update address at this machine.
        Dim address As String = HostProject.Xml.Elements("HttpHost").First().@Address
        ' The served text is a v-prefixed date, then "|" and a name.
        Dim served As String = "v2024-05-01|旧版"
        Dim requests As Integer = 0
        Using listener As New HttpListener
            listener.Prefixes.Add("http://" & address & "/update/")
            listener.Start()
            Dim serve As AsyncCallback = Nothing
            ' Each request is answered with the current served text. The listener is then armed
            ' again so that later polls are answered too.
            serve = Sub(ar As IAsyncResult)
                        Dim ctx As HttpListenerContext
                        Try
                            ctx = listener.EndGetContext(ar)
                        Catch ex As Exception
                            ' EndGetContext throws once the listener is stopped at the end of the
                            ' Using block.
                            Return ' stopped
                        End Try
                        Dim body As Byte() = Text.Encoding.UTF8.GetBytes(served)
                        ctx.Response.OutputStream.Write(body, 0, body.Length)
                        ctx.Response.Close()
                        ' The callback runs on another thread, so the counter is raised
                        ' atomically.
                        Threading.Interlocked.Increment(requests)
                        listener.BeginGetContext(serve, Nothing)
                    End Sub
            listener.BeginGetContext(serve, Nothing)
            ' A date before the project's (2024-06-01) shows nothing.
            Assert.True(Until(Function() requests >= 1, 15))
            ' Waits a further second, so that a notice opened in reaction to the first answer
            ' would have time to show.
            Until(Function() False, 1)
            Assert.False(Forms("提示窗口").Opened)
            served = "v2099-01-01|新版"
            ' The program polls again, and the newer date is expected to open the notice within 15
            ' seconds.
            Assert.True(Until(Function() Forms("提示窗口").Opened, 15))
        End Using
        ' Its button asks first, then updates and closes.
        Dim out As New IO.StringWriter
        ' A fresh writer, so that only the update command from this button is checked.
        Console.SetOut(out)
        Dialogs.Answer("Yes")
        Press("提示窗口", "升级")
        Assert.Equal("升级前请先保存相关数据,以免造成数据丢失", Dialogs.Shown.Last())
        Assert.Contains("Syscmd.Project.Update", out.ToString())
        Assert.False(Forms("提示窗口").Opened)
    End Sub
End Class

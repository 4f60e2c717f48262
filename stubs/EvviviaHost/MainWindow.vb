' The host stand-in's main window: the application menu, quick-access bar and ribbon (the system
' menu's and the project's), the main table's grid with a table switcher and its related tables
' below, row commands (新增行 adds to the grid last clicked, 保存 saves the main table and its
' related tables), the project's forms and its named functions, the config bar and status bar.
' While it is open, an idle moment shows the main table set in code and raises the system event
' SystemIdle. Closing it ends with Syscmd.Project.Exit.
Imports Evvivia

Public Class MainWindow
    Inherits Form
    Private ReadOnly Switcher As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly Body As New Panel With {.Dock = DockStyle.Fill}
    ''' <summary>The main table's caption, shown while TableCaptionVisible.</summary>
    Private ReadOnly Caption As New Label With {.Dock = DockStyle.Top, .Height = 20}
    ''' <summary>The tables shown and their places, left when another table is shown.</summary>
    Private ReadOnly Places As New List(Of Tuple(Of Table, Control))

    Public Sub New()
        Text = ApplicationTitle
        Size = New Size(900, 600)
        HostProject.MainWindow = Me
        Dim bar As New ToolStrip
        bar.Items.Add(Switcher)
        ' A related table ("Parent.Child") shows below its parent.
        For Each t As Table In Tables.Where(Function(v) Not v.Name.Contains("."))
            Switcher.Items.Add(t.Name)
        Next
        AddHandler Switcher.SelectedIndexChanged, Sub() ShowTable(Tables(Switcher.Text))
        bar.Items.Add("新增行", Nothing, Sub() Syscmd.Row.AddNew())
        bar.Items.Add("删除行", Nothing, Sub() Syscmd.Row.Delete())
        bar.Items.Add("上移", Nothing, Sub() Syscmd.Row.MoveUp())
        bar.Items.Add("下移", Nothing, Sub() Syscmd.Row.MoveDown())
        bar.Items.Add("保存", Nothing, Sub()
                                         For Each t As Table In Tables.Where(Function(v) v Is MainTable OrElse v.Name.StartsWith(MainTable.Name & ".")).ToList()
                                             t.Save()
                                         Next
                                     End Sub)
        Dim menu As New ToolStripDropDownButton("窗口")
        For Each f As WinForm.Form In Forms
            menu.DropDownItems.Add(f.Name, Nothing, Sub() f.Open())
        Next
        bar.Items.Add(menu)
        Dim fns As New ToolStripDropDownButton("函数")
        For Each x As XElement In HostProject.Xml.Elements("Function")
            fns.DropDownItems.Add(x.@Name, Nothing, Sub() Functions.Execute(x.@Name))
        Next
        bar.Items.Add(fns)
        Controls.Add(Body)
        Controls.Add(Caption)
        Controls.Add(bar)
        ConfigBar.View.Dock = DockStyle.Bottom
        Controls.AddRange(HostBars())
        AddHandler Application.Idle, AddressOf Idle
        Switcher.SelectedItem = MainTable.Name
    End Sub

    ''' <summary>The forms the project opened as it opened (its startup window ...) show in front of the window.</summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        For Each f As WinForm.Form In Forms.Where(Function(v) v.Opened)
            f.BaseForm.BringToFront()
        Next
    End Sub

    Private Sub ShowTable(t As Table)
        MainTable = t
        Caption.Text = t.Name
        Caption.Visible = TableCaptionVisible
        Places.ForEach(Sub(p) p.Item1.Leave(p.Item2))
        Places.Clear()
        Body.Controls.Clear()
        Dim related As List(Of Table) = Tables.Where(Function(v) v.Name.StartsWith(t.Name & ".")).ToList()
        If related.Count = 0 Then
            Place(t, Body)
            Return
        End If
        Dim split As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        Place(t, split.Panel1)
        Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
        For Each r As Table In related
            Dim page As New TabPage(r.DataTable.Name)
            Place(r, page)
            tabs.TabPages.Add(page)
        Next
        split.Panel2.Controls.Add(tabs)
        Body.Controls.Add(split)
    End Sub

    Private Sub Place(t As Table, place As Control)
        Places.Add(Tuple.Create(t, place))
        t.ShowIn(place)
    End Sub

    ''' <summary>The host's ribbon and bars (the system menu's and the project's), which outlive the window.</summary>
    Private Shared Function HostBars() As Control()
        Return {RibbonTabs.View, QAT.View, ApplicationMenu.View, ConfigBar.View, RibbonMenu.StatusBar.View}
    End Function

    Private Sub Idle(sender As Object, e As EventArgs)
        ' A main table set in code (a ribbon tab, a form's button) shows, as the switcher shows it.
        If Switcher.Text <> MainTable.Name AndAlso Switcher.Items.Contains(MainTable.Name) Then Switcher.SelectedItem = MainTable.Name
        RibbonMenu.RaiseSystemEvent("SystemIdle", EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        RemoveHandler Application.Idle, AddressOf Idle
        For Each c As Control In HostBars()
            Controls.Remove(c)
        Next
        ' Closed by the person: the project closes too (Project.Exit closes this window itself).
        If HostProject.MainWindow IsNot Me Then Return
        HostProject.MainWindow = Nothing
        Syscmd.Project.Exit()
    End Sub
End Class

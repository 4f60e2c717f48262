' Stand-in for the host's ribbon and context menus (RibbonMenu's item types, the global RibbonTabs
' and ContextMenus): plain items declared by the <RibbonTab> and <ContextMenu> elements of 044's
' system menu file and of a project file, each shown as a ToolStrip item whose click, check and
' drop-down call the handlers ("part.Method") bound to the item's events.
Imports System.Drawing
Imports System.Reflection

Partial Public Class RibbonMenu

    ''' <summary>What raises events: a name, and the handlers bound to its events by the project file.</summary>
    Public MustInherit Class Element
        Public ReadOnly Property Name As String
        Friend ReadOnly Handlers As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)

        Protected Sub New(name As String)
            Me.Name = name
        End Sub

        ''' <summary>Calls the handler bound to eventName, if any, with this element's event args.</summary>
        Friend Sub Raise(eventName As String)
            Dim m As MethodInfo = Nothing
            If Handlers.TryGetValue(eventName, m) Then HostProject.Invoke(m, Args())
        End Sub

        ''' <summary>The type of event args its handlers get (set by each item type).</summary>
        Protected ArgsType As Type = GetType(RibbonEventArgs)

        Private Function Args() As RibbonEventArgs
            Dim e As RibbonEventArgs = CType(Activator.CreateInstance(ArgsType), RibbonEventArgs)
            e.Sender = Me
            Return e
        End Function
    End Class

    ''' <summary>A ribbon or menu item, shown as a ToolStrip item; a click raises Click.</summary>
    Public MustInherit Class Item
        Inherits Element
        Public ReadOnly Property View As ToolStripItem
        ''' <summary>The set that shows View; another set that holds the item shows a copy of it.</summary>
        Friend Home As ItemSet

        Protected Sub New(name As String, Optional view As ToolStripItem = Nothing)
            MyBase.New(name)
            Me.View = If(view, If(TypeOf Me Is SplitButton, New ToolStripSplitButton(name), New ToolStripMenuItem(name)))
            ' A split button's arrow only opens its list.
            AddHandler Me.View.Click, Sub() If Not If(TryCast(Me.View, ToolStripSplitButton)?.DropDownButtonPressed, False) Then Raise("Click")
            AddHandler Me.View.DoubleClick, Sub() Raise("DoubleClick")
        End Sub

        Public Property Text As String
            Get
                Return View.Text
            End Get
            Set(value As String)
                View.Text = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return View.Available
            End Get
            Set(value As Boolean)
                View.Available = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return View.Enabled
            End Get
            Set(value As Boolean)
                View.Enabled = value
            End Set
        End Property

        ''' <summary>Makes a click flip the item's tick, whose change raises changed.</summary>
        Protected Sub Checkable(changed As String)
            DirectCast(View, ToolStripMenuItem).CheckOnClick = True
            AddHandler DirectCast(View, ToolStripMenuItem).CheckedChanged, Sub() Raise(changed)
            ' Mono draws the tick only inside drop-downs: on a bar, a ticked item shows framed.
            AddHandler View.Paint, Sub(s, e)
                                       If Not Ticked OrElse View.IsOnDropDown Then Return
                                       Using fill As New SolidBrush(Color.FromArgb(64, SystemColors.Highlight))
                                           e.Graphics.FillRectangle(fill, 0, 0, View.Width, View.Height)
                                       End Using
                                       e.Graphics.DrawRectangle(SystemPens.Highlight, 0, 0, View.Width - 1, View.Height - 1)
                                   End Sub
        End Sub

        ''' <summary>A view of the item's own for another set that holds it: its text and state, raising its events.</summary>
        Friend Function Copy() As ToolStripItem
            Dim v As New ToolStripMenuItem(Text) With {.Available = View.Available, .Enabled = View.Enabled}
            AddHandler v.Click, Sub() Raise("Click")
            Dim menu As ContextCommandMenu = TryCast(Me, ContextCommandMenu)
            If menu Is Nothing Then Return v
            v.DropDownItems.AddRange(menu.Items.Views(True))
            AddHandler v.DropDownOpening, Sub()
                                              Raise("Popup")
                                              v.DropDownItems.Clear()
                                              v.DropDownItems.AddRange(menu.Items.Views(True))
                                          End Sub
            Return v
        End Function

        Protected Property Ticked As Boolean
            Get
                Return DirectCast(View, ToolStripMenuItem).Checked
            End Get
            Set(value As Boolean)
                DirectCast(View, ToolStripMenuItem).Checked = value
            End Set
        End Property

        ''' <summary>Items of a drop-down: shown in the view's drop-down, which raises opening (then shows them) as it opens.</summary>
        Protected Function DropDown(opening As String) As ItemSet
            Dim v As ToolStripDropDownItem = DirectCast(View, ToolStripDropDownItem)
            Dim items As ItemSet = Nothing
            items = New ItemSet(Sub() items.Show(v.DropDownItems))
            AddHandler v.DropDownOpening, Sub()
                                              Raise(opening)
                                              items.Show(v.DropDownItems)
                                          End Sub
            Return items
        End Function
    End Class

    Public Class Button
        Inherits Item

        Public Sub New(name As String)
            MyBase.New(name)
            ArgsType = GetType(RibbonButtonEventArgs)
        End Sub

        ''' <summary>Kept for the ribbon's layout: the stand-in's strip always shows the text.</summary>
        Public Property AutoHideText As Boolean

        Public Sub PerformClick()
            View.PerformClick()
        End Sub
    End Class

    ''' <summary>A button that stays pressed: a click flips Pressed; a change of Pressed raises PressedChanged.</summary>
    Public Class ToggleButton
        Inherits Item

        Public Sub New(name As String)
            MyBase.New(name)
            ArgsType = GetType(RibbonToggleButtonEventArgs)
            Checkable("PressedChanged")
        End Sub

        Public Property Pressed As Boolean
            Get
                Return Ticked
            End Get
            Set(value As Boolean)
                Ticked = value
            End Set
        End Property
    End Class

    ''' <summary>A check box: a click flips Checked; a change of Checked raises CheckedChanged.</summary>
    Public Class CheckBox
        Inherits Item

        Public Sub New(name As String)
            MyBase.New(name)
            ArgsType = GetType(RibbonCheckBoxEventArgs)
            Checkable("CheckedChanged")
        End Sub

        Public Property Checked As Boolean
            Get
                Return Ticked
            End Get
            Set(value As Boolean)
                Ticked = value
            End Set
        End Property
    End Class

    ''' <summary>A button with a drop-down of items; MouseEnter is raised as the drop-down opens.</summary>
    Public Class MenuButton
        Inherits Button
        Public ReadOnly Property Items As ItemSet

        Public Sub New(name As String)
            MyBase.New(name)
            ArgsType = GetType(RibbonMenuButtonEventArgs)
            Items = DropDown("MouseEnter")
        End Sub

        ''' <summary>Kept for the ribbon's layout: the stand-in's strip always shows the drop-down arrow.</summary>
        Public Property ArrowVisible As Boolean
    End Class

    ''' <summary>A button with a drop-down arrow: a click on it raises Click, the arrow opens its drop-down of Items.</summary>
    Public Class SplitButton
        Inherits MenuButton

        Public Sub New(name As String)
            MyBase.New(name)
            ArgsType = GetType(RibbonSplitButtonEventArgs)
        End Sub
    End Class

    ''' <summary>A drop-down list of items; DropDown is raised as it opens.</summary>
    Public Class ComboBox
        Inherits Item
        Public ReadOnly Property Items As ItemSet

        Public Sub New(name As String)
            MyBase.New(name)
            Items = DropDown("DropDown")
        End Sub
    End Class

    Public Class Separator
        Inherits Item

        Public Sub New(name As String)
            MyBase.New(name, New ToolStripSeparator)
        End Sub
    End Class

    ''' <summary>A context menu's command; Delimiter puts a line before it.</summary>
    Public Class ContextCommand
        Inherits Item
        Public Property Delimiter As Boolean

        Public Sub New(name As String)
            MyBase.New(name)
            ArgsType = GetType(ContextCommandEventArgs)
        End Sub
    End Class

    ''' <summary>A context menu's submenu; Popup is raised as it opens.</summary>
    Public Class ContextCommandMenu
        Inherits ContextCommand
        Public ReadOnly Property Items As ItemSet

        Public Sub New(name As String)
            MyBase.New(name)
            ArgsType = GetType(ContextCommandMenuEventArgs)
            Items = DropDown("Popup")
        End Sub
    End Class

    ''' <summary>A group of a tab: a label and its items on the tab's strip, then a line.</summary>
    Public Class Group
        Inherits Element
        Public ReadOnly Property Items As ItemSet
        Friend ReadOnly Label As New ToolStripLabel
        ''' <summary>The group's dialog launcher, shown when DialogLauncherClick is bound.</summary>
        Friend ReadOnly Launcher As New ToolStripButton("↘")
        Private ReadOnly Tab As Tab
        Private _Visible As Boolean = True

        Friend Sub New(name As String, tab As Tab)
            MyBase.New(name)
            Me.Tab = tab
            ArgsType = GetType(RibbonGroupEventArgs)
            Items = New ItemSet(AddressOf tab.Show)
            AddHandler Launcher.Click, Sub() Raise("DialogLauncherClick")
        End Sub

        Public Property Text As String
            Get
                Return Label.Text
            End Get
            Set(value As String)
                Label.Text = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                _Visible = value
                Tab.Show()
            End Set
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return Items(name)
            End Get
        End Property
    End Class

    ''' <summary>A ribbon tab: a tab page with one strip holding its visible groups.</summary>
    Public Class Tab
        Inherits Element
        Public ReadOnly Property Groups As New NamedSet(Of Group)
        Friend ReadOnly View As New TabPage With {.Tag = Me}
        Private ReadOnly Strip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .LayoutStyle = ToolStripLayoutStyle.Flow}

        Friend Sub New(name As String)
            MyBase.New(name)
            View.Text = name
            View.Controls.Add(Strip)
        End Sub

        Public Property Text As String
            Get
                Return View.Text
            End Get
            Set(value As String)
                View.Text = value
            End Set
        End Property

        Default Public ReadOnly Property Item(name As String) As Group
            Get
                Return Groups(name)
            End Get
        End Property

        ''' <summary>Puts its visible groups on the strip (once the tab is on the ribbon).</summary>
        Friend Sub Show()
            If Not RibbonTabs.Contains(Me) Then Return
            Strip.Items.Clear()
            For Each g As Group In Groups.Where(Function(x) x.Visible)
                Strip.Items.Add(g.Label)
                Strip.Items.AddRange(g.Items.Views())
                If g.Handlers.ContainsKey("DialogLauncherClick") Then Strip.Items.Add(g.Launcher)
                Strip.Items.Add(New ToolStripSeparator)
            Next
        End Sub
    End Class

    ''' <summary>A context menu, shown by a right click; Popup is raised as it opens.</summary>
    Public Class ContextMenu
        Inherits Element
        Public ReadOnly Property Items As New ItemSet(Sub() Return)
        Public ReadOnly Property View As New ContextMenuStrip

        Friend Sub New(name As String)
            MyBase.New(name)
            ArgsType = GetType(ContextMenuEventArgs)
            AddHandler View.Opening, Sub()
                                         Raise("Popup")
                                         Items.Show(View.Items)
                                     End Sub
        End Sub
    End Class

    ''' <summary>The items of a group, drop-down or menu, by name; a change shows them anew.</summary>
    Public Class ItemSet
        Inherits NamedSet(Of Object)
        Private ReadOnly Changed As Action

        Friend Sub New(changed As Action)
            Me.Changed = changed
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Object)
            MyBase.InsertItem(index, item)
            If CType(item, Item).Home Is Nothing Then CType(item, Item).Home = Me
            Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Changed()
        End Sub

        ''' <summary>Adds a context command, with or without a line before it.</summary>
        Public Overloads Sub Add(item As ContextCommand, delimiter As Boolean)
            item.Delimiter = delimiter
            Add(item)
        End Sub

        ''' <summary>The items' views (copies for items of another set, or all when copies), a line before each command with Delimiter.</summary>
        Friend Function Views(Optional copies As Boolean = False) As ToolStripItem()
            Dim list As New List(Of ToolStripItem)
            For Each i As Item In Me
                If TypeOf i Is ContextCommand AndAlso DirectCast(i, ContextCommand).Delimiter Then list.Add(New ToolStripSeparator With {.Available = i.Visible})
                list.Add(If(copies OrElse i.Home IsNot Me, i.Copy(), i.View))
            Next
            Return list.ToArray()
        End Function

        ''' <summary>Puts the items' views into a strip or drop-down.</summary>
        Friend Sub Show(target As ToolStripItemCollection)
            target.Clear()
            target.AddRange(Views())
        End Sub
    End Class

    ''' <summary>Adds the ribbon tabs and context menus that a project file (or the system menu) declares:
    ''' &lt;RibbonTab Name Text&gt;&lt;Group Name Text&gt;&lt;Button Name Text Click="part.Method"/&gt;... and
    ''' &lt;ContextMenu Name Popup&gt;&lt;ContextCommand Name Text Click/&gt;...; an element's other attributes bind its events.</summary>
    Friend Shared Sub Load(x As XElement)
        For Each t As XElement In x.Elements("RibbonTab")
            Dim tab As Tab = If(RibbonTabs.Contains(t.@Name), RibbonTabs(t.@Name), New Tab(t.@Name))
            Bind(tab, t)
            For Each g As XElement In t.Elements("Group")
                Dim grp As New Group(g.@Name, tab)
                Bind(grp, g)
                tab.Groups.Add(grp)
                AddItems(grp.Items, g)
            Next
            If Not RibbonTabs.Contains(tab) Then RibbonTabs.Add(tab)
            tab.Show()
        Next
        For Each c As XElement In x.Elements("ContextMenu")
            Dim menu As New ContextMenu(c.@Name)
            Bind(menu, c)
            AddItems(menu.Items, c)
            ContextMenus.Items.Add(menu)
        Next
        LoadBars(x)
    End Sub

    ''' <summary>Adds an item of each child element (its type named by the element), with its own items.</summary>
    Friend Shared Sub AddItems(items As ItemSet, x As XElement)
        For Each e As XElement In x.Elements()
            Dim i As Item = CType(Activator.CreateInstance(GetType(RibbonMenu).GetNestedType(e.Name.LocalName), e.@Name), Item)
            Bind(i, e)
            i.View.DoubleClickEnabled = i.Handlers.ContainsKey("DoubleClick")
            If e.HasElements Then AddItems(CType(CallByName(i, "Items", CallType.Get), ItemSet), e)
            items.Add(i)
        Next
    End Sub

    ''' <summary>Text, Pressed and Checked set the element; every other attribute but Name binds the event it names to a handler.</summary>
    Private Shared Sub Bind(target As Element, x As XElement)
        For Each a As XAttribute In x.Attributes()
            Select Case a.Name.LocalName
                Case "Name"
                Case "Text", "Pressed", "Checked"
                    CallByName(target, a.Name.LocalName, CallType.Let, a.Value)
                Case Else
                    target.Handlers(a.Name.LocalName) = HostProject.Bind(a.Value)
            End Select
        Next
    End Sub
End Class

''' <summary>The ribbon's tabs by name (the global RibbonTabs), shown as a tab control.</summary>
Partial Public Class RibbonTabSet
    Inherits NamedSet(Of RibbonMenu.Tab)
    Public ReadOnly Property View As New TabControl With {.Dock = DockStyle.Top, .Height = 150}

    Public Sub New()
        AddHandler View.SelectedIndexChanged, Sub() SelectedTab?.Raise("Selected")
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As RibbonMenu.Tab)
        MyBase.InsertItem(index, item)
        View.TabPages.Add(item.View)
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        View.TabPages.Remove(Me(index).View)
        MyBase.RemoveItem(index)
    End Sub

    ''' <summary>The tab shown; Nothing when there is none.</summary>
    Public Property SelectedTab As RibbonMenu.Tab
        Get
            Return CType(View.SelectedTab?.Tag, RibbonMenu.Tab)
        End Get
        Set(value As RibbonMenu.Tab)
            View.SelectedTab = value.View
        End Set
    End Property
End Class

''' <summary>The context menus by name (the global ContextMenus).</summary>
Partial Public Class ContextMenuSet
    Public ReadOnly Property Items As New NamedSet(Of RibbonMenu.ContextMenu)

    Default Public ReadOnly Property Item(name As String) As RibbonMenu.ContextMenu
        Get
            Return Items(name)
        End Get
    End Property
End Class

' Stand-in for the host's pieces around the ribbon that the system menu (044) uses: the quick-access
' and config bars, the application menu, the status bar, the system events (Load, SystemIdle,
' CurrentTableChanged, AfterSelRangeChange) bound by the menu file, the global variables (Vars)
' and the timers' pause switch (MyTimers).
Imports System.Reflection

Partial Public Class RibbonMenu
    ''' <summary>The handlers of the system events: &lt;SystemEvent Name Handler&gt; of the menu files.</summary>
    Private Shared ReadOnly SystemEvents As New List(Of KeyValuePair(Of String, MethodInfo))
    Public Shared ReadOnly Property StatusBar As New StatusBarText
    Private Shared SystemLoaded As Boolean
    ''' <summary>The tabs, context menus and config bar items the open project's file added, taken away when another opens.</summary>
    Private Shared ReadOnly ProjectMenus As New List(Of Element)

    ''' <summary>The ribbon, bars and context menus of a project opening: the system menu (Menu.xml beside
    ''' the host's program), loaded once as the host keeps it, then the project file's own in place of the
    ''' last project's; then the system event Load.</summary>
    Friend Shared Sub Open(project As XElement)
        Dim menu As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml")
        If Not SystemLoaded AndAlso IO.File.Exists(menu) Then Load(XElement.Load(menu))
        SystemLoaded = True
        For Each m As Element In ProjectMenus
            If TypeOf m Is Tab Then
                RibbonTabs.Remove(DirectCast(m, Tab))
            ElseIf TypeOf m Is ContextMenu Then
                ContextMenus.Items.Remove(DirectCast(m, ContextMenu))
            Else
                ConfigBar.Items.Remove(m)
            End If
        Next
        Dim had As List(Of Element) = Menus()
        Load(project)
        ProjectMenus.Clear()
        ProjectMenus.AddRange(Menus().Except(had))
        RaiseSystemEvent("Load", EventArgs.Empty)
    End Sub

    Private Shared Function Menus() As List(Of Element)
        Return RibbonTabs.Cast(Of Element)().Concat(ContextMenus.Items).Concat(ConfigBar.Items.Cast(Of Element)()).ToList()
    End Function

    ''' <summary>Binds the system events and fills the bars a menu (or project) file declares.</summary>
    Private Shared Sub LoadBars(x As XElement)
        For Each e As XElement In x.Elements("SystemEvent")
            SystemEvents.Add(New KeyValuePair(Of String, MethodInfo)(e.@Name, HostProject.Bind(e.@Handler)))
        Next
        For Each b As XElement In x.Elements("QAT")
            AddItems(QAT.Items, b)
        Next
        For Each b As XElement In x.Elements("ConfigBar")
            AddItems(ConfigBar.Items, b)
        Next
        For Each b As XElement In x.Elements("ApplicationMenu")
            AddItems(ApplicationMenu.LeftItems, b)
        Next
        ' A project file's <ConfigBarItem Name Text>: a button of the config bar.
        For Each b As XElement In x.Elements("ConfigBarItem")
            Dim i As New Button(b.@Name)
            Bind(i, b)
            ConfigBar.Items.Add(i)
        Next
    End Sub

    ''' <summary>Calls the handlers of a system event (the main window raises SystemIdle, a grid AfterSelRangeChange ...).</summary>
    Public Shared Sub RaiseSystemEvent(name As String, e As EventArgs)
        For Each h As KeyValuePair(Of String, MethodInfo) In SystemEvents.Where(Function(x) x.Key = name).ToList()
            HostProject.Invoke(h.Value, e)
        Next
    End Sub

    ''' <summary>A bar of items (the quick-access bar QAT, the ConfigBar), shown as a strip.</summary>
    Public Class Bar
        Public ReadOnly Property Items As ItemSet
        Public ReadOnly Property View As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}

        Friend Sub New()
            Items = New ItemSet(Sub() Items.Show(View.Items))
        End Sub
    End Class

    ''' <summary>The application menu: a strip with one drop-down holding its LeftItems.</summary>
    Public Class AppMenu
        Public ReadOnly Property LeftItems As ItemSet
        Public ReadOnly Property View As New MenuStrip

        Friend Sub New()
            Dim menu As New ToolStripMenuItem("文件")
            View.Items.Add(menu)
            LeftItems = New ItemSet(Sub() LeftItems.Show(menu.DropDownItems))
        End Sub
    End Class

    ''' <summary>The status bar: its third message is the selection's statistics.</summary>
    Public Class StatusBarText
        Private ReadOnly Label As New ToolStripStatusLabel
        Public ReadOnly Property View As New StatusStrip

        Friend Sub New()
            View.Items.Add(Label)
        End Sub

        Public Property Message3 As String
            Get
                Return Label.Text
            End Get
            Set(value As String)
                Label.Text = value
            End Set
        End Property
    End Class
End Class

''' <summary>The global variables (Vars.Var(name)); one not set is Nothing.</summary>
Partial Public Class VarSet
    Private ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Property Var(name As String) As Object
        Get
            Dim v As Object = Nothing
            Values.TryGetValue(name, v)
            Return v
        End Get
        Set(value As Object)
            Values(name) = value
        End Set
    End Property
End Class

''' <summary>The project's timers (MyTimers): Pause stops them all.</summary>
Partial Public Class TimerSet
    Public Property Pause As Boolean
End Class

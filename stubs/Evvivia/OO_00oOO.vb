' Stand-in for the host's global module: the globals the parts use bare, as Evvivia.X or through
' an Import alias. HostProject.Open fills them from the project file.
Public Module OO_00oOO
    Public Property DataTables As New DataTableSet
    Public Property Tables As New NamedSet(Of Table)
    Public Property Forms As New NamedSet(Of WinForm.Form)
    Public Property Functions As New FunctionSet
    Friend _MainTable As Table
    ''' <summary>Host setting: the grid marks modified cells (DrawCell.vb).</summary>
    Public Property MarkModifedCell As Boolean = True

    ''' <summary>The table the main window shows; switching it raises MainTableChanging, then MainTableChanged.</summary>
    Public Property MainTable As Table
        Get
            Return _MainTable
        End Get
        Set(value As Table)
            If value Is _MainTable Then Return
            HostProject.RaiseProjectEvent("MainTableChanging", New MaintableChangingEventArgs With {.OldTableName = _MainTable?.Name, .NewTableName = value?.Name})
            Dim was As Table = CurrentTable
            _MainTable = value
            ' The table shown becomes the current one.
            _CurrentTable = Nothing
            If CurrentTable IsNot was Then RaiseCurrentTableChanged()
            HostProject.RaiseProjectEvent("MainTableChanged", EventArgs.Empty)
        End Set
    End Property
    Friend _CurrentTable As Table

    ''' <summary>The table the person works in (the grid last clicked or focused); the main table unless another was set.
    ''' A change to another table raises CurrentTableChanged.</summary>
    Public Property CurrentTable As Table
        Get
            Return If(_CurrentTable, MainTable)
        End Get
        Set(value As Table)
            Dim was As Table = CurrentTable
            _CurrentTable = value
            If CurrentTable IsNot was Then RaiseCurrentTableChanged()
        End Set
    End Property

    ''' <summary>CurrentTableChanged: the system menu's event, then the project's.</summary>
    Friend Sub RaiseCurrentTableChanged()
        RibbonMenu.RaiseSystemEvent("CurrentTableChanged", EventArgs.Empty)
        HostProject.RaiseProjectEvent("CurrentTableChanged", EventArgs.Empty)
    End Sub

    ''' <summary>The project's folder, ending with a separator.</summary>
    Public Property ProjectPath As String = ""
    Public ReadOnly Property Output As New OutputWindow
    Public ReadOnly Property Syscmd As New SyscmdSet
    Public ReadOnly Property FileSys As New FileSysHelper
    Public ReadOnly Property ProjectConfig As New ProjectConfigSet
    Public ReadOnly Property Connections As New ConnectionSet
    Public ReadOnly Property Rand As New RandomHelper
    Public Property User As New UserInfo
    ''' <summary>The main window shows the table's caption above its grid.</summary>
    Public Property TableCaptionVisible As Boolean = True
    Private _ApplicationTitle As String

    ''' <summary>The main window's title (at first the project's name).</summary>
    Public Property ApplicationTitle As String
        Get
            Return _ApplicationTitle
        End Get
        Set(value As String)
            _ApplicationTitle = value
            If HostProject.MainWindow IsNot Nothing Then HostProject.MainWindow.Text = value
        End Set
    End Property

    ''' <summary>This machine's id: 16 hex digits of the MD5 of /etc/machine-id (else of the machine's name).</summary>
    Public ReadOnly Property ComputerId As String
        Get
            Dim f As String = "/etc/machine-id"
            Dim id As String = If(IO.File.Exists(f), IO.File.ReadAllText(f).Trim(), Environment.MachineName)
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                Return BitConverter.ToString(md5.ComputeHash(Text.Encoding.UTF8.GetBytes(id))).Replace("-", "").Substring(0, 16)
            End Using
        End Get
    End Property
    Public ReadOnly Property RibbonTabs As New RibbonTabSet
    Public ReadOnly Property HardDiskId As String = Machine.DiskId()
    Public ReadOnly Property Registry As New RegistryAccess
    Public Function InputValue(ByRef value As Object, title As String, prompt As String) As Boolean
        Return Machine.Ask(value, title, prompt)
    End Function
    Public ReadOnly Property ContextMenus As New ContextMenuSet
    Public ReadOnly Property QAT As New RibbonMenu.Bar
    Public ReadOnly Property ConfigBar As New RibbonMenu.Bar
    Public ReadOnly Property ApplicationMenu As New RibbonMenu.AppMenu
    Public ReadOnly Property Vars As New VarSet
    Public ReadOnly Property MyTimers As New TimerSet

    ''' <summary>Raises a system event of a table (AfterSelRangeChange ...) to the menu's handlers.</summary>
    Public Sub RaiseSystemEvent(table As Table, type As SystemEventTypeEnum)
        RibbonMenu.RaiseSystemEvent(type.ToString(), New TableEventArgs With {.Table = table})
    End Sub

    ''' <summary>The host's help is not in the repo: its window writes its name to the Output window.</summary>
    Public Sub ShowHelpWindow()
        Output.Show("ShowHelpWindow")
    End Sub

    ''' <summary>The host's edition, as the about box shows it after the product's name.</summary>
    Public Function IssueName() As String
        Return " Stand-in"
    End Function

    ''' <summary>The date the project was published: the project file's PublishDate (yyyy-MM-dd).</summary>
    Public Function PublishDate() As Date
        Return Date.ParseExact(HostProject.Xml.@PublishDate, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function
End Module

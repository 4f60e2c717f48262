' Stand-in for the host's global module: the globals the parts use bare, as Evvivia.X or through
' an Import alias. HostProject.Open fills them from the project file.
Public Module OO_00oOO
    Public Property DataTables As New DataTableSet
    Public Property Tables As New NamedSet(Of Table)
    Public Property Forms As New NamedSet(Of WinForm.Form)
    Public Property Functions As New FunctionSet
    Friend _MainTable As Table
    ''' <summary>Host setting: the grid marks modified cells (the stand-in keeps the flag only).</summary>
    Public Property MarkModifedCell As Boolean = True

    ''' <summary>The table the main window shows; switching it raises MainTableChanging, then MainTableChanged.</summary>
    Public Property MainTable As Table
        Get
            Return _MainTable
        End Get
        Set(value As Table)
            If value Is _MainTable Then Return
            HostProject.RaiseProjectEvent("MainTableChanging", New MaintableChangingEventArgs With {.OldTableName = _MainTable?.Name, .NewTableName = value?.Name})
            _MainTable = value
            HostProject.RaiseProjectEvent("MainTableChanged", EventArgs.Empty)
            CurrentTable = value
        End Set
    End Property
    Private _CurrentTable As Table

    ''' <summary>The table the person works in (the grid last entered); the main table unless another was set.
    ''' A change to another table raises CurrentTableChanged.</summary>
    Public Property CurrentTable As Table
        Get
            Return If(_CurrentTable, MainTable)
        End Get
        Set(value As Table)
            If value Is _CurrentTable Then Return
            _CurrentTable = value
            If value IsNot Nothing Then HostProject.RaiseProjectEvent("CurrentTableChanged", EventArgs.Empty)
        End Set
    End Property

    ''' <summary>The project's folder, ending with a separator.</summary>
    Public Property ProjectPath As String = ""
    Public ReadOnly Property Output As New OutputWindow
    Public ReadOnly Property Syscmd As New SyscmdSet
    Public ReadOnly Property FileSys As New FileSysHelper
    Public ReadOnly Property ProjectConfig As New ProjectConfigSet
    Public ReadOnly Property Connections As New ConnectionSet
    Public Property User As New UserInfo
    Public ReadOnly Property ConfigBar As New ConfigBarSet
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
    ''' <summary>The date the project was published: the project file's PublishDate (yyyy-MM-dd).</summary>
    Public Function PublishDate() As Date
        Return Date.ParseExact(HostProject.Xml.@PublishDate, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function
    Public Property RibbonTabs As New RibbonTabSet
    Public Property ContextMenus As New ContextMenuSet
End Module

' Stand-in for the host's project loader: opens apps/<Application>/Project.xml with its SQLite
' database and parts, and calls the UserCode handlers the file binds.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports Mono.Data.Sqlite

Partial Public NotInheritable Class HostProject
    ''' <summary>The project file's root element.</summary>
    Public Shared Property Xml As XElement
    ''' <summary>The application's database (&lt;Project Name&gt;.db beside the project file).</summary>
    Friend Shared Property Connection As SqliteConnection
    ''' <summary>The start program's main window, closed by Syscmd.Project.Exit.</summary>
    Public Shared Property MainWindow As System.Windows.Forms.Form
    Private Shared ReadOnly Parts As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Opens the project in folder: database, tables, forms, the project events, then its startup window (&lt;Project StartupForm&gt;).</summary>
    Public Shared Sub Open(folder As String)
        Close()
        ProjectPath = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Xml = XElement.Load(ProjectPath & "Project.xml")
        Connection = New SqliteConnection("Data Source=" & DataFile())
        Connection.Open()
        DataTables = New DataTableSet
        Tables = New NamedSet(Of Table)
        Forms = New NamedSet(Of WinForm.Form)
        _CurrentTable = Nothing
        ApplicationTitle = Xml.@Name
        TableCaptionVisible = True
        Connections.Load(Xml)
        For Each x As XElement In Xml.Elements("Table")
            Dim e As New BeforeLoadInnerTableEventArgs With {.DataTableName = x.@Name}
            RaiseProjectEvent("BeforeLoadInnerTable", e)
            Dim dt As New DataTable(x, e.Filter, FirstSelect(x))
            DataTables.Add(dt)
            Tables.Add(New Table(dt))
        Next
        AddRelations()
        For Each t As Table In Tables.ToList()
            Raise(t.DataTable.Part, "AfterLoadTableSetting", New TableEventArgs With {.Table = t})
        Next
        For Each x As XElement In Xml.Elements("Form")
            Forms.Add(New WinForm.Form(x))
        Next
        _MainTable = Tables(If(Xml.@MainTable, Tables(0).Name))
        RibbonMenu.Open(Xml)
        RibbonMenu.RaiseSystemEvent("CurrentTableChanged", EventArgs.Empty)
        RaiseProjectEvent("AfterOpenProject", New ProjectEventArgs)
        If IsOpen AndAlso Xml.@StartupForm IsNot Nothing Then Forms(Xml.@StartupForm).Open() ' the project's startup window
        If IsOpen Then StartTimers()
    End Sub

    ''' <summary>Closes the open project: BeforeCloseProject, saves its tables (unless SkipSave), closes its forms and the main window.</summary>
    Public Shared Sub Close()
        If Connection Is Nothing Then Return
        StopTimers()
        Dim e As New BeforeCloseProjectEventArgs
        RaiseProjectEvent("BeforeCloseProject", e)
        For Each dt As DataTable In DataTables
            If Not e.SkipSave Then dt.Save()
        Next
        For Each f As WinForm.Form In Forms
            f.Close()
        Next
        Dim w As System.Windows.Forms.Form = MainWindow
        MainWindow = Nothing
        If w IsNot Nothing Then w.Close()
        Connection.Dispose()
        Connection = Nothing
    End Sub

    ''' <summary>A project is open (a project event may have closed it again).</summary>
    Public Shared ReadOnly Property IsOpen As Boolean
        Get
            Return Connection IsNot Nothing
        End Get
    End Property

    ''' <summary>A command on the database; values become @p0, @p1 ...</summary>
    Public Shared Function Sql(text As String, ParamArray values() As Object) As SqliteCommand
        Dim cmd As New SqliteCommand(text, Connection)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    ''' <summary>The UserCode module of a part, loaded by assembly name (e.g. 015_part).</summary>
    Public Shared Function UserCode(part As String) As Type
        If Not Parts.ContainsKey(part) Then Parts(part) = Assembly.Load(part).GetTypes().First(Function(t) t.Name = "UserCode")
        Return Parts(part)
    End Function

    ''' <summary>The UserCode method a handler name stands for: "part.Method".</summary>
    Public Shared Function Bind(handler As String) As MethodInfo
        Dim i As Integer = handler.LastIndexOf("."c)
        Return UserCode(handler.Substring(0, i)).GetMethod(handler.Substring(i + 1))
    End Function

    ''' <summary>Calls a handler (none: nothing happens); a handler that takes no argument gets none. As the host
    ''' reports an error in a script, an exception of the handler is shown in a message box naming the handler and
    ''' written to the Output window, and the program goes on.</summary>
    Public Shared Function Invoke(m As MethodInfo, ParamArray args() As Object) As Object
        Try
            Return Run(m, args)
        Catch ex As Exception
            Dim text As String = m.DeclaringType.Assembly.GetName().Name & "." & m.Name & ": " & ex.Message
            Output.Show(text)
            MessageBox.Show(text, ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>Calls a handler as Invoke does, but an exception of the handler goes to the caller.</summary>
    Friend Shared Function Run(m As MethodInfo, ParamArray args() As Object) As Object
        If m Is Nothing Then Return Nothing
        Try
            Return m.Invoke(Nothing, If(m.GetParameters().Length = 0, New Object() {}, args))
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    ''' <summary>Raises a table event: the method of that name in the table's part, if it has one.</summary>
    Public Shared Sub Raise(part As String, eventName As String, e As EventArgs)
        If part > "" Then Invoke(UserCode(part).GetMethod(eventName), e)
    End Sub

    ''' <summary>Raises a project event: each &lt;Event Name Handler&gt; of the project of that name.</summary>
    Public Shared Sub RaiseProjectEvent(eventName As String, e As EventArgs)
        For Each x As XElement In Xml.Elements("Event").Where(Function(v) v.@Name = eventName)
            Invoke(Bind(x.@Handler), e)
        Next
    End Sub

    ''' <summary>Binds the &lt;Event Name Handler&gt; children of x to the events of a form or control.
    ''' An event the host's wrapper declares itself (TopicBar.PageSelected) is bound on the wrapper.</summary>
    Friend Shared Sub BindEvents(target As Object, x As XElement, e As EventArgs, Optional host As Object = Nothing)
        For Each v As XElement In x.Elements("Event")
            Dim src As Object = If(host?.GetType().GetEvent(v.@Name) IsNot Nothing, host, target)
            Dim ei As EventInfo = src.GetType().GetEvent(v.@Name)
            Dim fire As New Fire With {.Handler = Bind(v.@Handler), .Args = e}
            ei.AddEventHandler(src, [Delegate].CreateDelegate(ei.EventHandlerType, fire, GetType(Fire).GetMethod("Run")))
        Next
    End Sub

    Private Class Fire
        Public Handler As MethodInfo
        Public Args As EventArgs
        Public Sub Run(sender As Object, e As EventArgs)
            Invoke(Handler, If(TypeOf e Is FormEventArgs, e, Args)) ' args the host raises (TopicPageEventArgs) go as they are
        End Sub
    End Class
End Class

' Test base: each test opens its own copy of an application under apps/ (so the database is made outside the
' repo) through the host stand-in, as the start program does, and closes it afterwards.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia

Public MustInherit Class AppProject
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly Holder As New Form With {.Width = 1000, .Height = 300}

    ''' <summary>Opens a copy of apps/&lt;application&gt;, its subfolders (Attachments ...) included.</summary>
    Protected Sub New(application As String)
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(dir, "apps"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Directory.CreateDirectory(Folder)
        Dim app As String = Path.Combine(dir, "apps", application)
        For Each f As String In Directory.GetFiles(app, "*", SearchOption.AllDirectories).Where(Function(x) Not x.EndsWith(".db") AndAlso Not x.EndsWith(".cfg"))
            Dim copy As String = Path.Combine(Folder, f.Substring(app.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            File.Copy(f, copy)
        Next
        Dialogs.Reset()
        HostProject.Open(Folder)
    End Sub

    ''' <summary>Shows a table's grid on a form, as the main window does.</summary>
    Protected Function Shown(table As String) As DataGridView
        Holder.Controls.Add(Tables(table).Grid)
        Holder.Show()
        Application.DoEvents()
        Return Tables(table).Grid
    End Function

    ''' <summary>Types text into a cell of a table's grid as a person does; False when the edit is refused.</summary>
    Protected Function Type(table As String, row As Integer, col As String, text As String) As Boolean
        Dim g As DataGridView = Shown(table)
        g.CurrentCell = g(col, row)
        If Not g.BeginEdit(True) Then Return False
        g.EditingControl.Text = text
        If g.EndEdit() Then Return True
        g.CancelEdit()
        Return False
    End Function

    ''' <summary>Clicks a point of a control (twice: a double-click; right: with the right button) with the mouse messages the display sends, to the control itself.</summary>
    Protected Shared Sub Click(c As Control, p As Drawing.Point, Optional twice As Boolean = False, Optional right As Boolean = False)
        Dim at As IntPtr = CType(p.Y << 16 Or p.X, IntPtr)
        Dim down As Integer = If(right, &H204, &H201)
        Dim wndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each msg As Integer In If(twice, {&H200, down, down + 1, down + 2, down + 1}, {&H200, down, down + 1}) ' move there, button down, up (double-click, up)
            wndProc.Invoke(c, {Message.Create(c.Handle, msg, CType(If(msg = down OrElse msg = down + 2, If(right, 2, 1), 0), IntPtr), at)})
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks a button of an open form.</summary>
    Protected Shared Sub Press(form As String, button As String)
        CType(Forms(form).Controls(button).BaseControl, Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Presses a key on a control with the key messages the display sends, to the control itself.</summary>
    Protected Shared Sub Key(c As Control, k As Keys)
        Dim wndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each msg As Integer In {&H100, &H101} ' key down, up
            wndProc.Invoke(c, {Message.Create(c.Handle, msg, CType(k, IntPtr), IntPtr.Zero)})
        Next
        Application.DoEvents()
    End Sub

    Protected Shared Sub DoubleClickRowHeader(g As DataGridView, row As Integer)
        Dim r As Drawing.Rectangle = g.GetRowDisplayRectangle(row, False)
        Click(g, New Drawing.Point(g.RowHeadersWidth \ 2, r.Top + r.Height \ 2), True)
    End Sub

    Protected Shared Sub ClickCell(g As DataGridView, col As String, row As Integer)
        Dim r As Drawing.Rectangle = g.GetCellDisplayRectangle(g.Columns(col).Index, row, False)
        Click(g, New Drawing.Point(r.Left + r.Width \ 2, r.Top + r.Height \ 2))
    End Sub

    ''' <summary>The colours of the row of pixels through the middle of a grid cell, as the grid draws it.</summary>
    Protected Shared Function Drawn(g As DataGridView, col As String, row As Integer) As Integer()
        Dim shot As New Drawing.Bitmap(g.Width, g.Height)
        g.DrawToBitmap(shot, New Drawing.Rectangle(Drawing.Point.Empty, g.Size))
        Dim r As Drawing.Rectangle = g.GetCellDisplayRectangle(g.Columns(col).Index, row, False)
        Return Enumerable.Range(r.X, r.Width).Select(Function(x) shot.GetPixel(x, r.Y + r.Height \ 2).ToArgb()).ToArray()
    End Function

    ''' <summary>A table's rows show in a control: its grid, or a plain grid over the same rows.</summary>
    Protected Shared Function ShowsTable(c As Control, table As String) As Boolean
        Return Dialogs.AllControls(c).OfType(Of DataGridView)().Any(Function(g) g.DataSource Is Tables(table).View)
    End Function

    ''' <summary>Lets the application go idle once, as it does after each thing a person does (Application.Idle).</summary>
    Protected Shared Sub Idle()
        Dim run As New ApplicationContext
        Dim quit As EventHandler = Sub() run.ExitThread()
        AddHandler Application.Idle, quit
        Application.Run(run)
        RemoveHandler Application.Idle, quit
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Holder.Dispose()
        Syscmd.Project.Exit()
        Directory.Delete(Folder, True)
    End Sub
End Class

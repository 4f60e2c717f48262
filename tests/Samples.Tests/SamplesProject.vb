' Test base: each test opens its own copy of apps/Samples (so the database is made outside the
' repo) through the host stand-in, as the start program does, and closes it afterwards.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia

Public MustInherit Class SamplesProject
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly Holder As New Form With {.Width = 400, .Height = 150}

    Protected Sub New()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(dir, "apps"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Directory.CreateDirectory(Folder)
        For Each f As String In Directory.GetFiles(Path.Combine(dir, "apps", "Samples")).Where(Function(x) Not x.EndsWith(".db"))
            File.Copy(f, Path.Combine(Folder, Path.GetFileName(f)))
        Next
        HostProject.Open(Folder)
        Dialogs.Reset()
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
        g.BeginEdit(True)
        g.EditingControl.Text = text
        If g.EndEdit() Then Return True
        g.CancelEdit()
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Holder.Dispose()
        Syscmd.Project.Exit()
        Directory.Delete(Folder, True)
    End Sub
End Class

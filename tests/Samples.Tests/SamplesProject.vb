' Test base: each test opens its own copy of apps/Samples (so the database is made outside the
' repo) through the host stand-in, as the start program does, and closes it afterwards.
Imports System.IO
Imports Evvivia

Public MustInherit Class SamplesProject
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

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

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Syscmd.Project.Exit()
        Directory.Delete(Folder, True)
    End Sub
End Class

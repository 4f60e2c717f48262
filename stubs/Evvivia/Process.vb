' Stand-in for the host's Process: starts a file or address (File) with the system's shell.
Partial Public Class Process
    Public Property File As String

    ''' <summary>What starts a file: the system's shell. A test puts another in its place, so that no browser opens.</summary>
    Public Shared Property Shell As Action(Of String) = Sub(f) Diagnostics.Process.Start(f)

    Public Sub Start()
        Shell.Invoke(File)
    End Sub
End Class

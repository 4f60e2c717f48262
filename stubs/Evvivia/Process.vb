' Stand-in for the host's Process: starts a file or address (File) with the system's shell.
Partial Public Class Process
    Public Property File As String

    ''' <summary>What starts a file: the system's shell. A test puts another in its place, so that no browser opens.</summary>
    Public Shared Property Shell As Action(Of String) = Sub(f) Diagnostics.Process.Start(f)

    ''' <summary>Where the shell fails to open it (nothing opens that kind of file here), the failure goes to the Output window.</summary>
    Public Sub Start()
        Try
            Shell.Invoke(File)
        Catch ex As Exception
            Output.Show("Process.Start " & File & ": " & ex.Message)
        End Try
    End Sub
End Class

' Stand-in for the host's system commands (Syscmd): a command does its one plain thing; a
' command the host stand-in has no work for writes its name to the Output window.
Partial Public Class SyscmdSet
    Public ReadOnly Property Project As New SyscmdProject
End Class

Partial Public Class SyscmdProject
    ''' <summary>Closes the project: saves its tables, closes its forms and the main window.</summary>
    Public Sub [Exit]()
        HostProject.Close()
    End Sub
End Class

' Stand-in for the host's file helper (the global FileSys), over System.IO.
Partial Public Class FileSysHelper
    Public Function FileExists(file As String) As Boolean
        Return IO.File.Exists(file)
    End Function
End Class

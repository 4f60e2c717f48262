Imports System.IO

Public NotInheritable Class LogHelper
    ''' <summary>
    ''' 把异常追加到日志文件
    ''' </summary>
    Public Shared Sub Log(ByVal ex As Exception, ByVal s_path As String)
        ' Appends local time, a space, ex.ToString() with its stack trace, then CRLF, creating the
        ' file if missing.
        File.AppendAllText(s_path, Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & ex.ToString() & vbCrLf)
    End Sub
End Class

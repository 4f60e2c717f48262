Imports System.IO

''' <summary>
''' Callers get False instead of an empty file when there are no bytes.
''' </summary>
Public NotInheritable Class FileHelper
    ''' <summary>
    ''' 保存文件，没有内容时返回False
    ''' </summary>
    Public Shared Function SaveFile(ByVal s_path As String, ByVal bytes As Byte()) As Boolean
        If bytes Is Nothing OrElse bytes.Length = 0 Then Return False
        ' WriteAllBytes creates the file or overwrites an existing one; IO errors reach the
        ' caller.
        File.WriteAllBytes(s_path, bytes)
        Return True
    End Function
End Class

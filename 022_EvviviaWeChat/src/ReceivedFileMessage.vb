''' <summary>
''' 接收到的文件消息
''' </summary>
''' <remarks></remarks>
Public Class ReceivedFileMessage
    ''' <summary>
    ''' 媒体ID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MediaId As String
    ''' <summary>
    ''' 文件名
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FileName As String
    ''' <summary>
    ''' 文件大小
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FileSize As Integer

End Class

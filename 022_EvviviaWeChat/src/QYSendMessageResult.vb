''' <summary>
''' 企业号发送消息结果
''' </summary>
''' <remarks></remarks>
Public Class QYSendMessageResult
    Inherits MmsgResult

    ''' <summary>
    ''' 非法的UserID
    ''' </summary>
    Public Property invaliduser As String
    ''' <summary>
    ''' 非法的部门ID
    ''' </summary>
    Public Property invalidparty As String
    ''' <summary>
    ''' 非法的标签ID
    ''' </summary>
    Public Property invalidtag As String

End Class

''' <summary>
''' Abstract entry point for sending messages. SendMessage takes an access token and a message JSON
''' string, plus an optional send mode and video flag, and returns MmsgResult. GetSendMessageApi
''' returns the QY implementation for ApiType.QY and the MP implementation for every other value.
''' </summary>
Friend MustInherit Class WeChatSendMessageApi
    Inherits WeChatApi

    ''' <summary>
    ''' 基础发送消息接口
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_message">消息JSON字符串</param>
    ''' <returns></returns>
    Public MustOverride Function SendMessage(s_access_token As String, s_message As String, Optional e_type As SendMode = SendMode.Normal, Optional b_isvideo As Boolean = False) As MmsgResult

    ''' <summary>
    ''' 获取发送消息的接口
    ''' </summary>
    ''' <param name="e_type"></param>
    ''' <returns></returns>
    Public Shared Function GetSendMessageApi(e_type As ApiType) As WeChatSendMessageApi
        Select Case e_type
            Case ApiType.QY
                Return New QYWeChatSendMessageApi
            Case Else
                Return New MPWeChatSendMessageApi
        End Select
    End Function

End Class

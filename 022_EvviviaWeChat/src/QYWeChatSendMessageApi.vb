''' <summary>
''' Posts the caller's message JSON as given to the enterprise (QY) message-send endpoint, with the
''' access token in the query string and ReadOnlyValues.WebTimeOut as the timeout. The JSON reply is
''' then parsed into MmsgResult. Type reports ApiType.QY.
''' </summary>
Friend Class QYWeChatSendMessageApi
    Inherits WeChatSendMessageApi

    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property

    ''' <summary>
    ''' 基础发送消息接口
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_message">消息JSON字符串</param>
    ''' <returns></returns>
    Public Overrides Function SendMessage(s_access_token As String, s_message As String, Optional e_type As SendMode = SendMode.Normal, Optional b_isvideo As Boolean = False) As MmsgResult
        Dim str_url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/message/send?access_token={0}", s_access_token)
        Dim result As String = RequestUtility.HttpPost(str_url, s_message, ReadOnlyValues.WebTimeOut, "nothing")
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function

End Class

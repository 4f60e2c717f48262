''' <summary>
''' 组合类型消息
''' </summary>
''' <remarks></remarks>
Public Class QYSendMpNews
    Inherits QYSendMessageBase

    ''' <summary>
    ''' Nothing here creates mpnews, so callers must assign it.
    ''' </summary>
    Public Property mpnews As NewsArticles

    Public Overrides ReadOnly Property msgtype As String
        Get
            ' Enum ToString gives the member name, "mpnews".
            Return WeChatMessageType.mpnews.ToString
        End Get
    End Property

End Class

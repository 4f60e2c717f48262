''' <summary>
''' 企业号发送：文本、图片、语音、视频、图文、永久图文（media_id）
''' </summary>
Public Class QYSendText
    Inherits QYSendMessageBase
    ''' <summary>
    ''' Each send class pairs one payload property, created up front so a new instance never has it
    ''' as Nothing, with a msgtype taken from the WeChatMessageType member name.
    ''' </summary>
    Public Property text As New SendText
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.text.ToString
        End Get
    End Property
End Class

Public Class QYSendImage
    Inherits QYSendMessageBase
    ''' <summary>
    ''' Image and voice both carry just a MediaID.
    ''' </summary>
    Public Property image As New MediaID
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.image.ToString
        End Get
    End Property
End Class

Public Class QYSendVoice
    Inherits QYSendMessageBase
    Public Property voice As New MediaID
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.voice.ToString
        End Get
    End Property
End Class

Public Class QYSendVideo
    Inherits QYSendMessageBase
    ''' <summary>
    ''' Video uses SendVideo for its media id and text fields.
    ''' </summary>
    Public Property video As New SendVideo
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.video.ToString
        End Get
    End Property
End Class

Public Class QYSendNews
    Inherits QYSendMessageBase
    ''' <summary>
    ''' News carries its articles inline as a SendArticle.
    ''' </summary>
    Public Property news As New SendArticle
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.news.ToString
        End Get
    End Property
End Class

Public Class QYSendMpNewById
    Inherits QYSendMessageBase
    ''' <summary>
    ''' mpnews refers to stored content through a MediaID rather than carrying articles inline.
    ''' </summary>
    Public Property mpnews As New MediaID
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.mpnews.ToString
        End Get
    End Property
End Class

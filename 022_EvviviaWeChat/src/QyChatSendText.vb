''' <summary>
''' Text chat message: msgtype gives the text type string, and text is a SendText created with the
''' object.
''' </summary>
Public Class QyChatSendText
    Inherits QyChatSendMessageBase

    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.text.ToString
        End Get
    End Property

    ''' <summary>
    ''' 文本消息内容
    ''' </summary>
    ''' <remarks></remarks>
    Public Property text As New SendText

End Class

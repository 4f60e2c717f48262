''' <summary>
''' Abstract base for chat messages that carries a sender and a receiver created at construction.
''' Each subclass must supply its own msgtype string. GetSendMessage maps a type string to a new,
''' unfilled subclass instance.
''' </summary>
Public MustInherit Class QyChatSendMessageBase
    Inherits EntityBase

    '       "sender" : "zhangsan",
    '  "receiver" : {
    '    "type" : "single",
    '    "id" : "lisi"
    '  },
    '  "msgtype" : "text",
    '  "text" : {
    '    "content" : "hello"
    '  }

    Public Property sender As String
    Public Property receiver As New QyKfReceiver
    Public MustOverride ReadOnly Property msgtype As String

    ''' <summary>
    ''' Only the text, image, voice, file and link type strings are matched. Any other string, video
    ''' included, returns Nothing, so callers must check the result before filling it.
    ''' </summary>
    Public Shared Function GetSendMessage(ByVal s_type As String) As QyChatSendMessageBase
        Select Case s_type
            Case WeChatMessageType.text.ToString
                Return New QyChatSendText
            Case WeChatMessageType.image.ToString
                Return New QyChatSendImage
            Case WeChatMessageType.voice.ToString
                Return New QyChatSendVoice
            Case WeChatMessageType.file.ToString
                Return New QyChatSendFile
            Case WeChatMessageType.link.ToString
                Return New QyChatSendLink
            Case Else
                Return Nothing
        End Select
    End Function

End Class

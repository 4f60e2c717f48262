''' <summary>
''' 企业号客服消息
''' </summary>
''' <remarks></remarks>
Public MustInherit Class QyKfSendMessageBase
    Inherits EntityBase

    ''' <summary>
    ''' Both parties are created up front so subclasses and callers can set their fields without
    ''' first checking for Nothing.
    ''' </summary>
    Sub New()
        Me.sender = New QyKfReceiver
        Me.receiver = New QyKfReceiver
    End Sub

    ''' <summary>
    ''' 消息类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride ReadOnly Property msgtype As String

    ''' <summary>
    ''' 发送者
    ''' </summary>
    Public Property sender As QyKfReceiver

    ''' <summary>
    ''' 接受者
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property receiver As QyKfReceiver

    ''' <summary>
    ''' 获取消息实体
    ''' </summary>
    ''' <param name="s_type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSendMessage(ByVal s_type As String) As QyKfSendMessageBase
        Dim msg As QyKfSendMessageBase
        ' Maps the type text, compared with the enum member names, to the matching subclass; only
        ' text, image, voice and file are handled. For example "voice" yields a new QyKfSendVoice
        ' whose voice is an empty MediaID.
        Select Case s_type
            Case WeChatMessageType.text.ToString()
                msg = New QyKfSendText
            Case WeChatMessageType.image.ToString()
                msg = New QyKfSendImage
            Case WeChatMessageType.voice.ToString()
                msg = New QyKfSendVoice
            Case WeChatMessageType.file.ToString()
                msg = New QyKfSendFile
            ' Any other type, including video, an unknown string or Nothing, returns Nothing, so
            ' callers must check the result.
            Case Else
                msg = Nothing
        End Select
        Return msg
    End Function
End Class

''' <summary>
''' Voice chat message: msgtype gives the voice type string, and voice holds a MediaID.
''' </summary>
Public Class QyChatSendVoice
    Inherits QyChatSendMessageBase
    Public Property voice As New MediaID
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.voice.ToString
        End Get
    End Property
End Class

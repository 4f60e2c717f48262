''' <summary>
''' Link chat message: msgtype gives the link type string, and link holds a SendLink.
''' </summary>
Public Class QyChatSendLink
    Inherits QyChatSendMessageBase
    Public Property link As New SendLink
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.link.ToString
        End Get
    End Property
End Class

''' <summary>
''' Image chat message: msgtype gives the image type string, and image holds a MediaID.
''' </summary>
Public Class QyChatSendImage
    Inherits QyChatSendMessageBase
    Public Property image As New MediaID
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.image.ToString
        End Get
    End Property
End Class

''' <summary>
''' File chat message: msgtype gives the file type string, and file holds a MediaID.
''' </summary>
Public Class QyChatSendFile
    Inherits QyChatSendMessageBase
    Public Property file As New MediaID
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.file.ToString
        End Get
    End Property
End Class

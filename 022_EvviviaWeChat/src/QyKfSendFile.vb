''' <summary>
''' QyKf file message; file starts as a new MediaID and msgtype is "file".
''' </summary>
Public Class QyKfSendFile
    Inherits QyKfSendMessageBase

    Sub New()
        Me.file = New Evvivia.WeChat.MediaID
    End Sub

    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.file.ToString()
        End Get
    End Property

    Public Property file As MediaID

End Class

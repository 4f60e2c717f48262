''' <summary>
''' QY file message: the constructor creates an empty MediaID for file, and msgtype is the enum name
''' "file".
''' </summary>
Public Class QYSendFile
    Inherits QYSendMessageBase

    Sub New()
        Me.file = New Evvivia.WeChat.MediaID
    End Sub


    Public Property file As Evvivia.WeChat.MediaID

    Public Overrides ReadOnly Property msgtype As String
        Get
            Return Evvivia.WeChat.WeChatMessageType.file.ToString
        End Get
    End Property

End Class

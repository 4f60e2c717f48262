''' <summary>
''' QyKf image message; image starts as a new MediaID and msgtype is "image".
''' </summary>
Public Class QyKfSendImage
    Inherits QyKfSendMessageBase

    Sub New()
        Me.image = New MediaID
    End Sub

    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.image.ToString()
        End Get
    End Property

    Public Property image As MediaID

End Class

''' <summary>
''' QyKf voice message; voice starts as a new MediaID and msgtype is "voice".
''' </summary>
Public Class QyKfSendVoice
    Inherits QyKfSendMessageBase

    Sub New()
        Me.voice = New MediaID
    End Sub

    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.voice.ToString()
        End Get
    End Property

    Public Property voice As MediaID

End Class

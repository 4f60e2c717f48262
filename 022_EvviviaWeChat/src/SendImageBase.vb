''' <summary>
''' Image message base: image starts as a new MediaID, and msgtype is the enum name "image".
''' </summary>
Public Class SendImageBase
    Inherits SendMessageBase

    Public Property image As MediaID

    Sub New()
        image = New MediaID
    End Sub

    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.image.ToString
        End Get
    End Property

End Class

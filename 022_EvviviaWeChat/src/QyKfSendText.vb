''' <summary>
''' QyKf text message; text starts as a new SendText, and msgtype is the literal "text".
''' </summary>
Public Class QyKfSendText
    Inherits QyKfSendMessageBase

    Sub New()
        Me.text = New Evvivia.WeChat.SendText
    End Sub

    Public Overrides ReadOnly Property msgtype As String
        Get
            Return "text"
        End Get
    End Property

    Public Property text As Evvivia.WeChat.SendText

End Class

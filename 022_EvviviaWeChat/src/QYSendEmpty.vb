''' <summary>
''' QY message with no content fields; msgtype is a fixed literal, not a WeChatMessageType name.
''' </summary>
Public Class QYSendEmpty
    Inherits QYSendMessageBase

    Public Overrides ReadOnly Property msgtype As String
        Get
            Return "[msgtype]"
        End Get
    End Property
End Class

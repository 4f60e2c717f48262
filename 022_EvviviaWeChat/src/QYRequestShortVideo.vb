''' <summary>
''' Shortvideo message parsed exactly like QYRequestVideo; only MsgType differs.
''' </summary>
<Serializable()>
Public Class QYRequestShortVideo
    Inherits QYRequestVideo

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.shortvideo.ToString
        End Get
    End Property
End Class

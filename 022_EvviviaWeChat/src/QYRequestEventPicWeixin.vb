''' <summary>
''' Pic_weixin event sharing the SendPicsInfo parsing inherited from QYRequestEventPicSysphoto.
''' </summary>
<Serializable()> _
Public Class QYRequestEventPicWeixin
    Inherits QYRequestEventPicSysphoto

    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.pic_weixin.ToString
        End Get
    End Property
End Class

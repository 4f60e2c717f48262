''' <summary>
''' 非常特殊，完全同视频消息，不同的地方仅在于消息类型问题
''' </summary>
''' <remarks></remarks>
Public Class MPRequestShortVideo
    Inherits MPRequestVideo

    ''' <summary>
    ''' The factory picks this class when MsgType is shortvideo; XML reading comes from
    ''' MPRequestVideo.SetXml.
    ''' </summary>
    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.shortvideo.ToString()
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "小视频消息，视频ID：" + MediaId
    End Function

End Class

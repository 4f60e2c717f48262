''' <summary>
''' 客服关闭会话事件
''' </summary>
Public Class MPRequestEventKfCloseSession
    Inherits MPRequestEventKfCreateSession

    ''' <summary>
    ''' Overrides only the event name. The KfAccount property and its parsing come unchanged from
    ''' the create-session class.
    ''' </summary>
    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.kf_close_session.ToString
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' KfAccount here is filled by the SetXml inherited from the create-session class.
        Return "客服关闭会话，当前客服：" & KfAccount

    End Function
End Class

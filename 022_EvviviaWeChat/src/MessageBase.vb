Public MustInherit Class MessageBase
    Inherits EntityBase

    ''' <summary>
    ''' 0 消息类型
    ''' </summary>
    ''' <value>The type of the MSG.</value>
    Public MustOverride ReadOnly Property MsgType() As String

    ''' <summary>
    ''' 2 开发者微信号
    ''' </summary>
    ''' <return></return>
    Public Property ToUserName() As String

    ''' <summary>
    ''' 1 发送方帐号（一个OpenID）
    ''' </summary>
    ''' <return></return>
    Public Property FromUserName() As String

    ''' <summary>
    ''' 10位数字，时间戳
    ''' </summary>
    ''' <return></return>
    Public Property CreateTime() As Long
    ''' <summary>
    ''' 当前用户进入应用的agentid或安装应用的agentid。标识是来自哪个应用的消息。
    ''' </summary>
    ''' <return></return>
    Public Property AgentID() As Integer = -1

    Public Function GetCreateTime() As DateTime
        ' Assumes CreateTime holds the 10-digit timestamp described above.
        Return GetDateTime(Me.CreateTime)
    End Function

    Public Sub BuildCreateLongTime()
        ' Overwrites any received value with the current time.
        Me.CreateTime = ConvertHelper.DatetimeToMsgCt(DateTime.Now)
    End Sub

    Public Overrides Function ToString() As String
        ' For example, MsgType "text" gives "【text】消息".
        Return "【" + Me.MsgType + "】消息"
    End Function

End Class

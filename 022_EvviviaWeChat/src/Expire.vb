''' <summary>
''' 有有效期的凭据：expires_in（秒）给出到期时间，剩余有效期少于3分钟即视为过期
''' </summary>
Public Class Expire
    Inherits JsonDataBase

    ''' <summary>
    ''' Backing field, so setting expires_in can also compute ExpireTime.
    ''' </summary>
    Private _expires_in As Integer

    ''' <summary>
    ''' 有效时间（秒）；设置时按当前时间算出ExpireTime（提前3分钟）
    ''' </summary>
    Public Property expires_in As Integer
        Get
            Return _expires_in
        End Get
        Set(value As Integer)
            _expires_in = value
            ' expires_in = 7200 sets ExpireTime to now plus 7020 seconds; a value below 180 puts
            ' it in the past at once.
            ExpireTime = Date.Now.AddSeconds(value - 180)
        End Set
    End Property

    ''' <summary>
    ''' 需重新获取的时间
    ''' </summary>
    Public Property ExpireTime As Date

    Public Overridable ReadOnly Property IsExpire As Boolean
        Get
            ' Compares against the clock on each read, so it turns True without any reset.
            Return ExpireTime < Date.Now
        End Get
    End Property
End Class

''' <summary>
''' access_token
''' </summary>
Public Class AccessToken
    Inherits Expire

    ''' <summary>
    ''' Token类型,0:access_token;1.ticket
    ''' </summary>
    Public Property TokenType As Integer

    ''' <summary>
    ''' 获取到的凭证，最长为512字节
    ''' </summary>
    Public Property access_token As String

    ''' <summary>
    ''' 刷新用code
    ''' </summary>
    Public Property refresh_token As String

    ''' <summary>
    ''' 授权用户openid(公众号类型)
    ''' </summary>
    Public Property openid As String

    ''' <summary>
    ''' 用户授权作用域，使用逗号,分隔(公众号类型)
    ''' </summary>
    Public Property scope As String

    ''' <summary>
    ''' JSSDK临时票据
    ''' </summary>
    Public Property JsTicket As JsapiTicket

    ''' <summary>
    ''' 是否过期
    ''' </summary>
    Public Overrides ReadOnly Property IsExpire As Boolean
        Get
            ' An empty or missing token counts as expired even when the base expiry has not
            ' passed. OrElse checks the base expiry first.
            Return MyBase.IsExpire OrElse String.IsNullOrEmpty(access_token)
        End Get
    End Property

End Class

''' <summary>
''' jsapi_ticket
''' </summary>
Public Class JsapiTicket
    Inherits Expire

    ''' <summary>
    ''' 获取到的凭证
    ''' </summary>
    Public Property ticket As String

    ''' <summary>
    ''' 是否过期
    ''' </summary>
    Public Overrides ReadOnly Property IsExpire As Boolean
        Get
            ' This follows the same rule as AccessToken: a ticket with no text counts as
            ' expired, whatever the base expiry says.
            Return MyBase.IsExpire OrElse String.IsNullOrEmpty(ticket)
        End Get
    End Property

End Class

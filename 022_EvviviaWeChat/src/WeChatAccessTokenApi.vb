''' <summary>
''' 获取接口凭据的接口（企业号与公众号）
''' </summary>
Friend MustInherit Class WeChatAccessTokenApi
    Inherits WeChatApi

    ''' <summary>
    ''' QY gives the enterprise implementation, and any other ApiType value gives the MP one.
    ''' </summary>
    Public Shared Function GetWeChatAccessTokenApi(ByVal type As ApiType, ByVal s_id As String, ByVal s_secret As String) As WeChatAccessTokenApi
        Select Case type
            Case ApiType.QY
                Return New QYWeChatAccessTokenApi(s_id, s_secret)
            Case Else
                Return New MPWeChatAccessTokenApi(s_id, s_secret)
        End Select
    End Function

    ''' <summary>
    ''' In VB an optional default is bound from the type a call is made through, so each override
    ''' repeats the same default.
    ''' </summary>
    Public MustOverride Function GetNewAccessToken(Optional ByVal s_grant_type As String = "client_credential") As AccessToken
    Public MustOverride Function GetNewJsApiTicket(ByVal s_access_token As String) As JsapiTicket
    Public MustOverride Function GetNewOauth2AccessToken(ByVal s_code As String, Optional ByVal s_grant_type As String = "authorization_code") As AccessToken
    Public MustOverride Function GetCallbackIP(ByVal s_access_token As String) As GetCallbackIPResult

    ''' <summary>
    ''' 把RequestToken（json）提交到Token服务（GetServiceAccessToken），取回AccessToken
    ''' </summary>
    Public Function GetAccessTokenByWebService(ByVal s_url As String, ByVal rToken As RequestToken) As AccessToken
        ' Serializes the RequestToken with ToJson(False), posts it as UTF8 text and parses the
        ' reply as an AccessToken; both subclasses share this method.
        Return ConvertHelper.FromJson(Of AccessToken)(RequestUtility.HttpPost(s_url, rToken.ToJson(False)))
    End Function
End Class

''' <summary>
''' 公众号的接口凭据
''' </summary>
Friend Class MPWeChatAccessTokenApi
    Inherits WeChatAccessTokenApi

    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

    Public Sub New(ByVal s_id As String, ByVal s_secret As String)
        ' ID and Secrect, spelled as they stand, feed every URL that this class builds.
        Me.ID = s_id
        Me.Secrect = s_secret
    End Sub

    Public Overrides Function GetNewAccessToken(Optional ByVal s_grant_type As String = "client_credential") As AccessToken
        ' All values are inserted into the query as given, without URL encoding, so they must
        ' already be URL-safe.
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/token?grant_type={0}&appid={1}&secret={2}", s_grant_type, Me.ID, Me.Secrect)
        Return ConvertHelper.FromJson(Of AccessToken)(RequestUtility.HttpGet(url))
    End Function

    Public Overrides Function GetNewJsApiTicket(ByVal s_access_token As String) As JsapiTicket
        ' The token goes in the query and type is fixed to jsapi.
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/ticket/getticket?access_token={0}&type=jsapi", s_access_token)
        Return ConvertHelper.FromJson(Of JsapiTicket)(RequestUtility.HttpGet(url))
    End Function

    Public Overrides Function GetNewOauth2AccessToken(ByVal s_code As String, Optional ByVal s_grant_type As String = "authorization_code") As AccessToken
        ' Exchanging an OAuth code needs the secret, unlike the refresh below.
        Dim url As String = String.Format("https://api.weixin.qq.com/sns/oauth2/access_token?appid={0}&secret={1}&code={2}&grant_type={3}", Me.ID, Me.Secrect, s_code, s_grant_type)
        Return ConvertHelper.FromJson(Of AccessToken)(RequestUtility.HttpGet(url))
    End Function

    Public Function RefreshOauth2AccessToken(ByVal s_refresh_token As String, Optional ByVal s_grant_type As String = "refresh_token") As AccessToken
        ' A refresh needs only the appid and the refresh token, without the secret.
        Dim url As String = String.Format("https://api.weixin.qq.com/sns/oauth2/refresh_token?appid={0}&grant_type={1}&refresh_token={2}", Me.ID, s_grant_type, s_refresh_token)
        Return ConvertHelper.FromJson(Of AccessToken)(RequestUtility.HttpGet(url))
    End Function

    ''' <summary>
    ''' 检验授权凭证（access_token）是否有效
    ''' </summary>
    Public Function CheckOauth2AccessToken(ByVal s_access_token As String, ByVal s_openid As String) As MmsgResult
        Dim url As String = String.Format("https://api.weixin.qq.com/sns/auth?access_token={0}&openid={1}", s_access_token, s_openid)
        ' Only the result fields are read from the reply, to tell a valid token from an invalid
        ' one.
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpGet(url))
    End Function

    Public Overrides Function GetCallbackIP(ByVal s_access_token As String) As GetCallbackIPResult
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/getcallbackip?access_token={0}", s_access_token)
        ' Every call in this class goes through RequestUtility.HttpGet, so the __WeChatApiBase__
        ' redirect applies to all of them.
        Return ConvertHelper.FromJson(Of GetCallbackIPResult)(RequestUtility.HttpGet(url))
    End Function
End Class

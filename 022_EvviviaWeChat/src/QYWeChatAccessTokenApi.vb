''' <summary>
''' Gets enterprise-account (QY) access tokens, JS-API tickets and callback IP lists from
''' qyapi.weixin.qq.com. Each method formats a GET URL, sends it through RequestUtility.HttpGet and
''' deserializes the returned JSON text with ConvertHelper.FromJson into the matching result type.
''' The constructor stores the corp ID and secret that the token request uses. The ticket and IP
''' calls take an access token from the caller, so a token must be fetched first.
''' </summary>
Friend Class QYWeChatAccessTokenApi
  Inherits WeChatAccessTokenApi

  Protected Overrides ReadOnly Property Type As ApiType
    Get
      Return ApiType.QY
    End Get
  End Property
  Public Sub New(ByVal s_id As String, ByVal s_secret As String)
    Me.ID = s_id
    Me.Secrect = s_secret
  End Sub
  Public Overrides Function GetNewAccessToken(Optional ByVal s_grant_type As String = "client_credential") As AccessToken
    Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/gettoken?corpid={0}&corpsecret={1}", Me.ID, Me.Secrect)

    Dim result As String = Evvivia.WeChat.RequestUtility.HttpGet(url, Nothing)
    Return ConvertHelper.FromJson(Of AccessToken)(result)
  End Function
  Public Overrides Function GetNewJsApiTicket(ByVal s_access_token As String) As JsapiTicket
    Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/get_jsapi_ticket?access_token={0}", s_access_token)
    Dim result As String = Evvivia.WeChat.RequestUtility.HttpGet(url, Nothing)
    Return ConvertHelper.FromJson(Of JsapiTicket)(result)
  End Function
  Public Overrides Function GetNewOauth2AccessToken(ByVal s_code As String, Optional ByVal s_grant_type As String = "authorization_code") As AccessToken
    ' Returns the same corp-level token as GetNewAccessToken.
    Return Me.GetNewAccessToken("client_credential")
  End Function
  Public Overrides Function GetCallbackIP(ByVal s_access_token As String) As GetCallbackIPResult
    Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/getcallbackip?access_token={0}", s_access_token)
    Dim result As String = Evvivia.WeChat.RequestUtility.HttpGet(url, Nothing)
    Return ConvertHelper.FromJson(Of GetCallbackIPResult)(result)
  End Function
End Class

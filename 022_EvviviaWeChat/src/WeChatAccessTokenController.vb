' Wraps WeChatAccessTokenApi for platform calls that fetch an access token, a JS-API ticket or an
' OAuth2 token. Each fetch that returns a non-success errcode is repeated once. It handles
' refreshing and checking OAuth2 tokens, treating the QY type as having no refresh or check of its
' own. It also passes requests through to a configured web service. The service entry points take
' a JSON request as a string or as a stream and hand it to AccessTokenContainer.GetAccessToken.
' Calls run both ways: the container calls these methods to fetch from the platform, and
' GetNewJsApiTicket and GetJsApiTicket call back into the container.
Imports System.IO

''' <summary>
''' 获取AccessToken的API
''' </summary>
Public NotInheritable Class WeChatAccessTokenController


    Public Sub New()

    End Sub

#Region "获取AccessToken"

    ''' <summary>
    ''' 直接到微信服务器获取AccessToken
    ''' </summary>
    Public Shared Function GetNewAccessToken(ByVal type As ApiType, ByVal s_id As String, ByVal s_secret As String) As AccessToken
        ' The literal client_credential is passed as the grant type for an application access
        ' token.
        Dim atoken = WeChatAccessTokenApi.GetWeChatAccessTokenApi(type, s_id, s_secret).GetNewAccessToken("client_credential")

        If atoken.errcode <> ReturnCode.请求成功 Then
            '再获取一次，防止网络等原因导致获取失败
            atoken = WeChatAccessTokenApi.GetWeChatAccessTokenApi(type, s_id, s_secret).GetNewAccessToken("client_credential")
        End If
        ' The second attempt is returned whether or not it succeeded, so the caller must still
        ' check errcode.
        Return atoken
    End Function

    ''' <summary>
    ''' 直接到微信服务器获取JsApi Ticket
    ''' </summary>
    Public Shared Function GetNewJsApiTicket(ByVal e_type As ApiType, ByVal s_id As String, ByVal s_secret As String, Optional ByVal s_access_token As String = Nothing) As JsapiTicket
        ' When no access token is supplied, one is obtained through the container, which may use
        ' its cache. Passing False keeps that nested call from asking for a ticket again.
        s_access_token = If(String.IsNullOrEmpty(s_access_token), AccessTokenContainer.AccessToken(e_type, s_id, s_secret, False).access_token, s_access_token)
        Dim jstoken = WeChatAccessTokenApi.GetWeChatAccessTokenApi(e_type, s_id, s_secret).GetNewJsApiTicket(s_access_token)
        If jstoken.errcode <> ReturnCode.请求成功 Then
            '再获取一次，防止网络等原因导致获取失败
            jstoken = WeChatAccessTokenApi.GetWeChatAccessTokenApi(e_type, s_id, s_secret).GetNewJsApiTicket(s_access_token)
        End If
        Return jstoken
    End Function

    ''' <summary>
    ''' 直接到微信服务器获取Oauth2中的AccessToken
    ''' </summary>
    Public Shared Function GetNewOauth2AccessToken(ByVal type As ApiType, ByVal s_id As String, ByVal s_secret As String, ByVal s_code As String) As AccessToken
        ' The one-time code is exchanged with the authorization_code grant type, and a failure is
        ' retried once with the same code.
        Dim atoken = WeChatAccessTokenApi.GetWeChatAccessTokenApi(type, s_id, s_secret).GetNewOauth2AccessToken(s_code, "authorization_code")
        If atoken.errcode <> ReturnCode.请求成功 Then
            '再获取一次，防止网络等原因导致获取失败
            atoken = WeChatAccessTokenApi.GetWeChatAccessTokenApi(type, s_id, s_secret).GetNewOauth2AccessToken(s_code, "authorization_code")
        End If
        Return atoken
    End Function

#End Region

#Region "刷新与验证Oauth2 AccessToken"

    ''' <summary>
    ''' 刷新Oauth2中的AccessToken
    ''' </summary>
    Public Shared Function RefreshOauth2AccessToken(ByVal e_type As ApiType, ByVal s_id As String, ByVal s_secret As String, ByVal s_refresh_token As String) As AccessToken
        '企业号没有刷新AccessToken
        Select Case e_type
            ' For QY there is no OAuth2 refresh, so the refresh token is ignored and a new
            ' application access token is fetched instead.
            Case ApiType.QY
                Return GetNewAccessToken(e_type, s_id, s_secret)
            Case Else
                ' Other types call MPWeChatAccessTokenApi directly with the refresh_token grant
                ' type, without the retry used by the fetch methods.
                Return New MPWeChatAccessTokenApi(s_id, s_secret).RefreshOauth2AccessToken(s_refresh_token, "refresh_token")
        End Select
    End Function


    ''' <summary>
    ''' 检验Oauth2中的AccessToken是否有效
    ''' </summary>
    Public Shared Function CheckOauth2AccessToken(ByVal e_type As ApiType, ByVal s_id As String, ByVal s_secret As String, ByVal s_access_token As String, ByVal s_openid As String) As Boolean
        '企业号没有刷新AccessToken
        Select Case e_type
            Case ApiType.QY
                ' Always reporting a QY token as invalid makes the callers in AccessTokenContainer
                ' take their refresh path, which for QY fetches a new token.
                Return False
            Case Else
                Dim atoken = New MPWeChatAccessTokenApi(s_id, s_secret).CheckOauth2AccessToken(s_access_token, s_openid)
                ' The token counts as valid only when the check call returns the success errcode;
                ' any other code means invalid.
                Return atoken.errcode = ReturnCode.请求成功
        End Select
    End Function

#End Region

    ''' <summary>
    ''' 通过Webservice获取AccessToken
    ''' </summary>
    ''' <param name="s_url">WebService地址</param>
    ''' <param name="e_type">类型</param>
    ''' <param name="s_id">s_id</param>
    ''' <param name="s_secret">s_secret</param>
    ''' <returns>返回AccessToken</returns>
    Friend Shared Function GetAccessTokenByWebService(ByVal s_url As String, ByVal e_type As ApiType, ByVal s_id As String, ByVal s_secret As String, ByVal rToken As RequestToken) As AccessToken
        ' The API instance is chosen by type, id and secret. The RequestToken travels to the
        ' service at s_url, which decides what kind of token to return.
        Return WeChatAccessTokenApi.GetWeChatAccessTokenApi(e_type, s_id, s_secret).GetAccessTokenByWebService(s_url, rToken)
    End Function

#Region "服务端中应用"

    ''' <summary>
    ''' 获取接口凭据(java的Evvivia.AccessToken项目中应用)
    ''' </summary>
    ''' <param name="s_postjson">请求json</param>
    Public Shared Function GetServiceAccessToken(ByVal s_postjson As String) As AccessToken

        ' The container's GetAccessToken turns failures into an error token, so this overload does
        ' not return Nothing.
        Return AccessTokenContainer.GetAccessToken(s_postjson)
    End Function

    ''' <summary>
    ''' 服务端获取access_token(NetService.aspx中应用)
    ''' </summary>
    ''' <param name="o_inputstream">请求的内容</param>
    Public Shared Function GetServiceAccessToken(ByVal o_inputstream As System.IO.Stream) As AccessToken
        ' The request body is read as a string. An empty or missing body returns Nothing before
        ' any parsing, unlike the string overload.
        Dim s_postjson = XmlHelper.LoadStringFromStream(o_inputstream, Nothing)
        If String.IsNullOrEmpty(s_postjson) Then
            Return Nothing
        End If
        Return AccessTokenContainer.GetAccessToken(s_postjson)
    End Function

#End Region

    ''' <summary>
    ''' 获取用于JS的JsApiTicket(只用于across站点库获取问题)
    ''' </summary>
    ''' <param name="e_type">类型</param>
    ''' <param name="s_id">s_id</param>
    ''' <param name="s_secret">s_secret</param>
    Public Shared Function GetJsApiTicket(ByVal e_type As ApiType, ByVal s_id As String, ByVal s_secret As String) As JsapiTicket
        ' Asks the container for a token with its ticket filled in. If the container returned
        ' Nothing, this returns Nothing instead of a ticket.
        Dim atoken = AccessTokenContainer.AccessToken(e_type, s_id, s_secret, True)
        If atoken IsNot Nothing Then
            Return atoken.JsTicket
        End If
        Return Nothing
    End Function

End Class

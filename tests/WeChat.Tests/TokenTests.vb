' Job 1, tokens: the access token, JS-API ticket and OAuth2 token, cached until three minutes
' before expiry; OAuth2 checked and refreshed; the relay and web-service modes; a token service
' answering a token request.
Imports System.IO
Imports System.Text
Imports Evvivia.WeChat
Imports Xunit

Public Class TokenTests
    Inherits WeChatTest

    <Fact>
    Public Sub OneFetchServesLaterCallsUntilThreeMinutesBeforeExpiry()
        Dim info = Account()
        Dim common = Controller(Of WeChatCommonController)(ApiType.MP, ControllerTypeEnum.Common, info)
        Assert.Equal({"127.0.0.1"}, common.GetCallbackIP().ip_list)
        Assert.True(common.GetCallbackIP().Success)
        Assert.Equal(1, Server.TokenRequests)
        Dim ticket = WeChatAccessTokenController.GetJsApiTicket(ApiType.MP, info.DeveloperID, info.DeveloperSecret)
        Assert.Equal(ticket.ticket, WeChatAccessTokenController.GetJsApiTicket(ApiType.MP, info.DeveloperID, info.DeveloperSecret).ticket)
        ' A ticket asked for first is fetched with the one token fetched for it.
        Dim other = Account()
        Assert.NotNull(WeChatAccessTokenController.GetJsApiTicket(ApiType.MP, other.DeveloperID, other.DeveloperSecret).ticket)
        Assert.Equal(2, Server.TokenRequests)

        ' A token that lives less than three minutes is fetched again for each call.
        Server.TokenLife = 170
        Dim qy = Controller(Of WeChatCommonController)(ApiType.QY, ControllerTypeEnum.Common)
        qy.GetCallbackIP()
        qy.GetCallbackIP()
        Assert.Equal(4, Server.TokenRequests)
    End Sub

    <Fact>
    Public Sub OAuth2TokenIsCheckedAndRefreshed()
        Server.Codes("code1") = "openid1"
        Dim users = Controller(Of MPWeChatUserController)(ApiType.MP, ControllerTypeEnum.User)
        Assert.Equal("openid1", CType(users.GetOauth2UserInfo("code1"), MPGetUserResult).nickname)
        ' The code is spent: a later call finds the token by openid, checks it, and refreshes it once it has expired.
        For Each t In Server.Tokens.Keys.Where(Function(k) k.StartsWith("OA")).ToList()
            Server.Tokens(t) = Date.Now.AddSeconds(-1)
        Next
        Dim before = Server.Tokens.Count
        Assert.Equal("openid1", CType(users.GetOauth2UserInfo("code1", "openid1"), MPGetUserResult).openid)
        Assert.Equal(before + 1, Server.Tokens.Count)
    End Sub

    <Fact>
    Public Sub RelayAndWebServiceModesAskTheTokenService()
        Server.StartRelay(52199)
        SharedValues.AccessTokenGetWebUrl = "http://tokens.shop.example/NetService.aspx"
        Try
            For Each mode In {AccessTokenGetModeEnum.UDP服务获取, AccessTokenGetModeEnum.通过WebService获取}
                SharedValues.AccessTokenGetMode = mode
                Dim before = Server.TokenRequests
                Dim info = Account()
                Dim common = Controller(Of WeChatCommonController)(ApiType.MP, ControllerTypeEnum.Common, info)
                Assert.True(common.GetCallbackIP().Success)
                Assert.True(common.GetCallbackIP().Success)
                Assert.Equal(before + 1, Server.TokenRequests)
                ' An OAuth2 user by the code granted, then (the code spent) by the openid.
                Server.Codes("code1") = "openid1"
                Dim users = Controller(Of MPWeChatUserController)(ApiType.MP, ControllerTypeEnum.User, info)
                Assert.Equal("openid1", CType(users.GetOauth2UserInfo("code1"), MPGetUserResult).nickname)
                Assert.Equal("openid1", CType(users.GetOauth2UserInfo("code1", "openid1"), MPGetUserResult).nickname)
                ' Without a token from the service (a wrong secret) the call goes out without one.
                Dim stranger = New WeChatPublicNoInfo With {.DeveloperID = info.DeveloperID, .DeveloperSecret = "wrong"}
                Assert.Equal(40014, CInt(Controller(Of WeChatCommonController)(ApiType.MP, ControllerTypeEnum.Common, stranger).GetCallbackIP().errcode))
            Next
        Finally
            SharedValues.AccessTokenGetMode = AccessTokenGetModeEnum.服务自己获取
        End Try
    End Sub

    <Fact>
    Public Sub TokenServiceAnswersATokenRequest()
        Dim info = Account()
        Dim request = New RequestToken With {.ID = info.DeveloperID, .Secrect = info.DeveloperSecret, .PubNoType = ApiType.MP, .TokenType = TokenTypeEnum.最新接口调用凭据}.ToJson()
        Dim token = WeChatAccessTokenController.GetServiceAccessToken(New MemoryStream(Encoding.UTF8.GetBytes(request)))
        Assert.True(Server.Tokens.ContainsKey(token.access_token))
        Assert.Equal(TokenTypeEnum.最新接口调用凭据, CType(token.TokenType, TokenTypeEnum))
        Dim wrong = New RequestToken With {.ID = info.DeveloperID, .Secrect = "wrong", .PubNoType = ApiType.MP}.ToJson()
        Assert.Equal(40001, CInt(WeChatAccessTokenController.GetServiceAccessToken(wrong).errcode))
    End Sub
End Class

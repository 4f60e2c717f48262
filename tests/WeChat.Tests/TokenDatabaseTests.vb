' Job 1, tokens kept in the application's database (the token mode a caller sets): one row per
' account holds the token and ticket until three minutes before they expire, one per code the OAuth2 token.
Imports Evvivia
Imports Evvivia.WeChat
Imports WeChatServer
Imports Xunit

Public Class TokenDatabaseTests
    Inherits AppProject

    Public Sub New()
        MyBase.New("WeChat")
    End Sub

    <Fact>
    Public Sub TokenAndTicketAreKeptInTheTokenTable()
        Using server As New ApiServer(52081)
            server.Accounts("wxdb") = "secretdb"
            Dim info = New WeChatPublicNoInfo With {.DeveloperID = "wxdb", .DeveloperSecret = "secretdb"}
            SharedValues.AccessTokenGetMode = AccessTokenGetModeEnum.通过Evvivia数据库获取
            SharedValues.AccessTokenGetConnectionName = "WeChat"
            SharedValues.AccessTokenGetTableName = "{WeChatToken}"
            Try
                Dim common = WeChatControllerManager.GetController(Of WeChatCommonController)(ApiType.MP, ControllerTypeEnum.Common, info)
                Assert.True(common.GetCallbackIP().Success)
                Dim ticket = WeChatAccessTokenController.GetJsApiTicket(ApiType.MP, "wxdb", "secretdb").ticket
                Assert.True(common.GetCallbackIP().Success)
                Assert.Equal(1, server.TokenRequests)

                Dim t As DataTable = DataTables("WeChatToken")
                t.Load()
                Dim row As DataRow = t.DataRows.Single()
                Assert.True(server.Tokens.ContainsKey(CStr(row("access_token"))))
                Assert.Equal(ticket, row("ticket"))

                ' An expired row is fetched anew and rewritten in place.
                row("ExpireTime") = Date.Now.AddMinutes(-1)
                t.Save()
                Assert.True(common.GetCallbackIP().Success)
                Assert.Equal(2, server.TokenRequests)
                t.Load()
                Assert.True(CDate(t.DataRows.Single()("ExpireTime")) > Date.Now.AddHours(1))

                ' An OAuth2 user by the code granted, kept in its own row, then (the code spent) by the openid.
                server.Codes("codedb") = "openiddb"
                Dim users = WeChatControllerManager.GetController(Of MPWeChatUserController)(ApiType.MP, ControllerTypeEnum.User, info)
                Assert.Equal("openiddb", CType(users.GetOauth2UserInfo("codedb"), MPGetUserResult).nickname)
                Assert.Equal("openiddb", CType(users.GetOauth2UserInfo("codedb", "openiddb"), MPGetUserResult).nickname)
                ' A row another program keeps, in the last three minutes of its token: the platform still takes that token.
                server.Tokens("OAkept") = Date.Now.AddMinutes(2)
                Dim kept As DataRow = t.AddNew()
                For Each c In {("TokenType", CObj(1)), ("PubNoType", 1), ("ID", "wxdb"), ("Secret", "secretdb"), ("openid", "keptid"), ("access_token", "OAkept"), ("refresh_token", "RTkept"), ("expires_in", 7200), ("ExpireTime", Date.Now.AddMinutes(-1))}
                    kept(c.Item1) = c.Item2
                Next
                t.Save()
                Assert.Equal("keptid", CType(users.GetOauth2UserInfo("codekept", "keptid"), MPGetUserResult).nickname)
                ' A wrong secret gets no token: the call goes out without one.
                info.DeveloperSecret = "wrong"
                Assert.Equal(40014, CInt(WeChatControllerManager.GetController(Of WeChatCommonController)(ApiType.MP, ControllerTypeEnum.Common, info).GetCallbackIP().errcode))
            Finally
                SharedValues.AccessTokenGetMode = AccessTokenGetModeEnum.服务自己获取
            End Try
        End Using
    End Sub
End Class

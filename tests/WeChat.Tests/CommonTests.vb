' Jobs 9 and 10: the public account's common calls (QR codes, short URLs, quota) and statistics
' fetched in the chunks each report allows; account settings to and from JSON.
Imports Evvivia.WeChat
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>
''' Calls the public account's common controller against a server that records followers and answers
''' requests, and checks the results. Date-ranged statistics are spread over several calls, each
''' within the span its report allows, and are refused when a range ends today or runs backwards. It
''' also round-trips an account's settings through JSON, checking which fields survive and what the
''' default key becomes.
''' </summary>
Public Class CommonTests
    Inherits WeChatTest

    <Fact>
    Public Sub QrCodesShortUrlsAndQuota()
        Dim info = Account()
        Dim common = Controller(Of MPWeChatCommonController)(ApiType.MP, ControllerTypeEnum.Common, info)
        Dim created = common.CreateQrcode(QrCodeActionEnum.QR_SCENE, "123", 60)
        Assert.Equal(60, created.expire_seconds)
        ' The QR code's bytes are read back as the JSON of its request, so the scene id "123" is
        ' checked as the number 123.
        Assert.Equal(123, CInt(JObject.Parse(Text.Encoding.UTF8.GetString(common.GetQrcode(created.ticket).FileBytes))("action_info")("scene")("scene_id")))
        Dim named = common.GetQrcode(QrCodeActionEnum.QR_LIMIT_STR_SCENE, "shop-7")
        Assert.Equal("shop-7", CStr(JObject.Parse(Text.Encoding.UTF8.GetString(named.FileBytes))("action_info")("scene")("scene_str")))
        Assert.StartsWith("https://w.url.cn/s/", common.TrunToShorturl("https://example.com/a/very/long/path").short_url)
        Assert.True(common.ClearQuota().Success)
    End Sub

    <Fact>
    Public Sub StatisticsAreFetchedInTheChunksEachReportAllows()
        Dim start = Date.Today.AddDays(-45)
        For i As Integer = 0 To 44
            ' Each of the 45 followers subscribes one hour into a different one of the 45 days, so
            ' every day has exactly one new user.
            Server.Follower("o" & i)("subscribe_time") = CLng((start.AddDays(i).AddHours(1) - New Date(1970, 1, 1, 8, 0, 0)).TotalSeconds)
        Next
        Dim common = Controller(Of MPWeChatCommonController)(ApiType.MP, ControllerTypeEnum.Common)
        ' The user summary allows 7 days a call, the interface summary 30, messages by month one month.
        Dim summary = common.GetUserSummary(start, Date.Today.AddDays(-1))
        Assert.Equal((45, 45), (summary.list.Count, summary.list.Sum(Function(d) d.new_user)))
        Assert.Equal(45, common.GetInterfaceData(start, Date.Today.AddDays(-1)).list.Count)
        ' 15 January to 3 March touches three months, so three monthly entries come back.
        Assert.Equal(3, common.GetUpstreamMsgData(New Date(2024, 1, 15), New Date(2024, 3, 3), UpstreaMsgEnum.Month).list.Count)
        ' Both end days are counted: a start and three days later make four entries.
        Assert.Equal(4, common.GetUserRead(start, start.AddDays(3)).list.Count)
        ' A range that ends today is refused.
        Assert.Equal(ReturnCode.UnknowError, common.GetUserSummary(start, Date.Today).errcode)
        ' So is a range whose end comes before its start.
        Assert.Equal(ReturnCode.UnknowError, common.GetUserShare(start.AddDays(2), start).errcode)
    End Sub

    <Fact>
    Public Sub AccountSettingsGoToAndFromJson()
        Dim info As New WeChatPublicNoEntity With {.PublicNoID = "gh_1", .DeveloperID = "wx1", .DeveloperSecret = "s1", .Token = "Token", .EncodingAESKey = New String("k"c, 43), .IsCertified = True}
        info.PublicNoSecret.Add(New WeChatPublicNoSecret With {.SecretType = SecretType.Chat, .Secret = "chat-secret"})
        info.Tokens("orders") = New WeChatPublicNoCallbackInfo With {.CallbackKey = "orders", .Agentid = 7, .URL = "https://shop/cb", .Token = "T7"}
        ' The settings are serialised and read into a fresh entity, so everything asserted below
        ' came through the JSON.
        Dim back = CType(New WeChatPublicNoEntity().FromJson(info.ToJson()), WeChatPublicNoEntity)
        ' An empty Key reads as the developer id and is kept so.
        Assert.Equal(("wx1", "gh_1", True), (back.Key, back.PublicNoID, back.IsCertified))
        Assert.Equal(("chat-secret", SecretType.Chat), (back.QySecrets.Single().Secret, back.QySecrets.Single().SecretType))
        Assert.Equal(7, back.Tokens("orders").Agentid)
        Assert.True(back.GetWeChatServer(True).CanLog)
        ' A new entity with no settings has no server to give.
        Assert.Null(New WeChatPublicNoEntity().GetWeChatServer())
    End Sub
End Class

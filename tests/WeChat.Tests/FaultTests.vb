' Faults mended in 022, each shown against the published behaviour the server stand-in keeps:
' paged lists lost their last, shorter page; replies in the published shape were misread or
' missed a field the request left out.
Imports Evvivia.WeChat
Imports Newtonsoft.Json.Linq
Imports Xunit

Public Class FaultTests
    Inherits WeChatTest

    <Fact>
    Public Sub PagedListsKeepTheLastShorterPage()
        ' 10000 come per page: 10001 followers, all tagged and blacklisted, make a full page and one of a single entry.
        Server.Tags.Add(New JObject(New JProperty("id", 5), New JProperty("name", "All")))
        Server.Followers.AddRange(Enumerable.Range(1, 10001).Select(Function(i) New JObject(New JProperty("openid", "o" & i), New JProperty("tagid_list", New JArray(5)), New JProperty("blacklisted", True))))
        Dim users = Controller(Of MPWeChatUserController)(ApiType.MP, ControllerTypeEnum.User)
        Assert.Equal(10001, users.GetUserList(Nothing, True).data.openid.Distinct().Count())
        Assert.Equal(10001, CType(users.GetTagUserList(5, Nothing, True), MPGetTagUserListResult).data.openid.Distinct().Count())
        Assert.Equal(10001, users.GetBlacklist(Nothing, True).data.openid.Distinct().Count())
    End Sub

    <Fact>
    Public Sub RepliesAreReadInThePublishedShape()
        ' A mass message's status is text.
        Dim send = Controller(Of MPWeChatSendMessageController)(ApiType.MP, ControllerTypeEnum.Send)
        Dim mass = send.SendMessageToAllOrGroup(New MPSendTextByTag With {.text = New SendText With {.content = "Sale"}}.ToJson())
        Assert.Equal("SEND_SUCCESS", send.GetSendToAllMessageStatus(mass.msg_id).msg_status)
        send.DeleteToAllMessage(mass.msg_id)
        Assert.Equal("DELETED", send.GetSendToAllMessageStatus(mass.msg_id).msg_status)

        ' The agent a member's openid is converted for is sent as agentid; the reply names its app.
        Server.Members.Add(New JObject(New JProperty("userid", "u1")))
        Dim conv = Controller(Of QYWeChatUserController)(ApiType.QY, ControllerTypeEnum.User).UserIDConvertToOpenID("u1", 7)
        Assert.Equal(("ou1", "wx7"), (conv.openid, conv.appid))
    End Sub
End Class

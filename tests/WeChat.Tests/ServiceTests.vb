' Jobs 7 and 8: customer service (accounts, sessions, waiting cases, message records; the
' enterprise's list and send), group chats (create, update, quit, mute, send) and agents.
Imports Evvivia.WeChat
Imports Newtonsoft.Json.Linq
Imports Xunit

Public Class ServiceTests
    Inherits WeChatTest

    <Fact>
    Public Sub CustomerServiceTakesSessionsAndKeepsRecords()
        Dim kf = Controller(Of MPWeChatKfController)(ApiType.MP, ControllerTypeEnum.Kf)
        Assert.True(kf.CreateKfAccount("anna@shop", "Anna").Success)
        ' A second account with the same name fails with 65400, and the first one stays in place.
        Assert.Equal(65400, CInt(kf.CreateKfAccount("anna@shop", "Anna").errcode))
        Assert.True(kf.UpdateKfAccount("anna@shop", "Anna L.").Success)
        Assert.Equal("Anna L.", CType(kf.GetKfList(), MmsgGetKfListResult).kf_list.Single().kf_nick)

        Server.Follower("o1")
        ' Followers marked waiting make up the waiting list. Once anna takes o2, only o3 is left
        ' waiting, and anna's accepted_case becomes 1.
        Server.Follower("o2")("waiting") = True
        Server.Follower("o3")("waiting") = True
        Assert.True(kf.CreateKfSession("anna@shop", "o2").Success)
        Assert.Equal("anna@shop", kf.GetKfSession("o2").kf_account)
        Assert.Equal("o3", kf.GetKfWaitCaseList().waitcaselist.Single().openid)
        Assert.Equal(1, kf.GetOnlineKfList().kf_online_list.Single().accepted_case)

        ' This MPSendText is built directly rather than through SendMessageHelper, and AddContent
        ' fills in its text.
        Dim text As New MPSendText With {.touser = "o2"}
        text.AddContent("Your parcel left today")
        Assert.True(kf.SendMessageWithKf(text.ToJson(), "anna@shop").Success)
        ' Records are queried over the last day; the single record ties together the openid, the
        ' worker and the text that was sent.
        Dim record = kf.GetKfMsgRecords(Date.Now.AddDays(-1), Date.Now).recordlist.Single()
        Assert.Equal(("o2", "anna@shop", "Your parcel left today"), (record.openid, record.worker, record.text))
        Assert.True(kf.CloseKfSession("anna@shop", "o2").Success)
        ' After the session closes, anna's session list is empty, and only then is her account
        ' deleted.
        Assert.Empty(kf.GetKfSessionList("anna@shop").sessionlist)
        Assert.True(kf.DeleteKfAccount("anna@shop").Success)

        ' Enterprise service staff send as "kf" to a member.
        Dim qy = Controller(Of QYWeChatKfController)(ApiType.QY, ControllerTypeEnum.Kf)
        ' The enterprise service account and member are put straight onto the server, and
        ' GetKfList reports the account under internal.user.
        Server.KfAccounts.Add(New JObject(New JProperty("kf_account", "wang")))
        Server.Members.Add(New JObject(New JProperty("userid", "li"), New JProperty("department", New JArray(1))))
        Assert.Equal({"wang"}, CType(qy.GetKfList(), MmsgQYGetKfListResult).internal.user)
        Dim msg = CType(QyKfSendMessageBase.GetSendMessage("text"), QyKfSendText)
        msg.sender = New QyKfReceiver With {.type = "kf", .id = "wang"}
        msg.receiver = New QyKfReceiver With {.type = "userid", .id = "li"}
        msg.text.content = "Ticket 7 closed"
        Assert.True(qy.SendMessageWithKf(msg.ToJson()).Success)
        ' "li" is a member, not a service account, so sending as li is refused with 95000.
        msg.sender.id = "li"
        Assert.Equal(95000, CInt(qy.SendMessageWithKf(msg.ToJson()).errcode))
    End Sub

    <Fact>
    Public Sub GroupChatsAndAgents()
        Dim chats = Controller(Of QYWeChatQyChatController)(ApiType.QY, ControllerTypeEnum.QyChat)
        Dim chat As New QyChatInfo With {.chatid = "c1", .name = "Team", .owner = "a"}
        chat.userlist.AddRange({"a", "b", "c"})
        ' Chat c1 is owned by a and starts with members a, b and c.
        Assert.True(chats.CreateChat(chat.ToJson()).Success)
        ' Creating the same chatid again fails with 86215.
        Assert.Equal(86215, CInt(chats.CreateChat(chat.ToJson()).errcode))
        Dim update As New QyChatUpdateInfo With {.chatid = "c1", .op_user = "a", .name = "Team A"}
        update.add_user_list.Add("d")
        Assert.True(chats.UpdateChat(update.ToJson(True)).Success)
        Assert.True(chats.QuitChat("c1", "b").Success)
        ' Member b may quit, but the owner a cannot (86221). That leaves a and c, with d added by
        ' the update, in the order a|c|d.
        Assert.Equal(86221, CInt(chats.QuitChat("c1", "a").errcode))
        Dim info = chats.GetChatList("c1").chat_info
        Assert.Equal(("Team A", "a|c|d"), (info.name, String.Join("|", info.userlist)))

        Dim send = CType(QyChatSendMessageBase.GetSendMessage("text"), QyChatSendText)
        send.sender = "c"
        send.receiver = New QyKfReceiver With {.type = "group", .id = "c1"}
        send.text.content = "Standup at 10"
        Assert.True(chats.SendChatMessage(send.ToJson()).Success)
        send.sender = "b"
        ' Sender b has already quit c1, so its message is refused.
        Assert.False(chats.SendChatMessage(send.ToJson()).Success)
        Server.Members.Add(New JObject(New JProperty("userid", "c")))
        ' Only c is a known member, so "x" comes back in invaliduser and c alone gets mute set to
        ' 1.
        Assert.Equal({"x"}, chats.SetChatMute(Nothing, New List(Of String) From {"c", "x"}).invaliduser)
        Assert.Equal(1, CInt(Server.Members.Single()("mute")))

        Server.Agents.Add(New JObject(New JProperty("agentid", 7), New JProperty("name", "Orders")))
        Dim agents = Controller(Of WeChatAgentController)(ApiType.QY, ControllerTypeEnum.Agent)
        Assert.Equal("Orders", agents.GetAgentList().agentlist.Single().name)
        ' The agent is renamed through SetAgentInfo; agent 8 was never added, so reading it gives
        ' 40056.
        Assert.True(agents.SetAgentInfo(New WeChatQYAgentUpInfo With {.agentid = "7", .name = "Sales orders"}.ToJson(True)).Success)
        Assert.Equal("Sales orders", agents.GetAgentInfo("7").name)
        Assert.Equal(40056, CInt(agents.GetAgentInfo("8").errcode))
    End Sub
End Class

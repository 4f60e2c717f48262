' The WeChat library's example (022): starts the loopback WeChat server stand-in and runs the
' library's jobs against it, printing what each gives.
Imports System.IO
Imports Evvivia.WeChat
Imports WeChatServer

Module Example
    ''' <summary>
    ''' Every controller in Main is obtained through this helper, so all of them pass the same final
    ''' argument 7 to GetController; only the generic type, API type, controller kind and account
    ''' vary.
    ''' </summary>
    Function Ctl(Of T As WeChatController)(type As ApiType, kind As ControllerTypeEnum, info As WeChatPublicNoInfo) As T
        Return WeChatControllerManager.GetController(Of T)(type, kind, info, 7)
    End Function

    Sub Main()
        ' The Using block disposes the server after the last call below, so every job in Main runs
        ' while it listens on port 52081.
        Using server As New ApiServer(52081)
            ' Each account registered here pairs an ID with the secret that the matching
            ' WeChatPublicNoInfo below carries, so the MP calls use wxshop and the QY calls use
            ' wwcorp.
            server.Accounts("wxshop") = "shop-secret"
            server.Accounts("wwcorp") = "corp-secret"
            Dim mp As New WeChatPublicNoInfo With {.DeveloperID = "wxshop", .DeveloperSecret = "shop-secret", .IsCertified = True}
            Dim qy As New WeChatPublicNoInfo With {.DeveloperID = "wwcorp", .DeveloperSecret = "corp-secret"}

            Dim common = Ctl(Of MPWeChatCommonController)(ApiType.MP, ControllerTypeEnum.Common, mp)
            ' VB evaluates the concatenation left to right, so TokenRequests is read only after
            ' GetCallbackIP and GetJsApiTicket have run, and the count includes the requests those
            ' two made.
            Console.WriteLine("Tokens: callback IPs " & String.Join(",", common.GetCallbackIP().ip_list) & ", JS ticket " & WeChatAccessTokenController.GetJsApiTicket(ApiType.MP, "wxshop", "shop-secret").ticket & ", token requests " & server.TokenRequests)

            Dim incoming = RequestEntityFactory.GetRequestEntityByXml(1, "<xml><ToUserName>gh_shop</ToUserName><FromUserName>o1</FromUserName><CreateTime>1700000000</CreateTime><MsgType>text</MsgType><Content>order=A12@express</Content><MsgId>1</MsgId></xml>", Nothing)
            ' The cast throws InvalidCastException if the factory returns an entity that is not a
            ' text context, so the XML's MsgType must stay text.
            Dim split = CType(incoming, IRequestTextContext).GetTextContentSplitter()
            Dim reply = ResponseMessageHelper.GetResponseMessage("text", "Order " & split.Text & " goes by " & split.GetSuffixString())
            ' Swapping the addresses sends the reply back to the sender: ToUserName becomes o1 and
            ' FromUserName becomes gh_shop.
            reply.ToUserName = incoming.FromUserName
            reply.FromUserName = incoming.ToUserName
            reply.BuildCreateLongTime()
            Console.WriteLine("Callback: " & incoming.GetType().Name & " [" & split.Prefix & "] -> " & reply.ToXml())

            server.Follower("o1")
            Dim send = Ctl(Of MPWeChatSendMessageController)(ApiType.MP, ControllerTypeEnum.Send, mp)
            ' The reply's XML is converted to MP-style JSON before it is pushed, so the message
            ' sent is the one printed under Callback.
            Console.WriteLine("Send: the reply pushed as a customer-service message, success " & send.SendMessage(MessageHelper.XmlToJson(reply.ToXml(), ApiType.MP)).Success)

            Dim menus = Ctl(Of MPWeChatMenuController)(ApiType.MP, ControllerTypeEnum.Menu, mp)
            Dim menu As New MmsgMenuGroup
            menu.AddButton("click", "ORDERS", "My orders")
            menus.CreateMenus(menu.ToJson(), 0)
            Console.WriteLine("Menu: " & menus.GetMenus())

            Dim users = Ctl(Of MPWeChatUserController)(ApiType.MP, ControllerTypeEnum.User, mp)
            ' The tag id returned here is the one that the tagging call and GetTagUserList below
            ' refer to.
            Dim vip = users.CreateTag("VIP").tag.id
            users.AddTagUsers(vip, New List(Of String) From {"o1"})
            users.UpdateUserRemark("o1", "regular")
            ' GetUserInfo and GetTagUserList are cast to their MP result types to read remark and
            ' count; CType throws if either call returns another type.
            Console.WriteLine("Users: " & users.GetUserList().count & " follower(s), remark " & CType(users.GetUserInfo("o1"), MPGetUserResult).remark & ", tag VIP holds " & CType(users.GetTagUserList(vip), MPGetTagUserListResult).count)

            Dim file = Path.Combine(Path.GetTempPath(), "wechat-example.txt")
            ' WriteAllText overwrites the file on each run, so the upload always carries these ten
            ' bytes.
            IO.File.WriteAllText(file, "price list")
            Dim media = Ctl(Of MPWeChatMediaController)(ApiType.MP, ControllerTypeEnum.Media, mp)
            ' The media_id from the upload feeds straight into the download, so the bytes printed
            ' next are whatever the server sends back for that upload.
            Dim down = media.DownLoadTemp(media.UpLoadTemp(UploadMediaTypeEnum.file, file).media_id)
            Console.WriteLine("Media: " & down.Filename & " = " & Text.Encoding.UTF8.GetString(down.FileBytes))

            Dim kf = Ctl(Of MPWeChatKfController)(ApiType.MP, ControllerTypeEnum.Kf, mp)
            kf.CreateKfAccount("anna@shop", "Anna")
            ' The session names the account created just above, tying o1 to anna@shop, which
            ' GetKfSession("o1") then reads.
            kf.CreateKfSession("anna@shop", "o1")
            Console.WriteLine("Customer service: o1 talks with " & kf.GetKfSession("o1").kf_account)

            Dim dept = Ctl(Of QYWeChatUserController)(ApiType.QY, ControllerTypeEnum.User, qy)
            ' The users created in the loop below join department 1, which is created here under
            ' parent 0.
            dept.CreateDepartment("Company", 0, i_id:=1)
            For Each u In {"li", "wang", "zhao"}
                dept.CreateUser(New QYWeChatUser With {.userid = u, .name = u, .department = New List(Of Integer) From {1}}.ToJson(True))
            Next
            Dim chats = Ctl(Of QYWeChatQyChatController)(ApiType.QY, ControllerTypeEnum.QyChat, qy)
            Dim chat As New QyChatInfo With {.chatid = "team", .name = "Team", .owner = "li"}
            chat.userlist.AddRange({"li", "wang", "zhao"})
            chats.CreateChat(chat.ToJson())
            server.Agents.Add(New Newtonsoft.Json.Linq.JObject(New Newtonsoft.Json.Linq.JProperty("agentid", 7), New Newtonsoft.Json.Linq.JProperty("name", "Orders")))
            Dim agents = Ctl(Of WeChatAgentController)(ApiType.QY, ControllerTypeEnum.Agent, qy)
            ' Single throws unless the agent list holds exactly one entry, which here is the one
            ' added to the server just above.
            Console.WriteLine("Group chat: " & String.Join(",", chats.GetChatList("team").chat_info.userlist) & "; agents: " & agents.GetAgentList().agentlist.Single().name)

            ' The range runs from ten days back to yesterday, so today is left out and ten
            ' calendar days are covered.
            Console.WriteLine("Common: QR ticket " & common.CreateQrcode(QrCodeActionEnum.QR_SCENE, "12", 60).ticket & ", user summary of the last 10 days in " & common.GetUserSummary(Date.Today.AddDays(-10), Date.Today.AddDays(-1)).list.Count & " daily rows")
            Console.WriteLine("Settings: " & mp.ToJson(True))
        End Using
    End Sub
End Module

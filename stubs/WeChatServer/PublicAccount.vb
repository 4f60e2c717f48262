' Stand-in for the WeChat public-account API (api.weixin.qq.com): the endpoints 022 calls,
' answered from the server's state.
Imports Newtonsoft.Json.Linq

Partial Public Class ApiServer
    ''' <summary>The longest date range each statistics report accepts (days).</summary>
    Private Shared ReadOnly Ranges As New Dictionary(Of String, Integer) From {
        {"getusersummary", 7}, {"getusercumulate", 7}, {"getarticlesummary", 1}, {"getarticletotal", 1}, {"getuserread", 3},
        {"getuserreadhour", 1}, {"getusershare", 7}, {"getusersharehour", 1}, {"getupstreammsg", 7}, {"getupstreammsghour", 1},
        {"getupstreammsgweek", 30}, {"getupstreammsgmonth", 30}, {"getupstreammsgdist", 15}, {"getupstreammsgdistweek", 30},
        {"getupstreammsgdistmonth", 30}, {"getinterfacesummary", 30}, {"getinterfacesummaryhour", 1}}

    Private Function PublicAccount(api As String, q As Specialized.NameValueCollection, body As JObject, upload As Tuple(Of String, Byte())) As Object
        If api.StartsWith("datacube/") Then
            Dim name = api.Substring(9)
            Dim b = Date.Parse(CStr(body("begin_date"))), e = Date.Parse(CStr(body("end_date")))
            If e < b OrElse (e - b).TotalDays + 1 > Ranges(name) Then Return Fail(61501, "date range error")
            ' One row per day: the followers who subscribed that day.
            Dim list As New JArray
            ' Every report name gives rows of the same shape here, only new_user and
            ' cumulate_user, unlike the real statistics reports, each of which has its own fields.
            For i As Integer = 0 To CInt((e - b).TotalDays)
                Dim day = b.AddDays(i)
                Dim n = Followers.Where(Function(f) New Date(1970, 1, 1).AddSeconds(CLng(f("subscribe_time"))).AddHours(8).Date = day).Count()
                ' cumulate_user is the current follower count on every row, not the running total
                ' up to that day as in the real getusercumulate report.
                list.Add(New JObject(New JProperty("ref_date", day.ToString("yyyy-MM-dd")), New JProperty("new_user", n), New JProperty("cumulate_user", Followers.Count)))
            Next
            Return Ok(New JObject(New JProperty("list", list)))
        End If
        Select Case api
            ' Menus
            Case "cgi-bin/menu/create"
                Menus("mp") = body
                Return Ok()
            Case "cgi-bin/menu/addconditional"
                Dim id = NewId("")
                body("menuid") = id
                Menus("cond" & id) = body
                Return Ok(New JObject(New JProperty("menuid", id)))
            Case "cgi-bin/menu/get"
                If Not Menus.ContainsKey("mp") Then Return Fail(46003, "menu no exist")
                Dim conds = New JArray(Menus.Where(Function(kv) kv.Key.StartsWith("cond")).Select(Function(kv) kv.Value))
                Return New JObject(New JProperty("menu", Menus("mp")), New JProperty("conditionalmenu", conds))
            Case "cgi-bin/menu/delete"
                Menus.Clear()
                Return Ok()
            Case "cgi-bin/menu/delconditional"
                Return If(Menus.Remove("cond" & CStr(body("menuid"))), Ok(), Fail(65301, "no such menuid"))
            Case "cgi-bin/menu/trymatch"
                Dim tags = Follower(CStr(body("user_id")))("tagid_list").Select(Function(t) CStr(t)).ToList()
                ' Only the tag_id of each conditional menu's matchrule is tried, and the first hit
                ' wins, while the real trymatch also weighs sex, region, language and client
                ' platform.
                Dim hit = Menus.Where(Function(kv) kv.Key.StartsWith("cond") AndAlso tags.Contains(CStr(kv.Value("matchrule")("tag_id")))).Select(Function(kv) kv.Value).FirstOrDefault()
                Return New JObject(New JProperty("button", If(hit, Menus("mp"))("button")))

            ' Followers, remarks, tags, blacklist
            Case "cgi-bin/user/get"
                Return Page(Followers.Select(Function(f) CStr(f("openid"))), q("next_openid"), 10000)
            Case "cgi-bin/user/info"
                Dim f = Followers.FirstOrDefault(Function(x) CStr(x("openid")) = q("openid"))
                Return If(f Is Nothing, Fail(40003, "invalid openid"), Ok(f))
            Case "cgi-bin/user/info/updateremark"
                Follower(CStr(body("openid")))("remark") = body("remark")
                Return Ok()
            Case "cgi-bin/tags/create"
                Dim t = New JObject(New JProperty("id", NextId + 1), New JProperty("name", body("tag")("name")), New JProperty("count", 0))
                NextId += 1
                Tags.Add(t)
                Return Ok(New JObject(New JProperty("tag", t)))
            Case "cgi-bin/tags/get"
                For Each t In Tags
                    t("count") = Followers.Where(Function(f) f("tagid_list").Values(Of Integer).Contains(CInt(t("id")))).Count()
                Next
                Return Ok(New JObject(New JProperty("tags", New JArray(Tags))))
            Case "cgi-bin/tags/update"
                Tags.First(Function(t) CInt(t("id")) = CInt(body("tag")("id")))("name") = body("tag")("name")
                Return Ok()
            Case "cgi-bin/tags/delete"
                Tags.RemoveAll(Function(t) CInt(t("id")) = CInt(body("tag")("id")))
                Return Ok()
            Case "cgi-bin/tags/members/batchtagging", "cgi-bin/tags/members/batchuntagging"
                If body("openid_list").Count() > 50 Then Return Fail(40032, "invalid openid_list size")
                For Each o In body("openid_list")
                    Dim l = DirectCast(Follower(CStr(o))("tagid_list"), JArray)
                    Dim tag = CInt(body("tagid"))
                    Dim has = l.Values(Of Integer).Contains(tag)
                    If api.EndsWith("batchtagging") AndAlso Not has Then l.Add(tag)
                    If api.EndsWith("batchuntagging") AndAlso has Then Drop(l, CStr(tag))
                Next
                Return Ok()
            Case "cgi-bin/user/tag/get"
                Dim tag = CInt(body("tagid"))
                Dim o = Page(Followers.Where(Function(f) f("tagid_list").Values(Of Integer).Contains(tag)).Select(Function(f) CStr(f("openid"))), CStr(body("next_openid")), 10000)
                o.Remove("total")
                Return o
            Case "cgi-bin/tags/getidlist"
                Return Ok(New JObject(New JProperty("tagid_list", Follower(CStr(body("openid")))("tagid_list"))))
            Case "cgi-bin/tags/members/batchblacklist", "cgi-bin/tags/members/batchunblacklist"
                If body("openid_list").Count() > 20 Then Return Fail(40032, "invalid openid_list size")
                For Each o In body("openid_list")
                    Follower(CStr(o))("blacklisted") = api.EndsWith("batchblacklist")
                Next
                Return Ok()
            Case "cgi-bin/tags/members/getblacklist"
                Return Page(Followers.Where(Function(f) CBool(If(f("blacklisted"), False))).Select(Function(f) CStr(f("openid"))), CStr(body("begin_openid")), 10000)

            ' Messages
            Case "cgi-bin/message/custom/send", "cgi-bin/message/template/send", "cgi-bin/message/mass/send", "cgi-bin/message/mass/sendall", "cgi-bin/message/mass/preview"
                ' Only the follower's existence is checked, whereas the real customer-service send
                ' also needs the user to have interacted within the last 48 hours.
                If api.EndsWith("custom/send") AndAlso Not Followers.Any(Function(f) CStr(f("openid")) = CStr(body("touser"))) Then Return Fail(40003, "invalid openid")
                ' No template_id is checked for template sends, while the real API rejects an
                ' unknown template_id.
                For Each m In {"image", "voice", "mpnews", "mpvideo"}
                    If body(m) IsNot Nothing AndAlso Not Media.ContainsKey(CStr(body(m)("media_id"))) Then Return Fail(40007, "invalid media_id")
                Next
                Dim id = CLng(NextId + 1)
                NextId += 1
                body("msg_id") = id
                body("api") = api
                ' Each message is marked SEND_SUCCESS at once, while a real mass send runs
                ' asynchronously and can report SENDING or a failure first.
                body("msg_status") = "SEND_SUCCESS"
                Sent.Add(body)
                Return Ok(New JObject(New JProperty("msg_id", id)))
            Case "cgi-bin/message/mass/get"
                Dim m = Sent.FirstOrDefault(Function(x) CLng(x("msg_id")) = CLng(body("msg_id")))
                Return If(m Is Nothing, Fail(40003, "invalid msg_id"), Ok(New JObject(New JProperty("msg_id", m("msg_id")), New JProperty("msg_status", m("msg_status")))))
            Case "cgi-bin/message/mass/delete"
                Dim m = Sent.FirstOrDefault(Function(x) CLng(x("msg_id")) = CLng(body("msg_id")))
                If m Is Nothing Then Return Fail(40003, "invalid msg_id")
                m("msg_status") = "DELETED"
                Return Ok()
            Case "cgi-bin/media/uploadvideo"
                If Not Media.ContainsKey(CStr(body("media_id"))) Then Return Fail(40007, "invalid media_id")
                Dim id = NewId("MPVIDEO")
                Media(id) = Media(CStr(body("media_id")))
                Return Ok(New JObject(New JProperty("type", "video"), New JProperty("media_id", id)))

            ' Template messages: the industry and the templates taken from the library
            Case "cgi-bin/template/api_set_industry"
                Industry = body
                Return Ok()
            Case "cgi-bin/template/get_industry"
                If Industry Is Nothing Then Return Fail(40102, "industry not set")
                ' The stored industry ids are returned as first_class with no second_class,
                ' whereas the real get_industry returns the class names.
                Return New JObject(New JProperty("primary_industry", New JObject(New JProperty("first_class", Industry("industry_id1")))), New JProperty("secondary_industry", New JObject(New JProperty("first_class", Industry("industry_id2")))))
            Case "cgi-bin/template/api_add_template"
                If Industry Is Nothing Then Return Fail(40102, "industry not set")
                Dim id = NewId("TPL")
                Templates.Add(New JObject(New JProperty("template_id", id), New JProperty("title", body("template_id_short"))))
                Return Ok(New JObject(New JProperty("errcode", 0), New JProperty("template_id", id)))
            Case "cgi-bin/template/get_all_private_template"
                Return New JObject(New JProperty("template_list", New JArray(Templates)))
            Case "cgi-bin/template/del_private_template"
                Return If(Templates.RemoveAll(Function(t) CStr(t("template_id")) = CStr(body("template_id"))) > 0, Ok(), Fail(40037, "invalid template_id"))

            ' Media and material
            Case "cgi-bin/media/upload", "cgi-bin/media/uploadimg", "cgi-bin/material/add_material"
                ' Temporary media from media/upload never expire here, unlike the real service,
                ' which keeps them for three days.
                Dim id = Store(upload, q("type"), If(body Is Nothing, Nothing, New JObject(New JProperty("type", q("type")), New JProperty("title", body("title")), New JProperty("description", body("introduction")))))
                If id Is Nothing Then Return Fail(41005, "media data missing")
                If api.StartsWith("cgi-bin/material") Then Media(id).Item3("permanent") = True
                Return Ok(New JObject(New JProperty("type", q("type")), New JProperty("media_id", id), New JProperty("url", FileUrl(id))))
            Case "cgi-bin/media/get"
                If Not Media.ContainsKey(q("media_id")) Then Return Fail(40007, "invalid media_id")
                ' A video is fetched from the address given.
                If CStr(Media(q("media_id")).Item3("type")) = "video" Then Return Ok(New JObject(New JProperty("video_url", FileUrl(q("media_id")))))
                Return Media(q("media_id"))
            Case "cgi-bin/material/add_news"
                Dim id = NewId("NEWS")
                Media(id) = Tuple.Create("news", New Byte() {}, New JObject(New JProperty("type", "news"), New JProperty("permanent", True), New JProperty("news_item", body("articles"))))
                Return Ok(New JObject(New JProperty("media_id", id)))
            Case "cgi-bin/material/get_material"
                Dim id = CStr(body("media_id"))
                If Not Media.ContainsKey(id) Then Return Fail(40007, "invalid media_id")
                Dim info = Media(id).Item3
                If CStr(info("type")) = "news" Then Return Ok(New JObject(New JProperty("news_item", info("news_item"))))
                If CStr(info("type")) = "video" Then Return Ok(New JObject(New JProperty("title", info("title")), New JProperty("description", info("description")), New JProperty("down_url", FileUrl(id))))
                Return Media(id)
            Case "cgi-bin/material/update_news"
                Dim id = CStr(body("media_id"))
                If Not Media.ContainsKey(id) OrElse CStr(Media(id).Item3("type")) <> "news" Then Return Fail(40007, "invalid media_id")
                Dim items = DirectCast(Media(id).Item3("news_item"), JArray)
                If CInt(body("index")) >= items.Count Then Return Fail(40114, "invalid index")
                items(CInt(body("index"))) = body("articles")
                Return Ok()
            Case "cgi-bin/material/batchget_material"
                Dim all = Media.Where(Function(m) CStr(m.Value.Item3("type")) = CStr(body("type")) AndAlso m.Value.Item3("permanent") IsNot Nothing).ToList()
                Dim part = all.Skip(CInt(body("offset"))).Take(Math.Min(CInt(body("count")), 20)).Select(Function(m) If(CStr(body("type")) = "news",
                    New JObject(New JProperty("media_id", m.Key), New JProperty("content", New JObject(New JProperty("news_item", m.Value.Item3("news_item"))))),
                    New JObject(New JProperty("media_id", m.Key), New JProperty("name", m.Value.Item1), New JProperty("url", FileUrl(m.Key))))).ToList()
                Return Ok(New JObject(New JProperty("total_count", all.Count), New JProperty("item_count", part.Count), New JProperty("item", New JArray(part))))
            Case "cgi-bin/material/del_material"
                Return If(Media.Remove(CStr(body("media_id"))), Ok(), Fail(40007, "invalid media_id"))
            Case "cgi-bin/material/get_materialcount"
                Dim count = Function(t As String) Media.Values.Where(Function(m) CStr(m.Item3("type")) = t AndAlso m.Item3("permanent") IsNot Nothing).Count()
                Return Ok(New JObject(New JProperty("voice_count", count("voice")), New JProperty("video_count", count("video")), New JProperty("image_count", count("image")), New JProperty("news_count", count("news"))))

            ' Customer service
            Case "customservice/kfaccount/add"
                If KfAccounts.Any(Function(k) CStr(k("kf_account")) = CStr(body("kf_account"))) Then Return Fail(65400, "kf account exists")
                KfAccounts.Add(New JObject(New JProperty("kf_account", body("kf_account")), New JProperty("kf_nick", body("nickname")), New JProperty("kf_id", NewId(""))))
                Return Ok()
            Case "customservice/kfaccount/update"
                Dim k = KfAccounts.FirstOrDefault(Function(x) CStr(x("kf_account")) = CStr(body("kf_account")))
                If k Is Nothing Then Return Fail(65401, "invalid kf account")
                k("kf_nick") = body("nickname")
                Return Ok()
            Case "customservice/kfaccount/uploadheadimg", "customservice/kfaccount/inviteworker"
                Dim k = KfAccounts.FirstOrDefault(Function(x) CStr(x("kf_account")) = If(q("kf_account"), CStr(body?("kf_account"))))
                If k Is Nothing Then Return Fail(65401, "invalid kf account")
                If upload IsNot Nothing Then k("kf_headimgurl") = FileUrl(Store(upload, "image", Nothing))
                If body IsNot Nothing Then
                    k("invite_wx") = body("invite_wx")
                    k("invite_status") = "waiting"
                End If
                Return Ok()
            Case "customservice/kfaccount/del"
                Return If(KfAccounts.RemoveAll(Function(x) CStr(x("kf_account")) = q("kf_account")) > 0, Ok(), Fail(65401, "invalid kf account"))
            Case "cgi-bin/customservice/getkflist"
                Return Ok(New JObject(New JProperty("kf_list", New JArray(KfAccounts))))
            Case "cgi-bin/customservice/getonlinekflist"
                ' Every account is listed as online with status 1, while the real list holds only
                ' signed-in accounts.
                Return Ok(New JObject(New JProperty("kf_online_list", New JArray(KfAccounts.Select(Function(k) New JObject(New JProperty("kf_account", k("kf_account")), New JProperty("status", 1), New JProperty("accepted_case", KfSessions.Where(Function(s) CStr(s("kf_account")) = CStr(k("kf_account"))).Count())))))))
            Case "customservice/kfsession/create"
                If Not KfAccounts.Any(Function(k) CStr(k("kf_account")) = CStr(body("kf_account"))) Then Return Fail(65401, "invalid kf account")
                KfSessions.RemoveAll(Function(s) CStr(s("openid")) = CStr(body("openid")))
                ' createtime is fixed at 1 rather than the session's creation time.
                KfSessions.Add(New JObject(New JProperty("kf_account", body("kf_account")), New JProperty("openid", body("openid")), New JProperty("createtime", 1)))
                Return Ok()
            Case "customservice/kfsession/close"
                Return If(KfSessions.RemoveAll(Function(s) CStr(s("openid")) = CStr(body("openid")) AndAlso CStr(s("kf_account")) = CStr(body("kf_account"))) > 0, Ok(), Fail(65416, "invalid session"))
            Case "customservice/kfsession/getsession"
                Dim s = KfSessions.FirstOrDefault(Function(x) CStr(x("openid")) = q("openid"))
                Return Ok(If(s Is Nothing, New JObject(New JProperty("kf_account", "")), New JObject(s)))
            Case "customservice/kfsession/getsessionlist"
                Return Ok(New JObject(New JProperty("sessionlist", New JArray(KfSessions.Where(Function(s) CStr(s("kf_account")) = q("kf_account"))))))
            Case "customservice/kfsession/getwaitcase"
                Dim waiting = Followers.Where(Function(f) CBool(If(f("waiting"), False)) AndAlso Not KfSessions.Any(Function(s) CStr(s("openid")) = CStr(f("openid")))).ToList()
                Return Ok(New JObject(New JProperty("count", waiting.Count), New JProperty("waitcaselist", New JArray(waiting.Select(Function(f) New JObject(New JProperty("openid", f("openid"))))))))
            Case "customservice/msgrecord/getmsglist"
                Dim recs = Sent.Where(Function(m) m("customservice") IsNot Nothing).Select(Function(m) New JObject(New JProperty("openid", m("touser")), New JProperty("worker", m("customservice")("kf_account")), New JProperty("text", m("text")?("content")))).ToList()
                ' msgid is fixed at 1, and records come only from sent messages that named a
                ' kf_account, so follower messages never appear, unlike the real record list.
                Return Ok(New JObject(New JProperty("number", recs.Count), New JProperty("msgid", 1), New JProperty("recordlist", New JArray(recs))))

            ' Common calls
            Case "cgi-bin/qrcode/create"
                Dim ticket = NewId("QR")
                ' The stored file is the request JSON as text, not the QR code picture the real
                ' ticket leads to.
                Media(ticket) = Tuple.Create(ticket & ".jpg", Text.Encoding.UTF8.GetBytes(body.ToString()), New JObject(New JProperty("type", "qrcode")))
                Return Ok(New JObject(New JProperty("ticket", ticket), New JProperty("expire_seconds", body("expire_seconds")), New JProperty("url", "http://weixin.qq.com/q/" & ticket)))
            Case "cgi-bin/shorturl"
                Dim id = NewId("")
                Media("short" & id) = Tuple.Create(CStr(body("long_url")), New Byte() {}, New JObject(New JProperty("type", "url")))
                ' The short link redirects nowhere; the long URL is only kept in Media, unlike a
                ' real short link.
                Return Ok(New JObject(New JProperty("short_url", "https://w.url.cn/s/" & id)))
            Case "cgi-bin/clear_quota"
                Return If(Accounts.ContainsKey(CStr(body("appid"))), Ok(), Fail(40013, "invalid appid"))
        End Select
        Return Fail(40066, "invalid url " & api)
    End Function
End Class

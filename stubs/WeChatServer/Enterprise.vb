' Stand-in for the WeChat enterprise API (qyapi.weixin.qq.com): the endpoints 022 calls,
' answered from the server's state.
Imports Newtonsoft.Json.Linq

Partial Public Class ApiServer
    Private ReadOnly Jobs As New Dictionary(Of String, JObject)

    Private Function Member(userid As String) As JObject
        Return Members.FirstOrDefault(Function(m) CStr(m("userid")) = userid)
    End Function

    Private Function Enterprise(api As String, q As Specialized.NameValueCollection, body As JObject, upload As Tuple(Of String, Byte())) As Object
        Select Case api
            ' Departments
            Case "cgi-bin/department/create"
                If body("parentid") Is Nothing OrElse (CInt(body("parentid")) <> 0 AndAlso Not Departments.Any(Function(d) CInt(d("id")) = CInt(body("parentid")))) Then Return Fail(60004, "parent department not found")
                If body("id") Is Nothing Then
                    NextId += 1
                    body("id") = NextId
                End If
                Departments.Add(body)
                Return Ok(New JObject(New JProperty("id", body("id"))))
            Case "cgi-bin/department/update"
                Dim d = Departments.FirstOrDefault(Function(x) CInt(x("id")) = CInt(body("id")))
                If d Is Nothing Then Return Fail(60003, "department not found")
                d.Merge(body)
                Return Ok()
            Case "cgi-bin/department/delete"
                ' Only members block the delete here; WeChat also refuses the root and any
                ' department that still has sub-departments.
                If Members.Any(Function(m) m("department").Values(Of Integer).Contains(CInt(q("id")))) Then Return Fail(60005, "department contains members")
                Return If(Departments.RemoveAll(Function(x) CInt(x("id")) = CInt(q("id"))) > 0, Ok(), Fail(60003, "department not found"))
            Case "cgi-bin/department/list"
                Dim root = If(q("id"), "")
                ' Only the department and its direct children come back, while WeChat returns the
                ' whole subtree below the given id.
                Return Ok(New JObject(New JProperty("department", New JArray(Departments.Where(Function(d) root = "" OrElse CStr(d("id")) = root OrElse CStr(d("parentid")) = root)))))

            ' Members
            Case "cgi-bin/user/create"
                If Member(CStr(body("userid"))) IsNot Nothing Then Return Fail(60102, "userid existed")
                ' New members are active (status 1) at once; on WeChat a member stays not
                ' activated (status 4) until joining.
                body("status") = 1
                Members.Add(body)
                Return Ok()
            Case "cgi-bin/user/update"
                Dim m = Member(CStr(body("userid")))
                If m Is Nothing Then Return Fail(60111, "userid not found")
                m.Merge(body)
                Return Ok()
            Case "cgi-bin/user/get"
                Dim m = Member(q("userid"))
                Return If(m Is Nothing, Fail(60111, "userid not found"), Ok(New JObject(m)))
            Case "cgi-bin/user/convert_to_userid"
                Dim m = Members.FirstOrDefault(Function(x) "o" & CStr(x("userid")) = CStr(body("openid")))
                Return If(m Is Nothing, Fail(40003, "invalid openid"), Ok(New JObject(m)))
            Case "cgi-bin/user/convert_to_openid"
                Dim m = Member(CStr(body("userid")))
                If m Is Nothing Then Return Fail(60111, "userid not found")
                ' The openid is made up as "o" plus the userid, which convert_to_userid above
                ' reverses: userid li01 gives openid oli01 and back; the appid is "wx" plus the
                ' agentid.
                Dim o = Ok(New JObject(New JProperty("openid", "o" & CStr(m("userid")))))
                If body("agentid") IsNot Nothing Then o("appid") = "wx" & CStr(body("agentid"))
                Return o
            Case "cgi-bin/invite/send"
                Dim m = Member(CStr(body("userid")))
                If m Is Nothing Then Return Fail(60111, "userid not found")
                m("invited") = True
                Return Ok(New JObject(New JProperty("errcode", 0), New JProperty("type", 2)))
            Case "cgi-bin/user/delete"
                Return If(Members.RemoveAll(Function(x) CStr(x("userid")) = q("userid")) > 0, Ok(), Fail(60111, "userid not found"))
            Case "cgi-bin/user/batchdelete"
                If body("useridlist").Count() > 200 Then Return Fail(60110, "too many users")
                For Each u In body("useridlist")
                    Members.RemoveAll(Function(x) CStr(x("userid")) = CStr(u))
                Next
                Return Ok()
            Case "cgi-bin/user/simplelist", "cgi-bin/user/list"
                ' The fetch_child parameter is ignored, so only members listed directly in the
                ' department are returned.
                Dim dept = CInt(q("department_id"))
                Dim list = Members.Where(Function(m) m("department").Values(Of Integer).Contains(dept)).Select(Function(m) If(api.EndsWith("simplelist"), New JObject(New JProperty("userid", m("userid")), New JProperty("name", m("name"))), m))
                Return Ok(New JObject(New JProperty("userlist", New JArray(list))))
            Case "cgi-bin/user/getuserinfo"
                ' The code is not removed here, so it can be used again; WeChat's codes are
                ' single-use.
                If Not Codes.ContainsKey(q("code")) Then Return Fail(40029, "invalid code")
                Return Ok(New JObject(New JProperty("UserId", Codes(q("code"))), New JProperty("DeviceId", "")))

            ' Tags
            Case "cgi-bin/tag/create"
                If body("tagid") Is Nothing Then
                    NextId += 1
                    body("tagid") = NextId
                End If
                body("userlist") = New JArray
                body("partylist") = New JArray
                Tags.Add(body)
                Return Ok(New JObject(New JProperty("tagid", body("tagid"))))
            Case "cgi-bin/tag/update"
                ' An unknown tagid throws here, and Received turns that into errcode -1 with the
                ' exception's message instead of WeChat's 40068.
                Tags.First(Function(t) CInt(t("tagid")) = CInt(body("tagid")))("tagname") = body("tagname")
                Return Ok()
            Case "cgi-bin/tag/delete"
                Tags.RemoveAll(Function(t) CInt(t("tagid")) = CInt(q("tagid")))
                Return Ok()
            Case "cgi-bin/tag/list"
                Return Ok(New JObject(New JProperty("taglist", New JArray(Tags.Select(Function(t) New JObject(New JProperty("tagid", t("tagid")), New JProperty("tagname", t("tagname"))))))))
            Case "cgi-bin/tag/get"
                Dim t = Tags.FirstOrDefault(Function(x) CInt(x("tagid")) = CInt(q("tagid")))
                If t Is Nothing Then Return Fail(40068, "invalid tagid")
                Return Ok(New JObject(New JProperty("tagname", t("tagname")), New JProperty("userlist", New JArray(t("userlist").Select(Function(u) New JObject(New JProperty("userid", u), New JProperty("name", Member(CStr(u))?("name")))))), New JProperty("partylist", t("partylist"))))
            Case "cgi-bin/tag/addtagusers", "cgi-bin/tag/deltagusers"
                Dim t = Tags.FirstOrDefault(Function(x) CInt(x("tagid")) = CInt(body("tagid")))
                If t Is Nothing Then Return Fail(40068, "invalid tagid")
                Dim invalid As New List(Of String)
                ' Only userlist is read; a partylist in the request is ignored.
                For Each u In If(body("userlist"), New JArray)
                    Dim l = DirectCast(t("userlist"), JArray)
                    If Member(CStr(u)) Is Nothing Then
                        invalid.Add(CStr(u))
                    ElseIf api.EndsWith("addtagusers") AndAlso Not l.Values(Of String).Contains(CStr(u)) Then
                        l.Add(u)
                    ElseIf api.EndsWith("deltagusers") Then
                        Drop(l, CStr(u))
                    End If
                Next
                Return Ok(If(invalid.Count > 0, New JObject(New JProperty("invalidlist", String.Join("|", invalid))), Nothing))

            ' Batch jobs: the uploaded file's members are taken over at once
            Case "cgi-bin/batch/syncuser", "cgi-bin/batch/replaceuser", "cgi-bin/batch/replaceparty"
                If Not Media.ContainsKey(CStr(body("media_id"))) Then Return Fail(40007, "invalid media_id")
                Dim id = NewId("JOB")
                ' The first line is skipped and each other line is read by position, not by its
                ' header: name, userid, then department ids joined by ";" (name, id, parentid for
                ' departments), so "Li,li01,2;3" makes li01 a member of departments 2 and 3; the
                ' job is finished before the answer is sent.
                Dim lines = Text.Encoding.UTF8.GetString(Media(CStr(body("media_id"))).Item2).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Skip(1).ToList()
                ' replaceuser drops every member first, but replaceparty keeps departments missing
                ' from the file, which WeChat's full replace removes when they are empty.
                If api.EndsWith("replaceuser") Then Members.Clear()
                For Each l In lines
                    Dim c = l.Split(","c)
                    If api.EndsWith("party") Then
                        Departments.RemoveAll(Function(d) CStr(d("id")) = c(1))
                        Departments.Add(New JObject(New JProperty("name", c(0)), New JProperty("id", CInt(c(1))), New JProperty("parentid", CInt(c(2)))))
                    Else
                        Members.RemoveAll(Function(m) CStr(m("userid")) = c(1))
                        Members.Add(New JObject(New JProperty("name", c(0)), New JProperty("userid", c(1)), New JProperty("department", New JArray(c(2).Split(";"c).Select(Function(x) CInt(x)))), New JProperty("status", 1)))
                    End If
                Next
                Jobs(id) = New JObject(New JProperty("status", 3), New JProperty("type", api.Substring(10)), New JProperty("total", lines.Count), New JProperty("percentage", 100), New JProperty("result", New JArray(lines.Select(Function(l) New JObject(New JProperty("userid", l.Split(","c)(1)), New JProperty("errcode", 0))))))
                Return Ok(New JObject(New JProperty("jobid", id)))
            Case "cgi-bin/batch/getresult"
                Return If(Jobs.ContainsKey(q("jobid")), Ok(New JObject(Jobs(q("jobid")))), Fail(40021, "invalid jobid"))

            ' Messages, menus, media, customer service
            Case "cgi-bin/kf/send"
                If CStr(body("sender")("type")) <> "kf" OrElse Not KfAccounts.Any(Function(k) CStr(k("kf_account")) = CStr(body("sender")("id"))) Then Return Fail(95000, "invalid kf sender")
                If Member(CStr(body("receiver")("id"))) Is Nothing Then Return Fail(60111, "userid not found")
                body("api") = api
                Sent.Add(body)
                Return Ok()
            Case "cgi-bin/message/send"
                Dim bad = If(CStr(body("touser")), "").Split({"|"c}, StringSplitOptions.RemoveEmptyEntries).Where(Function(u) u <> "@all" AndAlso Member(u) Is Nothing).ToList()
                body("api") = api
                Sent.Add(body)
                Return Ok(If(bad.Count > 0, New JObject(New JProperty("invaliduser", String.Join("|", bad))), Nothing))
            Case "cgi-bin/menu/create"
                Menus("agent" & q("agentid")) = body
                Return Ok()
            Case "cgi-bin/menu/get"
                Return If(Menus.ContainsKey("agent" & q("agentid")), New JObject(New JProperty("menu", Menus("agent" & q("agentid")))), Fail(46003, "menu no exist"))
            Case "cgi-bin/menu/delete"
                Menus.Remove("agent" & q("agentid"))
                Return Ok()
            ' Stored media never expire here, while WeChat's temporary media last three days.
            Case "cgi-bin/media/upload", "cgi-bin/media/uploadimg"
                Dim id = Store(upload, q("type"), Nothing)
                Return If(id Is Nothing, Fail(41005, "media data missing"), Ok(New JObject(New JProperty("type", q("type")), New JProperty("media_id", id), New JProperty("url", FileUrl(id)))))
            Case "cgi-bin/media/get"
                Return If(Media.ContainsKey(q("media_id")), Media(q("media_id")), Fail(40007, "invalid media_id"))
            Case "cgi-bin/kf/list"
                ' Every customer-service account is listed as internal; WeChat also has an
                ' external list.
                Return Ok(New JObject(New JProperty("internal", New JObject(New JProperty("user", New JArray(KfAccounts.Select(Function(k) k("kf_account"))))))))

            ' Group chats
            Case "cgi-bin/chat/create"
                If body("userlist").Count() < 3 Then Return Fail(86214, "chat member count less than 3")
                If Chats.Any(Function(c) CStr(c("chatid")) = CStr(body("chatid"))) Then Return Fail(86215, "chatid exists")
                body("mute") = New JArray
                Chats.Add(body)
                Return Ok()
            Case "cgi-bin/chat/get"
                Dim c = Chats.FirstOrDefault(Function(x) CStr(x("chatid")) = q("chatid"))
                Return If(c Is Nothing, Fail(86003, "chat not found"), Ok(New JObject(New JProperty("chat_info", c))))
            Case "cgi-bin/chat/update"
                Dim c = Chats.FirstOrDefault(Function(x) CStr(x("chatid")) = CStr(body("chatid")))
                If c Is Nothing Then Return Fail(86003, "chat not found")
                If CStr(body("op_user")) <> CStr(c("owner")) Then Return Fail(86220, "only owner may update")
                If body("name") IsNot Nothing Then c("name") = body("name")
                If body("owner") IsNot Nothing Then c("owner") = body("owner")
                Dim users = DirectCast(c("userlist"), JArray)
                For Each u In If(body("add_user_list"), New JArray)
                    users.Add(u)
                Next
                For Each u In If(body("del_user_list"), New JArray)
                    Drop(users, CStr(u))
                Next
                Return Ok()
            Case "cgi-bin/chat/quit"
                Dim c = Chats.FirstOrDefault(Function(x) CStr(x("chatid")) = CStr(body("chatid")))
                If c Is Nothing Then Return Fail(86003, "chat not found")
                If CStr(body("op_user")) = CStr(c("owner")) Then Return Fail(86221, "owner may not quit")
                Dim users = DirectCast(c("userlist"), JArray)
                Drop(users, CStr(body("op_user")))
                Return Ok()
            Case "cgi-bin/chat/setmute"
                Dim invalid As New JArray
                For Each e In body("user_mute_list")
                    Dim m = Member(CStr(e("userid")))
                    If m Is Nothing Then invalid.Add(e("userid")) Else m("mute") = e("status")
                Next
                Return Ok(New JObject(New JProperty("invaliduser", invalid)))
            Case "cgi-bin/chat/clearnotify"
                Return Ok()
            Case "cgi-bin/chat/send"
                Dim c = Chats.FirstOrDefault(Function(x) CStr(x("chatid")) = CStr(body("receiver")("id")))
                If CStr(body("receiver")("type")) = "group" AndAlso (c Is Nothing OrElse Not c("userlist").Values(Of String).Contains(CStr(body("sender")))) Then Return Fail(86003, "sender not in chat")
                body("api") = api
                Sent.Add(body)
                Return Ok()

            ' Agents
            Case "cgi-bin/agent/list"
                Return Ok(New JObject(New JProperty("agentlist", New JArray(Agents.Select(Function(a) New JObject(New JProperty("agentid", a("agentid")), New JProperty("name", a("name"))))))))
            Case "cgi-bin/agent/get"
                Dim a = Agents.FirstOrDefault(Function(x) CStr(x("agentid")) = q("agentid"))
                Return If(a Is Nothing, Fail(40056, "invalid agentid"), Ok(New JObject(a)))
            Case "cgi-bin/agent/set"
                Dim a = Agents.FirstOrDefault(Function(x) CStr(x("agentid")) = CStr(body("agentid")))
                If a Is Nothing Then Return Fail(40056, "invalid agentid")
                a.Merge(body)
                Return Ok()
        End Select
        Return Fail(40066, "invalid url " & api)
    End Function
End Class

' Stand-in for the WeChat servers (public-account api.weixin.qq.com / mp.weixin.qq.com and
' enterprise qyapi.weixin.qq.com): an HttpListener on 127.0.0.1 that answers the endpoints 022
' calls from the state it keeps (accounts, tokens issued with expiry, followers, tags, blacklist,
' departments, members, menus, media, sent messages, customer-service accounts and sessions,
' group chats, agents, templates). A request comes as http://127.0.0.1:<port>/<host>/<path>?<query>.
' Errors use WeChat's codes: 40001 bad credential, 40014 bad or expired token, 40029 bad code,
' 40007 bad media id, 46003 no menu, 61501 date range too long, 44002 empty body, 40003 bad user.
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Partial Public Class ApiServer
    Implements IDisposable

    Private ReadOnly Listener As New HttpListener
    Public ReadOnly Property BaseAddress As String

    ''' <summary>Registered accounts: appid/corpid -> secret.</summary>
    Public ReadOnly Accounts As New Dictionary(Of String, String)
    ''' <summary>Every access token issued, with its expiry.</summary>
    Public ReadOnly Tokens As New Dictionary(Of String, Date)
    ''' <summary>OAuth2 codes a person has granted: code -> openid (public account) or userid (enterprise).</summary>
    Public ReadOnly Codes As New Dictionary(Of String, String)
    ''' <summary>Number of access-token requests answered (interface credential, not OAuth2).</summary>
    Public Property TokenRequests As Integer
    ''' <summary>Seconds a new token lives.</summary>
    Public Property TokenLife As Integer = 7200

    Public ReadOnly Followers As New List(Of JObject)
    Public ReadOnly Tags As New List(Of JObject)
    Public ReadOnly Departments As New List(Of JObject)
    Public ReadOnly Members As New List(Of JObject)
    Public ReadOnly Menus As New Dictionary(Of String, JObject)
    Public ReadOnly Media As New Dictionary(Of String, Tuple(Of String, Byte(), JObject))
    Public ReadOnly Sent As New List(Of JObject)
    Public ReadOnly KfAccounts As New List(Of JObject)
    Public ReadOnly KfSessions As New List(Of JObject)
    Public ReadOnly Chats As New List(Of JObject)
    Public ReadOnly Agents As New List(Of JObject)
    Public ReadOnly Templates As New List(Of JObject)
    Private Industry As JObject
    Private NextId As Integer = 100

    Public Sub New(port As Integer)
        BaseAddress = "http://127.0.0.1:" & port & "/"
        Listener.Prefixes.Add(BaseAddress)
        Listener.Start()
        Listener.BeginGetContext(AddressOf Received, Nothing)
    End Sub

    Private Function NewId(prefix As String) As String
        NextId += 1
        Return prefix & NextId
    End Function

    Private Sub Received(ar As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = Listener.EndGetContext(ar)
            Listener.BeginGetContext(AddressOf Received, Nothing)
        Catch ex As Exception
            Return
        End Try
        Dim answer As Object
        Try
            SyncLock Me
                answer = Handle(ctx.Request)
            End SyncLock
        Catch ex As Exception
            answer = Fail(-1, ex.Message)
        End Try
        Dim file = TryCast(answer, Tuple(Of String, Byte(), JObject))
        Dim bytes As Byte()
        If file IsNot Nothing Then
            ctx.Response.ContentType = "application/octet-stream"
            ctx.Response.AddHeader("Content-Disposition", "attachment; filename=""" & file.Item1 & """")
            bytes = file.Item2
        Else
            ctx.Response.ContentType = "application/json; charset=utf-8"
            bytes = Encoding.UTF8.GetBytes(JToken.FromObject(answer).ToString(Newtonsoft.Json.Formatting.None))
        End If
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Private Shared Function Fail(code As Integer, msg As String) As JObject
        Return New JObject(New JProperty("errcode", code), New JProperty("errmsg", msg))
    End Function

    ''' <summary>A success: the data as it is, or {"errcode":0,"errmsg":"ok"} when there is none.</summary>
    Private Shared Function Ok(Optional o As JObject = Nothing) As JObject
        Return If(o, New JObject(New JProperty("errcode", 0), New JProperty("errmsg", "ok")))
    End Function

    Private Function Issue(prefix As String) As JObject
        Dim t As String = NewId(prefix) & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Every token issued stays valid until its own expiry here, while WeChat retires an
        ' account's previous interface token a few minutes after a new one is issued.
        Tokens(t) = Date.Now.AddSeconds(TokenLife)
        Return Ok(New JObject(New JProperty("access_token", t), New JProperty("expires_in", TokenLife)))
    End Function

    Private Function Handle(req As HttpListenerRequest) As Object
        Dim path As String = req.Url.AbsolutePath.TrimStart("/"c)
        Dim q = req.QueryString
        Dim body As JObject = Nothing
        Dim upload As Tuple(Of String, Byte()) = Nothing
        If req.HttpMethod = "POST" Then
            Dim raw As Byte()
            Using ms As New IO.MemoryStream
                req.InputStream.CopyTo(ms)
                raw = ms.ToArray()
            End Using
            If If(req.ContentType, "").StartsWith("multipart/form-data") Then
                upload = Multipart.File(raw, req.ContentType)
                Dim desc = Multipart.Field(raw, req.ContentType, "description")
                If desc IsNot Nothing Then body = JObject.Parse(desc)
            ElseIf raw.Length > 0 Then
                body = JObject.Parse(Encoding.UTF8.GetString(raw))
            Else
                Return Fail(44002, "empty post data")
            End If
        End If
        Dim host As String = path.Substring(0, path.IndexOf("/"c))
        Dim api As String = path.Substring(host.Length + 1)
        Dim qy As Boolean = host.StartsWith("qyapi")

        If api.EndsWith("NetService.aspx") Then
            Return If(ServiceToken(body), Fail(40001, "invalid credential"))
        End If

        ' Credentials and tickets
        Select Case api
            ' The grant_type parameter that WeChat requires is not read here, so a request without
            ' it still gets a token.
            Case "cgi-bin/token", "cgi-bin/gettoken"
                Dim id = If(q("appid"), q("corpid")), secret = If(q("secret"), q("corpsecret"))
                If id Is Nothing OrElse Not Accounts.ContainsKey(id) OrElse Accounts(id) <> secret Then Return Fail(40001, "invalid credential")
                TokenRequests += 1
                Return Issue("AT")
            ' A code is spent once, as on WeChat, but here it never expires, where WeChat's codes
            ' last only minutes.
            Case "sns/oauth2/access_token"
                If Not Accounts.ContainsKey(q("appid")) OrElse Accounts(q("appid")) <> q("secret") Then Return Fail(40001, "invalid credential")
                If Not Codes.ContainsKey(q("code")) Then Return Fail(40029, "invalid code")
                Dim o = Issue("OA")
                o("refresh_token") = NewId("RT")
                o("openid") = Codes(q("code"))
                o("scope") = "snsapi_userinfo"
                Codes(o("refresh_token").ToString) = Codes(q("code"))
                Codes.Remove(q("code"))
                Return o
            ' Only the refresh token is checked here: appid and grant_type are ignored, and the
            ' same refresh token comes back and never expires.
            Case "sns/oauth2/refresh_token"
                If Not Codes.ContainsKey(q("refresh_token")) Then Return Fail(40030, "invalid refresh_token")
                Dim o = Issue("OA")
                o("refresh_token") = q("refresh_token")
                o("openid") = Codes(q("refresh_token"))
                Return o
        End Select
        ' Files come from their own host (an uploaded image's url, a video's down_url) without a token.
        If api.StartsWith("file/") Then
            Dim id = api.Substring(5)
            Return If(Media.ContainsKey(id), Media(id), Fail(40007, "invalid media_id"))
        End If
        If api = "cgi-bin/showqrcode" Then
            Return If(Media.ContainsKey(q("ticket")), Media(q("ticket")), Fail(40007, "invalid ticket"))
        End If
        Dim token As String = q("access_token")
        ' Tokens form one pool shared by every account, so an OAuth2 token passes for interface
        ' calls and one account's token for another's; WeChat ties each token to its account and
        ' kind.
        If token Is Nothing OrElse Not Tokens.ContainsKey(token) OrElse Tokens(token) < Date.Now Then Return Fail(40014, "invalid access_token")

        Select Case api
            Case "sns/auth"
                Return Ok()
            ' Any valid token serves any openid here, and an unknown openid becomes a new follower
            ' rather than an error.
            Case "sns/userinfo"
                Return Ok(Follower(q("openid")))
            Case "cgi-bin/ticket/getticket", "cgi-bin/get_jsapi_ticket"
                Return Ok(New JObject(New JProperty("ticket", NewId("TK")), New JProperty("expires_in", TokenLife)))
            ' A fixed loopback address stands in for WeChat's list of server addresses.
            Case "cgi-bin/getcallbackip"
                Return Ok(New JObject(New JProperty("ip_list", New JArray("127.0.0.1"))))
        End Select
        Return If(qy, Enterprise(api, q, body, upload), PublicAccount(api, q, body, upload))
    End Function

    ''' <summary>The follower with openid, or a new one.</summary>
    Public Function Follower(openid As String) As JObject
        Dim f = Followers.FirstOrDefault(Function(x) CStr(x("openid")) = openid)
        If f Is Nothing Then
            f = New JObject(New JProperty("subscribe", 1), New JProperty("openid", openid), New JProperty("nickname", openid), New JProperty("remark", ""), New JProperty("tagid_list", New JArray), New JProperty("subscribe_time", Long.Parse(Date.UtcNow.Subtract(New Date(1970, 1, 1)).TotalSeconds.ToString("0"))))
            Followers.Add(f)
        End If
        Return f
    End Function

    Private Function Store(upload As Tuple(Of String, Byte()), type As String, info As JObject) As String
        If upload Is Nothing Then Return Nothing
        Dim id As String = NewId("MEDIA")
        Media(id) = Tuple.Create(upload.Item1, upload.Item2, If(info, New JObject(New JProperty("type", type))))
        Return id
    End Function

    ''' <summary>Where a stored file is downloaded from.</summary>
    Private Shared Function FileUrl(id As String) As String
        Return "http://mmbiz.qpic.cn/file/" & id
    End Function

    ''' <summary>Removes the items of a JSON array that read as value.</summary>
    Private Shared Sub Drop(list As JArray, value As String)
        For Each x In list.Where(Function(t) CStr(t) = value).ToList()
            x.Remove()
        Next
    End Sub

    Private Function Page(list As IEnumerable(Of String), after As String, size As Integer) As JObject
        Dim all = list.ToList()
        Dim start As Integer = If(String.IsNullOrEmpty(after), 0, all.IndexOf(after) + 1)
        Dim part = all.Skip(start).Take(size).ToList()
        Return Ok(New JObject(New JProperty("total", all.Count), New JProperty("count", part.Count), New JProperty("data", New JObject(New JProperty("openid", New JArray(part)))), New JProperty("next_openid", If(part.Count > 0, part.Last(), ""))))
    End Function
End Class

Partial Public Class ApiServer
    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
        Relay?.Close()
    End Sub
End Class

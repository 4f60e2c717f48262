''' <summary>
''' 企业号的企业会话（群聊）接口
''' </summary>
Friend Class QYWeChatQyChatApi
    Inherits WeChatQyChatApi

    ''' <summary>
    ''' Marks this group-chat API as the enterprise-account (QY) variant.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property

    ''' <summary>
    ''' Uses the qyapi host with a "chat/" prefix, so s_name is just the last path part, such as
    ''' "quit". s_json is posted unchanged.
    ''' </summary>
    Private Shared Function Post(Of T)(ByVal s_name As String, ByVal s_access_token As String, ByVal s_json As String) As T
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/chat/{0}?access_token={1}", s_name, s_access_token)
        Return ConvertHelper.FromJson(Of T)(RequestUtility.HttpPost(url, s_json))
    End Function

    Public Overrides Function CreateChat(ByVal s_access_token As String, ByVal s_chatinfojson As String) As MmsgResult
        ' The chat-info JSON is posted as given; UpdateChat does the same against "update".
        Return Post(Of MmsgResult)("create", s_access_token, s_chatinfojson)
    End Function

    Public Overrides Function UpdateChat(ByVal s_access_token As String, ByVal s_chatinfojson As String) As MmsgResult
        Return Post(Of MmsgResult)("update", s_access_token, s_chatinfojson)
    End Function

    Public Overrides Function QuitChat(ByVal s_access_token As String, ByVal s_chatid As String, ByVal s_op_user As String) As MmsgResult
        ' The body is {"chatid":...,"op_user":...}.
        Return Post(Of MmsgResult)("quit", s_access_token, ConvertHelper.ToJson(New With {.chatid = s_chatid, .op_user = s_op_user}))
    End Function

    Public Overrides Function ClearChatNotify(ByVal s_access_token As String, ByVal s_op_user As String, ByVal s_chattype As String, ByVal s_id As String) As MmsgResult
        ' The chat type and id nest under "chat"; for example,
        ' {"op_user":"u","chat":{"type":"single","id":"v"}}.
        Return Post(Of MmsgResult)("clearnotify", s_access_token, ConvertHelper.ToJson(New With {.op_user = s_op_user, .chat = New With {.type = s_chattype, .id = s_id}}))
    End Function

    ''' <summary>
    ''' 设置成员新消息免打扰（status 1：免打扰，0：关闭）
    ''' </summary>
    Public Overrides Function SetChatMute(ByVal s_access_token As String, Optional l_muteuserlist As List(Of String) = Nothing, Optional l_unmuteuserlist As List(Of String) = Nothing) As SetQyChatMuteListResult
        ' Mute and unmute entries share one list, mutes first.
        Dim list As New List(Of Object)
        ' For example, mute ["a"] and unmute ["b"] give
        ' [{"userid":"a","status":1},{"userid":"b","status":0}].
        If l_muteuserlist IsNot Nothing Then list.AddRange(l_muteuserlist.Select(Function(u) New With {.userid = u, .status = 1}))
        If l_unmuteuserlist IsNot Nothing Then list.AddRange(l_unmuteuserlist.Select(Function(u) New With {.userid = u, .status = 0}))
        ' With both lists Nothing, user_mute_list is sent empty. A user named in both lists
        ' appears twice.
        Return Post(Of SetQyChatMuteListResult)("setmute", s_access_token, ConvertHelper.ToJson(New With {.user_mute_list = list}))
    End Function

    Public Overrides Function GetChatList(ByVal s_access_token As String, ByVal s_chatid As String) As MmsgQYGetQyChatListResult
        ' A GET with the chatid added to the query as given.
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/chat/get?access_token={0}&chatid={1}", s_access_token, s_chatid)
        Return ConvertHelper.FromJson(Of MmsgQYGetQyChatListResult)(RequestUtility.HttpGet(url))
    End Function

    Public Overrides Function SendChatMessage(ByVal s_access_token As String, ByVal s_chatmsgjson As String) As MmsgResult
        ' The chat message JSON is posted unchanged to chat/send.
        Return Post(Of MmsgResult)("send", s_access_token, s_chatmsgjson)
    End Function
End Class

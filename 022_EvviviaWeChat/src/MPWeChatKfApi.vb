Imports Newtonsoft.Json.Linq

''' <summary>
''' 公众号的客服账号、会话、聊天记录与客服消息接口
''' </summary>
Friend Class MPWeChatKfApi
    Inherits WeChatKfApi

    ''' <summary>
    ''' Marks these calls as the official-account (MP) variant of the customer-service API.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

    Private Shared Function Url(ByVal s_path As String, ByVal s_access_token As String) As String
        Return String.Format("https://api.weixin.qq.com/{0}?access_token={1}", s_path, s_access_token)
    End Function

    ''' <summary>
    ''' A String o_param is posted exactly as given, as ready-made JSON; any other object is
    ''' serialised first. This lets SendMessageWithKf pass raw message JSON while the other methods
    ''' pass anonymous objects. The response body is deserialised into T.
    ''' </summary>
    Private Shared Function Post(Of T)(ByVal s_path As String, ByVal s_access_token As String, ByVal o_param As Object) As T
        Return ConvertHelper.FromJson(Of T)(RequestUtility.HttpPost(Url(s_path, s_access_token), If(TypeOf o_param Is String, o_param, ConvertHelper.ToJson(o_param))))
    End Function

    ''' <summary>
    ''' s_query is appended verbatim after the token, so it must begin with "&amp;" and already be
    ''' escaped. The default empty string adds nothing.
    ''' </summary>
    Private Shared Function [Get](Of T)(ByVal s_path As String, ByVal s_access_token As String, Optional ByVal s_query As String = "") As T
        Return ConvertHelper.FromJson(Of T)(RequestUtility.HttpGet(Url(s_path, s_access_token) & s_query))
    End Function

    Public Overrides Function CreateKfAccount(s_access_token As String, s_kf_account As String, s_nickname As String) As MmsgResult
        ' The anonymous member names become the JSON keys kf_account and nickname. UpdateKfAccount
        ' sends the same shape and differs only in its path.
        Return Post(Of MmsgResult)("customservice/kfaccount/add", s_access_token, New With {.kf_account = s_kf_account, .nickname = s_nickname})
    End Function

    Public Overrides Function UpdateKfAccount(s_access_token As String, s_kf_account As String, s_nickname As String) As MmsgResult
        Return Post(Of MmsgResult)("customservice/kfaccount/update", s_access_token, New With {.kf_account = s_kf_account, .nickname = s_nickname})
    End Function

    Public Overrides Function DeleteKfAccount(s_access_token As String, s_kf_account As String) As MmsgResult
        ' Deletion is a GET with the account in the query string, escaped with EscapeDataString;
        ' for example, "a@b" becomes "a%40b".
        Return [Get](Of MmsgResult)("customservice/kfaccount/del", s_access_token, "&kf_account=" & Uri.EscapeDataString(s_kf_account))
    End Function

    Public Overrides Function SetKfHeadImage(s_access_token As String, s_kf_account As String, s_filepath As String) As MmsgResult
        ' The multipart field "media" carries the local file path, and HttpPostFile uploads that
        ' file.
        Dim formdata As New Dictionary(Of String, String)
        formdata.Add("media", s_filepath)
        ' The account travels in the escaped query string, not in the form.
        Dim s_url = Url("customservice/kfaccount/uploadheadimg", s_access_token) & "&kf_account=" & Uri.EscapeDataString(s_kf_account)
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPostFile(s_url, formdata, Nothing, ReadOnlyValues.WebTimeOut))
    End Function

    Public Overrides Function InviteWorker(s_access_token As String, s_kf_account As String, s_wechatnumber As String) As MmsgResult
        ' The WeChat number goes out under the key invite_wx, so renaming the anonymous member
        ' would change the request.
        Return Post(Of MmsgResult)("customservice/kfaccount/inviteworker", s_access_token, New With {.kf_account = s_kf_account, .invite_wx = s_wechatnumber})
    End Function

    Public Overrides Function GetKfList(s_access_token As String, Optional s_Type As String = Nothing) As MmsgResult
        ' The result is deserialised as MmsgGetKfListResult but returned as MmsgResult, so callers
        ' cast it to reach the list. No query is added.
        Return [Get](Of MmsgGetKfListResult)("cgi-bin/customservice/getkflist", s_access_token)
    End Function

    Public Overrides Function GetOnlineKfList(s_access_token As String) As MmsgGetOnlineKfListResult
        ' The returned MmsgGetOnlineKfListResult offers GetAccountList to pull out just the
        ' account names.
        Return [Get](Of MmsgGetOnlineKfListResult)("cgi-bin/customservice/getonlinekflist", s_access_token)
    End Function

    Public Overrides Function CreateKfSession(s_access_token As String, s_kf_account As String, s_openid As String) As MmsgResult
        ' Session create and close post the same {kf_account, openid} body and differ only in
        ' path.
        Return Post(Of MmsgResult)("customservice/kfsession/create", s_access_token, New With {.kf_account = s_kf_account, .openid = s_openid})
    End Function

    Public Overrides Function CloseKfSession(s_access_token As String, s_kf_account As String, s_openid As String) As MmsgResult
        Return Post(Of MmsgResult)("customservice/kfsession/close", s_access_token, New With {.kf_account = s_kf_account, .openid = s_openid})
    End Function

    Public Overrides Function GetKfSession(s_access_token As String, s_openid As String) As MmsgGetKfSessionResult
        ' The openid is appended to the query string as given.
        Return [Get](Of MmsgGetKfSessionResult)("customservice/kfsession/getsession", s_access_token, "&openid=" & s_openid)
    End Function

    Public Overrides Function GetKfSessionList(s_access_token As String, s_kf_account As String) As MmsgGetKfSessionListResult
        ' The account is escaped before it goes into the query, as in DeleteKfAccount.
        Return [Get](Of MmsgGetKfSessionListResult)("customservice/kfsession/getsessionlist", s_access_token, "&kf_account=" & Uri.EscapeDataString(s_kf_account))
    End Function

    Public Overrides Function GetKfWaitCaseList(s_access_token As String) As MmsgGetKfWaitCaseListResult
        ' Needs only the token; no query or body is sent.
        Return [Get](Of MmsgGetKfWaitCaseListResult)("customservice/kfsession/getwaitcase", s_access_token)
    End Function

    Public Overrides Function GetKfMsgRecords(s_access_token As String, d_starttime As Date, d_endtime As Date, Optional i_msgid As Integer = 1, Optional i_number As Integer = 10000) As MmsgGetKfMsgRecordsResult
        ' Both dates pass through ConvertHelper.DatetimeToMsgCt before sending. When the caller
        ' omits msgid and number, they go out as 1 and 10000.
        Return Post(Of MmsgGetKfMsgRecordsResult)("customservice/msgrecord/getmsglist", s_access_token, New With {.starttime = ConvertHelper.DatetimeToMsgCt(d_starttime), .endtime = ConvertHelper.DatetimeToMsgCt(d_endtime), .msgid = i_msgid, .number = i_number})
    End Function

    ''' <summary>
    ''' 客服消息；给出客服账号时以该客服的身份发送（customservice.kf_account）
    ''' </summary>
    Public Overrides Function SendMessageWithKf(s_access_token As String, s_message As String, Optional s_kf_account As String = Nothing) As MmsgResult
        ' Only a non-empty account changes the message; Nothing or "" posts s_message untouched.
        If Not String.IsNullOrEmpty(s_kf_account) Then
            ' s_message must be a JSON object, otherwise JObject.Parse throws before any request
            ' is made.
            Dim o = JObject.Parse(s_message)
            ' Sets or overwrites the "customservice" key. For example,
            ' {"touser":"o1","msgtype":"text"} with account "k@x" becomes
            ' {"touser":"o1","msgtype":"text","customservice":{"kf_account":"k@x"}}.
            o("customservice") = New JObject(New JProperty("kf_account", s_kf_account))
            ' Written back compactly as a String, so Post sends it verbatim instead of serialising
            ' it again as a JSON string literal.
            s_message = o.ToString(Newtonsoft.Json.Formatting.None)
        End If
        Return Post(Of MmsgResult)("cgi-bin/message/custom/send", s_access_token, s_message)
    End Function
End Class

' Declares the user and tag operations shared by the platform variants, a factory that chooses the
' variant, and the MP variant that talks to api.weixin.qq.com. Each MP method formats a URL with
' the caller's token. It then sends either a GET or a JSON body built from an anonymous object by
' ConvertHelper.ToJson, and parses the reply into a result type chosen per call. Within
' MPWeChatUserApi, Language feeds only GetUserInfo. The user list, remark and blacklist methods
' exist only on MPWeChatUserApi, so a caller holding a WeChatUserApi from the factory must cast to
' reach them.
Imports Newtonsoft.Json
Imports System.Text

Friend MustInherit Class WeChatUserApi
    Inherits WeChatApi
    ''' <summary>
    ''' Defaults to zh_CN; changing it on an instance changes the lang value that GetUserInfo sends.
    ''' </summary>
    Public Property Language As String = "zh_CN"
    Public MustOverride Function GetUserInfo(ByVal s_access_token As String, ByVal s_userid As String) As MmsgResult
    Public MustOverride Function GetOauth2UserInfo(ByVal s_oauth2_access_token As String, ByVal s_openid_or_code As String, Optional ByVal s_lang As String = "zh_CN") As MmsgResult
    Public MustOverride Function CreateTag(ByVal s_access_token As String, ByVal s_tagname As String, Optional ByVal i_tagid As Integer = -1) As MmsgUserTagResult
    Public MustOverride Function UpdateTag(ByVal s_access_token As String, ByVal s_tagname As String, ByVal i_tagid As Integer) As MmsgResult
    Public MustOverride Function DeleteTag(ByVal s_access_token As String, ByVal i_id As Integer) As MmsgResult
    Public MustOverride Function GetAllTags(ByVal s_access_token As String) As MmsgResult
    Public MustOverride Function GetTagUserList(ByVal s_access_token As String, ByVal i_tagid As Integer, Optional ByVal s_nextopenid As String = Nothing) As MmsgResult
    Public MustOverride Function AddTagUsers(ByVal s_access_token As String, ByVal i_tagid As Integer, ByVal l_useridlist As Generic.List(Of String), Optional ByVal l_deptidlist As Generic.List(Of Integer) = Nothing) As MmsgResult
    Public MustOverride Function DeleteTagUsers(ByVal s_access_token As String, ByVal i_tagid As Integer, ByVal l_useridlist As Generic.List(Of String), Optional ByVal l_deptidlist As Generic.List(Of Integer) = Nothing) As MmsgResult
    Public MustOverride Function GetUserTagList(ByVal s_access_token As String, ByVal s_userid As String) As MmsgResult

    Protected Sub New()

    End Sub
    Public Shared Function GetWeChatUserApi(ByVal type As ApiType) As WeChatUserApi
        ' Only ApiType.QY produces QYWeChatUserApi; every other value produces MPWeChatUserApi.
        Select Case type
            Case ApiType.QY
                Return New QYWeChatUserApi
            Case Else
                Return New MPWeChatUserApi
        End Select
    End Function
End Class

Friend Class MPWeChatUserApi
    Inherits WeChatUserApi

    Public Sub New()

    End Sub
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property
    Public Overrides Function GetUserInfo(ByVal s_access_token As String, ByVal s_userid As String) As MmsgResult
        ' s_userid is sent as the openid query parameter, so this variant expects an openid here;
        ' the lang value comes from the instance's Language.
        Dim uri As String = String.Format("https://api.weixin.qq.com/cgi-bin/user/info?access_token={0}&openid={1}&lang={2}", s_access_token, s_userid, Language)
        Dim result = RequestUtility.HttpGet(uri, Encoding.UTF8)
        Return ConvertHelper.FromJson(Of MPGetUserResult)(result)
    End Function

    Public Overrides Function GetOauth2UserInfo(ByVal s_oauth2_access_token As String, ByVal s_openid_or_code As String, Optional ByVal s_lang As String = "zh_CN") As MmsgResult
        ' Uses the OAuth2 token and s_lang instead of Language, and parses the reply into the same
        ' MPGetUserResult as GetUserInfo.
        Dim uri As String = String.Format("https://api.weixin.qq.com/sns/userinfo?access_token={0}&openid={1}&lang={2}", s_oauth2_access_token, s_openid_or_code, s_lang)
        Dim result = RequestUtility.HttpGet(uri, Encoding.UTF8)
        Return ConvertHelper.FromJson(Of MPGetUserResult)(result)
    End Function

    Public Overrides Function CreateTag(ByVal s_access_token As String, ByVal s_tagpname As String, Optional ByVal i_tagid As Integer = -1) As MmsgUserTagResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/create?access_token={0}", s_access_token)
        ' The name is nested inside a tag object in the posted JSON, and the reply is parsed into
        ' MmsgUserTagResult.
        Dim jsonstring As String = ConvertHelper.ToJson(New With {.tag = New With {.name = s_tagpname}})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MmsgUserTagResult)(result)
    End Function

    Public Overrides Function UpdateTag(ByVal s_access_token As String, ByVal s_tagname As String, ByVal i_tagid As Integer) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/update?access_token={0}", s_access_token)
        ' Update sends both id and name inside tag, whereas DeleteTag below sends only the id.
        Dim jsonstring As String = ConvertHelper.ToJson(New With {.tag = New With {.id = i_tagid, .name = s_tagname}})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function

    Public Overrides Function DeleteTag(ByVal s_access_token As String, ByVal i_id As Integer) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/delete?access_token={0}", s_access_token)
        Dim jsonstring As String = ConvertHelper.ToJson(New With {.tag = New With {.id = i_id}})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function

    Public Overrides Function GetAllTags(ByVal s_access_token As String) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/get?access_token={0}", s_access_token)
        Dim result = RequestUtility.HttpGet(uri)
        ' The reply is parsed into MmsgGetMpTagListResult but returned as MmsgResult, so callers
        ' cast back to read the tag list.
        Return ConvertHelper.FromJson(Of MmsgGetMpTagListResult)(result)
    End Function

    '获取用户列表
    Public Function GetUserList(ByVal s_access_token As String, Optional ByVal s_next_openid As String = Nothing) As GetUserListResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/user/get?access_token={0}", s_access_token)
        Dim uri2 As String = uri
        ' VB string comparison treats Nothing as empty, so this test is true only for a non-empty
        ' value. For example, "abc" appends &next_openid=abc, while Nothing or "" leaves the URL
        ' without the parameter.
        If s_next_openid > "" Then
            uri2 = uri & "&next_openid=" & s_next_openid
        End If
        Dim result = RequestUtility.HttpGet(uri2)
        Return ConvertHelper.FromJson(Of GetUserListResult)(result)
    End Function

    '设置用户备注名
    Public Function UpdateUserRemark(ByVal s_access_token As String, ByVal s_openid As String, ByVal s_remark As String) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/user/info/updateremark?access_token={0}", s_access_token)
        ' openid and remark are posted together as one JSON object, and the reply is parsed as a
        ' plain MmsgResult.
        Dim jsonstring As String = ConvertHelper.ToJson(New With {.openid = s_openid, .remark = s_remark})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function

    Public Overrides Function GetTagUserList(ByVal s_access_token As String, ByVal i_tagid As Integer, Optional ByVal s_nextopenid As String = Nothing) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/user/tag/get?access_token={0}", s_access_token)
        ' The body starts with tagid alone and is rebuilt with next_openid only when a value is
        ' given, so a null or empty next_openid never appears in the request.
        Dim jsonstring As String = ConvertHelper.ToJson(New With {.tagid = i_tagid})
        If Not String.IsNullOrEmpty(s_nextopenid) Then
            jsonstring = ConvertHelper.ToJson(New With {.tagid = i_tagid, .next_openid = s_nextopenid})
        End If
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MPGetTagUserListResult)(result)
    End Function

    Public Overrides Function AddTagUsers(ByVal s_access_token As String, ByVal i_tagid As Integer, ByVal l_useridlist As List(Of String), Optional ByVal l_deptidlist As List(Of Integer) = Nothing) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/members/batchtagging?access_token={0}", s_access_token)
        ' Members are identified by the strings in l_useridlist, which are posted whole under the
        ' openid_list key in a single request.
        Dim jsonstring As String = ConvertHelper.ToJson(New With {.tagid = i_tagid, .openid_list = l_useridlist})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function


    Public Overrides Function DeleteTagUsers(ByVal s_access_token As String, ByVal i_tagid As Integer, ByVal l_useridlist As List(Of String), Optional ByVal l_deptidlist As List(Of Integer) = Nothing) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/members/batchuntagging?access_token={0}", s_access_token)
        ' Mirrors AddTagUsers with the same tagid and openid_list body, but posts to the
        ' batchuntagging endpoint.
        Dim jsonstring = ConvertHelper.ToJson(New With {.tagid = i_tagid, .openid_list = l_useridlist})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function

    Public Overrides Function GetUserTagList(ByVal s_access_token As String, ByVal s_userid As String) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/getidlist?access_token={0}", s_access_token)
        ' s_userid is posted as openid, and the reply is parsed into MmsgGetMpUserTagsResult.
        Dim jsonstring = ConvertHelper.ToJson(New With {.openid = s_userid})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MmsgGetMpUserTagsResult)(result)
    End Function
    '获取黑名单
    Public Function GetBlacklist(ByVal s_access_token As String, Optional ByVal s_begin_openid As String = Nothing) As GetUserListResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/members/getblacklist?access_token={0}", s_access_token)
        ' begin_openid is always set in the anonymous object, even when it is Nothing; the reply
        ' uses the same GetUserListResult type as GetUserList, so both can be read the same way.
        Dim jsonstring = ConvertHelper.ToJson(New With {.begin_openid = s_begin_openid})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of GetUserListResult)(result)
    End Function
    '拉黑操作列表中的用户
    Public Function BatchBlacklist(ByVal s_access_token As String, ByVal l_openid_list As List(Of String)) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/members/batchblacklist?access_token={0}", s_access_token)
        ' The whole list goes out as openid_list in a single request.
        Dim jsonstring = ConvertHelper.ToJson(New With {.openid_list = l_openid_list})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function
    '取消拉黑操作列表中的用户
    Public Function BatchUnBlacklist(ByVal s_access_token As String, ByVal l_openid_list As List(Of String)) As MmsgResult
        Dim uri = String.Format("https://api.weixin.qq.com/cgi-bin/tags/members/batchunblacklist?access_token={0}", s_access_token)
        ' Same body shape as BatchBlacklist, posted to batchunblacklist; the extra parentheses do
        ' not change the value being serialized.
        Dim jsonstring = ConvertHelper.ToJson((New With {.openid_list = l_openid_list}))
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function
End Class

''' <summary>
''' 关注者操作器
''' </summary>
''' <remarks></remarks>
Public MustInherit Class WeChatUserController
    Inherits WeChatController

    ''' <summary>
    ''' 获取关注者详细资料 参数agentid不需要设置，该方法会自动获取
    ''' </summary>
    ''' <param name="s_userid">用户ID 企业微信为成员UserID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetUserInfo(ByVal s_userid As String) As MmsgResult
        ' Unlike the other methods in this class, this one catches any exception, whether it comes
        ' from resolving the API or from the call itself.
        Try
            Return WeChatUserApi.GetWeChatUserApi(Type).GetUserInfo(AccessToken, s_userid)
        Catch ex As Exception
            ' The exception is written to a fixed log file path before it is turned into a result.
            LogHelper.Log(ex, "c:\FoxWeChat.log")
            ' The failure is reported as a result rather than thrown: it carries ReturnCode.系统繁忙
            ' and the exception message appended to a prefix. Callers must therefore check the
            ' result instead of catching.
            Return MmsgResult.DefaultResult(ReturnCode.系统繁忙, "出错了：" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' 根据授权CODE获取此用户的ID
    ''' </summary>
    ''' <param name="s_code">授权CODE</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetOauth2UserID(ByVal s_code As String) As String

    ''' <summary>
    ''' 删除标签
    ''' </summary>
    ''' <param name="i_tagid">标签ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function DeleteTag(ByVal i_tagid As Integer) As MmsgResult
        ' This method and the tag methods that follow forward to the API object for Type with the
        ' inherited AccessToken and return its result unchanged, except where
        ' MPWeChatUserController overrides them.
        Return WeChatUserApi.GetWeChatUserApi(Type).DeleteTag(AccessToken, i_tagid)
    End Function
    ''' <summary>
    ''' 获取全部标签
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetAllTags() As MmsgResult
        Return WeChatUserApi.GetWeChatUserApi(Type).GetAllTags(AccessToken)
    End Function
    ''' <summary>
    ''' 创建标签
    ''' </summary>
    ''' <param name="s_tagname">标签名称</param>
    ''' <param name="i_tagid">标签ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CreateTag(ByVal s_tagname As String, Optional ByVal i_tagid As Integer = -1) As MmsgUserTagResult
        ' i_tagid defaults to -1 and is forwarded as is; how -1 is treated is left to the API
        ' object.
        Return WeChatUserApi.GetWeChatUserApi(Type).CreateTag(AccessToken, s_tagname, i_tagid)
    End Function
    ''' <summary>
    ''' 修改标签名称
    ''' </summary>
    ''' <param name="s_tagname">标签名称</param>
    ''' <param name="i_tagid">标签ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function UpdateTag(ByVal s_tagname As String, ByVal i_tagid As Integer) As MmsgResult
        Return WeChatUserApi.GetWeChatUserApi(Type).UpdateTag(AccessToken, s_tagname, i_tagid)
    End Function
    ''' <summary>
    ''' 获取标签下用户列表，非完整列表，需要自己循环获取
    ''' </summary>
    ''' <param name="i_tagid">标签id</param>
    ''' <param name="s_nextopenid">第一个默认拉取的OPENID，空为第一次拉取</param>
    ''' <param name="b_isAll">是否一次性获取全部,缺省=False,这时自动拉取，否则返回下一页ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetTagUserList(ByVal i_tagid As Integer, Optional ByVal s_nextopenid As String = Nothing, Optional ByVal b_isAll As Boolean = False) As MmsgResult
        ' b_isAll is accepted but never forwarded, so this base version always fetches a single
        ' page starting at s_nextopenid. MPWeChatUserController overrides the method to follow
        ' further pages.
        Return WeChatUserApi.GetWeChatUserApi(Type).GetTagUserList(AccessToken, i_tagid, s_nextopenid)
    End Function

    ''' <summary>
    ''' 给标签绑定用户 注意：企业微信端只允许绑定小于50人，需自行实现循环次数
    ''' </summary>
    ''' <param name="i_tagid">标签ID</param>
    ''' <param name="l_useridlist">企业成员ID列表，最多支持1000个</param>
    ''' <param name="l_deptidlist">部门ID列表，最多支持100个</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function AddTagUsers(ByVal i_tagid As Integer, ByVal l_useridlist As List(Of String), Optional ByVal l_deptidlist As List(Of Integer) = Nothing) As MmsgResult
        ' This base version forwards l_deptidlist. The MP override sends Nothing in its place and
        ' splits l_useridlist into batches.
        Return WeChatUserApi.GetWeChatUserApi(Type).AddTagUsers(AccessToken, i_tagid, l_useridlist, l_deptidlist)
    End Function

    ''' <summary>
    ''' 解除标签绑定的用户
    ''' </summary>
    ''' <param name="i_tagid">标签ID</param>
    ''' <param name="l_useridlist">企业成员ID列表，最多支持1000个</param>
    ''' <param name="l_deptidlist">部门ID列表，最多支持100个</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function DeleteTagUsers(ByVal i_tagid As Integer, ByVal l_useridlist As List(Of String), Optional ByVal l_deptidlist As List(Of Integer) = Nothing) As MmsgResult
        Return WeChatUserApi.GetWeChatUserApi(Type).DeleteTagUsers(AccessToken, i_tagid, l_useridlist, l_deptidlist)
    End Function

    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    ''' <summary>
    ''' 获取用户控制器
    ''' </summary>
    ''' <param name="Type">微信账号类型</param>
    ''' <param name="o_publicnoinfo">账号配置信息</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUserController(ByVal Type As ApiType, ByVal o_publicnoinfo As WeChatPublicNoInfo) As WeChatUserController
        ' ApiType.QY yields a QYWeChatUserController; every other value yields an
        ' MPWeChatUserController.
        Select Case Type
            Case ApiType.QY
                Return New QYWeChatUserController(o_publicnoinfo)
            Case Else
                Return New MPWeChatUserController(o_publicnoinfo)
        End Select
    End Function
    ''' <summary>
    ''' 获取用户授权后的资料
    ''' </summary>
    ''' <param name="s_code">CODE</param>
    ''' <param name="s_openid">OPENID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetOauth2UserInfo(ByVal s_code As String, Optional ByVal s_openid As String = Nothing) As MmsgResult
End Class

''' <summary>
''' Beyond the base contract, this class adds the user list, user remark and blacklist operations,
''' and it overrides the tag user list and tag binding methods to page through results or split
''' requests.
''' </summary>
Public Class MPWeChatUserController
    Inherits WeChatUserController

    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    ''' <summary>
    ''' Type is fixed at ApiType.MP, so the inherited tag methods reach the MP user API; several
    ''' methods below build an MPWeChatUserApi directly instead.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

    ''' <summary>
    ''' 获取所有用户的OpenID列表，因为此接口只返回最多一万个OPENID，设置自动拉取参数后方法不再返回下一页ID,此时方法可能需要更长时间运行，时间长短跟本地网络相关
    ''' </summary>
    ''' <param name="s_next_openid">第一个起始的OPENID</param>
    ''' <param name="b_isAll">是否自动拉取全部OpenID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function GetUserList(Optional s_next_openid As String = Nothing, Optional b_isAll As Boolean = False) As GetUserListResult
        Dim s_accessToken = AccessToken
        Dim api = New MPWeChatUserApi()
        Dim result = api.GetUserList(s_accessToken, s_next_openid)
        ' Without b_isAll, or when the first call fails, the first page is returned unchanged,
        ' including the next_openid a caller needs to continue from.
        If b_isAll AndAlso result.Success Then
            ' Once b_isAll is set and the first call succeeds, a second page is always requested,
            ' whatever the size of the first page.
            Dim pageResult = api.GetUserList(s_accessToken, result.next_openid) '每次返回1万条记录
            ' A page holding 10000 or more ids is treated as full, so another page is fetched from
            ' its next_openid. For example, 25000 followers arrive as pages of 10000, 10000 and
            ' 5000: the second page is appended inside the loop, and the third ends the loop.
            While pageResult.Success AndAlso pageResult.count >= 10000
                ' The list is grown once to the combined size plus two, so AddRange does not have
                ' to reallocate it step by step.
                result.data.openid.Capacity = result.data.openid.Count + pageResult.data.openid.Count + 2
                result.data.openid.AddRange(pageResult.data.openid)
                pageResult = api.GetUserList(s_accessToken, pageResult.next_openid) '继续获取下一个1万 直到剩下的不到一万
            End While
            ' The last, shorter page ends the loop and is added here.
            If pageResult.Success AndAlso pageResult.count > 0 Then result.data.openid.AddRange(pageResult.data.openid)
            ' next_openid is taken from the page that ended the loop, and count is reset to the
            ' total gathered rather than one page's count.
            result.next_openid = pageResult.next_openid  '最后返回下一页的起始OPENID
            result.count = result.data.openid.Count
        End If

        Return result
    End Function

    ''' <summary>
    ''' 获取标签下全部粉丝列表，因为微信端返回数组默认只有50人
    ''' </summary>
    ''' <param name="i_tagid"></param>
    ''' <param name="s_nextopenid"></param>
    ''' <param name="b_isAll">是否自动拉取全部</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetTagUserList(i_tagid As Integer, Optional s_nextopenid As String = Nothing, Optional b_isAll As Boolean = False) As MmsgResult
        Dim api = WeChatUserApi.GetWeChatUserApi(Type)
        Dim s_accessToken = AccessToken
        ' The cast requires the API to return an MPGetTagUserListResult; any other result type
        ' throws InvalidCastException here.
        Dim result = CType(api.GetTagUserList(s_accessToken, i_tagid, s_nextopenid), MPGetTagUserListResult)
        ' The paging and the 10000 threshold are the same as in GetUserList, but these conditions
        ' use And, which evaluates both operands every time.
        If b_isAll And result.Success Then
            Dim pageResult = CType(api.GetTagUserList(s_accessToken, i_tagid, result.next_openid), MPGetTagUserListResult) '每次返回1万条记录
            While pageResult.Success And pageResult.count >= 10000
                result.data.openid.Capacity = result.data.openid.Count + pageResult.data.openid.Count + 2
                result.data.openid.AddRange(pageResult.data.openid)
                pageResult = CType(api.GetTagUserList(s_accessToken, i_tagid, pageResult.next_openid), MPGetTagUserListResult) '继续获取下一个1万 直到剩下的不到一万
            End While
            ' The last, shorter page ends the loop and is added here.
            If pageResult.Success AndAlso pageResult.count > 0 Then result.data.openid.AddRange(pageResult.data.openid)
            result.next_openid = pageResult.next_openid
            ' count is overwritten with the total number of merged ids.
            result.count = result.data.openid.Count
        End If


        Return result

    End Function

    ''' <summary>
    ''' 因为微信端只允许绑定小于50人，自动将大于50人列表的数组进行拆分后绑定
    ''' </summary>
    ''' <param name="i_tagid">标签ID</param>
    ''' <param name="l_useridlist">企业成员ID列表，最多支持1000个</param>
    ''' <param name="l_deptidlist">部门ID列表，最多支持100个</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function AddTagUsers(i_tagid As Integer, l_useridlist As List(Of String), Optional ByVal l_deptidlist As List(Of Integer) = Nothing) As MmsgResult
        Dim api = WeChatUserApi.GetWeChatUserApi(Type)
        Dim s_accessToken = AccessToken
        Dim l_successlist As New List(Of String)

        ' A list of 50 ids or fewer goes out in one call; a longer list is sent in slices of 50.
        If l_useridlist.Count > 50 Then

            Dim l_errorresult As MmsgResult = MmsgResult.DefaultResult()
            Dim i_page As Integer = 50
            Dim l_thispagelist As New List(Of String)
            Dim i_lastindex = l_useridlist.Count - 1
            ' Example with 120 ids: i = 0, 50 and 100 give slices 0–49, 50–99 and 100–119, the
            ' last one cut short by the i_to clamp.
            For i = 0 To i_lastindex Step i_page
                ' The same list object is cleared and refilled for each slice, so a successful
                ' slice must be copied into l_successlist before the next Clear.
                l_thispagelist.Clear()
                Dim i_to = i + i_page - 1
                If i_to > i_lastindex Then i_to = i_lastindex
                For index = i To i_to
                    l_thispagelist.Add(l_useridlist(index))
                Next

                Dim pageResult As MmsgResult
                ' l_deptidlist is never sent in either branch; only user ids reach the API.
                pageResult = api.AddTagUsers(s_accessToken, i_tagid, l_thispagelist, Nothing) '因为返回为空，需要根据返回结果自定义错误信息
                If pageResult.Success Then
                    l_successlist.AddRange(l_thispagelist)
                Else
                    ' A failed slice does not stop the loop. Its starting index, its first id and
                    ' the API's ErrorMessage are appended as a new line, and later slices are
                    ' still sent.
                    l_errorresult.errmsg &= vbCrLf & "绑定标签用户出错，起始顺序=" & i & ",起始用户=" & l_thispagelist(0) & "," & pageResult.ErrorMessage
                End If
            Next
            ' Any recorded failure turns the result into UnknowError and attaches the ids that
            ' were bound. With no failure, the fresh DefaultResult is returned as it is.
            If l_errorresult.errmsg > "" Then
                l_errorresult.errcode = ReturnCode.UnknowError
                l_errorresult.ObjectValue = l_successlist
            End If
            Return l_errorresult
        Else
            ' A list of 0 to 50 ids is sent in a single call; a Nothing list has already thrown
            ' NullReferenceException at Count.
            Return api.AddTagUsers(s_accessToken, i_tagid, l_useridlist, Nothing)
        End If

    End Function
    ''' <summary>
    ''' 因为微信端只允许解绑小于50人，自动将大于50人列表的数组进行拆分后批量解绑
    ''' </summary>
    ''' <param name="i_tagid">标签ID</param>
    ''' <param name="l_useridlist">企业成员ID列表，最多支持1000个</param>
    ''' <param name="l_deptidlist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DeleteTagUsers(i_tagid As Integer, l_useridlist As List(Of String), Optional ByVal l_deptidlist As List(Of Integer) = Nothing) As MmsgResult
        Dim l_successlist As New List(Of String)
        Dim api = WeChatUserApi.GetWeChatUserApi(Type)
        Dim s_accessToken = AccessToken

        ' The slicing is the same as in AddTagUsers: ids are removed 50 at a time, failures are
        ' collected per slice, and the ids from successful slices end up in ObjectValue.
        If l_useridlist.Count > 50 Then

            Dim l_errorresult As MmsgResult = MmsgResult.DefaultResult()
            Dim i_page As Integer = 50
            Dim l_thispagelist As New List(Of String)
            Dim i_lastindex = l_useridlist.Count - 1
            For i = 0 To i_lastindex Step i_page
                l_thispagelist.Clear()
                Dim i_to = i + i_page - 1
                If i_to > i_lastindex Then i_to = i_lastindex
                For index = i To i_to
                    l_thispagelist.Add(l_useridlist(index))
                Next

                Dim pageResult As MmsgResult
                ' As in AddTagUsers, l_deptidlist is never forwarded.
                pageResult = api.DeleteTagUsers(s_accessToken, i_tagid, l_thispagelist, Nothing) '因为返回为空，需要根据返回结果自定义错误信息
                If pageResult.Success Then
                    l_successlist.AddRange(l_thispagelist)
                Else
                    l_errorresult.errmsg &= vbCrLf & "删除标签用户出错，起始顺序=" & i & ",起始用户=" & l_thispagelist(0) & "," & pageResult.ErrorMessage
                End If
            Next
            If l_errorresult.errmsg > "" Then
                l_errorresult.errcode = ReturnCode.UnknowError
                l_errorresult.ObjectValue = l_successlist
            End If

            Return l_errorresult
        Else
            Return api.DeleteTagUsers(s_accessToken, i_tagid, l_useridlist, Nothing)
        End If

    End Function

    Public Function UpdateUserRemark(ByVal s_openid As String, ByVal s_remark As String) As MmsgResult
        ' This uses a new MPWeChatUserApi directly, together with the controller's AccessToken.
        Return New MPWeChatUserApi().UpdateUserRemark(AccessToken, s_openid, s_remark)
    End Function

    Public Overrides Function GetOauth2UserInfo(ByVal s_code As String, Optional ByVal s_openid As String = Nothing) As MmsgResult
        ' The OAuth code is exchanged through the inherited GetOauth2AccessToken. The token it
        ' returns, not the controller's AccessToken, authorizes the profile request.
        Dim tokenresult As AccessToken = GetOauth2AccessToken(s_code, s_openid)
        ' A caller-supplied openid takes precedence; when it is Nothing or empty, the openid from
        ' the token result is used. IIf evaluates both branches, so tokenresult.openid is read
        ' either way.
        s_openid = IIf(String.IsNullOrEmpty(s_openid), tokenresult.openid, s_openid)
        ' The language argument is fixed at zh_CN.
        Return New MPWeChatUserApi().GetOauth2UserInfo(tokenresult.access_token, s_openid, "zh_CN")
    End Function

    Public Overrides Function GetOauth2UserID(ByVal s_code As String) As String
        ' Only the openid from the code exchange is returned; no profile is fetched.
        Return GetOauth2AccessToken(s_code, Nothing).openid
    End Function
    ''' <summary>
    ''' 获取所有黑名单
    ''' </summary>
    ''' <param name="s_begin_openid">起始OPENID，空表示从第一个开始获取</param>
    ''' <param name="b_isAll">默认自动拉取完毕 默认自动拉取，设置False返回第一页，自行循环获取</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBlacklist(Optional ByVal s_begin_openid As String = Nothing, Optional ByVal b_isAll As Boolean = False) As GetUserListResult
        ' b_isAll defaults to False, so a bare call returns just the first page; with True, pages
        ' are followed exactly as in GetUserList.
        Dim s_accessToken = AccessToken
        Dim api = New MPWeChatUserApi()
        Dim result = api.GetBlacklist(s_accessToken, s_begin_openid)
        If b_isAll And result.Success Then
            Dim pageResult = api.GetBlacklist(s_accessToken, result.next_openid) '每次返回1万条记录
            ' Pages of 10000 or more ids keep the loop going; the first shorter page is appended
            ' after it.
            While pageResult.Success And pageResult.count >= 10000
                result.data.openid.Capacity = result.data.openid.Count + pageResult.data.openid.Count + 2
                result.data.openid.AddRange(pageResult.data.openid)
                pageResult = api.GetBlacklist(s_accessToken, pageResult.next_openid) '继续获取下一个1万 直到剩下的不到一万
            End While
            ' The last, shorter page ends the loop and is added here.
            If pageResult.Success AndAlso pageResult.count > 0 Then result.data.openid.AddRange(pageResult.data.openid)
            result.next_openid = pageResult.next_openid
            result.count = result.data.openid.Count
        End If
        Return result
    End Function

    ''' <summary>
    ''' 批量拉黑用户
    ''' </summary>
    ''' <param name="l_openid_list">OPENIDLIST 由函数自动拆分 循环运行 自动累加后返回所有成功处理的列表。可以传入大于50的 OPENID,自己实现循环</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BatchBlacklist(ByVal l_openid_list As List(Of String)) As MmsgResult
        Dim api = New MPWeChatUserApi()
        Dim s_accessToken = AccessToken
        Dim l_sucesslist As New List(Of String)
        ' Batches here hold 20 ids, smaller than the 50 used for tags. For example, 45 ids are
        ' sent as 0–19, 20–39 and 40–44.
        Dim i_onepagecount As Integer = 20

        If l_openid_list.Count > i_onepagecount Then

            Dim l_errorresult As MmsgResult = MmsgResult.DefaultResult()
            Dim l_thispagelist As New List(Of String)
            Dim i_lastindex = l_openid_list.Count - 1
            For i = 0 To i_lastindex Step i_onepagecount
                l_thispagelist.Clear()
                Dim i_to = i + i_onepagecount - 1
                If i_to > i_lastindex Then i_to = i_lastindex
                For index = i To i_to
                    l_thispagelist.Add(l_openid_list(index))
                Next

                Dim pageResult As MmsgResult
                ' Each batch is sent separately; a failed batch adds a line to errmsg and the loop
                ' carries on.
                pageResult = api.BatchBlacklist(s_accessToken, l_thispagelist) '因为返回为空，需要根据返回结果自定义错误信息
                If pageResult.Success Then
                    l_sucesslist.AddRange(l_thispagelist)
                Else
                    l_errorresult.errmsg &= vbCrLf & "拉黑用户出错，起始顺序=" & i & ",起始用户=" & l_thispagelist(0) & "," & pageResult.ErrorMessage
                End If
            Next
            ' On any failure the result becomes UnknowError, with the ids from successful batches
            ' in ObjectValue; otherwise the untouched DefaultResult is returned.
            If l_errorresult.errmsg > "" Then
                l_errorresult.errcode = ReturnCode.UnknowError
                l_errorresult.ObjectValue = l_sucesslist
            End If
            Return l_errorresult
        Else
            ' A list of 20 ids or fewer, including an empty list, goes out in one direct call.
            Return api.BatchBlacklist(s_accessToken, l_openid_list)
        End If

    End Function
    ''' <summary>
    ''' 批量取消拉黑用户
    ''' </summary>
    ''' <param name="l_openid_list">OPENIDLIST 由函数自动拆分 循环运行 自动累加后返回所有成功处理的列表。可以传入大于50的 OPENID,自己实现循环</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BatchUnBlacklist(ByVal l_openid_list As List(Of String)) As MmsgResult
        Dim api = New MPWeChatUserApi()
        Dim s_accessToken = AccessToken
        Dim l_sucesslist As New List(Of String)

        Dim i_onepagecount As Integer = 20

        ' The 20-id batching and error collection are the same as in BatchBlacklist, but each
        ' batch calls BatchUnBlacklist.
        If l_openid_list.Count > i_onepagecount Then

            Dim l_errorresult As MmsgResult = MmsgResult.DefaultResult()
            Dim l_thispagelist As New List(Of String)
            Dim i_lastindex = l_openid_list.Count - 1
            For i = 0 To i_lastindex Step i_onepagecount
                l_thispagelist.Clear()
                Dim i_to = i + i_onepagecount - 1
                If i_to > i_lastindex Then i_to = i_lastindex
                For index = i To i_to
                    l_thispagelist.Add(l_openid_list(index))
                Next

                Dim pageResult As MmsgResult
                pageResult = api.BatchUnBlacklist(s_accessToken, l_thispagelist) '因为返回为空，需要根据返回结果自定义错误信息
                If pageResult.Success Then
                    l_sucesslist.AddRange(l_thispagelist)
                Else
                    l_errorresult.errmsg &= vbCrLf & "拉黑用户出错，起始顺序=" & i & ",起始用户=" & l_thispagelist(0) & "," & pageResult.ErrorMessage
                End If
            Next
            ' ObjectValue holds only ids from batches that succeeded. An id from a failed batch
            ' appears nowhere in the result except through that batch's start index and first id
            ' in errmsg.
            If l_errorresult.errmsg > "" Then
                l_errorresult.errcode = ReturnCode.UnknowError
                l_errorresult.ObjectValue = l_sucesslist
            End If
            Return l_errorresult
        Else
            Return api.BatchUnBlacklist(s_accessToken, l_openid_list)
        End If

    End Function
End Class

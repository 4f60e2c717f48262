''' <summary>
''' 企业微信用户与组织相关操作
''' </summary>
Public Class QYWeChatUserController
    Inherits WeChatUserController

    ''' <summary>
    ''' Passes the account info to the base class, whose AccessToken property every method here
    ''' reads.
    ''' </summary>
    Public Sub New(ByVal o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub

    ''' <summary>
    ''' Reports the enterprise API kind; AddTagUsers passes it to WeChatUserApi.GetWeChatUserApi to
    ''' pick its API object.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property

#Region "部门相关"

    ''' <summary>
    ''' 创建部门
    ''' </summary>
    Public Function CreateDepartment(ByVal s_deptname As String, ByVal i_parentid As Integer, Optional ByVal i_order As Integer = -1, Optional ByVal i_id As Integer = 0) As CreateDepartmentResult
        ' Each wrapper here builds a fresh QYWeChatUserApi and passes Me.AccessToken with the
        ' arguments unchanged, so optional defaults such as i_order = -1 and i_id = 0 reach the
        ' API as given.
        Return New QYWeChatUserApi().CreateDepartment(Me.AccessToken, s_deptname, i_parentid, i_order, i_id)
    End Function

    ''' <summary>
    ''' 更新部门
    ''' </summary>
    Public Function UpdateDepartment(ByVal i_id As Integer, Optional ByVal s_deptname As String = Nothing, Optional ByVal i_parentid As Integer = 0, Optional ByVal i_order As Integer = -1) As MmsgResult
        Return New QYWeChatUserApi().UpdateDepartment(Me.AccessToken, i_id, s_deptname, i_parentid, i_order)
    End Function

    ''' <summary>
    ''' 删除部门
    ''' </summary>
    Public Function DeleteDepartment(ByVal i_id As Integer) As MmsgResult
        Return New QYWeChatUserApi().DeleteDepartment(Me.AccessToken, i_id)
    End Function

    ''' <summary>
    ''' 获取部门列表
    ''' </summary>
    Public Function GetDepartmentList(Optional ByVal i_id As Integer = 1) As GetDepartmentListResult
        ' Defaults to department 1 when no ID is given.
        Return New QYWeChatUserApi().GetDepartmentList(Me.AccessToken, i_id)
    End Function

#End Region

#Region "用户相关"

    ''' <summary>
    ''' 创建成员
    ''' </summary>
    Public Function CreateUser(ByVal s_userinfojson As String) As MmsgResult
        Return New QYWeChatUserApi().CreateUser(Me.AccessToken, s_userinfojson)
    End Function

    ''' <summary>
    ''' 更新成员
    ''' </summary>
    Public Function UpdateUser(ByVal s_userinfojson As String) As MmsgResult
        Return New QYWeChatUserApi().UpdateUser(Me.AccessToken, s_userinfojson)
    End Function

    ''' <summary>
    ''' 删除成员
    ''' </summary>
    Public Function DeleteUser(ByVal s_userid As String) As MmsgResult
        Return New QYWeChatUserApi().DeleteUser(Me.AccessToken, s_userid)
    End Function

    ''' <summary>
    ''' 批量删除成员，每次最多200个
    ''' </summary>
    Public Function BatchDeleteUser(ByVal l_userid As List(Of String)) As MmsgResult
        ' Splits the id list into calls of at most 200 ids each. A list of 200 or fewer goes out
        ' in one call, and that call's result is returned unchanged.
        Dim o As New QYWeChatUserApi
        ' The token is read once and reused for every chunk.
        Dim s As String = Me.AccessToken
        Dim l_done As New List(Of String)
        Dim i_pagesize As Integer = 200
        If l_userid.Count > i_pagesize Then
            Dim r As MmsgResult = MmsgResult.DefaultResult()
            Dim l_part As New List(Of String)
            ' Worked example: 450 ids give i_last 449 and i_start 0, 200, 400. The chunks cover
            ' 0-199, 200-399 and 400-449, with the last one clipped to i_last.
            Dim i_last As Integer = l_userid.Count - 1
            For i_start As Integer = 0 To i_last Step i_pagesize
                ' l_part is reused for each chunk; successful ids are copied into l_done before
                ' the next Clear empties it.
                l_part.Clear()
                Dim i_end As Integer = i_start + i_pagesize - 1
                If i_end > i_last Then
                    i_end = i_last
                End If
                Dim r_part As MmsgResult
                For i As Integer = i_start To i_end
                    l_part.Add(l_userid(i))
                Next
                r_part = o.BatchDeleteUser(s, l_part)
                ' A failed chunk does not stop the loop. It appends a line naming the chunk's
                ' start index, its first id and the API message, and its ids are left out of
                ' l_done.
                If r_part.Success Then
                    l_done.AddRange(l_part)
                Else
                    r.errmsg &= vbCrLf & "拉黑用户出错，起始顺序=" & i_start & ",起始用户=" & l_part(0) & "," & r_part.ErrorMessage
                End If
            Next
            ' VB's > on strings treats Nothing as empty, so this holds when errmsg is non-empty,
            ' as after any failed chunk. The result then carries UnknowError and the list of ids
            ' that were deleted.
            If r.errmsg > "" Then
                r.errcode = ReturnCode.UnknowError
                r.ObjectValue = l_done
            End If
            Return r
        Else
            Return o.BatchDeleteUser(s, l_userid)
        End If
    End Function

    ''' <summary>
    ''' 获取部门成员
    ''' </summary>
    Public Function GetDepartmentUserList(ByVal i_department_id As Integer, Optional ByVal s_fetch_child As String = "1", Optional ByVal s_status As String = "0") As GetDepartmentUserListResult
        Return New QYWeChatUserApi().GetDepartmentUserList(Me.AccessToken, i_department_id, s_fetch_child, s_status)
    End Function

    ''' <summary>
    ''' 获取部门成员（详情）
    ''' </summary>
    Public Function GetDepartmentUserDetailList(ByVal i_department_id As Integer, Optional ByVal s_fetch_child As String = "1", Optional ByVal s_status As String = "0") As GetDepartmentUserDetailListResult
        Return New QYWeChatUserApi().GetDepartmentUserDetailList(Me.AccessToken, i_department_id, s_fetch_child, s_status)
    End Function

#End Region

#Region "异步批量接口"

    ''' <summary>
    ''' 增量更新成员
    ''' </summary>
    Public Function BatchSynUser(ByVal s_media_id As String, Optional ByVal s_url As String = Nothing, Optional ByVal s_token As String = Nothing, Optional ByVal s_encodingaeskey As String = Nothing) As BatchJobResult
        Return New QYWeChatUserApi().BatchSynUser(Me.AccessToken, s_media_id, s_url, s_token, s_encodingaeskey)
    End Function

    ''' <summary>
    ''' 全量覆盖成员
    ''' </summary>
    Public Function BatchReplaceUser(ByVal s_media_id As String, Optional ByVal s_url As String = Nothing, Optional ByVal s_token As String = Nothing, Optional ByVal s_encodingaeskey As String = Nothing) As BatchJobResult
        Return New QYWeChatUserApi().BatchReplaceUser(Me.AccessToken, s_media_id, s_url, s_token, s_encodingaeskey)
    End Function

    ''' <summary>
    ''' 全量覆盖部门
    ''' </summary>
    Public Function BatchReplaceDepartment(ByVal s_media_id As String, Optional ByVal s_url As String = Nothing, Optional ByVal s_token As String = Nothing, Optional ByVal s_encodingaeskey As String = Nothing) As BatchJobResult
        Return New QYWeChatUserApi().BatchReplaceDepartment(Me.AccessToken, s_media_id, s_url, s_token, s_encodingaeskey)
    End Function

    ''' <summary>
    ''' 获取异步任务结果
    ''' </summary>
    Public Function GetBatchJobInfo(ByVal s_jobid As String) As GetBatchJobResult
        Return New QYWeChatUserApi().GetBatchJobInfo(Me.AccessToken, s_jobid)
    End Function

#End Region

#Region "成员ID与UserID转换"

    ''' <summary>
    ''' 获取用户信息
    ''' </summary>
    Public Overrides Function GetOauth2UserInfo(ByVal s_code As String, Optional ByVal s_openid As String = Nothing) As MmsgResult
        ' The language is fixed to zh_CN; the result is whatever MmsgResult subtype the API
        ' returns.
        Return New QYWeChatUserApi().GetOauth2UserInfo(Me.AccessToken, s_code, "zh_CN")
    End Function

    ''' <summary>
    ''' 获取用户ID
    ''' </summary>
    Public Overrides Function GetOauth2UserID(ByVal s_code As String) As String
        ' Casts the API result with CType. A result that is not a QYGetOauth2UserInfo raises
        ' InvalidCastException, and a Nothing result raises NullReferenceException on .ID.
        Return CType(New QYWeChatUserApi().GetOauth2UserInfo(Me.AccessToken, s_code, "zh_CN"), QYGetOauth2UserInfo).ID
    End Function

    ''' <summary>
    ''' userid转成openid
    ''' </summary>
    Public Function UserIDConvertToOpenID(ByVal s_userid As String, ByVal i_agentid As Integer) As GetConvertToOpenIDResult
        Return New QYWeChatUserApi().UserIDConvertToOpenID(Me.AccessToken, s_userid, i_agentid)
    End Function

    ''' <summary>
    ''' openid转成userid
    ''' </summary>
    Public Function OpenIDConvertToUserID(ByVal s_access_token As String, ByVal s_openid As String) As QYGetUserResult
        Return New QYWeChatUserApi().OpenIDConvertToUserID(Me.AccessToken, s_openid)
    End Function

#End Region

    ''' <summary>
    ''' 增加标签成员，用户每次最多1000个，部门每次最多100个
    ''' </summary>
    Public Overrides Function AddTagUsers(ByVal i_tagid As Integer, ByVal l_useridlist As List(Of String), Optional ByVal l_deptidlist As List(Of Integer) = Nothing) As MmsgResult
        ' Picks the API object for this controller's Type rather than constructing QYWeChatUserApi
        ' directly.
        Dim api As WeChatUserApi = WeChatUserApi.GetWeChatUserApi(Me.Type)
        Dim s_accessToken As String = Me.AccessToken
        ' Splitting starts only when users exceed 1000 or departments exceed 100; otherwise both
        ' lists go in one call below. Once split, users and departments are always sent in
        ' separate calls, even the list that is under its limit.
        If (l_useridlist IsNot Nothing AndAlso l_useridlist.Count > 1000) OrElse (l_deptidlist IsNot Nothing AndAlso l_deptidlist.Count > 100) Then
            Dim result As MmsgResult = MmsgResult.DefaultResult()
            ' Maps the keys 用户 and 部门 to the ids of that kind whose calls succeeded, with
            ' departments as strings. It becomes ObjectValue when anything failed.
            Dim d_done As New Dictionary(Of String, List(Of String))
            If l_useridlist IsNot Nothing Then
                If l_useridlist.Count > 1000 Then
                    Dim l_done As New List(Of String)
                    Dim i_pagesize As Integer = 1000
                    Dim l_part As New List(Of String)(1000)
                    Dim i_last As Integer = l_useridlist.Count - 1
                    ' Same chunking as BatchDeleteUser with a page of 1000: 2500 users give chunks
                    ' 0-999, 1000-1999 and 2000-2499, each sent with a Nothing department list.
                    For i_start As Integer = 0 To i_last Step i_pagesize
                        l_part.Clear()
                        Dim i_end As Integer = i_start + i_pagesize - 1
                        If i_end > i_last Then
                            i_end = i_last
                        End If
                        For i As Integer = i_start To i_end
                            l_part.Add(l_useridlist(i))
                        Next
                        Dim r_part As MmsgResult = api.AddTagUsers(s_accessToken, i_tagid, l_part, Nothing)
                        If r_part.Success Then
                            l_done.AddRange(l_part)
                        Else
                            result.errmsg &= vbCrLf & "绑定标签用户出错，起始顺序=" & i_start & ",起始用户=" & l_part(0) & "," & r_part.ErrorMessage
                        End If
                    Next
                    ' Only user errors can be in errmsg at this point because users are handled
                    ' first. This records the successful user ids when some user chunk failed and
                    ' at least one succeeded.
                    If result.errmsg > "" AndAlso l_done.Count > 0 Then
                        d_done.Add("用户", l_done)
                    End If
                Else
                    ' A user list within the limit goes in one call. If CheckError returns True,
                    ' its message is appended and an empty user list is recorded.
                    Dim r_user As MmsgResult = api.AddTagUsers(s_accessToken, i_tagid, l_useridlist, Nothing)
                    If r_user.CheckError() Then
                        result.errmsg &= vbCrLf & r_user.ErrorMessage
                        d_done.Add("用户", New List(Of String))
                    End If
                End If
            End If
            If l_deptidlist IsNot Nothing Then
                Dim l_done As New List(Of String)
                ' b_failed tracks department failures alone, since errmsg may already hold user
                ' errors and could not tell them apart.
                Dim b_failed As Boolean = False
                ' With a page of 100, 250 departments give chunks 0-99, 100-199 and 200-249, each
                ' sent with a Nothing user list.
                If l_deptidlist.Count > 100 Then
                    Dim i_pagesize As Integer = 100
                    Dim i_last As Integer = l_deptidlist.Count - 1
                    Dim l_part As New List(Of Integer)(100)
                    For i_start As Integer = 0 To i_last Step i_pagesize
                        l_part.Clear()
                        Dim i_end As Integer = i_start + i_pagesize - 1
                        If i_end > i_last Then
                            i_end = i_last
                        End If
                        Dim r_part As MmsgResult
                        For i As Integer = i_start To i_end
                            l_part.Add(l_deptidlist(i))
                        Next
                        r_part = api.AddTagUsers(s_accessToken, i_tagid, Nothing, l_part)
                        If r_part.Success Then
                            ' Department ids become strings so both kinds fit in the same
                            ' Dictionary(Of String, List(Of String)).
                            l_done.AddRange(l_part.ConvertAll(Of String)(Function(i_dept) CStr(i_dept)))
                        Else
                            b_failed = True
                            result.errmsg &= vbCrLf & "绑定标签部门出错，起始顺序=" & i_start & ",起始部门=" & l_part(0) & "," & r_part.ErrorMessage
                        End If
                    Next
                    If b_failed AndAlso l_done.Count > 0 Then
                        d_done.Add("部门", l_done)
                    End If
                Else
                    ' A department list within the limit goes in one call; on error its message is
                    ' appended and an empty department list is recorded.
                    Dim r_dept As MmsgResult = api.AddTagUsers(s_accessToken, i_tagid, Nothing, l_deptidlist)
                    If r_dept.CheckError() Then
                        result.errmsg &= vbCrLf & r_dept.ErrorMessage
                        d_done.Add("部门", New List(Of String))
                    End If
                End If
            End If
            ' Any appended error text marks the whole result UnknowError and attaches d_done. When
            ' nothing failed, the DefaultResult is returned as built.
            If result.errmsg > "" Then
                result.errcode = ReturnCode.UnknowError
                result.ObjectValue = d_done
            End If
            Return result
        Else
            ' Neither list is over its limit, so one call carries both; either may be Nothing.
            Return api.AddTagUsers(s_accessToken, i_tagid, l_useridlist, l_deptidlist)
        End If
    End Function

End Class

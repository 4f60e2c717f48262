' Wraps the enterprise WeChat REST endpoints on qyapi.weixin.qq.com for users, tags, departments,
' members and batch jobs. Every method follows the same path: it puts the caller's access token
' into the URL, builds a JSON body from an anonymous object with ConvertHelper.ToJson when the
' call is a POST, and sends it through RequestUtility.HttpGet or HttpPost. It then turns the reply
' into a typed result with ConvertHelper.FromJson. The class keeps no state between calls, so
' methods can be called in any order. Optional values are kept out of request bodies by choosing
' between several anonymous-object shapes, guided by sentinel defaults such as -1 and 0.
Imports System.Text
Imports Newtonsoft.Json
Imports System.Security.Cryptography

''' <summary>
''' 用户管理接口实现
''' </summary>
Friend Class QYWeChatUserApi
    Inherits WeChatUserApi

    ''' <summary>
    ''' Reports ApiType.QY for this implementation of WeChatUserApi; every URL built in this class
    ''' points at the qyapi host.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property


    ''' <summary>
    ''' 获取用户基本信息
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_userid"></param>
    ''' <returns></returns>
    Public Overrides Function GetUserInfo(ByVal s_access_token As String, ByVal s_userid As String) As MmsgResult
        ' Sends a GET to user/get with the token and userid in the query string, decodes the reply
        ' as UTF-8 and parses it as QYGetUserResult, returned through the wider MmsgResult type.
        Return ConvertHelper.FromJson(Of QYGetUserResult)(RequestUtility.HttpGet(String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/get?access_token={0}&userid={1}", s_access_token, s_userid, Language), System.Text.Encoding.UTF8))

    End Function

    ''' <summary>
    ''' 获取用户基本信息(默认中文)，通过网页授权的access_token和code。通过成员授权获取到的信息，不包含uin字段
    ''' </summary>
    ''' <param name="s_access_token">网页授权接口调用凭证</param>
    ''' <param name="s_openid_or_code">用户的openid和code</param>
    ''' <param name="s_lang">可选，语言版本，zh_CN 简体，en 英语，默认为zh-CN</param>
    ''' <returns></returns>
    Public Overrides Function GetOauth2UserInfo(ByVal s_access_token As String, ByVal s_openid_or_code As String, Optional ByVal s_lang As String = "zh_CN") As MmsgResult
        ' The URL carries only access_token and code, with s_openid_or_code placed in the code
        ' parameter; the reply is parsed as QYGetOauth2UserInfo.
        Return ConvertHelper.FromJson(Of QYGetOauth2UserInfo)(RequestUtility.HttpGet(String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/getuserinfo?access_token={0}&code={1}", s_access_token, s_openid_or_code), System.Text.Encoding.UTF8))
    End Function

#Region "标签管理"

    ''' <summary>
    ''' 创建标签
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_tagpname">标签名称</param>
    ''' <param name="i_tagid">标签id，整型，非必须，不填系统自动创建</param>
    ''' <returns></returns>
    Public Overrides Function CreateTag(ByVal s_access_token As String, ByVal s_tagpname As String, Optional ByVal i_tagid As Integer = -1) As MmsgUserTagResult
        ' The token travels in the query string while the tag data goes in the POST body built
        ' below.
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/tag/create?access_token={0}", s_access_token)
        ' Default body holds only tagname, used while i_tagid keeps its -1 default.
        Dim param As String = ConvertHelper.ToJson(New With {.tagname = s_tagpname}, False)
        ' -1 means "no id given", so any value from 0 up is sent. For example, i_tagid 0 yields a
        ' body with tagname and tagid 0, while the default -1 leaves tagid out.
        If i_tagid > -1 Then
            ''传了标签Id使用里面的标签名称
            param = ConvertHelper.ToJson(New With {.tagname = s_tagpname, .tagid = i_tagid}, False)
        End If

        ' POSTs the body, passing ReadOnlyValues.WebTimeOut (10000) and the literal "nothing" to
        ' HttpPost, and parses the reply as MmsgUserTagResult.
        Return ConvertHelper.FromJson(Of MmsgUserTagResult)(RequestUtility.HttpPost(url, param, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function

    ''' <summary>
    ''' 更新标签名
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_tagname">修改后的标签名</param>
    ''' <param name="i_tagid">标签Id</param>
    ''' <returns></returns>
    Public Overrides Function UpdateTag(ByVal s_access_token As String, ByVal s_tagname As String, ByVal i_tagid As Integer) As MmsgResult
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/tag/update?access_token={0}", s_access_token)
        ' i_tagid is turned into a string before serialization, so tagid goes into the JSON as a
        ' string value next to the new tagname.
        Dim param As String = ConvertHelper.ToJson(New With {.tagid = i_tagid.ToString, .tagname = s_tagname}, False)
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(url, param, ReadOnlyValues.WebTimeOut, "nothing"))

    End Function

    ''' <summary>
    ''' 删除标签
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="i_id">标签Id</param>
    ''' <returns></returns>
    Public Overrides Function DeleteTag(ByVal s_access_token As String, ByVal i_id As Integer) As MmsgResult
        ' Deleting a tag is a GET with tagid in the query; the encoding argument here is Nothing,
        ' whereas the member and department GETs pass UTF8.
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpGet(String.Format("https://qyapi.weixin.qq.com/cgi-bin/tag/delete?access_token={0}&tagid={1}", s_access_token, i_id), Nothing))
    End Function

    ''' <summary>
    '''  获取标签列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <returns></returns>
    Public Overrides Function GetAllTags(ByVal s_access_token As String) As MmsgResult
        ' Lists all tags with a GET that carries only the token; the reply is parsed as
        ' MmsgGetQyUserTagsResult.
        Return ConvertHelper.FromJson(Of MmsgGetQyUserTagsResult)(RequestUtility.HttpGet(String.Format("https://qyapi.weixin.qq.com/cgi-bin/tag/list?access_token={0}", s_access_token), Nothing))
    End Function

    ''' <summary>
    '''  获取标签下成员列表
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="i_tagid">标签Id</param>
    ''' <param name="s_nextopenid">第一个拉取的OPENID，不填默认从头开始拉取  无此参数 企业微信</param>
    ''' <returns></returns>
    Public Overrides Function GetTagUserList(ByVal s_access_token As String, ByVal i_tagid As Integer, Optional ByVal s_nextopenid As String = Nothing) As MmsgResult
        ' Only access_token and tagid go into the query; the reply is parsed as GetTagUsersResult.
        Return ConvertHelper.FromJson(Of GetTagUsersResult)(RequestUtility.HttpGet(String.Format("https://qyapi.weixin.qq.com/cgi-bin/tag/get?access_token={0}&tagid={1}", s_access_token, i_tagid), Nothing))
    End Function

    ''' <summary>
    ''' 增加标签成员
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="i_tagid">标签Id</param>
    ''' <param name="l_useridlist">用户列表</param>
    ''' <param name="l_deptidlist">部门列表</param>
    ''' <returns></returns>
    Public Overrides Function AddTagUsers(ByVal s_access_token As String, ByVal i_tagid As Integer, ByVal l_useridlist As System.Collections.Generic.List(Of String), Optional ByVal l_deptidlist As System.Collections.Generic.List(Of Integer) = Nothing) As MmsgResult
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/tag/addtagusers?access_token={0}", s_access_token)
        ' Both lists are serialized as passed. When l_deptidlist keeps its Nothing default,
        ' ConvertHelper.ToJson decides how partylist is written, since no list is substituted
        ' here.
        Dim param As String = ConvertHelper.ToJson(New With {.tagid = i_tagid, .userlist = l_useridlist, .partylist = l_deptidlist}, False)
        ' The reply is parsed as QyTagUsersResult rather than the plain MmsgResult.
        Return ConvertHelper.FromJson(Of QyTagUsersResult)(RequestUtility.HttpPost(url, param, ReadOnlyValues.WebTimeOut, "nothing"))

    End Function

    ''' <summary>
    ''' 删除标签成员
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="i_tagid">标签Id</param>
    ''' <param name="l_useridlist">用户Id列表</param>
    ''' <param name="l_deptidlist">部门Id列表</param>
    ''' <returns></returns>
    Public Overrides Function DeleteTagUsers(ByVal s_access_token As String, ByVal i_tagid As Integer, ByVal l_useridlist As System.Collections.Generic.List(Of String), Optional ByVal l_deptidlist As System.Collections.Generic.List(Of Integer) = Nothing) As MmsgResult
        ' Replaces a missing department list with an empty one so its Count can be read below.
        If l_deptidlist Is Nothing Then
            l_deptidlist = New List(Of Integer)
        End If

        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/tag/deltagusers?access_token={0}", s_access_token)
        Dim param As String
        ' l_useridlist must not be Nothing because its Count is read. The user list is checked
        ' first, so when both lists are empty the body holds tagid and an empty partylist.
        ' Example: no users and departments [3] gives tagid plus partylist [3].
        If l_useridlist.Count = 0 Then
            '只提交部门Id
            param = ConvertHelper.ToJson(New With {.tagid = i_tagid, .partylist = l_deptidlist}, False)
        ElseIf l_deptidlist.Count = 0 Then
            '只删除userlist
            param = ConvertHelper.ToJson(New With {.tagid = i_tagid, .userlist = l_useridlist}, False)

        Else
            ' Reached only when both lists are non-empty, so tagid, userlist and partylist are all
            ' sent.
            param = ConvertHelper.ToJson(New With {.tagid = i_tagid, .userlist = l_useridlist, .partylist = l_deptidlist}, False)
        End If
        ' The reply is parsed as QyTagUsersResult, the same type AddTagUsers uses.
        Return ConvertHelper.FromJson(Of QyTagUsersResult)(RequestUtility.HttpPost(url, param, ReadOnlyValues.WebTimeOut, "nothing"))

    End Function


#End Region

#Region "部分相关"
    ''' <summary>
    ''' 创建部门，如果部门的名称或者部门ID重复，返回创建部门失败，返回错误码是46008
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_deptname">部门名称，长度限制：32个字节，字符编码支持UTF-8</param>
    ''' <param name="i_parentid">父部门id</param>
    ''' <param name="i_order">在父部门中的次序值，次序值小的排列在上面，购置默认值为10000.[可选]</param>
    ''' <param name="i_id">指定部门id，[可选]</param>
    ''' <returns></returns>
    Public Function CreateDepartment(ByVal s_access_token As String, ByVal s_deptname As String, ByVal i_parentid As Integer, Optional ByVal i_order As Integer = -1, Optional ByVal i_id As Integer = 0) As CreateDepartmentResult
        ' The token goes in the URL; name, parent and the optional order and id go in the body
        ' chosen below.
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/department/create?access_token={0}", s_access_token)

        Dim s_param As String
        ' An i_id of 0 (the default) or below leaves id out of the body; only a positive value is
        ' sent.
        If i_id > 0 Then
            ' -1 marks "no order", so 0 and above are sent. Example: name "Sales", parent 1, order
            ' 5, id 0 takes the outer Else and the inner If, giving name, parentid and order.
            If i_order > -1 Then
                s_param = ConvertHelper.ToJson(New With {.name = s_deptname, .parentid = i_parentid, .order = i_order, .id = i_id}, False)
            Else
                s_param = ConvertHelper.ToJson(New With {.name = s_deptname, .parentid = i_parentid, .id = i_id}, False)
            End If
        Else
            If i_order > -1 Then
                s_param = ConvertHelper.ToJson(New With {.name = s_deptname, .parentid = i_parentid, .order = i_order}, False)
            Else
                s_param = ConvertHelper.ToJson(New With {.name = s_deptname, .parentid = i_parentid}, False)
            End If

        End If
        ' The reply is parsed as CreateDepartmentResult.
        Return ConvertHelper.FromJson(Of CreateDepartmentResult)(RequestUtility.HttpPost(url, s_param, ReadOnlyValues.WebTimeOut, "nothing"))

    End Function

    ''' <summary>
    ''' 更新部门
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="i_id">部门id</param>
    ''' <param name="s_deptname">更新的部门名称</param>
    ''' <param name="i_parentid">更新的父部门id</param>
    ''' <param name="i_order">在父部门中的次序值。次序值小的排列在上面，购置默认值为10000.[可选]</param>
    ''' <returns></returns>
    Public Function UpdateDepartment(ByVal s_access_token As String, ByVal i_id As Integer, Optional ByVal s_deptname As String = Nothing, Optional ByVal i_parentid As Integer = 0, Optional ByVal i_order As Integer = -1) As MmsgResult
        ' Returns a locally built error result, with no HTTP call, when nothing would change. An
        ' empty-string name is not Nothing, so it passes this check and is sent.
        If s_deptname Is Nothing AndAlso i_parentid = 0 AndAlso i_order <= -1 Then
            Return MmsgResult.DefaultResult(ReturnCode.不合法的参数, "部门名称、父部门Id和次序值不能同时为空！")
        Else
            Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/department/update?access_token={0}", s_access_token)
            Dim s_param As String
            ' Picks one of seven body shapes. id is always included; name only when it is not
            ' Nothing; parentid only when positive; order only when above -1.
            If s_deptname IsNot Nothing Then
                If i_parentid > 0 Then
                    If i_order > -1 Then
                        s_param = ConvertHelper.ToJson(New With {.id = i_id, .name = s_deptname, .parentid = i_parentid, .order = i_order}, False)
                    Else
                        s_param = ConvertHelper.ToJson(New With {.id = i_id, .name = s_deptname, .parentid = i_parentid}, False)
                    End If
                Else
                    If i_order > -1 Then
                        s_param = ConvertHelper.ToJson(New With {.id = i_id, .name = s_deptname, .order = i_order}, False)
                    Else
                        s_param = ConvertHelper.ToJson(New With {.id = i_id, .name = s_deptname}, False)
                    End If
                End If
            Else
                If i_parentid > 0 Then
                    If i_order > -1 Then
                        s_param = ConvertHelper.ToJson(New With {.id = i_id, .parentid = i_parentid, .order = i_order}, False)
                    Else
                        s_param = ConvertHelper.ToJson(New With {.id = i_id, .parentid = i_parentid}, False)
                    End If
                Else
                    ' Reached with no name and a non-positive parent id. When i_parentid is 0, the
                    ' guard above ensures i_order here is at least 0.
                    s_param = ConvertHelper.ToJson(New With {.id = i_id, .order = i_order}, False)
                End If

            End If

            ' Every path that gets past the guard ends in this single POST to department/update.
            Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(url, s_param, ReadOnlyValues.WebTimeOut, "nothing"))
        End If
    End Function

    ''' <summary>
    ''' 删除部门
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="i_id">部门id。注意，不能删除根部门；不能删除含有子部门、成员的部门。</param>
    ''' <returns></returns>
    Public Function DeleteDepartment(ByVal s_access_token As String, ByVal i_id As Integer) As MmsgResult
        ' Deleting a department is a GET with the department id in the query string.
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/department/delete?access_token={0}&id={1}", s_access_token, i_id)
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpGet(url, Encoding.UTF8))
    End Function

    ''' <summary>
    ''' 获取部门列表
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="i_id">部门id。获取指定部门及其下的子部门。id 为空或不存在时，则获取全量组织架构。</param>
    ''' <returns></returns>
    Public Function GetDepartmentList(ByVal s_access_token As String, ByVal i_id As Integer) As GetDepartmentListResult
        ' i_id is always written into the query, so 0 goes out as id=0 rather than the parameter
        ' being left out.
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/department/list?access_token={0}&id={1}", s_access_token, i_id)
        Return ConvertHelper.FromJson(Of GetDepartmentListResult)(RequestUtility.HttpGet(url, Encoding.UTF8))
    End Function

#End Region

#Region "成员管理"

    ''' <summary>
    ''' 创建成员
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_userinfojson">{ "userid": "zhangsan","name": "张三", "department": [1, 2],"position": "后台工程师", "gender": 1,"weixinid": "zhangsan4dev"}</param>
    ''' <returns></returns>
    Public Function CreateUser(ByVal s_access_token As String, ByVal s_userinfojson As String) As MmsgResult
        ' Posts the caller's JSON string unchanged. Nothing here checks its content, so the caller
        ' must supply the member fields shown in the parameter doc.
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/create?access_token={0}", s_access_token), s_userinfojson, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function
    ''' <summary>
    ''' 更新成员
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_userinfojson">必须参数:用户id="userid": "zhangsan",更新其他参数
    '''  "name": "李四",
    '''  "department": [1, 2],
    '''    "position": "后台工程师",
    '''    "gender": 1, 
    '''    "weixinid": "lisifordev",
    '''    "enable": 1</param>
    ''' <returns></returns>
    Public Function UpdateUser(ByVal s_access_token As String, ByVal s_userinfojson As String) As MmsgResult
        ' Same pattern as CreateUser: the caller's JSON, which must include userid, is posted as
        ' is to user/update.
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/update?access_token={0}", s_access_token), s_userinfojson, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function
    ''' <summary>
    ''' 删除成员
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_userid">员工UserID。对应管理端的帐号</param>
    ''' <returns></returns>
    Public Function DeleteUser(ByVal s_access_token As String, ByVal s_userid As String) As MmsgResult
        ' Deleting one member is a GET with userid in the query, decoded as UTF-8.
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpGet(String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/delete?access_token={0}&userid={1}", s_access_token, s_userid), Encoding.UTF8))

    End Function
    ''' <summary>
    ''' 批量删除成员
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="l_userid">"useridlist": [ "zhangsan","lisi"]</param>
    ''' <returns></returns>
    Public Function BatchDeleteUser(ByVal s_access_token As String, ByVal l_userid As List(Of String)) As MmsgResult
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/batchdelete?access_token={0}", s_access_token)
        ' Wraps the list under useridlist as the whole POST body.
        Dim paramjson As String = ConvertHelper.ToJson(New With {.useridlist = l_userid}, False)

        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(url, paramjson, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function

    ''' <summary>
    ''' 获取成员列表(根据部门Id获取)
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="i_department_id">部门id。获取指定部门及其下的子部门(以及子部门的子部门等等，递归)。 如果不填，默认获取全量成员，效率很低，慢慢十分消耗流量，严格不建议这样使用</param>
    ''' <param name="s_fetch_child">是否递归获取子部门下面的成员：1-递归获取，0-只获取本部门</param>
    ''' <param name="s_status">0获取全部员工，1获取已关注成员列表，2获取禁用成员列表，4获取未关注成员列表。status可叠加，未填写则默认为4</param>
    ''' <returns></returns>
    Public Function GetDepartmentUserList(ByVal s_access_token As String, ByVal i_department_id As Integer, _
                                          Optional ByVal s_fetch_child As String = "1", Optional ByVal s_status As String = "0") As GetDepartmentUserListResult
        ' Calls user/simplelist. The defaults fetch_child "1" and status "0" are strings, so any
        ' string the caller passes goes straight into the query.
        Return ConvertHelper.FromJson(Of GetDepartmentUserListResult)(RequestUtility.HttpGet(String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/simplelist?access_token={0}&department_id={1}&fetch_child={2}&status={3}", s_access_token, i_department_id, s_fetch_child, s_status), Encoding.UTF8))
    End Function

    ''' <summary>
    ''' 获取成员列表(根据部门Id获取)-详细信息
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="i_department_id">部门id。获取指定部门及其下的子部门(以及子部门的子部门等等，递归)。 如果不填，默认获取全量成员，效率很低，慢慢十分消耗流量，严格不建议这样使用</param>
    ''' <param name="s_fetch_child">是否递归获取子部门下面的成员：1-递归获取，0-只获取本部门</param>
    ''' <param name="s_status">0获取全部员工，1获取已关注成员列表，2获取禁用成员列表，4获取未关注成员列表。status可叠加，未填写则默认为4</param>
    ''' <returns></returns>
    Public Function GetDepartmentUserDetailList(ByVal s_access_token As String, ByVal i_department_id As Integer, _
                                                Optional ByVal s_fetch_child As String = "1", Optional ByVal s_status As String = "0") As GetDepartmentUserDetailListResult
        ' Same query as GetDepartmentUserList but against user/list, parsed into the detailed
        ' result type.
        Return ConvertHelper.FromJson(Of GetDepartmentUserDetailListResult)(RequestUtility.HttpGet(String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/list?access_token={0}&department_id={1}&fetch_child={2}&status={3}", s_access_token, i_department_id, s_fetch_child, s_status), Encoding.UTF8))
    End Function

    ''' <summary>
    ''' 邀请成员
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_userid">企业内的成员id</param>
    ''' <returns></returns>
    Public Function InvateUser(ByVal s_access_token As String, ByVal s_userid As String) As InvateUserResult
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/invite/send?access_token={0}", s_access_token)
        ' The body holds only the userid; the reply is parsed as InvateUserResult.
        Dim s_param As String = ConvertHelper.ToJson(New With {.userid = s_userid}, False)
        Return ConvertHelper.FromJson(Of InvateUserResult)(RequestUtility.HttpPost(url, s_param, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function

    ''' <summary>
    ''' 批量同步成员
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_media_id">上传的CSV文件的media_id，请先调用“上传临时媒体文件”接口获取。如果本参数有value，前面的notify_url参数失效，返回结果将通过callback通知，释义参考下文。</param>
    ''' <param name="s_url">回调URL。返回调用结果的回调地址,协议必须为https,否则无法收到回调通知。</param>
    ''' <param name="s_token">用于生成签名</param>
    ''' <param name="s_encodingaeskey">用于消息体的加密，是AES密钥的Base64编码</param>
    ''' <returns></returns>
    Public Function BatchSynUser(ByVal s_access_token As String, ByVal s_media_id As String, Optional ByVal s_url As String = Nothing, Optional ByVal s_token As String = Nothing, Optional ByVal s_encodingaeskey As String = Nothing) As BatchJobResult
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/batch/syncuser?access_token={0}", s_access_token)
        ' The default body carries just media_id.
        Dim s_param As String = ConvertHelper.ToJson(New With {.media_id = s_media_id}, False)
        ' A callback object is added only when s_url is not Nothing or empty; token and
        ' encodingaeskey are copied in as given, even when they are Nothing.
        If Not String.IsNullOrEmpty(s_url) Then
            s_param = ConvertHelper.ToJson(New With {.media_id = s_media_id, .callback = New With {.url = s_url, .token = s_token, .encodingaeskey = s_encodingaeskey}}, False)
        End If

        Return ConvertHelper.FromJson(Of BatchJobResult)(RequestUtility.HttpPost(url, s_param, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function

    ''' <summary>
    ''' 增量更新成员
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_media_id">上传的CSV文件的media_id，请先调用“上传临时媒体文件”接口获取。如果本参数有value，前面的notify_url参数失效，返回结果将通过callback通知，释义参考下文。</param>
    ''' <param name="s_url">回调URL。返回调用结果的回调地址,协议必须为https,否则无法收到回调通知。</param>
    ''' <param name="s_token">用于生成签名</param>
    ''' <param name="s_encodingaeskey">用于消息体的加密，是AES密钥的Base64编码</param>
    ''' <returns></returns>
    Public Function BatchReplaceUser(ByVal s_access_token As String, ByVal s_media_id As String, Optional ByVal s_url As String = Nothing, Optional ByVal s_token As String = Nothing, Optional ByVal s_encodingaeskey As String = Nothing) As BatchJobResult
        ' Builds the body exactly as BatchSynUser does; only the endpoint differs
        ' (batch/replaceuser).
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/batch/replaceuser?access_token={0}", s_access_token)
        Dim s_param As String = ConvertHelper.ToJson(New With {.media_id = s_media_id}, False)
        If Not String.IsNullOrEmpty(s_url) Then
            s_param = ConvertHelper.ToJson(New With {.media_id = s_media_id, .callback = New With {.url = s_url, .token = s_token, .encodingaeskey = s_encodingaeskey}}, False)
        End If

        Return ConvertHelper.FromJson(Of BatchJobResult)(RequestUtility.HttpPost(url, s_param, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function

    ''' <summary>
    ''' 全量覆盖部门
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_media_id">上传的CSV文件的media_id，请先调用“上传临时媒体文件”接口获取。如果本参数有value，前面的notify_url参数失效，返回结果将通过callback通知，释义参考下文。</param>
    ''' <param name="s_url">回调URL。返回调用结果的回调地址,协议必须为https,否则无法收到回调通知。</param>
    ''' <param name="s_token">用于生成签名</param>
    ''' <param name="s_encodingaeskey">用于消息体的加密，是AES密钥的Base64编码</param>
    ''' <returns></returns>
    Public Function BatchReplaceDepartment(ByVal s_access_token As String, ByVal s_media_id As String, Optional ByVal s_url As String = Nothing, Optional ByVal s_token As String = Nothing, Optional ByVal s_encodingaeskey As String = Nothing) As BatchJobResult
        ' Builds the body exactly as BatchSynUser does; only the endpoint differs
        ' (batch/replaceparty).
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/batch/replaceparty?access_token={0}", s_access_token)
        Dim s_param As String = ConvertHelper.ToJson(New With {.media_id = s_media_id}, False)
        If Not String.IsNullOrEmpty(s_url) Then
            s_param = ConvertHelper.ToJson(New With {.media_id = s_media_id, .callback = New With {.url = s_url, .token = s_token, .encodingaeskey = s_encodingaeskey}}, False)
        End If

        Return ConvertHelper.FromJson(Of BatchJobResult)(RequestUtility.HttpPost(url, s_param, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function

    ''' <summary>
    ''' 获取异步任务结果
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_jobid">异步任务ID，最大长度为64字符</param>
    ''' <returns></returns>
    Public Function GetBatchJobInfo(ByVal s_access_token As String, ByVal s_jobid As String) As GetBatchJobResult
        ' Fetches a job's outcome with a GET that passes the job id in the query.
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/batch/getresult?access_token={0}&jobid={1}", s_access_token, s_jobid)
        Return ConvertHelper.FromJson(Of GetBatchJobResult)(RequestUtility.HttpGet(url, Encoding.UTF8))

    End Function


    ''' <summary>
    ''' userid转openid
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_userid">企业内的成员id</param>
    ''' <param name="i_agentid">API接口所在的应用的AgentID，仅企业创建的应用才能使用该接口进行转换</param>
    ''' <returns></returns>
    Public Function UserIDConvertToOpenID(ByVal s_access_token As String, ByVal s_userid As String, ByVal i_agentid As Integer) As GetConvertToOpenIDResult
        ' The token goes in the URL and the conversion input goes in the POST body.
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/convert_to_openid?access_token={0}", s_access_token)
        ' The body holds userid and agentid.
        Dim s_param As String = ConvertHelper.ToJson(New With {.userid = s_userid, .agentid = i_agentid}, False)
        ' The reply is parsed as GetConvertToOpenIDResult.
        Return ConvertHelper.FromJson(Of GetConvertToOpenIDResult)(RequestUtility.HttpPost(url, s_param, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function

    ''' <summary>
    ''' openid转userid
    ''' </summary>
    ''' <param name="s_access_token">调用接口凭证</param>
    ''' <param name="s_openid">在使用企业支付之后，返回给企业的openid</param>
    ''' <returns></returns>
    Public Function OpenIDConvertToUserID(ByVal s_access_token As String, ByVal s_openid As String) As QYGetUserResult
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/user/convert_to_userid?access_token={0}", s_access_token)
        ' The body holds only openid, and the reply reuses QYGetUserResult.
        Dim s_param As String = ConvertHelper.ToJson(New With {.openid = s_openid}, False)
        Return ConvertHelper.FromJson(Of QYGetUserResult)(RequestUtility.HttpPost(url, s_param, ReadOnlyValues.WebTimeOut, "nothing"))
    End Function


#End Region

    ''' <summary>
    ''' 获取用户所在标签列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_userid"></param>
    ''' <returns></returns>
    Public Overrides Function GetUserTagList(ByVal s_access_token As String, ByVal s_userid As String) As MmsgResult
        ' Always throws NotImplementedException and makes no request, so callers holding a
        ' WeChatUserApi reference must not call this on the QY implementation.
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

End Class

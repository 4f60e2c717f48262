Imports Newtonsoft.Json
Imports System.Web

''' <summary>
''' Enterprise customer-service wrapper. Only GetKfList and SendMessageWithKf send a request. Every
''' other member throws NotImplementedException, saying the enterprise service has no such usage.
''' Callers must check the platform first or catch the exception.
''' </summary>
Friend Class QYWeChatKfApi
    Inherits WeChatKfApi

    ''' <summary>
    ''' Must stay QY to match the qyapi endpoints used below.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property


#Region "客服账号管理"


    ''' <summary>
    ''' 创建客服账号
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account">客服账号</param>
    ''' <param name="s_nickname">客服昵称</param>
    ''' <returns></returns>
    Public Overrides Function CreateKfAccount(s_access_token As String, s_kf_account As String, s_nickname As String) As MmsgResult
        ' This throws before any request is made, as do the update, delete, avatar and invite
        ' members below. No token or argument is checked first.
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


    ''' <summary>
    ''' 修改客服账号
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account">客服账号</param>
    ''' <param name="s_nickname">客服昵称</param>
    ''' <returns></returns>
    Public Overrides Function UpdateKfAccount(s_access_token As String, s_kf_account As String, s_nickname As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


    ''' <summary>
    ''' 删除客服账号
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account">客服账号</param>
    ''' <returns></returns>
    Public Overrides Function DeleteKfAccount(s_access_token As String, s_kf_account As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


    ''' <summary>
    ''' 设置客服头像
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account">客服账号</param>
    ''' <param name="s_filepath"></param>
    ''' <returns></returns>
    Public Overrides Function SetKfHeadImage(s_access_token As String, s_kf_account As String, s_filepath As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


    ''' <summary>
    ''' 邀请绑定客服帐号
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account">客服账号</param>
    ''' <param name="s_wechatnumber">微信号</param>
    ''' <returns></returns>
    Public Overrides Function InviteWorker(s_access_token As String, s_kf_account As String, s_wechatnumber As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


    ''' <summary>
    ''' 获取客服列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_Type">获取客服类型，input输入中，auto自动，manual人工</param>
    ''' <returns></returns>
    Public Overrides Function GetKfList(s_access_token As String, Optional s_Type As String = Nothing) As MmsgResult
        Dim url As String
        ' A null or empty s_Type leaves the type parameter out, so the list is unfiltered.
        ' Otherwise the value is appended as given; for example, "manual" ends the URL with
        ' &type=manual.
        If String.IsNullOrEmpty(s_Type) Then
            url = String.Format("https://qyapi.weixin.qq.com/cgi-bin/kf/list?access_token={0}", s_access_token)
        Else
            url = String.Format("https://qyapi.weixin.qq.com/cgi-bin/kf/list?access_token={0}&type={1}", s_access_token, s_Type)
        End If
        ' The reply is read as UTF-8.
        Dim result As String = RequestUtility.HttpGet(url, System.Text.Encoding.UTF8)
        ' The reply is parsed into the enterprise-specific result even though the declared return
        ' type is MmsgResult. Cast to MmsgQYGetKfListResult to reach the agent list.
        Return ConvertHelper.FromJson(Of MmsgQYGetKfListResult)(result)
    End Function


    ''' <summary>
    ''' 获取在线客服列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <returns></returns>
    Public Overrides Function GetOnlineKfList(s_access_token As String) As MmsgGetOnlineKfListResult
        ' The online-agent list is among the members that always throw.
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


#End Region


#Region "客服会话管理"


    ''' <summary>
    ''' 创建客服会话
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account">客服账号</param>
    ''' <param name="s_openid">客户微信</param>
    ''' <returns></returns>
    Public Overrides Function CreateKfSession(s_access_token As String, s_kf_account As String, s_openid As String) As MmsgResult
        ' No session member has an enterprise counterpart here. All five throw.
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


    ''' <summary>
    ''' 关闭客服会话
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account">客服账号</param>
    ''' <param name="s_openid">客户微信</param>
    ''' <returns></returns>
    Public Overrides Function CloseKfSession(s_access_token As String, s_kf_account As String, s_openid As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


    ''' <summary>
    ''' 获取客户会话状态
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_openid">客户微信</param>
    ''' <returns></returns>
    Public Overrides Function GetKfSession(s_access_token As String, s_openid As String) As MmsgGetKfSessionResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


    ''' <summary>
    ''' 获取客服会话列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account">客服账号</param>
    ''' <returns></returns>
    Public Overrides Function GetKfSessionList(s_access_token As String, s_kf_account As String) As MmsgGetKfSessionListResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


    ''' <summary>
    ''' 获取未接入会话列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <returns></returns>
    Public Overrides Function GetKfWaitCaseList(s_access_token As String) As MmsgGetKfWaitCaseListResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

#End Region


#Region "客服聊天记录获取"


    ''' <summary>
    ''' 获取客服聊天记录
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="d_starttime"></param>
    ''' <param name="d_endtime"></param>
    ''' <param name="i_msgid">起始分页ID，首次调用置0，非首次调用以上次返回的msgid字段值</param>
    ''' <param name="i_number">每页大小，最多10000</param>
    ''' <returns></returns>
    Public Overrides Function GetKfMsgRecords(s_access_token As String, d_starttime As Date, d_endtime As Date, Optional i_msgid As Integer = 1, Optional i_number As Integer = 10000) As MmsgGetKfMsgRecordsResult
        ' The defaults i_msgid 1 and i_number 10000 never take effect, because this call always
        ' throws.
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function


#End Region


#Region "客服发送消息"


    ''' <summary>
    ''' 发送客服消息
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_message"></param>
    ''' <param name="s_kf_account"></param>
    ''' <returns></returns>
    Public Overrides Function SendMessageWithKf(s_access_token As String, s_message As String, Optional s_kf_account As String = Nothing) As MmsgResult
        ' s_kf_account is not used here. Only s_message is posted, so anything about the sending
        ' agent has to be inside that JSON.
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/kf/send?access_token={0}", s_access_token)
        ' Posted with the same 10000 ms timeout as the plain enterprise send.
        Dim result As String = RequestUtility.HttpPost(url, s_message, ReadOnlyValues.WebTimeOut, "nothing")
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function


#End Region

End Class

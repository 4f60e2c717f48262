Imports System.Web.UI

''' <summary>
''' Customer-service operations shared by both platforms. An implementation may throw
''' NotImplementedException for operations its platform lacks; the enterprise one does this for all
''' but listing agents and sending. GetKfList is declared as MmsgResult, so a platform-specific list
''' result must be cast before its list can be read.
''' </summary>
Friend MustInherit Class WeChatKfApi
    Inherits WeChatApi

    ''' <summary>
    ''' 创建客服账号
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account"></param>
    ''' <param name="s_nickname"></param>
    ''' <returns></returns>
    Public MustOverride Function CreateKfAccount(s_access_token As String, s_kf_account As String, s_nickname As String) As MmsgResult

    ''' <summary>
    ''' 修改客服账号
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account"></param>
    ''' <param name="s_nickname"></param>
    ''' <returns></returns>
    Public MustOverride Function UpdateKfAccount(s_access_token As String, s_kf_account As String, s_nickname As String) As MmsgResult

    ''' <summary>
    ''' 删除客服账号
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account"></param>
    ''' <returns></returns>
    Public MustOverride Function DeleteKfAccount(s_access_token As String, s_kf_account As String) As MmsgResult

    ''' <summary>
    ''' 设置客服头像
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account"></param>
    ''' <param name="s_filepath"></param>
    ''' <returns></returns>
    Public MustOverride Function SetKfHeadImage(s_access_token As String, s_kf_account As String, s_filepath As String) As MmsgResult

    ''' <summary>
    ''' 邀请绑定客服账号
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account"></param>
    ''' <param name="s_wechatnumber"></param>
    ''' <returns></returns>
    Public MustOverride Function InviteWorker(s_access_token As String, s_kf_account As String, s_wechatnumber As String) As MmsgResult

    ''' <summary>
    ''' 获取客服账号列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <returns></returns>
    Public MustOverride Function GetKfList(s_access_token As String, Optional s_Type As String = Nothing) As MmsgResult

    ''' <summary>
    ''' 获取在线客服列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <returns></returns>
    Public MustOverride Function GetOnlineKfList(s_access_token As String) As MmsgGetOnlineKfListResult

    ''' <summary>
    ''' 创建客服会话
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account"></param>
    ''' <param name="s_openid"></param>
    ''' <returns></returns>
    Public MustOverride Function CreateKfSession(s_access_token As String, s_kf_account As String, s_openid As String) As MmsgResult

    ''' <summary>
    ''' 关闭客服会话
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account"></param>
    ''' <param name="s_openid"></param>
    ''' <returns></returns>
    Public MustOverride Function CloseKfSession(s_access_token As String, s_kf_account As String, s_openid As String) As MmsgResult

    ''' <summary>
    ''' 获取客户的会话状态
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_openid"></param>
    ''' <returns></returns>
    Public MustOverride Function GetKfSession(s_access_token As String, s_openid As String) As MmsgGetKfSessionResult

    ''' <summary>
    ''' 获取客服的会话列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_kf_account"></param>
    ''' <returns></returns>
    Public MustOverride Function GetKfSessionList(s_access_token As String, s_kf_account As String) As MmsgGetKfSessionListResult

    ''' <summary>
    ''' 获取未接入会话列表
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <returns></returns>
    Public MustOverride Function GetKfWaitCaseList(s_access_token As String) As MmsgGetKfWaitCaseListResult

    ''' <summary>
    ''' 获取客服聊天记录
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="d_starttime"></param>
    ''' <param name="d_endtime"></param>
    ''' <param name="i_msgid"></param>
    ''' <param name="i_number"></param>
    ''' <returns></returns>
    Public MustOverride Function GetKfMsgRecords(s_access_token As String, d_starttime As Date, d_endtime As Date, Optional i_msgid As Integer = 1, Optional i_number As Integer = 10000) As MmsgGetKfMsgRecordsResult

    ''' <summary>
    ''' 发送客服消息
    ''' </summary>
    ''' <param name="s_access_token"></param>
    ''' <param name="s_message"></param>
    ''' <param name="s_kf_account"></param>
    ''' <returns></returns>
    Public MustOverride Function SendMessageWithKf(s_access_token As String, s_message As String, Optional s_kf_account As String = Nothing) As MmsgResult


    ''' <summary>
    ''' The platform is fixed when the wrapper is created, but the access token is passed to each
    ''' call. The same instance therefore works for any token of that platform.
    ''' </summary>
    Public Shared Function GetWeChatKfApi(type As ApiType) As WeChatKfApi

        ' ApiType.QY returns the enterprise wrapper. Any other value, including ones added later,
        ' returns the public-account wrapper.
        Select Case type
            Case ApiType.QY
                Return New QYWeChatKfApi
            Case Else
                Return New MPWeChatKfApi
        End Select

    End Function

End Class

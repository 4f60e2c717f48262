''' <summary>
''' 企业微信客服接口
''' </summary>
''' <remarks></remarks>
Public Class QYWeChatKfController
    Inherits WeChatKfController

    ''' <summary>
    ''' This constructor is the same as in the MP controller. Only Type differs, and it selects the
    ''' QY API in the two working methods at the bottom of the class.
    ''' </summary>
    Sub New(ByVal o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    ''' <summary>
    ''' ApiType.QY makes GetWeChatKfApi(Type) return the QY implementation for GetKfList and
    ''' SendMessageWithKf.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return Evvivia.WeChat.ApiType.QY
        End Get
    End Property

    ''' <summary>
    ''' This override and the others down to UpdateKfAccount do no work: each one throws
    ''' NotImplementedException with the same message. Code holding a WeChatKfController must know
    ''' which subclass it has before calling these, or must catch the exception.
    ''' </summary>
    Public Overrides Function CloseKfSession(ByVal s_kf_account As String, ByVal s_openid As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function CreateKfAccount(ByVal s_kf_account As String, ByVal s_nickname As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function CreateKfSession(ByVal s_kf_account As String, ByVal s_openid As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function DeleteKfAccount(ByVal s_kf_account As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function InviteWorker(ByVal s_kf_account As String, ByVal s_wechatnumber As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function GetKfMsgRecords(ByVal d_starttime As Date, ByVal d_endtime As Date, Optional ByVal i_msgid As Integer = 1, Optional ByVal i_number As Integer = 10000) As MmsgGetKfMsgRecordsResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function GetKfSession(ByVal s_openid As String) As MmsgGetKfSessionResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function GetKfSessionList(ByVal s_kf_account As String) As MmsgGetKfSessionListResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function GetKfWaitCaseList() As MmsgGetKfWaitCaseListResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function GetOnlineKfList() As MmsgGetOnlineKfListResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function SetKfHeadImage(ByVal s_kf_account As String, ByVal s_filepath As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    Public Overrides Function UpdateKfAccount(ByVal s_kf_account As String, ByVal s_nickname As String) As MmsgResult
        Throw New NotImplementedException("企业客服没有此用法！")
    End Function

    ''' <summary>
    ''' This is one of only two operation overrides in the class that reach the API. The inherited
    ''' AccessToken and s_Type go through unchanged, exactly as in the MP controller.
    ''' </summary>
    Public Overrides Function GetKfList(Optional ByVal s_Type As String = Nothing) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).GetKfList(AccessToken, s_Type)
    End Function


    ''' <summary>
    ''' This mirrors the MP version. s_kf_account may stay Nothing and is passed on without checks.
    ''' </summary>
    Public Overrides Function SendMessageWithKf(ByVal s_message As String, Optional ByVal s_kf_account As String = Nothing) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).SendMessageWithKf(AccessToken, s_message, s_kf_account)
    End Function
End Class

''' <summary>
''' 微信公众号客服接口
''' </summary>
''' <remarks></remarks>
Public Class MPWeChatKfController
    Inherits WeChatKfController

    ''' <summary>
    ''' The account info goes only to the base constructor; the AccessToken property that every
    ''' method below passes on is inherited from that base class.
    ''' </summary>
    Sub New(ByVal o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    ''' <summary>
    ''' Fixed at ApiType.MP, so each WeChatKfApi.GetWeChatKfApi(Type) call below asks for the MP
    ''' implementation; the QY controller returns ApiType.QY instead.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return Evvivia.WeChat.ApiType.MP
        End Get
    End Property

    ''' <summary>
    ''' Every operation here works the same way: it looks up the API object for Type on each call,
    ''' passes the inherited AccessToken first, adds the caller's arguments unchanged and returns
    ''' the API's result as is, with no checks or retries.
    ''' </summary>
    Public Overrides Function CreateKfAccount(ByVal s_kf_account As String, ByVal s_nickname As String) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).CreateKfAccount(AccessToken, s_kf_account, s_nickname)
    End Function

    Public Overrides Function UpdateKfAccount(ByVal s_kf_account As String, ByVal s_nickname As String) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).UpdateKfAccount(AccessToken, s_kf_account, s_nickname)
    End Function

    Public Overrides Function DeleteKfAccount(ByVal s_kf_account As String) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).DeleteKfAccount(AccessToken, s_kf_account)
    End Function

    Public Overrides Function SetKfHeadImage(ByVal s_kf_account As String, ByVal s_filepath As String) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).SetKfHeadImage(AccessToken, s_kf_account, s_filepath)
    End Function

    ''' <summary>
    ''' s_Type defaults to Nothing and is forwarded untouched; how an absent value is treated is
    ''' left to the API object.
    ''' </summary>
    Public Overrides Function GetKfList(Optional ByVal s_Type As String = Nothing) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).GetKfList(AccessToken, s_Type)
    End Function

    Public Overrides Function GetOnlineKfList() As MmsgGetOnlineKfListResult
        Return WeChatKfApi.GetWeChatKfApi(Type).GetOnlineKfList(AccessToken)
    End Function

    Public Overrides Function CreateKfSession(ByVal s_kf_account As String, ByVal s_openid As String) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).CreateKfSession(AccessToken, s_kf_account, s_openid)
    End Function

    Public Overrides Function CloseKfSession(ByVal s_kf_account As String, ByVal s_openid As String) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).CloseKfSession(AccessToken, s_kf_account, s_openid)
    End Function

    Public Overrides Function GetKfSession(ByVal s_openid As String) As MmsgGetKfSessionResult
        Return WeChatKfApi.GetWeChatKfApi(Type).GetKfSession(AccessToken, s_openid)
    End Function

    Public Overrides Function GetKfSessionList(ByVal s_kf_account As String) As MmsgGetKfSessionListResult
        Return WeChatKfApi.GetWeChatKfApi(Type).GetKfSessionList(AccessToken, s_kf_account)
    End Function

    Public Overrides Function GetKfWaitCaseList() As MmsgGetKfWaitCaseListResult
        Return WeChatKfApi.GetWeChatKfApi(Type).GetKfWaitCaseList(AccessToken)
    End Function

    ''' <summary>
    ''' The defaults i_msgid = 1 and i_number = 10000 go straight through. No range check happens
    ''' here, so even a start time later than the end time reaches the API unchanged.
    ''' </summary>
    Public Overrides Function GetKfMsgRecords(ByVal d_starttime As Date, ByVal d_endtime As Date, Optional ByVal i_msgid As Integer = 1, Optional ByVal i_number As Integer = 10000) As MmsgGetKfMsgRecordsResult
        Return WeChatKfApi.GetWeChatKfApi(Type).GetKfMsgRecords(AccessToken, d_starttime, d_endtime, i_msgid, i_number)
    End Function

    ''' <summary>
    ''' s_kf_account may stay Nothing, its default, and is forwarded without checking.
    ''' </summary>
    Public Overrides Function SendMessageWithKf(ByVal s_message As String, Optional ByVal s_kf_account As String = Nothing) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).SendMessageWithKf(AccessToken, s_message, s_kf_account)
    End Function

    ''' <summary>
    ''' Both arguments are passed on unvalidated after the token, in the same order as declared.
    ''' </summary>
    Public Overrides Function InviteWorker(ByVal s_kf_account As String, ByVal s_wechatnumber As String) As MmsgResult
        Return WeChatKfApi.GetWeChatKfApi(Type).InviteWorker(AccessToken, s_kf_account, s_wechatnumber)
    End Function

End Class

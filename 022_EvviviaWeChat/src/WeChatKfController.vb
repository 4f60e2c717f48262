''' <summary>
''' Holds the customer-service staff, session and message-record calls, and each account type
''' supplies its own implementation. Any Type other than QY gives the MP controller.
''' </summary>
Public MustInherit Class WeChatKfController
    Inherits WeChatController
    Public MustOverride Function CreateKfAccount(s_kf_account As String, s_nickname As String) As MmsgResult
    Public MustOverride Function InviteWorker(s_kf_account As String, s_wechatnumber As String) As MmsgResult
    Public MustOverride Function UpdateKfAccount(s_kf_account As String, s_nickname As String) As MmsgResult
    Public MustOverride Function DeleteKfAccount(s_kf_account As String) As MmsgResult
    Public MustOverride Function SetKfHeadImage(s_kf_account As String, s_filepath As String) As MmsgResult
    ''' <summary>
    ''' s_Type is Nothing when omitted, and how it narrows the staff list is decided by each
    ''' implementation.
    ''' </summary>
    Public MustOverride Function GetKfList(Optional s_Type As String = Nothing) As MmsgResult
    Public MustOverride Function GetOnlineKfList() As MmsgGetOnlineKfListResult
    ''' <summary>
    ''' Session calls take a staff account together with a follower openid; GetKfSession looks up by
    ''' openid alone and GetKfSessionList by staff account alone.
    ''' </summary>
    Public MustOverride Function CreateKfSession(s_kf_account As String, s_openid As String) As MmsgResult
    Public MustOverride Function CloseKfSession(s_kf_account As String, s_openid As String) As MmsgResult
    Public MustOverride Function GetKfSession(s_openid As String) As MmsgGetKfSessionResult
    Public MustOverride Function GetKfSessionList(s_kf_account As String) As MmsgGetKfSessionListResult
    Public MustOverride Function GetKfWaitCaseList() As MmsgGetKfWaitCaseListResult
    ''' <summary>
    ''' i_msgid defaults to 1 and i_number to 10000 when the caller leaves them out.
    ''' </summary>
    Public MustOverride Function GetKfMsgRecords(d_starttime As Date, d_endtime As Date, Optional i_msgid As Integer = 1, Optional i_number As Integer = 10000) As MmsgGetKfMsgRecordsResult

    ''' <summary>
    ''' s_kf_account is Nothing when omitted, so choosing the sending staff account is left to each
    ''' implementation.
    ''' </summary>
    Public MustOverride Function SendMessageWithKf(s_message As String, Optional s_kf_account As String = Nothing) As MmsgResult
    ''' <summary>
    ''' Hands the account info to WeChatController unchanged; this class adds no fields of its own.
    ''' </summary>
    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    ''' <summary>
    ''' Each call builds a new controller from the same account info, with nothing cached, so
    ''' callers can work through the abstract members without naming a concrete class.
    ''' </summary>
    Public Shared Function GetKfController(Type As ApiType, o_publicnoinfo As WeChatPublicNoInfo) As WeChatKfController
        Select Case Type
            Case ApiType.QY
                Return New QYWeChatKfController(o_publicnoinfo)
            Case Else
                Return New MPWeChatKfController(o_publicnoinfo)
        End Select
    End Function
End Class

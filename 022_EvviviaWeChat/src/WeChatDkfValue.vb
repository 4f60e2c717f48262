Imports System

''' <summary>
''' One customer-service account from MmsgGetKfListResult. The property names mirror the JSON
''' fields, so keep them unchanged for deserialization.
''' </summary>
Public Class WeChatDkfValue
    Inherits EntityBase

    ''' <summary>
    ''' 客服账号
    ''' </summary>
    Public Property kf_account As String
        Get
            Return m_kf_account
        End Get
        Set(value As String)
            m_kf_account = value
        End Set
    End Property
    ''' <summary>
    ''' kf_account, kf_nick and kf_id are all kept as strings, including the id, so no numeric
    ''' parsing happens in this class.
    ''' </summary>
    Private m_kf_account As String

    ''' <summary>
    ''' 客服昵称
    ''' </summary>
    Public Property kf_nick As String
        Get
            Return m_kf_nick
        End Get
        Set(value As String)
            m_kf_nick = value
        End Set
    End Property
    Private m_kf_nick As String

    ''' <summary>
    ''' 客服工号
    ''' </summary>
    Public Property kf_id As String
        Get
            Return m_kf_id
        End Get
        Set(value As String)
            m_kf_id = value
        End Set
    End Property
    Private m_kf_id As String

    ''' <summary>
    ''' 客服头像
    ''' </summary>
    Public Property kf_headimgurl As String
        Get
            Return m_kf_headimgurl
        End Get
        Set(value As String)
            m_kf_headimgurl = value
        End Set
    End Property
    ''' <summary>
    ''' Stored exactly as given; the class does not check that it is a well-formed URL.
    ''' </summary>
    Private m_kf_headimgurl As String

    ''' <summary>
    ''' 如果客服帐号已绑定了客服人员微信号，则此处显示微信号
    ''' </summary>
    Public Property kf_wx As String
        Get
            Return m_kf_wx
        End Get
        Set(value As String)
            m_kf_wx = value
        End Set
    End Property
    ''' <summary>
    ''' Holds Nothing when unset; together with invite_wx it separates an account with a bound
    ''' WeChat ID from one that has only a pending invitation.
    ''' </summary>
    Private m_kf_wx As String

    ''' <summary>
    ''' 如果客服帐号尚未绑定微信号，但是已经发起了一个绑定邀请，则此处显示绑定邀请的微信号
    ''' </summary>
    Public Property invite_wx As String
        Get
            Return m_invite_wx
        End Get
        Set(value As String)
            m_invite_wx = value
        End Set
    End Property
    ''' <summary>
    ''' Meaningful only when kf_wx is empty, but the two fields are not cross-checked, so both can
    ''' be set at once.
    ''' </summary>
    Private m_invite_wx As String

    ''' <summary>
    ''' 如果客服帐号尚未绑定微信号，但是已经发起过一个绑定邀请，邀请的过期时间，为unix 时间戳
    ''' </summary>
    Public Property invite_expire_time As Long
        Get
            Return m_invite_expire_time
        End Get
        Set(value As Long)
            m_invite_expire_time = value
        End Set
    End Property
    ''' <summary>
    ''' A Long Unix timestamp in seconds that defaults to 0 when never set; nothing here compares it
    ''' with the current time or updates invite_status when it passes.
    ''' </summary>
    Private m_invite_expire_time As Long

    ''' <summary>
    ''' 邀请的状态,有等待确认(waiting)，被拒绝(rejected)，过期(expired)
    ''' </summary>
    Public Property invite_status As String
        Get
            Return m_invite_status
        End Get
        Set(value As String)
            m_invite_status = value
        End Set
    End Property
    ''' <summary>
    ''' Kept as free text, so values other than waiting, rejected or expired are accepted, because
    ''' the setter only stores what it receives.
    ''' </summary>
    Private m_invite_status As String

End Class

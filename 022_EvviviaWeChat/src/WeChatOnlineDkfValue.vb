' One entry of kf_online_list in MmsgGetOnlineKfListResult, and
' MmsgGetOnlineKfListResult.GetAccountList reads only kf_account from it.
Imports System

Public Class WeChatOnlineDkfValue
    Inherits EntityBase
    '客服账号
    Public Property kf_account As String
        Get
            Return m_kf_account
        End Get
        Set(value As String)
            m_kf_account = value
        End Set
    End Property
    Private m_kf_account As String

    '客服在线状态1：在线
    Public Property status As Int32
        Get
            Return m_status
        End Get
        Set(value As Int32)
            m_status = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0, so an entry whose status was never assigned does not carry the value 1.
    ''' </summary>
    Private m_status As Int32

    '客服工号
    Public Property kf_id As String
        Get
            Return m_kf_id
        End Get
        Set(value As String)
            m_kf_id = value
        End Set
    End Property
    Private m_kf_id As String

    '客服设置的最大自动接入数
    Public Property auto_accept As String
        Get
            Return m_auto_accept
        End Get
        Set(value As String)
            m_auto_accept = value
        End Set
    End Property
    ''' <summary>
    ''' Held as a String, unlike accepted_case, so the two cannot be compared as numbers without
    ''' parsing this one first.
    ''' </summary>
    Private m_auto_accept As String

    '客服当前正在接待的会话数
    Public Property accepted_case As Int32
        Get
            Return m_accepted_case
        End Get
        Set(value As Int32)
            m_accepted_case = value
        End Set
    End Property
    ''' <summary>
    ''' This is an Int32 that stays 0 when it is not set.
    ''' </summary>
    Private m_accepted_case As Int32
End Class

' Value record holding an openid, a kf_account and latest_time as a raw Long, each read from and
' written to JSON through EntityBase.
Imports System

Public Class KfWaitCaseValue
    Inherits EntityBase

    Public Property latest_time As Long
        Get
            Return m_latest_time
        End Get
        Set(value As Long)
            m_latest_time = value
        End Set
    End Property
    ''' <summary>
    ''' This is an unconverted Long, and it stays 0 when it is never assigned.
    ''' </summary>
    Private m_latest_time As Long

    Public Property openid As String
        Get
            Return m_openid
        End Get
        Set(value As String)
            m_openid = value
        End Set
    End Property
    Private m_openid As String

    Public Property kf_account As String
        Get
            Return m_kf_account
        End Get
        Set(value As String)
            m_kf_account = value
        End Set
    End Property
    Private m_kf_account As String

End Class

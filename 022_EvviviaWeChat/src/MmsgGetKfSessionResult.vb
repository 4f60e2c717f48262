' Reply holding one kf_account and a raw Long createtime next to the inherited errcode and errmsg;
' both stay Nothing or 0 when not set.
Imports System
Public Class MmsgGetKfSessionResult
    Inherits MmsgResult


    Public Property createtime As Long
        Get
            Return m_createtime
        End Get
        Set(value As Long)
            m_createtime = value
        End Set
    End Property
    Private m_createtime As Long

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

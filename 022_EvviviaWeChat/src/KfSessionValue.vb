' One element of MmsgGetKfSessionListResult.sessionlist, holding an openid and a raw Long
' createtime; each stays Nothing or 0 when it is not set.
Imports System

Public Class KfSessionValue
    Inherits EntityBase


    Public Property createtime As Long
        Get
            Return m_createtime
        End Get
        Set(value As Long)
            m_createtime = value
        End Set
    End Property
    Private m_createtime As Long


    Public Property openid As String
        Get
            Return m_openid
        End Get
        Set(value As String)
            m_openid = value
        End Set
    End Property
    Private m_openid As String

End Class

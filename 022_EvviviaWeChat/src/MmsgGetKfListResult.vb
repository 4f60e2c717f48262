' Reply carrying kf_list, a list of WeChatDkfValue entries; the list is Nothing until assigned,
' since no constructor creates it.
Imports System.Collections.Generic

Public Class MmsgGetKfListResult
    Inherits MmsgResult

    Public Property kf_list As List(Of WeChatDkfValue)
        Get
            Return m_kf_list
        End Get
        Set(value As List(Of WeChatDkfValue))
            m_kf_list = value
        End Set
    End Property
    Private m_kf_list As List(Of WeChatDkfValue)
End Class

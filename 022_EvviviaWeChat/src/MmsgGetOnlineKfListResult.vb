' Reply listing online entries, with GetAccountList flattening them into account names.
Imports System
Imports System.Collections.Generic

Public Class MmsgGetOnlineKfListResult
    Inherits MmsgResult


    Public Property kf_online_list As List(Of WeChatOnlineDkfValue)
        Get
            Return m_kf_online_list
        End Get
        Set(value As List(Of WeChatOnlineDkfValue))
            m_kf_online_list = value
        End Set
    End Property
    Private m_kf_online_list As List(Of WeChatOnlineDkfValue)

    ''' <summary>
    ''' Always returns a new list, never Nothing. It is empty when kf_online_list is Nothing or
    ''' empty; otherwise it holds one kf_account per entry in list order, keeping duplicates and
    ''' Nothing values.
    ''' </summary>
    Public Function GetAccountList() As List(Of String)
        Dim dkfAccount As New List(Of String)()
        If kf_online_list IsNot Nothing AndAlso kf_online_list.Count > 0 Then
            For Each item As WeChatOnlineDkfValue In kf_online_list
                dkfAccount.Add(item.kf_account)
            Next
        End If
        Return dkfAccount

    End Function
End Class

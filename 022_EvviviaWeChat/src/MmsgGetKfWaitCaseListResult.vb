Imports System
Imports System.Collections.Generic

''' <summary>
''' Holds the pending-session reply; count and waitcaselist are set independently, so nothing here
''' keeps count equal to the list's length.
''' </summary>
Public Class MmsgGetKfWaitCaseListResult
    Inherits MmsgResult


    '未接入会话数量
    Public Property count As Int32
        Get
            Return m_count
        End Get
        Set(value As Int32)
            m_count = value
        End Set
    End Property
    Private m_count As Int32

    '未接入会话列表
    Public Property waitcaselist As List(Of KfWaitCaseValue)
        Get
            Return m_waitcaselist
        End Get
        Set(value As List(Of KfWaitCaseValue))
            m_waitcaselist = value
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing rather than an empty list until assigned.
    ''' </summary>
    Private m_waitcaselist As List(Of KfWaitCaseValue)

End Class

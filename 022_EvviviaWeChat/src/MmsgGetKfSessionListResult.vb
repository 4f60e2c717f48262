' Reply wrapping sessionlist, the KfSessionValue entries, which stays Nothing until assigned
' because nothing initialises it.
Imports System.Collections.Generic

Public Class MmsgGetKfSessionListResult
    Inherits MmsgResult

    Public Property sessionlist As List(Of KfSessionValue)
        Get
            Return m_sessionlist
        End Get
        Set(value As List(Of KfSessionValue))
            m_sessionlist = value
        End Set
    End Property
    Private m_sessionlist As List(Of KfSessionValue)
End Class

' Reply holding number, msgid and recordlist, a list of KfMsgRecordValue, alongside the inherited
' errcode and errmsg.
Imports System
Imports System.Collections.Generic

Public Class MmsgGetKfMsgRecordsResult
    Inherits MmsgResult

    Public Property number As Int32
        Get
            Return m_number
        End Get
        Set(value As Int32)
            m_number = value
        End Set
    End Property
    Private m_number As Int32

    ''' <summary>
    ''' This is an Int32, so a value above Int32.MaxValue cannot be held here.
    ''' </summary>
    Public Property msgid As Int32
        Get
            Return m_msgid
        End Get
        Set(value As Int32)
            m_msgid = value
        End Set
    End Property
    Private m_msgid As Int32

    ''' <summary>
    ''' Nothing until assigned, because no constructor creates an empty list, so check it before
    ''' iterating.
    ''' </summary>
    Public Property recordlist As List(Of KfMsgRecordValue)
        Get
            Return m_recordlist
        End Get
        Set(value As List(Of KfMsgRecordValue))
            m_recordlist = value
        End Set
    End Property
    Private m_recordlist As List(Of KfMsgRecordValue)
End Class

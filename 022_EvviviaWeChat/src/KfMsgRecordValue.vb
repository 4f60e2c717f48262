Imports System

''' <summary>
''' One chat-record entry; every property only stores and returns its backing field, with no
''' validation, so any value, including Nothing, passes through unchanged.
''' </summary>
Public Class KfMsgRecordValue
    Inherits EntityBase

    ''' <summary>
    ''' 用户标识
    ''' </summary>
    Public Property openid As String
        Get
            Return m_openid
        End Get
        Set(value As String)
            m_openid = value
        End Set
    End Property
    Private m_openid As String

    ''' <summary>
    ''' 操作码，2002（客服发送信息），2003（客服接收消息）
    ''' </summary>
    Public Property opercode As Int32
        Get
            Return m_opercode
        End Get
        Set(value As Int32)
            m_opercode = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0 when never set, which is neither of the two documented codes, 2002 or 2003.
    ''' </summary>
    Private m_opercode As Int32

    ''' <summary>
    ''' 聊天记录
    ''' </summary>
    Public Property text As String
        Get
            Return m_text
        End Get
        Set(value As String)
            m_text = value
        End Set
    End Property
    Private m_text As String

    ''' <summary>
    ''' 操作时间，unix 时间戳
    ''' </summary>
    Public Property time As Long
        Get
            Return m_time
        End Get
        Set(value As Long)
            m_time = value
        End Set
    End Property
    ''' <summary>
    ''' Held as a Long count of seconds since the Unix epoch; it defaults to 0 when unset, and
    ''' nothing here converts it to a date.
    ''' </summary>
    Private m_time As Long

    ''' <summary>
    ''' 操作者帐号，当为客户发送消息时，此字段为空
    ''' </summary>
    Public Property worker As String
        Get
            Return m_worker
        End Get
        Set(value As String)
            m_worker = value
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until assigned, and the class never ties it to opercode, so a value here is
    ''' not checked against the code.
    ''' </summary>
    Private m_worker As String
End Class

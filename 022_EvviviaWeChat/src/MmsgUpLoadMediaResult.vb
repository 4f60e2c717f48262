' Upload reply holding the media type, media_id and created_at, with GetCreatTime turning
' created_at into a DateTime.
Imports System

Public Class MmsgUpLoadMediaResult
    Inherits MmsgResult

    Public Property type As String
        Get
            Return m_type
        End Get
        Set(value As String)
            m_type = value
        End Set
    End Property
    Private m_type As String

    Public Property media_id As String
        Get
            Return m_media_id
        End Get
        Set(value As String)
            m_media_id = value
        End Set
    End Property
    Private m_media_id As String

    Public Property created_at As Long
        Get
            Return m_created_at
        End Get
        Set(value As Long)
            m_created_at = value
        End Set
    End Property
    Private m_created_at As Long

    ''' <summary>
    ''' Recomputed from created_at on every read through ConvertHelper.MsgCtToDatetime; if
    ''' created_at was never set, 0 is what gets converted.
    ''' </summary>
    Public ReadOnly Property GetCreatTime() As DateTime
        Get
            Return ConvertHelper.MsgCtToDatetime(created_at)
        End Get
    End Property
End Class

' Simple result holder that pairs a numeric code with text content.
Imports System

Public Class FoxResult
    Inherits EntityBase

    Public Property ResultCode As Int32
        Get
            Return m_ResultCode
        End Get
        Set(value As Int32)
            m_ResultCode = value
        End Set
    End Property
    Private m_ResultCode As Int32

    Public Property Content As String
        Get
            Return m_Content
        End Get
        Set(value As String)
            m_Content = value
        End Set
    End Property
    Private m_Content As String


    ''' <summary>
    ''' ResultCode starts at Int32.MinValue so that an unassigned code differs from 0, and Content
    ''' starts empty rather than Nothing.
    ''' </summary>
    Public Sub New()
        ResultCode = Int32.MinValue
        Content = String.Empty


    End Sub
End Class

' Download reply that adds the file name, the downloaded bytes and optional video details to the
' usual errcode and errmsg status.
Imports System
Imports System.IO

Public Class MmsgDownMediaResult
    Inherits MmsgResult

    Public Property Filename As String
        Get
            Return m_filename
        End Get
        Set(value As String)
            m_filename = value
        End Set
    End Property
    Private m_filename As String

    '文件自己构造生成
    Public Property FileBytes As Byte()
        Get
            Return m_FileBytes
        End Get
        Set(value As Byte())
            m_FileBytes = value
        End Set
    End Property
    Private m_FileBytes As Byte()

    ''' <summary>
    ''' Reads FileBytes at call time and wraps it through ConvertHelper.BytesToStream, so the bytes
    ''' must be set before a stream is requested.
    ''' </summary>
    Public Function GetFileStream() As Stream
        Return ConvertHelper.BytesToStream(FileBytes)
    End Function

    ''' <summary>
    ''' This is a separate nested result object, and it stays Nothing unless a caller assigns it.
    ''' </summary>
    Public Property VideoInfo As MmsgDownMaterialVideoResult
        Get
            Return m_VideoInfo
        End Get
        Set(value As MmsgDownMaterialVideoResult)
            m_VideoInfo = value
        End Set
    End Property
    Private m_VideoInfo As MmsgDownMaterialVideoResult
End Class

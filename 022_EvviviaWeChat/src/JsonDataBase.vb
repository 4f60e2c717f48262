' Base for API replies: errcode and errmsg hold the reply status, and Success, CheckError and
' ErrorMessage interpret them for callers.
Imports System

Public Class JsonDataBase
    Inherits EntityBase
    Implements IJsonData

    ''' <summary>
    ''' 请求返回码
    ''' </summary>
    Public Property errcode As ReturnCode Implements IJsonData.errcode
        Get
            Return m_errcode
        End Get
        Set(value As ReturnCode)
            m_errcode = value
        End Set
    End Property
    Private m_errcode As ReturnCode
    ''' <summary>
    ''' 错误信息
    ''' </summary>
    Public Property errmsg As String Implements IJsonData.errmsg
        Get
            Return m_errmsg
        End Get
        Set(value As String)
            m_errmsg = value
        End Set
    End Property
    Private m_errmsg As String

    ''' <summary>
    ''' A fresh object reports success until errcode is assigned.
    ''' </summary>
    Public Sub New()
        errcode = ReturnCode.请求成功
    End Sub


    Public Overridable Function CheckError() As Boolean
        ' The opposite of Success.
        Return errcode <> ReturnCode.请求成功
    End Function

    Public ReadOnly Property Success() As Boolean
        Get
            Return errcode = ReturnCode.请求成功
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ' VB turns the enum into its number when it is concatenated with &, so a code named
            ' Name with value 40001 and errmsg "text" reads Name(40001 : text); an errmsg of
            ' Nothing concatenates as empty.
            Return errcode.ToString() & "(" & errcode & " : " & errmsg & ")"
        End Get
    End Property
End Class

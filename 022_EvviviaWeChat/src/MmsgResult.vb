' Common reply type that adds an untyped ObjectValue payload and DefaultResult factories for
' building success or error replies without parsing JSON.
Imports System

Public Class MmsgResult
    Inherits JsonDataBase

    Public Property ObjectValue() As Object
        Get
            Return m_ObjectValue
        End Get
        Set(value As Object)
            m_ObjectValue = value
        End Set
    End Property
    Private m_ObjectValue As Object

    Public Shared Function DefaultResult() As MmsgResult
        Return New MmsgResult() With _
         { _
            .errcode = ReturnCode.请求成功 _
         }
    End Function

    ''' <summary>
    ''' Uses the enum name as errmsg, so passing a code named X gives errcode X and errmsg "X".
    ''' </summary>
    Public Shared Function DefaultResult(errcode As ReturnCode) As MmsgResult
        Return New MmsgResult() With _
         { _
            .errcode = errcode, _
            .errmsg = errcode.ToString() _
         }
    End Function

    ''' <summary>
    ''' A bare message always maps to ReturnCode.UnknowError, so Success is False.
    ''' </summary>
    Public Shared Function DefaultResult(errmsg As String) As MmsgResult
        Return New MmsgResult() With _
         { _
             .errcode = ReturnCode.UnknowError, _
             .errmsg = errmsg _
          }
    End Function

    ''' <summary>
    ''' Passing ReturnCode.请求成功 here still yields Success True, whatever errmsg says.
    ''' </summary>
    Public Shared Function DefaultResult(errcode As ReturnCode, errmsg As String) As MmsgResult
        Return New MmsgResult() With _
         { _
            .errcode = errcode, _
            .errmsg = errmsg _
         }
    End Function
End Class

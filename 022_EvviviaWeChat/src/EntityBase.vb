' Gives entities JSON round-tripping and timestamp conversion by forwarding to ConvertHelper, plus
' a shallow-copy helper.
Imports System

Public MustInherit Class EntityBase
    Implements IEntity

    ''' <summary>
    ''' Builds a new object of the caller's runtime type rather than filling Me.
    ''' ConvertHelper.FromJson is closed over Me.GetType() and invoked statically, so calling it on
    ''' a FoxResult yields a FoxResult, and any exception returns Nothing.
    ''' </summary>
    Public Overridable Function FromJson(s_json As String) As EntityBase
        Try
            Dim helperType As Type = GetType(ConvertHelper)
            Dim args As Object() = New Object() {s_json}
            Return DirectCast(helperType.GetMethod("FromJson").MakeGenericMethod(New Type() {Me.GetType()}).Invoke(Nothing, args), EntityBase)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    Public Overridable Function ToJson(Optional b_isIgnoreNullValue As Boolean = False) As String
        Return ConvertHelper.ToJson(Me, b_isIgnoreNullValue)
    End Function
    Public Overridable Function GetDateTime(l_longtime As Long) As DateTime
        Return ConvertHelper.MsgCtToDatetime(l_longtime)
    End Function
    Public Overridable Function GetMsgLongTime(d_date As DateTime) As Long
        Return ConvertHelper.DatetimeToMsgCt(d_date)
    End Function
    ''' <summary>
    ''' Makes a shallow copy through MemberwiseClone, so fields are copied but referenced objects
    ''' such as lists stay shared with the source.
    ''' </summary>
    Public Function GetBase() As MaterialNews
        Return DirectCast(Me.MemberwiseClone(), MaterialNews)
    End Function
End Class

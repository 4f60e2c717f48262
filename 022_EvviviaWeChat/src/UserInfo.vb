#Region "企业号成员"

''' <summary>
''' Property names are lowercase to match the JSON field names, and inheriting EntityBase lets
''' ConvertHelper.FromDataRow and ToDataRow copy it to and from a DataRow.
''' </summary>
Public Class QYWeChatUser
    Inherits EntityBase
    Public Property userid As String
    Public Property name As String
    Public Property department As Generic.List(Of Integer)
    Public Property position As String
    Public Property mobile As String
    Public Property gender As Integer
    Public Property email As String
    Public Property weixinid As String
    Public Property avatar_mediaid As String
    Public Property enable As Integer
    Public Property extattr As UserExtAttr
End Class

Public Class UserExtAttr
    ''' <summary>
    ''' Starts as an empty list, so a new instance serializes attrs as an empty array and callers
    ''' can add to it without creating it first.
    ''' </summary>
    Public Property attrs As New Generic.List(Of UserAttr)
End Class
Public Class UserAttr
    Public Property name As String
    Public Property value As String
End Class
#End Region

''' <summary>
''' Inherits MmsgResult's result fields; unlike QYWeChatUser it carries avatar and status instead of
''' avatar_mediaid and enable.
''' </summary>
Public Class QYGetUserResult
    Inherits MmsgResult
    Public Property userid As String
    Public Property name As String
    Public Property department As New Generic.List(Of Integer)
    Public Property position As String
    Public Property mobile As String
    Public Property gender As Integer
    Public Property email As String
    Public Property weixinid As String
    Public Property avatar As String
    Public Property status As Short
    Public Property extattr As UserExtAttr
End Class

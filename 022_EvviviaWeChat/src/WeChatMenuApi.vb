''' <summary>
''' Abstract base for custom-menu operations: subclasses get, create and delete menus, and they read
''' the token through the protected Access_Token property instead of receiving it on each call. The
''' only constructor stores the token and throws ArgumentException when it is null or empty, so
''' every instance holds a non-empty token. GetWeChatMenuApi builds QYWeChatMenuApi for ApiType.QY
''' and forwards the optional agentid to it. Any other type gets MPWeChatMenuApi, which receives no
''' agentid.
''' </summary>
Friend MustInherit Class WeChatMenuApi
    Inherits WeChatApi

    Private _access_token As String

    ''' <summary>
    ''' 获取自定义菜单配置
    ''' </summary>
    ''' <returns></returns>
    Public MustOverride Function GetMenus() As String

    ''' <summary>
    ''' 创建自定义菜单
    ''' </summary>
    ''' <returns></returns>
    Public MustOverride Function CreateMenus(menujsonstring As String, s_menuid As Integer) As MmsgResult

    ''' <summary>
    ''' 删除自定义菜单
    ''' </summary>
    ''' <returns></returns>
    Public MustOverride Function DeleteMenus(s_menuid As Integer) As MmsgResult

    Public Sub New(access_token As String)
        _access_token = access_token
        If String.IsNullOrEmpty(_access_token) Then
            Throw New ArgumentException("菜单接口必须传入有效的access_token！")
        End If
    End Sub

    Protected ReadOnly Property Access_Token As String
        Get
            Return _access_token
        End Get
    End Property

    Public Shared Function GetWeChatMenuApi(type As ApiType, s_id As String, s_secret As String, access_token As String, Optional agentid As String = Nothing) As WeChatMenuApi

        Select Case type
            Case ApiType.QY
                Return New QYWeChatMenuApi(s_id, s_secret, access_token, agentid)
            Case Else
                Return New MPWeChatMenuApi(s_id, s_secret, access_token)
        End Select

    End Function

End Class

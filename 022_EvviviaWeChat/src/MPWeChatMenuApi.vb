Imports System.Text

''' <summary>
''' 公众号的自定义菜单与个性化菜单（menuid大于0）接口
''' </summary>
Friend Class MPWeChatMenuApi
    Inherits WeChatMenuApi

    ''' <summary>
    ''' The token goes to the base class and is read back by Url as Access_Token. The id and secret
    ''' are stored on the instance, the secret in the property named Secrect.
    ''' </summary>
    Public Sub New(ByVal s_id As String, ByVal s_secret As String, ByVal access_token As String)
        MyBase.New(access_token)
        Me.ID = s_id
        Me.Secrect = s_secret
    End Sub

    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

    ''' <summary>
    ''' Every call uses the instance's token, so the menu methods take no token parameter.
    ''' </summary>
    Private Function Url(ByVal s_name As String) As String
        Return String.Format("https://api.weixin.qq.com/cgi-bin/menu/{0}?access_token={1}", s_name, Access_Token)
    End Function

    Public Overrides Function GetMenus() As String
        ' Returns the reply JSON as text, without deserialising it.
        Return RequestUtility.HttpGet(Url("get"), Encoding.UTF8)
    End Function

    ''' <summary>
    ''' s_menuid大于0时创建个性化菜单（返回MmsgAddConditionalMenuResult），否则创建自定义菜单
    ''' </summary>
    Public Overrides Function CreateMenus(ByVal menujsonstring As String, ByVal s_menuid As Integer) As MmsgResult
        ' A positive s_menuid selects addconditional; 0 or a negative value creates the default
        ' menu. menujsonstring is posted unchanged either way.
        If s_menuid > 0 Then
            Return ConvertHelper.FromJson(Of MmsgAddConditionalMenuResult)(RequestUtility.HttpPost(Url("addconditional"), menujsonstring))
        End If
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(Url("create"), menujsonstring))
    End Function

    ''' <summary>
    ''' s_menuid大于0时删除该个性化菜单，否则删除全部菜单
    ''' </summary>
    Public Overrides Function DeleteMenus(ByVal s_menuid As Integer) As MmsgResult
        If s_menuid > 0 Then
            ' The id is sent as a string; for example, 42 goes out as {"menuid":"42"}.
            Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(Url("delconditional"), ConvertHelper.ToJson(New With {.menuid = s_menuid.ToString})))
        End If
        ' Deleting every menu is a plain GET with no body.
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpGet(Url("delete"), Encoding.UTF8))
    End Function

    ''' <summary>
    ''' 测试个性化菜单匹配结果（user_id为openid或微信号），返回原始JSON
    ''' </summary>
    Public Function TryMatchConditionalMenu(ByVal s_user_id As String) As String
        ' The matching result comes back as raw JSON text.
        Return RequestUtility.HttpPost(Url("trymatch"), ConvertHelper.ToJson(New With {.user_id = s_user_id}))
    End Function
End Class

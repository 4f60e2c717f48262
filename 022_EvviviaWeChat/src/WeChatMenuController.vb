''' <summary>
''' 用调用菜单接口的类
''' </summary>
Public MustInherit Class WeChatMenuController
    Inherits WeChatController

    Public MustOverride Function GetMenus() As String
    Public MustOverride Function CreateMenus(ByVal menujsonstring As String, s_menuid As Integer) As MmsgResult
    Public MustOverride Function DeleteMenus(s_menuid As Integer) As MmsgResult

    ''' <summary>
    ''' Only ApiType.QY builds the agent-bound controller; every other type gets an MP controller
    ''' and agentid is ignored.
    ''' </summary>
    Public Shared Function GetMenuController(ByVal Type As ApiType, ByVal o_publicnoinfo As WeChatPublicNoInfo, Optional agentid As String = Nothing) As WeChatMenuController
        Select Case Type
            Case ApiType.QY
                ''企业号 菜单接用不原来的写法
                Return New QYWeChatMenuController(o_publicnoinfo, agentid)
            Case Else
                Return New MPWeChatMenuController(o_publicnoinfo)
        End Select

    End Function

    Public Sub New(ByVal o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
End Class
''' <summary>
''' 个人号菜单接口
''' </summary>
''' <remarks></remarks>
Public Class MPWeChatMenuController
    Inherits WeChatMenuController

    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

    Public Sub New(ByVal o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub

    ''' <summary>
    ''' menujsonstring为Nothing 为查指定menuid 否则为创建菜单
    ''' </summary>
    Public Overrides Function CreateMenus(ByVal menujsonstring As String, s_menuid As Integer) As MmsgResult
        ' Uncertified accounts are refused conditional menus (menu id above 0) without an API
        ' call; a menu id of 0 or less goes through.
        If Not PublicNoIsCertified AndAlso s_menuid > 0 Then Return MmsgResult.DefaultResult("未认证公众号不能使用个性化菜单！")
        ' Each call builds a fresh menu API and reads AccessToken anew, so the token is looked up
        ' per request.
        Return WeChatMenuApi.GetWeChatMenuApi(ApiType.MP, ID, Secrect, AccessToken, Nothing).CreateMenus(menujsonstring, s_menuid)
    End Function

    Public Overrides Function DeleteMenus(s_menuid As Integer) As MmsgResult
        Return WeChatMenuApi.GetWeChatMenuApi(ApiType.MP, ID, Secrect, AccessToken, Nothing).DeleteMenus(s_menuid)
    End Function

    Public Overrides Function GetMenus() As String
        Return WeChatMenuApi.GetWeChatMenuApi(ApiType.MP, ID, Secrect, AccessToken, Nothing).GetMenus()
    End Function

    Public Function TryMatchConditionalMenu(ByVal s_user_id As String) As String
        ' Builds MPWeChatMenuApi directly because TryMatchConditionalMenu exists only on the MP
        ' class, not through the factory.
        Return New MPWeChatMenuApi(ID, Secrect, AccessToken).TryMatchConditionalMenu(s_user_id)
    End Function
End Class

''' <summary>
''' 企业号菜单接口
''' </summary>
''' <remarks></remarks>
Public Class QYWeChatMenuController
    Inherits WeChatMenuController
    ''' <summary>
    ''' Set once in the constructor and passed to every API instance, separately from the s_agentid
    ''' argument of each call.
    ''' </summary>
    Private Property MenuAgentId As String
    Public Sub New(ByVal o_publicnoinfo As WeChatPublicNoInfo, agentid As String)
        MyBase.New(o_publicnoinfo)
        Me.MenuAgentId = agentid
    End Sub


    ''' <summary>
    ''' Unlike the MP controller, no certification check is made before calling the API.
    ''' </summary>
    Public Overrides Function CreateMenus(ByVal menujsonstring As String, s_agentid As Integer) As MmsgResult
        Return WeChatMenuApi.GetWeChatMenuApi(ApiType.QY, ID, Secrect, AccessToken, MenuAgentId).CreateMenus(menujsonstring, s_agentid)
    End Function

    Public Overrides Function DeleteMenus(s_agentid As Integer) As MmsgResult
        Return WeChatMenuApi.GetWeChatMenuApi(ApiType.QY, ID, Secrect, AccessToken, MenuAgentId).DeleteMenus(s_agentid)
    End Function

    Public Overrides Function GetMenus() As String
        Return WeChatMenuApi.GetWeChatMenuApi(ApiType.QY, ID, Secrect, AccessToken, MenuAgentId).GetMenus()
    End Function

    Protected Overrides ReadOnly Property Type() As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property
End Class

' Job 4, menus: the public account's menu and conditional menus (by tag), the enterprise menu of
' each agent.
Imports Evvivia.WeChat
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>
''' Each controller gets its own new account unless one is passed, so menus made here never meet
''' those of another test.
''' </summary>
Public Class MenuTests
    Inherits WeChatTest

    <Fact>
    Public Sub MenusAreCreatedMatchedAndDeleted()
        Dim menus = Controller(Of MPWeChatMenuController)(ApiType.MP, ControllerTypeEnum.Menu)
        Dim group As New MmsgMenuGroup
        group.AddButton("click", "K1", "Help")
        group.AddSubGroup("More").AddButton("view", "http://m", "Site")
        Assert.True(menus.CreateMenus(group.ToJson(), 0).Success)
        Dim got = ConvertHelper.FromJson(Of MmsgConditionalMenu)(menus.GetMenus())
        Assert.Equal("K1", got.menu.button(0).key)
        Assert.Equal("http://m", got.menu.button(1).sub_button(0).url)

        ' A conditional menu shows to the followers of its tag.
        Dim vip As New MmsgMenuConditionalGroup With {.matchrule = New MmsgMenuMatchrule With {.tag_id = "5"}}
        vip.AddButton("click", "VIP", "Vip")
        Dim id = CType(menus.CreateMenus(vip.ToJson(), 1), MmsgAddConditionalMenuResult).menuid
        ' Follower o1 now carries tag 5, which matches the matchrule's tag_id "5"; o2 has no tags,
        ' so it gets the default menu's K1.
        Server.Follower("o1")("tagid_list") = New JArray(5)
        Assert.Equal("VIP", CStr(JObject.Parse(menus.TryMatchConditionalMenu("o1"))("button")(0)("key")))
        Assert.Equal("K1", CStr(JObject.Parse(menus.TryMatchConditionalMenu("o2"))("button")(0)("key")))
        Assert.True(menus.DeleteMenus(CInt(id)).Success)
        ' Once the conditional menu is deleted by its id, o1 falls back to the default menu.
        Assert.Equal("K1", CStr(JObject.Parse(menus.TryMatchConditionalMenu("o1"))("button")(0)("key")))

        Dim uncertified = Account()
        uncertified.IsCertified = False
        Dim plain = Controller(Of MPWeChatMenuController)(ApiType.MP, ControllerTypeEnum.Menu, uncertified)
        ' The same conditional menu is refused when the account has IsCertified set to False.
        Assert.False(plain.CreateMenus(vip.ToJson(), 1).Success)
        ' Deleting id 0 removes the default menu, so fetching it afterwards returns errcode 46003
        ' instead of a menu.
        Assert.True(menus.DeleteMenus(0).Success)
        Assert.Equal(46003, CInt(JObject.Parse(menus.GetMenus())("errcode")))

        ' Each enterprise agent has its own menu.
        Dim info = Account()
        ' Both agent controllers share one account, so only the agent id keeps their menus apart;
        ' agent 8 never got a menu.
        Dim agent7 = Controller(Of QYWeChatMenuController)(ApiType.QY, ControllerTypeEnum.Menu, info, 7)
        Assert.True(agent7.CreateMenus(group.ToJson(), 7).Success)
        Assert.Equal("K1", ConvertHelper.FromJson(Of MmsgConditionalMenu)(agent7.GetMenus()).menu.button(0).key)
        Dim agent8 = Controller(Of QYWeChatMenuController)(ApiType.QY, ControllerTypeEnum.Menu, info, 8)
        Assert.Equal(46003, CInt(JObject.Parse(agent8.GetMenus())("errcode")))
    End Sub
End Class

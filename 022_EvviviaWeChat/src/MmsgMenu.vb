''' <summary>
''' Models custom menus in two ways: a flat set of classes (MmsgMenu, MmsgMenu_ButtonGroup,
''' MmsgMenu_SubButton) where one button class carries every field, and a typed builder set rooted
''' in MmsgMenuGroup. In the builder, MmsgMenuGroup.AddButton and MmsgSubMenuButton.AddButton both
''' pass the type string to MmsgMenuHelper.GetMmsgMenu, which picks the subclass. That subclass
''' holds only the field its type uses: url, media_id or key. AddSubGroup adds a second-level
''' container and returns it so the caller can fill it. The conditional variants add a matchrule
''' next to the buttons.
''' </summary>
Public Class MmsgMenuBase
    Inherits EntityBase
    Implements IMmsgMenu

    ''' <summary>
    ''' 按钮描述，不能为空，不超过16个字节
    ''' </summary>
    ''' <remarks></remarks>
    Public Property name As String Implements IMmsgMenu.name

End Class

Public Class MmsgMenuButton
    Inherits MmsgMenuBase
    ''' <summary>
    ''' 菜单的响应动作类型，view表示网页类型，click表示点击类型，miniprogram表示小程序类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Property type As String

    ''' <summary>
    ''' type can only be set through this constructor, so every subclass must pass a type string up.
    ''' </summary>
    Public Sub New(vtype As String)
        type = vtype
    End Sub

End Class

Public Class MmsgMenu
    Inherits JsonDataBase
    ''' <summary>
    ''' 菜单信息列表，二级菜单的个数应为1～5个，二级菜单的按钮的字节数不能超过40字节
    ''' </summary>
    Public Property menu As MmsgMenu_ButtonGroup

End Class

''' <summary>
''' 个性化菜单
''' </summary>
''' <remarks></remarks>
Public Class MmsgConditionalMenu
    Inherits MmsgMenu

    ''' <summary>
    ''' 个性化菜单信息列表，二级菜单的个数应为1～5个，二级菜单的按钮的字节数不能超过40字节
    ''' </summary>
    ''' <remarks></remarks>
    Public Property conditionalmenu As List(Of MmsgMenu_ConditionalButtonGroup)

End Class

Public Class MmsgMenu_ConditionalButtonGroup
    Inherits MmsgMenu_ButtonGroup

    ''' <summary>
    ''' Holds the matching rule for this personalised group, next to the menuid and button list it
    ''' inherits.
    ''' </summary>
    Public Property matchrule As MmsgMenuMatchrule


End Class

Public Class MmsgMenu_ButtonGroup
    ''' <summary>
    '''个性化菜单的id，可以通过自定义菜单查询接口获取
    ''' </summary>
    ''' <remarks></remarks>
    Public Property menuid As String

    ''' <summary>
    ''' 菜单信息列表，二级菜单的个数应为1～5个，二级菜单的按钮的字节数不能超过40字节
    ''' </summary>
    ''' <remarks></remarks>
    Public Property button As List(Of MmsgMenu_SubButton)
End Class

''' <summary>
''' One class serves every button type, so fields the chosen type does not use stay Nothing;
''' sub_button refers to this same class, which allows nesting.
''' </summary>
Public Class MmsgMenu_SubButton
    ''' <summary>
    ''' 菜单的响应动作类型，view表示网页类型，click表示点击类型，miniprogram表示小程序类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Property type As String
    ''' <summary>
    ''' click类型必须	菜单KEY值，用于消息接口推送，不超过128字节
    ''' </summary>
    ''' <remarks></remarks>
    Public Property key As String
    ''' <summary>
    ''' 按钮描述，不能为空，不超过16个字节
    ''' </summary>
    ''' <remarks></remarks>
    Public Property name As String
    ''' <summary>
    ''' view类型必须	网页链接，用户点击菜单可打开链接，不超过1024字节
    ''' </summary>
    ''' <remarks></remarks>
    Public Property url As String
    ''' <summary>
    ''' 二级菜单数组，个数应为1～5个
    ''' </summary>
    ''' <remarks></remarks>
    Public Property sub_button As List(Of MmsgMenu_SubButton)

End Class

Public Class MmsgMenuGroup
    Inherits EntityBase
    ''' <summary>
    ''' Typed as the base class so that leaf buttons and MmsgSubMenuButton containers can sit in the
    ''' same top-level list, in the order they were added.
    ''' </summary>
    Public Property button As List(Of MmsgMenuBase)

    Public Sub New()
        button = New List(Of MmsgMenuBase)
    End Sub

    ''' <summary>
    ''' 增加一个单一的菜单项目
    ''' </summary>
    ''' <param name="s_type">菜单类型</param>
    ''' <param name="s_name">菜单名称</param>
    ''' <param name="s_value">菜单值</param>
    ''' <remarks></remarks>
    Public Sub AddButton(s_type As String, s_value As String, s_name As String)
        ' The value argument comes before the name; depending on the type, the helper stores the
        ' value as url, media_id or key.
        button.Add(MmsgMenuHelper.GetMmsgMenu(s_type, s_value, s_name))
    End Sub

    ''' <summary>
    ''' Returns the same instance that was just added to the list, so buttons added to it later
    ''' still appear under this group.
    ''' </summary>
    Public Function AddSubGroup(s_name As String) As MmsgSubMenuButton

        Dim subGroup As New MmsgSubMenuButton(s_name)
        button.Add(subGroup)
        Return subGroup

    End Function

End Class
''' <summary>
''' 条件菜单
''' </summary>
''' <remarks></remarks>
Public Class MmsgMenuConditionalGroup
    Inherits MmsgMenuGroup

    Public matchrule As MmsgMenuMatchrule

End Class

Public Class MmsgSubMenuButton
    Inherits MmsgMenuBase

    ''' <summary>
    ''' Holds only MmsgMenuButton leaves, so a sub-group cannot contain another sub-group, which
    ''' limits the builder to two levels.
    ''' </summary>
    Public Property sub_button As List(Of MmsgMenuButton)
    ''' <summary>
    '''创建一个空的子菜单
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        sub_button = New List(Of MmsgMenuButton)

    End Sub

    ''' <summary>
    ''' 创建一个有菜单内容的子菜单
    ''' </summary>
    ''' <param name="name"></param>
    ''' <remarks></remarks>
    Public Sub New(name As String)
        ' Runs the parameterless constructor first so sub_button exists before any AddButton call;
        ' without it, AddButton would fail on a Nothing list.
        Me.New()
        Me.name = name
    End Sub


    ''' <summary>
    ''' 增加一个单一的菜单项目
    ''' </summary>
    ''' <param name="s_type">菜单类型</param>
    ''' <param name="s_name">菜单名称</param>
    ''' <param name="s_value">菜单值</param>
    ''' <remarks></remarks>
    Public Sub AddButton(s_type As String, s_value As String, s_name As String)
        sub_button.Add(MmsgMenuHelper.GetMmsgMenu(s_type, s_value, s_name))
    End Sub
End Class

Public Class MmsgMenuThirdButton
    Inherits MmsgMenuButton

    ''' <summary>
    '''调用新增永久素材接口返回的合法media_id
    ''' </summary>
    ''' <remarks></remarks>
    Public Property media_id As String

    ''' <summary>
    ''' Leaves media_id and name as Nothing for the caller to set.
    ''' </summary>
    Public Sub New(s_type As String)
        MyBase.New(s_type)
    End Sub

    Public Sub New(s_type As String, s_media_id As String, s_name As String)
        MyBase.New(s_type)
        Me.media_id = s_media_id
        Me.name = s_name
    End Sub

End Class

Public Class MmsgMenuClickButton
    Inherits MmsgMenuButton
    ''' <summary>
    '''click类型的时候必须	菜单KEY值，用于消息接口推送，不超过128字节
    ''' </summary>
    ''' <remarks></remarks>
    Public Property key As String

    ''' <summary>
    ''' Leaves key and name as Nothing for the caller to set.
    ''' </summary>
    Public Sub New(s_type As String)
        MyBase.New(s_type)
    End Sub
    Public Sub New(s_type As String, s_key As String, s_name As String)
        MyBase.New(s_type)
        Me.name = s_name
        Me.key = s_key
    End Sub
End Class
''' <summary>
''' 菜单帮助类
''' </summary>
''' <remarks></remarks>
Public Class MmsgMenuHelper

    ''' <summary>
    ''' Returns an empty button chosen by type. With "view" the result is a MmsgMenuViewButton whose
    ''' type is fixed inside that class. With "media_id" or "view_limited" the result is a
    ''' MmsgMenuThirdButton. Any other string, including unknown ones, falls to MmsgMenuClickButton
    ''' with that type kept.
    ''' </summary>
    Public Shared Function GetMmsgMenu(type As String) As MmsgMenuButton

        Select Case type

            Case Evvivia.WeChat.ButtonType.view.ToString
                Return New MmsgMenuViewButton()

            Case Evvivia.WeChat.ButtonType.media_id.ToString, Evvivia.WeChat.ButtonType.view_limited.ToString
                Return New MmsgMenuThirdButton(type)

            Case Else
                Return New MmsgMenuClickButton(type)

        End Select

    End Function
    ''' <summary>
    ''' 获取菜单按钮
    ''' </summary>
    ''' <param name="s_type"></param>
    ''' <param name="s_value"></param>
    ''' <param name="s_name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMmsgMenu(s_type As String, s_value As String, s_name As String) As MmsgMenuButton

        ' Same dispatch, but fills the fields. For example, ("click", "K1", "Help") gives a
        ' MmsgMenuClickButton with key K1 and name Help. With "media_id", K1 would become media_id
        ' instead.
        Select Case s_type

            Case Evvivia.WeChat.ButtonType.view.ToString
                Return New MmsgMenuViewButton(s_value, s_name)

            Case Evvivia.WeChat.ButtonType.media_id.ToString, Evvivia.WeChat.ButtonType.view_limited.ToString
                Return New MmsgMenuThirdButton(s_type, s_value, s_name)

            Case Else
                Return New MmsgMenuClickButton(s_type, s_value, s_name)

        End Select

    End Function

End Class

Public Class MmsgMenuViewButton
    Inherits MmsgMenuButton
    ''' <summary>
    '''view类型的时候必须	网页链接，用户点击菜单可打开链接，不超过1024字节
    ''' </summary>
    ''' <remarks></remarks>
    Public Property url As String

    Public Sub New()

        ' The type is always view here, whatever the caller asked for, so url is the field that
        ' applies.
        MyBase.New(Evvivia.WeChat.ButtonType.view.ToString)

    End Sub

    Public Sub New(s_url As String, s_name As String)
        MyBase.New(Evvivia.WeChat.ButtonType.view.ToString)
        url = s_url
        name = s_name

    End Sub

End Class

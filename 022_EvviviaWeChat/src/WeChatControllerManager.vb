''' <summary>
''' 用于处理调用API之前要做的准备工作
''' </summary>
Public NotInheritable Class WeChatControllerManager
    ''' <summary>
    ''' Builds the controller for the requested kind, then returns it converted to the caller's
    ''' Controller type. The type argument must match the kind chosen in e_controllertype, or the
    ''' conversion fails at runtime. i_agentid is used only by the Media and Menu factories.
    ''' </summary>
    Public Shared Function GetController(Of Controller As WeChatController)(e_type As ApiType, e_controllertype As ControllerTypeEnum, o_publicnoinfo As WeChatPublicNoInfo, Optional i_agentid As Integer = 0) As Controller
        Dim o As Object = Nothing

        ' If no case matches, o stays Nothing and Nothing is returned.
        Select Case e_controllertype
            Case ControllerTypeEnum.Send
                o = WeChatSendMessageController.GetSendMessageController(e_type, o_publicnoinfo)
            Case ControllerTypeEnum.Media
                o = WeChatMediaController.GetMediaController(e_type, o_publicnoinfo, i_agentid)
            Case ControllerTypeEnum.Menu
                o = WeChatMenuController.GetMenuController(e_type, o_publicnoinfo, i_agentid)
            Case ControllerTypeEnum.User
                o = WeChatUserController.GetUserController(e_type, o_publicnoinfo)
            Case ControllerTypeEnum.Agent
                ' The Agent factory takes no API type, so e_type has no effect here.
                o = WeChatAgentController.GetAgentController(o_publicnoinfo)
            Case ControllerTypeEnum.Kf
                o = WeChatKfController.GetKfController(e_type, o_publicnoinfo)
            Case ControllerTypeEnum.QyChat
                o = WeChatQyChatController.GetQyChatController(e_type, o_publicnoinfo)
            Case ControllerTypeEnum.Common
                o = WeChatCommonController.GetCommonController(e_type, o_publicnoinfo)
        End Select

        ' The QyChat factory returns Nothing for any type except QY, so that result can also reach
        ' the caller as Nothing.
        Return o
    End Function
End Class

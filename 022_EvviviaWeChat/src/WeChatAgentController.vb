''' <summary>
''' 企业号Agent相关Controller
''' </summary>
Public Class WeChatAgentController
    Inherits WeChatController

    Public Sub New(ByVal o_publicnoinfo As WeChatPublicNoInfo)
        ' The account info is handed to the base controller, which supplies the AccessToken used
        ' by every call below.
        MyBase.New(o_publicnoinfo)
    End Sub

    ''' <summary>
    ''' 获取Agent列表
    ''' </summary>
    Public Function GetAgentList() As WeChatQYAgentList

        ' Each call creates a new WeChatAgentApi and passes the base class's current AccessToken.
        Return New WeChatAgentApi().GetAgentList(Me.AccessToken)

    End Function

    ''' <summary>
    ''' 获取Agent详细信息
    ''' </summary>
    ''' <param name="s_agentid">Agent id</param>
    Public Function GetAgentInfo(ByVal s_agentid As String) As WeChatQYAgent

        Return New WeChatAgentApi().GetAgentInfo(Me.AccessToken, s_agentid)

    End Function

    ''' <summary>
    ''' 设置Agent信息
    ''' </summary>
    ''' <param name="s_agentinfojson">Agent信息json</param>
    Public Function SetAgentInfo(ByVal s_agentinfojson As String) As MmsgResult

        Return New WeChatAgentApi().SetAgentInfo(Me.AccessToken, s_agentinfojson)

    End Function


    ''' <summary>
    ''' Fixes this controller's type as QY, whatever account info it was built with.
    ''' </summary>
    Protected Overloads Overrides ReadOnly Property Type() As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property

#Region "Shared Function"

    ''' <summary>
    ''' Does the same as calling the constructor directly.
    ''' </summary>
    Public Shared Function GetAgentController(ByVal o_publicnoinfo As WeChatPublicNoInfo) As WeChatAgentController
        Return New WeChatAgentController(o_publicnoinfo)
    End Function


#End Region


End Class

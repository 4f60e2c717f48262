''' <summary>
''' Defines the group-chat operations, which are implemented only for the QY API. The factory
''' returns a QY instance for ApiType.QY and Nothing for any other type, so callers must check for
''' Nothing. The QY subclass forwards each operation to WeChatQyChatApi.GetWeChatQyChatApi(Me.Type),
''' with the inherited AccessToken as the first argument. The chat details and the messages are
''' passed through as JSON strings.
''' </summary>
Public MustInherit Class WeChatQyChatController
    Inherits WeChatController
    Public MustOverride Function CreateChat(s_chatinfojson As String) As MmsgResult
    Public MustOverride Function UpdateChat(s_chatinfojson As String) As MmsgResult
    Public MustOverride Function QuitChat(s_chatid As String, s_op_user As String) As MmsgResult
    Public MustOverride Function ClearChatNotify(s_op_user As String, s_chattype As String, s_id As String) As MmsgResult
    Public MustOverride Function SetChatMute(s_access_token As String, Optional l_muteuserlist As List(Of String) = Nothing, Optional l_unmuteuserlist As List(Of String) = Nothing) As SetQyChatMuteListResult
    Public MustOverride Function GetChatList(s_chatid As String) As MmsgQYGetQyChatListResult
    Public MustOverride Function SendChatMessage(s_chatmsgjson As String) As MmsgResult
    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    Public Shared Function GetQyChatController(Type As ApiType, o_publicnoinfo As WeChatPublicNoInfo) As WeChatQyChatController
        Select Case Type
            Case ApiType.QY
                Return New QYWeChatQyChatController(o_publicnoinfo)
            Case Else
                ' There is no implementation for other types. Nothing is returned instead of an
                ' exception being thrown.
                Return Nothing
        End Select
    End Function
End Class
''' <summary>
''' Fixes Type to QY, so each call goes to the QY group-chat API.
''' </summary>
Public Class QYWeChatQyChatController
    Inherits WeChatQyChatController
    Public Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub

    Protected Overrides ReadOnly Property Type As WeChat.ApiType
        Get
            Return ApiType.QY
        End Get
    End Property
    ''' <summary>
    ''' The JSON is forwarded as it is. It is not parsed or checked here.
    ''' </summary>
    Public Overrides Function CreateChat(s_chatinfojson As String) As MmsgResult
        Return WeChatQyChatApi.GetWeChatQyChatApi(Me.Type).CreateChat(Me.AccessToken, s_chatinfojson)
    End Function

    Public Overrides Function GetChatList(s_chatid As String) As MmsgQYGetQyChatListResult
        Return WeChatQyChatApi.GetWeChatQyChatApi(Me.Type).GetChatList(Me.AccessToken, s_chatid)
    End Function

    Public Overrides Function UpdateChat(s_chatinfojson As String) As MmsgResult
        Return WeChatQyChatApi.GetWeChatQyChatApi(Me.Type).UpdateChat(Me.AccessToken, s_chatinfojson)
    End Function

    Public Overrides Function QuitChat(s_chatid As String, s_op_user As String) As MmsgResult
        Return WeChatQyChatApi.GetWeChatQyChatApi(Me.Type).QuitChat(Me.AccessToken, s_chatid, s_op_user)
    End Function

    Public Overrides Function ClearChatNotify(s_op_user As String, s_chattype As String, s_id As String) As MmsgResult
        Return WeChatQyChatApi.GetWeChatQyChatApi(Me.Type).ClearChatNotify(Me.AccessToken, s_op_user, s_chattype, s_id)
    End Function

    Public Overrides Function SendChatMessage(s_chatmsgjson As String) As MmsgResult
        Return WeChatQyChatApi.GetWeChatQyChatApi(Me.Type).SendChatMessage(Me.AccessToken, s_chatmsgjson)
    End Function

    Public Overrides Function SetChatMute(s_access_token As String, Optional l_muteuserlist As List(Of String) = Nothing, Optional l_unmuteuserlist As List(Of String) = Nothing) As SetQyChatMuteListResult
        ' The controller's own AccessToken is sent, and the s_access_token argument is not
        ' forwarded. Either list may be left as Nothing.
        Return WeChatQyChatApi.GetWeChatQyChatApi(Me.Type).SetChatMute(Me.AccessToken, l_muteuserlist, l_unmuteuserlist)
    End Function
End Class

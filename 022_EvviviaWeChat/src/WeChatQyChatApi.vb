''' <summary>
''' Declares enterprise-account group chat calls for creating, updating, leaving, muting, listing
''' and messaging chats, each taking an access token first. Create, update and send receive the chat
''' or message body as a single string. Instances come from GetWeChatQyChatApi, which builds a
''' QYWeChatQyChatApi for QY.
''' </summary>
Friend MustInherit Class WeChatQyChatApi
  Inherits WeChatApi

  Public Shared Function GetWeChatQyChatApi(ByVal type As ApiType) As WeChatQyChatApi
    Select Case type
      Case ApiType.QY
        Return New QYWeChatQyChatApi
      Case Else
        ' Any other ApiType yields Nothing, so callers must check the result before use.
        Return Nothing
    End Select
  End Function

  '群聊
  Public MustOverride Function CreateChat(ByVal s_access_token As String, ByVal s_chatinfojson As String) As MmsgResult
  Public MustOverride Function UpdateChat(ByVal s_access_token As String, ByVal s_chatinfojson As String) As MmsgResult
  Public MustOverride Function QuitChat(ByVal s_access_token As String, ByVal s_chatid As String, ByVal s_op_user As String) As MmsgResult
  Public MustOverride Function ClearChatNotify(ByVal s_access_token As String, ByVal s_op_user As String, ByVal s_chattype As String, ByVal s_id As String) As MmsgResult
  Public MustOverride Function SetChatMute(ByVal s_access_token As String, Optional l_muteuserlist As List(Of String) = Nothing, Optional l_unmuteuserlist As List(Of String) = Nothing) As SetQyChatMuteListResult
  Public MustOverride Function GetChatList(ByVal s_access_token As String, ByVal s_chatid As String) As MmsgQYGetQyChatListResult
  Public MustOverride Function SendChatMessage(ByVal s_access_token As String, ByVal s_chatmsgjson As String) As MmsgResult


  Protected Sub New()

  End Sub
End Class

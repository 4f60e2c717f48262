' Test base: starts the WeChat server stand-in on the port the tests' App.config points 022 at,
' and makes accounts on it. Each account is new, so 022's process-wide token cache starts empty.
Imports Evvivia.WeChat
Imports WeChatServer

Public MustInherit Class WeChatTest
    Implements IDisposable

    Protected ReadOnly Server As New ApiServer(52081)

    ''' <summary>A new account registered on the server (app id and secret).</summary>
    Protected Function Account() As WeChatPublicNoInfo
        Dim id As String = "wx" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Server.Accounts(id) = "secret" & id
        Return New WeChatPublicNoInfo With {.DeveloperID = id, .DeveloperSecret = "secret" & id, .IsCertified = True}
    End Function

    Protected Function Controller(Of T As WeChatController)(type As ApiType, kind As ControllerTypeEnum, Optional info As WeChatPublicNoInfo = Nothing, Optional agentid As Integer = 0) As T
        Return WeChatControllerManager.GetController(Of T)(type, kind, If(info, Account()), agentid)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
    End Sub
End Class

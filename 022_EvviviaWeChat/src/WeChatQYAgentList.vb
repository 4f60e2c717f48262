''' <summary>
''' Adds to MmsgResult a public agentlist field that starts as an empty list.
''' </summary>
Public Class WeChatQYAgentList
    Inherits MmsgResult
    Public agentlist As New List(Of WeChatQYAgent)

End Class

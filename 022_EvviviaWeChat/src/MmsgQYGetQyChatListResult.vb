''' <summary>
''' Result type that adds a returned QyChatInfo to MmsgResult.
''' </summary>
Public Class MmsgQYGetQyChatListResult
    Inherits MmsgResult

    Public Property chat_info As QyChatInfo
End Class

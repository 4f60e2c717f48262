''' <summary>
''' IEntity is an empty marker; API and controller types expose their ApiType, and text requests
''' expose content plus a splitter.
''' </summary>
Public Interface IEntity
End Interface

Public Interface IWeChatApi
    ReadOnly Property Type As ApiType
End Interface

Public Interface IWeChatController
    ReadOnly Property Type As ApiType
End Interface

''' <summary>
''' 文本消息（公众号与企业号）
''' </summary>
Public Interface IRequestTextContext
    Property Content As String
    Function GetTextContentSplitter() As TextContentSplitter
End Interface

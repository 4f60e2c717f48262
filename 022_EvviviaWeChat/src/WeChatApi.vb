''' <summary>
''' Base holding the ID and secret, plus each subclass's IWeChatApi type.
''' </summary>
Friend MustInherit Class WeChatApi
  Implements IWeChatApi

  Protected Property ID As String
  Protected Property Secrect As String

  Protected MustOverride ReadOnly Property Type As ApiType Implements IWeChatApi.Type

End Class

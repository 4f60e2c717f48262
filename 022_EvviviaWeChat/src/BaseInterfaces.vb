' Declares shared contracts: an API type, a JSON error code and message, a menu name, a Boolean
' check over an incoming request message, and XML loading of message contexts, with responses also
' converting back to XML.
Imports Evvivia.Extension
Imports Newtonsoft.Json

#Region "基类"
Public Interface IWeChatPublicNo
    ReadOnly Property Type() As ApiType

End Interface
Public Interface IJsonData
    Property errcode As ReturnCode

    Property errmsg As String
End Interface
Public Interface IMmsgMenu
    Property name As String

End Interface

Public Interface IRedirectRule

    Function CheckRule(ByVal requestMessage As RequestMessageBase) As Boolean

End Interface

Public Interface IRequestMessageContext

    Sub FromXml(ByVal xml As String)

End Interface

Public Interface IResponseMessageContext

    Function ToXml() As String

    Sub FromXml(ByVal xml As String)

End Interface
#End Region

''' <summary>
''' 微信服务器IP地址
''' </summary>
Public Class GetCallbackIPResult
    Inherits MmsgResult
    ''' <summary>
    ''' A list of address strings, left Nothing when no value is assigned.
    ''' </summary>
    Public Property ip_list As List(Of String)
End Class

''' <summary>
''' 带参数二维码
''' </summary>
Public Class CreateQrCodeResult
    Inherits MmsgResult
    ''' <summary>
    ''' CreateQrcode in MPWeChatCommonApi deserializes its reply into these three properties, and
    ''' GetQrcode later takes this ticket back.
    ''' </summary>
    Public Property ticket As String
    Public Property expire_seconds As Integer
    Public Property url As String
End Class

''' <summary>
''' 标签（公众号）
''' </summary>
Public Class MPTagValue
    Inherits EntityBase
    Public Property id As Integer
    Public Property name As String
    Public Property count As Integer
End Class

''' <summary>
''' 个性化菜单的匹配规则
''' </summary>
Public Class MmsgMenuMatchrule
    Inherits EntityBase
    ''' <summary>
    ''' All seven rule fields are strings, tag_id included, unlike MPTagValue.id which is Integer.
    ''' </summary>
    Public Property tag_id As String
    Public Property sex As String
    Public Property country As String
    Public Property province As String
    Public Property city As String
    Public Property client_platform_type As String
    Public Property language As String
End Class

''' <summary>
''' 企业号的应用密钥（群聊、客服等各一套）
''' </summary>
Public Class WeChatPublicNoSecret
    Inherits EntityBase
    ''' <summary>
    ''' SecretType names which of the account's secrets this is; Secret holds its value.
    ''' </summary>
    Public Property SecretType As SecretType
    Public Property Secret As String
End Class

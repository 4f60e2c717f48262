Imports System.Xml.Serialization

''' <summary>
''' 获取Token的请求对象
''' </summary>
Public Class RequestToken
    Inherits EntityBase

    ''' <summary>
    ''' Token类型,0:access_token;1.ticket
    ''' </summary>
    Public Property TokenType As Integer

    ''' <summary>
    ''' 公众号ID或企业微信的CorpID
    ''' </summary>
    Public Property ID As String

    ''' <summary>
    ''' 公众号和服务号可以填写AppSecret；企业微信的每个应用都拥有唯一的Secret。
    ''' </summary>
    Public Property Secrect As String

    ''' <summary>
    ''' 第三方用户唯一凭证
    ''' </summary>
    Public Property Code As String

    ''' <summary>
    ''' 第三方用户唯一凭证(公众号类型)
    ''' </summary>
    Public Property OpenID As String

    ''' <summary>
    ''' 公众号类型(0：企业号，1：订阅号，2：服务号,3:公众号平台个人订阅号)
    ''' </summary>
    Public Property PubNoType As Int16

    ''' <summary>
    ''' 是否初始化JSAPITICKET(公众号类型)
    ''' </summary>
    Public Property InitJsapiTicket As Boolean

End Class

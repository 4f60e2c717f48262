Imports System.Web

''' <summary>
''' API的抽象类
''' </summary>
Public MustInherit Class WeChatController
    Implements IWeChatController

    Private _PublicNoInfo As WeChatPublicNoInfo

    Protected Property PublicNoInfo() As WeChatPublicNoInfo
        Get
            Return _PublicNoInfo
        End Get
        Set(ByVal value As WeChatPublicNoInfo)
            _PublicNoInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from PublicNoInfo in the constructor; Secrect can later be replaced through
    ''' ResetSecrect.
    ''' </summary>
    Protected Property ID As String
    Protected Property Secrect As String

    Protected MustOverride ReadOnly Property Type As ApiType Implements IWeChatController.Type
    ''' <summary>
    ''' 如果有ID和Secret，且Token已过期，则从API获取（剩余有效期少于3分钟才重新获取Token）
    ''' 否则从缓存读取Token
    ''' </summary>
    Protected ReadOnly Property AccessToken() As String
        Get
            ' The cache is queried on every read, so each access may return a refreshed token.
            Dim e_AccessToken As AccessToken = AccessTokenContainer.AccessToken(Type, ID, Secrect, False)
            ' Returns String.Empty on a missing or errored token; a valid token is URL-escaped for
            ' use in a query string.
            Return If(e_AccessToken Is Nothing OrElse e_AccessToken.CheckError OrElse String.IsNullOrEmpty(e_AccessToken.access_token), String.Empty, Uri.EscapeDataString(e_AccessToken.access_token))
        End Get
    End Property

    ''' <summary>
    ''' 获取或刷新AccessToken
    ''' </summary>
    Protected Function GetOauth2AccessToken(ByVal s_code As String, Optional ByVal s_openid As String = Nothing) As AccessToken
        Dim e_AccessToken As AccessToken = Nothing
        ' With an openid, a token cached for that user is tried first; the code exchange below
        ' runs only if that fails.
        If Not String.IsNullOrEmpty(s_openid) Then
            e_AccessToken = AccessTokenContainer.GetOauth2AccessTokenByOpenid(Type, ID, Secrect, s_openid)
        End If

        If e_AccessToken Is Nothing OrElse e_AccessToken.CheckError Then
            e_AccessToken = AccessTokenContainer.GetOauth2AccessToken(Type, ID, Secrect, s_code)
        End If

        If e_AccessToken Is Nothing OrElse e_AccessToken.CheckError Then
            ' Both lookups failed: the message is the API's errmsg, or a fixed text when nothing
            ' came back.
            Throw New Exception(If(e_AccessToken Is Nothing, "无法获取Oauth2接口凭据！", e_AccessToken.errmsg))
        End If
        Return e_AccessToken
    End Function

    Friend Overridable Sub ResetSecrect(ByVal s_secret As String)
        Secrect = s_secret
    End Sub

    Protected ReadOnly Property PublicNoIsCertified
        Get
            ' Declared without a type, so it returns Object.
            Return PublicNoInfo.IsCertified
        End Get
    End Property

    Public Sub New(ByVal o_publicnoinfo As WeChatPublicNoInfo)
        ' ID and Secrect are copied once here; later changes to PublicNoInfo's fields do not
        ' update them.
        PublicNoInfo = o_publicnoinfo
        ID = PublicNoInfo.DeveloperID
        Secrect = PublicNoInfo.DeveloperSecret
    End Sub

End Class

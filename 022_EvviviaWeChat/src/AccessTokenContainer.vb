' Gets and caches access tokens, OAuth2 tokens and JS-API tickets, using one of four sources
' chosen by SharedValues.AccessTokenGetMode: a UDP service, a web service, a database table, or
' the in-memory collection backed by direct calls through WeChatAccessTokenController. Each public
' getter runs the same steps. It picks the mode, fetches or reuses a token in that mode's branch,
' writes the token into the shared AccessTokens collection, and returns it. GetAccessToken unpacks
' a RequestToken and sends it to the getter that matches its TokenType. It turns failures into an
' AccessToken that carries errcode and errmsg. WeChatAccessTokenController calls back into this
' class, so the two classes call each other.
Imports System.Collections.Concurrent
Imports Newtonsoft.Json

''' <summary>
''' 自动维护AccessToken的容器，支持并发
''' </summary>
Friend NotInheritable Class AccessTokenContainer

    ''' <summary>
    ''' The private constructor stops anyone from creating an instance, so all members are used
    ''' through the class itself.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Container相关"
    ''' <summary>
    ''' 线程安全的AccessToken容器
    ''' </summary>
    Private Shared ReadOnly Property AccessTokens As AccessTokenCollection
        Get
            ' The collection is created on first use of Nested, not when the outer class loads,
            ' and the same instance is shared by every caller.
            Return Nested.instance
        End Get
    End Property

    Private Class Nested
        ''' <summary>
        ''' In .NET, an explicit static constructor keeps the type from being initialised early, so
        ''' the instance below is built only when Nested is first touched.
        ''' </summary>
        Shared Sub New()
        End Sub
        Friend Shared ReadOnly instance As AccessTokenCollection = New AccessTokenCollection()
    End Class

    ''' <summary>
    ''' Doubles each single quote so a value can be placed inside a quoted SQL literal without
    ''' ending it early, for example a'b becomes a''b. A null or empty value is returned unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal s_value As String) As String
        If String.IsNullOrEmpty(s_value) Then
            Return s_value
        End If
        Return s_value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' 获取AccessToken
    ''' </summary>
    Public Shared ReadOnly Property AccessToken(ByVal e_type As ApiType, ByVal s_id As String, ByVal s_secret As String, Optional ByVal b_initJsapiTicket As Boolean = False) As AccessToken
        Get

            ' The enum value is kept as an Integer so it can be written into the SQL text and the
            ' PubNoType column.
            Dim i_pubnotype As Integer = e_type
            Dim token As AccessToken

            ' When AccessTokenGetContainQy is False, a QY-type request ignores the configured mode
            ' and falls through to Case Else, the in-memory path that calls the platform directly.
            Dim iGetMode As Integer = SharedValues.AccessTokenGetMode
            If SharedValues.AccessTokenGetContainQy = False And e_type = ApiType.QY Then
                iGetMode = AccessTokenGetModeEnum.服务自己获取
            End If

            Select Case iGetMode
                Case AccessTokenGetModeEnum.UDP服务获取
                    Dim rtoken As New RequestToken With {.ID = s_id, .Secrect = s_secret, .PubNoType = e_type, .TokenType = TokenTypeEnum.最新接口调用凭据, .InitJsapiTicket = b_initJsapiTicket}
                    ' The request is serialised to JSON after a fixed marker prefix. On success
                    ' the reply Content is parsed back as an AccessToken, and any other result
                    ' code makes the property return Nothing.
                    Dim result As FoxResult = UDPClient.Instance.ConnectToUDPServer("бTokenGetб" & rtoken.ToJson(False))
                    If result.ResultCode = FoxResultCode.Success Then
                        token = ConvertHelper.FromJson(Of AccessToken)(result.Content)
                    Else
                        Return Nothing
                    End If
                Case AccessTokenGetModeEnum.通过WebService获取
                    Dim s_url = SharedValues.AccessTokenGetWebUrl
                    Dim rtoken As New RequestToken With {.ID = s_id, .Secrect = s_secret, .PubNoType = e_type, .InitJsapiTicket = b_initJsapiTicket}
                    token = WeChatAccessTokenController.GetAccessTokenByWebService(s_url, e_type, s_id, s_secret, rtoken)
                    ' A web-service reply for which CheckError is True is not cached, and the
                    ' caller gets Nothing.
                    If token.CheckError() Then
                        Return Nothing
                    End If
                Case AccessTokenGetModeEnum.通过Evvivia数据库获取
                    Dim sqlcmd As New SQLCommand
                    sqlcmd.ConnectionName = SharedValues.AccessTokenGetConnectionName
                    ' Only rows with TokenType 0 are read for this kind of token. The id and
                    ' secret are escaped through SqlText, and the table name comes from
                    ' configuration.
                    sqlcmd.CommandText = String.Format("select * from {0} where TokenType=0 and ID='{1}' and Secret='{2}' and PubNoType={3}", SharedValues.AccessTokenGetTableName, SqlText(s_id), SqlText(s_secret), i_pubnotype)
                    Dim dt As DataTable = sqlcmd.ExecuteReader(True)
                    Dim dr As DataRow
                    ' The default Date.Today is earlier than Date.Now except at exactly midnight.
                    ' A newly added row therefore fails the expiry test below and gets a token
                    ' fetched at once.
                    Dim dtExpireTime As Date = Date.Today
                    Dim dtTicketExpireTime As Date = Date.Today
                    If dt.DataRows.Count > 0 Then
                        dr = dt.DataRows(0)
                        dtExpireTime = CDate(dr("ExpireTime"))
                        dtTicketExpireTime = CDate(dr("ticket_ExpireTime"))
                    Else
                        ' When no row exists, a new one is prepared with its key columns set. It
                        ' is saved only after a token has been fetched, in the branch below.
                        dr = dt.AddNew(1)
                        dr("PubNoType") = i_pubnotype
                        dr("ID") = s_id
                        dr("Secret") = s_secret
                        dr("TokenType") = TokenTypeEnum.最新接口调用凭据
                    End If

                    ' An expired stored token is replaced by a new one from the platform and
                    ' written back. An unexpired one is rebuilt from the row's columns without any
                    ' network call.
                    If dtExpireTime < Date.Now Then
                        token = WeChatAccessTokenController.GetNewAccessToken(e_type, s_id, s_secret)
                        If token.CheckError() Then
                            Return Nothing
                        End If
                        dr("access_token") = token.access_token
                        dr("expires_in") = token.expires_in
                        dr("ExpireTime") = token.ExpireTime
                        dr.Save()
                    Else
                        token = New AccessToken
                        token.access_token = CStr(dr("access_token"))
                        token.expires_in = CInt(dr("expires_in"))
                        token.ExpireTime = CDate(dr("ExpireTime"))
                    End If

                    If b_initJsapiTicket Then   '需要初始化jsapi_ticket
                        ' The ticket has its own expiry column. A new row also starts at
                        ' Date.Today, so a ticket is fetched on its first request, using the
                        ' access token obtained above.
                        If dtTicketExpireTime < Date.Now Then
                            token.JsTicket = WeChatAccessTokenController.GetNewJsApiTicket(e_type, s_id, s_secret, token.access_token)
                            dr("ticket") = token.JsTicket.ticket
                            dr("ticket_expires_in") = token.JsTicket.expires_in
                            dr("ticket_ExpireTime") = token.JsTicket.ExpireTime
                            dr.Save()
                        Else
                            token.JsTicket = New JsapiTicket
                            token.JsTicket.ticket = CStr(dr("ticket"))
                            token.JsTicket.expires_in = CInt(dr("ticket_expires_in"))
                            token.JsTicket.ExpireTime = CDate(dr("ticket_ExpireTime"))
                        End If
                    End If
                Case Else
                    ' The in-memory path reuses the cached token for this id and secret. If none
                    ' is cached, a fresh empty AccessToken is created, and IsExpire then decides
                    ' whether a new one is fetched.
                    If AccessTokens.ContainsKey(s_id, s_secret) = True Then
                        token = AccessTokens(s_id, s_secret)
                    Else
                        token = New AccessToken()
                    End If
                    If token.IsExpire Then
                        token = WeChatAccessTokenController.GetNewAccessToken(e_type, s_id, s_secret)
                    End If
            End Select


            ' This check runs after every mode. Any token that still lacks a ticket, or whose
            ' ticket IsExpire reports as expired, gets one from the platform, including tokens
            ' returned by the UDP or web service.
            If b_initJsapiTicket Then   '需要初始化jsapi_ticket
                If token.JsTicket Is Nothing OrElse token.JsTicket.IsExpire Then
                    token.JsTicket = WeChatAccessTokenController.GetNewJsApiTicket(e_type, s_id, s_secret, token.access_token)
                End If
            End If

            ' Every path that reaches this point stores the token under the id and secret. The
            ' in-memory branch on a later call reads from this same entry.
            Add(s_id, s_secret, token)
            Return token
        End Get
    End Property

    ''' <summary>
    ''' 添加AccessToken到容器
    ''' </summary>
    ''' <param name="s_id">凭据id</param>
    ''' <param name="s_secret">凭据密钥</param>
    ''' <param name="o_accesstoken">AccessToken</param>
    Public Shared Sub Add(ByVal s_id As String, ByVal s_secret As String, ByVal o_accesstoken As AccessToken)
        ' Acts as insert-or-replace: an existing entry for the same id and secret is overwritten,
        ' so at most one token is held per pair.
        If AccessTokens.ContainsKey(s_id, s_secret) = True Then
            AccessTokens(s_id, s_secret) = o_accesstoken
        Else
            AccessTokens.Add(s_id, s_secret, o_accesstoken)
        End If
    End Sub

#End Region


#Region "Oauth2接口凭据"

    ''' <summary>
    ''' 获取Oauth2接口凭据,调用Oauth接口当场获取
    ''' </summary>
    ''' <param name="e_type">接口类型</param>
    ''' <param name="s_id">凭据id</param>
    ''' <param name="s_secret">凭据密钥</param>
    ''' <param name="s_code">code</param>
    Public Shared Function GetOauth2AccessToken(ByVal e_type As ApiType, ByVal s_id As String, ByVal s_secret As String, ByVal s_code As String) As AccessToken
        ' Follows the same mode selection and branch layout as the AccessToken property. The
        ' differences are that a code identifies the OAuth2 grant and that no ticket is handled.
        Dim i_pubnotype As Integer = e_type
        Dim token As AccessToken

        Dim iGetMode As Integer = SharedValues.AccessTokenGetMode
        If SharedValues.AccessTokenGetContainQy = False And e_type = ApiType.QY Then
            iGetMode = AccessTokenGetModeEnum.服务自己获取
        End If
        Select Case iGetMode
            Case AccessTokenGetModeEnum.UDP服务获取
                Dim rtoken As New RequestToken With {.ID = s_id, .Secrect = s_secret, .PubNoType = e_type, .Code = s_code, .TokenType = TokenTypeEnum.OAuth2接口凭据}
                Dim result As FoxResult = UDPClient.Instance.ConnectToUDPServer("бTokenGetб" & rtoken.ToJson(False))
                If result.ResultCode = FoxResultCode.Success Then
                    token = ConvertHelper.FromJson(Of AccessToken)(result.Content)
                Else
                    Return Nothing
                End If
            Case AccessTokenGetModeEnum.通过WebService获取
                Dim s_url = SharedValues.AccessTokenGetWebUrl
                Dim rtoken As New RequestToken With {.ID = s_id, .Secrect = s_secret, .PubNoType = e_type, .TokenType = TokenTypeEnum.OAuth2接口凭据, .Code = s_code}
                token = WeChatAccessTokenController.GetAccessTokenByWebService(s_url, e_type, s_id, s_secret, rtoken)
                If token.CheckError() Then
                    Return Nothing
                End If
            Case AccessTokenGetModeEnum.通过Evvivia数据库获取
                Dim sqlcmd As New SQLCommand
                sqlcmd.ConnectionName = SharedValues.AccessTokenGetConnectionName
                ' The TokenType filter depends on the type: QY rows use the ordinary access-token
                ' type value, and other types use the OAuth2 type. The row must also match the
                ' code, and the placeholders {4} and {5} are filled in that order.
                sqlcmd.CommandText = String.Format("select * from {0} where TokenType={4} and ID='{1}' and Secret='{2}' and PubNoType={3} and Code='{5}'", SharedValues.AccessTokenGetTableName, SqlText(s_id), SqlText(s_secret), i_pubnotype, CInt(IIf(e_type = ApiType.QY, TokenTypeEnum.最新接口调用凭据, TokenTypeEnum.OAuth2接口凭据)), SqlText(s_code))
                Dim dt As DataTable = sqlcmd.ExecuteReader(True)
                Dim dr As DataRow
                Dim dtExpireTime As Date = Date.Today
                If dt.DataRows.Count > 0 Then
                    dr = dt.DataRows(0)
                    dtExpireTime = CDate(dr("ExpireTime"))
                Else
                    dr = dt.AddNew(1)
                    dr("PubNoType") = i_pubnotype
                    dr("ID") = s_id
                    dr("Secret") = s_secret
                    dr("Code") = s_code
                    dr("TokenType") = CInt(IIf(e_type = ApiType.QY, TokenTypeEnum.最新接口调用凭据, TokenTypeEnum.OAuth2接口凭据))
                End If

                If dtExpireTime < Date.Now Then
                    ' A new OAuth2 token also carries openid and refresh_token, which are saved to
                    ' the row. GetOauth2AccessTokenByOpenid later finds the row by openid and
                    ' refreshes with refresh_token.
                    token = WeChatAccessTokenController.GetNewOauth2AccessToken(e_type, s_id, s_secret, s_code)
                    If token.CheckError() Then
                        Return Nothing
                    End If
                    dr("access_token") = token.access_token
                    dr("expires_in") = token.expires_in
                    dr("ExpireTime") = token.ExpireTime
                    dr("openid") = token.openid
                    dr("refresh_token") = token.refresh_token
                    dr.Save()
                Else
                    token = New AccessToken
                    token.access_token = CStr(dr("access_token"))
                    token.expires_in = CInt(dr("expires_in"))
                    token.ExpireTime = CDate(dr("ExpireTime"))
                    token.refresh_token = CStr(dr("refresh_token"))
                    token.openid = CStr(dr("openid"))
                End If
            Case Else

                ' In memory, OAuth2 tokens are keyed by the id and the code instead of the secret,
                ' so each code has its own entry apart from the ordinary access token stored under
                ' the id and secret.
                If AccessTokens.ContainsKey(s_id, s_code) = True Then
                    token = AccessTokens(s_id, s_code)
                Else
                    token = New AccessToken()
                End If
                If token.IsExpire Then
                    token = WeChatAccessTokenController.GetNewOauth2AccessToken(e_type, s_id, s_secret, s_code)
                End If
        End Select

        ' Cached under id and code to match the lookup above. GetOauth2AccessTokenByOpenid later
        ' finds this entry by scanning for the openid.
        Add(s_id, s_code, token)
        Return token
    End Function

    ''' <summary>
    ''' 通过openid获取Oauth2接口凭据
    ''' </summary>
    ''' <param name="e_type">接口类型</param>
    ''' <param name="s_id">凭据id</param>
    ''' <param name="s_secret">凭据密钥</param>
    ''' <param name="s_openid">openid</param>
    Public Shared Function GetOauth2AccessTokenByOpenid(ByVal e_type As ApiType, ByVal s_id As String, ByVal s_secret As String, ByVal s_openid As String) As AccessToken
        ' Starts by looking in the cache for an OAuth2 token with the same id and openid. The UDP,
        ' web-service and database modes do not use the token found there. The in-memory mode
        ' relies on it entirely and cannot create a token from nothing.
        Dim i_pubnotype As Integer = e_type
        Dim token As AccessToken
        Dim tokenkey As AccessTokenKey
        ' The loop does not stop at the first match, so when several cached entries share the id
        ' and openid, the last one visited wins.
        For Each pair In AccessTokens
            If pair.Key.ID = s_id AndAlso pair.Value.openid = s_openid Then
                token = pair.Value
                tokenkey = pair.Key
            End If
        Next

        Dim iGetMode As Integer = SharedValues.AccessTokenGetMode
        If SharedValues.AccessTokenGetContainQy = False And e_type = ApiType.QY Then
            iGetMode = AccessTokenGetModeEnum.服务自己获取
        End If
        Select Case iGetMode
            Case AccessTokenGetModeEnum.UDP服务获取
                Dim rtoken As New RequestToken With {.ID = s_id, .Secrect = s_secret, .PubNoType = e_type, .OpenID = s_openid, .TokenType = TokenTypeEnum.Openid的Oauth2接口凭据}
                Dim result As FoxResult = UDPClient.Instance.ConnectToUDPServer("бTokenGetб" & rtoken.ToJson(False))
                If result.ResultCode = FoxResultCode.Success Then
                    ' The UDP result is returned directly and is not written to the cache, unlike
                    ' the other two getters.
                    token = ConvertHelper.FromJson(Of AccessToken)(result.Content)
                    Return token
                Else
                    Return Nothing
                End If
            Case AccessTokenGetModeEnum.通过WebService获取
                Dim s_url = SharedValues.AccessTokenGetWebUrl
                Dim rtoken As New RequestToken With {.ID = s_id, .Secrect = s_secret, .PubNoType = e_type, .TokenType = TokenTypeEnum.Openid的Oauth2接口凭据, .OpenID = s_openid}
                token = WeChatAccessTokenController.GetAccessTokenByWebService(s_url, e_type, s_id, s_secret, rtoken)
                If token.CheckError() Then
                    Return Nothing
                End If
            Case AccessTokenGetModeEnum.通过Evvivia数据库获取
                Dim sqlcmd As New SQLCommand
                sqlcmd.ConnectionName = SharedValues.AccessTokenGetConnectionName
                sqlcmd.CommandText = String.Format("select * from {0} " _
                                & "where TokenType={4} and ID='{1}' and Secret='{2}' and PubNoType={3} and openid='{5}'", SharedValues.AccessTokenGetTableName, SqlText(s_id), SqlText(s_secret), i_pubnotype,
                                                   CInt(IIf(e_type = ApiType.QY, TokenTypeEnum.最新接口调用凭据, TokenTypeEnum.OAuth2接口凭据)), SqlText(s_openid))
                Dim dt As DataTable = sqlcmd.ExecuteReader(True)
                Dim dr As DataRow
                Dim dtExpireTime As Date = Date.Today
                If dt.DataRows.Count > 0 Then
                    dr = dt.DataRows(0)
                    dtExpireTime = CDate(dr("ExpireTime"))
                Else
                    ' A missing row cannot be rebuilt without a code, so this throws.
                    ' GetAccessToken catches the exception and turns it into an error token.
                    Throw New Exception("从数据库通过openid获取接口凭据失败，请联系管理员处理！")
                End If

                ' For an expired row, the stored token is first checked with the platform. It is
                ' refreshed with the stored refresh_token only when that check fails; otherwise the
                ' stored token is used, keeping its expiry so that the next call checks it again.
                If dtExpireTime < Date.Now Then
                    If WeChatAccessTokenController.CheckOauth2AccessToken(e_type, s_id, s_secret, CStr(dr("access_token")), s_openid) = False Then
                        token = WeChatAccessTokenController.RefreshOauth2AccessToken(e_type, s_id, s_secret, CStr(dr("refresh_token")))
                    Else
                        token = New AccessToken With {.access_token = CStr(dr("access_token")), .expires_in = CInt(dr("expires_in")), .ExpireTime = dtExpireTime, .refresh_token = CStr(dr("refresh_token")), .openid = s_openid}
                    End If
                    ' The refresh call may return Nothing or an error token. In either case the
                    ' row is left unchanged and Nothing is returned.
                    If token Is Nothing OrElse token.CheckError() Then
                        Return Nothing
                    End If
                    dr("access_token") = token.access_token
                    dr("expires_in") = token.expires_in
                    dr("ExpireTime") = token.ExpireTime
                    dr("refresh_token") = token.refresh_token
                    dr.Save()
                Else
                    ' This is an unexpired row. The token is rebuilt from the stored columns,
                    ' including the stored openid.
                    token = New AccessToken
                    token.access_token = CStr(dr("access_token"))
                    token.expires_in = CInt(dr("expires_in"))
                    token.ExpireTime = CDate(dr("ExpireTime"))
                    token.refresh_token = CStr(dr("refresh_token"))
                    token.openid = CStr(dr("openid"))
                End If
            Case Else
                ' With no cached token for this openid, the in-memory mode has nothing to check or
                ' refresh and returns Nothing.
                If token Is Nothing Then
                    Return Nothing
                End If
                ' A QY token always fails this check, so QY always takes the refresh path, which
                ' fetches a new access token.
                If WeChatAccessTokenController.CheckOauth2AccessToken(e_type, s_id, s_secret, token.access_token, s_openid) = False Then
                    token = WeChatAccessTokenController.RefreshOauth2AccessToken(e_type, s_id, s_secret, token.refresh_token)
                End If
                ' The result is written back under the key found by the scan, so it replaces the
                ' entry that GetOauth2AccessToken stored under the id and code.
                AccessTokens(tokenkey.ID, tokenkey.Secret) = token
        End Select

        Return token
    End Function

#End Region

    ''' <summary>
    ''' 通过RequestToken类（json格式）获取或更新AccessToken
    ''' </summary>
    ''' <param name="s_tokenjson">json格式的RequestToken</param>
    ''' <returns>AccessToken</returns>
    Friend Shared Function GetAccessToken(ByVal s_tokenjson As String) As AccessToken
        ' The JSON is parsed into a RequestToken, and the work is done by the overload below.
        Dim rtoken As RequestToken = New RequestToken().FromJson(s_tokenjson)
        Return GetAccessToken(rtoken)
    End Function

    ''' <summary>
    ''' 通过RequestToken获取或更新AccessToken
    ''' </summary>
    ''' <param name="aToken">RequestToken</param>
    ''' <returns>AccessToken</returns>
    Friend Shared Function GetAccessToken(ByVal aToken As RequestToken) As AccessToken

        ' The caller never sees an exception or Nothing. Thrown errors and empty results both
        ' become an AccessToken with errcode set to the system-error value and a message.
        Try
            Dim s_secret = aToken.Secrect
            Select Case aToken.TokenType
                Case TokenTypeEnum.最新接口调用凭据
                    ' Passing False means this entry point never fetches a JS-API ticket along
                    ' with the token.
                    GetAccessToken = AccessToken(aToken.PubNoType, aToken.ID, s_secret, False)
                    GetAccessToken.TokenType = TokenTypeEnum.最新接口调用凭据
                Case TokenTypeEnum.OAuth2接口凭据
                    GetAccessToken = GetOauth2AccessToken(aToken.PubNoType, aToken.ID, s_secret, aToken.Code)
                    GetAccessToken.TokenType = TokenTypeEnum.OAuth2接口凭据

                Case TokenTypeEnum.Openid的Oauth2接口凭据
                    GetAccessToken = GetOauth2AccessTokenByOpenid(aToken.PubNoType, aToken.ID, s_secret, aToken.OpenID)
                    ' Tokens looked up by openid are labelled with the plain OAuth2 type, so
                    ' callers cannot tell which of the two lookups produced them.
                    GetAccessToken.TokenType = TokenTypeEnum.OAuth2接口凭据

            End Select
            If GetAccessToken Is Nothing Then
                ' This also covers a TokenType that matches no Case, because the function's result
                ' then stays Nothing.
                GetAccessToken = New AccessToken With {.errcode = ReturnCode.系统错误, .errmsg = "Token服务出错：无法获取接口调用凭据！"}
            End If
        Catch ex As Exception
            GetAccessToken = New AccessToken With {.errcode = ReturnCode.系统错误, .errmsg = "Token服务出错：" & ex.Message}
        End Try

    End Function

End Class

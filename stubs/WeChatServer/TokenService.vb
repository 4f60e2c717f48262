' Part of the WeChat server stand-in: the token service 022's relay and web-service modes ask.
' Over UDP ("бTokenGetб" and a RequestToken as JSON) it answers a FoxResult (ResultCode 0, Content
' the access token as JSON; otherwise ResultCode -1); over HTTP (a RequestToken posted to any
' .../NetService.aspx) the access token JSON, or errcode 40001. It gives the interface credential
' and the OAuth2 token by code or by openid. Each token is kept until three minutes before it expires.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Newtonsoft.Json.Linq

Partial Public Class ApiServer
    Private Relay As UdpClient
    Private ReadOnly Relayed As New Dictionary(Of String, JObject)

    ''' <summary>Starts the relay on 127.0.0.1:port.</summary>
    Public Sub StartRelay(port As Integer)
        Relay = New UdpClient(New IPEndPoint(IPAddress.Loopback, port))
        Relay.BeginReceive(AddressOf RelayReceived, Nothing)
    End Sub

    ''' <summary>
    ''' The token service's answer to a RequestToken of a registered account: the interface
    ''' credential (TokenType 0), the OAuth2 token of the person who granted a code (1; the code is
    ''' spent) or of an openid that got one so (2), each kept until three minutes before it expires;
    ''' Nothing for any other request (a wrong secret, a spent or unknown code, an unknown openid).
    ''' </summary>
    Private Function ServiceToken(req As JObject) As JObject
        Dim id As String = CStr(req("ID")), type As Integer = CInt(req("TokenType")), code As String = If(CStr(req("Code")), "")
        If type < 0 OrElse type > 2 OrElse Not Accounts.ContainsKey(id) OrElse Accounts(id) <> CStr(req("Secrect")) OrElse type = 1 AndAlso Not Codes.ContainsKey(code) Then Return Nothing
        Dim openid As String = If(type = 1, Codes(code), CStr(req("OpenID")))
        Dim key As String = If(type = 0, id, id & "/" & openid)
        If type = 1 Then
            Codes.Remove(code)
            Relayed.Remove(key)
        ElseIf type = 2 AndAlso Not Relayed.ContainsKey(key) Then
            Return Nothing
        End If
        If Not Relayed.ContainsKey(key) OrElse Tokens(CStr(Relayed(key)("access_token"))) < Date.Now.AddMinutes(3) Then
            If type = 0 Then TokenRequests += 1
            Relayed(key) = Issue(If(type = 0, "AT", "OA"))
            If type > 0 Then Relayed(key)("openid") = openid
        End If
        Return Relayed(key)
    End Function

    Private Sub RelayReceived(ar As IAsyncResult)
        Dim remote As IPEndPoint = Nothing
        Dim data As Byte()
        Try
            data = Relay.EndReceive(ar, remote)
            Relay.BeginReceive(AddressOf RelayReceived, Nothing)
        Catch ex As Exception
            Return
        End Try
        Dim text As String = Encoding.UTF8.GetString(data)
        Dim req = JObject.Parse(text.Substring(text.IndexOf("{"c)))
        Dim token As JObject
        SyncLock Me
            token = ServiceToken(req)
        End SyncLock
        Dim answer = If(token Is Nothing, New JObject(New JProperty("ResultCode", -1), New JProperty("Content", "invalid credential")),
                        New JObject(New JProperty("ResultCode", 0), New JProperty("Content", token.ToString())))
        Dim reply As Byte() = Encoding.UTF8.GetBytes(answer.ToString())
        Relay.Send(reply, reply.Length, remote)
    End Sub
End Class

' Part of the WeChat server stand-in: the token relay that 022's relay mode asks over UDP
' ("бTokenGetб" and a RequestToken as JSON). It answers a FoxResult (ResultCode 0, Content the
' access token as JSON) for a registered account, keeping each token until three minutes before
' it expires; otherwise ResultCode -1.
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
        Dim id As String = CStr(req("ID"))
        Dim answer As JObject
        SyncLock Me
            If CInt(req("TokenType")) <> 0 OrElse Not Accounts.ContainsKey(id) OrElse Accounts(id) <> CStr(req("Secrect")) Then
                answer = New JObject(New JProperty("ResultCode", -1), New JProperty("Content", "invalid credential"))
            Else
                If Not Relayed.ContainsKey(id) OrElse Tokens(CStr(Relayed(id)("access_token"))) < Date.Now.AddMinutes(3) Then
                    TokenRequests += 1
                    Relayed(id) = Issue("AT")
                End If
                answer = New JObject(New JProperty("ResultCode", 0), New JProperty("Content", Relayed(id).ToString()))
            End If
        End SyncLock
        Dim reply As Byte() = Encoding.UTF8.GetBytes(answer.ToString())
        Relay.Send(reply, reply.Length, remote)
    End Sub
End Class

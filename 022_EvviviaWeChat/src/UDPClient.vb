Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' 向UDP中转服务（ConfigHelper.UDPServerIP:UDPServerport）发送请求，回复为FoxResult的JSON
''' </summary>
Public Class UDPClient
    ''' <summary>
    ''' One shared instance is enough because ConnectToUDPServer keeps no state outside its locals.
    ''' </summary>
    Public Shared ReadOnly Instance As New UDPClient

    Public Function ConnectToUDPServer(ByVal s_message As String) As FoxResult
        Using client As New Sockets.UdpClient
            ' Receive waits at most 10 s; when the wait ends it raises a SocketException, which is
            ' caught below.
            client.Client.ReceiveTimeout = 10000
            Dim bytes = Encoding.UTF8.GetBytes(s_message)
            client.Send(bytes, bytes.Length, ConfigHelper.UDPServerIP, ConfigHelper.UDPServerport)
            Try
                Dim remote As IPEndPoint = Nothing
                Return ConvertHelper.FromJson(Of FoxResult)(Encoding.UTF8.GetString(client.Receive(remote)))
            Catch ex As SocketException
                ' Socket errors become a FoxResult with UDPTimeOut and the error message, while
                ' JSON parse errors still propagate.
                Return New FoxResult With {.ResultCode = UdpRetuenCode.UDPTimeOut, .Content = ex.Message}
            End Try
        End Using
    End Function
End Class

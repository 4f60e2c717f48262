Public Class ConfigHelper
    ''' <summary>
    ''' The field initializers run once, on first use of the class; an Integer setting whose key is
    ''' absent converts to 0, which the port, interval and timeout properties treat as unset.
    ''' </summary>
    Private Shared ReadOnly _udpserverip As String = GetConfigurationSetting("__UDPServerIP__")
    Private Shared ReadOnly _udpserverport As Integer = GetConfigurationSetting("__UDPServerport__")

    Private Shared ReadOnly _qqserverip As String = GetConfigurationSetting("__QQServerIP__")
    Private Shared ReadOnly _qqserverport As Integer = GetConfigurationSetting("__QQServerport__")
    Private Shared ReadOnly _qqserverinterval As Integer = GetConfigurationSetting("__QQServerInterval__")
    Private Shared ReadOnly _qqservertimeout As Integer = GetConfigurationSetting("__QQServerTimeOut__")
    Private Shared ReadOnly _atype As Integer = GetConfigurationSetting("__AType__")
    ''' <summary>
    ''' UDP服务端监听IP
    ''' </summary>
    Public Shared ReadOnly Property UDPServerIP As String
        Get
            ' IIf evaluates both branches before choosing, so SharedValues.UDPServiceIP is read
            ' even when a configured IP exists.
            Return IIf(String.IsNullOrEmpty(_udpserverip), SharedValues.UDPServiceIP, _udpserverip)
        End Get
    End Property
    ''' <summary>
    ''' UDP服务端监听端口
    ''' </summary>
    Public Shared ReadOnly Property UDPServerport As Integer
        Get
            ' Only ports 1 through 65534 are kept; for example 0 or 65535 falls back to
            ' SharedValues.UDPervicePort.
            Return IIf(_udpserverport <= 0 OrElse _udpserverport >= 65535, SharedValues.UDPervicePort, _udpserverport)
        End Get
    End Property
    ''' <summary>
    ''' QQServerIP
    ''' </summary>
    Public Shared ReadOnly Property QQServerIP As String
        Get
            Return If(String.IsNullOrEmpty(_qqserverip), "0.0.0.0", _qqserverip)
        End Get
    End Property
    ''' <summary>
    ''' QQServerPort
    ''' </summary>
    Public Shared ReadOnly Property QQServerPort As Integer
        Get
            ' Same range rule as the UDP port: a configured 70000 or 0 becomes 52177.
            Return IIf(_qqserverport <= 0 OrElse _qqserverport >= 65535, 52177, _qqserverport)
        End Get
    End Property
    ''' <summary>
    ''' QQServerInterval
    ''' </summary>
    Public Shared ReadOnly Property QQServerInterval As Integer
        Get
            ' Only exactly 0 is replaced by 30; a negative value passes through unchanged.
            Return IIf(_qqserverinterval = 0, 30, _qqserverinterval)
        End Get
    End Property
    ''' <summary>
    ''' QQServerTimeOut
    ''' </summary>
    Public Shared ReadOnly Property QQServerTimeOut As Integer
        Get
            ' As with the interval, 0 becomes 100 and every other value is kept.
            Return IIf(_qqservertimeout = 0, 100, _qqservertimeout)
        End Get
    End Property

    Public Shared ReadOnly Property AType As Integer
        Get
            ' No default is applied, so an absent key reads as 0.
            Return _atype
        End Get
    End Property

    Public Shared Function GetConfigurationSetting(key As String) As String
        ' Returns Nothing when the key is not in appSettings.
        Return System.Configuration.ConfigurationManager.AppSettings.Item(key)
    End Function

    ''' <summary>
    ''' 获取本机的局域网IPv4地址
    ''' </summary>
    Public Shared Function GetLocalIp() As String
        Dim e_Myip As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
        For Each ipa As System.Net.IPAddress In e_Myip.AddressList
            ' The name "InterNetwork" is AddressFamily.InterNetwork, so the first IPv4 address
            ' wins.
            If ipa.AddressFamily.ToString() = "InterNetwork" Then
                Return ipa.ToString()
            End If
        Next
        ' With no IPv4 entry the first address of any family is returned; an empty address list
        ' makes this index throw.
        Return e_Myip.AddressList(0).ToString()
    End Function

    ''' <summary>
    ''' 获取本机的局域网IPv4地址列表
    ''' </summary>
    Public Shared Function GetLocalIps() As Generic.List(Of String)
        Dim e_Myip As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
        Dim iplist As New Generic.List(Of String)
        For Each ipa As System.Net.IPAddress In e_Myip.AddressList
            If ipa.AddressFamily.ToString() = "InterNetwork" Then
                iplist.Add(ipa.ToString())
            End If
        Next
        ' The list is empty when the host has no IPv4 address.
        Return iplist
    End Function

    ''' <summary>
    ''' 获取域名对应的IPv4地址
    ''' </summary>
    Public Shared Function GetUrlHostIp(ByVal s_host As String) As String
        ' DNS failures and an empty address list are caught here and turned into String.Empty
        ' instead of an exception.
        Try
            Dim e_Myip As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(s_host)
            For Each ipa As System.Net.IPAddress In e_Myip.AddressList
                If ipa.AddressFamily.ToString() = "InterNetwork" Then
                    Return ipa.ToString()
                End If
            Next
            Return e_Myip.AddressList(0).ToString()
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' 获取域名对应的IPv4地址列表
    ''' </summary>
    Public Shared Function GetUrlHostIps(ByVal s_host As String) As List(Of String)
        Try

            Dim e_Myip As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(s_host)
            Dim iplist As New Generic.List(Of String)
            For Each ipa As System.Net.IPAddress In e_Myip.AddressList
                If ipa.AddressFamily.ToString() = "InterNetwork" Then
                    iplist.Add(ipa.ToString())
                End If
            Next
            Return iplist
        Catch ex As Exception
            ' A failed lookup returns an empty list, the same result as a host with no IPv4
            ' address.
            Return New Generic.List(Of String)
        End Try
    End Function
End Class

''' <summary>
''' 通用的信息，如Key值等
''' </summary>
Public Class ReadOnlyValues
    ''' <summary>
    ''' 设置超时的时间，单位ms
    ''' </summary>
    Public Const WebTimeOut As Integer = 10000

    ''' <summary>
    ''' 证书密码，用于请求的时候附带上证书
    ''' </summary>
    Public Const CertPassword As String = "CERT_PASSWORD_PLACEHOLDER"


    ''' <summary>
    ''' URL转换密钥
    ''' </summary>
    Public Const UrlKey As String = "URL_KEY_PLACEHOLDER"

    ''定义服务器端口
    ''' <summary>
    ''' QQT服务端口
    ''' </summary>
    Public Const QPort As Integer = 52177

    ''定义服务器地址
    ''' <summary>
    ''' QQT服务地址
    ''' </summary>
    Public Const QIP As String = "0.0.0.0"

    ''发送间隔
    ''' <summary>
    ''' 发送间隔
    ''' </summary>
    Public Const QInterval As Integer = 30

    ''发送超时
    ''' <summary>
    ''' 发送超时
    ''' </summary>
    Public Const QTimeOut As Integer = 100

End Class

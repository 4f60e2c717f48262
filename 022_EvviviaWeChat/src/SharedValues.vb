''' <summary>
''' Public shared fields that are shared across the whole process: a write from any caller
''' changes them for every caller.
''' </summary>
Public Class SharedValues
    '是否通过通道获取
    Public Shared AccessTokenGetMode As Integer = 0

    'UDP服务器地址
    Public Shared UDPServiceIP As String = "127.0.0.1"

    'UDP端口号
    Public Shared UDPervicePort As Integer = "52199"

    '获取AccessToken的Web地址
    Public Shared AccessTokenGetWebUrl As String = ""

    '链接数据库名称
    Public Shared AccessTokenGetConnectionName As String = ""

    '所在表格名称
    Public Shared AccessTokenGetTableName As String = ""
    '是否包含企业号
    Public Shared AccessTokenGetContainQy As Boolean = False
End Class

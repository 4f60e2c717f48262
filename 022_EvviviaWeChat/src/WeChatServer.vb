''' <summary>
''' 已登记的公众号（按Key）
''' </summary>
Public NotInheritable Class WeChatServer
    ''' <summary>
    ''' A process-wide table keyed with the default, case-sensitive string comparison.
    ''' </summary>
    Private Shared ReadOnly _servers As New Dictionary(Of String, WeChatPublicNo)

    Public Shared Sub Add(o_info As WeChatPublicNoInfo)
        ' Adding an existing key replaces the earlier entry; CanLog starts as False.
        _servers(o_info.Key) = New WeChatPublicNo With {.Info = o_info}
    End Sub

    Public Shared ReadOnly Property Server(s_key As String) As WeChatPublicNo
        Get
            ' An unregistered key throws KeyNotFoundException.
            Return _servers(s_key)
        End Get
    End Property
End Class

Public Class WeChatPublicNo
    Public Property Info As WeChatPublicNoInfo
    ''' <summary>
    ''' 是否记录日志
    ''' </summary>
    Public Property CanLog As Boolean
End Class

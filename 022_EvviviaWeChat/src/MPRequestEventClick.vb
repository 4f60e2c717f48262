''' <summary>
''' 用户点击自定义菜单后，微信会把点击事件推送给开发者，请注意，点击菜单弹出子菜单，不会产生上报。
''' </summary>
Public Class MPRequestEventClick
    Inherits MPRequestEventBase
    ''' <summary>
    ''' Reports the event name as the text of the CLICK enum member.
    ''' </summary>
    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.CLICK.ToString
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Builds a log line from the inherited EventKey. VB concatenation treats a Nothing key as
        ' empty.
        Return "接收到Click事件，值：" & EventKey

    End Function
End Class

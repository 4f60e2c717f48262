Public Class UdpMessage
    Inherits FoxResult

    ''' <summary>
    ''' 消息类型
    ''' </summary>
    Public Property MsgType As String
    ''' <summary>
    ''' 操作源
    ''' </summary>
    Public Property Source As String
    ''' <summary>
    ''' 操作方法
    ''' </summary>
    Public Property Operate As String
    ''' <summary>
    ''' Arguments that go with Operate. The array is untyped, so each element must be cast.
    ''' </summary>
    Public Property OperateParam As Object()
    Public Property PubType As ApiType

    Public Property Message As RequestMessageBase

End Class

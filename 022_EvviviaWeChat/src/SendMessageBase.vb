''' <summary>
''' Base for sent messages. Each subclass reports its type name through msgtype.
''' </summary>
Public MustInherit Class SendMessageBase
    Inherits EntityBase
    ''' <summary>
    ''' 消息类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride ReadOnly Property msgtype As String

End Class

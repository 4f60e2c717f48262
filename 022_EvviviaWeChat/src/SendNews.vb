''' <summary>
''' The shape GetSendMessage deserializes from the "content" value for news messages.
''' </summary>
Public Class SendArticle
    Inherits EntityBase
    ''' <summary>
    ''' Starts as an empty list, so a message built without articles still has an articles member.
    ''' </summary>
    Public Property articles As New List(Of SendNews)
End Class

Public Class SendNews
    Inherits EntityBase


    ''' <summary>
    ''' 文章链接
    ''' </summary>
    ''' <remarks></remarks>
    Public Property url As String

    ''' <summary>
    ''' 图片链接
    ''' </summary>
    ''' <remarks></remarks>
    Public Property picurl As String

    ''' <summary>
    ''' 标题
    ''' </summary>
    ''' <remarks></remarks>
    Public Property title As String

    ''' <summary>
    ''' 描述
    ''' </summary>
    ''' <remarks></remarks>
    Public Property description As String

End Class

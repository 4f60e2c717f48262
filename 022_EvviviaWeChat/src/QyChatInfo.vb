''' <summary>
''' userlist starts as an empty list, so reading it never meets Nothing before data is loaded.
''' </summary>
Public Class QyChatInfo
    Inherits EntityBase

    ''' <summary>  '群聊唯一标识  </summary>  
    Public Property chatid As String

    ''' <summary>  '群聊名称  </summary>
    Public Property name As String

    ''' <summary> '群主群主所代表的userid，服务侧通过userid来使用会话相关接口。因此需要确保softid所代表的owner信息已经被激活 </summary>
    Public Property owner As String

    ''' <summary>  '群成员userid列表  </summary>
    Public Property userlist As New List(Of String)

End Class

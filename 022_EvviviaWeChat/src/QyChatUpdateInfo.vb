''' <summary>
''' add_user_list and del_user_list start empty, so a member list left unused still holds an empty
''' list.
''' </summary>
Public Class QyChatUpdateInfo
    Inherits EntityBase

    ''' <summary>  '群聊唯一标识  </summary>  
    Public Property chatid As String
    Public Property op_user As String

    ''' <summary>  '群聊名称  </summary>
    Public Property name As String

    ''' <summary> '群主群主所代表的userid，服务侧通过userid来使用会话相关接口。因此需要确保softid所代表的owner信息已经被激活 </summary>
    Public Property owner As String

    ''' <summary>  添加的成员 </summary>
    Public Property add_user_list As New List(Of String)
    ''' <summary>  移除的成员 </summary>
    Public Property del_user_list As New List(Of String)

End Class

''' <summary>
''' Holds the reply shapes for enterprise-account department, member, batch-job, id-conversion and
''' tag calls, plus the official-account user-info reply. Each reply class inherits MmsgResult, so
''' its data sits beside the shared result fields. DepartmentValue, TagUser lists and JobResultValue
''' lists serve as nested values, and AgentUser and AgentTagList describe an application's visible
''' range.
''' </summary>
Public Class CreateDepartmentResult
    Inherits MmsgResult
    Public Property id As Integer
End Class

Public Class GetDepartmentListResult
    Inherits MmsgResult
    ''' <summary>
    ''' The list may be Nothing when the reply has no department data.
    ''' </summary>
    Public Property department As List(Of DepartmentValue)
End Class

Public Class DepartmentValue
    Inherits EntityBase
    Public Property id As Integer
    Public Property name As String
    ''' <summary>
    ''' parentid holds another department's id, so the flat list can be assembled into a tree.
    ''' </summary>
    Public Property parentid As Integer
    Public Property order As Integer
End Class

Public Class GetDepartmentUserListResult
    Inherits MmsgResult
    ''' <summary>
    ''' The plain member list uses TagUser items, while GetDepartmentUserDetailListResult uses full
    ''' QYGetUserResult items.
    ''' </summary>
    Public Property userlist As List(Of TagUser)
End Class

Public Class GetDepartmentUserDetailListResult
    Inherits MmsgResult
    Public Property userlist As List(Of QYGetUserResult)
End Class

''' <summary>
''' 异步任务
''' </summary>
Public Class BatchJobResult
    Inherits MmsgResult
    ''' <summary>
    ''' jobid identifies the asynchronous task, whose progress GetBatchJobResult reports through
    ''' status, total and percentage.
    ''' </summary>
    Public Property jobid As String
End Class

Public Class GetBatchJobResult
    Inherits MmsgResult
    Public Property status As Integer
    Public Property type As String
    Public Property total As Integer
    Public Property percentage As Integer
    Public Property result As List(Of JobResultValue)
End Class

Public Class GetConvertToOpenIDResult
    Inherits MmsgResult
    ''' <summary>
    ''' Carries the converted openid together with appid.
    ''' </summary>
    Public Property openid As String
    Public Property appid As String
End Class

''' <summary>
''' 应用可见范围（用户）
''' </summary>
Public Class AgentUser
    Public Property userid As String
    Public Property status As Integer
End Class

''' <summary>
''' 应用可见范围（标签）
''' </summary>
Public Class AgentTagList
    ''' <summary>
    ''' Starts as an empty list, so tags can be added without creating it first.
    ''' </summary>
    Public Property tagid As New List(Of Integer)
End Class

''' <summary>
''' 标签成员（企业号）
''' </summary>
Public Class GetTagUsersResult
    Inherits MmsgResult
    Public Property tagname As String
    Public Property userlist As List(Of TagUser)
    ''' <summary>
    ''' Unlike userlist, the departments are bare integer ids.
    ''' </summary>
    Public Property partylist As List(Of Integer)
End Class

''' <summary>
''' 用户基本信息（公众号）
''' </summary>
Public Class MPGetUserResult
    Inherits MmsgResult
    Public Property subscribe As Integer
    Public Property openid As String
    Public Property nickname As String
    ''' <summary>
    ''' Gender is typed as the WeChatSex enum rather than a raw number.
    ''' </summary>
    Public Property sex As WeChatSex
    Public Property city As String
    Public Property province As String
    Public Property country As String
    Public Property headimgurl As String
    ''' <summary>
    ''' The subscription time is kept as a Long number.
    ''' </summary>
    Public Property subscribe_time As Long
    Public Property remark As String
    ''' <summary>
    ''' Tag ids are plain integers.
    ''' </summary>
    Public Property tagid_list As List(Of Integer)
End Class

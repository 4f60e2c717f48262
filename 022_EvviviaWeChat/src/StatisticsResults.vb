''' <summary>
''' 图文群发每日数据
''' </summary>
Public Class GetArticleSummaryResult
    Inherits MmsgResult
    ''' <summary>
    ''' Has the same shape as GetArticleTotalResult; only the type differs, which lets callers tell
    ''' daily replies from total replies.
    ''' </summary>
    Public Property list As List(Of ArticleSummary)
End Class

''' <summary>
''' 图文群发总数据
''' </summary>
Public Class GetArticleTotalResult
    Inherits MmsgResult
    Public Property list As List(Of ArticleSummary)
End Class

''' <summary>
''' One row per reference date and message; the reads and shares are split into user counts and
''' total counts.
''' </summary>
Public Class ArticleSummary
    Inherits EntityBase
    ''' <summary>
    ''' Typed as Date, so the date in the reply must convert to a date for the entry to load.
    ''' </summary>
    Public Property ref_date As Date
    Public Property msgid As String
    Public Property title As String
    Public Property int_page_read_user As Integer
    Public Property int_page_read_count As Integer
    Public Property share_user As Integer
    Public Property share_count As Integer
End Class

''' <summary>
''' 图文统计数据（按日或分时）
''' </summary>
Public Class ArticleReadHour
    Inherits EntityBase
    Public Property ref_date As Date
    ''' <summary>
    ''' Kept next to ref_date so that the same type serves both daily and hourly data.
    ''' </summary>
    Public Property ref_hour As Integer
    Public Property int_page_read_user As Integer
    Public Property int_page_read_count As Integer
End Class

''' <summary>
''' 图文分享转发数据（按日或分时）
''' </summary>
Public Class ArticleUserShare
    Inherits EntityBase
    Public Property ref_date As Date
    Public Property ref_hour As Integer
    ''' <summary>
    ''' The scene is kept as a plain Integer code.
    ''' </summary>
    Public Property share_scene As Integer
    Public Property share_count As Integer
    Public Property share_user As Integer
End Class

''' <summary>
''' 消息发送概况数据
''' </summary>
Public Class GetUpstreamMsgResult
    Inherits MmsgResult
    Public Property list As List(Of MsgUpstream)
End Class

''' <summary>
''' 接口分析数据
''' </summary>
Public Class GetInterfaceResult
    Inherits MmsgResult
    Public Property list As List(Of InterfaceAnalysisData)
End Class

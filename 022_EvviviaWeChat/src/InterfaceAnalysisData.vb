''' <summary>
''' Holds one row of interface call statistics as plain get/set pairs over private fields, with no
''' checks and no derived values. ref_date and ref_hour together place the row in time, and nothing
''' here limits ref_hour to a range. The counters are Int32, so very large totals cannot be held.
''' Any average is left to the caller, who must guard against a callback_count of zero before
''' dividing: a total of 1200 over 4 calls gives 300, while a row with 0 calls has to be skipped.
''' </summary>
Public Class InterfaceAnalysisData
    Inherits EntityBase

    Private _ref_date As Date
    Private _ref_hour As Int32
    Private _callback_count As Int32
    Private _fail_count As Int32
    Private _total_time_cost As Int32
    Private _max_time_cost As Int32

    ''' <summary>
    ''' 时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ref_date() As Date
        Get
            Return Me._ref_date
        End Get
        Set(ByVal value As Date)
            Me._ref_date = value
        End Set
    End Property

    ''' <summary>
    ''' 小时
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ref_hour() As Int32
        Get
            Return Me._ref_hour
        End Get
        Set(ByVal value As Int32)
            Me._ref_hour = value
        End Set
    End Property

    ''' <summary>
    ''' 总调用次数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property callback_count() As Int32
        Get
            Return Me._callback_count
        End Get
        Set(ByVal value As Int32)
            Me._callback_count = value
        End Set
    End Property

    ''' <summary>
    ''' 失败次数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property fail_count() As Int32
        Get
            Return Me._fail_count
        End Get
        Set(ByVal value As Int32)
            Me._fail_count = value
        End Set
    End Property

    ''' <summary>
    ''' 总耗时，除以callback_count即为平均耗时
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property total_time_cost() As Int32
        Get
            Return Me._total_time_cost
        End Get
        Set(ByVal value As Int32)
            Me._total_time_cost = value
        End Set
    End Property

    ''' <summary>
    ''' 最大耗时
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property max_time_cost() As Int32
        Get
            Return Me._max_time_cost
        End Get
        Set(ByVal value As Int32)
            Me._max_time_cost = value
        End Set
    End Property

End Class

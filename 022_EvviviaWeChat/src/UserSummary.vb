''' <summary>
''' One row of user figures for a date. Both the summary and the cumulative results use this row
''' type.
''' </summary>
Public Class UserSummary
    Inherits EntityBase

    Private _ref_date As Date
    ''' <summary>
    ''' Holds the raw channel code. A code missing from the list above is still stored as given.
    ''' </summary>
    Private _user_source As Int32
    Private _new_user As Int32
    Private _cancel_user As Int32
    ''' <summary>
    ''' This is a running total, so it does not equal the sum of GrowthCount over the rows.
    ''' </summary>
    Private _cumulate_user As Int32

    ''' <summary>
    ''' 数据的日期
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
    ''' 用户的渠道，数值代表的含义如下：' 0代表其他 1代表公众号搜索 17代表名片分享 30代表扫描二维码 43代表图文页右上角菜单 51代表支付后关注（在支付完成页） 57代表图文页内公众号名称 75代表公众号文章广告 78代表朋友圈广告 '
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property user_source() As Int32
        Get
            Return Me._user_source
        End Get
        Set(ByVal value As Int32)
            Me._user_source = value
        End Set
    End Property

    ''' <summary>
    ''' 代表新增的用户数量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property new_user() As Int32
        Get
            Return Me._new_user
        End Get
        Set(ByVal value As Int32)
            Me._new_user = value
        End Set
    End Property

    ''' <summary>
    ''' 代表取消关注的用户数量，new_user减去cancel_user即为净增用户数量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property cancel_user() As Int32
        Get
            Return Me._cancel_user
        End Get
        Set(ByVal value As Int32)
            Me._cancel_user = value
        End Set
    End Property

    ''' <summary>
    ''' 代表总用户量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property cumulate_user() As Int32
        Get
            Return Me._cumulate_user
        End Get
        Set(ByVal value As Int32)
            Me._cumulate_user = value
        End Set
    End Property

    ''' <summary>
    ''' 净增用户数量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GrowthCount() As Int32
        Get
            ' Computed on each read and never stored. For example, new_user 120 and cancel_user 45
            ' give 75. The value is negative when more users leave than join. When this object is
            ' written to JSON, this property is written out as well. When JSON is read in, any
            ' value for it is ignored.
            Return Me.new_user - Me.cancel_user
        End Get
    End Property
End Class

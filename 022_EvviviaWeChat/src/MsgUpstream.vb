''' <summary>
''' Holds one row of upstream message statistics as plain properties over private fields, with no
''' validation or derived values. A row is placed by ref_date and ref_hour, and the setter accepts
''' any Int32, so the 0 to 23 hour range is kept only if callers keep it. msg_type is a bare number
''' that this class gives no meaning. msg_user counts senders and msg_count counts messages, so one
''' user sending three messages gives msg_user 1 and msg_count 3; any per-user ratio is left to
''' callers, who must guard against a msg_user of zero. count_interval marks which aggregation the
''' row belongs to.
''' </summary>
Public Class MsgUpstream
    Inherits EntityBase


    Private _ref_date As Date
    Private _ref_hour As Int32
    Private _msg_type As Int32
    Private _msg_user As Int32
    Private _msg_count As Int32
    Private _count_interval As Int32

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
    ''' 数据的小时，包括从0到23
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
    ''' 消息类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property msg_type() As Int32
        Get
            Return Me._msg_type
        End Get
        Set(ByVal value As Int32)
            Me._msg_type = value
        End Set
    End Property

    ''' <summary>
    ''' 上行发送了（向公众号发送了）消息的用户数，上行类型包括：用户发送、用户点击自定义菜单、用户触发微信打车、连WiFi事件推送等
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property msg_user() As Int32
        Get
            Return Me._msg_user
        End Get
        Set(ByVal value As Int32)
            Me._msg_user = value
        End Set
    End Property

    ''' <summary>
    ''' 上行发送了（向公众号发送了）消息的消息总数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property msg_count() As Int32
        Get
            Return Me._msg_count
        End Get
        Set(ByVal value As Int32)
            Me._msg_count = value
        End Set
    End Property

    ''' <summary>
    ''' 代表统计的结果，含义定义如下: 0代表1小时内的统计；1代表chart数据
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property count_interval() As Int32
        Get
            Return Me._count_interval
        End Get
        Set(ByVal value As Int32)
            Me._count_interval = value
        End Set
    End Property
  
End Class

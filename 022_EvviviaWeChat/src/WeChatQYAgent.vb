''' <summary>
''' 企业微信应用信息
''' </summary>
Public Class WeChatQYAgent
    Inherits JsonDataBase


    ''' <summary>
    ''' Property names are serialized as they stand, lowercase with underscores, so renaming one
    ''' changes its JSON key.
    ''' </summary>
    Public Property agentid As Integer

    Public Property name As String

    Public Property logo_mediaid As String

    Public Property description As String

    Public Property home_url As String

    Public Property redirect_domain As String

    'report_location_flag 值	Boolean	是	企业应用是否打开地理位置上报 0：不上报；1：进入会话上报；

    Public Property report_location_flag As Integer

    'isreportuser 值	Boolean	是	是否接收用户变更通知。0：不接收；1：接收；

    Public Property isreportuser As Integer

    'isreportenter 值	Boolean	是	是否上报用户进入应用事件。0：不接收；1：接收；

    Public Property isreportenter As Integer

    Public Property square_logo_url As String

    Public Property round_logo_url As String

    ''' <summary>
    ''' 应用可见范围（用户）
    ''' </summary>
    Public Property allow_userinfos As AgentUserList

    ''' <summary>
    ''' Department IDs in the visible range, read from AgentDeptList.partyid.
    ''' </summary>
    Public Property allow_partys As AgentDeptList

    Public Property allow_tags As AgentTagList

    ''' <summary>
    ''' 应用关闭 值	Boolean	否	企业应用是否被停用,0（正常）；1（关闭）
    ''' </summary>
    Public Property close As Integer


    'type 值	String	否	应用类型，1：第三方系统发布； 0：企业自己创建; 默认是 0
    Public Property type As Integer


End Class

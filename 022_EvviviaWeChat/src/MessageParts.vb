Imports System.Xml

''' <summary>
''' 企业号客服与群聊的发送者/接收者
''' </summary>
Public Class QyKfReceiver
    Inherits EntityBase
    ''' <summary>
    ''' Used in pairs: type says what kind of party id holds.
    ''' </summary>
    Public Property type As String
    Public Property id As String
End Class

''' <summary>
''' 链接消息内容
''' </summary>
Public Class SendLink
    Inherits EntityBase
    Public Property title As String
    Public Property description As String
    Public Property url As String
    Public Property thumb_media_id As String
End Class

''' <summary>
''' 转接客服的指定客服
''' </summary>
Public Class CustomerTransInfo
    ''' <summary>
    ''' Names the account a transferred conversation should go to.
    ''' </summary>
    Public Property KfAccount As String
End Class

''' <summary>
''' 群发结果中的原创校验结果
''' </summary>
Public Class CopyrightCheckResult
    Public Property Count As Integer
    Public Property CheckState As Integer
    ''' <summary>
    ''' Per-article entries for the check described by Count and CheckState.
    ''' </summary>
    Public Property ResultList As List(Of CopyrightCheckResultArticleItem)
End Class

''' <summary>
''' 发图事件中的图片信息
''' </summary>
Public Class MessagePicsInfo
    Public Property Count As Integer
    ''' <summary>
    ''' Starts as an empty list so SetXml can add to it at once. Because SetXml only appends,
    ''' calling it twice duplicates the entries.
    ''' </summary>
    Public Property PicList As New List(Of String)

    Public Sub SetXml(node As XmlNode)
        ' InnerText is converted implicitly to Integer, so non-numeric text throws. A missing
        ' Count node also throws, because SelectSingleNode returns Nothing.
        Count = node.SelectSingleNode("Count").InnerText
        ' The XPath is relative to node, and each PicMd5Sum under PicList/item adds one entry.
        ' With no matches, the list stays as it was.
        For Each item As XmlNode In node.SelectNodes("PicList/item/PicMd5Sum")
            PicList.Add(item.InnerText)
        Next
    End Sub
End Class

''' <summary>
''' 企业号发送消息的基类
''' </summary>
Public MustInherit Class QYSendMessageBase
    Inherits SendMessageBase
    ''' <summary>
    ''' touser, toparty and totag name the recipients; agentid is the sending application.
    ''' </summary>
    Public Property touser As String
    Public Property toparty As String
    Public Property totag As String
    Public Property agentid As Integer
End Class

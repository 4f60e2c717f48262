''' <summary>
''' Parses chat push messages: group creation, update and quit events, plus a chat request message
''' whose MsgType is the chat enum name. Each event class overrides SetXml and first calls the
''' inherited KfRequestItemEvent.SetXml, which reads the sender, creation time and event name; then
''' it reads its own elements. Create events copy the ChatInfo children ChatId, Name, Owner and
''' UserList into a new QyChatRequestInfo. All four must be present, or InnerText on the missing
''' node throws NullReferenceException. Quit and update events need ChatId directly under the root.
''' Update events treat Name, Owner, AddUserList and DelUserList as optional and leave a property
''' unset when its element is absent, and user lists are kept as raw text, not split.
''' </summary>
Public Class QyChatRequestItemCreateChatEvent
    Inherits KfRequestItemEvent

    Public Property ChatInfo As QyChatRequestInfo

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Dim xmlNode As System.Xml.XmlNode = xmlDoc.DocumentElement.SelectSingleNode("ChatInfo")
        ChatInfo = New QyChatRequestInfo()
        ChatInfo.ChatId = xmlNode.SelectSingleNode("ChatId").InnerText()
        ChatInfo.Name = xmlNode.SelectSingleNode("Name").InnerText()
        ChatInfo.Owner = xmlNode.SelectSingleNode("Owner").InnerText()
        ChatInfo.UserList = xmlNode.SelectSingleNode("UserList").InnerText()
    End Sub
End Class

Public Class QyChatRequestInfo

    Public Property ChatId As String

    Public Property Name As String

    Public Property Owner As String

    Public Property UserList As String

End Class

Public Class QyChatRequestMessage
    Inherits QyKfRequestMessage

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.chat.ToString()
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("企业会话消息，类型【{0}】，消息个数【{1}】", AgentType, ItemCount)
    End Function
End Class

Public Class QyChatRequestItemQuitChatEvent
    Inherits KfRequestItemEvent

    Public Property ChatId As String

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ChatId = xmlDoc.DocumentElement("ChatId").InnerText
    End Sub
End Class

Public Class QyChatRequestItemUpdateChatEvent
    Inherits KfRequestItemEvent

    Public Property Name As String

    Public Property Owner As String

    Public Property AddUserList As String

    Public Property DelUserList As String

    Public Property ChatId As String

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ChatId = xmlDoc.DocumentElement("ChatId").InnerText
        Dim xmlNode = xmlDoc.DocumentElement.SelectSingleNode("Name")
        If xmlNode IsNot Nothing Then Name = xmlNode.InnerText
        xmlNode = xmlDoc.DocumentElement.SelectSingleNode("Owner")
        If xmlNode IsNot Nothing Then Owner = xmlNode.InnerText
        xmlNode = xmlDoc.DocumentElement.SelectSingleNode("AddUserList")
        If xmlNode IsNot Nothing Then AddUserList = xmlNode.InnerText
        xmlNode = xmlDoc.DocumentElement.SelectSingleNode("DelUserList")
        If xmlNode IsNot Nothing Then DelUserList = xmlNode.InnerText
    End Sub
End Class

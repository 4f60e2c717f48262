''' <summary>
''' Defines how incoming request items are parsed and a factory that picks the concrete item class.
''' FromXml stores the raw text in InnerXml before anything else, so that text is kept even if
''' parsing then throws, and it passes the loaded document to the overridable SetXml. The base
''' SetXml requires FromUserName, CreateTime, MsgId and the Receiver's Type and Id, and it converts
''' CreateTime and MsgId implicitly from text to Long. KfRequestItemEvent overrides SetXml without
''' calling the base, so event items read only FromUserName, CreateTime and Event and leave MsgId
''' and Receiver unset. GetKfRequestItem returns an empty instance chosen by message type, and for
''' events by event name; an unknown event gives the generic KfRequestItemEvent, and an unknown type
''' gives Nothing.
''' </summary>
Public MustInherit Class KfRequestItemBase
    Inherits EntityBase
    Implements IRequestMessageContext

    Public Property ToUserName As String

    Public Property FromUserName As String

    Public Property CreateTime As Long

    Public Property MsgId As Long

    Public Property Receiver As KfRequestReceiver

    Public MustOverride ReadOnly Property MsgType As String

    Public InnerXml As String

    Protected Overridable Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        FromUserName = xmlDoc.DocumentElement("FromUserName").InnerText()
        CreateTime = xmlDoc.DocumentElement("CreateTime").InnerText()

        MsgId = xmlDoc.DocumentElement("MsgId").InnerText()

        Dim xmlNode As System.Xml.XmlElement = xmlDoc.DocumentElement("Receiver")

        Receiver = New KfRequestReceiver()
        Receiver.Type = xmlNode.SelectSingleNode("Type").InnerText()
        Receiver.Id = xmlNode.SelectSingleNode("Id").InnerText()
    End Sub

    Public Sub FromXml(xml As String) Implements IRequestMessageContext.FromXml
        InnerXml = xml
        SetXml(XmlHelper.LoadXmlDocumentFromXml(xml))
    End Sub
End Class

Public Class KfRequestItemEvent
    Inherits KfRequestItemBase

    Public Property [Event] As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.[event].ToString()
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        FromUserName = xmlDoc.DocumentElement("FromUserName").InnerText()
        CreateTime = xmlDoc.DocumentElement("CreateTime").InnerText()
        [Event] = xmlDoc.DocumentElement("Event").InnerText
    End Sub
End Class

Public NotInheritable Class KfRequestItemFactory

    Public Shared Function GetKfRequestItem(s_msgtype As String, s_event As String) As KfRequestItemBase

        Select Case s_msgtype
            Case WeChatMessageType.text.ToString()
                Return New KfRequestItemText()
            Case WeChatMessageType.image.ToString()
                Return New KfRequestItemImage()
            Case WeChatMessageType.voice.ToString()
                Return New KfRequestItemVoice()
            Case WeChatMessageType.file.ToString()
                Return New KfRequestItemFile()
            Case WeChatMessageType.link.ToString()
                Return New KfRequestItemLink()

            Case WeChatMessageType.[event].ToString()
                Select Case s_event
                    Case "create_chat"
                        Return New QyChatRequestItemCreateChatEvent()
                    Case "update_chat"
                        Return New QyChatRequestItemUpdateChatEvent()
                    Case "quit_chat"
                        Return New QyChatRequestItemQuitChatEvent()
                    Case Else
                        Return New KfRequestItemEvent()
                End Select
            Case Else
                Return Nothing
        End Select

    End Function
End Class

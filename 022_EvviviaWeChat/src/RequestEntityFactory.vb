' Turns a raw WeChat message into a typed request object. GetRequestEntityByXml inspects the root
' element to find a message type and event, fills the out-object o_msginfo with them, asks
' GetRequestEntity for a matching empty entity, then has that entity parse the same XML.
' GetRequestEntity routes by i_type to one of two private tables that map a lower-cased type, and
' for events a lower-cased event name, to a concrete class. Any pair without an entry yields
' Nothing, which GetRequestEntityByXml passes on to its caller unparsed.
Imports System.Xml

Public Class RequestEntityFactory

    ''' <summary>
    ''' 由传入的Xml获取对应的实体对象
    ''' </summary>
    ''' <param name="i_type">1：微信公众号，2：企业号，7.7增加 4：微信小程序</param>
    ''' <param name="s_xml">微信消息内容</param>
    ''' <param name="o_msginfo">传出附加对象</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRequestEntityByXml(ByVal i_type As Integer, ByVal s_xml As String,
                                                 ByRef o_msginfo As Object) As RequestMessageBase
        ' The out-object is an anonymous type held as Object; its fields are set and read later by
        ' late binding, and they start as "", "" and 0 so a message without Event or AgentID still
        ' has values.
        o_msginfo = New With {.MsgType = "", .[Event] = "", .AgentID = 0}
        Dim doc As New XmlDocument
        ' Malformed XML makes LoadXml throw an XmlException before any field of o_msginfo is
        ' filled.
        doc.LoadXml(s_xml)

        ' Only whether an AgentType element exists decides the path: without it the message
        ' carries its own MsgType, with it the type is derived from AgentType.
        Dim xmlNode As XmlNode = doc.DocumentElement.SelectSingleNode("AgentType")
        '微信公众号
        If xmlNode Is Nothing Then
            ' MsgType is required on this path; Event and AgentID below are optional.
            o_msginfo.MsgType = doc.DocumentElement("MsgType").InnerText
            '事件类型
            If doc.DocumentElement.SelectSingleNode("Event") IsNot Nothing Then
                o_msginfo.Event = doc.DocumentElement("Event").InnerText
            End If
            '应用Id
            If doc.DocumentElement.SelectSingleNode("AgentID") IsNot Nothing Then
                ' CInt throws on non-numeric text; AgentID is only collected here and takes no
                ' part in choosing the entity.
                o_msginfo.AgentID = CInt(doc.DocumentElement("AgentID").InnerText)
            End If

        Else
            ' "chat" selects chat; any other value, including empty, becomes QYKF.
            If xmlNode.InnerText = "chat" Then
                '群聊消息
                o_msginfo.MsgType = "chat"
            Else
                '客服消息
                o_msginfo.MsgType = "QYKF"
            End If
        End If

        ' On the AgentType path Event stays empty for both chat and QYKF, and those two types
        ' exist only in the QY table, so with i_type other than 2 they give Nothing.
        Dim result As RequestMessageBase = GetRequestEntity(i_type, o_msginfo.MsgType, o_msginfo.Event)
        If result IsNot Nothing Then
            ' The entity parses the whole original string itself; o_msginfo is not used for that.
            result.FromXml(s_xml)
        End If
        ' Callers must check for Nothing, which means no entity matched the type or event.
        Return result
    End Function

    ''' <summary>
    ''' 由消息类型获取对应的实体对象
    ''' </summary>
    ''' <param name="i_type">1：微信公众号，2：企业号，7.7增加 4：微信小程序</param>
    ''' <param name="msgtype">消息类型</param>
    ''' <param name="event">
    ''' 事件消息可能为事件类型名，或事件名或事件Key
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRequestEntity(ByVal i_type As Integer, ByVal msgtype As String,
                                            ByVal [event] As String) As RequestMessageBase
        ' Only 2 selects the QY table; 1, 4 and any other value use the MP table.
        If i_type = 2 Then
            Return GetQYRequestEntity(msgtype, [event])
        Else
            Return GetMPRequestEntity(msgtype, [event])
        End If
    End Function


    Private Shared Function GetMPRequestEntity(ByVal msgtype As String,
                                               ByVal [event] As String) As RequestMessageBase
        ' Both sides are lower-cased, so "Text" and "TEXT" both match text; a Nothing msgtype
        ' throws here.
        Select Case msgtype.ToLower()
            Case WeChatMessageType.text.ToString().ToLower()
                Return New MPRequestText()
            Case WeChatMessageType.link.ToString().ToLower()
                Return New MPRequestLink()
            Case WeChatMessageType.image.ToString().ToLower()
                Return New MPRequestImage()
            Case WeChatMessageType.location.ToString().ToLower()
                Return New MPRequestLocation()
            Case WeChatMessageType.shortvideo.ToString().ToLower()
                Return New MPRequestShortVideo()
            Case WeChatMessageType.video.ToString().ToLower()
                Return New MPRequestVideo()
            Case WeChatMessageType.voice.ToString().ToLower()
                Return New MPRequestVoice()
            Case WeChatMessageType.[event].ToString().ToLower()
                ' Reached only for event messages; an empty event string matches no case and falls
                ' through to Nothing, while a Nothing event throws on ToLower.
                Select Case [event].ToLower()
                    Case MessageEventType.subscribe.ToString.ToLower
                        Return New MPRequestEventSubscribe
                    Case MessageEventType.CLICK.ToString.ToLower
                        Return New MPRequestEventClick
                    Case MessageEventType.LOCATION.ToString.ToLower
                        Return New MPRequestEventLocation
                    Case MessageEventType.SCAN.ToString.ToLower
                        Return New MPRequestEventScan
                    Case MessageEventType.unsubscribe.ToString.ToLower
                        Return New MPRequestEventUnSubscribe
                    Case MessageEventType.VIEW.ToString.ToLower
                        Return New MPRequestEventView
                    Case MessageEventType._subscribe_SCAN.ToString.ToLower
                        Return New MPRequestEventSubscribeScan
                    Case MessageEventType.MASSSENDJOBFINISH.ToString.ToLower
                        Return New MPRequestEventMassSendJobFinish
                    Case MessageEventType.qualification_verify_success.ToString.ToLower
                        Return New MPRequestEventQualificationVerifySuccess
                    Case MessageEventType.qualification_verify_fail.ToString.ToLower
                        Return New MPRequestEventQualificationVerifyFail
                    Case MessageEventType.naming_verify_success.ToString.ToLower
                        Return New MPRequestEventNamingVerifySuccess
                    Case MessageEventType.naming_verify_fail.ToString.ToLower
                        Return New MPRequestEventNamingVerifyFail
                    Case MessageEventType.annual_renew.ToString.ToLower
                        Return New MPRequestEventAnnualRenew
                    Case MessageEventType.verify_expired.ToString.ToLower
                        Return New MPRequestEventVerifyExpired
                    Case MessageEventType.scancode_push.ToString.ToLower
                        Return New MPRequestEventScancodePush
                End Select
        End Select
        ' Unknown message types and unknown events of a known event message both end here.
        Return Nothing
    End Function

    Private Shared Function GetQYRequestEntity(ByVal msgtype As String,
                                               ByVal [event] As String) As RequestMessageBase
        ' Same lower-case matching as the MP table, with two extra batch types, QYKF and chat, and
        ' a different event list.
        Select Case msgtype.ToLower()
            Case WeChatMessageType.text.ToString().ToLower()
                Return New QYRequestText()
            Case WeChatMessageType.image.ToString().ToLower()
                Return New QYRequestImage()
            Case WeChatMessageType.location.ToString().ToLower()
                Return New QYRequestLocation()
            Case WeChatMessageType.shortvideo.ToString().ToLower()
                Return New QYRequestShortVideo()
            Case WeChatMessageType.video.ToString().ToLower()
                Return New QYRequestVideo()
            Case WeChatMessageType.voice.ToString().ToLower()
                Return New QYRequestVoice()
            Case WeChatMessageType.link.ToString().ToLower()
                Return New QYRequestLink()
            ' Example: the "QYKF" set by GetRequestEntityByXml lowers to "qykf", equal to the
            ' lowered enum name, so a batch lands on QyKfRequestMessage.
            Case WeChatMessageType.QYKF.ToString().ToLower()
                Return New QyKfRequestMessage()
            Case WeChatMessageType.chat.ToString().ToLower()
                Return New QyChatRequestMessage()
            Case WeChatMessageType.[event].ToString().ToLower()
                Select Case [event].ToLower()
                    Case MessageEventType.subscribe.ToString.ToLower
                        Return New QYRequestEventSubscribe
                    Case MessageEventType.CLICK.ToString.ToLower
                        Return New QYRequestEventClick
                    Case MessageEventType.LOCATION.ToString.ToLower
                        Return New QYRequestEventLocation
                    Case MessageEventType.batch_job_result.ToString.ToLower
                        Return New QYRequestEventBatchJobResult
                    Case MessageEventType.unsubscribe.ToString.ToLower
                        Return New QYRequestEventUnsubscribe
                    Case MessageEventType.VIEW.ToString.ToLower
                        Return New QYRequestEventView()
                    Case MessageEventType.location_select.ToString.ToLower
                        Return New QYRequestEventLocationSelect()
                    Case MessageEventType.pic_photo_or_album.ToString.ToLower
                        Return New QYRequestEventPicPhotoOrAlbum()
                    Case MessageEventType.pic_sysphoto.ToString.ToLower
                        Return New QYRequestEventPicSysphoto()
                    Case MessageEventType.pic_weixin.ToString.ToLower
                        Return New QYRequestEventPicWeixin
                    Case MessageEventType.scancode_push.ToString.ToLower
                        Return New QYRequestEventScancodePush()
                    Case MessageEventType.scancode_waitmsg.ToString.ToLower
                        Return New QYRequestEventScancodeWaitmsg
                    Case MessageEventType.enter_agent.ToString.ToLower
                        Return New QYRequestEventEnterAgent()
                End Select
        End Select
        ' Unmatched types and events end here, as in the MP table.
        Return Nothing
    End Function

End Class

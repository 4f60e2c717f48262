' Models public-account messages in both directions: incoming request messages are parsed from
' XML, outgoing passive replies are built as XML, and a set of property-only classes describe
' payloads for active sends, template and industry calls. FromXml keeps the raw text and then runs
' the overridable SetXml chain, where each subclass calls its base first to read ToUserName,
' FromUserName and CreateTime and then reads its own elements. A request carries its reply back to
' the caller through ReturnValue and ReturnCode. One SetReturnValue overload takes a response
' object, such as one built by ResponseMessageHelper, and stores its ToXml output.
' TextContentSplitter separately breaks a text command into prefix, text and @-suffixes.
Imports System.Xml
Imports System.Text

#Region "微信消息"
''' <summary>
''' Base for every incoming message; it implements both the request-context and the public-account
''' interfaces, so handlers can read the parsed fields and write the reply on the same object.
''' </summary>
Public MustInherit Class RequestMessageBase
    Inherits MessageBase
    Implements IRequestMessageContext, IWeChatPublicNo

    ''' <summary>
    ''' 发送回应消息的xml
    ''' </summary>
    Public InnerXml As String
    Public MustOverride ReadOnly Property Type As ApiType Implements IWeChatPublicNo.Type

    Protected Sub New()
        ' Starts at 0, the "executed normally" code, so a request that no handler touches reports
        ' success with an empty ReturnValue.
        ReturnCode = 0
    End Sub

    ''' <summary>
    ''' 消息唯一标识，时间戳 + 对方身份标识
    ''' </summary>
    Public Overridable ReadOnly Property MsgUniqueId As String
        Get
            ' The two values are joined with no separator, e.g. FromUserName "oAbc" and CreateTime
            ' 1400000000 give "oAbc1400000000"; subclasses that carry a MsgId replace this.
            Return FromUserName & CreateTime.ToString
        End Get
    End Property

    Protected Overridable Sub SetXml(xmlDoc As XmlDocument)
        ' The indexer returns Nothing for a missing child element, so reading InnerText throws;
        ' these three elements are therefore required in every message.
        ToUserName = xmlDoc.DocumentElement("ToUserName").InnerText
        FromUserName = xmlDoc.DocumentElement("FromUserName").InnerText
        CreateTime = xmlDoc.DocumentElement("CreateTime").InnerText
    End Sub

    ''' <summary>
    ''' 将XML转换为微信消息
    ''' </summary>
    ''' <param name="xml"></param>
    Public Sub FromXml(xml As String) Implements IRequestMessageContext.FromXml
        InnerXml = xml
        ' The order matters: SetXml runs the subclass override, which calls MyBase.SetXml first,
        ' so the common header fields are set before any subclass field.
        SetXml(XmlHelper.LoadXmlDocumentFromXml(xml))
    End Sub
    ''' <summary>
    ''' 发送回应消息的xml
    ''' </summary>
    ''' <remarks>消息为xml字符串传入 如果已有值 则 SecondInQueueRunOK 返回 true</remarks>
    Public Property ReturnValue As String
    ''' <summary>
    ''' 执行队列2中函数返回的响应
    ''' 0-执行正常 2-已生成返回消息 101-菜单调用消息方式错误 102-参数或格式错误 
    ''' </summary>
    Public Property ReturnCode As Integer
    ''' <summary>
    ''' Lets a handler store any reply text with one of the documented codes, e.g. 2 when a reply
    ''' message has already been built.
    ''' </summary>
    Public Sub SetReturnValue(s_xml As String, Optional i_code As Integer = 0)
        ReturnValue = s_xml
        ReturnCode = i_code
    End Sub
    ''' <summary>
    ''' Serializes the response through its ToXml, so ReturnValue becomes
    ''' "&lt;xml&gt;...&lt;/xml&gt;", and always resets the code to 0.
    ''' </summary>
    Public Sub SetReturnValue(o_msg As ResponseMessageBase)
        ReturnValue = o_msg.ToXml
        ReturnCode = 0
    End Sub
End Class
#End Region

Public MustInherit Class RequestMessageCommonBase
    Inherits RequestMessageBase

    Protected Sub New()

    End Sub
    ''' <summary>
    ''' SetXml in this class does not read MediaId, so it stays Nothing unless something else
    ''' assigns it.
    ''' </summary>
    Public Property MediaId As String

    ''' <summary>
    ''' 消息Id，64位整型（非事件消息用于去重）
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MsgId As Long

    ''' <summary>
    ''' 非事件消息，消息唯一标识，消息Id
    ''' </summary>
    Public Overrides ReadOnly Property MsgUniqueId As String
        Get
            ' For ordinary messages the server's 64-bit MsgId is the dedup key, replacing the
            ' sender-plus-time key of the base class.
            Return MsgId.ToString
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' MsgId is required; its text is converted to Long, so a missing element or non-numeric
        ' text throws.
        MsgId = xmlDoc.DocumentElement("MsgId").InnerText
    End Sub
End Class

Public MustInherit Class RequestMessageEventBase
    Inherits RequestMessageBase
    ''' <summary>
    ''' Every event message reports the fixed type "event"; subclasses tell events apart through
    ''' [Event].
    ''' </summary>
    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.[event].ToString
        End Get
    End Property
    ''' <summary>
    ''' 事件类型
    ''' </summary>
    Public MustOverride ReadOnly Property [Event] As String

    Protected Sub New()

    End Sub
    ''' <summary>
    ''' 事件KEY值，与自定义菜单接口中KEY值对应
    ''' </summary>
    Public Property EventKey As String

    Protected Overrides Sub SetXml(xmlDoc As XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' EventKey is optional, so SelectSingleNode is used instead of the indexer and the
        ' property stays Nothing when the element is absent.
        Dim o_EventKey As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("EventKey")
        If o_EventKey IsNot Nothing Then
            EventKey = o_EventKey.InnerText
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return MyBase.ToString() & " 【" & [Event] & "】事件消息"
    End Function
End Class

Public Class TextContentSplitter
    Inherits EntityBase
    ''' <summary>
    ''' 文本中@符号前的内容，为Text属性（可重写该属性)
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Text As String
        Get
            Return _text
        End Get
    End Property

    ''' <summary>
    ''' 文本中@符号及之后的内容，作为后缀SuffixList处理
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Suffix As List(Of String)
        Get
            Return _suffix
        End Get
    End Property

    Private _content As String
    Private _text As String
    Private _prefix As String
    Private _suffix As List(Of String)
    Public ReadOnly Property Prefix As String
        Get
            Return _prefix
        End Get
    End Property

    ''' <summary>
    ''' An empty suffix list gives String.Empty; otherwise the parts are joined, e.g. ["a","b"]
    ''' gives "a|b".
    ''' </summary>
    Public Function GetSuffixString(Optional s_separator As String = "|") As String
        If _suffix.Count = 0 Then
            Return String.Empty
        Else
            Return String.Join(s_separator, _suffix.ToArray)
        End If
    End Function

    Public Sub New(s_content As String)
        _content = s_content
        ' The comparison is False both for Nothing and for "", so Replace is never called on
        ' Nothing.
        If _content > "" Then
            '中文符号调整，将=调整为英文
            _content = _content.Replace("＝", "=")
        End If

        _suffix = New List(Of String)
        ' The list is created before SplitContent runs because the split appends to it.
        SplitContent()
    End Sub

    ''' <summary>
    ''' 拆分文本
    ''' </summary>
    Public Sub SplitContent()
        ' With Nothing or "" as content, Text and Prefix stay Nothing and Suffix stays empty.
        If Not String.IsNullOrEmpty(_content) Then
            Dim s_text As String = _content
            Dim i_prefix As Integer = s_text.IndexOf("=")
            ' Only the first "=" splits off the prefix; any later "=" stays in the text, and with
            ' no "=" Prefix stays Nothing.
            If i_prefix > -1 Then
                _prefix = s_text.Substring(0, i_prefix)
                s_text = s_text.Substring(i_prefix + 1)
            End If
            '这里不应该写在下面，在下面的s_parts = s_text.Split("@"c)时，已经把[@]切分成两段，导致at判断错误 
            If s_text.Contains("[@]") Then
                ' The literal "[@]" is swapped for a placeholder character, so it survives the "@"
                ' split as ordinary text.
                s_text = s_text.Replace("[@]", "б") '容错处理
            End If

            If s_text.Contains("@") Then
                Dim s_parts = s_text.Split(New Char() {"@"c})
                ' Text is whatever comes before the first "@"; a leading "@" makes Text an empty
                ' string.
                _text = s_parts(0)
                If s_parts.Length > 1 Then
                    For i = 1 To s_parts.Length - 1
                        If Not String.IsNullOrEmpty(s_parts(i).Trim()) Then
                            ' Parts are checked with Trim but stored untrimmed, so "@ b" adds "
                            ' b".
                            _suffix.Add(s_parts(i))
                        End If
                    Next
                End If
            Else
                _text = s_text
            End If
        End If
    End Sub
End Class

''' <summary>
''' Base for passive replies: GetXml emits the shared header elements, subclass overrides append
''' their own, and ToXml wraps the result in a single &lt;xml&gt; root.
''' </summary>
Public MustInherit Class ResponseMessageBase
    Inherits MessageBase

    Implements IResponseMessageContext
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' 获取处理过的Xml（用于排除RootName节点）
    ''' </summary>
    ''' <returns></returns>
    Protected Overridable Function GetXml() As String
        Dim result As New StringBuilder()
        ' Values are inserted as they are inside CDATA; CreateTime is written without CDATA.
        result.Append(String.Format("<ToUserName><![CDATA[{0}]]></ToUserName>", ToUserName))
        result.Append(String.Format("<FromUserName><![CDATA[{0}]]></FromUserName>", FromUserName))
        result.Append(String.Format("<CreateTime>{0}</CreateTime>", CreateTime))
        result.Append(String.Format("<MsgType><![CDATA[{0}]]></MsgType>", MsgType))
        Return result.ToString()
    End Function

    ''' <summary>
    ''' 将微信消息转换为Xml（不包含XmlHead）
    ''' </summary>
    ''' <returns></returns>
    Public Function ToXml() As String Implements IResponseMessageContext.ToXml
        Return "<xml>" + GetXml() + "</xml>"
    End Function

    Protected Overridable Sub SetXml(xmlDoc As XmlDocument)
        ToUserName = xmlDoc.DocumentElement("ToUserName").InnerText
        FromUserName = xmlDoc.DocumentElement("FromUserName").InnerText
        CreateTime = xmlDoc.DocumentElement("CreateTime").InnerText
    End Sub
    ''' <summary>
    ''' 将XML转换为微信消息
    ''' </summary>
    ''' <param name="xml"></param>
    Public Sub FromXml(xml As String) Implements IResponseMessageContext.FromXml
        ' Parses a reply back into the object through the same overridable SetXml chain used by
        ' requests.
        SetXml(XmlHelper.LoadXmlDocumentFromXml(xml))
    End Sub
End Class

Public NotInheritable Class ResponseMessageHelper
    ''' <summary>
    ''' Picks the reply class by comparing s_msgtype with enum member names, so the match is exact
    ''' and case-sensitive. s_content is the text for text replies, a media id for image, voice and
    ''' video, JSON items for news, is ignored for music, and is the customer-service account for
    ''' any other type.
    ''' </summary>
    Public Shared Function GetResponseMessage(s_msgtype As String,
                                                                    s_content As String,
                                                                    Optional s_title As String = Nothing,
                                                                    Optional s_description As String = Nothing,
                                                                    Optional s_musicurl As String = Nothing,
                                                                    Optional s_hpmusicurl As String = Nothing,
                                                                    Optional s_thumbmediaid As String = Nothing) As ResponseMessageBase
        Select Case s_msgtype
            Case WeChatMessageType.text.ToString
                Return New ResponseText With {.Content = s_content}
            Case WeChatMessageType.image.ToString
                Return New ResponseImage With {.MediaId = s_content}
            Case WeChatMessageType.voice.ToString
                Return New ResponseVoice With {.MediaId = s_content}
            Case WeChatMessageType.video.ToString
                Return New ResponseVideo With {.MediaId = s_content, _
                                                                               .Title = s_title, _
                                                                               .Description = s_description}
            Case WeChatMessageType.music.ToString
                Return New ResponseMusic With {.Title = s_title,
                                                 .Description = s_description,
                                                 .MusicURL = s_musicurl,
                                                 .HQMusicUrl = s_hpmusicurl,
                                                 .ThumbMediaId = s_thumbmediaid}
            Case WeChatMessageType.news.ToString
                '图文消息是个数组，需要特殊处理
                Dim o_msg = New ResponseNews
                ' News replies hold several articles, so their items are filled from JSON instead
                ' of a single property.
                o_msg.ItemFromJson(s_content)
                Return o_msg
            Case Else
                ' Any unmatched type, Nothing included, falls through to a transfer to customer
                ' service.
                Return New ResponseTransferCustomer With {.TransInfo = New CustomerTransInfo With {.KfAccount = s_content}}
        End Select
    End Function
    ''' <summary>
    ''' Same mapping as the overload above, but returns an empty instance for the caller to fill.
    ''' </summary>
    Public Shared Function GetResponseMessage(s_msgtype As String) As ResponseMessageBase
        Select Case s_msgtype
            Case WeChatMessageType.text.ToString
                Return New ResponseText
            Case WeChatMessageType.image.ToString
                Return New ResponseImage
            Case WeChatMessageType.voice.ToString
                Return New ResponseVoice
            Case WeChatMessageType.video.ToString
                Return New ResponseVideo
            Case WeChatMessageType.music.ToString
                Return New ResponseMusic
            Case WeChatMessageType.news.ToString
                '图文消息是个数组，需要特殊处理
                Return New ResponseNews
            Case Else
                Return New ResponseTransferCustomer
        End Select
    End Function
End Class

Public Class ResponseTransferCustomer
    Inherits ResponseMessageBase
    Public Sub New()
    End Sub
    Public Property TransInfo As CustomerTransInfo
    ''' <summary>
    ''' 消息类型（转发到客服时，该属性为MsgType.transfer_customer_service）
    ''' </summary>
    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.transfer_customer_service.ToString
        End Get
    End Property
    ''' <summary>
    ''' TransInfo is optional: the &lt;TransInfo&gt; block is written only when it is set, and
    ''' without it just the header elements are written.
    ''' </summary>
    Protected Overrides Function GetXml() As String
        Dim result As New StringBuilder
        result.Append(MyBase.GetXml())
        If TransInfo IsNot Nothing Then
            result.Append(String.Format("<TransInfo><KfAccount><![CDATA[{0}]]></KfAccount></TransInfo>", TransInfo.KfAccount))
        End If
        Return result.ToString()
    End Function

    Protected Overrides Sub SetXml(xmlDoc As XmlDocument)
        MyBase.SetXml(xmlDoc)
        Dim o_TransInfo As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("TransInfo")
        If o_TransInfo IsNot Nothing Then
            TransInfo = New CustomerTransInfo
            ' When a TransInfo element is present its KfAccount child is required; without it
            ' InnerText is read from Nothing and throws.
            TransInfo.KfAccount = o_TransInfo.SelectSingleNode("KfAccount").InnerText
        End If
    End Sub
End Class
Public Class MediaID
    Inherits EntityBase
    Public Property media_id As String
End Class
Public Class MPBatchSendFilter
    Inherits EntityBase
    ''' <summary>
    ''' is_to_all defaults to False, and tag_id gives the tag to send to.
    ''' </summary>
    Public Property is_to_all As Boolean = False
    Public Property tag_id As Integer
End Class
Public Class MPGetIndustryResult
    Inherits MmsgResult
    Public Property primary_industry As MPIndustryClass
    Public Property secondary_industry As MPIndustryClass
End Class
Public Class MPIndustryClass
    Inherits EntityBase
    Public Property first_class As String
    Public Property second_class As String
End Class
Public Class MPGetTemplateIDResult
    Inherits MmsgResult
    Public Property template_id As String
End Class
Public Class MPGetTemplateListResult
    Inherits MmsgResult
    ''' <summary>
    ''' Starts as an empty list, so a freshly built result never has Nothing here.
    ''' </summary>
    Public Property template_list As New List(Of MPTemplateValue)
End Class
Public Class MPTemplateValue
    Inherits EntityBase

    Public Property template_id As String
    Public Property title As String
    Public Property primary_industry As String
    Public Property deputy_industry As String
    Public Property content As String
    Public Property example As String
End Class
Public Class MPSendImage
    Inherits SendImageBase
    Public Property touser As String
    Public Property customservice As MPSendMessageKf
End Class
Public Class MPSendImageByTag
    Inherits SendImageBase
    ''' <summary>
    ''' The filter is created with the object, so callers only set its fields.
    ''' </summary>
    Public Property filter As New MPBatchSendFilter
End Class
Public Class MPSendImageByUserList
    Inherits SendImageBase
    ''' <summary>
    ''' Recipients are a list, as this variant sends to several users.
    ''' </summary>
    Public Property touser As New List(Of String)
End Class
Public Class MPSendMessageKf
    Public Property kf_account As String
End Class
Public Class MPSendMpNews
    Inherits SendMpNewIDBase
    Public Property touser As String
    Public Property customservice As MPSendMessageKf
End Class
Public Class MPSendMpNewsByTag
    Inherits SendMpNewIDBase
    Public Property filter As New MPBatchSendFilter
End Class
Public Class MPSendMpNewsByUserList
    Inherits SendMpNewIDBase
    Public Property touser As New List(Of String)
End Class
Public Class MPSendMusic
    Inherits SendMessageBase
    Public Property touser As String
    ''' <summary>
    ''' Created with the object, so the music fields can be assigned straight away.
    ''' </summary>
    Public Property music As New SendMusic
    ''' <summary>
    ''' The type is fixed by the class instead of being set by the caller.
    ''' </summary>
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.music.ToString
        End Get
    End Property
    Public Property customservice As MPSendMessageKf
End Class
Public Class SendMusic
    Inherits EntityBase
    Public Property musicurl As String
    Public Property hqmusicurl As String
    Public Property thumb_media_id As String
    Public Property title As String
    Public Property description As String
End Class
Public Class MPSendNews
    Inherits SendMessageBase
    Public Property touser As String
    Public Property customservice As MPSendMessageKf

    Public Property news As SendArticle
    Public Overrides ReadOnly Property msgtype As String
        Get
            ' Fixed to the news type; the articles themselves go in the news property.
            Return WeChatMessageType.news.ToString
        End Get
    End Property
End Class
Public Class MPSendTemplate
    Inherits EntityBase
    Public Property touser As String
    Public Property template_id As String
    Public Property url As String
    ''' <summary>
    ''' Values for the template's placeholders, one object per named slot.
    ''' </summary>
    Public Property data As MPSendTemplateData
End Class
Public Class MPSendTemplateData
    Inherits EntityBase
    Public Property first As MPSendTemplateDataValue
    ''' <summary>
    ''' The slots are fixed to first, keynote1 to keynote3 and remark, each with a value and a
    ''' color.
    ''' </summary>
    Public Property keynote1 As MPSendTemplateDataValue
    Public Property keynote2 As MPSendTemplateDataValue
    Public Property keynote3 As MPSendTemplateDataValue
    Public Property remark As MPSendTemplateDataValue
End Class
Public Class MPSendTemplateDataValue
    Inherits EntityBase
    Public Property value As String
    Public Property color As String
End Class
Public Class MPSendText
    Inherits SendTextBase
    Public Property touser As String
    Public Property customservice As MPSendMessageKf
End Class
Public Class MPSendTextByTag
    Inherits SendTextBase
    ''' <summary>
    ''' The filter is created with the object, so callers only set is_to_all or tag_id.
    ''' </summary>
    Public Property filter As New MPBatchSendFilter
End Class
Public Class MPSendTextByUserList
    Inherits SendTextBase
    ''' <summary>
    ''' Starts as an empty list that callers fill with recipient ids.
    ''' </summary>
    Public Property touser As New List(Of String)
End Class

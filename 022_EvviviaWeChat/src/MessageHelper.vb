' Builds WeChat message payloads from a message type and a dictionary of content fields, producing
' JSON for active send requests and XML fragments for passive replies. GetMessageSetting builds
' the envelope: the addressing part, as an XML reply shell or as a JSON send header. It leaves a
' 【Content】 placeholder where the message body belongs. GetMessageContentJson and
' GetMessageContentXml build those bodies. GetObjectByMessageSetting reads an envelope back into
' an anonymous object whose mode tells which addressing form it holds. XmlToJson turns a finished
' passive-reply XML into the matching send JSON. All members are Shared and keep no state between
' calls.
Imports System.Xml


Public NotInheritable Class MessageHelper
    ''' <summary>
    ''' 获取消息推送请求Json
    ''' </summary>
    ''' <param name="s_msgtype">消息类型</param>
    ''' <param name="d_content">内容</param>
    Public Shared Function GetMessageContentJson(s_msgtype As String, b_isqy As Boolean, d_content As Dictionary(Of String, String)) As String
        ' Stays Nothing when s_msgtype matches no case or a required key is missing, and the final
        ' check turns that into String.Empty. For example, "text" with content "hi" gives an
        ' object shaped {text:{content:"hi"}}, which ConvertHelper.ToJson serializes.
        Dim obj As Object
        Select Case s_msgtype
            Case "text"
                If d_content.ContainsKey("content") Then
                    obj = New With {.text = New With {.content = d_content("content")}}
                End If
            Case "image"
                If d_content.ContainsKey("media_id") Then
                    obj = New With {.image = New With {.media_id = d_content("media_id")}}
                End If
            Case "voice"
                If d_content.ContainsKey("media_id") Then
                    obj = New With {.voice = New With {.media_id = d_content("media_id")}}
                End If
            Case "video"
                If d_content.ContainsKey("media_id") _
                    AndAlso d_content.ContainsKey("title") _
                    AndAlso d_content.ContainsKey("description") Then
                    ' For QY, a video needs only media_id, title and description. Otherwise
                    ' thumb_media_id is also required, and without it no object is built and the
                    ' result is empty.
                    If b_isqy Then
                        obj = New With {.video = New With {.media_id = d_content("media_id"), .title = d_content("title"), .description = d_content("description")}}
                    Else
                        If d_content.ContainsKey("thumb_media_id") Then
                            obj = New With {.video = New With {.media_id = d_content("media_id"), .title = d_content("title"), .description = d_content("description"), .thumb_media_id = d_content("thumb_media_id")}}
                        End If
                    End If
                End If
            Case "file"
                If d_content.ContainsKey("media_id") Then
                    obj = New With {.file = New With {.media_id = d_content("media_id")}}
                End If
            Case "music"
                If d_content.ContainsKey("musicurl") _
                    AndAlso d_content.ContainsKey("title") _
                    AndAlso d_content.ContainsKey("description") _
                    AndAlso d_content.ContainsKey("hqmusicurl") _
                    AndAlso d_content.ContainsKey("thumb_media_id") Then
                    obj = New With {.music = New With {.musicurl = d_content("musicurl"), .hqmusicurl = d_content("hqmusicurl"), .title = d_content("title"), .description = d_content("description"), .thumb_media_id = d_content("thumb_media_id")}}
                End If
            Case "customservice"
                If d_content.ContainsKey("kf_account") Then
                    obj = New With {.customservice = New With {.kf_account = d_content("kf_account")}}
                End If
            Case "wxcard"
                If d_content.ContainsKey("card_id") AndAlso d_content.ContainsKey("card_ext") Then
                    obj = New With {.wxcard = New With {.card_id = d_content("card_id"), .card_ext = d_content("card_ext")}}
                End If
            Case "news"
                If d_content.ContainsKey("content") Then
                    ' The content value is itself a JSON string. It is deserialized into
                    ' SendArticle and embedded as an object, so the article list is serialized as
                    ' nested JSON rather than as a quoted string.
                    obj = New With {.news = ConvertHelper.FromJson(Of SendArticle)(d_content("content"))}
                End If
            Case "mpnews"
                ' media_id takes precedence. When both media_id and content are present, the
                ' content JSON is never parsed.
                If d_content.ContainsKey("media_id") Then
                    obj = New With {.mpnews = New With {.media_id = d_content("media_id")}}
                ElseIf d_content.ContainsKey("content") Then
                    obj = New With {.mpnews = ConvertHelper.FromJson(Of NewsArticles)(d_content("content"))}
                End If
        End Select

        If obj Is Nothing Then
            Return String.Empty
        Else
            Return ConvertHelper.ToJson(obj)
        End If
    End Function
    ''' <summary>
    ''' 获取消息内容Xml
    ''' </summary>
    ''' <param name="s_msgtype">消息类型</param>
    ''' <param name="b_isqy">是否是企业号</param>
    Public Shared Function GetMessageContentXml(s_msgtype As String, b_isqy As Boolean, d_content As Dictionary(Of String, String)) As String
        ' Returns "" for any type without a case here, such as file, wxcard or mpnews, and for any
        ' case whose required keys are missing. Each value is placed inside a CDATA section as
        ' given.
        Dim s As String = ""
        Select Case s_msgtype
            Case "text"
                If d_content.ContainsKey("content") Then
                    s = "<Content><![CDATA[" & d_content("content") & "]]></Content>"
                End If
            Case "image"
                If d_content.ContainsKey("media_id") Then
                    s = "<Image><MediaId><![CDATA[" & d_content("media_id") & "]]></MediaId></Image>"
                End If
            Case "voice"
                If d_content.ContainsKey("media_id") Then
                    s = "<Voice><MediaId><![CDATA[" & d_content("media_id") & "]]></MediaId></Voice>"
                End If
            Case "video"
                If d_content.ContainsKey("media_id") _
                    AndAlso d_content.ContainsKey("title") _
                    AndAlso d_content.ContainsKey("description") Then
                    ' This XML video element has no ThumbMediaId, whatever the account type.
                    s = String.Format("<Video><MediaId><![CDATA[{0}]]></MediaId><Title><![CDATA[{1}]]></Title><Description><![CDATA[{2}]]></Description></Video>", d_content("media_id"), d_content("title"), d_content("description"))
                End If
            Case "music"
                If d_content.ContainsKey("musicurl") _
                    AndAlso d_content.ContainsKey("title") _
                    AndAlso d_content.ContainsKey("description") _
                    AndAlso d_content.ContainsKey("hqmusicurl") _
                    AndAlso d_content.ContainsKey("thumb_media_id") Then
                    s = String.Format("<Music><Title><![CDATA[{0}]]></Title><Description><![CDATA[{1}]]></Description><MusicUrl><![CDATA[{2}]]></MusicUrl><HQMusicUrl><![CDATA[{3}]]></HQMusicUrl><ThumbMediaId><![CDATA[{4}]]></ThumbMediaId></Music>", d_content("title"), d_content("description"), d_content("musicurl"), d_content("hqmusicurl"), d_content("thumb_media_id"))
                End If
            Case "news"
                If d_content.ContainsKey("content") Then
                    Dim obj As SendArticle = ConvertHelper.FromJson(Of SendArticle)(d_content("content"))
                    ' content holds SendArticle JSON, and the count comes from its list. Two
                    ' articles give <ArticleCount>2</ArticleCount> followed by two item elements
                    ' inside Articles.
                    s = String.Format("<ArticleCount>{0}</ArticleCount><Articles>", obj.articles.Count)
                    Dim itemstr As String = "<item><Title><![CDATA[{0}]]></Title><Description><![CDATA[{1}]]></Description><PicUrl><![CDATA[{2}]]></PicUrl><Url><![CDATA[{3}]]></Url></item>"
                    For i As Integer = 0 To obj.articles.Count - 1
                        s &= String.Format(itemstr, obj.articles(i).title, obj.articles(i).description, obj.articles(i).picurl, obj.articles(i).url)
                    Next
                    s &= "</Articles>"
                End If
        End Select
        Return s
    End Function

    ''' <summary>
    ''' 获取配置消息的Json
    ''' </summary>
    ''' <param name="s_msgtype">消息类型</param>
    ''' <param name="b_isqy">是否是企业号</param>
    Public Shared Function GetMessageSetting(s_msgtype As String, b_isqy As Boolean, b_isresponse As Boolean, d_content As Dictionary(Of String, Object)) As String
        Dim s As String = ""
        ' In a passive reply, the whole XML shell is built at once. Only 【toUser】 is filled, and
        ' only when touser is given. 【fromUser】, 【createtime】 and 【Content】 remain as literal
        ' placeholders in the result.
        If b_isresponse Then
            s = "<xml><ToUserName><![CDATA[【toUser】]]></ToUserName><FromUserName><![CDATA[【fromUser】]]></FromUserName><CreateTime>【createtime】</CreateTime><MsgType><![CDATA[" & s_msgtype & "]]></MsgType>【Content】</xml>"
            If d_content.ContainsKey("touser") Then
                s = s.Replace("【toUser】", d_content("touser"))
            End If
        Else
            ' QY header: touser, toparty and totag are each added only when present. A comma is
            ' added before a field only once something follows the opening brace. For example,
            ' toparty 2 with totag 3 gives {"toparty": "2","totag": "3".
            If b_isqy Then
                If d_content.ContainsKey("toall") Then '发送给所有人
                    s = "{""touser"": ""@all"""
                Else
                    s = "{"
                    If d_content.ContainsKey("touser") Then
                        s &= """touser"": """ & d_content("touser") & """"
                    End If
                    If d_content.ContainsKey("toparty") Then
                        If s <> "{" Then s &= ","
                        s &= """toparty"": """ & d_content("toparty") & """"
                    End If
                    If d_content.ContainsKey("totag") Then
                        If s <> "{" Then s &= ","
                        s &= """totag"": """ & d_content("totag") & """"
                    End If
                End If
                If d_content.ContainsKey("agentid") Then '应用id
                    ' agentid is written without quotes, so its value must already be numeric
                    ' text. safe, by contrast, is quoted.
                    s &= ",""agentid"": " & d_content("agentid")
                End If
                If d_content.ContainsKey("safe") Then '安全传输
                    s &= ",""safe"": """ & d_content("safe") & """"
                End If
            Else
                ' Only one addressing form is used, chosen in this order: toall, group_id,
                ' touserlist, touser. For example, group_id 5 gives {"filter": {
                ' "is_to_all":false,"group_id":5}. touserlist goes through ConvertHelper.ToJson,
                ' so a list becomes a JSON array.
                If d_content.ContainsKey("toall") Then '发送给所有人
                    s = "{""filter"": { ""is_to_all"":true}"
                ElseIf d_content.ContainsKey("group_id") Then
                    s = "{""filter"": { ""is_to_all"":false,""group_id""" & ":" & d_content("group_id") & "}"
                ElseIf d_content.ContainsKey("touserlist") Then
                    s = "{""touser"": " & ConvertHelper.ToJson(d_content("touserlist"))
                ElseIf d_content.ContainsKey("touser") Then '发送给单个
                    s = "{""touser"": """ & d_content("touser") & """"
                    ' A kf_account field is added only in the single-touser form.
                    If d_content.ContainsKey("kf_account") Then '发送给客户（客服）
                        s &= ",""customservice"": {""kf_account"":""" & d_content("kf_account") & """}"
                    End If
                End If

            End If
            ' Both JSON branches end the same way, with msgtype and the placeholder before the
            ' closing brace. For example: {"touser": "u1","msgtype":"text",【Content】}.
            s &= ",""msgtype"":""" & s_msgtype & """,【Content】}"

        End If
        Return s
    End Function
    ''' <summary>
    ''' Reads an envelope from GetMessageSetting back into a typed anonymous object. The placeholder
    ''' is removed first, so the text can be parsed. The checks are plain substring tests, so their
    ''' order decides the form. Any JSON containing agentid counts as QY (mode 1), even if it also
    ''' contains filter. "[" is tested only after filter, which catches the touser array form.
    ''' </summary>
    Public Shared Function GetObjectByMessageSetting(s_json As String) As Object
        Dim str As String = s_json.Replace("【Content】", "")
        Dim obj As Object
        If str.StartsWith("<xml>") Then '被动回复 消息,obj={.touser:""}
            ' A passive reply gives mode 0 with the recipient read from ToUserName. That element
            ' must exist in the XML, or the InnerText access fails.
            obj = New With {.touser = XmlHelper.LoadXmlDocumentFromXml(str).DocumentElement("ToUserName").InnerText, .mode = 0}
        ElseIf str.Contains("agentid") Then
            ' The template sets the member names and types that AnonymousTypeFromJson fills. The
            ' JSON has no mode field, so mode is set again afterwards. VB anonymous members
            ' declared without Key are writable, which makes the late-bound assignment legal.
            Dim template = New With {.touser = "", .toparty = "", .totag = "", .agentid = 0, .safe = "0", .mode = 1}
            obj = ConvertHelper.AnonymousTypeFromJson(str, template)
            obj.mode = 1
        ElseIf str.Contains("filter") Then
            ' The filter form from GetMessageSetting, for send-to-all or group targets. It is
            ' marked mode 2.
            Dim template = New With {.filter = New With {.is_to_all = False, .group_id = 0}, .mode = 2}
            obj = ConvertHelper.AnonymousTypeFromJson(str, template)
            obj.mode = 2
        ElseIf str.Contains("[") Then '群发消息，obj = {.touser:[]}
            ' The touser array form from touserlist. It is marked mode 3.
            Dim template = New With {.touser = New List(Of String), .mode = 3}
            obj = ConvertHelper.AnonymousTypeFromJson(str, template)
            obj.mode = 3
        Else
            '客服消息，obj = {.touser:"",.customservice:{.kf_account=""}}
            Dim template = New With {.touser = "", .mode = 0, .customservice = New With {.kf_account = ""}}
            obj = ConvertHelper.AnonymousTypeFromJson(str, template)
        End If
        Return obj
    End Function

    ''' <summary>
    ''' Converts a passive-reply XML into the JSON for actively sending the same message. MsgType
    ''' picks which Response class parses the XML. Its fields are then copied into an anonymous
    ''' object. For ApiType.QY, agentid is added, and it is -1 when i_agentid is omitted.
    ''' </summary>
    Public Shared Function XmlToJson(s_xml As String, e_type As ApiType, Optional i_agentid As Integer = -1) As String
        Dim doc As XmlDocument = XmlHelper.LoadXmlDocumentFromXml(s_xml)
        ' MsgType is compared against WeChatMessageType member names. A value matching none of
        ' these cases leaves obj Nothing.
        Dim msgtype As String = doc.DocumentElement("MsgType").InnerText
        Dim obj As Object
        Select Case msgtype
            Case WeChatMessageType.text.ToString
                Dim res As New ResponseText
                res.FromXml(s_xml)
                If e_type = ApiType.QY Then
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .text = New With {.content = res.Content}, .agentid = i_agentid}
                Else
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .text = New With {.content = res.Content}}
                End If
            Case WeChatMessageType.image.ToString
                Dim res As New ResponseImage
                res.FromXml(s_xml)
                If e_type = ApiType.QY Then
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .image = New With {.media_id = res.MediaId}, .agentid = i_agentid}
                Else
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .image = New With {.media_id = res.MediaId}}
                End If
            Case WeChatMessageType.music.ToString
                Dim res As New ResponseMusic
                res.FromXml(s_xml)
                If e_type = ApiType.QY Then
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .music = New With {.musicurl = res.MusicURL, .hqmusicurl = res.HQMusicUrl, .title = res.Title, .description = res.Description, .thumb_media_id = res.ThumbMediaId}, .agentid = i_agentid}
                Else
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .music = New With {.musicurl = res.MusicURL, .hqmusicurl = res.HQMusicUrl, .title = res.Title, .description = res.Description, .thumb_media_id = res.ThumbMediaId}}
                End If
            Case WeChatMessageType.video.ToString
                Dim res As New ResponseVideo
                res.FromXml(s_xml)
                If e_type = ApiType.QY Then
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .video = New With {.media_id = res.MediaId, .title = res.Title, .description = res.Description}, .agentid = i_agentid}
                Else
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .video = New With {.media_id = res.MediaId, .title = res.Title, .description = res.Description}}

                End If
            Case WeChatMessageType.voice.ToString
                Dim res As New ResponseVoice
                res.FromXml(s_xml)
                If e_type = ApiType.QY Then
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .voice = New With {.media_id = res.MediaId}, .agentid = i_agentid}
                Else
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .voice = New With {.media_id = res.MediaId}}

                End If
            Case WeChatMessageType.news.ToString
                Dim res As New ResponseNews
                res.FromXml(s_xml)
                ' Each parsed article is copied field by field into a SendNews item. This gives
                ' the same articles shape that GetMessageContentJson embeds for news.
                Dim sendobj As New SendArticle
                Dim item As SendNews
                For i As Integer = 0 To res.Articles.Count - 1
                    item = New SendNews
                    item.description = res.Articles(i).Description
                    item.picurl = res.Articles(i).PicUrl
                    item.title = res.Articles(i).Title
                    item.url = res.Articles(i).Url
                    sendobj.articles.Add(item)
                Next
                If e_type = ApiType.QY Then
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .news = sendobj, .agentid = i_agentid}
                Else
                    obj = New With {.touser = res.ToUserName, .msgtype = msgtype, .news = sendobj}
                End If
        End Select
        If obj Is Nothing Then
            ' Unlike GetMessageContentJson, this returns Nothing rather than String.Empty when
            ' nothing was built.
            Return Nothing
        Else
            Return ConvertHelper.ToJson(obj)
        End If
    End Function

End Class

' Jobs 2 and 3: callback messages (parsed into their classes, text split by prefix, passive
' replies, signatures and the enterprise URL echo) and sent messages (by user, by tag, to a list,
' previews, templates, status).
Imports System.Security.Cryptography
Imports System.Text
Imports Evvivia.WeChat
Imports Newtonsoft.Json.Linq
Imports Xunit

Public Class MessageTests
    Inherits WeChatTest

    ''' <summary>
    ''' Every callback in this test is built from this one envelope, from o1 to gh_1 at the same
    ''' CreateTime; only MsgType and the body vary.
    ''' </summary>
    Private Shared Function Xml(type As String, body As String) As String
        Return "<xml><ToUserName><![CDATA[gh_1]]></ToUserName><FromUserName><![CDATA[o1]]></FromUserName><CreateTime>1700000000</CreateTime><MsgType><![CDATA[" & type & "]]></MsgType>" & body & "</xml>"
    End Function

    <Fact>
    Public Sub CallbackMessagesAreParsedAndAnswered()
        ' The first argument is 1 where the result is cast to an MP type and 2 where it is cast to
        ' a QY or Qy type. The content puts a full-width equals sign after the prefix and @
        ' between the parts. The splitter gives the prefix "order" and the text "A12". The
        ' suffixes "red" and "big" are joined with "|", and the blank part between two @ signs is
        ' dropped.
        Dim text = RequestEntityFactory.GetRequestEntityByXml(1, Xml("text", "<Content><![CDATA[order＝A12@red@ @big]]></Content><MsgId>42</MsgId>"), Nothing)
        Dim split = CType(text, IRequestTextContext).GetTextContentSplitter()
        Assert.Equal({"order", "A12", "red|big"}, {split.Prefix, split.Text, split.GetSuffixString()})
        ' For a text message, MsgUniqueId reads back the MsgId element.
        Assert.Equal("42", text.MsgUniqueId)
        ' Location_Y comes back as a number and is compared with 113.26, not with the text.
        Dim location = CType(RequestEntityFactory.GetRequestEntityByXml(1, Xml("location", "<Location_X>23.13</Location_X><Location_Y>113.26</Location_Y><Scale>15</Scale><Label><![CDATA[Guangzhou]]></Label><MsgId>43</MsgId>"), Nothing), MPRequestLocation)
        Assert.Equal(113.26, location.Location_Y)
        ' An event message is turned into a class chosen by its Event value, here subscribe.
        Assert.IsType(Of MPRequestEventSubscribe)(RequestEntityFactory.GetRequestEntityByXml(1, Xml("event", "<Event><![CDATA[subscribe]]></Event>"), Nothing))
        Dim failed = CType(RequestEntityFactory.GetRequestEntityByXml(1, Xml("event", "<Event><![CDATA[qualification_verify_fail]]></Event><FailTime>1700000000</FailTime><FailReason><![CDATA[licence unreadable]]></FailReason>"), Nothing), MPRequestEventQualificationVerifyFail)
        Assert.Equal("licence unreadable", failed.FailReason)
        ' A customer-service batch keeps the items of the types it knows.
        Dim item = "<Item><FromUserName><![CDATA[li]]></FromUserName><CreateTime>1700000000</CreateTime><MsgType><![CDATA[{0}]]></MsgType>{1}<MsgId>{2}</MsgId><Receiver><Type><![CDATA[kf]]></Type><Id><![CDATA[wang]]></Id></Receiver></Item>"
        ' ItemCount says 2, yet Single on Item passes only because the location item (MsgId 50) is
        ' left out and the text item (MsgId 51) stays.
        Dim batch = CType(RequestEntityFactory.GetRequestEntityByXml(2, "<xml><ToUserName><![CDATA[corp1]]></ToUserName><AgentType><![CDATA[kf_internal]]></AgentType><ItemCount>2</ItemCount><PackageId>9</PackageId>" &
            String.Format(item, "location", "<Location_X>23.13</Location_X><Location_Y>113.26</Location_Y><Scale>15</Scale><Label><![CDATA[Guangzhou]]></Label>", 50) & String.Format(item, "text", "<Content><![CDATA[Ticket 7?]]></Content>", 51) & "</xml>", Nothing), QyKfRequestMessage)
        Assert.Equal("Ticket 7?", CType(batch.Item.Single(), KfRequestItemText).Content)
        ' Parsed with 2, an image that carries an AgentID comes back as QYRequestImage.
        Dim image = CType(RequestEntityFactory.GetRequestEntityByXml(2, Xml("image", "<PicUrl><![CDATA[http://p/1.jpg]]></PicUrl><MediaId><![CDATA[m1]]></MediaId><MsgId>44</MsgId><AgentID>7</AgentID>"), Nothing), QYRequestImage)
        Assert.Equal({"http://p/1.jpg", "m1"}, {image.PicUrl, image.MediaId})

        ' The passive reply is XML; the same reply pushed later as a customer-service message is JSON.
        Dim reply = ResponseMessageHelper.GetResponseMessage("news", "[{""Title"":""Menu"",""Url"":""http://m""}]")
        ' To and From are swapped, so the reply goes back to o1, who sent the text.
        reply.ToUserName = text.FromUserName
        reply.FromUserName = text.ToUserName
        Dim back As New ResponseNews
        ' The XML written by ToXml is read into a fresh ResponseNews. This checks that the
        ' recipient, title and url survive the round trip.
        back.FromXml(reply.ToXml())
        Assert.Equal(("o1", "Menu", "http://m"), (back.ToUserName, back.Articles.Single().Title, back.Articles.Single().Url))
        ' XmlToJson maps the same XML onto a JSON payload with lowercase keys, so the url sits at
        ' news.articles[0].url.
        Dim push = JObject.Parse(MessageHelper.XmlToJson(reply.ToXml(), ApiType.MP))
        Assert.Equal("http://m", CStr(push("news")("articles")(0)("url")))
    End Sub

    <Fact>
    Public Sub SignaturesAndTheUrlEchoAreVerified()
        ' The published scheme sorts the texts ordinally: "Token" comes before "abc".
        Dim expected As String
        Using sha = SHA1.Create()
            ' The three texts are joined in sorted order. Digits come before letters, and "T"
            ' comes before "a", so the input is 1700000000, then Token, then abc. The hash is then
            ' turned into hex, with the dashes removed and the letters lowercased.
            expected = BitConverter.ToString(sha.ComputeHash(Encoding.ASCII.GetBytes("1700000000Tokenabc"))).Replace("-", "").ToLower()
        End Using
        Assert.True(Signature.Verify("Token", "1700000000", "abc", expected))
        ' Only the timestamp changes, by one, so the hash no longer matches.
        Assert.False(Signature.Verify("Token", "1700000001", "abc", expected))
        ' A stored value reads back; text that was never stored so reads as Nothing, not as an error message.
        Assert.Equal("secret-1", Signature.DecryptString(Signature.EncryptString("secret-1")))
        ' The plain text is passed in directly, and it was never encrypted.
        Assert.Null(Signature.DecryptString("secret-1"))

        ' The enterprise platform checks a callback URL with an encrypted echo text.
        Dim key As String = "abcdefghijklmnopqrstuvwxyz0123456789ABCDEFG"
        Dim echo = Tencent.Cryptography.AES_encrypt("echo-5521", key, "corp1")
        ' The signature covers the token, timestamp, nonce and encrypted echo, but not the corp
        ' id.
        Dim sig = Tencent.WXBizMsgCrypt.GenarateSinature("Token", "1700000000", "abc", echo)
        Dim replied As String = Nothing
        ' A result of 0 means the URL passed, and the decrypted echo is written into replied.
        Assert.Equal(0, Signature.VerifyURL("Token", key, "corp1", sig, "1700000000", "abc", echo, replied))
        Assert.Equal("echo-5521", replied)
        Assert.Equal(-40005, Signature.VerifyURL("Token", key, "corp2", sig, "1700000000", "abc", echo, replied))
    End Sub

    <Fact>
    Public Sub MessagesAreSentByUserTagListAndTemplate()
        ' This registers o1 on the server; the later sends to o1 succeed, while "nobody" is
        ' unknown and gets 40003.
        Server.Follower("o1")
        Dim send = Controller(Of MPWeChatSendMessageController)(ApiType.MP, ControllerTypeEnum.Send)
        ' The third argument chooses how the message is addressed. The casts show 0 for one user,
        ' 2 for a tag and 3 for a list of users.
        Dim toUser = CType(SendMessageHelper.GetSendMessage(ApiType.MP, "text", 0, New Dictionary(Of String, Object) From {{"content", "hello"}}), MPSendText)
        toUser.touser = "o1"
        Assert.True(send.SendMessage(toUser.ToJson()).Success)
        toUser.touser = "nobody"
        Assert.Equal(40003, CInt(send.SendMessage(toUser.ToJson()).errcode))

        Dim byTag = CType(SendMessageHelper.GetSendMessage(ApiType.MP, "text", 2, New Dictionary(Of String, Object) From {{"content", "news"}}), MPSendTextByTag)
        byTag.filter.tag_id = 5
        ' A ByGroup send returns an MPSendToAllResult carrying msg_id; msg_id + 1 was never
        ' issued, so deleting it fails.
        Dim mass = CType(send.SendMessage(byTag.ToJson(), SendMode.ByGroup), MPSendToAllResult)
        Assert.True(send.DeleteToAllMessage(mass.msg_id).Success)
        Assert.Equal(40003, CInt(send.DeleteToAllMessage(mass.msg_id + 1).errcode))

        ' A mass video goes out as a group video made from the uploaded one.
        Server.Media("v1") = Tuple.Create("v.mp4", New Byte() {1, 2}, New JObject(New JProperty("type", "video")))
        Dim list = CType(SendMessageHelper.GetSendMessage(ApiType.MP, "video", 3, New Dictionary(Of String, Object) From {{"media_id", "v1"}, {"title", "T"}, {"description", "D"}}), MPSendVideoByUserList)
        list.touser.AddRange({"o1", "o2"})
        ' With the extra True, the payload that goes out has msgtype mpvideo and a new media id.
        ' That media's bytes equal those of v1, so the upload was copied into new media before
        ' sending.
        Assert.True(send.SendMessage(list.ToJson(), SendMode.ByUserList, True).Success)
        Dim sent = Server.Sent.Last()
        Assert.Equal("mpvideo", CStr(sent("msgtype")))
        Assert.NotEqual("v1", CStr(sent("mpvideo")("media_id")))
        Assert.Equal(Server.Media("v1").Item2, Server.Media(CStr(sent("mpvideo")("media_id"))).Item2)

        Dim template = New MPSendTemplate With {.touser = "o1", .template_id = "t1", .data = New MPSendTemplateData With {.first = New MPSendTemplateDataValue With {.value = "Paid"}}}
        ' A template send counts as done only when a positive msg_id comes back.
        Assert.True(send.SendTemplateMessage(template.ToJson()).msg_id > 0)

        Dim qy = Controller(Of QYWeChatSendMessageController)(ApiType.QY, ControllerTypeEnum.Send)
        Dim qyText = CType(SendMessageHelper.GetSendMessage(ApiType.QY, "text", 0, New Dictionary(Of String, Object) From {{"content", "hi"}}), QYSendText)
        ' The enterprise text goes to "@all" through agent 7, and the payload the server received
        ' keeps that agentid.
        qyText.touser = "@all"
        qyText.agentid = 7
        Assert.True(qy.SendMessage(qyText.ToJson()).Success)
        Assert.Equal(7, CInt(Server.Sent.Last()("agentid")))
    End Sub
End Class

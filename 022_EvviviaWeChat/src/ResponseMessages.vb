Imports System.Text
Imports System.Xml

''' <summary>
''' 被动回复：文本
''' </summary>
Public Class ResponseText
    Inherits ResponseMessageBase
    Public Property Content As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            ' The type string is the enum member name, e.g. "text".
            Return WeChatMessageType.text.ToString
        End Get
    End Property

    Protected Overrides Function GetXml() As String
        ' The content is appended after whatever the base class writes and is placed inside CDATA
        ' without escaping.
        Return MyBase.GetXml() & String.Format("<Content><![CDATA[{0}]]></Content>", Content)
    End Function

    Protected Overrides Sub SetXml(xmlDoc As XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' The XmlElement indexer returns Nothing for a missing Content element, so a message
        ' without one throws here.
        Content = xmlDoc.DocumentElement("Content").InnerText
    End Sub
End Class

''' <summary>
''' 被动回复：图片、语音（素材的MediaId）
''' </summary>
Public MustInherit Class ResponseMediaBase
    Inherits ResponseMessageBase
    Public Property MediaId As String

    ''' <summary>
    ''' 包住MediaId的元素名（Image、Voice、Video）
    ''' </summary>
    Protected ReadOnly Property ElementName As String
        Get
            ' Capitalises the first letter of MsgType: "image" gives Image, "voice" gives Voice,
            ' "video" gives Video.
            Return Char.ToUpper(MsgType(0)) & MsgType.Substring(1)
        End Get
    End Property

    ''' <summary>
    ''' This is overridable so that video can add its title and description inside the same wrapping
    ''' element.
    ''' </summary>
    Protected Overridable Function GetInnerXml() As String
        Return String.Format("<MediaId><![CDATA[{0}]]></MediaId>", MediaId)
    End Function

    Protected Overrides Function GetXml() As String
        ' An image with MediaId m gives <Image><MediaId><![CDATA[m]]></MediaId></Image> after the
        ' base fields.
        Return MyBase.GetXml() & "<" & ElementName & ">" & GetInnerXml() & "</" & ElementName & ">"
    End Function

    Protected Overrides Sub SetXml(xmlDoc As XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' MediaId is required: if the node is missing, SelectSingleNode returns Nothing and
        ' InnerText throws, unlike the optional video and music fields.
        MediaId = xmlDoc.DocumentElement.SelectSingleNode(ElementName & "/MediaId").InnerText
    End Sub
End Class

''' <summary>
''' Image and voice differ only in MsgType; the element name, output and parsing all come from
''' ResponseMediaBase.
''' </summary>
Public Class ResponseImage
    Inherits ResponseMediaBase
    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.image.ToString
        End Get
    End Property
End Class

Public Class ResponseVoice
    Inherits ResponseMediaBase
    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.voice.ToString
        End Get
    End Property
End Class

''' <summary>
''' 被动回复：视频
''' </summary>
Public Class ResponseVideo
    Inherits ResponseMediaBase
    Public Property Title As String
    Public Property Description As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.video.ToString
        End Get
    End Property

    Protected Overrides Function GetInnerXml() As String
        ' Title and Description follow MediaId inside the Video element.
        Return MyBase.GetInnerXml() & String.Format("<Title><![CDATA[{0}]]></Title><Description><![CDATA[{1}]]></Description>", Title, Description)
    End Function

    Protected Overrides Sub SetXml(xmlDoc As XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' The ?. operator leaves the property Nothing when the element is absent, instead of
        ' throwing.
        Title = xmlDoc.DocumentElement.SelectSingleNode("Video/Title")?.InnerText
        Description = xmlDoc.DocumentElement.SelectSingleNode("Video/Description")?.InnerText
    End Sub
End Class

''' <summary>
''' 被动回复：音乐
''' </summary>
Public Class ResponseMusic
    Inherits ResponseMessageBase
    Public Property Title As String
    Public Property Description As String
    Public Property MusicURL As String
    Public Property HQMusicUrl As String
    Public Property ThumbMediaId As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.music.ToString
        End Get
    End Property

    Protected Overrides Function GetXml() As String
        ' The MusicURL property is written as the MusicUrl element and read back from it in
        ' SetXml.
        Return MyBase.GetXml() & String.Format("<Music><Title><![CDATA[{0}]]></Title><Description><![CDATA[{1}]]></Description><MusicUrl><![CDATA[{2}]]></MusicUrl><HQMusicUrl><![CDATA[{3}]]></HQMusicUrl><ThumbMediaId><![CDATA[{4}]]></ThumbMediaId></Music>", Title, Description, MusicURL, HQMusicUrl, ThumbMediaId)
    End Function

    Protected Overrides Sub SetXml(xmlDoc As XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' The Music element itself must be present, while each of its children is optional.
        Dim music = xmlDoc.DocumentElement.SelectSingleNode("Music")
        Title = music.SelectSingleNode("Title")?.InnerText
        Description = music.SelectSingleNode("Description")?.InnerText
        MusicURL = music.SelectSingleNode("MusicUrl")?.InnerText
        HQMusicUrl = music.SelectSingleNode("HQMusicUrl")?.InnerText
        ThumbMediaId = music.SelectSingleNode("ThumbMediaId")?.InnerText
    End Sub
End Class

''' <summary>
''' 被动回复：图文
''' </summary>
Public Class ResponseNews
    Inherits ResponseMessageBase
    ''' <summary>
    ''' The list starts empty, so a fresh instance writes ArticleCount 0 and an empty Articles
    ''' element.
    ''' </summary>
    Public Property Articles As New List(Of MessageNewsItem)

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.news.ToString
        End Get
    End Property

    ''' <summary>
    ''' 图文条目来自JSON数组（Title、Description、PicUrl、Url）
    ''' </summary>
    Public Sub ItemFromJson(s_json As String)
        ' Replaces the whole list with the items parsed from the JSON array.
        Articles = ConvertHelper.FromJson(Of List(Of MessageNewsItem))(s_json)
    End Sub

    Protected Overrides Function GetXml() As String
        Dim sb As New StringBuilder(MyBase.GetXml())
        ' The count is taken from the list itself, so it always matches the number of item
        ' elements written.
        sb.Append(String.Format("<ArticleCount>{0}</ArticleCount><Articles>", Articles.Count))
        For Each item In Articles
            sb.Append(item.GetXml())
        Next
        sb.Append("</Articles>")
        Return sb.ToString()
    End Function

    Protected Overrides Sub SetXml(xmlDoc As XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' A fresh list is created so that parsing twice does not accumulate items; no
        ' Articles/item nodes leaves it empty.
        Articles = New List(Of MessageNewsItem)
        For Each node As XmlNode In xmlDoc.DocumentElement.SelectNodes("Articles/item")
            Dim item As New MessageNewsItem
            item.SetXml(node)
            Articles.Add(item)
        Next
    End Sub
End Class

''' <summary>
''' Image request for the MP side: MsgType reports image, SetXml reads the common fields then
''' MediaId and PicUrl, and ToString builds a log line from them.
''' </summary>
Public Class MPRequestImage
    Inherits MPRequestCommonBase


    Public Property PicUrl() As String

    Public Overrides ReadOnly Property MsgType() As String
        Get
            Return WeChatMessageType.image.ToString()
        End Get
    End Property


    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' MediaId is inherited, not declared in this class.
        Me.MediaId = xmlDoc.DocumentElement("MediaId").InnerText
        Me.PicUrl = xmlDoc.DocumentElement("PicUrl").InnerText
    End Sub

    Public Overrides Function ToString() As String
        Return "图片消息，图片Id：" + MediaId + "，图片链接：" + PicUrl
    End Function

End Class

''' <summary>
''' Holds an incoming enterprise-account image message that reports its type as "image". After the
''' base class reads the common fields, it takes MediaId and PicUrl from the root XML element; if
''' either element is missing, reading InnerText throws.
''' </summary>
<Serializable()>
Public Class QYRequestImage
    Inherits QYRequestCommonBase

    Public Property PicUrl As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.image.ToString
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Me.MediaId = xmlDoc.DocumentElement("MediaId").InnerText
        Me.PicUrl = xmlDoc.DocumentElement("PicUrl").InnerText
    End Sub
End Class

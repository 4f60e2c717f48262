''' <summary>
''' Parses a customer-service image message, reading PicUrl and MediaId after the base fields;
''' MsgType reports image.
''' </summary>
Public Class KfRequestItemImage
    Inherits KfRequestItemBase

    Public Property PicUrl As String
    Public Property MediaId As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.image.ToString
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' Both elements are required, and a missing one throws NullReferenceException.
        PicUrl = xmlDoc.DocumentElement("PicUrl").InnerText
        MediaId = xmlDoc.DocumentElement("MediaId").InnerText
    End Sub
End Class

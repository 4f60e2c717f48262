''' <summary>
''' One link item of a QyKfRequestMessage batch; SetXml reads the base fields, then four string
''' children of the item's root.
''' </summary>
Public Class KfRequestItemLink
    Inherits KfRequestItemBase

    Public Property Title As String
    Public Property Description As String
    Public Property Url As String
    Public Property PicUrl As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.link.ToString()
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' Each child must exist; a missing one makes the indexer return Nothing and reading
        ' InnerText then throws.
        Title = xmlDoc.DocumentElement("Title").InnerText
        Description = xmlDoc.DocumentElement("Description").InnerText
        Url = xmlDoc.DocumentElement("Url").InnerText
        PicUrl = xmlDoc.DocumentElement("PicUrl").InnerText
    End Sub

End Class

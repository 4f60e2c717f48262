''' <summary>
''' One file item of the batch that QyKfRequestMessage splits apart: base fields are read first,
''' then the MediaId child of the item's root.
''' </summary>
Public Class KfRequestItemFile
    Inherits KfRequestItemBase

    Public Property MediaId As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.file.ToString
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        MediaId = xmlDoc.DocumentElement("MediaId").InnerText
    End Sub

End Class

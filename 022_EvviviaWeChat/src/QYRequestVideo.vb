<Serializable()>
Partial Public Class QYRequestVideo
    Inherits QYRequestCommonBase

    Public Property ThumbMediaId As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.video.ToString
        End Get
    End Property

    ''' <summary>
    ''' After the base parser runs, MediaId and ThumbMediaId are read as required root children;
    ''' either one missing throws NullReferenceException. QYRequestShortVideo inherits this
    ''' unchanged.
    ''' </summary>
    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Me.MediaId = xmlDoc.DocumentElement("MediaId").InnerText
        Me.ThumbMediaId = xmlDoc.DocumentElement("ThumbMediaId").InnerText
    End Sub
End Class

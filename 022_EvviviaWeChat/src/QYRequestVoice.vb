<Serializable()>
Partial Public Class QYRequestVoice
    Inherits QYRequestCommonBase

    Public Property Format As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.voice.ToString
        End Get
    End Property

    ''' <summary>
    ''' After the base parser runs, MediaId and Format are read as required root children; a missing
    ''' one throws NullReferenceException on InnerText. Format is kept as raw text.
    ''' </summary>
    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Me.MediaId = xmlDoc.DocumentElement("MediaId").InnerText
        Me.Format = xmlDoc.DocumentElement("Format").InnerText
    End Sub
End Class

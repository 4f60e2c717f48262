''' <summary>
''' 普通微信用户向公众账号发送的消息
''' </summary>
''' <remarks></remarks>
Public Class MPRequestVoice
    Inherits MPRequestCommonBase


    Public Property Format() As String
    Public Property Recognition As String

    Public Overrides ReadOnly Property MsgType() As String
        Get
            Return WeChatMessageType.voice.ToString()
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Me.MediaId = xmlDoc.DocumentElement("MediaId").InnerText
        Me.Format = xmlDoc.DocumentElement("Format").InnerText
        ' Recognition is optional: SelectSingleNode gives Nothing when it is absent and the
        ' property keeps its previous value, Nothing on a fresh object; MediaId and Format have no
        ' such check.
        Dim node As Xml.XmlNode = xmlDoc.DocumentElement.SelectSingleNode("Recognition")
        If node IsNot Nothing Then
            Me.Recognition = node.InnerText
        End If
    End Sub

    Public Overrides Function ToString() As String
        ' With Recognition Nothing, + concatenates it as empty text.
        Return "语音消息，识别结果" + Recognition + "，语音ID：" + MediaId + "，格式" + Format
    End Function

End Class

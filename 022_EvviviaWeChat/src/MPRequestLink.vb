' Link request for the MP side: SetXml reads the common fields and three strings from the root,
' and ToString joins them into one line.
Imports System.Xml.Serialization

Public Class MPRequestLink
    Inherits MPRequestCommonBase

    Public Property Title() As String
    Public Property Description() As String
    Public Property Url() As String

    Public Overrides ReadOnly Property MsgType() As String
        Get
            Return WeChatMessageType.link.ToString()
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' Each element must exist, or InnerText on the Nothing that the indexer returns throws.
        Me.Description = xmlDoc.DocumentElement("Description").InnerText
        Me.Url = xmlDoc.DocumentElement("Url").InnerText
        Me.Title = xmlDoc.DocumentElement("Title").InnerText
    End Sub

    Public Overrides Function ToString() As String
        Return "链接消息，标题：" + Title + "，描述：" + Description + "，链接：" + Url
    End Function
End Class

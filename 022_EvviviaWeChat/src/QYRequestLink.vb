Imports System.Xml.Serialization


Public Class QYRequestLink
    Inherits QYRequestCommonBase

    Public Property Title() As String
    Public Property Description() As String
    Public Property Url() As String

    ''' <summary>
    ''' Returns the enum member's name, "link".
    ''' </summary>
    Public Overrides ReadOnly Property MsgType() As String
        Get
            Return WeChatMessageType.link.ToString()
        End Get
    End Property

    ''' <summary>
    ''' The base fields are read first, then each element's text; a missing Description, Url or
    ''' Title element gives Nothing from the indexer, and reading InnerText then throws.
    ''' </summary>
    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Me.Description = xmlDoc.DocumentElement("Description").InnerText
        Me.Url = xmlDoc.DocumentElement("Url").InnerText
        Me.Title = xmlDoc.DocumentElement("Title").InnerText
    End Sub

    Public Overrides Function ToString() As String
        ' A property left as Nothing adds nothing to the string.
        Return "链接消息，标题：" + Title + "，描述：" + Description + "，链接：" + Url
    End Function

End Class

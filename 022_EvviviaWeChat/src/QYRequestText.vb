''' <summary>
''' Holds a QY text message. SetXml runs the common base parsing, then copies the required Content
''' element and throws if it is absent. GetTextContentSplitter wraps the current Content in a new
''' TextContentSplitter on each call, and both members are exposed through IRequestTextContext.
''' </summary>
<Serializable()> _
Public Class QYRequestText
    Inherits QYRequestCommonBase
    Implements IRequestTextContext


    Public Property Content As String Implements IRequestTextContext.Content


    Public Overrides ReadOnly Property MsgType() As String
        Get
            Return WeChatMessageType.text.ToString
        End Get
    End Property

    Protected Overrides Sub SetXml(ByVal xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Me.Content = xmlDoc.DocumentElement("Content").InnerText
    End Sub

    Public Function GetTextContentSplitter() As TextContentSplitter Implements IRequestTextContext.GetTextContentSplitter
        Return New TextContentSplitter(Me.Content)
    End Function
End Class

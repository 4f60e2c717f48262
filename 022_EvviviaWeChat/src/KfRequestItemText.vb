''' <summary>
''' One text item of a QyKfRequestMessage batch: SetXml reads the base fields, then Content, which
''' GetTextContentSplitter wraps.
''' </summary>
Public Class KfRequestItemText
    Inherits KfRequestItemBase

    Public Property Content As String

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.text.ToString
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Content = xmlDoc.DocumentElement("Content").InnerText
    End Sub

    ''' <summary>
    ''' Builds a new splitter on each call from Content as it is at that moment.
    ''' </summary>
    Public Function GetTextContentSplitter() As TextContentSplitter
        Return New TextContentSplitter(Content)
    End Function
End Class

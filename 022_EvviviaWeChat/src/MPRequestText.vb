' Text request for the MP side, also exposed through IRequestTextContext: SetXml reads the common
' fields and Content, ToString returns Content unchanged, and GetTextContentSplitter wraps it.
Imports System.Xml.Serialization


Public Class MPRequestText
    Inherits MPRequestCommonBase
    Implements IRequestTextContext

#Region "XML字段"

    Public Property Content() As String Implements IRequestTextContext.Content

#End Region

    Public Overrides ReadOnly Property MsgType() As String
        Get
            Return WeChatMessageType.text.ToString()
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Me.Content = xmlDoc.DocumentElement("Content").InnerText
    End Sub

    Public Overrides Function ToString() As String
        Return Me.Content
    End Function

    ''' <summary>
    ''' A new splitter is built on every call from the current Content.
    ''' </summary>
    Public Function GetTextContentSplitter() As TextContentSplitter Implements IRequestTextContext.GetTextContentSplitter
        Return New TextContentSplitter(Content)
    End Function
End Class

' Video request for the MP side and the parent of MPRequestShortVideo: SetXml reads the common
' fields, then MediaId and ThumbMediaId, both required.
Imports System.Xml.Serialization

Public Class MPRequestVideo
    Inherits MPRequestCommonBase


    Public Property ThumbMediaId() As String


    Public Overrides ReadOnly Property MsgType() As String
        Get
            Return WeChatMessageType.video.ToString()
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Me.MediaId = xmlDoc.DocumentElement("MediaId").InnerText
        Me.ThumbMediaId = xmlDoc.DocumentElement("ThumbMediaId").InnerText
    End Sub

    ''' <summary>
    ''' Only MediaId goes into the text; ThumbMediaId is left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "视频消息，视频ID：" + MediaId
    End Function

End Class

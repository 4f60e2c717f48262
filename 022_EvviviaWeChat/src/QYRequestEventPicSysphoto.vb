Imports System.Xml

<Serializable()> _
Public Class QYRequestEventPicSysphoto
    Inherits QYRequestEventBase


    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.pic_sysphoto.ToString
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing when the request has no SendPicsInfo element, so readers must check before
    ''' use.
    ''' </summary>
    Public Property SendPicsInfo As MessagePicsInfo

    Protected Overrides Sub SetXml(ByVal xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Dim sendPicsInfoNode As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("SendPicsInfo")
        If (sendPicsInfoNode Is Nothing = False) Then
            ' A new MessagePicsInfo is created and fills itself from the child node; the
            ' photo-or-album and weixin subclasses reuse this path.
            Me.SendPicsInfo = New MessagePicsInfo()
            Me.SendPicsInfo.SetXml(sendPicsInfoNode)
        End If
    End Sub
End Class

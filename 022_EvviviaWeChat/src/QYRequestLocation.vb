Imports System.Xml

<Serializable()> _
Public Class QYRequestLocation
    Inherits QYRequestCommonBase

    Public Property Location_X As Double

    Public Property Scale As Integer

    Public Property Location_Y As Double

    Public Property Label As String

    Public Overrides ReadOnly Property MsgType() As String
        Get
            Return WeChatMessageType.location.ToString
        End Get
    End Property

    ''' <summary>
    ''' Unlike the optional lookups in the event classes, all four root children are required: a
    ''' missing one makes InnerText throw NullReferenceException.
    ''' </summary>
    Protected Overrides Sub SetXml(ByVal xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)

        Me.Location_X = Val(xmlDoc.DocumentElement("Location_X").InnerText)

        Me.Location_Y = Val(xmlDoc.DocumentElement("Location_Y").InnerText)

        ' CType to Integer throws on text like "abc", whereas Val on the coordinates above returns
        ' 0 for it.
        Me.Scale = CType(xmlDoc.DocumentElement("Scale").InnerText, Integer)

        Me.Label = xmlDoc.DocumentElement("Label").InnerText
    End Sub
End Class

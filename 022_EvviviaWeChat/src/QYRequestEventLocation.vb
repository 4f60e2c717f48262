Imports System.Xml

<Serializable()> _
Public Class QYRequestEventLocation
    Inherits QYRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.LOCATION.ToString
        End Get
    End Property

    Public Property Latitude As Double

    Public Property Longitude As Double

    Public Property Precision As Double

    ''' <summary>
    ''' Reads three required root children; a missing one yields Nothing and InnerText then throws
    ''' NullReferenceException.
    ''' </summary>
    Protected Overrides Sub SetXml(ByVal xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)

        ' Val keeps the leading numeric part and gives 0 when there is none, e.g. "23.1x" becomes
        ' 23.1 and "abc" becomes 0.
        Me.Latitude = Val(xmlDoc.DocumentElement("Latitude").InnerText)

        Me.Longitude = Val(xmlDoc.DocumentElement("Longitude").InnerText)

        Me.Precision = Val(xmlDoc.DocumentElement("Precision").InnerText)
    End Sub
End Class

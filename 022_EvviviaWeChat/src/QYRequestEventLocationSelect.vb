Imports System.Xml


<Serializable()> _
Public Class QYRequestEventLocationSelect
    Inherits QYRequestEventBase


    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.location_select.ToString
        End Get
    End Property

    Public Property Location_X As Double

    Public Property Scale As Integer

    Public Property Location_Y As Double

    Public Property Label As String

    Public Property Poiname As String

    ''' <summary>
    ''' Fields come from the SendLocationInfo child, not the root; without it, all five properties
    ''' keep their defaults, and each inner child is likewise optional and set on its own.
    ''' </summary>
    Protected Overrides Sub SetXml(ByVal xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Dim sendLocationInfoNode As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("SendLocationInfo")
        If (sendLocationInfoNode Is Nothing = False) Then

            Dim locationX As XmlNode = sendLocationInfoNode.SelectSingleNode("Location_X")
            If (locationX Is Nothing = False) Then
                ' Val returns 0 or the leading number for malformed text, so a bad coordinate
                ' gives a value rather than an exception.
                Me.Location_X = Val(locationX.InnerText)
            End If

            Dim locationY As XmlNode = sendLocationInfoNode.SelectSingleNode("Location_Y")
            If (locationY Is Nothing = False) Then
                Me.Location_Y = Val(locationY.InnerText)
            End If

            Dim scaleNode As XmlNode = sendLocationInfoNode.SelectSingleNode("Scale")
            If (scaleNode Is Nothing = False) Then
                ' Scale uses CInt, which is stricter: "abc" or empty text throws and skips Label
                ' and Poiname, while "16.5" becomes 16 by banker's rounding.
                Me.Scale = CInt(scaleNode.InnerText)
            End If

            Dim labelNode As XmlNode = sendLocationInfoNode.SelectSingleNode("Label")
            If (labelNode Is Nothing = False) Then
                Me.Label = labelNode.InnerText
            End If

            Dim poinameNode As XmlNode = sendLocationInfoNode.SelectSingleNode("Poiname")
            If (poinameNode Is Nothing = False) Then
                Me.Poiname = poinameNode.InnerText
            End If

        End If
    End Sub
End Class

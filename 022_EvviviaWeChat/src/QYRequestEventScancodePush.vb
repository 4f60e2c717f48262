Imports System.Xml

<Serializable()> _
Public Class QYRequestEventScancodePush
    Inherits QYRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.scancode_push.ToString
        End Get
    End Property

    ''' <summary>
    ''' 扫描类型，一般是qrcode
    ''' </summary>
    Public Property ScanType As String

    ''' <summary>
    ''' 扫描结果，即二维码对应的字符串信息
    ''' </summary>
    Public Property ScanResult As String

    ''' <summary>
    ''' Both values come from a ScanCodeInfo child of the root; when it is missing, ScanType and
    ''' ScanResult stay Nothing, and each inner child is optional on its own.
    ''' </summary>
    Protected Overrides Sub SetXml(ByVal xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Dim scanCodeInfoNode As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("ScanCodeInfo")
        If (scanCodeInfoNode Is Nothing = False) Then

            ' Text is copied as-is and nothing here converts it; QYRequestEventScancodeWaitmsg
            ' inherits this same logic.
            Dim scanResultNode As XmlNode = scanCodeInfoNode.SelectSingleNode("ScanResult")
            If (scanResultNode Is Nothing = False) Then
                Me.ScanResult = scanResultNode.InnerText
            End If

            Dim scanTypeNode As XmlNode = scanCodeInfoNode.SelectSingleNode("ScanType")
            If (scanTypeNode Is Nothing = False) Then
                Me.ScanType = scanTypeNode.InnerText
            End If
        End If
    End Sub

End Class

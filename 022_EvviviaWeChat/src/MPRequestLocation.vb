''' <summary>
''' Location request for the MP side: SetXml reads two coordinates, a zoom Scale and a Label, and
''' ToString prints them.
''' </summary>
Public Class MPRequestLocation
    Inherits MPRequestCommonBase

    Public Property Location_X() As Double
    Public Property Scale() As Integer
    Public Property Location_Y() As Double
    Public Property Label() As String

    Public Overrides ReadOnly Property MsgType() As String
        Get
            Return WeChatMessageType.location.ToString()
        End Get
    End Property

    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' Val keeps only the leading number with a period as decimal point, so "23.1" gives 23.1
        ' and text without digits gives 0, not an error.
        Me.Location_X = Val(xmlDoc.DocumentElement("Location_X").InnerText)
        Me.Location_Y = Val(xmlDoc.DocumentElement("Location_Y").InnerText)
        ' Implicit conversion to Integer, unlike Val, throws on non-numeric text.
        Me.Scale = xmlDoc.DocumentElement("Scale").InnerText
        Me.Label = xmlDoc.DocumentElement("Label").InnerText
    End Sub

    Public Overrides Function ToString() As String
        Return "上报地理位置，纬度：" & Location_X & "，经度：" & Location_Y & "，缩放：" & Scale & "，描述：" & Label
    End Function

End Class

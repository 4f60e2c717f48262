''' <summary>
''' 上报地理位置事件
''' </summary>
Public Class MPRequestEventLocation
    Inherits MPRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.LOCATION.ToString
        End Get
    End Property

    ''' <summary>
    ''' 地理位置纬度
    ''' </summary>
    Public Property Latitude() As Double
    ''' <summary>
    ''' 地理位置经度
    ''' </summary>
    Public Property Longitude() As Double
    ''' <summary>
    ''' 地理位置精度
    ''' </summary>
    Public Property Precision() As Double

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' Val reads the leading numeric part of the text and always treats a period as the decimal
        ' point, regardless of culture. Empty or non-numeric text yields 0 rather than an error,
        ' so "23.13" gives 23.13 and "" gives 0.
        Latitude = Val(xmlDoc.DocumentElement("Latitude").InnerText)
        Longitude = Val(xmlDoc.DocumentElement("Longitude").InnerText)
        Precision = Val(xmlDoc.DocumentElement("Precision").InnerText)

    End Sub
    Public Overrides Function ToString() As String
        ' Concatenating the Double values formats them with the current culture, so the decimal
        ' separator may differ from the one in the received XML.
        Return "上报地理位置，纬度：" & Latitude & "，经度：" & Longitude & "，精度：" & Precision
    End Function
End Class

''' <summary>
''' 客服接入会话事件
''' </summary>
Public Class MPRequestEventKfCreateSession
    Inherits MPRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.kf_create_session.ToString
        End Get
    End Property

    ''' <summary>
    ''' Read from the KfAccount element in SetXml. The close-session subclass reuses it too.
    ''' </summary>
    Public Property KfAccount() As String

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        ' The base fields are parsed first. The message must contain a KfAccount element, or the
        ' InnerText access on the missing node fails.
        MyBase.SetXml(xmlDoc)
        KfAccount = xmlDoc.DocumentElement("KfAccount").InnerText
    End Sub
    Public Overrides Function ToString() As String
        Return "客服接入会话，接入客服：" & KfAccount

    End Function
End Class

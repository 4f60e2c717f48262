''' <summary>
''' 客服转接会话事件
''' </summary>
Public Class MPRequestEventKfSwitchSession
    Inherits MPRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.kf_switch_session.ToString
        End Get
    End Property

    ''' <summary>
    ''' Both accounts are read from the pushed XML in SetXml.
    ''' </summary>
    Public Property FromKfAccount() As String
    Public Property ToKfAccount() As String

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        ' The base fields are parsed first. Both FromKfAccount and ToKfAccount must be present, or
        ' InnerText fails on whichever element is missing.
        MyBase.SetXml(xmlDoc)
        FromKfAccount = xmlDoc.DocumentElement("FromKfAccount").InnerText
        ToKfAccount = xmlDoc.DocumentElement("ToKfAccount").InnerText
    End Sub

    Public Overrides Function ToString() As String
        ' Joins both accounts into a single log line.
        Return "客服转接会话，转接前客服：" & FromKfAccount & ",转接后客服：" & ToKfAccount

    End Function
End Class

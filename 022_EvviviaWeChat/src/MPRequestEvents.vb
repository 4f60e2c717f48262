Public Class MPRequestEventMassSendJobFinish
    Inherits MPRequestEventBase
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.MASSSENDJOBFINISH.ToString
        End Get
    End Property

    ''' <summary>
    ''' Filled from element text by implicit conversion, so the text must be numeric and fit in
    ''' Integer or parsing throws; the other Integer counts here follow the same rule.
    ''' </summary>
    Public Property MsgID As Integer

    Public Property Status As String

    Public Property TotalCount As Integer

    Public Property FilterCount As Integer

    Public Property SentCount As Integer

    Public Property ErrorCount As Integer

    Public Property CopyrightCheckResult As CopyrightCheckResult

    ''' <summary>
    ''' Elements read with the DocumentElement indexer are required, because a missing one yields
    ''' Nothing and InnerText then throws. Only SentCount is guarded; when it is absent it keeps its
    ''' default of 0.
    ''' </summary>
    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        MsgID = xmlDoc.DocumentElement("MsgID").InnerText
        Status = xmlDoc.DocumentElement("Status").InnerText
        TotalCount = xmlDoc.DocumentElement("TotalCount").InnerText
        FilterCount = xmlDoc.DocumentElement("FilterCount").InnerText
        If xmlDoc.DocumentElement("SentCount") IsNot Nothing Then SentCount = xmlDoc.DocumentElement("SentCount").InnerText
        ErrorCount = xmlDoc.DocumentElement("ErrorCount").InnerText

        CopyrightCheckResult = New CopyrightCheckResult
        CopyrightCheckResult.Count = xmlDoc.DocumentElement.SelectSingleNode("CopyrightCheckResult/Count").InnerText
        CopyrightCheckResult.CheckState = xmlDoc.DocumentElement.SelectSingleNode("CopyrightCheckResult/CheckState").InnerText
        Dim xml = xmlDoc.DocumentElement.SelectNodes("CopyrightCheckResult/ResultList/item")
        ' ResultList is assigned only when at least one item node exists, so with zero items it is
        ' not set here. With three items, the list gets capacity 3 and three Add calls in document
        ' order.
        If xml.Count > 0 Then
            CopyrightCheckResult.ResultList = New List(Of CopyrightCheckResultArticleItem)(xml.Count)
            For i As Integer = 0 To xml.Count - 1
                Dim resultitem = New CopyrightCheckResultArticleItem()
                ' Each item is reparsed from its own OuterXml, so it becomes the root of a new
                ' document and the article parser can look up its children by name.
                resultitem.FromXml(xml(i).OuterXml)
                CopyrightCheckResult.ResultList.Add(resultitem)
            Next
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("群发结果(状态：{0};预发送人数{1}，实际可发送人数{2}，成功发送人数{3}", Status, TotalCount, FilterCount, SentCount)
    End Function
End Class
Public Class CopyrightCheckResultArticleItem

    Public Property ArticleIdx As Integer
    Public Property UserDeclareState As Integer
    Public Property AuditState As Integer
    Public Property OriginalArticleType As Integer
    Public Property CanReprint As Integer
    Public Property NeedReplaceContent As Integer
    Public Property OriginalArticleUrl As String
    Public Property NeedShowReprintSource As Integer

    ''' <summary>
    ''' All eight children are required. Seven are converted implicitly to Integer and must be
    ''' numeric text, while OriginalArticleUrl stays as text.
    ''' </summary>
    Public Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        ArticleIdx = xmlDoc.DocumentElement("ArticleIdx").InnerText
        UserDeclareState = xmlDoc.DocumentElement("UserDeclareState").InnerText
        AuditState = xmlDoc.DocumentElement("AuditState").InnerText
        OriginalArticleType = xmlDoc.DocumentElement("OriginalArticleType").InnerText
        CanReprint = xmlDoc.DocumentElement("CanReprint").InnerText
        NeedReplaceContent = xmlDoc.DocumentElement("NeedReplaceContent").InnerText
        NeedShowReprintSource = xmlDoc.DocumentElement("NeedShowReprintSource").InnerText
        OriginalArticleUrl = xmlDoc.DocumentElement("OriginalArticleUrl").InnerText
    End Sub
    Public Sub FromXml(xml As String)
        SetXml(XmlHelper.LoadXmlDocumentFromXml(xml))
    End Sub
End Class
Public Class MPRequestEventScan
    Inherits MPRequestEventBase
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.SCAN.ToString
        End Get
    End Property

    Public Property Ticket As String

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Ticket = xmlDoc.DocumentElement("Ticket").InnerText
    End Sub

    Public Overrides Function ToString() As String
        Return "接扫描二维码，二维码scene_id：" & EventKey & "，二维码的ticket：" & Ticket
    End Function
End Class
Public Class MPRequestEventScancodePush
    Inherits MPRequestEventBase
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.scancode_push.ToString
        End Get
    End Property

    Public Property ScanType As String

    Public Property ScanResult As String

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' Unlike the required lookups elsewhere, ScanCodeInfo and both of its children are
        ' optional, and any absent one leaves ScanType or ScanResult as Nothing.
        Dim xmlNode = xmlDoc.DocumentElement.SelectSingleNode("ScanCodeInfo")
        If xmlNode IsNot Nothing Then
            Dim sonNode = xmlNode.SelectSingleNode("ScanResult")

            If sonNode IsNot Nothing Then ScanResult = sonNode.InnerText

            sonNode = xmlNode.SelectSingleNode("ScanType")

            If sonNode IsNot Nothing Then ScanType = sonNode.InnerText
        End If
    End Sub

    ''' <summary>
    ''' The &amp; operator treats Nothing as an empty string, so when ScanCodeInfo is absent this
    ''' returns the fixed text with both values blank instead of throwing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "扫码推事件，类型：" & ScanType & "，扫描结果：" & ScanResult
    End Function
End Class

''' <summary>
''' Defines no SetXml, so only the base parse runs.
''' </summary>
Public Class MPRequestEventSubscribe
    Inherits MPRequestEventBase
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.subscribe.ToString
        End Get

    End Property

    Public Overrides Function ToString() As String
        Return "用户订阅"
    End Function
End Class

''' <summary>
''' Inherits the subscribe Event value, so it reports the same kind as a plain subscribe; it differs
''' only by also requiring Ticket.
''' </summary>
Public Class MPRequestEventSubscribeScan
    Inherits MPRequestEventSubscribe

    Public Property Ticket As String

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Ticket = xmlDoc.DocumentElement("Ticket").InnerText
    End Sub

    Public Overrides Function ToString() As String
        Return "扫描二维码关注，二维码scene_id：" & EventKey & "，二维码的ticket：" & Ticket
    End Function
End Class


Public Class MPRequestEventTemplateSendJobFinish
    Inherits MPRequestEventBase
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.TEMPLATESENDJOBFINISH.ToString
        End Get
    End Property

    Public Property MsgID As Integer

    Public Property Status As String

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        MsgID = xmlDoc.DocumentElement("MsgID").InnerText
        Status = xmlDoc.DocumentElement("Status").InnerText
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("模板消息发送结果：{0}，消息ID：{1}", Status, MsgID)
    End Function
End Class
Public Class MPRequestEventUnSubscribe
    Inherits MPRequestEventBase
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.unsubscribe.ToString
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "取消订阅"
    End Function
End Class


''' <summary>
''' Defines no SetXml, and its text shows EventKey, a member of the base class.
''' </summary>
Public Class MPRequestEventView
    Inherits MPRequestEventBase

    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.VIEW.ToString()
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "点击菜单跳转链接：" & EventKey
    End Function
End Class

''' <summary>
''' Adds nothing to parsing, because ExpiredTime comes from the inherited
''' QualificationVerifySuccess.SetXml; only the Event value and the text change.
''' </summary>
Public Class MPRequestEventAnnualRenew
    Inherits MPRequestEventQualificationVerifySuccess
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.annual_renew.ToString()
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' The pattern yyyy年MM月dd日 writes a four-digit year and two-digit month and day, each
        ' followed by its Chinese unit character. Every notice below uses the same pattern.
        Return String.Format("年审通知：此公众号认证将于{0}到期", GetDateTime(ExpiredTime).ToString("yyyy年MM月dd日"))
    End Function
End Class


''' <summary>
''' Inherits the parsing of FailTime and FailReason, including the Integer limit on FailTime, and
''' changes only the Event value and the message.
''' </summary>
Public Class MPRequestEventNamingVerifyFail
    Inherits MPRequestEventQualificationVerifyFail
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.naming_verify_fail.ToString()
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("名称认证失败，发生时间：{0}，原因：{1}", GetDateTime(FailTime).ToString("yyyy年MM月dd日"), FailReason)

    End Function
End Class

Public Class MPRequestEventNamingVerifySuccess
    Inherits MPRequestEventQualificationVerifySuccess
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.naming_verify_success.ToString()
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("名称认证成功，有效期到：{0}", GetDateTime(ExpiredTime).ToString("yyyy年MM月dd日"))
    End Function
End Class

Public Class MPRequestEventQualificationVerifyFail
    Inherits MPRequestEventBase
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.qualification_verify_fail.ToString()
        End Get
    End Property

    Public Property FailTime As Long

    Public Property FailReason As String

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' FailTime passes through CInt before widening to Long. It must therefore be numeric
        ' text within Integer range, at most 2147483647, or the conversion throws. FailReason is
        ' the reason's text.
        FailTime = CInt(xmlDoc.DocumentElement("FailTime").InnerText)
        FailReason = xmlDoc.DocumentElement("FailReason").InnerText
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("资质认证失败，发生时间：{0}，原因：{1}", GetDateTime(FailTime).ToString("yyyy年MM月dd日"), FailReason)
    End Function
End Class

Public Class MPRequestEventQualificationVerifySuccess
    Inherits MPRequestEventBase
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.qualification_verify_success.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Three subclasses inherit this property and its parse without overriding SetXml.
    ''' </summary>
    Public Property ExpiredTime As Long

    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        ' CInt narrows the text to Integer before it is widened to Long, so a value above
        ' Integer.MaxValue throws even though the property could hold it.
        ExpiredTime = CInt(xmlDoc.DocumentElement("ExpiredTime").InnerText)
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("资质认证成功，有效期到：{0}", GetDateTime(ExpiredTime).ToString("yyyy年MM月dd日"))
    End Function
End Class


''' <summary>
''' Reuses the inherited ExpiredTime, and the notice reads it as the date the verification lapsed.
''' </summary>
Public Class MPRequestEventVerifyExpired
    Inherits MPRequestEventQualificationVerifySuccess
    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.verify_expired.ToString()
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("认证过期失效通知：此公众号已于该日期{0}认证过期，需要重新发起微信认证。", GetDateTime(ExpiredTime).ToString("yyyy年MM月dd日"))
    End Function
End Class

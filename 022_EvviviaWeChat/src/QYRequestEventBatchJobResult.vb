Imports System.Xml

<Serializable()> _
Public Class QYRequestEventBatchJobResult
    Inherits QYRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.batch_job_result.ToString
        End Get
    End Property

    Public Property JobId As String

    Public Property JobType As String

    Public Property ErrCode As Integer

    Public Property ErrMsg As String

    ''' <summary>
    ''' Reads from a BatchJob child of the root after the base parser fills the shared fields; if
    ''' BatchJob is absent, all four properties keep their defaults (Nothing for strings, 0 for
    ''' ErrCode).
    ''' </summary>
    Protected Overrides Sub SetXml(ByVal xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Dim jobNode As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("BatchJob")
        If (jobNode Is Nothing = False) Then

            Dim JobIdNode As XmlNode = jobNode.SelectSingleNode("JobId")
            If (JobIdNode Is Nothing = False) Then
                Me.JobId = JobIdNode.InnerText
            End If

            ' Each child is optional and set on its own; a present ErrCode whose text is not an
            ' integer, such as an empty element, makes CInt throw, so JobType and ErrMsg are never
            ' read.
            Dim ErrCodeNode As XmlNode = jobNode.SelectSingleNode("ErrCode")
            If (ErrCodeNode Is Nothing = False) Then
                Me.ErrCode = CInt(ErrCodeNode.InnerText)
            End If

            Dim JobTypeNode As XmlNode = jobNode.SelectSingleNode("JobType")
            If (JobTypeNode Is Nothing = False) Then
                Me.JobType = JobTypeNode.InnerText
            End If

            Dim ErrMsgNode As XmlNode = jobNode.SelectSingleNode("ErrMsg")
            If (ErrMsgNode Is Nothing = False) Then
                Me.ErrMsg = ErrMsgNode.InnerText
            End If

        End If
    End Sub
End Class

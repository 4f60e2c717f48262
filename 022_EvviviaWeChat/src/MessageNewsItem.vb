' Holds one article of a news message and converts it to and from the <item> XML element. GetXml
' writes only the fields that are non-empty, each inside CDATA. SetXml reads whichever child
' elements exist and leaves the other properties untouched.
Imports System.Text
Imports System.Xml

Public Class MessageNewsItem
    Public Property Title() As String
    Public Property Description() As String
    Public Property PicUrl() As String
    Public Property Url() As String

    ''' <summary>
    ''' Empty or Nothing fields are left out entirely. For example, with only Title "A" and Url "u"
    ''' set, the result is
    ''' &lt;item&gt;&lt;Title&gt;&lt;![CDATA[A]]&gt;&lt;/Title&gt;&lt;Url&gt;&lt;![CDATA[u]]&gt;&lt;/Url&gt;&lt;/item&gt;.
    ''' </summary>
    Friend Function GetXml() As String
        Dim sb As New StringBuilder
        sb.Append("<item>")
        If Not String.IsNullOrEmpty(Title) Then
            sb.Append(String.Format("<Title><![CDATA[{0}]]></Title>", Title))
        End If
        If Not String.IsNullOrEmpty(Description) Then
            sb.Append(String.Format("<Description><![CDATA[{0}]]></Description>", Description))
        End If
        If Not String.IsNullOrEmpty(PicUrl) Then
            sb.Append(String.Format("<PicUrl><![CDATA[{0}]]></PicUrl>", PicUrl))
        End If
        If Not String.IsNullOrEmpty(Url) Then
            sb.Append(String.Format("<Url><![CDATA[{0}]]></Url>", Url))
        End If
        sb.Append("</item>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' SelectSingleNode with a bare name matches direct children only. A missing element keeps the
    ''' property's earlier value rather than clearing it.
    ''' </summary>
    Friend Sub SetXml(xmlNode As XmlNode)
        Dim node As XmlNode
        node = xmlNode.SelectSingleNode("Title")
        If node IsNot Nothing Then
            Title = node.InnerText
        End If
        node = xmlNode.SelectSingleNode("Description")
        If node IsNot Nothing Then
            Description = node.InnerText
        End If
        node = xmlNode.SelectSingleNode("PicUrl")
        If node IsNot Nothing Then
            PicUrl = node.InnerText
        End If
        node = xmlNode.SelectSingleNode("Url")
        If node IsNot Nothing Then
            Url = node.InnerText
        End If
    End Sub
End Class

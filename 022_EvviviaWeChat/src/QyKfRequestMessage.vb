''' <summary>
''' 集成客服接收消息模式,每次接收包含多个消息,每个消息用Item节点表示
''' </summary>
''' <remarks></remarks>
Public Class QyKfRequestMessage
    Inherits RequestMessageBase

    Public Property AgentType As String

    Public Property PackageId As Long

    Public Property ItemCount As Integer

    Public Property Item As List(Of KfRequestItemBase)

    Public Overrides ReadOnly Property MsgType As String
        Get
            Return WeChatMessageType.QYKF.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property

    ''' <summary>
    ''' The base SetXml is not called; only the batch header is read here, and each Item node is
    ''' parsed by its own object.
    ''' </summary>
    Protected Overrides Sub SetXml(xmlDoc As System.Xml.XmlDocument)
        Me.ToUserName = xmlDoc.DocumentElement("ToUserName").InnerText
        Me.AgentType = xmlDoc.DocumentElement("AgentType").InnerText
        ' PackageId and ItemCount rely on implicit String conversion, which throws on non-numeric
        ' text.
        Me.PackageId = xmlDoc.DocumentElement("PackageId").InnerText
        ' ItemCount is taken from the header, not counted, so it can exceed Item.Count when items
        ' are left out.
        Me.ItemCount = xmlDoc.DocumentElement("ItemCount").InnerText

        '数据格式整理
        Dim nodes As Xml.XmlNodeList = xmlDoc.DocumentElement.SelectNodes("Item")

        ' With no Item nodes, Item stays Nothing and CreateTime and FromUserName are not set.
        If nodes.Count > 0 Then
            Me.Item = New List(Of KfRequestItemBase)
            For i = 0 To nodes.Count - 1
                Dim kfitem As KfRequestItemBase
                Dim eventNode As Xml.XmlNode = nodes(i).SelectSingleNode("Event")
                Dim ev As String = ""
                If eventNode IsNot Nothing Then
                    ev = eventNode.InnerText
                End If
                kfitem = KfRequestItemFactory.GetKfRequestItem(nodes(i).SelectSingleNode("MsgType").InnerText, ev)
                ' An item of a type the factory does not know is left out; the others are kept.
                If kfitem Is Nothing Then Continue For
                ' Each item parses a standalone copy of its own Item element, so its SetXml sees
                ' that element as DocumentElement.
                kfitem.FromXml(nodes(i).OuterXml)
                Me.Item.Add(kfitem)
            Next
            ' The batch takes its timestamp from the first item kept.
            If Me.Item.Count > 0 Then Me.CreateTime = Me.Item(0).CreateTime
            ' Set once any Item node exists, even if every one was left out.
            Me.FromUserName = "sys"
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("客服消息，类型【{0}】，消息个数【{1}】", Me.AgentType, Me.ItemCount)
    End Function

End Class

' Shared base for QY requests: SetXml reads the common fields, then the root's required AgentID,
' and Type reports ApiType.QY.
Imports System.Xml.Serialization

Public MustInherit Class QYRequestCommonBase
    Inherits RequestMessageCommonBase

    Protected Overrides Sub SetXml(xmlDoc As Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Me.AgentID = xmlDoc.DocumentElement("AgentID").InnerText
    End Sub

    Public Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property

End Class

Imports System.Xml

Partial Public MustInherit Class QYRequestEventBase
    Inherits RequestMessageEventBase

    ''' <summary>
    ''' Calls the base parser first, then sets AgentID only if the root has that child; non-numeric
    ''' text makes CInt throw.
    ''' </summary>
    Protected Overrides Sub SetXml(ByVal xmlDoc As System.Xml.XmlDocument)
        MyBase.SetXml(xmlDoc)
        Dim xmlnode_AgentID As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("AgentID")
        If xmlnode_AgentID Is Nothing = False Then
            Me.AgentID = CInt(xmlnode_AgentID.InnerText)
        End If
    End Sub

    ''' <summary>
    ''' Subclasses inherit ApiType.QY from here unless they override it.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property

End Class

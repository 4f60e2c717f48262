' Manages a QY application's custom menu through qyapi.weixin.qq.com. Create posts the menu JSON,
' while delete and get issue GET requests, all using the base class's Access_Token and an agentid
' in the query. The constructor requires a non-empty agentid, which GetMenus reads; CreateMenus
' and DeleteMenus take the id as an argument instead.
Imports Newtonsoft.Json
Imports System.Text

Friend Class QYWeChatMenuApi
    Inherits WeChatMenuApi

    Private _agentid As String
    Protected ReadOnly Property AgentId As String
        Get
            Return _agentid
        End Get
    End Property
    Public Sub New(ByVal s_id As String, ByVal s_secret As String, ByVal access_token As String, ByVal agentid As String)
        MyBase.New(access_token)
        Me.ID = s_id
        Me.Secrect = s_secret
        _agentid = agentid
        ' A null or empty agentid throws ArgumentException; the fields are already assigned by
        ' then, but the object never reaches the caller.
        If String.IsNullOrEmpty(_agentid) Then
            Throw New ArgumentException("企业号菜单接口必须传入有效的agentid（企业应用的id，整型。可在应用的设置页面查看）！")
        End If
    End Sub
    Public Overrides Function CreateMenus(ByVal menujsonstring As String, ByVal s_agentid As Integer) As MmsgResult
        Dim uri As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/menu/create?access_token={0}&agentid={1}", Access_Token, s_agentid)
        Using s As New IO.MemoryStream
            Dim bytes() = ConvertHelper.EncodingToBytes(menujsonstring, Encoding.UTF8)
            s.Write(bytes, 0, bytes.Length)
            ' Write leaves the position at the end of the stream, so it is rewound to let HttpPost
            ' read the whole UTF-8 body; the Using block disposes the stream after the reply is
            ' parsed.
            s.Seek(0, IO.SeekOrigin.Begin)
            Dim result = RequestUtility.HttpPost(uri, s)
            Return ConvertHelper.FromJson(Of MmsgResult)(result)
        End Using
    End Function

    Public Overrides Function DeleteMenus(ByVal s_agentid As Integer) As MmsgResult
        Dim uri As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/menu/delete?access_token={0}&agentid={1}", Access_Token, s_agentid)
        Dim result = RequestUtility.HttpGet(uri, Encoding.UTF8)
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function

    Public Overrides Function GetMenus() As String
        Dim uri As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/menu/get?access_token={0}&agentid={1}", Access_Token, AgentId)
        ' Returns the raw reply text without parsing it.
        Return RequestUtility.HttpGet(uri, Encoding.UTF8)
    End Function

    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property
End Class

''' <summary>
''' 企业号的应用（agent）接口
''' </summary>
Friend Class WeChatAgentApi

    Public Function GetAgentList(ByVal s_access_token As String) As WeChatQYAgentList
        ' Every call here uses the enterprise host qyapi.weixin.qq.com and passes the token in the
        ' query.
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/agent/list?access_token={0}", s_access_token)
        Return ConvertHelper.FromJson(Of WeChatQYAgentList)(RequestUtility.HttpGet(url))
    End Function

    Public Function GetAgentInfo(ByVal s_access_token As String, ByVal s_agentid As String) As WeChatQYAgent
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/agent/get?access_token={0}&agentid={1}", s_access_token, s_agentid)
        Return ConvertHelper.FromJson(Of WeChatQYAgent)(RequestUtility.HttpGet(url))
    End Function

    Public Function SetAgentInfo(ByVal s_access_token As String, ByVal s_agentinfojson As String) As MmsgResult
        Dim url As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/agent/set?access_token={0}", s_access_token)
        ' The caller supplies the JSON, which is posted unchanged as a UTF8 body; the reply is
        ' read as an MmsgResult.
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(url, s_agentinfojson))
    End Function
End Class

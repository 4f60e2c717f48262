''' <summary>
''' 公众号发送消息：客服消息、群发（按标签或全部、按OpenID列表、预览）、模板消息。
''' 群发视频（b_isvideo）先把视频素材上传为群发视频（mpvideo）再发送。
''' </summary>
Friend Class MPWeChatSendMessageApi
    Inherits WeChatSendMessageApi

    ''' <summary>
    ''' Marks this send-message API as the official-account (MP) variant.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

    ''' <summary>
    ''' Prefixes paths with "cgi-bin/" and posts s_json as given, then deserialises the reply into
    ''' T.
    ''' </summary>
    Private Shared Function Post(Of T)(ByVal s_path As String, ByVal s_access_token As String, ByVal s_json As String) As T
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/{0}?access_token={1}", s_path, s_access_token)
        Return ConvertHelper.FromJson(Of T)(RequestUtility.HttpPost(url, s_json))
    End Function

    Public Overrides Function SendMessage(s_access_token As String, s_message As String, Optional e_type As SendMode = SendMode.Normal, Optional b_isvideo As Boolean = False) As MmsgResult
        ' ByGroup and All share the sendall path, so the message JSON itself must say whether it
        ' goes to a tag or to everyone. Every other mode, Normal included, goes to custom/send.
        Select Case e_type
            Case SendMode.ByGroup, SendMode.All
                Return SendMessageToAllOrGroup(s_access_token, s_message, e_type, b_isvideo)
            Case SendMode.ByUserList
                Return SendMessageToIDList(s_access_token, s_message, b_isvideo)
            Case SendMode.Preview
                Return PreviewToAllMessage(s_access_token, s_message, b_isvideo)
            Case Else
                ' b_isvideo has no effect in this branch.
                Return Post(Of MmsgResult)("message/custom/send", s_access_token, s_message)
        End Select
    End Function

    ''' <summary>
    ''' 上传群发视频，得到mpvideo用的media_id
    ''' </summary>
    Private Shared Function UploadVideo(ByVal s_access_token As String, ByVal video As SendVideo) As String
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/media/uploadvideo?access_token={0}", s_access_token)
        ' Sends the media_id, title and description taken from the SendVideo.
        Dim s_param As String = ConvertHelper.ToJson(New With {.media_id = video.media_id, .title = video.title, .description = video.description})
        ' Returns only the media_id from the uploadvideo reply.
        Return ConvertHelper.FromJson(Of MPUploadToAllVideoResult)(RequestUtility.HttpPost(url, s_param)).media_id
    End Function

    ''' <summary>
    ''' 视频消息（MPSendVideo、MPSendVideoByTag、MPSendVideoByUserList）转为群发视频消息的JSON
    ''' </summary>
    Private Shared Function MpVideoJson(ByVal s_access_token As String, ByVal o_video As Object) As String
        ' o_video is typed Object, so ToMpVideo and .video are resolved by late binding at run
        ' time. Each of the three video types passed here must provide both.
        Dim mp = o_video.ToMpVideo()
        ' The order matters: convert first, then replace the media_id with the one from
        ' uploadvideo, then serialise.
        mp.mpvideo.media_id = UploadVideo(s_access_token, o_video.video)
        Return mp.ToJson()
    End Function

    Public Function SendMessageToAllOrGroup(s_access_token As String, s_messagejson As String, e_type As SendMode, b_isvideo As Boolean) As MPSendToAllResult
        ' Group and All video messages are both parsed as MPSendVideoByTag before conversion.
        If b_isvideo Then s_messagejson = MpVideoJson(s_access_token, ConvertHelper.FromJson(Of MPSendVideoByTag)(s_messagejson))
        Return Post(Of MPSendToAllResult)("message/mass/sendall", s_access_token, s_messagejson)
    End Function

    Public Function SendMessageToIDList(s_access_token As String, s_messagejson As String, b_isvideo As Boolean) As MPSendToAllResult
        ' OpenID-list video messages are parsed as MPSendVideoByUserList.
        If b_isvideo Then s_messagejson = MpVideoJson(s_access_token, ConvertHelper.FromJson(Of MPSendVideoByUserList)(s_messagejson))
        Return Post(Of MPSendToAllResult)("message/mass/send", s_access_token, s_messagejson)
    End Function

    Public Function PreviewToAllMessage(s_access_token As String, s_messagejson As String, b_isvideo As Boolean) As MPSendToAllResult
        ' Preview video messages are parsed as MPSendVideo.
        If b_isvideo Then s_messagejson = MpVideoJson(s_access_token, ConvertHelper.FromJson(Of MPSendVideo)(s_messagejson))
        Return Post(Of MPSendToAllResult)("message/mass/preview", s_access_token, s_messagejson)
    End Function

    Public Function DeleteToAllMessage(s_access_token As String, i_msg_id As Long) As MmsgResult
        ' msg_id is a Long and is sent as a JSON number.
        Return Post(Of MmsgResult)("message/mass/delete", s_access_token, ConvertHelper.ToJson(New With {.msg_id = i_msg_id}))
    End Function

    Public Function GetSendToAllMessageStatus(s_access_token As String, i_msg_id As Long) As MPSendToAllResult
        Return Post(Of MPSendToAllResult)("message/mass/get", s_access_token, ConvertHelper.ToJson(New With {.msg_id = i_msg_id}))
    End Function

    Public Function SetIndustry(s_access_token As String, s_industryid_1 As String, s_industryid_2 As String) As MmsgResult
        ' Both industry ids are sent as strings under industry_id1 and industry_id2.
        Return Post(Of MmsgResult)("template/api_set_industry", s_access_token, ConvertHelper.ToJson(New With {.industry_id1 = s_industryid_1, .industry_id2 = s_industryid_2}))
    End Function

    Public Function GetIndustry(s_access_token As String) As MPGetIndustryResult
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/template/get_industry?access_token={0}", s_access_token)
        ' A GET with only the token; there is no body.
        Return ConvertHelper.FromJson(Of MPGetIndustryResult)(RequestUtility.HttpGet(url))
    End Function

    Public Function GetTemplateID(s_access_token As String, s_template_id_short As String) As MPGetTemplateIDResult
        ' Posts the short template id; the reply is read as MPGetTemplateIDResult.
        Return Post(Of MPGetTemplateIDResult)("template/api_add_template", s_access_token, ConvertHelper.ToJson(New With {.template_id_short = s_template_id_short}))
    End Function

    Public Function GetTemplateList(s_access_token As String) As MPGetTemplateListResult
        Dim url As String = String.Format("https://api.weixin.qq.com/cgi-bin/template/get_all_private_template?access_token={0}", s_access_token)
        Return ConvertHelper.FromJson(Of MPGetTemplateListResult)(RequestUtility.HttpGet(url))
    End Function

    Public Function DeleteTemplateByID(s_access_token As String, s_template_id As String) As MmsgResult
        Return Post(Of MmsgResult)("template/del_private_template", s_access_token, ConvertHelper.ToJson(New With {.template_id = s_template_id}))
    End Function

    Public Function SendTemplateMessage(s_access_token As String, s_templatemsgjson As String) As MPSendTemplateResult
        ' The template message JSON is posted unchanged.
        Return Post(Of MPSendTemplateResult)("message/template/send", s_access_token, s_templatemsgjson)
    End Function
End Class

Imports System.Text

''' <summary>
''' 公众号的临时素材与永久素材接口
''' </summary>
Friend Class MPWeChatMediaApi
    Inherits WeChatMediaApi

    ''' <summary>
    ''' Marks this media API as the official-account (MP) variant.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

    ''' <summary>
    ''' Unlike the customer-service Url, this one already includes "cgi-bin/", so paths here are
    ''' relative to it, such as "media/upload".
    ''' </summary>
    Private Shared Function Url(ByVal s_path As String, ByVal s_access_token As String) As String
        Return String.Format("https://api.weixin.qq.com/cgi-bin/{0}?access_token={1}", s_path, s_access_token)
    End Function

    ''' <summary>
    ''' The "media" field holds the local file path to upload. "description" is added only when
    ''' s_description is not Nothing, so temporary uploads and image uploads send just the file. The
    ''' reply is deserialised into T.
    ''' </summary>
    Private Shared Function PostFile(Of T)(ByVal s_url As String, ByVal s_filepath As String, Optional ByVal s_description As String = Nothing) As T
        Dim formdata As New Dictionary(Of String, String)
        formdata.Add("media", s_filepath)
        If s_description IsNot Nothing Then formdata.Add("description", s_description)
        Return ConvertHelper.FromJson(Of T)(RequestUtility.HttpPostFile(s_url, formdata, Nothing, TimeOut))
    End Function

    ''' <summary>
    ''' 下载到MmsgDownMediaResult；回复为JSON错误时返回该错误
    ''' </summary>
    Private Shared Function DownloadTo(ByVal s_url As String, Optional ByVal s_data As String = Nothing) As MmsgDownMediaResult
        Dim result As New MmsgDownMediaResult
        ' Download is handed the result's Filename and FileBytes along with the TimeOut value.
        ' s_data is passed only by the non-video DownLoadMaterial path, where it is a JSON body
        ' with the media_id.
        Dim s = RequestUtility.Download(s_url, result.Filename, result.FileBytes, TimeOut, False, s_data)
        ' Any reply text containing "errcode" is treated as a JSON error and parsed into a fresh
        ' result, which replaces the one passed to Download.
        If s.Contains("errcode") Then Return ConvertHelper.FromJson(Of MmsgDownMediaResult)(s)
        Return result
    End Function

    Public Overrides Function UpLoadTemp(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String) As MmsgUpLoadMediaResult
        ' The type query comes from the enum member's name; for example, UploadMediaTypeEnum.image
        ' gives "&type=image".
        Return PostFile(Of MmsgUpLoadMediaResult)(Url("media/upload", s_access_token) & "&type=" & e_type.ToString, s_filepath)
    End Function

    ''' <summary>
    ''' 视频临时素材返回video_url，再从该地址下载
    ''' </summary>
    Public Overrides Function DownLoadTemp(ByVal s_access_token As String, ByVal s_media_id As String, Optional ByVal isvideo As Boolean = False) As MmsgDownMediaResult
        Dim s_url As String = Url("media/get", s_access_token) & "&media_id=" & s_media_id
        If isvideo Then
            ' For video, media/get answers with JSON instead of file bytes, so the reply is first
            ' read as UTF-8 text.
            Dim s = RequestUtility.HttpGet(s_url, Encoding.UTF8)
            If s.Contains("errcode") Then Return ConvertHelper.FromJson(Of MmsgDownMediaResult)(s)
            ' video_url is a complete address and is used as is, without Url and without the
            ' access token.
            Return DownloadTo(ConvertHelper.FromJson(Of MediaVideoUrl)(s).video_url)
        End If
        ' Other media download straight from media/get.
        Return DownloadTo(s_url)
    End Function

    Public Overrides Function UpLoadMaterialNews(ByVal s_access_token As String, ByVal s_news As String) As MmsgUpLoadMediaResult
        ' s_news is posted as raw JSON without re-serialising.
        Return ConvertHelper.FromJson(Of MmsgUpLoadMediaResult)(RequestUtility.HttpPost(Url("material/add_news", s_access_token), s_news))
    End Function

    Public Overrides Function UpLoadMaterialImg(ByVal s_access_token As String, ByVal s_filepath As String) As MmsgUpLoadMaterialResult
        ' Uses the media/uploadimg path, yet the reply is read as MmsgUpLoadMaterialResult.
        Return PostFile(Of MmsgUpLoadMaterialResult)(Url("media/uploadimg", s_access_token), s_filepath)
    End Function

    Public Overrides Function UpLoadMaterial(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String, Optional ByVal s_videodescJson As String = Nothing) As MmsgUpLoadMaterialResult
        ' s_videodescJson, when given, becomes the "description" form field sent with the file.
        Return PostFile(Of MmsgUpLoadMaterialResult)(Url("material/add_material", s_access_token) & "&type=" & e_type.ToString, s_filepath, s_videodescJson)
    End Function

    Public Overrides Function DownLoadMaterialNews(ByVal s_access_token As String, ByVal s_media_id As String) As MmsgResult
        ' Deserialised as MmsgDownMaterialNewsResult and returned through the MmsgResult type.
        Return ConvertHelper.FromJson(Of MmsgDownMaterialNewsResult)(RequestUtility.HttpPost(Url("material/get_material", s_access_token), ConvertHelper.ToJson(New With {.media_id = s_media_id})))
    End Function

    ''' <summary>
    ''' 视频素材先取得视频信息（down_url），再下载
    ''' </summary>
    Public Overrides Function DownLoadMaterial(ByVal s_access_token As String, ByVal b_isvideo As Boolean, ByVal s_media_id As String) As MmsgDownMediaResult
        If b_isvideo Then
            ' A video material must be resolved to its down_url before any bytes can be fetched.
            Dim info = GetMaterialVideoInfo(s_access_token, s_media_id)
            ' On failure, the returned result carries only errcode and errmsg; no download is
            ' attempted.
            If info.CheckError Then Return New MmsgDownMediaResult With {.errcode = info.errcode, .errmsg = info.errmsg}
            Dim result = DownloadTo(info.down_url)
            ' The video info is attached even when DownloadTo returned an error result.
            result.VideoInfo = info
            Return result
        End If
        ' Other materials are fetched by POSTing {"media_id":...} to get_material through
        ' DownloadTo's s_data argument.
        Return DownloadTo(Url("material/get_material", s_access_token), ConvertHelper.ToJson(New With {.media_id = s_media_id}))
    End Function

    Public Function GetMaterialVideoInfo(ByVal s_access_token As String, ByVal s_media_id As String) As MmsgDownMaterialVideoResult
        ' Uses the same endpoint and body as DownLoadMaterialNews, but deserialises into the
        ' video-info shape.
        Return ConvertHelper.FromJson(Of MmsgDownMaterialVideoResult)(RequestUtility.HttpPost(Url("material/get_material", s_access_token), ConvertHelper.ToJson(New With {.media_id = s_media_id})))
    End Function

    Public Overrides Function DeleteMaterial(ByVal s_access_token As String, ByVal s_media_id As String) As MmsgResult
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(Url("material/del_material", s_access_token), ConvertHelper.ToJson(New With {.media_id = s_media_id})))
    End Function

    Public Overrides Function UpdateMaterialNews(ByVal s_access_token As String, ByVal s_news As String) As MmsgResult
        Return ConvertHelper.FromJson(Of MmsgResult)(RequestUtility.HttpPost(Url("material/update_news", s_access_token), s_news))
    End Function

    Public Overrides Function GetMaterialCounts(ByVal s_access_token As String) As MmsgMediaCountResult
        ' The counts come from a GET whose reply is read as UTF-8.
        Return ConvertHelper.FromJson(Of MmsgMediaCountResult)(RequestUtility.HttpGet(Url("material/get_materialcount", s_access_token), Encoding.UTF8))
    End Function

    ''' <summary>
    ''' 图文（news）返回MPGetMaterialNewsListResult，其他类型返回MPGetMaterialListResult
    ''' </summary>
    Public Overrides Function BatchGetMaterials(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal i_offset As Integer, ByVal i_count As Integer) As MmsgResult
        ' The body carries the type name with offset and count; for example,
        ' {"type":"image","offset":0,"count":20}.
        Dim result = RequestUtility.HttpPost(Url("material/batchget_material", s_access_token), ConvertHelper.ToJson(New With {.type = e_type.ToString, .offset = i_offset, .count = i_count}))
        ' News lists have a different item shape, so the enum value decides which result type to
        ' deserialise into.
        If e_type = UploadMediaTypeEnum.news Then Return ConvertHelper.FromJson(Of MPGetMaterialNewsListResult)(result)
        Return ConvertHelper.FromJson(Of MPGetMaterialListResult)(result)
    End Function

    Public Overrides Function UpLoadMedia(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String) As MmsgUpLoadMediaResult
        ' Alias for UpLoadTemp.
        Return UpLoadTemp(s_access_token, e_type, s_filepath)
    End Function

    Public Overrides Function DownLoadMedia(ByVal s_access_token As String, ByVal s_media_id As String, Optional ByVal isvideo As Boolean = False) As MmsgDownMediaResult
        ' Alias for DownLoadTemp, which keeps the video two-step.
        Return DownLoadTemp(s_access_token, s_media_id, isvideo)
    End Function
End Class

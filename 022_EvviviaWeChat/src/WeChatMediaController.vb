''' <summary>
''' 微信素材控制器 提供下载、上传临时素材，资源素材
''' </summary>
''' <remarks></remarks>
Public MustInherit Class WeChatMediaController
    Inherits WeChatController
    ''' <summary>
    ''' 下载临时素材
    ''' </summary>
    ''' <param name="s_media_id">媒体文件ID</param>
    ''' <param name="isvideo">是否为视频素材（仅对微信客户端录制视频有效，其他格式无需制定，缺省为false</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function DownLoadTemp(ByVal s_media_id As String, Optional ByVal isvideo As Boolean = False) As MmsgDownMediaResult
        ' Each overridable method in this class resolves the API object from the subclass's Type
        ' at call time and passes the inherited AccessToken first. isvideo defaults to False and
        ' is forwarded unchanged.
        Return WeChatMediaApi.GetMediaApi(Type).DownLoadTemp(AccessToken, s_media_id, isvideo)
    End Function
    ''' <summary>
    ''' 上传临时素材
    ''' </summary>
    ''' <param name="e_type">文件类型</param>
    ''' <param name="s_filepath">文件路径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function UpLoadTemp(ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String) As MmsgUpLoadMediaResult
        ' e_type and s_filepath are handed to the API object without any validation here.
        Return WeChatMediaApi.GetMediaApi(Type).UpLoadTemp(AccessToken, e_type, s_filepath)
    End Function
    ''' <summary>
    ''' 上传永久图片素材
    ''' </summary>
    ''' <param name="s_filepath">图片文件路径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function UpLoadMaterialImg(ByVal s_filepath As String) As MmsgUpLoadMaterialResult
        ' Neither subclass overrides this method, so QY controllers also reach the QY media API
        ' through it.
        Return WeChatMediaApi.GetMediaApi(Type).UpLoadMaterialImg(AccessToken, s_filepath)
    End Function

    ''' <summary>
    ''' 上传永久图文报文
    ''' </summary>
    ''' <param name="s_news"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function UpLoadMaterialNews(ByVal s_news As String) As MmsgUpLoadMediaResult
    ''' <summary>
    ''' 上传永久视频素材前，先上传永久的视频文件，获取视频文件的media_id，再用顶层方法上传素材。
    ''' </summary>
    ''' <param name="s_filepath">本地文件路径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function UpLoadMaterial(ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String, Optional ByVal s_videodescJson As String = Nothing) As MmsgUpLoadMaterialResult
    ''' <summary>
    ''' 获取下载永久图文报文的url
    ''' </summary>
    ''' <param name="s_media_id">永久素材id</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function DownLoadMaterialNews(ByVal s_media_id As String) As MmsgResult
    ''' <summary>
    ''' 下载永久素材
    ''' </summary>
    ''' <param name="b_isvideo">视频素材必须置为true</param>
    Public Overridable Function DownLoadMaterial(ByVal s_media_id As String, Optional ByVal b_isvideo As Boolean = False) As MmsgDownMediaResult
        ' The API call takes the video flag before the media id, which is the reverse of this
        ' method's parameter order. Keep the arguments in that order if either signature changes.
        Return WeChatMediaApi.GetMediaApi(Type).DownLoadMaterial(AccessToken, b_isvideo, s_media_id)
    End Function
    ''' <summary>
    ''' 上传多媒体文件
    ''' </summary>
    ''' <param name="e_type">文件类型</param>
    ''' <param name="s_filepath">文件路径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function UpLoadMedia(ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String) As MmsgUpLoadMediaResult
        Return WeChatMediaApi.GetMediaApi(Type).UpLoadMedia(AccessToken, e_type, s_filepath)
    End Function
    ''' <summary>
    ''' 下载多媒体文件
    ''' </summary>
    ''' <param name="s_media_id">媒体文件ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function DownLoadMedia(ByVal s_media_id As String) As MmsgDownMediaResult
        ' The third argument is always False, so unlike DownLoadTemp a caller has no way to
        ' request video handling through this method.
        Return WeChatMediaApi.GetMediaApi(Type).DownLoadMedia(AccessToken, s_media_id, False)
    End Function
    ''' <summary>
    ''' 下载文件
    ''' </summary>
    ''' <param name="s_fileurl">文件地址</param>
    ''' <param name="s_filesavepath">文件保存路径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DownLoadFile(ByVal s_fileurl As String, ByVal s_filesavepath As String) As Boolean
        ' This method needs no AccessToken or Type. The URL is fetched with
        ' RequestUtility.DownloadFile, the result goes to FileHelper.SaveFile, and SaveFile's
        ' Boolean becomes the return value.
        Return FileHelper.SaveFile(s_filesavepath, RequestUtility.DownloadFile(s_fileurl))
    End Function
    ''' <summary>
    ''' 删除永久素材
    ''' </summary>
    ''' <param name="s_media_id">素材ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function DeleteMaterial(ByVal s_media_id As String) As MmsgResult
    ''' <summary>
    ''' 获取素材数量
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetMaterialCounts() As MmsgMediaCountResult
    ''' <summary>
    ''' 批量获取素材列表
    ''' </summary>
    ''' <param name="e_type"></param>
    ''' <param name="i_offset">从全部素材的该偏移位置开始返回，0表示从第一个素材 返回</param>
    ''' <param name="i_count">返回素材的数量，取值在1到20之间</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function BatchGetMaterials(ByVal e_type As UploadMediaTypeEnum, ByVal i_offset As Integer, ByVal i_count As Integer, Optional ByVal b_isall As Boolean = False) As MmsgResult
    ''' <summary>
    ''' 更新图文素材
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function UpdateMaterialNews(ByVal s_media_id As String, ByVal s_news As String) As MmsgResult

    ''' <summary>
    ''' The account info is only passed up to WeChatController; the Type that each subclass supplies
    ''' is what later routes every call.
    ''' </summary>
    Public Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    ''' <summary>
    ''' This is the factory for media controllers. ApiType.QY yields a QYWeChatMediaController that
    ''' carries i_agentid; every other value, MP included, yields an MPWeChatMediaController and
    ''' drops i_agentid. For example, GetMediaController(ApiType.MP, info, 5) ignores the 5.
    ''' </summary>
    Public Shared Function GetMediaController(ByVal e_type As ApiType, ByVal o_publicnoinfo As WeChatPublicNoInfo, Optional ByVal i_agentid As Integer = 0) As WeChatMediaController
        Select Case e_type
            Case ApiType.QY
                Return New QYWeChatMediaController(o_publicnoinfo, i_agentid)
            Case Else
                Return New MPWeChatMediaController(o_publicnoinfo)
        End Select
    End Function
End Class



''' <summary>
''' This class implements the permanent-material operations left abstract in the base by forwarding
''' them to the MP media API, and it adds page merging in BatchGetMaterials.
''' </summary>
Public Class MPWeChatMediaController
    Inherits WeChatMediaController
    Sub New(o_publicnoinfo As WeChatPublicNoInfo)
        MyBase.New(o_publicnoinfo)
    End Sub
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

    ''' <summary>
    ''' 上传永久素材前，先上传永久的视频文件，获取视频文件的media_id，再用顶层方法上传素材。
    ''' </summary>
    ''' <param name="s_filepath">本地文件路径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function UpLoadMaterial(ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String, Optional ByVal s_videodescJson As String = Nothing) As MmsgUpLoadMaterialResult
        ' s_videodescJson defaults to Nothing and is forwarded as is for every e_type.
        Return WeChatMediaApi.GetMediaApi(Type).UpLoadMaterial(AccessToken, e_type, s_filepath, s_videodescJson)
    End Function

    Public Overrides Function UpLoadMaterialNews(ByVal s_news As String) As MmsgUpLoadMediaResult
        Return WeChatMediaApi.GetMediaApi(Type).UpLoadMaterialNews(AccessToken, s_news)
    End Function

    Public Overrides Function DownLoadMaterialNews(ByVal s_media_id As String) As MmsgResult
        Return WeChatMediaApi.GetMediaApi(Type).DownLoadMaterialNews(AccessToken, s_media_id)
    End Function

    Public Overrides Function DeleteMaterial(ByVal s_media_id As String) As MmsgResult
        Return WeChatMediaApi.GetMediaApi(Type).DeleteMaterial(AccessToken, s_media_id)
    End Function

    Public Overrides Function GetMaterialCounts() As MmsgMediaCountResult
        Return WeChatMediaApi.GetMediaApi(Type).GetMaterialCounts(AccessToken)
    End Function

    ''' <summary>
    ''' The page size is capped at 20. When b_isall is True, the method walks forward page by page
    ''' until a page fails or comes back empty, and merges every page into the first result.
    ''' </summary>
    Public Overrides Function BatchGetMaterials(e_type As UploadMediaTypeEnum, i_offset As Integer, i_count As Integer, Optional ByVal b_isall As Boolean = False) As MmsgResult
        Dim s_accessToken = AccessToken
        Dim mediaApi = WeChatMediaApi.GetMediaApi(Type)
        Dim permitsize = 20
        Dim count = i_count

        ' Any request above 20 is cut to 20, and b_isall forces 20 even for a smaller i_count, so
        ' the first page matches the stride the loop below advances by. For example, i_count = 35
        ' becomes 20, and i_count = 5 with b_isall also becomes 20.
        If count > permitsize OrElse b_isall = True Then
            count = permitsize
        End If
        Dim offset = i_offset

        ' result is typed Object, so Success, item, errcode, errmsg and item_count below are
        ' resolved by late binding at run time.
        Dim result As Object = mediaApi.BatchGetMaterials(AccessToken, e_type, offset, count)
        If b_isall AndAlso result.Success Then
            Dim pageResult As Object
            ' Trace with i_offset = 0 and 45 items: the first call returns items 0–19. The loop
            ' then fetches offset 20 (20 items), offset 40 (5 items) and offset 60 (0 items, which
            ' stops it), leaving 45 items in result.
            Do
                offset += permitsize
                pageResult = mediaApi.BatchGetMaterials(AccessToken, e_type, offset, permitsize)
                ' A failed page also ends the loop; the items gathered before it are kept.
                If Not pageResult.Success = True OrElse pageResult.item_count <= 0 Then
                    Exit Do
                End If
                result.item.AddRange(pageResult.item)
            Loop
            ' errcode and errmsg are taken from the page that ended the loop. item_count is
            ' recomputed from the merged list, so it reports the total rather than the first
            ' page's size.
            result.errcode = pageResult.errcode
            result.errmsg = pageResult.errmsg
            result.item_count = result.item.Count
        End If

        Return result
    End Function

    Public Function GetMaterialVideoInfo(ByVal s_media_id As String) As MmsgDownMaterialVideoResult
        ' This builds an MPWeChatMediaApi directly instead of going through GetMediaApi, so it
        ' exists only on the MP controller and is not part of the base contract.
        Return New MPWeChatMediaApi().GetMaterialVideoInfo(AccessToken, s_media_id)
    End Function

    ''' <summary>
    ''' 更新图文素材
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function UpdateMaterialNews(s_media_id As String, ByVal s_news As String) As MmsgResult
        Dim result As MmsgResult
        ' s_news is parsed into NewsArticles, and then each article is sent in its own update
        ' request.
        Dim news = ConvertHelper.FromJson(Of NewsArticles)(s_news)
        Dim mediaApi = WeChatMediaApi.GetMediaApi(Type)

        For i = 0 To news.articles.Count - 1
            ' Each request carries the same media_id, the article's zero-based position as index,
            ' and that single article under articles. For example, three articles produce three
            ' calls with index 0, 1 and 2.
            Dim articleUpdate = New With {
                                .media_id = s_media_id,
                                .index = i,
                                .articles = news.articles(i)
                                }

            result = mediaApi.UpdateMaterialNews(AccessToken, ConvertHelper.ToJson(articleUpdate, False))
            ' The loop stops at the first result whose CheckError is true and returns it; earlier
            ' articles stay updated and later ones are never sent. If no call fails, the result
            ' for the last article is returned.
            If result.CheckError Then
                Return result
            End If
        Next

        Return result

    End Function

End Class


Public Class QYWeChatMediaController
    Inherits WeChatMediaController
    ''' <summary>
    ''' This field holds the agent id that GetMediaController hands to the constructor.
    ''' </summary>
    Private _agentid As Integer
    Sub New(o_publicnoinfo As WeChatPublicNoInfo, ByVal i_agentid As Integer)
        MyBase.New(o_publicnoinfo)
        _agentid = i_agentid
    End Sub
    ''' <summary>
    ''' ApiType.QY routes the inherited DownLoadTemp, UpLoadTemp, UpLoadMaterialImg,
    ''' DownLoadMaterial, UpLoadMedia and DownLoadMedia calls to the QY media API.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property

    ''' <summary>
    ''' 上传永久素材前，先上传永久的视频文件，获取视频文件的media_id，再用顶层方法上传素材。
    ''' </summary>
    ''' <param name="s_filepath">本地文件路径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function UpLoadMaterial(ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String, Optional ByVal s_videodescJson As String = Nothing) As MmsgUpLoadMaterialResult
        ' This override and every remaining override in the class throw NotImplementedException
        ' instead of calling the API; for QY, only the inherited base-class methods do real work.
        Throw New NotImplementedException("企业微信已取消永久素材接口！")
    End Function

    Public Overrides Function DownLoadMaterialNews(ByVal s_media_id As String) As MmsgResult
        Throw New NotImplementedException("企业微信已取消永久素材接口！")
    End Function

    Public Overrides Function DeleteMaterial(ByVal s_media_id As String) As MmsgResult
        Throw New NotImplementedException("企业微信已取消永久素材接口！")
    End Function

    Public Overrides Function GetMaterialCounts() As MmsgMediaCountResult
        Throw New NotImplementedException("企业微信已取消获取素材列表接口！")
    End Function

    Public Overrides Function BatchGetMaterials(e_type As UploadMediaTypeEnum, i_offset As Integer, i_count As Integer, Optional ByVal b_isall As Boolean = False) As MmsgResult
        Throw New NotImplementedException("企业微信已取消永久素材接口！")
    End Function
    ''' <summary>
    ''' 更新图文素材
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function UpdateMaterialNews(s_media_id As String, ByVal s_news As String) As MmsgResult
        Throw New NotImplementedException("企业微信已取消永久素材接口！")
    End Function

    Public Overrides Function UpLoadMaterialNews(ByVal s_news As String) As MmsgUpLoadMediaResult
        Throw New NotImplementedException("企业微信已取消永久素材接口！")
    End Function
End Class

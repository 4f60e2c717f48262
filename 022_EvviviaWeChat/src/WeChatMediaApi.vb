' Declares the media and material operations every platform variant must provide, plus a factory
' that picks the variant. Every operation takes the access token as a parameter instead of reading
' it from the instance. The shared TimeOut works out to 20 × 60 × 1000 = 1,200,000 ms, and
' QYWeChatMediaApi passes it to its downloads and file uploads.
Imports Newtonsoft.Json

Friend MustInherit Class WeChatMediaApi
    Inherits WeChatApi
    '默认给大文件下载（同步）给20分钟时间
    Public Const TimeOut As Integer = 20 * 60 * 1000

    Public MustOverride Function UpLoadTemp(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String) As MmsgUpLoadMediaResult
    Public MustOverride Function DownLoadTemp(ByVal s_access_token As String, ByVal s_media_id As String, Optional ByVal isvideo As Boolean = False) As MmsgDownMediaResult
    Public MustOverride Function UpLoadMaterialNews(ByVal s_access_token As String, ByVal s_news As String) As MmsgUpLoadMediaResult
    Public MustOverride Function UpLoadMaterialImg(ByVal s_access_token As String, ByVal s_filepath As String) As MmsgUpLoadMaterialResult
    Public MustOverride Function UpLoadMaterial(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String, Optional ByVal s_videodescJson As String = Nothing) As MmsgUpLoadMaterialResult
    Public MustOverride Function DownLoadMaterialNews(ByVal s_access_token As String, ByVal s_media_id As String) As MmsgResult
    Public MustOverride Function DownLoadMaterial(ByVal s_access_token As String, ByVal b_isvideo As Boolean, ByVal s_media_id As String) As MmsgDownMediaResult
    Public MustOverride Function DeleteMaterial(ByVal s_access_token As String, ByVal s_media_id As String) As MmsgResult
    Public MustOverride Function UpdateMaterialNews(ByVal s_access_token As String, ByVal s_news As String) As MmsgResult
    Public MustOverride Function GetMaterialCounts(ByVal s_access_token As String) As MmsgMediaCountResult
    Public MustOverride Function BatchGetMaterials(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal i_offset As Integer, ByVal i_count As Integer) As MmsgResult
    Public MustOverride Function UpLoadMedia(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String) As MmsgUpLoadMediaResult
    Public MustOverride Function DownLoadMedia(ByVal s_access_token As String, ByVal s_media_id As String, Optional ByVal isvideo As Boolean = False) As MmsgDownMediaResult
    ''' <summary>
    ''' Because the constructor is protected, instances can only be made through subclasses such as
    ''' the ones GetMediaApi returns.
    ''' </summary>
    Protected Sub New()

    End Sub
    Public Shared Function GetMediaApi(ByVal e_type As ApiType) As WeChatMediaApi
        ' Only ApiType.QY yields QYWeChatMediaApi; any other value, including one outside the
        ' defined enum members, falls through to MPWeChatMediaApi.
        Select Case e_type
            Case ApiType.QY
                Return New QYWeChatMediaApi
            Case Else
                Return New MPWeChatMediaApi
        End Select
    End Function
End Class

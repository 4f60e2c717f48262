Imports System.Text

Friend Class QYWeChatMediaApi
    Inherits WeChatMediaApi

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Reports the QY variant, which matches the ApiType.QY branch that WeChatMediaApi.GetMediaApi
    ''' uses to create this class.
    ''' </summary>
    Protected Overrides ReadOnly Property Type As ApiType
        Get
            Return ApiType.QY
        End Get
    End Property
    Public Overrides Function DownLoadTemp(ByVal s_access_token As String, ByVal s_media_id As String, Optional ByVal isvideo As Boolean = False) As MmsgDownMediaResult
        Dim uri = String.Format("https://qyapi.weixin.qq.com/cgi-bin/media/get?access_token={0}&media_id={1}", s_access_token, s_media_id)
        Dim result = New MmsgDownMediaResult
        ' Download is handed the new result's Filename and FileBytes, along with the shared
        ' TimeOut and the isvideo flag; only the text it returns decides what this method gives
        ' back.
        Dim s = RequestUtility.Download(uri, result.Filename, result.FileBytes, TimeOut, isvideo)
        ' A reply containing "errcode" is taken as a JSON error and parsed into a fresh
        ' MmsgDownMediaResult, which drops the object handed to Download; any other text leaves
        ' that object as the result.
        If s.Contains("errcode") Then
            Return ConvertHelper.FromJson(Of MmsgDownMediaResult)(s)
        End If
        Return result
    End Function

    Public Overrides Function UpLoadTemp(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String) As MmsgUpLoadMediaResult
        ' String.Format writes the enum member's name into the type query parameter, so
        ' UploadMediaTypeEnum.mpnews becomes type=mpnews.
        Dim uri As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/media/upload?access_token={0}&type={1}", s_access_token, e_type)
        Dim formdata As New Generic.Dictionary(Of String, String)
        ' The path goes in under the form key "media" for HttpPostFile, which also gets Nothing as
        ' its third argument and the shared TimeOut.
        formdata.Add("media", s_filepath)
        Dim s = RequestUtility.HttpPostFile(uri, formdata, Nothing, TimeOut)
        Return ConvertHelper.FromJson(Of MmsgUpLoadMediaResult)(s)
    End Function

    Public Overrides Function UpLoadMaterialNews(ByVal s_access_token As String, ByVal s_news As String) As MmsgUpLoadMediaResult
        Dim uri = String.Format("https://qyapi.weixin.qq.com/cgi-bin/material/add_mpnews?access_token={0}", s_access_token)
        ' s_news is posted unchanged as the request body, and no timeout argument is given here,
        ' unlike the file uploads.
        Dim result = RequestUtility.HttpPost(uri, s_news)
        Return ConvertHelper.FromJson(Of MmsgUpLoadMediaResult)(result)
    End Function

    Public Overrides Function UpLoadMaterialImg(ByVal s_access_token As String, ByVal s_filepath As String) As MmsgUpLoadMaterialResult
        Dim uri = String.Format("https://qyapi.weixin.qq.com/cgi-bin/media/uploadimg?access_token={0}", s_access_token)
        Dim formdata As New Generic.Dictionary(Of String, String)
        formdata.Add("media", s_filepath)
        Dim s = RequestUtility.HttpPostFile(uri, formdata, Nothing, TimeOut)
        Return ConvertHelper.FromJson(Of MmsgUpLoadMaterialResult)(s)
    End Function

    Public Overrides Function UpLoadMaterial(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String, Optional ByVal s_videodescJson As String = Nothing) As MmsgUpLoadMaterialResult
        Dim uri = String.Format("https://qyapi.weixin.qq.com/cgi-bin/material/add_material?type={0}&access_token={1}", e_type.ToString, s_access_token)
        Dim formdata As New Generic.Dictionary(Of String, String)
        formdata.Add("media", s_filepath)
        Dim s = RequestUtility.HttpPostFile(uri, formdata, Nothing, TimeOut)
        Return ConvertHelper.FromJson(Of MmsgUpLoadMaterialResult)(s)
    End Function

    Public Overrides Function DownLoadMaterialNews(ByVal s_access_token As String, ByVal s_media_id As String) As MmsgResult
        Dim strUrl As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/material/get?access_token={0}&media_id={1}", s_access_token, s_media_id)
        Dim result = RequestUtility.HttpGet(strUrl)
        ' The reply is parsed into the QY-specific MmsgDownQYMaterialNewsResult and handed back
        ' through the MmsgResult return type.
        Return ConvertHelper.FromJson(Of MmsgDownQYMaterialNewsResult)(result)
    End Function

    Public Overrides Function DownLoadMaterial(ByVal s_access_token As String, ByVal b_isvideo As Boolean, ByVal s_media_id As String) As MmsgDownMediaResult
        ' Uses the same material/get endpoint as DownLoadMaterialNews but treats the reply as a
        ' file, with the same errcode check as DownLoadTemp.
        Dim uri = String.Format("https://qyapi.weixin.qq.com/cgi-bin/material/get?access_token={0}&media_id={1}", s_access_token, s_media_id)
        Dim result = New MmsgDownMediaResult
        Dim s = RequestUtility.Download(uri, result.Filename, result.FileBytes, TimeOut)
        If s.Contains("errcode") Then
            Return ConvertHelper.FromJson(Of MmsgDownMediaResult)(s)
        End If
        Return result
    End Function

    Public Overrides Function DeleteMaterial(ByVal s_access_token As String, ByVal s_media_id As String) As MmsgResult
        Dim strUrl As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/material/del?access_token={0}&media_id={1}", s_access_token, s_media_id)
        Dim result = RequestUtility.HttpGet(strUrl)
        Return ConvertHelper.FromJson(Of MmsgResult)(result)
    End Function

    Public Overrides Function UpdateMaterialNews(ByVal s_access_token As String, ByVal s_news As String) As MmsgResult
        Dim uri = String.Format("https://qyapi.weixin.qq.com/cgi-bin/material/update_mpnews?access_token={0}", s_access_token)
        Dim result = RequestUtility.HttpPost(uri, s_news)
        ' The reply is read into MmsgUpLoadMediaResult and returned as MmsgResult.
        Return ConvertHelper.FromJson(Of MmsgUpLoadMediaResult)(result)
    End Function

    Public Overrides Function GetMaterialCounts(ByVal s_access_token As String) As MmsgMediaCountResult
        Dim uri = String.Format("https://qyapi.weixin.qq.com/cgi-bin/material/get_count?access_token={0}", s_access_token)
        ' The reply is decoded as UTF-8 before it is parsed into MmsgMediaCountResult.
        Dim result = RequestUtility.HttpGet(uri, Encoding.UTF8)
        Return ConvertHelper.FromJson(Of MmsgMediaCountResult)(result)
    End Function

    Public Overrides Function UpLoadMedia(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal s_filepath As String) As MmsgUpLoadMediaResult
        ' Delegates to UpLoadTemp, so any change there also changes this method.
        Return UpLoadTemp(s_access_token, e_type, s_filepath)
    End Function

    Public Overrides Function DownLoadMedia(ByVal s_access_token As String, ByVal s_media_id As String, Optional ByVal isvideo As Boolean = False) As MmsgDownMediaResult
        Return DownLoadTemp(s_access_token, s_media_id, isvideo)
    End Function

    Public Overrides Function BatchGetMaterials(ByVal s_access_token As String, ByVal e_type As UploadMediaTypeEnum, ByVal i_offset As Integer, ByVal i_count As Integer) As MmsgResult
        Dim uri As String = String.Format("https://qyapi.weixin.qq.com/cgi-bin/material/batchget?access_token={0}", s_access_token)
        ' The body is a JSON object with type (the enum name), offset and count; for example, type
        ' image, offset 0 and count 20 asks for up to 20 image items starting at position 0.
        Dim jsonstring = ConvertHelper.ToJson(New With {.type = e_type.ToString, .offset = i_offset, .count = i_count})
        Dim result = RequestUtility.HttpPost(uri, jsonstring)
        ' The reply shape depends on the type: mpnews lists are parsed as
        ' QYGetMaterialNewsListResult, and every other type as GetMaterialListResult.
        If e_type = UploadMediaTypeEnum.mpnews Then
            Return ConvertHelper.FromJson(Of QYGetMaterialNewsListResult)(result)
        Else
            Return ConvertHelper.FromJson(Of GetMaterialListResult)(result)
        End If

    End Function
End Class

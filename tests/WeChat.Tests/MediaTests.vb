' Job 6, media and material: temporary media up and down, the public account's permanent
' material (video with its description, news, counts, paged lists), a file download.
Imports System.IO
Imports Evvivia.WeChat
Imports Xunit

''' <summary>
''' Uploads temporary media and permanent material through the media controllers and downloads them
''' again, comparing names and bytes. Files are written to fresh temporary folders, so uploads carry
''' the exact names expected back. The material steps build on one another: a video and a news item
''' are added first, then 24 images, and the counts checked after one deletion depend on that whole
''' sequence.
''' </summary>
Public Class MediaTests
    Inherits WeChatTest

    Private Shared Function NewFile(name As String, content As String) As String
        ' A new folder per file keeps the file's own name, such as photo.jpg, which the download
        ' must return.
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, name), content)
        Return Path.Combine(dir, name)
    End Function

    <Fact>
    Public Sub MediaAndMaterialGoUpAndComeDown()
        Dim media = Controller(Of MPWeChatMediaController)(ApiType.MP, ControllerTypeEnum.Media)
        Dim photo = NewFile("photo.jpg", "JPEG-1")
        Dim temp = media.UpLoadTemp(UploadMediaTypeEnum.image, photo)
        Dim down = media.DownLoadTemp(temp.media_id)
        Assert.Equal(("photo.jpg", "JPEG-1"), (down.Filename, Text.Encoding.UTF8.GetString(down.FileBytes)))
        Dim clip = media.UpLoadTemp(UploadMediaTypeEnum.video, NewFile("clip.mp4", "MP4"))
        ' The True argument is the video case of the download, which still returns the clip's
        ' bytes.
        Assert.Equal("MP4", Text.Encoding.UTF8.GetString(media.DownLoadTemp(clip.media_id, True).FileBytes))
        ' An unknown media id comes back with errcode 40007 rather than a file.
        Assert.Equal(40007, CInt(media.DownLoadTemp("nothing").errcode))

        ' A permanent video keeps its title; news articles are updated one by one.
        Dim video = media.UpLoadMaterial(UploadMediaTypeEnum.video, NewFile("film.mp4", "FILM"), New MaterialVideoDescription With {.title = "Launch", .introduction = "2024"}.ToJson())
        Dim film = media.DownLoadMaterial(video.media_id, True)
        Assert.Equal(("Launch", "FILM"), (film.VideoInfo.title, Text.Encoding.UTF8.GetString(film.FileBytes)))
        Dim news As New NewsArticles
        news.articles.Add(New MaterialNews With {.title = "One"})
        news.articles.Add(New MaterialNews With {.title = "Two"})
        Dim newsId = media.UpLoadMaterialNews(news.ToJson()).media_id
        news.articles(1).title = "Second"
        Assert.True(media.UpdateMaterialNews(newsId, news.ToJson()).Success)
        ' The update replaced the second article's title and kept the first.
        Assert.Equal({"One", "Second"}, CType(media.DownLoadMaterialNews(newsId), MmsgDownMaterialNewsResult).news_item.Select(Function(n) n.title))

        ' A whole list comes 20 at a time.
        For i As Integer = 1 To 24
            media.UpLoadMaterial(UploadMediaTypeEnum.image, photo)
        Next
        ' Five items from offset 0 are asked for, but True fetches the whole list, 24 images
        ' spread over pages of 20.
        Dim images = CType(media.BatchGetMaterials(UploadMediaTypeEnum.image, 0, 5, True), MPGetMaterialListResult)
        Assert.Equal(24, images.item.Select(Function(m) m.media_id).Distinct().Count())
        Assert.True(media.DeleteMaterial(images.item(0).media_id).Success)
        Dim counts = media.GetMaterialCounts()
        ' 24 images less the one deleted leave 23; the video and the news item count once each,
        ' and the temporary uploads not at all.
        Assert.Equal((23, 1, 1), (counts.image_count, counts.video_count, counts.news_count))

        Dim saved = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".jpg")
        ' The second image's url is downloaded to a fresh .jpg path and must hold the uploaded
        ' bytes.
        Assert.True(media.DownLoadFile(images.item(1).url, saved))
        Assert.Equal("JPEG-1", File.ReadAllText(saved))

        Dim qy = Controller(Of QYWeChatMediaController)(ApiType.QY, ControllerTypeEnum.Media)
        ' The QY media controller returns a temporary image with the same bytes.
        Assert.Equal("JPEG-1", Text.Encoding.UTF8.GetString(qy.DownLoadTemp(qy.UpLoadTemp(UploadMediaTypeEnum.image, photo).media_id).FileBytes))
    End Sub
End Class

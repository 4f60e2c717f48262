''' <summary>
''' Holds the result shapes for material count, upload and download replies, each extending
''' MmsgResult. Two add derived read-only members: a fallback total count, and a conversion of
''' downloaded news items into NewsArticles.
''' </summary>
Public Class MmsgMediaCountResult
    Inherits MmsgResult

    Public Property total_count As Integer
    Public Property video_count As Integer
    Public Property image_count As Integer
    Public Property news_count As Integer
    Public Property voice_count As Integer
    Public Property file_count As Integer
    Public Property mpnews_count As Integer

    ''' <summary>
    ''' 所有视频+所有图片+声音+文件总数
    ''' </summary>
    Public ReadOnly Property TotalCount As Integer
        Get
            ' When total_count is 0 or less, the total is summed from the video, image, voice and
            ' file counts; news_count and mpnews_count are left out. For example, total_count 0
            ' with 2 videos, 3 images, 1 voice and 4 files gives 10.
            Return IIf(total_count > 0, total_count, video_count + image_count + voice_count + file_count)
        End Get
    End Property
End Class

Public Class MmsgUpLoadMaterialResult
    Inherits MmsgResult

    Public Property media_id As String
    Public Property url As String

End Class

Public Class MmsgDownMaterialNewsResult
    Inherits MmsgResult
    Public Property news_item As List(Of MaterialNewsResult)
    Public ReadOnly Property mpnews As NewsArticles
        Get
            Dim news As New NewsArticles
            ' Builds a fresh NewsArticles on each read, adding GetBase() of each news_item in
            ' order. The news_item list must be set first, because its Count is read.
            For i As Integer = 0 To news_item.Count - 1
                news.articles.Add(news_item(i).GetBase())
            Next
            Return news
        End Get
    End Property
End Class
Public Class MmsgDownQYMaterialNewsResult
    Inherits MmsgResult
    Public Property type As String
    Public Property mpnews As NewsArticles
End Class
Public Class MmsgDownMaterialVideoResult
    Inherits MmsgResult
    Public Property title As String
    Public Property description As String
    Public Property down_url As String
End Class

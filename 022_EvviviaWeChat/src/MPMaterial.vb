''' <summary>
''' Holds the data shapes for material lists, news and video replies. List results carry
''' MaterialValue, MPMaterial or MPGetMaterialNews entries. News is modelled as NewsArticles holding
''' MaterialNews items, which MaterialNewsResult and MPUpdateMaterialNews extend with more fields.
''' The few methods choose between alternative fields or build a sample.
''' </summary>
Public Class GetMaterialListResult
    Inherits MmsgResult

    Public Property total_count As String
    Public Property item_count As String
    Public Property item As New List(Of MaterialValue)
    Public Property type As String
    Public Property itemlist As New List(Of MaterialValue)

    Public Function GetItem() As List(Of MaterialValue)
        ' Returns item when it has at least one entry, otherwise itemlist. With item empty and
        ' three entries in itemlist, the caller gets those three. IIf evaluates both arguments and
        ' returns Object, which is converted back to the list type.
        Return IIf(item.Count > 0, item, itemlist)
    End Function
End Class

Public Class MaterialValue
    Inherits EntityBase
    Public Property media_id As String
    Public Property name As String
    Public Property filename As String
    Public Property update_time As Long
    Public Property url As String

    Public Function GetFileName() As String
        ' Falls back to filename only when name is Nothing or empty, so name "" with filename
        ' "a.jpg" gives "a.jpg".
        Return IIf(String.IsNullOrEmpty(name), filename, name)
    End Function
    Public Function GetUpdateTime() As DateTime
        Return ConvertHelper.MsgCtToDatetime(update_time)
    End Function
End Class

Public Class MediaVideoUrl
    Public video_url As String
End Class
Public Class NewsArticles

    Inherits EntityBase

    Public Property articles As New List(Of MaterialNews)

    ''' <summary>
    ''' Builds a template holding one article with a fixed placeholder title and empty text fields,
    ''' then serializes it through ToJson. The show_cover_pic field keeps its default "0".
    ''' </summary>
    Public Shared Function GetArticlesJson() As String
        Dim one As New MaterialNews With {.title = "标题", .author = "", .content = "", .content_source_url = "", .digest = "", .thumb_media_id = ""}
        Dim xml As New NewsArticles
        xml.articles.Add(one)
        Return xml.ToJson
    End Function

End Class
Public Class MaterialNews

    Inherits EntityBase

    Public Property title As String
    Public Property thumb_media_id As String
    Public Property author As String
    Public Property digest As String
    ''' <summary>
    ''' Defaults to "0", so a new article carries a value even when no caller sets it.
    ''' </summary>
    Public Property show_cover_pic As String = "0"
    Public Property content As String
    Public Property content_source_url As String

End Class

Public Class MaterialNewsResult
    Inherits MaterialNews
    Public Property thumb_url As String
    Public Property url As String
End Class
Public Class MaterialVideoDescription

    Inherits EntityBase

    Public Property title As String
    Public Property introduction As String

End Class

Public Class MPGetMaterialListResult
    Inherits MmsgResult

    Public Property total_count As String
    Public Property item_count As String
    Public Property item As New List(Of MPMaterial)

End Class

Public Class MPMaterial
    Inherits EntityBase
    Public Property media_id As String
    Public Property name As String
    Public Property update_time As Long
    Public Property url As String

End Class

Public Class MPGetMaterialNewsListResult
    Inherits MmsgResult


    Public Property total_count As Integer
    Public Property item_count As Integer
    Public Property item As New List(Of MPGetMaterialNews)

End Class
Public Class MPGetMaterialNews
    Inherits EntityBase

    Public Property media_id As String
    ''' <summary>
    ''' Reuses MmsgDownMaterialNewsResult, so the entry's news_item list can be turned into
    ''' NewsArticles through mpnews.
    ''' </summary>
    Public Property content As MmsgDownMaterialNewsResult

    Public Property update_time As Long

End Class

Public Class MPUpdateMaterialNews
    Inherits NewsArticles

    ''' <summary>
    ''' These two fields travel with the inherited articles list, so one object holds both the
    ''' identifiers and the article content.
    ''' </summary>
    Public Property media_id As String
    Public Property index As Integer

End Class


Public Class MPUploadToAllVideoResult
    Inherits MmsgResult

    Public Property type As String
    Public Property media_id As String
    Public Property created_at As Long

End Class

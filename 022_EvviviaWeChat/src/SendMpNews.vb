''' <summary>
''' SandMpArticle holds a list of SendMpNews articles, each with media, text and link fields, and
''' show_cover_pic defaults to the string "0".
''' </summary>
Public Class SandMpArticle
    Public Property articles As New List(Of SendMpNews)
End Class

Public Class SendMpNews
    Public Property thumb_media_id As String
    Public Property author As String
    Public Property title As String
    Public Property content_source_url As String
    Public Property content As String
    Public Property digest As String
    Public Property show_cover_pic As String = "0"
End Class

''' <summary>
''' Holds list and news reply shapes keyed by itemlist. QYGetMaterialListResult holds QYMaterial
''' entries, and QYGetMaterialNewsListResult holds QYGetMaterialNews entries whose content is a
''' NewsArticles. QYMaterialNews wraps one NewsArticles under mpnews.
''' </summary>
Public Class QYGetMaterialListResult
    Inherits MmsgResult

    Public Property total_count As String
    Public Property item_count As String
    Public Property type As String
    Public Property itemlist As New List(Of QYMaterial)

End Class


Public Class QYMaterial
    Inherits EntityBase
    Public Property media_id As String
    Public Property filename As String

    Public Property update_time As Long

End Class


Public Class QYGetMaterialNewsListResult
    Inherits MmsgResult

    Public Property total_count As String
    Public Property item_count As String
    Public Property type As String
    Public Property itemlist As New List(Of QYGetMaterialNews)

    ''' <summary>
    ''' Has no storage of its own: getting it returns itemlist and setting it replaces itemlist, so
    ''' data written under either name reads back under both.
    ''' </summary>
    Public Property item As List(Of QYGetMaterialNews)
        Get
            Return Me.itemlist
        End Get
        Set(value As List(Of QYGetMaterialNews))
            Me.itemlist = value
        End Set
    End Property
End Class
Public Class QYGetMaterialNews

    Inherits EntityBase

    Public Property media_id As String
    Public Property content As NewsArticles
    Public Property update_time As Long

End Class


Public Class QYMaterialNews
    Inherits EntityBase
    Public Property mpnews As NewsArticles
End Class
